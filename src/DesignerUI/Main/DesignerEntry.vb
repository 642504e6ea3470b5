' Starts the application by passing the command-line arguments to MainForm.Main.
Option Strict On
Option Explicit On

Namespace DesignerUI.Main

Public Module DesignerEntry

    <STAThread()> _
    Public Sub Main(ByVal args() As String)
        MainForm.Main(args)
    End Sub

End Module

End Namespace
