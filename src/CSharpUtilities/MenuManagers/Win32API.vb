Namespace CSharpUtilities.MenuManagers

    ''' <summary>
    ''' Focus look-ups for the Edit menu: which window has the keyboard focus, and the managed
    ''' control behind a window handle. The focus is found through the active form's chain of
    ''' active controls, so it works wherever Windows Forms runs.
    ''' </summary>
    Friend NotInheritable Class Win32API

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The handle of the innermost focused control of the active form, or IntPtr.Zero when no
        ''' form of this program is active.
        ''' </summary>
        Friend Shared Function GetFocus() As IntPtr
            Dim form As Form = Form.ActiveForm
            If form Is Nothing Then Return IntPtr.Zero
            Dim current As Control = form
            Dim container As ContainerControl = TryCast(current, ContainerControl)
            While container IsNot Nothing AndAlso container.ActiveControl IsNot Nothing
                current = container.ActiveControl
                container = TryCast(current, ContainerControl)
            End While
            If Not current.IsHandleCreated Then Return IntPtr.Zero
            Return current.Handle
        End Function

        ''' <summary>
        ''' The control whose window the handle is, or Nothing for a handle that is not one of this
        ''' program's controls.
        ''' </summary>
        Friend Shared Function GetFrameworkControl(ByVal handle As IntPtr) As Control
            If handle = IntPtr.Zero Then Return Nothing
            Return Control.FromHandle(handle)
        End Function

    End Class

End Namespace
