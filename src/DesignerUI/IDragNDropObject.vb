Namespace DesignerUI

    ''' <summary>
    ''' What is being dragged from a designer tab page onto the page layout: its kind, the table and
    ''' field it stands for, the names it carries, the GEN tag prototype it drops, and whether it
    ''' may be dropped into a given section.
    ''' </summary>
    Friend Interface IDragNDropObject
        ReadOnly Property ObjectType() As String
        ReadOnly Property TableName() As String
        ReadOnly Property FieldName() As String
        ReadOnly Property Names() As String()
        ReadOnly Property Payload() As Object
        ReadOnly Property GetGenTagPrototype() As String
        Function CanDrop(ByVal sectionName As GalvaVik.Designer.SectionNameType) As Boolean
    End Interface

End Namespace
