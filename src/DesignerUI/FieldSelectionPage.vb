#Region "Imports directives"

Option Strict On
Option Explicit On 

#End Region

Namespace DesignerUI
Partial Friend Class FieldSelectionPage
    Inherits ComponentEditorPanel

    ''' <summary>
    ''' Manages two list boxes, available fields and selected fields, and moves items between them
    ''' with the add and remove buttons or by double-clicking either list. Adding appends items to
    ''' the end of the selected list. Removing puts each item back into the available list at the
    ''' place ItemIndexOf finds, which keeps that list ordered by Value if it was ordered before.
    ''' Items are cast to WebControls ListItem when they are put back, so both lists must hold only
    ''' that type. Both handlers work directly on the two Items collections, which are the page's
    ''' only shared state.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FieldsListBoxField As System.Windows.Forms.ListBox
    Friend WithEvents SelectedFieldsListBoxField As System.Windows.Forms.ListBox
    Friend WithEvents SelectedFieldsLabelField As System.Windows.Forms.Label
    Friend WithEvents AddFieldsButtonField As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents RemoveFieldsButtonField As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents MoveUpButtonField As System.Windows.Forms.Button
    Friend WithEvents MoveDownButtonField As System.Windows.Forms.Button
    Friend WithEvents TableViewQueryLabelField As System.Windows.Forms.Label
    Friend WithEvents TableViewQueryComboBoxField As System.Windows.Forms.ComboBox
    Friend WithEvents AvailableFieldsLabel As System.Windows.Forms.Label
    Friend WithEvents FieldsInfoTipField As InfoIconControl

    Friend Sub New()
        MyBase.New()
        ' The Handles clauses attach when InitializeComponent assigns the WithEvents fields, so
        ' the buttons and double-clicks do nothing until this call has run.
        Me.InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit Dispose, when disposing is True, while the
        ' base Dispose runs in both cases.
        If disposing Then
            If Not Me.components Is Nothing Then
                Me.components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

#Region " General inserted content "

    ''' <summary>
    ''' Returns True only when _owner is a ConsumerSearchDialog. Otherwise the function ends and
    ''' returns the default False, including when _owner is Nothing.
    ''' </summary>
    Private Function UseMasterTable() As Boolean
        If TypeOf _owner Is ConsumerSearchDialog Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the index of the first item whose Value sorts after item.Value, or Count if none
    ''' does. Equal values go after existing ones. For example, with values "a" and "c", "b" gives 1
    ''' and "d" gives 2, and an empty list gives 0. Every entry must be a WebControls ListItem, or
    ''' the cast throws.
    ''' </summary>
    Private Function ItemIndexOf(ByVal list As ListBox, ByVal item As System.Web.UI.WebControls.ListItem) As Integer

        ' The loop variable i is declared outside the loop so that, when no value is greater, it
        ' holds Count after the loop ends; with two items the loop exits with i = 2, which is then
        ' returned.
        Dim i As Integer
        For i = 0 To list.Items.Count - 1
            Dim li As System.Web.UI.WebControls.ListItem = CType(list.Items(i), System.Web.UI.WebControls.ListItem)
            If item.Value < li.Value Then
                Return i
            End If
        Next

        Return i

    End Function  'ItemIndexOf

    ''' <summary>
    ''' A double-click reuses the add handler, passing the same sender and arguments.
    ''' </summary>
    Private Sub OnAddSpecificFields(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldsListBoxField.DoubleClick
        OnAddFields(sender, e)
    End Sub

    Private Sub OnRemoveSpecificFields(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedFieldsListBoxField.DoubleClick
        ' A double-click on the selected list reuses the remove handler in the same way the
        ' available list reuses the add handler.
        OnRemoveFields(sender, e)
    End Sub

    ''' <summary>Moves the selected available fields to the end of the selected list.</summary>
    Private Sub OnAddFields(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddFieldsButtonField.Click
        ' The selection is copied first because removing items from Items changes SelectedItems,
        ' and enumerating that live collection while it changes would break.
        Dim moved As New ArrayList(FieldsListBoxField.SelectedItems)
        For Each item As Object In moved
            FieldsListBoxField.Items.Remove(item)
            ' Add appends each item, so items join the selected list in their order within
            ' SelectedItems, after anything already there.
            SelectedFieldsListBoxField.Items.Add(item)
        Next
    End Sub

    ''' <summary>Moves the selected fields back into the available list at their sorted place.</summary>
    Private Sub OnRemoveFields(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveFieldsButtonField.Click
        Dim moved As New ArrayList(SelectedFieldsListBoxField.SelectedItems)
        For Each item As Object In moved
            SelectedFieldsListBoxField.Items.Remove(item)
            ' The index is computed against the list as it stands after earlier inserts in this
            ' same loop. For example, putting back "b" and then "d" into "a","c" gives "a","b","c"
            ' and then "a","b","c","d". The cast throws if the item is not a ListItem.
            FieldsListBoxField.Items.Insert(ItemIndexOf(FieldsListBoxField, CType(item, System.Web.UI.WebControls.ListItem)), item)
        Next
    End Sub
#End Region

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.FieldsListBoxField = New System.Windows.Forms.ListBox()
        Me.SelectedFieldsListBoxField = New System.Windows.Forms.ListBox()
        Me.SelectedFieldsLabelField = New System.Windows.Forms.Label()
        Me.AddFieldsButtonField = New Genghis.Windows.Forms.ThemedButton()
        Me.RemoveFieldsButtonField = New Genghis.Windows.Forms.ThemedButton()
        Me.MoveUpButtonField = New System.Windows.Forms.Button()
        Me.MoveDownButtonField = New System.Windows.Forms.Button()
        Me.TableViewQueryLabelField = New System.Windows.Forms.Label()
        Me.TableViewQueryComboBoxField = New System.Windows.Forms.ComboBox()
        Me.AvailableFieldsLabel = New System.Windows.Forms.Label()
        Me.FieldsInfoTipField = New InfoIconControl()
        Me.SuspendLayout()
        '
        'FieldsListBoxField
        '
        Me.FieldsListBoxField.Name = "FieldsListBoxField"
        Me.FieldsListBoxField.Location = New System.Drawing.Point(8, 8)
        Me.FieldsListBoxField.Size = New System.Drawing.Size(320, 96)
        Me.FieldsListBoxField.TabIndex = 0
        Me.Controls.Add(Me.FieldsListBoxField)
        '
        'SelectedFieldsListBoxField
        '
        Me.SelectedFieldsListBoxField.Name = "SelectedFieldsListBoxField"
        Me.SelectedFieldsListBoxField.Location = New System.Drawing.Point(8, 110)
        Me.SelectedFieldsListBoxField.Size = New System.Drawing.Size(320, 96)
        Me.SelectedFieldsListBoxField.TabIndex = 1
        Me.Controls.Add(Me.SelectedFieldsListBoxField)
        '
        'SelectedFieldsLabelField
        '
        Me.SelectedFieldsLabelField.Name = "SelectedFieldsLabelField"
        Me.SelectedFieldsLabelField.Location = New System.Drawing.Point(8, 212)
        Me.SelectedFieldsLabelField.Size = New System.Drawing.Size(320, 20)
        Me.SelectedFieldsLabelField.TabIndex = 2
        Me.Controls.Add(Me.SelectedFieldsLabelField)
        '
        'AddFieldsButtonField
        '
        Me.AddFieldsButtonField.Name = "AddFieldsButtonField"
        Me.AddFieldsButtonField.Location = New System.Drawing.Point(8, 238)
        Me.AddFieldsButtonField.Size = New System.Drawing.Size(320, 96)
        Me.AddFieldsButtonField.TabIndex = 3
        Me.Controls.Add(Me.AddFieldsButtonField)
        '
        'RemoveFieldsButtonField
        '
        Me.RemoveFieldsButtonField.Name = "RemoveFieldsButtonField"
        Me.RemoveFieldsButtonField.Location = New System.Drawing.Point(8, 340)
        Me.RemoveFieldsButtonField.Size = New System.Drawing.Size(320, 96)
        Me.RemoveFieldsButtonField.TabIndex = 4
        Me.Controls.Add(Me.RemoveFieldsButtonField)
        '
        'MoveUpButtonField
        '
        Me.MoveUpButtonField.Name = "MoveUpButtonField"
        Me.MoveUpButtonField.Location = New System.Drawing.Point(8, 442)
        Me.MoveUpButtonField.Size = New System.Drawing.Size(320, 24)
        Me.MoveUpButtonField.TabIndex = 5
        Me.Controls.Add(Me.MoveUpButtonField)
        '
        'MoveDownButtonField
        '
        Me.MoveDownButtonField.Name = "MoveDownButtonField"
        Me.MoveDownButtonField.Location = New System.Drawing.Point(8, 472)
        Me.MoveDownButtonField.Size = New System.Drawing.Size(320, 24)
        Me.MoveDownButtonField.TabIndex = 6
        Me.Controls.Add(Me.MoveDownButtonField)
        '
        'TableViewQueryLabelField
        '
        Me.TableViewQueryLabelField.Name = "TableViewQueryLabelField"
        Me.TableViewQueryLabelField.Location = New System.Drawing.Point(8, 502)
        Me.TableViewQueryLabelField.Size = New System.Drawing.Size(320, 20)
        Me.TableViewQueryLabelField.TabIndex = 7
        Me.Controls.Add(Me.TableViewQueryLabelField)
        '
        'TableViewQueryComboBoxField
        '
        Me.TableViewQueryComboBoxField.Name = "TableViewQueryComboBoxField"
        Me.TableViewQueryComboBoxField.Location = New System.Drawing.Point(8, 528)
        Me.TableViewQueryComboBoxField.Size = New System.Drawing.Size(320, 21)
        Me.TableViewQueryComboBoxField.TabIndex = 8
        Me.Controls.Add(Me.TableViewQueryComboBoxField)
        '
        'AvailableFieldsLabel
        '
        Me.AvailableFieldsLabel.Name = "AvailableFieldsLabel"
        Me.AvailableFieldsLabel.Location = New System.Drawing.Point(8, 555)
        Me.AvailableFieldsLabel.Size = New System.Drawing.Size(320, 20)
        Me.AvailableFieldsLabel.TabIndex = 9
        Me.Controls.Add(Me.AvailableFieldsLabel)
        '
        'FieldsInfoTipField
        '
        Me.FieldsInfoTipField.Name = "FieldsInfoTipField"
        Me.FieldsInfoTipField.Location = New System.Drawing.Point(8, 581)
        Me.FieldsInfoTipField.Size = New System.Drawing.Size(16, 16)
        Me.FieldsInfoTipField.TabIndex = 10
        Me.Controls.Add(Me.FieldsInfoTipField)
        '
        'FieldSelectionPage
        '
        Me.Name = "FieldSelectionPage"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
