' Builds the designer's code telescope tree from small XML configuration files, a hierarchy XML
' and the parsed page markup. The public GetWidgetsTree picks the presentation-layer or
' data-access-layer hierarchy file, finds the entry for the given control, reads its ordered
' hierarchy list into HierarchyNode records, and nests each new tree node under the one before it.
' The private GetWidgetsTree reads the folder entries in a config.xml and passes each existing
' subfolder to SetWidgetsTreeForCurrentPage. For a single config file, eventPostProcessing chooses
' a list of attribute groups from its controlType and operation, and setHierNode adds one tree
' node per group while filling a shared duplicate table. getContent maps a generated element name
' back to the name of its enclosing table or record container, and ResetSelection clears
' LoadedDefinition and SelectedFilePath together.
#Region "Imports statements"

Imports System.IO

Imports System.ComponentModel

Imports System.Xml

Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions


#End Region

Namespace DesignerUI

    Partial Friend Class CodeTelescopeTreeBuilder
        Inherits GalvaVik.DesignerUI.NodeTreeBase
#Region "Constants / Variables"
        ''' <summary>
        ''' Display labels and the placeholder token shared with other parts of the tree builder;
        ''' the "_Base" and identifier constants further down are used the same way.
        ''' </summary>
        Friend Const DotNetSuffix As String = " (.NET)"
        Friend Const WithPrimaryKeyLabel As String = "With Primary Key"
        Friend Const WithoutPrimaryKeyLabel As String = "Without Primary Key"
        Friend Const ControlNamePlaceholder As String = "${ControlName}"

        ''' <summary>
        ''' Path relative to the designer folder, with a leading and a trailing backslash so it can
        ''' go between a base path and a file name.
        ''' </summary>
        Friend Const CodeTelescopePath As String = "\DesignerUI\CodeTelescope\MethodsFunctionsProperties\"

        Friend Const PageLabel As String = "Page"
        Friend Const TableClassLabel As String = "Table Class"
        Friend Const RecordClassLabel As String = "Record Class"

        ''' <summary>
        ''' Status text for the user; the constructor resets it to empty.
        ''' </summary>
        Friend StatusMessage As String = ""

        ''' <summary>
        ''' setHierNode appends this suffix to a node's text whenever the control ID ends with it,
        ''' compared case-insensitively.
        ''' </summary>
        Friend Const BaseSuffix As String = "_Base"
        Friend Const IdentifierTag As String = "identifier"

        ''' <summary>
        ''' The current selection. ResetSelection clears LoadedDefinition and SelectedFilePath
        ''' together, so set them as a pair.
        ''' </summary>
        Friend LoadedDefinition As ComponentDefinition
        Friend SelectedFilePath As String
        ''' <summary>
        ''' Assigning Nothing to a DateTime gives its default value, DateTime.MinValue, so the field
        ''' is never null.
        ''' </summary>
        Friend LastLoadTime As DateTime = Nothing

#End Region

#Region "Constructor"
        ''' <summary>
        ''' Passes the settings to the base tree and starts with no status message and no selection.
        ''' </summary>
        Friend Sub New(ByVal settings As PageSettings)
            MyBase.New(settings)
            Me.StatusMessage = ""
            Me.LoadedDefinition = Nothing
            Me.SelectedFilePath = ""
        End Sub

#End Region

#Region "Methods/functions"

        ''' <summary>
        ''' Removes the cached component definition for the selected file, then clears the
        ''' selection.
        ''' </summary>
        Friend Sub ResetSelection()

            If (Me.SelectedFilePath <> "") Then

                ' The cache entry is removed only when a path is set and that file still exists on
                ' disk. The two fields below are cleared in every case.
                If File.Exists(Me.SelectedFilePath) Then

                    DesignerCache.RemoveComponentDefinition(Me.SelectedFilePath)

                End If
            End If

            Me.LoadedDefinition = Nothing
            Me.SelectedFilePath = ""


        End Sub

        ''' <summary>
        ''' Adds "Button-" in front of the name when the type is "Button", in any letter case. For
        ''' example, ("Save", "button") gives "Button-Save"; any other type returns ctrlName
        ''' unchanged.
        ''' </summary>
        Private Function GetDisplayCtrlName(ByVal ctrlName As String, ByVal type As String) As String
            If StringUtils.InvariantUCase(type).Equals(StringUtils.InvariantUCase("Button".ToString())) Then
                Return "Button-" + ctrlName
            End If


            Return ctrlName
        End Function

        ''' <summary>
        ''' Returns the inner text of the first direct child named exactly "mode" (the match is
        ''' case-sensitive), or Nothing when there are no children or no such child.
        ''' </summary>
        Private Function GetModeFromFile(ByVal file As XmlNode) As String
            If file.HasChildNodes Then
                Dim nodes As XmlNodeList = file.ChildNodes
                For Each node As XmlNode In nodes
                    If node.Name.Equals("mode") Then
                        Return node.InnerText
                    End If
                Next node
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Works like GetModeFromFile but looks for the first direct child named exactly "name".
        ''' </summary>
        Private Function GetNameFromFile(ByVal file As XmlNode) As String
            If (file.HasChildNodes) Then
                Dim subNodes As XmlNodeList
                subNodes = file.ChildNodes
                For Each node As XmlNode In subNodes
                    If (node.Name.Equals("name")) Then
                        Return node.InnerText
                    End If
                Next node
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns True for every node type except the eight override and event types listed below.
        ''' For example, EventsPage gives False and any other page-level type gives True.
        ''' </summary>
        Private Function doesHierarchyNodeRelatesTo(ByVal hierNodeType As DesignerCatalog.NodeTypes) As Boolean
            Dim retVal As Boolean = False

            ' Or evaluates every comparison, not just until the first match. That does no harm
            ' here because each operand is a plain enum comparison.
            If (Not (hierNodeType = DesignerCatalog.NodeTypes.OverridesPage Or hierNodeType = DesignerCatalog.NodeTypes.OverridesRC Or hierNodeType = DesignerCatalog.NodeTypes.OverridesTC Or hierNodeType = DesignerCatalog.NodeTypes.EventsRecordControl Or hierNodeType = DesignerCatalog.NodeTypes.EventsTableControl Or hierNodeType = DesignerCatalog.NodeTypes.EventsPage Or hierNodeType = DesignerCatalog.NodeTypes.EventsRC Or hierNodeType = DesignerCatalog.NodeTypes.EventsTC)) Then
                'Page level node instance
                retVal = True
            Else
                'Event node, override node instance
                retVal = False
            End If
            Return retVal

        End Function

        ''' <summary>
        ''' Each of these readers loads the whole file again on every call. Because XmlResolver is
        ''' Nothing, no external DTDs or entities are fetched. A missing or malformed file makes
        ''' Load throw.
        ''' </summary>
        Private Function getTypeNode(ByVal configFilePath As String) As XmlNode
            ' Load the XML document
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(configFilePath)
            Dim typeNodeName As String = ""
            Dim sc_typeNode As String = "/CodeTelescope/type"
            If Not IsNothing(doc) Then
                ' XPath is case-sensitive, so the root element must be spelled "CodeTelescope".
                ' Returns Nothing when there is no type element.
                Return doc.SelectSingleNode(sc_typeNode)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the /CodeTelescope/operation element, whose text eventPostProcessing maps to a
        ''' button operation.
        ''' </summary>
        Private Function getOperationNode(ByVal configFilePath As String) As XmlNode
            ' Load the XML document
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(configFilePath)
            If Not IsNothing(doc) Then
                Dim sc_operationNode As String = "/CodeTelescope/operation"
                Return doc.SelectSingleNode(sc_operationNode)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the text of /CodeTelescope/identifier, or "" when the element is missing. VB
        ''' names are case-insensitive, so setHierNode's call to GetIdentifierValue reaches this
        ''' function.
        ''' </summary>
        Private Function getIdentifierValue(ByVal configFilePath As String) As String
            ' Load the XML document
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(configFilePath)
            If Not IsNothing(doc) Then
                Dim sc_identifierNode As String = "/CodeTelescope/identifier"
                Dim identiferNode As XmlNode = doc.SelectSingleNode(sc_identifierNode)
                If Not IsNothing(identiferNode) Then
                    Return identiferNode.InnerText
                End If
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Returns the /CodeTelescope/controlType element. eventPostProcessing adds nothing when
        ''' this returns Nothing.
        ''' </summary>
        Private Function GetControlTypeForTS(ByVal configFilePath As String) As XmlNode
            ' Load the XML document
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(configFilePath)
            Dim controlType As String = ""
            If Not IsNothing(doc) Then
                Dim sc_ControlType As String = "/CodeTelescope/controlType"
                Return doc.SelectSingleNode(sc_ControlType)

            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the text of /CodeTelescope/mode. When the element is missing, the mode is taken
        ''' as "ADVANCED".
        ''' </summary>
        Private Function getModeFromConfigFile(ByVal configFilePath As String) As String
            Dim doc As XmlDocument = New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(configFilePath)
            Dim mode As String = ""
            If Not IsNothing(doc) Then
                Dim sc_mode As String = "/CodeTelescope/mode"
                Dim modeNode As XmlNode = doc.SelectSingleNode(sc_mode)
                If Not IsNothing(modeNode) Then
                    mode = modeNode.InnerText
                Else
                    mode = "ADVANCED"
                End If
            End If
            Return mode
        End Function
        ''' <summary>
        ''' Reports whether the directory holds at least one XML file whose mode is neither empty
        ''' nor ADVANCED. For example, a file with mode "BASIC" makes the result True. The scan
        ''' covers only the top level of the directory, and every XML file it finds is parsed, so
        ''' one malformed file makes the whole call throw.
        ''' </summary>
        Private Function HasMethodOrFunctionOrPropertyFiles(ByVal path As String) As Boolean
            Dim retVal As Boolean = False
            Dim strFiles As String()
            strFiles = System.IO.Directory.GetFiles(path)
            If Not (IsNothing(strFiles)) Then
                Dim str As String
                Dim strMode As String
                For Each str In strFiles
                    ' EndsWith is case-sensitive, so a file ending in ".XML" is not examined.
                    If str.EndsWith(".xml") And Not (str.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("CONFIG.XML")) Then
                        strMode = ""
                        strMode = getModeFromConfigFile(str)
                        ' strMode is never Nothing at this point, because getModeFromConfigFile
                        ' returns either "" or element text. The check keeps scanning after the
                        ' first match, and the result is the same.
                        If Not ((strMode = "") Or (strMode.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("ADVANCED"))) Then
                            retVal = True
                        End If
                    End If
                Next str
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' Hands the name to DesignerContext.GetHtmlFromCodeBehind. getContent passes the result to
        ''' the markup parser as a path.
        ''' </summary>
        Private Function GetActualControlName(ByVal ctrlName As String) As String
            Return DesignerContext.GetHtmlFromCodeBehind(ctrlName)
        End Function

        ''' <summary>
        ''' The leading "//" makes the search start at the document root, so it returns every
        ''' GEN-prefixed element in the owner document, not only those under rootElement. The node
        ''' test selects only elements, so the typed ToArray cast holds. The capacity of 100 is only
        ''' a starting size.
        ''' </summary>
        Private Shared Function getChildElements(ByVal rootElement As XmlNode, ByVal namespaceManager As XmlNamespaceManager) As XmlElement()
            Dim returnNodes As ArrayList = New ArrayList(100) ' Make a good guess on the cardinality
            For Each node As XmlNode In rootElement.SelectNodes("//GEN:*", namespaceManager)
                returnNodes.Add(node)
            Next

            Return returnNodes.ToArray(GetType(XmlElement))
        End Function

        ''' <summary>
        ''' Finds the first generated element whose GEN:NAME equals outputPath, then climbs its
        ''' ancestors to the nearest GEN:TABLE or GEN:RECORD and returns that container's name. If a
        ''' GEN:ITEMTEMPLATE appears on the way, the name is converted with NameFormatter. The
        ''' result is "" when no container ancestor exists. If no element matches, or anything
        ''' throws, the catch falls through to the last Return with retVal unassigned, so the result
        ''' is Nothing.
        ''' </summary>
        Private Function getContent(ByVal outputPath As String, ByVal strControl As String) As String

            Dim retVal As String
            Dim actualCtrlName As String = ""
            Dim cdf As ComponentDefinition

            actualCtrlName = GetActualControlName(strControl)
            cdf = PreviewHelpers.LoadComponentDefinition(actualCtrlName)

            Dim rootNode As XmlElement = Nothing
            Dim imlParser As GalvaVik.Designer.Y.MarkupLoader = New GalvaVik.Designer.Y.MarkupLoader()
            Try

                ' For GetChildElements call later
                Dim pageElement As GalvaVik.Designer.ImlParser.IsdRootElement = imlParser.ParseDocument(DesignerUtilities.ToDisplayPath(actualCtrlName), ".html")

                Dim imlDeserializer As GalvaVik.Designer.ImlParser.IsdXmlSerializer = New GalvaVik.Designer.ImlParser.IsdXmlSerializer()
                rootNode = CType(imlDeserializer.Visit(pageElement), XmlElement)
                Dim manager As XmlNamespaceManager = New XmlNamespaceManager(rootNode.OwnerDocument.NameTable)
                ' The GEN prefix must be registered with the serializer's namespace URI before the
                ' "//GEN:*" query. Without it, SelectNodes throws because the prefix is undefined.
                manager.AddNamespace("GEN", GalvaVik.Designer.ImlParser.IsdXmlSerializer.NameSpaceUri)
                Dim selectedNodes() As XmlElement = getChildElements(rootNode, manager)

                For Each iterDomElement As XmlElement In selectedNodes

                    ' GetAttribute with a qualified name looks the attribute up by its prefixed
                    ' name, "GEN:NAME".
                    Dim nodeName As String = iterDomElement.GetAttribute("GEN:NAME")
                    If nodeName.Equals(outputPath) Then
                        Dim nodeFound As Boolean = False
                        Dim currentNode As XmlNode = iterDomElement.ParentNode
                        Dim isTemplate As Boolean = False


                        ' Starts at the parent, so the matched element itself is never taken as
                        ' its own container. The walk stops at the document node, whose ParentNode
                        ' is Nothing.
                        While ((Not IsNothing(currentNode)) AndAlso (Not nodeFound))
                            nodeFound = IsStorageNode(currentNode.Name)

                            ' Once an item template has been seen, isTemplate stays True. It is
                            ' also checked on the storage node itself before the loop ends.
                            If (Not isTemplate) Then
                                isTemplate = IsContainerTemplate(currentNode.Name)

                            End If

                            If (Not nodeFound) Then
                                currentNode = currentNode.ParentNode
                            End If

                        End While

                        'loop has ended; check the node found or not ?
                        If nodeFound Then

                            ' In the template case, the raw name of the container goes through
                            ' NameFormatter.ConvertTemplateInstanceToSGPInstance. Otherwise it is
                            ' returned as it is.
                            If (isTemplate = True) Then
                                Dim sxmlTemplateInstance As String
                                sxmlTemplateInstance = GetNameAttrInstance(currentNode.OuterXml)

                                retVal = NameFormatter.ConvertTemplateInstanceToSGPInstance(sxmlTemplateInstance)
                            Else
                                retVal = GetNameAttrInstance(currentNode.OuterXml)
                            End If

                        Else
                            retVal = ""
                        End If
                        Return retVal
                    End If


                Next

            Catch e As Exception
            End Try

            Return retVal
        End Function

        ''' <summary>
        ''' Pulls the value of GEN:NAME out of raw outer XML by searching the text. For example, in
        ''' &lt;GEN:TABLE GEN:NAME="Orders"&gt;, "GEN:NAME" starts at 11 and the closing quote is at
        ''' 27. The slice is GEN:NAME="Orders", and the text between its first and last quotes is
        ''' "Orders". This works only when GEN:NAME holds the first quoted value in the string;
        ''' otherwise startindex lies past endex and the result is Nothing.
        ''' </summary>
        Private Function GetNameAttrInstance(ByVal outerXML As String) As String
            Dim retVal As String
            If (Not IsNothing(outerXML)) Then

                Dim endex As Integer
                Dim startindex As Integer
                startindex = outerXML.IndexOf("GEN:NAME")
                endex = GetEndOfControlTagForNames(outerXML)
                ' And evaluates both sides. When endex is -1, the second test fails, so no
                ' substring is taken.
                If ((startindex > -1) And (startindex < endex)) Then
                    Dim tmpContent As String = ""
                    tmpContent = outerXML.Substring(startindex, endex - startindex + 1)

                    If (Not tmpContent.Equals("")) Then
                        ' After the slice, the first and last quotes in tmpContent are the two
                        ' quotes around the GEN:NAME value, so endex now holds the length of that
                        ' value.
                        startindex = tmpContent.IndexOf("""") + 1
                        endex = tmpContent.LastIndexOf("""") - startindex
                        retVal = tmpContent.Substring(startindex, endex)
                    End If


                End If
            End If

            Return retVal
        End Function


        ''' <summary>
        ''' Returns the index of the second double quote in the string, which closes the first
        ''' quoted value. It returns -1 when there is no quote or when the first quote is at index
        ''' 0. The opening quote must be closed; otherwise Substring runs past the end and throws.
        ''' </summary>
        Private Function GetEndOfControlTagForNames(ByVal tmpContent As String) As Integer

            Dim retval As Integer = 0
            retval = tmpContent.IndexOf("""")

            If (retval > 0) Then
                Dim endIndex As Integer = retval + 1
                Dim tmp As String = tmpContent.Substring(endIndex, 1)
                While (Not (tmp = """"))
                    endIndex = endIndex + 1
                    tmp = tmpContent.Substring(endIndex, 1)
                End While

                Return endIndex

            End If
            Return -1

        End Function

        ''' <summary>
        ''' A case-insensitive, invariant-culture comparison of the qualified element name with
        ''' GEN:ITEMTEMPLATE.
        ''' </summary>
        Private Function IsContainerTemplate(ByVal nodeName As String) As Boolean
            If (nodeName.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("GEN:ITEMTEMPLATE")) Then
                Return True
            End If
            Return False

        End Function

        ''' <summary>
        ''' The container elements that getContent climbs toward are GEN:TABLE and GEN:RECORD, in
        ''' any letter case. A null name gives False.
        ''' </summary>
        Private Function IsStorageNode(ByVal nodeName As String) As Boolean
            If Not IsNothing(nodeName) Then
                Dim nodeUpper As String = nodeName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
                If (nodeUpper.Equals("GEN:TABLE") OrElse nodeUpper.Equals("GEN:RECORD")) Then
                    Return True
                End If
                Return False

            End If
            Return False

        End Function

        ''' <summary>
        ''' Adds one tree node for an attribute group. Its text comes from NameFormatter, built from
        ''' the group's Name attribute, ctrlName and the identifier in the config file at ctrlPath.
        ''' Groups whose text comes out empty are skipped. The tree node is added even when the text
        ''' is already in duplicateChk; the table keeps only the first control ID seen for each
        ''' text.
        ''' </summary>
        Private Sub setHierNode(ByVal control As ComponentAttributeGroup,
        ByVal ctrlName As String,
        ByVal ctrlPath As String,
        ByVal ctrlID As String,
        ByVal externalId As String,
        ByVal nodeTextType As DesignerCatalog.NodeTypes,
        ByVal library As CodeDocument,
        ByRef duplicateChk As Hashtable,
        ByVal imageIndex As Integer,
        ByVal widgetsTreeRootNode As DesignerCatalog.DesignerTreeNode)
            Dim nodeTextActual As String = NameFormatter.GetControlMethodEventName(control.GetAttribute("Name"), ctrlName, GetIdentifierValue(ctrlPath))

            ' For example, a ctrlID of "Orders_base" (matched in any case) turns a text of
            ' "OrdersClick" into "OrdersClick_Base".
            If (StringUtils.InvariantUCase(ctrlID).EndsWith(StringUtils.InvariantUCase(BaseSuffix))) Then
                nodeTextActual += BaseSuffix
            End If

            If Not (nodeTextActual = "") Then
                Dim nd As New DesignerCatalog.DesignerTreeNode(nodeTextActual, nodeTextType, ctrlPath, control.GetAttribute("Name"))
                Dim intNodeImageIndex As Integer = imageIndex

                ' The CodeDocument default indexer is asked about the external ID and node text.
                ' When it returns True, the node uses the next image index after the one passed
                ' in.
                If (library(externalId, nodeTextActual)) Then
                    intNodeImageIndex += 1
                End If


                nd.ImageIndex = intNodeImageIndex
                nd.SelectedImageIndex = intNodeImageIndex
                widgetsTreeRootNode.Nodes.Add(nd)

                If (Not duplicateChk.ContainsKey(nodeTextActual)) Then
                    duplicateChk.Add(nodeTextActual, ctrlID)
                End If

            End If


        End Sub

        ''' <summary>
        ''' Builds the event nodes for one config file. When controlType is Button, the operation
        ''' element chooses the ButtonOperations value used to fetch attribute groups. Any other
        ''' control type fetches its groups with GetEvents, using the controlType text. Without a
        ''' controlType element, nothing is added. The Boolean result stays at its default False.
        ''' </summary>
        Private Function eventPostProcessing(ByRef rootNodeTmp As DesignerCatalog.DesignerTreeNode,
        ByVal ctrlPath As String,
        ByVal nodeTextType As DesignerCatalog.NodeTypes,
        ByVal outputPath As String,
        ByRef duplicateChk As Hashtable,
        ByVal strControl As String,
        ByVal library As CodeDocument,
        ByVal imageIndex As Integer) As Boolean
            Dim bIsDuplicate As Boolean
            Dim xNodecontType As XmlNode = GetControlTypeForTS(ctrlPath)
            If (Not IsNothing(xNodecontType)) Then

                If (StringUtils.InvariantUCase(xNodecontType.InnerText).Equals(StringUtils.InvariantUCase("Button"))) Then
                    Dim xNodeButtonType As XmlNode = getOperationNode(ctrlPath)

                    If Not (IsNothing(xNodeButtonType)) Then

                        Dim tmpCDFList As ArrayList

                        Dim getCDFbtnOper As ComponentAttributeGroup

                        ' Operation text is compared case-insensitively with each enum name, so
                        ' "save" selects Save.
                        If (StringUtils.InvariantUCase(xNodeButtonType.InnerText).Equals(StringUtils.InvariantUCase(DesignerCatalog.ButtonOperations.Add.ToString()))) Then
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.Add, nodeTextType, strControl)
                        ElseIf (StringUtils.InvariantUCase(xNodeButtonType.InnerText).Equals(StringUtils.InvariantUCase(DesignerCatalog.ButtonOperations.Custom.ToString()))) Then
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.Custom, nodeTextType, strControl)
                        ElseIf (StringUtils.InvariantUCase(xNodeButtonType.InnerText).Equals(StringUtils.InvariantUCase(DesignerCatalog.ButtonOperations.Delete.ToString()))) Then
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.Delete, nodeTextType, strControl)
                        ElseIf (StringUtils.InvariantUCase(xNodeButtonType.InnerText).Equals(StringUtils.InvariantUCase(DesignerCatalog.ButtonOperations.ExportToCVS.ToString()))) Then
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.ExportToCVS, nodeTextType, strControl)
                        ElseIf (StringUtils.InvariantUCase(xNodeButtonType.InnerText).Equals(StringUtils.InvariantUCase(DesignerCatalog.ButtonOperations.ExportToPDF.ToString()))) Then
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.ExportToPDF, nodeTextType, strControl)
                        ElseIf (StringUtils.InvariantUCase(xNodeButtonType.InnerText).Equals(StringUtils.InvariantUCase(DesignerCatalog.ButtonOperations.ExportToExcel.ToString()))) Then
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.ExportToExcel, nodeTextType, strControl)
                        ElseIf (StringUtils.InvariantUCase(xNodeButtonType.InnerText).Equals(StringUtils.InvariantUCase(DesignerCatalog.ButtonOperations.Redirect.ToString()))) Then
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.Redirect, nodeTextType, strControl)
                        ElseIf (StringUtils.InvariantUCase(xNodeButtonType.InnerText).Equals(StringUtils.InvariantUCase(DesignerCatalog.ButtonOperations.Refresh.ToString()))) Then
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.Refresh, nodeTextType, strControl)
                        ElseIf (StringUtils.InvariantUCase(xNodeButtonType.InnerText).Equals(StringUtils.InvariantUCase(DesignerCatalog.ButtonOperations.Save.ToString()))) Then
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.Save, nodeTextType, strControl)
                        ElseIf (StringUtils.InvariantUCase(xNodeButtonType.InnerText).Equals(StringUtils.InvariantUCase(DesignerCatalog.ButtonOperations.Search.ToString()))) Then
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.Search, nodeTextType, strControl)
                        Else
                            ' Any operation text that matches none of the names above, including
                            ' an empty one, falls through to Signout.
                            tmpCDFList = GetComponentDefinition(DesignerCatalog.ButtonOperations.Signout, nodeTextType, strControl)
                        End If

                        'no need to show Actiontype attrGrps.
                        For Each getCDFbtnOper In tmpCDFList
                            ' The control name passed is always "Button", whatever the actual
                            ' control is. outputPath goes in as the control ID and strControl as
                            ' the external ID.
                            Me.setHierNode(getCDFbtnOper, "Button".ToString, ctrlPath, outputPath, strControl, nodeTextType, library, duplicateChk, imageIndex, rootNodeTmp)
                        Next

                    End If

                Else

                    ' For non-button controls, the controlType text is used both to fetch the
                    ' events and as the control name in the node text.
                    Dim tmpCDFList As ArrayList = GetEvents(xNodecontType.InnerText, strControl)


                    For Each getCDFnode As ComponentAttributeGroup In tmpCDFList
                        Me.setHierNode(getCDFnode, xNodecontType.InnerText, ctrlPath, outputPath, strControl, nodeTextType, library, duplicateChk, imageIndex, rootNodeTmp)
                    Next

                End If

            End If

            Return bIsDuplicate
        End Function

        ''' <summary>
        ''' Returns the text of the first direct child named NAME (compared case-insensitively), or
        ''' "" when the node is Nothing or has no such child.
        ''' </summary>
        Private Function GetIdentifierFromOuterNode(ByVal outerNode As XmlNode) As String

            If Not (IsNothing(outerNode)) Then
                Dim nameNodes As XmlNodeList = outerNode.ChildNodes

                For Each node As XmlNode In nameNodes
                    If (node.Name.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("NAME")) Then
                        'get name value
                        Return node.InnerText

                    End If

                Next

            End If

            Return ""

        End Function

        ''' <summary>
        ''' Works the same way as GetIdentifierFromOuterNode. GetWidgetsTree uses it to read each
        ''' folder entry's name.
        ''' </summary>
        Private Function GetMethodOrFunctionName(ByVal outerNode As XmlNode) As String

            If Not (IsNothing(outerNode)) Then
                Dim nameNodes As XmlNodeList = outerNode.ChildNodes

                For Each node As XmlNode In nameNodes
                    If (node.Name.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("NAME")) Then
                        'get name value
                        Return node.InnerText

                    End If

                Next

            End If

            Return ""

        End Function

        ''' <summary>
        ''' Returns the children of /codeTelescope/Files, with a lowercase root, unlike the
        ''' /CodeTelescope readers above. Returns Nothing when that element is missing.
        ''' </summary>
        Private Function getGridList(ByVal strFilePath As String) As XmlNodeList


            Dim doc As XmlDocument = New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(strFilePath)
            If Not IsNothing(doc) Then
                Dim sc_GridNode As String = "/codeTelescope/Files"
                Dim gridNode As XmlNode = doc.SelectSingleNode(sc_GridNode)
                If Not IsNothing(gridNode) Then
                    Return gridNode.ChildNodes

                End If
            Else
                System.Windows.Forms.MessageBox.Show("Unable to open config.xml file.", "Unable to config.xml file.", MessageBoxButtons.OK)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns True when any COLLAPSE child has the text TRUE, both compared
        ''' case-insensitively. It returns False for a null node or when no such child exists.
        ''' </summary>
        Private Function getIsCollapseFromGrid(ByVal gridNode As XmlNode) As Boolean
            Dim retVal As Boolean = False

            If Not IsNothing(gridNode) Then
                Dim gridChildNodes As XmlNodeList = gridNode.ChildNodes
                If Not IsNothing(gridChildNodes) Then
                    For Each child_gridnode As XmlNode In gridChildNodes
                        If (child_gridnode.Name.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("COLLAPSE") AndAlso child_gridnode.InnerText.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("TRUE")) Then
                            retVal = True
                        End If
                    Next
                Else
                    retVal = False
                End If
            Else
                retVal = False
            End If

            Return retVal

        End Function

        ''' <summary>
        ''' Returns the text of the first TYPE child, or "" for a null node. When the node has no
        ''' TYPE child, the last Return gives Nothing rather than "".
        ''' </summary>
        Private Function getGridTypeFromGrid(ByVal gridNode As XmlNode) As String
            If Not IsNothing(gridNode) Then
                Dim gridChildNodes As XmlNodeList = gridNode.ChildNodes
                If Not IsNothing(gridChildNodes) Then
                    For Each child_gridnode As XmlNode In gridChildNodes
                        If (child_gridnode.Name.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("TYPE")) Then
                            Return child_gridnode.InnerText
                        End If
                    Next
                Else
                    Return ""
                End If

            Else
                Return ""
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Works like getIsCollapseFromGrid, but tests for a SELECTED child whose text is TRUE.
        ''' </summary>
        Private Function getIsSelectedFromGrid(ByVal gridNode As XmlNode) As Boolean
            Dim retVal As Boolean = False

            If Not IsNothing(gridNode) Then
                Dim gridChildNodes As XmlNodeList = gridNode.ChildNodes
                If Not IsNothing(gridChildNodes) Then
                    For Each child_gridnode As XmlNode In gridChildNodes
                        If (child_gridnode.Name.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("SELECTED") AndAlso child_gridnode.InnerText.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("TRUE")) Then
                            retVal = True
                        End If
                    Next
                Else
                    retVal = False
                End If
            Else
                retVal = False
            End If

            Return retVal

        End Function


        ''' <summary>
        ''' Despite its name, this returns the child nodes of /codeTelescope/Folders, which
        ''' GetWidgetsTree treats as one entry per folder. Comment nodes inside that element would
        ''' also appear in the list.
        ''' </summary>
        Private Function GetGridStoredProcedure(ByVal strFilePath As String) As XmlNodeList


            Dim doc As XmlDocument = New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(strFilePath)
            If Not IsNothing(doc) Then
                Dim sc_GridNode As String = "/codeTelescope/Folders"
                Dim gridNode As XmlNode = doc.SelectSingleNode(sc_GridNode)
                If Not IsNothing(gridNode) Then
                    Return gridNode.ChildNodes

                End If
            Else
                System.Windows.Forms.MessageBox.Show("Unable to open config.xml file.", "Unable to config.xml file.", MessageBoxButtons.OK)
            End If
            Return Nothing


        End Function

        ''' <summary>
        ''' Reads the first config.xml found directly in outputPath, clears rootNode, and for each
        ''' Folders entry builds the path outputPath\name. Each path that exists as a directory goes
        ''' to SetWidgetsTreeForCurrentPage along with a running index and that entry's type and
        ''' collapse flag.
        ''' </summary>
        Private Sub GetWidgetsTree(ByVal library As CodeDocument, ByRef rootNode As DesignerCatalog.DesignerTreeNode, ByVal outputPath As String)

            Dim fileList As String()
            Dim strConfigFile As String
            Dim xNode As XmlNode

            Dim isCollapsed As Boolean

            Dim duplicateChk As Hashtable
            Dim duplicateMethods As Hashtable

            Dim PageCollection As Hashtable
            Dim gridNodeList As XmlNodeList


            Dim gridName As String
            Dim type As String

            If System.IO.Directory.Exists(outputPath) Then

                ' On Windows, the "config.xml" search pattern matches file names in any letter
                ' case.
                fileList = System.IO.Directory.GetFiles(outputPath, "config.xml")
                If Not (IsNothing(fileList)) Then
                    If (fileList.Length > 0) Then
                        duplicateChk = New Hashtable
                        duplicateMethods = New Hashtable
                        PageCollection = New Hashtable


                        strConfigFile = fileList(0)
                        gridName = ""
                        type = ""
                        gridNodeList = Nothing
                        gridNodeList = GetGridStoredProcedure(strConfigFile)
                        'popuate the list here for pages.
                        rootNode.Nodes.Clear()

                        Dim imageIndex As Integer = 0
                        Dim isChild As Boolean = False
                        Dim parentId As String = ""
                        Dim parentName As String = ""

                        Dim i As Integer = 0
                        For Each gridNode As XmlNode In gridNodeList
                            gridName = GetMethodOrFunctionName(gridNode)
                            type = getGridTypeFromGrid(gridNode)
                            isCollapsed = getIsCollapseFromGrid(gridNode)

                            Dim PageorTable As String = outputPath + "\" + gridName

                            ' i counts only the folders that exist, so parent names are matched to
                            ' the existing folders in order, not to each entry's position. For
                            ' example, with entries A (missing) and B (present), B gets the parent
                            ' name at index 0. GetParentNames reads the config file again on every
                            ' pass.
                            parentName = CStr(Me.GetParentNames(strConfigFile)(i))

                            If System.IO.Directory.Exists(PageorTable) Then
                                ' rootNode is passed both as the tree root and as the parent node,
                                ' so each page's nodes go directly under the root that was cleared
                                ' above.
                                SetWidgetsTreeForCurrentPage(library, rootNode, PageorTable, rootNode, i, parentName, type, isCollapsed, False)

                                i += 1

                            End If

                        Next

                    End If

                End If
            End If

        End Sub


        ''' <summary>
        ''' Maps an icon name to the integer value of the IconIndices member with the same name,
        ''' compared case-insensitively. Returns -1 when no member matches.
        ''' </summary>
        Friend Shared Function GetIconIndex(ByVal iconName As String) As Integer

            Dim LayoutIndices As String() = System.Enum.GetNames(GetType(NodeTreeBase.IconIndices))
            Dim i As Integer
            For i = 0 To LayoutIndices.Length - 1
                If StringUtils.InvariantUCase(LayoutIndices(i)).Equals(StringUtils.InvariantUCase(iconName)) Then
                    Dim index As Integer
                    index = CInt(System.Enum.Parse(GetType(NodeTreeBase.IconIndices), LayoutIndices(i)))
                    Return index
                End If
            Next
            Return -1

        End Function

        ''' <summary>
        ''' Builds a chain of tree nodes for one control from the hierarchy file. The first entry
        ''' becomes a root node of the TreeView, and each later entry is nested under the previous
        ''' one. The deepest node is returned; for example, entries A, B, C give A &gt; B &gt; C and
        ''' return C. The result is Nothing when the hierarchy file is missing, the control is
        ''' empty, the TreeView is Nothing, or no entry matches the control.
        ''' </summary>
        Friend Function GetWidgetsTree(ByVal widgetsTreeView As System.Windows.Forms.TreeView, ByVal control As String, ByVal bIsPageUIHier As Boolean) As DesignerCatalog.DesignerTreeNode
            Dim hierarchyTree As DesignerCatalog.DesignerTreeNode
            Dim hierConfigFilePath As String = ""
            If (bIsPageUIHier) Then
                hierConfigFilePath = SharedUtils.GetDesignerPath("", "") & "\DesignerUI\CodeTelescope\XML\PresentationLayerHierarchy.xml"
            Else
                hierConfigFilePath = SharedUtils.GetDesignerPath("", "") & "\DesignerUI\CodeTelescope\XML\DataAccessLayerHierarchy.xml"

            End If

            If Not (System.IO.File.Exists(hierConfigFilePath)) Then
                Return Nothing
            End If

            If (control = "") Then Return Nothing
            If IsNothing(widgetsTreeView) Then Return Nothing

            'load hierarchy xml file
            Try
                ' getHierarchyNode runs inside this Try, so a malformed or unexpected file is
                ' swallowed. In that case, any nodes already added stay in the TreeView and the
                ' deepest one is returned.
                Dim xNode As XmlNode = getHierarchyNode(control, hierConfigFilePath)

                If (IsNothing(xNode)) Then
                    Return Nothing
                End If
                Dim allHierarchy As ArrayList = getMyHierarchy(xNode)
                Dim size As Integer = allHierarchy.Count

                For i As Integer = 0 To size - 1
                    Dim currentHierarchyNode As HierarchyNode = CType(allHierarchy(i), HierarchyNode)
                    Dim hierName As String = currentHierarchyNode.GetHierarchyName
                    Dim type As String = currentHierarchyNode.GetHierarchyType
                    ' PageSettings.GetNodeTypeNumber turns the type text from the file into the
                    ' node type stored on each tree node.
                    Dim nodeType As DesignerCatalog.NodeTypes = PageSettings.GetNodeTypeNumber(type)
                    Dim imgIcon As String = currentHierarchyNode.GetImageIcon
                    Dim selectedImgIcon As String = currentHierarchyNode.GetSelectedImageIcon
                    ' hierarchyTree starts as Nothing, so only the first entry is added straight
                    ' to the TreeView.
                    If (hierarchyTree Is Nothing) Then
                        Dim treeNode As New DesignerCatalog.DesignerTreeNode(hierName, nodeType, Nothing, Nothing)
                        treeNode.ImageIndex = GetIconIndex(imgIcon)
                        treeNode.SelectedImageIndex = GetIconIndex(selectedImgIcon)
                        widgetsTreeView.Nodes.Add(treeNode)
                        hierarchyTree = treeNode

                    Else
                        Dim node As New DesignerCatalog.DesignerTreeNode(hierName, nodeType, Nothing, Nothing)
                        node.ImageIndex = GetIconIndex(imgIcon)
                        node.SelectedImageIndex = GetIconIndex(selectedImgIcon)
                        hierarchyTree.Nodes.Add(node)
                        hierarchyTree = node
                    End If

                Next

            Catch ex As Exception
            End Try

            Return hierarchyTree
        End Function

        ''' <summary>
        ''' Finds the control entry's &lt;hierarchy&gt; child and takes its first child as the
        ''' container. Each child of that container becomes one HierarchyNode, in document order. A
        ''' name, type or icon field that is missing stays "". When there is no hierarchy element,
        ''' the list is empty.
        ''' </summary>
        Private Function getMyHierarchy(ByVal xNode As XmlNode) As ArrayList
            Dim hierarchyNode As XmlNode
            Dim childNode As XmlNode
            Dim nodeCounter As Integer

            Dim allHierarchy As New ArrayList

            hierarchyNode = getHierarchyRootNode(xNode)

            If (IsNothing(hierarchyNode)) Then

                Return allHierarchy
            End If

            Dim hierRootNode As XmlNode
            ' FirstChild returns the first child node whatever its kind, so the container must be
            ' the first child of <hierarchy>.
            hierRootNode = getHierarchy(hierarchyNode)

            Dim nodesList As XmlNodeList = hierRootNode.ChildNodes

            nodeCounter = 0

            For Each curChildNode As XmlNode In nodesList
                Dim hierarchyName As String = ""
                Dim hierarchyType As String = ""
                Dim imageIcon As String = ""
                Dim selectedImageIcon As String = ""

                Dim nodeDetailsList As XmlNodeList = curChildNode.ChildNodes
                For Each nodeDetailNode As XmlNode In nodeDetailsList

                    If (StringUtils.InvariantUCase(nodeDetailNode.Name).Equals(StringUtils.InvariantUCase("name"))) Then
                        hierarchyName = nodeDetailNode.InnerText
                    ElseIf (StringUtils.InvariantUCase(nodeDetailNode.Name).Equals(StringUtils.InvariantUCase("type"))) Then
                        hierarchyType = nodeDetailNode.InnerText
                    ElseIf (StringUtils.InvariantUCase(nodeDetailNode.Name).Equals(StringUtils.InvariantUCase("imageIcon"))) Then
                        imageIcon = nodeDetailNode.InnerText
                    ElseIf (StringUtils.InvariantUCase(nodeDetailNode.Name).Equals(StringUtils.InvariantUCase("selectedImageIcon"))) Then
                        selectedImageIcon = nodeDetailNode.InnerText
                    End If

                Next nodeDetailNode

                Dim widgetHierNode As New HierarchyNode(hierarchyName, hierarchyType, imageIcon, selectedImageIcon)

                ' Because nodeCounter always equals the current count, this Insert appends, and
                ' the document order is kept.
                allHierarchy.Insert(nodeCounter, widgetHierNode)
                nodeCounter += 1
            Next curChildNode

            Return allHierarchy
        End Function

        ''' <summary>
        ''' Returns the first child of the hierarchy element, which getMyHierarchy uses as the
        ''' container of the entries.
        ''' </summary>
        Private Function getHierarchy(ByVal hierarchyRoot As XmlNode) As XmlNode
            Return hierarchyRoot.FirstChild
        End Function

        ''' <summary>
        ''' Returns the first direct child named "hierarchy", in any letter case, or Nothing if
        ''' there is none.
        ''' </summary>
        Private Function getHierarchyRootNode(ByVal xNode As XmlNode) As XmlNode
            Dim subNodes As XmlNodeList = xNode.ChildNodes

            For Each childNode As XmlNode In subNodes

                If (StringUtils.InvariantUCase(childNode.Name).Equals(StringUtils.InvariantUCase("hierarchy"))) Then
                    Return childNode
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Loads the hierarchy file and returns the first child of /codeTelescope that has a "name"
        ''' child whose text equals controlName, compared case-insensitively. Returns Nothing when
        ''' no entry matches. The /codeTelescope XPath is case-sensitive.
        ''' </summary>
        Private Function getHierarchyNode(ByVal controlName As String, ByVal configFilePath As String) As XmlNode
            Dim route As String = "/codeTelescope"

            ' Load the XML document
            Dim doc As XmlDocument = New XmlDocument
            doc.XmlResolver = Nothing
            doc.Load(configFilePath)

            Dim selectedEvent As Boolean = False

            Dim node As XmlNode = doc.SelectSingleNode(route)
            Dim subNodes As XmlNodeList = node.ChildNodes

            For Each subNode As XmlNode In subNodes
                'select the node whose name value matches the control name
                Dim nameSubNodes As XmlNodeList = subNode.ChildNodes

                For Each nameSubNode As XmlNode In nameSubNodes
                    ' Skips any child that is not a name element, so the order of an entry's
                    ' children does not matter.
                    If Not StringUtils.InvariantUCase(nameSubNode.Name).Equals(StringUtils.InvariantUCase("name")) Then Continue For
                    If (StringUtils.InvariantUCase(nameSubNode.InnerText).Equals(StringUtils.InvariantUCase(controlName))) Then
                        ' when a match is found
                        Return subNode
                    End If
                Next
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' No page is rendered for this view; the base placeholder page is shown in its place.
        ''' </summary>
        Friend Overrides Sub ShowInBrowser(ByVal browser As AxSHDocVw.AxWebBrowser)
            MyBase.ShowPlaceholderPage(browser)

        End Sub

        ''' <summary>
        ''' Both selection arguments are ignored. The base class fills the tree, and the result is
        ''' always False.
        ''' </summary>
        Friend Overrides Function PopulateTree(ByVal tree As System.Windows.Forms.TreeView, Optional ByVal nodeTextToSelect As String = Nothing, Optional ByVal nodeTypeToSelect As DesignerCatalog.NodeTypes = DesignerCatalog.NodeTypes.Invalid) As Boolean
            MyBase.PopulateTree(tree)
            Return False
        End Function

        ''' <summary>
        ''' Holds the four strings read from one hierarchy entry, kept in document order by
        ''' getMyHierarchy. Each accessor returns its matching field unchanged.
        ''' </summary>
        Private Class HierarchyNode
            Friend HierarchyName As String
            Friend HierarchyType As String
            Friend ImageIcon As String
            Friend SelectedImageIcon As String

            Friend Sub New(ByVal nameValue As String, ByVal typeValue As String, ByVal iconValue As String, ByVal selectedIconValue As String)
                Me.HierarchyName = nameValue
                Me.HierarchyType = typeValue
                Me.ImageIcon = iconValue
                Me.SelectedImageIcon = selectedIconValue
            End Sub

            Friend Function GetHierarchyName() As String
                Return Me.HierarchyName
            End Function

            Friend Function GetHierarchyType() As String
                Return Me.HierarchyType
            End Function

            Friend Function GetImageIcon() As String
                Return Me.ImageIcon
            End Function

            Friend Function GetSelectedImageIcon() As String
                Return Me.SelectedImageIcon
            End Function
        End Class


#End Region

    End Class

End Namespace
