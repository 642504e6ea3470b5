' Describes a filter drag item that works in one of two modes, "Search" or "Filter", chosen by the
' Mode string. The mode decides which names Names returns, which tags GetGenTagPrototype builds
' and what FieldName reports, and the mode string is itself the Payload. In Filter mode the
' control type further picks between a drop-down layout and a text-box layout that adds a label
' and a second filter. Unknown modes or control types yield Nothing. Several names fall back to
' placeholders when blank, and the item can only be dropped where the section is None.
Namespace DesignerUI
    Partial Class FiltersTabPage
        Inherits TabPage

#Region "Private Int Class"
        Partial Private Class FilterDragItem
            Implements IDragNDropObject

            Friend ReadOnly Property FilterCaption() As String
                Get
                    Return _filterCaption
                End Get
            End Property

            Friend Property FilterField() As String
                Get
                    ' Copies FieldName into a blank filter field on first read and keeps it. In
                    ' Search mode FieldName is always "FieldName", so there a blank filter field
                    ' always becomes that placeholder.
                    If (_filterField Is Nothing) OrElse (_filterField.Trim() = "") Then
                        _filterField = FieldName
                    End If
                    Return _filterField
                End Get
                Set(ByVal Value As String)
                    _filterField = Value
                End Set
            End Property


            Friend ReadOnly Property Names() As String() _
            Implements IDragNDropObject.Names
                Get
                    ' Each array lists the names in the order their tags appear in
                    ' GetGenTagPrototype. Search gives three: column, search filter and button.
                    ' Filter gives five for "TextBox" and three for "DropDownList". Changing one
                    ' member without the other would put them out of step.
                    Select Case Me.Mode
                        Case "Search"
                            Dim searchConstraintFieldNames(2) As String
                            searchConstraintFieldNames(0) = ColumnField
                            searchConstraintFieldNames(1) = FilterName
                            searchConstraintFieldNames(2) = ButtonName
                            Return (searchConstraintFieldNames)
                        Case "Filter"
                            If (_controlType = "TextBox") Then
                                ' VB sizes arrays by upper bound, so names1(4) has five slots.
                                Dim names1(4) As String
                                names1(0) = ColumnField
                                names1(1) = FilterName
                                names1(2) = LabelName
                                names1(3) = SecondFilterName
                                names1(4) = ButtonName

                                Return names1
                            ElseIf (_controlType = "DropDownList") Then
                                Dim names2(2) As String
                                names2(0) = ColumnField
                                names2(1) = FilterName
                                names2(2) = ButtonName
                                Return names2
                            Else
                                Return Nothing
                            End If
                        Case Else
                            Return Nothing
                    End Select

                End Get
            End Property

            Friend Function CanDrop(ByVal sectionName As GalvaVik.Designer.SectionNameType) As Boolean _
            Implements IDragNDropObject.CanDrop
                ' Unlike the other drag items here, only SectionNameType.None can accept this
                ' item, and then only when _canDrop is set.
                Select Case sectionName
                    Case GalvaVik.Designer.SectionNameType.A
                        Return False
                    Case GalvaVik.Designer.SectionNameType.C
                        Return False
                    Case GalvaVik.Designer.SectionNameType.B
                        Return False
                    Case GalvaVik.Designer.SectionNameType.D
                        Return False
                    Case GalvaVik.Designer.SectionNameType.None
                        Return _canDrop
                    Case Else
                        Return False
                End Select
            End Function

            Friend ReadOnly Property ObjectType() As String _
            Implements IDragNDropObject.ObjectType
                Get
                    Return "Filters"
                End Get
            End Property

            Friend ReadOnly Property GetGenTagPrototype() As String _
            Implements IDragNDropObject.GetGenTagPrototype
                Get
                    Select Case Me.Mode
                        Case "Search"
                            ' For example, ColumnField "Name", FilterName "Q" and ButtonName "Go"
                            ' yield <GEN:TEXT NAME="Name"/> <GEN:SEARCHFILTER NAME="Q" />
                            ' <GEN:BUTTON FILE="../Shared/ThemeButton.html" NAME="Go"/>, with the
                            ' tags separated by single spaces.
                            Return "<GEN:TEXT NAME=""" + ColumnField + """/>" + _
                            " <GEN:SEARCHFILTER NAME=""" + FilterName + """ />" + _
                            " <GEN:BUTTON FILE=""../Shared/ThemeButton.html"" NAME=""" + ButtonName + """/>"
                        Case "Filter"
                            ' Both Filter layouts open with a FIELDLABEL for ColumnField and a
                            ' FIELDFILTER for FilterName, and both end with the themed button.
                            ' TextBox inserts a LABEL and a second FIELDFILTER between them.
                            Select Case _controlType
                                Case "DropDownList"
                                    Return "<GEN:FIELDLABEL NAME=""" + (ColumnField) + """/>" + _
                                     " <GEN:FIELDFILTER NAME=""" + FilterName + """ />" + _
                                     " <GEN:BUTTON FILE=""../Shared/ThemeButton.html"" NAME=""" + ButtonName + """/>"
                                Case "TextBox"
                                    Return "<GEN:FIELDLABEL NAME=""" + (ColumnField) + """/>" + _
                                    " <GEN:FIELDFILTER NAME=""" + FilterName + """ />" + _
                                    " <GEN:LABEL NAME=""" + LabelName + """ />" + _
                                    " <GEN:FIELDFILTER NAME=""" + SecondFilterName + """ />" + _
                                    " <GEN:BUTTON FILE=""../Shared/ThemeButton.html"" NAME=""" + ButtonName + """/>"
                                Case Else
                                    Return Nothing
                            End Select
                        Case Else
                            Return Nothing
                    End Select

                End Get
            End Property

            Friend Property FilterName() As String
                Get
                    ' A blank filter name is replaced by the literal "FilterName" and stored, so
                    ' neither Names nor the tag ever carries an empty filter name.
                    If (_filterName Is Nothing) OrElse (_filterName.Trim() = "") Then
                        _filterName = "FilterName"

                    End If
                    Return _filterName
                End Get
                Set(ByVal Value As String)
                    _filterName = Value
                End Set
            End Property

            Friend Property ColumnField() As String
                Get
                    Return _columnField
                End Get
                Set(ByVal Value As String)
                    _columnField = Value
                End Set
            End Property

            Friend Property ButtonName() As String
                Get
                    Return _buttonName
                End Get
                Set(ByVal Value As String)
                    _buttonName = Value
                End Set
            End Property

            Friend Property LabelName() As String
                Get
                    Return _labelName
                End Get
                Set(ByVal Value As String)
                    _labelName = Value
                End Set
            End Property

            Friend Property SecondFilterName() As String
                Get
                    Return _secondFilterName
                End Get
                Set(ByVal Value As String)
                    _secondFilterName = Value
                End Set
            End Property

            Friend ReadOnly Property Payload() As Object _
            Implements IDragNDropObject.Payload
                Get
                    ' The payload is the mode string itself: "Search", "Filter" or whatever other
                    ' value the item holds.
                    Return Me.Mode

                End Get
            End Property

            Friend ReadOnly Property FieldName() As String _
            Implements IDragNDropObject.FieldName
                Get
                    ' Search mode always reports the placeholder "FieldName" and ignores any
                    ' stored field name. Filter mode uses the stored name unless it is blank, and
                    ' any other mode gives Nothing.
                    Select Case Me.Mode
                        Case "Search"
                            Return "FieldName"
                        Case "Filter"
                            If (_fieldName Is Nothing) OrElse (_fieldName.Trim() = "") Then
                                Return "FieldName"
                            Else
                                Return _fieldName
                            End If
                        Case Else
                            Return Nothing
                    End Select

                End Get
            End Property

            Friend ReadOnly Property Mode() As String
                Get
                    ' Read-only here; Names, GetGenTagPrototype and FieldName all branch on
                    ' whether this equals "Search" or "Filter".
                    Return _mode
                End Get
            End Property

            Friend ReadOnly Property ControlType() As String
                Get
                    ' Only consulted in Filter mode; Search mode builds the same layout whatever
                    ' this holds.
                    Return _controlType
                End Get
            End Property


            Friend ReadOnly Property TableName() As String _
            Implements IDragNDropObject.TableName
                Get
                    ' Table must be assigned before this is read, since the alias is taken from it
                    ' without a check.
                    Return _table.[Alias]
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

        End Class
#End Region

    End Class
End Namespace
