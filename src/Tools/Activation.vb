' Drives licence activation against a SOAP activation server and keeps the local state around it.
' BuildLicenseRequest assembles the machine and key data that a server call sends.
' FetchLicenseWithOnlineActivation and DeactivateLicense send it and pass the reply to
' ClearNexusKeys, which writes any returned Nexus key to two LocalMachine registry keys.
' StartBackgroundCheck runs RefreshLicense on a TimeoutRunner, and the shared fields CheckCount,
' LastCheckTime, IsRefreshing and RefreshMessage carry the outcome between those runs, CanRetry
' and callers. NeedsVerification decides from the stored activation details whether a fresh check
' is due.
Imports System.IO

Namespace Tools
Partial Class Activation

#Region "Constants"
  Friend Const TrialDays As Integer = 2
  Friend Const GraceDays As Integer = 5
  Friend Const RetryDelay As Integer = 1

#End Region

#Region "Fields"

  Friend Shared ProductTitle As String = "GalvaVik Designer Trial Request"

  ''' <summary>
  ''' Counts background checks started by StartBackgroundCheck; CanRetry allows a retry without
  ''' waiting while this is 0 or 1.
  ''' </summary>
  Friend Shared CheckCount As Integer = 0
  ''' <summary>
  ''' Raised by ProcessUnSuccessfulActivate on each failure; reaching MaxAttempts triggers the pause
  ''' and exception there.
  ''' </summary>
  Friend Shared FailedAttempts As Integer = 0
  Friend Shared ReadOnly MaxAttempts As Integer = 5
  ''' <summary>
  ''' Starts an hour in the past, so the first timed test in CanRetry already sees about 60 elapsed
  ''' minutes and passes.
  ''' </summary>
  Friend Shared LastCheckTime As DateTime = DateAdd(DateInterval.Hour, -1, Now)
  ''' <summary>
  ''' Set to True by RefreshLicense when the server refuses; while True, StartBackgroundCheck starts
  ''' no further checks.
  ''' </summary>
  Friend Shared IsRefreshing As Boolean = False
  Friend Shared RefreshMessage As String = ""
  Friend Shared DefaultSource As String = "GalvaVik"
#End Region 'Fields

#Region "Methods"

  ''' <summary>
  ''' Does nothing on success. On the fifth and any later failure it shows a warning, blocks the
  ''' calling thread for 60 seconds and then throws, so the caller's activation attempt ends in an
  ''' exception.
  ''' </summary>
  Private Shared Sub ProcessUnSuccessfulActivate(ByVal succeeded As Boolean)
    If succeeded Then
      Return
    End If
    FailedAttempts += 1
    If FailedAttempts >= MaxAttempts Then
      Dim Message1 As String = "Too many failed attempts to activate GalvaVik Designer."
      Dim Message2 As String = " Please wait while we check the configuration settings."
      MessageBox.Show(Message1 & Message2, Nothing, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Threading.Thread.Sleep(60000)
      Throw New Exception(Message1)
    End If
  End Sub

  Friend Shared Function Deactivate() As ActivationResult
    Return DeactivateLicense(False)
  End Function

  ''' <summary>
  ''' Sends the current licence request to the server's D call and returns that result. On success
  ''' FeatureChecker removes the registry licence and clears the force-offline flag, and a failure
  ''' to clear the flag is ignored. Any exception is written to the event log and the
  ''' unhandled-exception log, then rethrown.
  ''' </summary>
  Friend Shared Function DeactivateLicense(ByVal verbose As Boolean) As ActivationResult
    Dim rc As New ActivationResult()
    rc.Success = False
    Dim rb As Boolean = False

    Dim str_DeactivateMsg As String
    Try
      Dim tr As LicenseRequest
      Dim asServer As ActivationServer = New ActivationServer()
      GalvaVik.Designer.WebServiceConfigurator.ApplyActivationUrl(asServer)
      GalvaVik.Designer.WebServiceConfigurator.ConfigureSoapProxy(asServer)

      ' Make the call to deactivate...
      tr = BuildLicenseRequest(Nothing, 0)
      rc = asServer.D(tr)

      ' Write status to the log...
      str_DeactivateMsg = "GalvaVik Designer license deactivation was "
      ' Example log text: "...deactivation was not successful." followed by the server's message
      ' on a new line.
      If (rc.Success = False) Then str_DeactivateMsg &= "not "
      str_DeactivateMsg &= "successful." & vbCrLf & rc.Message
      BaseClasses.Utils.MiscUtils.LogApplicationEvent(str_DeactivateMsg, EventLogEntryType.Information, True)

      ' Process the return code to store any key returned with it...
      ClearNexusKeys(rc)

      ' The local licence and the offline flag change only when the server reports success; a
      ' refusal leaves both in place.
      If (rc.Success) Then
        FeatureChecker.RemoveLicenseStoredInRegistry(False)

        Try
          ' Indicate that the next time we try to activate, we should attempt to activate online.
          FeatureChecker.SetRegistryActivateForceOffline(False)

        Catch ex As Exception
        End Try
      End If

    Catch e As Exception
      str_DeactivateMsg = "GalvaVik Designer deactivation caused an exception." & vbCrLf & e.Message
      BaseClasses.Utils.MiscUtils.LogApplicationEvent(str_DeactivateMsg, EventLogEntryType.Error, True)
      GalvaVik.Designer.DesignerUtilities.LogUnhandledException(e)
      Throw e

    End Try
    Return rc
  End Function

  ''' <summary>
  ''' Private alias for LastCheckTime, so CanRetry and RefreshLicense read and write the same shared
  ''' timestamp.
  ''' </summary>
  Private Shared Property dt_LicenseCheckTimeStamp() As DateTime
    Get
      Return LastCheckTime
    End Get
    Set(ByVal value As DateTime)
      LastCheckTime = value
    End Set
  End Property


  ''' <summary>
  ''' The first check needs no wait, since CheckCount is 0 or 1. After that a retry needs 5 minutes
  ''' since the stored timestamp, or 2 when the licence is invalid, and a retry that passes moves
  ''' the timestamp to now so the wait starts over. Example: with the timestamp 3 minutes old, an
  ''' invalid licence gives True and a valid one gives False.
  ''' </summary>
  Friend Shared Function CanRetry() As Boolean

    If CheckCount <= 1 Then
      Return True
    End If

    Dim elapsedMinutes As Integer = CInt(DateDiff(DateInterval.Minute, dt_LicenseCheckTimeStamp, Now))
    If (elapsedMinutes >= 5 OrElse (FeatureChecker.IsLicenseInvalid(Nothing) AndAlso elapsedMinutes >= 2)) Then
      dt_LicenseCheckTimeStamp = Now
      Return True
    End If

    Return False

  End Function

  Friend Shared Function NeedsVerification() As Boolean
    Dim sVid As String
    Dim sPromoCode As String

    ReadPromoFiles(sVid, sPromoCode)

    If FeatureChecker.IsLicenseInvalid(Nothing) Then
      Return True
    End If

    If FeatureChecker.IsLicenseExpired(Nothing) Then
      Return True
    End If

    Dim iActivateVerifyDays As Integer
    If Not IsNothing(System.Configuration.ConfigurationSettings.AppSettings("ActivateVerifyDays")) Then
      iActivateVerifyDays = Integer.Parse(System.Configuration.ConfigurationSettings.AppSettings("ActivateVerifyDays"))
      ' The setting can only shorten the interval. Any value above 1 is cut to 1, so a setting of
      ' 7 still makes a check due after one full day. A value that is not an integer makes
      ' Integer.Parse throw out of this method.
      If iActivateVerifyDays > 1 Then
        iActivateVerifyDays = 1
      End If
    Else
      iActivateVerifyDays = 1
    End If

    Dim details As ActivationDetails = FeatureChecker.GetActivationDetails(Nothing)
    If (IsNothing(details)) Then
      Return True
    End If

    If (IsNothing(details.Field09)) Then
      Return True
    Else

      Try
        Dim strDateTimeUTCString As String = details.Field09
        Dim dt As DateTime = FeatureChecker.XmlToDateTime(strDateTimeUTCString)
        ' TimeSpan.Days counts whole days. 23 hours after the last activation gives 0 and returns
        ' False, while 24 hours gives 1 and returns True.
        Dim tsdiff As TimeSpan = DateTime.Now.Subtract(dt)
        Dim iNoOfDaysSinceLastSuccessfulActivate As Integer = tsdiff.Days

        If iNoOfDaysSinceLastSuccessfulActivate >= iActivateVerifyDays Then
          ' revalidate license now
          Return True
        Else
          Return False
        End If


      Catch ex As Exception
        ' A timestamp that cannot be converted counts as a reason to verify.
        Return True
      End Try
    End If

  End Function


  ''' <summary>
  ''' Tries an online check and returns at once on success, leaving the state unchanged. On a
  ''' refusal it records the message and sets IsRefreshing. Exceptions, including an unreachable
  ''' server, are swallowed. In both failure cases the timestamp is moved back an hour, which
  ''' satisfies CanRetry's wait at once.
  ''' </summary>
  Friend Shared Sub RefreshLicense()
    Try

      ' Try to call online to get the license key.
      Dim rc As ActivationResult = FetchLicenseWithOnlineActivation()

      If rc.Success Then
        Return
      End If

      ' The online call failed. Set these to ensure that the license is invalidated
      ' and the user goes back into the activation logic.
      IsRefreshing = True
      RefreshMessage = rc.Message

      ' set the Xheo details to force re-validation with license key in registry
      FeatureChecker.SetXheoDetails()

    Catch ex As Exception
    End Try

    ' set the wait time to an hour.
    dt_LicenseCheckTimeStamp = DateAdd(DateInterval.Hour, -1, Now)
    Return
  End Sub

  ''' <summary>
  ''' Once a refresh has failed, returns False without starting anything. Otherwise it counts the
  ''' check and runs RefreshLicense through TimeoutRunner, passing 60 and normal priority.
  ''' </summary>
  Friend Shared Function StartBackgroundCheck() As Boolean
    If IsRefreshing Then
      Return False
    End If

    CheckCount += 1

    Dim vThreadStart As New Threading.ThreadStart(AddressOf RefreshLicense)
    Dim objLongTask As New GalvaVik.Designer.TimeoutRunner()
    objLongTask.Start(vThreadStart, 60, Threading.ThreadPriority.Normal)
    Return True
  End Function

  Friend Shared Function GetProductCode() As String
    Dim sNexusKey As String = FeatureChecker.GetCurrentLicenseKey(GalvaVik.Designer.EditionManager.License)
    Return sNexusKey
  End Function

  ''' <summary>
  ''' Reads the Source value under the program's LocalMachine key, falling back to DefaultSource
  ''' when the key or the value is absent.
  ''' </summary>
  Friend Shared Function GetSource() As String
    Dim X As Microsoft.Win32.RegistryKey
    Dim key As String = "Software\GalvaVik\Designer"
    X = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(key, False)
    If Not IsNothing(X) Then
      If Not IsNothing(X.GetValue("Source")) Then
        Return X.GetValue("Source").ToString()
      End If
    End If
    Return DefaultSource
  End Function

  Friend Shared Function GetInstallDate() As String
    Dim X As Microsoft.Win32.RegistryKey
    Dim key As String = "Software\GalvaVik\Designer"
    X = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(key, False)
    If Not IsNothing(X) Then
      If Not IsNothing(X.GetValue("InstallDateTime")) Then
        Return X.GetValue("InstallDateTime").ToString
      End If
    End If
    Return ""
  End Function

  ''' <summary>
  ''' Despite its name, returns the time since installation in minutes, rounded up and capped at
  ''' 60000. A missing or unparsable date gives 0. Example: an install 90.2 minutes ago gives 91.
  ''' </summary>
  Friend Shared Function GetDaysInstalled() As Integer

    Dim installDateTime As String = GetInstallDate()

    If installDateTime = "" Then
      Return 0
    End If

    Try
      Dim dtInstalldate As DateTime = DateTime.Parse(installDateTime)
      Dim tsdiff As TimeSpan = DateTime.Now.Subtract(dtInstalldate)

      If tsdiff.TotalMinutes > 60000 Then
        Return 60000
      Else
        Dim i As Integer = CType(Math.Ceiling(tsdiff.TotalMinutes), Integer)
        Return i
      End If

    Catch ex As Exception
      Return 0
    End Try


  End Function

  ''' <summary>
  ''' The request every call to the activation server sends: this version of the program, this
  ''' machine (name, MAC and IP address, licence machine key), the Nexus key stored by an earlier
  ''' reply, and keyCode (Nothing sends the key of the current licence).
  ''' </summary>
  Friend Shared Function BuildLicenseRequest(ByVal keyCode As String, ByVal version As Integer) As LicenseRequest
    Dim tr As New LicenseRequest()
    tr.Version = version
    tr.ProductVersion = GalvaVik.Designer.SharedUtils.GetVersionMajorMinorBuild()
    If IsNothing(keyCode) Then
      keyCode = GetProductCode()
    End If
    tr.KeyCode = keyCode
    tr.MachineName = GalvaVik.Designer.HostInfo.GetHostName()
    tr.MachineAddress = GalvaVik.Designer.HostInfo.GetMACAddress()
    tr.IpAddress = GalvaVik.Designer.HostInfo.GetIPAddress()
    tr.HardwareKey = GalvaVik.Designer.Licensing.LicenseManager.GetXheoMachineKey()
    tr.RequestNexusKey = GalvaVik.Designer.Licensing.LicenseManager.GetNexusKeySaved
    Return tr
  End Function

  ''' <summary>
  ''' Asks the activation server to verify this machine's licence (AV) and stores the Nexus key of
  ''' its reply. The reply (or the server's refusal) says whether the licence holds; a server that
  ''' cannot be reached throws.
  ''' </summary>
  Friend Shared Function FetchLicenseWithOnlineActivation() As ActivationResult
    Dim asServer As ActivationServer = New ActivationServer()
    GalvaVik.Designer.WebServiceConfigurator.ApplyActivationUrl(asServer)
    GalvaVik.Designer.WebServiceConfigurator.ConfigureSoapProxy(asServer)

    Dim rc As ActivationResult
    Try
      rc = asServer.AV(BuildLicenseRequest(Nothing, 0))
    Catch ex As System.Web.Services.Protocols.SoapException
      ' The server refused the request: an answer, not a failure to reach it.
      rc = New ActivationResult()
      rc.Success = False
      rc.Message = ex.Message
    End Try
    ' A call that returns Nothing becomes a failed result, so callers can read rc.Success without
    ' a null check.
    If IsNothing(rc) Then
      rc = New ActivationResult()
      rc.Success = False
      rc.Message = "The activation server sent no reply."
    End If
    ClearNexusKeys(rc)
    Return rc
  End Function

#Region "Nexus ID Storing and retrieval from the registry."

  ''' <summary>
  ''' Despite the name, this stores rather than clears: a reply carrying a Nexus key has it saved
  ''' through SaveKey, while Nothing or a reply without a key changes nothing.
  ''' </summary>
  Friend Shared Sub ClearNexusKeys(ByVal rc As ActivationResult)
    If Not IsNothing(rc) Then
      If Not IsNothing(rc.NexusKey) Then
        SaveKey(rc.NexusKey)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Writes the key as Nexus under the program's key and as Key under Software\Nexus\CID, creating
  ''' either key if it is missing. Nothing and empty strings are ignored. Any registry error, such
  ''' as refused write access to LocalMachine, is swallowed, so a failed save is silent.
  ''' </summary>
  Friend Shared Sub SaveKey(ByVal key As String)
    If Not IsNothing(key) Then
      If key.Length <= 0 Then
        Return
      End If
      Try
        Dim X As Microsoft.Win32.RegistryKey
        Dim sub_key As String = "Software\GalvaVik\Designer"
        X = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sub_key, True)
        If IsNothing(X) Then
          ' CreateSubKey's result is discarded and the key is reopened for writing.
          Microsoft.Win32.Registry.LocalMachine.CreateSubKey(sub_key)
          X = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sub_key, True)
        End If
        If Not IsNothing(X) Then
          X.SetValue("Nexus", key)
        End If
        Dim Y As Microsoft.Win32.RegistryKey
        Dim subkey2 As String = "Software\Nexus\CID"
        Y = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(subkey2, True)
        If IsNothing(Y) Then
          Microsoft.Win32.Registry.LocalMachine.CreateSubKey(subkey2)
          Y = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(subkey2, True)
        End If
        If Not IsNothing(Y) Then
          Y.SetValue("Key", key)
        End If
      Catch ex As Exception
      End Try
    End If
  End Sub


  ''' <summary>
  ''' Finds the user's Cookies folder through the Shell Folders registry key and scans the files
  ''' matching the search pattern. It sets vid and promo_code from lines starting with VID= and
  ''' PromoCode=. A later file or line overwrites an earlier value, and values not found leave the
  ''' arguments unchanged. Any error, including a missing registry key, ends the scan silently.
  ''' </summary>
  Friend Shared Sub ReadPromoFiles(ByRef vid As String, ByRef promo_code As String)
    Try
      ' Get the Windows "cookies" directory from the registry.
      Dim regkey_SF As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"
      Dim key_SF As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regkey_SF, False)
      Dim str_dir_cookies As String = CStr(key_SF.GetValue("Cookies"))

      ' Check to see that we found the cookies directory has a value
      If IsNothing(str_dir_cookies) OrElse str_dir_cookies.Length <= 0 Then
        Return
      End If

      ' Retrieve the file name for each text file in the cookies directory...
      Dim str_cookies_filenames As String() = Directory.GetFiles(str_dir_cookies, "*@www.galvavik*")
      Dim str_cookie_filename As String
      Dim sr As IO.StreamReader
      Dim str_cookie_line As String
      For Each str_cookie_filename In str_cookies_filenames
        ' Open file and start reading...
        sr = File.OpenText(str_cookie_filename)
        Do While (sr.Peek >= 0)
          str_cookie_line = sr.ReadLine
          If (str_cookie_line.StartsWith("PromoCode=")) Then
            ' Substring(10) skips the ten characters of "PromoCode=", and Substring(4) below skips
            ' "VID=".
            promo_code = str_cookie_line.Substring(10).Trim()
          ElseIf (str_cookie_line.StartsWith("VID=")) Then
            vid = str_cookie_line.Substring(4).Trim()
          End If
        Loop
        sr.Close()

      Next
    Catch ex As Exception
    End Try

  End Sub

  Friend Enum LicenseState
    None = 0
    Trial = 1
    Licensed = 2
  End Enum
#End Region

#End Region 'Methods

End Class
End Namespace
