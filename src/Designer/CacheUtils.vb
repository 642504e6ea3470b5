Imports System.IO
Imports System.Xml
Imports BaseClasses.Utils
Imports GalvaVik.DataAccess
Imports GalvaVik.Designer
Imports Microsoft.ApplicationBlocks.Cache

Namespace Designer

Public NotInheritable Class CacheUtils

    Private Shared ReadOnly Lock As New Object

#Region "private constructor"

    ''' <summary>
    ''' All members are shared, and the private constructor stops instances from being created.
    ''' </summary>
    Private Sub New()
    End Sub

#End Region

    ' Uses a singleton pattern to create the Cache Manager
    Private Shared ReadOnly Property CM() As CacheManager
        Get
            Return CacheManager.GetCacheManager()
        End Get
    End Property

#Region "public methods"

    ''' <summary>
    ''' Deletes all the items stored in the cache.
    ''' </summary>
    Public Shared Sub Flush()
        ' Drops every kind of entry at once, including file contents and resource managers.
        CM.Flush()
    End Sub

#End Region

#Region "cache methods"

    ''' <summary>
    ''' Retrieves the item having provided key
    ''' </summary>
    ''' <param name="bCheckExpirations">
    ''' True if we want return null if there are any caching policy
    ''' i.e. if data is expired then return nothing
    ''' </param>
    ''' <returns>Item found corresponding to the provided key</returns>
    Private Shared Function GetItem(ByVal key As String, ByVal bCheckExpirations As Boolean) As CacheItem
        ' With bCheckExpirations False, an item whose expiration has fired is still returned, and
        ' nothing is removed. RemoveItem relies on this so it can find and drop such entries.
        Dim item As CacheItem = CM.GetItem(key)

        ' Check for item expiration
        If bCheckExpirations AndAlso IsHasExpired(item) Then
            Return Nothing
            ' Return nothing as item is expired
        End If

        Return item
    End Function

    ''' <summary>
    ''' Retrieves the data corressponding to provided key
    ''' </summary>
    ''' <param name="bCheckExpirations">
    ''' True if we want return null if there are any caching policy
    ''' i.e. if data is expired then return nothing
    ''' </param>
    ''' <returns>
    ''' Returns the data or value associated with the specified key
    ''' </returns>
    Private Shared Function GetData(ByVal key As String, ByVal bCheckExpirations As Boolean) As Object
        ' Unlike GetItem, an expired entry is also removed here, so a stale entry does not stay in
        ' the store after a miss.
        Dim item As CacheItem = CM.GetItem(key)

        ' Check for item expiration
        If bCheckExpirations AndAlso IsHasExpired(item) Then

            ' Removing the expired item from Cache
            Try
                ' A failed removal is swallowed, and the caller still sees a miss and rebuilds the
                ' value.
                CM.Remove(key)
            Catch ex As Exception
                Dim ignored As Exception = ex
            End Try

            Return Nothing
            ' Return nothing as item is expired
        End If

        ' A missing key gives Nothing because IsHasExpired treats Nothing as not expired, so
        ' callers cannot tell an absent key from a stored Nothing.
        Return If(IsNothing(item), Nothing, item.Value)
    End Function

    ''' <summary>
    ''' Removes the item corresponding to the provided key.
    ''' </summary>
    ''' <param name="key">Key identifying the item to remove</param>
    ''' <returns>True if succeeded</returns>
    Private Shared Function RemoveItem(ByVal key As String) As Boolean
        ' Only a key that is present is removed, and an absent key returns False without calling
        ' Remove. Expired but still stored entries are found because expirations are not checked.
        Dim item As CacheItem = GetItem(key, False)
        If Not IsNothing(item) Then
            CM.Remove(key)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks item expirations and returns true if any of them has expired
    ''' </summary>
    ''' <param name="item">Item corresponding to provided Cache key</param>
    ''' <returns>True if item has expired</returns>
    Private Shared Function IsHasExpired(ByVal item As CacheItem) As Boolean
        ' Nothing returns False. A missing entry counts as not expired, and callers handle the
        ' miss through the Nothing value instead.
        If IsNothing(item) Then
            Return False
            ' item is expired as item itself is nothing
        End If

        If IsNothing(item.Expirations) Then
            Return False
            ' item is not null but still there is no expiration policy
        End If

        ' One fired policy is enough. For file entries that means either 60 idle seconds or a
        ' change to the file. Nothing entries in the array are skipped.
        For Each exp As ICacheItemExpiration In item.Expirations
            If Not IsNothing(exp) AndAlso exp.HasExpired() Then
                Return True
                'current policy is expired
            End If
        Next

        Return False
        ' Item is not expired
    End Function

    ''' <summary>
    ''' Delegate method that is called when the item with the specified
    ''' key is removed from the cache.
    ''' </summary>
    ''' <param name="key">Key of the item removed</param>
    ''' <param name="cause">Cause of removal of the item</param>
    Private Shared Sub OnCacheItemRemoved(ByVal key As String, ByVal cause As CacheItemRemoveCause)
        Try
            Dim str As String = "c:\Dev\ISD2\Designer\CacheUtils.csv.log"
            Dim s As String = "Item removed.{4}CacheStorage.Size:{4}{2}.{4}Reason:{4}{3}.{4}Time:{4}{1}.{4}Key:{4}""{0}""."
            ' The key fills {0} and the tab separator {4}. CR and LF are removed and quotes
            ' doubled so a key stays one quoted field on one line; for example a"b is written as
            ' "a""b".
            Dim args() As Object = New Object() {key.Replace(vbCr, "").Replace(vbLf, "").Replace(ControlChars.Quote, ControlChars.Quote & ControlChars.Quote), Date.Now, CacheManager.CacheStorage.Size, cause.ToString(), vbTab}
            CommonUtils.WriteTextFile(str, String.Format(s, args) & vbCrLf, True)
        Catch ex As Exception
            Dim ignored As Exception = ex
        End Try
    End Sub

    ''' <summary>
    ''' Called when a specific type of object is found in the cache
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="itemType">It is not the exact type of the object, do not expect to be able to cast it to a desired type</param>
    Private Shared Sub OnCacheItemFound(ByVal key As String, ByVal itemType As String)
        Try
            Dim str As String = "c:\Dev\ISD2\Designer\CacheUtils.csv.log"
            Dim s As String = "Item found.{0}CacheStorage.Size:{0}{2}.{0}Type:{0}{3}{0}Time:{0}{1}.{0}Key:{0}""{4}""."
            ' Here the tab is {0} and the key {4}, the reverse of the removal log, so keep each
            ' format string paired with its own argument order.
            Dim args() As Object = New Object() {vbTab, Date.Now, CacheManager.CacheStorage.Size, itemType, key.Replace(vbCr, "").Replace(vbLf, "").Replace(ControlChars.Quote, ControlChars.Quote & ControlChars.Quote)}
            CommonUtils.WriteTextFile(str, String.Format(s, args) & vbCrLf, True)
        Catch ex As Exception
            Dim ignored As Exception = ex
        End Try
    End Sub

    ''' <summary>
    ''' Called when no specific object type is found in the cache
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="itemType"></param>
    Private Shared Sub OnCacheItemNotFound(ByVal key As String, ByVal itemType As String)
        Try
            Dim str As String = "c:\Dev\ISD2\Designer\CacheUtils.csv.log"
            Dim s As String = "Item not found.{0}CacheStorage.Size:{0}{2}.{0}Type:{0}{3}{0}Time:{0}{1}.{0}Key:{0}""{4}""."
            Dim args() As Object = New Object() {vbTab, Date.Now, CacheManager.CacheStorage.Size, itemType, key.Replace(vbCr, "").Replace(vbLf, "").Replace(ControlChars.Quote, ControlChars.Quote & ControlChars.Quote)}
            CommonUtils.WriteTextFile(str, String.Format(s, args) & vbCrLf, True)
        Catch ex As Exception
            Dim ignored As Exception = ex
        End Try
    End Sub

#End Region

#Region "cache methods for ComponentDefinition"

    Private Shared Function CreateKeyForComponentDefinition(ByVal filePath As String) As String
        ' Every kind of item goes into the same manager, so each key builder adds its own prefix
        ' to keep entries for the same path apart. Lower-casing makes paths that differ only in
        ' case share one entry.
        Return "ComponentDefinition:" & StringUtils.InvariantLCase(filePath)
    End Function

    Private Shared Function GetCachedComponentDefinition(ByVal key As String) As ComponentDefinitions.ComponentDefinition
        Return CType(GetData(key, True), ComponentDefinitions.ComponentDefinition)
    End Function

    ''' <summary>
    ''' Caches ComponentDefinition
    ''' </summary>
    ''' <param name="item">
    ''' Item that you want to cache</param>
    Private Shared Sub CacheItem(ByVal key As String, ByVal item As ComponentDefinitions.ComponentDefinition)
        ' Expiration policies
        Dim expirationsArray As ICacheItemExpiration()
        Dim expiration As ICacheItemExpiration
        ' The entry expires after 60 seconds without access, and no file dependency is attached,
        ' so a definition read often stays cached even if its file changes.
        ' RemoveComponentDefinition drops it early.
        Dim sliding As New System.TimeSpan(0, 0, 60) ' timespan of 60 seconds
        expiration = New Microsoft.ApplicationBlocks.Cache.Expirations.SlidingTime(sliding)
        expirationsArray = New ICacheItemExpiration() {expiration}

        ' Add items to cache
        Dim callback As CacheItemRemovedCallback = Nothing
        ' Passing Nothing means no code runs when the entry is removed.
        CM.Add(key, item, expirationsArray, CacheItemPriority.Normal, callback)
    End Sub

    Private Shared Function CreateComponentDefinition(ByVal filePath As String) As ComponentDefinitions.ComponentDefinition
        Return New ComponentDefinitions.ComponentDefinition(filePath)
    End Function

    Public Shared Function GetComponentDefinition(ByVal filePath As String) As ComponentDefinitions.ComponentDefinition
        Dim cachedItem As ComponentDefinitions.ComponentDefinition

        ' Get the key
        Dim CacheKey As String = CreateKeyForComponentDefinition(filePath)

        ' Try to get the component definition from the cache...
        cachedItem = GetCachedComponentDefinition(CacheKey)

        ' If not found, create a definition and load it into the cache.
        If IsNothing(cachedItem) Then
            cachedItem = CreateComponentDefinition(filePath)
            CacheItem(CacheKey, cachedItem)
        End If

        ' Return the item...
        Return cachedItem
    End Function

    Public Shared Sub RemoveComponentDefinition(ByVal filePath As String)
        Dim key As String = CreateKeyForComponentDefinition(filePath)
        RemoveItem(key)
        ' The file content cached under the same path is dropped too, so the next GetFile reads
        ' from disk.
        RemoveFile(filePath)
    End Sub

#End Region

#Region "cache methods for LayoutDefinition"

    Private Shared Function CreateKeyForLayoutDefinition(ByVal filePath As String) As String
        Return "LayoutDefinition:" & StringUtils.InvariantLCase(filePath)
    End Function

    Private Shared Function GetCachedLayoutDefinition(ByVal key As String) As LayoutDefinitionCache.CacheEntry
        Return CType(GetData(key, True), LayoutDefinitionCache.CacheEntry)
    End Function

    ''' <summary>
    ''' Caches LayoutDefinition
    ''' </summary>
    ''' <param name="item">
    ''' Item that you want to cache</param>
    Private Shared Sub CacheItem(ByVal key As String, ByVal item As LayoutDefinitionCache.CacheEntry)
        ' Expiration policies
        Dim expirationsArray As ICacheItemExpiration()
        Dim expiration As ICacheItemExpiration
        Dim sliding As New System.TimeSpan(0, 0, 60) ' timespan of 60 seconds.
        expiration = New Microsoft.ApplicationBlocks.Cache.Expirations.SlidingTime(sliding)
        expirationsArray = New ICacheItemExpiration() {expiration}

        ' Add items to cache
        Dim callback As CacheItemRemovedCallback = Nothing
        CM.Add(key, item, expirationsArray, CacheItemPriority.Normal, callback)
    End Sub

    ''' <summary>
    ''' Creates a layout definition!
    ''' </summary>
    ''' <returns></returns>
    Private Shared Function CreateLayoutDefinition(ByVal filePath As String) As LayoutDefinitionCache.CacheEntry
        Dim parser As ImlParser.FastImlParser = New ImlParser.FastImlParser
        ' The parsed tree and its serialized XML are both stored in the entry, so a hit skips both
        ' parsing and serialization.
        Dim imlRoot As ImlParser.IsdRootElement = parser.ParseFile(filePath)
        Dim serializer As ImlParser.IsdXmlSerializer = New ImlParser.IsdXmlSerializer
        Dim manifestNode As XmlElement = CType(serializer.Visit(imlRoot), XmlElement)
        Return New LayoutDefinitionCache.CacheEntry(filePath, imlRoot, manifestNode)
    End Function

    ''' <summary>
    ''' Get or cache a layout definition!
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    Public Shared Function GetLayoutDefinition(ByVal filePath As String) As LayoutDefinitionCache.CacheEntry
        Dim cachedItem As LayoutDefinitionCache.CacheEntry

        ' Get the key
        Dim CacheKey As String = CreateKeyForLayoutDefinition(filePath)

        ' Try to get the layout definition from the cache...
        cachedItem = GetCachedLayoutDefinition(CacheKey)

        ' If not found, create a definition and load it into the cache.
        If IsNothing(cachedItem) Then
            cachedItem = CreateLayoutDefinition(filePath)
            CacheItem(CacheKey, cachedItem)
        End If

        ' Return the item...
        Return cachedItem
    End Function

#End Region

#Region "cache methods for DataAccessBuilder"

    Private Shared Function CreateKeyForDataAccessBuilderData(ByVal filePath As String) As String
        Return "DataAccessBuilderData:" & StringUtils.InvariantLCase(filePath)
    End Function

    Private Shared Function GetCachedDataAccessBuilderData(ByVal key As String) As DataAccessBuilder.CacheEntry
        Return CType(GetData(key, True), DataAccessBuilder.CacheEntry)
    End Function

    ''' <summary>
    ''' Caches DataAccessBuilderData
    ''' </summary>
    ''' <param name="item">
    ''' Item that you want to cache</param>
    Private Shared Sub CacheItem(ByVal key As String, ByVal item As DataAccessBuilder.CacheEntry)
        ' Expiration policies
        Dim expirationsArray As ICacheItemExpiration()
        Dim expiration As ICacheItemExpiration
        Dim sliding As New System.TimeSpan(0, 0, 60) ' timespan of 60 seconds.
        expiration = New Microsoft.ApplicationBlocks.Cache.Expirations.SlidingTime(sliding)
        ' A change to the table's definition file (the security wizard marking its user columns) also ends the entry.
        expirationsArray = New ICacheItemExpiration() {expiration, New Microsoft.ApplicationBlocks.Cache.Expirations.FileDependency(item.FilePath.Replace("\"c, Path.DirectorySeparatorChar))}

        ' Add items to cache
        Dim callback As CacheItemRemovedCallback = Nothing
        CM.Add(key, item, expirationsArray, CacheItemPriority.Normal, callback)
    End Sub

    Private Shared Function CreateDataAccessBuilderData(ByVal tableName As String, ByVal filePath As String) As DataAccessBuilder.CacheEntry
        Return DataAccessBuilder.CreateCacheEntry(tableName, filePath)
    End Function

    Public Shared Function GetDataAccessBuilderData(ByVal tableName As String) As DataAccessBuilder.CacheEntry
        ' The key comes from the resolved table file path, not the table name, so names that map
        ' to the same file share one entry.
        Dim filePath As String = DesignerUtilities.GetDataAccessPath("", NamingPolicy.GetTbfFileName(tableName))
        Dim cacheEntry As DataAccessBuilder.CacheEntry
        ' Get the key
        Dim CacheKey As String = CreateKeyForDataAccessBuilderData(filePath)

        ' Try to get the data access builder from the cache...
        cacheEntry = GetCachedDataAccessBuilderData(CacheKey)

        ' If not found, create a builder and load it into the cache.
        If IsNothing(cacheEntry) Then
            cacheEntry = CreateDataAccessBuilderData(tableName, filePath)
            CacheItem(CacheKey, cacheEntry)
        End If

        ' Return the item...
        Return cacheEntry
    End Function

#End Region

#Region "Cache methods"

    Private Shared Function CreateKeyForXmlDocument(ByVal definitionString As String) As String
        ' The whole XML text is the key, unchanged and case-sensitive, so texts that differ only
        ' in whitespace or case get separate entries.
        Return "XmlDocument:" & definitionString
    End Function

    Private Shared Function GetCachedXmlDocument(ByVal key As String) As XmlDocument
        Return CType(GetData(key, True), XmlDocument)
    End Function

    ''' <summary>
    ''' Caches XMLDocument
    ''' </summary>
    ''' <param name="item">
    ''' Item that you want to cache</param>
    Private Shared Sub CacheItem(ByVal key As String, ByVal item As XmlDocument)
        ' Expiration policies
        Dim expirationsArray As ICacheItemExpiration()
        Dim expiration As ICacheItemExpiration
        Dim sliding As New System.TimeSpan(0, 0, 60) ' timespan of 60 seconds.
        expiration = New Microsoft.ApplicationBlocks.Cache.Expirations.SlidingTime(sliding)
        expirationsArray = New ICacheItemExpiration() {expiration}

        ' Add items to cache
        Dim callback As CacheItemRemovedCallback = Nothing
        CM.Add(key, item, expirationsArray, CacheItemPriority.Normal, callback)
    End Sub

    Private Shared Function CreateXmlDocument(ByVal xmlString As String) As XmlDocument
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.LoadXml(xmlString)
        Return xmlDoc
    End Function

    Public Shared Function GetXmlDocument(ByVal xmlString As String, ByVal bGetClonedNode As Boolean) As XmlDocument
        Dim cachedItem As XmlDocument

        ' Get the key
        Dim CacheKey As String = CreateKeyForXmlDocument(xmlString)

        ' Try to get the xml document from the cache...
        cachedItem = GetCachedXmlDocument(CacheKey)

        ' If not found, create a document and load it into the cache.
        If IsNothing(cachedItem) Then
            cachedItem = CreateXmlDocument(xmlString)
            CacheItem(CacheKey, cachedItem)
        End If

        ' A deep clone lets the caller edit the document without changing the cached one. With
        ' False, the caller gets the cached instance itself and must not modify it.
        If bGetClonedNode Then
            ' Return the clone of the node...
            Return CType(cachedItem.CloneNode(True), XmlDocument)
        End If

        ' Return the item...
        Return cachedItem
    End Function

#End Region

#Region "File methods"

    Private Shared Function CreateKeyForFile(ByVal filePath As String) As String
        Return "File:" & StringUtils.InvariantLCase(filePath)
    End Function

    Private Shared Function GetCachedFile(ByVal key As String) As String
        Return CType(GetData(key, True), String)
    End Function

    ''' <summary>
    ''' Get the content of the specified file.
    ''' If file is present in Cache and is not modified, then return it from Cache otherwise load the file.
    ''' </summary>
    ''' <param name="filePath">File path</param>
    ''' <returns>Content of the file</returns>
    Public Shared Function GetFile(ByVal filePath As String) As String
        Dim cachedItem As String

        ' Get the key
        Dim CacheKey As String = CreateKeyForFile(filePath)

        ' Try to get the file from the cache...
        cachedItem = GetCachedFile(CacheKey)

        ' If not found, create a file and load it into the cache.
        If IsNothing(cachedItem) Then
            ' On a miss the file must exist, or ArgumentException is thrown. A hit returns the
            ' cached text without looking at the disk.
            Dim LastFileChangeTime, NewFileChangeTime As DateTime
            Dim startTime As DateTime
            ' Check if triplicate written file, i.e. check if the file is modified while we grab its content.
            If File.Exists(filePath) Then
                ' Keep a track of number of tries, don't try infinite ... a maximum of 10 tries will be enough :-)
                Dim iTotalTry As Integer = 10

                ' MinValue and MaxValue start unequal, so the loop body always runs at least once.
                NewFileChangeTime = DateTime.MinValue
                LastFileChangeTime = DateTime.MaxValue
                ' Reads up to 10 times, until the last write time is the same before and after a
                ' read. The text is cached only if the times matched and the last write came
                ' before this read started. After 10 unstable reads the text is still returned,
                ' but it is not cached.
                Do While NewFileChangeTime <> LastFileChangeTime AndAlso iTotalTry > 0
                    iTotalTry = iTotalTry - 1
                    LastFileChangeTime = System.IO.File.GetLastWriteTime(filePath)
                    startTime = DateTime.Now
                    ' This call could take a long time!
                    ' While reading of the file is in progress the file might be modified, and when we access its file change time it will give modified time
                    cachedItem = CommonUtils.GetFileContent(filePath)
                    NewFileChangeTime = System.IO.File.GetLastWriteTime(filePath)
                Loop

                ' cache item may be null but do not try to cache because some file is being written even after 10 trials.
                If NewFileChangeTime = LastFileChangeTime AndAlso LastFileChangeTime.Ticks < startTime.Ticks Then
                    ' Confirm that the file is not effectively written again before reading of the file ended.
                    CacheFile(CacheKey, cachedItem, filePath)

                    ' If some one decides to write file when we are caching the file we need to check it again and remove from cache if not valid.
                    If LastFileChangeTime <> System.IO.File.GetLastWriteTime(filePath) Then
                        ' A write that landed while the entry was being added makes the cached
                        ' text stale, so the entry is taken out again. The text just read is still
                        ' returned.
                        CM.Remove(CacheKey)
                    End If
                End If
            Else
                ' This throws an exception if file does not exist.
                Throw New System.ArgumentException("File " & filePath & " does not exist")
            End If
        End If

        ' Return the item...
        Return cachedItem
    End Function

    Public Shared Sub RemoveFile(ByVal filePath As String)
        Dim key As String = CreateKeyForFile(filePath)
        RemoveItem(key)
    End Sub

    ''' <summary>
    ''' Caches the specified file content
    ''' </summary>
    ''' <param name="item">File content to cache</param>
    ''' <param name="filePath">Physical path of the file to which specified content is attached to</param>
    Private Shared Sub CacheFile(ByVal key As String, ByVal item As String, ByVal filePath As String)
        ' Expiration policies
        Dim expirationsArray As ICacheItemExpiration()
        Dim sliding As ICacheItemExpiration
        Dim dependency As ICacheItemExpiration

        Dim cacheLifeSpan As New System.TimeSpan(0, 0, 60) ' timespan of 60 seconds

        sliding = New Microsoft.ApplicationBlocks.Cache.Expirations.SlidingTime(cacheLifeSpan)
        dependency = New Microsoft.ApplicationBlocks.Cache.Expirations.FileDependency(filePath)
        ' Either policy ends the entry: 60 seconds without access, or a change to the file at
        ' filePath.
        expirationsArray = New ICacheItemExpiration() {sliding, dependency}

        ' Add items to cache
        Dim callback As CacheItemRemovedCallback = Nothing
        CM.Add(key, item, expirationsArray, CacheItemPriority.Normal, callback)
    End Sub

#End Region

#Region "cache methods for ResxResourceManager"

    Private Shared Function CreateKeyForResxResourceManager(ByVal baseName As String, ByVal resourceDirPath As String) As String
        ' The base name fills the first slot and the folder the second, both lower-cased. For
        ' example, "App" in "C:\Res" gives "ResxResourceManager:app:c:\res".
        Return String.Format("ResxResourceManager:{1}:{0}", StringUtils.InvariantLCase(resourceDirPath), StringUtils.InvariantLCase(baseName))
    End Function

    Private Shared Function GetCachedResourceManager(ByVal key As String) As System.Resources.ResourceManager
        Return CType(GetData(key, True), System.Resources.ResourceManager)
    End Function

    ''' <summary>
    ''' Caches ResxResourceManager
    ''' </summary>
    ''' <param name="item">
    ''' Item that you want to cache</param>
    Private Shared Sub CacheItem(ByVal key As String, ByVal item As System.Resources.ResourceManager)
        ' Expiration policies
        Dim expirationsArray As ICacheItemExpiration()
        Dim sliding As ICacheItemExpiration
        Dim dependency As ICacheItemExpiration

        ' Five minutes idle, longer than the 60 seconds used for definitions and file text.
        Dim cacheLifeSpan As New System.TimeSpan(0, 5, 0) ' timespan of 5 minutes.

        sliding = New Microsoft.ApplicationBlocks.Cache.Expirations.SlidingTime(cacheLifeSpan)

        ' Files that are listed but absent on disk get no dependency, and if none exist only idle
        ' time expires the manager. The capacity of 1 plus the file count covers the sliding
        ' policy and every file.
        Dim fileInfos() As FileInfo = ApplicationFunctions.GetResxFileInfos()
        Dim expirationsArrayList As New ArrayList(1 + fileInfos.Length)
        expirationsArrayList.Add(sliding)

        ' Now add the dependencies...
        ' Adds the dependency items only if they exist (e.g. if we need
        ' caching but do not have resources (e.g. <Appname>.resx file))
        ' as they add a bit of an overhead in creating a ResxResourceManager.
        For Each resxFile As FileInfo In fileInfos
            If resxFile.Exists Then
                dependency = New Microsoft.ApplicationBlocks.Cache.Expirations.FileDependency(resxFile.FullName)
                expirationsArrayList.Add(dependency)
            End If
        Next resxFile

        ' The typed array is needed because CM.Add takes ICacheItemExpiration(), not an object
        ' array.
        expirationsArray = CType(expirationsArrayList.ToArray(GetType(ICacheItemExpiration)), ICacheItemExpiration())

        ' Add items to cache
        Dim callback As CacheItemRemovedCallback = Nothing
        CM.Add(key, item, expirationsArray, CacheItemPriority.Normal, callback)
    End Sub

    Private Shared Function CreateResxResourceManager(ByVal baseName As String, ByVal resourceDirPath As String) As System.Resources.ResourceManager
        Dim rrm As System.Resources.ResourceManager
        rrm = BaseClasses.Resources.ResxResourceManager.Create(baseName, resourceDirPath, Nothing)
        Return rrm
    End Function

    Public Shared Function GetResxResourceManager(ByVal baseName As String, ByVal resourceDirPath As String) As System.Resources.ResourceManager
        Dim cachedItem As System.Resources.ResourceManager

        ' Get the key
        Dim CacheKey As String = CreateKeyForResxResourceManager(baseName, resourceDirPath)

        ' Try to get the resource manager from the cache...
        cachedItem = GetCachedResourceManager(CacheKey)

        ' If not found, create a resource manager and load it into the cache.
        If IsNothing(cachedItem) Then
            cachedItem = CreateResxResourceManager(baseName, resourceDirPath)
            CacheItem(CacheKey, cachedItem)
        End If

        ' Return the item...
        Return cachedItem
    End Function

    Public Shared Function GetResxResourceManagerForCurrentApp() As System.Resources.ResourceManager
        Dim appName As String
        appName = ApplicationFunctions.GetApplicationName

        If Len(appName) < 1 Then
            Throw New InvalidOperationException("There is no open application.")
        End If

        Dim bnetPathFolder As String = "Bin"
        ' The folder choice must match RemoveResxResourceManagerForCurrentApp, or the two build
        ' different keys and the removal misses the entry.
        If DesignerApplicationSettings.Current.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v2_0 Then
            bnetPathFolder = "App_GlobalResources"
        End If
        Dim resourceDirPath As String = CommonUtils.GetApplicationPath(bnetPathFolder, "")

        Return GetResxResourceManager(appName, resourceDirPath)
    End Function

    Public Shared Sub RemoveResxResourceManagerForCurrentApp()
        Dim appName As String
        appName = ApplicationFunctions.GetApplicationName

        ' With no open application there is nothing to remove, so this returns quietly where the
        ' getter throws.
        If Len(appName) < 1 Then
            Exit Sub
        End If

        Dim bnetPathFolder As String = "Bin"
        If DesignerApplicationSettings.Current.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v2_0 Then
            bnetPathFolder = "App_GlobalResources"
        End If
        Dim resourceDirPath As String = CommonUtils.GetApplicationPath(bnetPathFolder, "")

        Dim key As String
        key = CreateKeyForResxResourceManager(appName, resourceDirPath)

        RemoveItem(key)
    End Sub

#End Region

#Region "cache methods for TableDefinitionLoader"

    ' Define a set of constants for the names used to cache the
    ' table definition in a cache manager.
    Public NotInheritable Class TableDefinitionLoaderNames
        ''' <summary>
        ''' Keys are lower-cased, so "Primary" and "primary" select the same entry.
        ''' </summary>
        Public Const Primary As String = "primary"

        Private Sub New()
        End Sub
    End Class

    Private Shared Function CreateKeyForTableDefinitionLoader(ByVal name As String) As String
        Return "TableDefinitionLoader:" & StringUtils.InvariantLCase(name)
    End Function

    Private Shared Function GetCachedTableDefinitionLoader(ByVal key As String) As TableDefinitionLoader
        Return CType(GetData(key, True), TableDefinitionLoader)
    End Function

    ''' <summary>
    ''' Caches TableDefinitionLoader
    ''' </summary>
    ''' <param name="item">
    ''' Item that you want to cache</param>
    Private Shared Sub CacheItem(ByVal key As String, ByVal item As TableDefinitionLoader)
        ' Expiration policies
        Dim expirationsArray As ICacheItemExpiration()
        Dim expiration As ICacheItemExpiration
        ' Five minutes idle, with no file dependency. RemoveTableDefinitionLoader drops the entry
        ' earlier.
        Dim sliding As New System.TimeSpan(0, 5, 0) ' sliding time of 5 minutes.
        expiration = New Microsoft.ApplicationBlocks.Cache.Expirations.SlidingTime(sliding)
        expirationsArray = New ICacheItemExpiration() {expiration}

        ' Add items to cache
        Dim callback As CacheItemRemovedCallback = Nothing
        CM.Add(key, item, expirationsArray, CacheItemPriority.Normal, callback)
    End Sub

    Private Shared Function CreateTableDefinitionLoader(ByVal name As String) As TableDefinitionLoader
        ' The name is used only in the key, so every loader is built the same way whatever the
        ' name.
        Return New TableDefinitionLoader
    End Function

    Public Shared Function GetTableDefinitionLoader(ByVal name As String) As TableDefinitionLoader
        Dim cachedItem As TableDefinitionLoader

        ' Get the key
        Dim CacheKey As String = CreateKeyForTableDefinitionLoader(name)

        ' Try to get the TableDefinitionLoader from the cache...
        cachedItem = GetCachedTableDefinitionLoader(CacheKey)

        ' If not found, create a TableDefinitionLoader and load it into the cache.
        If IsNothing(cachedItem) Then
            cachedItem = CreateTableDefinitionLoader(name)
            CacheItem(CacheKey, cachedItem)
        End If

        ' Return the item...
        Return cachedItem
    End Function

    Public Shared Sub RemoveTableDefinitionLoader(ByVal name As String)
        Dim key As String
        key = CreateKeyForTableDefinitionLoader(name)

        RemoveItem(key)
    End Sub

    Public Shared Function CacheForLoadDefinition(ByVal definitionString As String) As XmlDocument
        ' Always clones, so callers can freely alter the result.
        Return (GetXmlDocument(definitionString, True))
    End Function


#End Region

End Class

End Namespace
