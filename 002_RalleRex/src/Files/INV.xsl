<?xml version="1.0" encoding="UTF-8"?>
<!-- The page of a receipt or itinerary in the right column: each element's name and its text
     (a receipt's lines kept as they are), the elements inside it indented below. The build puts
     this file under every name that the XML's href can give (INV.xsl, STD\ItinBSPCHS.xsl ...). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="UTF-8" indent="no" />
  <xsl:template match="/">
    <html>
      <head><meta http-equiv="Content-Type" content="text/html; charset=UTF-8" /></head>
      <body style="font-family:monospace"><xsl:apply-templates select="*" /></body>
    </html>
  </xsl:template>
  <xsl:template match="*">
    <div style="margin-left:1em;white-space:pre"><xsl:value-of select="name()" />: <xsl:value-of select="text()" /><xsl:apply-templates select="*" /></div>
  </xsl:template>
</xsl:stylesheet>
