Option Explicit On 
Option Strict On

Imports BaseClasses.Resources

Imports TSWizards

Namespace DesignerUI

Partial Friend Class MigrationFinishStep

    Inherits TSWizards.BaseStep

    ''' <summary>
    ''' This step attaches no ValidateStep handler, unlike the backup and warning steps.
    ''' </summary>
    Friend TitleText As String
    Friend BodyText As String

    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Control clean-up code
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents HelpLinkControl As System.Windows.Forms.LinkLabel
    Friend WithEvents DescriptionLabelControl As System.Windows.Forms.Label
    Friend WithEvents FinishEditorControl As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents WarningIconControl As System.Windows.Forms.PictureBox

#End Region

    ''' <summary>
    ''' Opens the same "ConfirmMigration" topic as the warning step. Renaming the topic means
    ''' changing both steps.
    ''' </summary>
    Private Sub HelpLinkControl_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLinkControl.LinkClicked
        ' Explore the help link
        HelpLauncher.ShowHelpTopic(Me, "ConfirmMigration")
    End Sub

End Class ' Class MigrationFinishStep

End Namespace
