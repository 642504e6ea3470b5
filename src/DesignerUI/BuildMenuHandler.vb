Imports System.Threading

Namespace DesignerUI

''' <summary>
''' The work that Build > Cancel stops. A long-running build registers its worker thread here
''' before it starts and clears it when it ends; Cancel aborts the thread registered.
''' </summary>
Friend Class BuildMenuHandler

    Private Sub New()
    End Sub

    Friend Shared CancelableThread As Thread

End Class

End Namespace
