Namespace DesignerUI
    Partial Friend Class WhereClauseStep
        Inherits GalvaVik.DesignerUI.PanelWizardStep

        Private components As System.ComponentModel.IContainer

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents PageBuilderQueryPanel1 As GalvaVik.DesignerUI.WhereClauseEditor


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.SuspendLayout()
            '
            'WhereClauseStep
            '
            Me.PageBuilderQueryPanel1 = New GalvaVik.DesignerUI.WhereClauseEditor()
            Me.PageBuilderQueryPanel1.Name = "PageBuilderQueryPanel1"
            Me.PageBuilderQueryPanel1.Location = New System.Drawing.Point(8, 6)
            Me.PageBuilderQueryPanel1.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.PageBuilderQueryPanel1)
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 120)
            Me.Name = "WhereClauseStep"
            Me.ResumeLayout(False)
        End Sub
    End Class

End Namespace
