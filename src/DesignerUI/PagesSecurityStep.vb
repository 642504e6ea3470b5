Imports GalvaVik.Designer.SchemaManagement
Imports System.Windows.Forms
Imports System.IO
Imports GalvaVik.Designer
Imports BaseClasses.Utils

Namespace DesignerUI
Partial Public Class PagesSecurityStep
    Inherits TSWizards.BaseStep

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _dgPagesDesignWidth = dgPages.Width
        InitializeUserControls()
    End Sub

    ' Enumeration for columns in data grid
    Private Enum PageGridColumns
        ''' <summary>
        ''' These values are used as column positions in dgPages(row, column), so their order must
        ''' match the order the column styles are added in InitializeDataGrid.
        ''' </summary>
        Selected                'Checkbox
        PageName                'Page name
        FolderName              'Page path relative to the application directory
        Permissions             'Permissions display string
        PermissionsChanged      'Whether the permissions have been changed
        PermissionsCode         'Permissions code (empty, NO_ACCESS, or list of roles)
        InitialPermissions      'Permissions page had before anything has been changed
        PagePath                'Layout HTML page path
    End Enum

#Region "Member variables"
    ' Flag to indicate that the page data grid has been initialized and data source loaded.
    Private PageTableInitialized As Boolean = False
    ' Width needed for the permissions column
    Private _permissionsColWidth As Integer = 0
    ' Designed width of the page grid
    Private _dgPagesDesignWidth As Integer = 0
#End Region

#Region "Properties"
    Public Property RolesStepRoleTable() As String
        Get
            Return _rolesStepRoleTable
        End Get
        Set(ByVal Value As String)
            _rolesStepRoleTable = Value
        End Set
    End Property
    Private _rolesStepRoleTable As String

    Public Property RolesStepRoleFieldId() As String
        Get
            Return _rolesStepRoleFieldId
        End Get
        Set(ByVal Value As String)
            _rolesStepRoleFieldId = Value
        End Set
    End Property
    Private _rolesStepRoleFieldId As String

    Public Property RolesTableDefinition() As XmlTableDefinition
        Get
            Return _rolesTableDefinition
        End Get
        Set(ByVal Value As XmlTableDefinition)
            _rolesTableDefinition = Value
        End Set
    End Property
    Private _rolesTableDefinition As XmlTableDefinition

    Public Property UserTableDefinition() As Definition
        Get
            Return _userTableDefinition
        End Get
        Set(ByVal Value As Definition)
            _userTableDefinition = Value
        End Set
    End Property
    Private _userTableDefinition As Definition

    ' Role table DB Connection
    Public Property RoleTableDBConnection() As BaseClasses.Configuration.DatabaseConnection
        Get
            Return _dbConn
        End Get
        Set(ByVal Value As BaseClasses.Configuration.DatabaseConnection)
            _dbConn = Value
        End Set
    End Property
    Private _dbConn As BaseClasses.Configuration.DatabaseConnection

#End Region

#Region "Utility methods"

    Private Sub InitializeUserControls()

        ' Placed below the "Grant access to:" label. It must exist before any role code is
        ' converted to text.
        SecuritySettings1 = New SecuritySettings
        With SecuritySettings1
            .Location = New System.Drawing.Point(0, 16)
            .Size = New System.Drawing.Size(300, 248)
            .TabIndex = 5
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        End With
        pnlSecurity.Controls.Add(SecuritySettings1)

    End Sub

    Private Sub InitializeDataGrid()
        Dim table As DataTable = GetPageGridSource()
        Dim iView As DataView

        iView = table.DefaultView
        iView.AllowNew = False
        iView.ApplyDefaultSort = False      ' not by the key (the page's path)
        iView.Sort = "PageName"             ' by file name

        dgPages.DataSource = iView

        ' All row loops use pageCount. It is set only here, which is valid because the grid is
        ' loaded once and rows are never added.
        pageCount = table.Rows.Count
        ' Without pages (an application not built yet) the grid takes no focus: Mono's DataGrid
        ' ends the edit of a first row that does not exist when it loses the focus, and throws.
        dgPages.Enabled = (pageCount > 0)

        Dim myTableStyle As DataGridTableStyle = New DataGridTableStyle
        ' The style applies only to a bound table named "Pages". The resize and show-folders
        ' handlers also look it up by this name.
        myTableStyle.MappingName = "Pages"

        Dim btsCheckBox As DataGridBoolColumn = New DataGridBoolColumn
        btsCheckBox.MappingName = "select"
        btsCheckBox.HeaderText = ""
        btsCheckBox.Width = 30
        btsCheckBox.AllowNull = False
        myTableStyle.GridColumnStyles.Add(btsCheckBox)

        Dim btsTextboxPageName As DataGridTextBoxColumn = New DataGridTextBoxColumn
        btsTextboxPageName.MappingName = "PageName"
        btsTextboxPageName.HeaderText = "Page"
        btsTextboxPageName.Width = 200
        btsTextboxPageName.TextBox.Enabled = False
        btsTextboxPageName.ReadOnly = True
        myTableStyle.GridColumnStyles.Add(btsTextboxPageName)

        Dim btsTextboxFolderName As DataGridTextBoxColumn = New DataGridTextBoxColumn
        btsTextboxFolderName.MappingName = "FolderName"
        btsTextboxFolderName.HeaderText = "Page"
        btsTextboxFolderName.TextBox.Enabled = False
        ' A zero width hides the column but keeps its position, so the enum indexes still line up.
        btsTextboxFolderName.Width = 0
        myTableStyle.GridColumnStyles.Add(btsTextboxFolderName)

        Dim btsTextboxColPermissions As DataGrid.DataGridFormattableTextBoxColumn = New DataGrid.DataGridFormattableTextBoxColumn(4)
        btsTextboxColPermissions.MappingName = "Permissions"
        btsTextboxColPermissions.HeaderText = "Permissions"
        btsTextboxColPermissions.TextBox.Enabled = False
        btsTextboxColPermissions.ReadOnly = False
        btsTextboxColPermissions.Width = 216
        ' Uses the longest permissions text measured in GetPageGridSource, which runs first in
        ' this method.
        If _permissionsColWidth > btsTextboxColPermissions.Width Then
            btsTextboxColPermissions.Width = _permissionsColWidth
        End If

        myTableStyle.GridColumnStyles.Add(btsTextboxColPermissions)

        Dim btsHideTextColPermissionsChanged As DataGridTextBoxColumn = New DataGridTextBoxColumn
        btsHideTextColPermissionsChanged.MappingName = "PermissionsChanged"
        btsHideTextColPermissionsChanged.HeaderText = "PermissionsChanged"
        btsHideTextColPermissionsChanged.Width = 0
        btsHideTextColPermissionsChanged.TextBox.Enabled = False
        myTableStyle.GridColumnStyles.Add(btsHideTextColPermissionsChanged)

        Dim btsHideTextColPermissionsCode As DataGridTextBoxColumn = New DataGridTextBoxColumn
        btsHideTextColPermissionsCode.MappingName = "PermissionsCode"
        btsHideTextColPermissionsCode.HeaderText = "PermissionsCode"
        btsHideTextColPermissionsCode.Width = 0
        btsHideTextColPermissionsCode.TextBox.Enabled = False
        myTableStyle.GridColumnStyles.Add(btsHideTextColPermissionsCode)

        Dim btsHideTextInitialPermissions As DataGridTextBoxColumn = New DataGridTextBoxColumn
        btsHideTextInitialPermissions.MappingName = "InitialPermissions"
        btsHideTextInitialPermissions.HeaderText = "InitialPermissions"
        btsHideTextInitialPermissions.Width = 0
        btsHideTextInitialPermissions.TextBox.Enabled = False
        myTableStyle.GridColumnStyles.Add(btsHideTextInitialPermissions)

        Dim btsHideTextPagePath As DataGridTextBoxColumn = New DataGridTextBoxColumn
        btsHideTextPagePath.MappingName = "PagePath"
        btsHideTextPagePath.HeaderText = "PagePath"
        btsHideTextPagePath.Width = 0
        btsHideTextPagePath.TextBox.Enabled = False
        myTableStyle.GridColumnStyles.Add(btsHideTextPagePath)

        dgPages.TableStyles.Clear()
        myTableStyle.RowHeadersVisible = False
        myTableStyle.AllowSorting = False
        dgPages.TableStyles.Add(myTableStyle)

        ' Rows may start checked from the select-all state, so the buttons are set here rather
        ' than left at their defaults.
        CheckSetResetEnable()

        dgPages.Focus()
    End Sub

    Private Sub dgPages_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgPages.Click
        Dim currencyManager As System.Windows.Forms.BindingManagerBase
        Dim hitTestInfo As System.Windows.Forms.DataGrid.HitTestInfo
        Dim pt As Point
        Dim columnCheckbox As Integer = PageGridColumns.Selected
        Dim columnNonCheckbox As Integer = -1

        ' Click carries no coordinates, so the current mouse position is hit-tested.
        pt = dgPages.PointToClient(Control.MousePosition)
        hitTestInfo = dgPages.HitTest(pt)
        currencyManager = BindingContext.Item(dgPages.DataSource, dgPages.DataMember)

        If currencyManager.Count > 0 Then
            ' Only a cell in the checkbox column toggles that row. A hit in range with column -1
            ' toggles the current row instead.
            If hitTestInfo.Row >= 0 AndAlso hitTestInfo.Row < currencyManager.Count AndAlso _
                    hitTestInfo.Column = columnCheckbox AndAlso _
                    hitTestInfo.Type = System.Windows.Forms.DataGrid.HitTestType.Cell Then
                ' clicked in a cell of the selected column so toggle value and we are done.
                ' The column's edit is dropped first: Mono's bool column keeps the value its edit began
                ' with and would write it back over this one when the edit ends.
                dgPages.EndEdit(dgPages.TableStyles("Pages").GridColumnStyles(columnCheckbox), hitTestInfo.Row, True)
                dgPages(hitTestInfo.Row, columnCheckbox) = Not CType(dgPages(hitTestInfo.Row, columnCheckbox), Boolean)
            ElseIf hitTestInfo.Row >= 0 AndAlso hitTestInfo.Row < currencyManager.Count AndAlso _
                    hitTestInfo.Column = columnNonCheckbox Then
                dgPages(currencyManager.Position, columnCheckbox) = Not CType(dgPages(currencyManager.Position, columnCheckbox), Boolean)
            End If
        End If
        ' Recomputed after every click, including clicks that changed nothing.
        CheckSetResetEnable()
    End Sub

    Private Sub CheckSetResetEnable()
        Dim i As Integer
        Dim selected As Boolean = False

        ' Stops at the first checked row. With no pages, both buttons stay disabled.
        For i = 0 To pageCount - 1
            Dim checkedCols As Boolean = CType(dgPages(i, PageGridColumns.Selected), Boolean)
            If checkedCols = True Then
                selected = True
                Exit For
            End If
        Next

        btnSet.Enabled = selected
        btnReset.Enabled = selected

    End Sub

    ' Build the datagrid source
    Private Function GetPageGridSource() As DataTable

        Dim pageTable As DataTable = PageSecurityUtils.GetInitializedPageSecurityDataTable
        ' Get a collection of .aspx pages in the target directory:
        Dim pageFiles As SortedList = GetPageFiles(ApplicationFunctions.GetApplicationDirectory)

        Dim filename As String

        Dim permissions As String
        Dim filepath As String, folderName As String
        Dim pageName As String
        Dim _x As String
        Dim rowData As DataRow
        Dim maxColWidth As Integer = 0

        Dim gfxPerm As Graphics
        gfxPerm = dgPages.CreateGraphics

        For Each pageName In pageFiles.Keys
            folderName = pageFiles(pageName)
            ' The layout file is the page path with ".html" for its extension, e.g.
            ' "C:\App\Orders\Show.aspx" becomes "C:\App\Orders\Show.html". Pages without that file
            ' and the sign-in or sign-out pages get no row, so pageCount can be smaller than the
            ' number of pages found.
            filename = Path.ChangeExtension(folderName, ".html")
            permissions = ""
            If (File.Exists(filename) AndAlso (Not IsSignInOrSignOutPage(folderName))) Then
                ' Get permissions from the file and store the code for them
                permissions = DesignTemplateHelper.GetAttributeValue(RoleBasedSecurityWizardUtils.GetLayoutHTML(filename), "BaseClasses:BasePageSettings", _
                    "LoginRequired")
                _x = ConvertCodedRoleToString(permissions)
                rowData = pageTable.NewRow
                ' New rows start checked when "Select all pages" is already checked.
                rowData("Select") = chkSelectAll.Checked
                rowData("PageName") = Path.GetFileName(pageName)
                ' Stores the path relative to the application directory, e.g.
                ' "C:\App\Orders\Show.aspx" becomes "Orders\Show.aspx".
                rowData("FolderName") = folderName.Replace(ApplicationFunctions.GetApplicationDirectory & Path.DirectorySeparatorChar, "")
                rowData("Permissions") = _x
                rowData("PermissionsChanged") = False
                ' The code and the initial code start out equal. Reset rebuilds the display text
                ' from InitialPermissions.
                rowData("PermissionsCode") = permissions
                rowData("InitialPermissions") = permissions
                rowData("PagePath") = filename
                pageTable.Rows.Add(rowData)

                ' Figure out the length of the longest permissions string
                Dim _permSize As SizeF = gfxPerm.MeasureString(_x, dgPages.Font)
                ' Measured with the grid's font so the column fits the text. The width is rounded
                ' to whole pixels.
                Dim _permLen As Integer = _permSize.Width
                If maxColWidth < _permLen Then
                    maxColWidth = _permLen
                End If
            End If
            ' End of for each pageName loop
        Next

        gfxPerm.Dispose()

        ' To be safe, increment by 50 to allow room for borders
        _permissionsColWidth = maxColWidth + 50

        Return pageTable

    End Function

    Public Function IsSignInOrSignOutPage(ByVal page As String) As Boolean
        Dim signIn As String = ApplicationFunctions.GetSignInPage()
        Dim signOut As String = ApplicationFunctions.GetSignedOutPage()

        ' Reduces the full path to a relative path with forward slashes so it matches the sign-in
        ' and sign-out settings. For example, "C:\App\Security\SignIn.aspx" becomes
        ' "Security/SignIn.aspx". The comparison ignores case.
        page = page.Replace(ApplicationFunctions.GetApplicationDirectory & Path.DirectorySeparatorChar, "")
        page = page.Replace("\", "/")
        If StringUtils.InvariantUCase(signIn) = StringUtils.InvariantUCase(page) OrElse _
                StringUtils.InvariantUCase(signOut) = StringUtils.InvariantUCase(page) Then
            Return True
        End If
        Return False
    End Function

    Public Function ConvertCodedRoleToString(ByVal codedRole As String) As String
        If codedRole Is Nothing Then
            codedRole = ""
        End If
        Dim displayStr As String
        Dim roleStr As String
        Dim roleAry As String()
        displayStr = ""
        Dim displayList As New ArrayList
        'It's an empty array and it's the selection of everyone access
        Dim delimStr As String = ";"
        Dim delimiter As Char() = delimStr.ToCharArray()

        ' Codes are separated by ";". Nothing or "" yields a single empty element, which shows as
        ' "Everyone". For example, "NOT_ANONYMOUS;Admin" shows as "Signed-in users, " followed by
        ' the display name for Admin. An empty segment, as from a trailing ";", adds another
        ' "Everyone".
        roleAry = codedRole.Split(delimiter)
        For Each roleStr In roleAry
            If roleStr = "" Then	          ' This if block converting from "symbol" to string
                displayList.Add(GetPermissionDisplayString(PermissionType.Everyone))
            ElseIf roleStr = "ANONYMOUS" Then
                displayList.Add(GetPermissionDisplayString(PermissionType.NotSignedIn))
            ElseIf roleStr = "NO_ACCESS" Then
                displayList.Add(GetPermissionDisplayString(PermissionType.NoOne))
            ElseIf roleStr = "NOT_ANONYMOUS" Then
                displayList.Add(GetPermissionDisplayString(PermissionType.SignedIn))
            Else
                ' Any token that is not a fixed code is treated as a role name, so
                ' SecuritySettings1 must already exist.
                displayList.Add(SecuritySettings1.GetCustomRoleDisplayName(roleStr))
            End If
        Next roleStr

        ' Create a string with commas and spaces separating the values
        displayStr = String.Join(", ", _
        CType( _
          displayList.ToArray _
          (GetType(String)), _
        String() _
        ) _
        )

        Return displayStr
    End Function

    ' Get the .aspx files listed under the presentation layer node of the tree view
    Private Shared Function GetPageFiles(ByVal targetDirectory As String) As SortedList
        Const _designFilenameSuffix As String = ".aspx"

        Dim _pageFilenames As New SortedList()

        Dim _maxNodes As Integer = (Main.MainForm.Instance.objTreeView.PresentationLayerNode.GetNodeCount(False))

        Dim _nodeTag As String

        For _i As Integer = 0 To _maxNodes - 1
            Dim _pageNode As TreeNode = Main.MainForm.Instance.objTreeView.PresentationLayerNode.Nodes(_i)
            For _j As Integer = 0 To (_pageNode.GetNodeCount(False) - 1)
                Dim _fileNode As TreeNode = _pageNode.Nodes(_j)
                ' A page not built yet shows as its layout (.html with a page definition beside it);
                ' it stands for its .aspx, once even where both show.
                _nodeTag = Path.ChangeExtension(CType(_fileNode.Tag, String), _designFilenameSuffix)
                If _fileNode.Text.ToLower.EndsWith(_designFilenameSuffix) OrElse (_fileNode.Text.ToLower.EndsWith(".html") AndAlso ApplicationFunctions.IsPageLayout(_nodeTag)) Then
                    ' Keys and values are full paths, so pages of the same file name in two
                    ' folders each get their row. The grid sorts the rows by file name.
                    If Not _pageFilenames.ContainsKey(_nodeTag) Then _pageFilenames.Add(_nodeTag, _nodeTag)
                End If
            Next
        Next

        Return _pageFilenames
    End Function

    Private Sub dgPages_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgPages.Resize
        ' Set based on width of permissions column
        Dim newall As Integer = (dgPages.Width - 436)
        Dim newcoltext As Integer = newall

        Dim txtCol As New DataGridTextBoxColumn
        'Set the new width of the column
        If newall <> 0 Then
            If Not (dgPages.TableStyles("Pages") Is Nothing) Then
                txtCol = CType(dgPages.TableStyles("Pages"), _
                    DataGridTableStyle).GridColumnStyles("Permissions")
                txtCol.Width = Math.Max(_permissionsColWidth, 216) + newcoltext
                If txtCol.Width < 216 Then
                    txtCol.Width = 216
                End If
            End If
        End If
    End Sub

    Public Sub OnShowPageStep()
        ' The settings control needs the role and user definitions before its radio buttons and
        ' role list are built. This runs on every visit, while the grid below is built only once,
        ' so Set results survive moving between steps.
        SecuritySettings1.RoleTableDefn = RolesTableDefinition
        SecuritySettings1.UserTableDefn = UserTableDefinition
        SecuritySettings1.RoleTableDBConnection = RoleTableDBConnection
        SecuritySettings1.InitializeRadioButtons()
        SecuritySettings1.InitializeRolesList()

        ' Only initialize Datagrid once since pages will not change when return to this step
        If PageTableInitialized = False Then
            InitializeDataGrid()
            ' Set to true. Don't need to load datagrid next time called
            PageTableInitialized = True
        End If
    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Dim i As Integer
        ' Overwrites every row's selection, including rows checked one at a time.
        For i = 0 To pageCount - 1
            dgPages(i, PageGridColumns.Selected) = chkSelectAll.Checked
        Next
        CheckSetResetEnable()
        dgPages.Update()
    End Sub

    Private Sub cbxShowFolders_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxShowFolders.CheckedChanged
        ' Set page or filename column width depending on current state of show folders checked state
        If cbxShowFolders.Checked Then
            If Not (dgPages.TableStyles("Pages") Is Nothing) Then
                ' Only one of PageName and FolderName is visible at a time. The visible one takes
                ' the other's width, but at least 200.
                Dim pageNameColWidth As String = Math.Max(dgPages.TableStyles("Pages").GridColumnStyles("PageName").Width, 200)
                dgPages.TableStyles("Pages").GridColumnStyles("PageName").Width = 0
                dgPages.TableStyles("Pages").GridColumnStyles("FolderName").Width = pageNameColWidth
            End If
        Else
            If Not (dgPages.TableStyles("Pages") Is Nothing) Then
                Dim folderNameColWidth As String = Math.Max(dgPages.TableStyles("Pages").GridColumnStyles("FolderName").Width, 200)
                dgPages.TableStyles("Pages").GridColumnStyles("PageName").Width = folderNameColWidth
                dgPages.TableStyles("Pages").GridColumnStyles("FolderName").Width = 0
            End If
        End If

    End Sub

    Dim pageCount As Integer = 0

    Private Sub btnSet_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSet.Click
        Dim dr As DataRow
        Dim iView As DataView = dgPages.DataSource
        Dim i As Integer
        For i = 0 To pageCount - 1
            Dim selected As Boolean = CType(dgPages(i, PageGridColumns.Selected), Boolean)
            Dim pageName As String = CType(dgPages(i, PageGridColumns.FolderName), String)

            If selected Then
                ' Every selected row gets the same code from the settings panel.
                Dim permissionCode As String = SecuritySettings1.GetRequiredRolesFromUI()
                Dim permissionRolesStr As String = ConvertCodedRoleToString(permissionCode)

                dgPages(i, PageGridColumns.Permissions) = permissionRolesStr
                dgPages(i, PageGridColumns.PermissionsChanged) = True
                dgPages(i, PageGridColumns.PermissionsCode) = permissionCode
                ' Update DataTable
                dr = iView.Table.Rows.Find(pageName)
                dr("Permissions") = permissionRolesStr
                dr("PermissionsCode") = permissionCode
            End If
        Next

        ' Update grid
        dgPages.DataSource = iView
        dgPages.Refresh()
    End Sub

    Private Function GetPermissionDisplayString(ByVal permission As PermissionType) As String
        Select Case permission
            Case PermissionType.Everyone
                Return "Everyone"
            Case PermissionType.NoOne
                Return "No one"
            Case PermissionType.SignedIn
                Return "Signed-in users"
            Case PermissionType.NotSignedIn
                Return "Not signed-in users"
            Case PermissionType.SpecificRole
                ' SpecificRole has no fixed text. Any value not listed returns Nothing.
                Return ""
        End Select
    End Function

    ' Resize
    Private Sub pnlPages_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPages.Resize
        ' Grows or shrinks the grid by the panel's change from its designed width of 436.
        Dim newall As Integer = (pnlPages.Width - 436)

        If _dgPagesDesignWidth > 0 Then
            dgPages.Width = _dgPagesDesignWidth + newall
        End If
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Dim i As Integer
        For i = 0 To pageCount - 1
            Dim selected As Boolean = CType(dgPages(i, PageGridColumns.Selected), Boolean)
            If selected Then
                ' Reset restores the display text and clears the changed flag, but PermissionsCode
                ' keeps the last value from Set. GetChangedPagePermissions ignores it because the
                ' flag is False.
                Dim InitialCode As String = CType(dgPages(i, PageGridColumns.InitialPermissions), String)

                Dim _x As String
                _x = ConvertCodedRoleToString(InitialCode)

                ' Get the ConvertCodedRoleToString value and assign it to the column
                dgPages(i, PageGridColumns.Permissions) = _x
                dgPages(i, PageGridColumns.PermissionsChanged) = False
            End If
        Next

    End Sub

    ' Returns the paths of the pages whose permissions changed, with their new permission codes
    Public Function GetChangedPagePermissions() As Hashtable
        Dim permissionList As New Hashtable
        Dim i As Integer
        For i = 0 To pageCount - 1
            Dim changed As Boolean = CType(dgPages(i, PageGridColumns.PermissionsChanged), Boolean)
            If changed Then
                Dim newPermissions As String = CType(dgPages(i, PageGridColumns.PermissionsCode), String)
                Dim pagePath As String = CType(dgPages(i, PageGridColumns.PagePath), String)
                ' The key is the layout HTML path, not the .aspx path. An empty code means
                ' everyone.
                permissionList.Add(pagePath, newPermissions)
            End If
        Next
        Return permissionList
    End Function
#End Region

End Class
End Namespace
