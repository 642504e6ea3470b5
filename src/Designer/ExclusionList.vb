' Provides one lazily built list of exclusion words, loaded by Init using an Exclusions.xml path
' in the designer folder. Current builds the instance on first access. Reload only drops the
' instance, so the next access to Current runs the constructor and Init again.
Namespace Designer
	Partial Class ExclusionList
		Friend Const ExclusionsSection As String = "Exclusions"
		Friend Const ExclusionsRoot As String = "Exclusions"
		Friend Const WordElement As String = "Word"
		Friend Const NameElement As String = "Name"
		Friend Const MaxWordLength As Integer = 30

		Friend WordList As String()
		Friend Shared CurrentFilePath As String
		Friend Shared SharedInstance As ExclusionList = Nothing

		''' <summary>
		''' Sets the shared CurrentFilePath before Init runs, because ExclusionsFile is stored in
		''' that shared field.
		''' </summary>
		Private Sub New()
			Me.ExclusionsFile = SharedUtils.GetDesignerPath("", "Exclusions.xml")
            Init()
		End Sub

		Friend ReadOnly Property Values() As String()
			Get
				Return WordList
			End Get
		End Property

		Friend Shared ReadOnly Property Current() As ExclusionList
			Get
				If (SharedInstance Is Nothing) Then
					SharedInstance = New ExclusionList()
				End If

				Return SharedInstance
			End Get
		End Property

		Private Property ExclusionsFile() As String
			Get
				Return CurrentFilePath
			End Get
			Set(ByVal Value As String)
				CurrentFilePath = Value
			End Set
		End Property

		Friend Sub Reload()
			SharedInstance = Nothing
		End Sub

	End Class
End Namespace
