<?xml version="1.0" encoding="UTF-8"?>
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:notariospublicos="http://www.sat.gob.mx/notariospublicos">
  <xsl:template match="notariospublicos:NotariosPublicos">
    <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Version"/></xsl:call-template>
    <xsl:for-each select="notariospublicos:DescInmuebles/notariospublicos:DescInmueble">
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@TipoInmueble"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Calle"/></xsl:call-template>
      <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@NoExterior"/></xsl:call-template>
      <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@NoInterior"/></xsl:call-template>
      <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@Colonia"/></xsl:call-template>
      <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@Localidad"/></xsl:call-template>
      <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@Referencia"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Municipio"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Estado"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Pais"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@CodigoPostal"/></xsl:call-template>
    </xsl:for-each>
    <xsl:for-each select="notariospublicos:DatosOperacion">
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@NumInstrumentoNotarial"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@FechaInstNotarial"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@MontoOperacion"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Subtotal"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@IVA"/></xsl:call-template>
    </xsl:for-each>
    <xsl:for-each select="notariospublicos:DatosNotario">
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@CURP"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@NumNotaria"/></xsl:call-template>
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@EntidadFederativa"/></xsl:call-template>
      <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@Adscripcion"/></xsl:call-template>
    </xsl:for-each>
    <xsl:for-each select="notariospublicos:DatosEnajenante">
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@CoproSocConyugalE"/></xsl:call-template>
      <xsl:for-each select="notariospublicos:DatosUnEnajenante">
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Nombre"/></xsl:call-template>
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@ApellidoPaterno"/></xsl:call-template>
        <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@ApellidoMaterno"/></xsl:call-template>
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@RFC"/></xsl:call-template>
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@CURP"/></xsl:call-template>
      </xsl:for-each>
      <xsl:for-each select="notariospublicos:DatosEnajenantesCopSC/notariospublicos:DatosEnajenanteCopSC">
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Nombre"/></xsl:call-template>
        <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@ApellidoPaterno"/></xsl:call-template>
        <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@ApellidoMaterno"/></xsl:call-template>
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@RFC"/></xsl:call-template>
        <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@CURP"/></xsl:call-template>
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Porcentaje"/></xsl:call-template>
      </xsl:for-each>
    </xsl:for-each>
    <xsl:for-each select="notariospublicos:DatosAdquiriente">
      <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@CoproSocConyugalE"/></xsl:call-template>
      <xsl:for-each select="notariospublicos:DatosUnAdquiriente">
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Nombre"/></xsl:call-template>
        <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@ApellidoPaterno"/></xsl:call-template>
        <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@ApellidoMaterno"/></xsl:call-template>
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@RFC"/></xsl:call-template>
        <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@CURP"/></xsl:call-template>
      </xsl:for-each>
      <xsl:for-each select="notariospublicos:DatosAdquirientesCopSC/notariospublicos:DatosAdquirienteCopSC">
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Nombre"/></xsl:call-template>
        <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@ApellidoPaterno"/></xsl:call-template>
        <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@ApellidoMaterno"/></xsl:call-template>
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@RFC"/></xsl:call-template>
        <xsl:call-template name="Opcional"><xsl:with-param name="valor" select="@CURP"/></xsl:call-template>
        <xsl:call-template name="Requerido"><xsl:with-param name="valor" select="@Porcentaje"/></xsl:call-template>
      </xsl:for-each>
    </xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
