' Shows one page template as a tile made of a label and a thumbnail, and turns user input on those
' child controls into events that each carry the tile itself. A containing list can use these
' events to select, open or move between tiles. Clicks and double clicks are passed on at once.
' Key presses and key downs on the children are swallowed, and navigation is acted on only when
' the key is released. The tile's catalog object is stored in Tag and read back through Model.
Option Explicit On 

Imports GalvaVik.Designer

Namespace DesignerUI

Partial Friend Class PageTemplateItem

    Friend Event Clicked As ClickedHandler
    Friend Event DoubleClicked As DoubleClickedHandler
    Friend Event PageDown As PageDownHandler
    Friend Event PageUp As PageUpHandler
    Friend Event ArrowDown As ArrowDownHandler
    Friend Event ArrowUp As ArrowUpHandler
    Friend Event ArrowLeft As ArrowLeftHandler
    Friend Event ArrowRight As ArrowRightHandler
    Friend Event Home As HomeHandler
    Friend Event [End] As EndHandler
    Friend Event ControlKeyPressed As ControlKeyHandler

    ''' <summary>
    ''' Every event passes the tile that raised it, so one handler can serve all tiles in a list.
    ''' </summary>
    Friend Delegate Sub ClickedHandler(ByVal pageItem As PageTemplateItem)

    Friend Delegate Sub DoubleClickedHandler(ByVal pageItem As PageTemplateItem)

    Friend Delegate Sub PageUpHandler(ByVal sender As PageTemplateItem)

    Friend Delegate Sub PageDownHandler(ByVal sender As PageTemplateItem)

    Friend Delegate Sub ArrowUpHandler(ByVal sender As PageTemplateItem)

    Friend Delegate Sub ArrowDownHandler(ByVal sender As PageTemplateItem)

    Friend Delegate Sub ArrowRightHandler(ByVal sender As PageTemplateItem)

    Friend Delegate Sub ArrowLeftHandler(ByVal sender As PageTemplateItem)

    Friend Delegate Sub HomeHandler(ByVal sender As PageTemplateItem)

    Friend Delegate Sub EndHandler(ByVal sender As PageTemplateItem)

    ''' <summary>
    ''' The key arguments are passed on so the listener can read which key was pressed together with
    ''' Ctrl.
    ''' </summary>
    Friend Delegate Sub ControlKeyHandler(ByVal sender As PageTemplateItem, ByVal key As KeyEventArgs)

    '**********************************************************************************************
    Friend Sub New()
        MyBase.New()

        'prevent the control from having scroll bars
        MyBase.VerticalScroll.Visible = False
        MyBase.HorizontalScroll.Visible = False

        'This call is required by the Win Form Designer.
        InitializeComponent()
    End Sub

    Private _ready As Boolean = False

    Friend ReadOnly Property IsMouseClicked() As Boolean
        Get
            Return _ready
        End Get
    End Property

    Friend ReadOnly Property Model() As GalvaVik.Designer.ButtonActionCatalog
        Get
            ' Tag must hold a ButtonActionCatalog or Nothing; any other object makes this cast
            ' throw InvalidCastException.
            Return CType(Tag, GalvaVik.Designer.ButtonActionCatalog)
        End Get
    End Property

    '****************************************************************************************
    'Handle clicks and double clicks
    '****************************************************************************************
    '**********************************************************************************************
    Private Sub lblClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles lblTemplateName.Click, pbxThumbnail.Click

        RaiseEvent Clicked(Me)
    End Sub
    '**********************************************************************************************
    Private Sub lblDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles lblTemplateName.DoubleClick, pbxThumbnail.DoubleClick

        RaiseEvent DoubleClicked(Me)

    End Sub
    '*******************************************************************************************
    Private Sub PageItem_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles lblTemplateName.KeyPress, pbxThumbnail.KeyPress, pnlContent.KeyPress
        e.Handled = True
    End Sub
    '*******************************************************************************************
    Private Sub PageItem_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles lblTemplateName.KeyDown, pbxThumbnail.KeyDown, pnlContent.KeyDown
        ' Together with the KeyPress handler, this keeps the children from reacting on key down,
        ' so holding a navigation key gives one event on release rather than repeated ones.
        e.Handled = True
    End Sub
    '*******************************************************************************************
    Private Sub PageItem_OnKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles lblTemplateName.KeyUp, pbxThumbnail.KeyUp, pnlContent.KeyUp

        ' KeyCode has no modifier bits, so Ctrl+Down still matches Keys.Down and raises ArrowDown,
        ' not ControlKeyPressed.
        Select Case e.KeyCode
            ' Keys.Next and Keys.Prior are the Page Down and Page Up keys.
            Case Keys.Next
                e.Handled = True
                RaiseEvent PageDown(Me)
            Case Keys.Prior
                e.Handled = True
                RaiseEvent PageUp(Me)
            Case Keys.Down
                e.Handled = True
                RaiseEvent ArrowDown(Me)
            Case Keys.Up
                e.Handled = True
                RaiseEvent ArrowUp(Me)
            Case Keys.Left
                e.Handled = True
                RaiseEvent ArrowLeft(Me)
            Case Keys.Right
                e.Handled = True
                RaiseEvent ArrowRight(Me)
            Case Keys.Home
                e.Handled = True
                RaiseEvent Home(Me)
            Case Keys.End
                e.Handled = True
                RaiseEvent [End](Me)
            Case Else
                ' Only Ctrl on its own qualifies: Ctrl+C raises ControlKeyPressed, while
                ' Ctrl+Shift+C or Alt+Ctrl+C raises nothing. Unlike the navigation keys, Handled
                ' is not set here, so the key event goes on to other handlers.
                If Not e.Alt AndAlso e.Control AndAlso Not e.Shift Then
                    RaiseEvent ControlKeyPressed(Me, e)
                End If
        End Select


    End Sub
End Class

End Namespace
