' Runs a settings panel in which three clickable headers switch one shared page area between three
' pages, showing one at a time. The constructor labels and wires the headers first, then moves the
' pages into the area and shows the layout file page. Each header click is resolved to its header
' before ShowPage is called.
Namespace DesignerUI

Partial Class LayoutFileSettingsPanel

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
        InitializeHeaders()
        InitializePages()
    End Sub

    ''' <summary>Each header names its page; clicking a header or its text shows that page.</summary>
    Private Sub InitializeHeaders()
        LayoutFileHeaderView.LineTextField.Text = "Layout File"
        ComponentBindingHeaderView.LineTextField.Text = "Component Binding"
        GeneratedFilesHeaderView.LineTextField.Text = "Generated Files"
        For Each header As LineEditorControl In New LineEditorControl() {LayoutFileHeaderView, ComponentBindingHeaderView, GeneratedFilesHeaderView}
            AddHandler header.Click, AddressOf OnHeaderClick
            ' The inner text field is wired as well, because a click on a child control raises
            ' only that child's Click event, not the header's.
            AddHandler header.LineTextField.Click, AddressOf OnHeaderClick
        Next
    End Sub

    ''' <summary>The pages fill the page area one at a time; the layout file page shows first.</summary>
    Private Sub InitializePages()
        For Each page As Control In New Control() {FilePageView, ComponentBindingPageView, GeneratedFilesPageView}
            ' Each page leaves the panel's own controls so that ShowPage, which walks only the
            ' page area, finds it there.
            Me.Controls.Remove(page)
            page.Dock = DockStyle.Fill
            page.Visible = False
            LayoutFilePageArea.Controls.Add(page)
        Next
        ShowPage(FilePageView)
    End Sub

    Private Sub ShowPage(ByVal page As Control)
        For Each child As Control In LayoutFilePageArea.Controls
            child.Visible = child Is page
        Next
    End Sub

    Private Sub OnHeaderClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim header As Control = CType(sender, Control)
        ' A click on the text field arrives with that field as sender, so the loop climbs to the
        ' enclosing header; a sender matching no header changes nothing.
        While header IsNot Nothing AndAlso Not TypeOf header Is LineEditorControl
            header = header.Parent
        End While
        If header Is LayoutFileHeaderView Then
            ShowPage(FilePageView)
        ElseIf header Is ComponentBindingHeaderView Then
            ShowPage(ComponentBindingPageView)
        ElseIf header Is GeneratedFilesHeaderView Then
            ShowPage(GeneratedFilesPageView)
        End If
    End Sub

End Class

End Namespace
