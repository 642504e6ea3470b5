' Specialises the data wizard to four pages: database server, tables, field and panel, and query.
' Validation, breadcrumb collection and jumps by name all cover just these four, in that order,
' and RepositionButtons hides the video button and closes the gap it leaves.
Namespace DesignerUI
  Partial Friend Class PageBuilderWizard

    Private Sub RepositionButtons()

      Me.video.Visible = False

      Dim videoLocation As System.Drawing.Point = Me.video.Location
      Dim helpLocation As System.Drawing.Point = Me.help.Location
      Dim cancelLocation As System.Drawing.Point = Me.cancel.Location
      Dim finishLocation As System.Drawing.Point = Me.finish.Location
      Dim nextLocation As System.Drawing.Point = Me.[next].Location
      Dim backLocation As System.Drawing.Point = Me.back.Location

      ' Each button takes its neighbour's old position: help moves into the video slot, cancel
      ' into help's, and so on through back, so no gap is left where the hidden button was.
      Me.help.Location = Me.video.Location
      Me.cancel.Location = helpLocation
      Me.finish.Location = cancelLocation
      Me.[next].Location = finishLocation
      Me.back.Location = nextLocation

    End Sub

    Protected Overrides Sub ValidateSteps(ByRef e As System.ComponentModel.CancelEventArgs)

      Dim wizardStep As PanelWizardStep
      Dim wizardSteps() As PanelWizardStep = {DatabaseServerPage, TablesPage, FieldAndPanelPage, QueryPage}

      For Each wizardStep In wizardSteps
        wizardStep.OnValidateStep(e)
        ' The first step that cancels is shown, and the steps after it are not validated.
        If e.Cancel Then
          JumpToStep(wizardStep)
          Exit For
        End If
      Next

    End Sub

    Friend Overrides Function GetQueryCrumbs() As ArrayList

      Dim uiStates As ArrayList = New ArrayList

      CollectCrumb(DatabaseServerStepName, uiStates)
      CollectCrumb(TablesStepName, uiStates)
      CollectCrumb(FieldAndPanelStepName, uiStates)
      CollectCrumb(QueryStepName, uiStates)

      Return uiStates

    End Function

    Friend Overrides Sub ApplyPendingJump()
      If PendingStep <> "" Then
        ' Names other than these four, such as SearchStepName, cause no jump.
        Select Case PendingStep
          Case DatabaseServerStepName
            JumpToStep(DatabaseServerPage)
          Case TablesStepName
            JumpToStep(TablesPage)
          Case FieldAndPanelStepName
            JumpToStep(FieldAndPanelPage)
          Case QueryStepName
            JumpToStep(QueryPage)
        End Select
      End If
    End Sub

  End Class

End Namespace
