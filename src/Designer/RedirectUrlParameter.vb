' Models one redirect URL parameter of the form Name=Value and converts it to and from text. Parse
' splits the text at its single '='. When the value holds a braced expression with a prefix
' BaseRecord recognizes, Parse peels off an optional control name, an optional NoUrlEncode marker,
' the key token and an optional key value. ToString rebuilds that layout from the properties, so a
' parse-then-print round trip turns aliases such as ID into PK.
Imports BaseClasses.Utils.StringUtils
Imports BaseClasses.Data
Imports BaseClasses.Utils

Namespace Designer
Public Class RedirectUrlParameter

    ''' <summary>
    ''' Marker written inside the braces, before the key token, when the value must not be
    ''' URL-encoded; Parse matches it case-insensitively.
    ''' </summary>
    Public Const PREFIX_NO_ENCODE As String = "NoUrlEncode"

    Public Sub New()
        ' This constructor is needed for Serialization
    End Sub

    ''' <summary>
    ''' Defaults to a PK key with no control, no key value and URL encoding on; Parse keeps these
    ''' when the value holds no expression.
    ''' </summary>
    Public Sub New(ByVal paramName As String, ByVal paramValue As String)
        _name = paramName
        _valueString = paramValue
        _controlName = Nothing
        _noUrlEncode = False
        _key = KeyType.PK
        _keyValue = Nothing
    End Sub

    Private _name As String

    Public Property Name() As String
        Get
            Return Me._name
        End Get
        Set(ByVal Value As String)
            Me._name = Value
        End Set
    End Property

    Private _valueString As String

    Public Property ValueString() As String
        Get
            Return Me._valueString
        End Get
        Set(ByVal Value As String)
            Me._valueString = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the text after the first '=' in ValueString, so "a=b" gives "b". A value with no
    ''' '=', or one ending in '=' such as "abc=", is returned whole. ValueString must not be
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property ConstantString() As String
        Get
            Dim ind As Integer = Me._valueString.IndexOf("=")
            If ind >= 0 Then
                If Me._valueString.EndsWith("=") Then
                    Return Me._valueString
                Else
                    Return Me._valueString.Substring(ind + 1)
                End If
            Else
                Return Me._valueString
            End If
        End Get
    End Property

    ''' <summary>
    ''' Parse never assigns CONSTANT, so a parameter is constant only when Key is set to it through
    ''' the property.
    ''' </summary>
    Public ReadOnly Property IsConstantValue() As Boolean
        Get
            Return Key = KeyType.CONSTANT
        End Get
    End Property

    Private _controlName As String

    Public Property ControlName() As String
        Get
            Return Me._controlName
        End Get
        Set(ByVal Value As String)
            Me._controlName = Value
        End Set
    End Property

    Private _noUrlEncode As Boolean

    Public Property NoUrlEncode() As Boolean
        Get
            Return Me._noUrlEncode
        End Get
        Set(ByVal Value As Boolean)
            Me._noUrlEncode = Value
        End Set
    End Property

    ''' <summary>
    ''' Members count up from 0 in the order listed; ToString writes each non-CONSTANT member's name
    ''' as the key token.
    ''' </summary>
    Public Enum KeyType
        PK = 0
        DK
        FK
        FV
        FVS
        FDV
        PAGE
        PAGECOUNT
        TNAME
        CONSTANT
    End Enum

    Private _key As KeyType

    Public Property Key() As KeyType
        Get
            Return Me._key
        End Get
        Set(ByVal Value As KeyType)
            Me._key = Value
        End Set
    End Property

    Private _keyValue As String

    Public Property KeyValue() As String
        Get
            Return Me._keyValue
        End Get
        Set(ByVal Value As String)
            Me._keyValue = Value
        End Set
    End Property

    ''' <summary>
    ''' For example, Name "id", ControlName "Grid1", NoUrlEncode True, Key FV and KeyValue "Name"
    ''' give "id={Grid1:NoUrlEncode:FV:Name}". A constant parameter gives only Name=ValueString.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        sb.Append(Name)
        sb.Append("=")
        If IsConstantValue Then
            sb.Append(ValueString)
        Else
            sb.Append("{")
            If Not IsNothing(ControlName) Then
                sb.Append(ControlName)
                sb.Append(":")
            End If
            If NoUrlEncode Then
                sb.Append(PREFIX_NO_ENCODE)
                sb.Append(":")
            End If
            Select Case Key
                Case KeyType.PK
                    sb.Append("PK")
                Case KeyType.DK
                    sb.Append("DK")
                Case KeyType.FK
                    sb.Append("FK")
                Case KeyType.FV
                    sb.Append("FV")
                Case KeyType.FVS
                    sb.Append("FVS")
                Case KeyType.FDV
                    sb.Append("FDV")
                Case KeyType.PAGE
                    sb.Append("PAGE")
                Case KeyType.PAGECOUNT
                    sb.Append("PAGECOUNT")
                Case KeyType.TNAME
                    sb.Append("TNAME")
            End Select
            If Not IsNothing(KeyValue) Then
                sb.Append(":")
                sb.Append(KeyValue)
            End If
            sb.Append("}")
        End If
        Return sb.ToString()
    End Function

    Public Shared Function Parse(ByVal urlParam As String) As RedirectUrlParameter
        ' The '=' must exist and must not be the first character, so an empty name is rejected.
        If IsNothing(urlParam) OrElse urlParam.Length = 0 OrElse urlParam.IndexOf("=") <= 0 Then
            Throw New ArgumentException("Invalid URL parameter format.")
        End If

        ' More than one '=' yields more than two pieces and is rejected, so Parse cannot accept a
        ' value that contains '='.
        Dim urlParams() As String = urlParam.Split("="c)
        If CType(urlParams, Array).Length() <> 2 Then
            Throw New ArgumentException("Invalid URL parameter format.")
        End If
        Dim name As String = urlParams(0)
        Dim valueString As String = urlParams(1)

        Dim param As New RedirectUrlParameter(name, valueString)
        ' A value without a '{' before a '}', or without a recognized expression prefix, is kept
        ' as plain text with the constructor's PK default.
        If valueString.IndexOf("{"c) < 0 _
                Or valueString.IndexOf("}"c) < 0 _
                OrElse valueString.IndexOf("{"c) > valueString.IndexOf("}"c) _
                OrElse Not BaseRecord.ContainsKnownExpressionPrefix(valueString) Then
            Return param
        End If

        ' Takes the text between the first '{' and the first '}' after it, so "{Grid1:FV:Name}"
        ' gives "Grid1:FV:Name".
        Dim expressionString As String = valueString.Substring(valueString.IndexOf("{"c) + 1)
        expressionString = expressionString.Substring(0, expressionString.IndexOf("}"c))
        Dim keyString As String
        Dim controlName As String = Nothing

        ' A colon at position 0 is ignored, which leaves controlName as Nothing.
        If expressionString.IndexOf(":") > 0 Then
            controlName = expressionString.Substring(0, expressionString.IndexOf(":"))
        End If

        ' The first segment counts as a control name only when it is not the NoUrlEncode marker, a
        ' PAGE, PAGECOUNT or TNAME token, or an expression prefix, all compared
        ' case-insensitively. Otherwise the whole expression is the key part.
        If Not IsNothing(controlName) AndAlso controlName.Length > 0 _
            AndAlso InvariantUCase(controlName) <> InvariantUCase(PREFIX_NO_ENCODE) _
            AndAlso InvariantUCase(controlName) <> InvariantUCase("PAGE") _
            AndAlso InvariantUCase(controlName) <> InvariantUCase("PAGECOUNT") _
            AndAlso InvariantUCase(controlName) <> InvariantUCase("TNAME") _
            AndAlso Not BaseRecord.IsKnownExpressionPrefix(controlName) Then
            'Move on to control name
            param.ControlName = controlName
            keyString = expressionString.Substring(expressionString.IndexOf(":") + 1)
        Else
            keyString = expressionString
        End If

        If InvariantLCase(keyString).StartsWith(InvariantLCase(PREFIX_NO_ENCODE) & ":") Then
            param.NoUrlEncode = True
            keyString = keyString.Substring((PREFIX_NO_ENCODE & ":").Length)
        End If

        ' Only the first colon splits, so "FV:a:b" yields key "FV" and KeyValue "a:b".
        If keyString.IndexOf(":") > 0 Then
            param.KeyValue = keyString.Substring(keyString.IndexOf(":") + 1)
            keyString = keyString.Substring(0, keyString.IndexOf(":"))
        End If

        ' Each alias maps to one member: ID to PK, CV to FV, CVS to FVS and CDV to FDV. Any other
        ' token throws, so this never produces CONSTANT.
        Select Case InvariantUCase(keyString)
            Case "ID", "PK"
                param.Key = KeyType.PK
            Case "DK"
                param.Key = KeyType.DK
            Case "FK"
                param.Key = KeyType.FK
            Case "FV", "CV"
                param.Key = KeyType.FV
            Case "FVS", "CVS"
                param.Key = KeyType.FVS
            Case "FDV", "CDV"
                param.Key = KeyType.FDV
            Case "PAGE"
                param.Key = KeyType.PAGE
            Case "PAGECOUNT"
                param.Key = KeyType.PAGECOUNT
            Case "TNAME"
                param.Key = KeyType.TNAME
            Case Else
                Throw New ArgumentException("Invalid URL parameter format.")
        End Select

        Return param
    End Function


End Class
End Namespace
