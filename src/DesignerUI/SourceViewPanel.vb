' Keeps the state of a source-view panel built around a syntax editor: the host HtmlEditor, the
' source path, the title, a tag and the dirty and ready flags. Each is exposed through a property
' over a Friend field. A shared list of syntax editors is kept across all panels, and
' DisposeEditors disposes every entry at once.
Imports GalvaVik.DesignerUI.Editing

Namespace DesignerUI

	Partial Friend Class SourceViewPanel

		Friend ProjectResolver As New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver()
		Friend WithEvents ButtonPanelDockingManager As Crownwood.DotNetMagic.Docking.DockingManager
		Friend WithEvents ButtonPanelContent As Crownwood.DotNetMagic.Docking.Content
		Friend HostObject As HtmlEditor = Nothing
		Friend TagValue As Object
		Friend SourcePathValue As String
		Friend Title As String
		Friend WithEvents HtmlSyntaxEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor
		Friend Dirty As Boolean = False
		Friend IsReady As Boolean = True
		''' <summary>
		''' This list is shared by every panel. DisposeEditors casts each entry to SyntaxEditor, so
		''' only SyntaxEditor instances may be added.
		''' </summary>
		Friend Shared Editors As New ArrayList()

		''' <summary>
		''' InitializeComponent creates the designer controls, so it must run before any control
		''' field is used.
		''' </summary>
		Friend Sub New()
			InitializeComponent()
		End Sub

		Friend Property HostEditor() As HtmlEditor
			Get
				Return HostObject
			End Get
			Set(ByVal value As HtmlEditor)
				HostObject = value
			End Set
		End Property

		''' <summary>
		''' Recomputed by CheckModified on every read. The Dirty field is not read by this property.
		''' </summary>
		Friend ReadOnly Property IsModified() As Boolean
			Get
				Return CheckModified()
			End Get
		End Property

		''' <summary>
		''' A read-only view of TagValue. Changes can only go through the Friend field.
		''' </summary>
		Friend ReadOnly Property SourceTag() As Object
			Get
				Return TagValue
			End Get
		End Property

		Friend Property SourcePath() As String
			Get
				Return SourcePathValue
			End Get
			Set(ByVal value As String)
				SourcePathValue = value
			End Set
		End Property

		Friend Property TitleText() As String
			Get
				Return Title
			End Get
			Set(ByVal value As String)
				Title = value
			End Set
		End Property

		Friend Shared Sub DisposeEditors()
			Dim editor As ActiproSoftware.SyntaxEditor.SyntaxEditor
			For Each editor In Editors
				editor.Dispose()
			Next
		End Sub

		Friend Sub ValidateHost()
			If IsNothing(HostObject) Then
				Return
			End If
		End Sub

		Private Sub HtmlSyntaxEditor_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles HtmlSyntaxEditor.LostFocus
		End Sub

		Friend Sub Reset()
		End Sub

		Private Sub HtmlSyntaxEditor_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles HtmlSyntaxEditor.MouseMove
		End Sub

	End Class
End Namespace
