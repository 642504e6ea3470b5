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
     ''' <summary>
     ''' Container that writes no tag of its own; only its children are rendered, or, bound to a
     ''' header, footer or pagination, the layout that compositor names (relative to the page's
     ''' layout), its controls those of the page's compositors named after it where there are such.
     ''' </summary>
     Public Class ImlControlComponent
         Inherits ImlComponent

         Public Sub New()

         End Sub

         Protected Overrides Sub RenderPrimaryTag()
             Dim type As String = cdfAttributes.GetAttribute("Type")
             If (type = "Header" OrElse type = "Footer" OrElse type = "Pagination") AndAlso cdfAttributes.GetAttribute("Layout") <> "" Then
                 Dim panel As New ImlBasePanelComponent()
                 Dim layout As Xml.XmlElement = ComponentLoader.LoadLayoutXml(SharedUtils.JoinPath(IO.Path.GetDirectoryName(InstanceDefinition.GetLayoutPath()), cdfAttributes.GetAttribute("Layout")), False)
                 ' A layout's control is the page's compositor named after this one where it has
                 ' one (a second Pagination's Pagination1PreviousPageButton), else of its own name.
                 For Each control As Xml.XmlAttribute In layout.SelectNodes("//@*[local-name() = 'NAME']")
                     If m_Definition.IsCompositorExisting(controlId & control.Value) Then control.Value = controlId & control.Value
                 Next
                 panel.InitializeState(layout, m_Definition)
                 panel.RenderTags(uiWriter)
                 Return
             End If
             Me.RenderChildTags()
         End Sub

         ''' <summary>
         ''' Always reports a binding, whatever the markup holds.
         ''' </summary>
         Public Overrides Function IsBindingExisting() As Boolean
             Return True
         End Function

     End Class

End Namespace
