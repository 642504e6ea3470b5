Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Namespace DesignerUI
Partial Class InitialValueDialog
    Inherits TagBinderBase


    Friend ComponentContainer As System.ComponentModel.IContainer
    Friend WithEvents gbxField As LineEditorControl
    Friend WithEvents ttpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents gbxIntialValue As LineEditorControl
    Friend WithEvents pnlInitialValues As Panel
    ''' <summary>
    ''' Each radio button chooses one kind of initial value. Their Click handlers are attached in
    ''' the InitialValueDialog constructors, not through Handles.
    ''' </summary>
    Friend WithEvents rbtnNoSpecialValue As RadioButton
    Friend WithEvents rbtnTodaysDate As RadioButton
    Friend WithEvents rbtnLoggedInUserID As RadioButton
    Friend WithEvents txtSVDB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents rbtnURLParam As RadioButton
    Friend WithEvents txtURLParam As TextBox
    Friend WithEvents rbtnCustomFunction As RadioButton
    Friend WithEvents txtConstant As TextBox
    Friend WithEvents rbtnConstant As RadioButton
    Friend WithEvents ttpInitialValueExplanation As InfoIconControl
    Friend WithEvents rbtnTodaysDateOnly As RadioButton
    Friend WithEvents Label2 As Label
    Friend WithEvents pbxCustomFunctionHelp As PictureBox
    Friend WithEvents pbxURLQueryStringHelp As PictureBox
    Friend WithEvents lblTableField As Label
    Friend WithEvents lblTableFieldLabel As Label
    Friend WithEvents lblNoTableField As Label

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only when disposing is True; the base Dispose runs in every
        ' case.
        If disposing Then
            If Not (ComponentContainer Is Nothing) Then
                ComponentContainer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
