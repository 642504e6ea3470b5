Option Strict Off
Option Explicit On

Imports WebCtrl = System.Web.UI.WebControls

Namespace DesignerUI
Partial Friend Class FieldPickerControl
    Inherits System.Windows.Forms.UserControl

    Friend AllFieldItems As ArrayList
    Friend SelectedFieldItems As ArrayList

    ''' <summary>
    ''' Fields are loaded only at run time. A control sited in a designer with DesignMode set skips
    ''' loading.
    ''' </summary>
    Private Sub HandleLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.Site Is Nothing OrElse Not Me.Site.DesignMode Then
            LoadFields()
        End If

    End Sub

    Private Function IsInFilterPanel() As Boolean
        Return TypeOf Me.Parent Is FieldFilterPanel

    End Function

    Private Function IsInSelectorDialog() As Boolean
        Return TypeOf Me.Parent Is OrderedFieldSelectorDialog
    End Function

    ''' <summary>
    ''' Returns the index of the first item whose Value sorts after item's, or Count to append.
    ''' Equal values go after existing ones. Example: values "A","C" with "B" give 1. Every entry
    ''' must be a ListItem or the cast throws.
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

    Friend Sub SetWarning(ByVal strMessage As String, ByVal nWidth As Integer)
        Me.WarningCaption.Text = strMessage
        Me.WarningCaption.Width = nWidth
    End Sub

End Class
End Namespace
