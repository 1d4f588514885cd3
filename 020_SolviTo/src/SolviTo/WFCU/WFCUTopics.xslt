<?xml version="1.0" encoding="utf-8"?>
<!-- Groups the entries of a control file under the topic titles given as parameters; questionable input of a list
     goes with its topic. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:w="urn://www.solvito.net/schema/2004/WFCU"
    xmlns:faq="urn://www.solvito.net/schema/2004/WFCU/Results" exclude-result-prefixes="w faq">
  <xsl:param name="topicProcesses" />
  <xsl:param name="topicPorts" />
  <xsl:param name="topicICMPCommands" />

  <xsl:template match="/">
    <Topics>
      <Topic title="{$topicProcesses}">
        <xsl:for-each select="//w:ProcessException">
          <Entry name="{w:DisplayName}" detail="{@pathName}" />
        </xsl:for-each>
        <xsl:apply-templates select="//w:ProcessExceptionList/faq:Question" />
      </Topic>
      <Topic title="{$topicPorts}">
        <xsl:for-each select="//w:PortException">
          <Entry name="{w:DisplayName}" detail="{@portType} {@portNumber}" />
        </xsl:for-each>
        <xsl:apply-templates select="//w:PortExceptionList/faq:Question" />
      </Topic>
      <Topic title="{$topicICMPCommands}">
        <xsl:for-each select="//w:ICMPException">
          <Entry name="{@command}" detail="" />
        </xsl:for-each>
        <xsl:apply-templates select="//w:ICMPExceptionList/faq:Question" />
      </Topic>
    </Topics>
  </xsl:template>

  <xsl:template match="faq:Question">
    <Question text="{normalize-space(text())}">
      <xsl:copy-of select="faq:Answer/node()" />
    </Question>
  </xsl:template>
</xsl:stylesheet>
