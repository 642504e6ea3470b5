Option Strict On
Option Explicit On

Namespace Designer
Partial Friend Class BuildProgressForm

    ''' <summary>
    ''' These are the Win32 WM_SYSCOMMAND message and its SC_CLOSE command value.
    ''' </summary>
    Friend Const WmSysCommand As Integer = 274
    Friend Const ScClose As Integer = 61536

    Public Sub New()
        InitializeComponent()
        AddHandler ErrorsOrWarningsButton.Click, AddressOf ErrorsOrWarningsButton_Click
        AddHandler AutoCloseCheckBox.CheckedChanged, AddressOf AutoCloseCheckBox_CheckedChanged
        AddHandler CloseButton.Click, AddressOf CloseButton_Click
        IncrementDelegate = AddressOf CountGenerated
    End Sub

    Friend BuildSucceeded As Boolean
    Friend StatusPanel As GalvaVik.DesignerUI.AppWizard
    Delegate Sub SetControlEnabledHandler(ByVal ctrl As Control, ByVal enabled As Boolean)
    'used by SetControlEnabledSafely

    Friend HasBuildWarnings As Boolean
    Friend BuildInProgress As Boolean
    Friend IsConfigurationTested As Boolean

    Friend IsBuildCancelled As Boolean
    Friend StatusText As String
    'generally, this builder is running in a new thread
    'we need to touch controls created in MainThread
    'ErrorMessages:  store auto builder errors
    'WarningMessages: store auto builder warnings
    Friend ErrorMessages As System.Collections.ArrayList, WarningMessages As System.Collections.ArrayList

    Friend IsBuildFinished As Boolean
    'AltF4Pressed is flag for Alt+F4 pressed
    Friend AltF4Pressed As Boolean
    Friend IsFormClosing As Boolean

    Friend Sub SetControlEnabledSafely(ByVal ctrl As Control, ByVal enabled As Boolean)
        ' The array order must match the SetControlEnabledHandler parameters.
        Dim args(1) As Object
        args(0) = ctrl
        args(1) = enabled
        Dim handler As New SetControlEnabledHandler(AddressOf SetControlEnabled)
        ' Invoke runs SetControlEnabled on the thread that owns the form and blocks the caller
        ' until it returns. The form's handle must already exist.
        Me.Invoke(handler, args)
    End Sub

    Private Sub SetControlEnabled(ByVal ctrl As Control, ByVal enabled As Boolean)
        ctrl.Enabled = enabled
    End Sub


#Region "Progress Bar Section"

    '*****************
    'Progress Bar Setions
    '*****************
    Friend Enum Increment
        HTMLLayout
        CodeFile
        StoreProcedure
        ASPX
        None
    End Enum
    Delegate Sub BuildStepHandler(ByVal e As StatusMessageEventArgs, ByRef done As System.Threading.AutoResetEvent)
    Delegate Sub IncrementHandler(ByVal increment As Increment)
    Friend BuildStepDelegate As BuildStepHandler
    Friend IncrementDelegate As IncrementHandler

    Friend ReadOnly Property BuildStepCallback() As BuildStepHandler
        Get
            Return BuildStepDelegate
        End Get
    End Property

    Friend ReadOnly Property IsBuildRunning() As Boolean
        Get
            Return BuildInProgress
        End Get
    End Property

    Friend ReadOnly Property IncrementCallback() As IncrementHandler
        Get
            Return IncrementDelegate
        End Get
    End Property

    Friend Sub HandleBuildStep(ByVal e As StatusMessageEventArgs, ByVal increment As Increment)
        If IsDisposed Then Return
        UpdateProgressBar(e)
    End Sub

    ''' <summary>Counts one generated file (or installed stored procedure) of its kind.</summary>
    Private Sub CountGenerated(ByVal increment As Increment)
        If IsDisposed Then Return
        If Me.InvokeRequired Then
            Me.BeginInvoke(New IncrementHandler(AddressOf CountGenerated), increment)
            Return
        End If
        Dim counter As Label = Nothing
        Select Case increment
            Case BuildProgressForm.Increment.CodeFile : counter = CodeFileCountLabel
            Case BuildProgressForm.Increment.ASPX : counter = AspxCountLabel
            Case BuildProgressForm.Increment.HTMLLayout : counter = HtmlLayoutCountLabel
            Case BuildProgressForm.Increment.StoreProcedure : counter = StoreProcedureCountLabel
        End Select
        If counter IsNot Nothing Then counter.Text = CStr(CInt(counter.Text) + 1)
    End Sub

    ''' <summary>
    ''' The build has ended: the result is shown, Cancel gives way to Close, and a successful
    ''' build closes the dialog when Auto Close is ticked. May be called from the build thread.
    ''' </summary>
    Friend Sub BuildFinished(ByVal success As Boolean)
        If IsDisposed Then Return
        If Me.InvokeRequired Then
            Try
                Me.BeginInvoke(New Action(Of Boolean)(AddressOf BuildFinished), success)
            Catch ex As InvalidOperationException
                ' closed meanwhile
            End Try
            Return
        End If
        IsBuildFinished = True
        BuildSucceeded = success
        If success Then
            ProgressMessageLabel.Text = "The application was built successfully."
        Else
            ProgressMessageLabel.Text = "The application could not be built."
            If WarningMessages IsNot Nothing Then ErrorMessageLabel.Text = CStr(WarningMessages(WarningMessages.Count - 1))
        End If
        cancelButton.Enabled = False
        CloseButton.Enabled = True
        If success AndAlso AutoCloseCheckBox.Checked Then Me.Close()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cancelButton.Click
        ' Once the build has finished, this button does nothing.
        If Not IsBuildFinished Then
            Dim str As String = "Are you sure you want to cancel the build? If you cancel the build,"
            str += " please ""Rebuild All"" the next time you build to avoid errors." & vbCrLf & vbCrLf
            str += "Once you cancel the build, you should not close GalvaVik Desiger untill cancelling the build"
            str += " has finished, or you may get a program exception. If you want to close GalvaVik Desiger too,"
            str += " please wait about 5 seconds after confirming this message."
            ' Button2 ("No") is the default, so pressing Enter does not cancel the build.
            Dim result As DialogResult = MessageBox.Show(str, "Cancel Build", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If result = DialogResult.Yes Then
                ' The cancel request is sent before the form closes.
                GalvaVik.DesignerUI.RegenerationManager.Cancel()
                Me.Close()
                Exit Sub
            Else
                Exit Sub
            End If
        End If
    End Sub

    Private Sub CloseForm()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the step's message, and keeps an error or warning for the Errors Or Warnings
    ''' button. May be called from the build thread.
    ''' </summary>
    Private Sub UpdateProgressBar(ByVal e As StatusMessageEventArgs)
        If Me.InvokeRequired Then
            Try
                Me.BeginInvoke(New Action(Of StatusMessageEventArgs)(AddressOf UpdateProgressBar), e)
            Catch ex As InvalidOperationException
                ' closed meanwhile
            End Try
            Return
        End If

        ProgressMessageLabel.Text = e.Message
        Select Case e.Level
            Case MessageHub.MessageLevel.InternalError
                If ErrorMessages Is Nothing Then ErrorMessages = New System.Collections.ArrayList()
                ErrorMessages.Add(e.Message)
            Case MessageHub.MessageLevel.Warning
                If WarningMessages Is Nothing Then WarningMessages = New System.Collections.ArrayList()
                WarningMessages.Add(e.Message)
                HasBuildWarnings = True
        End Select
        ErrorsOrWarningsButton.Enabled = ErrorMessages IsNot Nothing OrElse WarningMessages IsNot Nothing

    End Sub

    ''' <summary>Lists the errors, then the warnings, the build has reported so far.</summary>
    Private Sub ErrorsOrWarningsButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim messages As New System.Collections.ArrayList()
        If ErrorMessages IsNot Nothing Then messages.AddRange(ErrorMessages)
        If WarningMessages IsNot Nothing Then messages.AddRange(WarningMessages)
        DesignerUtilities2.ShowErrorList(Me, Me.Text, messages)
    End Sub

    ''' <summary>Ticking Auto Close once the build has finished closes the dialog.</summary>
    Private Sub AutoCloseCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If AutoCloseCheckBox.Checked AndAlso IsBuildFinished Then Me.Close()
    End Sub

#End Region

    Private Sub TestConfigurationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestConfigurationButton.Click
        GalvaVik.DesignerUI.WebBrowserUtils.RunTroubleShootingWizard()
    End Sub

#Region " IF F4 pressed to cancel the build "
    ''' <summary>
    ''' Key events go to the control with focus, so the form and each focusable control are listed
    ''' here.
    ''' </summary>
    Protected Sub HandleKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, _
            cancelButton.KeyDown, ProgressMessageLabel.KeyDown, TestConfigurationButton.KeyDown, ErrorMessageLabel.KeyDown, _
            ErrorsOrWarningsButton.KeyDown, YesButton.KeyDown, TroubleshootLabel.KeyDown, CloseButton.KeyDown, FirstTimeRunLabel.KeyDown
        If e.Alt = True AndAlso e.KeyCode = Keys.F4 Then
            AltF4Pressed = True
        End If
    End Sub
    Protected Sub HandleKeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp, _
            cancelButton.KeyUp, ProgressMessageLabel.KeyUp, TestConfigurationButton.KeyUp, ErrorMessageLabel.KeyUp, _
            ErrorsOrWarningsButton.KeyUp, YesButton.KeyUp, TroubleshootLabel.KeyUp, CloseButton.KeyUp, FirstTimeRunLabel.KeyUp
        If e.Alt = True AndAlso e.KeyCode = Keys.F4 Then
            Exit Sub
        End If
    End Sub
#End Region

End Class

Friend Class InternalNamedTable
    Inherits GalvaVik.Designer.Schema.ColumnDefinition
    Friend InternalNameText As String
    Friend Sub New(ByVal InternalName As String, ByVal tableDefinition As GalvaVik.Designer.Schema.TableDefinition2)
        MyBase.New(InternalName, tableDefinition)
    End Sub
    ''' <summary>
    ''' This reads only InternalNameText, which the constructor leaves Nothing. The name given to
    ''' New goes only to the base class.
    ''' </summary>
    Friend Property InternalName() As String
        Get
            Return Me.InternalNameText
        End Get
        Set(ByVal Value As String)
            Me.InternalNameText = Value
        End Set
    End Property

End Class

''' <summary>
''' Implement a drop down list with items that have long text which are automatically displayed in a popup window for
''' readability.
''' </summary>
Friend NotInheritable Class DropDownTooltipComboBox
    Inherits ComboBox
    'Popup window used to display long items in the drop down list.
    Private toolTipWindow As ItemToolTip

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        'Overridden to detect mouse moves during drop down phase and to
        'move/size popup window accordingly.
        If m.Msg = &H134& Then
            ' 0x134 is WM_CTLCOLORLISTBOX, which the drop-down list sends each time it paints. Its
            ' LParam carries the list box handle, so it is passed on as listHandle. The base
            ' WndProc runs first, so default colouring is unchanged.
            UpdateToolTip(m.LParam)
        End If
    End Sub

    ''' <summary>
    ''' The popup is never added to Controls, so the base Dispose would not reach it.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If toolTipWindow IsNot Nothing Then
                toolTipWindow.Dispose()
                toolTipWindow = Nothing
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub HandleDropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DropDownClosed
        'Overruled behavior
        'At this point, the mouse may still be positioned over an item in the drop down list
        'but since the drop down list is closed, we need to hide the popup window.
        If toolTipWindow IsNot Nothing Then toolTipWindow.Hide()
    End Sub

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Private Structure NativeRect
        <System.Runtime.InteropServices.FieldOffset(0)> Friend Left As Integer
        <System.Runtime.InteropServices.FieldOffset(4)> Friend Top As Integer
        <System.Runtime.InteropServices.FieldOffset(8)> Friend Right As Integer
        <System.Runtime.InteropServices.FieldOffset(12)> Friend Bottom As Integer
    End Structure
    Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As IntPtr, ByRef rect As NativeRect) As Integer

    Private Function IsMouseOverDropDown(ByVal cursorPosition As Point, ByVal listHandle As IntPtr) As Boolean
        Dim rect As New NativeRect
        ' If GetWindowRect fails, the result is false and the popup is left as it is.
        If GetWindowRect(listHandle, rect) = 0 Then
            Return False
        End If
        If rect.Left <= cursorPosition.X AndAlso rect.Right >= cursorPosition.X AndAlso rect.Top <= cursorPosition.Y AndAlso rect.Bottom >= cursorPosition.Y Then
            Return True
        End If
        'At this point we know the mouse is no longer over the drop down list but since
        'the popup window is shown as a result of mouse moves over the actual items in
        'the drop down list, we need to hide the popup window as well.
        toolTipWindow.Hide()
        Return False
    End Function

    Private Declare Function GetScrollPos Lib "user32" (ByVal hwnd As IntPtr, ByVal bar As Integer) As Integer

    ''' <summary>
    ''' scrollPos is also returned ByRef so the caller can place the popup relative to the top
    ''' visible item. The result is -1 for an empty list or any position outside 0 to Items.Count -
    ''' 1.
    ''' </summary>
    Private Function GetItemIndexAt(ByVal y As Integer, ByVal listHandle As IntPtr, ByRef scrollPos As Integer) As Integer
        'Calculate the index of the item over which the mouse is currently positioned.
        scrollPos = GetScrollPos(listHandle, 1) 'SB_VERT 
        ' Worked example: with ClientSize.Height 21, ItemHeight 15 and y = 40 below the box,
        ' Ceiling(19 / 15) = 2, so index = scrollPos + 1, the second visible item. Above the box,
        ' with DropDownHeight 106 and y = -100, Ceiling(6 / 15) = 1, so index = scrollPos, the top
        ' visible item.
        Dim index As Integer = scrollPos - 1 'Zero coordinate is at the top of the decorated client area.       
        'Adjust for phase where the drop down list is shown above the combo box.
        If System.Math.Sign(y) = -1 Then
            'Since the coordinate is negative at this point, plus means minus i.e. add the negative value.
            index += CInt(System.Math.Ceiling((DropDownHeight + y) / ItemHeight))
        Else
            'Need to account for scroll position as well.
            index += CInt(System.Math.Ceiling((y - (ClientSize.Height)) / ItemHeight))
        End If
        'Give it a sanity check.
        If (index >= 0) AndAlso (index < Items.Count) Then Return index
        'No result implies that the item index is greater than the number of items in the drop down list
        'which will happen when the mouse is over the drop down scrollbar at the RHS of the drop down list.
        Return -1
    End Function

    Private Sub UpdateToolTip(ByVal listHandle As IntPtr)
        ' The popup is created lazily on the first paint message of the drop-down list.
        If toolTipWindow Is Nothing Then toolTipWindow = New ItemToolTip

        ' MousePosition is in screen coordinates, matching GetWindowRect. It is converted to
        ' client coordinates only after the hit test.
        Dim position As Point = Windows.Forms.Control.MousePosition
        'Fail if the mouse is not over the drop down list.
        If Not (IsMouseOverDropDown(position, listHandle)) Then Exit Sub

        'Fail if we're unable to calculate the index of the item under the mouse.
        position = PointToClient(position)
        Dim topIndex As Integer = -1
        Dim itemIndex As Integer = GetItemIndexAt(position.Y, listHandle, topIndex)
        'Fail if an exact index match is not found.
        If itemIndex = -1 Then Exit Sub

        'Can use the exact index to get the exact item under the mouse since an exact index match is available.
        Dim itemText As String = Items(itemIndex).ToString.Replace(System.Environment.NewLine, "X")
        Using g As Graphics = CreateGraphics
            Dim clientSz As Size = ClientSize
            ' The width test uses the combo's Font, but the popup is sized with its own Font
            ' below.
            If g.MeasureString(itemText, Font).Width > clientSz.Width Then
                ' A y of exactly 0 falls into the above-the-box branch.
                If System.Math.Sign(position.Y) = 1 Then
                    'Hides the regular drop down list where it's being shown above the combo region.
                    position = New Point(1, 1 + clientSz.Height + ItemHeight * (itemIndex - topIndex))
                Else
                    'Calculating the upper left point to display the item.
                    position = New Point(1, 1 - DropDownHeight + ItemHeight * (itemIndex - topIndex))
                End If
                ' The popup has no parent window, so its location must be in screen coordinates.
                position = PointToScreen(position)
                'Sizing/locating/showing the popup window.
                toolTipWindow.Size = g.MeasureString(itemText, toolTipWindow.Font).ToSize
                ' SizeF.ToSize truncates the fractional width, so one pixel is added back to keep
                ' the last glyph from clipping.
                toolTipWindow.Width += 1 'Adjust width for some padding all around.
                toolTipWindow.Text = itemText
                toolTipWindow.Location = position
                toolTipWindow.ShowToolTip()
            Else
                'Just in case an item has been resized to be short enough to avoid being displayed in the popup window,
                'then an earlier popup window for the item may be visible hence we need to make sure it's hidden.
                toolTipWindow.Hide()
            End If
        End Using
    End Sub

    Private Class ItemToolTip
        Inherits Control

        Friend Sub New()
            BackColor = System.Drawing.SystemColors.Info
        End Sub

        Private Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As Integer

        Private Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Integer

        Private Declare Function SendMessage Lib "user32" (ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByRef lParam As IntPtr) As IntPtr

        Friend Sub ShowToolTip()
            If Handle.Equals(IntPtr.Zero) Then CreateControl()
            Dim hwnd As IntPtr = Handle
            ' While hidden, it is detached to the desktop so a parent never clips it.
            If Not Visible Then SetParent(hwnd, IntPtr.Zero)
            ' 1 is SW_SHOWNORMAL.
            ShowWindow(hwnd, 1)
            'Force the control to redraw (that is, if the text is entirely different to the old one).
            Invalidate()
        End Sub

        Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
            Get
                Dim params As CreateParams = MyBase.CreateParams
                'WS_EX_NOACTIVATE | WS_EX_TOOLWINDOW | WS_EX_TOPMOST
                params.ExStyle = params.ExStyle Or &H8000088
                ' With no parent it is created as a top-level window, so Location is taken in
                ' screen coordinates.
                params.Parent = IntPtr.Zero
                Return params
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            ' With no text, neither text nor border is drawn, only the background.
            If String.IsNullOrEmpty(Text) Then Exit Sub
            Using textBrush As Brush = New SolidBrush(ForeColor)
                e.Graphics.DrawString(Text, Font, textBrush, ClientRectangle)
            End Using
            'Need to paint the boundary lines explicitly because we got no high level border props.
            e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, 0, 0, ClientRectangle.Width - 1, ClientRectangle.Height - 1)
        End Sub

    End Class

End Class
End Namespace
