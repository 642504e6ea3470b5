<?xml version="1.0" encoding="utf-8"?>
<!-- A menu: one link for each item that has a URL, in a list. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml" indent="yes" omit-xml-declaration="yes" />
  <xsl:template match="/">
    <ul class="menu">
      <xsl:for-each select="//*[@RedirectURL or @URL]">
        <li><a href="{@RedirectURL}{@URL}"><xsl:value-of select="@Name" /></a></li>
      </xsl:for-each>
    </ul>
  </xsl:template>
</xsl:stylesheet>
