<?xml version="1.0" encoding="utf-8"?>
<!-- Visual Basic code of a page or user control, from its component definition.
     gMode: Page, PageControls, UserControl, UserControlControls or IUserControl. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:gen="urn:galvavik-designer:codegen" exclude-result-prefixes="gen">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="gMode" select="'Page'"/>
  <xsl:param name="gClassType" select="''"/>
  <xsl:param name="gNamespace" select="'Application'"/>
  <xsl:param name="gClassName" select="'Page1'"/>
  <xsl:param name="gBaseClass" select="'System.Web.UI.Page'"/>

  <xsl:template match="/ComponentDefinition">
    <xsl:choose>
      <xsl:when test="$gMode = 'PageControls' or $gMode = 'UserControlControls'">
        <xsl:apply-templates select="Compositor" mode="declare"/>
      </xsl:when>
      <xsl:when test="$gMode = 'IUserControl'">
        <xsl:text>' Generated from </xsl:text><xsl:value-of select="Self/@Name"/><xsl:text>. Changes are lost when it is generated again.&#10;</xsl:text>
        <xsl:text>Namespace </xsl:text><xsl:value-of select="$gNamespace"/><xsl:text>&#10;</xsl:text>
        <xsl:text>    Public Interface I</xsl:text><xsl:value-of select="$gClassName"/><xsl:text>&#10;</xsl:text>
        <xsl:for-each select="Compositor">
          <xsl:text>        ReadOnly Property </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text>() As </xsl:text><xsl:value-of select="gen:ControlClass(@Type)"/><xsl:text>&#10;</xsl:text>
        </xsl:for-each>
        <xsl:text>    End Interface&#10;End Namespace&#10;</xsl:text>
      </xsl:when>
      <xsl:otherwise>
        <xsl:text>' Generated from </xsl:text><xsl:value-of select="Self/@Name"/><xsl:text>. Changes are lost when it is generated again.&#10;</xsl:text>
        <xsl:text>Namespace </xsl:text><xsl:value-of select="$gNamespace"/><xsl:text>&#10;</xsl:text>
        <xsl:text>    Partial Public Class </xsl:text><xsl:value-of select="$gClassName"/><xsl:text>&#10;        Inherits </xsl:text><xsl:value-of select="$gBaseClass"/><xsl:text>&#10;</xsl:text>
        <xsl:if test="Self/EventBinding"><xsl:text>        Implements BaseClasses.IEventConsumer, BaseClasses.IEventProducer&#10;</xsl:text></xsl:if>
        <xsl:text>&#10;</xsl:text>
        <xsl:apply-templates select="Compositor" mode="declare"/>
        <xsl:value-of select="gen:EventHookup(Self/EventBinding, Self/@Name, 'VB')"/>
        <xsl:text>    End Class&#10;End Namespace&#10;</xsl:text>
      </xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template match="Compositor" mode="declare">
    <xsl:text>        Protected WithEvents </xsl:text><xsl:value-of select="gen:Identifier(@Name)"/><xsl:text> As </xsl:text><xsl:value-of select="gen:ControlClass(@Type)"/><xsl:text>&#10;</xsl:text>
  </xsl:template>
</xsl:stylesheet>
