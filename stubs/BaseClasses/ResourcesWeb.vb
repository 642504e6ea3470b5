' Stands in for BaseClasses.Resources and BaseClasses.Web of the outside BaseClasses runtime library:
' a resource manager over .resx files and the writer of .aspx markup, written from the designer's calls.
Imports System.Globalization
Imports System.IO
Imports System.Resources

Namespace BaseClasses.Resources

    ''' <summary>The message resources of generated applications.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    ''' <summary>
    ''' Reads the resources baseName.resx (and baseName.culture.resx) of a folder, falling back from
    ''' a culture to its parents and then to the neutral file.
    ''' </summary>
    Public Class ResxResourceManager
        Inherits ResourceManager

        Private ReadOnly _folder As String
        Private ReadOnly _sets As New Dictionary(Of String, ResourceSet)

        Private Sub New(ByVal baseName As String, ByVal folder As String)
            Me.BaseNameField = baseName
            _folder = folder
        End Sub

        ''' <summary>The manager of the .resx files baseName in folder; usingResourceSet is the ResourceSet type (ResXResourceSet when Nothing).</summary>
        Public Shared Function Create(ByVal baseName As String, ByVal folder As String, ByVal usingResourceSet As Type) As ResourceManager
            Return New ResxResourceManager(baseName, folder)
        End Function

        Protected Overrides Function InternalGetResourceSet(ByVal culture As CultureInfo, ByVal createIfNotExists As Boolean, ByVal tryParents As Boolean) As ResourceSet
            Dim c As CultureInfo = culture
            Do
                Dim name As String = If(c.Name.Length = 0, BaseNameField, BaseNameField & "." & c.Name) & ".resx"
                SyncLock _sets
                    Dim found As ResourceSet = Nothing
                    If _sets.TryGetValue(name, found) Then Return found
                    Dim file As String = Path.Combine(_folder, name)
                    If IO.File.Exists(file) Then
                        found = New ResXResourceSet(file)
                        _sets(name) = found
                        Return found
                    End If
                End SyncLock
                If Not tryParents OrElse c.Name.Length = 0 Then Return Nothing
                c = c.Parent
            Loop
        End Function
    End Class

End Namespace

Namespace BaseClasses.Web

    ''' <summary>The web helpers of generated pages.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    ''' <summary>
    ''' Writes .aspx markup: HTML and server control tags with their attributes, indented, and page
    ''' directives.
    ''' </summary>
    Public Class AspxTextWriter
        Inherits System.Web.UI.HtmlTextWriter

        Private ReadOnly _directives As New List(Of String)

        Public Sub New(ByVal writer As TextWriter)
            MyBase.New(writer)
        End Sub

        ''' <summary>Writes the directive on a line of its own, once however often it is added.</summary>
        Public Sub AddDirective(ByVal directive As String)
            If _directives.Contains(directive) Then Return
            _directives.Add(directive)
            WriteLine(directive)
        End Sub

        ''' <summary>Writes the tag with the attributes added so far; newLine ends the line after it.</summary>
        Public Overloads Sub RenderBeginTag(ByVal tag As String, ByVal newLine As Boolean)
            RenderBeginTag(tag)
            If newLine Then WriteLine()
        End Sub

        ''' <summary>Closes the last tag begun; newLine ends the line after it.</summary>
        Public Overloads Sub RenderEndTag(ByVal newLine As Boolean)
            RenderEndTag()
            If newLine Then WriteLine()
        End Sub

        ''' <summary>Writes the tag with the attributes added so far and closes it at once.</summary>
        Public Sub RenderBeginAndEndTags(ByVal tag As String, ByVal newLine As Boolean)
            RenderBeginTag(tag)
            RenderEndTag()
            If newLine Then WriteLine()
        End Sub
    End Class

End Namespace
