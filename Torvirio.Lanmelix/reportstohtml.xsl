<?xml version="1.0" encoding="utf-8"?>
<!-- A report of added or deleted objects as an HTML page: one column per class (Classes/Class),
     one row per object with its ancestors. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml" indent="yes" omit-xml-declaration="yes"/>

  <xsl:template match="/*">
    <xsl:variable name="title">
      <xsl:choose>
        <xsl:when test="self::DeletedObjects">Deleted Objects</xsl:when>
        <xsl:otherwise>Added Objects</xsl:otherwise>
      </xsl:choose>
    </xsl:variable>
    <html>
      <head><title><xsl:value-of select="$title"/></title></head>
      <body>
        <h1><xsl:value-of select="$title"/></h1>
        <table border="1">
          <tr>
            <xsl:for-each select="Classes/Class">
              <th><xsl:value-of select="@Name"/></th>
            </xsl:for-each>
          </tr>
          <xsl:for-each select="ObjectWithAncestors">
            <tr>
              <xsl:for-each select="Object">
                <td><xsl:value-of select="@Description"/></td>
              </xsl:for-each>
            </tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
