Namespace DesignerUI

    ''' <summary>A column the page builder's panel sorts on, ascending or descending.</summary>
    Public Class SortObject

        Public ReadOnly TableName As String
        Public ReadOnly FieldName As String
        Public ReadOnly Ascending As Boolean

        Public Sub New(ByVal tableName As String, ByVal fieldName As String, ByVal ascending As Boolean)
            Me.TableName = tableName
            Me.FieldName = fieldName
            Me.Ascending = ascending
        End Sub

    End Class

    ''' <summary>A column the page builder's panel filters on, with the filter's format (PageBuilder.FilterInfo.FilterFormatType).</summary>
    Public Class FilterObject

        Public ReadOnly TableName As String
        Public ReadOnly FieldName As String
        Public ReadOnly Format As System.Enum

        Public Sub New(ByVal tableName As String, ByVal fieldName As String, ByVal format As System.Enum)
            Me.TableName = tableName
            Me.FieldName = fieldName
            Me.Format = format
        End Sub

    End Class

    ''' <summary>A column the page builder's panel totals (per page or for all records).</summary>
    Public Class TotalsObject

        Public ReadOnly TableName As String
        Public ReadOnly FieldName As String

        Public Sub New(ByVal tableName As String, ByVal fieldName As String)
            Me.TableName = tableName
            Me.FieldName = fieldName
        End Sub

    End Class

    ''' <summary>
    ''' The foreign key that ties a record panel to the panel it sits in: the key's final name and the
    ''' parent panel's record (a PageBuilder.RecordInfo).
    ''' </summary>
    Public Class RecordPanelForeignKey

        Public ReadOnly FinalForeignKeyName As String
        Public ReadOnly ParentPanelRecordInfo As Object

        Public Sub New(ByVal finalForeignKeyName As String, ByVal parentPanelRecordInfo As Object)
            Me.FinalForeignKeyName = finalForeignKeyName
            Me.ParentPanelRecordInfo = parentPanelRecordInfo
        End Sub

    End Class

End Namespace
