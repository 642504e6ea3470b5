' This final wizard step displays MigrationNotes.txt from the application folder in a syntax box
' with plain-text highlighting and a find shortcut. It also opens a help topic from a link. Each
' time the step is shown, it rereads the application path from session state and reloads the notes
' file.
Imports System.IO
Imports System.Management
Imports TSWizards
Imports Compona.SourceCode
Imports Compona.Windows.Forms

Namespace DesignerUI
Partial Public Class MWFinishStep

    Private _appPath As String
    Private _appName As String
    Private _syntaxBoxControl As Compona.Windows.Forms.SyntaxBoxControl
    Protected Property SyntaxBoxControl() As Compona.Windows.Forms.SyntaxBoxControl
        Get
            Return Me._syntaxBoxControl
        End Get
        Set(ByVal Value As Compona.Windows.Forms.SyntaxBoxControl)
            Me._syntaxBoxControl = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        SetUpSyntaxBox()
    End Sub

    ''' <summary>
    ''' rootInfo is never assigned here; only the Text.syn syntax file from the designer's bin
    ''' folder is applied.
    ''' </summary>
    Protected Sub SetSyntaxFile(ByRef rootInfo As DirectoryInfo, ByVal sDoc As SyntaxDocument)
        sDoc.SyntaxFile = GalvaVik.Designer.CommonUtils.GetDesignerPath("bin", "Text.syn")
    End Sub

    Private Sub SetUpSyntaxBox()
        SyntaxBoxControl = SyntaxBoxControl1
        EnableSyntaxBoxFind()
    End Sub

    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        _appPath = CStr(GalvaVik.Designer.SessionState.Item("AppDirectory"))
        _appName = CStr(GalvaVik.Designer.SessionState.Item("AppShortName"))

        ' Get the migration notes file
        Dim rdr As StreamReader
        Dim fi As DirectoryInfo
        SetSyntaxFile(fi, Me.SyntaxDocument1)
        ' The notes are read as UTF-8; a missing file makes the StreamReader constructor throw
        ' before the step finishes showing.
        rdr = New StreamReader(_appPath & "\MigrationNotes.txt", System.Text.Encoding.UTF8)
        Me.SyntaxDocument1.Text = rdr.ReadToEnd()
        rdr.Close()

        ' Marks that the step has been shown before the base class handles the event.
        IsInitialized = True
        MyBase.OnShowStep(e)
    End Sub

    Protected Sub EnableSyntaxBoxFind()
        ' The existing binding for F with these modifiers is removed first, so the added find
        ' action is not registered twice.
        SyntaxBoxControl.KeyboardActions.Remove(Keys.F, False, True, False)
        SyntaxBoxControl.KeyboardActions.Add( _
            New Compona.Windows.Forms.SyntaxBox.KeyboardAction(Keys.F, False, True, False, True, _
            New Compona.Windows.Forms.SyntaxBox.ActionDelegate(AddressOf ShowFind)))
    End Sub

    Private Sub ShowFind()
        SyntaxBoxControl.ShowFind()
    End Sub

    Private Sub lblHelpLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblHelpLink.LinkClicked
        ' Opens the "ConfirmMigration" help topic, with this step passed as the owner.
        HelpLauncher.ShowHelpTopic(Me, "ConfirmMigration")
    End Sub
End Class

End Namespace
