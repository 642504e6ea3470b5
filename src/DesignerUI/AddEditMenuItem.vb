' Supports a form for adding or editing a menu entry. The entry and the calling menu model are
' kept in fields and exposed through matching properties. MakeMenuTextFromUrl turns a .aspx page
' name into a readable menu label: it picks a rule from the name's prefix and suffix, then hands
' the stripping to RemoveTextFromString. A small EditorState holder pairs an enabled flag with a
' selected column.
Option Explicit On

Namespace DesignerUI
Partial Friend Class MenuItemForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backing field for MenuEntry; because it is Friend, setting it directly has the same effect
    ''' as going through the property.
    ''' </summary>
    Friend ProjectInfo As PageMenuEntry
    Friend MenuModel As Dialogs.MenuItemModel
    Friend Initialized2 As Boolean
    Friend Files As ArrayList

    Public Sub New()
        InitializeComponent()
        ' Handlers are attached only after InitializeComponent, which creates the controls they
        ' hook.
        AddHandler MenuNameTextBox.KeyUp, AddressOf MenuNameTextBox_KeyUp
        AddHandler OkButton.Click, AddressOf OkButton_Click
        AddHandler UserFilesTree.DoubleClick, AddressOf UserFilesTree_DoubleClick
        AddHandler UserFilesTree.AfterSelect, AddressOf UserFilesTree_AfterSelect
    End Sub

#Region " Properties "

    Friend Property MenuEntry() As PageMenuEntry
        Get
            Return ProjectInfo
        End Get
        Set(ByVal value As PageMenuEntry)
            ProjectInfo = value
        End Set
    End Property

    Friend Property CallingMenuItem() As Dialogs.MenuItemModel
        Get
            Return MenuModel
        End Get
        Set(ByVal value As Dialogs.MenuItemModel)
            MenuModel = value
        End Set
    End Property

    Private Property Initialized() As Boolean
        Get
            Return Initialized2
        End Get
        Set(ByVal value As Boolean)
            Initialized2 = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Rules are tried in order, so the combined prefix-and-suffix cases win over the bare-prefix
    ''' ones, and TableEdit is tested before Table. For example, EditCustomersTable.aspx yields the
    ''' trimmed middle Customers with no prefix, while ShowOrdersRecord.aspx yields Show followed by
    ''' the trimmed middle Orders.
    ''' </summary>
    Private Function MakeMenuTextFromUrl(ByVal aspxName As String) As String
        Dim work As String = aspxName
        If work.StartsWith("Edit") And work.EndsWith("Table.aspx") Then
            work = RemoveTextFromString(work, "Edit", "Table.aspx")
        ElseIf work.StartsWith("Show") And work.EndsWith("Table.aspx") Then
            work = RemoveTextFromString(work, "Show", "Table.aspx")
        ElseIf work.StartsWith("Show") And work.EndsWith("Record.aspx") Then
            work = "Show " + RemoveTextFromString(work, "Show", "Record.aspx")
        ElseIf work.StartsWith("Add") And work.EndsWith("Record.aspx") Then
            work = "Add " + RemoveTextFromString(work, "Add", "Record.aspx")
        ElseIf work.StartsWith("Edit") And work.EndsWith("Record.aspx") Then
            work = "Edit " + RemoveTextFromString(work, "Edit", "Record.aspx")
        ElseIf work.StartsWith("TableEdit") Then
            work = work.Substring("TableEdit".Length)
        ElseIf work.StartsWith("Table") Then
            work = work.Substring("Table".Length)
        ElseIf work.StartsWith("View") Then
            work = "View " + work.Substring("View".Length)
        ElseIf work.StartsWith("Add") Then
            work = "Add " + work.Substring("Add".Length)
        ElseIf work.StartsWith("Edit") Then
            work = "Edit " + work.Substring("Edit".Length)
        End If

        Return work
    End Function

    ''' <summary>
    ''' Strips the given prefix and suffix when they are present. If only whitespace is left, as
    ''' with EditTable.aspx, it returns the original name minus .aspx (EditTable). Otherwise the
    ''' middle text is passed to ProcessLabelForSpace before being returned.
    ''' </summary>
    Private Function RemoveTextFromString(ByVal str As String, ByVal remOnFront As String, ByVal remOnBack As String) As String
        Dim work As String = str
        If work.StartsWith(remOnFront) Then
            work = work.Substring(remOnFront.Length)
        End If
        If work.EndsWith(remOnBack) Then
            work = work.Substring(0, work.Length - remOnBack.Length)
        End If
        If work.Trim = "" Then
            work = str.Replace(".aspx", "")
        Else
            GalvaVik.Designer.Checksums.ProcessLabelForSpace(work)
        End If
        Return work
    End Function

    Private Sub HelpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpButton.Click
        HelpLauncher.ShowHelpTopic(Me, "AddEditMenuItem")
    End Sub
End Class

''' <summary>
''' Holds an enabled flag together with the currently selected column, each exposed through a
''' property over a Friend field.
''' </summary>
Friend Class EditorState
    Friend Enabled2 As Boolean
    Friend Policy As GalvaVik.Designer.Schema.ColumnInfo
    Public Sub New()
    End Sub

    Friend Property Enabled() As Boolean
        Get
            Return Enabled2
        End Get
        Set(ByVal value As Boolean)
            Enabled2 = value
        End Set
    End Property

    Friend Property SelectedColumn() As GalvaVik.Designer.Schema.ColumnInfo
        Get
            Return Policy
        End Get
        Set(ByVal value As GalvaVik.Designer.Schema.ColumnInfo)
            Policy = value
        End Set
    End Property

End Class
End Namespace
