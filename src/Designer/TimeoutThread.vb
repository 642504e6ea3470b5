' Runs a method on a background thread and aborts it if it has not finished within a timeout given
' in seconds. Run returns at once after starting a first monitor thread. That thread starts a
' second thread to call the method, then waits on an AutoResetEvent that the second thread sets
' when the method returns.
Imports System
Imports System.Threading
Imports System.Runtime.InteropServices

Namespace Designer
Public Class TimeoutThread
    Private fMethod As ThreadStart
    Private fTimeout As Integer
    Private fPriority As ThreadPriority
    Private evnt As AutoResetEvent

    Public Sub Run(ByVal method As ThreadStart, ByVal timeoutInSeconds As Integer, Optional ByVal priority As ThreadPriority = ThreadPriority.Normal)
        Me.fMethod = method
        Me.fTimeout = timeoutInSeconds
        Me.fPriority = priority

        Dim monitor As New Thread(AddressOf Me.Main)
        monitor.Priority = Me.fPriority
        monitor.Name = "Timeout Thread - 1st"
        monitor.Start()
    End Sub

    Private Sub Main()
        evnt = New AutoResetEvent(False)
        Dim monitor As New Thread(AddressOf Me.SecondMain)
        monitor.Priority = Me.fPriority
        monitor.Name = "Timeout Thread - 2nd"
        evnt.Reset()
        monitor.Start()

        ' With a 30-second timeout, Abort is called only if the method has not returned after 30
        ' seconds.
        If Not evnt.WaitOne(TimeSpan.FromSeconds(Me.fTimeout), False) Then  'We blew our timeout
            monitor.Abort()
        End If
    End Sub

    Private Sub SecondMain()
        Me.fMethod.Invoke() 'The thread method finished (not aborted)
        evnt.Set()
    End Sub
End Class
End Namespace
