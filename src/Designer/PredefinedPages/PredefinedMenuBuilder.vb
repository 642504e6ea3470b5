Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports GalvaVik.Designer.ComponentDefinitions

Namespace Designer

    ''' <summary>
    ''' The application menu the wizard writes: one entry (text and page address) per line of the
    ''' menu layout, &lt;a href="../Orders/ShowOrdersTable.aspx"&gt;Orders&lt;/a&gt;, with the layout's
    ''' checksum in its component definition beside it (Menu.xml for Menu.html). A menu whose layout
    ''' no longer matches that checksum was edited outside the wizard and is read-only until the
    ''' user agrees to overwrite it.
    ''' </summary>
    Public Class PredefinedMenuBuilder

        Public Enum Actions
            Up
            Down
            Delete
        End Enum

        Private Shared ReadOnly EntryPattern As New Regex("<a\s+href=""([^""]*)""\s*>(.*?)</a>", RegexOptions.IgnoreCase)

        Private ReadOnly _MenuDestinationFullPathName As String
        Private ReadOnly _Theme As String
        Private ReadOnly _MenuTemplatePath As String
        Private ReadOnly _MenuPropertiesList As New ArrayList()
        Private _OverwriteReadonly As Boolean = False

        ''' <summary>The entries of the menu layout at menuPath (if it exists) are read at once.</summary>
        Public Sub New(ByVal menuPath As String, ByVal theme As String, ByVal menuTemplatePath As String)
            _MenuDestinationFullPathName = menuPath
            _Theme = theme
            _MenuTemplatePath = menuTemplatePath
            Refresh()
        End Sub

        Public ReadOnly Property MenuDestinationFullPathName() As String
            Get
                Return _MenuDestinationFullPathName
            End Get
        End Property

        ''' <summary>The entries, MenuProperties in menu order.</summary>
        Public ReadOnly Property MenuPropertiesList() As ArrayList
            Get
                Return _MenuPropertiesList
            End Get
        End Property

        Public Property OverwriteReadonly() As Boolean
            Get
                Return _OverwriteReadonly
            End Get
            Set(ByVal Value As Boolean)
                _OverwriteReadonly = Value
            End Set
        End Property

        ''' <summary>True when the menu layout was changed outside the wizard and no overwrite was agreed.</summary>
        Public ReadOnly Property IsReadonly() As Boolean
            Get
                If _OverwriteReadonly OrElse Not File.Exists(_MenuDestinationFullPathName) Then Return False
                Dim cdfPath As String = Path.ChangeExtension(_MenuDestinationFullPathName, ".xml")
                If Not File.Exists(cdfPath) Then Return False
                Dim cdf As New ComponentDefinition(cdfPath)
                If Not cdf.IsSelfAttributeExisting("CheckSum") Then Return False
                Return cdf.GetSelfAttribute("CheckSum") <> PredefinedPageManger.GetCheckSum(File.ReadAllText(_MenuDestinationFullPathName))
            End Get
        End Property

        ''' <summary>Reads the entries of the menu layout again (none when it does not exist).</summary>
        Public Sub Refresh()
            _MenuPropertiesList.Clear()
            If _MenuDestinationFullPathName Is Nothing OrElse Not File.Exists(_MenuDestinationFullPathName) Then Return
            For Each m As Match In EntryPattern.Matches(File.ReadAllText(_MenuDestinationFullPathName))
                _MenuPropertiesList.Add(New MenuProperties(WebUtility.HtmlDecode(m.Groups(2).Value), WebUtility.HtmlDecode(m.Groups(1).Value)))
            Next
        End Sub

        Public Sub AddMenu(ByVal menuProps As MenuProperties)
            _MenuPropertiesList.Add(menuProps)
        End Sub

        Public Sub AddMenuAt(ByVal index As Integer, ByVal menuProps As MenuProperties)
            _MenuPropertiesList.Insert(index, menuProps)
        End Sub

        ''' <summary>Moves the entry at index one up or down, or deletes it; a move past either end does nothing.</summary>
        Public Sub Update(ByVal action As Actions, ByVal index As Integer)
            Select Case action
                Case Actions.Delete
                    _MenuPropertiesList.RemoveAt(index)
                Case Actions.Up
                    If index > 0 Then Swap(index, index - 1)
                Case Actions.Down
                    If index < _MenuPropertiesList.Count - 1 Then Swap(index, index + 1)
            End Select
        End Sub

        ''' <summary>Orders the entries by their text.</summary>
        Public Sub Sort()
            Dim texts(_MenuPropertiesList.Count - 1) As String
            Dim entries() As Object = _MenuPropertiesList.ToArray()
            For i As Integer = 0 To entries.Length - 1
                texts(i) = CType(entries(i), MenuProperties).MenuText
            Next
            Array.Sort(texts, entries, StringComparer.CurrentCultureIgnoreCase)
            _MenuPropertiesList.Clear()
            _MenuPropertiesList.AddRange(entries)
        End Sub

        ''' <summary>
        ''' Adds an entry for each page given that has a menu name and no entry yet, then writes
        ''' the menu layout and its checksum. A read-only menu is left as it is.
        ''' </summary>
        Public Sub Process(ByVal pages() As PreDefinedPageProperties)
            If pages IsNot Nothing Then
                For Each page As PreDefinedPageProperties In pages
                    If page.MenuName <> "" AndAlso Not HasEntryFor(page.RedirectURL) Then
                        AddMenu(New MenuProperties(page.MenuName, page.RedirectURL))
                    End If
                Next
            End If
            If IsReadonly Then Return

            Dim html As New StringBuilder()
            html.Append("<div class=""Menu"">").Append(ControlChars.CrLf)
            For Each menu As MenuProperties In _MenuPropertiesList
                html.Append("<a href=""").Append(WebUtility.HtmlEncode(menu.RedirectURL)).Append(""">").Append(WebUtility.HtmlEncode(menu.MenuText)).Append("</a>").Append(ControlChars.CrLf)
            Next
            html.Append("</div>").Append(ControlChars.CrLf)

            Directory.CreateDirectory(Path.GetDirectoryName(_MenuDestinationFullPathName))
            File.WriteAllText(_MenuDestinationFullPathName, html.ToString())
            Dim cdfPath As String = Path.ChangeExtension(_MenuDestinationFullPathName, ".xml")
            Dim cdf As New ComponentDefinition(cdfPath)
            cdf.CreateOrUpdateSelfAttribute("CheckSum", PredefinedPageManger.GetCheckSum(html.ToString()))
            cdf.PrintToFile(cdfPath)
            _OverwriteReadonly = False
        End Sub

        Private Function HasEntryFor(ByVal url As String) As Boolean
            For Each menu As MenuProperties In _MenuPropertiesList
                If String.Compare(menu.RedirectURL, url, True) = 0 Then Return True
            Next
            Return False
        End Function

        Private Sub Swap(ByVal a As Integer, ByVal b As Integer)
            Dim held As Object = _MenuPropertiesList(a)
            _MenuPropertiesList(a) = _MenuPropertiesList(b)
            _MenuPropertiesList(b) = held
        End Sub

    End Class

End Namespace
