' Renders an asp:Image whose ImageUrl comes from the CDF's ImageUrl attribute, then hands off to
' ImlComponent's standard rendering.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlBuilder
Imports BaseClasses.Data.BaseApplicationException
Imports BaseClasses.Resources
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses.Procedures.SiteApplicationProcedure

Namespace Designer.CodeGenerator

     Public Class ImlImageComponent
         Inherits ImlComponent

         Public Sub New()
             Me.BaseClassType = "Image"
         End Sub

         Protected Overrides Sub RenderPrimaryTag()
             Dim imageUrl As String = ""
             Dim altText As String

             altText = ""

             ' ImageUrl is read as a plain CDF attribute, not a passthrough. When it is absent,
             ' ImageUrl is still written, with an empty value.
             If Me.cdfAttributes.IsAttributePresent("ImageUrl") Then
                 imageUrl = Me.cdfAttributes.GetAttribute("ImageUrl")
             End If

             Me.uiWriter.AddAttribute("ImageUrl", imageUrl, True)

             MyBase.RenderPrimaryTag()
         End Sub

     End Class

End Namespace
