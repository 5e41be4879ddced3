<?xml version="1.0" encoding="utf-8"?>
<!-- Merges two HObject trees (Misc.MergeTrees): /Merge/Data1 is copied whole, and each of its
     HObjects also gets the child HObjects that the HObject with the same XML id in /Merge/Data2 has
     and it lacks. MergeTrees puts the XML id name as a literal into the key's use attribute. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml"/>
  <xsl:param name="XMLID_name"/>
  <xsl:key name="HObject_key" match="HObject" use="ObjectAttr[@Name=$XMLID_name]/@Value"/>

  <xsl:template match="/">
    <xsl:apply-templates select="Merge/Data1/*"/>
  </xsl:template>

  <xsl:template match="@*|node()">
    <xsl:copy>
      <xsl:apply-templates select="@*|node()"/>
    </xsl:copy>
  </xsl:template>

  <xsl:template match="HObject">
    <xsl:variable name="id" select="ObjectAttr[@Name=$XMLID_name]/@Value"/>
    <xsl:copy>
      <xsl:apply-templates select="@*|node()"/>
      <xsl:for-each select="key('HObject_key', $id)[ancestor::Data2]/HObject">
        <xsl:if test="not(key('HObject_key', ObjectAttr[@Name=$XMLID_name]/@Value)[ancestor::Data1])">
          <xsl:copy-of select="."/>
        </xsl:if>
      </xsl:for-each>
    </xsl:copy>
  </xsl:template>
</xsl:stylesheet>
