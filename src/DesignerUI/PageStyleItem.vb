Namespace DesignerUI

    ''' <summary>
    ''' One theme of the page style step: the theme's picture (ThemeImage, a file path or URL) with
    ''' its name beneath, framed when Selected. A click selects it, a double click selects and
    ''' accepts it, and the navigation keys are passed on to the step, which moves the selection.
    ''' </summary>
    Public Class PageStyleItem
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' StyleSelected comes from a click anywhere on the item (picture, label or the item's own
        ''' padding), so the step never has to care which child was hit.
        ''' </summary>
        Friend Event StyleSelected(ByVal sender As PageStyleItem)
        Friend Event StyleSelectedAndDoubleClicked(ByVal sender As PageStyleItem)
        Friend Event PageDownKey(ByVal page As PageStyleItem)
        Friend Event PageUpKey(ByVal page As PageStyleItem)
        Friend Event MoveDownKey(ByVal page As PageStyleItem)
        Friend Event MoveUpKey(ByVal page As PageStyleItem)
        Friend Event MoveRightKey(ByVal page As PageStyleItem)
        Friend Event MoveLeftKey(ByVal page As PageStyleItem)
        Friend Event HomeKey(ByVal page As PageStyleItem)
        Friend Event EndKey(ByVal page As PageStyleItem)
        ''' <summary>
        ''' GenericKey hands over the KeyEventArgs itself, so the step can read modifiers or set
        ''' Handled for any key that has no event of its own.
        ''' </summary>
        Friend Event GenericKey(ByVal page As PageStyleItem, ByVal key As System.Windows.Forms.KeyEventArgs)

        Friend WithEvents pbTheme As New PictureBox()
        Friend WithEvents lblThemeName As New Label()
        Private _selected As Boolean
        Private _themeImage As String

        Friend Sub New()
            ' With this size and padding, the picture gets 192 pixels of width and 170 - 8 - 20 =
            ' 142 of height; Zoom scales the image to fit inside that.
            Me.Size = New Size(200, 170)
            Me.Padding = New Padding(4)
            pbTheme.Dock = DockStyle.Fill
            pbTheme.SizeMode = PictureBoxSizeMode.Zoom
            lblThemeName.Dock = DockStyle.Bottom
            lblThemeName.Height = 20
            lblThemeName.TextAlign = ContentAlignment.MiddleCenter
            ' The Fill picture is added before the Bottom label because docking lays out
            ' later-added controls first. Reversed, the picture would take the whole area and the
            ' label would overlap it.
            Me.Controls.Add(pbTheme)
            Me.Controls.Add(lblThemeName)
            ' Selectable and TabStop let the item take focus, so Focus in the click handler works
            ' and key presses reach OnKeyDown.
            Me.SetStyle(ControlStyles.Selectable, True)
            Me.TabStop = True
        End Sub

        Friend Property ThemeName() As String
            Get
                Return lblThemeName.Text
            End Get
            Set(ByVal value As String)
                lblThemeName.Text = value
            End Set
        End Property

        ''' <summary>
        ''' The path or URL of the theme's picture; a picture that cannot be loaded leaves the box
        ''' empty.
        ''' </summary>
        Friend Property ThemeImage() As String
            Get
                Return _themeImage
            End Get
            Set(ByVal value As String)
                _themeImage = value
                ' A failure in FromFile or ImageLocation, such as a corrupt file or a bad URL, is
                ' caught here and ends with an empty picture.
                Try
                    If Not String.IsNullOrEmpty(value) Then
                        If IO.File.Exists(value) Then
                            pbTheme.Image = Image.FromFile(value)
                        Else
                            pbTheme.ImageLocation = value
                        End If
                    End If
                Catch ex As Exception
                    pbTheme.Image = Nothing
                End Try
            End Set
        End Property

        Friend Property Selected() As Boolean
            Get
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                _selected = value
                ' The highlight back colour shows only through the 4-pixel padding around the
                ' picture, which draws the frame. Setting Selected raises no event, so the step
                ' can move the selection without looping back.
                Me.BackColor = If(value, SystemColors.Highlight, SystemColors.Control)
                lblThemeName.ForeColor = If(value, SystemColors.HighlightText, SystemColors.ControlText)
            End Set
        End Property

        Private Sub Item_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pbTheme.Click, lblThemeName.Click, Me.Click
            ' Focus comes before the event so the item just chosen receives the next arrow key.
            Me.Focus()
            RaiseEvent StyleSelected(Me)
        End Sub

        Private Sub Item_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles pbTheme.DoubleClick, lblThemeName.DoubleClick, Me.DoubleClick
            RaiseEvent StyleSelectedAndDoubleClicked(Me)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            ' The arrow keys count as input keys whatever modifiers are held, because the mask
            ' removes them. Without this, the form would take the arrows for focus navigation and
            ' they would never reach OnKeyDown.
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            ' The base call raises KeyDown to any handlers before the item's own events are
            ' raised.
            MyBase.OnKeyDown(e)
            Select Case e.KeyCode
                Case Keys.PageDown : RaiseEvent PageDownKey(Me)
                Case Keys.PageUp : RaiseEvent PageUpKey(Me)
                Case Keys.Down : RaiseEvent MoveDownKey(Me)
                Case Keys.Up : RaiseEvent MoveUpKey(Me)
                Case Keys.Right : RaiseEvent MoveRightKey(Me)
                Case Keys.Left : RaiseEvent MoveLeftKey(Me)
                Case Keys.Home : RaiseEvent HomeKey(Me)
                Case Keys.End : RaiseEvent EndKey(Me)
                Case Else : RaiseEvent GenericKey(Me, e)
            End Select
        End Sub

    End Class

End Namespace
