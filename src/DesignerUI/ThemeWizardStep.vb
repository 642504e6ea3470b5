#Region "Imports directives"

Option Strict On
Option Explicit On 

Imports GalvaVik.Designer

#End Region

Namespace DesignerUI
Partial Friend Class ThemeWizardStep
    Inherits WizardStep

#Region "Fields"
    Friend CurrentIndex As Integer = 0
    Friend SearchText As String = ""
    Friend IsNavigable As Boolean = True
    Friend IsDirty As Boolean = False
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents ThemesPanelField As Panel
    Friend WithEvents StepDescriptionLabelField As Label
#End Region

    ''' <summary>
    ''' InitializeComponent must run first, because it creates pnlStepDescription, which is removed
    ''' from this step's controls below.
    ''' </summary>
    Friend Sub New(ByVal isEditMode As Boolean)
        MyBase.New()

        Me.InitializeComponent()

        Me.IsEditMode = isEditMode

        ' The description panel is only taken out of the Controls collection; this line does not
        ' dispose it.
        Me.Controls.Remove(Me.pnlStepDescription)

    End Sub

    ''' <summary>
    ''' Components is released only when disposing is True; the base Dispose is always called.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.Components Is Nothing Then
                Me.Components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

    Private Sub ClearNavigationFlags(ByVal e As PageItemControl)
        Me.OnNext()
    End Sub

    ''' <summary>
    ''' Each read returns a new delegate bound to this instance's HandleBuildDialog.
    ''' </summary>
    Friend ReadOnly Property BuildDialogCallback() As BuildDialogHandler
        Get
            Return New BuildDialogHandler(AddressOf Me.HandleBuildDialog)
        End Get
    End Property

    ''' <summary>
    ''' Event handler for key down events (enter, escape)
    ''' </summary>
    ''' <param name="sender">Control that generated event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Friend Sub HandleEnterOrEscape(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown, ThemesPanelField.KeyDown, StepDescriptionLabelField.KeyDown
        ' Enter is marked handled after moving on. Escape cancels the wizard without setting
        ' e.Handled here.
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            'Go to the next step in the wizard
            Me.OnNext()
            e.Handled = True
        ElseIf e.KeyCode = System.Windows.Forms.Keys.Escape Then
            'Exit from the wizard
            CType(Me.Wizard, AppWizard).CancelClicked()
        End If
    End Sub

    ''' <summary>
    ''' A page is two steps of CurrentIndex, so a CurrentIndex of 3 scrolls by -6 in total. With the
    ''' initial value of 0, nothing moves.
    ''' </summary>
    Protected Sub PageUpFromTop(ByVal e As PageItemControl)
        Me.ScrollBy(-CurrentIndex)
        Me.ScrollBy(-CurrentIndex)
    End Sub

    Protected Sub PageDownFromTop(ByVal e As PageItemControl)
        Me.ScrollBy(CurrentIndex)
        Me.ScrollBy(CurrentIndex)
    End Sub

    ''' <summary>
    ''' A single step moves by CurrentIndex, not by one.
    ''' </summary>
    Protected Sub MoveUpOne(ByVal e As PageItemControl)
        Me.ScrollBy(-CurrentIndex)
    End Sub

    Protected Sub MoveDownOne(ByVal e As PageItemControl)
        Me.ScrollBy(CurrentIndex)
    End Sub

    ''' <summary>
    ''' Left and right always move by exactly one, whatever CurrentIndex is.
    ''' </summary>
    Protected Sub MoveLeft(ByVal e As PageItemControl)
        Me.ScrollBy(-1)
    End Sub

    Protected Sub MoveRight(ByVal e As PageItemControl)
        Me.ScrollBy(1)
    End Sub

    Protected Sub MoveHome(ByVal e As PageItemControl)
        Me.ScrollTo(0)
    End Sub

    ''' <summary>
    ''' Sink for default keydown event handler.  Sets e.handled = true.
    ''' </summary>
    ''' <param name="sender"> Object that generated event </param>
    ''' <param name="e"> Event args.  e.handled set to true by sink </param>
    ''' <remarks></remarks>
    Private Sub DefaultStepKeyDownSink(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown, ThemesPanelField.KeyDown, StepDescriptionLabelField.KeyDown
        ' Every KeyDown from these sources is marked handled, including Enter and Escape.
        e.Handled = True
    End Sub

    ' Sink for default keyup event handler. Sets e.handled = true for those keys normally handled by the step.
    Private Sub DefaultStepKeyUpSink(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyUp, ThemesPanelField.KeyUp, StepDescriptionLabelField.KeyUp
        ' Each navigation key is marked handled before it moves. The move helpers are passed
        ' Nothing, so they must not rely on their argument.
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.PageDown
                e.Handled = True
                PageDownFromTop(Nothing)
            Case System.Windows.Forms.Keys.PageUp
                e.Handled = True
                PageUpFromTop(Nothing)
            Case System.Windows.Forms.Keys.Down
                e.Handled = True
                MoveDownOne(Nothing)
            Case System.Windows.Forms.Keys.Up
                e.Handled = True
                MoveUpOne(Nothing)
            Case System.Windows.Forms.Keys.Left
                e.Handled = True
                MoveLeft(Nothing)
            Case System.Windows.Forms.Keys.Right
                e.Handled = True
                MoveRight(Nothing)
            Case System.Windows.Forms.Keys.Home
                e.Handled = True
                MoveHome(Nothing)
            Case System.Windows.Forms.Keys.End
                e.Handled = True
                MoveEnd(Nothing)
            Case Else
                ' Only Ctrl on its own, without Alt or Shift, is forwarded to the tab control
                ' handler, with Nothing as sender.
                If e.Alt = False AndAlso e.Control = True AndAlso e.Shift = False Then
                    OnTabControlKeyDown(Nothing, e)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sink for default keypress event handler.  Sets e.handled = true.
    ''' </summary>
    ''' <param name="sender"> Object that generated event </param>
    ''' <param name="e"> Event args.  e.handled set to true by sink </param>
    ''' <remarks></remarks>
    Private Sub DefaultStepKeyPressSink(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles Me.KeyPress, ThemesPanelField.KeyPress, StepDescriptionLabelField.KeyPress
        ' Marking KeyPress handled stops the default processing of typed characters for these
        ' controls.
        e.Handled = True
    End Sub

    Public Delegate Sub BuildDialogHandler(ByVal buildDlg As BuildProgressForm)


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.ThemesPanelField = New Panel()
        Me.StepDescriptionLabelField = New Label()
        Me.SuspendLayout()
        '
        'ThemesPanelField
        '
        Me.ThemesPanelField.Name = "ThemesPanelField"
        Me.ThemesPanelField.Location = New System.Drawing.Point(8, 8)
        Me.ThemesPanelField.Size = New System.Drawing.Size(320, 96)
        Me.ThemesPanelField.TabIndex = 0
        Me.Controls.Add(Me.ThemesPanelField)
        '
        'StepDescriptionLabelField
        '
        Me.StepDescriptionLabelField.Name = "StepDescriptionLabelField"
        Me.StepDescriptionLabelField.Location = New System.Drawing.Point(8, 110)
        Me.StepDescriptionLabelField.Size = New System.Drawing.Size(320, 20)
        Me.StepDescriptionLabelField.TabIndex = 1
        Me.StepDescriptionLabelField.Text = "Step Description"
        Me.Controls.Add(Me.StepDescriptionLabelField)
        '
        'ThemeWizardStep
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 144)
        Me.Name = "ThemeWizardStep"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
