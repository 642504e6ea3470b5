Namespace DesignerUI

Partial Friend Class DomainSourceStep
    Inherits TSWizards.BaseStep

    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents cbxStrings As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnTestConnection As System.Windows.Forms.Button
    Friend WithEvents InfoTip2 As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents lblCheckedStrings As System.Windows.Forms.Label
    Friend WithEvents csInfoTipRefresh As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents cbxAutoPopulate As System.Windows.Forms.CheckBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend Components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents csTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents usrInfoTipLogin As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider

End Class

End Namespace
