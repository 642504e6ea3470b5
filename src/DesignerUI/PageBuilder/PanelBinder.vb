Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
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
        ''' the page's dictionary of GEN tag names (kept in upper case), nor in the Layout (relative
        ''' to the page's layout at layoutPath) of a compositor kept, as a table's Pagination, nor
        ''' named after that compositor (Pagination1PreviousPageButton).
        ''' </summary>
        Public Shared Sub CleanCompositors(ByVal masterDictionary As Hashtable, ByVal cbf As ComponentDefinition, ByVal layoutPath As String)
            If IsNothing(masterDictionary) OrElse IsNothing(cbf) Then
                Return
            End If
            Dim names As New Hashtable(masterDictionary)
            For Each compositor As ComponentAttributeGroup In cbf.GetCompositors()
                Dim layout As String = compositor.GetAttribute("Layout")
                If layout = "" OrElse Not names.ContainsKey(compositor.GetAttribute("Name").ToUpper(CultureInfo.InvariantCulture)) Then Continue For
                layout = Path.Combine(Path.GetDirectoryName(layoutPath), layout.Replace("\"c, Path.DirectorySeparatorChar))
                If Not File.Exists(layout) Then Continue For
                For Each tag As Match In Regex.Matches(File.ReadAllText(layout), Designer.PanelBuilder.GenTagNamePattern, RegexOptions.IgnoreCase)
                    names(tag.Groups(1).Value.ToUpper(CultureInfo.InvariantCulture)) = True
                    names((compositor.GetAttribute("Name") & tag.Groups(1).Value).ToUpper(CultureInfo.InvariantCulture)) = True
                Next
            Next
            For Each compositor As ComponentAttributeGroup In cbf.GetCompositors()
                If Not compositor.IsAttributePresent("Name") Then
                    Continue For
                End If
                Dim name As String = compositor.GetAttribute("Name")
                If name <> "" AndAlso Not names.ContainsKey(name.ToUpper(CultureInfo.InvariantCulture)) Then
                    cbf.RemoveCompositor(name)
                End If
            Next
        End Sub

    End Class

End Namespace
