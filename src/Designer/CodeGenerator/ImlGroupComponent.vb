' Emits no tag of its own for a GROUP layout element; rendering writes only its child components.
' IsBindingExisting always returns True for it, whatever the component definition holds.
Imports System.Web.UI

Imports BaseClasses
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses.Utils
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlBuilder
Imports BaseClasses.Data.BaseApplicationException
Imports BaseClasses.Resources
Imports BaseClasses.Procedures.SiteApplicationProcedure
Imports BaseClasses.EventHandlerParser

Imports GalvaVik.Globalization

Namespace Designer.CodeGenerator

     Public Class ImlGroupComponent
         Inherits ImlComponent

         Public Sub New()

         End Sub

         Protected Overrides Sub RenderPrimaryTag()
             Me.RenderChildTags()
         End Sub

         Public Overrides Function IsBindingExisting() As Boolean
             Return True
         End Function

     End Class

End Namespace
