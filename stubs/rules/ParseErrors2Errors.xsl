<?xml version="1.0" encoding="utf-8"?>
<!-- Stand-in for the host's stylesheet rules.Template2Errors.ParseErrors2Errors -->
<!--
  Input: an empty BE:TEMPLATEERRORS root; the errors come from the document that FILENAME names
  (a file path), the error list of HTMLParse2Perrors.xsl. FILENAMEVERRORS, MIMEPATH, RSWADMD and
  RSWADTAGLIST are accepted but not read.
  Output: the errors pane's page (XHTML, read as XML). The hidden inputs exchangevalue, exchangestr
  and exchangeupdate exchange the picked error with the pane; one table row per error carries what
  they get:
    exchangevalue  "line:col:tag" (line and col 1-based, "0" without position; the tag may hold a
                   prefix, e.g. "3:1:bi:item")
    exchangestr    the message
  Clicking a row copies both into the inputs and fires onchange at exchangeupdate.
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">

  <xsl:output method="xml" omit-xml-declaration="yes" encoding="utf-8"/>

  <xsl:param name="FILENAME"/>
  <xsl:param name="FILENAMEVERRORS"/>
  <xsl:param name="MIMEPATH"/>
  <xsl:param name="RSWADMD"/>
  <xsl:param name="RSWADTAGLIST"/>

  <xsl:variable name="errors" select="document($FILENAME)/errors"/>

  <xsl:template match="/">
    <html>
      <head>
        <title>Parse errors <xsl:value-of select="$errors/@template"/></title>
        <script type="text/javascript">
          function pick(row) {
            document.all.item("exchangevalue").value = row.getAttribute("exchangevalue");
            document.all.item("exchangestr").value = row.getAttribute("exchangestr");
            document.all.item("exchangeupdate").fireEvent("onchange");
          }
        </script>
      </head>
      <body>
        <input type="hidden" name="exchangevalue" value=""/>
        <input type="hidden" name="exchangestr" value=""/>
        <input type="hidden" name="exchangeupdate" value=""/>
        <table>
          <tr><th>Severity</th><th>Line</th><th>Column</th><th>Tag</th><th>Message</th></tr>
          <xsl:for-each select="$errors/error">
            <tr onclick="pick(this)" exchangevalue="{@line}:{@col}:{@tag}" exchangestr="{.}">
              <td><xsl:value-of select="@severity"/></td>
              <td><xsl:value-of select="@line"/></td>
              <td><xsl:value-of select="@col"/></td>
              <td><xsl:value-of select="@tag"/></td>
              <td><xsl:value-of select="."/></td>
            </tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>

</xsl:stylesheet>
