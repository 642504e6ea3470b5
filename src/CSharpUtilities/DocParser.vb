Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace Global.CSharpUtilities.DocParser

    ''' <summary>What DocGenerator reads and where it writes.</summary>
    Public Class Options
        ''' <summary>The Visual Basic source files.</summary>
        Public Files As Array
        ''' <summary>
        ''' Used by ParseFile to read each source file. Lines are trimmed and matched against Prefix
        ''' only after decoding, so this must match the files' real encoding.
        ''' </summary>
        Public SourceEncoding As Encoding = Encoding.UTF8
        ''' <summary>The assembly the sources build (its name is written into the file).</summary>
        Public AssemblyFile As String
        ''' <summary>The project's root namespace, in front of every name.</summary>
        Public RootNamespace As String = ""
        ''' <summary>The XML documentation file written.</summary>
        Public OutputXML As String
        ''' <summary>The start of a documentation comment line (''').</summary>
        Public Prefix As String = "'''"
    End Class

    ''' <summary>
    ''' Writes the XML documentation file of Visual Basic sources: the documentation comment lines
    ''' above each declaration become a member entry named T:, M:, P:, F: or E: with its full name.
    ''' </summary>
    Public Class DocGenerator

        ''' <summary>
        ''' Must be set before Parse runs. Parse reads Files, AssemblyFile and OutputXML from it,
        ''' and ParseFile reads RootNamespace, SourceEncoding and Prefix.
        ''' </summary>
        Public Options As Options
        ''' <summary>
        ''' Optional. When it is Nothing, Report drops every status and error message.
        ''' </summary>
        Public MessageRecipient As GalvaVik.Designer.DocumentationMessageRecipient

        ''' <summary>
        ''' Matches zero or more modifier keywords, each followed by whitespace. Declaration puts it
        ''' before the declaration keyword; Field puts it after the access keyword.
        ''' </summary>
        Private Const Modifiers As String = "(?:(?:Public|Private|Friend|Protected|Shared|Overridable|Overrides|Overloads|MustInherit|NotInheritable|MustOverride|NotOverridable|Partial|ReadOnly|WriteOnly|Shadows|Default|WithEvents|Static|Widening|Narrowing|Custom|Async|Iterator)\s+)*"
        ''' <summary>
        ''' For "Friend Shared Function Qualify(ByVal x As String) As String", kind is "Function",
        ''' name is "Qualify" and rest is "(ByVal x As String) As String". The name may be dotted
        ''' (as in "Namespace A.B") or bracketed.
        ''' </summary>
        Private Shared ReadOnly Declaration As New Regex("^" & Modifiers & "(?<kind>Namespace|Class|Module|Structure|Interface|Enum|Sub|Function|Property|Event|Delegate\s+Sub|Delegate\s+Function|Const|Operator)\s+(?<name>\[?[\w.]+\]?)(?<rest>.*)$", RegexOptions.IgnoreCase)
        ''' <summary>
        ''' Needs an access keyword or Dim first and " As" after the name. "Public Files As Array"
        ''' gives "Files"; a declaration with no As clause is not recognised.
        ''' </summary>
        Private Shared ReadOnly Field As New Regex("^(?:Public|Private|Friend|Protected|Dim)\s+" & Modifiers & "(?<name>\[?\w+\]?)(?:\(\))?\s+As\b", RegexOptions.IgnoreCase)
        ''' <summary>
        ''' Matches only the blocks that ParseFile pushes onto its scope. End Sub, End Enum and
        ''' similar lines match neither this nor Declaration, so they just clear the pending
        ''' comment.
        ''' </summary>
        Private Shared ReadOnly EndBlock As New Regex("^End\s+(?<kind>Namespace|Class|Module|Structure|Interface)\b", RegexOptions.IgnoreCase)

        ''' <summary>
        ''' Each file's entries go straight into the shared members element. If a file throws, it is
        ''' reported and left out of count, but entries it added before failing stay in the output.
        ''' </summary>
        Public Sub Parse()
            Dim doc As New XmlDocument
            Dim root As XmlElement = doc.CreateElement("doc")
            doc.AppendChild(root)
            Dim assembly As XmlElement = doc.CreateElement("assembly")
            Dim name As XmlElement = doc.CreateElement("name")
            ' "bin\App.dll" gives "App"; a missing AssemblyFile gives an empty name.
            name.InnerText = Path.GetFileNameWithoutExtension(If(Options.AssemblyFile, ""))
            assembly.AppendChild(name)
            root.AppendChild(assembly)
            Dim members As XmlElement = doc.CreateElement("members")
            root.AppendChild(members)
            Dim count As Integer = 0
            For Each file As String In Options.Files
                Try
                    ParseFile(file, members)
                    count += 1
                Catch ex As Exception
                    Report(file & ": " & ex.Message, True)
                End Try
            Next
            ' The file is saved even when every source failed; its members element is then empty.
            doc.Save(Options.OutputXML)
            Report("Read the documentation comments of " & count & " files.", False)
        End Sub

        Private Sub Report(ByVal message As String, ByVal isError As Boolean)
            If MessageRecipient Is Nothing Then Return
            If isError Then
                MessageRecipient.DisplayErrorMessage(message)
            Else
                MessageRecipient.DisplayStatusMessage(message)
            End If
        End Sub

        ''' <summary>
        ''' scope holds the name parts of the enclosing namespaces and types. kinds records how many
        ''' parts each open block added, so its End line can remove exactly those. comment collects
        ''' documentation lines until the next code line.
        ''' </summary>
        Private Sub ParseFile(ByVal file As String, ByVal members As XmlElement)
            Dim scope As New List(Of String)
            If Options.RootNamespace <> "" Then scope.Add(Options.RootNamespace)
            Dim kinds As New Stack(Of Integer)
            Dim comment As New StringBuilder
            For Each rawLine As String In IO.File.ReadAllLines(file, Options.SourceEncoding)
                Dim line As String = rawLine.Trim()
                ' This test comes before the "'" skip below, because the prefix itself starts with
                ' an apostrophe. Since the line is already trimmed, indented documentation lines
                ' count too.
                If line.StartsWith(Options.Prefix) Then
                    comment.AppendLine(line.Substring(Options.Prefix.Length))
                    Continue For
                End If
                ' Blank lines, attribute lines, plain comments and directives keep the pending
                ' comment, so documentation above an attribute still reaches the declaration below
                ' it.
                If line = "" OrElse line.StartsWith("<") OrElse line.StartsWith("'") OrElse line.StartsWith("#") Then Continue For
                Dim endMatch As Match = EndBlock.Match(line)
                If endMatch.Success Then
                    ' Peek gives the index offset and Pop the count. After "Namespace A.B" (2
                    ' pushed), scope [Root, A, B] becomes [Root]. With an empty stack, the End
                    ' line only clears the comment.
                    If kinds.Count > 0 Then scope.RemoveRange(scope.Count - kinds.Peek(), kinds.Pop())
                    comment.Length = 0
                    Continue For
                End If
                Dim id As String = Nothing
                Dim m As Match = Declaration.Match(line)
                If m.Success Then
                    ' Collapsing whitespace and lowercasing turns "Delegate   Sub" into "delegate
                    ' sub", so it matches a Case below.
                    Dim kind As String = Regex.Replace(m.Groups("kind").Value, "\s+", " ").ToLowerInvariant()
                    Dim memberName As String = m.Groups("name").Value.Trim("["c, "]"c)
                    Select Case kind
                        Case "namespace", "class", "module", "structure", "interface"
                            ' A namespace gets no entry but still adds its parts to scope. Class
                            ' Outer then makes a nested Inner "T:…Outer.Inner".
                            If kind <> "namespace" Then id = "T:" & Qualify(scope, memberName)
                            Dim parts As String() = memberName.Split("."c)
                            scope.AddRange(parts)
                            kinds.Push(parts.Length)
                        Case "enum", "delegate sub", "delegate function"
                            id = "T:" & Qualify(scope, memberName)
                        Case "sub", "function", "operator"
                            ' "Sub New(ByVal s As String)" becomes
                            ' "M:<scope>.#ctor(System.String)".
                            Dim methodName As String = If(String.Equals(memberName, "New", StringComparison.OrdinalIgnoreCase), "#ctor", memberName)
                            id = "M:" & Qualify(scope, methodName) & ParameterList(m.Groups("rest").Value)
                        Case "property"
                            id = "P:" & Qualify(scope, memberName) & ParameterList(m.Groups("rest").Value)
                        Case "event"
                            id = "E:" & Qualify(scope, memberName)
                        Case "const"
                            id = "F:" & Qualify(scope, memberName)
                    End Select
                Else
                    Dim f As Match = Field.Match(line)
                    If f.Success Then id = "F:" & Qualify(scope, f.Groups("name").Value.Trim("["c, "]"c))
                End If
                ' The comment is reset after every other code line, so documentation lines belong
                ' only to the next code line.
                If id IsNot Nothing AndAlso comment.Length > 0 Then AddMember(members, id, comment.ToString())
                comment.Length = 0
            Next
        End Sub

        ''' <summary>
        ''' With scope [Root, A] and name "Options" the result is "Root.A.Options"; with an empty
        ''' scope, the name is returned unchanged.
        ''' </summary>
        Private Shared Function Qualify(ByVal scope As List(Of String), ByVal name As String) As String
            If scope.Count = 0 Then Return name
            Return String.Join(".", scope.ToArray()) & "." & name
        End Function

        ''' <summary>"(ByVal a As String, ByRef b() As Integer)" gives "(System.String,System.Int32[]@)"; no parameters give "".</summary>
        Private Shared Function ParameterList(ByVal rest As String) As String
            Dim text As String = rest.Trim()
            If Not text.StartsWith("(") Then Return ""
            ' depth finds the ")" that closes the first "(", so the "()" of an array parameter
            ' such as "b() As Integer" stays inside the list.
            Dim depth As Integer = 0, close As Integer = -1
            For i As Integer = 0 To text.Length - 1
                If text(i) = "("c Then depth += 1
                If text(i) = ")"c Then depth -= 1
                If depth = 0 Then
                    close = i
                    Exit For
                End If
            Next
            ' "()" gives close = 1 and no closing parenthesis leaves close at -1; both return "".
            ' A property "Item() As X" therefore gets no list.
            If close <= 1 Then Return ""
            Dim types As New List(Of String)
            For Each parameter As String In text.Substring(1, close - 1).Split(","c)
                Dim p As String = parameter.Trim()
                If p = "" Then Continue For
                Dim asIndex As Integer = p.IndexOf(" As ", StringComparison.OrdinalIgnoreCase)
                ' A parameter with no As clause counts as Object. Anything from "=" on, such as an
                ' Optional default, is dropped.
                Dim typeName As String = If(asIndex < 0, "Object", p.Substring(asIndex + 4).Split("="c)(0).Trim())
                ' Array-ness can come from either the type ("As Integer()") or the name ("b() As
                ' Integer").
                Dim isArray As Boolean = typeName.EndsWith("()") OrElse p.Substring(0, If(asIndex < 0, p.Length, asIndex)).TrimEnd().EndsWith("()")
                typeName = ClrName(typeName.Replace("()", ""))
                If isArray Then typeName &= "[]"
                ' Matches ByRef at the start, optionally after Optional.
                If Regex.IsMatch(p, "^(Optional\s+)?ByRef\s", RegexOptions.IgnoreCase) Then typeName &= "@"
                types.Add(typeName)
            Next
            If types.Count = 0 Then Return ""
            Return "(" & String.Join(",", types.ToArray()) & ")"
        End Function

        ''' <summary>
        ''' Keyword types are mapped case-insensitively. Any other name, such as "ArrayList", is
        ''' returned as written, without a namespace.
        ''' </summary>
        Private Shared Function ClrName(ByVal vbName As String) As String
            Select Case vbName.ToLowerInvariant()
                Case "string" : Return "System.String"
                Case "integer" : Return "System.Int32"
                Case "long" : Return "System.Int64"
                Case "short" : Return "System.Int16"
                Case "byte" : Return "System.Byte"
                Case "boolean" : Return "System.Boolean"
                Case "double" : Return "System.Double"
                Case "single" : Return "System.Single"
                Case "decimal" : Return "System.Decimal"
                Case "date" : Return "System.DateTime"
                Case "char" : Return "System.Char"
                Case "object" : Return "System.Object"
            End Select
            Return vbName
        End Function

        Private Shared Sub AddMember(ByVal members As XmlElement, ByVal id As String, ByVal comment As String)
            Dim member As XmlElement = members.OwnerDocument.CreateElement("member")
            member.SetAttribute("name", id)
            Try
                ' The collected lines are parsed as an XML fragment. If they are not well-formed
                ' (for example, a bare "<"), the catch puts the whole text, escaped, into a single
                ' summary element.
                member.InnerXml = comment
            Catch ex As XmlException
                Dim summary As XmlElement = members.OwnerDocument.CreateElement("summary")
                summary.InnerText = comment.Trim()
                ' RemoveAll also clears attributes, so the name is set again.
                member.RemoveAll()
                member.SetAttribute("name", id)
                member.AppendChild(summary)
            End Try
            members.AppendChild(member)
        End Sub

    End Class

End Namespace
