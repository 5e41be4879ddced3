<?xml version="1.0" encoding="UTF-8"?>
<!-- InputNode's stylesheet: an FI2002 file to the exchange format's HDocDatabase. Each property,
     building (joined through its REGISTERBYGGNAD) and room becomes an HObject under the Root of one
     hierarchy; every attribute of the source element becomes an ObjectAttr, and the source XMLID
     is kept as FI2ID while XMLID is numbered through the whole file. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:f="http://www.fi2992.se/bygginfo_001"
                xmlns:sup="http://torvirio.com/namespaces/xsl-lanmelix-supp-script"
                exclude-result-prefixes="f sup">
  <xsl:param name="HierarchyName" select="'FI2'"/>
  <xsl:key name="building" match="f:BYGGNADSVERKET" use="@REGISTERBYGGNADIDS"/>

  <xsl:template match="/">
    <HDocDatabase version="1.0">
      <Hierarchies>
        <Hierarchy Name="{$HierarchyName}">
          <HObject Class="Root">
            <xsl:apply-templates select="f:FI2002/f:FASTIGHETER/f:FASTIGHET"/>
          </HObject>
        </Hierarchy>
      </Hierarchies>
    </HDocDatabase>
  </xsl:template>

  <xsl:template match="f:FASTIGHET">
    <HObject Class="FASTIGHET">
      <xsl:call-template name="attributes"/>
      <xsl:apply-templates select="key('building', f:REGISTERBYGGNADER/f:REGISTERBYGGNAD/@XMLID)"/>
    </HObject>
  </xsl:template>

  <xsl:template match="f:BYGGNADSVERKET">
    <HObject Class="BYGGNADSVERKET">
      <xsl:call-template name="attributes"/>
      <xsl:apply-templates select="f:UTRYMMEN/f:UTRYMME"/>
    </HObject>
  </xsl:template>

  <xsl:template match="f:UTRYMME">
    <HObject Class="UTRYMME">
      <xsl:call-template name="attributes"/>
    </HObject>
  </xsl:template>

  <xsl:template name="attributes">
    <ObjectAttr Name="XMLID" Value="{sup:NextNumber()}"/>
    <ObjectAttr Name="FI2ID" Value="{@XMLID}"/>
    <xsl:for-each select="@*[name() != 'XMLID' and name() != 'REGISTERBYGGNADIDS' and name() != 'FI2UTRYMMESSYSTEMIDS']">
      <ObjectAttr Name="{name()}" Value="{.}"/>
    </xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
