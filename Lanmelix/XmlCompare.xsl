<?xml version="1.0" encoding="UTF-8"?>
<!-- MatchingNode.XmlCompare: an input object (/Compare/Data1) against its counterpart exported from
     the database (/Compare/Data2). The result is the input object with the Status the node gives it:
     upd when objects are updated ($obj_imp) and the comparer finds a difference, else unc. An updated
     object keeps the values the comparer chooses, an unchanged one takes the database's; its XMLID
     ($XMLID_name) and children stay as they are. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:cmp="http://torvirio.com/namespaces/xsl-lanmelix-supp-script"
                exclude-result-prefixes="cmp">
  <xsl:param name="obj_imp" select="false()"/>
  <xsl:param name="XMLID_name" select="'XMLID'"/>
  <xsl:variable name="db" select="/Compare/Data2/*[1]"/>

  <xsl:template match="/">
    <xsl:apply-templates select="/Compare/Data1/*[1]"/>
  </xsl:template>

  <xsl:template match="*">
    <xsl:variable name="update" select="$obj_imp and not(@Opt = '1') and not(cmp:Compare(., $db))"/>
    <xsl:copy>
      <xsl:copy-of select="@*"/>
      <xsl:attribute name="Status">
        <xsl:choose><xsl:when test="$update">upd</xsl:when><xsl:otherwise>unc</xsl:otherwise></xsl:choose>
      </xsl:attribute>
      <xsl:for-each select="ObjectAttr">
        <xsl:variable name="dbValue" select="$db/ObjectAttr[@Name = current()/@Name]/@Value"/>
        <ObjectAttr Name="{@Name}">
          <xsl:attribute name="Value">
            <xsl:choose>
              <xsl:when test="@Name = $XMLID_name"><xsl:value-of select="@Value"/></xsl:when>
              <xsl:when test="$update">
                <xsl:value-of select="cmp:ChooseValue(string(../@Class), string(@Name), string(@Value), string($dbValue))"/>
              </xsl:when>
              <xsl:when test="$dbValue"><xsl:value-of select="$dbValue"/></xsl:when>
              <xsl:otherwise><xsl:value-of select="@Value"/></xsl:otherwise>
            </xsl:choose>
          </xsl:attribute>
        </ObjectAttr>
      </xsl:for-each>
      <xsl:copy-of select="node()[not(self::ObjectAttr)]"/>
    </xsl:copy>
  </xsl:template>
</xsl:stylesheet>
