' Tracks a counter of open operations and a changed flag for a wizard-style dialog. Pressing Enter
' in the dialog or in the tip control advances to the next step.
Namespace DesignerUI
Partial Friend Class DatabaseServerDialog

    Friend Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call 
        InitializeUI()

    End Sub

    Friend _isValidating As Boolean = False
    Friend _openCount As Integer = 0
    Friend _isEnabled As Boolean = True
    Friend _isSaving As Boolean = False
    Friend _isChanged As Boolean = False

    Friend Property IsChanged() As Boolean
        Get
            Return _isChanged
        End Get
        Set(ByVal Value As Boolean)
            _isChanged = Value
            ' Any assignment lets the dialog finish, whether the value is true or false. CanFinish
            ' is set on the base class and never cleared here.
            MyBase.CanFinish = True
        End Set
    End Property

    Friend Sub BeginOperation()
        _openCount += 1
    End Sub

    Friend Sub EndOperation()
        ' The counter never drops below zero, so an unmatched EndOperation is ignored.
        ' IsOperationInProgress stays true while at least one BeginOperation has no matching
        ' EndOperation.
        If _openCount > 0 Then
            _openCount -= 1
        End If
    End Sub

    Friend Function IsOperationInProgress() As Boolean
        If _openCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Sub HandleEnterKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, _userDescriptionTip.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ' Enter is marked handled after advancing, so later KeyDown handlers see the key as
            ' already dealt with.
            Me.OnNext()
            e.Handled = True
        End If
    End Sub

End Class

End Namespace
