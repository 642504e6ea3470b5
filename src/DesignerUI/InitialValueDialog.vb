Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Namespace DesignerUI
Partial Class InitialValueDialog
    Inherits TagBinderBase


    ''' <summary>
    ''' Owns ttpToolTip, which is created with this container in InitializeComponent, so disposing
    ''' the container also disposes the tooltip.
    ''' </summary>
    Friend ComponentContainer As System.ComponentModel.IContainer
    Friend WithEvents gbxField As LineEditorControl
    Friend WithEvents ttpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents gbxIntialValue As LineEditorControl
    ''' <summary>
    ''' The panel gets no child controls here; the radio buttons are added straight to the form, so
    ''' with default AutoCheck only one of them can be checked at a time.
    ''' </summary>
    Friend WithEvents pnlInitialValues As Panel
    ''' <summary>
    ''' Each radio button chooses one kind of initial value. Their Click handlers are attached in
    ''' the InitialValueDialog constructors, not through Handles.
    ''' </summary>
    Friend WithEvents rbtnNoSpecialValue As RadioButton
    Friend WithEvents rbtnTodaysDate As RadioButton
    Friend WithEvents rbtnLoggedInUserID As RadioButton
    Friend WithEvents txtSVDB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents rbtnURLParam As RadioButton
    Friend WithEvents txtURLParam As TextBox
    Friend WithEvents rbtnCustomFunction As RadioButton
    Friend WithEvents txtConstant As TextBox
    Friend WithEvents rbtnConstant As RadioButton
    ''' <summary>
    ''' Despite its prefix, this is an InfoIconControl sized as a 16 by 16 icon, not a ToolTip.
    ''' </summary>
    Friend WithEvents ttpInitialValueExplanation As InfoIconControl
    Friend WithEvents rbtnTodaysDateOnly As RadioButton
    Friend WithEvents Label2 As Label
    ''' <summary>
    ''' Both help boxes are 16 by 16 and get no image in InitializeComponent.
    ''' </summary>
    Friend WithEvents pbxCustomFunctionHelp As PictureBox
    Friend WithEvents pbxURLQueryStringHelp As PictureBox
    Friend WithEvents lblTableField As Label
    Friend WithEvents lblTableFieldLabel As Label
    Friend WithEvents lblNoTableField As Label

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only when disposing is True; the base Dispose runs in every
        ' case.
        If disposing Then
            ' The check skips disposal when the container was never assigned.
            If Not (ComponentContainer Is Nothing) Then
                ComponentContainer.Dispose()
            End If
        End If
        ' Runs after the container is freed, so child components go first.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentContainer = New System.ComponentModel.Container()
        Me.gbxField = New LineEditorControl()
        Me.ttpToolTip = New System.Windows.Forms.ToolTip(Me.ComponentContainer)
        Me.gbxIntialValue = New LineEditorControl()
        Me.pnlInitialValues = New Panel()
        Me.rbtnNoSpecialValue = New RadioButton()
        Me.rbtnTodaysDate = New RadioButton()
        Me.rbtnLoggedInUserID = New RadioButton()
        Me.txtSVDB = New TextBox()
        Me.Label1 = New Label()
        Me.rbtnURLParam = New RadioButton()
        Me.txtURLParam = New TextBox()
        Me.rbtnCustomFunction = New RadioButton()
        Me.txtConstant = New TextBox()
        Me.rbtnConstant = New RadioButton()
        Me.ttpInitialValueExplanation = New InfoIconControl()
        Me.rbtnTodaysDateOnly = New RadioButton()
        Me.Label2 = New Label()
        Me.pbxCustomFunctionHelp = New PictureBox()
        Me.pbxURLQueryStringHelp = New PictureBox()
        Me.lblTableField = New Label()
        Me.lblTableFieldLabel = New Label()
        Me.lblNoTableField = New Label()
        Me.SuspendLayout()
        '
        'gbxField
        '
        Me.gbxField.Name = "gbxField"
        Me.gbxField.Location = New System.Drawing.Point(8, 8)
        Me.gbxField.Size = New System.Drawing.Size(320, 96)
        Me.gbxField.TabIndex = 0
        Me.Controls.Add(Me.gbxField)
        '
        'gbxIntialValue
        '
        Me.gbxIntialValue.Name = "gbxIntialValue"
        Me.gbxIntialValue.Location = New System.Drawing.Point(8, 110)
        Me.gbxIntialValue.Size = New System.Drawing.Size(320, 96)
        Me.gbxIntialValue.TabIndex = 1
        Me.Controls.Add(Me.gbxIntialValue)
        '
        'pnlInitialValues
        '
        Me.pnlInitialValues.Name = "pnlInitialValues"
        Me.pnlInitialValues.Location = New System.Drawing.Point(8, 212)
        Me.pnlInitialValues.Size = New System.Drawing.Size(320, 96)
        Me.pnlInitialValues.TabIndex = 2
        Me.Controls.Add(Me.pnlInitialValues)
        '
        'rbtnNoSpecialValue
        '
        Me.rbtnNoSpecialValue.Name = "rbtnNoSpecialValue"
        Me.rbtnNoSpecialValue.Location = New System.Drawing.Point(8, 314)
        Me.rbtnNoSpecialValue.Size = New System.Drawing.Size(320, 20)
        Me.rbtnNoSpecialValue.TabIndex = 3
        Me.rbtnNoSpecialValue.Text = "No Special Value"
        Me.Controls.Add(Me.rbtnNoSpecialValue)
        '
        'rbtnTodaysDate
        '
        Me.rbtnTodaysDate.Name = "rbtnTodaysDate"
        Me.rbtnTodaysDate.Location = New System.Drawing.Point(8, 340)
        Me.rbtnTodaysDate.Size = New System.Drawing.Size(320, 20)
        Me.rbtnTodaysDate.TabIndex = 4
        Me.rbtnTodaysDate.Text = "Todays Date"
        Me.Controls.Add(Me.rbtnTodaysDate)
        '
        'rbtnLoggedInUserID
        '
        Me.rbtnLoggedInUserID.Name = "rbtnLoggedInUserID"
        Me.rbtnLoggedInUserID.Location = New System.Drawing.Point(8, 366)
        Me.rbtnLoggedInUserID.Size = New System.Drawing.Size(320, 20)
        Me.rbtnLoggedInUserID.TabIndex = 5
        Me.rbtnLoggedInUserID.Text = "Logged In User ID"
        Me.Controls.Add(Me.rbtnLoggedInUserID)
        '
        'txtSVDB
        '
        Me.txtSVDB.Name = "txtSVDB"
        Me.txtSVDB.Location = New System.Drawing.Point(8, 392)
        Me.txtSVDB.Size = New System.Drawing.Size(320, 20)
        Me.txtSVDB.TabIndex = 6
        Me.Controls.Add(Me.txtSVDB)
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(8, 418)
        Me.Label1.Size = New System.Drawing.Size(320, 20)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Label1"
        Me.Controls.Add(Me.Label1)
        '
        'rbtnURLParam
        '
        Me.rbtnURLParam.Name = "rbtnURLParam"
        Me.rbtnURLParam.Location = New System.Drawing.Point(8, 444)
        Me.rbtnURLParam.Size = New System.Drawing.Size(320, 20)
        Me.rbtnURLParam.TabIndex = 8
        Me.rbtnURLParam.Text = "URLParam"
        Me.Controls.Add(Me.rbtnURLParam)
        '
        'txtURLParam
        '
        Me.txtURLParam.Name = "txtURLParam"
        Me.txtURLParam.Location = New System.Drawing.Point(8, 470)
        Me.txtURLParam.Size = New System.Drawing.Size(320, 20)
        Me.txtURLParam.TabIndex = 9
        Me.Controls.Add(Me.txtURLParam)
        '
        'rbtnCustomFunction
        '
        Me.rbtnCustomFunction.Name = "rbtnCustomFunction"
        Me.rbtnCustomFunction.Location = New System.Drawing.Point(8, 496)
        Me.rbtnCustomFunction.Size = New System.Drawing.Size(320, 20)
        Me.rbtnCustomFunction.TabIndex = 10
        Me.rbtnCustomFunction.Text = "Custom Function"
        Me.Controls.Add(Me.rbtnCustomFunction)
        '
        'txtConstant
        '
        Me.txtConstant.Name = "txtConstant"
        Me.txtConstant.Location = New System.Drawing.Point(8, 522)
        Me.txtConstant.Size = New System.Drawing.Size(320, 20)
        Me.txtConstant.TabIndex = 11
        Me.Controls.Add(Me.txtConstant)
        '
        'rbtnConstant
        '
        Me.rbtnConstant.Name = "rbtnConstant"
        Me.rbtnConstant.Location = New System.Drawing.Point(8, 548)
        Me.rbtnConstant.Size = New System.Drawing.Size(320, 20)
        Me.rbtnConstant.TabIndex = 12
        Me.rbtnConstant.Text = "Constant"
        Me.Controls.Add(Me.rbtnConstant)
        '
        'ttpInitialValueExplanation
        '
        Me.ttpInitialValueExplanation.Name = "ttpInitialValueExplanation"
        Me.ttpInitialValueExplanation.Location = New System.Drawing.Point(8, 574)
        Me.ttpInitialValueExplanation.Size = New System.Drawing.Size(16, 16)
        Me.ttpInitialValueExplanation.TabIndex = 13
        Me.Controls.Add(Me.ttpInitialValueExplanation)
        '
        'rbtnTodaysDateOnly
        '
        Me.rbtnTodaysDateOnly.Name = "rbtnTodaysDateOnly"
        Me.rbtnTodaysDateOnly.Location = New System.Drawing.Point(8, 596)
        Me.rbtnTodaysDateOnly.Size = New System.Drawing.Size(320, 20)
        Me.rbtnTodaysDateOnly.TabIndex = 14
        Me.rbtnTodaysDateOnly.Text = "Todays Date Only"
        Me.Controls.Add(Me.rbtnTodaysDateOnly)
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(8, 622)
        Me.Label2.Size = New System.Drawing.Size(320, 20)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Label2"
        Me.Controls.Add(Me.Label2)
        '
        'pbxCustomFunctionHelp
        '
        Me.pbxCustomFunctionHelp.Name = "pbxCustomFunctionHelp"
        Me.pbxCustomFunctionHelp.Location = New System.Drawing.Point(8, 648)
        Me.pbxCustomFunctionHelp.Size = New System.Drawing.Size(16, 16)
        Me.pbxCustomFunctionHelp.TabIndex = 16
        Me.Controls.Add(Me.pbxCustomFunctionHelp)
        '
        'pbxURLQueryStringHelp
        '
        Me.pbxURLQueryStringHelp.Name = "pbxURLQueryStringHelp"
        Me.pbxURLQueryStringHelp.Location = New System.Drawing.Point(8, 670)
        Me.pbxURLQueryStringHelp.Size = New System.Drawing.Size(16, 16)
        Me.pbxURLQueryStringHelp.TabIndex = 17
        Me.Controls.Add(Me.pbxURLQueryStringHelp)
        '
        'lblTableField
        '
        Me.lblTableField.Name = "lblTableField"
        Me.lblTableField.Location = New System.Drawing.Point(8, 692)
        Me.lblTableField.Size = New System.Drawing.Size(320, 20)
        Me.lblTableField.TabIndex = 18
        Me.lblTableField.Text = "Table Field"
        Me.Controls.Add(Me.lblTableField)
        '
        'lblTableFieldLabel
        '
        Me.lblTableFieldLabel.Name = "lblTableFieldLabel"
        Me.lblTableFieldLabel.Location = New System.Drawing.Point(8, 718)
        Me.lblTableFieldLabel.Size = New System.Drawing.Size(320, 20)
        Me.lblTableFieldLabel.TabIndex = 19
        Me.lblTableFieldLabel.Text = "Table Field"
        Me.Controls.Add(Me.lblTableFieldLabel)
        '
        'lblNoTableField
        '
        Me.lblNoTableField.Name = "lblNoTableField"
        Me.lblNoTableField.Location = New System.Drawing.Point(8, 744)
        Me.lblNoTableField.Size = New System.Drawing.Size(320, 20)
        Me.lblNoTableField.TabIndex = 20
        Me.lblNoTableField.Text = "No Table Field"
        Me.Controls.Add(Me.lblNoTableField)
        '
        'InitialValueDialog
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "InitialValueDialog"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
