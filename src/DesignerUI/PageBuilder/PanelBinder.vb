Option Strict Off
Option Explicit On

Imports System.Globalization
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI.PageBuilder

    ''' <summary>
    ''' Keeps the compositors of a page's component definition in step with the tags of its
    ''' layout: each GEN tag of a panel is bound through the compositor of its name.
    ''' </summary>
    Public Class PanelBinder

        Private ReadOnly _cdfComponent As ComponentDefinition

        Public Sub New(ByVal definition As ComponentDefinition)
            _cdfComponent = definition
        End Sub

        ''' <summary>The component definition the bindings are written to.</summary>
        Public ReadOnly Property CdfComponent() As ComponentDefinition
            Get
                Return _cdfComponent
            End Get
        End Property

        Public Function CompositorExists(ByVal name As String) As Boolean
            Return _cdfComponent.IsCompositorExisting(name)
        End Function

        Public Sub RemoveCompositor(ByVal name As String)
            _cdfComponent.RemoveCompositor(name)
        End Sub

        Public Sub RenameCompositor(ByVal oldName As String, ByVal newName As String)
            _cdfComponent.RenameCompositor(oldName, newName)
        End Sub

        ''' <summary>
        ''' Drops the compositors whose tag is no longer on the page: those whose name is not in
        ''' the page's dictionary of GEN tag names (kept in upper case).
        ''' </summary>
        Public Shared Sub CleanCompositors(ByVal masterDictionary As Hashtable, ByVal cbf As ComponentDefinition)
            If IsNothing(masterDictionary) OrElse IsNothing(cbf) Then
                Return
            End If
            For Each compositor As ComponentAttributeGroup In cbf.GetCompositors()
                If Not compositor.IsAttributePresent("Name") Then
                    Continue For
                End If
                Dim name As String = compositor.GetAttribute("Name")
                If name <> "" AndAlso Not masterDictionary.ContainsKey(name.ToUpper(CultureInfo.InvariantCulture)) Then
                    cbf.RemoveCompositor(name)
                End If
            Next
        End Sub

    End Class

End Namespace
