' Keeps shared, per-class tallies of constructions, disposals and finalizations for this control.
' Each tally is raised under a lock on the class's Type and exposed through a read-only property.
' The constructor calls InitializeComponent before CountCreation, so a layout failure leaves the
' creation uncounted.
Namespace DesignerUI
Partial Class LineEditorControl : Inherits System.Windows.Forms.UserControl
#Region "Constructors"
    Friend Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' count the creations
        LineEditorControl.CountCreation()
    End Sub
#End Region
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
        SyncLock (GetType(LineEditorControl))
            LineEditorControl.ConstructionTally += 1
        End SyncLock
    End Sub
    Friend Shared ReadOnly Property Disposals() As Integer
        Get
            Return DisposalTally
        End Get
    End Property
    Private Shared Sub CountDisposal()
        SyncLock (GetType(LineEditorControl))
            LineEditorControl.DisposalTally += 1
        End SyncLock
    End Sub
    ''' <summary>
    ''' Finalizations reports UsageTally, the field that CountFinalization increments.
    ''' </summary>
    Friend Shared ReadOnly Property Finalizations() As Integer
        Get
            Return UsageTally
        End Get
    End Property

    Private Shared Sub CountFinalization()
        SyncLock (GetType(LineEditorControl))
            LineEditorControl.UsageTally += 1
        End SyncLock
    End Sub
#End Region
End Class
End Namespace
