Namespace Designer

  Partial Public Class PanelControl

    ''' <summary>
    ''' The field of the panel's table that the parent control filters on: the left-side suffix
    ''' of the first query, or "" without queries. Recomputed on every call.
    ''' </summary>
    Public Function GetParentFilter() As String
      If (IsNothing(Me.Querys) OrElse Me.Querys.Length = 0) Then
        _parentIdField = ""
      Else
        _parentIdField = Me.Querys(0).LeftQueryContent.Suffix
      End If
      Return If(_parentIdField, "")
    End Function

    ''' <summary>
    ''' The field of the related control the panel's child filter reads: the right-side suffix of
    ''' the first query, or "" without queries. Recomputed on every call.
    ''' </summary>
    Public Function GetChildFilter() As String
      If (IsNothing(Me.Querys) OrElse Me.Querys.Length = 0) Then
        _childIdField = ""
      Else
        _childIdField = Me.Querys(0).RightQueryContent.Suffix
      End If
      Return If(_childIdField, "")
    End Function

    ''' <summary>
    ''' Replaces the queries by one that filters the panel's table on parentFilter with the
    ''' control parentControlName, so GetParentControlName and GetParentFilter give them back. A
    ''' blank control name leaves the panel without queries.
    ''' </summary>
    Public Sub SetQuery(ByVal parentControlName As String, ByVal parentFilter As String)
      Me.ClearQueries()
      If IsNothing(parentControlName) OrElse parentControlName = "" Then
        Return
      End If
      Me.AddQuery(QueryContentTypeType.TableField, Me.TableName, parentFilter, QueryContentTypeType.Control, parentControlName, "", "")
    End Sub

  End Class
End Namespace
