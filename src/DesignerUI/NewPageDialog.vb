' A dialog for choosing a page template, wired in its constructor to browse, OK and panel-resize
' handlers. The scroll helpers move the template list by ScrollOffset, by one unit, or back to
' position 0. RefreshPageFolder selects a template and then runs the OK handler directly.
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.Tools

Namespace DesignerUI

Partial Friend Class NewPageDialog
    Inherits System.Windows.Forms.Form

    Friend ScrollOffset As Integer
    Friend IsLoaded As Boolean

    Friend TemplateIndex As Integer

    ''' <summary>
    ''' Shared by every dialog instance and hides the inherited Form.DefaultSize. It starts as an
    ''' empty Size (0, 0).
    ''' </summary>
    Friend Shared Shadows DefaultSize As New Size
    Friend Shared DefaultTemplateName As String = "Page with Header and Menu"

    Public Sub New()
        InitializeComponent()
        AddHandler BrowseFolderButtonControl.Click, AddressOf OnBrowseFolderClick
        AddHandler OkButtonControl.Click, AddressOf OnOkClick
        AddHandler TemplatesPanelControl.Resize, AddressOf OnTemplatesPanelResize
    End Sub

#Region "Template scrolling"

    Protected Sub RefreshPageFolder(ByVal item As PageTemplateItem)
        Me.SelectTemplate(item)
        ' Calls the OK handler directly with Nothing sender and args, so selecting a template
        ' commits it at once.
        Me.OnOkClick(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Two ScrollBy calls of one offset each, so with ScrollOffset 40 the list moves by -80 in
    ''' total. ScrollDownByOffset mirrors this with +80.
    ''' </summary>
    Protected Sub ScrollUpByOffset(ByVal item As PageTemplateItem)
        Me.ScrollBy(0 - ScrollOffset)
        Me.ScrollBy(0 - ScrollOffset)
    End Sub

    Protected Sub ScrollDownByOffset(ByVal item As PageTemplateItem)
        Me.ScrollBy(ScrollOffset)
        Me.ScrollBy(ScrollOffset)
    End Sub

    ''' <summary>
    ''' Single offset step. With ScrollOffset 40 this is ScrollBy(-40), and NudgeDown gives
    ''' ScrollBy(40).
    ''' </summary>
    Protected Sub NudgeUp(ByVal item As PageTemplateItem)
        Me.ScrollBy(0 - ScrollOffset)
    End Sub

    Protected Sub NudgeDown(ByVal item As PageTemplateItem)
        Me.ScrollBy(ScrollOffset)
    End Sub

    ''' <summary>
    ''' Moves by exactly one unit regardless of ScrollOffset.
    ''' </summary>
    Protected Sub ScrollUpOne(ByVal item As PageTemplateItem)
        Me.ScrollBy(-1)
    End Sub

    Protected Sub ScrollDownOne(ByVal item As PageTemplateItem)
        Me.ScrollBy(1)
    End Sub

    ''' <summary>
    ''' Returns the list to position 0 whatever the current scroll is.
    ''' </summary>
    Protected Sub ResetScroll(ByVal item As PageTemplateItem)
        Me.ScrollToPosition(0)
    End Sub

#End Region

    Private Sub OnHelpClick(ByVal sender As Object, ByVal e As EventArgs) Handles HelpButtonControl.Click
        HelpLauncher.ShowHelpTopic(Me, "NewPage")
    End Sub

End Class
End Namespace
