Namespace DesignerUI

    Partial Class DataBindingEditor

        'Component overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Component Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents SelectRecordsFromTextLabelControl As System.Windows.Forms.Label
        Friend WithEvents RecordOrRecordsLabelControl As System.Windows.Forms.Label
        Friend WithEvents WhereLabelControl As System.Windows.Forms.Label
        Friend WithEvents AddOrSelectPanelControl As System.Windows.Forms.Panel
        Friend WithEvents SelectRecordsPanelControl As System.Windows.Forms.Panel
        Friend WithEvents SelectRecordsText1LabelControl As System.Windows.Forms.Label
        Friend WithEvents DbTableGroupControl As GalvaVik.ConnectionSettingsControl
        Friend WithEvents DbAddTableGroupControl As GalvaVik.ConnectionSettingsControl
        Friend WithEvents WhereClausesPanelControl As System.Windows.Forms.Panel
        Friend WithEvents AddRecordRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents SelectRecordsRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents AddRecordText3LabelControl As System.Windows.Forms.Label
        Friend WithEvents AddRecordToolTipControl As InfoIconControl
        Friend WithEvents AddRecordText2LabelControl As System.Windows.Forms.Label
        Friend WithEvents AddRecordPanelControl As System.Windows.Forms.Panel
        Friend WithEvents AddRecordText1LabelControl As System.Windows.Forms.Label

    End Class

End Namespace
