Namespace Designer.X

    ''' <summary>
    ''' A resource file of an application, named Project.culture.resx: ProjectName is the project part and
    ''' Name the culture (language) part, "" for the neutral file.
    ''' </summary>
    Friend Class DesignerItem

        Private ReadOnly m_Path As String
        Private ReadOnly m_Project As String
        Private ReadOnly m_Culture As String

        ''' <summary>With mustExist, a path naming no file is refused.</summary>
        Friend Sub New(ByVal filePath As String, ByVal mustExist As Boolean)
            If mustExist AndAlso Not IO.File.Exists(filePath) Then Throw New IO.FileNotFoundException("The resource file does not exist.", filePath)
            m_Path = filePath
            Dim baseName As String = IO.Path.GetFileNameWithoutExtension(filePath)
            Dim dot As Integer = baseName.IndexOf("."c)
            If dot < 0 Then
                m_Project = baseName
                m_Culture = ""
            Else
                m_Project = baseName.Substring(0, dot)
                m_Culture = baseName.Substring(dot + 1)
            End If
        End Sub

        Friend ReadOnly Property FilePath() As String
            Get
                Return m_Path
            End Get
        End Property

        Friend ReadOnly Property Name() As String
            Get
                Return m_Culture
            End Get
        End Property

        Friend ReadOnly Property ProjectName() As String
            Get
                Return m_Project
            End Get
        End Property

    End Class

End Namespace
