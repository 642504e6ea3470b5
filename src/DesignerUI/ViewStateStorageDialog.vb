Imports System.ComponentModel
Imports System.Windows.Forms

Namespace DesignerUI
Partial Friend Class ViewStateStorageDialog
  Inherits Form
#Region "Windows Form Designer generated code"

  Friend DesignerContextField As GalvaVik.Designer.WebConfigEditor

  Friend Sub New()
    MyBase.New()

    InitializeComponent()
    ' Key events reach the form before the focused control, so key handling at form level sees
    ' every key press.
    KeyPreview = True ' force the form to capture key input
  End Sub

#End Region

  ''' <summary>
  ''' The dialog only holds this reference. It does not create or dispose the editor.
  ''' </summary>
  Friend Property DesignerContext() As GalvaVik.Designer.WebConfigEditor
    Get
      Return DesignerContextField
    End Get
    Set(ByVal Value As GalvaVik.Designer.WebConfigEditor)
      DesignerContextField = Value
    End Set
  End Property

  ''' <summary>
  ''' The appSettings key of the application's Web.config that holds where the pages keep their
  ''' view state: Page (the ASP.NET default), Session, Cache, File or Database.
  ''' </summary>
  Friend Const StorageSettingName As String = "ViewStateStorage"

  Private Function StorageButtons() As RadioButton()
    Return New RadioButton() {PageButton, SessionButtonField, CacheButtonField, FileButtonField, DatabaseButtonField}
  End Function

  Private Shared Function StorageName(ByVal button As RadioButton) As String
    Return button.Text.Split(" "c)(0)
  End Function

  ''' <summary>Selects the storage the application's Web.config names; Page when it names none.</summary>
  Private Sub ViewStateStorageDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    Dim storage As String = "Page"
    If DesignerContext IsNot Nothing AndAlso DesignerContext.GetSetting(StorageSettingName) IsNot Nothing Then
      storage = DesignerContext.GetSetting(StorageSettingName).Value
    End If
    PageButton.Checked = True
    For Each button As RadioButton In StorageButtons()
      If String.Equals(StorageName(button), storage, StringComparison.OrdinalIgnoreCase) Then button.Checked = True
    Next
  End Sub

#Region "Shared User Interface Event Handlers"

  Private Sub OkButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles OkButtonField.Click
    If DesignerContext IsNot Nothing Then
      For Each button As RadioButton In StorageButtons()
        If button.Checked Then DesignerContext.SetSettingByName(StorageSettingName, StorageName(button))
      Next
    End If
    ' this sets the DialogResult to OK, so we don't have to explicitly 
    ' call VanillaDialog.Show() in our Menu Item event handlers. 
    ' Note that we still have to check the return value.
    DialogResult = System.Windows.Forms.DialogResult.OK ' This closes the form as well
  End Sub

  Private Sub CancelButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CancelButtonField.Click
    ' by default Cancel should automatically unload the form but we keep it 
    ' similar to the OK button pattern
    DialogResult = System.Windows.Forms.DialogResult.Cancel ' This closes the form as well
  End Sub

  ''' <summary>
  ''' The topic key is "TuningDialog", not this form's name. Renaming the form does not change which
  ''' help page opens.
  ''' </summary>
  Private Sub HelpButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles HelpButtonField.Click
    HelpLauncher.ShowHelpTopic(Me, "TuningDialog")
  End Sub

  ''' <summary>
  ''' This is wired to Click, not CheckedChanged. The message appears on every click of the database
  ''' option, even when that option is already selected.
  ''' </summary>
  Private Sub DatabaseSessionState_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DatabaseButtonField.Click
    ' This only shows an example. Nothing is written to web.config here, so the user must add the
    ' setting by hand.
    MsgBox("Please manually add a database connection string to your web.config file. " &
        vbCrLf _
        & "For example:" & vbCrLf _
        & vbCrLf _
        & "<sessionstate " & vbCrLf _
        & "        mode = ""sqlserver""" & vbCrLf _
        & "        cookieless = ""false""" & vbCrLf _
        & "        Timeout = ""20""" & vbCrLf _
        & "        sqlconnectionstring = " & vbCrLf _
        & "                ""data source=MySqlServer;" & vbCrLf _
        & "                  user id=ASPState;" & vbCrLf _
        & "                  password=1Gr8State" & vbCrLf _
        & "                  server = 127.0.0.1" & vbCrLf _
        & "                  port = 42424""" & vbCrLf _
        & "/>", MsgBoxStyle.OkOnly, "Database Resident ViewState")
  End Sub

#End Region

End Class
End Namespace
