' Gathers facts about the machine the code runs on: host name, an IP address, a network adapter
' MAC address, first-CPU registry data, a Windows name for the OS version, and the registered
' Access version. Each method catches its own exceptions and returns a fixed text instead of
' throwing, and most log the exception through DesignerUtilities.LogUnhandledException first.
' GetMACAddress depends on GetHostName and GetIPAddress for its fallback value, and those two
' never throw. No state is kept between calls, so every call reads DNS, WMI or the registry again.
Imports Microsoft.Win32
Imports System
Imports System.Web
Imports System.Net
Imports System.Web.HttpContext
Imports System.Management
Imports System.Runtime.InteropServices

Namespace Designer

Public Class HostInfo

    Public Shared Function GetHostName() As String
        Try
            Return System.Net.Dns.GetHostName()
        Catch ex As Exception
            ' On a DNS failure the caller gets an empty string, not an exception.
            DesignerUtilities.LogUnhandledException(ex)
            Return ""
        End Try
    End Function

    Public Shared Function GetIPAddress() As String
        Try
            Dim hostname As String = System.Net.Dns.GetHostName()
            Dim ipEntry As IPHostEntry = Dns.GetHostByName(hostname)
            Dim address As IPAddress
            Dim ipAddr As String

            ' The loop body returns on its first pass, so only the first entry of AddressList is
            ' used, in whatever order the resolver gives.
            For Each address In ipEntry.AddressList
                'Return first element in list
                ipAddr = address.ToString()
                Return ipAddr
            Next

            'If the webserver is IIS, AND if page was executed by IIS:
            ' -- then the page is abled to retrieve the server information
            If Not IsNothing(System.Web.HttpContext.Current) AndAlso Not IsNothing(System.Web.HttpContext.Current.Request) Then
                ' Reached only when DNS gave no addresses and code runs inside a web request. A
                ' missing LOCAL_ADDR makes ToUpper throw, which the Catch turns into "".
                Return (System.Web.HttpContext.Current.Request.ServerVariables("LOCAL_ADDR").ToUpper())
            End If
            Return ""
        Catch ex As Exception
            DesignerUtilities.LogUnhandledException(ex)
            Return ""
        End Try
    End Function

    Public Shared Function GetMACAddress() As String
        Try

            Dim colAdapters, objNIC As Object
            'create windows object
            Dim objWMIService As Object = GetObject("winmgmts:")
            If IsNothing(objWMIService) Then
                'not a windows machine
                Return (GetHostName() & "-" & GetIPAddress()).ToLower
            End If
            colAdapters = objWMIService.InstancesOf("Win32_NetworkAdapterConfiguration")
            If IsNothing(colAdapters) OrElse IsNothing(colAdapters.Count) OrElse colAdapters.Count = 0 Then
                Return (GetHostName() & "-" & GetIPAddress()).ToLower
            End If
            For Each objNIC In colAdapters
                ' The first adapter with a null MacAddress or IPEnabled ends the search with the
                ' fallback, even if a later adapter would qualify.
                If IsNothing(objNIC) OrElse IsNothing(objNIC.MacAddress) OrElse IsNothing(objNIC.IPEnabled) Then
                    Return (GetHostName() & "-" & GetIPAddress()).ToLower
                End If
                ' IPEnabled is compared as text after invariant upper-casing, so a boolean True
                ' ("True") matches.
                If objNIC.IPEnabled.ToString.ToUpper(System.Globalization.CultureInfo.InvariantCulture) = "TRUE".ToUpper(System.Globalization.CultureInfo.InvariantCulture) Then
                    'NIC = Network Interface Card
                    Return objNIC.MacAddress.ToString.Replace(":", "-").ToLower
                End If
            Next
            Return (GetHostName() & "-" & GetIPAddress()).ToLower
        Catch ex As Exception
            ' Any error here, including WMI being unavailable, yields the fallback without
            ' logging.
            Return (GetHostName() & "-" & GetIPAddress()).ToLower
        End Try
    End Function

    ''' <summary>
    ''' Joins four values from the first processor's key with ":". A missing key or value throws on
    ''' use, and "Unknown" is returned without logging.
    ''' </summary>
    Public Shared Function GetCPUInfo() As String
        Try
            Dim tempRegKey As String = "HARDWARE\DESCRIPTION\System\CentralProcessor\0"
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(tempRegKey, False)
            Dim cpuName As String = regKey.GetValue("ProcessorNameString").ToString()
            Dim cpuID As String = regKey.GetValue("Identifier").ToString()
            Dim cpuVendorID As String = regKey.GetValue("VendorIdentifier").ToString()
            Dim cpuSpeed As String = regKey.GetValue("~MHZ").ToString()
            Return cpuName & ":" & cpuID & ":" & cpuVendorID & ":" & cpuSpeed
        Catch ex As Exception
            Return "Unknown"
        End Try
    End Function

    Public Shared Function GetOSVersion() As String
        Try
            Dim os As OperatingSystem
            Dim tempOsName As String
            os = System.Environment.OSVersion
            tempOsName = ""

            ' Platforms other than Win32NT and Win32Windows leave the name as "".
            Select Case os.Platform
                Case PlatformID.Win32NT
                    ' Version 5.1 gives "Windows XP" and 6.x gives "Failed". A 5.x minor outside 0
                    ' to 2 falls through and leaves "".
                    Select Case os.Version.Major
                        Case 3
                            tempOsName = "Windows NT 3.51"
                        Case 4
                            tempOsName = "Windows NT 4.0"
                        Case 5
                            Select Case os.Version.Minor
                                Case 0
                                    tempOsName = "Windows 2000"
                                Case 1
                                    tempOsName = "Windows XP"
                                Case 2
                                    tempOsName = "Windows 2003"
                            End Select
                        Case Else
                            tempOsName = "Failed"
                    End Select
                Case PlatformID.Win32Windows
                    Select Case os.Version.Minor
                        Case 0
                            tempOsName = "Windows 95"
                        Case 10
                            If os.Version.Revision.ToString() = "2222A" Then _
                                tempOsName = "Windows 98 Second Edition" _
                            Else tempOsName = "Windows 98"
                        Case 90
                            tempOsName = "Windows Me"
                    End Select
            End Select

            Return tempOsName
        Catch ex As Exception
            DesignerUtilities.LogUnhandledException(ex)
            Return "Failed"
        End Try
    End Function


    ' Function Name: GetAccessVersion
    ' Return Type:   String
    Public Shared Function GetAccessVersion() As String
        Try
            ' GetValue(Nothing) reads the key's default value. If that value is absent, ToString
            ' throws, and the exception is logged and "Missing" returned.
            Dim key As RegistryKey = Registry.ClassesRoot.OpenSubKey("\Access.Application\CurVer")
            If Not IsNothing(key) Then
                Return key.GetValue(Nothing).ToString
            Else
                Return "Missing"
            End If
        Catch ex As Exception
            DesignerUtilities.LogUnhandledException(ex)
            Return "Missing"
        End Try
    End Function

End Class


End Namespace
