<?xml version="1.0" encoding="utf-8"?>
<!-- Turns the report XML that Reporter.CreateReport writes into the HTML page. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" indent="no" />

  <xsl:template match="/Report">
    <html>
      <!-- No head element: the processor would add a charset that the saved page does not use. -->
      <title><xsl:value-of select="Block/TitleR" /></title>
      <style>
          body { font-family: Arial, sans-serif; font-size: 10pt; }
          .page { text-align: right; color: #808080; page-break-before: always; }
          table { border-collapse: collapse; margin-bottom: 1em; }
          td { border: 1px solid #C0C0C0; padding: 1px 6px; white-space: pre; }
          tr:first-child td { font-weight: bold; background: #E0E0E0; }
          td.value { text-align: right; }
      </style>
      <body><xsl:apply-templates /></body>
    </html>
  </xsl:template>

  <xsl:template match="Block|SubBlock|Contents"><div><xsl:apply-templates /></div></xsl:template>
  <xsl:template match="Page"><p class="page"><xsl:value-of select="." /></p></xsl:template>
  <xsl:template match="TitleR"><h1><xsl:value-of select="." /></h1></xsl:template>
  <xsl:template match="Title"><h2><xsl:value-of select="." /></h2></xsl:template>
  <xsl:template match="Date|InputFile|Notes|Category"><p><xsl:value-of select="." /></p></xsl:template>
  <xsl:template match="BlockName|Hierarchy|BlockType"><b><xsl:value-of select="." /></b></xsl:template>
  <xsl:template match="Table"><table><xsl:apply-templates /></table></xsl:template>
  <xsl:template match="Row"><tr><xsl:apply-templates /></tr></xsl:template>
  <xsl:template match="Column"><td><xsl:value-of select="." /></td></xsl:template>
  <xsl:template match="Column[@bValue]"><td class="value"><xsl:value-of select="." /></td></xsl:template>
</xsl:stylesheet>
