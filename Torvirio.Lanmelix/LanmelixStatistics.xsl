<?xml version="1.0" encoding="utf-8"?>
<!-- Statistics of a log written by XmlLog: one Node row per node section with the counts of its
     errors, warnings, infos and statuses and those messages, then the Total row. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml" indent="yes"/>

  <xsl:template match="/">
    <Statistics>
      <Statistic>
        <xsl:for-each select="Log/Node">
          <Node Name="{@NodeName}" Errors="{count(Error)}" Warnings="{count(Warning)}"
                Infos="{count(Info)}" Statuses="{count(Status)}">
            <xsl:for-each select="Error|Warning|Info|Status">
              <Message Type="{local-name()}" ID="{@ID}" Time="{@Time}" Text="{normalize-space(text())}">
                <xsl:if test="Object">
                  <xsl:attribute name="Object">
                    <xsl:value-of select="Object/@Class"/>
                    <xsl:for-each select="Object/Attrib">
                      <xsl:value-of select="concat(' ', @Name, '=', @Value)"/>
                    </xsl:for-each>
                  </xsl:attribute>
                </xsl:if>
              </Message>
            </xsl:for-each>
          </Node>
        </xsl:for-each>
        <Node Name="Total" Errors="{count(Log/Node/Error)}" Warnings="{count(Log/Node/Warning)}"
              Infos="{count(Log/Node/Info)}" Statuses="{count(Log/Node/Status)}"/>
      </Statistic>
    </Statistics>
  </xsl:template>
</xsl:stylesheet>
