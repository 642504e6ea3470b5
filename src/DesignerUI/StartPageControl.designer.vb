Namespace DesignerUI
Partial Class StartPageControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents _freeDaysLabel As System.Windows.Forms.Label
    Friend WithEvents _professionalDaysLabel As System.Windows.Forms.Label

    Friend WithEvents _knowledgeBaseLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _onlineHelpLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _codeCustomizationsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _technicalForumsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _moreVideosLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _recentLabel As System.Windows.Forms.Label
    Friend WithEvents _howDoILabel As System.Windows.Forms.Label
    Friend WithEvents _downloadLabel As System.Windows.Forms.Label

    Friend _components As System.ComponentModel.IContainer
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents _galvaVikLogo As System.Windows.Forms.PictureBox
    Friend WithEvents _newApplicationButton As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents _trainingVideoButton As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents _editionLabel As System.Windows.Forms.Label
    Friend WithEvents _howDoIPanel As System.Windows.Forms.Panel
    Friend WithEvents _recentAppsPanel As System.Windows.Forms.Panel
    Friend WithEvents _recentApp1Link As System.Windows.Forms.LinkLabel
    Friend WithEvents _recentApp2Link As System.Windows.Forms.LinkLabel
    Friend WithEvents _recentApp3Link As System.Windows.Forms.LinkLabel
    Friend WithEvents _recentApp4Link As System.Windows.Forms.LinkLabel
    Friend WithEvents _recentApp5Link As System.Windows.Forms.LinkLabel
    Friend WithEvents lblEnterpriseDays As System.Windows.Forms.Label
    Friend WithEvents _tryEnterpriseRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _tryProfessionalRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _trialGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _helpEditionsPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _secondPanel As System.Windows.Forms.Panel
    Friend WithEvents _contentsPanel As System.Windows.Forms.Panel
    Friend WithEvents _downloadPanel As System.Windows.Forms.Panel
    Friend WithEvents _downloadSampleAppsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _downloadHelpLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _supportButton As Genghis.Windows.Forms.ThemedButton

    Friend WithEvents _browserPanel As System.Windows.Forms.Panel

    Friend WithEvents _tryFreeRadio As System.Windows.Forms.RadioButton


    'Required by the Windows Form Designer: creates the controls the class uses.
    ' The page: a strip across the top (logo, edition, New Application, the 5-minute video and
    ' Technical Support), a column on the left (recent applications, How Do I, downloads and the
    ' trial choices) and the start-page browser in the rest.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me._freeDaysLabel = New System.Windows.Forms.Label()
        Me._professionalDaysLabel = New System.Windows.Forms.Label()
        Me._knowledgeBaseLink = New System.Windows.Forms.LinkLabel()
        Me._onlineHelpLink = New System.Windows.Forms.LinkLabel()
        Me._codeCustomizationsLink = New System.Windows.Forms.LinkLabel()
        Me._technicalForumsLink = New System.Windows.Forms.LinkLabel()
        Me._moreVideosLink = New System.Windows.Forms.LinkLabel()
        Me._recentLabel = New System.Windows.Forms.Label()
        Me._howDoILabel = New System.Windows.Forms.Label()
        Me._downloadLabel = New System.Windows.Forms.Label()
        Me._galvaVikLogo = New System.Windows.Forms.PictureBox()
        Me._editionLabel = New System.Windows.Forms.Label()
        Me._howDoIPanel = New System.Windows.Forms.Panel()
        Me._recentAppsPanel = New System.Windows.Forms.Panel()
        Me._recentApp1Link = New System.Windows.Forms.LinkLabel()
        Me._recentApp2Link = New System.Windows.Forms.LinkLabel()
        Me._recentApp3Link = New System.Windows.Forms.LinkLabel()
        Me._recentApp4Link = New System.Windows.Forms.LinkLabel()
        Me._recentApp5Link = New System.Windows.Forms.LinkLabel()
        Me.lblEnterpriseDays = New System.Windows.Forms.Label()
        Me._tryEnterpriseRadio = New System.Windows.Forms.RadioButton()
        Me._tryProfessionalRadio = New System.Windows.Forms.RadioButton()
        Me._trialGroup = New System.Windows.Forms.GroupBox()
        Me._helpEditionsPicture = New System.Windows.Forms.PictureBox()
        Me._secondPanel = New System.Windows.Forms.Panel()
        Me._contentsPanel = New System.Windows.Forms.Panel()
        Me._downloadPanel = New System.Windows.Forms.Panel()
        Me._downloadSampleAppsLink = New System.Windows.Forms.LinkLabel()
        Me._downloadHelpLink = New System.Windows.Forms.LinkLabel()
        Me._browserPanel = New System.Windows.Forms.Panel()
        Me._tryFreeRadio = New System.Windows.Forms.RadioButton()
        Me._newApplicationButton = New Genghis.Windows.Forms.ThemedButton()
        Me._trainingVideoButton = New Genghis.Windows.Forms.ThemedButton()
        Me._supportButton = New Genghis.Windows.Forms.ThemedButton()
        Me.SuspendLayout()
        Dim headingFont As New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        '
        '_secondPanel: the strip across the top
        '
        Me._secondPanel.Name = "_secondPanel"
        Me._secondPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._secondPanel.Size = New System.Drawing.Size(960, 84)
        Me._secondPanel.TabIndex = 0
        Me._galvaVikLogo.Name = "_galvaVikLogo"
        Me._galvaVikLogo.Location = New System.Drawing.Point(12, 8)
        Me._galvaVikLogo.Size = New System.Drawing.Size(32, 32)
        Me._galvaVikLogo.TabStop = False
        ' Set at run time to the edition in use (InitTitle).
        Me._editionLabel.Name = "_editionLabel"
        Me._editionLabel.Font = headingFont
        Me._editionLabel.Location = New System.Drawing.Point(52, 14)
        Me._editionLabel.Size = New System.Drawing.Size(400, 20)
        Me._editionLabel.Text = ""
        Me._newApplicationButton.Name = "_newApplicationButton"
        Me._newApplicationButton.Location = New System.Drawing.Point(12, 46)
        Me._newApplicationButton.Size = New System.Drawing.Size(140, 28)
        Me._newApplicationButton.TabIndex = 0
        Me._newApplicationButton.Text = "New Application..."
        Me._trainingVideoButton.Name = "_trainingVideoButton"
        Me._trainingVideoButton.Location = New System.Drawing.Point(160, 46)
        Me._trainingVideoButton.Size = New System.Drawing.Size(180, 28)
        Me._trainingVideoButton.TabIndex = 1
        Me._trainingVideoButton.Text = "Watch the 5-Minute Video"
        Me._supportButton.Name = "_supportButton"
        Me._supportButton.Location = New System.Drawing.Point(348, 46)
        Me._supportButton.Size = New System.Drawing.Size(150, 28)
        Me._supportButton.TabIndex = 2
        Me._supportButton.Text = "Technical Support"
        Me._secondPanel.Controls.Add(Me._galvaVikLogo)
        Me._secondPanel.Controls.Add(Me._editionLabel)
        Me._secondPanel.Controls.Add(Me._newApplicationButton)
        Me._secondPanel.Controls.Add(Me._trainingVideoButton)
        Me._secondPanel.Controls.Add(Me._supportButton)
        '
        '_contentsPanel: the column on the left
        '
        Me._contentsPanel.Name = "_contentsPanel"
        Me._contentsPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._contentsPanel.AutoScroll = True
        Me._contentsPanel.Size = New System.Drawing.Size(330, 560)
        Me._contentsPanel.TabIndex = 1
        Me._recentLabel.Name = "_recentLabel"
        Me._recentLabel.Font = headingFont
        Me._recentLabel.Location = New System.Drawing.Point(12, 4)
        Me._recentLabel.Size = New System.Drawing.Size(300, 20)
        Me._recentLabel.Text = "Recent Applications"
        ' The recent links: their texts are the recent applications' folder names (InitRecentApps).
        Me._recentAppsPanel.Name = "_recentAppsPanel"
        Me._recentAppsPanel.Location = New System.Drawing.Point(12, 26)
        Me._recentAppsPanel.Size = New System.Drawing.Size(300, 100)
        Me._recentAppsPanel.TabIndex = 0
        Dim recentLinks As System.Windows.Forms.LinkLabel() = {Me._recentApp1Link, Me._recentApp2Link, Me._recentApp3Link, Me._recentApp4Link, Me._recentApp5Link}
        For i As Integer = 0 To recentLinks.Length - 1
            recentLinks(i).Name = "_recentApp" & (i + 1) & "Link"
            recentLinks(i).Location = New System.Drawing.Point(8, i * 20)
            recentLinks(i).Size = New System.Drawing.Size(290, 18)
            recentLinks(i).TabIndex = i
            Me._recentAppsPanel.Controls.Add(recentLinks(i))
        Next
        Me._howDoILabel.Name = "_howDoILabel"
        Me._howDoILabel.Font = headingFont
        Me._howDoILabel.Location = New System.Drawing.Point(12, 134)
        Me._howDoILabel.Size = New System.Drawing.Size(300, 20)
        Me._howDoILabel.Text = "How Do I..."
        Me._howDoIPanel.Name = "_howDoIPanel"
        Me._howDoIPanel.Location = New System.Drawing.Point(12, 156)
        Me._howDoIPanel.Size = New System.Drawing.Size(300, 100)
        Me._howDoIPanel.TabIndex = 1
        Me._onlineHelpLink.Text = "Online Help"
        Me._onlineHelpLink.Name = "_onlineHelpLink"
        Me._knowledgeBaseLink.Text = "Knowledge Base"
        Me._knowledgeBaseLink.Name = "_knowledgeBaseLink"
        Me._codeCustomizationsLink.Text = "Code Customizations"
        Me._codeCustomizationsLink.Name = "_codeCustomizationsLink"
        Me._technicalForumsLink.Text = "Technical Forums"
        Me._technicalForumsLink.Name = "_technicalForumsLink"
        Me._moreVideosLink.Text = "More Training Videos"
        Me._moreVideosLink.Name = "_moreVideosLink"
        Dim howDoILinks As System.Windows.Forms.LinkLabel() = {Me._onlineHelpLink, Me._knowledgeBaseLink, Me._codeCustomizationsLink, Me._technicalForumsLink, Me._moreVideosLink}
        For i As Integer = 0 To howDoILinks.Length - 1
            howDoILinks(i).Location = New System.Drawing.Point(8, i * 20)
            howDoILinks(i).Size = New System.Drawing.Size(290, 18)
            howDoILinks(i).TabIndex = i
            Me._howDoIPanel.Controls.Add(howDoILinks(i))
        Next
        Me._downloadLabel.Name = "_downloadLabel"
        Me._downloadLabel.Font = headingFont
        Me._downloadLabel.Location = New System.Drawing.Point(12, 264)
        Me._downloadLabel.Size = New System.Drawing.Size(300, 20)
        Me._downloadLabel.Text = "Downloads"
        Me._downloadPanel.Name = "_downloadPanel"
        Me._downloadPanel.Location = New System.Drawing.Point(12, 286)
        Me._downloadPanel.Size = New System.Drawing.Size(300, 40)
        Me._downloadPanel.TabIndex = 2
        Me._downloadSampleAppsLink.Name = "_downloadSampleAppsLink"
        Me._downloadSampleAppsLink.Location = New System.Drawing.Point(8, 0)
        Me._downloadSampleAppsLink.Size = New System.Drawing.Size(290, 18)
        Me._downloadSampleAppsLink.TabIndex = 0
        Me._downloadSampleAppsLink.Text = "Sample Applications"
        Me._downloadHelpLink.Name = "_downloadHelpLink"
        Me._downloadHelpLink.Location = New System.Drawing.Point(8, 20)
        Me._downloadHelpLink.Size = New System.Drawing.Size(290, 18)
        Me._downloadHelpLink.TabIndex = 1
        Me._downloadHelpLink.Text = "Local Copy of Online Help"
        Me._downloadPanel.Controls.Add(Me._downloadSampleAppsLink)
        Me._downloadPanel.Controls.Add(Me._downloadHelpLink)
        '
        '_trialGroup: each choice asks the activation dialog for an evaluation licence of its edition
        '
        Me._trialGroup.Name = "_trialGroup"
        Me._trialGroup.Location = New System.Drawing.Point(12, 336)
        Me._trialGroup.Size = New System.Drawing.Size(300, 112)
        Me._trialGroup.TabIndex = 3
        Me._trialGroup.Text = "Try an Edition"
        Me._tryEnterpriseRadio.Name = "_tryEnterpriseRadio"
        Me._tryEnterpriseRadio.Text = "Enterprise Edition"
        Me.lblEnterpriseDays.Name = "lblEnterpriseDays"
        Me.lblEnterpriseDays.Text = "Free evaluation"
        Me._tryProfessionalRadio.Name = "_tryProfessionalRadio"
        Me._tryProfessionalRadio.Text = "Professional Edition"
        Me._professionalDaysLabel.Name = "_professionalDaysLabel"
        Me._professionalDaysLabel.Text = "Free evaluation"
        Me._tryFreeRadio.Name = "_tryFreeRadio"
        Me._tryFreeRadio.Text = "Free Edition"
        Me._freeDaysLabel.Name = "_freeDaysLabel"
        Me._freeDaysLabel.Text = "No time limit"
        Dim trialRadios As System.Windows.Forms.RadioButton() = {Me._tryEnterpriseRadio, Me._tryProfessionalRadio, Me._tryFreeRadio}
        Dim dayLabels As System.Windows.Forms.Label() = {Me.lblEnterpriseDays, Me._professionalDaysLabel, Me._freeDaysLabel}
        For i As Integer = 0 To trialRadios.Length - 1
            trialRadios(i).Location = New System.Drawing.Point(12, 22 + i * 28)
            trialRadios(i).Size = New System.Drawing.Size(150, 24)
            trialRadios(i).TabIndex = i
            dayLabels(i).Location = New System.Drawing.Point(166, 26 + i * 28)
            dayLabels(i).Size = New System.Drawing.Size(126, 18)
            Me._trialGroup.Controls.Add(trialRadios(i))
            Me._trialGroup.Controls.Add(dayLabels(i))
        Next
        ' Opens the vendor's page comparing the editions.
        Me._helpEditionsPicture.Name = "_helpEditionsPicture"
        Me._helpEditionsPicture.Image = System.Drawing.Image.FromStream(GetType(StartPageControl).Assembly.GetManifestResourceStream("help_contents.gif"))
        Me._helpEditionsPicture.Cursor = System.Windows.Forms.Cursors.Hand
        Me._helpEditionsPicture.Location = New System.Drawing.Point(276, 0)
        Me._helpEditionsPicture.Size = New System.Drawing.Size(16, 16)
        Me._helpEditionsPicture.TabStop = False
        Me._trialGroup.Controls.Add(Me._helpEditionsPicture)
        Me._contentsPanel.Controls.Add(Me._recentLabel)
        Me._contentsPanel.Controls.Add(Me._recentAppsPanel)
        Me._contentsPanel.Controls.Add(Me._howDoILabel)
        Me._contentsPanel.Controls.Add(Me._howDoIPanel)
        Me._contentsPanel.Controls.Add(Me._downloadLabel)
        Me._contentsPanel.Controls.Add(Me._downloadPanel)
        Me._contentsPanel.Controls.Add(Me._trialGroup)
        '
        '_browserPanel: the start page (InitBrowser) in the rest
        '
        Me._browserPanel.Name = "_browserPanel"
        Me._browserPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._browserPanel.TabIndex = 2
        '
        'StartPageControl: the browser is added first so that it fills what the strip and column leave
        '
        Me.Controls.Add(Me._browserPanel)
        Me.Controls.Add(Me._contentsPanel)
        Me.Controls.Add(Me._secondPanel)
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(520, 540)
        Me.Size = New System.Drawing.Size(960, 640)
        Me.Name = "StartPageControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
