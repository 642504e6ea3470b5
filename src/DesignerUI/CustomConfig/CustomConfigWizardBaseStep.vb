Imports TSWizards

Imports Compona.SourceCode
Imports Compona.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.ConfigWizard
Imports System.IO

Namespace DesignerUI.CustomConfig
''' <summary>
''' Shared helpers for the custom config wizard steps.
''' </summary>
Partial Public Class CustomConfigWizardBaseStep

    Private _syntaxBoxControl As SyntaxBoxControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ' Share the SetSyntaxFile function for all the custom config steps
    ''' <summary>
    ''' Set the syntax definition file for source control viewing/editing
    ''' </summary>
    ''' <param name="rootInfo">The root custom code directory</param>
    ''' <remarks>
    ''' Determines the language syntax file and the root custom code directory
    ''' </remarks>
    Protected Sub SetSyntaxFile(ByRef rootInfo As DirectoryInfo, _
                                ByVal sDoc As SyntaxDocument)
        Dim baseDir As String = DesignerUtilities.GetCodeCustomizationsPath("", "")
        Dim syntaxFile As String
        ' subDir starts with a backslash and is appended directly to baseDir.
        Dim subDir As String = ""

        Select Case DesignerSettings.Current.CodeLanguage

            Case System.Management.CodeLanguage.CSharp
                subDir = "\cs"
                syntaxFile = "CSharp"

            Case System.Management.CodeLanguage.VB
                subDir = "\vb"
                syntaxFile = "VB.NET"

            Case Else
                DesignerUtilities.WriteEventLog( _
                    "Invalid code language setting: " & CStr(DesignerSettings.Current.CodeLanguage), _
                    "Code language is not VB or CSharp", _
                    "CustomConfigSelectionStep.PopulateCustomConfigTree()", _
                    Nothing, _
                    EventLogEntryType.Error)
                ' An unknown language returns before either assignment, so the caller's rootInfo
                ' and the document's syntax file keep their previous values.
                Return

        End Select

        ' Store directory info for the current language
        rootInfo = New DirectoryInfo(baseDir & subDir)

        ' Get the syntax file for the current language
        sDoc.SyntaxFile = CommonUtils.GetDesignerPath("bin", syntaxFile & ".syn")
    End Sub

    Protected Sub EnableSubsitutionStep(ByVal enableFlag As Boolean)
        ' Acts on the wizard currently shown by the shared dialog instance, not on this step.
        With CustomConfigWizardDialog.Instance.CurrentWizard
            CType(.BreadCrumbForWizard(.Navigator.Name), BreadCrumb).SetEnabled(enableFlag)
        End With
    End Sub

    Protected Sub EnableFinishStep(ByVal enableFlag As Boolean)
        With CustomConfigWizardDialog.Instance.CurrentWizard
            ' The finish button and its breadcrumb always change together.
            .FinishEnabled = enableFlag
            CType(.BreadCrumbForWizard(.State.Name), BreadCrumb).SetEnabled(enableFlag)
        End With
    End Sub

    ''' <summary>
    ''' SyntaxBoxControl must be assigned before this is called; ShowFind also reads it on each key
    ''' press.
    ''' </summary>
    Protected Sub EnableSyntaxBoxFind()
        ' Bind Ctrl+F to the find dialog
        SyntaxBoxControl.KeyboardActions.Remove(Keys.F, False, True, False)
        SyntaxBoxControl.KeyboardActions.Add( _
            New SyntaxBox.KeyboardAction( _
                Keys.F, False, True, False, True, _
                AddressOf ShowFind))
    End Sub

#Region " Public Properties & Methods "

    Protected Property SyntaxBoxControl() As SyntaxBoxControl
        Get
            Return _syntaxBoxControl
        End Get
        Set(ByVal value As SyntaxBoxControl)
            _syntaxBoxControl = value
        End Set
    End Property

#End Region

#Region " Private Methods "

    Private Sub ShowFind()
        SyntaxBoxControl.ShowFind()
    End Sub

#End Region

End Class
End Namespace
