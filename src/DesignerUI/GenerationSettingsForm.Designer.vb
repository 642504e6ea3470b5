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



        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.SafePathLabelControl = New System.Windows.Forms.Label()
            Me.GenPathLabelControl = New System.Windows.Forms.Label()
            Me.LayoutPathLabelControl = New System.Windows.Forms.Label()
            Me.GenFilePathLabelControl = New System.Windows.Forms.Label()
            Me.CbfPathLabelControl = New System.Windows.Forms.Label()
            Me.GenFileNameLabelControl = New System.Windows.Forms.Label()
            Me.CbfLabelControl = New System.Windows.Forms.Label()
            Me.LayoutPageLabelControl = New System.Windows.Forms.Label()
            Me.FileInfoGroupBoxControl = New LineEditorControl()
            Me.TypeToolTipControl = New InfoIconControl()
            Me.CompDefGroupBoxControl = New LineEditorControl()
            Me.MainPanelControl = New System.Windows.Forms.Panel()
            Me.ButtonPanelRadioControl = New System.Windows.Forms.RadioButton()
            Me.FooterPanelRadioControl = New System.Windows.Forms.RadioButton()
            Me.HeaderPanelRadioControl = New System.Windows.Forms.RadioButton()
            Me.MenuPanelRadioControl = New System.Windows.Forms.RadioButton()
            Me.PaginationPanelRadioControl = New System.Windows.Forms.RadioButton()
            Me.RangeFilterPanelRadioControl = New System.Windows.Forms.RadioButton()
            Me.SearchPanelRadioControl = New System.Windows.Forms.RadioButton()
            Me.TablePanelRadioControl = New System.Windows.Forms.RadioButton()
            Me.UserControlRadioControl = New System.Windows.Forms.RadioButton()
            Me.PageRadioControl = New System.Windows.Forms.RadioButton()
            Me.SuspendLayout()
            '
            'SafePathLabelControl
            '
            Me.SafePathLabelControl.Name = "SafePathLabelControl"
            Me.SafePathLabelControl.Location = New System.Drawing.Point(8, 8)
            Me.SafePathLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.SafePathLabelControl.TabIndex = 0
            Me.SafePathLabelControl.Text = "Safe Path"
            Me.Controls.Add(Me.SafePathLabelControl)
            '
            'GenPathLabelControl
            '
            Me.GenPathLabelControl.Name = "GenPathLabelControl"
            Me.GenPathLabelControl.Location = New System.Drawing.Point(8, 34)
            Me.GenPathLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.GenPathLabelControl.TabIndex = 1
            Me.GenPathLabelControl.Text = "Gen Path"
            Me.Controls.Add(Me.GenPathLabelControl)
            '
            'LayoutPathLabelControl
            '
            Me.LayoutPathLabelControl.Name = "LayoutPathLabelControl"
            Me.LayoutPathLabelControl.Location = New System.Drawing.Point(8, 60)
            Me.LayoutPathLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.LayoutPathLabelControl.TabIndex = 2
            Me.LayoutPathLabelControl.Text = "Layout Path"
            Me.Controls.Add(Me.LayoutPathLabelControl)
            '
            'GenFilePathLabelControl
            '
            Me.GenFilePathLabelControl.Name = "GenFilePathLabelControl"
            Me.GenFilePathLabelControl.Location = New System.Drawing.Point(8, 86)
            Me.GenFilePathLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.GenFilePathLabelControl.TabIndex = 3
            Me.GenFilePathLabelControl.Text = "Gen File Path"
            Me.Controls.Add(Me.GenFilePathLabelControl)
            '
            'CbfPathLabelControl
            '
            Me.CbfPathLabelControl.Name = "CbfPathLabelControl"
            Me.CbfPathLabelControl.Location = New System.Drawing.Point(8, 112)
            Me.CbfPathLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.CbfPathLabelControl.TabIndex = 4
            Me.CbfPathLabelControl.Text = "Cbf Path"
            Me.Controls.Add(Me.CbfPathLabelControl)
            '
            'GenFileNameLabelControl
            '
            Me.GenFileNameLabelControl.Name = "GenFileNameLabelControl"
            Me.GenFileNameLabelControl.Location = New System.Drawing.Point(8, 138)
            Me.GenFileNameLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.GenFileNameLabelControl.TabIndex = 5
            Me.GenFileNameLabelControl.Text = "Gen File Name"
            Me.Controls.Add(Me.GenFileNameLabelControl)
            '
            'CbfLabelControl
            '
            Me.CbfLabelControl.Name = "CbfLabelControl"
            Me.CbfLabelControl.Location = New System.Drawing.Point(8, 164)
            Me.CbfLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.CbfLabelControl.TabIndex = 6
            Me.CbfLabelControl.Text = "Cbf"
            Me.Controls.Add(Me.CbfLabelControl)
            '
            'LayoutPageLabelControl
            '
            Me.LayoutPageLabelControl.Name = "LayoutPageLabelControl"
            Me.LayoutPageLabelControl.Location = New System.Drawing.Point(8, 190)
            Me.LayoutPageLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.LayoutPageLabelControl.TabIndex = 7
            Me.LayoutPageLabelControl.Text = "Layout Page"
            Me.Controls.Add(Me.LayoutPageLabelControl)
            '
            'FileInfoGroupBoxControl
            '
            Me.FileInfoGroupBoxControl.Name = "FileInfoGroupBoxControl"
            Me.FileInfoGroupBoxControl.Location = New System.Drawing.Point(8, 216)
            Me.FileInfoGroupBoxControl.Size = New System.Drawing.Size(320, 96)
            Me.FileInfoGroupBoxControl.TabIndex = 8
            Me.Controls.Add(Me.FileInfoGroupBoxControl)
            '
            'TypeToolTipControl
            '
            Me.TypeToolTipControl.Name = "TypeToolTipControl"
            Me.TypeToolTipControl.Location = New System.Drawing.Point(8, 318)
            Me.TypeToolTipControl.Size = New System.Drawing.Size(16, 16)
            Me.TypeToolTipControl.TabIndex = 9
            Me.Controls.Add(Me.TypeToolTipControl)
            '
            'CompDefGroupBoxControl
            '
            Me.CompDefGroupBoxControl.Name = "CompDefGroupBoxControl"
            Me.CompDefGroupBoxControl.Location = New System.Drawing.Point(8, 340)
            Me.CompDefGroupBoxControl.Size = New System.Drawing.Size(320, 96)
            Me.CompDefGroupBoxControl.TabIndex = 10
            Me.Controls.Add(Me.CompDefGroupBoxControl)
            '
            'MainPanelControl
            '
            Me.MainPanelControl.Name = "MainPanelControl"
            Me.MainPanelControl.Location = New System.Drawing.Point(8, 442)
            Me.MainPanelControl.Size = New System.Drawing.Size(320, 96)
            Me.MainPanelControl.TabIndex = 11
            Me.Controls.Add(Me.MainPanelControl)
            '
            'ButtonPanelRadioControl
            '
            Me.ButtonPanelRadioControl.Name = "ButtonPanelRadioControl"
            Me.ButtonPanelRadioControl.Location = New System.Drawing.Point(8, 544)
            Me.ButtonPanelRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.ButtonPanelRadioControl.TabIndex = 12
            Me.ButtonPanelRadioControl.Text = "Button Panel"
            Me.Controls.Add(Me.ButtonPanelRadioControl)
            '
            'FooterPanelRadioControl
            '
            Me.FooterPanelRadioControl.Name = "FooterPanelRadioControl"
            Me.FooterPanelRadioControl.Location = New System.Drawing.Point(8, 570)
            Me.FooterPanelRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.FooterPanelRadioControl.TabIndex = 13
            Me.FooterPanelRadioControl.Text = "Footer Panel"
            Me.Controls.Add(Me.FooterPanelRadioControl)
            '
            'HeaderPanelRadioControl
            '
            Me.HeaderPanelRadioControl.Name = "HeaderPanelRadioControl"
            Me.HeaderPanelRadioControl.Location = New System.Drawing.Point(8, 596)
            Me.HeaderPanelRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.HeaderPanelRadioControl.TabIndex = 14
            Me.HeaderPanelRadioControl.Text = "Header Panel"
            Me.Controls.Add(Me.HeaderPanelRadioControl)
            '
            'MenuPanelRadioControl
            '
            Me.MenuPanelRadioControl.Name = "MenuPanelRadioControl"
            Me.MenuPanelRadioControl.Location = New System.Drawing.Point(8, 622)
            Me.MenuPanelRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.MenuPanelRadioControl.TabIndex = 15
            Me.MenuPanelRadioControl.Text = "Menu Panel"
            Me.Controls.Add(Me.MenuPanelRadioControl)
            '
            'PaginationPanelRadioControl
            '
            Me.PaginationPanelRadioControl.Name = "PaginationPanelRadioControl"
            Me.PaginationPanelRadioControl.Location = New System.Drawing.Point(8, 648)
            Me.PaginationPanelRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.PaginationPanelRadioControl.TabIndex = 16
            Me.PaginationPanelRadioControl.Text = "Pagination Panel"
            Me.Controls.Add(Me.PaginationPanelRadioControl)
            '
            'RangeFilterPanelRadioControl
            '
            Me.RangeFilterPanelRadioControl.Name = "RangeFilterPanelRadioControl"
            Me.RangeFilterPanelRadioControl.Location = New System.Drawing.Point(8, 674)
            Me.RangeFilterPanelRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.RangeFilterPanelRadioControl.TabIndex = 17
            Me.RangeFilterPanelRadioControl.Text = "Range Filter Panel"
            Me.Controls.Add(Me.RangeFilterPanelRadioControl)
            '
            'SearchPanelRadioControl
            '
            Me.SearchPanelRadioControl.Name = "SearchPanelRadioControl"
            Me.SearchPanelRadioControl.Location = New System.Drawing.Point(8, 700)
            Me.SearchPanelRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.SearchPanelRadioControl.TabIndex = 18
            Me.SearchPanelRadioControl.Text = "Search Panel"
            Me.Controls.Add(Me.SearchPanelRadioControl)
            '
            'TablePanelRadioControl
            '
            Me.TablePanelRadioControl.Name = "TablePanelRadioControl"
            Me.TablePanelRadioControl.Location = New System.Drawing.Point(8, 726)
            Me.TablePanelRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.TablePanelRadioControl.TabIndex = 19
            Me.TablePanelRadioControl.Text = "Table Panel"
            Me.Controls.Add(Me.TablePanelRadioControl)
            '
            'UserControlRadioControl
            '
            Me.UserControlRadioControl.Name = "UserControlRadioControl"
            Me.UserControlRadioControl.Location = New System.Drawing.Point(8, 752)
            Me.UserControlRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.UserControlRadioControl.TabIndex = 20
            Me.UserControlRadioControl.Text = "User Control"
            Me.Controls.Add(Me.UserControlRadioControl)
            '
            'PageRadioControl
            '
            Me.PageRadioControl.Name = "PageRadioControl"
            Me.PageRadioControl.Location = New System.Drawing.Point(8, 778)
            Me.PageRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.PageRadioControl.TabIndex = 21
            Me.PageRadioControl.Text = "Page"
            Me.Controls.Add(Me.PageRadioControl)
            '
            'GenerationSettingsForm
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 640)
            Me.Name = "GenerationSettingsForm"
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
