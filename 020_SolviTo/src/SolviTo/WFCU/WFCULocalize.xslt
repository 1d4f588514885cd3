<?xml version="1.0" encoding="utf-8"?>
<!-- Localizes a control file: of the DisplayName and Description elements marked with a lang, those in langTarget
     are kept (else the English ones), without the mark. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:w="urn://www.solvito.net/schema/2004/WFCU">
  <xsl:param name="langTarget" select="'en'" />

  <xsl:template match="@*|node()">
    <xsl:copy>
      <xsl:apply-templates select="@*|node()" />
    </xsl:copy>
  </xsl:template>

  <xsl:template match="w:DisplayName[@lang] | w:Description[@lang]">
    <xsl:variable name="name" select="local-name()" />
    <xsl:if test="@lang = $langTarget or (@lang = 'en' and not(../*[local-name() = $name][@lang = $langTarget]))">
      <xsl:copy>
        <xsl:apply-templates select="node()" />
      </xsl:copy>
    </xsl:if>
  </xsl:template>
</xsl:stylesheet>
