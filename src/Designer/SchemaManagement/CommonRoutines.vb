Imports System.IO

Namespace Designer

    ''' <summary>File checks of the data access generation.</summary>
    Public NotInheritable Class CommonRoutines

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when the file at path was last written before any of newerPaths, so whatever
        ''' was generated into it is out of date. A missing file counts as older than every
        ''' existing one; a missing path in the list is newer than nothing.
        ''' </summary>
        Friend Shared Function IsAnyPathOlder(ByVal path As String, ByVal newerPaths As IList) As Boolean
            Dim written As Date = File.GetLastWriteTimeUtc(path)
            For Each newerPath As String In newerPaths
                If File.Exists(newerPath) AndAlso File.GetLastWriteTimeUtc(newerPath) > written Then
                    Return True
                End If
            Next
            Return False
        End Function

    End Class

End Namespace
