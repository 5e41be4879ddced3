<?xml version="1.0" encoding="utf-8"?>
<!-- A LAC reply to BYGGNAD-INFO, FORVOBJ-INFO, PLAN-INFO or RUM-INFO as the property form's data:
     each Field of the object in DATA becomes an attrib named tslepf_hd_<Name>; a failed command
     gives <error> with the service's description. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/LACRESPONSE">
    <xsl:choose>
      <xsl:when test="STATUS/CODE != '0'">
        <error><xsl:value-of select="STATUS/DESCRIPTION" /></error>
      </xsl:when>
      <xsl:otherwise>
        <object>
          <xsl:for-each select="DATA/*/Field">
            <attrib name="tslepf_hd_{@Name}"><xsl:value-of select="." /></attrib>
          </xsl:for-each>
        </object>
      </xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
