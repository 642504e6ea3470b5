' A wizard step that shows one row per column definition from the wizard dialog, each with a
' page-total and a grand-total checkbox, and later turns the checked rows into totals on the
' wizard's record. The constructor and every OnShowStep call InitializeUI, which has
' PopulateFieldPanel dispose the old rows and AddRow build a TotalsRow for each column. Check
' states are kept in two hashtables keyed by "table.field", so a row rebuilt on a later visit
' takes its saved state instead of re-reading the dialog's totals lists. Row checkbox handlers
' write back into those tables, and UpdatePageTotals and UpdateGrandTotals read the live
' checkboxes to create totals.
Option Strict On
Option Explicit On 

Namespace DesignerUI
Partial Public Class TotalsStep
    Inherits GalvaVik.DesignerUI.PageBuilderBaseWizardStep

#Region " Vars "

    ''' <summary>
    ''' Used both as each row's left offset and, in TotalsRow, subtracted from the panel width to
    ''' size the row.
    ''' </summary>
    Dim _startingX As Integer = 10
    Dim _currentX As Integer
    Dim _currentY As Integer

    Dim rowCount As Integer = 0

    Private Const ITEM_HEIGHT As Integer = 15
    Private Const CHECKBOX_WIDTH As Integer = 25
    ''' <summary>
    ''' Equals TotalsRow.ROW_HEIGHT, so rows are stacked edge to edge.
    ''' </summary>
    Private Const Y_OFFSET As Integer = 25

    Private Const LABEL_PREFIX As String = "Label"
    Private Const PAGETOTAL_PREFIX As String = "PageTotal"
    Private Const GRANDTOTAL_PREFIX As String = "GrandTotal"
    Private Const TOTALSROW_PREFIX As String = "TotalsRow"

    ''' <summary>
    ''' Maps "TableName.FieldName" (as TotalsRow builds them) to a boxed Boolean. Only numeric
    ''' columns get entries, and entries outlive row rebuilds, so a choice survives leaving and
    ''' returning to the step.
    ''' </summary>
    Private _pageTotalsChecked As Hashtable
    Private _grandTotalsChecked As Hashtable

#End Region

#Region " Properties "
    ''' <summary>
    ''' Returns the live table, which rows update through their checkbox handlers; assigning a new
    ''' table means AddRow fills in missing keys on the next rebuild.
    ''' </summary>
    Public Property PageTotalsChecked() As Hashtable
        Get
            Return Me._pageTotalsChecked
        End Get
        Set(ByVal Value As Hashtable)
            Me._pageTotalsChecked = Value
        End Set
    End Property

    Public Property GrandTotalsChecked() As Hashtable
        Get
            Return Me._grandTotalsChecked
        End Get
        Set(ByVal Value As Hashtable)
            Me._grandTotalsChecked = Value
        End Set
    End Property


#End Region

#Region " Windows Form Designer generated code "

    Sub New()
        MyBase.New()

        'This call is required by the windows form designer.
        InitializeComponent()
        ' Must run before InitializeUI below, because AddRow reads and adds to both tables.
        _pageTotalsChecked = New Hashtable
        _grandTotalsChecked = New Hashtable
        'Add any initialization after the InitializeComponent() call.
        'initialize step
        InitializeUI()

    End Sub

#End Region

#Region "Class method overrides"

    ''' <summary>
    ''' Rows are rebuilt on every show so they follow the dialog's current column list.
    ''' </summary>
    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        MyBase.OnShowStep(e)

        ' initialize step
        InitializeUI()
    End Sub

    ''' <summary>
    ''' Layout is suspended while rows are replaced; any exception is shown as a message and leaves
    ''' Finish untouched, and the Finally block restores the cursor either way.
    ''' </summary>
    Public Sub InitializeUI()
        Try
            Me.CurrentWizard.Cursor = Cursors.WaitCursor

            Me.SuspendLayout()

            PopulateFieldPanel()

            ' enable the Finish button
            CurrentWizard.FinishEnabled = True
            Me.ResumeLayout(True)

        Catch ex As System.Exception
            GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me, "Application Wizard", ex.Message)
        Finally
            Me.CurrentWizard.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "Field Panel methods"
    Public Sub PopulateFieldPanel()


        ' Disposing a control removes it from its parent's Controls, so index 0 is always the next
        ' remaining row and the loop ends when the panel is empty.
        While pnlFieldRows.Controls.Count > 0
            pnlFieldRows.Controls(0).Dispose()
        End While
        'reset location
        _currentY = 10

        ' Rows are stacked from Y = 10 down by Y_OFFSET, so the third column's row sits at 10 + 2
        ' * 25 = 60.
        For Each colDef As GalvaVik.Designer.AliasColumnDefinition In PageBuilderWizardDialog.Instance.ColumnDefs
            AddRow(colDef)
        Next

    End Sub

    ''' <summary>
    ''' Adds one row for a column. Non-numeric columns get both checkboxes disabled, left unchecked
    ''' and kept out of the tables. For numeric columns a saved state wins; otherwise the initial
    ''' state comes from whether a matching total already exists in the dialog, and it is then
    ''' recorded.
    ''' </summary>
    Private Sub AddRow(ByVal colDef As GalvaVik.Designer.AliasColumnDefinition)

        Dim lbl As New System.Windows.Forms.Label()
        Dim row As New TotalsRow(colDef, Me)

        row.Name = TOTALSROW_PREFIX & CType(rowCount, String)
        row.Location = New System.Drawing.Point(_startingX, _currentY)
        pnlFieldRows.Controls.Add(row)

        If (Not GalvaVik.Designer.AppWizardUtils.isNumber(colDef.Type)) Then
            row.PageTotalEnabled = False
        Else
            ' Setting Checked fires the row's handler, which only updates existing keys; so on a
            ' first visit it does nothing, and the Add that follows cannot hit a duplicate key.
            If _pageTotalsChecked.ContainsKey(row.TableName + "." + row.FieldName) = True Then
                row.PageTotalChecked = CBool(_pageTotalsChecked(row.TableName + "." + row.FieldName))
            Else
                row.PageTotalChecked = Me.PageTotalObjectExists(colDef)
                Me._pageTotalsChecked.Add(row.TableName + "." + row.FieldName, row.PageTotalChecked)
            End If

        End If

        If (Not GalvaVik.Designer.AppWizardUtils.isNumber(colDef.Type)) Then
            row.GrandTotalEnabled = False
        Else
            If _grandTotalsChecked.ContainsKey(row.TableName + "." + row.FieldName) = True Then
                row.GrandTotalChecked = CBool(_grandTotalsChecked(row.TableName + "." + row.FieldName))
            Else
                row.GrandTotalChecked = Me.GrandTotalObjectExists(colDef)
                Me._grandTotalsChecked.Add(row.TableName + "." + row.FieldName, row.GrandTotalChecked)
            End If
        End If
        _currentY += Y_OFFSET
    End Sub

#End Region

#Region "Properties for the UI"
    ''' <summary>
    ''' Each row whose page-total box is checked gets a page total on the record; unchecked or
    ''' disabled rows are skipped, not removed. The cast to TotalsRow holds because
    ''' PopulateFieldPanel adds only TotalsRow controls to this panel.
    ''' </summary>
    Public Sub UpdatePageTotals()
        Dim count As Integer = 0
        For Each r As TotalsRow In Me.pnlFieldRows.Controls
            If (r.PageTotalChecked = True) Then
                ' With several tables or a named query, the total is keyed by query name plus
                ' "table.field"; otherwise table and field are passed separately.
                If (PageBuilderWizardDialog.Instance.MultipleTablesUsed() OrElse Not PageBuilderWizardDialog.Instance.QueryName = "") Then
                    DirectCast(PageBuilderWizardDialog.Instance.Record, PageBuilder.RecordInfo).CreatePageTotal(PageBuilderWizardDialog.Instance.QueryName, r.TableName + "." + r.FieldName)

                Else
                    DirectCast(PageBuilderWizardDialog.Instance.Record, PageBuilder.RecordInfo).CreatePageTotal(r.TableName, r.FieldName)
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors UpdatePageTotals for grand totals, with the same choice between query-based and
    ''' table-based arguments.
    ''' </summary>
    Public Sub UpdateGrandTotals()
        Dim count As Integer = 0
        For Each r As TotalsRow In Me.pnlFieldRows.Controls
            If (r.GrandTotalChecked = True) Then
                If (PageBuilderWizardDialog.Instance.MultipleTablesUsed() OrElse Not PageBuilderWizardDialog.Instance.QueryName = "") Then
                    DirectCast(PageBuilderWizardDialog.Instance.Record, PageBuilder.RecordInfo).CreateGrandTotal(PageBuilderWizardDialog.Instance.QueryName, r.TableName + "." + r.FieldName)

                Else
                    DirectCast(PageBuilderWizardDialog.Instance.Record, PageBuilder.RecordInfo).CreateGrandTotal(r.TableName, r.FieldName)
                End If
            End If
        Next
    End Sub
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Applies the select-all state only to enabled boxes, so non-numeric rows stay unchecked; each
    ''' change fires the row's handler, which keeps PageTotalsChecked in step.
    ''' </summary>
    Private Sub cbxPageTotalAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxPageTotalAll.CheckedChanged
        For Each r As TotalsRow In Me.pnlFieldRows.Controls
            If r.PageTotalEnabled Then
                r.PageTotalChecked = cbxPageTotalAll.Checked
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as the page-total select-all, for the grand-total boxes and GrandTotalsChecked.
    ''' </summary>
    Private Sub cbxGrandTotalAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxGrandTotalAll.CheckedChanged
        For Each r As TotalsRow In Me.pnlFieldRows.Controls
            If r.GrandTotalEnabled Then
                r.GrandTotalChecked = cbxGrandTotalAll.Checked
            End If
        Next
    End Sub

#End Region

#Region " Private methods "
    ''' <summary>
    ''' Case-insensitive search of the dialog's page totals for this column, using the alias as
    ''' table name when several tables are used and DisplayName as field name. A Nothing entry ends
    ''' the search with False. For example, a single table "Orders" with display name "Amount"
    ''' matches an entry "ORDERS"/"amount".
    ''' </summary>
    Private Function PageTotalObjectExists(ByVal colDef As GalvaVik.Designer.AliasColumnDefinition) As Boolean
        For Each t As TotalsObject In PageBuilderWizardDialog.Instance.PageTotalsList
            If t Is Nothing Then Return False
            Dim tablename As String = colDef.TableDef.TableName
            Dim fieldname As String = colDef.DisplayName
            If (PageBuilderWizardDialog.Instance.MultipleTablesUsed()) Then
                tablename = colDef.AliasName
            End If
            If (( _
                BaseClasses.Utils.StringUtils.InvariantLCase(t.TableName) = _
                BaseClasses.Utils.StringUtils.InvariantLCase(tablename) AndAlso _
                BaseClasses.Utils.StringUtils.InvariantLCase(t.FieldName) = _
                BaseClasses.Utils.StringUtils.InvariantLCase(fieldname))) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Same match as PageTotalObjectExists, run against the dialog's grand totals list.
    ''' </summary>
    Private Function GrandTotalObjectExists(ByVal colDef As GalvaVik.Designer.AliasColumnDefinition) As Boolean
        For Each t As TotalsObject In PageBuilderWizardDialog.Instance.GrandTotalsList
            If t Is Nothing Then Return False
            Dim tablename As String = colDef.TableDef.TableName
            Dim fieldname As String = colDef.DisplayName
            If (PageBuilderWizardDialog.Instance.MultipleTablesUsed()) Then
                tablename = colDef.AliasName
            End If
            If (( _
                BaseClasses.Utils.StringUtils.InvariantLCase(t.TableName) = _
                BaseClasses.Utils.StringUtils.InvariantLCase(tablename) AndAlso _
                BaseClasses.Utils.StringUtils.InvariantLCase(t.FieldName) = _
                BaseClasses.Utils.StringUtils.InvariantLCase(fieldname))) Then
                Return True
            End If
        Next
        Return False
    End Function
#End Region

#Region "Classes"

    ''' <summary>
    ''' One panel row holding a label and the two checkboxes; it keeps a reference to the owning
    ''' step so its handlers can update the step's tables and size itself to the step's panel.
    ''' </summary>
    Private Class TotalsRow
        Inherits Panel
        ''' <summary>
        ''' Together with FieldName, forms the "table.field" key shared with the step's hashtables.
        ''' </summary>
        Public Property TableName() As String
        Public Property FieldName() As String

        Private WithEvents _grandTotalCheckBox As System.Windows.Forms.CheckBox
        Private WithEvents _pageTotalCheckbox As System.Windows.Forms.CheckBox
        Private WithEvents _lbl As System.Windows.Forms.Label
        Private _totalsStep As TotalsStep

        Private Const ROW_WIDTH As Integer = 437
        Public Const ROW_HEIGHT As Integer = 25
        Private Const PAGETOTAL_CHECKBOX_NAME As String = "PageTotal"
        Private Const GRANDTOTAL_CHECKBOX_NAME As String = "GrandTotal"

        Private Const ITEM_HEIGHT As Integer = 15
        Private Const CHECKBOX_WIDTH As Integer = 25
        Private Const PAGETOTAL_CHECKBOX_X As Integer = 29
        Private Const GRANDTOTAL_CHECKBOX_X As Integer = 103
        Private Const CHECKBOX_Y As Integer = 10
        Private Const LABEL_X As Integer = 169
        ''' <summary>
        ''' The True default is always overwritten in the constructor from the column's table type.
        ''' </summary>
        Private _IsVirtualTable As Boolean = True

        Public Property PageTotalChecked() As Boolean
            Get
                Return _pageTotalCheckbox.Checked
            End Get
            Set(ByVal value As Boolean)
                _pageTotalCheckbox.Checked = value
            End Set
        End Property

        Public Property PageTotalEnabled() As Boolean
            Get
                Return _pageTotalCheckbox.Enabled
            End Get
            Set(ByVal value As Boolean)
                Me._pageTotalCheckbox.Enabled = value
            End Set
        End Property

        Public Property GrandTotalChecked() As Boolean
            Get
                Return _grandTotalCheckBox.Checked
            End Get
            Set(ByVal value As Boolean)
                _grandTotalCheckBox.Checked = value
            End Set
        End Property

        Public Property GrandTotalEnabled() As Boolean
            Get
                Return _grandTotalCheckBox.Enabled
            End Get
            Set(ByVal value As Boolean)
                Me._grandTotalCheckBox.Enabled = value
            End Set
        End Property

        Public Property IsVirtualTable() As Boolean
            Get
                Return _IsVirtualTable
            End Get
            Set(ByVal value As Boolean)
                _IsVirtualTable = value
            End Set
        End Property

        ''' <summary>
        ''' TableName is the alias when it is non-empty, otherwise the real table name; FieldName is
        ''' the column's UniqueName. The label shows "table.field", or just the field for virtual
        ''' tables.
        ''' </summary>
        Public Sub New(ByVal colDef As GalvaVik.Designer.AliasColumnDefinition, ByVal tStep As TotalsStep)
            Me.TableName = colDef.TableDef.TableName
            If (((Not colDef.AliasName Is Nothing) AndAlso (colDef.AliasName <> ""))) Then
                Me.TableName = colDef.AliasName
            End If
            Me.FieldName = colDef.UniqueName
            Me._totalsStep = tStep

            ' Drives the label text below: rows from virtual tables show the field name alone.
            Me.IsVirtualTable = (colDef.TableDef.Type = GalvaVik.Designer.Definition.TABLETYPES.VIRTUAL)
            'set width to fit the field rows panel
            Me.Width = Me._totalsStep.pnlFieldRows.Width - Me._totalsStep._startingX

            Me.Height = ROW_HEIGHT
            Me.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right


            _lbl = New System.Windows.Forms.Label()
            Me._lbl.Text = Me.TableName & "." & Me.FieldName
            If Me.IsVirtualTable Then
                Me._lbl.Text = Me.FieldName
            End If
            Me._lbl.Name = "label1"
            Me._lbl.Location = New System.Drawing.Point(LABEL_X, CHECKBOX_Y)
            Me._lbl.Height = ITEM_HEIGHT
            Me._lbl.AutoSize = True

            Me._lbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.Controls.Add(Me._lbl)

            ' pagetotal check box
            _pageTotalCheckbox = New System.Windows.Forms.CheckBox()
            _pageTotalCheckbox.Name = PAGETOTAL_CHECKBOX_NAME
            _pageTotalCheckbox.Height = ITEM_HEIGHT
            _pageTotalCheckbox.Width = CHECKBOX_WIDTH
            _pageTotalCheckbox.Location = New System.Drawing.Point(PAGETOTAL_CHECKBOX_X, CHECKBOX_Y)
            _pageTotalCheckbox.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top
            _pageTotalCheckbox.BringToFront()
            Me.Controls.Add(_pageTotalCheckbox)

            'grand total checkbox
            Me._grandTotalCheckBox = New System.Windows.Forms.CheckBox()
            _grandTotalCheckBox.Name = GRANDTOTAL_CHECKBOX_NAME
            _grandTotalCheckBox.Location = New System.Drawing.Point(GRANDTOTAL_CHECKBOX_X, CHECKBOX_Y)
            _grandTotalCheckBox.Height = ITEM_HEIGHT
            _grandTotalCheckBox.Width = CHECKBOX_WIDTH
            _grandTotalCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top
            _grandTotalCheckBox.BringToFront()

            Me.Controls.Add(_grandTotalCheckBox)

        End Sub

        ''' <summary>
        ''' Only updates keys that already exist, so it does nothing for non-numeric rows or while
        ''' AddRow sets the initial state.
        ''' </summary>
        Private Sub _pageTotalCheckbox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pageTotalCheckbox.CheckedChanged
            If (Me._totalsStep.PageTotalsChecked.ContainsKey(Me.TableName + "." + Me.FieldName)) Then
                Me._totalsStep.PageTotalsChecked(Me.TableName + "." + Me.FieldName) = Me.PageTotalChecked
            End If
        End Sub

        ''' <summary>
        ''' Same rule as the page-total handler, writing into GrandTotalsChecked.
        ''' </summary>
        Private Sub _grandTotalCheckbox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _grandTotalCheckBox.CheckedChanged
            If (Me._totalsStep.GrandTotalsChecked.ContainsKey(Me.TableName + "." + Me.FieldName)) Then
                Me._totalsStep.GrandTotalsChecked(Me.TableName + "." + Me.FieldName) = Me.GrandTotalChecked
            End If
        End Sub

    End Class
#End Region

End Class
End Namespace
