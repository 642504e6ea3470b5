Namespace DesignerUI

Partial Class LayoutFileSettingsPanel
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Friend ComponentContainer As System.ComponentModel.IContainer

    Friend PanelEditor As TypedTreeNode
    Friend WithEvents LayoutFileHeaderView As LineEditorControl
    Friend WithEvents FilePageView As FilePropertiesControl
    Friend WithEvents ComponentBindingHeaderView As LineEditorControl
    Friend WithEvents ComponentBindingPageView As FilePropertiesControl2
    Friend WithEvents GeneratedFilesHeaderView As LineEditorControl
    Friend WithEvents GeneratedFilesPageView As CodeBehindPanel
    Friend WithEvents LayoutFilePageArea As System.Windows.Forms.Panel

#End Region

#Region "    Properties    "
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentContainer Is Nothing) Then
                ComponentContainer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

End Class

End Namespace
