Option Explicit On 
Option Strict On

Imports TSWizards

Imports BaseClasses.Resources

Namespace DesignerUI


Partial Friend Class MigrationWarningStep

    Inherits TSWizards.BaseStep

    ''' <summary>
    ''' Plain field set by the caller. Nothing in this class assigns it.
    ''' </summary>
    Friend WarningText As String

    ''' <summary>
    ''' The handler is added after InitializeComponent, so validation can rely on the designer
    ''' controls being created.
    ''' </summary>
    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        AddHandler MyBase.ValidateStep, AddressOf MigrationWarningStep_ValidateStep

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

    Friend WithEvents ErrorProviderControl As System.Windows.Forms.ErrorProvider
    Friend WithEvents DescriptionLabelTwoControl As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabelThree As System.Windows.Forms.Label
    Friend WithEvents TitleLabelControl As System.Windows.Forms.Label
    Friend WithEvents WarningIconOneControl As System.Windows.Forms.PictureBox
    Friend WithEvents WarningIconTwoControl As System.Windows.Forms.PictureBox
    Friend WithEvents DetailLabel As System.Windows.Forms.Label
    Friend WithEvents InfoPicture As System.Windows.Forms.PictureBox
    Friend WithEvents HelpLinkControl As System.Windows.Forms.LinkLabel

#End Region

    ''' <summary>
    ''' Uses the same "ConfirmMigration" topic as the finish step. Keep the two in step.
    ''' </summary>
    Private Sub HelpLinkControl_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLinkControl.LinkClicked
        ' Explore the help link
        HelpLauncher.ShowHelpTopic(Me, "ConfirmMigration")
    End Sub

End Class ' Class MigrationWarningStep

End Namespace
