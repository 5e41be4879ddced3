<?xml version="1.0" encoding="utf-8"?>
<!-- The statistics (LanmelixStatistics.xsl) as an HTML page: the counts of each node, then its
     messages. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml" indent="yes" omit-xml-declaration="yes"/>

  <xsl:template match="/">
    <html>
      <head><title>LANMELIX Statistics</title></head>
      <body>
        <h1>LANMELIX Statistics</h1>
        <table border="1">
          <tr><th>Node</th><th>Errors</th><th>Warnings</th><th>Infos</th><th>Statuses</th></tr>
          <xsl:for-each select="//Node">
            <tr>
              <td><xsl:value-of select="@Name"/></td>
              <td><xsl:value-of select="@Errors"/></td>
              <td><xsl:value-of select="@Warnings"/></td>
              <td><xsl:value-of select="@Infos"/></td>
              <td><xsl:value-of select="@Statuses"/></td>
            </tr>
          </xsl:for-each>
        </table>
        <h2>Messages</h2>
        <table border="1">
          <tr><th>Node</th><th>Type</th><th>ID</th><th>Time</th><th>Text</th><th>Object</th></tr>
          <xsl:for-each select="//Node/Message">
            <tr>
              <td><xsl:value-of select="../@Name"/></td>
              <td><xsl:value-of select="@Type"/></td>
              <td><xsl:value-of select="@ID"/></td>
              <td><xsl:value-of select="@Time"/></td>
              <td><xsl:value-of select="@Text"/></td>
              <td><xsl:value-of select="@Object"/></td>
            </tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
