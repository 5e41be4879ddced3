<?xml version="1.0" encoding="UTF-8"?>
<!-- InputNode's stylesheet for running MatchingNode straight after InputNode: an FI2002 file to the
     exchange format in the database's domain, as CrossDomainInfo.xml maps it (FASTIGHET, BYGGNADSVERKET,
     UTRYMME to ESTATE, BUILDING, ROOM; BETECKNING to the key, NAMN to NAME). The hierarchy, the
     buildings' join and the XMLIDs are FI2002ToHDoc.xsl's; a missing GUID or area is left empty. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:f="http://www.fi2992.se/bygginfo_001"
                xmlns:sup="http://torvirio.com/namespaces/xsl-lanmelix-supp-script"
                exclude-result-prefixes="f sup">
  <xsl:import href="../input/FI2002ToHDoc.xsl"/>

  <xsl:template match="f:FASTIGHET">
    <HObject Class="ESTATE">
      <xsl:call-template name="fields"><xsl:with-param name="key" select="'ESTATEID'"/></xsl:call-template>
      <xsl:apply-templates select="key('building', f:REGISTERBYGGNADER/f:REGISTERBYGGNAD/@XMLID)"/>
    </HObject>
  </xsl:template>

  <xsl:template match="f:BYGGNADSVERKET">
    <HObject Class="BUILDING">
      <xsl:call-template name="fields"><xsl:with-param name="key" select="'BUILDINGID'"/></xsl:call-template>
      <xsl:apply-templates select="f:UTRYMMEN/f:UTRYMME"/>
    </HObject>
  </xsl:template>

  <xsl:template match="f:UTRYMME">
    <HObject Class="ROOM">
      <xsl:call-template name="fields"><xsl:with-param name="key" select="'ROOMID'"/></xsl:call-template>
      <ObjectAttr Name="AREA" Value="{@AREA}"/>
    </HObject>
  </xsl:template>

  <xsl:template name="fields">
    <xsl:param name="key"/>
    <ObjectAttr Name="XMLID" Value="{sup:NextNumber()}"/>
    <ObjectAttr Name="{$key}" Value="{@BETECKNING}"/>
    <ObjectAttr Name="GUID" Value="{@GUID}"/>
    <ObjectAttr Name="NAME" Value="{@NAMN}"/>
  </xsl:template>
</xsl:stylesheet>
