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


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentContainer = New System.ComponentModel.Container()
        Me.LayoutFileHeaderView = New LineEditorControl()
        Me.ComponentBindingHeaderView = New LineEditorControl()
        Me.GeneratedFilesHeaderView = New LineEditorControl()
        Me.LayoutFilePageArea = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'LayoutFileHeaderView
        '
        Me.LayoutFileHeaderView.Name = "LayoutFileHeaderView"
        Me.LayoutFileHeaderView.Location = New System.Drawing.Point(8, 8)
        Me.LayoutFileHeaderView.Size = New System.Drawing.Size(320, 14)
        Me.LayoutFileHeaderView.TabIndex = 0
        Me.Controls.Add(Me.LayoutFileHeaderView)
        '
        'ComponentBindingHeaderView
        '
        Me.ComponentBindingHeaderView.Name = "ComponentBindingHeaderView"
        Me.ComponentBindingHeaderView.Location = New System.Drawing.Point(8, 28)
        Me.ComponentBindingHeaderView.Size = New System.Drawing.Size(320, 14)
        Me.ComponentBindingHeaderView.TabIndex = 1
        Me.Controls.Add(Me.ComponentBindingHeaderView)
        '
        'GeneratedFilesHeaderView
        '
        Me.GeneratedFilesHeaderView.Name = "GeneratedFilesHeaderView"
        Me.GeneratedFilesHeaderView.Location = New System.Drawing.Point(8, 48)
        Me.GeneratedFilesHeaderView.Size = New System.Drawing.Size(320, 14)
        Me.GeneratedFilesHeaderView.TabIndex = 2
        Me.Controls.Add(Me.GeneratedFilesHeaderView)
        '
        'LayoutFilePageArea
        '
        Me.LayoutFilePageArea.Name = "LayoutFilePageArea"
        Me.LayoutFilePageArea.Location = New System.Drawing.Point(8, 68)
        Me.LayoutFilePageArea.Size = New System.Drawing.Size(320, 96)
        Me.LayoutFilePageArea.TabIndex = 3
        Me.Controls.Add(Me.LayoutFilePageArea)
        '
        'LayoutFileSettingsPanel
        '
        Me.FilePageView = New FilePropertiesControl()
        Me.FilePageView.Name = "FilePageView"
        Me.FilePageView.Location = New System.Drawing.Point(8, 170)
        Me.FilePageView.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.FilePageView)
        Me.ComponentBindingPageView = New FilePropertiesControl2()
        Me.ComponentBindingPageView.Name = "ComponentBindingPageView"
        Me.ComponentBindingPageView.Location = New System.Drawing.Point(8, 272)
        Me.ComponentBindingPageView.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.ComponentBindingPageView)
        Me.GeneratedFilesPageView = New CodeBehindPanel()
        Me.GeneratedFilesPageView.Name = "GeneratedFilesPageView"
        Me.GeneratedFilesPageView.Location = New System.Drawing.Point(8, 374)
        Me.GeneratedFilesPageView.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.GeneratedFilesPageView)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 178)
        Me.Name = "LayoutFileSettingsPanel"
        Me.ResumeLayout(False)
    End Sub
End Class

End Namespace
