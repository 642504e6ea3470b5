Option Explicit On 
Option Strict On

Imports TSWizards

Imports BaseClasses.Resources

Namespace DesignerUI


Partial Friend Class MigrationWarningStep

    Inherits TSWizards.BaseStep

    ''' <summary>
    ''' Plain field set by the caller. Nothing in this class assigns it.
    ''' </summary>
    Friend WarningText As String

    ''' <summary>
    ''' The handler is added after InitializeComponent, so validation can rely on the designer
    ''' controls being created.
    ''' </summary>
    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        AddHandler MyBase.ValidateStep, AddressOf MigrationWarningStep_ValidateStep

    End Sub

    'Control clean-up code
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose call, where disposing is True, and
        ' not when this runs from the finalizer.
        If disposing Then
            ' The ErrorProvider was created with Components as its container, so disposing the
            ' container releases it as well.
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        ' Runs on both paths so that BaseStep and the child controls are released too.
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A component rather than a child control: it is never added to Controls and is owned by the
    ''' Components container.
    ''' </summary>
    Friend WithEvents ErrorProviderControl As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' Controls stack at x=8 in tab order 0 to 7, with tops running from 8 to 178; the help link at
    ''' 178 with height 20 ends at 198, inside the 212-pixel step height.
    ''' </summary>
    Friend WithEvents DescriptionLabelTwoControl As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabelThree As System.Windows.Forms.Label
    Friend WithEvents TitleLabelControl As System.Windows.Forms.Label
    Friend WithEvents WarningIconOneControl As System.Windows.Forms.PictureBox
    Friend WithEvents WarningIconTwoControl As System.Windows.Forms.PictureBox
    Friend WithEvents DetailLabel As System.Windows.Forms.Label
    Friend WithEvents InfoPicture As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' WithEvents lets the LinkClicked handler bind through its Handles clause.
    ''' </summary>
    Friend WithEvents HelpLinkControl As System.Windows.Forms.LinkLabel

#End Region

    ''' <summary>
    ''' Uses the same "ConfirmMigration" topic as the finish step. Keep the two in step.
    ''' </summary>
    Private Sub HelpLinkControl_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLinkControl.LinkClicked
        ' Explore the help link
        HelpLauncher.ShowHelpTopic(Me, "ConfirmMigration")
    End Sub


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.ErrorProviderControl = New System.Windows.Forms.ErrorProvider(Me.Components)
        Me.DescriptionLabelTwoControl = New System.Windows.Forms.Label()
        Me.DescriptionLabelThree = New System.Windows.Forms.Label()
        Me.TitleLabelControl = New System.Windows.Forms.Label()
        Me.WarningIconOneControl = New System.Windows.Forms.PictureBox()
        Me.WarningIconTwoControl = New System.Windows.Forms.PictureBox()
        Me.DetailLabel = New System.Windows.Forms.Label()
        Me.InfoPicture = New System.Windows.Forms.PictureBox()
        Me.HelpLinkControl = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'DescriptionLabelTwoControl
        '
        Me.DescriptionLabelTwoControl.Name = "DescriptionLabelTwoControl"
        Me.DescriptionLabelTwoControl.Location = New System.Drawing.Point(8, 8)
        Me.DescriptionLabelTwoControl.Size = New System.Drawing.Size(320, 20)
        Me.DescriptionLabelTwoControl.TabIndex = 0
        Me.DescriptionLabelTwoControl.Text = "Description Label Two"
        Me.Controls.Add(Me.DescriptionLabelTwoControl)
        '
        'DescriptionLabelThree
        '
        Me.DescriptionLabelThree.Name = "DescriptionLabelThree"
        Me.DescriptionLabelThree.Location = New System.Drawing.Point(8, 34)
        Me.DescriptionLabelThree.Size = New System.Drawing.Size(320, 20)
        Me.DescriptionLabelThree.TabIndex = 1
        Me.DescriptionLabelThree.Text = "Description Label Three"
        Me.Controls.Add(Me.DescriptionLabelThree)
        '
        'TitleLabelControl
        '
        Me.TitleLabelControl.Name = "TitleLabelControl"
        Me.TitleLabelControl.Location = New System.Drawing.Point(8, 60)
        Me.TitleLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.TitleLabelControl.TabIndex = 2
        Me.TitleLabelControl.Text = "Title Label"
        Me.Controls.Add(Me.TitleLabelControl)
        '
        'WarningIconOneControl
        '
        Me.WarningIconOneControl.Name = "WarningIconOneControl"
        Me.WarningIconOneControl.Location = New System.Drawing.Point(8, 86)
        Me.WarningIconOneControl.Size = New System.Drawing.Size(16, 16)
        Me.WarningIconOneControl.TabIndex = 3
        Me.Controls.Add(Me.WarningIconOneControl)
        '
        'WarningIconTwoControl
        '
        Me.WarningIconTwoControl.Name = "WarningIconTwoControl"
        Me.WarningIconTwoControl.Location = New System.Drawing.Point(8, 108)
        Me.WarningIconTwoControl.Size = New System.Drawing.Size(16, 16)
        Me.WarningIconTwoControl.TabIndex = 4
        Me.Controls.Add(Me.WarningIconTwoControl)
        '
        'DetailLabel
        '
        Me.DetailLabel.Name = "DetailLabel"
        Me.DetailLabel.Location = New System.Drawing.Point(8, 130)
        Me.DetailLabel.Size = New System.Drawing.Size(320, 20)
        Me.DetailLabel.TabIndex = 5
        Me.DetailLabel.Text = "Detail"
        Me.Controls.Add(Me.DetailLabel)
        '
        'InfoPicture
        '
        Me.InfoPicture.Name = "InfoPicture"
        Me.InfoPicture.Location = New System.Drawing.Point(8, 156)
        Me.InfoPicture.Size = New System.Drawing.Size(16, 16)
        Me.InfoPicture.TabIndex = 6
        Me.Controls.Add(Me.InfoPicture)
        '
        'HelpLinkControl
        '
        Me.HelpLinkControl.Name = "HelpLinkControl"
        Me.HelpLinkControl.Location = New System.Drawing.Point(8, 178)
        Me.HelpLinkControl.Size = New System.Drawing.Size(320, 20)
        Me.HelpLinkControl.TabIndex = 7
        Me.HelpLinkControl.Text = "Help Link"
        Me.Controls.Add(Me.HelpLinkControl)
        '
        'MigrationWarningStep
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 212)
        Me.Name = "MigrationWarningStep"
        Me.ResumeLayout(False)
    End Sub
End Class ' Class MigrationWarningStep

End Namespace
