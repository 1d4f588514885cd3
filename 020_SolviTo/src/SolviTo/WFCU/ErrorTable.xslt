<?xml version="1.0" encoding="utf-8"?>
<!-- Renders an error list as an HTML table under its title. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:e="urn://www.solvito.net/schema/2004/WFCU/Errors">
  <xsl:output method="html" indent="yes" />

  <xsl:template match="/e:ErrorList">
    <html>
      <head><title><xsl:value-of select="e:Title" /></title></head>
      <body>
        <h1><xsl:value-of select="e:Title" /></h1>
        <table border="1">
          <xsl:for-each select="e:Error">
            <tr><td><xsl:value-of select="e:Message" /></td></tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
