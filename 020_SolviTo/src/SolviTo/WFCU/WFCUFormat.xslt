<?xml version="1.0" encoding="utf-8"?>
<!-- Renders the topics as an HTML page: one table of entries per topic, then its questionable input. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" indent="yes" />

  <xsl:template match="/Topics">
    <html>
      <head><title>Windows Firewall Configuration Utility</title></head>
      <body>
        <h1>Windows Firewall Configuration Utility</h1>
        <xsl:for-each select="Topic">
          <h2><xsl:value-of select="@title" /></h2>
          <table border="1">
            <xsl:for-each select="Entry">
              <tr><td><xsl:value-of select="@name" /></td><td><xsl:value-of select="@detail" /></td></tr>
            </xsl:for-each>
          </table>
          <xsl:for-each select="Question">
            <h3><xsl:value-of select="@text" /></h3>
            <xsl:copy-of select="node()" />
          </xsl:for-each>
        </xsl:for-each>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
