Namespace Designer
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class CompositeKeyForm
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso _components IsNot Nothing Then
                    _components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Windows Form Designer
        Friend _components As System.ComponentModel.IContainer

        Friend WithEvents DbftGroup As FieldSelectorControl
        Friend WithEvents OkButton As System.Windows.Forms.Button
        Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
        Friend WithEvents PromptLabel As System.Windows.Forms.Label
        Friend WithEvents MainPanel As System.Windows.Forms.Panel
        Friend WithEvents Field4Label As System.Windows.Forms.Label
        Friend WithEvents CompositeKeyField4Combo As DropDownTooltipComboBox
        Friend WithEvents Field3Label As System.Windows.Forms.Label
        Friend WithEvents CompositeKeyField3Combo As DropDownTooltipComboBox
        Friend WithEvents Field2Label As System.Windows.Forms.Label
        Friend WithEvents CompositeKeyField2Combo As DropDownTooltipComboBox
        Friend WithEvents InfoTipField4 As GalvaVik.DesignerUI.InfoIconControl
        Friend WithEvents InfoTipField3 As GalvaVik.DesignerUI.InfoIconControl
        Friend WithEvents InfoTipField2 As GalvaVik.DesignerUI.InfoIconControl
        Friend WithEvents HintLabel As System.Windows.Forms.Label
        Friend WithEvents ShowHelpButton As System.Windows.Forms.Button
    End Class
End Namespace
