' Specializes CodeDocument for Visual Basic source by overriding its language-specific members. It
' pairs begin and end regular expressions for classes, subs, functions and namespaces. It also
' supplies the language id "vb", a tab as comment prefix and an apostrophe as line comment prefix,
' and reports no iteration support. StripProcedureSignatures passes the same modifier patterns
' used by the sub and function block tokens to RemoveLinesFromBeginningThroughHandles, so both
' stay in step.
#Region "Imports statements"

Imports BaseClasses.Utils
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

#End Region

Namespace DesignerUI

    Partial Class VisualBasicSourceProcessor
        Inherits CodeDocument

        ''' <summary>
        ''' The optional flag defaults to True and is forwarded unchanged, while the base
        ''' constructor's third argument is always False here.
        ''' </summary>
        Friend Sub New(ByVal filePath As String, Optional ByVal strIsAFilePath As Boolean = True)
            MyBase.New(filePath, strIsAFilePath, False)
        End Sub


        ''' <summary>
        ''' Returns a tab character, separate from LineCommentPrefix, which returns the apostrophe.
        ''' </summary>
        Protected Overrides ReadOnly Property CommentPrefix() As String
            Get
                Return vbTab
            End Get
        End Property


        ''' <summary>
        ''' Begin patterns take leading spaces or tabs, the keywords, the rest of the line up to a
        ''' carriage return and an optional line break. Modifiers are optional but must appear in
        ''' the order Overrides, Overridable, Shared, so "Public Shared Sub X()" matches and "Public
        ''' Overridable Overrides Sub X()" does not.
        ''' </summary>
        Protected Overrides Sub DefineBlockTokens(ByVal contents As String, ByRef blockTokens As CodeDocument.BlockTokenSet)

            ' blockTokens is ByRef, so any incoming set is replaced by this new one, which starts
            ' with the Private Class pair.
            blockTokens = New CodeDocument.BlockTokenSet(
                    "[ \t]*Private\s+Class[^\r]*\r?\n?",
                    "\r?\n?[ \t]*End\s+Class[ \t]*[^\r]*",
                    Me)

            ' The class name is a run of non-whitespace, followed by an optional Inherits clause
            ' with a dotted name and an optional Implements list, so "Public Class Foo Inherits
            ' Bar.Baz" matches.
            blockTokens.Add(
                    "[ \t]*Public\s+Class\s+[^\s]+(\s+Inherits\s+[\w.]+\s?\r?\n?)?(\s+Implements\s+[\s\w,.]*)?\r?\n?",
                    "\r?\n?[ \t]*End\s+Class[ \t]*[^\r]*",
                    Me)
            ' Sub and function end patterns, unlike the class and namespace ones, do not absorb a
            ' preceding line break.
            blockTokens.Add(
                    "[ \t]*Public\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Sub[^\r]*\r?\n?",
                    "[ \t]*End\s+Sub[ \t]*[^\r]*",
                    Me)
            blockTokens.Add(
                    "[ \t]*Protected\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Sub[^\r]*\r?\n?",
                    "[ \t]*End\s+Sub[ \t]*[^\r]*",
                    Me)
            blockTokens.Add(
                    "[ \t]*Private\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Sub[^\r]*\r?\n?",
                    "[ \t]*End\s+Sub[ \t]*[^\r]*",
                    Me)
            blockTokens.Add(
                    "[ \t]*Public\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Function[^\r]*\r?\n?",
                    "[ \t]*End\s+Function[ \t]*[^\r]*",
                    Me)
            blockTokens.Add(
                    "[ \t]*Protected\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Function[^\r]*\r?\n?",
                    "[ \t]*End\s+Function[ \t]*[^\r]*",
                    Me)
            blockTokens.Add(
                    "[ \t]*Private\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Function[^\r]*\r?\n?",
                    "[ \t]*End\s+Function[ \t]*[^\r]*",
                    Me)

            blockTokens.Add(
                    "[ \t]*Namespace\s+[^\s]+[^\r]*\r?\n?",
                    "\r?\n?[ \t]*End\s+Namespace[ \t]*[^\r]*",
                    Me)

        End Sub

        Protected Overrides Function GetLanguageId() As String
            Return "vb"
        End Function

        Protected Overrides ReadOnly Property LineCommentPrefix() As String
            Get
                Return "'"
            End Get
        End Property

        ''' <summary>
        ''' Sub patterns allow a trailing Handles clause, and every other strVBType (the comparison
        ''' is case-sensitive) gets an optional As return type with optional "()". Parameters are
        ''' limited to word characters, whitespace, commas, dots and "()" pairs.
        ''' </summary>
        Private Function CreateRegularExpressionBlock(ByVal strSubFunc As String, ByVal strVBType As String) As String
            'Expects something like
            'Public Overridable Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs)
            'Public Overridable Function Page_FormHandler1EventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs, Optional ByVal transientData As GalvaVik.DesignerLibrary.iTransientData = Nothing)

            If strVBType.Equals("Sub") Then
                'Begin VB Handles (or End of line)
                'End VB Handles (or End of line)
                Return strSubFunc & "\s+[^\(]+\(([\s\w,.]*(\(\))*)*\)([\s_]+Handles[\s_]+[\w.]+)?"
            Else
                'Begin VB Function
                'End VB Function
                Return strSubFunc & "\s+[^\(]+\(([\s\w,.]*(\(\))*)*\)([\s_]+As[\s_]+[\w.]+(\(\))*)?"
            End If

        End Function

        ''' <summary>
        ''' contents is ByRef, so each call sees the previous call's result, with Public, Protected
        ''' and Private subs handled before functions.
        ''' </summary>
        Protected Overrides Sub StripProcedureSignatures(ByRef contents As String)
            'This list should be inclusive of anything that VB generates during page_load
            RemoveLinesFromBeginningThroughHandles(contents, "[ \t]*Public\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Sub", "Sub")
            RemoveLinesFromBeginningThroughHandles(contents, "[ \t]*Protected\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Sub", "Sub")
            RemoveLinesFromBeginningThroughHandles(contents, "[ \t]*Private\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Sub", "Sub")
            RemoveLinesFromBeginningThroughHandles(contents, "[ \t]*Public\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Function", "Function")
            RemoveLinesFromBeginningThroughHandles(contents, "[ \t]*Protected\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Function", "Function")
            RemoveLinesFromBeginningThroughHandles(contents, "[ \t]*Private\s+(Overrides\s+)?(Overridable\s+)?(Shared\s+)?Function", "Function")

        End Sub



        Protected Overrides ReadOnly Property SupportsIteration() As Boolean
            Get
                Return False
            End Get
        End Property

    End Class


End Namespace
