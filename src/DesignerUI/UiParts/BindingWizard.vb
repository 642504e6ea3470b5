Namespace DesignerUI

    ''' <summary>
    ''' The wizard that binds the controls of one page layout to data: it shows the layout's
    ''' bindable items in treeBinderMain. Instance is the wizard now open, FullLayoutPath the layout
    ''' file it binds.
    ''' </summary>
    Friend Class BindingWizard
        Inherits System.Windows.Forms.Form

        ''' <summary>The tab the wizard opens on.</summary>
        Friend Enum StartingTab
            Styles
            Security
            Bindings
            Initialize
            Properties
            Record
        End Enum

        ''' <summary>How the wizard binds.</summary>
        Friend Enum BindingMode
            DefaultMode
        End Enum

        Private Shared _instance As BindingWizard
        Private ReadOnly _fullLayoutPath As String
        Friend WithEvents treeBinderMain As New TreeView()

        Friend Sub New(ByVal fullLayoutPath As String)
            _fullLayoutPath = fullLayoutPath
            Me.Text = "Bind " & IO.Path.GetFileName(fullLayoutPath)
            Me.ClientSize = New Size(640, 480)
            Me.StartPosition = FormStartPosition.CenterParent
            treeBinderMain.Dock = DockStyle.Left
            treeBinderMain.Width = 220
            treeBinderMain.HideSelection = False
            Me.Controls.Add(treeBinderMain)
            _instance = Me
        End Sub

        Friend Shared ReadOnly Property Instance() As BindingWizard
            Get
                Return _instance
            End Get
        End Property

        Friend ReadOnly Property FullLayoutPath() As String
            Get
                Return _fullLayoutPath
            End Get
        End Property

        ''' <summary>
        ''' A layout file name (without its folder and extension) is valid when it starts with a
        ''' letter or underscore, holds only letters, digits and underscores, and is no reserved
        ''' word.
        ''' </summary>
        Friend Shared Function LayoutNameIsValid(ByVal layoutPath As String) As Boolean
            If String.IsNullOrEmpty(layoutPath) Then Return False
            Dim name As String = IO.Path.GetFileNameWithoutExtension(layoutPath.Replace("/", "\").Substring(layoutPath.Replace("/", "\").LastIndexOf("\"c) + 1))
            If Not System.Text.RegularExpressions.Regex.IsMatch(name, "^[A-Za-z_][A-Za-z0-9_]*$") Then Return False
            Return Not GalvaVik.Designer.ReservedWords.Instance.IsReserved(name)
        End Function

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            If _instance Is Me Then _instance = Nothing
            MyBase.OnFormClosed(e)
        End Sub

    End Class

End Namespace
