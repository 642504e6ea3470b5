Namespace DesignerUI
''' <summary>
''' Holds the tab page, dock style, name and flags for one editor tab; a control, so a form can
''' place it.
''' </summary>
Friend Class TabPageHost
    Inherits Control

    Friend ActiveTab As Crownwood.DotNetMagic.Controls.TabPage
    Friend IsCollapsed As Boolean = False
    Friend IsLoaded As Boolean = False
    Friend IsLocked As Boolean = False
    Friend Dock As DockStyle
    Friend TabText As String
    Friend ItemIndex As Integer = 0
    Friend Shared State As StateHolder
    Friend Shared Cache As CacheHolder

    ''' <summary>
    ''' State and Cache are Shared, so constructing any host replaces them for every existing
    ''' instance.
    ''' </summary>
    Friend Sub New()
        State = New StateHolder()
        Cache = New CacheHolder()
    End Sub

    Friend Event TabPageHandler As TabPageChangedHandler

    '
    ' Summary: Sets the TabPage associated with this object.
    Friend WriteOnly Property TabPage() As Crownwood.DotNetMagic.Controls.TabPage
        Set(ByVal Value As Crownwood.DotNetMagic.Controls.TabPage)
            ActiveTab = Value
        End Set
    End Property

    '
    ' Summary: Gets or sets the docking scheme.
    Friend Property TabDock() As DockStyle
        Get
            Return Dock
        End Get
        Set(ByVal value As DockStyle)
            Dock = value
        End Set
    End Property

    '
    ' Summary: Gets or sets the name associated with the tab.
    Friend Property TabName() As String
        Get
            Return TabText
        End Get
        Set(ByVal value As String)
            TabText = value
        End Set
    End Property

    Friend Class StateHolder
    End Class

    Friend Class CacheHolder
    End Class

    ''' <summary>
    ''' Raised with the tab control and the page that became current.
    ''' </summary>
    Friend Delegate Sub TabPageChangedHandler(ByVal sender As Crownwood.DotNetMagic.Controls.TabControl, ByVal newPage As Crownwood.DotNetMagic.Controls.TabPage)

End Class
End Namespace
