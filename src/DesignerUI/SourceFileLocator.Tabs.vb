Namespace DesignerUI

    Partial Friend Class SourceFileLocator

        ''' <summary>
        ''' Brings a tab of the main window to the front: the Start Page, one of the open page's
        ''' tabs (the page and controls classes are edited on Code Customizations), or the Code
        ''' Telescope, whose tab is made on first use.
        ''' </summary>
        Friend Shared Sub SelectPrimaryTab(ByVal tab As PrimaryTabs)
            Dim frmMain As Main.MainForm = Main.MainForm.Instance
            Dim mainTabs As Main.MainTabControl = frmMain.objMainTabControl
            Dim pageTabs As Main.PagePropertiesTabControl = frmMain.objPagePropertiesTabControl
            Select Case tab
                Case PrimaryTabs.Start
                    mainTabs.tabctrlTabs.SelectedTab = mainTabs.tabpageStartPage
                Case PrimaryTabs.Design
                    mainTabs.tabctrlTabs.SelectedTab = mainTabs.tabpageApplication
                    pageTabs.SelectedTab = pageTabs.tabpageDesign
                Case PrimaryTabs.Layout
                    mainTabs.tabctrlTabs.SelectedTab = mainTabs.tabpageApplication
                    pageTabs.SelectedTab = pageTabs.tabpageSource
                Case PrimaryTabs.PageClass, PrimaryTabs.ControlClass
                    mainTabs.tabctrlTabs.SelectedTab = mainTabs.tabpageApplication
                    pageTabs.SelectedTab = pageTabs.tabpageCodeCustomizations
                Case PrimaryTabs.CodeTelescope
                    ' A tab made for another main window (one that has closed) is made again.
                    If IsNothing(_codeTelescopeTab) OrElse Not mainTabs.tabctrlTabs.Controls.Contains(_codeTelescopeTab) Then
                        _codeTelescopeTab = New Crownwood.DotNetMagic.Controls.TabPage()
                        _codeTelescopeTab.Title = "Code Telescope"
                        _codeTelescopeTab.Name = "tabpageCodeTelescope"
                        Dim telescope As New CodeTelescopeControl()
                        telescope.Dock = DockStyle.Fill
                        _codeTelescopeTab.Controls.Add(telescope)
                        mainTabs.tabctrlTabs.Controls.Add(_codeTelescopeTab)
                    Else
                        ' The tree shows the application open now.
                        CType(_codeTelescopeTab.Controls(0), CodeTelescopeControl).LoadApplicationCode()
                    End If
                    mainTabs.tabctrlTabs.SelectedTab = _codeTelescopeTab
            End Select
        End Sub

        Private Shared _codeTelescopeTab As Crownwood.DotNetMagic.Controls.TabPage

    End Class

End Namespace
