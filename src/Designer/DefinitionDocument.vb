' Holds a definition as an XmlDocument parsed from XML text or a file, and reads, edits and
' reorders the column elements inside it. Initialize makes the root the definition element and its
' ColumnDefinition child the current element. It copies columnInternalName into InternalName and
' gives unnumbered columns a Priority, so later lookups can find columns by InternalName and order
' them by the integer Priority attribute. Move, swap and sort operations rewrite Priority values
' and then call RenumberPriorities. Lookups build XPath from strings, and _elementCache keys
' entries as parent name, "<>", internal name; SetColumnPropertyValue fills it, RemoveColumn drops
' an entry and Initialize clears it.
Imports System.Web
Imports System.IO
Imports System.Xml
Imports GalvaVik.Designer.ImlParser

Namespace Designer
    ''' <summary>
    ''' Represents a definition document.
    ''' This class can be used to build definition documents in memory or to read them in from a file.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class DefinitionDocument
        ''' <summary>
        ''' Stored as the member name in a Source attribute and read back with Enum.Parse;
        ''' UnSpecified stands for no Source attribute, and SetDataSource never writes it.
        ''' </summary>
        Public Enum DataSources
            UnSpecified = 0
            Database
            User
        End Enum

        Public Enum DocTypes
            UI = 0
            Table = 1
            Dashboard = 2
            Application = 3
            Menu = 4
        End Enum

#Region "Constants"

        Friend Const XmlDefinitionTag As String = "XMLDefinition"
        Friend Const ColumnDefinitionTag As String = "ColumnDefinition"
        Friend Const ColumnTag As String = "Column"
        Friend Const DataDefinitionTag As String = "DataDefinition"
        Friend Const QueryDefinitionTag As String = "QueryDefinition"
        ''' <summary>
        ''' Leading field of the Separator-joined strings recognised by the TryParse methods through
        ''' StartsWith, so any first field that merely begins with these letters also passes.
        ''' </summary>
        Friend Const ColumnXmlPrefix As String = "COLUMNXML"
        Friend Const MiscXmlPrefix As String = "MISCXML"
        Friend Const DataTag As String = "Data"

        ''' <summary>
        ''' InternalName identifies a column among its siblings, and Priority orders the siblings as
        ''' integer text that the priority methods read with CInt.
        ''' </summary>
        Friend Const InternalNameAttribute As String = "InternalName"
        Friend Const PriorityAttribute As String = "Priority"
        Friend Const SourceAttribute As String = "Source"
        Friend Const UpdateTag As String = "Update"
        Friend Const UpdateKeyColumnTag As String = "UpdateKeyColumn"

        Friend Const GeneratorTag As String = "Generator"
        Friend Const GeneratorName As String = "GalvaVik Designer"
        Friend Const VersionTag As String = "Version"
        Friend Const DocTypeTag As String = "DocType"

        ''' <summary>
        ''' Single-character field separator with no escaping, so a field value that contains this
        ''' character splits into extra fields when parsed.
        ''' </summary>
        Friend Shared ReadOnly Separator As String = Chr(236)

#End Region

#Region "Data Members"

        Friend _priorityCeiling As Integer = 999
        'Holds a reference to the XmlDocument object.
        Friend _document As XmlDocument
        Friend _definitionElement As XmlElement
        ''' <summary>
        ''' The column container (ColumnDefinition after Initialize); GetDataSource, SetDataSource
        ''' and SortByField always work through this element rather than a parameter.
        ''' </summary>
        Friend _currentElement As XmlElement
        ''' <summary>
        ''' Initialize sets this to the root definition element.
        ''' </summary>
        Friend _selectedElement As XmlElement
        'Hashtable to improve performance.
        Friend _elementCache As New Hashtable(100, 0.75)

#End Region

#Region "Public Properties"

        Friend Property XmlDocument() As XmlDocument
            Get
                Return _document
            End Get
            Set(ByVal Value As XmlDocument)
                _document = Value
            End Set
        End Property


        Friend Property DefinitionElement() As XmlElement
            Get
                Return Me._definitionElement
            End Get
            Set(ByVal Value As XmlElement)
                Me._definitionElement = Value
            End Set
        End Property

        Friend Property CurrentElement() As XmlElement
            Get
                Return Me._currentElement
            End Get
            Set(ByVal Value As XmlElement)
                Me._currentElement = Value
            End Set
        End Property

        Friend Property SelectedElement() As XmlElement
            Get
                Return Me._selectedElement
            End Get
            Set(ByVal Value As XmlElement)
                Me._selectedElement = Value
            End Set
        End Property

#End Region

#Region "Construction code."
        ''' <summary>
        ''' Parses the text at once; malformed XML makes LoadXml throw an XmlException out of the
        ''' constructor.
        ''' </summary>
        Friend Sub New(ByVal definitionString As String)
            Me.Initialize(definitionString)
        End Sub
#End Region

        ''' <summary>
        ''' Reads the whole file as text and reinitialises from it; when the file does not exist
        ''' nothing happens and the previous document stays loaded.
        ''' </summary>
        Friend Sub LoadFromFile(ByVal definitionFile As String)
            If File.Exists(definitionFile) Then
                Dim document As String
                Dim reader As StreamReader
                Dim stream As FileStream

                stream = File.OpenRead(definitionFile)
                reader = New StreamReader(stream)
                document = reader.ReadToEnd()
                reader.Close()
                stream.Close()

                Initialize(document)
            End If
        End Sub

        'Constructs the value that goes between the XML tag of a definition in a generated file.
        Protected Shared Function JoinKeyParts(ByVal internalName As String, ByVal source As String, ByVal update As String, ByVal updateKey As String) As String
            ' Four fields joined with three separators, e.g. "a", "Database", "u", "k" gives a,
            ' Database, u, k each divided by Separator.
            Return internalName + Separator + source + Separator + update + Separator + updateKey
        End Function

        'Constructs the value that goes between the XML tag of a definition in a generated file.
        Protected Shared Function JoinKeyPartsFive(ByVal internalName As String, ByVal source As String, ByVal update As String, ByVal updateKey As String, ByVal priority As String) As String
            ' Same as JoinKeyParts with priority appended as a fifth field.
            Return internalName + Separator + source + Separator + update + Separator + updateKey + Separator + priority
        End Function

        'Constructs the value that goes between the XML tag of a definition in a generated file.
        Protected Shared Function JoinKeyPartsThree(ByVal first As String, ByVal second As String, ByVal third As String) As String
            ' With MiscXmlPrefix as first, the result is one TryParseMiscXml accepts, returning
            ' second, provided second holds no Separator.
            Return first + Separator + second + Separator + third
        End Function

        'Constructs the value that goes between the XML tag of a definition in a generated file.
        Protected Shared Function BuildTagString(ByVal internalName As String, ByVal source As String, ByVal update As String, ByVal updateKey As String) As String
            ' Produces exactly the same string as JoinKeyParts for the same arguments.
            Return internalName + Separator + source + Separator + update + Separator + updateKey
        End Function

        'This function parses out the value from the XML data column representing the MISC XML definition
        Protected Function TryParseMiscXml(ByVal dataValue As String, ByRef MiscXml As String) As Boolean
            ' Cleared first so every False return leaves MiscXml as Nothing.
            MiscXml = Nothing

            If IsNothing(dataValue) Then
                Return False
            End If

            ' Whitespace-only input is rejected, but the prefix test below uses the untrimmed
            ' value, so leading spaces also make it fail.
            If dataValue.Trim.Length() <= 0 Then
                Return False
            End If

            If dataValue.StartsWith(MiscXmlPrefix) Then
                Dim fullDefinition As String = dataValue
                Dim fullDefinitionStrings() As String

                fullDefinitionStrings = fullDefinition.Split(Separator)

                ' Field 0 is the prefix and field 1 the value, e.g. "MISCXML" + Separator + "<x/>"
                ' returns "<x/>"; any fields after the second are ignored.
                If fullDefinitionStrings.Length() >= 2 Then
                    MiscXml = fullDefinitionStrings(1)
                    Return True
                End If
            End If

            Return False
        End Function

        'This function parses out the value from the XML data column representing a definition in the data node
        Protected Function TryParseColumnXml(ByVal dataValue As String, ByRef internalName As String, ByRef source As String, ByRef update As String) As Boolean
            ' Only source and update are reset here; internalName keeps the caller's value when
            ' parsing fails.
            source = Nothing
            update = Nothing

            If IsNothing(dataValue) Then
                Return False
            End If

            If dataValue.Trim.Length() <= 0 Then
                Return False
            End If

            If dataValue.StartsWith(ColumnXmlPrefix) Then
                Dim fullDefinition As String = dataValue
                Dim fullDefinitionStrings() As String

                fullDefinitionStrings = fullDefinition.Split(Separator)

                ' Needs prefix, internal name, source and update, e.g. COLUMNXML|n|Database|u
                ' gives n, Database, u; a fifth field such as a priority is ignored.
                If fullDefinitionStrings.Length() >= 4 Then
                    internalName = fullDefinitionStrings(1)
                    source = fullDefinitionStrings(2)
                    update = fullDefinitionStrings(3)

                    Return True
                End If
            End If

            Return False
        End Function

        'This function parses out the value from the XML data column representing a definition in the data node
        Friend Function TryParsePrefixedValues(ByVal expectedPrefix As String, ByVal dataValue As String, ByRef internalName As String, ByRef source As String, ByRef update As String) As Boolean
            ' Same parsing as TryParseColumnXml with a caller-chosen prefix; internalName is
            ' likewise left unchanged on failure.
            source = Nothing
            update = Nothing

            If Not IsNothing(dataValue) = True AndAlso dataValue.Trim.Length() > 0 Then
                If dataValue.StartsWith(expectedPrefix) Then
                    Dim fullDefinition As String = dataValue
                    Dim fullDefinitionStrings() As String = fullDefinition.Split(Separator)

                    If fullDefinitionStrings.Length() >= 4 Then
                        internalName = fullDefinitionStrings(1)
                        source = fullDefinitionStrings(2)
                        update = fullDefinitionStrings(3)

                        Return True
                    End If
                End If
            End If

            Return False
        End Function

        'Gets the data source for a given definition, identifed by a column internal name.
        Friend Function GetDataSource(ByVal column As TableDefinition2.columnTags, ByVal columnInternalName As String) As DataSources
            Dim columnElement As XmlElement
            ' The column is always looked up under CurrentElement, so callers must point
            ' CurrentElement at the right container first.
            Dim parent As XmlElement = Me.CurrentElement

            ' Cache keys use the parent's element name, not the element itself, so a cached entry
            ' serves any parent with the same name.
            If _elementCache.Contains(parent.Name() & "<>" + columnInternalName) Then
                columnElement = _elementCache.Item(parent.Name() & "<>" + columnInternalName)
            Else
                ' Only children named Column match here, while the cache may hold columns added
                ' under another tag name.
                columnElement = parent.SelectSingleNode("./" & ColumnTag & "[@" & InternalNameAttribute & "='" + columnInternalName + "']")
            End If

            If Not IsNothing(columnElement) Then
                Dim tagElement As XmlElement
                ' TableDefinition2.GetColumnTagName turns the enum into the name of the child
                ' element that carries the Source attribute.
                tagElement = columnElement.Item(TableDefinition2.GetColumnTagName(column))

                If Not IsNothing(tagElement) Then
                    Dim source As String = tagElement.GetAttribute(SourceAttribute)

                    If (Not IsNothing(source)) AndAlso (source <> "") Then
                        ' Enum.Parse is case-sensitive and throws ArgumentException when the text
                        ' is not a DataSources member name.
                        Return [Enum].Parse(GetType(DataSources), source)
                    End If
                End If
            End If

            Return DataSources.UnSpecified
        End Function

        'Sets the data source for a given definition, identifed by a column internal name.
        Friend Function SetDataSource(ByVal column As TableDefinition2.columnTags, ByVal columnInternalName As String, ByVal dataSource As DataSources) As XmlElement
            ' UnSpecified writes nothing and does not clear an existing Source; the caller gets
            ' Nothing, just as when the column or its tag child is missing, because no elements
            ' are created here.
            If dataSource = DataSources.UnSpecified Then
                Return Nothing
            End If

            Dim columnElement As XmlElement

            Dim definitionsElt As XmlElement = Me.CurrentElement

            If _elementCache.Contains(definitionsElt.Name() & "<>" + columnInternalName) Then
                columnElement = _elementCache.Item(definitionsElt.Name() & "<>" + columnInternalName)
            Else
                columnElement = definitionsElt.SelectSingleNode("./" & ColumnTag & "[@" & InternalNameAttribute & "='" + columnInternalName + "']")
            End If

            If Not IsNothing(columnElement) Then
                Dim tagElement As XmlElement
                tagElement = columnElement.Item(TableDefinition2.GetColumnTagName(column))

                If Not IsNothing(tagElement) Then
                    ' Written as the member name, e.g. "User", which is the form GetDataSource
                    ' parses back.
                    tagElement.SetAttribute(SourceAttribute, dataSource.ToString)
                    Return columnElement
                End If
            End If

            Return Nothing
        End Function

        '  Given an element of type col1, return the value of a 2nd level element under it.
        Friend Function GetDecodedText(ByRef parent As XmlElement, ByVal childTagName As String) As String
            Dim outputString As String = ""

            ' Item returns the first child element with that name, so later duplicates are never
            ' read.
            If Not IsNothing(parent.Item(childTagName)) Then
                outputString = parent.Item(childTagName).InnerText
            End If

            ' A missing child gives "". The already XML-unescaped text is HTML-decoded once more,
            ' so a stored "a &amp;amp; b" comes back as "a & b".
            Return HttpUtility.HtmlDecode(outputString)
        End Function

        '  Given an element of type col1, return the value of an attribute of a 2nd level element under it.
        Friend Function GetAttributeValue(ByRef parent As XmlElement, ByVal childTagName As String, ByVal attributeName As String) As String
            ' Returns "" when the child or the attribute is missing; unlike GetDecodedText, the
            ' value is returned without HTML decoding.
            Dim element As XmlElement
            Dim outputString As String = ""

            element = parent.Item(childTagName)

            If Not element Is Nothing Then
                Dim attribute As XmlAttribute = element.Attributes.Item(attributeName)
                If Not attribute Is Nothing Then
                    outputString = attribute.InnerText
                End If
            End If

            Return outputString
        End Function


        '  Given an element of type col1, return the value of a 2nd level element under it.
        Friend Function GetColumnValue(ByVal parent As XmlElement, ByVal childTagName As String, ByVal childInternalName As String) As String
            Dim element As XmlElement

            ' Looks up a child of any tag name by InternalName, from the cache when present,
            ' otherwise by XPath.
            If _elementCache.Contains(parent.Name() & "<>" + childInternalName) Then
                element = _elementCache.Item(parent.Name() & "<>" + childInternalName)
            Else
                element = parent.SelectSingleNode("./*[@" & InternalNameAttribute & "='" + childInternalName + "']")
            End If

            Dim outputString As String = ""

            If Not IsNothing(element) Then
                ' "Priority" is read from the column's own attribute rather than a child element,
                ' e.g. GetColumnValue(cols, "Priority", "a") returns "3" for a column with
                ' Priority="3".
                If childTagName = PriorityAttribute Then
                    outputString = element.GetAttribute(childTagName)
                ElseIf Not IsNothing(element.Item(childTagName)) Then
                    outputString = element.Item(childTagName).InnerText
                End If
            End If

            ' Missing column or child gives ""; otherwise the text is HTML-decoded once more, as
            ' in GetDecodedText.
            Return HttpUtility.HtmlDecode(outputString)
        End Function

        ''' <summary>
        ''' Returns the first child, in document order, whose attribute text equals the value
        ''' exactly; the priority methods pass integers, so 3 matches "3" but not "03".
        ''' </summary>
        Friend Function FindByAttribute(ByVal parent As XmlElement, ByVal attributeName As String, ByVal attributeValue As String) As XmlElement
            If Not IsNothing(parent) Then
                Return parent.SelectSingleNode("./*[@" & attributeName & "='" & attributeValue & "']")
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Same match as FindByAttribute but returns every matching child; Nothing when parent is
        ''' Nothing.
        ''' </summary>
        Friend Function FindAllByAttribute(ByVal parent As XmlElement, ByVal attributeName As String, ByVal attributeValue As String) As XmlNodeList
            If Not IsNothing(parent) Then
                Return parent.SelectNodes("./*[@" & attributeName & "='" & attributeValue & "']")
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The predicate has no "@", so attributeName is read as a child element name and matches
        ''' children whose child of that name has the given text.
        ''' </summary>
        Friend Function FindByAttributeEscaped(ByVal parent As XmlElement, ByVal attributeName As String, ByVal childInternalName As String) As XmlElement
            If Not IsNothing(parent) Then
                If Not childInternalName Is Nothing Then
                    ' An apostrophe would end the XPath literal, so it is replaced with the text
                    ' "&Quot;", and a match needs that same text in the stored value.
                    childInternalName = childInternalName.Replace("'", "&Quot;")
                    Return parent.SelectSingleNode("./*[" & attributeName & "='" & childInternalName & "']")
                Else
                    ' A Nothing name concatenates as "", so this branch matches children whose
                    ' named child is empty.
                    Return parent.SelectSingleNode("./*[" & attributeName & "='" & childInternalName & "']")
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Multi-node form of FindByAttributeEscaped, with the same apostrophe replacement and the
        ''' same handling of Nothing.
        ''' </summary>
        Friend Function FindAllByAttributeEscaped(ByVal parent As XmlElement, ByVal attributeName As String, ByVal childInternalName As String) As XmlNodeList
            If Not IsNothing(parent) Then
                If Not childInternalName Is Nothing Then
                    childInternalName = childInternalName.Replace("'", "&Quot;")
                    Return parent.SelectNodes("./*[" & attributeName & "='" & childInternalName & "']")
                Else
                    Return parent.SelectNodes("./*[" & attributeName & "='" & childInternalName & "']")
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' First child element with that name, or Nothing for a Nothing parent.
        ''' </summary>
        Friend Function SelectChild(ByVal parent As XmlElement, ByVal elementName As String) As XmlElement
            If Not IsNothing(parent) Then
                Return parent.SelectSingleNode("./" & elementName)
            End If
            Return Nothing
        End Function

        Friend Function FindContainingAttribute(ByVal parent As XmlElement, ByVal attributeName As String, ByVal internalName As String) As XmlNodeList
            If Not IsNothing(parent) Then
                If Not internalName Is Nothing Then
                    internalName = internalName.Replace("'", "&Quot;")
                    ' Case-insensitive substring match: XPath translate upper-cases only a to z in
                    ' the stored value while ToUpper upper-cases the search text, so "ab" finds
                    ' "xAbY" and "AB".
                    Return parent.SelectNodes(String.Format("./*[contains(translate({0},'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ'),'{1}')]", attributeName, internalName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)))
                Else
                    ' With no search text, this falls back to an exact match against the empty
                    ' string.
                    Return parent.SelectNodes(String.Format("./*[{0}='{1}']", attributeName, internalName))
                End If
            End If
            Return Nothing
        End Function

        Friend Function FindEqualIgnoreCase(ByVal parent As XmlElement, ByVal attributeName As String, ByVal internalName As String) As XmlNodeList
            If Not IsNothing(parent) Then
                If Not internalName Is Nothing Then
                    internalName = internalName.Replace("'", "&Quot;")
                    ' Case-insensitive equality using the same a-to-z translate as
                    ' FindContainingAttribute.
                    Return parent.SelectNodes(String.Format("./*[translate({0},'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ') = '{1}']", attributeName, internalName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)))
                Else
                    Return parent.SelectNodes(String.Format("./*[{0}='{1}']", attributeName, internalName))
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Rewrites Priority as 1, 2, 3, and so on in current priority order; with distinct values
        ''' 2, 5, 9 the elements become 1, 2, 3.
        ''' </summary>
        Protected Sub RenumberPriorities(ByVal parent As XmlElement)
            If IsNothing(parent) Then
                Exit Sub
            End If

            Dim ctr As Integer
            Dim element As XmlElement
            Dim internalName As String

            Dim sortedNames As ArrayList = Me.GetNamesInPriorityOrder(parent)

            For ctr = 0 To sortedNames.Count() - 1
                internalName = sortedNames(ctr)
                ' Each name is found again by InternalName, so when two children share a name only
                ' the first is renumbered.
                element = FindByAttribute(parent, InternalNameAttribute, internalName)
                If Not IsNothing(element) Then
                    element.SetAttribute(PriorityAttribute, ctr + 1)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Takes the current minimum; the name currentPriority is kept as it stands.
        ''' </summary>
        Friend Sub MoveEarlier(ByVal parent As XmlElement, ByVal internalName As String)
            Dim currentPriority As Integer = GetMinPriority(parent)
            Dim element As XmlElement = FindByAttribute(parent, InternalNameAttribute, internalName)

            If Not IsNothing(element) Then
                ' One below the minimum puts the element first; with a1, b2, c3, moving c sets c
                ' to 0, and renumbering yields c1, a2, b3.
                element.SetAttribute(PriorityAttribute, currentPriority - 1)
            End If

            ' Renumbering runs even when the name is not found, which only tidies the existing
            ' order.
            RenumberPriorities(parent)
        End Sub

        Friend Sub MoveLater(ByVal parent As XmlElement, ByVal internalName As String)
            ' The current maximum is used here.
            Dim currentPriority As Integer = GetMaxPriority(parent)
            Dim element As XmlElement = FindByAttribute(parent, InternalNameAttribute, internalName)

            If Not IsNothing(element) Then
                ' One above the maximum puts the element last; with a1, b2, c3, moving a gives b1,
                ' c2, a3.
                element.SetAttribute(PriorityAttribute, currentPriority + 1)
            End If

            RenumberPriorities(parent)
        End Sub

        Friend Sub SwapWithPrevious(ByVal parent As XmlElement, ByVal internalName As String)
            ' The name must exist and carry a numeric Priority, since GetAttribute and CInt run on
            ' the result without a check.
            Dim element As XmlElement = FindByAttribute(parent, InternalNameAttribute, internalName)
            Dim currentPriority As Integer = CInt(element.GetAttribute(PriorityAttribute))
            Dim currentIndex As Integer
            Dim sortedPriorities As ArrayList = Me.GetPriorityList(parent)

            ' The position of this element's value in the ascending list, e.g. [1, 2, 3] with
            ' value 3 gives index 2.
            currentIndex = sortedPriorities.IndexOf(currentPriority)

            If (currentIndex > 0) Then
                ' The neighbour is the element holding the next-lower value; both values are
                ' exchanged, so a1, b2, c3 with c becomes a1, c2, b3.
                Dim siblingElement As XmlElement = FindByAttribute(parent, PriorityAttribute, sortedPriorities(currentIndex - 1))

                If Not IsNothing(siblingElement) Then
                    element.SetAttribute(PriorityAttribute, sortedPriorities(currentIndex - 1))
                    siblingElement.SetAttribute(PriorityAttribute, sortedPriorities(currentIndex))
                End If
            End If

            RenumberPriorities(parent)
        End Sub

        Friend Sub SwapWithNext(ByVal parent As XmlElement, ByVal internalName As String)
            Dim element As XmlElement = FindByAttribute(parent, InternalNameAttribute, internalName)
            Dim currentPriority As Integer = CInt(element.GetAttribute(PriorityAttribute))
            Dim currentIndex As Integer
            Dim sortedPriorities As ArrayList = Me.GetPriorityList(parent)

            currentIndex = sortedPriorities.IndexOf(currentPriority)

            ' Does nothing at the last position; otherwise it swaps values with the element
            ' holding the next-higher one.
            If currentIndex >= 0 AndAlso currentIndex < (sortedPriorities.Count() - 1) Then
                Dim siblingElement As XmlElement = FindByAttribute(parent, PriorityAttribute, sortedPriorities(currentIndex + 1))

                If Not IsNothing(siblingElement) Then
                    element.SetAttribute(PriorityAttribute, sortedPriorities(currentIndex + 1))
                    siblingElement.SetAttribute(PriorityAttribute, sortedPriorities(currentIndex))
                End If
            End If

            RenumberPriorities(parent)
        End Sub

        ''' <summary>
        ''' Works on CurrentElement. Each element in turn is given priority 0 and renumbered to
        ''' position 1, then sunk by swapping with the element at the next position while the
        ''' comparison holds. With descending set, it moves past neighbours with a larger value;
        ''' otherwise past neighbours with a smaller one. Values are lowercased and compared as
        ''' strings, so "10" sorts before "9".
        ''' </summary>
        Friend Sub SortByField(ByVal parent As XmlElement, ByVal sortCol As String, ByVal descending As Boolean)
            ' Renumbering first gives positions 1 to n, so each element's position in the inner
            ' loop equals its Priority.
            Me.RenumberPriorities(Me.CurrentElement)
            ' Names are captured once, so the outer loop visits elements in their starting order
            ' even as the swaps below reorder them.
            Dim sortedNames As ArrayList = Me.GetNamesInPriorityOrder(Me.CurrentElement)
            Dim columnElement As XmlElement
            Dim currentSortVal As String
            Dim ctr As Integer

            Dim internalName As String
            Dim nextColEle As XmlElement
            Dim nextColumnsInternalName As String
            Dim nextSortVal As String
            For Each internalName In sortedNames
                columnElement = FindByAttribute(Me.CurrentElement, InternalNameAttribute, internalName)
                ' Priority 0 is below every value after renumbering, so the renumber that follows
                ' moves this element to position 1 and shifts the ones ahead of it down by one.
                columnElement.SetAttribute(PriorityAttribute, 0)
                RenumberPriorities(Me.CurrentElement)
                currentSortVal = GetColumnValue(Me.CurrentElement, sortCol, internalName).ToLower(System.Globalization.CultureInfo.InvariantCulture)
                ' The element sits at position ctr and is compared with position ctr+1; past the
                ' last position, no element is found and nothing happens.
                For ctr = 1 To sortedNames.Count
                    nextColEle = FindByAttribute(Me.CurrentElement, PriorityAttribute, ctr + 1)
                    If Not IsNothing(nextColEle) Then
                        nextColumnsInternalName = nextColEle.GetAttribute(InternalNameAttribute)
                        If nextColumnsInternalName.Trim.Length > 0 Then
                            nextSortVal = Me.GetColumnValue(Me.CurrentElement, sortCol, nextColumnsInternalName).ToLower(System.Globalization.CultureInfo.InvariantCulture)
                            If descending Then
                                If nextSortVal > currentSortVal Then
                                    ' A swap moves the element one place later, so on the next
                                    ' pass it is again at ctr and keeps sinking; ascending
                                    ' "b","a","c" after the first element becomes "a","b","c".
                                    columnElement.SetAttribute(PriorityAttribute, ctr + 1)
                                    nextColEle.SetAttribute(PriorityAttribute, ctr)
                                Else
                                    'Nothing more to do here. Force an abort out of this loop.
                                    ctr = sortedNames.Count * 2
                                End If
                            Else
                                If currentSortVal > nextSortVal Then
                                    columnElement.SetAttribute(PriorityAttribute, ctr + 1)
                                    nextColEle.SetAttribute(PriorityAttribute, ctr)
                                Else
                                    'Nothing more to do here. Force an abort out of this loop.
                                    ctr = sortedNames.Count * 2
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End Sub

        Protected Function GetPriorityList(ByVal parent As XmlElement) As ArrayList
            Dim element As XmlElement
            ' Collects the Priority of each child that has one; CInt throws on empty or
            ' non-numeric text.
            Dim prioritiesNodeList As XmlNodeList = parent.SelectNodes("./" & "*" & "[@" & PriorityAttribute & "]")
            Dim intPriorities As ArrayList = New ArrayList(prioritiesNodeList.Count())

            For Each element In prioritiesNodeList
                intPriorities.Add(CInt(element.GetAttribute(PriorityAttribute)))
            Next

            ' Sorted as integers with duplicates kept, e.g. "3","1","2" gives [1, 2, 3].
            intPriorities.Sort()

            Return intPriorities
        End Function

        'Gets the lowest priority. Reindexing is not called thus, it is expected that the caller has already taken care of that.
        Protected Function GetMinPriority(ByVal parent As XmlElement) As Integer
            Dim element As XmlElement
            Dim lowestPriority As Integer = 0
            ' isFirst lets the first real value replace the initial 0, so the minimum of 4 and 7
            ' is 4 rather than 0; with no numbered children the result is 0.
            Dim isFirst As Boolean = True
            Dim priorityAttribute As String

            For Each element In parent.SelectNodes("./" & "*" & "[@" & DefinitionDocument.PriorityAttribute & "]")
                priorityAttribute = element.GetAttribute(DefinitionDocument.PriorityAttribute)
                ' Empty Priority values are skipped here, whereas GetPriorityList would fail on
                ' them.
                If priorityAttribute.Length() > 0 Then
                    If isFirst Then
                        lowestPriority = CInt(priorityAttribute)
                        isFirst = False
                    End If

                    If lowestPriority > CInt(priorityAttribute) Then
                        lowestPriority = CInt(priorityAttribute)
                    End If
                End If
            Next

            Return lowestPriority
        End Function

        'Gets the highest priority. Reindexing is not called thus, it is expected that the caller has already taken care of that.
        Protected Function GetMaxPriority(ByVal parent As XmlElement) As Integer
            Dim element As XmlElement
            Dim highestPriority As Integer = 0
            ' Returns 0 when no child has a Priority, so numbering after it starts at 1.
            Dim isFirst As Boolean = True
            Dim priorityAttribute As String

            For Each element In parent.SelectNodes("./" & "*" & "[@" & DefinitionDocument.PriorityAttribute & "]")
                priorityAttribute = element.GetAttribute(DefinitionDocument.PriorityAttribute)
                If priorityAttribute.Length() > 0 Then
                    If isFirst Then
                        highestPriority = CInt(priorityAttribute)
                        isFirst = False
                    End If

                    If highestPriority < CInt(priorityAttribute) Then
                        highestPriority = CInt(priorityAttribute)
                    End If
                End If
            Next

            Return highestPriority
        End Function

        'Gets the internal names of the elements sorted by their priorities.
        Friend Function GetNamesInPriorityOrder(ByVal parent As XmlElement) As ArrayList
            Dim currentElement As XmlElement
            ' Sorted values come from GetPriorityList and are then matched back by attribute text.
            Dim priorities As ArrayList = Me.GetPriorityList(parent)
            Dim priorityValue As Integer
            Dim sortedElements As ArrayList = New ArrayList(priorities.Count)

            For Each priorityValue In priorities
                ' The match uses exact text, so a value stored as "05" is counted by CInt in the
                ' list but not selected here; a child with no InternalName contributes "".
                For Each currentElement In parent.SelectNodes("./" & "*" & "[@" & PriorityAttribute & "='" & CStr(priorityValue) & "']")
                    sortedElements.Add(currentElement.GetAttribute(InternalNameAttribute))
                Next
            Next

            Return sortedElements
        End Function

        'Gets the elements sorted by their priorities.
        Friend Function GetElementsInPriorityOrder(ByVal parent As XmlElement) As ArrayList
            Dim currentElement As XmlElement
            ' Same ordering as GetNamesInPriorityOrder, returning the elements themselves.
            Dim priorities As ArrayList = Me.GetPriorityList(parent)
            Dim priorityValue As Integer
            Dim sortedElements As ArrayList = New ArrayList(priorities.Count)

            For Each priorityValue In priorities
                For Each currentElement In parent.SelectNodes("./" & "*" & "[@" & PriorityAttribute & "='" & CStr(priorityValue) & "']")
                    sortedElements.Add(currentElement)
                Next
            Next

            Return sortedElements
        End Function

#Region "XmlDefinition API's"

        Friend Sub RemoveColumn(ByVal parent As XmlElement, ByVal internalName As String)
            ' The cache entry is dropped first so later lookups cannot return the detached
            ' element.
            If _elementCache.Contains(parent.Name() & "<>" + internalName) Then
                _elementCache.Remove(parent.Name() & "<>" + internalName)
            End If

            ' Matches any tag name by InternalName and removes only the first such child.
            Dim dataDefinitionNode As XmlNode = parent.SelectSingleNode("./*[@" & InternalNameAttribute & "='" + internalName + "']", Nothing)

            If Not IsNothing(dataDefinitionNode) Then
                parent.RemoveChild(dataDefinitionNode)
            End If
        End Sub

        '------------------------------------------------------------------------
        ' Assign priority attributes to all nodes that don't already have them,
        ' counting up from the highest priority present, in the order in which
        ' the nodes occur in the file.
        '------------------------------------------------------------------------
        Protected Sub AssignMissingPriorities(ByRef parent As XmlElement)
            If IsNothing(parent) Then
                Exit Sub
            End If

            ' The current maximum is taken before any gaps are filled, e.g. a maximum of 3 with
            ' two unnumbered columns gives them 4 and 5.
            Dim maxPriority As Integer = GetMaxPriority(parent)
            Dim myelement As XmlElement
            Dim myelementPriority As Integer
            Dim myelementPriorityStr As String

            ' Only children that have an InternalName are numbered, which is why Initialize copies
            ' internal names before calling this.
            For Each myelement In parent.SelectNodes("./" & "*" & "[@" & InternalNameAttribute & "]")
                myelementPriorityStr = myelement.GetAttribute(PriorityAttribute)
                If IsNothing(myelementPriorityStr) OrElse myelementPriorityStr.Length() < 1 OrElse (Not IsNumeric(myelementPriorityStr)) Then
                    maxPriority = maxPriority + 1
                    myelementPriority = maxPriority
                    myelement.SetAttribute(PriorityAttribute, myelementPriority)
                Else
                    myelementPriority = CInt(myelementPriorityStr)
                End If
            Next
        End Sub

        Protected Sub CopyColumnInternalNames(ByRef parElement As XmlElement)
            Dim ch As XmlElement
            If Not IsNothing(parElement) Then
                ' Each child with columnInternalName gets it copied into InternalName, overwriting
                ' any InternalName already present, so the InternalName lookups elsewhere find
                ' these columns.
                For Each ch In parElement.SelectNodes("./*[@columnInternalName]")
                    ch.SetAttribute(InternalNameAttribute, ch.GetAttribute("columnInternalName"))
                Next
            End If

        End Sub

        ''' <summary>
        ''' Reads the definition from its XML text: the root is the definition element, its
        ''' ColumnDefinition child (made when missing) the current element whose children are
        ''' the columns, and the whole definition is the selected element.
        ''' </summary>
        Friend Sub Initialize(ByVal definitionString As String)
            ' Cached elements belong to the previous document, so the cache must be emptied before
            ' a new one is loaded.
            _elementCache.Clear()
            _document = New XmlDocument()
            ' With no resolver, external DTDs and entities are not fetched while parsing.
            _document.XmlResolver = Nothing
            ' On malformed text LoadXml throws after the cache and _document have already been
            ' replaced, while DefinitionElement, CurrentElement and SelectedElement still point
            ' into the previous document.
            _document.LoadXml(definitionString)
            Me.DefinitionElement = _document.DocumentElement
            Dim columns As XmlElement = Me.DefinitionElement.Item(ColumnDefinitionTag)
            If IsNothing(columns) Then
                columns = _document.CreateElement(ColumnDefinitionTag)
                ' PrependChild makes the new ColumnDefinition the first child of the root.
                Me.DefinitionElement.PrependChild(columns)
            End If
            Me.CurrentElement = columns
            Me.SelectedElement = Me.DefinitionElement
            ' The order matters: names are copied first because AssignMissingPriorities numbers
            ' only children that have an InternalName.
            CopyColumnInternalNames(columns)
            AssignMissingPriorities(columns)
        End Sub

        ''' <summary>
        ''' The source (Database or User) recorded on one of the definition's own settings;
        ''' UnSpecified when none is recorded.
        ''' </summary>
        Protected Function GetMiscEnumValue(ByVal tagName As String) As DataSources
            Dim element As XmlElement = Me.DefinitionElement.Item(tagName)
            If IsNothing(element) OrElse element.GetAttribute(SourceAttribute) = "" Then
                Return DataSources.UnSpecified
            End If
            ' Enum.Parse throws ArgumentException when the stored text is not a DataSources member
            ' name.
            Return CType([Enum].Parse(GetType(DataSources), element.GetAttribute(SourceAttribute)), DataSources)
        End Function

        Protected Sub SetMiscEnumValue(ByVal tag As TableDefinition2.miscTags, ByVal source As String)
            ' The tag is created under the root when missing, with its text left unchanged; source
            ' is written as given, so text that is not a member name makes GetMiscEnumValue throw
            ' later.
            SetMiscPropertyValue(Me.DefinitionElement, TableDefinition2.GetMiscTagName(tag), Nothing, Nothing).SetAttribute(SourceAttribute, source)
        End Sub

        ''' <summary>
        ''' Sets the text of parent's child tagName (made when missing) and returns the child;
        ''' Nothing as value leaves the text as it is.
        ''' </summary>
        Protected Function SetMiscPropertyValue(ByVal parent As XmlElement, ByVal tagName As String, ByVal value As String) As XmlElement
            Return SetMiscPropertyValue(parent, tagName, Nothing, value)
        End Function

        ''' <summary>
        ''' As above, for the child of that name whose InternalName is key (any child of that
        ''' name when key is Nothing).
        ''' </summary>
        Protected Function SetMiscPropertyValue(ByVal parent As XmlElement, ByVal tagName As String, ByVal key As String, ByVal value As String) As XmlElement
            Dim element As XmlElement
            If IsNothing(key) Then
                element = parent.Item(tagName)
            Else
                element = FindByAttribute(parent, InternalNameAttribute, key)
                ' A child that has the key but a different tag name counts as not found, and a new
                ' element is appended.
                If Not IsNothing(element) AndAlso element.Name <> tagName Then element = Nothing
            End If
            If IsNothing(element) Then
                ' Created by this class's document, so parent must belong to it or AppendChild
                ' throws ArgumentException.
                element = _document.CreateElement(tagName)
                If Not IsNothing(key) Then element.SetAttribute(InternalNameAttribute, key)
                parent.AppendChild(element)
            End If
            ' An empty string clears the text, while Nothing leaves it as it is.
            If Not IsNothing(value) Then element.InnerText = value
            Return element
        End Function

        ''' <summary>
        ''' Sets the childTagName text of the parentTagName child of parent whose InternalName
        ''' is key, making the column (at the end, with the next priority) and the child when
        ''' missing. Returns the column element.
        ''' </summary>
        Protected Function SetColumnPropertyValue(ByVal parent As XmlElement, ByVal parentTagName As String, ByVal childTagName As String, ByVal key As String, ByVal value As String) As XmlElement
            Dim column As XmlElement = SetMiscPropertyValue(parent, parentTagName, key, Nothing)
            ' Only a new or unnumbered column gets a priority; with columns at 1 to 3 it gets "4",
            ' since it is not yet counted by GetMaxPriority.
            If column.GetAttribute(PriorityAttribute) = "" Then
                column.SetAttribute(PriorityAttribute, CStr(GetMaxPriority(parent) + 1))
            End If
            ' Uses the same key format as the lookups, so GetColumnValue, GetDataSource and
            ' SetDataSource find this column without XPath.
            _elementCache(parent.Name() & "<>" & key) = column
            ' The value goes into a child of the column, which is created when missing, and
            ' Nothing leaves existing text.
            SetMiscPropertyValue(column, childTagName, value)
            Return column
        End Function
#End Region

    End Class
End Namespace
