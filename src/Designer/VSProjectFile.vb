Imports System.IO
Imports System.Xml
Imports System.Management

Namespace Designer

    Partial Friend Class VsProjectFile

#Region "VS.NET project file constants"

        ' -------------------- constants corresponding to the project file

        ' Attribute corresponding to item's "content type"
        Friend Const BuildActionPrefix As String = "BuildAction = "

        ' Value corresponding to "BuildAction" attribute with value Content
        Friend Const ContentBuildAction As String = """Content"""

        ' Value corresponding to "BuildAction" attribute with value Compile
        Friend Const CompileBuildAction As String = """Compile"""

        ' Value corresponding to "BuildAction" attribute with value EmbeddedResource
        Friend Const EmbeddedResourceBuildAction As String = """EmbeddedResource"""

        ' Value corresponding to "BuildAction" attribute with value None
        Friend Const NoneBuildAction As String = """None"""

        ' Attribute corresponding to item's "sub type"
        Friend Const SubTypePrefix As String = "SubType = "

        ' Values corresponding to "SubType" attribute
        Friend Const AspxCodeBehindSubType As String = """ASPXCodeBehind"""
        Friend Const CodeSubType As String = """Code"""

        ' Attribute corresponding to item's "full path"
        Friend Const RelPathAttribute As String = "RelPath"
        ''' <summary>
        ''' The "...Prefix" constants carry the "Name = " text form, and the BuildAction and SubType
        ''' values include their own double quotes.
        ''' </summary>
        Friend Const RelPathPrefix As String = "RelPath = "

        ' Attribute corresponding to item's "hierarchy path" for dependents
        Friend Const DependentUponPrefix As String = "DependentUpon = "

        ' Product and schema versions of the VS 2002 and VS 2003 project file formats
        Friend Const ProductVersionAttribute As String = "ProductVersion"
        Friend Const SchemaVersionAttribute As String = "SchemaVersion"
        Friend Const Vs2002ProductVersionFull As String = "7.0.9466"
        ''' <summary>
        ''' Detection compares only these short prefixes. "7.10.3077" starts with "7.1", not "7.0",
        ''' so a 2003 file never matches the 2002 prefix.
        ''' </summary>
        Friend Const Vs2002ProductVersion As String = "7.0"
        Friend Const Vs2002SchemaVersion As String = "1.0"
        Friend Const Vs2003ProductVersionFull As String = "7.10.3077"
        Friend Const Vs2003ProductVersion As String = "7.10"
        Friend Const Vs2003SchemaVersion As String = "2.0"

#End Region

#Region "Member variable declarations"

        ' Folder of the project
        Friend ProjectDirectory As String

        '  Contents of the Project File.
        Friend ProjectElement As XmlNode
        Friend ProjectNode As XmlNode
        Friend FileItemsNode As XmlNode
        Friend OptionsNode As XmlNode
        Friend ProjectDocument As XmlDocument
        Friend ProjectPath As String
        Friend IsModified As Boolean

        ' Format of the project file
        Friend FileFormat As ApplicationProjectBuilder.ProjectFileFormatValue
        ' Language of the project
        Friend Language As CodeLanguage

#End Region

#Region "Properties"

        Friend Property ProjectXmlDocument() As XmlDocument
            Get
                Return ProjectDocument
            End Get
            Set(ByVal value As XmlDocument)
                ProjectDocument = value
            End Set
        End Property

        Friend Property ProjectFilePath() As String
            Get
                Return ProjectPath
            End Get
            Set(ByVal value As String)
                ProjectPath = value
            End Set
        End Property

        Friend Property Modified() As Boolean
            Get
                Return IsModified
            End Get
            Set(ByVal value As Boolean)
                IsModified = value
            End Set
        End Property

        Friend Property ProjectFileFormat() As ApplicationProjectBuilder.ProjectFileFormatValue
            Get
                Return FileFormat
            End Get
            Set(ByVal value As ApplicationProjectBuilder.ProjectFileFormatValue)
                ' Setting goes through ChangeFileFormat rather than assigning FileFormat directly.
                ' The getter reads FileFormat.
                ChangeFileFormat(value)
            End Set
        End Property

        Friend ReadOnly Property ProjectLanguage() As CodeLanguage
            Get
                Return Language
            End Get
        End Property

#End Region

#Region "Public methods for getting and manipulating the file"

        ' Determine whether the file has an item that matches the specified filename
        Friend Function HasNamedItem(ByVal as_Name As String) As Boolean

            ' turn name into an xpath, quoting single quote chars as needed
            Dim xpath As String = "//*[@Name=" + XPathLiteral(as_Name) + "]"

            ' find the item
            Dim item As XmlNode = ProjectNode.SelectSingleNode(xpath)
            ' The "//" XPath searches from the document root, not only below ProjectNode, and the
            ' first element with a matching Name attribute wins.
            If item Is Nothing Then Return False
            Return True

        End Function

        ' Gets the xml of an item from the Project File
        Friend Function GetNamedItemXml(ByVal as_Name As String) As String

            ' turn name into an xpath, quoting single quote chars as needed
            Dim xpath As String = "//*[@Name=" + XPathLiteral(as_Name) + "]"

            ' find the item; if found, get its xml
            Dim item As XmlNode = ProjectNode.SelectSingleNode(xpath)
            If Not IsNothing(item) Then
                Return item.OuterXml
            End If

            ' If the item is not found, return Nothing
            Return Nothing

        End Function

        ' Returns the leaf of a dot-based filename - doesn't worry about backslash paths
        Private Function getBaseName(ByVal as_dotFilename As String) As String
            ' Everything after the first dot: "a.b.c" gives "b.c". A name without a dot comes back
            ' whole, because IndexOf returns -1.
            Return as_dotFilename.Substring(as_dotFilename.IndexOf(".") + 1)
        End Function

        ' Returns the root of a dot-based filename - doesn't worry about backslash paths
        Private Function getRootName(ByVal as_dotFilename As String) As String
            ' Everything before the first dot: "a.b.c" gives "a". A name without a dot makes
            ' Substring throw ArgumentOutOfRangeException.
            Return as_dotFilename.Substring(0, as_dotFilename.IndexOf("."))
        End Function

        ' Determine whether the Project File has an item for a filename path
        Friend Function HasFileItem(ByVal as_Filename As String) As Boolean

            Dim as_tmpRelPath As String
            Dim item As XmlNode

            ' find the item
            as_tmpRelPath = as_Filename.Replace(ProjectDirectory + "\", "")
            ' The XPath starts with "//", so it searches the whole document and not only the
            ' children of FileItemsNode. Replace removes every case-sensitive occurrence of the
            ' folder prefix, so "C:\Web\Default.aspx" with ProjectDirectory "C:\Web" becomes
            ' "Default.aspx".
            item = FileItemsNode.SelectSingleNode("//*[@RelPath=" + XPathLiteral(as_tmpRelPath) + "]")
            If item Is Nothing Then Return False
            Return True

        End Function

#End Region
#Region "Visual Studio Project File restore"

        ' Returns the RelPath values of the project file items.
        Friend Function GetFileRelPaths() As ArrayList
            Dim List As New ArrayList
            Dim li_Item As XmlNode
            Dim relpath As String

            ' collect array of project file literals
            For Each li_Item In FileItemsNode.ChildNodes
                ' Every child node of FileItemsNode must carry a RelPath attribute. A child
                ' without one, or a comment or whitespace node, throws NullReferenceException.
                relpath = li_Item.Attributes("RelPath").InnerText
                List.Add(relpath)
            Next

            Return List
        End Function

        ' Add missing project file items kept in the project file
        Friend Sub EnsureFilesExist()
            Dim as_ItemName As String
            Dim List As ArrayList = GetFileRelPaths()
            Dim Path As String

            For Each as_ItemName In List
                ' Items under "Web References" are never checked. Every other item whose file is
                ' absent from ProjectDirectory is passed to AddFile.
                If Not as_ItemName.StartsWith("Web References") Then
                    ' Check for existence of file in project folder.
                    Path = System.IO.Path.Combine(ProjectDirectory, as_ItemName)
                    If Not System.IO.File.Exists(Path) Then
                        AddFile(Path, False)
                    End If
                End If
            Next
        End Sub

        ' Determines the project file format from the versions of the project element
        Private Sub InitProjectFileFormat()

            ' Find out what version the project element reports itself to be
            If ProjectElement.Attributes(ProductVersionAttribute).Value.StartsWith(Vs2002ProductVersion) _
               AndAlso ProjectElement.Attributes(SchemaVersionAttribute).Value = Vs2002SchemaVersion Then
                ' Both the product version prefix and the schema version must match. A missing
                ' attribute makes Attributes(...) return Nothing and throws
                ' NullReferenceException.
                FileFormat = ApplicationProjectBuilder.ProjectFileFormatValue.VS2002
            ElseIf ProjectElement.Attributes(ProductVersionAttribute).Value.StartsWith(Vs2003ProductVersion) _
               AndAlso ProjectElement.Attributes(SchemaVersionAttribute).Value = Vs2003SchemaVersion Then
                FileFormat = ApplicationProjectBuilder.ProjectFileFormatValue.VS2003
            Else
                ' Any other pair of ProductVersion and SchemaVersion throws, including a mixed
                ' pair such as 7.0 with schema 2.0.
                Throw (New Exception("VSProjectFile.InitProjectFileFormat: Invalid parameter combination:" + _
                    "ProductVersion=" + ProjectElement.Attributes(ProductVersionAttribute).Value + _
                     " and SchemaVersion=" + ProjectElement.Attributes(SchemaVersionAttribute).Value))
            End If
        End Sub

#End Region

        Private Function RemoveEscapeChars(ByVal src As String) As String
            Dim s As New System.Text.StringBuilder(src)

            ' Replacing "&apos;" before "&amp;" decodes exactly one level. "&amp;apos;" becomes
            ' "&apos;", not "'".
            s.Replace("&apos;", "'") ' apostrophe
            s.Replace("&amp;", "&") ' ampersand

            Return s.ToString

        End Function

        ' Builds an XPath string literal for any text, using concat() when it holds both quote kinds
        Private Function XPathLiteral(ByVal value As String) As String
            If value.IndexOf("'") < 0 Then Return "'" + value + "'"
            If value.IndexOf("""") < 0 Then Return """" + value + """"
            Return "concat('" + value.Replace("'", "',""'"",'") + "')"
        End Function

    End Class

End Namespace
