Imports System.Xml

Namespace Designer

    ''' <summary>
    ''' The templates a page style uses for its standard panels and menu, read from the style's
    ''' ThemeSettings.xml (elements AddRecord, EditRecord, ShowRecord, EditTable, ShowTable, Menu,
    ''' each holding a path relative to the style's folder). A style without an entry gives Nothing.
    ''' </summary>
    Friend Class ThemeSettings

        Friend Const SettingsFileName As String = "ThemeSettings.xml"

        Private Shared s_Current As New ThemeSettings
        Private ReadOnly m_Themes As New Hashtable(StringComparer.OrdinalIgnoreCase)

        Friend Shared ReadOnly Property Current() As ThemeSettings
            Get
                Return s_Current
            End Get
        End Property

        ''' <summary>Starts afresh with the settings of theme read again.</summary>
        Friend Shared Sub ReInitialize(ByVal theme As String)
            s_Current = New ThemeSettings
            s_Current.GetSettings(theme)
        End Sub

        Private Function GetSettings(ByVal theme As String) As Hashtable
            Dim key As String = If(theme, "")
            Dim settings As Hashtable = CType(m_Themes(key), Hashtable)
            If settings Is Nothing Then
                settings = New Hashtable(StringComparer.OrdinalIgnoreCase)
                Dim file As String = SharedUtils.GetDesignThemesPath(key, SettingsFileName)
                If IO.File.Exists(file) Then
                    Dim doc As New XmlDocument
                    doc.Load(file)
                    For Each node As XmlNode In doc.DocumentElement.ChildNodes
                        If TypeOf node Is XmlElement Then settings(node.LocalName) = node.InnerText.Trim()
                    Next
                End If
                m_Themes(key) = settings
            End If
            Return settings
        End Function

        Friend Function AddRecord(ByVal theme As String) As String
            Return CStr(GetSettings(theme)("AddRecord"))
        End Function

        Friend Function EditRecord(ByVal theme As String) As String
            Return CStr(GetSettings(theme)("EditRecord"))
        End Function

        Friend Function ShowRecord(ByVal theme As String) As String
            Return CStr(GetSettings(theme)("ShowRecord"))
        End Function

        Friend Function EditTable(ByVal theme As String) As String
            Return CStr(GetSettings(theme)("EditTable"))
        End Function

        Friend Function ShowTable(ByVal theme As String) As String
            Return CStr(GetSettings(theme)("ShowTable"))
        End Function

        Friend Function Menu(ByVal theme As String) As String
            Return CStr(GetSettings(theme)("Menu"))
        End Function

    End Class

End Namespace
