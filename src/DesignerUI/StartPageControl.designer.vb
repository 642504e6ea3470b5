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
        Me.SuspendLayout()
        '
        '_freeDaysLabel
        '
        Me._freeDaysLabel.Name = "_freeDaysLabel"
        Me._freeDaysLabel.Location = New System.Drawing.Point(8, 8)
        Me._freeDaysLabel.Size = New System.Drawing.Size(320, 20)
        Me._freeDaysLabel.TabIndex = 0
        Me._freeDaysLabel.Text = "Free Days"
        Me.Controls.Add(Me._freeDaysLabel)
        '
        '_professionalDaysLabel
        '
        Me._professionalDaysLabel.Name = "_professionalDaysLabel"
        Me._professionalDaysLabel.Location = New System.Drawing.Point(8, 34)
        Me._professionalDaysLabel.Size = New System.Drawing.Size(320, 20)
        Me._professionalDaysLabel.TabIndex = 1
        Me._professionalDaysLabel.Text = "Professional Days"
        Me.Controls.Add(Me._professionalDaysLabel)
        '
        '_knowledgeBaseLink
        '
        Me._knowledgeBaseLink.Name = "_knowledgeBaseLink"
        Me._knowledgeBaseLink.Location = New System.Drawing.Point(8, 60)
        Me._knowledgeBaseLink.Size = New System.Drawing.Size(320, 20)
        Me._knowledgeBaseLink.TabIndex = 2
        Me._knowledgeBaseLink.Text = "Knowledge Base"
        Me.Controls.Add(Me._knowledgeBaseLink)
        '
        '_onlineHelpLink
        '
        Me._onlineHelpLink.Name = "_onlineHelpLink"
        Me._onlineHelpLink.Location = New System.Drawing.Point(8, 86)
        Me._onlineHelpLink.Size = New System.Drawing.Size(320, 20)
        Me._onlineHelpLink.TabIndex = 3
        Me._onlineHelpLink.Text = "Online Help"
        Me.Controls.Add(Me._onlineHelpLink)
        '
        '_codeCustomizationsLink
        '
        Me._codeCustomizationsLink.Name = "_codeCustomizationsLink"
        Me._codeCustomizationsLink.Location = New System.Drawing.Point(8, 112)
        Me._codeCustomizationsLink.Size = New System.Drawing.Size(320, 20)
        Me._codeCustomizationsLink.TabIndex = 4
        Me._codeCustomizationsLink.Text = "Code Customizations"
        Me.Controls.Add(Me._codeCustomizationsLink)
        '
        '_technicalForumsLink
        '
        Me._technicalForumsLink.Name = "_technicalForumsLink"
        Me._technicalForumsLink.Location = New System.Drawing.Point(8, 138)
        Me._technicalForumsLink.Size = New System.Drawing.Size(320, 20)
        Me._technicalForumsLink.TabIndex = 5
        Me._technicalForumsLink.Text = "Technical Forums"
        Me.Controls.Add(Me._technicalForumsLink)
        '
        '_moreVideosLink
        '
        Me._moreVideosLink.Name = "_moreVideosLink"
        Me._moreVideosLink.Location = New System.Drawing.Point(8, 164)
        Me._moreVideosLink.Size = New System.Drawing.Size(320, 20)
        Me._moreVideosLink.TabIndex = 6
        Me._moreVideosLink.Text = "More Videos"
        Me.Controls.Add(Me._moreVideosLink)
        '
        '_recentLabel
        '
        Me._recentLabel.Name = "_recentLabel"
        Me._recentLabel.Location = New System.Drawing.Point(8, 190)
        Me._recentLabel.Size = New System.Drawing.Size(320, 20)
        Me._recentLabel.TabIndex = 7
        Me._recentLabel.Text = "Recent"
        Me.Controls.Add(Me._recentLabel)
        '
        '_howDoILabel
        '
        Me._howDoILabel.Name = "_howDoILabel"
        Me._howDoILabel.Location = New System.Drawing.Point(8, 216)
        Me._howDoILabel.Size = New System.Drawing.Size(320, 20)
        Me._howDoILabel.TabIndex = 8
        Me._howDoILabel.Text = "How Do I"
        Me.Controls.Add(Me._howDoILabel)
        '
        '_downloadLabel
        '
        Me._downloadLabel.Name = "_downloadLabel"
        Me._downloadLabel.Location = New System.Drawing.Point(8, 242)
        Me._downloadLabel.Size = New System.Drawing.Size(320, 20)
        Me._downloadLabel.TabIndex = 9
        Me._downloadLabel.Text = "Download"
        Me.Controls.Add(Me._downloadLabel)
        '
        '_galvaVikLogo
        '
        Me._galvaVikLogo.Name = "_galvaVikLogo"
        Me._galvaVikLogo.Location = New System.Drawing.Point(8, 268)
        Me._galvaVikLogo.Size = New System.Drawing.Size(16, 16)
        Me._galvaVikLogo.TabIndex = 10
        Me.Controls.Add(Me._galvaVikLogo)
        '
        '_editionLabel
        '
        Me._editionLabel.Name = "_editionLabel"
        Me._editionLabel.Location = New System.Drawing.Point(8, 290)
        Me._editionLabel.Size = New System.Drawing.Size(320, 20)
        Me._editionLabel.TabIndex = 11
        Me._editionLabel.Text = "Edition"
        Me.Controls.Add(Me._editionLabel)
        '
        '_howDoIPanel
        '
        Me._howDoIPanel.Name = "_howDoIPanel"
        Me._howDoIPanel.Location = New System.Drawing.Point(8, 316)
        Me._howDoIPanel.Size = New System.Drawing.Size(320, 96)
        Me._howDoIPanel.TabIndex = 12
        Me.Controls.Add(Me._howDoIPanel)
        '
        '_recentAppsPanel
        '
        Me._recentAppsPanel.Name = "_recentAppsPanel"
        Me._recentAppsPanel.Location = New System.Drawing.Point(8, 418)
        Me._recentAppsPanel.Size = New System.Drawing.Size(320, 96)
        Me._recentAppsPanel.TabIndex = 13
        Me.Controls.Add(Me._recentAppsPanel)
        '
        '_recentApp1Link
        '
        Me._recentApp1Link.Name = "_recentApp1Link"
        Me._recentApp1Link.Location = New System.Drawing.Point(8, 520)
        Me._recentApp1Link.Size = New System.Drawing.Size(320, 20)
        Me._recentApp1Link.TabIndex = 14
        Me._recentApp1Link.Text = "Recent App1"
        Me.Controls.Add(Me._recentApp1Link)
        '
        '_recentApp2Link
        '
        Me._recentApp2Link.Name = "_recentApp2Link"
        Me._recentApp2Link.Location = New System.Drawing.Point(8, 546)
        Me._recentApp2Link.Size = New System.Drawing.Size(320, 20)
        Me._recentApp2Link.TabIndex = 15
        Me._recentApp2Link.Text = "Recent App2"
        Me.Controls.Add(Me._recentApp2Link)
        '
        '_recentApp3Link
        '
        Me._recentApp3Link.Name = "_recentApp3Link"
        Me._recentApp3Link.Location = New System.Drawing.Point(8, 572)
        Me._recentApp3Link.Size = New System.Drawing.Size(320, 20)
        Me._recentApp3Link.TabIndex = 16
        Me._recentApp3Link.Text = "Recent App3"
        Me.Controls.Add(Me._recentApp3Link)
        '
        '_recentApp4Link
        '
        Me._recentApp4Link.Name = "_recentApp4Link"
        Me._recentApp4Link.Location = New System.Drawing.Point(8, 598)
        Me._recentApp4Link.Size = New System.Drawing.Size(320, 20)
        Me._recentApp4Link.TabIndex = 17
        Me._recentApp4Link.Text = "Recent App4"
        Me.Controls.Add(Me._recentApp4Link)
        '
        '_recentApp5Link
        '
        Me._recentApp5Link.Name = "_recentApp5Link"
        Me._recentApp5Link.Location = New System.Drawing.Point(8, 624)
        Me._recentApp5Link.Size = New System.Drawing.Size(320, 20)
        Me._recentApp5Link.TabIndex = 18
        Me._recentApp5Link.Text = "Recent App5"
        Me.Controls.Add(Me._recentApp5Link)
        '
        'lblEnterpriseDays
        '
        Me.lblEnterpriseDays.Name = "lblEnterpriseDays"
        Me.lblEnterpriseDays.Location = New System.Drawing.Point(8, 650)
        Me.lblEnterpriseDays.Size = New System.Drawing.Size(320, 20)
        Me.lblEnterpriseDays.TabIndex = 19
        Me.lblEnterpriseDays.Text = "Enterprise Days"
        Me.Controls.Add(Me.lblEnterpriseDays)
        '
        '_tryEnterpriseRadio
        '
        Me._tryEnterpriseRadio.Name = "_tryEnterpriseRadio"
        Me._tryEnterpriseRadio.Location = New System.Drawing.Point(8, 676)
        Me._tryEnterpriseRadio.Size = New System.Drawing.Size(320, 20)
        Me._tryEnterpriseRadio.TabIndex = 20
        Me._tryEnterpriseRadio.Text = "Try Enterprise"
        Me.Controls.Add(Me._tryEnterpriseRadio)
        '
        '_tryProfessionalRadio
        '
        Me._tryProfessionalRadio.Name = "_tryProfessionalRadio"
        Me._tryProfessionalRadio.Location = New System.Drawing.Point(8, 702)
        Me._tryProfessionalRadio.Size = New System.Drawing.Size(320, 20)
        Me._tryProfessionalRadio.TabIndex = 21
        Me._tryProfessionalRadio.Text = "Try Professional"
        Me.Controls.Add(Me._tryProfessionalRadio)
        '
        '_trialGroup
        '
        Me._trialGroup.Name = "_trialGroup"
        Me._trialGroup.Location = New System.Drawing.Point(8, 728)
        Me._trialGroup.Size = New System.Drawing.Size(320, 96)
        Me._trialGroup.TabIndex = 22
        Me._trialGroup.Text = "Trial Group"
        Me.Controls.Add(Me._trialGroup)
        '
        '_helpEditionsPicture
        '
        Me._helpEditionsPicture.Name = "_helpEditionsPicture"
        Me._helpEditionsPicture.Location = New System.Drawing.Point(8, 830)
        Me._helpEditionsPicture.Size = New System.Drawing.Size(16, 16)
        Me._helpEditionsPicture.TabIndex = 23
        Me.Controls.Add(Me._helpEditionsPicture)
        '
        '_secondPanel
        '
        Me._secondPanel.Name = "_secondPanel"
        Me._secondPanel.Location = New System.Drawing.Point(8, 852)
        Me._secondPanel.Size = New System.Drawing.Size(320, 96)
        Me._secondPanel.TabIndex = 24
        Me.Controls.Add(Me._secondPanel)
        '
        '_contentsPanel
        '
        Me._contentsPanel.Name = "_contentsPanel"
        Me._contentsPanel.Location = New System.Drawing.Point(8, 954)
        Me._contentsPanel.Size = New System.Drawing.Size(320, 96)
        Me._contentsPanel.TabIndex = 25
        Me.Controls.Add(Me._contentsPanel)
        '
        '_downloadPanel
        '
        Me._downloadPanel.Name = "_downloadPanel"
        Me._downloadPanel.Location = New System.Drawing.Point(8, 1056)
        Me._downloadPanel.Size = New System.Drawing.Size(320, 96)
        Me._downloadPanel.TabIndex = 26
        Me.Controls.Add(Me._downloadPanel)
        '
        '_downloadSampleAppsLink
        '
        Me._downloadSampleAppsLink.Name = "_downloadSampleAppsLink"
        Me._downloadSampleAppsLink.Location = New System.Drawing.Point(8, 1158)
        Me._downloadSampleAppsLink.Size = New System.Drawing.Size(320, 20)
        Me._downloadSampleAppsLink.TabIndex = 27
        Me._downloadSampleAppsLink.Text = "Download Sample Apps"
        Me.Controls.Add(Me._downloadSampleAppsLink)
        '
        '_downloadHelpLink
        '
        Me._downloadHelpLink.Name = "_downloadHelpLink"
        Me._downloadHelpLink.Location = New System.Drawing.Point(8, 1184)
        Me._downloadHelpLink.Size = New System.Drawing.Size(320, 20)
        Me._downloadHelpLink.TabIndex = 28
        Me._downloadHelpLink.Text = "Download Help"
        Me.Controls.Add(Me._downloadHelpLink)
        '
        '_browserPanel
        '
        Me._browserPanel.Name = "_browserPanel"
        Me._browserPanel.Location = New System.Drawing.Point(8, 1210)
        Me._browserPanel.Size = New System.Drawing.Size(320, 96)
        Me._browserPanel.TabIndex = 29
        Me.Controls.Add(Me._browserPanel)
        '
        '_tryFreeRadio
        '
        Me._tryFreeRadio.Name = "_tryFreeRadio"
        Me._tryFreeRadio.Location = New System.Drawing.Point(8, 1312)
        Me._tryFreeRadio.Size = New System.Drawing.Size(320, 20)
        Me._tryFreeRadio.TabIndex = 30
        Me._tryFreeRadio.Text = "Try Free"
        Me.Controls.Add(Me._tryFreeRadio)
        '
        'StartPageControl
        '
        Me._newApplicationButton = New Genghis.Windows.Forms.ThemedButton()
        Me._newApplicationButton.Name = "_newApplicationButton"
        Me._newApplicationButton.Location = New System.Drawing.Point(8, 1338)
        Me._newApplicationButton.Size = New System.Drawing.Size(90, 24)
        Me._newApplicationButton.Text = "New Application"
        Me.Controls.Add(Me._newApplicationButton)
        Me._trainingVideoButton = New Genghis.Windows.Forms.ThemedButton()
        Me._trainingVideoButton.Name = "_trainingVideoButton"
        Me._trainingVideoButton.Location = New System.Drawing.Point(8, 1368)
        Me._trainingVideoButton.Size = New System.Drawing.Size(90, 24)
        Me._trainingVideoButton.Text = "Training Video"
        Me.Controls.Add(Me._trainingVideoButton)
        Me._supportButton = New Genghis.Windows.Forms.ThemedButton()
        Me._supportButton.Name = "_supportButton"
        Me._supportButton.Location = New System.Drawing.Point(8, 1398)
        Me._supportButton.Size = New System.Drawing.Size(90, 24)
        Me._supportButton.Text = "Support"
        Me.Controls.Add(Me._supportButton)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "StartPageControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
