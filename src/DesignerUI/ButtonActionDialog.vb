' Keeps the state and helpers of a designer dialog that sets what a button's command does and
' which actions follow it. The constructor attaches the radio buttons and the after-command list
' to their click and selection handlers. The component definition supplies compositor types, which
' are sorted into table, record and filter name lists, and event bindings, which are gathered or
' removed by producer name. The after-command list maps each entry position to owner values named
' SendEmail plus that index plus a field name. The tree helpers search the whole MarkupTreeNode
' tree for this dialog's component and climb to its enclosing record or table, turning parent
' keywords into a control name.
Option Strict On
Option Explicit On

#Region "Imports statements"

Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Drawing

Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

#End Region

Namespace DesignerUI

    '------------------------------------------------------------------------------
    '
    Partial Friend Class ButtonActionDialog

#Region " Declarations "

        ''' <summary>
        ''' Backing field of IsSmartTable; it holds whatever was last assigned through that property
        ''' and starts as False.
        ''' </summary>
        Friend LoadedFlag As Boolean
        Friend PendingNames As ArrayList
        ''' <summary>
        ''' TableNames, RecordNames and FilterNames are replaced with new lists on every
        ''' PopulateTablesLists call, so any reference held from an earlier call goes stale.
        ''' </summary>
        Friend TableNames As ArrayList
        Friend RecordNames As ArrayList
        Friend Const ButtonNamePlaceholder As String = "${ButtonName}"
        Friend CurrentItem As Object
        ''' <summary>
        ''' Backing field of ButtonType; it stays Nothing until the setter receives one of the four
        ''' accepted type names.
        ''' </summary>
        Friend ButtonTypeValue As String
        Friend FilterNames As ArrayList

        ''' <summary>
        ''' ElementNameList backs TableMethods, SelectedNameList backs NonTableMethods and
        ''' AllNameList backs searchFilters; each getter hands out the stored ArrayList reference
        ''' itself, so changes made by a caller show up here.
        ''' </summary>
        Friend ElementNameList As ArrayList
        Friend SelectedNameList As ArrayList
        Friend AllNameList As ArrayList

        ''' <summary>
        ''' Command names, descriptions and setting keys used as plain strings. Some share a value:
        ''' UpdateDataCommand, UpdateDataAlias and UpdateDataLabel are all "UpdateData", and
        ''' CloseCommand and CloseLabel are both "Close", so a comparison against one matches the
        ''' others.
        ''' </summary>
        Friend Const SelectFilePageUrl As String = "../Shared/SelectFileToImport.aspx"
        Friend Const StayCommand As String = "Stay"
        Friend Const StayDescription As String = "Stay on the current page"
        Friend Const GoBackCommand As String = "GoBack"
        Friend Const ExpandCollapseRowCommand As String = "ExpandCollapseRow"
        Friend Const UpdatePanelsCommand As String = "UpdatePanels"
        Friend Const UpdateDataCommand As String = "UpdateData"
        Friend Const GoBackDescription As String = "Go back to the previous page"
        Friend Const CloseWindowDescription As String = "Close the browser window"
        Friend Const GoToCommand As String = "GoTo"
        Friend Const GoToPrefix As String = "Go to: "
        Friend Const GoBackAndRefreshCommand As String = "GoBackAndRefresh"
        Friend Const GoBackAndRefreshDescription As String = "Go back to the previous page and refresh its data"
        Friend Const CloseCommand As String = "Close"
        Friend Const CustomCommand As String = "Custom"
        Friend Const ImportCsvCommand As String = "ImportCSV"
        Friend Const ReportDataCommand As String = "ReportData"
        Friend Const ExportToWordCommand As String = "ExportToWord"
        Friend Const AddRecordCommand As String = "AddRecord"
        Friend Const DeleteRecordCommand As String = "DeleteRecord"
        Friend Const ExportDataCommand As String = "ExportData"
        Friend Const ExportDataExcelCommand As String = "ExportDataExcel"
        Friend Const ResetFiltersCommand As String = "ResetFilters"
        Friend Const SearchCommand As String = "Search"
        Friend Const UpdateDataAlias As String = "UpdateData"
        Friend Const LogOutCommand As String = "LogOut"
        Friend Const RedirectCommand As String = "Redirect"
        Friend Const ResetDataCommand As String = "ResetData"
        Friend Const FirstPageCommand As String = "FirstPage"
        Friend Const NoneCommand As String = "None"
        ''' <summary>
        ''' Returned by ConvertParentToPageComponentName when the plain parent keyword has no record
        ''' or table ancestor.
        ''' </summary>
        Friend Const PageKeyword As String = "page"
        ''' <summary>
        ''' ParentTableKeyword, ParentRecordKeyword and ParentKeyword are matched case-insensitively
        ''' by ConvertParentToPageComponentName, so "Parent:Table" also counts.
        ''' </summary>
        Friend Const ParentTableKeyword As String = "parent:table"
        Friend Const SelectTableControlText As String = "Select table control"
        Friend Const SelectRecordControlText As String = "Select record control"
        Friend Const ClickedRowSuffix As String = " (Clicked row)"
        Friend Const ParentRecordKeyword As String = "parent:record"
        Friend Const ParentTableAdvancedText As String = "Parent Table (Advanced)"
        Friend Const ButtonPrefix As String = "Button-"
        Friend Const SignInControlName As String = "SignInControl"
        Friend Const ParentKeyword As String = "parent"
        Friend Const SeparatorLine As String = "---------------------------------------------------------------"
        Friend Const ParentRecordAdvancedText As String = "Parent Record (Advanced)"
        Friend Const CollapsePreviousSelectionCommand As String = "CollapsePreviousSelection"
        Friend Const PageSizeCommand As String = "PageSize"
        Friend Const CausesValidationSetting As String = "CausesValidation"
        Friend Const ConsumersKeyword As String = "Consumers"
        Friend Const LastPageCommand As String = "LastPage"
        Friend Const PreviousPageCommand As String = "PreviousPage"
        Friend Const NextPageCommand As String = "NextPage"
        Friend Const RedirectUrlSetting As String = "RedirectURL"
        Friend Const CloseLabel As String = "Close"
        Friend Const CommandNameKey As String = "CommandName"
        Friend Const CollapseSecondRowSetting As String = "CollapseSecondRowOnPageLoad"
        Friend Const RedirectArgumentSetting As String = "RedirectArgument"
        Friend Const BackCommand As String = "Back"
        Friend Const UpdateDataLabel As String = "UpdateData"

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Several radio buttons share one handler and some have more than one attached; handlers
        ''' added to the same event run in the order they are added here, so reordering these lines
        ''' changes which handler sees the click first.
        ''' </summary>
        Friend Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            AddHandler Me.ButtonTextPicker.DisplayListValuesChanged, AddressOf Me.ButtonTextPicker_DisplayListValuesChanged
            AddHandler Me.RbtnExpandCollapseRow.Click, AddressOf Me.rbtnCustom_Click
            AddHandler Me.RbtnExpandCollapseRow.Click, AddressOf Me.RadioButton_Click
            AddHandler Me.RbtnUpdatePanels.Click, AddressOf Me.rbtnUpdatePanels_Click
            AddHandler Me.RbtnUpdatePanels.Click, AddressOf Me.rbtnLogOut_Click
            AddHandler Me.RbtnResetFilters.Click, AddressOf Me.rbtnResetFilters_Click
            AddHandler Me.RbtnReportDataFromTable.Click, AddressOf Me.rbtnReportDataFromTable_Click
            AddHandler Me.RbtnWordReportFromTable.Click, AddressOf Me.rbtnReportDataFromTable_Click
            AddHandler Me.RbtnExportDataExcelFromTable.Click, AddressOf Me.rbtnReportDataFromTable_Click
            AddHandler Me.RbtnImportData.Click, AddressOf Me.rbtnImportData_Click
            AddHandler Me.BtnAddActionAfterCommand.Click, AddressOf Me.btnAddActionAfterCommand_Click
            AddHandler Me.LstbxActionAfterCommand.DoubleClick, AddressOf Me.lstbxActionAfterCommand_DoubleClick
            AddHandler Me.LstbxActionAfterCommand.SelectedIndexChanged, AddressOf Me.lstbxActionAfterCommand_SelectedIndexChanged
            AddHandler Me.BtnEditActionAfterCommand.Click, AddressOf Me.btnEditActionAfterCommand_Click
            AddHandler Me.BtnDeleteActionAfterCommand.Click, AddressOf Me.btnDeleteActionAfterCommand_Click
            AddHandler Me.RbtnLogOut.Click, AddressOf Me.rbtnUpdatePanels_Click
            AddHandler Me.RbtnLogOut.Click, AddressOf Me.RadioButton_Click
            AddHandler Me.RbtnLogOut.Click, AddressOf Me.rbtnLogOut_Click
            AddHandler Me.RbtnRedirect.Click, AddressOf Me.rbtnRedirect_Click
            AddHandler Me.RbtnSearch.Click, AddressOf Me.rbtnSearch_Click
            AddHandler Me.RbtnSaveData.Click, AddressOf Me.rbtnSaveData_Click
            AddHandler Me.RbtnAddRecordToTable.Click, AddressOf Me.rbtnAddRecordToTable_Click
            AddHandler Me.RbtnDeleteRecord.Click, AddressOf Me.rbtnDeleteRecord_Click
            AddHandler Me.RbtnExportDataFromTable.Click, AddressOf Me.rbtnReportDataFromTable_Click
            AddHandler Me.RbtnDeleteRecordFromTable.Click, AddressOf Me.rbtnDeleteRecordFromTable_Click
            AddHandler Me.RbtnRefreshData.Click, AddressOf Me.rbtnRefreshData_Click
            AddHandler Me.RbtnSaveDataTableAndRecord.Click, AddressOf Me.rbtnSaveDataTableAndRecord_Click
            AddHandler Me.RbtnCustom.Click, AddressOf Me.rbtnCustom_Click
            AddHandler Me.RbtnPagination.Click, AddressOf Me.rbtnPagination_Click
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The setter silently ignores any other value. For example, assigning "HyperLink" keeps
        ''' the previous type, and the getter still returns it.
        ''' </summary>
        Friend Property ButtonType() As String
            Get
                Return Me.ButtonTypeValue
            End Get
            Set(ByVal value As String)
                Select Case value
                    Case "ImageButton", "PushButton", "LinkButton", "Button"
                        Me.ButtonTypeValue = value
                End Select
            End Set
        End Property

        Friend Property TableMethods() As ArrayList
            Get
                Return Me.ElementNameList
            End Get
            Set(ByVal value As ArrayList)
                Me.ElementNameList = value
            End Set
        End Property

        Friend Property NonTableMethods() As ArrayList
            Get
                Return Me.SelectedNameList
            End Get
            Set(ByVal value As ArrayList)
                Me.SelectedNameList = value
            End Set
        End Property

        Friend Property searchFilters() As ArrayList
            Get
                Return Me.AllNameList
            End Get
            Set(ByVal value As ArrayList)
                Me.AllNameList = value
            End Set
        End Property

        Friend Property IsSmartTable() As Boolean
            Get
                Return Me.LoadedFlag
            End Get
            Set(ByVal value As Boolean)
                Me.LoadedFlag = value
            End Set
        End Property

#End Region

#Region " Methods "
        ''' <summary>
        ''' Sorts the given compositor names by their Type attribute into TableNames, RecordNames or
        ''' FilterNames. All three lists are reset first, so a Nothing or empty argument leaves them
        ''' empty rather than Nothing. Names with no compositor, no Type attribute or an unknown
        ''' type are skipped. Repeated names are added once. Type comparison is case-sensitive. For
        ''' example, ["Orders", "OrderRec", "Orders"] with types Table and Record gives TableNames
        ''' ["Orders"] and RecordNames ["OrderRec"].
        ''' </summary>
        Private Sub PopulateTablesLists(ByVal selectedTableNames As ArrayList)
            Me.TableNames = New ArrayList
            Me.RecordNames = New ArrayList
            Me.FilterNames = New ArrayList
            If Not IsNothing(selectedTableNames) Then

                If selectedTableNames.Count > 0 Then
                    Dim componentsCount As Integer = 0
                    Dim componentTypeValue As String
                    Dim componentName As String
                    Dim i As Integer
                    For i = componentsCount To selectedTableNames.Count - 1 Step 1
                        componentName = CStr(selectedTableNames.Item(i))

                        If Me._componentDefinition.IsCompositorExisting(componentName) Then
                            Dim compositorAttributeGroup As ComponentAttributeGroup
                            compositorAttributeGroup = Me._componentDefinition.GetCompositor(componentName)
                            If compositorAttributeGroup.IsAttributePresent("Type") Then
                                componentTypeValue = compositorAttributeGroup.GetAttribute("Type")
                                If (componentTypeValue.Equals("Table")) Then
                                    If Not Me.TableNames.Contains(componentName) Then
                                        Me.TableNames.Add(componentName)
                                    End If

                                ElseIf (componentTypeValue.Equals("Record")) Then
                                    If Not Me.RecordNames.Contains(componentName) Then
                                        Me.RecordNames.Add(componentName)
                                    End If
                                ElseIf componentTypeValue.Equals("CategoryFilter") Or _
                                       componentTypeValue.Equals("DateFilter") Or _
                                       componentTypeValue.Equals("FieldFilter") Or _
                                       componentTypeValue.Equals("RangeFilter") Or _
                                       componentTypeValue.Equals("SearchFilter") Then
                                    If Not Me.FilterNames.Contains(componentName) Then
                                        Me.FilterNames.Add(componentName)
                                    End If

                                End If
                            End If
                        End If
                    Next
                End If
            End If

        End Sub

        ''' <summary>
        ''' Delegates to NameFormatter and returns its result unchanged.
        ''' </summary>
        Private Function StripLeadingUnderScore(ByVal srcString As String) As String
            Return GalvaVik.Designer.NameFormatter.StripOffLeadingUnderscore(srcString)
        End Function

        ''' <summary>
        ''' Merges the bindings declared on the component with those of every attribute group. Group
        ''' bindings are appended to the ArrayList that GetEventBindingsForSelf returned, not to a
        ''' new list. Contains keeps out any pair already present, as judged by
        ''' ProducerConsumerPair's Equals. When the self list is Nothing, nothing is added and
        ''' Nothing is returned.
        ''' </summary>
        Private Function GetAllEventBindings() As ArrayList
            ' CType throws InvalidCastException if the definition returns a collection that is not
            ' an ArrayList.
            Dim allBindings As ArrayList = CType(Me._componentDefinition.GetEventBindingsForSelf(), ArrayList)
            Dim attributeGroup As ComponentAttributeGroup
            Dim groupBindings As ArrayList
            Dim eventBinding As ComponentDefinitionTypes.ProducerConsumerPair

            If Not IsNothing(Me._componentDefinition.GetAttributeGroups()) Then
                For Each attributeGroup In Me._componentDefinition.GetAttributeGroups().Values
                    groupBindings = CType(attributeGroup.GetAllEventBindings(), ArrayList)
                    If Not IsNothing(groupBindings) AndAlso groupBindings.Count > 0 Then
                        For Each eventBinding In groupBindings
                            If Not IsNothing(allBindings) AndAlso Not allBindings.Contains(eventBinding) Then
                                allBindings.Add(eventBinding)
                            End If
                        Next
                    End If
                Next
            End If

            Return allBindings
        End Function

        ''' <summary>
        ''' ListBox.FindString matches the first item that starts with the text, ignoring case. For
        ''' example, "go" selects "Go back to the previous page" if that item comes first. When
        ''' nothing matches, the selection is cleared instead of being left as it was.
        ''' </summary>
        Private Sub SelectListBox(ByRef listBox As ListBox, ByVal selectedItem As String)
            Dim i As Integer

            i = listBox.FindString(selectedItem)
            If (i >= 0) Then
                listBox.SelectedIndex = i
            Else
                listBox.SelectedIndex = -1
            End If
        End Sub


#End Region

        ''' <summary>
        ''' Flattens the given node, its descendants and its following siblings into a list of node
        ''' texts. A Nothing argument yields an empty list, not Nothing.
        ''' </summary>
        Private Function BuildMethodDisplayList(ByVal otherMethodNodes As MarkupTreeNode) As ArrayList
            Dim compositorNodesList As New ArrayList(10)

            If (Not (IsNothing(otherMethodNodes))) Then
                AddNodesToDisplayList(compositorNodesList, otherMethodNodes)
            End If

            Return compositorNodesList
        End Function

        ''' <summary>
        ''' Depth-first, pre-order search that compares node text exactly and case-sensitively. It
        ''' checks the node, then its children through FirstNode, then its later siblings through
        ''' NextNode. bFound is set to True on a match and is never reset, so callers must pass it
        ''' in as False. Recursion depth grows with both tree depth and sibling count.
        ''' </summary>
        Private Function FindNameInComponentNameList(ByVal searchForComponentCriteria As String, ByVal startingAtComponentNode As MarkupTreeNode, ByRef bFound As Boolean) As MarkupTreeNode
            If (IsNothing(startingAtComponentNode)) Then
                Return Nothing
            End If

            If ((Not (IsNothing(startingAtComponentNode))) AndAlso (startingAtComponentNode.Text.Equals(searchForComponentCriteria))) Then
                bFound = True
                Return startingAtComponentNode
            End If

            Dim returnedComponentNode As MarkupTreeNode = FindNameInComponentNameList(searchForComponentCriteria, CType(startingAtComponentNode.FirstNode, MarkupTreeNode), bFound)

            ' Stops here once the child branch has found the name, so later siblings are not
            ' searched.
            If (bFound) Then Return returnedComponentNode

            Return FindNameInComponentNameList(searchForComponentCriteria, CType(startingAtComponentNode.NextNode, MarkupTreeNode), bFound)
        End Function


        ''' <summary>
        ''' Removes a binding whose producer, taken up to its first dot, equals producerName; for
        ''' example, "Orders.Button1" is compared as "Orders". The removal happens after the loop
        ''' because an ArrayList enumerator throws InvalidOperationException if the list changes
        ''' during For Each. The shortened list is then written back to the definition.
        ''' </summary>
        Friend Sub ExportDataExcelFromTableRadio(ByVal producerName As String)
            Dim layoutText As String
            Dim eventBindingsList As ArrayList
            Dim eventBinding As ComponentDefinitionTypes.ProducerConsumerPair
            Dim searchProducer As String
            Dim producerString As String
            Dim index As Integer
            Dim dotIndex As Integer

            layoutText = Me._componentDefinition.GetSelfAttribute("Layout").ToString

            eventBindingsList = CType(Me._componentDefinition.GetEventBindingsForSelf, ArrayList)
            index = -1

            For Each eventBinding In eventBindingsList
                producerString = eventBinding.Producer

                dotIndex = -1
                dotIndex = producerString.IndexOf(".")
                ' A producer with no dot is compared as a whole, so "Orders" also matches
                ' "Orders".
                If dotIndex < 0 Then
                    dotIndex = producerString.Length
                End If
                searchProducer = producerString.Substring(0, dotIndex)

                If searchProducer.Equals(producerName) Then
                    ' index is overwritten on each match, so it ends at the last matching binding
                    ' and a single call removes one binding.
                    index = eventBindingsList.IndexOf(eventBinding)
                End If
            Next

            If index >= 0 Then
                eventBindingsList.RemoveAt(index)
                Me._componentDefinition.setEventBindingsInSelf(eventBindingsList)
            End If
        End Sub

        ''' <summary>
        ''' Converts text to an identifier, returning an empty string if the conversion throws for
        ''' any reason.
        ''' </summary>
        Friend Function GetValueSafely(ByVal srcString As String) As String
            Try
                Dim returnedString As String
                returnedString = GalvaVik.Designer.NameFormatter.ToIdentifier(srcString)
                GetValueSafely = returnedString
            Catch ex As Exception
                GetValueSafely = ""
            End Try
        End Function

        ''' <summary>
        ''' Returns NameFormatter's case change of the first character and passes any exception on
        ''' to the caller.
        ''' </summary>
        Friend Function ResolveValue(ByVal srcString As String) As String
            Dim returnedString As String

            returnedString = GalvaVik.Designer.NameFormatter.ChangeFirstCharacterCase(srcString)
            ResolveValue = returnedString

        End Function

        ''' <summary>
        ''' Turns a parent keyword into the name of the control it points to. Any other value is
        ''' returned unchanged. If this dialog's component is not found in the tree, even a keyword
        ''' is returned unchanged through the Else branch. For a keyword whose ancestor is missing,
        ''' "parent" gives "page" and the other two give an empty string.
        ''' </summary>
        Private Function ConvertParentToPageComponentName(ByVal parentValue As String) As String
            Dim parentSmartTableNode As MarkupTreeNode
            Dim parentPageNode As MarkupTreeNode
            Dim bFound As Boolean = False

            ' Find the ocurrence of the parent page name in the component name list
            parentPageNode = FindNameInComponentNameList(Me._componentName, GetRootComponentNode(), bFound)

            parentSmartTableNode = Nothing
            ' The bFound check guarantees parentPageNode is not Nothing before the ancestor
            ' helpers dereference it. InvariantUCase on both sides makes the keyword match
            ' culture-independent.
            If (BaseClasses.Utils.StringUtils.InvariantUCase(parentValue).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(ParentRecordKeyword))) AndAlso (bFound <> False) Then
                parentSmartTableNode = FindParentRecord(parentPageNode)
            ElseIf (BaseClasses.Utils.StringUtils.InvariantUCase(parentValue).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(ParentTableKeyword))) AndAlso (bFound <> False) Then
                parentSmartTableNode = FindParentTable(parentPageNode)
            ElseIf (BaseClasses.Utils.StringUtils.InvariantUCase(parentValue).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(ParentKeyword))) AndAlso (bFound <> False) Then
                ' The plain "parent" keyword accepts whichever record or table control encloses
                ' the component first.
                parentSmartTableNode = FindParent(parentPageNode)
                If IsNothing(parentSmartTableNode) Then Return PageKeyword
            Else
                Return parentValue
            End If

            If (Not (IsNothing(parentSmartTableNode))) Then
                Return parentSmartTableNode.Text
            End If

            Return ""
        End Function

        ''' <summary>
        ''' Both help handlers pass the dialog as the owning control, along with a fixed topic key.
        ''' </summary>
        Private Sub pbxButtonActionHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PbxButtonActionHelp.Click
            HelpLauncher.ShowHelpTopic(CType(Me, Control), "ButtonCommand")
        End Sub

        Private Sub pbxGoToPageHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PbxGoToPageHelp.Click
            HelpLauncher.ShowHelpTopic(CType(Me, Control), "ActionAfterCommand")
        End Sub

        ''' <summary>
        ''' Shifts every e-mail slot after indexAfterCommand down by one position. With "2",
        ''' SendEmail3 values move into SendEmail2 and are deleted, then 4 moves into 3, and so on
        ''' until a slot has an empty From value. indexAfterCommand must parse as a number; CDbl
        ''' throws otherwise.
        ''' </summary>
        Private Sub CopyAfterCommandActions(ByVal indexAfterCommand As String)
            Dim sendEmailComponentOldName As String
            Dim sendEmailMethodNewName As String
            Dim parentString As String

            sendEmailComponentOldName = "SendEmail" + (CDbl(indexAfterCommand) + 1).ToString
            sendEmailMethodNewName = "SendEmail" + (indexAfterCommand).ToString

            ' From is the presence test for a slot, so the shift ends at the first slot past the
            ' range with no sender.
            While (Me._owner.GetValueString(sendEmailComponentOldName + "From") <> "")

                Me._owner.SetValueString(sendEmailMethodNewName + "From", Me._owner.GetValueString(sendEmailComponentOldName + "From"), True)
                Me._owner.DeleteComponent(sendEmailComponentOldName + "From")

                Me._owner.SetValueString(sendEmailMethodNewName + "To", Me._owner.GetValueString(sendEmailComponentOldName + "To"), True)
                Me._owner.DeleteComponent(sendEmailComponentOldName + "To")

                ' For CC, BCC, ContentURL and Content, an empty source clears the target instead
                ' of copying, so values left in the target slot by an earlier entry do not survive
                ' the move.
                parentString = Me._owner.GetValueString(sendEmailComponentOldName + "CC")
                If (parentString <> "") Then
                    Me._owner.SetValueString(sendEmailMethodNewName + "CC", parentString, True)
                    Me._owner.DeleteComponent(sendEmailComponentOldName + "CC")
                Else
                    Me._owner.DeleteComponent(sendEmailMethodNewName + "CC")
                End If

                parentString = Me._owner.GetValueString(sendEmailComponentOldName + "BCC")
                If (parentString <> "") Then
                    Me._owner.SetValueString(sendEmailMethodNewName + "BCC", parentString, True)
                    Me._owner.DeleteComponent(sendEmailComponentOldName + "BCC")
                Else
                    Me._owner.DeleteComponent(sendEmailMethodNewName + "BCC")
                End If

                Me._owner.SetValueString(sendEmailMethodNewName + "ForRecord", Me._owner.GetValueString(sendEmailComponentOldName + "ForRecord"), True)
                Me._owner.DeleteComponent(sendEmailComponentOldName + "ForRecord")

                Me._owner.SetValueString(sendEmailMethodNewName + "Subject", Me._owner.GetValueString(sendEmailComponentOldName + "Subject"), True)
                Me._owner.DeleteComponent(sendEmailComponentOldName + "Subject")

                parentString = Me._owner.GetValueString(sendEmailComponentOldName + "ContentURL")
                If (parentString <> "") Then
                    Me._owner.SetValueString(sendEmailMethodNewName + "ContentURL", parentString, True)
                    ' The moved ContentURL gets an empty RedirectArgument instead of the source
                    ' value, while EmbedImages is copied along with the URL.
                    Me._owner.SetValueString(sendEmailMethodNewName + "RedirectArgument", "", True)
                    Me._owner.SetValueString(sendEmailMethodNewName + "EmbedImages", Me._owner.GetValueString(sendEmailComponentOldName + "EmbedImages"), True)
                    Me._owner.DeleteComponent(sendEmailComponentOldName + "ContentURL")
                    Me._owner.DeleteComponent(sendEmailComponentOldName + "RedirectArgument")
                    Me._owner.DeleteComponent(sendEmailComponentOldName + "EmbedImages")
                Else
                    Me._owner.DeleteComponent(sendEmailMethodNewName + "ContentURL")
                    Me._owner.DeleteComponent(sendEmailMethodNewName + "RedirectArgument")
                    Me._owner.DeleteComponent(sendEmailMethodNewName + "EmbedImages")
                End If

                parentString = Me._owner.GetValueString(sendEmailComponentOldName + "Content")
                If (parentString <> "") Then
                    Me._owner.SetValueString(sendEmailMethodNewName + "Content", parentString, True)
                    Me._owner.DeleteComponent(sendEmailComponentOldName + "Content")
                Else
                    Me._owner.DeleteComponent(sendEmailMethodNewName + "Content")
                End If

                ' Advances both names by one. For example, a call starting at "2" reads SendEmail4
                ' into SendEmail3 on the second pass.
                indexAfterCommand = CStr(CDbl(indexAfterCommand) + 1)
                sendEmailComponentOldName = "SendEmail" + (CDbl(indexAfterCommand) + 1).ToString
                sendEmailMethodNewName = "SendEmail" + (indexAfterCommand).ToString

            End While

            ' Positions changed, so the " *" markers are recomputed against the shifted slots.
            UpdateFootnoteMarkers()

        End Sub

        ''' <summary>
        ''' Suffix shown after a list entry whose slot has a sender; UpdateFootnoteMarkers adds and
        ''' removes it.
        ''' </summary>
        Private Const FootnoteMarker As String = " *"

        ''' <summary>
        ''' Marks each after-command entry whose slot (SendEmail followed by the entry's index) sends
        ''' an e-mail, that is has a From value, with a trailing " *"; entries without one lose it.
        ''' </summary>
        Private Sub UpdateFootnoteMarkers()
            For i As Integer = 0 To Me.LstbxActionAfterCommand.Items.Count - 1
                Dim entry As String = CStr(Me.LstbxActionAfterCommand.Items(i))
                ' Removing an existing marker before checking keeps repeated calls from stacking "
                ' * *".
                If entry.EndsWith(FootnoteMarker) Then entry = entry.Substring(0, entry.Length - FootnoteMarker.Length)
                ' List position i is paired with slot SendEmail i, so entry 0 is checked against
                ' SendEmail0From.
                If Me._owner.GetValueString("SendEmail" & i.ToString() & "From") <> "" Then entry &= FootnoteMarker
                Me.LstbxActionAfterCommand.Items(i) = entry
            Next
        End Sub

        ''' <summary>
        ''' Adds the text of the node, of its children (depth-first) and of its following siblings,
        ''' in tree order.
        ''' </summary>
        Private Sub AddNodesToDisplayList(ByVal displayList As ArrayList, ByVal firstNode As MarkupTreeNode)
            ' Siblings are walked in the loop and only children recurse, so recursion depth
            ' follows tree depth. For example, A with children A1 and A2, followed by B, gives A,
            ' A1, A2, B.
            Dim node As MarkupTreeNode = firstNode
            While node IsNot Nothing
                displayList.Add(node.Text)
                AddNodesToDisplayList(displayList, TryCast(node.FirstNode, MarkupTreeNode))
                node = TryCast(node.NextNode, MarkupTreeNode)
            End While
        End Sub

        ''' <summary>
        ''' The first top-level node of the tree the owner's node is in, so a search from it covers
        ''' every component; Nothing when the owner has no node.
        ''' </summary>
        Private Function GetRootComponentNode() As MarkupTreeNode
            ' Climbs to the top-level ancestor, then switches to the TreeView's first root.
            ' FindNameInComponentNameList follows NextNode from there, so every top-level branch
            ' is searched. A node outside any TreeView uses its own top ancestor. The result is
            ' Nothing if that node is not a MarkupTreeNode.
            If Me._owner Is Nothing OrElse Me._owner.TagNode Is Nothing Then Return Nothing
            Dim node As TreeNode = Me._owner.TagNode
            While node.Parent IsNot Nothing
                node = node.Parent
            End While
            If node.TreeView IsNot Nothing AndAlso node.TreeView.Nodes.Count > 0 Then node = node.TreeView.Nodes(0)
            Return TryCast(node, MarkupTreeNode)
        End Function

        ''' <summary>
        ''' The nearest ancestor of the node whose Category is one of the given kinds; Nothing when
        ''' no ancestor is.
        ''' </summary>
        Private Shared Function FindAncestor(ByVal node As MarkupTreeNode, ByVal ParamArray categories As String()) As MarkupTreeNode
            ' The search starts at the parent, so the node itself never matches. Category values
            ' are compared with ordinary string equality. The climb stops at the first parent that
            ' is not a MarkupTreeNode. node must not be Nothing.
            Dim parent As MarkupTreeNode = TryCast(node.Parent, MarkupTreeNode)
            While parent IsNot Nothing
                If Array.IndexOf(categories, parent.Category) >= 0 Then Return parent
                parent = TryCast(parent.Parent, MarkupTreeNode)
            End While
            Return Nothing
        End Function

        ''' <summary>
        ''' Nearest ancestor in the record category, or Nothing if there is none.
        ''' </summary>
        Private Shared Function FindParentRecord(ByVal node As MarkupTreeNode) As MarkupTreeNode
            Return FindAncestor(node, PageDesignerPanel.RecordKey)
        End Function

        ''' <summary>
        ''' Nearest ancestor in the table category, or Nothing if there is none.
        ''' </summary>
        Private Shared Function FindParentTable(ByVal node As MarkupTreeNode) As MarkupTreeNode
            Return FindAncestor(node, PageDesignerPanel.TableKey)
        End Function

        ''' <summary>The nearest record or table control above the node.</summary>
        Private Shared Function FindParent(ByVal node As MarkupTreeNode) As MarkupTreeNode
            ' Whichever of the two categories appears first going up the tree wins.
            Return FindAncestor(node, PageDesignerPanel.RecordKey, PageDesignerPanel.TableKey)
        End Function

    End Class
End Namespace
