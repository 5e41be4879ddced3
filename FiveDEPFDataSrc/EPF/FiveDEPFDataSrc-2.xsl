<?xml version="1.0" encoding="utf-8"?>
<!-- The spaces of a GETSPACESEDITINFO reply (the XML held in its DATA) as one property form for
     all of them: each Field of the first space becomes an attrib named tslepf_hd_<Name>, holding
     the value the spaces share, or nothing where they differ. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/Spaces">
    <object>
      <xsl:for-each select="Room[1]/Field">
        <attrib name="tslepf_hd_{@Name}">
          <xsl:if test="not(/Spaces/Room/Field[@Name = current()/@Name][. != current()])">
            <xsl:value-of select="." />
          </xsl:if>
        </attrib>
      </xsl:for-each>
    </object>
  </xsl:template>
</xsl:stylesheet>
