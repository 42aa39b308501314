<?xml version="1.0" encoding="utf-8"?>
<!-- The default style sheet of FDT 1.2 DTM reports (the product's own is not in the repository), in its plainest
     working form: the report document as an HTML table, one row per element with its attributes and text. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" indent="yes"/>
  <xsl:template match="/">
    <html>
      <body>
        <table>
          <xsl:apply-templates select="//*"/>
        </table>
      </body>
    </html>
  </xsl:template>
  <xsl:template match="*">
    <tr>
      <td><xsl:value-of select="local-name()"/></td>
      <td>
        <xsl:for-each select="@*">
          <xsl:value-of select="local-name()"/>=<xsl:value-of select="."/><xsl:text> </xsl:text>
        </xsl:for-each>
        <xsl:value-of select="normalize-space(text())"/>
      </td>
    </tr>
  </xsl:template>
</xsl:stylesheet>
