Namespace DesignerUI
Partial Class PictureInfoControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents InfoIconBoxField As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTipComponentField As System.Windows.Forms.ToolTip
    Friend WithEvents PictureBoxField As System.Windows.Forms.PictureBox
    Friend Components As System.ComponentModel.IContainer

#Region "Destructor and Disposer"

    '  The Components object will get everything that is required to be
    ' disposed/finalized and clean them up.  I.e. it contains a list of
    ' things to dispose.  It is only instantiated if we actually add
    ' anything to it.

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.Components Is Nothing Then
                Me.Components.Dispose()
            End If
        End If
        'This call is required by the Windows Form Designer.
        MyBase.Dispose(disposing)

        ' count the disposals
        PictureInfoControl.CountDisposal()
    End Sub

#End Region

End Class
End Namespace
