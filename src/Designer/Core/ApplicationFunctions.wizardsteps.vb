Imports System.IO

Namespace Designer

    Partial Friend Class ApplicationFunctions

        ''' <summary>
        ''' Adds to controlNames each third-party control (a code customization of the designer,
        ''' named by its file) whose style for the theme, in the direction isRightToLeft names, is
        ''' in the application's style sheet. It is read before a new theme's files replace that
        ''' sheet.
        ''' </summary>
        Friend Shared Sub RememberThirdPartyControls(ByVal controlNames As ArrayList, ByVal theme As String, ByVal isRightToLeft As Boolean)
            Dim styleSheet As String = CommonUtils.GetApplicationPath("Styles", "Style.css")
            If Not File.Exists(styleSheet) Then Return
            Dim sheet As String = File.ReadAllText(styleSheet)
            For Each customization As String In ThirdPartyCustomizationFiles()
                Dim name As String = Path.GetFileNameWithoutExtension(customization)
                If controlNames.Contains(name) Then Continue For
                For Each content As String In ThirdPartyStyles(customization, theme, isRightToLeft)
                    If sheet.Contains(content) Then
                        controlNames.Add(name)
                        Exit For
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Appends to the application's style sheet the style of each named third-party control
        ''' for the theme, in the direction isRightToLeft names, that the sheet does not hold yet.
        ''' </summary>
        Friend Shared Sub AddNewThirdPartyStyles(ByVal controlNames As ArrayList, ByVal theme As String, ByVal isRightToLeft As Boolean)
            If controlNames Is Nothing OrElse controlNames.Count = 0 Then Return
            Dim styleSheet As String = CommonUtils.GetApplicationPath("Styles", "Style.css")
            Dim sheet As String = ""
            If File.Exists(styleSheet) Then sheet = File.ReadAllText(styleSheet)
            Dim added As String = ""
            For Each customization As String In ThirdPartyCustomizationFiles()
                If Not controlNames.Contains(Path.GetFileNameWithoutExtension(customization)) Then Continue For
                For Each content As String In ThirdPartyStyles(customization, theme, isRightToLeft)
                    If Not sheet.Contains(content) AndAlso Not added.Contains(content) Then added &= vbCrLf & content
                Next
            Next
            If added <> "" Then File.AppendAllText(styleSheet, added & vbCrLf)
        End Sub

        ''' <summary>The code customization files of the designer (its Code Customizations folder).</summary>
        Private Shared Function ThirdPartyCustomizationFiles() As String()
            Dim folder As String = DesignerUtilities.GetCodeCustomizationsPath("", "")
            If Not Directory.Exists(folder) Then Return New String() {}
            Return Directory.GetFiles(folder, "*.xml", SearchOption.AllDirectories)
        End Function

        ''' <summary>
        ''' The non-blank style texts the customization file gives for the theme (its Styles
        ''' entry of that name), in the one direction; a file that is not XML gives none.
        ''' </summary>
        Private Shared Function ThirdPartyStyles(ByVal customization As String, ByVal theme As String, ByVal isRightToLeft As Boolean) As ArrayList
            Dim result As New ArrayList()
            Dim pairs As ArrayList
            Try
                pairs = CodeCustomization.LoadStylePairs(customization, CodeCustomization.StylesNode, theme)
            Catch ex As System.Xml.XmlException
                Return result
            End Try
            For Each pair As StylePair In pairs
                Dim content As String = If(isRightToLeft, pair.GetRightToLeftContent(), pair.GetLeftToRightContent())
                If content IsNot Nothing AndAlso content.Trim() <> "" Then result.Add(content.Trim())
            Next
            Return result
        End Function

    End Class

End Namespace
