Namespace DesignerUI

    Partial Class GenerationSettingsForm

        ' Each panel type radio, like rbtnPage_Click, checks itself, takes its type as the chosen
        ' one and, when that differs from the selected type, makes it the selected one.

        Private Sub rbtnButtonPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPanelRadioControl.Click
            ' The string passed here is the panel type that ChoosePanel stores in ChosenPanelType,
            ' and then in SelectedPanelType when the two differ; each handler pairs its radio with
            ' one fixed type name.
            ChoosePanel(ButtonPanelRadioControl, "Button")
        End Sub

        Private Sub rbtnFooterPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FooterPanelRadioControl.Click
            ChoosePanel(FooterPanelRadioControl, "Footer")
        End Sub

        Private Sub rbtnHeaderPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeaderPanelRadioControl.Click
            ChoosePanel(HeaderPanelRadioControl, "Header")
        End Sub

        Private Sub rbtnMenuPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPanelRadioControl.Click
            ChoosePanel(MenuPanelRadioControl, "Menu")
        End Sub

        Private Sub rbtnPaginationPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PaginationPanelRadioControl.Click
            ChoosePanel(PaginationPanelRadioControl, "Pagination")
        End Sub

        Private Sub rbtnRageFilterPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RangeFilterPanelRadioControl.Click
            ChoosePanel(RangeFilterPanelRadioControl, "RangeFilter")
        End Sub

        Private Sub rbtnSearchPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchPanelRadioControl.Click
            ChoosePanel(SearchPanelRadioControl, "Search")
        End Sub

        Private Sub rbtnTablePanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TablePanelRadioControl.Click
            ChoosePanel(TablePanelRadioControl, "Table")
        End Sub

        ''' <summary>
        ''' Whatever the starting values, ChosenPanelType and SelectedPanelType are equal when this
        ''' returns. For example, with "Table" selected, a Footer click sets both to "Footer"; a
        ''' second Footer click finds them equal and skips SetPanelSelected.
        ''' </summary>
        Private Sub ChoosePanel(ByVal radio As RadioButton, ByVal panelType As String)
            radio.Checked = True
            ' The chosen type must be stored before the comparison, because SetPanelSelected
            ' copies ChosenPanelType, not the panelType argument.
            ChosenPanelType = panelType
            If ChosenPanelType <> SelectedPanelType Then
                SetPanelSelected()
            End If
        End Sub

        ''' <summary>The chosen panel type becomes the selected one.</summary>
        Private Sub SetPanelSelected()
            ' Reads ChosenPanelType as it stands, so a caller sets that field first, as
            ' ChoosePanel does.
            SelectedPanelType = ChosenPanelType
        End Sub

    End Class

End Namespace
