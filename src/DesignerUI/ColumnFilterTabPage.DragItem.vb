' Describes a column filter drag item whose set of generated controls depends on its control type.
' "TextBox" produces a filter, a label, a second filter and a button, while "DropDownList"
' produces a filter and a button. Any other control type makes both Names and GetGenTagPrototype
' return Nothing. Names lists the control names in the same order the tags appear in the prototype
' markup. Blank names fall back to FieldName, which gives the placeholder "FieldName" when no
' field name is set, and the item can only ever be dropped in section A.
Namespace DesignerUI
    Partial Class ColumnFilterTabPage
        Inherits TabPage

#Region "Private Int Class"
        Partial Private Class ColumnFilterDragItem
            Implements IDragNDropObject

            Friend ReadOnly Property Caption() As String
                Get
                    Return _caption
                End Get
            End Property

            ''' <summary>
            ''' Selects the layout used by Names and GetGenTagPrototype; only "TextBox" and
            ''' "DropDownList" are recognised, and any other value produces Nothing from both.
            ''' </summary>
            Friend ReadOnly Property ControlType() As String
                Get
                    Return _controlType
                End Get
            End Property

            Friend Property ColumnName() As String
                Get
                    ' Lazily fills an empty or whitespace-only column name from FieldName and
                    ' stores it, so the first read fixes the value and later reads do not consult
                    ' FieldName again. With no field name either, the column name becomes the
                    ' placeholder "FieldName".
                    If (_columnName Is Nothing) OrElse (_columnName.Trim() = "") Then
                        _columnName = FieldName
                    End If
                    Return _columnName
                End Get
                Set(ByVal Value As String)
                    _columnName = Value
                End Set
            End Property

            Friend ReadOnly Property Names() As String() _
            Implements IDragNDropObject.Names
                Get
                    ' VB arrays are sized by upper bound, so names1(3) holds four entries and
                    ' names2(1) holds two, matching the four and two tags built in
                    ' GetGenTagPrototype.
                    If (_controlType = "TextBox") Then
                        Dim names1(3) As String

                        names1(0) = FilterField
                        names1(1) = (LabelName)
                        names1(2) = SecondFilterName
                        names1(3) = (ButtonName)
                        Return names1
                    ElseIf (_controlType = "DropDownList") Then
                        Dim names2(1) As String
                        names2(0) = FilterField
                        names2(1) = (ButtonName)
                        Return names2
                    Else
                        Return Nothing
                    End If
                End Get
            End Property

            Friend Function CanDrop(ByVal sectionName As GalvaVik.Designer.SectionNameType) As Boolean _
            Implements IDragNDropObject.CanDrop

                ' Only section A can accept this item, and then only when _canDrop is set; every
                ' other section, including None, refuses.
                Select Case sectionName
                    Case GalvaVik.Designer.SectionNameType.A
                        Return _canDrop
                    Case GalvaVik.Designer.SectionNameType.C
                        Return False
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
                    Return "AboveColumnFilters"
                End Get
            End Property

            Friend ReadOnly Property GetGenTagPrototype() As String _
            Implements IDragNDropObject.GetGenTagPrototype
                Get
                    ' For "DropDownList" with FilterField "F1" and ButtonName "B1" this returns
                    ' <GEN:FIELDFILTER NAME="F1" /><GEN:BUTTON FILE="../Shared/ThemeButton.html"
                    ' NAME="B1"/>, with no separator between the tags.
                    Select Case _controlType
                        Case "DropDownList"
                            Return "<GEN:FIELDFILTER NAME=""" + FilterField + """ />" + _
                            "<GEN:BUTTON FILE=""../Shared/ThemeButton.html"" NAME=""" + ButtonName + """/>"
                        Case "TextBox"
                            Return "<GEN:FIELDFILTER NAME=""" + FilterField + """ />" + _
                            "<GEN:LABEL NAME=""" + LabelName + """ />" + _
                            "<GEN:FIELDFILTER NAME=""" + SecondFilterName + """ />" + _
                            "<GEN:BUTTON FILE=""../Shared/ThemeButton.html"" NAME=""" + ButtonName + """/>"
                        Case Else
                            Return Nothing
                    End Select

                End Get
            End Property

            Friend Property FilterField() As String
                Get
                    Return _filterField
                End Get
                Set(ByVal Value As String)
                    _filterField = Value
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

            Friend ReadOnly Property FieldName() As String _
            Implements IDragNDropObject.FieldName
                Get
                    ' Empty or whitespace-only field names are reported as the literal
                    ' "FieldName", so callers never get Nothing or a blank here. Unlike
                    ' ColumnName, this getter leaves the stored value untouched.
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
                    ' The alias is read straight through Table, so Table must be assigned before
                    ' this property is read.
                    Return _table.[Alias]
                End Get
            End Property

            Friend ReadOnly Property Payload() As Object _
            Implements IDragNDropObject.Payload
                Get
                    Return Nothing
                End Get
            End Property

        End Class
#End Region

    End Class
End Namespace
