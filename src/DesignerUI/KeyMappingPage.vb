' Backs a wizard step for choosing primary and foreign keys: two tree views show the key choices,
' and case-insensitive hashtables and lists hold the step's lookups, selections and pending
' additions and removals. ClearCaches empties all of those collections together. Candidate key
' column names come from a table name: GetKeyNameCandidates and GetForeignKeyNameCandidates both
' feed AddNameVariants. AddNameVariants splits the display name into words, drops words that are
' themselves key suffixes, and adds each remaining word together with its Pluralize form.
' UpdateTreeNodes tags checked nodes with the composite-key suffix, and FindNodeByText strips that
' suffix before matching, so lookups keep working after tagging.
#Region " Imports "

Option Strict On

Imports System.Windows.Forms
Imports System.Collections
Imports System.ComponentModel

Imports BaseClasses.Utils

Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.FieldEditor

#End Region

Namespace DesignerUI

    Partial Friend Class KeyMappingPage
        Inherits WizardStep

#Region "SuperClass Methods & Properties"

        ''' <summary>
        ''' Edit mode goes to the base IsEditMode through MyBase. The Shadows property named
        ''' StepChanged in this class returns a Hashtable and is a different member.
        ''' </summary>
        Friend Sub New(ByVal isEditMode As Boolean)
            Call InitializeComponent()
            MyBase.IsEditMode = isEditMode
            ' Wizard is read from the base class during construction, after InitializeComponent
            ' has created the controls. If Wizard is not an AppWizard, DirectCast throws
            ' InvalidCastException; if it is Nothing, _wizardHost stays Nothing.
            Me._wizardHost = DirectCast(Wizard, AppWizard)
        End Sub

        Public Overrides Sub OnValidateStep(ByVal e As CancelEventArgs)
            MyBase.OnValidateStep(e)
        End Sub

#End Region

        ''' <summary>
        ''' Every lookup table here compares keys with the invariant culture and ignores case, so
        ''' "Orders" and "ORDERS" reach the same entry. ClearCaches empties all of them, and the
        ''' Shadows properties below hand some of them out.
        ''' </summary>
        Friend _nameLookup As Hashtable = New Hashtable(StringComparer.InvariantCultureIgnoreCase)

        Friend suggestedTableRelationships As Hashtable = New Hashtable(StringComparer.InvariantCultureIgnoreCase)
        Friend _viewIndex As Hashtable = New Hashtable(StringComparer.InvariantCultureIgnoreCase)
        Friend _selectionMap As Hashtable = New Hashtable(StringComparer.InvariantCultureIgnoreCase)

        ''' <summary>
        ''' These lists are emptied together with the hashtables in ClearCaches.
        ''' </summary>
        Friend _pendingItems As ArrayList = New ArrayList
        Friend _pendingRemovals As ArrayList = New ArrayList

        Friend _wizardHost As AppWizard

        Friend _suggestionCache As Hashtable = New Hashtable(StringComparer.InvariantCultureIgnoreCase)

        Friend _hasChanges As Boolean = False

        ''' <summary>
        ''' These are group label texts. DotSeparatorPattern is a regular-expression character class
        ''' that matches one literal period.
        ''' </summary>
        Friend Const TablesGroup As String = "Tables"
        Friend Const ViewsGroup As String = "Views"
        Friend Const CustomQueriesGroup As String = "Custom Queries"
        Friend Const NoSuggestionsMessage As String = "No suggestions identified"
        Friend Const CompositeKeySuffix As String = "(Composite Keys)"
        Friend Const DotSeparatorPattern As String = "[.]"

        Friend _processedNames As Hashtable = New Hashtable(StringComparer.InvariantCultureIgnoreCase)

        Friend _isLoaded As Boolean
        Friend _isUpdating As Boolean

        Friend Const StyleCodeA As Integer = 4352
        Friend Const StyleCodeB As Integer = 4361
        Friend Const StyleCodeC As Integer = 4364
        Friend Const StyleCodeD As Integer = 4365
        Friend Const StyleCodeE As Integer = 4369
        Friend Const FlagTwo As Integer = 2
        Friend Const FlagEight As Integer = 8
        Friend Const FlagSixteen As Integer = 16
        Friend Const FlagMaskHigh As Integer = 61440
        Friend Const FlagSixtyFour As Integer = 64

        ''' <summary>
        ''' Returns a shallow copy, so adding or removing keys on the result leaves _selectionMap
        ''' unchanged, though the stored values are shared. StepFailed, IsBackEnabled and
        ''' IsNextEnabled instead return the live tables.
        ''' </summary>
        Friend Shadows ReadOnly Property StepChanged() As Hashtable
            Get
                Return DirectCast(_selectionMap.Clone(), Hashtable)
            End Get
        End Property

        Friend Shadows ReadOnly Property StepFailed() As Hashtable
            Get
                Return suggestedTableRelationships
            End Get
        End Property

        Friend Shadows ReadOnly Property IsBackEnabled() As Hashtable
            Get
                Return _viewIndex
            End Get
        End Property

        Friend Shadows ReadOnly Property IsNextEnabled() As Hashtable
            Get
                Return _nameLookup
            End Get
        End Property

        ''' <summary>
        ''' Empties each collection without replacing the object, so any reference handed out
        ''' earlier by StepFailed, IsBackEnabled or IsNextEnabled also sees the clear. The Boolean
        ''' flags keep their values.
        ''' </summary>
        Friend Sub ClearCaches()
            _nameLookup.Clear()
            _pendingItems.Clear()
            _pendingRemovals.Clear()
            _viewIndex.Clear()
            suggestedTableRelationships.Clear()
            _selectionMap.Clear()
            _processedNames.Clear()
            _suggestionCache.Clear()
        End Sub

        ''' <summary>
        ''' Order matters: GetKeyNameCandidates uses only the first entry that the lowercased table
        ''' name ends with, and AddNameVariants drops any word equal to an entry. For example,
        ''' "partnumber" fails "id" and "num", then matches "number".
        ''' </summary>
        Friend Shared _keySuffixes() As String = {"id", "num", "number", "numbers", "_no"}

        ''' <summary>
        ''' Builds the list in three steps: variants from the first matching suffix (if any), then
        ''' "id", then the lowercased table name unless it is already present. Unlike
        ''' GetForeignKeyNameCandidates, there is no length check, so a table named exactly "id"
        ''' still goes through AddNameVariants.
        ''' </summary>
        Friend Shared Function GetKeyNameCandidates(ByVal tableName As String) As ArrayList
            Dim ret As ArrayList = New ArrayList
            Dim token As String
            For Each token In _keySuffixes
                If (BaseClasses.Utils.StringUtils.InvariantLCase(tableName).EndsWith(token)) Then
                    AddNameVariants(tableName, token, ret)
                    Exit For
                End If
            Next
            ret.Add("id")
            If (Not ret.Contains(BaseClasses.Utils.StringUtils.InvariantLCase(tableName))) Then
                ret.Add(BaseClasses.Utils.StringUtils.InvariantLCase(tableName))
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Both paths call AddNameVariants with an empty suffix, so each kept word goes in bare and
        ''' in its Pluralize form. The loop requires the name to be longer than the matching suffix.
        ''' If the list is still empty afterwards, the call is made again.
        ''' </summary>
        Friend Shared Function GetForeignKeyNameCandidates(ByVal tableName As String) As ArrayList
            Dim ret As ArrayList = New ArrayList
            Dim token As String
            For Each token In _keySuffixes
                If (BaseClasses.Utils.StringUtils.InvariantLCase(tableName).EndsWith(token) AndAlso tableName.Length > token.Length) Then
                    AddNameVariants(tableName, "", ret)
                    Exit For
                End If
            Next
            If (ret.Count = 0) Then
                AddNameVariants(tableName, "", ret)
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Swaps word endings, testing suffixes in order: "ies" becomes "y", "y" becomes "ies",
        ''' "ss" gains "es", "sses" loses its last two letters, and a final "s" preceded by a tested
        ''' vowel gains "es". Examples: "Category" gives "categories", "Categories" gives
        ''' "category", "Classes" gives "class", and "Status" gives "statuses".
        ''' </summary>
        Friend Shared Function Pluralize(ByVal tableName As String) As String
            'Cleanup trailig spaces from Multi Table input
            Dim replacedTableName As String = tableName.Trim
            tableName = replacedTableName

            If BaseClasses.Utils.StringUtils.InvariantLCase(tableName).EndsWith("ies") Then
                replacedTableName = BaseClasses.Utils.StringUtils.InvariantLCase(tableName.Substring(0, tableName.Length - 3)) & "y"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(tableName).EndsWith("y") Then
                replacedTableName = BaseClasses.Utils.StringUtils.InvariantLCase(tableName.Substring(0, tableName.Length - 1)) & "ies"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(tableName).EndsWith("ss") Then
                replacedTableName = BaseClasses.Utils.StringUtils.InvariantLCase(tableName) & "es"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(tableName).EndsWith("sses") Then
                replacedTableName = BaseClasses.Utils.StringUtils.InvariantLCase(tableName.Substring(0, tableName.Length - 2))
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(tableName).EndsWith("s") Then
                If BaseClasses.Utils.StringUtils.InvariantLCase(tableName).LastIndexOf("a") = tableName.Length - 1 OrElse _
                   BaseClasses.Utils.StringUtils.InvariantLCase(tableName).LastIndexOf("e") = tableName.Length - 2 OrElse _
                   BaseClasses.Utils.StringUtils.InvariantLCase(tableName).LastIndexOf("i") = tableName.Length - 2 OrElse _
                   BaseClasses.Utils.StringUtils.InvariantLCase(tableName).LastIndexOf("o") = tableName.Length - 2 OrElse _
                   BaseClasses.Utils.StringUtils.InvariantLCase(tableName).LastIndexOf("u") = tableName.Length - 2 Then
                    replacedTableName = BaseClasses.Utils.StringUtils.InvariantLCase(tableName) & "es"
                Else
                    ' The two plain "s" fallbacks append to the trimmed name with its case kept,
                    ' while the other branches lowercase the result. For example, "Order" gives
                    ' "Orders", and an empty or all-space name gives "s".
                    replacedTableName = replacedTableName & "s"
                End If
            Else
                replacedTableName = replacedTableName & "s"
            End If
            Return replacedTableName
        End Function

        ''' <summary>
        ''' Changes keyNameCandidates in place and returns that same list. The display name is
        ''' lowercased and split on single spaces. A word is skipped if it equals a key suffix, or
        ''' if the word itself, or the word plus nameSubString, is already listed. For example,
        ''' "category" with "id" adds "categoryid", "category id", "categoriesid" and "categories
        ''' id"; with an empty nameSubString it adds "category" and "categories".
        ''' </summary>
        Friend Shared Function AddNameVariants(ByVal tableName As String, ByVal nameSubString As String, ByRef keyNameCandidates As ArrayList) As ArrayList
            ' Adapter wraps the shared array without copying it, so Contains can be called on it.
            Dim defaultPKTokensValues As ArrayList = ArrayList.Adapter(_keySuffixes)
            Dim tableNameCandidate As String = BaseClasses.Utils.StringUtils.InvariantLCase(DesignerUtilities.FormatDisplayName(tableName))
            Dim tokens() As String = tableNameCandidate.Split(" "c)
            Dim token As String
            For Each token In tokens
                If (Not defaultPKTokensValues.Contains(BaseClasses.Utils.StringUtils.InvariantLCase(token))) Then
                    If (Not keyNameCandidates.Contains(BaseClasses.Utils.StringUtils.InvariantLCase(token) & nameSubString)) Then
                        If (Not keyNameCandidates.Contains(token)) Then
                            Dim singular As String = Pluralize(BaseClasses.Utils.StringUtils.InvariantLCase(token))
                            If nameSubString = "" Then
                                keyNameCandidates.Add(BaseClasses.Utils.StringUtils.InvariantLCase(token))
                                keyNameCandidates.Add(singular)
                            Else
                                keyNameCandidates.Add(BaseClasses.Utils.StringUtils.InvariantLCase(token) & nameSubString)
                                keyNameCandidates.Add(BaseClasses.Utils.StringUtils.InvariantLCase(token) & " " & nameSubString)
                                keyNameCandidates.Add(singular & nameSubString)
                                keyNameCandidates.Add(singular & " " & nameSubString)
                            End If
                        End If
                    End If
                End If
            Next
            Return keyNameCandidates
        End Function

        ''' <summary>
        ''' Scans the array in order and returns the first column whose Name equals name. Returns
        ''' Nothing when none matches or the array is empty.
        ''' </summary>
        Friend Shared Function FindColumn(ByVal columns() As SchemaHelpers.ColumnInfo, ByVal name As String) As SchemaHelpers.ColumnInfo
            Dim column As SchemaHelpers.ColumnInfo
            For Each column In columns
                If column.Name = name Then
                    Return column
                End If
            Next
            Return Nothing
        End Function

        Friend Shared Function ColumnExists(ByVal columns() As SchemaHelpers.ColumnInfo, ByVal name As String) As Boolean
            Dim column As SchemaHelpers.ColumnInfo
            column = FindColumn(columns, name)
            If (IsNothing(column)) Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Returns True only when a matching column is found and its IsIncluded is False. A missing
        ''' name or an included column both give False, and only the first column with the name is
        ''' checked.
        ''' </summary>
        Private Function IsKeyColumn(ByVal columns() As SchemaHelpers.ColumnInfo, ByVal name As String) As Boolean
            Dim column As SchemaHelpers.ColumnInfo
            For Each column In columns
                If column.Name = name Then
                    If (column.IsIncluded) Then
                        Return False
                    End If
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Looks only at the given level, not at child nodes. With two or more checked nodes, each
        ''' gets the composite suffix once. With exactly one, the suffix is stripped from it. With
        ''' none, nothing changes, and unchecked nodes are never edited.
        ''' </summary>
        Private Sub UpdateTreeNodes(ByVal nodes As TreeNodeCollection)
            Dim checkedNodes As ArrayList = New ArrayList
            For Each node As TreeNode In nodes
                If (node.Checked) Then
                    checkedNodes.Add(node)
                End If
            Next

            If (checkedNodes.Count > 1) Then
                For Each node As TreeNode In checkedNodes
                    If (Not node.Text.Contains(CompositeKeySuffix)) Then
                        node.Text = node.Text & " " & CompositeKeySuffix
                    End If
                Next
            ElseIf (checkedNodes.Count = 1) Then
                Dim node1 As TreeNode = DirectCast(checkedNodes(0), TreeNode)
                node1.Text = node1.Text.Replace(" " & CompositeKeySuffix, "")
            End If
        End Sub

        ''' <summary>
        ''' Scans one level and compares without regard to case, after removing the composite suffix
        ''' from the node text. For example, "Orders (Composite Keys)" matches "orders". Returns
        ''' Nothing if no node matches.
        ''' </summary>
        Friend Shared Function FindNodeByText(ByRef nodes As TreeNodeCollection, ByVal name As String) As TreeNode
            For Each node As TreeNode In nodes
                If (BaseClasses.Utils.StringUtils.InvariantUCase(node.Text.Replace(" " & CompositeKeySuffix, "")) = BaseClasses.Utils.StringUtils.InvariantUCase(name)) Then
                    Return node
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' existingNames must hold only ColumnInfo items, or ToArray throws InvalidCastException.
        ''' Tries foreignKeyName_1, then _2 and so on, and returns the first one not already used as
        ''' a column name. With CustomerId_1 and CustomerId_2 taken, it returns CustomerId_3.
        ''' </summary>
        Friend Shared Function GenerateUniqueName(ByVal existingNames As ArrayList, ByVal foreignKeyName As String) As String
            Dim newName As String = ""
            Dim columns() As SchemaHelpers.ColumnInfo
            columns = DirectCast(existingNames.ToArray(GetType(SchemaHelpers.ColumnInfo)), SchemaHelpers.ColumnInfo())
            Dim flag As Boolean = False
            Dim i As Integer
            For i = 1 To 99999
                newName = foreignKeyName & "_" & i.ToString
                flag = ColumnExists(columns, newName)
                If flag = False Then
                    Return newName
                End If
            Next
            Return newName
        End Function

        Private Sub RemoveNodeSasfely(ByVal nodes As TreeNodeCollection, ByVal nodeToRemove As TreeNode)
            nodes.Remove(nodeToRemove)
        End Sub

        Private Sub ResetTopNodeSafely(ByVal treeview As TreeView)
            ' The tree needs at least one node, because Nodes(0) throws
            ' ArgumentOutOfRangeException on an empty tree.
            treeview.TopNode = treeview.Nodes(0)
        End Sub

        ''' <summary>
        ''' These signatures match RemoveNodeSasfely and ResetTopNodeSafely, so those methods can be
        ''' bound to these delegate types.
        ''' </summary>
        Private Delegate Sub RemoveNodeHandler(ByVal nodes As TreeNodeCollection, ByVal nodeToRemove As TreeNode)

        Private Delegate Sub ScrollToTopHandler(ByVal treeview As TreeView)

        Private Structure NativeLayout
            Friend Left As Integer
            Friend WindowHandle As IntPtr
            Friend Top As Integer
            Friend Right As Integer
            Friend Bottom As Integer
            Friend Flags As Integer
            Friend Style As Integer
            Friend ExStyle As Integer
            Friend Width As Integer
            Friend Height As Integer
        End Structure

        Private Structure NativePoint
            Friend X2 As Integer
            Friend Y As Integer
        End Structure

        Private Structure NativeWrapper
            Private _point As NativePoint
            Friend Count As Integer
            Friend Pointer As IntPtr
        End Structure

#Region "Windows Form Designer generated code "
        Friend WithEvents mainSplitter As SplitContainer
        Friend WithEvents primaryKeyLabel As Label
        Friend WithEvents foreignKeyLabel As Label
        Friend WithEvents addPrimaryKeyButton As Button
        Friend WithEvents addForeignKeyButton As Button
        Friend WithEvents primaryKeyTree As System.Windows.Forms.TreeView
        Friend WithEvents foreignKeyTree As System.Windows.Forms.TreeView
#End Region
        Friend WithEvents firstTextBox As System.Windows.Forms.TextBox
        Friend WithEvents secondTextBox As System.Windows.Forms.TextBox



        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.mainSplitter = New SplitContainer()
            Me.primaryKeyLabel = New Label()
            Me.foreignKeyLabel = New Label()
            Me.addPrimaryKeyButton = New Button()
            Me.addForeignKeyButton = New Button()
            Me.primaryKeyTree = New System.Windows.Forms.TreeView()
            Me.foreignKeyTree = New System.Windows.Forms.TreeView()
            Me.firstTextBox = New System.Windows.Forms.TextBox()
            Me.secondTextBox = New System.Windows.Forms.TextBox()
            Me.SuspendLayout()
            '
            'mainSplitter
            '
            Me.mainSplitter.Name = "mainSplitter"
            Me.mainSplitter.Location = New System.Drawing.Point(8, 8)
            Me.mainSplitter.Size = New System.Drawing.Size(320, 96)
            Me.mainSplitter.TabIndex = 0
            Me.Controls.Add(Me.mainSplitter)
            '
            'primaryKeyLabel
            '
            Me.primaryKeyLabel.Name = "primaryKeyLabel"
            Me.primaryKeyLabel.Location = New System.Drawing.Point(8, 110)
            Me.primaryKeyLabel.Size = New System.Drawing.Size(320, 20)
            Me.primaryKeyLabel.TabIndex = 1
            Me.primaryKeyLabel.Text = "Primary Key"
            Me.Controls.Add(Me.primaryKeyLabel)
            '
            'foreignKeyLabel
            '
            Me.foreignKeyLabel.Name = "foreignKeyLabel"
            Me.foreignKeyLabel.Location = New System.Drawing.Point(8, 136)
            Me.foreignKeyLabel.Size = New System.Drawing.Size(320, 20)
            Me.foreignKeyLabel.TabIndex = 2
            Me.foreignKeyLabel.Text = "Foreign Key"
            Me.Controls.Add(Me.foreignKeyLabel)
            '
            'addPrimaryKeyButton
            '
            Me.addPrimaryKeyButton.Name = "addPrimaryKeyButton"
            Me.addPrimaryKeyButton.Location = New System.Drawing.Point(8, 162)
            Me.addPrimaryKeyButton.Size = New System.Drawing.Size(90, 24)
            Me.addPrimaryKeyButton.TabIndex = 3
            Me.addPrimaryKeyButton.Text = "Add Primary Key"
            Me.Controls.Add(Me.addPrimaryKeyButton)
            '
            'addForeignKeyButton
            '
            Me.addForeignKeyButton.Name = "addForeignKeyButton"
            Me.addForeignKeyButton.Location = New System.Drawing.Point(8, 192)
            Me.addForeignKeyButton.Size = New System.Drawing.Size(90, 24)
            Me.addForeignKeyButton.TabIndex = 4
            Me.addForeignKeyButton.Text = "Add Foreign Key"
            Me.Controls.Add(Me.addForeignKeyButton)
            '
            'primaryKeyTree
            '
            Me.primaryKeyTree.Name = "primaryKeyTree"
            Me.primaryKeyTree.Location = New System.Drawing.Point(8, 222)
            Me.primaryKeyTree.Size = New System.Drawing.Size(320, 96)
            Me.primaryKeyTree.TabIndex = 5
            Me.Controls.Add(Me.primaryKeyTree)
            '
            'foreignKeyTree
            '
            Me.foreignKeyTree.Name = "foreignKeyTree"
            Me.foreignKeyTree.Location = New System.Drawing.Point(8, 324)
            Me.foreignKeyTree.Size = New System.Drawing.Size(320, 96)
            Me.foreignKeyTree.TabIndex = 6
            Me.Controls.Add(Me.foreignKeyTree)
            '
            'firstTextBox
            '
            Me.firstTextBox.Name = "firstTextBox"
            Me.firstTextBox.Location = New System.Drawing.Point(8, 426)
            Me.firstTextBox.Size = New System.Drawing.Size(320, 20)
            Me.firstTextBox.TabIndex = 7
            Me.Controls.Add(Me.firstTextBox)
            '
            'secondTextBox
            '
            Me.secondTextBox.Name = "secondTextBox"
            Me.secondTextBox.Location = New System.Drawing.Point(8, 452)
            Me.secondTextBox.Size = New System.Drawing.Size(320, 20)
            Me.secondTextBox.TabIndex = 8
            Me.Controls.Add(Me.secondTextBox)
            '
            'KeyMappingPage
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 486)
            Me.Name = "KeyMappingPage"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
