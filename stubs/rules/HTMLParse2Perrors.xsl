<?xml version="1.0" encoding="utf-8"?>
<!-- Stand-in for the host's stylesheet rules.HTMLParse2Perrors -->
<!--
  Input: the HTML parser's error document
    <parseresult template="NAME" result="Ok|OkWithWarnings|ERROR">
      <error severity="warning|error" line="3" col="5" tag="td" code="...">message</error> ...
    </parseresult>
  Output: the plain error list, one error per parser row, in the same order
    <errors template="NAME" result="...">
      <error severity="..." line="..." col="..." tag="..." code="...">message</error> ...
    </errors>
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">

  <xsl:output method="xml" omit-xml-declaration="yes" encoding="utf-8"/>

  <xsl:template match="/">
    <errors template="{parseresult/@template}" result="{parseresult/@result}">
      <xsl:for-each select="parseresult/error">
        <error severity="{@severity}" line="{@line}" col="{@col}" tag="{@tag}" code="{@code}">
          <xsl:value-of select="."/>
        </error>
      </xsl:for-each>
    </errors>
  </xsl:template>

</xsl:stylesheet>
