' Enums for query conditions, generated by the xsd tool: the comparison operator, and the kind of
' operand being compared.
Namespace Designer.V.Generated
    <Global.System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    Public Enum QueryOperatorType

        ''' <summary>
        ''' XmlEnum sets the text written to XML, so Item serializes as "=" and Item5 as "&lt;=".
        ''' Members without it, such as lessThan or contains, serialize under their own names.
        ''' </summary>
        <Global.System.Xml.Serialization.XmlEnumAttribute("=")> _
        Item

        lessThan

        <Global.System.Xml.Serialization.XmlEnumAttribute(">")> _
        Item1

        <Global.System.Xml.Serialization.XmlEnumAttribute("!=")> _
        Item2

        <Global.System.Xml.Serialization.XmlEnumAttribute(">=")> _
        Item3

        [null]

        <Global.System.Xml.Serialization.XmlEnumAttribute("!null")> _
        null1

        [like]

        <Global.System.Xml.Serialization.XmlEnumAttribute("!like")> _
        like1

        startsWith

        endsWith

        contains

        <Global.System.Xml.Serialization.XmlEnumAttribute("!contains")> _
        contains1

        lessThanOrEqualTo

        <Global.System.Xml.Serialization.XmlEnumAttribute("<")> _
        Item4

        <Global.System.Xml.Serialization.XmlEnumAttribute("<=")> _
        Item5
    End Enum

    <Global.System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    Public Enum OperandValueType
        ''' <summary>
        ''' Values run from 0 to 5 in declaration order, with FieldReference first.
        ''' </summary>
        FieldReference
        QueryString
        Constant
        BuiltInFunction
        CustomFunction
        CurrentRow
    End Enum
End Namespace
