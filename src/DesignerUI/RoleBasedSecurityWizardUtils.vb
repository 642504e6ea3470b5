Imports System.IO
Imports System.Xml
Imports GalvaVik.Designer

Namespace DesignerUI
    ''' <summary>
    ''' Helpers shared by the steps of the application security wizard: page folders and names of
    ''' the sign-in and sign-out pages, their template lists and menu texts, and the field lists of
    ''' the user and roles tables.
    ''' </summary>
    Friend Class RoleBasedSecurityWizardUtils

        ''' <summary>The whole text of a page layout file.</summary>
        Friend Shared Function GetLayoutHTML(ByVal layoutFullPath As String) As String
            Return CommonUtils.ReadTextFile(layoutFullPath)
        End Function

        ''' <summary>
        ''' Asks for a folder, starting at startFolder (or the application folder when it is
        ''' blank). Nothing when the user cancels.
        ''' </summary>
        Friend Shared Function GetTargetFolder(ByVal instructions As String, ByVal startFolder As String, ByVal showNewFolderButton As Boolean) As String
            Dim dialog As New FolderBrowserDialog()
            dialog.Description = instructions
            dialog.ShowNewFolderButton = showNewFolderButton
            If startFolder Is Nothing OrElse startFolder.Trim() = "" Then startFolder = ApplicationFunctions.GetApplicationDirectory()
            dialog.SelectedPath = startFolder
            If dialog.ShowDialog() = DialogResult.OK Then Return dialog.SelectedPath
            Return Nothing
        End Function

        ''' <summary>
        ''' A page folder is valid when it exists and lies in the open application's folder.
        ''' </summary>
        Friend Shared Function ValidateTargetFolder(ByVal folder As String) As Boolean
            If folder Is Nothing OrElse folder.Trim() = "" OrElse Not Directory.Exists(folder) Then Return False
            Dim appDir As String = ApplicationFunctions.GetApplicationDirectory()
            If appDir Is Nothing OrElse appDir = "" Then Return False
            Dim full As String = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar)
            Dim root As String = Path.GetFullPath(appDir).TrimEnd(Path.DirectorySeparatorChar)
            Return String.Equals(full, root, StringComparison.OrdinalIgnoreCase) OrElse _
                full.StartsWith(root & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Splits a stored page ("Security/SignIn.aspx", relative to the application folder, or a
        ''' full path) into its full folder and its file name without extension.
        ''' </summary>
        Friend Shared Sub InferPageProperties(ByVal page As String, ByRef targetFolder As String, ByRef fileName As String)
            Dim fullPath As String = page.Replace("/"c, Path.DirectorySeparatorChar).Replace("\"c, Path.DirectorySeparatorChar)
            If Not Path.IsPathRooted(fullPath) Then
                fullPath = Path.Combine(ApplicationFunctions.GetApplicationDirectory(), fullPath.TrimStart(Path.DirectorySeparatorChar))
            End If
            targetFolder = Path.GetDirectoryName(fullPath)
            fileName = Path.GetFileNameWithoutExtension(fullPath)
        End Sub

        ''' <summary>
        ''' The title of the application menu's site map node that links to the page; Nothing when
        ''' the menu has no such entry.
        ''' </summary>
        Friend Shared Function GetMenuText(ByVal pageFullPath As String) As String
            ' Menu.html has its site map beside it, Menu.sitemap.
            Dim menuLayout As String = AppWizardUtils.GetCurrentMenuLayoutFullPath()
            If menuLayout = "" Then Return Nothing
            Dim sitemap As String = Path.ChangeExtension(menuLayout, ".sitemap")
            If Not File.Exists(sitemap) Then Return Nothing
            Dim appDir As String = ApplicationFunctions.GetApplicationDirectory().TrimEnd("\"c, "/"c)
            Dim relative As String = pageFullPath
            If relative.StartsWith(appDir, StringComparison.OrdinalIgnoreCase) Then relative = relative.Substring(appDir.Length)
            relative = relative.Replace("\"c, "/"c).TrimStart("/"c)
            Dim doc As New XmlDocument()
            doc.Load(sitemap)
            For Each node As XmlElement In doc.GetElementsByTagName(SiteMapBuilder.NodeElementName)
                Dim url As String = node.GetAttribute(SiteMapBuilder.UrlAttributeName).Replace("\"c, "/"c).TrimStart("~"c, "."c, "/"c)
                If url <> "" AndAlso String.Equals(url, relative, StringComparison.OrdinalIgnoreCase) Then
                    Return node.GetAttribute(SiteMapBuilder.TitleAttributeName)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Fills the list with the layout templates (.html) of the theme's folder and of the Common
        ''' theme whose path holds the kind ("Sign In" matches "Security\SignIn.html"), each a
        ''' ListItem of its name and its path relative to the theme folder, and selects the current
        ''' template when it is among them.
        ''' </summary>
        Friend Shared Sub InitializeTemplateList(ByVal list As ListBox, ByVal theme As String, ByVal currentTemplate As String, ByVal kind As String)
            list.Items.Clear()
            Dim key As String = kind.Replace(" ", "")
            Dim current As String = ""
            If currentTemplate IsNot Nothing Then current = currentTemplate.Replace("/", "\")
            Dim seen As New ArrayList()
            For Each themeName As String In New String() {theme, "Common"}
                If themeName Is Nothing OrElse themeName = "" Then Continue For
                Dim root As String = SharedUtils.GetDesignThemesPath(themeName, "")
                If Not Directory.Exists(root) Then Continue For
                Dim files As String() = Directory.GetFiles(root, "*.html", SearchOption.AllDirectories)
                Array.Sort(files, StringComparer.OrdinalIgnoreCase)
                For Each templateFile As String In files
                    Dim relative As String = templateFile.Substring(root.Length).Replace(Path.DirectorySeparatorChar, "\"c).TrimStart("\"c)
                    If relative.Replace(" ", "").IndexOf(key, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                    If seen.Contains(relative.ToUpperInvariant()) Then Continue For
                    seen.Add(relative.ToUpperInvariant())
                    Dim item As New System.Web.UI.WebControls.ListItem(Path.GetFileNameWithoutExtension(templateFile), relative)
                    Dim index As Integer = list.Items.Add(item)
                    If current <> "" AndAlso String.Equals(relative, current, StringComparison.OrdinalIgnoreCase) Then
                        list.SelectedIndex = index
                    End If
                Next
            Next
        End Sub

        ''' <summary>Fills the combo with the field names of the list, as ListItems, which the steps read back.</summary>
        Friend Shared Sub PopulateFieldList(ByVal fieldList As ArrayList, ByVal combo As ComboBox, ByVal clearList As Boolean, ByVal sortList As Boolean)
            If clearList Then combo.Items.Clear()
            Dim names As New ArrayList()
            If fieldList IsNot Nothing Then
                For Each field As Object In fieldList
                    If field IsNot Nothing Then names.Add(field.ToString())
                Next
            End If
            If sortList Then names.Sort(StringComparer.OrdinalIgnoreCase)
            For Each name As String In names
                Dim item As New System.Web.UI.WebControls.ListItem(name, name)
                If Not combo.Items.Contains(item) Then combo.Items.Add(item)
            Next
        End Sub

        ''' <summary>Selects the first field whose name holds one of the words, in the order given.</summary>
        Private Shared Sub FindLikelyField(ByVal combo As ComboBox, ByVal ParamArray words As String())
            For Each word As String In words
                For i As Integer = 0 To combo.Items.Count - 1
                    If combo.Items(i).ToString().Replace("_", "").IndexOf(word, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        combo.SelectedIndex = i
                        Return
                    End If
                Next
            Next
        End Sub

        Friend Shared Sub FindLikelyUserNameField(ByVal combo As ComboBox)
            FindLikelyField(combo, "UserName", "LoginName", "Login", "Email", "Name")
        End Sub

        Friend Shared Sub FindLikelyPasswordField(ByVal combo As ComboBox)
            FindLikelyField(combo, "Password", "Pwd", "Pass")
        End Sub

        Friend Shared Sub FindLikelyUserIDField(ByVal combo As ComboBox)
            FindLikelyField(combo, "UserID", "UserKey", "User")
        End Sub

        Friend Shared Sub FindLikelyRoleIDField(ByVal combo As ComboBox)
            FindLikelyField(combo, "RoleID", "RoleName", "Role")
        End Sub

    End Class
End Namespace
