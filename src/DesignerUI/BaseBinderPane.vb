Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI

    ''' <summary>
    ''' Base of the binding wizard's panes: a pane shows part of the bindings of the component being
    ''' bound (the open BindingWizard's component definition), loads them when shown and saves them
    ''' back; a save that changed them marks the binder dirty.
    ''' </summary>
    Public Class BaseBinderPane
        Inherits System.Windows.Forms.UserControl

        Friend WithEvents formBinder As BindingWizard
        Private _bindingsBeforeSave As String

        ''' <summary>A pane starts hidden: the binder shows it once the dialog opens, and showing loads its bindings.</summary>
        Public Sub New()
            MyBase.New()
            formBinder = BindingWizard.Instance
            Me.Visible = False
        End Sub

        Friend ReadOnly Property Binder() As BindingWizard
            Get
                Return formBinder
            End Get
        End Property

        ''' <summary>The component definition being bound; Nothing outside an open binder.</summary>
        Friend ReadOnly Property Bindings() As ComponentDefinition
            Get
                If IsNothing(formBinder) Then Return Nothing
                Return formBinder.ComponentBinding
            End Get
        End Property

        ''' <summary>Whether the component selected in the binder's tree is the page itself (the tree's root).</summary>
        Friend ReadOnly Property IsSelectedComponentAPage() As Boolean
            Get
                If IsNothing(formBinder) OrElse IsNothing(formBinder.treeBinderMain.SelectedNode) Then Return False
                Return IsNothing(formBinder.treeBinderMain.SelectedNode.Parent)
            End Get
        End Property

        Public Overridable Sub LoadBindings()
        End Sub

        Public Overridable Sub SaveBindings()
        End Sub

        ''' <summary>Notes the bindings as they are before a save.</summary>
        Protected Sub PreSaveDirtyFlagCheck()
            _bindingsBeforeSave = If(IsNothing(Bindings), Nothing, Bindings.ToStrXml())
        End Sub

        ''' <summary>Marks the binder dirty when the save changed the bindings.</summary>
        Protected Overridable Sub PostSaveDirtyFlagCheck()
            If IsNothing(Bindings) Then Return
            If Bindings.ToStrXml() <> _bindingsBeforeSave Then formBinder.CbfIsDirty = True
        End Sub

    End Class

End Namespace
