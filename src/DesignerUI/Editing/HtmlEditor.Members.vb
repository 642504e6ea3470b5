Imports System.Globalization

Namespace DesignerUI.Editing

Partial Class HtmlEditor

    Partial Friend MustInherit Class EditorItem

        ''' <summary>
        ''' Makes this item the parent of item and lets the container take it in.
        ''' </summary>
        Friend Sub AddChild(ByVal item As EditorItem)
            item.ParentItem = Me
            Me.OnAttached(item)
        End Sub

        ''' <summary>
        ''' An item is enabled while it is visible and not hidden.
        ''' </summary>
        Friend ReadOnly Property IsEnabled() As Boolean
            Get
                Return Me.IsVisible AndAlso Not Me.IsHidden
            End Get
        End Property

        ''' <summary>
        ''' A fixed container and everything inside it is locked.
        ''' </summary>
        Friend ReadOnly Property IsLocked() As Boolean
            Get
                Dim item As EditorItem = Me
                While Not IsNothing(item)
                    If TypeOf item Is ContainerItem AndAlso DirectCast(item, ContainerItem).IsFixedValue Then
                        Return True
                    End If
                    item = item.ParentItem
                End While
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Position among the parent's children; -1 for the root.
        ''' </summary>
        Friend Function GetIndex() As Integer
            If IsNothing(ParentItem) Then
                Return -1
            End If
            Return ParentItem.IndexOfChild(Me)
        End Function

        ''' <summary>
        ''' Index of the table row (TR) that holds this item, or is it; -1 outside a row.
        ''' </summary>
        Friend Function GetRowIndex() As Integer
            Dim item As EditorItem = Me
            While Not IsNothing(item)
                If String.Compare(item.TagText, "TR", True, CultureInfo.InvariantCulture) = 0 Then
                    Return item.GetIndex()
                End If
                item = item.ParentItem
            End While
            Return -1
        End Function

        ''' <summary>
        ''' Index of the table cell (TD or TH) that holds this item, or is it, within its row; -1
        ''' outside a cell.
        ''' </summary>
        Friend Function GetColumnIndex() As Integer
            Dim item As EditorItem = Me
            While Not IsNothing(item)
                If String.Compare(item.TagText, "TD", True, CultureInfo.InvariantCulture) = 0 OrElse String.Compare(item.TagText, "TH", True, CultureInfo.InvariantCulture) = 0 Then
                    Return item.GetIndex()
                End If
                item = item.ParentItem
            End While
            Return -1
        End Function

        Friend Overridable Function HasChanges() As Boolean
            Return Me.IsDirty
        End Function

        Friend Overridable Function AllChildrenValid() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Called on a container when its last child leaves it.
        ''' </summary>
        Friend Overridable Sub OnEmptied()
        End Sub

    End Class

    Partial Friend Class ContainerItem

        Friend Sub New(ByVal owner As HtmlEditor, ByVal parent As EditorItem, ByVal identifier As String, ByVal tag As String, ByVal startTag As Boolean, ByVal html As String)
            MyBase.New(owner, parent, identifier, tag, startTag, html)
            Children = New ArrayList()
            NameText = tag
        End Sub

        Friend Overrides Sub AppendChild(ByVal item As EditorItem)
            Children.Add(item)
        End Sub

        Friend Overrides Sub DetachChild(ByVal item As EditorItem)
            If Children.Contains(item) Then
                Children.Remove(item)
                If Children.Count = 0 Then
                    Me.OnEmptied()
                End If
            End If
        End Sub

        Friend Overrides Function IndexOfChild(ByVal item As EditorItem) As Integer
            Return Children.IndexOf(item)
        End Function

        ''' <summary>
        ''' Counts the items with the given tag in this container and below, compared without case.
        ''' </summary>
        Friend Function CountByTag(ByVal tag As String) As Integer
            Dim count As Integer = 0
            For Each child As EditorItem In Children
                If String.Compare(child.TagText, tag, True, CultureInfo.InvariantCulture) = 0 Then
                    count += 1
                End If
                If child.IsContainer Then
                    count += DirectCast(child, ContainerItem).CountByTag(tag)
                End If
            Next
            Return count
        End Function

        ''' <summary>
        ''' Adds the selected items in this container and below, in tree order.
        ''' </summary>
        Friend Sub CollectSelectedItems(ByRef items As ArrayList)
            For Each child As EditorItem In Children
                If child.IsSelected Then
                    items.Add(child)
                End If
                If child.IsContainer Then
                    DirectCast(child, ContainerItem).CollectSelectedItems(items)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Puts this container and every item below it into itemsById under its id.
        ''' </summary>
        Friend Sub IndexItems(ByVal itemsById As Hashtable)
            Dim allItems As New ArrayList()
            Me.CollectItems(allItems)
            For Each item As EditorItem In allItems
                itemsById(item.Id) = item
            Next
        End Sub

        ''' <summary>
        ''' Records a NAME attribute value among the used names (upper-cased, as RegisterElement
        ''' keeps them), or among the reserved names when reserved is set.
        ''' </summary>
        Private Sub RegisterName(ByVal name As String, ByVal value As String, ByVal reserved As Boolean)
            If name = "" Then
                Return
            End If
            Dim key As String = name.ToUpper(CultureInfo.InvariantCulture)
            If reserved Then
                If IsNothing(ReservedNames) Then
                    ReservedNames = New Hashtable()
                End If
                ReservedNames(key) = value
            Else
                If IsNothing(UsedNames) Then
                    UsedNames = New Hashtable()
                End If
                UsedNames(key) = value
            End If
        End Sub

    End Class

End Class
End Namespace
