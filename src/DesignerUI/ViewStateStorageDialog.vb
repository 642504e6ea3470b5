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

#Region "Shared User Interface Event Handlers"

  Private Sub OkButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles OkButtonField.Click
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
