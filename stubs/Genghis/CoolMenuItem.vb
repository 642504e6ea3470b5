' Stand-in for Genghis.Windows.Forms.CoolMenuItem of the Genghis library (outside library, not served by any
' registry): a MenuItem that also shows an Image. An item with an image draws itself (image, text, shortcut);
' one without is drawn as a plain MenuItem.
Namespace Genghis.Windows.Forms

    Public Class CoolMenuItem
        Inherits System.Windows.Forms.MenuItem

        Private Const ImageSize As Integer = 16
        Private Const Gap As Integer = 4
        Private _image As Image

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub

        ''' <summary>The picture shown to the left of the text; setting one makes the item draw itself.</summary>
        Public Property Image() As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                _image = value
                RemoveHandler MeasureItem, AddressOf MeasureImageItem
                OwnerDraw = value IsNot Nothing AndAlso Text <> "-"
                ' Its size comes from a MeasureItem handler: Mono asks an owner-drawn item for its size only through one.
                If OwnerDraw Then AddHandler MeasureItem, AddressOf MeasureImageItem
            End Set
        End Property

        Private Function ShortcutText() As String
            If Not ShowShortcut OrElse Shortcut = System.Windows.Forms.Shortcut.None Then Return ""
            Return TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(CType(Shortcut, Keys))
        End Function

        Private Sub MeasureImageItem(ByVal sender As Object, ByVal e As MeasureItemEventArgs)
            Dim font As Font = SystemInformation.MenuFont
            Dim label As String = Text.Replace("&", "") & If(ShortcutText() = "", "", "    " & ShortcutText())
            Dim textSize As SizeF = e.Graphics.MeasureString(label, font)
            e.ItemWidth = Gap + ImageSize + Gap * 3 + CInt(Math.Ceiling(textSize.Width))
            e.ItemHeight = Math.Max(ImageSize + Gap, CInt(Math.Ceiling(textSize.Height)) + Gap)
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            MyBase.OnDrawItem(e)
            Dim selected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
            Dim back As Color = If(selected AndAlso Enabled, SystemColors.Highlight, SystemColors.Menu)
            Dim fore As Color = If(Not Enabled, SystemColors.GrayText, If(selected, SystemColors.HighlightText, SystemColors.MenuText))
            Using b As New SolidBrush(back)
                e.Graphics.FillRectangle(b, e.Bounds)
            End Using
            Dim textBounds As RectangleF = e.Bounds
            ' On the menu bar the item keeps the width of its text, so only the text is drawn there.
            If Not TypeOf Parent Is MainMenu Then
                Dim imageTop As Integer = e.Bounds.Top + (e.Bounds.Height - ImageSize) \ 2
                Dim imageBounds As New Rectangle(e.Bounds.Left + Gap, imageTop, ImageSize, ImageSize)
                If Enabled Then
                    e.Graphics.DrawImage(_image, imageBounds)
                Else
                    ControlPaint.DrawImageDisabled(e.Graphics, _image, imageBounds.Left, imageBounds.Top, back)
                End If
                If Checked Then ControlPaint.DrawBorder(e.Graphics, Rectangle.Inflate(imageBounds, 1, 1), fore, ButtonBorderStyle.Solid)
                textBounds = New RectangleF(imageBounds.Right + Gap * 2, e.Bounds.Top, e.Bounds.Right - imageBounds.Right - Gap * 3, e.Bounds.Height)
            End If
            Using sf As New StringFormat(), brush As New SolidBrush(fore)
                sf.LineAlignment = StringAlignment.Center
                sf.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show
                If TypeOf Parent Is MainMenu Then sf.Alignment = StringAlignment.Center
                e.Graphics.DrawString(Text, SystemInformation.MenuFont, brush, textBounds, sf)
                ' (An empty string is not drawn: Mono's libgdiplus then loses the text of the whole window.)
                Dim keys As String = ShortcutText()
                If keys <> "" Then
                    sf.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(keys, SystemInformation.MenuFont, brush, textBounds, sf)
                End If
            End Using
        End Sub

    End Class

End Namespace
