' Keeps designer objects (component definitions, layout definitions, data access table contexts,
' table definition loaders and resource managers) in a shared keyed cache, so repeated requests
' reuse the stored object. Each kind follows the same pattern. A Key function adds a type prefix
' to the name, lowercased for all kinds except XML. A GetCached function reads and casts the
' entry. A Get function creates and stores the object on a miss. Separate shared fields hold the
' project MRU list, app settings, the schema data cache and the current component definition, and
' turning the caching switches off drops these so the next read reloads them.
Imports System.Resources
Imports System.Xml

Imports BaseClasses
Imports BaseClasses.Utils
Imports Microsoft.Practices.EnterpriseLibrary.Caching

Namespace Designer

Partial Friend NotInheritable Class DesignerCache

	''' <summary>
	''' Created on the first read of EnterpriseCacheManager and reused for every later read.
	''' </summary>
	Friend Shared _cacheManager As CacheManager
	Friend Shared _applicationListEnabled As Boolean
	Friend Shared _cachingEnabled As Boolean
	Friend Shared _ignoredFlag As Boolean
	Friend Shared _appSettingsEnabled As Boolean
	Friend Shared _componentCacheEnabled As Boolean
	Friend Shared _applicationList As ArrayList
	Friend Shared _appSettings As AppInfoSettings
	''' <summary>
	''' Backing field for DataCache, which creates it when it is Nothing.
	''' </summary>
	Friend Shared _stateStore As Schema.ApplicationDataCache
	''' <summary>
	''' Together with _lastComponentName, this lets SetCurrentComponentDefinition reuse one
	''' definition for as long as the same name is requested.
	''' </summary>
	Friend Shared _componentDefinition As ComponentDefinitions.ComponentDefinition
	Friend Shared ReadOnly _syncLock As Object = New Object()
	Friend Shared _cacheTable As New Hashtable
	Friend Shared _lastComponentName As String = ""

	Private Sub New()
	End Sub

	' cache manager
	Private Shared ReadOnly Property EnterpriseCacheManager() As CacheManager
		Get
			' CacheFactory.GetCacheManager with no name returns the default cache manager from the
			' Enterprise Library configuration.
			If IsNothing(_cacheManager) Then
				_cacheManager = CacheFactory.GetCacheManager()
			End If
			Return _cacheManager
		End Get
	End Property

	Private Shared Function IsExpired(ByVal item As CacheItem) As Boolean
		' A missing item is reported as not expired, so callers must check for Nothing separately.
		If IsNothing(item) Then
			Return False
		End If
		If item.HasExpired() Then
			Return True
		End If
		Return False
	End Function

	'
	' Component Definition utils
	'

	Private Shared Function CdKey(ByVal cdName As String) As String
		' Lowercasing makes lookups case-insensitive: "Orders" and "ORDERS" both map to
		' "ComponentDefinition:orders".
		Return "ComponentDefinition:" & StringUtils.InvariantLCase(cdName)
	End Function

	Private Shared Function GetCachedCD(ByVal key As String) As ComponentDefinitions.ComponentDefinition
		Return CType(GetCache(key, True), ComponentDefinitions.ComponentDefinition)
	End Function

	Friend Shared Function ComponentCacheEnabled(ByVal name As String) As ComponentDefinitions.ComponentDefinition
		Return New ComponentDefinitions.ComponentDefinition(name)
	End Function

	Friend Shared Function GetOrCreateComponentDefinition(ByVal name As String) As ComponentDefinitions.ComponentDefinition
		Dim key As String = CdKey(name)

		' On a miss the definition is built from its name and stored under the same key, so later
		' calls with any casing of the name look up that entry.
		Dim cd As ComponentDefinitions.ComponentDefinition = GetCachedCD(key)
		If IsNothing(cd) Then
			cd = ComponentCacheEnabled(name)
			AddCache(key, cd, name)
		End If
		Return cd
	End Function

	Friend Shared Sub RemoveComponentDefinition(ByVal cdName As String)
		Dim key As String = CdKey(cdName)
		RemoveCache(key)
		' Besides the cache entry, the file content held by CacheUtils under the definition name
		' is cleared too.
		RemoveCachedFile(cdName)
	End Sub

	'
	' Layout Definition utils
	'

	Private Shared Function LdKey(ByVal ldName As String) As String
		Return "LayoutDefinition:" & StringUtils.InvariantLCase(ldName)
	End Function

	Private Shared Function GetCachedLD(ByVal key As String) As Global.GalvaVik.DataAccess.LayoutDefinitionCache.CacheEntry
		Return CType(GetCache(key, True), Global.GalvaVik.DataAccess.LayoutDefinitionCache.CacheEntry)
	End Function

	Private Shared Function CreateLD(ByVal ldName As String) As Global.GalvaVik.DataAccess.LayoutDefinitionCache.CacheEntry
		Dim ld As XmlElement
		Dim loader As Y.MarkupLoader = New Y.MarkupLoader()
		' The layout markup is parsed into a root element and then serialized to XML, and the
		' entry keeps both forms together with the name.
		Dim root As ImlParser.IsdRootElement = loader.LoadDocument(ldName)

		Dim serializer As ImlParser.IsdXmlSerializer = New ImlParser.IsdXmlSerializer()
		ld = CType(serializer.Visit(root), XmlElement)

		Return New Global.GalvaVik.DataAccess.LayoutDefinitionCache.CacheEntry(ldName, root, ld)
	End Function

	Friend Shared Function GetLayoutDefinition(ByVal ldName As String) As Global.GalvaVik.DataAccess.LayoutDefinitionCache.CacheEntry
		Dim key As String = LdKey(ldName)

		Dim ld As Global.GalvaVik.DataAccess.LayoutDefinitionCache.CacheEntry = GetCachedLD(key)
		If IsNothing(ld) Then
			ld = CreateLD(ldName)
			AddCache(key, ld, ldName)
		End If

		Return ld
	End Function

	Friend Shared Sub RemoveLayoutDefinition(ByVal ldName As String)
		Dim key As String = LdKey(ldName)
		RemoveCache(key)
	End Sub

	'
	' Data Access Builder Data utils
	'

	Private Shared Function DabdKey(ByVal dabdName As String) As String
		Return "DataAccessBuilderData:" & StringUtils.InvariantLCase(dabdName)
	End Function

	Private Shared Function GetCachedDabd(ByVal key As String) As TemplateGenerator.TableContext
		Return CType(GetCache(key, True), TemplateGenerator.TableContext)
	End Function

	Private Shared Function CreateDabd(ByVal applicationName As String, ByVal dataAccessPath As String) As TemplateGenerator.TableContext
		Return TemplateGenerator.CreateTableContext(applicationName, dataAccessPath)
	End Function

	Friend Shared Function GetDataAccessBuilder(ByVal applicationName As String) As TemplateGenerator.TableContext
		' The key comes from the project's data access path rather than the application name, so
		' applications that resolve to the same path share one table context.
		Dim dataAccessPath As String = DesignerUtilities.GetDataAccessPath("", NameFormatter.GetProjectName(applicationName))
		Dim key As String = DabdKey(dataAccessPath)

		Dim result As TemplateGenerator.TableContext = GetCachedDabd(key)
		If IsNothing(result) Then
			result = CreateDabd(applicationName, dataAccessPath)
			AddCacheEntry(key, result, dataAccessPath)
		End If

		Return result
	End Function

	'
	' XmlDocument caching
	'

	Private Shared Function XmlDocumentKey(ByVal xmlString As String) As String
		' Unlike the other keys, the XML text is not lowercased, so texts differing only in case
		' get separate keys.
		Return "XmlDocument:" & xmlString
	End Function

	Private Shared Function GetCachedXmlDocument(ByVal key As String) As XmlDocument
		Return CType(GetCache(key, True), XmlDocument)
	End Function

	Private Shared Function CreateXmlDocument(ByVal xmlString As String) As XmlDocument
		Dim result As XmlDocument = New XmlDocument()
		' With no resolver, external DTDs or entities referenced by the text are not fetched while
		' loading.
		result.XmlResolver = Nothing
		' LoadXml throws XmlException on malformed text, and nothing here catches it.
		result.LoadXml(xmlString)
		Return result
	End Function

	Friend Shared Function LoadXmlDocument(ByVal xmlString As String, ByVal dummy As Boolean) As XmlDocument
		' Each call parses the text into a new XmlDocument.
		Return CreateXmlDocument(xmlString)
	End Function

	Friend Shared Function ReadCachedFile(ByVal filepath As String) As String
		Return CacheUtils.GetFile(filepath)
	End Function

	Friend Shared Sub RemoveCachedFile(ByVal filepath As String)
		CacheUtils.RemoveFile(filepath)
	End Sub

	'
	' ResxResourceManager caching
	'

	Private Shared Function ResourceManagerKey(ByVal resxFilePath As String, ByVal projectPath As String) As String
		' The placeholders put the resx path first: for resx "MyApp" and project "C:\Proj\Bin" the
		' key is "ResxResourceManager:myapp:c:\proj\bin".
		Return String.Format("ResxResourceManager:{1}:{0}", StringUtils.InvariantLCase(projectPath), StringUtils.InvariantLCase(resxFilePath))
	End Function

	Private Shared Function GetCachedResourceManager(ByVal key As String) As ResourceManager
		Return CType(GetCache(key, True), ResourceManager)
	End Function

	Private Shared Function CreateResourceManager(ByVal resxFilePath As String, ByVal projectPath As String) As ResourceManager
		Return BaseClasses.Resources.ResxResourceManager.Create(resxFilePath, projectPath, Nothing)
	End Function

	Private Shared Function LoadResourceManager(ByVal resxFilePath As String, ByVal projectPath As String) As ResourceManager
		Dim key As String = ResourceManagerKey(resxFilePath, projectPath)

		Dim resourceManager As ResourceManager = GetCachedResourceManager(key)

		If IsNothing(resourceManager) Then
			resourceManager = CreateResourceManager(resxFilePath, projectPath)
			AddCache(key, resourceManager)
		End If

		Return resourceManager
	End Function

	Friend Shared Function GetGlobalResourceManager() As ResourceManager
		Dim currentApp As String = DesignerContext.GetApplicationShortName()
		' Without an open application there is no resource set to load, so this throws instead of
		' returning Nothing.
		If Len(currentApp) < 1 Then
			Throw New InvalidOperationException("There is no open application.")
		End If

		' Framework 4.0 and 2.0 applications keep global resources in App_GlobalResources, and any
		' other framework value uses Bin.
		Dim designTimeProjectPath As String = "Bin"
		If (AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.Fw40 OrElse _
		   AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.Fw20) Then
			designTimeProjectPath = "App_GlobalResources"
		End If

		' The folder name is passed through SharedUtils.GetApplicationPath, and the result becomes
		' the project part of the cache key.
		designTimeProjectPath = SharedUtils.GetApplicationPath(designTimeProjectPath, "")

		' The application short name is passed as the resx file path.
		Return LoadResourceManager(currentApp, designTimeProjectPath)
	End Function

	Friend Shared Sub ClearGlobalResourceManager()
		Dim currentApp As String = DesignerContext.GetApplicationShortName()
		If Len(currentApp) < 1 Then
			' With no open application there is nothing to clear, so this returns quietly, unlike
			' GetGlobalResourceManager.
			Return
		End If

		Dim key As String
		' This path logic repeats GetGlobalResourceManager step for step; if the two ever differ,
		' the key removed here no longer matches the one stored there.
		Dim designTimeProjectPath As String = "Bin"
		If (AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.Fw40 OrElse _
		   AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.Fw20) Then
			designTimeProjectPath = "App_GlobalResources"
		End If

		designTimeProjectPath = SharedUtils.GetApplicationPath(designTimeProjectPath, "")

		key = ResourceManagerKey(currentApp, designTimeProjectPath)
		RemoveCache(key)
	End Sub

	'
	' Table Definitions
	'
	Private Shared Function TableDefinitionLoaderKey(ByVal tdName As String) As String
		Return "TableDefinitionLoader:" & StringUtils.InvariantLCase(tdName)
	End Function

	Private Shared Function GetCachedTableDefinitionLoader(ByVal key As String) As TableDefinitionLoader
		Return CType(GetCache(key, True), TableDefinitionLoader)
	End Function

	Private Shared Function CreateTableDefinitionLoader(ByVal name As String) As TableDefinitionLoader
		' The loader is created without the name, which only determines the cache key.
		Return New TableDefinitionLoader()
	End Function

	Friend Shared Function GetTableLoader(ByVal name As String) As TableDefinitionLoader

		Dim key As String = TableDefinitionLoaderKey(name)

		Dim result As TableDefinitionLoader = GetCachedTableDefinitionLoader(key)
		If IsNothing(result) Then
			result = CreateTableDefinitionLoader(name)
			AddCache(key, result)
		End If
		Return result
	End Function

	Friend Shared Sub RemoveTableLoader(ByVal tableName As String)
		Dim key As String = TableDefinitionLoaderKey(tableName)
		RemoveCache(key)
	End Sub

	'
	' Caching switches
	'

	Friend Shared Property CachingEnabled() As Boolean
		Get
			Return _cachingEnabled
		End Get
		Set(ByVal value As Boolean)
			' The three sub-switches are set before the master flag, so turning caching off drops
			' the app list, app settings and current component definition through their setters.
			ApplicationListEnabled = value
			AppSettingsEnabled = value
			ComponentDefinitionCachingEnabled = value
			_cachingEnabled = value
		End Set
	End Property

	Friend Shared Property AppSettingsEnabled() As Boolean
		Get
			Return _appSettingsEnabled
		End Get
		Set(ByVal value As Boolean)
			' Disabling discards loaded settings, while enabling only sets the flag and loads
			' nothing.
			If (Not value) Then
				If Not IsNothing(_appSettings) Then
					_appSettings = Nothing
				End If
			End If
			_appSettingsEnabled = value
		End Set
	End Property

	Friend Shared Property ApplicationListEnabled() As Boolean
		Get
			Return _applicationListEnabled
		End Get
		Set(ByVal value As Boolean)
			If (Not (value)) Then
				If Not (IsNothing(_applicationList)) Then
					' Clearing before releasing empties the list object itself, so any other
					' holder of the same list sees it empty too.
					_applicationList.Clear()
					_applicationList = Nothing
				End If
			End If
			_applicationListEnabled = value
		End Set
	End Property

	Friend Shared Property ComponentDefinitionCachingEnabled() As Boolean
		Get
			Return _componentCacheEnabled
		End Get
		Set(ByVal value As Boolean)
			If (Not (value)) Then
				If Not (IsNothing(_componentCacheEnabled)) Then
					' Dropping the held definition makes the next SetCurrentComponentDefinition
					' call build a new one, even for the same name.
					_componentDefinition = Nothing
				End If
			End If
			_componentCacheEnabled = value
		End Set
	End Property

	Friend Shared ReadOnly Property CachedProjectMRUList() As ArrayList
		Get
			' Loaded lazily from DesignerContext.GetMruList(False) and kept until
			' ApplicationListEnabled is set to False.
			If IsNothing(_applicationList) Then
				_applicationList = DesignerContext.GetMruList(False)
			End If
			Return _applicationList
		End Get
	End Property

	Friend Shared ReadOnly Property DataCache() As Schema.ApplicationDataCache
		Get
			If IsNothing(_stateStore) Then
				_stateStore = New Schema.ApplicationDataCache()
			End If
			Return _stateStore
		End Get
	End Property

	Friend Shared Function SetCurrentComponentDefinition(ByVal cdName As String) As ComponentDefinitions.ComponentDefinition
		' Reuse needs an exact, case-sensitive match, so asking for "Orders" after "orders" builds
		' a new definition. Once a definition is held, cdName must not be Nothing, because Equals
		' is called on it.
		If (IsNothing(_componentDefinition)) OrElse (Not cdName.Equals(_lastComponentName)) Then
			_lastComponentName = cdName
			_componentDefinition = New ComponentDefinitions.ComponentDefinition(cdName)
		End If
		Return _componentDefinition
	End Function

	Friend NotInheritable Class CacheKeys
		Friend Const PrimaryKey As String = "primary"

		Private Sub New()
		End Sub
	End Class
End Class
End Namespace

Namespace Designer.Schema

	''' <summary>The application's schema cache (DesignerCache.DataCache).</summary>
	Friend NotInheritable Class ApplicationCache

		Private Sub New()
		End Sub

		''' <summary>Drops the cached schema; the next DesignerCache.DataCache read starts a new one.</summary>
		Friend Shared Sub Reset()
			DesignerCache._stateStore = Nothing
		End Sub

	End Class

End Namespace
