Option Strict Off
Option Explicit On

Imports GalvaVik.DesignerUI.Main
Imports System.Drawing

Namespace DesignerUI
Partial Friend Class AddPanelFinishStep
    Inherits GalvaVik.DesignerUI.AddPanelBaseStep

#Region " Windows Form Designer generated code "

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        CalloutPicture.Image = MainForm.LoadImageResource("AddPanelFinish.gif")
        CalloutPicture.Location = GetPictureBoxPoint()
    End Sub

#End Region

    ''' <summary>
    ''' Centres the callout in the step. With the step at 765x457 and the box at 425x450, X = (765 -
    ''' 425) / 2 = 170 and Y = (457 - 450 - 20) / 2 = -6.5, which is negative, so Y becomes 20.
    ''' </summary>
    Private Function GetPictureBoxPoint() As Point
        Dim boxPoint As New Point

        ' Subtract the width of the image box from the width of the step and divide by two.
        ' This will put the image box in the middle of the step.
        boxPoint.X = (Me.Size.Width - CalloutPicture.Size.Width) / 2
        ' Keep the picture box on the screen.
        If boxPoint.X < 0 Then
            boxPoint.X = 0
        End If
        boxPoint.Y = (Me.Size.Height - CalloutPicture.Size.Height - 20) / 2
        ' Keep the picture box on the screen.
        If boxPoint.Y < 0 Then
            ' A negative Y is set to 20, not 0, which leaves a 20-pixel top margin.
            boxPoint.Y = 20
        End If

        Return boxPoint
    End Function

    ''' <summary>
    ''' Re-centre on every resize, since the position depends on the step size.
    ''' </summary>
    Private Sub AddPanelFinishStep_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        CalloutPicture.Location = GetPictureBoxPoint()
    End Sub

End Class
End Namespace
