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

    End Class
End Namespace
