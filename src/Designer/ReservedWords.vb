' Loads a table of reserved words, with an optional mapped name and a prefix and suffix for each,
' into a lazily built shared instance. Two XML files are read in order: the designer file first,
' then the application file. Application values override designer values: a global prefix or
' suffix replaces the earlier one only when it is non-empty, and a word replaces the earlier entry
' under the same upper-cased key. Callers test names with IsReserved and get the name to use from
' GetFinalName. RefreshList forces a reload on the next Instance access.
Namespace Designer
	Public Class ReservedWords
		Public Const ROOT_ELEMENT_NAME As String = "ReservedWords"
		Public Const WORD_ELEMENT_NAME As String = "Word"
		Public Const GLOBAL_PREFIX_ELEMENT_NAME As String = "GlobalPrefix"
		Public Const GLOBAL_SUFFIX_ELEMENT_NAME As String = "GlobalSuffix"

		Private _wordsList As Hashtable
		Private _globalPrefix As String
		Private _globalSuffix As String
		Private _designerFilePath As String
		Private _applicationPath As String

		Public Property WordList() As Hashtable
			Get
				Return _wordsList
			End Get
			Set(ByVal Value As Hashtable)
				_wordsList = Value
			End Set
		End Property

		Private Shared _instance As ReservedWords = Nothing
		''' <summary>
		''' The first access builds the instance and parses both files. Later accesses return the
		''' same object until RefreshList sets the field back to Nothing.
		''' </summary>
		Shared ReadOnly Property Instance() As ReservedWords
			Get
				If (_instance Is Nothing) Then
					_instance = New ReservedWords
					_instance.ParseXML()
				End If
				Return _instance
			End Get
		End Property


		Public Property GlobalPrefix() As String
			Get
				Return _globalPrefix
			End Get
			Set(ByVal Value As String)
				_globalPrefix = Value
			End Set
		End Property

		Public Property GlobalSuffix() As String
			Get
				Return _globalSuffix
			End Get
			Set(ByVal Value As String)
				_globalSuffix = Value
			End Set
		End Property

		Private Property DesignerFilePath() As String
			Get
				Return _designerFilePath
			End Get
			Set(ByVal Value As String)
				_designerFilePath = Value
			End Set
		End Property

		Public Property ApplicationPath() As String
			Get
				Return _applicationPath
			End Get
			Set(ByVal Value As String)
				_applicationPath = Value
			End Set
		End Property

		Private Sub New()
			DesignerFilePath = CommonUtils.GetDesignerPath("", "ReservedWords.XML")
			ApplicationPath = CommonUtils.GetApplicationPath("", "ReservedWords.XML")
			' Starts empty, so any file that is missing or fails to load simply leaves fewer
			' entries.
			WordList = New Hashtable
		End Sub

		Public Sub RefreshList()
			' Only drops the shared reference; this object keeps its data, and the next Instance
			' call rereads the files.
			_instance = Nothing
		End Sub

		Private Sub ParseXML()
			Try
				'load Designer reserved words
				If System.IO.File.Exists(DesignerFilePath) Then
					Dim xmlDoc As New Xml.XmlDocument
					xmlDoc.Load(DesignerFilePath)

					GlobalPrefix = GetXMLElement(GLOBAL_PREFIX_ELEMENT_NAME, xmlDoc)
					GlobalSuffix = GetXMLElement(GLOBAL_SUFFIX_ELEMENT_NAME, xmlDoc)
					CreateOrUpdateWordsList(WORD_ELEMENT_NAME, xmlDoc)
				Else
					BaseClasses.Utils.MiscUtils.LogApplicationEvent(DesignerFilePath & " does not exist", EventLogEntryType.Error)
				End If

				'load Application reserved words
				If System.IO.File.Exists(ApplicationPath) Then
					Dim xmlDoc As New Xml.XmlDocument
					xmlDoc.Load(ApplicationPath)

					Dim newGlobalPrefix As String = GetXMLElement(GLOBAL_PREFIX_ELEMENT_NAME, xmlDoc)
					Dim newGlobalSuffix As String = GetXMLElement(GLOBAL_SUFFIX_ELEMENT_NAME, xmlDoc)
					' GetXMLElement returns "" for an absent element, so an application file
					' without GlobalPrefix keeps the designer's value rather than clearing it.
					If (Not newGlobalPrefix.Equals("")) Then
						GlobalPrefix = newGlobalPrefix
					End If

					If (Not newGlobalSuffix.Equals("")) Then
						GlobalSuffix = newGlobalSuffix
					End If

					CreateOrUpdateWordsList(WORD_ELEMENT_NAME, xmlDoc)
				End If
			Catch ex As Exception
				BaseClasses.Utils.MiscUtils.LogApplicationEvent(ex.Message, EventLogEntryType.Error)
			End Try
		End Sub

		Private Function GetXMLElement(ByVal elementName As String, ByVal xmlDoc As Xml.XmlDocument) As String
			Try
				' An absolute path from the root, for example "/ReservedWords/GlobalPrefix", so
				' only direct children of the root element match.
				Dim xpath As String = "/" & ROOT_ELEMENT_NAME & "/" & elementName
				Dim node As Xml.XmlNode = xmlDoc.SelectSingleNode(xpath)
				If (Not node Is Nothing) Then
					Return node.InnerText
				End If
				Return ""
			Catch ex As Exception
				BaseClasses.Utils.MiscUtils.LogApplicationEvent(ex.Message, EventLogEntryType.Error)
				Return ""
			End Try
		End Function

		Private Sub CreateOrUpdateWordsList(ByVal elementName As String, ByVal xmlDoc As Xml.XmlDocument)
			Try
				' This constant is not read anywhere in this method.
				Const VARIABLE As String = "Variable"
				Dim xpath As String = "/" & ROOT_ELEMENT_NAME & "/" & elementName
				Dim xmlNodeList As Xml.XmlNodeList = xmlDoc.SelectNodes(xpath)

				For index As Integer = 0 To xmlNodeList.Count - 1
					Dim xmlNode As Xml.XmlNode = xmlNodeList.Item(index)
					'-----get all the values ------
					Dim nameNode As Xml.XmlNode = xmlNode.SelectSingleNode("./" & "Name")
					Dim mapToNode As Xml.XmlNode = xmlNode.SelectSingleNode("./" & "MapTo")
					Dim mapTo As String = Nothing
					If (Not mapToNode Is Nothing) Then
						mapTo = mapToNode.InnerText
					End If
					Dim prefixNode As Xml.XmlNode = xmlNode.SelectSingleNode("./" & "Prefix")
					' A word with no Prefix or Suffix child takes the global value current at this
					' moment: the designer's globals while the designer file loads, and the
					' possibly overridden ones while the application file loads.
					Dim prefix As String = GlobalPrefix
					If (Not prefixNode Is Nothing) Then
						prefix = prefixNode.InnerText
					End If
					Dim suffixNode As Xml.XmlNode = xmlNode.SelectSingleNode("./" & "Suffix")
					Dim suffix As String = GlobalSuffix
					If (Not suffixNode Is Nothing) Then
						suffix = suffixNode.InnerText
					End If

					' A Word element without a Name child throws here; the catch below logs it,
					' and the rest of that file's words are skipped.
					Dim word As New Word(nameNode.InnerText, mapTo, prefix, suffix)

					' Keys are the upper-cased name, so "class" and "Class" are the same entry.
					If (WordList.ContainsKey(BaseClasses.Utils.StringUtils.InvariantUCase(nameNode.InnerText))) Then
						'if the same word is added from both the designer XML file and
						'the application XML file then the one in the application XML file
						'takes precedence, hence the removal of the word already added
						WordList.Remove(BaseClasses.Utils.StringUtils.InvariantUCase(nameNode.InnerText))
					End If
					WordList.Add(BaseClasses.Utils.StringUtils.InvariantUCase(nameNode.InnerText), word)
				Next
			Catch ex As Exception
				BaseClasses.Utils.MiscUtils.LogApplicationEvent(ex.Message, EventLogEntryType.Error)
			End Try
		End Sub

		Public Function IsReserved(ByVal wordName As String) As Boolean
			' This checks the raw word, the same key the list is stored under.
			If (WordList.ContainsKey(BaseClasses.Utils.StringUtils.InvariantUCase(wordName))) Then
				Return True
			End If
			Return False
		End Function

		Public Function GetFinalName(ByVal wordName As String) As String
			Dim returnWord As String = wordName
			If (WordList.ContainsKey(BaseClasses.Utils.StringUtils.InvariantUCase(returnWord))) Then
				Dim temp As Word = CType(WordList(BaseClasses.Utils.StringUtils.InvariantUCase(returnWord)), Word)
				' A MapTo that is blank or only whitespace is ignored, and the original name is
				' kept.
				If (Not temp.MapTo Is Nothing AndAlso temp.MapTo.Trim() <> "") Then
					returnWord = temp.MapTo
				End If
			End If

			' Wraps the chosen name in the current global prefix and suffix, whether or not the
			' word is reserved; for example, with prefix "x" and suffix "" and "Class" mapped to
			' "Klass", the result is "xKlass", and an unreserved "Foo" becomes "xFoo".
			Return (GlobalPrefix & returnWord & GlobalSuffix)
		End Function
	End Class
End Namespace
