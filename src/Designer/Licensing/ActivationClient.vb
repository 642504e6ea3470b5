Imports System
Imports System.IO
Imports Microsoft.Win32

Imports Xheo.Licensing

Imports System.Configuration

Imports GalvaVik.Licensing

Namespace Designer.Licensing

    ''' <summary>
    ''' Shared helpers that talk to the licensing web service. Each network method follows the same
    ''' order: collect host identity (IP, MAC, host name, machine key), replace an empty IP or MAC
    ''' with "UNKNOWN", point an ActivationServer proxy at its URL and proxy, read the visitor id
    ''' and promo code, call the service, then store any Nexus key it returns. Local license changes
    ''' go through LicenseManager and are then committed or rolled back.
    ''' </summary>
    Public Class ActivationClient

        Enum ReturnCodeValues
            RETURN_CODE_NOVALUE = 0
            RETURN_CODE_NO_MORE_TRIALS_AVAILABLE = 1
            RETURN_CODE_KEY_CANNOT_BE_USED = 2
        End Enum

        ''' <summary>
        ''' Number of days between verifications for non-free, non-trial licenses. It is also the
        ''' upper bound for the ActivateVerifyDays setting, so that setting can only shorten the
        ''' period. For example, 5 becomes 1, while 0 means every call verifies.
        ''' </summary>
        Private Const _defaultActivationPeriod As Integer = 1
        Private Shared _trialRequestStr As String = "GalvaVik Designer Trial Request"
        ''' <summary>
        ''' Counts BuildVerify calls for the life of the process and starts again at zero on
        ''' restart. Calls that see 2, 4, 6 … trigger verification for non-trial licenses.
        ''' </summary>
        Private Shared BuildNum As Integer = 0
        ''' <summary>
        ''' Returned by GetDownloadSource when the registry has no Source value. ActivateTrial
        ''' treats this value the same as an empty source, so a promo code can replace it.
        ''' </summary>
        Private Shared DEFAULT_DOWNLOAD_SOURCE As String = "GalvaVik"

        ''' <summary>
        ''' Requests a trial from the server and returns the server's result object as is. Apart
        ''' from saving a returned Nexus key, it changes nothing locally. Any exception, including a
        ''' network failure, is logged and rethrown to the caller.
        ''' </summary>
        Public Shared Function ActivateTrial(ByVal licInfo As LicenseInformation) As ActivationReturnCode2

            Dim TrialReturnCode As New ActivationReturnCode2
            TrialReturnCode.Success = False

            Try
                ' Trials send only major.minor, while Activate sends major.minor.build.
                Dim VerInfo As String = CStr(CommonUtils.GetVersionMajorMinor())
                Dim HostIpAddress As String = HostInfo.GetIPAddress
                Dim HostMacAddress As String = HostInfo.GetMACAddress
                Dim HostName As String = HostInfo.GetHostName()
                Dim XheoMcKey As String = LicenseManager.GetXheoMachineKey()

                Dim DownloadSource As String = ActivationClient.GetDownloadSource()
                Dim NexusKey As String = ActivationClient.GetNexusKey()

                ' Missing or empty addresses are sent as the literal text UNKNOWN rather than as
                ' null or an empty string.
                If IsNothing(HostIpAddress) OrElse HostIpAddress.Length = 0 Then HostIpAddress = "UNKNOWN"
                If IsNothing(HostMacAddress) OrElse HostMacAddress.Length = 0 Then HostMacAddress = "UNKNOWN"

                ' The fixed trial request text goes through LicenseManager.DoCrypto and is sent as
                ' one field of TrialRequest6.
                Dim _trialEncryptedStr As String = LicenseManager.DoCrypto(_trialRequestStr)

                Dim ActServer As New ActivationServer
                WebServiceUtils.SetServerUrl(ActServer)
                WebServiceUtils.ConfigureWebProxy(ActServer)

                Dim VisitorId As String = Nothing
                Dim PromoCode As String = Nothing
                ' Fills both ByRef variables from cookie files. Each stays Nothing if no matching
                ' line is found or reading fails.
                ActivationClient.GetVisitorIdAndPromoCode(VisitorId, PromoCode)

                ' A promo code overrides the download source only when the registry source is
                ' missing, empty or the default constant. A source written by the installer always
                ' wins; for example, Source "X" plus PromoCode "P" still sends "X".
                If IsNothing(DownloadSource) OrElse DownloadSource.Length <= 0 OrElse DownloadSource.Equals(DEFAULT_DOWNLOAD_SOURCE) Then
                    If Not IsNothing(PromoCode) AndAlso PromoCode.Length > 0 Then DownloadSource = PromoCode
                End If

                TrialReturnCode = ActServer.TrialRequest6(VerInfo, licInfo.FirstName, licInfo.LastName, _
                  licInfo.Company, licInfo.CountryCode, licInfo.AreaCode, licInfo.Phone, licInfo.Email, _
                  HostMacAddress, HostIpAddress, XheoMcKey, _trialEncryptedStr, HostName, VisitorId, DownloadSource, NexusKey)

                ' Storing the returned key means the next GetNexusKey call returns it.
                ' SaveNexusKey ignores a null result or an empty key.
                ActivationClient.SaveNexusKey(TrialReturnCode)

                Return TrialReturnCode

            Catch e As Exception
                DesignerUtilities.LogUnhandledException(e)
                Throw e
            End Try

        End Function


        ''' <summary>
        ''' Checks the optional activation key locally, applies the serial number as a pending
        ''' license change, then calls the server. It commits on success and rolls back otherwise. A
        ''' bad key or serial is reported through the returned Message, not by throwing. Errors from
        ''' the server call are rethrown after a rollback, except a WebException when the key was
        ''' valid.
        ''' </summary>
        Public Shared Function Activate(ByVal licInfo As LicenseInformation, ByVal webRequestID As Integer) As ActivationReturnCode2

            Dim ActivationReturnCode As New ActivationReturnCode2
            ActivationReturnCode.Success = False

            Dim VerInfo As String = CStr(CommonUtils.GetVersionMajorMinorBuild())
            Dim HostIpAddress As String = HostInfo.GetIPAddress
            Dim HostMacAddress As String = HostInfo.GetMACAddress
            Dim HostName As String = HostInfo.GetHostName()
            Dim XheoMcKey As String = LicenseManager.GetXheoMachineKey()
            Dim NexusKey As String = ActivationClient.GetNexusKey()

            If IsNothing(HostIpAddress) OrElse HostIpAddress.Length = 0 Then HostIpAddress = "UNKNOWN"
            If IsNothing(HostMacAddress) OrElse HostMacAddress.Length = 0 Then HostMacAddress = "UNKNOWN"

            Dim KeyIsValid As Boolean = False
            Dim KeyIsInvalidMessage As String = Nothing
            ' The activation key is optional. When it is absent, KeyIsValid stays False, so a
            ' later WebException is fatal. When it is present but fails validation, the serial and
            ' server steps are skipped entirely.
            If Not IsNothing(licInfo.ActivationKey) AndAlso licInfo.ActivationKey.Length > 0 Then
                If Not LicenseManager.ValidateActivationCode(licInfo.ActivationKey, licInfo) Then
                    ' We have an invalid key, return and display a message
                    KeyIsInvalidMessage = "Invalid Product key and/or Activation code: " & vbCrLf
                    KeyIsInvalidMessage &= licInfo.SerialNumber & " / " & licInfo.ActivationKey
                Else
                    KeyIsValid = True
                End If
            End If

            Dim VisitorId As String
            Dim PromoCode As String
            If IsNothing(KeyIsInvalidMessage) Then

                Dim XLicense As ExtendedLicense
                Try
                    ' Prepares the license from the serial number; XLicense is later handed to
                    ' ActivateFreeLicense. If this fails, the pending changes are rolled back and
                    ' the server is never contacted.
                    XLicense = LicenseManager.ApplySerialNumber(licInfo)
                Catch ex As Exception
                    KeyIsInvalidMessage = "Invalid product key: " & licInfo.SerialNumber
                    LicenseManager.Rollback()
                End Try

                If IsNothing(KeyIsInvalidMessage) Then
                    Dim ActServer As New ActivationServer
                    WebServiceUtils.SetServerUrl(ActServer)
                    WebServiceUtils.ConfigureWebProxy(ActServer)

                    ActivationClient.GetVisitorIdAndPromoCode(VisitorId, PromoCode)

                    Try
                        ' The minutes value is capped at 60000 and is 0 when the install time is
                        ' unknown.
                        ActivationReturnCode = ActServer.ActivationRequest6(licInfo.SerialNumber, VerInfo, _
                     licInfo.FirstName, licInfo.LastName, licInfo.Company, licInfo.CountryCode, licInfo.AreaCode, licInfo.Phone, _
                     licInfo.Email, ActivationClient.GetMinutesSinceDownload(), webRequestID, _
                     HostMacAddress, HostIpAddress, XheoMcKey, HostName, VisitorId, NexusKey)

                        ActivationClient.SaveNexusKey(ActivationReturnCode)

                    Catch ex As Net.WebException
                        ' At this point ActivationReturnCode is still the local object with
                        ' Success False, because the assignment never happened. Setting Success
                        ' here sends the code below into its commit branch.
                        If KeyIsValid Then
                            ' First time activations use key and activation code, if they are given, to create the license
                            ' even if the activation fails we have to create the activation key
                            ' If the server returns true, then that'll set the success message and continue.  If there is a
                            ' web exception, then we'll just create the activation code and right a message that is ok
                            ' without setting the license as free/trial/activated.
                            ActivationReturnCode.Success = True
                            ActivationReturnCode.Message = _
                                "Thank you for activating GalvaVik Designer."
                        Else
                            LicenseManager.Rollback()
                            DesignerUtilities.LogUnhandledException(ex)

                            ActivationReturnCode.Message = ex.Message
                            Throw ex
                        End If
                    Catch ex As Exception
                        LicenseManager.Rollback()
                        DesignerUtilities.LogUnhandledException(ex)
                        Throw ex
                    End Try

                    ' On success, the free license is activated with the Nexus key and prepared
                    ' license, then committed. A failing commit is ignored, so the caller still
                    ' sees success.
                    If ActivationReturnCode.Success Then
                        LicenseManager.ActivateFreeLicense(NexusKey, XLicense)
                        Try
                            LicenseManager.Commit(False)
                        Catch ex As Exception
                        End Try
                        ' The default thank-you text is used only when the server supplied no
                        ' message.
                        If IsNothing(ActivationReturnCode.Message) OrElse ActivationReturnCode.Message = "" Then
                            ActivationReturnCode.Message = _
                                "Thank you for activating GalvaVik Designer."
                        End If
                    Else
                        ' A server refusal undoes the change made by ApplySerialNumber.
                        LicenseManager.Rollback()
                        If IsNothing(ActivationReturnCode.Message) OrElse ActivationReturnCode.Message = "" Then
                            ActivationReturnCode.Message = "There was an unknown problem activating the serial number: " & _
                            licInfo.SerialNumber
                            ActivationReturnCode.Message &= vbCrLf & "Please contact GalvaVik Support."
                        End If
                    End If
                End If
            End If

            ' A local validation message reaches the caller only if the result object carries no
            ' message yet. Neither invalid path calls the server.
            If Not IsNothing(KeyIsInvalidMessage) Then
                If IsNothing(ActivationReturnCode.Message) OrElse ActivationReturnCode.Message = "" Then
                    ActivationReturnCode.Message = KeyIsInvalidMessage
                End If
            End If

            Return ActivationReturnCode

        End Function

        ''' <summary>
        ''' Asks the server to release this machine's serial number. On success it marks the serial
        ''' number as not activated and commits, ignoring commit errors. A refusal leaves local
        ''' state untouched, and exceptions are logged and rethrown.
        ''' </summary>
        Public Shared Function Deactivate() As ActivationReturnCode2

            Dim DeactivationReturnCode As New ActivationReturnCode2
            DeactivationReturnCode.Success = False

            Try
                Dim HostIpAddress As String = HostInfo.GetIPAddress
                Dim HostMacAddress As String = HostInfo.GetMACAddress
                Dim HostName As String = HostInfo.GetHostName()
                Dim XheoMcKey As String = LicenseManager.GetXheoMachineKey()
                Dim NexusKey As String = ActivationClient.GetNexusKey()

                If IsNothing(HostIpAddress) OrElse HostIpAddress.Length = 0 Then HostIpAddress = "UNKNOWN"
                If IsNothing(HostMacAddress) OrElse HostMacAddress.Length = 0 Then HostMacAddress = "UNKNOWN"

                Dim ActServer As New ActivationServer
                WebServiceUtils.SetServerUrl(ActServer)
                WebServiceUtils.ConfigureWebProxy(ActServer)

                Dim VisitorId As String = Nothing
                Dim PromoCode As String = Nothing
                ActivationClient.GetVisitorIdAndPromoCode(VisitorId, PromoCode)

                DeactivationReturnCode = ActServer.DeActivationRequest4(LicenseManager.GetSerialNumber(Nothing), HostMacAddress, _
                    HostIpAddress, XheoMcKey, HostName, VisitorId, NexusKey)

                ActivationClient.SaveNexusKey(DeactivationReturnCode)

                If DeactivationReturnCode.Success Then
                    LicenseManager.ActivateSerialNumber(False)
                    Try
                        LicenseManager.Commit(False)
                    Catch ex As Exception

                    End Try
                End If

                Return DeactivationReturnCode

            Catch e As Exception
                DesignerUtilities.LogUnhandledException(e)
                Throw e
            End Try

        End Function

        ''' <summary>
        ''' Decides whether ActivateVerify is due. Free and trial licenses always need it. Other
        ''' licenses need it when the stored ClientKey timestamp is missing or unreadable, or is at
        ''' least DaysToCheck whole days old.
        ''' </summary>
        Public Shared Function RequiresActivateVerify() As Boolean

            Dim DoActivateVerify As Boolean = False

            Dim VisitorId As String
            Dim PromoCode As String
            ActivationClient.GetVisitorIdAndPromoCode(VisitorId, PromoCode)

            If LicenseManager.IsFree(Nothing) Then
                Return True
            ElseIf LicenseManager.IsTrial(Nothing) Then
                Return True
            Else

                Dim DaysToCheck As Integer

                ' The setting is parsed outside any Try, so a non-numeric value throws out of this
                ' method.
                If Not IsNothing(System.Configuration.ConfigurationSettings.AppSettings("ActivateVerifyDays")) Then
                    DaysToCheck = Int32.Parse(System.Configuration.ConfigurationSettings.AppSettings("ActivateVerifyDays"))
                    If DaysToCheck > _defaultActivationPeriod Then
                        DaysToCheck = _defaultActivationPeriod
                    End If
                Else
                    DaysToCheck = _defaultActivationPeriod
                End If

                Dim LicInfo As LicenseInformation
                LicInfo = LicenseManager.GetLicenseInfo(Nothing)

                If IsNothing(LicInfo) Then
                    DoActivateVerify = True
                ElseIf IsNothing(LicInfo.ClientKey) Then
                    DoActivateVerify = True
                Else
                    Try
                        Dim ClientKey As String = LicInfo.ClientKey
                        ' The first two characters are dropped, and the rest must match the en-US
                        ' "F" full date and long time pattern exactly. A key shorter than two
                        ' characters, or any other mismatch, throws and is treated as due.
                        ClientKey = ClientKey.Substring(2)  ' Extract off the VisitorId prefix

                        Dim BaseTime As DateTime
                        Dim MyCultureInfo As New System.Globalization.CultureInfo("en-us", True)
                        BaseTime = DateTime.ParseExact(ClientKey, "F", MyCultureInfo)

                        Dim DeltaTime As TimeSpan
                        DeltaTime = DateTime.Now.Subtract(BaseTime)

                        Dim DeltaDays As Integer
                        ' Days counts whole days and truncates. With DaysToCheck 1, 23 hours gives
                        ' 0 (not due) and 25 hours gives 1 (due). A timestamp in the future gives
                        ' a negative count and is never due.
                        DeltaDays = DeltaTime.Days

                        If DeltaDays >= DaysToCheck Then
                            DoActivateVerify = True
                        Else
                            DoActivateVerify = False
                        End If
                    Catch ex As Exception
                        DoActivateVerify = True
                    End Try
                End If

                Return DoActivateVerify

            End If

        End Function

        ''' <summary>
        ''' Confirms the current license with the server. Success re-activates the serial number and
        ''' the free license, and failure deactivates the serial number. Both outcomes are
        ''' committed, ignoring commit errors. If anything throws, a trial extension gets a failure
        ''' result with a message; anything else is logged and rethrown.
        ''' </summary>
        Public Shared Function ActivateVerify() As ActivationReturnCode2

            Dim ActivateVerifyReturnCode As New ActivationReturnCode2
            ActivateVerifyReturnCode.Success = False

            Try

                Dim VerInfo As String = CStr(CommonUtils.GetVersionMajorMinor())
                Dim SerialNum As String
                If LicenseManager.IsFree(Nothing) Then
                    ' Free licenses have no serial number, so they are identified by "FREE " plus
                    ' the major.minor version.
                    SerialNum = "FREE " & VerInfo
                Else
                    SerialNum = LicenseManager.GetSerialNumber(Nothing)
                End If

                Dim HostIpAddress As String = HostInfo.GetIPAddress
                Dim HostMacAddress As String = HostInfo.GetMACAddress
                Dim HostName As String = HostInfo.GetHostName()
                Dim XheoMcKey As String = LicenseManager.GetXheoMachineKey()
                Dim NexusKey As String = ActivationClient.GetNexusKey()

                If IsNothing(HostIpAddress) OrElse HostIpAddress.Length = 0 Then HostIpAddress = "UNKNOWN"
                If IsNothing(HostMacAddress) OrElse HostMacAddress.Length = 0 Then HostMacAddress = "UNKNOWN"

                Dim ActServer As New ActivationServer
                WebServiceUtils.SetServerUrl(ActServer)
                WebServiceUtils.ConfigureWebProxy(ActServer)

                Dim VisitorId As String = Nothing
                Dim PromoCode As String = Nothing
                ActivationClient.GetVisitorIdAndPromoCode(VisitorId, PromoCode)

                ActivateVerifyReturnCode = ActServer.ActivateVerify4(SerialNum, HostMacAddress, _
                    HostIpAddress, XheoMcKey, HostName, VisitorId, NexusKey)

                ActivationClient.SaveNexusKey(ActivateVerifyReturnCode)

                If ActivateVerifyReturnCode.Success Then
                    LicenseManager.ActivateSerialNumber(True)
                    ' Passing Nothing as the license leaves ActivateFreeLicense to work from the
                    ' Nexus key alone.
                    LicenseManager.ActivateFreeLicense(NexusKey, Nothing)
                ElseIf Not ActivateVerifyReturnCode.Success Then
                    LicenseManager.ActivateSerialNumber(False)
                End If
                Try
                    LicenseManager.Commit(False)
                Catch ex As Exception
                End Try

                Return ActivateVerifyReturnCode

            Catch e As Exception
                ' This branch returns without logging, and the caller sees Success False together
                ' with the connectivity message.
                If LicenseManager.IsTrialExtension(Nothing) Then
                    ' Cant proceed regularly, but if they are a trial extension then we'll allow internet connectivity to be required,
                    ' Instead if cant connect, they've just extended their trial for 30 more days w/ this version of the install
                    ActivateVerifyReturnCode.Message = "GalvaVik must be connected to the internet to verify the trial extension license."
                    ActivateVerifyReturnCode.Success = False
                    Return ActivateVerifyReturnCode
                End If
                DesignerUtilities.LogUnhandledException(e)
                Throw e
            End Try

        End Function

        ''' <summary>
        ''' Entry point for the background thread started by BuildVerify. A failed verification
        ''' makes LicenseManager reload the license. All exceptions are swallowed because no caller
        ''' is waiting on this thread.
        ''' </summary>
        Public Shared Sub ActivateVerifySub()
            Try
                Dim CheckReturnValue As ActivationReturnCode2
                CheckReturnValue = ActivateVerify()
                If CheckReturnValue.Success = False Then
                    LicenseManager.RefreshLicense()
                End If
            Catch ex As Exception
                'An unhandled exception may occur on the licensing server if the qty of a registration is updated,
                'so, lets not bother the client any longer. 
            End Try
        End Sub


        ''' <summary>
        ''' Returns whether a build may go ahead. An expired trial is first deactivated and
        ''' committed, and a failed commit blocks the build. Trial extensions then verify
        ''' synchronously and their result gates the build. Other licenses verify on a
        ''' TimeoutThread, and the build is allowed at once.
        ''' </summary>
        Public Shared Function BuildVerify() As Boolean

            If LicenseManager.HasTrialExpired() Then
                LicenseManager.ActivateSerialNumber(False)
                Try
                    LicenseManager.Commit(True)
                Catch ex As Exception
                    Return False
                End Try
            End If

            ' Trace: a trial verifies on every call. A paid license verifies on calls 2, 4, 6 and
            ' so on, and calls 1, 3, 5 return True straight away.
            BuildNum += 1

            'For a trial, or on every second build, verify the license.
            If LicenseManager.IsTrial(Nothing) OrElse BuildNum Mod 2 = 0 Then
                If LicenseManager.IsTrialExtension(Nothing) Then
                    Dim CheckReturnValue As ActivationReturnCode2
                    Try
                        CheckReturnValue = ActivateVerify()
                        Return CheckReturnValue.Success
                    Catch ex As Exception
                        'An unhandled exception may occur on the licensing server if the qty of a registration is updated,
                        'so, lets not bother the client any longer.
                        Return False
                    End Try
                Else
                    Dim t As Threading.ThreadStart
                    t = New Threading.ThreadStart(AddressOf ActivateVerifySub)

                    Dim tt As New TimeoutThread()
                    ' The result of this verification is never waited for. A failure there only
                    ' refreshes the license, and the current build still returns True.
                    tt.Run(t, 20, Threading.ThreadPriority.Normal)

                    Return True
                End If
            Else
                Return True
            End If


        End Function

        ''' <summary>
        ''' Returns the host name after LicenseManager.DoCrypto. The requests in this class send the
        ''' plain host name instead.
        ''' </summary>
        Public Shared Function GetHostName() As String
            Dim HostA As String = LicenseManager.DoCrypto(HostInfo.GetHostName)
            Return HostA
        End Function

        ''' <summary>
        ''' Reads the Source value from the product's machine-wide registry key without write
        ''' access. A missing key or value yields the default constant.
        ''' </summary>
        Public Shared Function GetDownloadSource() As String
            Dim RegKeyString As String = "Software\GalvaVik\Designer"
            Dim Key As RegistryKey
            Key = Registry.LocalMachine.OpenSubKey(RegKeyString, False)
            If Not IsNothing(Key) AndAlso Not IsNothing(Key.GetValue("Source")) Then
                Return Key.GetValue("Source").ToString()
            Else
                ' Set a default value for ahead of time
                Return ActivationClient.DEFAULT_DOWNLOAD_SOURCE
            End If
        End Function

        ''' <summary>
        ''' Returns the raw InstallDateTime registry text. It returns an empty string when absent,
        ''' which GetMinutesSinceDownload treats as unknown.
        ''' </summary>
        Public Shared Function GetDownloadTime() As String
            Dim RegKeyString As String = "Software\GalvaVik\Designer"
            Dim Key As RegistryKey
            Key = Registry.LocalMachine.OpenSubKey(RegKeyString, False)
            If Not IsNothing(Key) AndAlso Not IsNothing(Key.GetValue("InstallDateTime")) Then
                Return Key.GetValue("InstallDateTime").ToString()
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Parses the install time with the current culture and rounds the elapsed minutes up. For
        ''' example, 90.2 minutes gives 91, and 50 days (72000 minutes) is capped to 60000. An
        ''' unknown or unparseable time gives 0, and a future time gives a negative value.
        ''' </summary>
        Public Shared Function GetMinutesSinceDownload() As Integer
            Dim DownloadTime As String = ActivationClient.GetDownloadTime()
            If DownloadTime <> "" Then
                Dim BaseTime As DateTime
                Try
                    BaseTime = DateTime.Parse(DownloadTime)
                    Dim DeltaTime As TimeSpan
                    DeltaTime = DateTime.Now.Subtract(BaseTime)

                    If DeltaTime.TotalMinutes > 60000 Then
                        ' Cap the value at 60000 minutes.
                        Return 60000
                    End If
                    Return CInt(System.Math.Ceiling(DeltaTime.TotalMinutes))
                Catch e As Exception
                    Return 0
                End Try
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Lookup order: the product key's Nexus value, then the Key value under
        ''' Software\Nexus\CID, then LicenseManager.GetNexusKeySaved. If a registry key itself is
        ''' missing, GetValue on Nothing throws and the catch returns an empty string without trying
        ''' the later sources.
        ''' </summary>
        Public Shared Function GetNexusKey() As String
            Try
                Dim RegKeyString As String = "Software\GalvaVik\Designer"
                Dim Key As RegistryKey
                Key = Registry.LocalMachine.OpenSubKey(RegKeyString, False)
                Dim KeyValue As String = CType(Key.GetValue("Nexus"), String)
                If Not IsNothing(KeyValue) AndAlso KeyValue.Length > 0 Then
                    Return KeyValue
                Else
                    Dim BrowserRegString As String = "Software\Nexus\CID"
                    Key = Registry.LocalMachine.OpenSubKey(BrowserRegString, False)
                    KeyValue = CType(Key.GetValue("Key"), String)
                    If Not IsNothing(KeyValue) AndAlso KeyValue.Length > 0 Then
                        Return KeyValue
                    Else
                        Return LicenseManager.GetNexusKeySaved
                    End If
                End If
            Catch ex As Exception

            End Try
            Return "" ' No instance has this value set
        End Function

        ''' <summary>
        ''' Writes the server-issued key to both registry locations read by GetNexusKey, creating
        ''' each key when absent. This needs write access to HKEY_LOCAL_MACHINE. Any failure is
        ''' silently ignored, and a failure on the first write also skips the second.
        ''' </summary>
        Public Shared Sub SaveNexusKey(ByVal RetCode As ActivationReturnCode2)
            If Not IsNothing(RetCode) AndAlso Not IsNothing(RetCode.NexusKey) AndAlso RetCode.NexusKey.Length > 0 Then
                Try
                    Dim RegKeyStringRoot As String = "Software\GalvaVik\Designer"
                    Dim Key As RegistryKey
                    Key = Registry.LocalMachine.OpenSubKey(RegKeyStringRoot, True)
                    If IsNothing(Key) Then
                        Registry.LocalMachine.CreateSubKey(RegKeyStringRoot)
                        Key = Registry.LocalMachine.OpenSubKey(RegKeyStringRoot, True)
                    End If
                    If Not IsNothing(Key) Then Key.SetValue("Nexus", RetCode.NexusKey)

                    Dim BrowserRegString As String = "Software\Nexus\CID"
                    Key = Registry.LocalMachine.OpenSubKey(BrowserRegString, True)
                    If IsNothing(Key) Then
                        Registry.LocalMachine.CreateSubKey(BrowserRegString)
                        Key = Registry.LocalMachine.OpenSubKey(BrowserRegString, True)
                    End If
                    If Not IsNothing(Key) Then Key.SetValue("Key", RetCode.NexusKey)

                Catch ex As Exception

                End Try
            End If
        End Sub

        ' These are the same as in LicenseDialog.GetVisitorIdAndPromoCode()
        Public Shared Sub GetVisitorIdAndPromoCode(ByRef VisitorId As String, ByRef PromoCode As String)
            ' Locates the current user's Cookies folder through the Shell Folders registry key,
            ' then scans every cookie file whose name matches the pattern, line by line. A later
            ' match overwrites an earlier one across all files. Outputs are assigned only on a
            ' match, so callers must initialise them, and any error leaves whatever was found so
            ' far.
            Try
                ' VisitorId is only written to cookies on demo page currently...

                Dim CookiesPath As String
                Dim CookiesPathKeyString As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"
                Dim Key As RegistryKey
                Key = Registry.CurrentUser.OpenSubKey(CookiesPathKeyString, False)
                CookiesPath = CType(Key.GetValue("Cookies"), String)
                If IsNothing(CookiesPath) OrElse CookiesPath.Length <= 0 Then Exit Sub

                Dim files() As String
                files = Directory.GetFiles(CookiesPath, "*@www.galvavik*")

                Dim Filename As String
                For Each Filename In files
                    Dim sr As StreamReader = File.OpenText(Filename)
                    Dim input As String
                    Do While sr.Peek() >= 0
                        input = sr.ReadLine()
                        If input.StartsWith("PromoCode=") Then
                            ' 10 and 4 are the lengths of the "PromoCode=" and "VID=" prefixes, so
                            ' only the value after the prefix is kept.
                            PromoCode = input.Substring(10).Trim()
                        ElseIf input.StartsWith("VID=") Then
                            VisitorId = input.Substring(4).Trim()
                        End If
                    Loop
                    sr.Close()
                Next Filename
            Catch e As Exception
            End Try
        End Sub

    End Class

End Namespace
