Option Strict Off
Option Explicit On

Namespace DesignerUI
Partial Friend Class ViewStateStorageDialog
#Region "Mandatory Windows Fields - Do not Delete"
    Friend _components As System.ComponentModel.IContainer

#End Region

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TuningPanelField As Panel
    Friend WithEvents DatabaseLabelField As System.Windows.Forms.Label
    Friend WithEvents DatabaseButtonField As RadioButton
    Friend WithEvents FileLabelField As System.Windows.Forms.Label
    Friend WithEvents FileButtonField As RadioButton
    Friend WithEvents SessionLabelField As System.Windows.Forms.Label
    Friend WithEvents SessionButtonField As RadioButton
    Friend WithEvents PageLabelField As System.Windows.Forms.Label
    Friend WithEvents PageButton As RadioButton
    Friend WithEvents ViewLabelField As System.Windows.Forms.Label
    Friend WithEvents OkButtonField As System.Windows.Forms.Button
    Friend WithEvents CancelButtonField As System.Windows.Forms.Button
    Friend WithEvents HelpButtonField As System.Windows.Forms.Button
    Friend WithEvents CacheButtonField As RadioButton
    Friend WithEvents CacheLabel As System.Windows.Forms.Label
    Friend WithEvents EnterpriseOnlyNoticeField As AAAAAU
End Class
End Namespace
