Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace Designer
    ''' <summary>
    ''' One language of the application's messages: a culture and, for a translation shipped with
    ''' the designer, its resource file ProjectTemplates\Resources\ProjectTemplate.&lt;culture&gt;.resx
    ''' with the translator's name, company and the culture the translator wrote for.
    ''' </summary>
    Public Class ResourceObj
        Private _culture As CultureInfo
        Private _fileName As String
        Private _author As String = ""
        Private _company As String = ""
        Private _authorCulture As String = ""

        ''' <summary>With readFile the culture's resource file is read for the translator data.</summary>
        Public Sub New(ByVal cultureName As String, ByVal readFile As Boolean)
            _culture = New CultureInfo(cultureName)
            _fileName = ResxManager.GetResourceFilePath(cultureName)
            If readFile Then ReadTranslatorData()
        End Sub

        Public ReadOnly Property Culture() As CultureInfo
            Get
                Return _culture
            End Get
        End Property

        ''' <summary>The culture name the resource library is keyed by, e.g. "fr-CA".</summary>
        Public ReadOnly Property ExtendedName() As String
            Get
                Return _culture.Name
            End Get
        End Property

        Public Function GetAuthor() As String
            Return _author
        End Function

        Public Function GetCompany() As String
            Return _company
        End Function

        Public Function GetAuthorCulture() As String
            Return _authorCulture
        End Function

        Public Overrides Function ToString() As String
            Return _culture.DisplayName
        End Function

        ' The translator data are the resx entries Author, Company and AuthorCulture.
        Private Sub ReadTranslatorData()
            If Not File.Exists(_fileName) Then Return
            Dim doc As New XmlDocument()
            doc.Load(_fileName)
            _author = ReadValue(doc, "Author")
            _company = ReadValue(doc, "Company")
            _authorCulture = ReadValue(doc, "AuthorCulture")
        End Sub

        Private Shared Function ReadValue(ByVal doc As XmlDocument, ByVal name As String) As String
            Dim node As XmlNode = doc.SelectSingleNode("/root/data[@name='" & name & "']/value")
            If node Is Nothing Then Return ""
            Return node.InnerText
        End Function
    End Class
End Namespace
