<?xml version="1.0" encoding="utf-8"?>
<!-- The property form's data, one object per selected space, as the SpaceEditInfo command's data:
     each space by its GUID (attrib tslepf_hd_guid) with its other tslepf_hd_<Name> attribs as
     Fields. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/objects">
    <SpaceEditInfo>
      <xsl:for-each select="object">
        <Room GUID="{attrib[@name = 'tslepf_hd_guid']}">
          <xsl:for-each select="attrib[starts-with(@name, 'tslepf_hd_') and @name != 'tslepf_hd_guid']">
            <Field Name="{substring-after(@name, 'tslepf_hd_')}"><xsl:value-of select="." /></Field>
          </xsl:for-each>
        </Room>
      </xsl:for-each>
    </SpaceEditInfo>
  </xsl:template>
</xsl:stylesheet>
