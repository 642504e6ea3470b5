' Stand-in for Crownwood.DotNetMagic.Controls (TabControl, TabPage, TreeControl, TitleBar) of the DotNetMagic
' library (outside library, not served by any registry), on the WinForms tab control, tab page, tree view and
' label.
Imports System.Runtime.CompilerServices
Imports Crownwood.DotNetMagic.Common

Namespace Crownwood.DotNetMagic.Controls

    Public Delegate Sub SelectTabHandler(ByVal sender As TabControl, ByVal oldPage As TabPage, ByVal newPage As TabPage)

    Public Class TabControl
        Inherits System.Windows.Forms.TabControl

        Private _selectedPage As TabPage
        Private _style As VisualStyle = VisualStyle.IDE
        Private _allowDragReorder As Boolean = True
        Private _boldSelectedPage As Boolean
        Private _idePixelArea As Boolean = True
        Private _officeDockSides As Boolean

        ''' <summary>Raised when another page becomes selected, with the page left and the page shown.</summary>
        Public Event SelectionChanged As SelectTabHandler

        ''' <summary>
        ''' Style, AllowDragReorder, BoldSelectedPage, IDEPixelArea and OfficeDockSides are only
        ''' stored in this stub, and the WinForms base draws the tabs the same whatever they hold.
        ''' DotNetMagic's control instead draws in the chosen style, lets tabs be dragged to a new
        ''' order and bolds the selected page's title.
        ''' </summary>
        Public Property Style() As VisualStyle
            Get
                Return _style
            End Get
            Set(ByVal value As VisualStyle)
                _style = value
            End Set
        End Property

        Public Property AllowDragReorder() As Boolean
            Get
                Return _allowDragReorder
            End Get
            Set(ByVal value As Boolean)
                _allowDragReorder = value
            End Set
        End Property

        Public Property BoldSelectedPage() As Boolean
            Get
                Return _boldSelectedPage
            End Get
            Set(ByVal value As Boolean)
                _boldSelectedPage = value
            End Set
        End Property

        Public Property IDEPixelArea() As Boolean
            Get
                Return _idePixelArea
            End Get
            Set(ByVal value As Boolean)
                _idePixelArea = value
            End Set
        End Property

        Public Property OfficeDockSides() As Boolean
            Get
                Return _officeDockSides
            End Get
            Set(ByVal value As Boolean)
                _officeDockSides = value
            End Set
        End Property

        ''' <summary>Tabs along the top (True) or the bottom (False).</summary>
        Public Property PositionTop() As Boolean
            Get
                Return Alignment <> TabAlignment.Bottom
            End Get
            Set(ByVal value As Boolean)
                Alignment = If(value, TabAlignment.Top, TabAlignment.Bottom)
            End Set
        End Property

        ''' <summary>Shows each page's ToolTip over its tab.</summary>
        Public Property TextTips() As Boolean
            Get
                Return ShowToolTips
            End Get
            Set(ByVal value As Boolean)
                ShowToolTips = value
            End Set
        End Property

        ''' <summary>The selected page, as this library's TabPage (with its Title).</summary>
        Public Shadows Property SelectedTab() As TabPage
            Get
                Return TryCast(MyBase.SelectedTab, TabPage)
            End Get
            Set(ByVal value As TabPage)
                MyBase.SelectedTab = value
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            Dim oldPage As TabPage = _selectedPage
            Dim newPage As TabPage = TryCast(SelectedTab, TabPage)
            _selectedPage = newPage
            If newPage IsNot Nothing AndAlso newPage.StartFocus IsNot Nothing AndAlso Not newPage.StartFocus.IsDisposed Then
                newPage.StartFocus.Focus()
            End If
            If oldPage IsNot newPage Then RaiseEvent SelectionChanged(Me, oldPage, newPage)
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If _selectedPage Is Nothing Then _selectedPage = TryCast(SelectedTab, TabPage)
        End Sub

    End Class

    Public Class TabPage
        Inherits System.Windows.Forms.TabPage

        Private _icon As Icon
        Private _startFocus As Control
        Private _inactiveBackColor As Color = Color.Empty
        Private _inactiveTextBackColor As Color = Color.Empty
        Private _inactiveTextColor As Color = Color.Empty
        Private _selectBackColor As Color = Color.Empty
        Private _selectTextBackColor As Color = Color.Empty
        Private _selectTextColor As Color = Color.Empty

        ''' <summary>The text of the tab.</summary>
        Public Property Title() As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property

        Public Property ToolTip() As String
            Get
                Return ToolTipText
            End Get
            Set(ByVal value As String)
                ToolTipText = value
            End Set
        End Property

        ''' <summary>Whether this is the selected page of its tab control; setting True selects it.</summary>
        Public Property Selected() As Boolean
            Get
                Dim owner As System.Windows.Forms.TabControl = TryCast(Parent, System.Windows.Forms.TabControl)
                Return owner IsNot Nothing AndAlso owner.SelectedTab Is Me
            End Get
            Set(ByVal value As Boolean)
                Dim owner As System.Windows.Forms.TabControl = TryCast(Parent, System.Windows.Forms.TabControl)
                If value AndAlso owner IsNot Nothing Then owner.SelectedTab = Me
            End Set
        End Property

        ''' <summary>The icon on the tab, kept in the owning tab control's image list.</summary>
        Public Property Icon() As Icon
            Get
                Return _icon
            End Get
            Set(ByVal value As Icon)
                _icon = value
                ApplyIcon()
            End Set
        End Property

        ''' <summary>The control that gets the focus when the page is selected.</summary>
        Public Property StartFocus() As Control
            Get
                Return _startFocus
            End Get
            Set(ByVal value As Control)
                _startFocus = value
            End Set
        End Property

        ''' <summary>
        ''' The six inactive and selected colours are only stored, and the stub's tabs never use
        ''' them. DotNetMagic's TabPage paints its tab with them.
        ''' </summary>
        Public Property InactiveBackColor() As Color
            Get
                Return _inactiveBackColor
            End Get
            Set(ByVal value As Color)
                _inactiveBackColor = value
            End Set
        End Property

        Public Property InactiveTextBackColor() As Color
            Get
                Return _inactiveTextBackColor
            End Get
            Set(ByVal value As Color)
                _inactiveTextBackColor = value
            End Set
        End Property

        Public Property InactiveTextColor() As Color
            Get
                Return _inactiveTextColor
            End Get
            Set(ByVal value As Color)
                _inactiveTextColor = value
            End Set
        End Property

        Public Property SelectBackColor() As Color
            Get
                Return _selectBackColor
            End Get
            Set(ByVal value As Color)
                _selectBackColor = value
            End Set
        End Property

        Public Property SelectTextBackColor() As Color
            Get
                Return _selectTextBackColor
            End Get
            Set(ByVal value As Color)
                _selectTextBackColor = value
            End Set
        End Property

        Public Property SelectTextColor() As Color
            Get
                Return _selectTextColor
            End Get
            Set(ByVal value As Color)
                _selectTextColor = value
            End Set
        End Property

        Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
            MyBase.OnParentChanged(e)
            ApplyIcon()
        End Sub

        Private Sub ApplyIcon()
            Dim owner As System.Windows.Forms.TabControl = TryCast(Parent, System.Windows.Forms.TabControl)
            If _icon Is Nothing OrElse owner Is Nothing Then
                If _icon Is Nothing AndAlso ("" & ImageKey).StartsWith("TabPageIcon") Then ImageKey = ""
                Return
            End If
            If owner.ImageList Is Nothing Then owner.ImageList = New ImageList()
            Dim key As String = "TabPageIcon" & RuntimeHelpers.GetHashCode(Me).ToString()
            If owner.ImageList.Images.ContainsKey(key) Then owner.ImageList.Images.RemoveByKey(key)
            owner.ImageList.Images.Add(key, _icon)
            ImageKey = key
        End Sub

    End Class

    ''' <summary>A tree of nodes.</summary>
    Public Class TreeControl
        Inherits TreeView
    End Class

    ''' <summary>A caption strip over a pane.</summary>
    Public Class TitleBar
        Inherits Label
    End Class

End Namespace
