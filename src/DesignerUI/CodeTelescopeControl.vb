' Reads the CodeTelescope XML description files and the designer's markup to find code snippets,
' constructor text and component names. Each description file has a Signatures element under
' /CodeTelescope/vb or /CodeTelescope/csharp, and each signature child carries UniqueIdentifier,
' Code, Constructor and type elements. GetSignatureNodes loads the file and returns those
' children; GetCodeForType and GetCSharpCodeForType pick the first child whose type matches, or
' the first child when no type is given, and read it through the Read*Node helpers.
' GetCodeByNodeName parses a markup file into XML, finds the GEN element with a given GEN:NAME and
' climbs to the enclosing GEN:TABLE or GEN:RECORD to return that element's name. IsPageMapped sets
' _designerPath, which GetHelpUrl then uses to turn a relative help URL into a file path.
#Region " Imports "

Imports GalvaVik.DesignerUI.Main

Imports System.IO
Imports System.Xml
Imports System.Globalization
Imports System.Management
Imports System.Threading
Imports BaseClasses.Utils

#End Region

Namespace DesignerUI

Partial Friend Class CodeTelescopeControl
    Inherits System.Windows.Forms.UserControl

#Region " Constants "

    ''' <summary>
    ''' Language tags with the same spelling as the literals that GetCodeForType and
    ''' GetCSharpCodeForType splice into the /CodeTelescope/&lt;tag&gt;/Signatures path, so they
    ''' must match the element names in the description files exactly.
    ''' </summary>
    Friend Const VbLanguage As String = "vb"
    Friend Const CSharpLanguage As String = "csharp"

    Friend Const CommentPlaceholder As String = "${Comment}"
    Friend Const TitlePlaceholder As String = "${Title}"
    Friend _isDirty As Boolean

    Friend _projectContext As DesignerStartup
    Friend _projectSession As CodeTelescopeContext
    Friend Const ControlNamePlaceholder As String = "${ControlName}"
    Friend Const OverridesFileName As String = "OverridesEventsProperties.xml"
    Friend Const CommentTemplateFile As String = "commentTemplate.html"
    ''' <summary>
    ''' The directory constants start and end with a backslash so they can be joined straight after
    ''' the designer path and before a file name, as IsPageMapped and GetHelpUrl do.
    ''' </summary>
    Friend Const CodeTelescopeDirectory As String = "\DesignerUI\CodeTelescope\"
    Friend Const EventsOverridesFileName As String = "OverridesEventsProperties.xml"
    Friend Const HtmlMapFileName As String = "htmlMap.xml"
    Private WithEvents _mainForm As MainForm

    ''' <summary>
    ''' Set as a side effect of IsPageMapped and read by GetHelpUrl to build local help paths, so
    ''' relative URLs only resolve correctly once it has been assigned.
    ''' </summary>
    Friend _designerPath As String
    ''' <summary>
    ''' Full path to htmlMap.xml, rebuilt from _designerPath on each IsPageMapped call.
    ''' </summary>
    Friend _htmlMapPath As String
    Friend _currentSignature As String
    Friend _designerHost As GalvaVik.Designer.Schema.ApplicationDataCache
    Friend _hasErrors As Boolean
    Friend _isCodeMode As Boolean
    Friend _designerLocation As System.Drawing.Point
    Friend _isInitialized As Boolean
    Friend _tooltipText As String
    Friend _isBusy As Boolean
    Friend _isLoaded As Boolean
    Friend _isEditing As Boolean

    Friend _codeDocument As XmlDocument
    Friend _templateDocument As XmlDocument
    Friend _canInsert As Boolean
    Friend _canDelete As Boolean
    Friend _currentComponent As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
    Friend _isExpanded As Boolean
    Friend _isVisible As Boolean

    Friend Const ImagesDirectory As String = "\DesignerUI\CodeTelescope\Images\"

    Friend Const XmlDirectory As String = "\DesignerUI\CodeTelescope\XML\"

    Friend Const HtmlDirectory As String = "\DesignerUI\CodeTelescope\Html\"

#End Region

    ''' <summary>
    ''' Runs the selection handler on the calling thread and then signals doneEvent so a thread
    ''' waiting on it can go on. If OnCodeItemSelected throws, Set is not reached and the waiter
    ''' stays blocked.
    ''' </summary>
    Friend Sub NotifyCodeItemSelected(ByVal sender As Object, ByVal e As EntityChangeEventArgs, ByRef doneEvent As AutoResetEvent)
        Me.OnCodeItemSelected(sender, e)
        doneEvent.Set()
    End Sub

    Friend Property ProjectContext() As DesignerStartup
        Get
            Return Me._projectContext
        End Get
        Set(ByVal Value As DesignerStartup)
            Me._projectContext = Value
        End Set
    End Property

    Friend ReadOnly Property ProjectSession() As CodeTelescopeContext
        Get
            Return Me._projectSession
        End Get
    End Property

    Private Sub Navigate2(ByVal s2 As String)

    End Sub

    Friend Property IsLoaded() As Boolean
        Get
            Return Me._isLoaded
        End Get
        Set(ByVal Value As Boolean)
            Me._isLoaded = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the word just before the first "(" in a declaration. For "Public Overloads Function
    ''' DataGridViewTextBoxColumn() As DataGridViewTextBoxColumn", "(" is at 51, the last space
    ''' before it is at 25, and Substring(26, 25) gives "DataGridViewTextBoxColumn". Nothing, or
    ''' text with no "(" past index 0, returns "".
    ''' </summary>
    Friend Shared Function ExtractSignatureName(ByVal innerTextString As String, ByVal constructorString As String) As String

        Dim dataType As String = ""

        'InnerText="Public Overloads Function DataGridViewTextBoxColumn() As DataGridViewTextBoxColumn"] 
        'constructorString="${ControlName} {Declarator} DataGridViewTextBoxColumn()"> 
        If Information.IsNothing(innerTextString) Then
        Else

            Dim lengthOf_ConstructorString As Integer = 0

            ' The index of "(" is both the upper bound for the space search and the end of the
            ' extracted name.
            lengthOf_ConstructorString = innerTextString.IndexOf("(")
            If lengthOf_ConstructorString > 0 Then


                Dim constructorChar As String
                Dim StartOfType As Integer = 0
                Dim EndOfType As Integer = 0

                ' Keeps the index of the last space that lies before "("; spaces after it, such as
                ' the one after ")", fail the I < lengthOf_ConstructorString test.
                For I As Integer = EndOfType To innerTextString.Length - 1

                    constructorChar = innerTextString.Substring(I, 1)


                    If constructorChar.Equals(" ") Then
                        If I < lengthOf_ConstructorString And I > StartOfType Then
                            StartOfType = I
                        End If
                    End If
                Next


                ' The name runs from the character after that space up to, but not including, "(".
                dataType = innerTextString.Substring(StartOfType + 1, lengthOf_ConstructorString - StartOfType - 1)


            End If
        End If


        Return dataType

    End Function


    ''' <summary>
    ''' Loads the file and applies the same word-before-parenthesis extraction as
    ''' ExtractSignatureName to the first UniqueIdentifier in the vb section only, whatever the
    ''' current code language is. It returns "" when that element or a "(" past index 0 is missing.
    ''' </summary>
    Friend Shared Function ReadUniqueIdentifierFromFile(ByVal XMLfilePath As String) As String
        Dim Declaration As String
        Dim cd As New XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities that the file refers to.
        cd.XmlResolver = Nothing

        'File in File path must be opened.
        cd.Load(XMLfilePath)

        Dim MetaRoot As XmlNode

        Declaration = ""

        If Information.IsNothing(XMLfilePath) Then

        Else

            ' SelectSingleNode returns the first match in document order, so only the first
            ' Signature's UniqueIdentifier is read.
            Dim XMLPath As String = "/CodeTelescope/vb/Signatures/Signature/UniqueIdentifier"
            MetaRoot = cd.SelectSingleNode(XMLPath)

            If Not Information.IsNothing(MetaRoot) Then
                Dim irow As String
                irow = MetaRoot.InnerText
                If Not Information.IsNothing(irow) Then

                    'select out the subtring from beginning of constructorName to the first space.
                    Dim lengthOfConstructorString As Integer = 0

                    ' Same scan as in ExtractSignatureName: the last space before "(" marks where
                    ' the name starts.
                    lengthOfConstructorString = irow.IndexOf("(")
                    If lengthOfConstructorString > 0 Then

                        Dim constructorChar As String
                        Dim StartOfType As Integer = 0
                        Dim EndOfType As Integer = 0

                        For I As Integer = EndOfType To irow.Length - 1

                            constructorChar = irow.Substring(I, 1)

                            If constructorChar.Equals(" ") Then
                                If I < lengthOfConstructorString And I > StartOfType Then
                                    StartOfType = I
                                End If
                            End If
                        Next

                        Declaration = irow.Substring(StartOfType + 1, lengthOfConstructorString - StartOfType - 1)

                    End If
                End If
            End If

        End If

        Return Declaration

    End Function

    ''' <summary>
    ''' Loads the file again through GetSignatureNodes and counts the child nodes of Signatures. An
    ''' XML comment among them is counted too, and a missing section gives 0.
    ''' </summary>
    Friend Shared Function CountSignatures(ByVal XMLfilePath As String, ByVal languageTag As String) As Integer
        Dim numberOfOverloadsInt As Integer = 0
        Dim signatures As XmlNodeList = CodeTelescopeControl.GetSignatureNodes(XMLfilePath, languageTag)
        If Not Information.IsNothing(signatures) Then
            numberOfOverloadsInt = signatures.Count
        End If
        Return numberOfOverloadsInt
    End Function

    ''' <summary>
    ''' Returns the text of the top-level /CodeTelescope/type element, or Nothing when the file has
    ''' none. A missing or malformed file makes Load throw before any check runs.
    ''' </summary>
    Private Function GetDataTypeinXML(ByVal XMLfilePath As String) As String

        Dim r As New XmlDocument
        r.XmlResolver = Nothing
        'File in File path must be opened.
        r.Load(XMLfilePath)

        If Not Information.IsNothing(r) Then
            Dim myNode As XmlNode
            Dim changePath As String = "/CodeTelescope/type"

            myNode = r.SelectSingleNode(changePath)
            If Not Information.IsNothing(myNode) Then

                Return myNode.InnerText
            End If


        Else

            MessageBox.Show("Unable to open xml file.", "Unable to xml file.", MessageBoxButtons.OK)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' The language tag is concatenated into the XPath, so it must be a plain element name such as
    ''' "vb" or "csharp". The result is the live ChildNodes list of that Signatures element, or
    ''' Nothing when the element is absent. Load throws on a missing file or invalid XML, and
    ''' callers do not catch that.
    ''' </summary>
    Friend Shared Function GetSignatureNodes(ByVal XMLfilePath As String, ByVal languageTag As String) As XmlNodeList
        Dim cd As New XmlDocument
        cd.XmlResolver = Nothing

        'File in File path must be opened.
        cd.Load(XMLfilePath)

        If Not Information.IsNothing(cd) Then

            Dim MetaRoot As XmlNode
            Dim XMLPath As String = "/CodeTelescope/" & languageTag & "/Signatures"
            MetaRoot = cd.SelectSingleNode(XMLPath)

            If Not Information.IsNothing(MetaRoot) Then

                Return MetaRoot.ChildNodes
            End If

        Else
            MessageBox.Show("Unable to open xml file.", "Unable to xml file.", MessageBoxButtons.OK)
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the text of the signature's Constructor child, or "" for a Nothing signature or one
    ''' with no such child.
    ''' </summary>
    Friend Shared Function GetUniqueIdentifierName(ByVal signature As XmlNode) As String

        If (Information.IsNothing(signature)) Then
            Return ""
        End If

        Dim uniqueIdentifier As String = ReadUniqueIdentifierNode(signature)
        Return ReadConstructorNode(uniqueIdentifier, signature)

    End Function

    ''' <summary>
    ''' Returns the text of the signature's Code child, or "" for a Nothing signature or one with no
    ''' such child.
    ''' </summary>
    Friend Shared Function GetSignatureTypeName(ByVal signature As XmlNode) As String
        If (Information.IsNothing(signature)) Then
            Return ""
        End If

        Dim dataTypeString As String = ""
        Dim signatureString As String = ReadUniqueIdentifierNode(signature)
        dataTypeString = ReadCodeNode(signatureString, signature)

        Return dataTypeString

    End Function

    ''' <summary>
    ''' Looks through all direct children, comparing each name with "UNIQUEIDENTIFIER" after both
    ''' pass through StringUtils.InvariantUCase. Because the loop does not stop at the first match,
    ''' the last matching child wins.
    ''' </summary>
    Friend Shared Function ReadUniqueIdentifierNode(ByVal signature As XmlNode) As String
        If (Information.IsNothing(signature)) Then
            Return ""
        End If

        Dim modifiers As XmlNode
        Dim xmlNodeList As XmlNodeList
        Dim modifierText As String = ""
        xmlNodeList = signature.ChildNodes

        For Each modifiers In xmlNodeList
            If (StringUtils.InvariantUCase(modifiers.Name).Equals(StringUtils.InvariantUCase("UNIQUEIDENTIFIER"))) Then
                modifierText = modifiers.InnerText
            End If
        Next

        Return modifierText
    End Function

    ''' <summary>
    ''' Same scan as ReadUniqueIdentifierNode but for the Code child. When there are several Code
    ''' children, the last one's text is returned; with none the result is "".
    ''' </summary>
    Friend Shared Function ReadCodeNode(ByVal innerTextString As String, ByVal signature As XmlNode) As String

        If (Information.IsNothing(signature)) Then
            Return ""
        End If

        Dim codeNode As XmlNode
        Dim xmlNodeList As XmlNodeList
        Dim codeText As String = ""
        xmlNodeList = signature.ChildNodes

        For Each codeNode In xmlNodeList
            If (StringUtils.InvariantUCase(codeNode.Name).Equals(StringUtils.InvariantUCase("CODE"))) Then
                codeText = codeNode.InnerText
            End If
        Next


        Return codeText

    End Function


    ''' <summary>
    ''' Name matching uses ToUpper with the invariant culture, so "constructor" and "Constructor"
    ''' both match. The last matching child wins.
    ''' </summary>
    Friend Shared Function ReadConstructorNode(ByVal innerTextString As String, ByVal nodeContext As XmlNode) As String

        If (Information.IsNothing(nodeContext)) Then
            Return ""
        End If

        Dim constructorNode As XmlNode
        Dim xmlNodeList As XmlNodeList
        Dim constructorText As String = ""
        xmlNodeList = nodeContext.ChildNodes

        For Each constructorNode In xmlNodeList

            If constructorNode.Name.ToUpper(CultureInfo.InvariantCulture).Equals("CONSTRUCTOR") Then

                constructorText = constructorNode.InnerText

            End If

        Next


        Return constructorText
    End Function

    Private Function GetConstructorName(ByVal constructorName As String) As String
        Return GalvaVik.Designer.DesignerContext.GetHtmlFromCodeBehind(constructorName)
    End Function

    ''' <summary>
    ''' The leading "//" makes the query search the whole owner document of nodeContext, not only
    ''' its subtree. The result holds every element in the GEN namespace in document order. The GEN
    ''' prefix must already be registered in nameSpaceMgr, or the query cannot resolve it.
    ''' </summary>
    Private Shared Function GetImlAttributesMap(ByVal nodeContext As XmlNode, _
     ByVal nameSpaceMgr As XmlNamespaceManager) As XmlElement()

        Dim imlNode As XmlNode

        Dim allNodes As ArrayList = New ArrayList(100)

        For Each imlNode In nodeContext.SelectNodes("//GEN:*", nameSpaceMgr)

            allNodes.Add(imlNode)
        Next

        Return CType(allNodes.ToArray(GetType(XmlElement)), XmlElement())
    End Function


    ''' <summary>
    ''' Finds the name of the table or record that holds the markup element named div_id. It
    ''' resolves the file through GetConstructorName, parses it with MarkupLoader, serializes the
    ''' parse tree to XML and scans the GEN elements. Any exception is swallowed, and the method
    ''' then returns whatever constructorString held, which is Nothing if no match was reached.
    ''' </summary>
    Private Function GetCodeByNodeName(ByVal div_id As String, ByVal fileNameWithId As String) As String

        Dim constructorString As String

        Dim pageComponentDefinition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
        Dim _xmlnsQualifiedNameWithID As String = ""

        _xmlnsQualifiedNameWithID = Me.GetConstructorName(fileNameWithId)

        pageComponentDefinition = PreviewHelpers.LoadComponentDefinition(_xmlnsQualifiedNameWithID)

        Dim imlElement2 As XmlElement = Nothing
        Dim iMLFileDOMOrIMLVirtualDOM As GalvaVik.Designer.Y.MarkupLoader = New GalvaVik.Designer.Y.MarkupLoader

        Try

            Dim imlRootElement As Designer.ImlParser.IsdRootElement = iMLFileDOMOrIMLVirtualDOM.ParseDocument(GalvaVik.Designer.DesignerUtilities.ToDisplayPath(_xmlnsQualifiedNameWithID), ".html")
            Dim imlSerializer As Designer.ImlParser.IsdXmlSerializer = New Designer.ImlParser.IsdXmlSerializer

            'imlElement2 is a reference to the root element.

            imlElement2 = imlSerializer.Visit(imlRootElement)


            ' The manager is built on the serialized document's own NameTable and gets the GEN
            ' prefix bound to the serializer's namespace URI before GetImlAttributesMap runs its
            ' "//GEN:*" query.
            Dim nameSpaceMgr As XmlNamespaceManager = New XmlNamespaceManager(imlElement2.OwnerDocument.NameTable)

            nameSpaceMgr.AddNamespace("GEN", Designer.ImlParser.IsdXmlSerializer.NameSpaceUri)

            Dim iMLNodeValueOrInnertext As String

            Dim xmlNodesFromIMLFile As XmlElement() = GetImlAttributesMap(imlElement2, nameSpaceMgr)

            Dim imlNode As XmlElement
            Dim iMLNodeID As String
            For Each imlNode In xmlNodesFromIMLFile
                ' GetAttribute with a qualified name matches on the literal "GEN:NAME" prefix and
                ' name, and the comparison with div_id below is case-sensitive; only the first
                ' matching element is handled because of the Exit For.
                iMLNodeID = imlNode.GetAttribute("GEN:NAME")

                If iMLNodeID.Equals(div_id) Then
                    Dim nameIsNotFound As Boolean = False

                    Dim partentOfCurrentNode As System.Xml.XmlNode = imlNode.ParentNode
                    Dim GetChildNodeItems As Boolean = False


                    ' Climbs from the element's parent, never the element itself, until
                    ' DoesNodeTypeHaveName reports a GEN:TABLE or GEN:RECORD or the walk runs past
                    ' the document node, whose ParentNode is Nothing.
                    While Not Information.IsNothing(partentOfCurrentNode) AndAlso Not nameIsNotFound

                        nameIsNotFound = Me.DoesNodeTypeHaveName(partentOfCurrentNode.Name)
                        ' Latches to True once any ancestor visited up to the stopping one is a
                        ' GEN:ITEMTEMPLATE, and is never reset inside the walk.
                        If Not GetChildNodeItems Then
                            GetChildNodeItems = Me.IsNodeTypeGrid(partentOfCurrentNode.Name)

                        End If

                        If nameIsNotFound = False Then
                            partentOfCurrentNode = partentOfCurrentNode.ParentNode
                        End If
                    End While

                    If nameIsNotFound Then
                        If GetChildNodeItems Then
                            ' The ancestor's OuterXml starts with its opening tag, which is where
                            ' GetNamespaceOfNode looks for GEN:NAME. Inside an item template, the
                            ' name found is passed through NameFormatter.GetParentOfGrid.
                            iMLNodeValueOrInnertext = GetNamespaceOfNode(partentOfCurrentNode.OuterXml)
                            constructorString = GalvaVik.Designer.NameFormatter.GetParentOfGrid(iMLNodeValueOrInnertext)


                        Else

                            constructorString = GetNamespaceOfNode(partentOfCurrentNode.OuterXml)

                        End If
                    Else
                        ' No table or record ancestor was found, so the result is an empty string
                        ' rather than Nothing.
                        constructorString = ""
                    End If

                    Exit For
                End If

            Next


        Catch
        End Try


        Return constructorString

    End Function

    ''' <summary>
    ''' Pulls the GEN:NAME value out of raw XML text, and only when GEN:NAME is the first attribute
    ''' with a quoted value. For '&lt;GEN:TABLE GEN:NAME="Orders" ...', GEN:NAME is at 11 and the
    ''' first value closes at 27. That gives the slice 'GEN:NAME="Orders"', whose quotes at 9 and 16
    ''' yield "Orders". In every other case no Return is reached and the result is Nothing.
    ''' </summary>
    Private Function GetNamespaceOfNode(ByVal xmlNode As String) As String
        '<GEN:HTMLVIEW GEN:BINDINGENABLED="false" GEN:NAME="DETAILS_HTMLVIEW1" GEN:VISIBLE="true">
        If Not Information.IsNothing(xmlNode) Then

            Dim lastIndexOfQuote As Integer
            Dim indexOfPosition As Integer = xmlNode.IndexOf("GEN:NAME")
            lastIndexOfQuote = Me.GetIndexOfFirstQuote(xmlNode)
            If indexOfPosition >= 0 And indexOfPosition < lastIndexOfQuote Then

                Dim nameComponent As String = ""

                nameComponent = xmlNode.Substring(indexOfPosition, lastIndexOfQuote - indexOfPosition + 1)

                If nameComponent <> "" Then
                    indexOfPosition = nameComponent.IndexOf("""") + 1
                    Dim length As Integer = nameComponent.LastIndexOf("""") - indexOfPosition
                    Return nameComponent.Substring(indexOfPosition, length)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the index of the quote that closes the first quoted value. It returns -1 when there
    ''' is no quote or the first quote is at index 0. If the closing quote is missing, Substring
    ''' runs past the end and throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Function GetIndexOfFirstQuote(ByVal xmlNode As String) As Integer
        Dim indexOfFirstQuote As Integer = xmlNode.IndexOf("""")
        If indexOfFirstQuote > 0 Then
            Dim j As Integer = indexOfFirstQuote + 1
            Dim s As String = xmlNode.Substring(j, 1)

            'Iterate until the closing quote is found.
            While s <> """"
                j = j + 1
                s = xmlNode.Substring(j, 1)
            End While

            Return j


        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Case-insensitive invariant match, so "gen:itemtemplate" also counts.
    ''' </summary>
    Private Function IsNodeTypeGrid(ByVal nodeName As String) As Boolean

        If nodeName.ToUpper(CultureInfo.InvariantCulture).Equals("GEN:ITEMTEMPLATE") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only GEN:TABLE and GEN:RECORD end the ancestor walk in GetCodeByNodeName; a Nothing name
    ''' returns False.
    ''' </summary>
    Private Function DoesNodeTypeHaveName(ByVal nodeName As String) As Boolean

        If Not Information.IsNothing(nodeName) Then
            If nodeName.ToUpper(CultureInfo.InvariantCulture).Equals("GEN:TABLE") OrElse nodeName.ToUpper(CultureInfo.InvariantCulture).Equals("GEN:RECORD") Then
                Return True

            Else
                Return False
            End If
        Else
            Return False

        End If


    End Function

    ''' <summary>
    ''' Gives the Constructor text of the first csharp signature whose type child equals typeName,
    ''' ignoring case. An empty typeName takes the first signature. When the current language is not
    ''' C#, or nothing matches, the result is "". In VB, a Nothing typeName compares equal to "", so
    ''' it also selects the first signature.
    ''' </summary>
    Friend Shared Function GetCSharpCodeForType(ByVal xmlFilePath As String, ByVal typeName As String) As String
        Dim languageTag As String = "csharp"
        If GalvaVik.Designer.DesignerContext.GetCodeLanguage() = CodeLanguage.CSharp Then
            Dim signatures As XmlNodeList = GetSignatureNodes(xmlFilePath, languageTag)
            If Information.IsNothing(signatures) Then Return ""
            For Each signature As XmlNode In signatures
                If typeName <> "" Then
                    Dim childNode As XmlNode
                    Dim childNodes As XmlNodeList = signature.ChildNodes
                    For Each childNode In childNodes
                        If StringUtils.InvariantUCase(childNode.Name).Equals(StringUtils.InvariantUCase("type")) Then
                            Dim childType As String = childNode.InnerText
                            If StringUtils.InvariantUCase(childType).Equals(StringUtils.InvariantUCase(typeName)) Then
                                Return GetUniqueIdentifierName(signature)
                            End If
                        End If
                    Next
                Else
                    Return GetUniqueIdentifierName(signature)
                End If
            Next
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Picks the vb or csharp section from the current code language and returns the Code text of
    ''' the first signature whose type child matches typeName, ignoring case. An empty or Nothing
    ''' typeName takes the first signature, and "" is returned when nothing matches. The file is
    ''' loaded once by GetSignatureNodes and again by CountSignatures.
    ''' </summary>
    Friend Shared Function GetCodeForType(ByVal xmlFilePath As String, ByVal typeName As String) As String
        Dim code As String = ""
        Dim languageTag As String = ""
        If GalvaVik.Designer.DesignerContext.GetCodeLanguage() = CodeLanguage.VB Then
            languageTag = "vb"
        Else
            languageTag = "csharp"
        End If
        Dim signatures As XmlNodeList = GetSignatureNodes(xmlFilePath, languageTag)
        If Information.IsNothing(signatures) Then Return ""
        Dim signature As XmlNode
        Dim signatureCount As Integer = CountSignatures(xmlFilePath, languageTag)
        For Each signature In signatures
            If typeName <> "" Then
                Dim childNode As XmlNode
                Dim childNodes As XmlNodeList = signature.ChildNodes
                For Each childNode In childNodes
                    If StringUtils.InvariantUCase(childNode.Name).Equals(StringUtils.InvariantUCase("type")) Then
                        Dim childType As String = childNode.InnerText
                        If StringUtils.InvariantUCase(childType).Equals(StringUtils.InvariantUCase(typeName)) Then
                            code = GetSignatureTypeName(signature)
                            Return code
                        End If
                    End If
                Next
            Else
                code = GetSignatureTypeName(signature)
                Return code
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' First tries the four-argument InsertCode with className given twice. Only if that returns
    ''' False does it wrap code in a parameterless constructor and try the three-argument overload.
    ''' For className "Orders" and code "x = 1" in C#, this gives "public Orders()\r\n{x = 1}\r\n".
    ''' The VB form is "Public Sub New()" &amp; code &amp; "End Sub" with no separator, so code must
    ''' bring its own line breaks. If the language is neither, an empty string is inserted.
    ''' </summary>
    Friend Shared Function EnsureConstructor(ByRef document As CodeDocument, ByVal className As String, ByVal code As String, ByVal isBaseClass As Boolean) As Boolean
        Dim succeeded As Boolean = True
        If Not document.InsertCode(className, className, code, isBaseClass) Then
            Dim constructorCode As String = ""
            Select Case GalvaVik.Designer.AppInfoSettings.Current.GetCodeLanguageFromString()
                Case CodeLanguage.CSharp
                    constructorCode = "public " & className & "()" & vbCrLf & "{" & code & "}" & vbCrLf
                Case CodeLanguage.VB
                    constructorCode = "Public Sub New()" & code & "End Sub" & vbCrLf
            End Select
            If Not document.InsertCode(className, constructorCode, isBaseClass) Then
                succeeded = False
                MessageBox.Show("Unable to insert constructor code.", "Unable to insert constructor code.", MessageBoxButtons.OK)
            End If
        End If
        Return succeeded
    End Function

    ''' <summary>
    ''' When no node has the given text, found is Nothing and reading its TreeView throws
    ''' NullReferenceException.
    ''' </summary>
    Friend Sub SelectNodeByText(ByVal node As DesignerCatalog.DesignerTreeNode, ByVal text As String)
        Dim found As DesignerCatalog.DesignerTreeNode = Me.FindNodeByText(node, text)
        found.TreeView.SelectedNode = found
    End Sub

    ''' <summary>
    ''' Checks the node itself first, then each direct child in order through
    ''' NodeTreeBase.FindNodeByExactText, and returns the first hit or Nothing.
    ''' </summary>
    Friend Function FindNodeByText(ByVal node As DesignerCatalog.DesignerTreeNode, ByVal text As String) As DesignerCatalog.DesignerTreeNode
        If Information.IsNothing(node) Then
            Return Nothing
        End If
        If node.Text = text Then
            Return node
        End If
        For Each child As DesignerCatalog.DesignerTreeNode In node.Nodes
            Dim found As DesignerCatalog.DesignerTreeNode = NodeTreeBase.FindNodeByExactText(child, text)
            If Not Information.IsNothing(found) Then
                Return found
            End If
        Next
        Return Nothing
    End Function

    Friend Property IsEditing() As Boolean
        Get
            Return Me._isEditing
        End Get
        Set(ByVal Value As Boolean)
            Me._isEditing = Value
        End Set
    End Property

    Friend Property CurrentComponent() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
        Get
            Return Me._currentComponent
        End Get
        Set(ByVal Value As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
            Me._currentComponent = Value
        End Set
    End Property

    ''' <summary>
    ''' The GetNode* readers return the text of the first direct child whose name matches exactly
    ''' and case-sensitively. Those without a closing Return yield Nothing when there is no match,
    ''' while GetNodeName, GetNodeMode, GetNodeOccurs and GetNodeUrl return "" instead.
    ''' </summary>
    Private Function GetNodeType(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("type") Then
                    Return childNode.InnerText
                End If
            Next
        End If
    End Function

    Private Function GetNodeHelp(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("help") Then
                    Return childNode.InnerText
                End If
            Next
        End If
    End Function

    Private Function GetNodeDepth(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("depth") Then
                    Return childNode.InnerText
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the children of the first "items" child, which may be an empty list;
    ''' GetNodeChildItems instead returns Nothing for an empty items element.
    ''' </summary>
    Private Function GetNodeItems(ByVal node As XmlNode) As XmlNodeList
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("items") Then
                    Return childNode.ChildNodes
                End If
            Next
        End If
    End Function

    Private Function GetNodeHeading(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("heading") Then
                    Return childNode.InnerText
                End If
            Next
        End If
    End Function

    Private Function GetNodeLevels(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("levels") Then
                    Return childNode.InnerText
                End If
            Next
        End If
    End Function

    Private Function GetNodeParent(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("parent") Then
                    Return childNode.InnerText
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Used by IsPageMapped and GetHelpUrl, which call ToUpper on the result, so each map entry
    ''' there needs a type child or a NullReferenceException follows.
    ''' </summary>
    Private Function GetNodeTypeName(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("type") Then
                    Return childNode.InnerText
                End If
            Next
        End If
    End Function

    Private Function GetNodeName(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("name") Then
                    Return childNode.InnerText
                End If
            Next
        End If
        Return ""
    End Function

    Private Function GetNodeMode(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("mode") Then
                    Return childNode.InnerText
                End If
            Next
        End If
        Return ""
    End Function

    Private Function GetNodeOccurs(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("occurs") Then
                    Return childNode.InnerText
                End If
            Next
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns "" when there is no url child; GetHelpUrl then treats that empty value as relative
    ''' and prefixes the Html directory to it.
    ''' </summary>
    Private Function GetNodeUrl(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("url") Then
                    Return childNode.InnerText
                End If
            Next
        End If
        Return ""
    End Function

    Private Function GetNodeSource(ByVal node As XmlNode) As String
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("source") Then
                    Return childNode.InnerText
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Unlike GetNodeItems, an items element with no children gives Nothing, so callers can test
    ''' for Nothing instead of a zero count; with no items child at all the result is also Nothing.
    ''' </summary>
    Private Function GetNodeChildItems(ByVal node As XmlNode) As XmlNodeList
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("items") Then
                    If childNode.HasChildNodes Then
                        Return childNode.ChildNodes
                    Else
                        Return Nothing
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Only a type value of exactly "image" (case-sensitive) counts as non-text. A node without a
    ''' type child, or with no children at all, falls through to the Boolean default False.
    ''' </summary>
    Private Function IsTextNode(ByVal node As XmlNode) As Boolean
        If node.HasChildNodes Then
            Dim childNode As XmlNode
            Dim childNodes As XmlNodeList = node.ChildNodes
            For Each childNode In childNodes
                If childNode.Name.Equals("type") Then
                    Dim nodeType As String = childNode.InnerText
                    If nodeType.Equals("image") Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' GetNodeCount(False) counts direct children only, and a Nothing node reports no children.
    ''' </summary>
    Private Function NodeHasChildren(ByVal node As System.Windows.Forms.TreeNode) As Boolean
        Dim hasChildren As Boolean = False
        If Not Information.IsNothing(node) Then
            If node.GetNodeCount(False) > 0 Then
                hasChildren = True
            Else
                hasChildren = False
            End If
        Else
            hasChildren = False
        End If
        Return hasChildren
    End Function

    Friend Property IsCodeMode() As Boolean
        Get
            Return Me._isCodeMode
        End Get
        Set(ByVal Value As Boolean)
            Me._isCodeMode = Value
        End Set
    End Property

    Friend Property CurrentSignature() As String
        Get
            Return Me._currentSignature
        End Get
        Set(ByVal Value As String)
            Me._currentSignature = Value
        End Set
    End Property

    ''' <summary>
    ''' Backspace and Enter are marked handled before they are dispatched so the tree does not also
    ''' apply its own handling; other keys pass through untouched.
    ''' </summary>
    Private Sub _navTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _navTree.KeyDown
        Select Case e.KeyCode
            Case Keys.Back
                e.Handled = True
                Me.HandleBackKey(sender, e)
            Case Keys.Return
                e.Handled = True
                Me.HandleEnterKey(sender, e)
        End Select
    End Sub

    Friend Property DesignerHost() As GalvaVik.Designer.Schema.ApplicationDataCache
        Get
            Return Me._designerHost
        End Get
        Set(ByVal Value As GalvaVik.Designer.Schema.ApplicationDataCache)
            Me._designerHost = Value
        End Set
    End Property

    ''' <summary>
    ''' Reloads htmlMap.xml from disk on every call and, as a side effect, sets _designerPath and
    ''' _htmlMapPath. The root path is case-sensitive, so the file's root must be named exactly
    ''' "codeTelescope"; a different root leaves rootNode Nothing and the next line throws.
    ''' </summary>
    Private Function IsPageMapped(ByVal pageType As String) As Boolean
        Dim isMapped As Boolean
        Dim mapDocument As XmlDocument
        Dim mapNode As XmlNode
        Dim mapNodes As XmlNodeList
        Dim rootNode As XmlNode
        Dim currentType As String
        Dim rootPath As String = "/codeTelescope"
        Me._designerPath = GalvaVik.Designer.SharedUtils.GetDesignerPath("", "")
        Me._htmlMapPath = Me._designerPath & XmlDirectory & HtmlMapFileName
        mapDocument = New XmlDocument
        mapDocument.XmlResolver = Nothing
        mapDocument.Load(Me._htmlMapPath)
        rootNode = mapDocument.SelectSingleNode(rootPath)
        mapNodes = rootNode.ChildNodes
        currentType = ""
        isMapped = False
        Dim nodeType As String
        ' The loop does not stop at the first match, but the result only ever turns True, so one
        ' case-insensitive type match is enough.
        For Each mapNode In mapNodes
            nodeType = Me.GetNodeTypeName(mapNode)
            If nodeType.ToUpper(CultureInfo.InvariantCulture).Equals(pageType.ToUpper(CultureInfo.InvariantCulture)) Then
                isMapped = True
            End If
        Next
        Return isMapped
    End Function

    ''' <summary>
    ''' Loads the map file and returns the url of the last entry whose type matches nodeType,
    ''' ignoring case, or "" when none does. A URL with no "HTTP" anywhere in it and no
    ''' "DynamicContent:" prefix is made local: "grid.htm" becomes _designerPath &amp;
    ''' "\DesignerUI\CodeTelescope\Html\grid.htm". found is only ever set to True, so the caller
    ''' must start it at False.
    ''' </summary>
    Private Function GetHelpUrl(ByVal mapFilePath As String, ByVal rootName As String, ByVal nodeType As String, ByRef found As Boolean) As String
        Dim mapDocument As XmlDocument
        Dim mapNode As XmlNode
        Dim mapNodes As XmlNodeList
        Dim rootNode As XmlNode
        Dim rootPath As String = "/" & rootName
        mapDocument = New XmlDocument
        mapDocument.XmlResolver = Nothing
        mapDocument.Load(mapFilePath)
        rootNode = mapDocument.SelectSingleNode(rootPath)
        mapNodes = rootNode.ChildNodes
        Dim url As String = ""
        Dim currentType As String
        For Each mapNode In mapNodes
            currentType = Me.GetNodeTypeName(mapNode)
            If currentType.ToUpper(CultureInfo.InvariantCulture).Equals(nodeType.ToUpper(CultureInfo.InvariantCulture)) Then
                url = Me.GetNodeUrl(mapNode)
                If url.ToUpper(CultureInfo.InvariantCulture).IndexOf("HTTP") < 0 AndAlso Not url.StartsWith("DynamicContent:") Then
                    url = Me._designerPath & HtmlDirectory & url
                End If
                found = True
            End If
        Next
        Return url
    End Function

    ''' <summary>
    ''' Gives an audible beep only; no message is shown and no state changes.
    ''' </summary>
    Private Sub SignalError()
        Beep()
    End Sub

    Friend Sub RefreshView()
        Me.RefreshTree()
    End Sub

    Private Function CheckFile(ByVal filePath As String) As Boolean
        Return Me.IsValidFile(filePath)
    End Function

    ''' <summary>
    ''' A Nothing or nonexistent path returns False before LoadXmlNode is called. Otherwise the file
    ''' name without its extension and NodeTypes.Invalid are passed along.
    ''' </summary>
    Private Function TryLoadXmlNode(ByVal filePath As String) As Boolean
        If Information.IsNothing(filePath) OrElse Not File.Exists(filePath) Then
            Return False
        End If
        Return Me.LoadXmlNode(filePath, Path.GetFileNameWithoutExtension(filePath), DesignerCatalog.NodeTypes.Invalid)
    End Function

    ''' <summary>
    ''' Same guard as TryLoadXmlNode, then LoadHtmlNode gets the file name without its extension and
    ''' NodeTypes.Invalid.
    ''' </summary>
    Private Function TryLoadHtmlNode(ByVal filePath As String) As Boolean
        If Information.IsNothing(filePath) OrElse Not File.Exists(filePath) Then
            Return False
        End If
        Return Me.LoadHtmlNode(filePath, Path.GetFileNameWithoutExtension(filePath), DesignerCatalog.NodeTypes.Invalid)
    End Function

    ''' <summary>
    ''' Same existence guard as the other TryLoad methods; the file path goes to LoadCodeFile
    ''' unchanged.
    ''' </summary>
    Private Function TryLoadCodeFile(ByVal filePath As String) As Boolean
        If Information.IsNothing(filePath) OrElse Not File.Exists(filePath) Then
            Return False
        End If
        Return Me.LoadCodeFile(filePath)
    End Function

    Friend Property IsInitialized() As Boolean
        Get
            Return Me._isInitialized
        End Get
        Set(ByVal Value As Boolean)
            Me._isInitialized = Value
        End Set
    End Property

    Friend Property TooltipText() As String
        Get
            Return Me._tooltipText
        End Get
        Set(ByVal Value As String)
            Me._tooltipText = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the text of /CodeTelescope/tooltip, or "" when the element is absent. A missing file
    ''' or invalid XML makes Load throw instead.
    ''' </summary>
    Private Function GetTooltipFromXml(ByVal xmlFilePath As String) As String
        Dim tooltipDocument As New XmlDocument
        tooltipDocument.XmlResolver = Nothing
        tooltipDocument.Load(xmlFilePath)
        Dim tooltip As String = ""
        If Not Information.IsNothing(tooltipDocument) Then
            Dim tooltipNode As XmlNode
            Dim tooltipPath As String = "/CodeTelescope/tooltip"
            tooltipNode = tooltipDocument.SelectSingleNode(tooltipPath)
            If Not Information.IsNothing(tooltipNode) Then
                Return tooltipNode.InnerText
            End If
            Return ""
        End If
        Return ""
    End Function

    ''' <summary>
    ''' A Nothing node is not treated as a leaf. Only direct children are counted, so any child at
    ''' all makes the node a non-leaf.
    ''' </summary>
    Private Function IsLeafNode(ByVal node As DesignerCatalog.DesignerTreeNode) As Boolean
        If Information.IsNothing(node) Then
            Return False
        End If
        If node.GetNodeCount(False) > 0 Then
            Return False
        End If
        Return True
    End Function

    Friend Property DesignerLocation() As System.Drawing.Point
        Get
            Return Me._designerLocation
        End Get
        Set(ByVal Value As System.Drawing.Point)
            Me._designerLocation = Value
        End Set
    End Property

End Class
End Namespace
