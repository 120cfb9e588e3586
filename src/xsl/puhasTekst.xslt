<?xml version="1.0" encoding="utf-8"?>
<!-- Analüüsimata tekst -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:m="http://www.morphology.example/morfoloogia/xmlv2ljund" exclude-result-prefixes="m">
  <xsl:output method="html" encoding="utf-8"/>
  <xsl:template match="/">
    <html><body><xsl:for-each select="m:dok/m:P"><p><xsl:for-each select=".//m:t"><xsl:value-of select="."/></xsl:for-each></p></xsl:for-each></body></html>
  </xsl:template>
</xsl:stylesheet>
