Imports System.Globalization
Imports System.IO

Namespace Designer
    ''' <summary>
    ''' The languages the designer offers for an application: the formatting cultures, the
    ''' translations shipped in ProjectTemplates\Resources (the resource library) and the
    ''' languages chosen for a multilingual application.
    ''' </summary>
    Public Class ResxManager
        ''' <summary>
        ''' Translation files are named from this prefix plus a culture name plus ".resx", so
        ''' "fr-FR" maps to ProjectTemplate.fr-FR.resx in this folder.
        ''' </summary>
        Private Const ResourceFolder As String = "ProjectTemplates\Resources"
        Private Const ResourcePrefix As String = "ProjectTemplate."

        ''' <summary>
        ''' Created on first read of Instance and shared by every caller afterwards.
        ''' </summary>
        Private Shared _instance As ResxManager
        ''' <summary>
        ''' Filled by the first read of ResourceLibrary and kept, so files added to the folder later
        ''' are not seen.
        ''' </summary>
        Private _resourceLibrary As ArrayList
        ''' <summary>
        ''' Nothing until a caller sets it.
        ''' </summary>
        Private _selectedLanguages As ArrayList

        Public Shared ReadOnly Property Instance() As ResxManager
            Get
                If _instance Is Nothing Then _instance = New ResxManager()
                Return _instance
            End Get
        End Property

        Friend Shared Function GetResourceFilePath(ByVal cultureName As String) As String
            Return SharedUtils.GetCombinedPath(ResourceFolder, "", ResourcePrefix & cultureName & ".resx")
        End Function

        ''' <summary>The ResourceObj of every translation file in the resource folder.</summary>
        Public ReadOnly Property ResourceLibrary() As ArrayList
            Get
                ' The folder is scanned only once; a missing folder caches an empty list rather
                ' than Nothing.
                If _resourceLibrary Is Nothing Then
                    Dim library As New ArrayList()
                    Dim folder As String = SharedUtils.GetCombinedPath(ResourceFolder, "", "")
                    If Directory.Exists(folder) Then
                        For Each fileName As String In Directory.GetFiles(folder, ResourcePrefix & "*.resx")
                            ' Strips the prefix and extension, so "ProjectTemplate.fr-FR.resx"
                            ' yields "fr-FR".
                            Dim name As String = Path.GetFileNameWithoutExtension(fileName).Substring(ResourcePrefix.Length)
                            Try
                                library.Add(New ResourceObj(name, True))
                            Catch ex As ArgumentException
                                ' Not a culture name: not a translation.
                            End Try
                        Next
                    End If
                    _resourceLibrary = library
                End If
                Return _resourceLibrary
            End Get
        End Property

        Public Property SelectedLanguages() As ArrayList
            Get
                Return _selectedLanguages
            End Get
            Set(ByVal value As ArrayList)
                _selectedLanguages = value
            End Set
        End Property

        ''' <summary>
        ''' A linear, case-sensitive match on ExtendedName; returns Nothing when no library file has
        ''' that name.
        ''' </summary>
        Public Function GetResourceFromLibrary(ByVal cultureName As String) As ResourceObj
            For Each resource As ResourceObj In ResourceLibrary
                If resource.ExtendedName = cultureName Then Return resource
            Next
            Return Nothing
        End Function

        ''' <summary>The translations of the library, display name to culture name.</summary>
        Public ReadOnly Property GetSortedResourceLibrary() As SortedList
            Get
                Dim list As New SortedList()
                For Each resource As ResourceObj In ResourceLibrary
                    ' Keyed by display name, so the list is sorted by it, and a second translation
                    ' with the same display name overwrites the first.
                    list(resource.Culture.DisplayName) = resource.ExtendedName
                Next
                Return list
            End Get
        End Property

        ''' <summary>Every specific culture, by display name, for number and date formatting.</summary>
        Public ReadOnly Property CulturesList() As ArrayList
            Get
                Return GetCultures(False)
            End Get
        End Property

        ''' <summary>The cultures without a translation in the library, for the messages.</summary>
        Public ReadOnly Property UICulturesList() As ArrayList
            Get
                Return GetCultures(True)
            End Get
        End Property

        ''' <summary>
        ''' With skipLibrary True, cultures that already have a translation file are dropped, which
        ''' leaves the ones needing translation.
        ''' </summary>
        Private Function GetCultures(ByVal skipLibrary As Boolean) As ArrayList
            Dim sorted As New SortedList()
            For Each ci As CultureInfo In CultureInfo.GetCultures(CultureTypes.SpecificCultures)
                ' Each culture runs a full search of the library.
                If skipLibrary AndAlso Not GetResourceFromLibrary(ci.Name) Is Nothing Then Continue For
                ' The key joins display name and culture name, so two cultures sharing a display
                ' name both survive, and ordering is by display name, then name, e.g. "French
                ' (France) fr-FR".
                sorted(ci.DisplayName & " " & ci.Name) = New OptionValuePair(ci.Name, ci.DisplayName)
            Next
            ' SortedList.Values come out in key order, so the returned pairs keep that sorting.
            Return New ArrayList(sorted.Values)
        End Function
    End Class
End Namespace
