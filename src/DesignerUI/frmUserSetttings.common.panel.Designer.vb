Namespace DesignerUI
Partial Friend Class LanguageSettingsPage
    Inherits GalvaVik.DesignerUI.WizardStep
#Region " Windows Form Designer generated code "

    Friend WithEvents TextDirectionLabel As System.Windows.Forms.Label
    Friend WithEvents UserFormattingTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents AuthorInfoLabel As System.Windows.Forms.Label
    Friend WithEvents RightToLeftRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FormattingLabel As System.Windows.Forms.Label
    Friend WithEvents LeftToRightRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FormattingComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UserMessagesTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents VideoButton As System.Windows.Forms.Button
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents LanguagesListBox As System.Windows.Forms.ListBox
    Friend WithEvents SelectedLanguagesListBox As System.Windows.Forms.ListBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents AvailableLanguagesLabel As System.Windows.Forms.Label
    Friend WithEvents SelectedLanguagesLabel As System.Windows.Forms.Label
    Friend WithEvents SetDefaultButton As System.Windows.Forms.Button
    Friend _languageMap As Hashtable

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region
    Friend WithEvents BulbIcon As System.Windows.Forms.PictureBox
    Friend WithEvents DummyEnterCheckBox As System.Windows.Forms.CheckBox

End Class
End Namespace
