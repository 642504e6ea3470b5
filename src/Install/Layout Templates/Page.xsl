<?xml version="1.0" encoding="utf-8"?>
<!-- The layout of a panel: the definition as it is (gIsRecordPanel tells a record panel from a table panel). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:param name="gIsRecordPanel" select="'False'" />
  <xsl:output method="xml" indent="yes" omit-xml-declaration="yes" />
  <xsl:template match="/">
    <xsl:copy-of select="*" />
  </xsl:template>
</xsl:stylesheet>
