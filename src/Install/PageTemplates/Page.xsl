<?xml version="1.0" encoding="utf-8"?>
<!-- The page of a page definition: with gOutputType CBF the definition itself, with HTML its
     panels as the page's markup. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:param name="gOutputType" select="'HTML'" />
  <xsl:param name="gCheckSum" select="''" />
  <xsl:output method="xml" indent="yes" omit-xml-declaration="yes" />
  <xsl:template match="/">
    <xsl:choose>
      <xsl:when test="$gOutputType = 'CBF'">
        <xsl:copy-of select="*" />
      </xsl:when>
      <xsl:otherwise>
        <html>
          <head><title><xsl:value-of select="*/*[local-name()='Self']/@Name" /></title></head>
          <body>
            <xsl:for-each select="//*[@Name]">
              <div id="{@Name}" />
            </xsl:for-each>
          </body>
        </html>
      </xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
