Imports System.IO
Imports System.Management
Imports System.Xml

Namespace Designer

    ''' <summary>
    ''' The settings of one application, kept in its AppInfo.xml. An option is an element named
    ''' after it, under the root element or under the elements of its path
    ''' ("GeneralAppOptions/PageControls"); its text is the value.
    ''' </summary>
    Friend Class AppInfoSettings

        Friend Const FileName As String = "AppInfo.xml"
        Friend Const RootElementName As String = "AppInfo"

        Private Shared _current As AppInfoSettings
        Private _document As XmlDocument
        Private _filePath As String
        Private _directory As String

        Private Sub New(ByVal appDirectory As String, ByVal filePath As String)
            _directory = If(appDirectory, "")
            _filePath = filePath
            _document = New XmlDocument()
            If filePath <> "" AndAlso File.Exists(filePath) Then
                _document.Load(filePath)
            Else
                _document.AppendChild(_document.CreateElement(RootElementName))
            End If
        End Sub

        ''' <summary>
        ''' The settings of the open application. They are read again when another application
        ''' has been opened since.
        ''' </summary>
        Friend Shared ReadOnly Property Current() As AppInfoSettings
            Get
                Dim appDirectory As String = SharedUtils.GetApplicationDirectory()
                If _current Is Nothing OrElse Not String.Equals(_current._directory, appDirectory, StringComparison.OrdinalIgnoreCase) Then
                    _current = GetApplicationSettings(appDirectory)
                End If
                Return _current
            End Get
        End Property

        ''' <summary>
        ''' Reads the open application's AppInfo.xml again and makes it the current settings.
        ''' </summary>
        Friend Shared Function GetApplicationSettings() As AppInfoSettings
            Dim appDirectory As String = SharedUtils.GetApplicationDirectory()
            _current = GetApplicationSettings(appDirectory)
            Return _current
        End Function

        ''' <summary>
        ''' Reads the AppInfo.xml of the application in appDirectory (an empty set of settings
        ''' when there is none).
        ''' </summary>
        Friend Shared Function GetApplicationSettings(ByVal appDirectory As String) As AppInfoSettings
            Return New AppInfoSettings(appDirectory, GetFilePath(appDirectory))
        End Function

        ''' <summary>
        ''' Where the AppInfo.xml of an application is: Source\AppInfo.xml when that exists
        ''' (it takes priority), else AppInfo.xml in the application folder. "" without a folder.
        ''' </summary>
        Friend Shared Function GetFilePath(ByVal appDirectory As String) As String
            If String.IsNullOrEmpty(appDirectory) Then Return ""
            Dim sourcePath As String = SharedUtils.JoinPath(appDirectory, "Source", FileName)
            If File.Exists(sourcePath) Then Return sourcePath
            Return SharedUtils.JoinPath(appDirectory, FileName)
        End Function

        ''' <summary>
        ''' Makes the given settings the current ones, for the application they belong to.
        ''' </summary>
        Friend Shared Sub ReplaceWith(ByVal settings As AppInfoSettings)
            _current = settings
            _current._directory = SharedUtils.GetApplicationDirectory()
        End Sub

        ''' <summary>
        ''' A copy that can be changed without touching the original.
        ''' </summary>
        Friend Shared Function GetClone(ByVal settings As AppInfoSettings) As AppInfoSettings
            Dim copy As New AppInfoSettings(settings._directory, "")
            copy._filePath = settings._filePath
            copy._document = CType(settings._document.Clone(), XmlDocument)
            Return copy
        End Function

        ''' <summary>
        ''' Sets the file the settings are saved to.
        ''' </summary>
        Friend Sub PropertyTablePathSet(ByVal filePath As String)
            _filePath = filePath
        End Sub

        ''' <summary>
        ''' Writes the settings to their file: the AppInfo.xml of the folder named by the
        ''' Directory option when that is set, else the file they were read from.
        ''' </summary>
        Friend Sub SaveAppSettings()
            Dim target As String = _filePath
            Dim appDirectory As String = GetOptionString("Directory", Nothing, "")
            If appDirectory <> "" AndAlso Not String.Equals(appDirectory.TrimEnd("\"c, "/"c), _directory.TrimEnd("\"c, "/"c), StringComparison.OrdinalIgnoreCase) Then
                target = GetFilePath(appDirectory)
            End If
            If String.IsNullOrEmpty(target) Then
                Throw New InvalidOperationException("The application settings have no file to be saved to.")
            End If
            SharedUtils.WriteXmlFile(target, _document)
            _filePath = target
        End Sub

#Region "Options"

        Private Function FindOption(ByVal name As String, ByVal optionPath As String) As XmlElement
            Dim parent As XmlElement = FindPath(optionPath, False)
            If parent Is Nothing Then Return Nothing
            For Each child As XmlNode In parent.ChildNodes
                If child.NodeType = XmlNodeType.Element AndAlso child.Name = name Then Return CType(child, XmlElement)
            Next
            Return Nothing
        End Function

        Private Function FindPath(ByVal optionPath As String, ByVal create As Boolean) As XmlElement
            Dim node As XmlElement = _document.DocumentElement
            If String.IsNullOrEmpty(optionPath) Then Return node
            For Each part As String In optionPath.Split("/"c)
                If part = "" Then Continue For
                Dim found As XmlElement = Nothing
                For Each child As XmlNode In node.ChildNodes
                    If child.NodeType = XmlNodeType.Element AndAlso child.Name = part Then
                        found = CType(child, XmlElement)
                        Exit For
                    End If
                Next
                If found Is Nothing Then
                    If Not create Then Return Nothing
                    found = _document.CreateElement(part)
                    node.AppendChild(found)
                End If
                node = found
            Next
            Return node
        End Function

        ''' <summary>
        ''' The option's text, or Nothing when it is not set.
        ''' </summary>
        Friend Function GetOptionValue(ByVal name As String, ByVal optionPath As String) As Object
            Dim element As XmlElement = FindOption(name, optionPath)
            If element Is Nothing Then Return Nothing
            Return element.InnerText
        End Function

        ''' <summary>
        ''' An option of the new-page settings: its path is NewPageOptions/key.
        ''' </summary>
        Friend Function GetPageOptionValue(ByVal name As String, ByVal key As String) As Object
            Return GetOptionValue(name, "NewPageOptions/" & key)
        End Function

        Friend Function GetOptionString(ByVal name As String, ByVal optionPath As String, ByVal defaultValue As String) As String
            Dim value As Object = GetOptionValue(name, optionPath)
            If value Is Nothing Then Return defaultValue
            Return CStr(value)
        End Function

        Friend Function GetOptionBoolean(ByVal name As String, ByVal optionPath As String, ByVal defaultValue As Boolean) As Boolean
            Dim result As Boolean
            If Boolean.TryParse(GetOptionString(name, optionPath, ""), result) Then Return result
            Return defaultValue
        End Function

        Friend Function GetOptionInteger(ByVal name As String, ByVal optionPath As String, ByVal defaultValue As Integer) As Integer
            Dim result As Integer
            If Integer.TryParse(GetOptionString(name, optionPath, ""), result) Then Return result
            Return defaultValue
        End Function

        Friend Function GetOptionDate(ByVal name As String, ByVal optionPath As String, ByVal defaultValue As DateTime) As DateTime
            Dim result As DateTime
            If DateTime.TryParse(GetOptionString(name, optionPath, ""), result) Then Return result
            Return defaultValue
        End Function

        ''' <summary>
        ''' Sets the option, making the elements of its path as needed. The file is written only
        ''' by SaveAppSettings. True once the value is stored.
        ''' </summary>
        Friend Function SetOptionValue(ByVal name As String, ByVal value As String, ByVal optionPath As String) As Boolean
            Dim element As XmlElement = FindOption(name, optionPath)
            If element Is Nothing Then
                element = _document.CreateElement(name)
                FindPath(optionPath, True).AppendChild(element)
            End If
            element.InnerText = If(value, "")
            Return True
        End Function

        ''' <summary>
        ''' Copies every option under oldPath that is not yet under newPath; returns the names
        ''' copied, or Nothing when there is no oldPath.
        ''' </summary>
        Friend Function CopyOptionsToNewPath(ByVal oldPath As String, ByVal newPath As String) As ArrayList
            Dim source As XmlElement = FindPath(oldPath, False)
            If source Is Nothing Then Return Nothing
            Dim copied As New ArrayList()
            For Each child As XmlNode In source.ChildNodes
                If child.NodeType = XmlNodeType.Element AndAlso child.SelectSingleNode("*") Is Nothing AndAlso FindOption(child.Name, newPath) Is Nothing Then
                    SetOptionValue(child.Name, child.InnerText, newPath)
                    copied.Add(child.Name)
                End If
            Next
            Return copied
        End Function

#End Region

#Region "Typed settings"

        Friend ReadOnly Property Name() As String
            Get
                Return GetOptionString("Name", Nothing, "")
            End Get
        End Property

        Friend ReadOnly Property OriginalVersion() As Version
            Get
                Return ParseVersion(GetOptionString("OriginalVersion", Nothing, ""))
            End Get
        End Property

        Private Shared Function ParseVersion(ByVal text As String) As Version
            Dim result As Version = Nothing
            If Version.TryParse(If(text, "").Trim(), result) Then Return result
            Return New Version(0, 0)
        End Function

        ''' <summary>
        ''' The Version option. Throws InvalidOperationException when it is missing or is no
        ''' version number.
        ''' </summary>
        Friend Function GetVersionAsVersion() As Version
            Dim result As Version = Nothing
            If Not Version.TryParse(GetOptionString("Version", Nothing, "").Trim(), result) Then
                Throw New InvalidOperationException("The application settings hold no valid version.")
            End If
            Return result
        End Function

        Friend Function GetCodeLanguageFromString() As CodeLanguage
            Return DesignerSettings.GetCodeLanguageFromString(GetOptionString("CodeLanguage", Nothing, ""))
        End Function

        Friend Function GetFrameworkFromString() As DesignerSettings.WhichFrameworkVersion
            Return DesignerSettings.GetFrameworkFromString(GetOptionString("FrameworkVersion", Nothing, ""))
        End Function

        Friend Property FieldMaxLength() As Integer
            Get
                Return GetOptionInteger("FieldMaxLength", "GeneralAppOptions/PopupTextControls", 50)
            End Get
            Set(ByVal value As Integer)
                SetOptionValue("FieldMaxLength", value.ToString(), "GeneralAppOptions/PopupTextControls")
            End Set
        End Property

        Friend Property PopupThreshold() As Integer
            Get
                Return GetOptionInteger("PopupThreshold", "GeneralAppOptions/PopupTextControls", 100)
            End Get
            Set(ByVal value As Integer)
                SetOptionValue("PopupThreshold", value.ToString(), "GeneralAppOptions/PopupTextControls")
            End Set
        End Property

        Friend Property ImagePercentSize() As Integer
            Get
                Return GetOptionInteger("ImagePercentSize", "GeneralAppOptions/PopupImageControls", 100)
            End Get
            Set(ByVal value As Integer)
                SetOptionValue("ImagePercentSize", value.ToString(), "GeneralAppOptions/PopupImageControls")
            End Set
        End Property

        Friend Property EnablePopupForStringFields() As Boolean
            Get
                Return GetOptionBoolean("DisplayPopupForStringField", "GeneralAppOptions/PopupTextControls", True)
            End Get
            Set(ByVal value As Boolean)
                SetOptionValue("DisplayPopupForStringField", value.ToString(), "GeneralAppOptions/PopupTextControls")
            End Set
        End Property

        Friend Property EnablePopupForImageFields() As Boolean
            Get
                Return GetOptionBoolean("ImageFieldPopup", "GeneralAppOptions/PopupImageControls", True)
            End Get
            Set(ByVal value As Boolean)
                SetOptionValue("ImageFieldPopup", value.ToString(), "GeneralAppOptions/PopupImageControls")
            End Set
        End Property

        Friend Property SmoothPanelUpdate() As Boolean
            Get
                Return GetOptionBoolean("SmoothPanelUpdate", "GeneralAppOptions/PageControls", True)
            End Get
            Set(ByVal value As Boolean)
                SetOptionValue("SmoothPanelUpdate", value.ToString(), "GeneralAppOptions/PageControls")
            End Set
        End Property

#End Region

    End Class

End Namespace
