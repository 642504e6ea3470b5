' Provides a base user-control page that binds to one compositor (a ComponentAttributeGroup) of a
' component definition, plus shared helpers that fill combo and list boxes from NamedValue lists.
' The compositor is chosen by the bound MarkupTreeNode's FieldName, or else by the tag name. It is
' resolved in the three-argument constructor, again on Load if still unset, and once more on Leave
' when the definition now yields a different group. The _isBinding flag, set during LoadBinding,
' keeps the Leave handler from rebinding mid-load. PopulateButtons parses a markup document, walks
' its elements depth first, keeps those that match GEN button tag patterns and lists them in a
' combo box.
Imports System.Collections.Specialized
Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class TagBinderBase
        Inherits UserControl

        ' Fields
        Friend Const EmptyText As String = ""
        Friend Const DefaultIndex As Integer = 0
        Friend Const EmptyDefault As String = ""
        Friend Const PrefixedNameKey As String = "PrefixedName"
        Friend Definition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
        ''' <summary>
        ''' The compositor the page edits. It is set by the three-argument constructor, LoadBinding,
        ''' ChooseCompatibleTag and the SelfAttrs setter, and read by TagType and ComputeTagID.
        ''' </summary>
        Friend AttributeGroup As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
        Friend _tagName As String
        ''' <summary>
        ''' The tree node whose FieldName, when not empty, picks the compositor ahead of _tagName.
        ''' </summary>
        Friend Binder As MarkupTreeNode
        Friend ReadOnlyAttributeGroup As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
        Friend BindingSource As GalvaVik.Designer.Schema.TableDefinition2
        Friend ParentBinder As GalvaVik.Designer.Schema.ColumnDefinition
        ''' <summary>
        ''' Assigned only through QDefn; Delete clears its where clauses.
        ''' </summary>
        Friend Query As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition

        Friend Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub 'New

        Friend ReadOnly Property ComponentDefinition() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
            Get
                Return Definition
            End Get
        End Property

        Friend Property SelfAttrs() As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
            Get
                Return AttributeGroup
            End Get
            Set(ByVal Value As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup)
                AttributeGroup = Value
            End Set
        End Property

        Friend ReadOnly Property TagName() As String
            Get
                Return _tagName
            End Get
        End Property

        Friend ReadOnly Property TagNode() As MarkupTreeNode
            Get
                Return Binder
            End Get
        End Property

        Friend ReadOnly Property UiMessageSelfAttrGrp() As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
            Get
                Return ReadOnlyAttributeGroup
            End Get
        End Property

        Friend Property PostChangeBound() As GalvaVik.Designer.Schema.TableDefinition2
            Get
                Return BindingSource
            End Get
            Set(ByVal Value As GalvaVik.Designer.Schema.TableDefinition2)
                BindingSource = Value
            End Set
        End Property

        Protected Property ChangeWatcher() As GalvaVik.Designer.Schema.ColumnDefinition
            Get
                Return ParentBinder
            End Get
            Set(ByVal Value As GalvaVik.Designer.Schema.ColumnDefinition)
                ParentBinder = Value
            End Set
        End Property

        Friend WriteOnly Property QDefn() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
            Set(ByVal value As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition)
                Query = value
            End Set
        End Property

        Protected Sub InitializeComponent()
            Me.AutoScroll = True
            Me.Name = "TagBinderBase"
            Me.Size = New System.Drawing.Size(600, 464)
        End Sub 'InitializeComponent

        ''' <summary>
        ''' Returns the tag ID only when the bound compositor has a non-empty Type; with no
        ''' compositor TagType is "" and so is the result.
        ''' </summary>
        Friend Function GetPrimaryText() As String
            If TagType() <> "" Then
                Return ComputeTagID()
            End If
            Return ""
        End Function 'GetPrimaryText

        ''' <summary>
        ''' Same as GetPrimaryText but gated on the definition's own Type attribute. A page with a
        ''' typed definition but no compositor still gets its tag name, e.g. "FieldValue".
        ''' </summary>
        Friend Function GetSecondaryText() As String
            If BindType() <> "" Then
                Return ComputeTagID()
            End If
            Return ""
        End Function 'GetSecondaryText

        ''' <summary>
        ''' Fills a combo box from NamedValue pairs and selects the item whose value equals
        ''' valueToMatch, or the first item when none does. With addBlankChoice the blank pair is
        ''' inserted at index 0 of the caller's own list, so that list grows by one on each such
        ''' call. Enabled is changed only when addBlankChoice is set: an empty list disables the
        ''' box, and makeDisabledIfNone disables it whatever the count.
        ''' </summary>
        Friend Shared Sub PopulateComboBox(ByVal valueToMatch As String, ByVal list As ArrayList, ByRef dropDownList As ComboBox, ByVal clearChoicesFirst As Boolean, ByVal addBlankChoice As Boolean, Optional ByVal makeDisabledIfNone As Boolean = False)
            Dim searchValue As String = Nothing
            Dim blankPair As NamedValue
            Dim pair As NamedValue

            Try
                ' Layout is suspended while items are added; the Finally resumes it even when a
                ' list element is not a NamedValue and the loop throws.
                dropDownList.SuspendLayout()

                If clearChoicesFirst Then
                    dropDownList.Items.Clear()
                End If

                If addBlankChoice Then
                    If list.Count = 0 Then
                        blankPair = New NamedValue("<None available>", "")
                        dropDownList.Enabled = False
                    Else
                        blankPair = New NamedValue("<Please Select>", "")
                        dropDownList.Enabled = True
                    End If

                    If (makeDisabledIfNone) Then
                        dropDownList.Enabled = False
                    End If

                    list.Insert(0, blankPair)
                End If

                ' Add all of the pairs in the specified list.
                For Each pair In list
                    ' Blank pairs are compared against EmptyText, so the blank choice's ListItem
                    ' is flagged as selected whatever valueToMatch is.
                    If pair.Value = EmptyText AndAlso addBlankChoice Then
                        SetListItemIfMatch(EmptyText, pair.Text, pair.Value, dropDownList)
                    Else
                        SetListItemIfMatch(valueToMatch, pair.Text, pair.Value, dropDownList)
                    End If

                    ' VB string = treats Nothing as "", so a Nothing valueToMatch matches the
                    ' blank pair's value "" and selects its label. When several pairs match, the
                    ' text of the last one wins.
                    If pair.Value = valueToMatch Then
                        searchValue = pair.Text
                    End If
                Next pair

                If dropDownList.Items.Count > 0 Then
                    If searchValue IsNot Nothing Then
                        ' The lookup is by display text, since ListItem.ToString returns Text.
                        ' FindStringExact ignores case and returns the first equal label, so an
                        ' earlier item with the same text is the one selected.
                        dropDownList.SelectedIndex = dropDownList.FindStringExact(searchValue)
                    Else
                        ' No value matched, so the first item is selected; when a blank choice was
                        ' added, that is the blank choice.
                        dropDownList.SelectedIndex = 0
                    End If
                End If
            Finally
                dropDownList.ResumeLayout()
            End Try
        End Sub 'PopulateComboBox

        ''' <summary>
        ''' Unlike PopulateComboBox, the match here uses String.Equals, so a Nothing valueToMatch
        ''' matches nothing and the list ends with no selection.
        ''' </summary>
        Friend Sub PopulateListBox(ByVal valueToMatch As String, ByVal list As ArrayList,
                                   ByRef dropDownList As ListBox, ByVal clearChoicesFirst As Boolean)
            Dim searchValue As String = Nothing
            Dim pair As NamedValue

            If clearChoicesFirst Then
                dropDownList.Items.Clear()
            End If

            For Each pair In list
                If pair.Value = EmptyText Then
                    SetListItemIfMatch(EmptyText, pair.Text, pair.Value, dropDownList)
                Else
                    SetListItemIfMatch(valueToMatch, pair.Text, pair.Value, dropDownList)
                End If

                If valueToMatch IsNot Nothing AndAlso valueToMatch.Equals(pair.Value) Then
                    searchValue = pair.Text
                End If
            Next pair

            ' The index is looked up by the display text of the pair whose value equals
            ' valueToMatch, so two items with the same label resolve to the first. When no value
            ' matches, the result is -1 and nothing is selected.
            dropDownList.SelectedIndex = dropDownList.FindStringExact(searchValue)
        End Sub 'PopulateListBox


        ''' <summary>
        ''' Wraps the pair in a web ListItem, whose ToString returns its Text, so the combo box
        ''' shows displayLabel; the ListBox overload below does the same for list boxes.
        ''' </summary>
        Private Shared Sub SetListItemIfMatch(ByVal valueToMatch As String, ByVal displayLabel As String, ByVal value As String, ByVal dropDownList As ComboBox)
            Dim item As New System.Web.UI.WebControls.ListItem(displayLabel, value)

            If valueToMatch IsNot Nothing AndAlso valueToMatch.Equals(value) Then
                item.Selected = True
            End If

            dropDownList.Items.Add(item)
        End Sub 'SetListItemIfMatch


        Private Sub SetListItemIfMatch(ByVal valueToMatch As String, ByVal displayLabel As String, ByVal value As String, ByVal dropDownList As ListBox)
            Dim item As New System.Web.UI.WebControls.ListItem(displayLabel, value)

            If valueToMatch IsNot Nothing AndAlso valueToMatch.Equals(value) Then
                item.Selected = True
            End If

            dropDownList.Items.Add(item)
        End Sub 'SetListItemIfMatch


        ''' <summary>
        ''' Offers four fixed operators with no blank choice. For example, referenceValue "Contains"
        ''' selects "contains", while an unknown or Nothing value selects the first, "is equal to".
        ''' </summary>
        Protected Sub PopulateOperators(ByVal referenceValue As String, ByVal dropDownList As ComboBox)
            Dim clist As New ArrayList(50)

            clist.Add(New NamedValue("is equal to", "Equals"))
            clist.Add(New NamedValue("contains", "Contains"))
            clist.Add(New NamedValue("starts with", "Starts_With"))
            clist.Add(New NamedValue("ends with", "Ends_With"))

            ' Now set the desired one as the one that is equalant to the ref-value
            PopulateComboBox(referenceValue, clist, dropDownList, True, False)
        End Sub 'PopulateOperators

        ''' <summary>
        ''' Rebinding is skipped while the control is being disposed or has no parent, and while
        ''' LoadBinding is running.
        ''' </summary>
        Private Sub TagBinderBase_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
            If Not ControlBeingRemoved() AndAlso Not IsBeingBoundToTag() Then
                ChooseCompatibleTag()
            End If
        End Sub 'TagBinderBase_Leave

        ''' <summary>
        ''' Lists the button elements found in the document that colName names. GEN:USE and
        ''' GEN:BUTTON entries get the value Name &amp; ".Button" (Save gives text Save, value
        ''' Save.Button); the other three button kinds keep the bare Name as their value.
        ''' </summary>
        Protected Sub PopulateButtons(ByVal referenceValue As String, ByVal colName As String, ByVal dropDownList As ComboBox)
            Dim entry As NameValueCollection
            Dim references As ArrayList = getTagReferencesWithName(colName)
            Dim fieldZ As NamedValue
            Dim dfieldList As New ArrayList(50)

            For Each entry In references
                Dim prefixedName As String = entry("PrefixedName")

                If prefixedName = "GEN:USE" OrElse prefixedName = "GEN:BUTTON" Then
                    Dim fieldName As String = entry("Name")
                    fieldZ = New NamedValue(fieldName, fieldName & ".Button")
                    dfieldList.Add(fieldZ)
                ElseIf prefixedName = "GEN:IMAGEBUTTON" OrElse prefixedName = "GEN:LINKBUTTON" OrElse prefixedName = "GEN:PUSHBUTTON" Then
                    Dim fieldName As String = entry("Name")
                    fieldZ = New NamedValue(fieldName, fieldName)
                    dfieldList.Add(fieldZ)
                Else
                    Continue For
                End If
            Next entry

#Region "Add <None available> if list is empty and disable the dropdown list"
            ' With no buttons the list holds only "<None available>" with value "".
            ' PopulateComboBox is called with Nothing and no blank choice, and since Nothing = ""
            ' in VB, that entry is selected before the box is disabled.
            If dfieldList.Count = 0 Then
                dfieldList.Sort()

                fieldZ = New NamedValue("<None available>", "")
                dfieldList.Insert(0, fieldZ)

                PopulateComboBox(Nothing, dfieldList, dropDownList, True, False)
                dropDownList.Enabled = False
            Else
                ' With buttons, addBlankChoice puts "<Please Select>" at the top and enables the
                ' box; a referenceValue that matches no button leaves that blank choice selected.
                PopulateComboBox(referenceValue, dfieldList, dropDownList, True, True)
            End If
#End Region
        End Sub 'PopulateButtons


        ''' <summary>
        ''' Each collection is one alternative. An element matches when it matches every key of
        ''' one collection, so GEN:USE counts only with Type Button.
        ''' </summary>
        Private Function getTagReferencesWithName(ByVal colName As String) As ArrayList
            Dim references As New ArrayList(10)
            Dim buttonTags As New ArrayList
            Dim tag As NameValueCollection

            ' First getting tags with GEN:Use, GEN:Button elements
            tag = New NameValueCollection
            tag.Add("PrefixedName", "GEN:USE")
            tag.Add("Type", "Button")
            buttonTags.Add(tag)

            tag = New NameValueCollection
            tag.Add("PrefixedName", "GEN:BUTTON")
            buttonTags.Add(tag)

            ' Also put the gen imagebutton
            tag = New NameValueCollection
            tag.Add("PrefixedName", "GEN:IMAGEBUTTON")
            buttonTags.Add(tag)

            ' Add GEN:LinkButton
            tag = New NameValueCollection
            tag.Add("PrefixedName", "GEN:LINKBUTTON")
            buttonTags.Add(tag)

            ' Add GEN:PushButton
            tag = New NameValueCollection
            tag.Add("PrefixedName", "GEN:PUSHBUTTON")
            buttonTags.Add(tag)

            ' The overload below does the parsing and checks each element against these five
            ' alternatives.
            references = getTagReferencesWithName(buttonTags, colName)

            Return references
        End Function 'getTagReferencesWithName


#Region "Methods relating to high-level organization of imls"
        ''' <summary>
        ''' Parses the document named by colName and walks each top-level element. The exact-type
        ''' test (GetType Is) skips any element whose runtime type is not IsdMarkupElement itself,
        ''' subclasses included.
        ''' </summary>
        Private Function getTagReferencesWithName(ByVal buttonTags As ArrayList, ByVal colName As String) As ArrayList
            Dim references As New ArrayList(10)
            Dim parser As New GalvaVik.Designer.Y.MarkupLoader()
            Dim rootElement As ImlParser.IsdRootElement = parser.LoadDocument(colName)
            Dim iElements As IList = rootElement.GetTopLevelElements()
            Dim iEnum As IEnumerator = iElements.GetEnumerator()

            While (iEnum.MoveNext())
                Dim iElem As ImlParser.IsdElement = CType(iEnum.Current, ImlParser.IsdElement)

                If iElem.GetType Is GetType(ImlParser.IsdMarkupElement) Then
                    CollectMatchingElements(CType(iElem, ImlParser.IsdMarkupElement), buttonTags, references)
                End If
            End While

            Return references
        End Function 'getTagReferencesWithName


        ''' <summary>
        ''' Depth-first and pre-order: an element is added before its descendants, so acc ends up in
        ''' document order. The children list must be an ArrayList at runtime, or the CType throws.
        ''' </summary>
        Friend Sub CollectMatchingElements(ByVal elt As ImlParser.IsdMarkupElement, ByVal tagIDMap As ArrayList, ByVal acc As ArrayList)
            Dim namevalue_collection_ As NameValueCollection = getCollectionForElement(elt)

            If isReferencedWithMapping(namevalue_collection_, tagIDMap) Then
                acc.Add(namevalue_collection_)
            End If

            Dim childElt As ImlParser.IsdElement
            Dim childList As ArrayList = CType(elt.GetImmediateChildren(), ArrayList)
            Dim childEnum As IEnumerator = childList.GetEnumerator()
            While (childEnum.MoveNext())
                childElt = CType(childEnum.Current, ImlParser.IsdElement)
                If childElt.GetType Is GetType(ImlParser.IsdMarkupElement) Then
                    CollectMatchingElements(CType(childElt, ImlParser.IsdMarkupElement), tagIDMap, acc)
                End If
            End While
        End Sub 'CollectMatchingElements


        ''' <summary>
        ''' Builds a case-insensitive NameValueCollection for the element: its prefixed name under
        ''' PrefixedName, then each attribute, with a Nothing key or value turned into "". Add
        ''' appends rather than replaces. An attribute named prefixedname would therefore join its
        ''' value to the prefixed name, e.g. "GEN:BUTTON,x", and that element would then match no
        ''' map.
        ''' </summary>
        Private Function getCollectionForElement(ByVal elt As ImlParser.IsdMarkupElement) As NameValueCollection
            Dim rtnCollection As New NameValueCollection()
            rtnCollection.Add("PrefixedName", elt.GetPrefixedName())

            Dim de As DictionaryEntry
            Dim eName As String
            Dim eValue As String
            Dim ienum As IDictionaryEnumerator = elt.GetAttributes().GetEnumerator()

            While (ienum.MoveNext())
                de = CType(ienum.Current, DictionaryEntry)

                eName = ""
                eValue = ""

                If de.Key IsNot Nothing Then
                    eName = de.Key.ToString
                End If
                If de.Value IsNot Nothing Then
                    eValue = de.Value.ToString
                End If

                rtnCollection.Add(eName, eValue)
            End While
            Return rtnCollection
        End Function 'getCollectionForElement


        ''' <summary>
        ''' Returns True for the first map all of whose keys have values equal to the element's
        ''' values for those keys. Key lookup ignores case but the value comparison does not, so
        ''' "gen:button" would not match "GEN:BUTTON".
        ''' </summary>
        Private Function isReferencedWithMapping(ByVal kvCollection As NameValueCollection, ByVal tagIDMap As ArrayList) As Boolean
            Dim map As NameValueCollection
            Dim mapEnum As IEnumerator = tagIDMap.GetEnumerator()
            While (mapEnum.MoveNext())
                map = CType(mapEnum.Current, NameValueCollection)
                Dim success As Boolean = True
                ' A map with no keys passes this loop unchanged and so matches every element.
                For Each mapKey As String In map.AllKeys
                    Dim keyMatches As Boolean = False
                    Dim mapKeyValue As String = kvCollection.Item(mapKey)
                    ' A key the element lacks yields Nothing and fails the map.
                    If mapKeyValue IsNot Nothing AndAlso mapKeyValue.Equals(map.Item(mapKey)) Then
                        keyMatches = True
                    End If

                    If Not keyMatches Then
                        success = False
                        Exit For
                    End If
                Next mapKey
                If success Then
                    Return True
                End If
            End While
            Return False
        End Function 'isReferencedWithMapping
#End Region 'Methods relating to high-level organization of imls

        ''' <summary>
        ''' Loading resolves the compositor if it is still Nothing, for example on a page built with
        ''' the parameterless constructor whose fields were set afterwards.
        ''' </summary>
        Private Sub TagBinderBase_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            Me.LoadBinding()
        End Sub 'TagBinderBase_Load

        Private _isBinding As Boolean

        ''' <summary>
        ''' Binds the page to the compositor a tree node names in a definition; tagName is the kind
        ''' of tag the page edits (e.g. "FieldValue").
        ''' </summary>
        Friend Sub New(ByVal node As MarkupTreeNode, ByVal definition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition, ByVal tagName As String)
            ' Chains to the parameterless constructor so that InitializeComponent runs before the
            ' fields are set and the compositor is looked up.
            Me.New()
            Binder = node
            Definition = definition
            _tagName = tagName
            AttributeGroup = FindCompositor()
        End Sub

        ''' <summary>The Type attribute of the bound compositor, "" when nothing is bound.</summary>
        Friend Function TagType() As String
            If AttributeGroup Is Nothing Then Return ""
            Return AttributeGroup.GetAttribute("Type")
        End Function

        ''' <summary>The Type attribute of the definition the tag belongs to, "" without one.</summary>
        Friend Function BindType() As String
            If Definition Is Nothing Then Return ""
            Return Definition.GetSelfAttribute("Type")
        End Function

        ''' <summary>The bound compositor's Name, else the tag name.</summary>
        Friend Function ComputeTagID() As String
            ' A compositor named CustomerGrid gives "CustomerGrid"; an empty Name with tag name
            ' FieldValue gives "FieldValue"; with neither the result is "".
            If AttributeGroup IsNot Nothing AndAlso AttributeGroup.GetAttribute("Name") <> "" Then
                Return AttributeGroup.GetAttribute("Name")
            End If
            If _tagName Is Nothing Then Return ""
            Return _tagName
        End Function

        ''' <summary>The compositor the bound node names (the tag name when there is no node).</summary>
        Private Function FindCompositor() As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
            If Definition Is Nothing Then Return Nothing
            ' <> "" is also False for a Nothing FieldName, so such a node falls back to the tag
            ' name.
            If Binder IsNot Nothing AndAlso Binder.FieldName <> "" Then
                Return Definition.GetCompositor(Binder.FieldName)
            End If
            Return Definition.GetCompositor(_tagName)
        End Function

        ''' <summary>
        ''' Binds the page to its compositor when it loads; an already set compositor is kept.
        ''' </summary>
        Friend Overridable Sub LoadBinding()
            ' The flag stays set only for the lookup. The Finally clears it even if FindCompositor
            ' throws, so the Leave handler is not blocked afterwards.
            _isBinding = True
            Try
                If AttributeGroup Is Nothing Then AttributeGroup = FindCompositor()
            Finally
                _isBinding = False
            End Try
        End Sub

        Private Function ControlBeingRemoved() As Boolean
            ' A control with no Parent is treated as being removed, so Leave does nothing for it.
            Return Me.Disposing OrElse Me.IsDisposed OrElse Me.Parent Is Nothing
        End Function

        Private Function IsBeingBoundToTag() As Boolean
            Return _isBinding
        End Function

        ''' <summary>
        ''' On leaving, a compositor that is no longer the definition's (renamed or removed) is
        ''' replaced by the one the bound node names now.
        ''' </summary>
        Private Sub ChooseCompatibleTag()
            Dim current As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup = FindCompositor()
            ' This is a reference comparison: a new group object replaces the old one even if it
            ' has the same name, and a Nothing result keeps the existing group.
            If current IsNot Nothing AndAlso current IsNot AttributeGroup Then AttributeGroup = current
        End Sub

        ''' <summary>
        ''' Removes the where clauses of the page's query (set through QDefn); without a query
        ''' nothing changes.
        ''' </summary>
        Friend Sub Delete()
            ' Where clauses are cleared in place on the QueryDefinition passed to QDefn, so every
            ' other holder of that object sees the change.
            If Query Is Nothing Then Return
            Query.whereClauses.Clear()
        End Sub
    End Class 'TagBinderBase


    ''' <summary>
    ''' Event data carrying one selection flag, which is False until set.
    ''' </summary>
    Friend Class SelectionEventArgs
        Inherits EventArgs

        Friend _isSelected As Boolean = False

        Public Sub New()
            MyBase.New()
        End Sub 'New

        Friend Property Selected() As Boolean
            Get
                Return _isSelected
            End Get
            Set(ByVal Value As Boolean)
                _isSelected = Value
            End Set
        End Property
    End Class 'SelectionEventArgs
End Namespace
