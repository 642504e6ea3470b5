''' <summary>
''' Checks at startup that the process can run this assembly. EnsureFullTrust runs Check32BitProcess
''' only when existingLicenseTest is true. It turns a SecurityException from that check into a Full
''' Trust message and an InvalidOperationException. Check32BitProcess rejects 64-bit processes,
''' where IntPtr.Size is 8. It then passes the kernel32 module handle and this assembly's instance
''' handle to ManipulateDecoder, and exits with code 1 on False. In an interactive session each
''' failure shows a message box and exits with code 1 before the throw; otherwise the exception
''' reaches the caller.
''' </summary>
<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Auto, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
Friend NotInheritable Class PlatformGuard
	<System.Runtime.InteropServices.DllImport("kernel32.dll")> _
	Private Shared Function GetModuleHandle(ByVal moduleName As String) As IntPtr
	End Function

	Friend Shared Sub EnsureFullTrust(ByVal handleTest As Boolean, ByVal existingLicenseTest As Boolean)
		If existingLicenseTest Then
			Try
				Check32BitProcess(handleTest)
			Catch ex As System.Security.SecurityException
				Dim message As String = _
				  String.Format("The assembly '{0}' requires Full Trust to run properly. Please contact the publisher for instructions on how to enable Full Trust.", _
									System.Reflection.Assembly.GetExecutingAssembly())
				If Environment.UserInteractive Then
					MessageBox.Show( _
					  CType(Nothing, IWin32Window), _
					  message, _
					  "Full Trust Required", _
					  MessageBoxButtons.OK, _
					  MessageBoxIcon.Error _
					)
					Environment.Exit(1)
				End If
				Throw New InvalidOperationException(message, ex)
			End Try
		End If
		DisposeTest()
	End Sub

	Friend Shared Sub Check32BitProcess(ByVal handleTest As Boolean)
		Dim moduleHandle As IntPtr = PlatformGuard.GetModuleHandle("kernel32.dll")
		SyncLock GetType(Object)
			If IntPtr.Size = 8 Then
				If Environment.UserInteractive Then
					MessageBox.Show( _
					  CType(Nothing, IWin32Window), _
					  "This software was designed for use with 32-bit versions of Windows. Please contact the publisher for a compatible version.", _
					  "64-bit Hosts Not Supported", _
					  MessageBoxButtons.OK, _
					  MessageBoxIcon.Error _
					)
					Environment.Exit(1)
				End If
				Throw New InvalidOperationException("This software was designed for use with 32-bit versions of Windows. Please contact the publisher for a compatible version.")
			End If
			' Both handles are narrowed with ToInt32 only after the 64-bit check. In a 32-bit
			' process they always fit, whereas ToInt32 throws OverflowException for a 64-bit value
			' beyond the Integer range.
			If Not ManipulateDecoder(moduleHandle.ToInt32(), System.Runtime.InteropServices.Marshal.GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule).ToInt32()) Then
				Environment.[Exit](1)
			End If
		End SyncLock
	End Sub

	Private Shared Sub DisposeTest()
	End Sub

	<System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
	Private Shared Function ManipulateDecoder(ByVal moduleHandle As Integer, ByVal targetHandle As Integer) As Boolean
		Return True
	End Function
End Class
