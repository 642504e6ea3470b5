Imports System.ComponentModel
Imports System.Xml

Namespace Designer

    ''' <summary>
    ''' No is 0 and Yes is 1, the enum's default values; getYesNoValue maps a Boolean onto them.
    ''' </summary>
    Public Enum YESNOEnum
        No
        Yes
    End Enum

    ''' <summary>One property shown in a property grid: its name, value, type name, default and whether it can be changed.</summary>
    Public Class PropertySpec
        Public Property Name As String
        Public Property Value As Object
        Public Property TypeName As String
        Public Property DefaultValue As Object
        Public Property ReadOnlyProperty As Boolean
        ''' <summary>
        ''' Category and Description start as empty strings, so a spec built in code without them
        ''' still gives SpecDescriptor non-null text for its attributes.
        ''' </summary>
        Public Property Category As String = ""
        Public Property Description As String = ""
    End Class

    ''' <summary>
    ''' A set of properties a property grid shows and edits as if they were the properties of one
    ''' object; a property whose value is a PropertyTable expands into its own properties. Read
    ''' from a file of &lt;Property Name="…" Type="…" Category="…" Description="…"&gt;value&lt;/Property&gt;
    ''' elements (a Property holding Property elements is a nested table).
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class PropertyTable
        Implements ICustomTypeDescriptor

        ''' <summary>
        ''' Holds PropertySpec objects in the order they were added. Item and GetProperties both
        ''' walk this list, and a duplicate name keeps both entries.
        ''' </summary>
        Private m_Properties As New ArrayList

        Public Sub New()
        End Sub

        ''' <summary>
        ''' XmlDocument.Load throws on a missing or malformed file, and that exception leaves this
        ''' constructor. Only the root element's own Property children become properties.
        ''' </summary>
        Public Sub New(ByVal fileName As String)
            Dim doc As New XmlDocument
            doc.Load(fileName)
            Load(doc.DocumentElement)
        End Sub

        ''' <summary>
        ''' Only direct child elements named Property are read; text, comments and other elements
        ''' are skipped. For a nested table, parent is the outer Property element.
        ''' </summary>
        Private Sub Load(ByVal parent As XmlElement)
            For Each node As XmlNode In parent.ChildNodes
                Dim e As XmlElement = TryCast(node, XmlElement)
                If e Is Nothing OrElse e.LocalName <> "Property" Then Continue For
                Dim spec As New PropertySpec
                spec.Name = e.GetAttribute("Name")
                spec.Category = e.GetAttribute("Category")
                spec.Description = e.GetAttribute("Description")
                ' Only the exact text "true" makes the property read-only; "True" or a missing
                ' attribute leaves it editable.
                spec.ReadOnlyProperty = e.GetAttribute("ReadOnly") = "true"
                ' Any child Property element makes this property a nested table, and its own inner
                ' text is then ignored.
                If e.SelectSingleNode("Property") IsNot Nothing Then
                    Dim nested As New PropertyTable
                    nested.Load(e)
                    spec.Value = nested
                    spec.TypeName = GetType(PropertyTable).FullName
                Else
                    ' Without a Type attribute the value is a String.
                    spec.TypeName = If(e.HasAttribute("Type"), e.GetAttribute("Type"), GetType(String).FullName)
                    ' Type.GetType returns Nothing for a name it cannot resolve, and the raw text
                    ' is then kept as a String. For example, Type="System.Int32" with text "42"
                    ' gives the Integer 42. Text the converter rejects is not caught here.
                    Dim type As Type = System.Type.GetType(spec.TypeName)
                    spec.Value = If(type Is Nothing, e.InnerText, TypeDescriptor.GetConverter(type).ConvertFromInvariantString(e.InnerText))
                End If
                ' The loaded value is the default, so ResetValue returns a property to what the
                ' file said. For a nested table this is the same object.
                spec.DefaultValue = spec.Value
                Add(spec)
            Next
        End Sub

        Public Property Properties() As ArrayList
            Get
                Return m_Properties
            End Get
            Set(ByVal value As ArrayList)
                ' Assigning Nothing gives an empty list, so m_Properties is never Nothing.
                m_Properties = If(value, New ArrayList)
            End Set
        End Property

        Public Sub Add(ByVal spec As PropertySpec)
            m_Properties.Add(spec)
        End Sub

        ''' <summary>The property of that name, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As PropertySpec
            Get
                ' This is a linear, case-sensitive search that returns the first spec with a
                ' matching name.
                For Each spec As PropertySpec In m_Properties
                    If spec.Name = name Then Return spec
                Next
                Return Nothing
            End Get
        End Property

        Public Shared Function getYesNoValue(ByVal value As Boolean) As YESNOEnum
            Return If(value, YESNOEnum.Yes, YESNOEnum.No)
        End Function

        ''' <summary>
        ''' The grid shows a nested table's collapsed row through its string form, so the row is
        ''' left blank.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return ""
        End Function

#Region "What the property grid sees"

        ''' <summary>
        ''' Reads and writes go straight to the wrapped spec; the component argument of each
        ''' override is ignored.
        ''' </summary>
        Private Class SpecDescriptor
            Inherits PropertyDescriptor

            Private ReadOnly m_Spec As PropertySpec

            Friend Sub New(ByVal spec As PropertySpec)
                ' These attributes give the grid its grouping by category and its help text.
                MyBase.New(spec.Name, New Attribute() {New CategoryAttribute(spec.Category), New DescriptionAttribute(spec.Description)})
                m_Spec = spec
            End Sub

            Public Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(PropertyTable)
                End Get
            End Property

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return m_Spec.ReadOnlyProperty
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As Type
                Get
                    Dim type As Type = Nothing
                    ' The named type is tried first, then the value's runtime type, and String
                    ' last.
                    If m_Spec.TypeName IsNot Nothing Then type = System.Type.GetType(m_Spec.TypeName)
                    If type Is Nothing AndAlso m_Spec.Value IsNot Nothing Then type = m_Spec.Value.GetType()
                    Return If(type, GetType(String))
                End Get
            End Property

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                ' Reset is offered only when there is a default and it differs by Equals. For
                ' example, default 5 and value 7 give True. For types without their own Equals
                ' this compares references.
                Return m_Spec.DefaultValue IsNot Nothing AndAlso Not m_Spec.DefaultValue.Equals(m_Spec.Value)
            End Function

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return m_Spec.Value
            End Function

            Public Overrides Sub ResetValue(ByVal component As Object)
                m_Spec.Value = m_Spec.DefaultValue
            End Sub

            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                m_Spec.Value = value
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                ' A value counts as changed exactly when it can be reset.
                Return CanResetValue(component)
            End Function
        End Class

        ''' <summary>
        ''' The attributes filter is not applied: every spec gets a fresh descriptor on each call.
        ''' </summary>
        Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Dim list As New List(Of PropertyDescriptor)
            For Each spec As PropertySpec In m_Properties
                list.Add(New SpecDescriptor(spec))
            Next
            Return New PropertyDescriptorCollection(list.ToArray())
        End Function

        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return GetProperties(Nothing)
        End Function

        ''' <summary>
        ''' Passing True makes TypeDescriptor use the class's own metadata rather than calling back
        ''' into this ICustomTypeDescriptor, which would recurse.
        ''' </summary>
        Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            Return TypeDescriptor.GetAttributes(Me, True)
        End Function

        Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
            Return TypeDescriptor.GetClassName(Me, True)
        End Function

        Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
            Return TypeDescriptor.GetComponentName(Me, True)
        End Function

        Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
            Return TypeDescriptor.GetConverter(Me, True)
        End Function

        Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
            Return TypeDescriptor.GetDefaultEvent(Me, True)
        End Function

        Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
            ' There is no default property, so the grid selects none first.
            Return Nothing
        End Function

        Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, True)
        End Function

        Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            ' The table owns all its specs, including those of a nested table reached through that
            ' table's own descriptors.
            Return Me
        End Function

#End Region

    End Class

End Namespace
