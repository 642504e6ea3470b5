' Holds the Windows system-command message code and the close command's code for this dialog.
Option Explicit On

Namespace DesignerUI
Partial Class OrderedFieldSelectorDialog
    Inherits System.Windows.Forms.Form

#Region "Constants"

    Friend Const WmSysCommand As Integer = &H112
    Friend Const ScClose As Integer = &HF060

#End Region

End Class
End Namespace
