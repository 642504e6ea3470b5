' Holds the properties state for one page: its title, a modified flag and the page currently
' shown. Entity change notifications arrive through NotifyAndSignal. That method runs
' HandleEntityChanged and then sets the caller's AutoResetEvent, so a thread waiting on that event
' can continue.
Imports System.Threading

Namespace DesignerUI
Partial Friend Class PagePropertiesControl

    Friend _isInitialized As Boolean
    Friend _isRefreshing As Boolean

    Friend _isModified As Boolean
    Friend _currentPage As TypedTreeNode

    Friend _pageTitle As String

    Friend Sub ResetPageTitle()
        ' Resetting restores the workspace's design-and-preview tab name, not an empty title.
        _pageTitle = DesignWorkspace.DesignAndPreviewTabName
    End Sub

    Friend Property PageTitle() As String
        Get
            Return _pageTitle
        End Get
        Set(ByVal Value As String)
            _pageTitle = Value
        End Set
    End Property

    Friend Property IsModified() As Boolean
        Get
            Return _isModified
        End Get
        Set(ByVal Value As Boolean)
            _isModified = Value

        End Set
    End Property

    Friend _isTabSelectionPending As Boolean

    Friend Sub NotifyAndSignal(ByVal obj As Object, ByVal e As EntityChangeEventArgs, ByRef AutoResetEventPointer As AutoResetEvent)
        HandleEntityChanged(obj, e)
        ' The event is set only after the change has been handled, so the waiting thread resumes
        ' with IsModified already updated.
        AutoResetEventPointer.Set()

    End Sub

    ''' <summary>
    ''' A change to the page shown (its file, bindings or layout, matched by path without case) or
    ''' to everything marks the page modified.
    ''' </summary>
    Private Sub HandleEntityChanged(ByVal obj As Object, ByVal e As EntityChangeEventArgs)
        ' With no page shown, no notification marks anything modified.
        If _currentPage Is Nothing Then Return
        Select Case e.Type
            Case EntityChangeEventArgs.EntityType.All
                IsModified = True
            Case EntityChangeEventArgs.EntityType.ASPXFile, EntityChangeEventArgs.EntityType.PageBindings, EntityChangeEventArgs.EntityType.PageLayout
                If String.Equals(e.Name, CStr(_currentPage.Tag), StringComparison.OrdinalIgnoreCase) Then IsModified = True
        End Select
    End Sub

    Friend Function ValidatePageChange(ByVal context As TypedTreeNode, ByVal page As Crownwood.DotNetMagic.Controls.TabPage) As Boolean


        ' Returns False for every context and page.
        Return False
    End Function


    Friend _lastActivatedAt As DateTime

    ''' <summary>
    ''' Shared, so a single value is seen by every instance.
    ''' </summary>
    Friend Shared _isSelectionEnabled As Boolean = True

End Class
End Namespace
