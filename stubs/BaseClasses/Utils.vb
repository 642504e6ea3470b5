' Stands in for BaseClasses.Utils of the outside BaseClasses runtime library: the string, file,
' logging and network helpers the designer calls, written from its calls.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text

Namespace BaseClasses.Utils

    ''' <summary>String, file, network and other helpers.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    Public Class StringUtils

        Public Shared Function InvariantUCase(ByVal s As String) As String
            If s Is Nothing Then Return Nothing
            Return s.ToUpper(CultureInfo.InvariantCulture)
        End Function

        Public Shared Function InvariantLCase(ByVal s As String) As String
            If s Is Nothing Then Return Nothing
            Return s.ToLower(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Replaces every occurrence of oldValue, matched without regard to case.</summary>
        Public Shared Function InvariantReplace(ByVal s As String, ByVal oldValue As String, ByVal newValue As String) As String
            If String.IsNullOrEmpty(s) OrElse String.IsNullOrEmpty(oldValue) Then Return s
            Dim sb As New StringBuilder()
            Dim start As Integer = 0
            Dim found As Integer = s.IndexOf(oldValue, StringComparison.InvariantCultureIgnoreCase)
            While found >= 0
                sb.Append(s, start, found - start).Append(newValue)
                start = found + oldValue.Length
                found = s.IndexOf(oldValue, start, StringComparison.InvariantCultureIgnoreCase)
            End While
            Return sb.Append(s, start, s.Length - start).ToString()
        End Function

        Public Shared Function InvariantEquals(ByVal a As String, ByVal b As String, ByVal ignoreCase As Boolean) As Boolean
            Return String.Compare(a, b, ignoreCase, CultureInfo.InvariantCulture) = 0
        End Function

        ''' <summary>Counts c in the length characters of s that start at startIndex.</summary>
        Public Shared Function GetCharCount(ByVal s As String, ByVal c As Char, ByVal startIndex As Integer, ByVal length As Integer) As Integer
            Dim count As Integer = 0
            If s Is Nothing Then Return 0
            Dim last As Integer = Math.Min(s.Length, startIndex + length) - 1
            For i As Integer = Math.Max(0, startIndex) To last
                If s.Chars(i) = c Then count += 1
            Next
            Return count
        End Function

        ''' <summary>Keeps only the characters of s that are in validChars.</summary>
        Public Shared Function RemoveInvalidCharsFromString(ByVal validChars As Char(), ByVal s As String) As String
            If s Is Nothing Then Return Nothing
            Dim sb As New StringBuilder(s.Length)
            For Each c As Char In s
                If Array.IndexOf(validChars, c) >= 0 Then sb.Append(c)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Puts values, in order, in place of the named specifiers ({Name}, not {0}) of format.
        ''' With replaceAll, every later occurrence of a name takes the value that name got first;
        ''' ignoreCase matches those names without regard to case. Positional specifiers stay for
        ''' String.Format.
        ''' </summary>
        Public Shared Function ReplaceNamedFormatSpecifiers(ByVal format As String, ByVal replaceAll As Boolean, ByVal ignoreCase As Boolean, ByVal values As String()) As String
            If format Is Nothing Then Return Nothing
            Dim seen As New Dictionary(Of String, String)(If(ignoreCase, StringComparer.InvariantCultureIgnoreCase, StringComparer.InvariantCulture))
            Dim nextValue As Integer = 0
            Return Text.RegularExpressions.Regex.Replace(format, "\{([A-Za-z_][A-Za-z0-9_]*)\}",
                Function(m As Text.RegularExpressions.Match) As String
                    Dim name As String = m.Groups(1).Value
                    If replaceAll AndAlso seen.ContainsKey(name) Then Return seen(name)
                    If values Is Nothing OrElse nextValue >= values.Length Then Return m.Value
                    Dim v As String = values(nextValue)
                    nextValue += 1
                    seen(name) = v
                    Return v
                End Function)
        End Function

        Public Shared Sub Trace(ByVal message As String)
            System.Diagnostics.Trace.WriteLine(message)
        End Sub
    End Class

    ''' <summary>Splits delimited text into rows (ArrayLists of fields); a row ends at a line break.</summary>
    Public Class DelimitedDecoder
        Private ReadOnly _delimiter As Char

        Public Sub New(ByVal delimiter As Char)
            _delimiter = delimiter
        End Sub

        ''' <summary>
        ''' Reads at most maxRows rows (all when negative); a row with fewer than minFields fields is
        ''' skipped. Fields may be quoted with double quotes ("" inside stands for one quote).
        ''' </summary>
        Public Function Decode(ByVal text As String, ByVal maxRows As Integer, ByVal minFields As Integer) As ArrayList
            Dim rows As New ArrayList()
            If text Is Nothing Then Return rows
            Dim row As New ArrayList()
            Dim field As New StringBuilder()
            Dim inQuotes As Boolean = False
            Dim i As Integer = 0
            While i < text.Length AndAlso (maxRows < 0 OrElse rows.Count < maxRows)
                Dim c As Char = text.Chars(i)
                If inQuotes Then
                    If c = """"c Then
                        If i + 1 < text.Length AndAlso text.Chars(i + 1) = """"c Then
                            field.Append(c)
                            i += 1
                        Else
                            inQuotes = False
                        End If
                    Else
                        field.Append(c)
                    End If
                ElseIf c = """"c AndAlso field.Length = 0 Then
                    inQuotes = True
                ElseIf c = _delimiter Then
                    row.Add(field.ToString())
                    field.Length = 0
                ElseIf c = ControlChars.Cr OrElse c = ControlChars.Lf Then
                    If c = ControlChars.Cr AndAlso i + 1 < text.Length AndAlso text.Chars(i + 1) = ControlChars.Lf Then i += 1
                    row.Add(field.ToString())
                    field.Length = 0
                    If row.Count >= minFields Then rows.Add(row)
                    row = New ArrayList()
                Else
                    field.Append(c)
                End If
                i += 1
            End While
            If (field.Length > 0 OrElse row.Count > 0) AndAlso (maxRows < 0 OrElse rows.Count < maxRows) Then
                row.Add(field.ToString())
                If row.Count >= minFields Then rows.Add(row)
            End If
            Return rows
        End Function
    End Class

    Public Class FileUtils

        ' The IDE's own per-user files; a project template's solution and project files are copied
        ' (ApplicationProjectBuilder.CreateProject renames them after the copy).
        Private Shared ReadOnly IdeFileExtensions As String() = {".suo", ".user"}

        Public Shared Sub SetFileReadOnly(ByVal path As String, ByVal isReadOnly As Boolean)
            If Not File.Exists(path) Then Return
            Dim attrs As FileAttributes = File.GetAttributes(path)
            If isReadOnly Then
                File.SetAttributes(path, attrs Or FileAttributes.ReadOnly)
            Else
                File.SetAttributes(path, attrs And Not FileAttributes.ReadOnly)
            End If
        End Sub

        ''' <summary>Sets or clears the read-only flag of every file under path.</summary>
        Public Shared Sub SetDirectoryReadOnly(ByVal path As String, ByVal isReadOnly As Boolean)
            If Not Directory.Exists(path) Then Return
            For Each f As String In Directory.GetFiles(path, "*", SearchOption.AllDirectories)
                SetFileReadOnly(f, isReadOnly)
            Next
        End Sub

        Public Shared Function FindFiles(ByVal dir As DirectoryInfo, ByVal pattern As String, ByVal recurse As Boolean) As FileInfo()
            If dir Is Nothing OrElse Not dir.Exists Then Return New FileInfo() {}
            Return dir.GetFiles(pattern, If(recurse, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
        End Function

        ''' <summary>The file's last write time, or defaultValue when it does not exist.</summary>
        Public Shared Function GetLastWriteTime(ByVal path As String, ByVal defaultValue As Date) As Date
            If String.IsNullOrEmpty(path) OrElse Not File.Exists(path) Then Return defaultValue
            Return File.GetLastWriteTime(path)
        End Function

        ''' <summary>The part of fullPath below basePath, or fullPath itself when it is not below it.</summary>
        Public Shared Function GetRelativePathFromFullPath(ByVal basePath As String, ByVal fullPath As String) As String
            If String.IsNullOrEmpty(basePath) OrElse fullPath Is Nothing Then Return fullPath
            Dim root As String = basePath.TrimEnd("\"c, "/"c)
            If fullPath.Length > root.Length AndAlso fullPath.StartsWith(root, StringComparison.InvariantCultureIgnoreCase) _
               AndAlso (fullPath.Chars(root.Length) = "\"c OrElse fullPath.Chars(root.Length) = "/"c) Then
                Return fullPath.Substring(root.Length + 1)
            End If
            Return fullPath
        End Function

        ''' <summary>relativePath joined to basePath; a rooted path is returned as it is.</summary>
        Public Shared Function GetFullPathFromRelativePath(ByVal basePath As String, ByVal relativePath As String) As String
            If String.IsNullOrEmpty(relativePath) Then Return basePath
            If Path.IsPathRooted(relativePath) OrElse String.IsNullOrEmpty(basePath) Then Return relativePath
            Return Path.GetFullPath(Path.Combine(basePath, relativePath))
        End Function

        ''' <summary>
        ''' Copies every file and folder of source into target. skipIdeFiles leaves out solution and
        ''' project files; without overwrite an existing target file is kept.
        ''' </summary>
        Public Shared Sub CopyDirectory(ByVal source As String, ByVal target As String, Optional ByVal skipIdeFiles As Boolean = False, Optional ByVal overwrite As Boolean = True)
            Directory.CreateDirectory(target)
            For Each f As String In Directory.GetFiles(source)
                If skipIdeFiles AndAlso IsIdeFile(f) Then Continue For
                Dim dest As String = Path.Combine(target, Path.GetFileName(f))
                If File.Exists(dest) Then
                    If Not overwrite Then Continue For
                    SetFileReadOnly(dest, False)
                End If
                File.Copy(f, dest, True)
            Next
            For Each d As String In Directory.GetDirectories(source)
                CopyDirectory(d, Path.Combine(target, Path.GetFileName(d)), skipIdeFiles, overwrite)
            Next
        End Sub

        ''' <summary>Copies source into target (overwriting) and then deletes source.</summary>
        Public Shared Sub MoveDirectory(ByVal source As String, ByVal target As String, ByVal skipIdeFiles As Boolean)
            CopyDirectory(source, target, skipIdeFiles, True)
            SetDirectoryReadOnly(source, False)
            Directory.Delete(source, True)
        End Sub

        Private Shared Function IsIdeFile(ByVal path As String) As Boolean
            Return Array.IndexOf(IdeFileExtensions, IO.Path.GetExtension(path).ToLowerInvariant()) >= 0
        End Function

        Public Shared Function GetWindowsTempFolder() As String
            Return Path.GetTempPath()
        End Function

        ''' <summary>The whole text of the file; Nothing when it is missing, unless throwIfMissing.</summary>
        Public Shared Function ReadTextFile(ByVal path As String, ByVal throwIfMissing As Boolean) As String
            If Not File.Exists(path) AndAlso Not throwIfMissing Then Return Nothing
            Return File.ReadAllText(path)
        End Function

        ''' <summary>The file name of a path written with either kind of slash.</summary>
        Public Shared Function GetFileName(ByVal path As String) As String
            If path Is Nothing Then Return Nothing
            Return path.Substring(path.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        End Function

        ''' <summary>
        ''' The icon location (file,index) Windows registers for the file's type, read from the
        ''' registry; Nothing when none is registered.
        ''' </summary>
        Public Shared Function GetWindowsFileIcon(ByVal path As String) As String
            Dim ext As String = IO.Path.GetExtension(path)
            If String.IsNullOrEmpty(ext) Then Return Nothing
            Using extKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(ext)
                If extKey Is Nothing Then Return Nothing
                Dim progId As String = TryCast(extKey.GetValue(""), String)
                If String.IsNullOrEmpty(progId) Then Return Nothing
                Using iconKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(progId & "\DefaultIcon")
                    If iconKey Is Nothing Then Return Nothing
                    Return TryCast(iconKey.GetValue(""), String)
                End Using
            End Using
        End Function
    End Class

    Public Class MiscUtils

        ''' <summary>
        ''' Writes the message to the Application event log under the program's name; alsoTrace
        ''' also sends it to the trace listeners. A log that cannot be written is passed over.
        ''' </summary>
        Public Shared Sub LogApplicationEvent(ByVal message As String, ByVal entryType As EventLogEntryType, Optional ByVal alsoTrace As Boolean = False)
            If alsoTrace Then System.Diagnostics.Trace.WriteLine(entryType.ToString() & ": " & message)
            Try
                Dim source As String = AppDomain.CurrentDomain.FriendlyName
                If Not EventLog.SourceExists(source) Then EventLog.CreateEventSource(source, "Application")
                EventLog.WriteEntry(source, message, entryType)
            Catch ex As Exception
                System.Diagnostics.Trace.WriteLine("Event log not written: " & ex.Message)
            End Try
        End Sub

        Public Shared Function Max(ByVal a As Date, ByVal b As Date) As Date
            Return If(a > b, a, b)
        End Function
    End Class

    Public Class NetUtils

        ''' <summary>
        ''' True when a HEAD request to url answers with a success status within timeout
        ''' milliseconds. userAgent is sent when not empty; proxy is used when given.
        ''' </summary>
        Public Shared Function TestUrl(ByVal url As String, ByVal allowRedirect As Boolean, ByVal timeout As Integer, ByVal userAgent As String, ByVal proxy As WebProxy) As Boolean
            Try
                Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
                request.Method = "HEAD"
                request.AllowAutoRedirect = allowRedirect
                request.Timeout = timeout
                If Not String.IsNullOrEmpty(userAgent) Then request.UserAgent = userAgent
                If proxy IsNot Nothing Then request.Proxy = proxy
                Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    Return CInt(response.StatusCode) < 400
                End Using
            Catch ex As WebException
                Return False
            Catch ex As UriFormatException
                Return False
            End Try
        End Function
    End Class

End Namespace
