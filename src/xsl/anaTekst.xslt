<?xml version="1.0" encoding="utf-8"?>
<!-- Analüüsitud tekst: pruun - mitu analüüsi (anaVariandid), punane - analüüsita, must - üks analüüs -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:m="http://www.morphology.example/morfoloogia/xmlv2ljund" exclude-result-prefixes="m">
  <xsl:output method="html" encoding="utf-8"/>
  <xsl:template match="/">
    <html><body><xsl:apply-templates select="m:dok/m:P"/></body></html>
  </xsl:template>
  <xsl:template match="m:P">
    <p><xsl:apply-templates select="m:L"/></p>
  </xsl:template>
  <xsl:template match="m:L">
    <span class="L"><xsl:apply-templates select="m:S"/></span>
  </xsl:template>
  <xsl:template match="m:S">
    <xsl:choose>
      <xsl:when test="count(m:mg) &gt; 1">
        <span style="color:brown">
          <xsl:attribute name="anaVariandid">
            <xsl:for-each select="m:mg">
              <xsl:if test="position() &gt; 1">; </xsl:if>
              <xsl:value-of select="concat(m:m, ' ', m:grg/m:vk, ' ', m:grg/m:sl, ' ', m:grg/m:mt)"/>
            </xsl:for-each>
          </xsl:attribute>
          <xsl:value-of select="m:t"/>
        </span>
      </xsl:when>
      <xsl:when test="m:mg"><span style="color:black"><xsl:value-of select="m:t"/></span></xsl:when>
      <xsl:otherwise><span style="color:red"><xsl:value-of select="m:t"/></span></xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
