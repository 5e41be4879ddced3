<?xml version="1.0" encoding="UTF-8"?>
<!-- DomainsNode's export: the CrossDomainInfo file with its two sides swapped (FI2Object, FI2Field
     and FI2Key become DBObject, DBField and DBKey, and back), so that GenExpXSL.xsl then writes the
     stylesheet converting from the database's names to the FI2 side's. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="@*|node()">
    <xsl:copy><xsl:apply-templates select="@*|node()"/></xsl:copy>
  </xsl:template>
  <xsl:template match="@FI2Object|@FI2Field|@FI2Key">
    <xsl:attribute name="{concat('DB', substring-after(name(), 'FI2'))}"><xsl:value-of select="."/></xsl:attribute>
  </xsl:template>
  <xsl:template match="@DBObject|@DBField|@DBKey">
    <xsl:attribute name="{concat('FI2', substring-after(name(), 'DB'))}"><xsl:value-of select="."/></xsl:attribute>
  </xsl:template>
</xsl:stylesheet>
