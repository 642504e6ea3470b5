Imports System.IO
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

Namespace DesignerUI

    ''' <summary>
    ''' The dialog that binds the components of one layout file: its tree lists the layout's tags
    ''' (BinderTreeNode), and the open dialog is reachable as BindingWizard.Instance while it is shown.
    ''' </summary>
    Public Class BindingWizard
        Inherits System.Windows.Forms.Form

        ''' <summary>The tab the dialog opens on.</summary>
        Public Enum StartingTab
            Styles
        End Enum

        Public Enum BindingMode
            DefaultMode
        End Enum

        Private Shared _instance As BindingWizard

        ''' <summary>Raised when the dialog is about to close, so that the panes save what they show.</summary>
        Public Event BinderExiting(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ''' <summary>Raised when a pane changed the component's bindings (sender is that pane).</summary>
        Public Event EventsChanged(ByVal sender As Object, ByVal e As BinderTreeNodeArgs)
        Public Event NodeBound(ByVal sender As Object, ByVal e As BinderTreeNodeArgs)
        Public Event NodeUnBound(ByVal sender As Object, ByVal e As BinderTreeNodeArgs)

        ''' <summary>Whether the bindings (the component definition file) have unsaved changes.</summary>
        Public CbfIsDirty As Boolean

        Private _componentBinding As ComponentDefinition

        Friend WithEvents treeBinderMain As System.Windows.Forms.TreeView
        Private ReadOnly _fullLayoutPath As String

        Public Sub New(ByVal fullLayoutPath As String)
            MyBase.New()
            _fullLayoutPath = fullLayoutPath
            Me.treeBinderMain = New System.Windows.Forms.TreeView
            Me.treeBinderMain.Dock = DockStyle.Fill
            Me.treeBinderMain.HideSelection = False
            Me.Controls.Add(Me.treeBinderMain)
            Me.Text = "Bind " & Path.GetFileName(fullLayoutPath)
            _instance = Me
        End Sub

        ''' <summary>The dialog now open, or Nothing once it is closed.</summary>
        Public Shared ReadOnly Property Instance() As BindingWizard
            Get
                Return _instance
            End Get
        End Property

        ''' <summary>The full path of the layout file being bound.</summary>
        Public ReadOnly Property FullLayoutPath() As String
            Get
                Return _fullLayoutPath
            End Get
        End Property

        ''' <summary>The component definition (bindings) of the layout, read once and shared by the panes.</summary>
        Public ReadOnly Property ComponentBinding() As ComponentDefinition
            Get
                If IsNothing(_componentBinding) Then _componentBinding = PagePropertiesPageUtils.GetComponentDefinition(_fullLayoutPath)
                Return _componentBinding
            End Get
        End Property

        ''' <summary>Tells the panes that the component's bindings changed.</summary>
        Public Sub OnComponentPassthroughAttributesChanged(ByVal sender As Object, ByVal e As BinderTreeNodeArgs)
            RaiseEvent EventsChanged(sender, e)
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            RaiseEvent BinderExiting(Me, e)
            MyBase.OnFormClosing(e)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            If _instance Is Me Then _instance = Nothing
            MyBase.OnFormClosed(e)
        End Sub

        ''' <summary>
        ''' A layout file name (without folder and extension) must be a name the generated code can use:
        ''' a letter or underscore first, then only letters, digits and underscores, and no reserved word.
        ''' </summary>
        Public Shared Function LayoutNameIsValid(ByVal layoutPath As String) As Boolean
            If String.IsNullOrEmpty(layoutPath) Then Return False
            Dim name As String = Path.GetFileNameWithoutExtension(layoutPath.Replace("/", "\").Substring(layoutPath.Replace("/", "\").LastIndexOf("\") + 1))
            If name.Length = 0 OrElse Not (Char.IsLetter(name(0)) OrElse name(0) = "_"c) Then Return False
            For Each c As Char In name
                If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
            Next
            Return Not Designer.ReservedWords.Instance.IsReserved(name)
        End Function

    End Class

    ''' <summary>
    ''' A node of the binding wizard's tree: one tag of the layout, with its tag type (TABLE, ITEMTEMPLATE …).
    ''' </summary>
    Public Class BinderTreeNode
        Inherits System.Windows.Forms.TreeNode

        Private ReadOnly _tagType As String

        Public Sub New(ByVal text As String, ByVal tagType As String)
            MyBase.New(text)
            _tagType = tagType
        End Sub

        Public ReadOnly Property TagType() As String
            Get
                Return _tagType
            End Get
        End Property

    End Class

End Namespace
