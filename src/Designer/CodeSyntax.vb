' Maps a CodeLanguage value to the literal text that generated code needs for the null value, the
' current-instance keyword, the start of a line comment and the start of a doc comment. Each
' lookup is a Select on the language that throws ArgumentOutOfRangeException for any language it
' has no entry for. JScript has entries only in NullLiteral and CommentPrefix, so ThisKeyword and
' XmlDocPrefix throw for it. The class holds no state and cannot be instantiated.
Imports System.Management

Namespace Designer

    ''' <summary>
    ''' This class contains constants that can be translated directly into
    ''' the generated code, or that differ depending on the target language.
    ''' </summary>
    Friend NotInheritable Class CodeSyntax

#Region "CodeGen Keywords"
        Friend Const VbMeKeyword As String = "Me"
        Friend Const CSharpThisKeyword As String = "this"
        Friend Const VbNothingKeyword As String = "Nothing"
        Friend Const NullKeyword As String = "null"
#End Region

#Region "Code Comment Begin"
        Friend Const VbCommentPrefix As String = "'"
        Friend Const CSharpCommentPrefix As String = "//"
        Friend Const JScriptCommentPrefix As String = "//"
#End Region

        ''' <summary>
        ''' The doc prefixes end in a space, so text appended to them needs no separator of its own.
        ''' </summary>
        Friend Const VbXmlDocPrefix As String = "''' "
        Friend Const CSharpXmlDocPrefix As String = "/// "

        ''' <summary>
        ''' The private constructor keeps the class from being created; every member is a constant
        ''' or Shared.
        ''' </summary>
        Private Sub New()
        End Sub

#Region "String keywords"
        Friend Shared Function NullLiteral(ByVal codeLang As CodeLanguage) As String
            Select Case codeLang
                Case CodeLanguage.VB
                    Return VbNothingKeyword
                Case CodeLanguage.CSharp
                    Return NullKeyword
                ' JScript uses the same null literal as C#, so it returns the same constant.
                Case CodeLanguage.JScript
                    Return NullKeyword
                Case Else
                    Throw New ArgumentOutOfRangeException("codeLang", codeLang, Nothing)
            End Select
        End Function

        Friend Shared Function ThisKeyword(ByVal codeLang As CodeLanguage) As String
            Select Case codeLang
                Case CodeLanguage.VB
                    Return VbMeKeyword
                Case CodeLanguage.CSharp
                    Return CSharpThisKeyword
                ' JScript reaches this branch and throws here, although NullLiteral and
                ' CommentPrefix accept it.
                Case Else
                    Throw New ArgumentOutOfRangeException("codeLang", codeLang, Nothing)
            End Select
        End Function
#End Region

#Region "Get Comment strings"
        ''' <summary>
        '''   Returns the language specific begin code comment string
        ''' </summary>
        Friend Shared Function CommentPrefix(ByVal codeLang As CodeLanguage) As String
            Select Case codeLang
                Case CodeLanguage.VB
                    Return VbCommentPrefix
                Case CodeLanguage.CSharp
                    Return CSharpCommentPrefix
                Case CodeLanguage.JScript
                    Return JScriptCommentPrefix
                Case Else
                    Throw New ArgumentOutOfRangeException("codeLang", codeLang, Nothing)
            End Select
        End Function

        ''' <summary>
        ''' Returns the language specific begin doc comment string
        ''' </summary>
        Friend Shared Function XmlDocPrefix(ByVal codeLang As CodeLanguage) As String
            Select Case codeLang
                Case CodeLanguage.VB
                    Return VbXmlDocPrefix
                Case CodeLanguage.CSharp
                    Return CSharpXmlDocPrefix
                ' JScript has no doc comment prefix here, so it throws like any unlisted language.
                Case Else
                    Throw New ArgumentOutOfRangeException("codeLang", codeLang, Nothing)
            End Select
        End Function
#End Region
    End Class
End Namespace
