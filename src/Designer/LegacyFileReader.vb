' Keeps an older entry point for reading a text file, which now returns the contents through
' DesignerCache; the private constructor leaves only the shared method usable.
Option Strict On
Option Explicit On 

Imports BaseClasses


Namespace Designer


    Friend Class LegacyFileReader

        Private Sub New()
        End Sub


        ''' <summary>
        '''     This method returns the contents of a file.
        ''' </summary>
        <Obsolete("This method will be removed from future versions. Use CommonUtils.ReadTextFile instead.", False)> _
        Friend Shared Function ReadTextFile(ByVal filename As String) As String
            Return DesignerCache.ReadCachedFile(filename)
        End Function

    End Class


End Namespace
