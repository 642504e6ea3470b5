Option Strict On
Option Explicit On

Namespace DesignerUI
Partial Friend Class ThemeWizardStep

    ''' <summary>
    ''' Moves the highlight by delta themes. A move past either end keeps the current theme
    ''' highlighted instead of wrapping.
    ''' </summary>
    Friend Sub ScrollBy(ByVal delta As Integer)
        ScrollTo(HighlightedIndex() + delta)
    End Sub

    ''' <summary>Highlights the theme at position and scrolls it into view; other positions keep the current one.</summary>
    Friend Sub ScrollTo(ByVal position As Integer)
        Dim current As Integer = HighlightedIndex()
        If position < 0 OrElse position >= ThemesPanelField.Controls.Count Then position = current
        If position < 0 Then Return
        For i As Integer = 0 To ThemesPanelField.Controls.Count - 1
            Dim item As PageItemControl = TryCast(ThemesPanelField.Controls(i), PageItemControl)
            If item IsNot Nothing Then item.IsHighlighted = (i = position)
        Next
        ThemesPanelField.ScrollControlIntoView(ThemesPanelField.Controls(position))
    End Sub

    Protected Sub MoveEnd(ByVal e As PageItemControl)
        Me.ScrollTo(ThemesPanelField.Controls.Count - 1)
    End Sub

    ''' <summary>
    ''' Ctrl+letter highlights the next theme after the current one whose title starts with that
    ''' uppercase letter, wrapping to the first match.
    ''' </summary>
    Private Sub OnTabControlKeyDown(ByVal sender As PageItemControl, ByVal e As KeyEventArgs)
        If e.KeyCode < Keys.A OrElse e.KeyCode > Keys.Z Then Return
        e.Handled = True
        Dim letter As String = ChrW(e.KeyCode).ToString()
        Dim current As Integer = HighlightedIndex()
        Dim first As Integer = -1
        For i As Integer = 0 To ThemesPanelField.Controls.Count - 1
            Dim item As PageItemControl = TryCast(ThemesPanelField.Controls(i), PageItemControl)
            If item Is Nothing OrElse item.Title Is Nothing OrElse Not item.Title.StartsWith(letter) Then Continue For
            If first < 0 AndAlso i <> current Then first = i
            If i > current Then
                ScrollTo(i)
                Return
            End If
        Next
        If first >= 0 Then ScrollTo(first)
    End Sub

    ''' <summary>
    ''' Processes the theme change while the build dialog runs, as AppWizard.ProcessThemeChange
    ''' does: the step's validation is run again and its result is not read.
    ''' </summary>
    Private Sub HandleBuildDialog(ByVal buildDlg As Designer.BuildProgressForm)
        Me.OnValidateStep(New System.ComponentModel.CancelEventArgs(False))
    End Sub

    ''' <summary>Position of the highlighted theme; -1 when none is.</summary>
    Private Function HighlightedIndex() As Integer
        For i As Integer = 0 To ThemesPanelField.Controls.Count - 1
            Dim item As PageItemControl = TryCast(ThemesPanelField.Controls(i), PageItemControl)
            If item IsNot Nothing AndAlso item.IsHighlighted Then Return i
        Next
        Return -1
    End Function

End Class
End Namespace
