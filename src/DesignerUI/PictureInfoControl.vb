' Keeps shared, per-class counts of constructions, disposals and finalizations for this control.
' Each count is incremented inside a SyncLock on the class's Type object and read through a
' read-only property.
Namespace DesignerUI
Partial Class PictureInfoControl
    Inherits System.Windows.Forms.UserControl

#Region "Counters"
    Friend Shared ConstructionTally As Integer = 0
    Friend Shared DisposalTally As Integer = 0
    Friend Shared UsageTally As Integer = 0
    Friend Shared ReadOnly Property Creations() As Integer
        Get
            Return ConstructionTally
        End Get
    End Property
    Private Shared Sub CountCreation()
        SyncLock (GetType(PictureInfoControl))
            PictureInfoControl.ConstructionTally += 1
        End SyncLock
    End Sub
    Friend Shared ReadOnly Property Disposals() As Integer
        Get
            Return DisposalTally
        End Get
    End Property
    Private Shared Sub CountDisposal()
        SyncLock (GetType(PictureInfoControl))
            PictureInfoControl.DisposalTally += 1
        End SyncLock
    End Sub
    Friend Shared ReadOnly Property Finalizations() As Integer
        Get
            Return UsageTally
        End Get
    End Property

    ''' <summary>
    ''' UsageTally is the field behind Finalizations, so this is the counter that property reports.
    ''' </summary>
    Private Shared Sub CountFinalization()
        SyncLock (GetType(PictureInfoControl))
            PictureInfoControl.UsageTally += 1
        End SyncLock
    End Sub
#End Region

End Class
End Namespace
