<?xml version="1.0" encoding="utf-8"?>
<!-- A report of added or deleted objects as comma separated values: a line of class names, then
     one line per object with its ancestors. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text"/>

  <xsl:template match="/*">
    <xsl:for-each select="Classes/Class">
      <xsl:value-of select="concat('&quot;', @Name, '&quot;')"/>
      <xsl:if test="position() != last()">,</xsl:if>
    </xsl:for-each>
    <xsl:text>&#13;&#10;</xsl:text>
    <xsl:for-each select="ObjectWithAncestors">
      <xsl:for-each select="Object">
        <xsl:value-of select="concat('&quot;', @Description, '&quot;')"/>
        <xsl:if test="position() != last()">,</xsl:if>
      </xsl:for-each>
      <xsl:text>&#13;&#10;</xsl:text>
    </xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
