Namespace DesignerUI.Main

    ''' <summary>
    ''' The main window's primary tabs: the start page and the open application.
    ''' </summary>
    Friend Class MainTabControl
        Inherits System.Windows.Forms.UserControl

        Friend ReadOnly tabctrlTabs As New Crownwood.DotNetMagic.Controls.TabControl()
        Friend ReadOnly tabpageStartPage As New Crownwood.DotNetMagic.Controls.TabPage()
        Friend ReadOnly tabpageApplication As New Crownwood.DotNetMagic.Controls.TabPage()
        ''' <summary>What the Start tab shows: recent applications, New Application, links.</summary>
        Friend ReadOnly startPage As New StartPageControl()

        Friend Sub New()
            tabpageStartPage.Title = "Start"
            tabpageStartPage.Name = "tabpageStartPage"
            startPage.Dock = DockStyle.Fill
            tabpageStartPage.Controls.Add(startPage)
            tabpageApplication.Title = "Application"
            tabpageApplication.Name = "tabpageApplication"
            tabctrlTabs.Dock = DockStyle.Fill
            tabctrlTabs.Controls.Add(tabpageStartPage)
            tabctrlTabs.Controls.Add(tabpageApplication)
            Me.Controls.Add(tabctrlTabs)
            AddHandler tabctrlTabs.SelectionChanged, AddressOf OnSelectionChanged
        End Sub

        ''' <summary>
        ''' The Start tab, when brought to the front, shows the recent applications and licence as
        ''' they are now (an application opened since is the recent one).
        ''' </summary>
        Private Sub OnSelectionChanged(ByVal sender As Crownwood.DotNetMagic.Controls.TabControl, ByVal oldPage As Crownwood.DotNetMagic.Controls.TabPage, ByVal newPage As Crownwood.DotNetMagic.Controls.TabPage)
            If newPage Is tabpageStartPage Then UpdateStartPage()
        End Sub

        ''' <summary>
        ''' The page now shown, in which the main window looks for the controls of the open page.
        ''' </summary>
        Friend Function GetSelectedPage() As Control
            Return tabctrlTabs.SelectedTab
        End Function

        ''' <summary>
        ''' Has the start page reload what it shows (licence, recent applications).
        ''' </summary>
        Friend Sub UpdateStartPage()
            startPage.FlushDirtyBit()
            For Each content As Control In tabpageStartPage.Controls
                content.Refresh()
            Next
        End Sub

        ''' <summary>
        ''' Brings the application tab to the front.
        ''' </summary>
        Friend Sub EditApplication()
            tabctrlTabs.SelectedTab = tabpageApplication
        End Sub

    End Class

    ''' <summary>
    ''' The tabs of the open page: its design, its layout source and its code customizations.
    ''' IsRefreshing is set while the tabs are being filled again.
    ''' </summary>
    Friend Class PagePropertiesTabControl
        Inherits Crownwood.DotNetMagic.Controls.TabControl

        Friend ReadOnly tabpageDesign As New Crownwood.DotNetMagic.Controls.TabPage()
        Friend ReadOnly tabpageSource As New Crownwood.DotNetMagic.Controls.TabPage()
        Friend ReadOnly tabpageCodeCustomizations As New Crownwood.DotNetMagic.Controls.TabPage()
        Private _isRefreshing As Boolean

        Friend Sub New()
            tabpageDesign.Title = "De&sign"
            tabpageDesign.Name = "tabpageDesign"
            tabpageSource.Title = "Source"
            tabpageSource.Name = "tabpageSource"
            tabpageCodeCustomizations.Title = "Code Customizations"
            tabpageCodeCustomizations.Name = "tabpageCodeCustomizations"
            Me.Controls.Add(tabpageDesign)
            Me.Controls.Add(tabpageSource)
            Me.Controls.Add(tabpageCodeCustomizations)
            AddHandler SelectionChanged, AddressOf OnSelectionChanged
        End Sub

        ' A page's HTML tab, brought to the front, shows the page as it is now; its Design tab
        ' works on the HTML tab's edits.
        Private Sub OnSelectionChanged(ByVal sender As Crownwood.DotNetMagic.Controls.TabControl, ByVal oldPage As Crownwood.DotNetMagic.Controls.TabPage, ByVal newPage As Crownwood.DotNetMagic.Controls.TabPage)
            If newPage Is tabpageSource Then WorkAreaManager.RefreshHtmlTab()
            If newPage Is tabpageDesign Then WorkAreaManager.TakeHtmlTabEdits()
        End Sub

        Friend Property IsRefreshing() As Boolean
            Get
                Return _isRefreshing
            End Get
            Set(ByVal value As Boolean)
                _isRefreshing = value
            End Set
        End Property

        ''' <summary>
        ''' Shows the Source (a page's HTML) tab in its place after Design, or takes it away.
        ''' </summary>
        Friend Sub ShowSourceTab(ByVal show As Boolean)
            If show AndAlso Not TabPages.Contains(tabpageSource) Then
                TabPages.Insert(1, tabpageSource)
            ElseIf Not show AndAlso TabPages.Contains(tabpageSource) Then
                TabPages.Remove(tabpageSource)
            End If
        End Sub

        ''' <summary>
        ''' Has the code customizations tab reload what it shows.
        ''' </summary>
        Friend Sub RefreshCodeCustomizationsTab()
            For Each content As Control In tabpageCodeCustomizations.Controls
                content.Refresh()
            Next
        End Sub

    End Class

End Namespace
