' A list item that shows a name label and an image, and turns input on them into its own events so
' the list holding it can move selection and react. Clicking the label or image raises Clicked and
' then takes focus; double-clicking raises DoubleClicked. Navigation keys act on key release, each
' raising its matching event such as Up or PageDown. Other keys pressed with Ctrl alone raise
' CtrlKeyPressed. KeyDown and KeyPress are swallowed on the label, image, theme panel and filler.
' NamedValue pairs display text with a value and orders by the value.
Partial Friend Class PageItemControl

    ''' <summary>
    ''' These Friend fields back IsReady, IsHighlighted and Title; the two read-only properties can
    ''' change only by writing their fields directly.
    ''' </summary>
    Friend IsReadyFlag As Boolean
    Friend IsHighlightedFlag As Boolean
    Friend TitleText As String

    Friend Delegate Sub SelectHandler(ByVal pageItem As PageItemControl)
    Friend Delegate Sub ActivateHandler(ByVal pageItem As PageItemControl)
    Friend Delegate Sub PageUpHandler(ByVal sender As PageItemControl)
    Friend Delegate Sub PageDownHandler(ByVal sender As PageItemControl)
    Friend Delegate Sub UpHandler(ByVal sender As PageItemControl)
    Friend Delegate Sub DownHandler(ByVal sender As PageItemControl)
    Friend Delegate Sub RightHandler(ByVal sender As PageItemControl)
    Friend Delegate Sub LeftHandler(ByVal sender As PageItemControl)
    Friend Delegate Sub HomeHandler(ByVal sender As PageItemControl)
    Friend Delegate Sub EndHandler(ByVal sender As PageItemControl)
    Friend Delegate Sub CtrlKeyHandler(ByVal sender As PageItemControl, ByVal key As System.Windows.Forms.KeyEventArgs)
    Friend Delegate Sub ClickHandler(ByVal item As PageItemControl)
    Friend Delegate Sub DoubleClickHandler(ByVal item As PageItemControl)
    Friend Delegate Sub ChangedHandler2(ByVal item As PageItemControl)

    Friend Event Selected As SelectHandler
    Friend Event Activated As ActivateHandler
    Friend Event PageUp As PageUpHandler
    Friend Event PageDown As PageDownHandler
    Friend Event Up As UpHandler
    Friend Event Down As DownHandler
    ''' <summary>
    ''' Shadows hides the base members named Right and Left, so through a PageItemControl reference
    ''' these names mean the events.
    ''' </summary>
    Friend Shadows Event Right As RightHandler
    Friend Shadows Event Left As LeftHandler
    Friend Event Home As HomeHandler
    ''' <summary>
    ''' End is a keyword, hence the brackets here and at the RaiseEvent.
    ''' </summary>
    Friend Event [End] As EndHandler

    Friend Event CtrlKeyPressed As CtrlKeyHandler

    Friend ReadOnly Property IsReady() As Boolean
        Get
            Return IsReadyFlag
        End Get
    End Property

    Friend Property IsHighlighted() As Boolean
        Get
            Return IsHighlightedFlag
        End Get
        Set(ByVal value As Boolean)
            IsHighlightedFlag = value
        End Set
    End Property

    Friend ReadOnly Property Title() As String
        Get
            Return TitleText
        End Get
    End Property

    Friend Event Clicked As ClickHandler
    Friend Event DoubleClicked As DoubleClickHandler

#Region " Value Changed event "

    Friend Event Changed As ChangedHandler2

#End Region

    Private Sub ThemeName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblThemeName.Click
        ' The cast needs Parent to be a Panel or Nothing; any other parent throws before Clicked
        ' is raised.
        Dim parentPanel As Panel = CType(Me.Parent, Panel)
        RaiseEvent Clicked(Me)
        ' Focus comes after the event, so Clicked handlers run before the item takes focus.
        Me.Focus()
    End Sub

    Private Sub ThemeImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxThemeImage.Click
        Dim parentPanel As Panel = CType(Me.Parent, Panel)
        RaiseEvent Clicked(Me)
        Me.Focus()
    End Sub

    Private Sub ThemeName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblThemeName.DoubleClick
        RaiseEvent DoubleClicked(Me)
    End Sub

    Private Sub ThemeImage_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxThemeImage.DoubleClick
        RaiseEvent DoubleClicked(Me)
    End Sub

    Private Sub KeyDownEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lblThemeName.KeyDown, pbxThemeImage.KeyDown, pnlTheme.KeyDown, lblFiller.KeyDown
        ' Key presses are swallowed on the way down, and navigation runs at key-up, so a held key
        ' raises its event once, on release.
        e.Handled = True
    End Sub

    Private Sub KeyUpEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lblThemeName.KeyUp, pbxThemeImage.KeyUp, pnlTheme.KeyUp, lblFiller.KeyUp
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.PageDown
                e.Handled = True
                RaiseEvent PageDown(Me)
            Case System.Windows.Forms.Keys.PageUp
                e.Handled = True
                RaiseEvent PageUp(Me)
            Case System.Windows.Forms.Keys.Down
                e.Handled = True
                RaiseEvent Down(Me)
            Case System.Windows.Forms.Keys.Up
                e.Handled = True
                RaiseEvent Up(Me)
            Case System.Windows.Forms.Keys.Left
                e.Handled = True
                RaiseEvent Left(Me)
            Case System.Windows.Forms.Keys.Right
                e.Handled = True
                RaiseEvent Right(Me)
            Case System.Windows.Forms.Keys.Home
                e.Handled = True
                RaiseEvent Home(Me)
            Case System.Windows.Forms.Keys.End
                e.Handled = True
                RaiseEvent [End](Me)
            Case Else
                ' Only Ctrl without Alt or Shift gets through: Ctrl+C raises CtrlKeyPressed, while
                ' Ctrl+Shift+C raises nothing. Handled is left to the handler, which receives the
                ' same args.
                If (Not e.Alt) AndAlso e.Control AndAlso (Not e.Shift) Then
                    RaiseEvent CtrlKeyPressed(Me, e)
                End If
        End Select
    End Sub

    Private Sub KeyPressEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lblThemeName.KeyPress, pbxThemeImage.KeyPress, pnlTheme.KeyPress, lblFiller.KeyPress
        e.Handled = True ' if we don't do this, then when you arrow down, you'll get a long drawn out beeep sound.
    End Sub

End Class

Friend Class NamedValue
    Implements IComparable

    Friend TextValue As String
    Friend ItemValue As String

    Friend Sub New(ByVal initialText As String, ByVal initialValue As String)
        Me.Text = initialText
        Me.Value = initialValue
    End Sub

    Friend Property Text() As String
        Get
            Return TextValue
        End Get
        Set(ByVal value As String)
            TextValue = value
        End Set
    End Property

    Friend Property Value() As String
        Get
            Return ItemValue
        End Get
        Set(ByVal newValue As String)
            ItemValue = newValue
        End Set
    End Property

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' The type match is exact, so a subclass instance or any other type makes this item
        ' compare as greater and return 1. obj must not be Nothing, since GetType is called on it.
        If (obj.GetType Is Me.GetType) Then
            Dim other As NamedValue = CType(obj, NamedValue)
            ' Ordering uses Value only, with String.CompareTo's culture-aware rules, and Text is
            ' ignored, so items with equal values compare as 0. Values "b" and "a" give a positive
            ' result. Me.Value must not be Nothing.
            Return Me.Value.CompareTo(other.Value)
        End If
        Return 1
    End Function

    Public Function CompareByValue(ByVal item As NamedValue) As Integer
        ' This is the typed variant with no type check; item must not be Nothing, and Me.Value
        ' must be set.
        Return Me.Value.CompareTo(item.Value)
    End Function

End Class
