Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

Namespace Designer.CustomDataGrid

    ''' <summary>
    ''' The layout grid of a page panel: each cell holds the markup tags (Parser.Tag) placed in
    ''' it. Tags dropped on a cell (as a Parser.Tag array) are placed there; the Delete key
    ''' empties the selected cells. Each change is reported with the tags added and removed.
    ''' </summary>
    Friend Class DataGridEditor
        Inherits DataGridView

        ''' <summary>Tags were placed in or taken out of the grid.</summary>
        Friend Event LayoutChanged(ByVal e As ChangeOnQEEventArgs)
        ''' <summary>New tags are about to be placed in a cell.</summary>
        Friend Event NewControlDropping(ByVal t() As Parser.Tag)
        ''' <summary>The tags of a cell were taken out of it.</summary>
        Friend Event TagRemovedFromCell(ByVal e As RemoveFromCellEventArgs)

        Friend Sub New()
            AllowDrop = True
            AllowUserToAddRows = False
            Me.ReadOnly = True
        End Sub

        ''' <summary>The tags in a cell; an empty array for an empty cell.</summary>
        Friend Function GetTags(ByVal rowIndex As Integer, ByVal columnIndex As Integer) As Parser.Tag()
            Dim tags As Parser.Tag() = TryCast(Rows(rowIndex).Cells(columnIndex).Tag, Parser.Tag())
            If tags Is Nothing Then Return New Parser.Tag() {}
            Return tags
        End Function

        ''' <summary>Puts the tags in the cell in place of the ones it held.</summary>
        Friend Sub PlaceTags(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal tags As Parser.Tag())
            RaiseEvent NewControlDropping(tags)
            Dim removed As Parser.Tag() = GetTags(rowIndex, columnIndex)
            SetTags(rowIndex, columnIndex, tags)
            If removed.Length > 0 Then RaiseEvent TagRemovedFromCell(New RemoveFromCellEventArgs(removed))
            RaiseEvent LayoutChanged(New ChangeOnQEEventArgs(tags, removed))
        End Sub

        ''' <summary>Empties the cell.</summary>
        Friend Sub ClearCell(ByVal rowIndex As Integer, ByVal columnIndex As Integer)
            Dim removed As Parser.Tag() = GetTags(rowIndex, columnIndex)
            If removed.Length = 0 Then Return
            SetTags(rowIndex, columnIndex, New Parser.Tag() {})
            RaiseEvent TagRemovedFromCell(New RemoveFromCellEventArgs(removed))
            RaiseEvent LayoutChanged(New ChangeOnQEEventArgs(New Parser.Tag() {}, removed))
        End Sub

        ''' <summary>A cell shows the names of its tags, one a line.</summary>
        Private Sub SetTags(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal tags As Parser.Tag())
            Dim cell As DataGridViewCell = Rows(rowIndex).Cells(columnIndex)
            cell.Tag = tags
            Dim names As New List(Of String)
            For Each t As Parser.Tag In tags
                names.Add(If(t.HasIdentifier, t.Identifier, t.Name))
            Next
            cell.Value = String.Join(Environment.NewLine, names.ToArray())
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Delete Then
                For Each cell As DataGridViewCell In SelectedCells
                    ClearCell(cell.RowIndex, cell.ColumnIndex)
                Next
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
            If e.Data.GetDataPresent(GetType(Parser.Tag())) Then e.Effect = DragDropEffects.Copy
            MyBase.OnDragOver(e)
        End Sub

        Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
            Dim tags As Parser.Tag() = TryCast(e.Data.GetData(GetType(Parser.Tag())), Parser.Tag())
            If tags IsNot Nothing Then
                Dim target As Point = PointToClient(New Point(e.X, e.Y))
                Dim hit As HitTestInfo = HitTest(target.X, target.Y)
                If hit.RowIndex >= 0 AndAlso hit.ColumnIndex >= 0 Then PlaceTags(hit.RowIndex, hit.ColumnIndex, tags)
            End If
            MyBase.OnDragDrop(e)
        End Sub

    End Class

End Namespace
