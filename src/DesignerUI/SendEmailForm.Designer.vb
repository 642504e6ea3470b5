Namespace DesignerUI

    Partial Class SendEmailForm
        Inherits BaseForm

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents ToButtonControl As System.Windows.Forms.Button
        Friend WithEvents ToTextBoxControl As System.Windows.Forms.TextBox
        Friend WithEvents FromButtonControl As System.Windows.Forms.Button
        Friend WithEvents FromTextBoxControl As System.Windows.Forms.TextBox
        Friend WithEvents CcButtonControl As System.Windows.Forms.Button
        Friend WithEvents BccTextBoxControl As System.Windows.Forms.TextBox
        Friend WithEvents CcTextBoxControl As System.Windows.Forms.TextBox
        Friend WithEvents BccButtonControl As System.Windows.Forms.Button
        Friend WithEvents SendEmailPanelControl As System.Windows.Forms.Panel
        Friend WithEvents SendEmailLabelControl As System.Windows.Forms.Label
        Friend WithEvents RecordSelectionPanelControl As System.Windows.Forms.Panel
        Friend WithEvents SelectedRecordsRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents CurrentRecordRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents AllRecordsRadioControl As System.Windows.Forms.RadioButton

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing Then If Not (components Is Nothing) Then components.Dispose()
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

    End Class
End Namespace
