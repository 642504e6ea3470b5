Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Management
Imports GalvaVik.Designer
Imports GalvaVik.Licensing
Imports GalvaVik.DesignerUI.IronRef.UILayer
Imports BaseClasses.Utils


Namespace DesignerUI.Main
Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form


#Region "HELPER METHODS"
    ''' <summary>
    ''' Adds any of the six proxy and timeout keys that are missing from appSettings in
    ''' Designer.config, with default values. Keys that are already present keep their values, so
    ''' running this again changes nothing.
    ''' </summary>
    Private Sub CreateProxySettingsInDesignerConfig()
        Dim designerConfigFilePath As String = ""
        designerConfigFilePath = SharedUtils.GetDesignerPath("", "Designer.config")

        ' With no Designer.config, nothing is created. The readers below then fall back to their
        ' defaults.
        If Not File.Exists(designerConfigFilePath) Then
            Return
        End If

        Dim proxyTimeoutAttributeName As String = ""
        proxyTimeoutAttributeName = "RequestTimeOut"
        Dim proxyUseProxyAttributeName As String = ""
        proxyUseProxyAttributeName = "UseCustomProxySettings"
        Dim proxyAddressAttributeName As String = ""
        proxyAddressAttributeName = "ProxyAddress"
        Dim customProxyUserNameName As String = ""
        customProxyUserNameName = "UserNameForProxyServer"
        Dim customProxyPasswordName As String = ""
        customProxyPasswordName = "PasswordForProxyServer"
        Dim customProxyDomainName As String = ""
        customProxyDomainName = "DomainForProxyServer"

        Dim addStr As String = "add"
        Dim keyStr As String = "key"
        Dim valueStr As String = "value"

        ' Read in the Designer.config and load the contents into an XML Document object
        Dim xmlDoc As New XmlDocument()
        ' This read is not wrapped in a Try, so a read failure or malformed XML propagates to the
        ' caller, unlike the readers below.
        xmlDoc.LoadXml(CommonUtils.ReadTextFile(designerConfigFilePath))

        'Locate the appSettings element
        Dim appSettingsNode As XmlNode = GetAppSettingsNode(xmlDoc)

        Dim timeoutElementPresent As Boolean = False
        Dim useCustomProxyElementPresent As Boolean = False
        Dim proxyAddressElementPresent As Boolean = False
        Dim proxyUserNameElementPresent As Boolean = False
        Dim proxyPasswordElementPresent As Boolean = False
        Dim proxyDomainElementPresent As Boolean = False

        ' ChildNodes also includes comments and text nodes. Their Attributes is Nothing, so they
        ' are skipped.
        Dim allAppSettingsElementsNL As XmlNodeList = appSettingsNode.ChildNodes

        Dim appSettingsElement As XmlNode
        For Each appSettingsElement In allAppSettingsElementsNL
            Dim allAttributes As XmlAttributeCollection = appSettingsElement.Attributes
            If IsNothing(allAttributes) Then Continue For
            Dim eachAttr As XmlAttribute
            For Each eachAttr In allAttributes
                ' Attribute names and key values are compared in invariant upper case, so "key",
                ' "Key" and "requesttimeout" all match.
                If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(keyStr))) Then
                    ' Found a Key property
                    If (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(proxyTimeoutAttributeName))) Then
                        timeoutElementPresent = True
                    ElseIf (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(proxyUseProxyAttributeName))) Then
                        useCustomProxyElementPresent = True
                    ElseIf (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(proxyAddressAttributeName))) Then
                        proxyAddressElementPresent = True
                    ElseIf (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(customProxyUserNameName))) Then
                        proxyUserNameElementPresent = True
                    ElseIf (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(customProxyPasswordName))) Then
                        proxyPasswordElementPresent = True
                    ElseIf (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(customProxyDomainName))) Then
                        proxyDomainElementPresent = True
                    End If
                End If
            Next
        Next

        ' Each missing key is appended as the last child, so LastChild below refers to the element
        ' just added. The add must come before the two attribute lines.
        If Not timeoutElementPresent Then
            ' The element *is not* present. Add it.
            appSettingsNode.AppendChild(xmlDoc.CreateElement(addStr))
            ' Now add the the "key" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(keyStr)).Value = proxyTimeoutAttributeName
            ' Now add the "value" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(valueStr)).Value = "10000000"

            ' Save the modified XmlDocument in the Designer.config file
            Try
                ' The file is saved after each addition. If a later save throws, the entries added
                ' before it are already on disk, and the next run adds only the rest.
                SharedUtils.WriteXmlFile(designerConfigFilePath, xmlDoc)
            Catch ex As System.Exception
                ' Rethrows with the original exception kept as InnerException.
                Throw New System.Exception("Unable to save application settings: " & ex.Message, ex)
            End Try

        End If
        If Not useCustomProxyElementPresent Then
            ' The element *is not* present. Add it.
            appSettingsNode.AppendChild(xmlDoc.CreateElement(addStr))
            ' Now add the the "key" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(keyStr)).Value = proxyUseProxyAttributeName
            ' Now add the "value" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(valueStr)).Value = "False"

            ' Save the modified XmlDocument in the Designer.config file
            Try
                SharedUtils.WriteXmlFile(designerConfigFilePath, xmlDoc)
            Catch ex As System.Exception
                Throw New System.Exception("Unable to save application settings: " & ex.Message, ex)
            End Try

        End If

        If Not proxyAddressElementPresent Then
            ' The element *is not* present. Add it.
            appSettingsNode.AppendChild(xmlDoc.CreateElement(addStr))
            ' Now add the the "key" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(keyStr)).Value = proxyAddressAttributeName
            ' Now add the "value" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(valueStr)).Value = ""

            ' Save the modified XmlDocument in the Designer.config file
            Try
                SharedUtils.WriteXmlFile(designerConfigFilePath, xmlDoc)
            Catch ex As System.Exception
                Throw New System.Exception("Unable to save application settings: " & ex.Message, ex)
            End Try

        End If
        If Not proxyUserNameElementPresent Then
            ' The element *is not* present. Add it.
            appSettingsNode.AppendChild(xmlDoc.CreateElement(addStr))
            ' Now add the the "key" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(keyStr)).Value = customProxyUserNameName
            ' Now add the "value" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(valueStr)).Value = ""

            ' Save the modified XmlDocument in the Designer.config file
            Try
                SharedUtils.WriteXmlFile(designerConfigFilePath, xmlDoc)
            Catch ex As System.Exception
                Throw New System.Exception("Unable to save application settings: " & ex.Message, ex)
            End Try

        End If
        If Not proxyPasswordElementPresent Then
            ' The element *is not* present. Add it.
            appSettingsNode.AppendChild(xmlDoc.CreateElement(addStr))
            ' Now add the the "key" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(keyStr)).Value = customProxyPasswordName
            ' Now add the "value" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(valueStr)).Value = ""

            ' Save the modified XmlDocument in the Designer.config file
            Try
                SharedUtils.WriteXmlFile(designerConfigFilePath, xmlDoc)
            Catch ex As System.Exception
                Throw New System.Exception("Unable to save application settings: " & ex.Message, ex)
            End Try

        End If
        If Not proxyDomainElementPresent Then
            ' The element *is not* present. Add it.
            appSettingsNode.AppendChild(xmlDoc.CreateElement(addStr))
            ' Now add the the "key" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(keyStr)).Value = customProxyDomainName
            ' Now add the "value" attribute to this current add element
            appSettingsNode.LastChild.Attributes.Append(xmlDoc.CreateAttribute(valueStr)).Value = ""

            ' Save the modified XmlDocument in the Designer.config file
            Try
                SharedUtils.WriteXmlFile(designerConfigFilePath, xmlDoc)
            Catch ex As System.Exception
                Throw New System.Exception("Unable to save application settings: " & ex.Message, ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Returns the ProxyAddress value from Designer.config. It returns "" when the file, the
    ''' appSettings node, the key or a non-empty value is missing, or when reading or parsing fails.
    ''' </summary>
    Private Shared Function GetURI() As String
        Dim proxyAddress As String = ""
        Dim designerConfigFilePath As String = ""
        designerConfigFilePath = SharedUtils.GetDesignerPath("", "Designer.config")

        If Not File.Exists(designerConfigFilePath) Then
            Return proxyAddress
        End If

        Try
            Dim proxyAddressAttributeName As String = ""
            proxyAddressAttributeName = "ProxyAddress"
            Dim addStr As String = "add"
            Dim keyStr As String = "key"
            Dim valueStr As String = "value"

            ' Read in the Designer.config and load the contents into an XML Document object
            Dim xmlDoc As New XmlDocument()
            xmlDoc.LoadXml(CommonUtils.ReadTextFile(designerConfigFilePath))

            ' Locate the appSettings element
            Dim appSettingsNode As XmlNode = GetAppSettingsNode(xmlDoc)

            ' A config without appSettings is treated the same as an unset value, not as an error.
            If IsNothing(appSettingsNode) Then
                Return proxyAddress
            End If

            Dim allAppSettingsElementsNL As XmlNodeList = appSettingsNode.ChildNodes
            Dim appSettingsElement As XmlNode
            Dim isProxyAddressElementPresentNode As XmlNode = Nothing
            ' Every child is scanned, so if the key appears more than once, the last matching
            ' element wins.
            For Each appSettingsElement In allAppSettingsElementsNL
                Dim allAttributes As XmlAttributeCollection = appSettingsElement.Attributes
                If IsNothing(allAttributes) Then Continue For
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(keyStr))) Then
                        ' Found a Key property
                        If (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(proxyAddressAttributeName))) Then
                            isProxyAddressElementPresentNode = appSettingsElement
                        End If
                    End If
                Next
            Next
            If Not IsNothing(isProxyAddressElementPresentNode) Then
                Dim allAttributes As XmlAttributeCollection = isProxyAddressElementPresentNode.Attributes
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(valueStr))) Then
                        ' Found a Value property
                        If (Not StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(""))) Then
                            proxyAddress = eachAttr.InnerText
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            proxyAddress = ""
        End Try
        Return proxyAddress
    End Function

    ''' <summary>
    ''' Same lookup as GetURI, for UserNameForProxyServer. The last matching element wins, and "" is
    ''' returned on a missing or empty value or any error.
    ''' </summary>
    Private Shared Function GetUserName() As String
        Dim proxyUserName As String = ""
        Dim designerConfigFilePath As String = ""
        designerConfigFilePath = SharedUtils.GetDesignerPath("", "Designer.config")

        If Not File.Exists(designerConfigFilePath) Then
            Return proxyUserName
        End If

        Try
            Dim customProxyUserNameName As String = ""
            customProxyUserNameName = "UserNameForProxyServer"
            Dim addStr As String = "add"
            Dim keyStr As String = "key"
            Dim valueStr As String = "value"

            ' Read in the Designer.config and load the contents into an XML Document object
            Dim xmlDoc As New XmlDocument()
            xmlDoc.LoadXml(CommonUtils.ReadTextFile(designerConfigFilePath))

            ' Locate the appSettings element
            Dim appSettingsNode As XmlNode = GetAppSettingsNode(xmlDoc)

            If IsNothing(appSettingsNode) Then
                Return proxyUserName
            End If

            Dim allAppSettingsElementsNL As XmlNodeList = appSettingsNode.ChildNodes
            Dim appSettingsElement As XmlNode
            Dim isProxyUserNameElementPresentNode As XmlNode = Nothing
            For Each appSettingsElement In allAppSettingsElementsNL
                Dim allAttributes As XmlAttributeCollection = appSettingsElement.Attributes
                If IsNothing(allAttributes) Then Continue For
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(keyStr))) Then
                        ' Found a Key property
                        If (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(customProxyUserNameName))) Then
                            isProxyUserNameElementPresentNode = appSettingsElement
                        End If
                    End If
                Next
            Next
            If Not IsNothing(isProxyUserNameElementPresentNode) Then
                Dim allAttributes As XmlAttributeCollection = isProxyUserNameElementPresentNode.Attributes
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(valueStr))) Then
                        ' Found a Value property
                        If (Not StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(""))) Then
                            proxyUserName = eachAttr.InnerText
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            proxyUserName = ""
        End Try
        Return proxyUserName
    End Function

    ''' <summary>
    ''' Same lookup as GetURI, for PasswordForProxyServer. The value is returned exactly as stored
    ''' in the file.
    ''' </summary>
    Private Shared Function GetPassWord() As String
        Dim proxyPassword As String = ""
        Dim designerConfigFilePath As String = ""
        designerConfigFilePath = SharedUtils.GetDesignerPath("", "Designer.config")

        If Not File.Exists(designerConfigFilePath) Then
            Return proxyPassword
        End If

        Try
            Dim customProxyPasswordName As String = ""
            customProxyPasswordName = "PasswordForProxyServer"
            Dim addStr As String = "add"
            Dim keyStr As String = "key"
            Dim valueStr As String = "value"

            ' Read in the Designer.config and load the contents into an XML Document object
            Dim xmlDoc As New XmlDocument()
            xmlDoc.LoadXml(CommonUtils.ReadTextFile(designerConfigFilePath))

            ' Locate the appSettings element
            Dim appSettingsNode As XmlNode = GetAppSettingsNode(xmlDoc)

            If IsNothing(appSettingsNode) Then
                Return proxyPassword
            End If

            Dim allAppSettingsElementsNL As XmlNodeList = appSettingsNode.ChildNodes
            Dim appSettingsElement As XmlNode
            Dim isProxyPasswordElementPresentNode As XmlNode = Nothing
            For Each appSettingsElement In allAppSettingsElementsNL
                Dim allAttributes As XmlAttributeCollection = appSettingsElement.Attributes
                If IsNothing(allAttributes) Then Continue For
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(keyStr))) Then
                        ' Found a Key property
                        If (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(customProxyPasswordName))) Then
                            isProxyPasswordElementPresentNode = appSettingsElement
                        End If
                    End If
                Next
            Next
            If Not IsNothing(isProxyPasswordElementPresentNode) Then
                Dim allAttributes As XmlAttributeCollection = isProxyPasswordElementPresentNode.Attributes
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(valueStr))) Then
                        ' Found a Value property
                        If (Not StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(""))) Then
                            proxyPassword = eachAttr.InnerText
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            proxyPassword = ""
        End Try
        Return proxyPassword
    End Function

    ''' <summary>
    ''' Same lookup as GetURI, for DomainForProxyServer. It returns "" when unset, which
    ''' GetCustomProxyCredentials treats as "no domain".
    ''' </summary>
    Private Shared Function GetDomain() As String
        Dim proxyDomain As String = ""
        Dim designerConfigFilePath As String = ""
        designerConfigFilePath = SharedUtils.GetDesignerPath("", "Designer.config")

        If Not File.Exists(designerConfigFilePath) Then
            Return proxyDomain
        End If

        Try
            Dim customProxyDomainName As String = ""
            customProxyDomainName = "DomainForProxyServer"
            Dim addStr As String = "add"
            Dim keyStr As String = "key"
            Dim valueStr As String = "value"

            ' Read in the Designer.config and load the contents into an XML Document object
            Dim xmlDoc As New XmlDocument()
            xmlDoc.LoadXml(CommonUtils.ReadTextFile(designerConfigFilePath))

            ' Locate the appSettings element
            Dim appSettingsNode As XmlNode = GetAppSettingsNode(xmlDoc)

            If IsNothing(appSettingsNode) Then
                Return proxyDomain
            End If

            Dim allAppSettingsElementsNL As XmlNodeList = appSettingsNode.ChildNodes
            Dim appSettingsElement As XmlNode
            Dim isProxyDomainElementPresentNode As XmlNode = Nothing
            For Each appSettingsElement In allAppSettingsElementsNL
                Dim allAttributes As XmlAttributeCollection = appSettingsElement.Attributes
                If IsNothing(allAttributes) Then Continue For
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(keyStr))) Then
                        ' Found a Key property
                        If (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(customProxyDomainName))) Then
                            isProxyDomainElementPresentNode = appSettingsElement
                        End If
                    End If
                Next
            Next
            If Not IsNothing(isProxyDomainElementPresentNode) Then
                Dim allAttributes As XmlAttributeCollection = isProxyDomainElementPresentNode.Attributes
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(valueStr))) Then
                        ' Found a Value property
                        If (Not StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(""))) Then
                            proxyDomain = eachAttr.InnerText
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            proxyDomain = ""
        End Try
        Return proxyDomain
    End Function

    ''' <summary>
    ''' Returns the RequestTimeOut value, or 10000000 when the file, node, key or value is missing
    ''' or any step throws.
    ''' </summary>
    Friend Shared Function GetRequestTimeOut() As Integer

        Dim designerConfigFilePath As String = ""
        Dim defaultTimeout As Integer = 10000000
        designerConfigFilePath = SharedUtils.GetDesignerPath("", "Designer.config")

        ' With no config file, the same default is used as when the key is absent.
        If Not File.Exists(designerConfigFilePath) Then
            Return defaultTimeout
        End If

        Try
            Dim proxyTimeoutAttributeName As String = ""
            proxyTimeoutAttributeName = "RequestTimeOut"
            Dim addStr As String = "add"
            Dim keyStr As String = "key"
            Dim valueStr As String = "value"

            ' Read in the Designer.config and load the contents into an XML Document object
            Dim xmlDoc As New XmlDocument()
            xmlDoc.LoadXml(CommonUtils.ReadTextFile(designerConfigFilePath))

            ' Locate the appSettings element
            Dim appSettingsNode As XmlNode = GetAppSettingsNode(xmlDoc)

            If IsNothing(appSettingsNode) Then
                Return defaultTimeout
            End If

            Dim allAppSettingsElementsNL As XmlNodeList = appSettingsNode.ChildNodes
            Dim appSettingsElement As XmlNode
            Dim isProxyTimeoutElementPresentNode As XmlNode = Nothing
            For Each appSettingsElement In allAppSettingsElementsNL
                Dim allAttributes As XmlAttributeCollection = appSettingsElement.Attributes
                If IsNothing(allAttributes) Then Continue For
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(keyStr))) Then
                        ' Found a Key property
                        If (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(proxyTimeoutAttributeName))) Then
                            isProxyTimeoutElementPresentNode = appSettingsElement
                        End If
                    End If
                Next
            Next
            ' The first non-empty value attribute found returns at once. Empty values fall through
            ' to the default.
            If Not IsNothing(isProxyTimeoutElementPresentNode) Then
                Dim allAttributes As XmlAttributeCollection = isProxyTimeoutElementPresentNode.Attributes
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(valueStr))) Then
                        ' Found a Value property
                        If (Not StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(""))) Then
                            ' CInt throws on non-numeric text and on numbers outside the Integer
                            ' range. The Catch below turns both into the default. A decimal such
                            ' as "2.5" is rounded to even, giving 2.
                            defaultTimeout = CInt(eachAttr.InnerText)
                            Return defaultTimeout
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Must match the value at defaultTimeout and the value written by
            ' CreateProxySettingsInDesignerConfig.
            defaultTimeout = 10000000
        End Try
        Return defaultTimeout
    End Function

    ''' <summary>
    ''' Shared, so one value holds for every MainForm in the process. It is only meaningful once
    ''' IsCredentialCheckFlagInitialized is True.
    ''' </summary>
    Friend Shared Property UseDefaultCredentialsForProxy As Boolean
        Get
            Return _useDefaultCredentialsForProxy
        End Get
        Set(value As Boolean)
            _useDefaultCredentialsForProxy = value
        End Set
    End Property

    ''' <summary>
    ''' Shared. While False, the next FindOutIfDefaultCredentialNeeded call runs the credential
    ''' probe and sets this to True once a test reaches the URL.
    ''' </summary>
    Friend Shared Property IsCredentialCheckFlagInitialized As Boolean
        Get
            Return _isCredentialCheckFlagInitialized
        End Get
        Set(value As Boolean)
            _isCredentialCheckFlagInitialized = value
        End Set
    End Property

    ''' <summary>
    ''' Decides whether the proxy needs the credentials already set on proxyObject, and stores the
    ''' answer in the shared flags below, at the first call where one of the two tests reaches the
    ''' URL. Every later call reuses that answer instead of probing again. When both tests fail,
    ''' nothing is decided, the credentials are put back, and the next call probes again.
    ''' proxyObject is changed in place: its Credentials may be set to Nothing, and the caller sees
    ''' that change. It must not be Nothing on the paths that clear credentials.
    ''' </summary>
    Private Shared Sub FindOutIfDefaultCredentialNeeded(ByRef isOnline As Boolean, URL As String, redirect As Boolean, requestTimeOut As Integer, userAgent As String, ByRef proxyObject As WebProxy)
        ' Already decided that credentials are needed, so the proxy is tested as passed, with no
        ' second try.
        If (IsCredentialCheckFlagInitialized = True AndAlso UseDefaultCredentialsForProxy = True) Then
            '
            ' This proxy setting needs a credential, so do not remove the Default Credential
            '
            isOnline = NetUtils.TestUrl(URL, redirect, requestTimeOut, userAgent, proxyObject)
        Else
            ' Until a test succeeds. It tests with the credentials as passed in. If that fails, it
            ' clears them and tests once more.
            If (IsCredentialCheckFlagInitialized = False) Then
                '
                ' Flag is still False so call TestUrl 
                ' Check if Credential is required but do not remove them if Cred is needed
                '
                isOnline = NetUtils.TestUrl(URL, redirect, requestTimeOut, userAgent, proxyObject)
                If isOnline = False Then
                    '
                    '	try to call when we have no cred set
                    '
                    Dim savedCredentials As ICredentials = proxyObject.Credentials
                    proxyObject.Credentials = Nothing
                    ' This retest with no credentials decides isOnline for the caller. If it also
                    ' fails, the credentials are restored and the choice is left for a later call.
                    isOnline = NetUtils.TestUrl(URL, redirect, requestTimeOut, userAgent, proxyObject)
                    If isOnline = False Then
                        proxyObject.Credentials = savedCredentials
                        Return
                    End If
                    '
                    '	turn UseDefaultCredential to false 
                    '	so this design machine does not add ProxyCredential in setting
                    '
                    UseDefaultCredentialsForProxy = False
                Else
                    ' The first test reached the URL with the credentials as passed, so later
                    ' calls keep them.
                    UseDefaultCredentialsForProxy = True
                End If
                ' Set once a test succeeds. The choice then stays fixed until the process restarts.
                IsCredentialCheckFlagInitialized = True
            Else
                ' Already decided that credentials are not used, so they are cleared before every
                ' test. Any credentials the caller set are dropped here.
                proxyObject.Credentials = Nothing
                isOnline = NetUtils.TestUrl(URL, redirect, requestTimeOut, userAgent, proxyObject)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads EnableDocumentGeneration. It is True only for the text "true" in any letter case. Any
    ''' other non-empty text gives False, and a missing key, empty value or error also gives False.
    ''' </summary>
    Friend Shared Function enableDocumentGeneration() As Boolean
        Dim documentGeneration As Boolean = False
        Dim designerConfigFilePath As String = ""
        designerConfigFilePath = SharedUtils.GetDesignerPath("", "Designer.config")

        If Not File.Exists(designerConfigFilePath) Then
            Return documentGeneration
        End If

        Try
            Dim enableDocGenAttributeName As String = ""
            enableDocGenAttributeName = "EnableDocumentGeneration"
            Dim addStr As String = "add"
            Dim keyStr As String = "key"
            Dim valueStr As String = "value"

            ' Read in the Designer.config and load the contents into an XML Document object
            Dim xmlDoc As New XmlDocument()
            xmlDoc.LoadXml(CommonUtils.ReadTextFile(designerConfigFilePath))

            ' Locate the appSettings element
            Dim appSettingsNode As XmlNode = GetAppSettingsNode(xmlDoc)

            If IsNothing(appSettingsNode) Then
                Return documentGeneration
            End If

            Dim allAppSettingsElementsNL As XmlNodeList = appSettingsNode.ChildNodes
            Dim appSettingsElement As XmlNode
            Dim isDESElementPresentNode As XmlNode = Nothing
            For Each appSettingsElement In allAppSettingsElementsNL
                Dim allAttributes As XmlAttributeCollection = appSettingsElement.Attributes
                If IsNothing(allAttributes) Then Continue For
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(keyStr))) Then
                        ' Found a Key property
                        If (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(enableDocGenAttributeName))) Then
                            isDESElementPresentNode = appSettingsElement
                        End If
                    End If
                Next
            Next
            If Not IsNothing(isDESElementPresentNode) Then
                Dim allAttributes As XmlAttributeCollection = isDESElementPresentNode.Attributes
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(valueStr))) Then
                        ' Found a Value property
                        If (Not StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(""))) Then
                            ' Exact match after upper-casing, so "yes", "1" or " true" with a
                            ' space all count as False.
                            If (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase("TRUE"))) Then
                                documentGeneration = True
                            Else
                                documentGeneration = False
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            documentGeneration = False
        End Try
        Return documentGeneration
    End Function

    ''' <summary>
    ''' Reads UseCustomProxySettings with the same rules as enableDocumentGeneration: only "true" in
    ''' any case gives True.
    ''' </summary>
    Private Shared Function useCustomProxyCredentials() As Boolean
        Dim customProxyCredentials As Boolean = False
        Dim designerConfigFilePath As String = ""
        designerConfigFilePath = SharedUtils.GetDesignerPath("", "Designer.config")

        If Not File.Exists(designerConfigFilePath) Then
            Return customProxyCredentials
        End If

        Try
            Dim customProxyAttributeName As String = ""
            customProxyAttributeName = "UseCustomProxySettings"
            Dim addStr As String = "add"
            Dim keyStr As String = "key"
            Dim valueStr As String = "value"

            ' Read in the Designer.config and load the contents into an XML Document object
            Dim xmlDoc As New XmlDocument()
            Dim strDGDESConfig As String
            strDGDESConfig = CommonUtils.ReadTextFile(designerConfigFilePath)
            xmlDoc.LoadXml(strDGDESConfig)

            ' Locate the appSettings element
            Dim appSettingsNode As XmlNode = GetAppSettingsNode(xmlDoc)

            If IsNothing(appSettingsNode) Then
                Return customProxyCredentials
            End If

            Dim allAppSettingsElementsNL As XmlNodeList = appSettingsNode.ChildNodes
            Dim appSettingsElement As XmlNode
            Dim isProxyElementPresentNode As XmlNode = Nothing
            For Each appSettingsElement In allAppSettingsElementsNL
                Dim allAttributes As XmlAttributeCollection = appSettingsElement.Attributes
                If IsNothing(allAttributes) Then Continue For
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(keyStr))) Then
                        ' Found a Key property
                        If (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(customProxyAttributeName))) Then
                            isProxyElementPresentNode = appSettingsElement
                        End If
                    End If
                Next
            Next
            If Not IsNothing(isProxyElementPresentNode) Then
                Dim allAttributes As XmlAttributeCollection = isProxyElementPresentNode.Attributes
                Dim eachAttr As XmlAttribute
                For Each eachAttr In allAttributes
                    If (StringUtils.InvariantUCase(eachAttr.Name).Equals(StringUtils.InvariantUCase(valueStr))) Then
                        ' Found a Value property
                        If (Not StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase(""))) Then
                            ' Values other than "true", including "1", leave custom proxy settings
                            ' off.
                            If (StringUtils.InvariantUCase(eachAttr.InnerText).Equals(StringUtils.InvariantUCase("TRUE"))) Then
                                customProxyCredentials = True
                            Else
                                customProxyCredentials = False
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            customProxyCredentials = False
        End Try
        Return customProxyCredentials
    End Function

    ''' <summary>
    ''' Builds a proxy from ProxyAddress alone. Credentials are not set here. Call it only when an
    ''' address is configured, because GetURI returns "" when it is not, and New Uri("") throws
    ''' UriFormatException.
    ''' </summary>
    Private Shared Function GetCustomProxyObject() As WebProxy
        Dim theObj As New WebProxy
        ' GetURI reads Designer.config afresh on every call, so changes to the file are picked up
        ' each time.
        theObj.Address = New Uri(GetURI())
        Return theObj
    End Function

    ''' <summary>
    ''' Builds credentials from Designer.config. Each getter reparses the file, so this reads it
    ''' three times. An unset user name or password is passed on as "".
    ''' </summary>
    Private Shared Function GetCustomProxyCredentials() As NetworkCredential
        Dim theObj As New NetworkCredential
        theObj.UserName = GetUserName()
        theObj.Password = GetPassWord()
        Dim theDomain As String
        theDomain = ""
        theDomain = GetDomain()
        ' Domain is assigned only when configured, so an unset domain keeps the NetworkCredential
        ' default and never becomes an explicit "".
        If theDomain <> "" Then
            theObj.Domain = theDomain
        End If
        Return theObj
    End Function
#End Region

#Region "Property Implementation"
    Friend ReadOnly Property IsInternetAvailable() As Boolean
        Get
            Return _isInternetAvailable
        End Get
    End Property

    Friend ReadOnly Property UseProxy() As Boolean
        Get
            Return Me._useProxy
        End Get
    End Property

    Friend ReadOnly Property ProxyObj() As WebProxy
        Get
            Return Me._proxyObj
        End Get
    End Property

    Friend ReadOnly Property RequestTimeOutValue() As Integer
        Get
            Return Me._requestTimeOutValue
        End Get
    End Property
#End Region

#Region "Member fields of the class"
    Private _useProxy As Boolean
    Private _proxyObj As WebProxy
    Private _requestTimeOutValue As Integer
    Friend Const userAgent As String = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; .NET CLR 1.1.4322)"
#End Region


End Class
End Namespace
