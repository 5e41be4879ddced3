<?xml version="1.0" encoding="UTF-8"?>
<!-- DomainsNode's generator: from the CrossDomainInfo file (TDXMDBConfig) it writes the stylesheet
     that converts an HDocDatabase from the FI2 side's names to the DB side's. Each Object naming
     both classes (its first occurrence) gets a template: its HObjects take the DB class and keep
     their other attributes, their ObjectAttrs named by an Attrib are kept under the DB field's name
     (in the Attribs' order, the rest dropped), and what is below them is converted in turn. All
     else is copied. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:x="urn:generated-xsl" xmlns:c="http://schemas.example/LANMELIX/TDXMDBConfig_1.xsd"
                exclude-result-prefixes="c">
  <xsl:namespace-alias stylesheet-prefix="x" result-prefix="xsl"/>

  <xsl:template match="/">
    <x:stylesheet version="1.0">
      <x:template match="@*|node()">
        <x:copy><x:apply-templates select="@*|node()"/></x:copy>
      </x:template>
      <xsl:for-each select="//c:Object[@FI2Object != '' and @DBObject != '']">
        <xsl:if test="not(@FI2Object = preceding::c:Object/@FI2Object or @FI2Object = ancestor::c:Object/@FI2Object)">
          <x:template match="HObject[@Class='{@FI2Object}']">
            <HObject Class="{@DBObject}">
              <x:apply-templates select="@*[name() != 'Class']"/>
              <xsl:for-each select="c:Attrib[@FI2Field != '' and @DBField != '']">
                <x:for-each select="ObjectAttr[@Name='{@FI2Field}']">
                  <ObjectAttr Name="{@DBField}" Value="{{@Value}}"/>
                </x:for-each>
              </xsl:for-each>
              <x:apply-templates select="node()[not(self::ObjectAttr)]"/>
            </HObject>
          </x:template>
        </xsl:if>
      </xsl:for-each>
    </x:stylesheet>
  </xsl:template>
</xsl:stylesheet>
