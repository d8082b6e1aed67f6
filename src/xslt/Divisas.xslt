<?xml version="1.0" encoding="UTF-8"?>
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:divisas="http://www.sat.gob.mx/divisas">
  <xsl:template match="divisas:Divisas">
    <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@version"/></xsl:call-template>
    <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@tipoOperacion"/></xsl:call-template>
  </xsl:template>
</xsl:stylesheet>
