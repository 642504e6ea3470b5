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

     ''' <summary>
     ''' Renders an asp:HyperLink; all tag output is inherited from ImlComponent.
     ''' </summary>
     Public Class ImlHyperLink
         Inherits Designer.CodeGenerator.ImlComponent

         ''' <summary>
         ''' Constructs the component by storing the string "HyperLink" in the inherited
         ''' BaseClassType member; this class sets no other state.
         ''' </summary>
         Public Sub New()
             ' Because this is assigned in the constructor, every new instance holds this value
             ' from creation, before any inherited member can read it.
             Me.BaseClassType = "HyperLink"
         End Sub


     End Class

End Namespace
