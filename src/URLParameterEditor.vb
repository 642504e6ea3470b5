' Runs a dialog that edits one redirect URL parameter: a name, plus either a constant or a value
' read from a record control on the page, such as its primary key, a foreign key, a field value,
' its page count or its table name. Load fills the record-control list from the component's Table
' and Record groups and from ITEMTEMPLATE nodes in the binder tree, then restores the radio
' buttons from Parameter in edit mode. Choosing a control loads its keys and fields and sets three
' flags that the radio handlers read. OK validates the input and writes the result into Parameter.
Imports GalvaVik.DesignerUI
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.Definition
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.Designer.SchemaManagement.Common
Imports GalvaVik.Controls
Imports System.Web.UI.WebControls
Imports BaseClasses.Utils


Partial Friend Class URLParameterEditor

#Region "Private Fields"
    ''' <summary>
    ''' Load compares this with MODE_ADD, so any other value, including Nothing, takes the edit path
    ''' and reads the existing Parameter.
    ''' </summary>
    Private _mode As String
    Public Const MODE_ADD As String = "Add"
    Public Const MODE_EDIT As String = "Edit"

    ''' <summary>
    ''' Load reads this object in edit mode, and btnOK_Click writes Name, NoUrlEncode, ControlName,
    ''' Key, KeyValue and ValueString directly into it.
    ''' </summary>
    Private _parameter As RedirectUrlParameter
    ''' <summary>
    ''' The URL's other parameters; btnOK_Click walks this list as RedirectUrlParameter objects to
    ''' reject a changed name that is already taken.
    ''' </summary>
    Private _allParameters As ArrayList = Nothing

    ''' <summary>
    ''' These three flags are written by Load and cmbBoxRecordControl_SelectedIndexChanged and read
    ''' by every key radio handler to decide which key choices stay enabled.
    ''' </summary>
    Private _isTableControl As Boolean
    Private _foreignKeysPresent As Boolean
    Private _fieldValuesPresent As Boolean
    Private _currentBindingControl As TagBinderBase
    ''' <summary>
    ''' It supplies the attribute groups listed in Load and the compositors looked up on selection,
    ''' so it must be assigned before the form loads.
    ''' </summary>
    Private _componentDef As ComponentDefinition
    ''' <summary>
    ''' Captured in Load; btnOK_Click runs the duplicate and character checks only when the typed
    ''' name differs from it, so an unchanged name is accepted as it is.
    ''' </summary>
    Private _originalParameterName As String = ""
    ''' <summary>
    ''' Its tree's selected node is the starting point for GetPageNode.
    ''' </summary>
    Private _binder As BindingWizard

#End Region

#Region "Public properties"
    ''' <summary>
    ''' Parameter and AllParameters start empty, so Load and OK always have objects to work on;
    ''' KeyPreview lets Dialog_KeyPress see F1 even while a child control has focus.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Parameter = New RedirectUrlParameter()
        AllParameters = New ArrayList()
        InitializeComponent()
        KeyPreview = True
    End Sub

    ''' <summary>
    ''' The dialog works on a new RedirectUrlParameter built from the argument's Name and
    ''' ValueString, so OK never touches the argument itself. This overload sets neither
    ''' AllParameters nor KeyPreview, so the caller must assign AllParameters before OK is pressed
    ''' with a changed name.
    ''' </summary>
    Public Sub New(ByVal parameter As RedirectUrlParameter)
        MyBase.New()
        Me.Parameter = New RedirectUrlParameter(parameter.Name, parameter.ValueString)
        InitializeComponent()
    End Sub

    ' Stores the mode of the dialog box.
    Public Property Mode() As String
        Get
            Return _mode
        End Get
        Set(ByVal Value As String)
            _mode = Value
        End Set
    End Property

    ' Stores the parameter being modified.
    Public Property Parameter() As RedirectUrlParameter

        Get
            Return _parameter
        End Get

        Set(ByVal Value As RedirectUrlParameter)
            _parameter = Value
        End Set

    End Property

    Public Property AllParameters() As ArrayList
        Get
            Return _allParameters
        End Get
        Set(ByVal Value As ArrayList)
            _allParameters = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to True only when the selected control resolves to a compositor whose Type is "Table";
    ''' it gates the page count and table name choices.
    ''' </summary>
    Public Property IsTableControl() As Boolean
        Get
            Return _isTableControl
        End Get
        Set(ByVal Value As Boolean)
            _isTableControl = Value
        End Set
    End Property

    ''' <summary>
    ''' True when the selected control's schema table has at least one explicit foreign key; the
    ''' radio handlers read it to enable the foreign key choice.
    ''' </summary>
    Public Property ForeignKeysPresent() As Boolean
        Get
            Return _foreignKeysPresent
        End Get
        Set(ByVal Value As Boolean)
            _foreignKeysPresent = Value
        End Set
    End Property

    ''' <summary>
    ''' True when the selected control's schema table has at least one column; the radio handlers
    ''' read it to enable the field value choice.
    ''' </summary>
    Public Property FieldValuesPresent() As Boolean
        Get
            Return _fieldValuesPresent
        End Get
        Set(ByVal Value As Boolean)
            _fieldValuesPresent = Value
        End Set
    End Property

    Public Property CurrentBindingControl() As TagBinderBase
        Get
            Return _currentBindingControl
        End Get
        Set(ByVal Value As TagBinderBase)
            _currentBindingControl = Value
        End Set
    End Property

    ''' <summary>
    ''' Load and the selection handler both call IsCompositorExisting and GetCompositor on this, and
    ''' the item-template path catches exceptions from those calls.
    ''' </summary>
    Public Property ComponentDef() As ComponentDefinition
        Get
            Return _componentDef
        End Get
        Set(ByVal Value As ComponentDefinition)
            _componentDef = Value
        End Set
    End Property

#End Region

#Region "Private subs and functions"


    ''' <summary>
    ''' Switches the dialog to data-value mode and rebuilds the enable state of every key choice
    ''' from the current selection and flags. cmbBoxRecordControl_SelectedIndexChanged also calls it
    ''' last, so it is the single place where the flags become visible in the UI.
    ''' </summary>
    Private Sub rbtnDataValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnDataValue.Click
        'The method performs constant-related GUI enabling and disabling logic when the datasource radio button is clicked.
        rbtnConstant.Checked = False
        cmbBoxRecordControl.Visible = True
        cmbBoxRecordControl.Enabled = True

        ' A key can only be chosen once a record control is selected; with SelectedIndex -1 every
        ' key radio is shown but disabled.
        If cmbBoxRecordControl.SelectedIndex >= 0 Then
            rbtnPrimaryKey.Visible = True
            rbtnPrimaryKey.Enabled = True

            ' Each key radio is always left visible and only its Enabled follows its flag. For
            ' example, a Record control with no explicit foreign keys disables the foreign key,
            ' page count and table name choices while primary key stays enabled.
            If Me.ForeignKeysPresent Then
                rbtnForeignKey.Visible = True
                rbtnForeignKey.Enabled = True
            Else
                rbtnForeignKey.Visible = True
                rbtnForeignKey.Enabled = False
            End If

            If Me.FieldValuesPresent Then
                rbtnFieldValue.Visible = True
                rbtnFieldValue.Enabled = True
            Else
                rbtnFieldValue.Visible = True
                rbtnFieldValue.Enabled = False
            End If

            If Me.IsTableControl Then
                rbtnPageCount.Visible = True
                rbtnPageCount.Enabled = True
            Else
                rbtnPageCount.Visible = True
                rbtnPageCount.Enabled = False
            End If

            If Me.IsTableControl Then
                rbtnTableName.Visible = True
                rbtnTableName.Enabled = True
            Else
                rbtnTableName.Visible = True
                rbtnTableName.Enabled = False
            End If

        Else
            ' This branch is reached in add mode, where Load calls this handler before anything is
            ' selected.
            rbtnPrimaryKey.Visible = True
            rbtnPrimaryKey.Enabled = False
            rbtnForeignKey.Visible = True
            rbtnForeignKey.Enabled = False
            rbtnFieldValue.Visible = True
            rbtnFieldValue.Enabled = False
            rbtnPageCount.Enabled = False
            rbtnPageCount.Visible = True
            rbtnTableName.Enabled = False
            rbtnTableName.Visible = True
        End If


        ' The foreign key list, field list and constant box start hidden here; the key handler
        ' dispatched below shows the one that belongs to the checked key.
        cmbForeignKey.Visible = False
        cmbForeignKey.Enabled = False
        cmbFieldValue.Visible = False
        cmbFieldValue.Enabled = False
        txtConstant.Visible = False
        txtConstant.Enabled = False

        ' The three conversion choices only apply to field values, so they are disabled here and
        ' re-enabled only by rbtnFieldValue_Click.
        rbtnStringConversion.Visible = True
        rbtnStringConversion.Enabled = False
        rbtnReparsable.Visible = True
        rbtnReparsable.Enabled = False
        rbtnFieldDisplayFormat.Visible = True
        rbtnFieldDisplayFormat.Enabled = False

        ' Re-runs the handler of whichever key is already checked so its extra input comes back.
        ' The ElseIf order decides which one runs if more than one is checked; when none is
        ' checked nothing further changes.
        If rbtnPrimaryKey.Checked = True Then
            rbtnPrimaryKey_Click(sender, e)
        ElseIf rbtnForeignKey.Checked = True Then
            rbtnForeignKey_Click(sender, e)
        ElseIf rbtnFieldValue.Checked = True Then
            rbtnFieldValue_Click(sender, e)
        ElseIf rbtnPageCount.Checked = True Then
            rbtnPageCount_Click(sender, e)
        ElseIf rbtnTableName.Checked = True Then
            rbtnTableName_Click(sender, e)
        End If

        ' Leaves focus on the record-control list, because a key choice is meaningless until a
        ' control is picked.
        cmbBoxRecordControl.Focus()

    End Sub

    ''' <summary>
    ''' Page count needs no extra input, so this handler hides every secondary input and only
    ''' refreshes the enable state of the other key radios from the flags.
    ''' </summary>
    Private Sub rbtnPageCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnPageCount.Click
        'The method performs constant-related GUI enabling and disabling logic when the pagination radio button is clicked.


        If Me.ForeignKeysPresent Then
            rbtnForeignKey.Visible = True
            rbtnForeignKey.Enabled = True
        Else
            rbtnForeignKey.Visible = True
            rbtnForeignKey.Enabled = False
        End If

        If Me.FieldValuesPresent Then
            rbtnFieldValue.Visible = True
            rbtnFieldValue.Enabled = True
        Else
            rbtnFieldValue.Visible = True
            rbtnFieldValue.Enabled = False
        End If


        If Me.IsTableControl Then
            rbtnTableName.Visible = True
            rbtnTableName.Enabled = True
        Else
            rbtnTableName.Visible = True
            rbtnTableName.Enabled = False
        End If

        cmbForeignKey.Visible = False
        cmbForeignKey.Enabled = False
        cmbFieldValue.Visible = False
        cmbFieldValue.Enabled = False
        txtConstant.Visible = False
        txtConstant.Enabled = False

        rbtnStringConversion.Visible = True
        rbtnStringConversion.Enabled = False
        rbtnReparsable.Visible = True
        rbtnReparsable.Enabled = False
        rbtnFieldDisplayFormat.Visible = True
        rbtnFieldDisplayFormat.Enabled = False

        ' Unchecking the conversion choices means a later switch to field value starts again from
        ' the default that rbtnFieldValue_Click applies when none is checked.
        rbtnStringConversion.Checked = False
        rbtnReparsable.Checked = False
        rbtnFieldDisplayFormat.Checked = False


    End Sub
    ''' <summary>
    ''' Table name, like page count, needs no secondary input; this mirrors rbtnPageCount_Click but
    ''' refreshes the page count radio instead of itself.
    ''' </summary>
    Private Sub rbtnTableName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnTableName.Click
        'The method performs constant-related GUI enabling and disabling logic when the table name radio button is clicked.

        If Me.ForeignKeysPresent Then
            rbtnForeignKey.Visible = True
            rbtnForeignKey.Enabled = True
        Else
            rbtnForeignKey.Visible = True
            rbtnForeignKey.Enabled = False
        End If

        If Me.FieldValuesPresent Then
            rbtnFieldValue.Visible = True
            rbtnFieldValue.Enabled = True
        Else
            rbtnFieldValue.Visible = True
            rbtnFieldValue.Enabled = False
        End If

        If Me.IsTableControl Then
            rbtnPageCount.Visible = True
            rbtnPageCount.Enabled = True
        Else
            rbtnPageCount.Visible = True
            rbtnPageCount.Enabled = False
        End If

        cmbForeignKey.Visible = False
        cmbForeignKey.Enabled = False
        cmbFieldValue.Visible = False
        cmbFieldValue.Enabled = False
        txtConstant.Visible = False
        txtConstant.Enabled = False

        rbtnStringConversion.Visible = True
        rbtnStringConversion.Enabled = False
        rbtnReparsable.Visible = True
        rbtnReparsable.Enabled = False
        rbtnFieldDisplayFormat.Visible = True
        rbtnFieldDisplayFormat.Enabled = False


        ' Clears any conversion choice left from an earlier field-value selection.
        rbtnStringConversion.Checked = False
        rbtnReparsable.Checked = False
        rbtnFieldDisplayFormat.Checked = False

    End Sub

    ''' <summary>
    ''' Primary key needs no secondary input; the handler refreshes the other four key radios from
    ''' the flags and hides the foreign key list, field list and constant box.
    ''' </summary>
    Private Sub rbtnPrimaryKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnPrimaryKey.Click
        'The method performs constant-related GUI enabling and disabling logic when the primary key radio button is clicked.


        If Me.ForeignKeysPresent Then
            rbtnForeignKey.Visible = True
            rbtnForeignKey.Enabled = True
        Else
            rbtnForeignKey.Visible = True
            rbtnForeignKey.Enabled = False
        End If

        If Me.FieldValuesPresent Then
            rbtnFieldValue.Visible = True
            rbtnFieldValue.Enabled = True
        Else
            rbtnFieldValue.Visible = True
            rbtnFieldValue.Enabled = False
        End If

        If Me.IsTableControl Then
            rbtnPageCount.Visible = True
            rbtnPageCount.Enabled = True
        Else
            rbtnPageCount.Visible = True
            rbtnPageCount.Enabled = False
        End If

        If Me.IsTableControl Then
            rbtnTableName.Visible = True
            rbtnTableName.Enabled = True
        Else
            rbtnTableName.Visible = True
            rbtnTableName.Enabled = False
        End If

        cmbForeignKey.Visible = False
        cmbForeignKey.Enabled = False
        cmbFieldValue.Visible = False
        cmbFieldValue.Enabled = False
        txtConstant.Visible = False
        txtConstant.Enabled = False

        rbtnStringConversion.Visible = True
        rbtnStringConversion.Enabled = False
        rbtnReparsable.Visible = True
        rbtnReparsable.Enabled = False
        rbtnFieldDisplayFormat.Visible = True
        rbtnFieldDisplayFormat.Enabled = False

        rbtnStringConversion.Checked = False
        rbtnReparsable.Checked = False
        rbtnFieldDisplayFormat.Checked = False

    End Sub
    ''' <summary>
    ''' Shows only the foreign key list. Primary key is enabled unconditionally here because no flag
    ''' governs it once a control is selected.
    ''' </summary>
    Private Sub rbtnForeignKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnForeignKey.Click
        'The method performs constant-related GUI enabling and disabling logic when the foreign key radio button is clicked.

        rbtnPrimaryKey.Visible = True
        rbtnPrimaryKey.Enabled = True

        If Me.FieldValuesPresent Then
            rbtnFieldValue.Visible = True
            rbtnFieldValue.Enabled = True
        Else
            rbtnFieldValue.Visible = True
            rbtnFieldValue.Enabled = False
        End If


        If Me.IsTableControl Then
            rbtnPageCount.Visible = True
            rbtnPageCount.Enabled = True
        Else
            rbtnPageCount.Visible = True
            rbtnPageCount.Enabled = False
        End If

        If Me.IsTableControl Then
            rbtnTableName.Visible = True
            rbtnTableName.Enabled = True
        Else
            rbtnTableName.Visible = True
            rbtnTableName.Enabled = False
        End If

        ' The list was filled by cmbBoxRecordControl_SelectedIndexChanged; btnOK_Click requires
        ' one entry to be selected when this key is chosen.
        cmbForeignKey.Visible = True
        cmbForeignKey.Enabled = True
        cmbFieldValue.Visible = False
        cmbFieldValue.Enabled = False
        txtConstant.Visible = False
        txtConstant.Enabled = False

        rbtnStringConversion.Visible = True
        rbtnStringConversion.Enabled = False
        rbtnReparsable.Visible = True
        rbtnReparsable.Enabled = False
        rbtnFieldDisplayFormat.Visible = True
        rbtnFieldDisplayFormat.Enabled = False

        ' Moving focus to the list prompts the user to choose which foreign key supplies the
        ' value.
        cmbForeignKey.Focus()
        rbtnStringConversion.Checked = False
        rbtnReparsable.Checked = False
        rbtnFieldDisplayFormat.Checked = False

    End Sub
    ''' <summary>
    ''' Shows the field list and enables the three conversion choices, which only this handler does;
    ''' the other handlers disable and uncheck them again.
    ''' </summary>
    Private Sub rbtnFieldValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnFieldValue.Click
        'The method performs constant-related GUI enabling and disabling logic when the field value radio button is clicked.

        rbtnPrimaryKey.Visible = True
        rbtnPrimaryKey.Enabled = True

        If Me.ForeignKeysPresent Then
            rbtnForeignKey.Visible = True
            rbtnForeignKey.Enabled = True
        Else
            rbtnForeignKey.Visible = True
            rbtnForeignKey.Enabled = False
        End If

        If Me.IsTableControl Then
            rbtnPageCount.Visible = True
            rbtnPageCount.Enabled = True
        Else
            rbtnPageCount.Visible = True
            rbtnPageCount.Enabled = False
        End If

        If Me.IsTableControl Then
            rbtnTableName.Visible = True
            rbtnTableName.Enabled = True
        Else
            rbtnTableName.Visible = True
            rbtnTableName.Enabled = False
        End If


        cmbForeignKey.Visible = False
        cmbForeignKey.Enabled = False
        ' The entries come from the selected control's schema columns, or, in edit mode, from the
        ' stored field name that Load adds if it is missing.
        cmbFieldValue.Visible = True
        cmbFieldValue.Enabled = True
        txtConstant.Visible = False
        txtConstant.Enabled = False

        rbtnStringConversion.Visible = True
        rbtnStringConversion.Enabled = True
        rbtnReparsable.Visible = True
        rbtnReparsable.Enabled = True
        rbtnFieldDisplayFormat.Visible = True
        rbtnFieldDisplayFormat.Enabled = True

        ' If no conversion is chosen yet, string conversion becomes the default, so OK normally
        ' finds one checked; an existing choice, such as one restored in edit mode, is kept.
        If (Not rbtnStringConversion.Checked) And (Not rbtnReparsable.Checked) And (Not rbtnFieldDisplayFormat.Checked) Then
            rbtnStringConversion.Checked = True
        End If

        cmbFieldValue.Focus()
    End Sub
    ''' <summary>
    ''' Switches to constant mode by unchecking the data-value radio and every key and conversion
    ''' radio, disabling them and showing only the constant box. Because the keys are unchecked too,
    ''' going back to data value later starts with no key selected.
    ''' </summary>
    Private Sub rbtnConstant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnConstant.Click
        'The method performs constant-related GUI enabling and disabling logic when the constant value radio button is clicked.

        rbtnDataValue.Checked = False
        ' The record-control list is hidden, because a constant value does not depend on any
        ' control.
        cmbBoxRecordControl.Visible = False
        cmbBoxRecordControl.Enabled = False

        rbtnPrimaryKey.Visible = True
        rbtnPrimaryKey.Enabled = False
        rbtnPrimaryKey.Checked = False
        rbtnForeignKey.Visible = True
        rbtnForeignKey.Enabled = False
        rbtnForeignKey.Checked = False
        rbtnFieldValue.Visible = True
        rbtnFieldValue.Enabled = False
        rbtnFieldValue.Checked = False

        rbtnPageCount.Visible = True
        rbtnPageCount.Enabled = False
        rbtnPageCount.Checked = False
        rbtnTableName.Visible = True
        rbtnTableName.Enabled = False
        rbtnTableName.Checked = False

        cmbForeignKey.Visible = False
        cmbForeignKey.Enabled = False
        cmbFieldValue.Visible = False
        cmbFieldValue.Enabled = False
        ' This is the only input btnOK_Click reads in constant mode.
        txtConstant.Visible = True
        txtConstant.Enabled = True

        rbtnStringConversion.Visible = True
        rbtnStringConversion.Enabled = False
        rbtnReparsable.Visible = True
        rbtnReparsable.Enabled = False
        rbtnFieldDisplayFormat.Visible = True
        rbtnFieldDisplayFormat.Enabled = False

        rbtnStringConversion.Checked = False
        rbtnReparsable.Checked = False
        rbtnFieldDisplayFormat.Checked = False

        ' Focus and Select put the caret in the constant box so the value can be typed at once.
        txtConstant.Focus()
        txtConstant.Select()

    End Sub


#End Region

    Public Property Binder() As BindingWizard
        Get
            Return _binder
        End Get
        Set(ByVal Value As BindingWizard)
            _binder = Value
        End Set
    End Property

    ''' <summary>
    ''' Climbs from the binder tree's selected node to its root. Binder and its selected node must
    ''' be set, because the loop dereferences currentNode before testing it.
    ''' </summary>
    Public Function GetPageNode() As BinderTreeNode
        Dim currentNode As BinderTreeNode

        currentNode = CType(Binder.treeBinderMain.SelectedNode, BinderTreeNode)

        ' Stops at the first node whose Parent is Nothing, which is the root of that branch.
        While Not IsNothing(currentNode.Parent)
            currentNode = CType(currentNode.Parent, BinderTreeNode)
        End While

        Return currentNode

    End Function

    ''' <summary>
    ''' Wraps the recursive overload and returns a new list, which is empty when rootNode is
    ''' Nothing; the initial capacity of 10 is only a sizing hint.
    ''' </summary>
    Private Function GetRecordInsideRepeater(ByVal rootNode As BinderTreeNode) As ArrayList

        Dim recordRepeaterList As ArrayList = New ArrayList(10)

        If (rootNode IsNot Nothing) Then
            GetRecordInsideRepeater(recordRepeaterList, rootNode)
        End If

        Return recordRepeaterList
    End Function

    ''' <summary>
    ''' Depth-first search by node Text: the node itself, then its first child's subtree, then its
    ''' following siblings. The ByRef flag tells each level to stop once a match is found, so
    ''' callers must pass it in as False. It returns Nothing when no node in that range matches.
    ''' </summary>
    Private Function FindNode(ByVal targetNodeName As String, ByVal currentNode As BinderTreeNode, ByRef nodeFound As Boolean) As BinderTreeNode

        If currentNode Is Nothing Then
            Return Nothing
        End If

        ' check if this is the page node. If so, don't attempt to parse further.
        If ((Not currentNode Is Nothing) AndAlso currentNode.Text.Equals(targetNodeName)) Then
            nodeFound = True
            Return currentNode
        End If

        ' check the child nodes
        Dim retVal As BinderTreeNode = FindNode(targetNodeName, CType(currentNode.FirstNode, BinderTreeNode), nodeFound)
        ' A Nothing result alone cannot end the search, because an empty subtree also returns
        ' Nothing; only the flag shows that a match was found.
        If nodeFound Then
            Return retVal
        End If

        ' check the sibling nodes.
        Return FindNode(targetNodeName, CType(currentNode.NextNode, BinderTreeNode), nodeFound)
    End Function


    ''' <summary>
    ''' Pre-order walk that follows FirstNode and then NextNode, so it covers the start node's
    ''' subtree and also every sibling after it. For example, starting at a root also scans the
    ''' other root-level nodes that follow it.
    ''' </summary>
    Private Sub GetRecordInsideRepeater(ByVal recordRepeaterList As ArrayList, ByVal currentNode As BinderTreeNode)

        If currentNode Is Nothing Then
            Return
        End If

        ' The match is case-sensitive and exact, and nodes with no TagType are skipped.
        If (Not currentNode.TagType Is Nothing) AndAlso currentNode.TagType.Equals("ITEMTEMPLATE") Then
            recordRepeaterList.Add(currentNode)
        End If

        GetRecordInsideRepeater(recordRepeaterList, CType(currentNode.FirstNode, BinderTreeNode))
        GetRecordInsideRepeater(recordRepeaterList, CType(currentNode.NextNode, BinderTreeNode))
    End Sub

    ''' <summary>
    ''' Walks upward from the node itself until TagType, upper-cased, equals "TABLE". It returns
    ''' that node, or Nothing when the root is passed without a match or the input is Nothing.
    ''' </summary>
    Private Function FindParentTableNode(ByVal currentNode As BinderTreeNode) As BinderTreeNode

        If (Not IsNothing(currentNode)) Then
            Dim parentNode As BinderTreeNode = currentNode
            Dim reachedTopOfTree As Boolean = False

            While ((reachedTopOfTree = False) AndAlso (StringUtils.InvariantUCase(parentNode.TagType).Equals("TABLE") = False))
                parentNode = CType(parentNode.Parent, BinderTreeNode)

                If (IsNothing(parentNode)) Then
                    reachedTopOfTree = True
                End If
            End While

            ' reachedTopOfTree is True only when the walk ran off the root, so a node that was
            ' found is returned here.
            If (reachedTopOfTree = False) Then
                Return parentNode
            End If

            Return Nothing
        Else

            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The record-control ID for an item template comes from NamingPolicy and the enclosing table's
    ''' node text, not from the template's own name.
    ''' </summary>
    Private Function GetItemTemplateIDInTable(ByVal tableName As String) As String
        Return NamingPolicy.GetItemTemplateRecordControlId(tableName)

    End Function

    ''' <summary>
    ''' These three lists are parallel: index i in each describes the same item template, holding
    ''' its node text, the control ID built from its enclosing TABLE node, and that table's name.
    ''' Lookups use IndexOf on the template list, so when two templates share a name the first entry
    ''' wins.
    ''' </summary>
    Private _hashItemTemplate As ArrayList
    Private _hashItemTemplateID As ArrayList
    Private _hashItemTemplateTableName As ArrayList

    Public Property HashItemTemplate() As ArrayList
        Get
            Return _hashItemTemplate
        End Get
        Set(ByVal Value As ArrayList)
            _hashItemTemplate = Value
        End Set
    End Property

    Public Property HashItemTemplateID() As ArrayList
        Get
            Return _hashItemTemplateID
        End Get
        Set(ByVal Value As ArrayList)
            _hashItemTemplateID = Value
        End Set
    End Property

    Public Property HashItemTemplateTableName() As ArrayList
        Get
            Return _hashItemTemplateTableName
        End Get
        Set(ByVal Value As ArrayList)
            _hashItemTemplateTableName = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the three parallel lists from scratch on each call. It must run before
    ''' DetermineRecordControlTypeWithName or any lookup by index, since those read
    ''' HashItemTemplate.
    ''' </summary>
    Private Sub CreateAndPopulateHashTable()

        HashItemTemplate = New ArrayList
        HashItemTemplateID = New ArrayList
        HashItemTemplateTableName = New ArrayList

        ' The scan starts from the root of the selected node's branch, so it covers that root, its
        ' subtree and the root-level nodes after it.
        Dim pageNode As BinderTreeNode = GetPageNode()
        Dim arrayListOfItemtemplates As ArrayList = Me.GetRecordInsideRepeater(pageNode)

        Dim arrayListSize As Integer = arrayListOfItemtemplates.Count

        For z As Integer = 0 To arrayListSize - 1

            Dim currentNode As BinderTreeNode = CType(arrayListOfItemtemplates.Item(z), BinderTreeNode)

            Dim parentTableNode As BinderTreeNode = FindParentTableNode(currentNode)

            ' An item template with no TABLE ancestor is left out of all three lists, even though
            ' Load still adds it to the record-control list. Selecting it is then classified
            ' through the compositor check instead.
            If (Not IsNothing(parentTableNode)) Then

                HashItemTemplateID.Add(GetItemTemplateIDInTable(parentTableNode.Text))
                HashItemTemplate.Add(currentNode.Text)
                HashItemTemplateTableName.Add(parentTableNode.Text)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Classifies a record-control name as an item template, a compositor, or neither by returning
    ''' "". The item-template check runs first, so a name that is both is treated as an item
    ''' template.
    ''' </summary>
    Private Function DetermineRecordControlTypeWithName(ByVal recordControl As String) As String

        If (HashItemTemplate.Contains(recordControl)) Then

            Return "ITEMTEMPLATE"
        Else
            ' A compositor here is whatever ComponentDef reports for the name; the returned tag is
            ' compared by string in the selection handler and in btnOK_Click.
            If _componentDef.IsCompositorExisting(recordControl) Then

                Return "CompositorType"
            Else
                ' just return empty string
                Return ""
            End If

        End If

    End Function


    ''' <summary>
    ''' Fills the record-control list, resets the flags, and then sets up the radio buttons for add
    ''' or edit mode. ComponentDef, Binder and Mode must already be assigned. In edit mode,
    ''' selecting the stored control raises the selection handler, which fills the key and field
    ''' lists before the stored key is restored.
    ''' </summary>
    Private Sub URLParameterEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Clearing first keeps entries from an earlier load of the same form instance out of the
        ' list.
        cmbBoxRecordControl.Items.Clear()

        'Populate the hashtable with the datasources
        CreateAndPopulateHashTable()

        'Populate the dropdown ComboxBox with the datasource
        For Each grp As ComponentAttributeGroup In ComponentDef.GetAttributeGroups.Values

            ' Only groups typed Table or Record become data sources. Table entries get a "
            ' (selected row)" suffix in their display text, while the Value stays the bare name
            ' that Parameter.ControlName is matched against.
            If grp.GetAttribute("Type") = "Table" Or grp.GetAttribute("Type") = "Record" Then

                If grp.GetAttribute("Type") = "Table" Then
                    Dim buildListItem As ListItem = New ListItem(grp.GetAttribute("Name") & " (selected row)", grp.GetAttribute("Name"))
                    ' Names beginning with "TableTable" or "RecordRecord" in any case are left out
                    ' of the list.
                    If Not BaseClasses.Utils.StringUtils.InvariantUCase(buildListItem.Value).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase("TableTable")) And Not BaseClasses.Utils.StringUtils.InvariantUCase(buildListItem.Value).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase("RecordRecord")) Then
                        cmbBoxRecordControl.Items.Add(buildListItem)
                    End If
                Else
                    Dim buildListItem As ListItem = New ListItem(grp.GetAttribute("Name"), grp.GetAttribute("Name"))
                    If Not BaseClasses.Utils.StringUtils.InvariantUCase(buildListItem.Value).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase("TableTable")) And Not BaseClasses.Utils.StringUtils.InvariantUCase(buildListItem.Value).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase("RecordRecord")) Then
                        cmbBoxRecordControl.Items.Add(buildListItem)
                    End If
                End If

            End If

        Next

        'populate the combo box with the item templates inside the repeater too
        Dim currentNode As BinderTreeNode = GetPageNode()

        ' Item templates from the binder tree are added with a " (clicked row)" suffix. This
        ' second scan does not require a TABLE ancestor, unlike the parallel lists.
        Dim repeaterList As ArrayList = GetRecordInsideRepeater(currentNode)

        Dim nolength As Integer = repeaterList.Count

        For i As Integer = 0 To nolength - 1

            Dim itemTemplateName As String = CType(repeaterList.Item(i), BinderTreeNode).Text

            Dim buildListItem As ListItem = New ListItem(itemTemplateName & " (clicked row)", itemTemplateName)
            ' ListItem equality compares both Text and Value, so because of the different suffix a
            ' table entry with the same name is not treated as a duplicate, and both entries
            ' appear.
            If Not cmbBoxRecordControl.Items.Contains(buildListItem) AndAlso (Not BaseClasses.Utils.StringUtils.InvariantUCase(buildListItem.Value).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase("TableTable")) And Not BaseClasses.Utils.StringUtils.InvariantUCase(buildListItem.Value).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase("RecordRecord"))) Then
                cmbBoxRecordControl.Items.Add(buildListItem)
            End If

        Next


        ' The flags are reset before any selection, so the radio handlers called below start from
        ' "nothing available" until the selection handler sets them again.
        IsTableControl = False
        ForeignKeysPresent = False
        FieldValuesPresent = False

        ' The name is recorded before edit mode copies it into the textbox, so OK can tell whether
        ' the user renamed the parameter.
        _originalParameterName = Parameter.Name

        ' New parameters default to URL encoding.
        If Mode = MODE_ADD Then
            ' this is the add mode 
            UseURLEncode.Checked = True

            ' With no data sources, a constant is the only possible value, so constant mode is
            ' forced and the data-value radio is disabled.
            If cmbBoxRecordControl.Items.Count = 0 Then
                rbtnConstant.Checked = True
                rbtnConstant_Click(sender, e)
                rbtnDataValue.Visible = True
                rbtnDataValue.Enabled = False

                txbParameterName.Focus()
                txbParameterName.Select()

            Else

                ' Every key and conversion radio is unchecked, so the data-value handler below
                ' runs with nothing selected and leaves all key choices disabled.
                rbtnDataValue.Checked = True
                rbtnPrimaryKey.Checked = False
                rbtnForeignKey.Checked = False
                rbtnFieldValue.Checked = False
                rbtnPageCount.Checked = False
                rbtnTableName.Checked = False

                rbtnStringConversion.Checked = False
                rbtnReparsable.Checked = False
                rbtnFieldDisplayFormat.Checked = False

                rbtnDataValue_Click(sender, e)
            End If


        Else
            ' this is the edit mode 
            txbParameterName.Text = Parameter.Name
            ' UseURLEncode is the inverse of the stored NoUrlEncode flag.
            UseURLEncode.Checked = Not Parameter.NoUrlEncode


            If Not (Parameter.IsConstantValue) Then

                rbtnDataValue.Checked = True
                ' This call runs before any control is selected, so it first leaves every key
                ' choice disabled; setting SelectedIndex in the loop below then raises the
                ' selection handler, which re-enables them.
                rbtnDataValue_Click(sender, e)

                Dim buildItem As New ListItem("", "")
                'Get the item corresponding to parameter.ControlName and select that item here
                Dim g As Integer
                ' The loop does not stop at the first match, so if a table entry and an item
                ' template share the stored name, the later one, the item template, ends up
                ' selected. If nothing matches, buildItem stays empty.
                For g = 0 To cmbBoxRecordControl.Items.Count - 1
                    If CType(cmbBoxRecordControl.Items(g), ListItem).Value.Equals(Parameter.ControlName) Then
                        cmbBoxRecordControl.SelectedIndex = g
                        buildItem.Text = CType(cmbBoxRecordControl.Items(g), ListItem).Text
                        buildItem.Value = CType(cmbBoxRecordControl.Items(g), ListItem).Value
                    End If
                Next

                Dim name As String = buildItem.Value


                ' This repeats the table check of the selection handler for the name that was
                ' found.
                If ComponentDef.IsCompositorExisting(name) Then
                    Dim compositor As ComponentAttributeGroup = ComponentDef.GetCompositor(name)

                    If compositor.IsAttributePresent("Type") Then

                        Dim compositorType As String = compositor.GetAttribute("Type")

                        If compositorType.Equals("Table") Then

                            IsTableControl = True

                        End If
                    End If

                End If

                ' Restores the stored key choice. The field and foreign key cases add the stored
                ' KeyValue to their list if the schema no longer supplies it, so the saved choice
                ' can still be shown and selected.
                Select Case Parameter.Key

                    ' All three field-value keys share one radio and differ only in their
                    ' conversion radio: FV maps to string conversion, FDV to display format and
                    ' FVS to reparsable.
                    Case RedirectUrlParameter.KeyType.FV, RedirectUrlParameter.KeyType.FDV, RedirectUrlParameter.KeyType.FVS
                        Dim currentField As ListItem = New ListItem(Parameter.KeyValue, Parameter.KeyValue)

                        If (Not cmbFieldValue.Items.Contains(currentField)) Then
                            cmbFieldValue.Items.Add(currentField)
                        End If

                        ' IndexOf finds the entry by Text and Value, which are both the field name
                        ' here.
                        cmbFieldValue.SelectedIndex = cmbFieldValue.Items.IndexOf(currentField)

                        rbtnFieldValue.Checked = True

                        rbtnFieldValue.Visible = True

                        rbtnFieldValue.Enabled = True
                        If Parameter.Key = RedirectUrlParameter.KeyType.FV Then
                            rbtnStringConversion.Checked = True
                        ElseIf Parameter.Key = RedirectUrlParameter.KeyType.FDV Then
                            rbtnFieldDisplayFormat.Checked = True
                        ElseIf Parameter.Key = RedirectUrlParameter.KeyType.FVS Then
                            rbtnReparsable.Checked = True
                        Else
                            rbtnStringConversion.Checked = True
                        End If

                        ' Run after the conversion radio is checked, so its
                        ' default-to-string-conversion step sees a choice and keeps it.
                        rbtnFieldValue_Click(sender, e)

                    Case RedirectUrlParameter.KeyType.FK
                        Dim currentfk As ListItem = New ListItem(Parameter.KeyValue, Parameter.KeyValue)

                        If (Not cmbForeignKey.Items.Contains(currentfk)) Then
                            cmbForeignKey.Items.Add(currentfk)
                        End If

                        ' Selects the stored foreign key, which either came from the schema list
                        ' or was added just above.
                        cmbForeignKey.SelectedIndex = cmbForeignKey.Items.IndexOf(currentfk)

                        rbtnForeignKey.Checked = True

                        rbtnForeignKey.Visible = True
                        rbtnForeignKey.Enabled = True

                        ' Running the handler shows the foreign key list and hides the other
                        ' secondary inputs.
                        rbtnForeignKey_Click(sender, e)

                    Case RedirectUrlParameter.KeyType.PK
                        rbtnPrimaryKey.Checked = True

                        rbtnPrimaryKey.Visible = True
                        rbtnPrimaryKey.Enabled = True

                        ' Primary key needs no extra input, so checking the radio and running its
                        ' handler restores it fully.
                        rbtnPrimaryKey_Click(sender, e)

                    ' Page count and table name are only checked here; their enable state comes
                    ' from the earlier pass through the selection handler.
                    Case RedirectUrlParameter.KeyType.PAGECOUNT, RedirectUrlParameter.KeyType.TNAME
                        If Parameter.Key = RedirectUrlParameter.KeyType.PAGECOUNT Then
                            rbtnPageCount.Checked = True
                        Else
                            rbtnTableName.Checked = True
                        End If

                End Select

            Else

                ' Constant mode hides the record-control list and disables every key choice.
                rbtnConstant.Checked = True
                rbtnConstant_Click(sender, e)

                ' The data-value radio stays available only when there is at least one data source
                ' to switch to.
                If cmbBoxRecordControl.Items.Count <= 0 Then
                    rbtnDataValue.Enabled = False
                End If

                ' ConstantString is shown as stored; OK trims it and rebuilds ValueString from it.
                txtConstant.Text = Parameter.ConstantString


            End If
        End If
    End Sub

    ''' <summary>
    ''' Refills the foreign key and field lists for the selected control and recomputes all three
    ''' flags, then ends by calling rbtnDataValue_Click to apply them. Compositors are resolved by
    ''' name directly, while item templates are resolved through their enclosing table's compositor.
    ''' </summary>
    Private Sub cmbBoxRecordControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBoxRecordControl.SelectedIndexChanged
        'The event handler manages the GUI for the constant actions according to the control selected in the record control dropdown list.

        Dim name As String

        'Clear controls before populating.
        cmbForeignKey.Items.Clear()
        cmbFieldValue.Items.Clear()

        ' Every key is enabled and both presence flags are set True before the checks below. Each
        ' branch then turns off whatever its control cannot supply.
        rbtnPrimaryKey.Enabled = True
        rbtnForeignKey.Enabled = True
        rbtnFieldValue.Enabled = True
        rbtnPageCount.Enabled = True
        rbtnTableName.Enabled = True

        Me.ForeignKeysPresent = True
        Me.FieldValuesPresent = True

        ' The selected item is the ListItem added in Load; its Value is the bare name without the
        ' row suffix.
        Dim item As ListItem = CType(cmbBoxRecordControl.SelectedItem, ListItem)
        name = item.Value


        Dim recordControlType As String = Me.DetermineRecordControlTypeWithName(name)

        ' IsTableControl is assigned only in the Table, Record and item-template branches, so for
        ' any other compositor type it keeps its previous value.
        If Not recordControlType.Equals("ITEMTEMPLATE") Then

            If ComponentDef.IsCompositorExisting(name) Then

                Dim compositor As ComponentAttributeGroup = ComponentDef.GetCompositor(name)

                If compositor.IsAttributePresent("Type") Then

                    Dim compositorType As String = compositor.GetAttribute("Type")

                    ' A Table compositor enables page count and table name; its foreign keys and
                    ' fields come from its schema table, if one is named.
                    If compositorType.Equals("Table") Then
                        IsTableControl = True

                        rbtnPageCount.Enabled = True
                        rbtnTableName.Enabled = True

                        If compositor.IsAttributePresent("Table") Then

                            Dim tableName As String = compositor.GetAttribute("Table")

                            ' The compositor's Table attribute names the linked schema table,
                            ' which supplies only explicit foreign keys and all columns.
                            Dim schemaTable As XmlTableDefinition = SchemaMgr.GetCurrentlyLinkedTableDefinition(tableName)
                            Dim foreignKeyList As ArrayList = schemaTable.GetForeignKeys(False, ForeignKey.ForeignKeyType.Explicit)
                            Dim allFields() As SchemaManagement.ColumnDefinition = schemaTable.GetColumns()

                            ' Iterate over foreign key list and add string to dialog
                            Dim k As Integer
                            For k = 0 To foreignKeyList.Count - 1
                                Dim fk As ForeignKey = CType(foreignKeyList(k), ForeignKey)
                                Dim newFK As ListItem = New ListItem(fk.Name, fk.Name)
                                cmbForeignKey.Items.Add(newFK)
                            Next k

                            ' For example, a table with two explicit foreign keys and five columns
                            ' yields two foreign key entries and five field entries, and leaves
                            ' both flags True.
                            If (foreignKeyList.Count <= 0) Then
                                ForeignKeysPresent = False
                            Else
                                ForeignKeysPresent = True
                            End If

                            If (allFields.Length > 0) Then

                                rbtnFieldValue.Enabled = True

                                Dim i As Integer
                                For i = 0 To allFields.Length - 1
                                    Dim fieldName As String = allFields(i).DisplayName
                                    ' Virtual tables list their fields by UniqueName instead of
                                    ' DisplayName; btnOK_Click stores whichever name is shown as
                                    ' KeyValue.
                                    If (schemaTable.Type = Definition.TABLETYPES.VIRTUAL) Then
                                        fieldName = allFields(i).UniqueName
                                    End If
                                    Dim f As ListItem = New ListItem(fieldName, fieldName)
                                    ' Contains compares Text and Value, so a name repeated in the
                                    ' column list appears only once.
                                    If Not (cmbFieldValue.Items.Contains(f)) Then
                                        cmbFieldValue.Items.Add(f)
                                    End If
                                Next i

                                FieldValuesPresent = True
                            Else
                                FieldValuesPresent = False
                                ' With no columns the field value choice is unchecked as well as
                                ' disabled, so OK cannot build a field-value parameter from a
                                ' stale selection.
                                rbtnFieldValue.Checked = False
                                rbtnFieldValue.Enabled = False
                            End If

                        Else
                            ForeignKeysPresent = False
                            FieldValuesPresent = False
                        End If

                    ElseIf compositorType.Equals("Record") Then
                        ' A Record shows a single row, so page count and table name are disabled
                        ' and unchecked. Its Table attribute is read without first checking that
                        ' it is present.
                        IsTableControl = False
                        rbtnPageCount.Enabled = False
                        rbtnPageCount.Checked = False
                        rbtnTableName.Enabled = False
                        rbtnTableName.Checked = False

                        Dim tableName As String = compositor.GetAttribute("Table")
                        Dim schemaTable As XmlTableDefinition = SchemaMgr.GetCurrentlyLinkedTableDefinition(tableName)
                        Dim foreignKeyList As ArrayList = schemaTable.GetForeignKeys(False, ForeignKey.ForeignKeyType.Explicit)
                        Dim allFields() As SchemaManagement.ColumnDefinition = schemaTable.GetColumns()

                        ' Iterate over foreign key list and add string to dialog
                        Dim k As Integer
                        For k = 0 To foreignKeyList.Count - 1
                            Dim fk As ForeignKey = CType(foreignKeyList(k), ForeignKey)
                            Dim newFK As ListItem = New ListItem(fk.Name, fk.Name)
                            cmbForeignKey.Items.Add(newFK)
                        Next k

                        If (foreignKeyList.Count <= 0) Then
                            ForeignKeysPresent = False
                        Else
                            ForeignKeysPresent = True
                        End If

                        If (allFields.Length > 0) Then

                            rbtnFieldValue.Enabled = True

                            Dim i As Integer
                            For i = 0 To allFields.Length - 1
                                Dim fieldName As String = allFields(i).DisplayName
                                If (schemaTable.Type = Definition.TABLETYPES.VIRTUAL) Then
                                    fieldName = allFields(i).UniqueName
                                End If
                                Dim f As ListItem = New ListItem(fieldName, fieldName)
                                If Not (cmbFieldValue.Items.Contains(f)) Then
                                    cmbFieldValue.Items.Add(f)
                                End If
                            Next i

                            FieldValuesPresent = True
                        Else
                            FieldValuesPresent = False
                            rbtnFieldValue.Enabled = False
                            rbtnFieldValue.Checked = False
                        End If

                    Else

                        ' Compositor types other than Table and Record provide no keys or fields.
                        ForeignKeysPresent = False
                        FieldValuesPresent = False
                    End If

                Else

                    ' A compositor without a Type attribute provides no keys or fields.
                    ForeignKeysPresent = False
                    FieldValuesPresent = False
                End If
            Else

                ' A name that is neither an item template nor an existing compositor leaves both
                ' flags False.
                ForeignKeysPresent = False
                FieldValuesPresent = False
            End If


        Else
            ' An item template stands for a single clicked row, so page count and table name are
            ' disabled and unchecked.
            IsTableControl = False


            Dim wholeDataSourceIDString As String = _
            CType(HashItemTemplateID.Item(HashItemTemplate.IndexOf(name)), String)

            rbtnPageCount.Enabled = False
            rbtnPageCount.Checked = False


            rbtnTableName.Enabled = False
            rbtnTableName.Checked = False


            Dim tableNameOfTheITValue As String = ""

            ' The index is always valid here, because the ITEMTEMPLATE classification means the
            ' name is in HashItemTemplate.
            tableNameOfTheITValue = CType(HashItemTemplateTableName.Item(HashItemTemplate.IndexOf(name)), String)

            If tableNameOfTheITValue <> "" Then

                ' Tables whose names begin with "TableTable" are skipped, which leaves both flags
                ' False.
                If Not (BaseClasses.Utils.StringUtils.InvariantUCase(tableNameOfTheITValue).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase("TableTable")) = True) Then

                    Dim itemCompositor As ComponentAttributeGroup
                    ' Any exception while looking up the table's compositor is treated as "not
                    ' found", and the code falls through to the branch that clears both flags.
                    Try
                        If ComponentDef.IsCompositorExisting(tableNameOfTheITValue) Then
                            itemCompositor = ComponentDef.GetCompositor(tableNameOfTheITValue)
                        Else
                            itemCompositor = Nothing
                        End If

                    Catch ex As Exception
                        itemCompositor = Nothing
                    End Try


                    If (Not IsNothing(itemCompositor)) Then

                        If itemCompositor.IsAttributePresent("Type") Then

                            Dim itemCompositorType As String = itemCompositor.GetAttribute("Type")

                            ' Only a Table-type compositor with a Table attribute supplies keys
                            ' and fields for an item template; every other outcome clears both
                            ' flags.
                            If (itemCompositorType.Equals("Table")) Then


                                If itemCompositor.IsAttributePresent("Table") Then

                                    Dim tableName1 As String = itemCompositor.GetAttribute("Table")

                                    Dim schemaTable1 As XmlTableDefinition = SchemaMgr.GetCurrentlyLinkedTableDefinition(tableName1)
                                    Dim foreignKeyList1 As ArrayList = schemaTable1.GetForeignKeys(False, ForeignKey.ForeignKeyType.Explicit)
                                    ' These are the same schema lookups as in the direct Table
                                    ' branch, applied to the item template's enclosing table.
                                    Dim allFields1() As SchemaManagement.ColumnDefinition = schemaTable1.GetColumns()

                                    'Add support for foreign key starts here
                                    Dim j As Integer
                                    For j = 0 To foreignKeyList1.Count - 1
                                        Dim fk As ForeignKey = CType(foreignKeyList1(j), ForeignKey)
                                        Dim newFK As ListItem = New ListItem(fk.Name, fk.Name)
                                        cmbForeignKey.Items.Add(newFK)
                                    Next j
                                    'Add support for foreign key ends here

                                    If (foreignKeyList1.Count <= 0) Then
                                        ForeignKeysPresent = False
                                    Else
                                        ForeignKeysPresent = True
                                    End If

                                    If (allFields1.Length > 0) Then

                                        rbtnFieldValue.Enabled = True

                                        Dim i As Integer
                                        For i = 0 To allFields1.Length - 1

                                            Dim fieldName1 As String = allFields1(i).DisplayName
                                            If (schemaTable1.Type = Definition.TABLETYPES.VIRTUAL) Then
                                                fieldName1 = allFields1(i).UniqueName
                                            End If
                                            Dim f As ListItem = New ListItem(fieldName1, fieldName1)

                                            If Not (cmbFieldValue.Items.Contains(f)) Then
                                                cmbFieldValue.Items.Add(f)
                                            End If
                                        Next i

                                        FieldValuesPresent = True
                                    Else
                                        FieldValuesPresent = False
                                        rbtnFieldValue.Checked = False
                                        rbtnFieldValue.Enabled = False
                                    End If

                                Else
                                    ForeignKeysPresent = False
                                    FieldValuesPresent = False
                                End If
                            Else
                                ForeignKeysPresent = False
                                FieldValuesPresent = False
                            End If

                        Else
                            ForeignKeysPresent = False
                            FieldValuesPresent = False
                        End If
                    Else
                        'could not load the component - it does not exist
                        ForeignKeysPresent = False
                        FieldValuesPresent = False
                    End If
                Else
                    ForeignKeysPresent = False
                    FieldValuesPresent = False
                End If
            Else
                ForeignKeysPresent = False
                FieldValuesPresent = False
            End If


        End If


        ' Applies the new flags to the radio buttons and re-runs the checked key's handler, which
        ' shows its refilled list again.
        rbtnDataValue_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Validates the name, then builds the parameter from either the data source and key or the
    ''' constant. Each failed check shows a message and clears nameOK, and the dialog closes with OK
    ''' only if every check passed.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click


        Dim nameOK As Boolean = True

        'trim left and right spaces entered by the user in the parameter and the constant name before proceeding.
        txbParameterName.Text = txbParameterName.Text.Trim()
        ' Trimming happens before any check, so "  id " is stored as "id" and a name of only
        ' spaces counts as missing.
        txtConstant.Text = txtConstant.Text.Trim()

        If Not IsNothing(txbParameterName) AndAlso txbParameterName.Text <> "" Then

            ' A renamed parameter must not match any other entry in AllParameters, and it must not
            ' contain a space or any of = < > % + & ?. Only the first forbidden character found is
            ' reported.
            If txbParameterName.Text <> _originalParameterName Then
                ' user has changed the parameter name, check to see if a parameter by this name already exists

                Dim currentParam As RedirectUrlParameter

                For Each currentParam In AllParameters
                    If txbParameterName.Text = currentParam.Name Then
                        nameOK = False
                        txbParameterName.Focus()
                        txbParameterName.Select()
                        MessageBox.Show(Me, _
                            "The URL already has a parameter named " & _
                            txbParameterName.Text & _
                            ".  Please type a different name.", _
                            "Duplicate Parameter Name")
                    End If
                Next

                If (nameOK) Then
                    ' also make sure the name is a valid parameter name
                    If txbParameterName.Text.IndexOf(" ") >= 0 Then
                        nameOK = False
                        txbParameterName.Focus()
                        txbParameterName.Select()
                        MessageBox.Show(Me, _
                            "Spaces are not allowed in parameter names.  Please type a different name.", _
                            "Invalid Parameter Name")
                    ElseIf txbParameterName.Text.IndexOf("=") >= 0 Then
                        nameOK = False
                        txbParameterName.Focus()
                        txbParameterName.Select()
                        MessageBox.Show(Me, _
                            "The = character is not allowed in parameter names.  Please type a different name.", _
                            "Invalid Parameter Name")
                    ElseIf txbParameterName.Text.IndexOf("<") >= 0 Then
                        nameOK = False
                        txbParameterName.Focus()
                        txbParameterName.Select()
                        MessageBox.Show(Me, _
                            "The < character is not allowed in parameter names.  Please type a different name.", _
                            "Invalid Parameter Name")
                    ElseIf txbParameterName.Text.IndexOf(">") >= 0 Then
                        nameOK = False
                        txbParameterName.Focus()
                        txbParameterName.Select()
                        MessageBox.Show(Me, _
                            "The > character is not allowed in parameter names.  Please type a different name.", _
                            "Invalid Parameter Name")
                    ElseIf txbParameterName.Text.IndexOf("%") >= 0 Then
                        nameOK = False
                        txbParameterName.Focus()
                        txbParameterName.Select()
                        MessageBox.Show(Me, _
                            "The % character is not allowed in parameter names.  Please type a different name.", _
                            "Invalid Parameter Name")
                    ElseIf txbParameterName.Text.IndexOf("+") >= 0 Then
                        nameOK = False
                        txbParameterName.Focus()
                        txbParameterName.Select()
                        MessageBox.Show(Me, _
                            "The + character is not allowed in parameter names.  Please type a different name.", _
                            "Invalid Parameter Name")
                    ElseIf txbParameterName.Text.IndexOf("&") >= 0 Then
                        nameOK = False
                        txbParameterName.Focus()
                        txbParameterName.Select()
                        MessageBox.Show(Me, _
                            "The & character is not allowed in parameter names.  Please type a different name.", _
                            "Invalid Parameter Name")
                    ElseIf txbParameterName.Text.IndexOf("?") >= 0 Then
                        nameOK = False
                        txbParameterName.Focus()
                        txbParameterName.Select()
                        MessageBox.Show(Me, _
                            "The ? character is not allowed in parameter names.  Please type a different name.", _
                            "Invalid Parameter Name")
                    End If
                End If

            End If

            ' Name and NoUrlEncode are written whether or not the checks passed, so Parameter
            ' carries the typed values even while the dialog stays open.
            Parameter.Name = txbParameterName.Text

            Parameter.NoUrlEncode = Not UseURLEncode.Checked

            ' Data mode requires a name that passed the checks and a selected record control; a
            ' failed name skips both branches.
            If nameOK AndAlso Not IsNothing(rbtnDataValue) AndAlso rbtnDataValue.Checked Then
                If Not IsNothing(cmbBoxRecordControl) AndAlso cmbBoxRecordControl.SelectedIndex >= 0 Then
                    Dim name As String = CType(cmbBoxRecordControl.SelectedItem, ListItem).Value


                    Dim anamewithoutquotes As String = ""

                    ' The control ID placed in braces is chosen by the source type: an item
                    ' template uses the ID from the parallel lists, and a compositor uses
                    ' NamingPolicy applied to its name. If the name is neither, ControlName is not
                    ' assigned here.
                    If DetermineRecordControlTypeWithName(name).Equals("ITEMTEMPLATE") Then


                        Parameter.ControlName = name
                        Dim idString As String = CType(Me.HashItemTemplateID.Item(HashItemTemplate.IndexOf(name)), String)
                        anamewithoutquotes = idString

                    ElseIf DetermineRecordControlTypeWithName(name).Equals("CompositorType") Then

                        Parameter.ControlName = name
                        Dim iDString As String = NamingPolicy.GetControlIdFromComponentName(Parameter.ControlName)
                        anamewithoutquotes = iDString

                    End If

                    ' This check also catches the case where neither branch above matched and
                    ' ControlName was never set.
                    If Parameter.ControlName = "" Then
                        nameOK = False
                        cmbBoxRecordControl.Focus()
                        MessageBox.Show(Me, _
                            "Please select the source table, record, view or a query for the parameter value.", _
                            "Missing Table or Record")
                    End If

                    ' KeyTypeSubcategory from the RedirectUrlParameter.KeyType category, one of PK, FK, FV, FDV, and FVS.
                    ' For Foreign Key(FK) and Field_Value(FV) etc: The name of the Field_Value/Foreign_Key field value will be stored as KeyValue.

                    If (rbtnPrimaryKey.Enabled = True AndAlso rbtnPrimaryKey.Checked = True) Then
                        ' Keys are tried in the order primary key, page count, table name, foreign
                        ' key and field value, and each must be enabled as well as checked. For
                        ' example, name "id" with control ID C1 gives "id={C1:PK}", or
                        ' "id={C1:NoUrlEncode:PK}" when encoding is off.
                        Parameter.Key = RedirectUrlParameter.KeyType.PK
                        If Parameter.NoUrlEncode = False Then
                            Parameter.ValueString = Parameter.Name & "={" & anamewithoutquotes & ":" & Parameter.Key.ToString & "}"
                        Else
                            Parameter.ValueString = Parameter.Name & "={" & anamewithoutquotes & _
                                ":NoUrlEncode:" & Parameter.Key.ToString & "}"
                        End If

                    ElseIf (rbtnPageCount.Enabled = True AndAlso rbtnPageCount.Checked = True) Then
                        Parameter.Key = RedirectUrlParameter.KeyType.PAGECOUNT
                        If Parameter.NoUrlEncode = False Then
                            Parameter.ValueString = Parameter.Name & "={" & anamewithoutquotes & ":" & Parameter.Key.ToString & "}"
                        Else
                            Parameter.ValueString = Parameter.Name & "={" & anamewithoutquotes & _
                                ":NoUrlEncode:" & Parameter.Key.ToString & "}"
                        End If

                    ElseIf (rbtnTableName.Enabled = True) AndAlso (rbtnTableName.Checked = True) Then
                        Parameter.Key = RedirectUrlParameter.KeyType.TNAME
                        If Parameter.NoUrlEncode = False Then
                            Parameter.ValueString = Parameter.Name & "={" & anamewithoutquotes & ":" & Parameter.Key.ToString & "}"
                        Else
                            Parameter.ValueString = Parameter.Name & "={" & anamewithoutquotes & _
                                ":NoUrlEncode:" & Parameter.Key.ToString & "}"
                        End If

                    ElseIf (rbtnForeignKey.Enabled = True AndAlso rbtnForeignKey.Checked = True) Then
                        ' A foreign key also stores its name as KeyValue, giving for example
                        ' "ref={C1:FK:FK_Customer}".
                        Parameter.Key = RedirectUrlParameter.KeyType.FK

                        ' If no foreign key is selected, the parameter is left without a
                        ' ValueString for this choice, and the dialog stays open.
                        If Not IsNothing(cmbForeignKey.SelectedItem) Then
                            Parameter.KeyValue = cmbForeignKey.GetItemText(cmbForeignKey.SelectedItem)

                            If Parameter.NoUrlEncode = False Then
                                Parameter.ValueString = Parameter.Name & "={" & anamewithoutquotes & ":" & Parameter.Key.ToString & ":" & Parameter.KeyValue & "}"
                            Else
                                Parameter.ValueString = Parameter.Name & "={" & anamewithoutquotes & _
                                    ":NoUrlEncode:" & Parameter.Key.ToString & ":" & Parameter.KeyValue & "}"
                            End If

                        Else
                            nameOK = False
                            MessageBox.Show(Me, _
                                    "Please select the source foreign key field for the parameter value.", _
                                    "Missing Foreign Key Field")
                            cmbForeignKey.Focus()
                        End If


                    ElseIf ((rbtnFieldValue.Enabled = True) AndAlso (rbtnFieldValue.Checked = True)) Then
                        ' The conversion radio chooses the key: display format gives FDV, string
                        ' conversion gives FV and reparsable gives FVS. Each must be enabled as
                        ' well as checked.
                        If (rbtnFieldDisplayFormat.Enabled = True) AndAlso (rbtnFieldDisplayFormat.Checked = True) Then
                            Parameter.Key = RedirectUrlParameter.KeyType.FDV
                        ElseIf (rbtnStringConversion.Enabled = True) AndAlso (rbtnStringConversion.Checked = True) Then
                            Parameter.Key = RedirectUrlParameter.KeyType.FV
                        ElseIf ((rbtnReparsable.Enabled = True) AndAlso (rbtnReparsable.Checked = True)) Then
                            Parameter.Key = RedirectUrlParameter.KeyType.FVS
                        Else
                            nameOK = False
                            MessageBox.Show(Me, _
                                "Please select a conversion type.", _
                                "Missing Conversion Type")
                        End If

                        ' GetItemText returns the selected field's text, or "" when nothing is
                        ' selected, which the check below reports.
                        Parameter.KeyValue = cmbFieldValue.GetItemText(cmbFieldValue.SelectedItem)

                        If Parameter.KeyValue = "" Then
                            nameOK = False
                            cmbFieldValue.Focus()
                            MessageBox.Show(Me, _
                                "Please select the source field for the parameter value.", _
                                "Missing Field")
                        End If

                        ' ValueString is built even after a failed check above, but nameOK then
                        ' keeps the dialog open. For example, field "Amount" with string
                        ' conversion gives "amt={C1:FV:Amount}".
                        If Parameter.NoUrlEncode = False Then
                            Parameter.ValueString = Parameter.Name & "={" & anamewithoutquotes & _
                                ":" & Parameter.Key.ToString & ":" & Parameter.KeyValue & "}"
                        Else
                            Parameter.ValueString = Parameter.Name & "={" & anamewithoutquotes & _
                                ":NoUrlEncode:" & Parameter.Key.ToString & ":" & Parameter.KeyValue & "}"
                        End If

                    Else
                        ' Reached when data mode is active but no enabled key radio is checked.
                        nameOK = False
                        MessageBox.Show(Me, _
                            "Please select a parameter type.", _
                            "Missing Parameter Type")
                        rbtnPrimaryKey.Focus()

                    End If


                Else
                    ' no record selected
                    cmbBoxRecordControl.Focus()
                    ' The record-control list has no selection, so no control ID can be built.
                    MessageBox.Show(Me, _
                        "Please select the source table, view or a query for the parameter value.", _
                        "Missing Data Source")
                    nameOK = False
                End If

            ElseIf nameOK Then

                ' A constant is written as plain name=value with no braces, for example "lang=en".
                If Not IsNothing(txtConstant) AndAlso txtConstant.Text <> "" Then

                    ' A constant containing =, & or ? forces URL encoding on, and both the
                    ' checkbox and Parameter.NoUrlEncode are updated before the message is shown.
                    If txtConstant.Text.IndexOf("=") >= 0 _
                        OrElse txtConstant.Text.IndexOf("&") >= 0 _
                        OrElse txtConstant.Text.IndexOf("?") >= 0 Then
                        If (UseURLEncode.Checked = False) Then
                            UseURLEncode.Checked = True
                            Parameter.NoUrlEncode = Not UseURLEncode.Checked
                            MessageBox.Show(Me, _
                                "The constant supplied contains reserved characters (such as space, =, &, or ?)" & _
                                " and must be URL encoded.  URL Encoding has been turned on.", _
                                "Constant Requires Encoding")
                        End If
                    End If

                    Parameter.ValueString = Parameter.Name & "=" & txtConstant.Text
                    Parameter.Key = RedirectUrlParameter.KeyType.CONSTANT
                ElseIf txtConstant.Text = "" Then

                    ' An empty constant after trimming is rejected.
                    txtConstant.Focus()
                    MessageBox.Show(Me, _
                        "Please enter a constant value.", _
                        "Missing Constant")
                    nameOK = False

                End If

            End If


        Else
            ' Reached when the trimmed name is empty; no value is built.
            txbParameterName.Focus()
            MessageBox.Show(Me, _
                            "Please type a parameter name.", _
                            "Missing Parameter Name")
            ' no name selected
            nameOK = False
        End If


        ' The dialog closes with DialogResult.OK only after every check passed; otherwise it stays
        ' open with focus on the input that failed.
        If (nameOK = True) Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Opens the help topic for this dialog, keyed "URLParameterProperties".
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        HelpLauncher.ShowHelpTopic(Me, "URLParameterProperties")
    End Sub


    Private Sub Dialog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Only a plain F1 with no Shift, Control or Alt opens help, by clicking the help button so
        ' the same handler runs.
        If e.KeyData = Keys.F1 AndAlso e.Shift = False AndAlso e.Control = False AndAlso e.Alt = False Then
            Me.btnHelp.PerformClick()
        End If
    End Sub

End Class
