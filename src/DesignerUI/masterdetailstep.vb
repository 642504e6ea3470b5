' Builds and manages a wizard step that lists the foreign keys referencing the chosen master table
' as detail-table rows, each with an include checkbox and up and down arrows. InitializeUI
' rebuilds the panel on construction and on every OnShowStep, and InitializePanel fills _rowList
' with rows already included in the record first, in the record's order, then the remaining keys
' alphabetically. _rowList survives between showings, so existing rows are found again by
' FKRowExists rather than recreated. Each row stores its own position in ChildTableRowIndex and
' calls back into MoveRowUp and MoveRowDown with it. UpdateMasterDetail and
' GetSelectedChildTableNames read the final ticked rows in list order.
Option Strict Off
Option Explicit On

Imports System.Collections
Imports System.Data.SqlClient

Imports GalvaVik.Designer
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports GalvaVik.DesignerUI.PageBuilder
Imports GalvaVik.DesignerUI.Shared
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.DesignerUI.SubSteps
Imports GalvaVik.Designer.SchemaManagement


Namespace DesignerUI

Partial Public Class MasterDetailStep
    Inherits PageBuilderBaseWizardStep

    Private _downButtonX As Integer = 10
	Private _currentX As Integer
    Private _currentY As Integer
    Private _buttonOffset As Integer = 0
	Private _buttonHeight As Integer = 23
	Private _buttonWidth As Integer = 24
	Private _checkboxVOffset As Integer = 3
	Private Const CBX_PREFIX As String = "cbx"
    Private _rowX As Integer = 10
    Private rowCount As Integer = 0
    Private Const ITEM_HEIGHT As Integer = 15
	Private Const CHECKBOX_WIDTH As Integer = 25
	Private Const Y_OFFSET = 25
	Private Const DOWNBUTTON_PREFIX As String = "btnMoveDown"
	Private Const UPBUTTON_PREFIX As String = "btnMoveUp"
	Private Const LABEL_PREFIX As String = "Label"
    ''' <summary>
    ''' Ordered rows; each row's ChildTableRowIndex must equal its position here, because the arrow
    ''' buttons pass that index back to MoveRowUp and MoveRowDown.
    ''' </summary>
    Private _rowList As ArrayList

    ''' <summary>
    ''' Shown in place of the rows when no foreign keys qualify for display.
    ''' </summary>
    Private lblNoChildTables As Label

#Region " Class implementation "

    Public Sub New()
        MyBase.New()

		'This call is required by the Windows Form Designer.
        InitializeComponent()

		'Add any initialization after the InitializeComponent() call
        _rowList = New ArrayList()
        lblNoChildTables = New Label
        lblNoChildTables.Text = "No detail tables exist."
        lblNoChildTables.AutoSize = True
        ' The label belongs to the step's own Controls, not to pnlFieldRows, so it sits 25 and 10
        ' pixels inside the panel's corner and survives pnlFieldRows.Controls.Clear.
        lblNoChildTables.Location = New Point(pnlFieldRows.Location.X + 25, pnlFieldRows.Location.Y + 10)
        Controls.Add(lblNoChildTables)
        lblNoChildTables.Visible = False
		InitializeUI()
    End Sub

#End Region

    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        MyBase.OnShowStep(e)
        ' Rebuilds on every showing so rows reflect changes made in earlier steps, such as a
        ' different master table or RemoveChildTables.
        InitializeUI()
    End Sub

	''' <summary>
	''' Any exception is reported in a message box instead of propagating, and the wait cursor is
	''' always restored in Finally.
	''' </summary>
	Public Sub InitializeUI()
		Try
			CurrentWizard.Cursor = Cursors.WaitCursor

			Me.SuspendLayout()

			InitializePanel()

			CurrentWizard.FinishEnabled = True

			Me.ResumeLayout(True)
		Catch ex As Exception
			DesignerUtilities2.ShowMessage(Me, "Record Panel Wizard", ex.Message)
		Finally
			CurrentWizard.Cursor = Cursors.Default
		End Try
	End Sub

    Private Sub InitializePanel()
        pnlFieldRows.Controls.Clear()
        ' rowCount becomes the index given to the next new row, so indexes stay equal to list
        ' positions as rows are appended.
        rowCount = _rowList.Count

        ' With no table definition the step only works for exactly one database table; otherwise
        ' it leaves the panel cleared and returns.
        If CurrentWizardDialog.TableDefinition Is Nothing Then
            If CurrentWizardDialog.DBTables.Count <> 1 Then
                Exit Sub
            End If
        End If

        Dim cti As ChildTableInfo
        Dim tableName As String = ""
        If CurrentWizardDialog.TableDefinition IsNot Nothing Then
            tableName = CurrentWizardDialog.TableDefinition.TableName
        Else
            Dim tbl As DatabaseTable
            ' DBTables holds exactly one table here, so the loop yields its name.
            For Each tbl In CurrentWizardDialog.DBTables.Values
                tableName = tbl.TableName
            Next
        End If
        Dim fk As Designer.SchemaManagement.ForeignKey = Nothing

        ' Every key in fkAL references tableName; each becomes at most one row.
        Dim fkAL As Designer.SchemaManagement.ForeignKey() = CurrentWizardDialog.SchemaManager.GetTableAllForeignKeyReferences(tableName, CurrentWizardDialog.CurrentDBConnection)
        Dim i As Integer
        ' Walks the record's child tables by index until GetChildTable returns Nothing, so the
        ' included rows come first in the record's own order.
        For i = 0 To 9999
            cti = CurrentWizardDialog.record.GetChildTable(i)
            If IsNothing(cti) Then Exit For
            For Each fk In fkAL
                If fk.Name = cti.ForeignKeyName Then
                    Dim row As ChildTableRow = FKRowExists(fk.Name)
                    If IsNothing(row) Then
                        ' Continue For skips to the next foreign key, so a child table that was
                        ' never shown gets no row in this pass.
                        If Not cti.WasOriginallyShown Then Continue For
                        AddRowToList(fk, rowCount)
                        Exit For
                    Else
                        ' An existing row is refreshed only while it is still ticked; unticked
                        ' ones are handled by the alphabetical pass below.
                        If row.IncludeChecked Then
                            AddRowToList(fk, rowCount)
                            Exit For
                        End If
                    End If
                End If
            Next
        Next

        'alphabetize:
        Dim m As New SortedList(10)
        ' Collects every key not already placed above: keys with no row whose child table was
        ' originally shown, and ticked rows, are left out.
        For Each fk In fkAL
            Dim show As Boolean = True
            Dim alreadyIncluded As Boolean = False
            Dim checkCTI As ChildTableInfo = CurrentWizardDialog.record.GetChildTable(fk.Name)
            Dim checkRow As ChildTableRow = FKRowExists(fk.Name)
            If IsNothing(checkRow) Then
                If Not IsNothing(checkCTI) AndAlso checkCTI.WasOriginallyShown Then
                    show = False
                End If
            Else
                alreadyIncluded = checkRow.IncludeChecked
                If checkRow.IncludeChecked Then
                    show = False
                End If
            End If
            If show AndAlso Not IsNothing(Not fk.ChildTableName = "") Then
                ' The key is child table name followed by key name, e.g. "ItemsFK_A" sorts before
                ' "OrdersFK_B"; a repeated key would make SortedList.Add throw, which InitializeUI
                ' reports.
                m.Add(fk.ChildTableName & fk.Name, fk)
            End If
        Next
        Dim sortedFks As IList = m.GetValueList
        For Each fk In sortedFks
            AddRowToList(fk, rowCount)
            ' Rows in this group start unticked, even if AddRowToList just ticked them from the
            ' record.
            Dim row As ChildTableRow = FKRowExists(fk.Name)
            If Not IsNothing(row) Then
                row.IncludeChecked = False
            End If
        Next

        ' Only a non-empty list is laid out; otherwise the notice label is raised above the panel
        ' so it is visible.
        If _rowList.Count > 0 Then
            PopulatePanel()
            lblNoChildTables.Visible = False
        Else
            lblNoChildTables.Visible = True
            lblNoChildTables.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Unticks every row, including the locked ones.
    ''' </summary>
    Public Sub ClearCheckBoxes()
        Dim i As Integer
        For i = 0 To _rowList.Count - 1
            Dim row As ChildTableRow = _rowList(i)
            row.IncludeChecked = False
        Next i
    End Sub

    Private Sub AddRowToList(ByVal fkDef As Designer.SchemaManagement.ForeignKey, ByVal pos As Integer)
        Dim btnDownButton As New Button()
        Dim btnUpButton As New Button()
        Dim includeCheckbox As New CheckBox()
        Dim lbl As Label = New Label()

        ' A row found by name is reused, so calling this on every showing never duplicates a key
        ' in _rowList.
        Dim row As ChildTableRow = FKRowExists(fkDef.Name)
        If row Is Nothing Then
            ' The index is rowCount, which equals the list count at this point, keeping index and
            ' position in step.
            Dim newRow As New ChildTableRow(fkDef.ChildTableName, fkDef, rowCount, Me)
            ' Provisional location; PopulatePanel sets the final position.
            newRow.Location = New Point(_rowX, _currentY)
            _rowList.Add(newRow)
            rowCount += 1
            ' When child tables are being removed, every row is unticked and the whole panel is
            ' disabled, but IsDisabled stays False.
            If PageBuilderWizardDialog.Instance.RemoveChildTables Then
                newRow.IncludeChecked = False
                newRow.Enabled = False
            Else
                ' Applies the record's child tables to the new row, so a previously included
                ' row ends up ticked and locked.
                Dim i As Long = 0
                While True
                    Dim cti As ChildTableInfo = CurrentWizardDialog.record.GetChildTable(i)
                    If cti Is Nothing Then
                        Exit While
                    End If
                    ' The comparison is case-sensitive. No earlier row has this key, as
                    ' FKRowExists found none, so the new row is the one ticked and locked.
                    If cti.ForeignKeyName = newRow.FKName Then
                        newRow.IncludeChecked = True
                        newRow.Disable()
                    End If
                    i += 1
                End While
            End If
        Else
            ' Unlike a new row, an existing row that matches (ignoring case) is ticked and
            ' re-enabled rather than locked with Disable.
            If PageBuilderWizardDialog.Instance.RemoveChildTables Then
                row.IncludeChecked = False
                row.Enabled = False
            Else
                Dim i As Long = 0
                While True
                    Dim cti As ChildTableInfo = CurrentWizardDialog.record.GetChildTable(i)
                    If cti Is Nothing Then
                        Exit While
                    End If
                    If StringUtils.InvariantLCase(cti.ForeignKeyName) = StringUtils.InvariantLCase(row.ForeignKey.Name) Then
                        row.IncludeChecked = True
                        row.Enabled = True
                    End If
                    i += 1
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear, case-sensitive search by key name; returns Nothing when no row has that key.
    ''' </summary>
    Private Function FKRowExists(ByVal fkName As String) As ChildTableRow
        Dim i As Integer
        For i = 0 To _rowList.Count - 1
            Dim row As ChildTableRow = _rowList(i)
            If row.FKName = fkName Then
                Return row
            End If
        Next i
        Return Nothing
    End Function

    ''' <summary>
    ''' Lays rows out from y = 10 in steps of 25: locked rows first, then the rest, each group in
    ''' list order; with two locked rows and one other, they land at 10, 35 and 60.
    ''' </summary>
    Private Sub PopulatePanel()
        _currentY = 10

        Dim i As Integer
        Dim row As ChildTableRow
        For i = 0 To _rowList.Count - 1
            row = _rowList(i)
            If row.IsDisabled Then
                row.Location = New Point(_rowX, _currentY)
                pnlFieldRows.Controls.Add(row)
                _currentY += Y_OFFSET
            End If
        Next i
        For i = 0 To _rowList.Count - 1
            row = _rowList(i)
            If Not row.IsDisabled Then
                row.Location = New Point(_rowX, _currentY)
                pnlFieldRows.Controls.Add(row)
                _currentY += Y_OFFSET
            End If
        Next

    End Sub

    ''' <summary>
    ''' Swaps the clicked row with the one above, unless that one is locked.
    ''' </summary>
    Public Sub MoveRowUp(ByVal clickedRow As Integer)
        'You cannot move the top row up.
        If clickedRow = 0 Then
            Exit Sub
        End If

		'previousRow will be one row above currentRow
        Dim previousRow As ChildTableRow
        Dim currentRow As ChildTableRow
        Dim rowAboveCurrent As Integer
        rowAboveCurrent = clickedRow - 1
        currentRow = _rowList(clickedRow)
        previousRow = _rowList(rowAboveCurrent)
        ' Keeps locked rows above movable ones.
        If previousRow.IsDisabled Then
            MessageBox.Show(Me, "Newly-included detail tables cannot be moved above previously-included detail tables.", "Cannot Reposition Detail Table")
            Exit Sub
        End If

        ' Both rows are removed before inserting, so the two Insert calls use the original
        ' positions; for clickedRow = 2 the current row goes to 1 and the previous to 2.
        _rowList.Remove(currentRow)
        _rowList.Remove(previousRow)
        ' Indexes are swapped to match the new positions, so the next arrow click refers to the
        ' right slot.
        previousRow.ChildTableRowIndex = clickedRow
        currentRow.ChildTableRowIndex = rowAboveCurrent
        _rowList.Insert(rowAboveCurrent, currentRow)
        _rowList.Insert(clickedRow, previousRow)

        PopulatePanel()
    End Sub

	''' <summary>
	''' Mirror of MoveRowUp, swapping the clicked row with the one below by the same
	''' remove-then-insert steps.
	''' </summary>
	Public Sub MoveRowDown(ByVal clickedRow As Integer)
		'You cannot move the bottom row down.
		If clickedRow = _rowList.Count - 1 Then
			Exit Sub
		End If

		'nextRow will be one row below currentRow
		Dim nextRow As ChildTableRow
		Dim currentRow As ChildTableRow
		Dim rowBelowCurrent As Integer
        rowBelowCurrent = clickedRow + 1
		currentRow = _rowList(clickedRow)
		nextRow = _rowList(rowBelowCurrent)

		_rowList.Remove(currentRow)
		_rowList.Remove(nextRow)
		nextRow.ChildTableRowIndex = clickedRow
		currentRow.ChildTableRowIndex = rowBelowCurrent
		_rowList.Insert(clickedRow, nextRow)
		_rowList.Insert(rowBelowCurrent, currentRow)

		PopulatePanel()
	End Sub

    ''' <summary>
    ''' Drops every row whose key's parent table equals tableName and renumbers the survivors from 0
    ''' so index and position still match.
    ''' </summary>
    Public Sub RemoveTableFromChildTableRowList(ByVal tableName As String)
        Dim newList As New ArrayList()
        Dim index As Integer = 0
        For i As Integer = 0 To _rowList.Count - 1
            Dim row As ChildTableRow = _rowList(i)
            If row.ForeignKey.ParentTable <> tableName Then
                row.ChildTableRowIndex = index
                newList.Insert(index, row)
                index += 1
            End If
        Next
        _rowList = newList
    End Sub

    ''' <summary>
    ''' Child tables are created in _rowList order, which is the order set with the arrows; those
    ''' of rows not ticked are no longer shown.
    ''' </summary>
    Public Sub UpdateMasterDetail()
        Dim i As Integer
        For i = 0 To _rowList.Count - 1
            Dim row As ChildTableRow = _rowList(i)
            If row.IncludeChecked Then
                ' Calls CreateChildTable for each ticked row in list order, so the arrow order
                ' becomes the creation order.
                PageBuilderWizardDialog.Instance.record.CreateChildTable(row.FKName, row.TableName)
            ElseIf Not IsNothing(PageBuilderWizardDialog.Instance.record.GetChildTable(row.FKName)) Then
                ' A detail table taken off is no longer shown, so its panel is deleted.
                PageBuilderWizardDialog.Instance.record.GetChildTable(row.FKName).UpdateShown(False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns child table names in list order; a table reached by two ticked keys appears twice.
    ''' </summary>
    Public Function GetSelectedChildTableNames() As ArrayList
        Dim selectedChildTables As New ArrayList()
        For i As Integer = 0 To _rowList.Count - 1
            Dim row As ChildTableRow = _rowList(i)
            If row.IncludeChecked Then
                selectedChildTables.Add(row.TableName)
            End If
        Next

        Return selectedChildTables
    End Function

	''' <summary>
	''' One panel row: down and up buttons, an include checkbox and a label naming the child table
	''' and its key columns.
	''' </summary>
	Private Class ChildTableRow
		Inherits System.Windows.Forms.Panel

		Public Property TableName() As String
            Get
                Return _tableName
            End Get
            Set(ByVal value As String)
                _tableName = value
            End Set
        End Property

		Private WithEvents _lbl As Label
		Private WithEvents _btnDownButton As Button
		Private WithEvents _btnUpButton As Button
		Public Property ChildTableRowIndex() As Integer
            Get
                Return _childTableRowIndex
            End Get
            Set(ByVal value As Integer)
                _childTableRowIndex = value
            End Set
        End Property
        Private _tableName As String
        Private _masterDetailStep As MasterDetailStep
        Private _childTableRowIndex As Integer
        Private _foreignKey As Designer.SchemaManagement.ForeignKey
        Private WithEvents _includeCheckbox As CheckBox
        Public Property IncludeChecked() As Boolean
            Get
                ' The checkbox is the only store of the ticked state; IncludeChecked just reads
                ' and writes it.
                Return _includeCheckbox.Checked
            End Get
            Set(ByVal value As Boolean)
                _includeCheckbox.Checked = value
            End Set
        End Property
        Public ReadOnly Property ForeignKey() As Designer.SchemaManagement.ForeignKey
            Get
                Return _foreignKey
            End Get
        End Property
        Public ReadOnly Property FKName() As String
            Get
                Return _foreignKey.Name
            End Get
        End Property
        ''' <summary>
        ''' Set only by Disable; PopulatePanel and MoveRowUp use it to keep previously included rows
        ''' on top.
        ''' </summary>
        Private _isDisabled As Boolean
        Public ReadOnly Property IsDisabled() As Boolean
            Get
                Return _isDisabled
            End Get
        End Property

		Private Const ROW_WIDTH As Integer = 437
		Public Const ROW_HEIGHT As Integer = 30
		Private Const ITEM_HEIGHT As Integer = 45

		Private Const INCLUDED_CHECKBOX_NAME As String = "Included"

		Private Const CHECKBOX_WIDTH As Integer = 25
		Private Const CHECKBOX_HEIGHT As Integer = 20
		Private Const CHECKBOX_X As Integer = 72
		Private Const CHECKBOX_Y As Integer = 7

		Private Const DOWNBUTTON_X As Integer = 5
		Private Const UPBUTTON_X As Integer = 29
		Private Const BUTTON_Y As Integer = 5
		Private Const BUTTON_HEIGHT As Integer = 23
		Private Const BUTTON_WIDTH As Integer = 24
		Private Const BUTTON_OFFSET As Integer = 0

		Private Const LABEL_X = 129
		Private Const LABEL_Y = 10

		''' <summary>
		''' i becomes ChildTableRowIndex, the position the arrow clicks report back; mdStep is kept
		''' so those clicks can reach the owning step.
		''' </summary>
		Public Sub New(ByVal childTableName As String, ByVal fk As Designer.SchemaManagement.ForeignKey, ByVal i As Integer, ByRef mdStep As MasterDetailStep)
			Me.TableName = childTableName
			Me.ChildTableRowIndex = i
            _foreignKey = fk
            _masterDetailStep = mdStep

            Me.Width = ROW_WIDTH
            Me.Height = ROW_HEIGHT
			Anchor = (AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top)

			'down button
			_btnDownButton = New Button()
			_btnDownButton.Name = DOWNBUTTON_PREFIX
			'Don't want any text, just the image.
			_btnDownButton.Text = ""
			_btnDownButton.Image = MainForm.LoadImageResource("move_down.png")
			_btnDownButton.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
			_btnDownButton.Size = New Size(BUTTON_WIDTH, BUTTON_HEIGHT)
			_btnDownButton.Location = New Point(DOWNBUTTON_X, BUTTON_Y)
			Me.Controls.Add(_btnDownButton)

			'up button
			_btnUpButton = New Button()
			_btnUpButton.Name = UPBUTTON_PREFIX
			_btnUpButton.Image = MainForm.LoadImageResource("move_up.png")
			_btnUpButton.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
			_btnUpButton.Size = New Size(BUTTON_WIDTH, BUTTON_HEIGHT)
			_btnUpButton.Location = New Point(UPBUTTON_X, BUTTON_Y)
			Me.Controls.Add(_btnUpButton)

			'checkbox
			_includeCheckbox = New CheckBox()
			_includeCheckbox.Name = INCLUDED_CHECKBOX_NAME
			_includeCheckbox.Height = CHECKBOX_HEIGHT
			_includeCheckbox.Width = CHECKBOX_WIDTH
			_includeCheckbox.Location = New Point(CHECKBOX_X, CHECKBOX_Y)
			Me.Controls.Add(_includeCheckbox)

			'label
			_lbl = New Label()
			' Shows the child table and its key columns, e.g. "Orders (CustomerID, StoreID) ".
			_lbl.Text = fk.ChildTableName & " (" & FormatColumnNames(fk) & ") "
			_lbl.Name = "label1"
			_lbl.Location = New Point(LABEL_X, LABEL_Y)
			_lbl.Height = ITEM_HEIGHT
			_lbl.AutoSize = True
			_lbl.TextAlign = System.Drawing.ContentAlignment.BottomLeft
			Me.Controls.Add(_lbl)
        End Sub

		''' <summary>
		''' Joins the key's column names with ", ", adding the separator only once s is non-empty.
		''' </summary>
		Private Function FormatColumnNames(ByVal fk As Designer.SchemaManagement.ForeignKey) As String
			Dim cfkc As ForeignKeyColumn
			Dim s As String = ""
			For Each cfkc In fk.Columns
				s = s & IIf(s = "", "", ", ") & cfkc.Name
			Next

			Return s
		End Function

		Private Sub _btnDownButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _btnDownButton.Click
            ' Passes the stored index, so that index must match the row's place in _rowList.
            _masterDetailStep.MoveRowDown(_childTableRowIndex)
        End Sub

        ''' <summary>
        ''' Clicking the table name toggles the checkbox as a convenience.
        ''' </summary>
        Private Sub _lbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _lbl.Click
            _includeCheckbox.Checked = Not _includeCheckbox.Checked
        End Sub

        Private Sub _btnUpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _btnUpButton.Click
            _masterDetailStep.MoveRowUp(_childTableRowIndex)
        End Sub

        ''' <summary>
        ''' Locks the row in place by disabling both arrows; the checkbox stays enabled, so the row
        ''' can still be unticked.
        ''' </summary>
        Public Sub Disable()
            _btnDownButton.Enabled = False
            _btnUpButton.Enabled = False
            _isDisabled = True
        End Sub
    End Class

End Class

End Namespace
