' Hosts the migration wizard and stores a path given to it when created. It forwards F1 to the
' wizard's help and turns one system command into a wizard cancel. The Wizard field has to be set
' before either of these happens.
Imports System.ComponentModel
Imports System.IO
Namespace DesignerUI

Partial Friend Class MigrationWizardDialog

#Region " Private Member Variables "

    Friend IsDirty As Boolean = False
    Friend WizardPath As String
    Friend Wizard As MigrationWizard = Nothing

#Region " WizardMsg "

    ''' <summary>
    ''' WndProc compares these values against the message id and its WParam.
    ''' </summary>
    Friend Const WmSysCommand As Integer = &H112
    Friend Const ScMove As Integer = &HF060

#End Region

#End Region

    Friend Property Path() As String
        Get
            Return WizardPath
        End Get
        Set(ByVal Value As String)
            WizardPath = Value
        End Set
    End Property

#Region " Constructor "

    Friend Sub New(ByVal Path As String)
        MyBase.New()

        ' This call is required by the Win Form Designer.
        InitializeComponent()

        ' Lets the form receive KeyDown before the focused child control does, so F1 is caught
        ' anywhere in the dialog.
        KeyPreview = True
        WizardPath = Path

        AddHandler Load, AddressOf MigrationWizardDialog_Load
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Only F1 with no modifiers requests help. Wizard must be assigned before this, because it
    ''' starts as Nothing.
    ''' </summary>
    Private Sub wizardDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.F1 AndAlso
                Not e.Shift AndAlso Not e.Control AndAlso Not e.Alt Then
            Wizard.RequestHelp(Nothing)
        End If
    End Sub

#End Region

#Region " Message Prosess "
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        If m.Msg = WmSysCommand Then
            Dim wideParam As IntPtr = m.WParam
            Dim inst As Integer = wideParam.ToInt32
            ' When WParam equals ScMove, the wizard's cancel runs and the message is not passed
            ' on. All other messages go to MyBase.WndProc.
            If inst = ScMove Then
                Wizard.CancelClicked()
                Exit Sub
            End If
        End If

        MyBase.WndProc(m)
    End Sub

#End Region
End Class

End Namespace
