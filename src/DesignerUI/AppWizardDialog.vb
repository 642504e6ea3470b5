' Dialog form that hosts an AppWizard, keeping its title, editing flag, tips setting and a
' ProgressDialog in plain fields behind properties. NotifyStepComplete bridges a change
' notification back to a waiting thread.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Threading

Namespace DesignerUI
Partial Friend Class AppWizardDialog
	Inherits System.Windows.Forms.Form
	
	Friend TitleValue As String
	Friend EditingFlag As Boolean
	Friend ShowTipsFlag As Boolean
	Friend WizardRef As AppWizard
	Friend AppDataRef As ProgressDialog
	''' <summary>
	''' These are the standard Windows message value for WM_SYSCOMMAND and the SC_CLOSE command
	''' value carried in it.
	''' </summary>
	Friend Const WmSysCommand As Integer = 274
	Friend Const ScClose As Integer = 61536
	
	''' <summary>
	''' Delegates to the four-argument constructor with an empty string and False, passing the mode
	''' and dialog through unchanged.
	''' </summary>
	Friend Sub New(ByVal mode As AppWizard.EditMode, ByVal selectedDB As ProgressDialog)
		Me.New(mode, "", False, selectedDB)
	End Sub
	
	Friend Property Title() As String
		Get
			Return TitleValue
		End Get
		Set(ByVal value As String)
			TitleValue = value
		End Set
	End Property
	
	Friend ReadOnly Property IsEditing() As Boolean
		Get
			Return EditingFlag
		End Get
	End Property
	
	Friend Property ShowTips() As Boolean
		Get
			Return ShowTipsFlag
		End Get
		Set(ByVal value As Boolean)
			ShowTipsFlag = value
		End Set
	End Property
	
	Private Property Wizard() As AppWizard
		Get
			Return WizardRef
		End Get
		Set(ByVal value As AppWizard)
			WizardRef = value
		End Set
	End Property
	
	Private Property AppData() As ProgressDialog
		Get
			Return AppDataRef
		End Get
		Set(ByVal value As ProgressDialog)
			AppDataRef = value
		End Set
	End Property
	
	''' <summary>
	''' Set runs only after OnEntityChanged returns without throwing, so a thread waiting on done is
	''' released only once the change has been handled. done must not be Nothing.
	''' </summary>
	Friend Sub NotifyStepComplete(ByVal sender As Object, ByVal e As EntityChangeEventArgs, ByRef done As AutoResetEvent)
		Me.OnEntityChanged(sender, e)
		done.Set()
	End Sub
    
End Class
End Namespace
