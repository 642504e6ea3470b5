Namespace DesignerUI

    Partial Class QueryClauseDialog
        Inherits System.Windows.Forms.Form

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents TableViewQueryLabelControl As System.Windows.Forms.Label
        Friend WithEvents OperatorLabelControl As System.Windows.Forms.Label
        Friend WithEvents OperatorListControl As System.Windows.Forms.ComboBox
        Friend WithEvents MainPanelControl As System.Windows.Forms.Panel
        Friend WithEvents TableFieldOptionControl As System.Windows.Forms.RadioButton
        Friend WithEvents ConstantOptionControl As System.Windows.Forms.RadioButton
        Friend WithEvents UrlQueryStringOptionControl As System.Windows.Forms.RadioButton
        Friend WithEvents UrlQueryStringTextControl As System.Windows.Forms.TextBox
        Friend WithEvents ConstantTextControl As System.Windows.Forms.TextBox
        Friend WithEvents CustomFunctionOptionControl As System.Windows.Forms.RadioButton
        Friend WithEvents CustomFunctionTextControl As System.Windows.Forms.TextBox
        Friend WithEvents CustomTagPrefixLabelControl As System.Windows.Forms.Label
        Friend WithEvents CustomFunctionSuffixLabelControl As System.Windows.Forms.Label
        Friend WithEvents OkButtonControl As System.Windows.Forms.Button
        Friend WithEvents CancelButtonControl As System.Windows.Forms.Button
        Friend WithEvents HelpButtonControl As System.Windows.Forms.Button
        Friend WithEvents DisplayStyleHelpIconControl As System.Windows.Forms.PictureBox
        Friend WithEvents UrlQueryStringHelpIconControl As System.Windows.Forms.PictureBox
        Friend WithEvents LoggedInUserOptionControl As System.Windows.Forms.RadioButton
        Friend WithEvents LeftFieldGroupControl As FieldSelectorControl
        Friend WithEvents RightFieldGroupControl As FieldSelectorControl
        Friend WithEvents VideoButtonControl As System.Windows.Forms.Button


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.TableViewQueryLabelControl = New System.Windows.Forms.Label()
            Me.OperatorLabelControl = New System.Windows.Forms.Label()
            Me.OperatorListControl = New System.Windows.Forms.ComboBox()
            Me.MainPanelControl = New System.Windows.Forms.Panel()
            Me.TableFieldOptionControl = New System.Windows.Forms.RadioButton()
            Me.ConstantOptionControl = New System.Windows.Forms.RadioButton()
            Me.UrlQueryStringOptionControl = New System.Windows.Forms.RadioButton()
            Me.UrlQueryStringTextControl = New System.Windows.Forms.TextBox()
            Me.ConstantTextControl = New System.Windows.Forms.TextBox()
            Me.CustomFunctionOptionControl = New System.Windows.Forms.RadioButton()
            Me.CustomFunctionTextControl = New System.Windows.Forms.TextBox()
            Me.CustomTagPrefixLabelControl = New System.Windows.Forms.Label()
            Me.CustomFunctionSuffixLabelControl = New System.Windows.Forms.Label()
            Me.OkButtonControl = New System.Windows.Forms.Button()
            Me.CancelButtonControl = New System.Windows.Forms.Button()
            Me.HelpButtonControl = New System.Windows.Forms.Button()
            Me.DisplayStyleHelpIconControl = New System.Windows.Forms.PictureBox()
            Me.UrlQueryStringHelpIconControl = New System.Windows.Forms.PictureBox()
            Me.LoggedInUserOptionControl = New System.Windows.Forms.RadioButton()
            Me.VideoButtonControl = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'TableViewQueryLabelControl
            '
            Me.TableViewQueryLabelControl.Name = "TableViewQueryLabelControl"
            Me.TableViewQueryLabelControl.Location = New System.Drawing.Point(8, 8)
            Me.TableViewQueryLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.TableViewQueryLabelControl.TabIndex = 0
            Me.TableViewQueryLabelControl.Text = "Table View Query Label"
            Me.Controls.Add(Me.TableViewQueryLabelControl)
            '
            'OperatorLabelControl
            '
            Me.OperatorLabelControl.Name = "OperatorLabelControl"
            Me.OperatorLabelControl.Location = New System.Drawing.Point(8, 34)
            Me.OperatorLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.OperatorLabelControl.TabIndex = 1
            Me.OperatorLabelControl.Text = "Operator Label"
            Me.Controls.Add(Me.OperatorLabelControl)
            '
            'OperatorListControl
            '
            Me.OperatorListControl.Name = "OperatorListControl"
            Me.OperatorListControl.Location = New System.Drawing.Point(8, 60)
            Me.OperatorListControl.Size = New System.Drawing.Size(320, 21)
            Me.OperatorListControl.TabIndex = 2
            Me.Controls.Add(Me.OperatorListControl)
            '
            'MainPanelControl
            '
            Me.MainPanelControl.Name = "MainPanelControl"
            Me.MainPanelControl.Location = New System.Drawing.Point(8, 87)
            Me.MainPanelControl.Size = New System.Drawing.Size(320, 96)
            Me.MainPanelControl.TabIndex = 3
            Me.Controls.Add(Me.MainPanelControl)
            '
            'TableFieldOptionControl
            '
            Me.TableFieldOptionControl.Name = "TableFieldOptionControl"
            Me.TableFieldOptionControl.Location = New System.Drawing.Point(8, 189)
            Me.TableFieldOptionControl.Size = New System.Drawing.Size(320, 20)
            Me.TableFieldOptionControl.TabIndex = 4
            Me.TableFieldOptionControl.Text = "Table Field Option"
            Me.Controls.Add(Me.TableFieldOptionControl)
            '
            'ConstantOptionControl
            '
            Me.ConstantOptionControl.Name = "ConstantOptionControl"
            Me.ConstantOptionControl.Location = New System.Drawing.Point(8, 215)
            Me.ConstantOptionControl.Size = New System.Drawing.Size(320, 20)
            Me.ConstantOptionControl.TabIndex = 5
            Me.ConstantOptionControl.Text = "Constant Option"
            Me.Controls.Add(Me.ConstantOptionControl)
            '
            'UrlQueryStringOptionControl
            '
            Me.UrlQueryStringOptionControl.Name = "UrlQueryStringOptionControl"
            Me.UrlQueryStringOptionControl.Location = New System.Drawing.Point(8, 241)
            Me.UrlQueryStringOptionControl.Size = New System.Drawing.Size(320, 20)
            Me.UrlQueryStringOptionControl.TabIndex = 6
            Me.UrlQueryStringOptionControl.Text = "Url Query String Option"
            Me.Controls.Add(Me.UrlQueryStringOptionControl)
            '
            'UrlQueryStringTextControl
            '
            Me.UrlQueryStringTextControl.Name = "UrlQueryStringTextControl"
            Me.UrlQueryStringTextControl.Location = New System.Drawing.Point(8, 267)
            Me.UrlQueryStringTextControl.Size = New System.Drawing.Size(320, 20)
            Me.UrlQueryStringTextControl.TabIndex = 7
            Me.Controls.Add(Me.UrlQueryStringTextControl)
            '
            'ConstantTextControl
            '
            Me.ConstantTextControl.Name = "ConstantTextControl"
            Me.ConstantTextControl.Location = New System.Drawing.Point(8, 293)
            Me.ConstantTextControl.Size = New System.Drawing.Size(320, 20)
            Me.ConstantTextControl.TabIndex = 8
            Me.Controls.Add(Me.ConstantTextControl)
            '
            'CustomFunctionOptionControl
            '
            Me.CustomFunctionOptionControl.Name = "CustomFunctionOptionControl"
            Me.CustomFunctionOptionControl.Location = New System.Drawing.Point(8, 319)
            Me.CustomFunctionOptionControl.Size = New System.Drawing.Size(320, 20)
            Me.CustomFunctionOptionControl.TabIndex = 9
            Me.CustomFunctionOptionControl.Text = "Custom Function Option"
            Me.Controls.Add(Me.CustomFunctionOptionControl)
            '
            'CustomFunctionTextControl
            '
            Me.CustomFunctionTextControl.Name = "CustomFunctionTextControl"
            Me.CustomFunctionTextControl.Location = New System.Drawing.Point(8, 345)
            Me.CustomFunctionTextControl.Size = New System.Drawing.Size(320, 20)
            Me.CustomFunctionTextControl.TabIndex = 10
            Me.Controls.Add(Me.CustomFunctionTextControl)
            '
            'CustomTagPrefixLabelControl
            '
            Me.CustomTagPrefixLabelControl.Name = "CustomTagPrefixLabelControl"
            Me.CustomTagPrefixLabelControl.Location = New System.Drawing.Point(8, 371)
            Me.CustomTagPrefixLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.CustomTagPrefixLabelControl.TabIndex = 11
            Me.CustomTagPrefixLabelControl.Text = "Custom Tag Prefix Label"
            Me.Controls.Add(Me.CustomTagPrefixLabelControl)
            '
            'CustomFunctionSuffixLabelControl
            '
            Me.CustomFunctionSuffixLabelControl.Name = "CustomFunctionSuffixLabelControl"
            Me.CustomFunctionSuffixLabelControl.Location = New System.Drawing.Point(8, 397)
            Me.CustomFunctionSuffixLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.CustomFunctionSuffixLabelControl.TabIndex = 12
            Me.CustomFunctionSuffixLabelControl.Text = "Custom Function Suffix Label"
            Me.Controls.Add(Me.CustomFunctionSuffixLabelControl)
            '
            'OkButtonControl
            '
            Me.OkButtonControl.Name = "OkButtonControl"
            Me.OkButtonControl.Location = New System.Drawing.Point(8, 423)
            Me.OkButtonControl.Size = New System.Drawing.Size(90, 24)
            Me.OkButtonControl.TabIndex = 13
            Me.OkButtonControl.Text = "Ok Button"
            Me.Controls.Add(Me.OkButtonControl)
            '
            'CancelButtonControl
            '
            Me.CancelButtonControl.Name = "CancelButtonControl"
            Me.CancelButtonControl.Location = New System.Drawing.Point(8, 453)
            Me.CancelButtonControl.Size = New System.Drawing.Size(90, 24)
            Me.CancelButtonControl.TabIndex = 14
            Me.CancelButtonControl.Text = "Cancel Button"
            Me.Controls.Add(Me.CancelButtonControl)
            '
            'HelpButtonControl
            '
            Me.HelpButtonControl.Name = "HelpButtonControl"
            Me.HelpButtonControl.Location = New System.Drawing.Point(8, 483)
            Me.HelpButtonControl.Size = New System.Drawing.Size(90, 24)
            Me.HelpButtonControl.TabIndex = 15
            Me.HelpButtonControl.Text = "Help Button"
            Me.Controls.Add(Me.HelpButtonControl)
            '
            'DisplayStyleHelpIconControl
            '
            Me.DisplayStyleHelpIconControl.Name = "DisplayStyleHelpIconControl"
            Me.DisplayStyleHelpIconControl.Location = New System.Drawing.Point(8, 513)
            Me.DisplayStyleHelpIconControl.Size = New System.Drawing.Size(16, 16)
            Me.DisplayStyleHelpIconControl.TabIndex = 16
            Me.Controls.Add(Me.DisplayStyleHelpIconControl)
            '
            'UrlQueryStringHelpIconControl
            '
            Me.UrlQueryStringHelpIconControl.Name = "UrlQueryStringHelpIconControl"
            Me.UrlQueryStringHelpIconControl.Location = New System.Drawing.Point(8, 535)
            Me.UrlQueryStringHelpIconControl.Size = New System.Drawing.Size(16, 16)
            Me.UrlQueryStringHelpIconControl.TabIndex = 17
            Me.Controls.Add(Me.UrlQueryStringHelpIconControl)
            '
            'LoggedInUserOptionControl
            '
            Me.LoggedInUserOptionControl.Name = "LoggedInUserOptionControl"
            Me.LoggedInUserOptionControl.Location = New System.Drawing.Point(8, 557)
            Me.LoggedInUserOptionControl.Size = New System.Drawing.Size(320, 20)
            Me.LoggedInUserOptionControl.TabIndex = 18
            Me.LoggedInUserOptionControl.Text = "Logged In User Option"
            Me.Controls.Add(Me.LoggedInUserOptionControl)
            '
            'VideoButtonControl
            '
            Me.VideoButtonControl.Name = "VideoButtonControl"
            Me.VideoButtonControl.Location = New System.Drawing.Point(8, 583)
            Me.VideoButtonControl.Size = New System.Drawing.Size(90, 24)
            Me.VideoButtonControl.TabIndex = 19
            Me.VideoButtonControl.Text = "Video Button"
            Me.Controls.Add(Me.VideoButtonControl)
            '
            'QueryClauseDialog
            '
            Me.LeftFieldGroupControl = New FieldSelectorControl()
            Me.LeftFieldGroupControl.Name = "LeftFieldGroupControl"
            Me.LeftFieldGroupControl.Location = New System.Drawing.Point(8, 613)
            Me.LeftFieldGroupControl.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.LeftFieldGroupControl)
            Me.RightFieldGroupControl = New FieldSelectorControl()
            Me.RightFieldGroupControl.Name = "RightFieldGroupControl"
            Me.RightFieldGroupControl.Location = New System.Drawing.Point(8, 715)
            Me.RightFieldGroupControl.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.RightFieldGroupControl)
            Me.AutoScroll = True
            Me.ClientSize = New System.Drawing.Size(480, 621)
            Me.Name = "QueryClauseDialog"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
