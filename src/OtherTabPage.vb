Partial Class OtherTabPage
	Inherits System.Windows.Forms.TabPage

	Friend treeControl As GalvaVik.DesignerUI.PageDesignerPanel
	Friend pageParser As Parser.ASPXParser

	Friend Sub New()
		' One parser per tab page, created before the designer controls and kept for the page's
		' lifetime.
		pageParser = New Parser.ASPXParser
		InitializeComponent()
	End Sub

	Friend ReadOnly Property DesignerPanel() As GalvaVik.DesignerUI.PageDesignerPanel
		Get
			Return treeControl
		End Get
	End Property

	Friend Sub SetModel(ByVal p_treeControl As GalvaVik.DesignerUI.PageDesignerPanel)

		' The tree is rebuilt at once from the new panel.
		treeControl = p_treeControl
		refreshTree()

	End Sub

	''' <summary>
	''' The controls not bound to a field, one node per kind. Each drags a GEN tag of its kind
	''' named after it and numbered past the names the panel's layout already uses (Label1,
	''' Label2 ...). Without a panel the tree stays empty.
	''' </summary>
	Private Sub refreshTree()
		trFields.BeginUpdate()
		Try
			trFields.Nodes.Clear()
			If treeControl Is Nothing Then Return
			pageParser.Parse(If(treeControl.LayoutText, ""))
			For Each kind As String In New String() {"Label", "Literal", "HyperLink", "Image", "TextBox", "PushButton", "LinkButton", "ImageButton"}
				Dim name As String = UnusedName(kind)
				Dim payload As New GalvaVik.DesignerUI.PageDesignerPanel.NameValuePair2()
				payload.Name = name
				payload.Value = kind
				Dim prototype As String = "<GEN:" & kind.ToUpperInvariant() & " NAME=""" & name & """ />"
				Dim node As TreeNode = trFields.Nodes.Add(kind)
				node.Tag = New OtherDragItem(kind, New String() {name}, prototype, True, payload)
			Next
		Finally
			trFields.EndUpdate()
		End Try
	End Sub

	''' <summary>The kind followed by the first number no tag of the parsed layout is named with.</summary>
	Private Function UnusedName(ByVal kind As String) As String
		Dim number As Integer = 1
		While pageParser.GetTagById(kind & number.ToString()) IsNot Nothing
			number += 1
		End While
		Return kind & number.ToString()
	End Function
End Class
