#Region "Imports statements"

Imports BaseClasses.Utils
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

#End Region

Namespace DesignerUI

    Partial Class GenerationSettingsForm
        Inherits TagBinderBase
        Friend SelectedPanelType As String
        Friend Const VbExtension As String = ".vb"
        Friend Const CsExtension As String = ".cs"
        Friend ChosenPanelType As String

#Region " Windows Form Designer generated code "

        Friend Components As System.ComponentModel.IContainer
        Friend WithEvents SafePathLabelControl As System.Windows.Forms.Label
        Friend WithEvents GenPathLabelControl As System.Windows.Forms.Label
        Friend WithEvents LayoutPathLabelControl As System.Windows.Forms.Label
        Friend WithEvents GenFilePathLabelControl As System.Windows.Forms.Label
        Friend WithEvents CbfPathLabelControl As System.Windows.Forms.Label
        Friend WithEvents GenFileNameLabelControl As System.Windows.Forms.Label
        Friend WithEvents CbfLabelControl As System.Windows.Forms.Label
        Friend WithEvents LayoutPageLabelControl As System.Windows.Forms.Label
        Friend WithEvents FileInfoGroupBoxControl As LineEditorControl
        Friend WithEvents TypeToolTipControl As InfoIconControl
        Friend WithEvents CompDefGroupBoxControl As LineEditorControl
        Friend WithEvents MainPanelControl As System.Windows.Forms.Panel
        Friend WithEvents ButtonPanelRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents FooterPanelRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents HeaderPanelRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents MenuPanelRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents PaginationPanelRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents RangeFilterPanelRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents SearchPanelRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents TablePanelRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents UserControlRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents PageRadioControl As System.Windows.Forms.RadioButton

#End Region

        Friend Sub New()
            InitializeComponent()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Sub AdjustPanelExtension()

            Select Case SelectedPanelType

                Case "Button"
                    rbtnButtonPanel_Click(Nothing, Nothing)
                    Exit Select

                Case "Footer"
                    rbtnFooterPanel_Click(Nothing, Nothing)
                    Exit Select

                Case "Header"
                    rbtnHeaderPanel_Click(Nothing, Nothing)
                    Exit Select

                Case "Menu"
                    rbtnMenuPanel_Click(Nothing, Nothing)
                    Exit Select

                Case "Page"
                    rbtnPage_Click(Nothing, Nothing)
                    Exit Select

                Case "Pagination"
                    rbtnPaginationPanel_Click(Nothing, Nothing)
                    Exit Select

                Case "RangeFilter"
                    rbtnRageFilterPanel_Click(Nothing, Nothing)
                    Exit Select

                Case "Search"
                    rbtnSearchPanel_Click(Nothing, Nothing)
                    Exit Select

                Case "Table"
                    rbtnTablePanel_Click(Nothing, Nothing)
                    Exit Select

                Case "UserControl"
                    rbtnUserControl_Click(Nothing, Nothing)

            End Select

        End Sub

        Private Sub rbtnPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PageRadioControl.Click
            PageRadioControl.Checked = True

            ChosenPanelType = "Page"

            If ChosenPanelType <> SelectedPanelType Then
                SetPanelSelected()
            End If
        End Sub

        Private Sub rbtnUserControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserControlRadioControl.Click
            UserControlRadioControl.Checked = True

            ChosenPanelType = "UserControl"

            If ChosenPanelType <> SelectedPanelType Then
                SetPanelSelected()
            End If
        End Sub


    End Class

End Namespace
