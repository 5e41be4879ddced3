<?xml version="1.0" encoding="utf-8"?>
<!-- Reports of a matching result: each added and each deleted HObject, with its ancestors, as the
     values of their description fields (taken from the class information). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:ops="http://torvirio.com/namespaces/xsl-lanmelix-supp-script"
                exclude-result-prefixes="ops">
  <xsl:output method="xml" indent="yes"/>

  <xsl:template match="/">
    <Reports>
      <AddedObjects>
        <xsl:apply-templates select="//HObject[@Status='add']"/>
      </AddedObjects>
      <DeletedObjects>
        <xsl:apply-templates select="//HObject[@Status='del']"/>
      </DeletedObjects>
    </Reports>
  </xsl:template>

  <xsl:template match="HObject">
    <ObjectWithAncestors>
      <xsl:for-each select="ancestor-or-self::HObject">
        <xsl:variable name="field" select="ops:GetDescriptionField(string(@Class))"/>
        <xsl:if test="$field != ''">
          <Object Class="{@Class}" Description="{ObjectAttr[@Name=$field]/@Value}"/>
        </xsl:if>
      </xsl:for-each>
    </ObjectWithAncestors>
  </xsl:template>
</xsl:stylesheet>
