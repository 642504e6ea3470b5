' Describes a field value drag item that produces a single FIELDVALUE tag bound to its binding
' name. Where it may be dropped depends on whether DesignTemplateHelper.IsMultipleRecordsPanel
' reports its value field as a multiple-records panel. Such items go only to section D, others
' only to section A, and both cases still require _canDrop.
Namespace DesignerUI
    Partial Friend Class FieldValueTabPage
        Inherits TabPage

#Region "Private Int Class"
        Partial Private Class FieldValueDragItem
            Implements IDragNDropObject

            Friend Property BindingName() As String
                Get
                    Return _bindingName
                End Get
                Set(ByVal Value As String)
                    _bindingName = Value
                End Set
            End Property

            Friend ReadOnly Property Names() As String() _
            Implements IDragNDropObject.Names
                Get
                    Dim result(0) As String
                    ' The binding name is the only name exposed, and it is also the name written
                    ' into the tag.
                    result(0) = _bindingName

                    Return result
                End Get
            End Property

            Friend Function CanDrop(ByVal sectionName As GalvaVik.Designer.SectionNameType) As Boolean _
            Implements IDragNDropObject.CanDrop
                ' For a given value field, A and D are mutually exclusive: when
                ' IsMultipleRecordsPanel is true only D is allowed, when it is false only A is,
                ' and _canDrop must also be set in either case.
                Select Case sectionName
                    Case GalvaVik.Designer.SectionNameType.A
                        If GalvaVik.Designer.DesignTemplateHelper.IsMultipleRecordsPanel(_valueField) Then
                            Return False
                        Else
                            Return _canDrop
                        End If

                    Case GalvaVik.Designer.SectionNameType.C
                        Return False
                    Case GalvaVik.Designer.SectionNameType.B
                        Return False
                    Case GalvaVik.Designer.SectionNameType.D
                        Return GalvaVik.Designer.DesignTemplateHelper.IsMultipleRecordsPanel(_valueField) AndAlso _canDrop
                    Case GalvaVik.Designer.SectionNameType.None
                        Return False
                    Case Else
                        Return False
                End Select
            End Function

            Friend ReadOnly Property ObjectType() As String _
            Implements IDragNDropObject.ObjectType
                Get
                    Return "FieldValue"
                End Get
            End Property

            Friend ReadOnly Property GetGenTagPrototype() As String _
            Implements IDragNDropObject.GetGenTagPrototype
                Get
                    ' With binding name "Total" this gives <GEN:FIELDVALUE NAME="Total" />.
                    Return "<GEN:FIELDVALUE NAME=""" + _bindingName + """ />"
                End Get
            End Property

            Friend ReadOnly Property FieldName() As String _
            Implements IDragNDropObject.FieldName
                Get
                    ' Unlike the column filter, totals and filter items, no "FieldName"
                    ' placeholder is substituted here, so this may return Nothing or a blank.
                    Return _fieldName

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

            Friend Property ValueField() As String
                Get
                    Return _valueField
                End Get
                Set(ByVal Value As String)
                    _valueField = Value
                End Set
            End Property


            Friend ReadOnly Property TableName() As String _
            Implements IDragNDropObject.TableName
                Get
                    ' Table must have been assigned before this is read, since the alias is taken
                    ' from it directly.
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
