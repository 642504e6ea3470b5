Option Explicit On 
Option Strict On

Imports BaseClasses.Resources

Imports TSWizards

Namespace DesignerUI

Partial Friend Class CustomCodeStep

    Inherits TSWizards.BaseStep

    Friend ScriptPath As String
    Friend ScriptName As String
    ''' <summary>
    ''' Starts as Nothing, so code reading ErrorList must allow for Nothing.
    ''' </summary>
    Friend ErrorList As ArrayList = Nothing
    Friend IsCodeValid As Boolean = True
    Friend Ready As Boolean = True

    ''' <summary>
    ''' The ValidateStep handler is attached after InitializeComponent, so the controls exist before
    ''' any validation runs.
    ''' </summary>
    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        AddHandler MyBase.ValidateStep, AddressOf CustomCodeStep_ValidateStep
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
    Friend WithEvents CodeEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents CompletedLabelControl As System.Windows.Forms.Label
    Friend WithEvents CompletedCheckControl As System.Windows.Forms.PictureBox

#End Region

End Class ' Class CustomCodeStep

End Namespace
