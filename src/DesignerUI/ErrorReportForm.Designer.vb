Namespace DesignerUI
Partial Class ErrorReportForm
    Inherits System.Windows.Forms.Form


    'Required by the Windows Form Designer
    Friend Container As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso Container IsNot Nothing Then
            Container.Dispose()
        End If

        MyBase.Dispose(disposing)

    End Sub

    Friend WithEvents HeaderLabelControl As System.Windows.Forms.Label
    Friend WithEvents ErrorMessageLabelControl As System.Windows.Forms.Label
    Friend WithEvents StackTraceTextBoxControl As System.Windows.Forms.TextBox
    Friend WithEvents StackTraceButtonControl As System.Windows.Forms.Button
    Friend WithEvents ExplanationLabelControl As System.Windows.Forms.Label
    Friend WithEvents SendButtonControl As System.Windows.Forms.Button
    Friend WithEvents PleaseSendLabel As System.Windows.Forms.Label
    Friend WithEvents SymptomDescriptionTextBoxControl As System.Windows.Forms.TextBox
    Friend WithEvents SymptomLabel As System.Windows.Forms.Label
    Friend WithEvents ReportItCheckBoxControl As System.Windows.Forms.CheckBox
    Friend WithEvents DoNotShowAnyErrorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DoNotShowThisErrorsCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
