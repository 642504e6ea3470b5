Imports Microsoft.ApplicationBlocks.Cache
Imports System
Imports System.IO

Namespace Designer


''' <summary>
''' Only shared members are used; the private constructor stops callers from creating instances.
''' </summary>
Public Class CachedFile

    ' A utility class that reads and caches the contents of a file


    ' Private constructor disables instance creation of this class
    Private Sub New()

    End Sub


    ''' <summary>
    ''' Retrieves the file contents of the given filePath.  Each file is only read from disk once, so
    ''' to process the latest changes on disk be sure to exit the application and start again.  Using
    ''' this function ensures that the file object is only loaded once and thus subsequent computation
    ''' using the same file is very fast.</summary>
    ''' <param name="filename">the name of the file to read</param>
    ''' <returns>the contents of the file</returns>
<Obsolete("This method will be removed from future versions. Use CommonUtils.ReadTextFile instead.")> _
        Shared Function getFile(ByVal filename As String) As String
        ' CacheUtils.GetFile does the work, and the filename is passed to it unchanged.
        Return CacheUtils.GetFile(filename)
    End Function

End Class


End Namespace
