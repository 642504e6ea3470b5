' Keeps per-class shared tallies of how many of these controls have been constructed, disposed and
' finalized. Each tally is bumped under a lock and read through a read-only property. The
' constructor builds the designer layout first and only then counts the creation.
Namespace DesignerUI
Partial Class InfoIconControl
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
        ' Locking on the class's Type object makes the increment atomic across threads, so two
        ' controls built at once each add their own count.
        SyncLock (GetType(InfoIconControl))
            InfoIconControl.ConstructionTally += 1
        End SyncLock
    End Sub
    Friend Shared ReadOnly Property Disposals() As Integer
        Get
            Return DisposalTally
        End Get
    End Property
    Private Shared Sub CountDisposal()
        SyncLock (GetType(InfoIconControl))
            InfoIconControl.DisposalTally += 1
        End SyncLock
    End Sub
    Friend Shared ReadOnly Property Finalizations() As Integer
        Get
            Return UsageTally
        End Get
    End Property

    Private Shared Sub CountFinalization()
        SyncLock (GetType(InfoIconControl))
            InfoIconControl.UsageTally += 1
        End SyncLock
    End Sub
#End Region
#Region "Constructors"
    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' count the creations
        CountCreation()
    End Sub
#End Region

End Class
End Namespace
