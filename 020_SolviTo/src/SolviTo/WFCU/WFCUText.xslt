<?xml version="1.0" encoding="utf-8"?>
<!-- Renders a control file as text, one line an entry. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:w="urn://www.solvito.net/schema/2004/WFCU"
    xmlns:faq="urn://www.solvito.net/schema/2004/WFCU/Results">
  <xsl:output method="text" />

  <xsl:template match="/">
    <xsl:for-each select="//w:ProcessException">
      <xsl:value-of select="concat('Program: ', w:DisplayName, ' (', @pathName, ')&#10;')" />
    </xsl:for-each>
    <xsl:for-each select="//w:PortException">
      <xsl:value-of select="concat('Port: ', w:DisplayName, ' (', @portType, ' ', @portNumber, ')&#10;')" />
    </xsl:for-each>
    <xsl:for-each select="//w:ICMPException">
      <xsl:value-of select="concat('ICMP: ', @command, '&#10;')" />
    </xsl:for-each>
    <xsl:if test="//w:Limits[translate(@enableAnon, 'TRUE', 'true') = 'true']">
      <xsl:text>DCOM: anonymous access and launch allowed&#10;</xsl:text>
    </xsl:if>
    <xsl:for-each select="//faq:Question">
      <xsl:value-of select="concat('Questionable input: ', normalize-space(faq:Answer), '&#10;')" />
    </xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
