Imports System.Xml

Namespace Designer

    Partial Class CodeCustomization

        Friend Const SubstitutionNameNode As String = "Name"
        Friend Const AdditionalDescriptionNode As String = "AdditionalDescription"
        Friend Const FrameworkNode As String = "Framework"
        Friend Const LanguageNode As String = "Language"
        Friend Const FileExtensionNode As String = "FileExtension"
        Friend Const ItemsNode As String = "Items"

        Friend _userBindings As New Hashtable
        Friend _numUserSubs As Integer
        Friend _selectedFiles2 As New Hashtable

        ''' <summary>
        ''' The values the user gave the substitution variables, keyed by TypeNameHashkey (type and
        ''' name of the variable).
        ''' </summary>
        Friend Property UserBindings() As Hashtable
            Get
                Return _userBindings
            End Get
            Set(ByVal value As Hashtable)
                _userBindings = value
            End Set
        End Property

        ''' <summary>The number of variables the user has to give a value to.</summary>
        Friend Property NumUserSubs() As Integer
            Get
                Return _numUserSubs
            End Get
            Set(ByVal value As Integer)
                _numUserSubs = value
            End Set
        End Property

        ''' <summary>The file picked for each file substitution (an IO.FileInfo), keyed by the variable name.</summary>
        Friend ReadOnly Property SelectedFiles2() As Hashtable
            Get
                Return _selectedFiles2
            End Get
        End Property

        ''' <summary>
        ''' The name the customization's code is grouped under (its region name): the control name,
        ''' or the name of the customization file when the file names no control.
        ''' </summary>
        Friend ReadOnly Property GroupName() As String
            Get
                If Not IsNothing(_controlName) AndAlso _controlName <> "" Then
                    Return _controlName
                End If
                Return IO.Path.GetFileNameWithoutExtension(_filePath)
            End Get
        End Property

        ''' <summary>The type of the substitution of the given name, or "" when there is none.</summary>
        Friend Function GetSubstitutionType(ByVal name As String) As String
            Dim substitution As CodeSubstitution = GetCodeSubstitution(name)
            If IsNothing(substitution) Then
                Return ""
            End If
            Return substitution.TypeParam
        End Function

        ''' <summary>
        ''' Reads one Substitution element: Name, Type, Description and AdditionalDescription (each
        ''' culture specific), Framework, Language, FileExtension and Items (one item a line).
        ''' Returns Nothing for a node that is no element or has no name, and for a substitution
        ''' meant for another language or framework than the given ones ("" takes any).
        ''' </summary>
        Private Shared Function ReadSubstitution(ByVal node As XmlNode, ByVal language As String, ByVal framework As String) As CodeSubstitution
            If Not TypeOf node Is XmlElement Then Return Nothing

            Dim name As String = ReadChildText(node, SubstitutionNameNode)
            If IsNothing(name) OrElse name.Trim() = "" Then Return Nothing

            Dim substitution As New CodeSubstitution
            substitution.NameParam = name.Trim()
            substitution.TypeParam = ReadChildText(node, TypeNode)
            If IsNothing(substitution.TypeParam) Then substitution.TypeParam = ""
            substitution.DescriptionParam = ReadCustomizationString(node.SelectSingleNode("./" & DescriptionNode))
            substitution.AdditionalDescription = ReadCustomizationString(node.SelectSingleNode("./" & AdditionalDescriptionNode))
            ' A substitution without a Framework or Language element applies to all of them, so
            ' these stay Nothing rather than "".
            substitution.Framework = ReadChildText(node, FrameworkNode)
            substitution.Language = ReadChildText(node, LanguageNode)
            substitution.FileExtension = ReadChildText(node, FileExtensionNode)
            Dim items As String = ReadChildText(node, ItemsNode)
            If IsNothing(items) Then
                substitution.SpecifiedItems = New String() {}
            Else
                substitution.SpecifiedItems = SplitLines(items)
            End If

            If language <> "" AndAlso Not IsNothing(substitution.Language) AndAlso substitution.Language <> "" AndAlso substitution.Language <> language Then
                Return Nothing
            End If
            If framework <> "" AndAlso Not IsNothing(substitution.Framework) AndAlso substitution.Framework <> "" AndAlso substitution.Framework <> framework Then
                Return Nothing
            End If
            Return substitution
        End Function

        ''' <summary>The text of the named child element, or Nothing when there is none.</summary>
        Private Shared Function ReadChildText(ByVal node As XmlNode, ByVal childName As String) As String
            Dim child As XmlNode = node.SelectSingleNode("./" & childName)
            If IsNothing(child) Then Return Nothing
            Return child.InnerText
        End Function

    End Class

End Namespace
