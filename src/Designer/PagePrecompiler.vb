' Warms up ASP.NET pages by requesting every .aspx file under a folder tree from a low-priority
' worker thread. StartPrecompile collects page URLs through GetPageList and TraverseDirectory. It
' hands them to a PrecompileWorker rooted at the current request's URL and starts the thread
' without waiting for it.
Imports System.IO
Imports System.Web
Imports BaseClasses.Utils
Namespace Designer
Class PagePrecompiler

	''' <summary>
	''' Must run during a request, because the base URI comes from HttpContext.Current. It returns
	''' True as soon as the thread starts, whatever the page requests later do.
	''' </summary>
	Shared Function StartPrecompile(ByVal level As Integer) As Boolean
		Dim result As Boolean = True

		Dim formsToPrecompile As ArrayList = GetPageList(CStr(level))

		Dim operation As PagePrecompiler.PrecompileWorker = New PagePrecompiler.PrecompileWorker(HttpContext.Current.Request.Url)
		operation.AddUrls(CType(formsToPrecompile.ToArray(GetType(String)), String()))

		Dim thread As Threading.Thread = PagePrecompiler.PrecompileWorker.CreateThread(operation)
		thread.Start()

		Return result
	End Function

	Friend Shared Function GetPageList(ByVal level As String) As ArrayList
		Dim searchDir As DirectoryInfo

		Dim searchPath As String
		Dim localSearchPath As String
		Dim result As New ArrayList

		' Level 0 scans the designer's Pages folder; any other level scans the application folder.
		' Each case pairs a local path with the URL prefix used to build page addresses.
		If CDbl(level) = 0 Then
			searchPath = DesignerUtilities.GetDesignerUrl("", "") & "/Pages"
			localSearchPath = SharedUtils.GetDesignerPath("", "") & "\Pages"
		Else
			searchPath = DesignerUtilities.CombinePath("", "")
			localSearchPath = SharedUtils.GetApplicationPath("", "")
		End If

		searchDir = New DirectoryInfo(localSearchPath)

		TraverseDirectory(searchPath, searchDir, result)

		Return result
	End Function

	' searchPath is the URL of dir itself.
	Private Shared Sub TraverseDirectory(ByVal searchPath As String, ByVal dir As DirectoryInfo, ByRef foundFiles As ArrayList)
		Dim curr As FileSystemInfo
		Dim finfo As FileInfo

		' Recurses depth-first, adding "/" and each subfolder name to the URL. A page in folder
		' Sub under the root is listed as searchPath/Sub/page.aspx.
		Dim infos As FileSystemInfo() = dir.GetFileSystemInfos()
		Dim i As Integer
		For i = 0 To infos.Length - 1 Step 1
			curr = infos(i)
			If TypeOf curr Is DirectoryInfo Then
				TraverseDirectory(searchPath + "/" + curr.Name, CType(curr, DirectoryInfo), foundFiles)
			Else
				finfo = New FileInfo(curr.FullName)
				If finfo.Extension = ".aspx" Then

					foundFiles.Add(searchPath + "/" + curr.Name)

				End If
			End If
		Next i
	End Sub

	Private Class PrecompileWorker
        Friend BaseUri As Uri
        ''' <summary>
        ''' One hour per page request: 1000 ms × 60 × 60 = 3,600,000 ms.
        ''' </summary>
        Friend TimeoutMilliseconds As Integer = 1000 * 60 * 60
        Friend UrlList As New ArrayList()

		Friend Sub New(ByVal baseUri As Uri)
			Me.BaseUri = baseUri
		End Sub

		''' <summary>
		''' The thread's entry point. The first exception ends the remaining checks quietly instead
		''' of escaping the thread.
		''' </summary>
		Friend Sub RunSafely()
			Try
				CheckAllUrls()
			Catch ex As Exception
				' do not notify the user of any problems.
			End Try
		End Sub

		Friend Sub AddUrl(ByVal filename As String)
			SyncLock Me
				UrlList.Add(filename)
			End SyncLock
		End Sub

		Friend Sub AddUrls(ByVal files As String())
			SyncLock Me
				UrlList.AddRange(files)
			End SyncLock
		End Sub

		''' <summary>
		''' Holds the lock for the whole loop, so AddUrl and AddUrls block until every page has been
		''' requested. Pages are requested one at a time, in list order.
		''' </summary>
		Friend Sub CheckAllUrls()
			SyncLock Me
				Dim url As String
				For Each url In UrlList
					PrecompileUrl(url)
				Next
			End SyncLock
		End Sub

		''' <summary>
		''' Resolves the page path against BaseUri. CheckAllUrls ignores the Boolean result from
		''' NetUtils.TestUrl.
		''' </summary>
		Private Function PrecompileUrl(ByVal filename As String) As Boolean
			Dim uriString As String = New Uri(BaseUri, filename).ToString()

			Return NetUtils.TestUrl(uriString, True, TimeoutMilliseconds, "", Nothing)
		End Function

		''' <summary>
		''' Builds the thread without starting it; StartPrecompile starts it.
		''' </summary>
		Friend Shared Function CreateThread(ByVal operation As PrecompileWorker) As Threading.Thread
			Dim pamRunner As Threading.ThreadStart = New Threading.ThreadStart(AddressOf operation.RunSafely)
			Dim thread As Threading.Thread = New Threading.Thread(pamRunner)
			thread.Name = "Precompiler" + CStr(DesignerUtilities.NextCallNumber(False))
			thread.Priority = System.Threading.ThreadPriority.Lowest

			Return thread
		End Function
	End Class

End Class
End Namespace
