Imports System.Xml

Namespace Designer.ImlParser

	''' <summary>
	''' Turns IML text into an IsdRootElement tree. Every tokenizing, policy or validation failure
	''' is raised as ImlParseException.
	''' </summary>
	Public Class FastImlParser
		''' <summary>
		''' Wraps the results of parsing.  Accepts a file name instead of
		''' an IML string.
		''' </summary>
		Public Overloads Function ParseFile(ByVal filePath As String) As IsdRootElement
			Dim root As IsdRootElement
			root = FastParseFile(filePath)
			Return root
		End Function

		Private Function FastParseFile(ByVal filePath As String) As IsdRootElement
			'this just wraps the existing implementation for now
			Dim iml As String = CommonUtils.ReadTextFile(filePath)
			Return Parse(iml)
		End Function

		Private Function SlowParseFile(ByVal filePath As String) As IsdRootElement
			Dim parser As New Parser
			Return parser.ParseFile(filePath)
		End Function

		Private Overloads Function IsEqual(ByVal root1 As IsdRootElement, ByVal root2 As IsdRootElement) As Boolean
			Dim xml1 As String
			Dim xml2 As String
			Dim x1 As XmlElement
			Dim x2 As XmlElement
			Dim xs As New IsdXmlSerializer
			x1 = xs.Visit(root1)
			x2 = xs.Visit(root2)
			xml1 = x1.InnerXml
			xml2 = x2.InnerXml
			If xml1 = xml2 Then
				Return True
			Else
				Return False
			End If
		End Function

		''' <summary>
		''' Order matters: filters run before the well-formedness and attribute checks, and the tree
		''' is built only after both pass. The first failing stage throws, so later stages never see
		''' rejected input.
		''' </summary>
		Public Function Parse(ByVal imlContent As String) As IsdRootElement
			Dim imlString As New ImlString(imlContent)
			InitPolicyManager()

			Dim tokens As TokenManager = Parse(imlString)

			tokens.ApplyFilters()

			Dim problems As IList = tokens.CheckWellFormedness()
			' Any nonzero problem count counts as True here.
			If problems.Count Then
				Throw New ImlParseException(problems)
			End If

			problems = tokens.CheckAttributes()
			If problems.Count Then
				Dim problem As String = "Attribute check FAILURE!"
				problems.Add(problem)
				Throw New ImlParseException(problems)
			End If

			Dim factory As New IsdElementFactory
			Dim tops As IList = factory.ConstructDom(tokens.GetTokenList())

			Dim rootElem As IsdRootElement = New IsdRootElement(tops)

			problems = PolicyManager.RunSemanticValidations(rootElem)
			If problems.Count Then
				Dim problem As String = "Semantic validation FAILURE!"
				problems.Add(problem)
				Throw New ImlParseException(problems)
			End If

			' Do a check of all the attributes, including code blocks using markup data elements.
			rootElem.ValidateMarkupElements()

			Return rootElem
		End Function


		''' <summary>
		''' Parse the IML string.
		''' </summary>
		''' <param name="iml">an IML string</param>
		''' <returns>The token manager containing the tokens created from parsing the iml string</returns>
		Private Function Parse(ByVal iml As ImlString) As TokenManager
			Dim tokens As TokenManager = New TokenManager
			Dim [next] As Integer = 0
			' ParseFrom returns -1 once no tag remains, which ends the loop. An empty string
			' yields no tokens.
			While [next] >= 0 AndAlso [next] < iml.Length
				[next] = ParseFrom(iml, tokens, [next])
			End While
			Return tokens
		End Function

		''' <summary>
		''' Continue parsing the iml string from a given position. 
		''' </summary>
		''' <param name="iml">The iml string being parsed</param>
		''' <param name="tm">The token manager containing the tokens from the parse so far</param>
		''' <param name="startIndex">The index to start parsing from</param>
		''' <returns>The index to start parsing at for the next token</returns>
		Private Function ParseFrom(ByVal iml As ImlString, ByVal tm As TokenManager, ByVal startIndex As Integer) As Integer
			' Find the IML tag prefix
			Dim tagStart As Integer = iml.IndexOfNextImlTagPrefix(startIndex)
			If tagStart < 0 Then
				' No iml tag was found.  The rest of the string is just passthrough text.
				Dim passthruText As String = iml.Value.Substring(startIndex, iml.Length - startIndex)
				tm.PassthroughText(iml.GetLineNumber(startIndex) + 1, iml.GetColumnNumber(startIndex) + 1, passthruText)
				' There are no more iml tags to tokenize.
				Return -1
			End If

			' Detect if the starting position is different than tag start.  If so insert
			' the passthrough text from the start position to the tag start as a passthrough token.
			If tagStart > startIndex Then
				Dim passthruText As String = iml.Value.Substring(startIndex, tagStart - startIndex)
				tm.PassthroughText(iml.GetLineNumber(startIndex) + 1, iml.GetColumnNumber(startIndex) + 1, passthruText)
			End If

			' There is an iml tag found - find the end of this tag
			Dim tagEnd As Integer = iml.IndexOfEndOfImlTag(tagStart)

			' The position is taken before the closedness check so the error can report where the
			' unclosed tag began.
			Dim tagLine As Integer = iml.GetLineNumber(tagStart) + 1, tagColumn As Integer = iml.GetColumnNumber(tagStart) + 1
			If tagEnd < 0 Then
				Throw New ImlParseException("Unclosed IML tag at Line " & tagLine & ", Column " & tagColumn & ".")
			End If
			Dim tagName As String = iml.GetImlTagType(tagStart)
			Dim tagValue As String = iml.Value.Substring(tagStart, tagEnd + 1 - tagStart)

			Dim isStart As Boolean = iml.IsImlStartTag(tagStart)
			If isStart Then
				Dim isComment As Boolean = iml.IsImlCommentTag(tagStart)
				If isComment Then
					' Any text inside a comment block
					' is ignored; if possible, we will return the location of an
					' iml tag inside that comment block
					' Note: empty or half-nested comment blocks will break the algorithm used here.
					' Try to find the next un-nested comment iml end tag
					Dim nextTagEnd As Integer
					' Nested comment start tags are skipped. Parsing resumes just past the first
					' closing comment tag, and nothing inside the comment becomes a token.
					Dim nextTagIndex As Integer = iml.IndexOfNextImlTagPrefix(tagEnd + 1)
					While nextTagIndex >= 0
						Dim nextTagPrefix As Boolean = iml.IsImlStartTag(nextTagIndex)
						Dim isNextCommentTag As Boolean = iml.IsImlCommentTag(nextTagIndex)
						If Not nextTagPrefix AndAlso isNextCommentTag Then
							nextTagEnd = iml.IndexOfEndOfImlTag(nextTagIndex)
							If nextTagEnd >= 0 Then
								Return 1 + nextTagEnd
							End If
						End If
						nextTagIndex = iml.IndexOfNextImlTagPrefix(nextTagIndex + 1)
					End While

					' The loop only exits when no further tag exists, so reaching here always
					' means no closing comment tag was found.
					If nextTagIndex < 0 Then
						Throw New ImlParseException("Unclosed IML Comment block at Line " & tagLine & ", Column " & tagColumn & ".")
					End If
				Else
					' Do not try to parse the start position of the attributes.  This is done to
					' allow code with "<" and ">".  e.g. "if a < b" would be parsed as an end tag,
					' but ignoring it allows this construct.  Be very careful with this; there
					' could be unexpected results if the code contains these characters.

					Dim empty As Boolean = "/"c = iml.Chars(tagEnd - 1)
					' Example: tagStart 10 and a four-character tagName give attributes starting
					' at 19. With tagEnd 30, the length is 10, or 9 when the tag ends with "/".
					Dim startTagValueLength As Integer = 5 + tagStart + tagName.Length
					' Get the length of characters to parse the attributes
					Dim attributesLength As Integer
					If empty Then
						attributesLength = tagEnd - 2 - startTagValueLength
					Else
						attributesLength = tagEnd - 1 - startTagValueLength
					End If

					Dim tagAttributes As IDictionary
					' Zero or negative length means no attributes. An empty SortedList is passed
					' so the token manager never gets Nothing.
					If attributesLength > 0 Then
						tagAttributes = iml.GetImlStartTagAttributes(startTagValueLength, attributesLength)
					Else
						tagAttributes = New SortedList(0)
					End If

					If empty Then
						tm.EmptyTag("GEN:" & tagName, tagAttributes, tagLine, tagColumn, tagValue)
					Else
						tm.StartFullTag("GEN:" & tagName, tagAttributes, tagLine, tagColumn, tagValue)
					End If
				End If
			Else
				tm.EndFullTag("GEN:" & tagName, tagLine, tagColumn, tagValue)
			End If
			' The next scan starts one past the tag's last character.
			Return tagEnd + 1
		End Function

		''' <summary>
		''' Initializes the PolicyManager if this hasn't been done once.
		''' </summary>
		Private Sub InitPolicyManager()
			' The configured "GEN" prefix marks the shared PolicyManager as already loaded, so the
			' policy files are read only on the first Parse.
			If PolicyManager.IsConfiguedPrefix("GEN") Then
				' Policy manager is already initialized
				Exit Sub
			End If

			Dim installDir As String = ImlParserUtil.GetInstallDirectory()
			Dim schemaPath As String = installDir & "\Designer\XML\ParserConfigurationXML.xsd"
			Const POLICY_FILE As String = "Parser.policy"
			Dim policyPath As String = installDir & "\Designer\XML\" & POLICY_FILE

			Dim problems As IList
			Dim tag As String

			' Schema validation runs before ReadPolicy so contents are read only from a file that
			' matched the schema.
			PolicyManager.Init(schemaPath, policyPath)

			'Call to verify that the XML file follows the schema
			problems = PolicyManager.ValidatePolicy
			If problems.Count Then
				tag = "There is a problem validating parser policy file " & policyPath
				problems.Add(tag)
				Throw New ImlParseException(problems)
			End If

			'Call to read and verify contents
			problems = PolicyManager.ReadPolicy
			If problems.Count Then
				tag = "There is a problem validating parser policy file " & policyPath
				problems.Add(tag)
				tag = "There is a problem reading parser policy file " & policyPath
				problems.Add(tag)
				Throw New ImlParseException(problems)
			End If
		End Sub
	End Class
End Namespace
