' Holds shared helpers for the designer workspace: setting a tab's icon from a file's Windows
' icon, making sure a tab hosts the application work area, finding or creating the page-properties
' editor, and sorting file paths into kinds (code-behind, SQL script, SQL object file, page or
' control). Most path tests uppercase both sides with StringUtils.InvariantUCase before comparing,
' so they ignore case. Several tests also ask Designer.DesignerContext for the project's code
' language, framework flags and directories. The instance part keeps the design and preview
' panels, exposed through read-only properties, and a dirty flag. RefreshDesignView flushes the
' design panel's dirty bit before it imports the code telescope.
Option Strict Off
Option Explicit On

Imports BaseClasses.Utils
Imports System.IO
Imports System.Globalization

Namespace DesignerUI
Friend Partial Class DesignWorkspace
    Inherits System.Windows.Forms.UserControl

#Region "Variables and Constants Declarations"
    Private WithEvents MainFormInstance As Main.MainForm

    ''' <summary>
    ''' Backing field for StartPage; the property returns it unchanged.
    ''' </summary>
    Friend DesignPanel As StartPageControl
    ''' <summary>
    ''' Backing field for CodeTelescope; the property returns it unchanged.
    ''' </summary>
    Friend PreviewPanel As CodeTelescopeControl
    Friend IconImageList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Shared, so one value serves every workspace instance.
    ''' </summary>
    Friend Shared DefaultTabIconName As String
    ''' <summary>
    ''' Backing field for IsDirty; the property reads and writes it with no other side effect.
    ''' </summary>
    Friend DirtyFlag As Boolean

    ''' <summary>
    ''' Names and type strings used to find pages and controls; GetPropertiesPage looks the editor
    ''' up by PagePropertiesSourcePageName.
    ''' </summary>
    Friend Shared ReadOnly PagePropertiesSourcePageType As String = "GalvaVik.DesignerUI.PagePropertiesSourcePage"
    Friend Shared ReadOnly PagePropertiesSourcePageName As String = "PagePropertiesSourcePage"
    Friend Shared ReadOnly ApplicationWorkAreaType As String = "GalvaVik.DesignerUI.ApplicationWorkArea"

    Friend Shared ReadOnly PagePropertiesPageType As String = "GalvaVik.DesignerUI.PagePropertiesPage"
    Friend Shared ReadOnly PagePropertiesPageName As String = "PagePropertiesPage"

    ''' <summary>
    ''' EnsureWorkArea compares a tab's first control Name against WorkAreaControlName to decide
    ''' whether to rebuild the tab.
    ''' </summary>
    Friend Shared ReadOnly DesignAndPreviewTabName As String = "tabpageDesignAndPreview"
    Friend Shared ReadOnly LayoutSourceTabName As String = "tabpageLayoutSource"
    Friend Shared ReadOnly WorkAreaControlName As String = "usrWorkArea"

    ''' <summary>
    ''' Shared status strings, each starting as "ok".
    ''' </summary>
    Friend Shared PrimaryStatus As String = "ok"
    Friend Shared SecondaryStatus As String = "ok"
    Friend Shared m_pageIDUpdateFile As String = "ok"

    Friend Shared ReadOnly RegistrationToken As String = "YOUR_REGISTRATION_TOKEN"
    Friend Shared ReadOnly FormatVersion As String = "3"
    Friend Shared DefaultSelection As String = "0"

    Friend ReadOnly Property StartPage() As StartPageControl
        Get
            Return DesignPanel
        End Get
    End Property

    Friend Property IsDirty() As Boolean
        Get
            Return DirtyFlag
        End Get
        Set(ByVal value As Boolean)
            DirtyFlag = value
        End Set
    End Property

    Friend ReadOnly Property CodeTelescope() As CodeTelescopeControl
        Get
            Return PreviewPanel
        End Get
    End Property

    ''' <summary>
    ''' Resolves the Windows icon for strFilePath, draws it into a bitmap, turns that into an HICON
    ''' and gives the tab a clone of the resulting Icon. The temporary Icon is disposed at End Using
    ''' and its handle is destroyed in Finally, so the tab must hold the clone.
    ''' </summary>
    Friend Overloads Shared Sub SetTabIcon(ByRef theTab As Crownwood.DotNetMagic.Controls.TabPage, ByVal strFilePath As String, ByVal nType As Integer)
        Dim theBitmap As Bitmap = Nothing
        Dim hIcon As IntPtr = IntPtr.Zero

        Try
            Dim theImage As System.Drawing.Image
            Dim tabIcon As String = FileUtils.GetWindowsFileIcon(strFilePath)
            theImage = Main.MainForm.GetBitMapIcon(tabIcon)
            theBitmap = New Bitmap(theImage)
            hIcon = theBitmap.GetHicon()
            Using tempIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon)
                theTab.Icon = CType(tempIcon.Clone(), System.Drawing.Icon)
            End Using

        Catch ex As System.Exception
            ' On any failure the tab loses its icon and falls back to image index 1.
            theTab.Icon = Nothing
            theTab.ImageIndex = 1

        Finally
            ' Runs on success and on failure. The bitmap is disposed, and the HICON from GetHicon
            ' is released through DestroyIcon, because Icon.FromHandle does not take ownership of
            ' the handle.
            If theBitmap IsNot Nothing Then
                theBitmap.Dispose()
            End If
            theBitmap = Nothing
            If hIcon <> IntPtr.Zero Then
                DestroyIcon(hIcon)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' P/Invoke declaration for user32 DestroyIcon, which frees the handle made by GetHicon.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll")> _
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Rebuilds the tab only when it is empty or its first control is not named
    ''' WorkAreaControlName; an existing work area is left alone. Clear removes the old controls
    ''' from the tab, and Suspend/ResumeLayout batch the swap into one layout pass.
    ''' </summary>
    Friend Overloads Shared Sub EnsureWorkArea(ByRef theTab As Crownwood.DotNetMagic.Controls.TabPage)
        Dim tempWorkArea As ApplicationWorkAreaControl = Nothing
        If theTab.Controls.Count = 0 OrElse Not theTab.Controls(0).Name = WorkAreaControlName Then
            tempWorkArea = ConfigUtilities.CreatePageForApplicationWorkArea()
            theTab.SuspendLayout()
            theTab.Controls.Clear()
            theTab.Controls.Add(tempWorkArea)
            theTab.ResumeLayout()
        End If
        tempWorkArea = Nothing
    End Sub

    ''' <summary>
    ''' Looks the editor up by name through ConfigUtilities.FindPage. If nothing is found, it builds
    ''' a new fill-docked PageEditorControl, creates the source page and sets up the new control's
    ''' combo boxes, then returns it. CType throws if the found page is not a PageEditorControl.
    ''' </summary>
    Friend Overloads Shared Function GetPropertiesPage(ByVal theTab As Crownwood.DotNetMagic.Controls.TabPage) As PageEditorControl

        Dim pagePropertiesPage As PageEditorControl
        pagePropertiesPage = CType(ConfigUtilities.FindPage(PagePropertiesSourcePageName), PageEditorControl)

        If IsNothing(pagePropertiesPage) Then
            pagePropertiesPage = New PageEditorControl(False, True)
            pagePropertiesPage.Dock = DockStyle.Fill

            ConfigUtilities.CreatePagePagePropertiesSourcePage()

            ConfigUtilities.SetUpComboBoxesOnPage(pagePropertiesPage)

        End If
        Return pagePropertiesPage
    End Function

    ''' <summary>
    ''' Checks in order: code-behind markers anywhere in the name, which return True without
    ''' touching disk; then, for .aspx or .ascx names, the file itself and then its .html sibling;
    ''' last, the name plus the project's code extension. Example: "C:\app\Home.aspx" not on disk
    ''' leads to a check of "C:\app\Home.html", then "C:\app\Home.aspx.vb" in a VB project.
    ''' </summary>
    Friend Shared Function CodeFileExists(ByVal strFile As String) As Boolean

        ' IndexOf tests containment, not a suffix, so the marker may sit anywhere in the path.
        If (StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".controls.vb")) >= 0 OrElse _
        StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".controls.cs")) >= 0) Then
            Return True
        End If

        If (StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".aspx.vb")) >= 0 OrElse _
        StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".aspx.cs")) >= 0 OrElse _
        StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".ascx.vb")) >= 0 OrElse _
        StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".ascx.cs")) >= 0) Then
            Return True
        End If

        Dim bAdd As Boolean = False

        If (StringUtils.InvariantUCase(strFile).EndsWith(StringUtils.InvariantUCase(".aspx")) OrElse _
                StringUtils.InvariantUCase(strFile).EndsWith(StringUtils.InvariantUCase(".ascx"))) Then
            bAdd = True
        End If

        If bAdd Then

            If System.IO.File.Exists(strFile) Then Return True

            Dim nPos As Integer
            Dim strAspxName As String

            ' bAdd is True only when the name ends in .aspx or .ascx, so one of these searches
            ' finds a match and nPos is not negative.
            nPos = StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".aspx"))
            If nPos < 0 Then
                nPos = StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".ascx"))
            End If
            ' ".aspx" and ".ascx" are both five characters, so removing the length of ".ascx"
            ' removes whichever one matched before ".html" is inserted.
            strAspxName = strFile.Remove(nPos, StringUtils.InvariantUCase(".ascx").Length).Insert(nPos, ".html")
            If System.IO.File.Exists(strAspxName) Then Return True
        End If

        ' Any language other than VB gets ".cs".
        If Designer.DesignerContext.GetCodeLanguage() = System.Management.CodeLanguage.VB Then
            strFile = strFile & ".vb"
        Else
            strFile = strFile & ".cs"
        End If
        If System.IO.File.Exists(strFile) Then Return True

        Return False

    End Function

    ''' <summary>
    ''' A .controls code file maps to its page path through GetAspxFromControlPath, and then ".vb"
    ''' and ".cs" are stripped. A page or control code-behind just has them stripped, e.g.
    ''' "Home.aspx.vb" becomes "Home.aspx". Any other name is returned unchanged.
    ''' </summary>
    Friend Overloads Shared Function StripCodeExtension(ByVal strFile As String) As String

        'Remove the extention 
        Dim strNameWithoutExtention As String

        If (StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".controls.vb")) >= 0 OrElse _
                StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".controls.cs")) >= 0) Then
            strNameWithoutExtention = StringUtils.InvariantReplace(StringUtils.InvariantReplace(Designer.DesignerContext.GetAspxFromControlPath(strFile), ".vb", ""), ".cs", "")

        ElseIf (StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".aspx.vb")) >= 0 OrElse _
                StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".aspx.cs")) >= 0 OrElse _
                StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".ascx.vb")) >= 0 OrElse _
                StringUtils.InvariantUCase(strFile).IndexOf(StringUtils.InvariantUCase(".ascx.cs")) >= 0) Then
            strNameWithoutExtention = StringUtils.InvariantReplace(StringUtils.InvariantReplace(strFile, ".vb", ""), ".cs", "")
        Else
            strNameWithoutExtention = strFile
        End If

        Return strNameWithoutExtention

    End Function

    ''' <summary>
    ''' Returns True for a path inside the template directory unless it ends in sqltable, sqlview or
    ''' sqlquery plus the project's code extension. Paths outside that directory give False.
    ''' Example: ".../sqlview.vb" in the template directory of a VB project with both framework
    ''' flags False gives False.
    ''' </summary>
    Friend Overloads Shared Function IsNotSqlObject(ByVal strFileCompare As String) As Boolean

        Dim strControlsFolder As String = Designer.DesignerContext.GetTemplateDirectory()

        If StringUtils.InvariantUCase(strFileCompare).IndexOf(StringUtils.InvariantUCase(strControlsFolder)) >= 0 Then
            ' Either framework flag makes any path in the folder count, whatever its name.
            If Designer.DesignerContext.IsFrameworkVersionTwo() OrElse Designer.DesignerContext.FrameworkInfo() Then Return True

            Dim strExt As String = ""
            If Designer.DesignerContext.GetCodeLanguage() = System.Management.CodeLanguage.CSharp Then
                strExt = ".cs"
            Else
                strExt = ".vb"
            End If

            Dim strPath1, strPath2, strPath3, strPath4 As String
            strPath1 = StringUtils.InvariantUCase(strFileCompare)
            strPath2 = StringUtils.InvariantUCase("sqltable" & strExt)
            strPath3 = StringUtils.InvariantUCase("sqlview" & strExt)
            strPath4 = StringUtils.InvariantUCase("sqlquery" & strExt)

            If Not strPath1.EndsWith(strPath2) AndAlso _
                Not strPath1.EndsWith(strPath3) AndAlso _
                Not strPath1.EndsWith(strPath4) Then
                Return True
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' A null path or a missing file gives False before the .sql ending is tested.
    ''' </summary>
    Friend Overloads Shared Function IsSqlScript(ByVal strFileCompare As String) As Boolean

        If IsNothing(strFileCompare) OrElse Not File.Exists(strFileCompare) Then
            Return False
        End If

        If StringUtils.InvariantUCase(strFileCompare).EndsWith(StringUtils.InvariantUCase(".sql")) Then
            'sql query file
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Mirrors IsNotSqlObject, but the file must exist and sit in the base directory, and a name
    ''' ending in sqltable, sqlview or sqlquery plus the code extension gives True.
    ''' </summary>
    Friend Overloads Shared Function IsSqlObjectFile(ByVal strFileCompare As String) As Boolean

        If Not File.Exists(strFileCompare) Then
            Return False
        End If

        Dim strControlsFolder As String = Designer.DesignerContext.GetBaseDirectory()

        If StringUtils.InvariantUCase(strFileCompare).IndexOf(StringUtils.InvariantUCase(strControlsFolder)) >= 0 Then
            ' Either framework flag makes any existing file in the base directory count as a SQL
            ' object file.
            If Designer.DesignerContext.IsFrameworkVersionTwo() OrElse Designer.DesignerContext.FrameworkInfo() Then Return True

            Dim strExt As String = ""
            If Designer.DesignerContext.GetCodeLanguage() = System.Management.CodeLanguage.CSharp Then
                strExt = ".cs"
            Else
                strExt = ".vb"
            End If

            Dim strPath1, strPath2, strPath3, strPath4 As String
            strPath1 = StringUtils.InvariantUCase(strFileCompare)
            strPath2 = StringUtils.InvariantUCase("sqltable" & strExt)
            strPath3 = StringUtils.InvariantUCase("sqlview" & strExt)
            strPath4 = StringUtils.InvariantUCase("sqlquery" & strExt)

            If strPath1.EndsWith(strPath2) OrElse _
                    strPath1.EndsWith(strPath3) OrElse _
                    strPath1.EndsWith(strPath4) Then
                Return True
            End If
        End If

        Return False

    End Function

#End Region

    ''' <summary>
    ''' Builds an active node with image indices 0 and stores the file name in Tag, so handlers can
    ''' get the path back from the node.
    ''' </summary>
    Friend Shared Function CreateTreeNode(ByVal strFileName As String, ByVal nodeType As TypedTreeNode.TreeNodeType) As TypedTreeNode
        Dim newNode As TypedTreeNode = Nothing

        newNode = New TypedTreeNode(strFileName, 0, 0, nodeType, TypedTreeNode.TreeNodeStatusType.Active)

        newNode.Tag = strFileName
        Return newNode

    End Function

    ''' <summary>
    ''' Returns quietly when the tab or node is Nothing. A disposed StartFocus is cleared so Focus
    ''' does not target it, and any focus exception is swallowed. The tab's contents are then
    ''' replaced by a single label that names the node.
    ''' </summary>
    Friend Shared Sub ShowNoSourceMessage(ByVal theTab As Crownwood.DotNetMagic.Controls.TabPage, ByVal theNode As TypedTreeNode)
        If IsNothing(theTab) Then Return
        If IsNothing(theNode) Then Return

        If Not theTab.StartFocus Is Nothing AndAlso theTab.StartFocus.IsDisposed Then
            theTab.StartFocus = Nothing
        End If

        Try
            theTab.Focus()
        Catch e As Exception
        End Try

        theTab.Controls.Clear()

        Dim lblMessage As New Label()
        lblMessage.Location = New Point(20, 40)
        lblMessage.Name = "lblNoSourceView"
        lblMessage.Size = New Size(400, 86)
        lblMessage.Text = "No code customizations may be done yet for " & theNode.Text & ".  You must first build your application."

        theTab.Controls.Add(lblMessage)

    End Sub

    ''' <summary>
    ''' Maps a .aspx, .ascx or .xml name to its .html form, then probes siblings in the order .aspx,
    ''' .ascx, .xml. It returns True only when the name resolves to a page. Extension tests here are
    ''' case-sensitive. Example: "Orders.xml" with no .aspx or .ascx on disk, whose xml path string
    ''' contains "&lt;Type&gt;Page&lt;/Type", gives True.
    ''' </summary>
    Private Function IsDesignerProjectOrSqlFile_New(ByVal strfileName As String) As Boolean

        If IsNothing(strfileName) Then Return False

        Dim strCompareFile As String = strfileName

        If strCompareFile.EndsWith(".aspx") Then
            strCompareFile = strCompareFile.Replace(".aspx", ".html")
        End If
        If strCompareFile.EndsWith(".ascx") Then
            strCompareFile = strCompareFile.Replace(".ascx", ".html")
        End If
        If strCompareFile.EndsWith(".xml") Then
            strCompareFile = strCompareFile.Replace(".xml", ".html")
        End If

        Dim strHTMLFileName As String = strCompareFile

        Dim delAspxFile As String
        Dim delAscxFile As String
        Dim delXmlFile As String

        Dim bIsPage As Boolean
        Dim bIsCtrl As Boolean

        bIsPage = False
        bIsCtrl = False

        Dim bReturn As Boolean = False

        ' An empty name gives False.
        If strHTMLFileName = "" Then
            Return bReturn
        End If

        ' Preview files, marked by their suffix or the preview token, are never treated as pages.
        If strCompareFile.EndsWith(".preview.html") OrElse _
            strCompareFile.IndexOf("%isd_page_preview%_") >= 0 Then

            bReturn = False

        Else

            delAspxFile = strHTMLFileName.Replace(".html", ".aspx")
            delAscxFile = strHTMLFileName.Replace(".html", ".ascx")
            delXmlFile = strHTMLFileName.Replace(".html", ".xml")

            If System.IO.File.Exists(delAspxFile) Then
                bIsPage = True
            ElseIf System.IO.File.Exists(delAscxFile) Then
                bIsCtrl = True
            ElseIf System.IO.File.Exists(delXmlFile) Then
                ' Reached only when neither the .aspx nor the .ascx sibling exists; the string
                ' returned for the xml path is searched for the page marker.
                Dim doc As String = Designer.DesignerUtilities.ToDisplayPath(delXmlFile)
                If (doc.IndexOf("<Type>Page</Type") >= 0) Then
                    bIsPage = True
                Else
                    bIsCtrl = True
                End If

            End If

            ' These two selector names are forced to count as neither page nor control.
            If strCompareFile.ToUpper(CultureInfo.InvariantCulture).EndsWith("DATESELECTOR.HTML") OrElse strCompareFile.ToUpper(CultureInfo.InvariantCulture).EndsWith("LARGELISTSELECTOR.HTML") Then
                bIsPage = False
                bIsCtrl = False
            End If

            If bIsPage Then
                bReturn = True
            ElseIf bIsCtrl Then
                bReturn = False
            Else
                bReturn = False
            End If
        End If

        Return bReturn

    End Function

    ''' <summary>
    ''' The dirty bit is flushed before the code telescope is imported.
    ''' </summary>
    Friend Sub RefreshDesignView()
        DesignPanel.FlushDirtyBit()
        ConfigUtilities.ImportDesignerCodeTelescope()
    End Sub

    ''' <summary>
    ''' Values count from 0 in declared order: Design 0, Layout 1, Page 2, Control 3.
    ''' </summary>
    Friend Enum Tabs
        Design
        Layout
        Page
        Control
    End Enum

End Class
End Namespace
