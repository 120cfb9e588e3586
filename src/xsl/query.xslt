<?xml version="1.0" encoding="utf-8"?>
<!-- Päringu tulemus: btnSearch_Click paneb apply-templates select'i päringu; väärtused käivad
     läbi ConditionHighlighter.v2rviline, mis märgib leitu klassiga e0. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:m="http://www.morphology.example/morfoloogia/xmlv2ljund"
                xmlns:scr="http://www.scripts.example/xml/xsl/scripts" exclude-result-prefixes="m scr">
  <xsl:output method="html" encoding="utf-8"/>
  <xsl:template match="/">
    <html>
      <head><style type="text/css">.e0 { background-color: yellow; } .mg { color: gray; }</style></head>
      <body><div id="divDok"><xsl:apply-templates/></div></body>
    </html>
  </xsl:template>
  <xsl:template match="m:P | m:L">
    <p><xsl:apply-templates select=".//m:S"/></p>
  </xsl:template>
  <xsl:template match="m:S">
    <xsl:value-of select="scr:v2rviline(m:t)" disable-output-escaping="yes"/>
    <span class="mg">
      <xsl:for-each select="m:mg">
        <xsl:text>[</xsl:text>
        <xsl:for-each select="m:m | m:grg/*">
          <xsl:if test="position() &gt; 1"><xsl:text> </xsl:text></xsl:if>
          <xsl:value-of select="scr:v2rviline(.)" disable-output-escaping="yes"/>
        </xsl:for-each>
        <xsl:text>] </xsl:text>
      </xsl:for-each>
    </span>
  </xsl:template>
</xsl:stylesheet>
