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

End Class
End Namespace
