' Renders an asp:ImageButton through ImlComponent's standard rendering, first adding
' CommandName="Redirect" when the CDF gives no CommandName passthrough.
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
Imports GalvaVik.Globalization

Namespace Designer.CodeGenerator

     Public Class ImlImageButton
         Inherits ImlComponent

         Public Sub New()
             Me.BaseClassType = "ImageButton"
         End Sub

         Protected Overrides Sub RenderPrimaryTag()
             ' The default is added before MyBase.RenderPrimaryTag writes the tag. A user-set
             ' CommandName skips this step and is kept.
             If Not Me.cdfAttributes.IsPassthroughAttributePresent("CommandName", True) Then
                 Me.uiWriter.AddAttribute("CommandName", "Redirect", False)
             End If

             MyBase.RenderPrimaryTag()
         End Sub

     End Class

End Namespace
