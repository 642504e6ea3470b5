' Keeps a shared cache of code documents keyed by upper-cased file name. GetCodeFile either
' returns a cached document after refreshing it, or builds a C# or VB document based on the
' application's code language setting and caches it. CreateCodeFile builds an uncached document.
' RemoveFromCache and ClearCache drop cached entries.
Namespace DesignerUI
Friend MustInherit Class CodeFileManager

    Friend Shared CodeFileCache As Hashtable = New Hashtable(10)

    Public Sub New()
    End Sub

    Friend Shared Function GetCodeFile(ByVal fileName As String, Optional ByVal checkExists As Boolean = True) As CodeDocument
        ' Replace removes every ".html" and ".xml" in the name, not just a suffix, so " Foo.html "
        ' becomes "Foo".
        fileName = fileName.Trim().Replace(".html", "").Replace(".xml", "")
        Dim codeFile As CodeDocument
        ' The key is taken before the language extension is added, so "foo" and "FOO.xml" share
        ' one entry.
        Dim key As String = fileName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
        codeFile = DirectCast(CodeFileCache(key), CodeDocument)
        If IsNothing(codeFile) Then
            Select Case GalvaVik.Designer.AppInfoSettings.Current.GetCodeLanguageFromString()
                Case System.Management.CodeLanguage.CSharp
                    ' With checkExists False, no extension is added and the file need not exist.
                    If checkExists Then
                        If Not fileName.EndsWith(".cs") Then
                            fileName &= ".cs"
                        End If
                        If Not System.IO.File.Exists(fileName) Then
                            ' A missing file returns Nothing and caches nothing, so a later call
                            ' tries again.
                            Return Nothing
                        End If
                    End If
                    codeFile = New CSharpCodeFile(fileName, True)
                Case System.Management.CodeLanguage.VB
                    If checkExists Then
                        If Not fileName.EndsWith(".vb") Then
                            fileName &= ".vb"
                        End If
                        If Not System.IO.File.Exists(fileName) Then
                            Return Nothing
                        End If
                    End If
                    codeFile = New VisualBasicSourceProcessor(fileName, True)
            End Select
            CodeFileCache.Add(key, codeFile)
        Else
            ' A cache hit reloads the document on every fetch.
            codeFile.Refresh()
        End If
        Return codeFile
    End Function

    Friend Shared Function CreateCodeFile(ByVal fileName As String) As CodeDocument
        Dim codeFile As CodeDocument = Nothing
        Select Case GalvaVik.Designer.AppInfoSettings.Current.GetCodeLanguageFromString()
            Case System.Management.CodeLanguage.CSharp
                codeFile = New CSharpCodeFile(fileName, False)
            Case System.Management.CodeLanguage.VB
                codeFile = New VisualBasicSourceProcessor(fileName, False)
        End Select
        Return codeFile
    End Function

    Friend Shared Sub RemoveFromCache(ByVal fileName As String)
        ' Only upper-cases the name, so it matches GetCodeFile's key only when given the name
        ' without ".html"/".xml" or surrounding spaces.
        Dim key As String = fileName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
        CodeFileCache.Remove(key)
    End Sub

    Friend Shared Sub ClearCache()
        CodeFileCache.Clear()
    End Sub
End Class
End Namespace
