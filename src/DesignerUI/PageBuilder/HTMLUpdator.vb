Imports System.IO
Imports System.Text.RegularExpressions

Namespace DesignerUI.PageBuilder

    ''' <summary>
    ''' What the page editor and the predefined page builder share when they update a layout page:
    ''' reading attributes out of a tag's HTML, finding the code files that go with a layout file,
    ''' and the flags an update run keeps.
    ''' </summary>
    Public Class HTMLUpdator

        ''' <summary>The text of an empty special text item.</summary>
        Public Const SpecialText As String = ""

        Private _doNotInsertMarkers As Boolean
        Private _unsavedSnippetChanges As Boolean

        Public Sub New()
        End Sub

        ''' <summary>While True, an update leaves out the designer's GEN markers.</summary>
        Public Property DoNotInsertMarkers() As Boolean
            Get
                Return _doNotInsertMarkers
            End Get
            Set(ByVal value As Boolean)
                _doNotInsertMarkers = value
            End Set
        End Property

        ''' <summary>The HTML snippet editor holds changes not yet saved with the page.</summary>
        Public Property UnsavedSnippetChanges() As Boolean
            Get
                Return _unsavedSnippetChanges
            End Get
            Set(ByVal value As Boolean)
                _unsavedSnippetChanges = value
            End Set
        End Property

        ''' <summary>
        ''' The value of one attribute in a tag's HTML, its name matched without regard to case,
        ''' quoted with " or ' or not quoted: GetHtmlAttrib("Group", "&lt;GEN:GROUP NAME=""A"" Group='B'&gt;")
        ''' gives "B". "" when the tag has no such attribute.
        ''' </summary>
        Public Function GetHtmlAttrib(ByVal attributeName As String, ByVal tagHTML As String) As String
            If tagHTML Is Nothing OrElse attributeName = "" Then Return ""
            Dim pattern As String = "[\s<]" & Regex.Escape(attributeName) & "\s*=\s*(?:""(?<v>[^""]*)""|'(?<v>[^']*)'|(?<v>[^\s>""']+))"
            Dim found As Match = Regex.Match(tagHTML, pattern, RegexOptions.IgnoreCase)
            If found.Success Then Return found.Groups("v").Value
            Return ""
        End Function

        ''' <summary>
        ''' The code-behind file of a layout page: Orders\Show.html gives Orders\Show.aspx.vb, or
        ''' Show.aspx.cs in a C# application, Show.ascx.* for a user control. The first of these that
        ''' exists; a page without one gives the .aspx.vb path.
        ''' </summary>
        Public Function GetFilePathToSourceCode(ByVal layoutFilePath As String) As String
            Dim basePath As String = StripLayoutExtension(layoutFilePath)
            Return FirstExisting(New String() {basePath & ".aspx.vb", basePath & ".aspx.cs", basePath & ".ascx.vb", basePath & ".ascx.cs"})
        End Function

        ''' <summary>
        ''' The controls file of a layout page (Show.Controls.vb or .cs): beside the page, or under
        ''' the application's App_Code in the page's folder. The first that exists; else the
        ''' Show.Controls.vb beside the page.
        ''' </summary>
        Public Function GetFilePathToControlsCode(ByVal layoutFilePath As String) As String
            Dim basePath As String = StripLayoutExtension(layoutFilePath)
            Dim candidates As New ArrayList
            candidates.Add(basePath & ".Controls.vb")
            candidates.Add(basePath & ".Controls.cs")
            Dim appDir As String = Designer.SharedUtils.GetApplicationDirectory()
            If appDir <> "" AndAlso basePath.StartsWith(appDir, StringComparison.OrdinalIgnoreCase) Then
                Dim relative As String = basePath.Substring(appDir.Length).TrimStart("\"c, "/"c)
                Dim codeBase As String = Designer.SharedUtils.JoinPath(appDir, "App_Code", relative)
                candidates.Add(codeBase & ".Controls.vb")
                candidates.Add(codeBase & ".Controls.cs")
            End If
            Return FirstExisting(CType(candidates.ToArray(GetType(String)), String()))
        End Function

        Private Shared Function StripLayoutExtension(ByVal layoutFilePath As String) As String
            Dim extension As String = Path.GetExtension(layoutFilePath)
            If extension <> "" Then Return layoutFilePath.Substring(0, layoutFilePath.Length - extension.Length)
            Return layoutFilePath
        End Function

        Private Shared Function FirstExisting(ByVal candidates() As String) As String
            For Each candidate As String In candidates
                If File.Exists(candidate) Then Return candidate
            Next
            Return candidates(0)
        End Function

    End Class

End Namespace
