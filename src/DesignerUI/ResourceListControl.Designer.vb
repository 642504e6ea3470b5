Namespace DesignerUI
Partial Class ResourceListControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents ResourceListField As System.Windows.Forms.ComboBox
    Friend WithEvents InfoTipField As InfoIconControl
    Friend WithEvents ShowAsLabelField As System.Windows.Forms.Label
    Friend Components As System.ComponentModel.IContainer

#Region "Disposer"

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
    End Sub

#End Region

End Class
End Namespace
