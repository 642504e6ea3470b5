' Provides a two-list field picker. The caller sets AllFieldItems and SelectedFieldItems, which
' are loaded into the available and selected list boxes. The add and remove buttons, or a
' double-click, move ListItems between the boxes and keep SelectedFieldItems in step. The
' available box stays ordered by item value, while the selected box keeps the order in which items
' were added. LoadFields runs on load outside design mode and again from Initialize, so both lists
' should be set before either runs.
Option Strict Off
Option Explicit On

Imports WebCtrl = System.Web.UI.WebControls

Namespace DesignerUI
Partial Friend Class FieldPickerControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Every candidate field; an item also found in SelectedFieldItems by Contains is left out of
    ''' the available box.
    ''' </summary>
    Friend AllFieldItems As ArrayList
    ''' <summary>
    ''' Selected fields in display order; MoveItem creates the list on first use if it is Nothing.
    ''' </summary>
    Friend SelectedFieldItems As ArrayList

    Private Sub HandleLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Skips loading when hosted by a designer whose Site reports DesignMode.
        If Me.Site Is Nothing OrElse Not Me.Site.DesignMode Then
            LoadFields()
        End If

    End Sub

    ''' <summary>
    ''' Tests only the immediate parent.
    ''' </summary>
    Private Function IsInFilterPanel() As Boolean
        Return TypeOf Me.Parent Is FieldFilterPanel

    End Function

    Private Function IsInSelectorDialog() As Boolean
        Return TypeOf Me.Parent Is OrderedFieldSelectorDialog
    End Function

    ''' <summary>
    ''' Linear scan for the first item whose Value compares greater than the new item's Value. When
    ''' none does, k holds Count after the loop, so the item is appended. Example: with "b" and "d",
    ''' "c" returns 1 and "e" returns 2. An equal value lands after the existing item.
    ''' </summary>
    Private Function FindInsertIndex(ByVal list As ListBox, ByVal item As WebCtrl.ListItem) As Integer
        Dim listItem As WebCtrl.ListItem

        Dim k As Integer
        For k = 0 To list.Items.Count - 1
            listItem = CType(list.Items.Item(k), WebCtrl.ListItem)
            If item.Value < listItem.Value Then
                Return k
            End If
        Next k
        Return k
    End Function

    Private Sub AvailableFieldsBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AvailableFieldsBox.DoubleClick
        MoveItem(sender, e)
    End Sub

    Private Sub SelectedFieldsBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedFieldsBox.DoubleClick
        MoveItemBack(sender, e)
    End Sub

    ''' <summary>
    ''' Fills the two lists: the selected fields in their order, and every other field sorted by
    ''' value.
    ''' </summary>
    Friend Sub LoadFields()
        AvailableFieldsBox.Items.Clear()
        SelectedFieldsBox.Items.Clear()
        If SelectedFieldItems IsNot Nothing Then
            For Each item As WebCtrl.ListItem In SelectedFieldItems
                SelectedFieldsBox.Items.Add(item)
            Next
        End If
        If AllFieldItems IsNot Nothing Then
            For Each item As WebCtrl.ListItem In AllFieldItems
                If SelectedFieldItems Is Nothing OrElse Not SelectedFieldItems.Contains(item) Then
                    AvailableFieldsBox.Items.Insert(FindInsertIndex(AvailableFieldsBox, item), item)
                End If
            Next
        End If
    End Sub

    Friend Sub Initialize()
        LoadFields()
    End Sub

    ''' <summary>
    ''' Moves the fields chosen in the available list to the end of the selected list.
    ''' </summary>
    Private Sub MoveItem(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddFieldsControl.Click
        If SelectedFieldItems Is Nothing Then SelectedFieldItems = New ArrayList()
        ' Copies SelectedItems first, because removing items from the box while enumerating its
        ' live selection would change that selection.
        For Each item As WebCtrl.ListItem In New ArrayList(AvailableFieldsBox.SelectedItems)
            AvailableFieldsBox.Items.Remove(item)
            SelectedFieldsBox.Items.Add(item)
            SelectedFieldItems.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Moves the fields chosen in the selected list back to their sorted place in the available
    ''' list.
    ''' </summary>
    Private Sub MoveItemBack(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveFieldsControl.Click
        ' Same snapshot as in MoveItem. Each item goes back to its sorted place, even if it was
        ' never in AllFieldItems.
        For Each item As WebCtrl.ListItem In New ArrayList(SelectedFieldsBox.SelectedItems)
            SelectedFieldsBox.Items.Remove(item)
            If SelectedFieldItems IsNot Nothing Then SelectedFieldItems.Remove(item)
            AvailableFieldsBox.Items.Insert(FindInsertIndex(AvailableFieldsBox, item), item)
        Next
    End Sub

    ''' <summary>
    ''' Sets the warning caption's text and width together.
    ''' </summary>
    Friend Sub SetWarning(ByVal strMessage As String, ByVal nWidth As Integer)
        Me.WarningCaption.Text = strMessage
        Me.WarningCaption.Width = nWidth
    End Sub

End Class
End Namespace
