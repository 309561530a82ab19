<?xml version="1.0" encoding="utf-8"?>
<!-- Stand-in for the host's stylesheet rules.T35Template2BISP -->
<!--
  Input: the document of step 7 (READXML): root bi:bisp, HTML elements in the default namespace
  http://www.w3.org/TR/REC-html40 (prefix h here). A 3.x web item is an <object> holding
  <param name="OWNER" value="SAP_BW"/>; its CMD param says what it is:
    SET_PROPERTIES     -> bi:templateproperties
    SET_DATA_PROVIDER  -> bi:data_provider name="NAME"
    GET_ITEM           -> bi:item name="NAME" type="ITEM_CLASS"
  Every other param of the object becomes <bi:param name=".." value=".."/>, in its order.
  Anything else is copied unchanged.
-->
<xsl:stylesheet version="1.0"
    xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
    xmlns:h="http://www.w3.org/TR/REC-html40"
    xmlns:bi="http://xml.sap.com/2005/01/bi/wad/bisp"
    exclude-result-prefixes="h">

  <xsl:output method="xml" omit-xml-declaration="yes" encoding="utf-8"/>

  <xsl:template match="@*|node()">
    <xsl:copy>
      <xsl:apply-templates select="@*|node()"/>
    </xsl:copy>
  </xsl:template>

  <xsl:template match="h:object[h:param[@name='OWNER' and @value='SAP_BW'] and h:param[@name='CMD' and @value='SET_PROPERTIES']]">
    <bi:templateproperties>
      <xsl:apply-templates select="h:param" mode="param"/>
    </bi:templateproperties>
  </xsl:template>

  <xsl:template match="h:object[h:param[@name='OWNER' and @value='SAP_BW'] and h:param[@name='CMD' and @value='SET_DATA_PROVIDER']]">
    <bi:data_provider name="{h:param[@name='NAME']/@value}">
      <xsl:apply-templates select="h:param" mode="param"/>
    </bi:data_provider>
  </xsl:template>

  <xsl:template match="h:object[h:param[@name='OWNER' and @value='SAP_BW'] and h:param[@name='CMD' and @value='GET_ITEM']]">
    <bi:item name="{h:param[@name='NAME']/@value}">
      <xsl:if test="h:param[@name='ITEM_CLASS']">
        <xsl:attribute name="type">
          <xsl:value-of select="h:param[@name='ITEM_CLASS']/@value"/>
        </xsl:attribute>
      </xsl:if>
      <xsl:apply-templates select="h:param" mode="param"/>
    </bi:item>
  </xsl:template>

  <!-- OWNER, CMD, NAME and ITEM_CLASS went into the element and its attributes. -->
  <xsl:template match="h:param[@name='OWNER' or @name='CMD' or @name='NAME' or @name='ITEM_CLASS']" mode="param"/>

  <xsl:template match="h:param" mode="param">
    <bi:param name="{@name}" value="{@value}"/>
  </xsl:template>

</xsl:stylesheet>
