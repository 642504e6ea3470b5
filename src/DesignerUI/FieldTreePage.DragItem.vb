' Describes a totals item dragged from the field tree. It becomes either a field statistic tag or
' a plain text tag, depending on its statistic kind. The statistic kind string drives both
' Payload, which returns it, and GetGenTagPrototype, which turns it into a scope. The source name
' is the single name exposed through Names and also the name written into the tag. The table name
' comes from Table when that is set, and otherwise from a stored table name.
Namespace DesignerUI
    Partial Friend Class FieldTreePage

        Inherits TabPage

#Region "Private Int Class"
        Partial Private Class TotalsDragItem
            Implements IDragNDropObject

            Friend ReadOnly Property ColumnTitle() As String
                Get
                    ' Fills a blank title from FieldName on first read and keeps it. A title that
                    ' was never set therefore becomes the placeholder "FieldName" when no field
                    ' name exists either.
                    If (_columnTitle Is Nothing) OrElse (_columnTitle.Trim() = "") Then
                        _columnTitle = FieldName
                    End If
                    Return _columnTitle

                End Get
            End Property

            Friend Property SourceName() As String
                Get
                    Return _sourceName
                End Get
                Set(ByVal Value As String)
                    _sourceName = Value
                End Set
            End Property

            Friend ReadOnly Property Names() As String() _
            Implements IDragNDropObject.Names
                Get
                    Dim result(0) As String
                    result(0) = _sourceName
                    Return result
                End Get
            End Property

            Friend Function CanDrop(ByVal sectionName As GalvaVik.Designer.SectionNameType) As Boolean _
            Implements IDragNDropObject.CanDrop
                ' Sections A and C both follow _canDrop; B, D, None and any other value refuse.
                Select Case sectionName
                    Case GalvaVik.Designer.SectionNameType.A
                        Return _canDrop
                    Case GalvaVik.Designer.SectionNameType.C
                        Return _canDrop
                    Case GalvaVik.Designer.SectionNameType.B
                        Return False
                    Case GalvaVik.Designer.SectionNameType.D
                        Return False
                    Case GalvaVik.Designer.SectionNameType.None
                        Return False
                    Case Else
                        Return False
                End Select
            End Function

            Friend ReadOnly Property ObjectType() As String _
            Implements IDragNDropObject.ObjectType
                Get
                    Return "Totals"
                End Get
            End Property

            Friend ReadOnly Property Payload() As Object _
            Implements IDragNDropObject.Payload
                Get
                    Return Me.StatisticKind
                End Get
            End Property

            Friend ReadOnly Property GetGenTagPrototype() As String _
            Implements IDragNDropObject.GetGenTagPrototype
                Get
                    ' For example, source "Amount" with kind "Page total" gives
                    ' <GEN:FIELDSTATISTIC Name="Amount" Scope="CurrentPage" />. Any other kind,
                    ' including Nothing, falls through to a GEN:Text tag with the same name.
                    If _statisticKind = "Grand total" Then
                        Return "<GEN:FIELDSTATISTIC Name=""" & _sourceName & """ Scope=""AllPages"" />"
                    ElseIf _statisticKind = "Page total" Then
                        Return "<GEN:FIELDSTATISTIC Name=""" & _sourceName & """ Scope=""CurrentPage"" />"
                    Else
                        Return "<GEN:Text Name=""" & _sourceName & """ />"
                    End If

                End Get
            End Property

            Friend ReadOnly Property FieldName() As String _
            Implements IDragNDropObject.FieldName
                Get
                    ' A missing or blank field name is reported as the placeholder "FieldName"
                    ' rather than as Nothing.
                    If (_fieldName Is Nothing) OrElse (_fieldName.Trim() = "") Then
                        Return "FieldName"
                    Else
                        Return _fieldName
                    End If


                End Get
            End Property

            Friend Property Table() As GalvaVik.Designer.ColumnInfo
                Get
                    Return _table
                End Get
                Set(ByVal Value As GalvaVik.Designer.ColumnInfo)
                    _table = Value
                End Set
            End Property

            Friend ReadOnly Property TableName() As String _
            Implements IDragNDropObject.TableName
                Get
                    ' Falls back to the stored name when no ColumnInfo was assigned, so this
                    ' property can be read whether or not Table is set.
                    If (_table Is Nothing) Then
                        Return _tableName
                    Else
                        Return _table.[Alias]
                    End If
                End Get
            End Property

            Friend ReadOnly Property StatisticKind() As String
                Get
                    Return _statisticKind
                End Get
            End Property


        End Class
#End Region

    End Class
End Namespace
