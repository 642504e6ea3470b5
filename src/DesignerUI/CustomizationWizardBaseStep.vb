' Base for customization wizard steps. It holds a syntax-box control assigned by derived steps. It
' points a syntax document and a root directory at the folder and syntax definition for the
' configured code language. It toggles the parameter substitution and finish crumbs on the current
' wizard of the dialog's shared instance, and rebinds Ctrl+F in the syntax box to its find dialog.
Option Strict On
Imports TSWizards
Imports Compona.SourceCode
Imports System.Management
Imports GalvaVik.Designer

Namespace DesignerUI

Partial Public Class CustomizationWizardBaseStep
    Inherits BaseStep

    Public Sub New()
        InitializeComponent()
    End Sub

    Private _syntaxBoxControl As Compona.Windows.Forms.SyntaxBoxControl

    ''' <summary>
    ''' Derived steps must assign this before calling EnableSyntaxBoxFind, because it and ShowFind
    ''' use it directly.
    ''' </summary>
    Protected Property SyntaxBoxControl() As Compona.Windows.Forms.SyntaxBoxControl
        Get
            Return _syntaxBoxControl
        End Get
        Set(ByVal Value As Compona.Windows.Forms.SyntaxBoxControl)
            _syntaxBoxControl = Value
        End Set

    End Property

    ''' <summary>
    ''' rootInfo is passed ByRef so the caller receives the new directory; for an unsupported
    ''' language the error is logged and neither argument is changed.
    ''' </summary>
    Protected Sub SetSyntaxFile(ByRef rootInfo As System.IO.DirectoryInfo, _
                                ByVal sDoc As SyntaxDocument)
        Dim codeCustomPath As String = DesignerUtilities.GetCodeCustomizationsPath("", "")
        Dim language As String
        Dim subfolder As String = ""
        Select Case (DesignerSettings.Current.CodeLanguage)
            Case CodeLanguage.CSharp
                subfolder = "\cs"
                language = "CSharp"
            Case CodeLanguage.VB
                subfolder = "\vb"
                language = "VB.NET"
            Case Else
                DesignerUtilities.WriteEventLog("Invalid code language setting: " + CStr(DesignerSettings.Current.CodeLanguage), _
                                     "Code language is not VB or CSharp", _
                                     "CustomizationSelectionStep.PopulateCustomizationTree()", _
                                     Nothing, _
                                     EventLogEntryType.Error)
                Return
        End Select

        ' For VB this gives the customizations path plus "\vb", with the syntax file "VB.NET.syn"
        ' from the designer's bin folder.
        rootInfo = New System.IO.DirectoryInfo(codeCustomPath + subfolder)
        sDoc.SyntaxFile = CommonUtils.GetDesignerPath("bin", language + ".syn")
    End Sub

    Protected Sub EnableSubsitutionStep(ByVal enableFlag As Boolean)
        With CustomizationWizardDialog.Instance.CurrentWizard
            CType(.Crumbs(._parameterSubsitutionStep.Name), BreadCrumb).SetEnabled(enableFlag)
        End With
    End Sub

    Protected Sub EnableFinishStep(ByVal enableFlag As Boolean)
        With CustomizationWizardDialog.Instance.CurrentWizard
            .FinishEnabled = enableFlag
            CType(.Crumbs(._finishStep.Name), BreadCrumb).SetEnabled(enableFlag)
        End With
    End Sub

    Protected Sub EnableSyntaxBoxFind()
        ' Removing the same key combination first keeps the binding from being added twice when
        ' this runs more than once.
        SyntaxBoxControl.KeyboardActions.Remove(Keys.F, False, True, False)
        SyntaxBoxControl.KeyboardActions.Add(New Compona.Windows.Forms.SyntaxBox.KeyboardAction(Keys.F, False, True, False, True, AddressOf ShowFind))
    End Sub

    Private Sub ShowFind()
        SyntaxBoxControl.ShowFind()
    End Sub
End Class

End Namespace
