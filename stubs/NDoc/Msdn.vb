' Stand-in for NDoc.Documenter.Msdn (MsdnDocumenter, MsdnDocumenterConfig, OutputType, SdkDocVersion),
' written from the program's callers: builds web documentation (Index.html and one page a type)
' from each project assembly and its /doc XML file, honouring the visibility and namespace options.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports NDoc.Core

Namespace NDoc.Documenter.Msdn

    Public Enum OutputType
        Web
    End Enum

    Public Enum SdkDocVersion
        SdkVersion_Both
    End Enum

    Public Class MsdnDocumenterConfig
        Implements IDocumenterConfig

        Public Property OutputDirectory As String = "." & Path.DirectorySeparatorChar & "doc" & Path.DirectorySeparatorChar
        Public Property Title As String = "An NDoc Documented Class Library"
        ''' <summary>
        ''' OutputTarget and LinkToSdkDocVersion are kept but never read by Build, which always
        ''' writes plain web pages. NDoc's MSDN documenter uses the first to choose between compiled
        ''' HTML Help, web pages or both, and the second to link framework types to the SDK
        ''' documentation.
        ''' </summary>
        Public Property OutputTarget As OutputType = OutputType.Web
        Public Property LinkToSdkDocVersion As SdkDocVersion = SdkDocVersion.SdkVersion_Both
        Public Property DocumentPrivates As Boolean
        Public Property DocumentInternals As Boolean
        Public Property DocumentProtected As Boolean = True
        Public Property SkipNamespacesWithoutSummaries As Boolean = True
        Public Property IncludeHierarchy As Boolean
        Public Property UseNamespaceDocSummaries As Boolean

        Public Sub SetValue(ByVal name As String, ByVal value As String) Implements IDocumenterConfig.SetValue
            Dim prop As PropertyInfo = [GetType]().GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If prop Is Nothing Then Throw New ArgumentException("Unknown documenter setting: " & name, "name")
            Dim converted As Object
            If prop.PropertyType.IsEnum Then
                converted = [Enum].Parse(prop.PropertyType, value, True)
            Else
                converted = Convert.ChangeType(value, prop.PropertyType, Globalization.CultureInfo.InvariantCulture)
            End If
            prop.SetValue(Me, converted, Nothing)
        End Sub
    End Class

    Public Class MsdnDocumenter
        Implements IDocumenter

        Private ReadOnly _config As New MsdnDocumenterConfig()

        Public ReadOnly Property Name() As String Implements IDocumenter.Name
            Get
                Return "MSDN"
            End Get
        End Property

        Public ReadOnly Property Config() As IDocumenterConfig Implements IDocumenter.Config
            Get
                Return _config
            End Get
        End Property

        ''' <summary>Writes Index.html and a page a documented type into the output directory.</summary>
        Public Overridable Sub Build(ByVal project As Project) Implements IDocumenter.Build
            ' Only summaries reach the pages: an index with namespace sections and one page per
            ' type listing its declared members. There are no remarks, parameters, examples or
            ' member pages, unlike NDoc's MSDN output, which renders the whole /doc comments
            ' through its stylesheets.
            Dim outDir As String = Path.GetFullPath(_config.OutputDirectory)
            Directory.CreateDirectory(outDir)
            Dim index As New StringBuilder()
            index.Append("<html><head><title>").Append(Encode(_config.Title)).Append("</title></head><body><h1>").Append(Encode(_config.Title)).Append("</h1>")
            For Each slashDoc As AssemblySlashDoc In project.AssemblySlashDocs
                Dim docs As Dictionary(Of String, String) = ReadSummaries(slashDoc.SlashDocFilename)
                ' Namespaces are grouped per assembly. A namespace spread over two assemblies gets
                ' two headings on the index, and a later type with the same full name overwrites
                ' the earlier page. NDoc merges each namespace's types from all project assemblies
                ' into one section.
                Dim byNamespace As New SortedDictionary(Of String, List(Of Type))(StringComparer.Ordinal)
                For Each t As Type In LoadTypes(slashDoc.AssemblyFilename)
                    If Not IsDocumented(t) Then Continue For
                    ' A NamespaceDoc class only carries its namespace's summary.
                    If _config.UseNamespaceDocSummaries AndAlso t.Name = "NamespaceDoc" Then Continue For
                    Dim ns As String = If(t.Namespace, "")
                    If Not byNamespace.ContainsKey(ns) Then byNamespace(ns) = New List(Of Type)
                    byNamespace(ns).Add(t)
                Next
                For Each ns As String In byNamespace.Keys
                    Dim nsSummary As String = Nothing
                    docs.TryGetValue("N:" & ns, nsSummary)
                    If String.IsNullOrEmpty(nsSummary) AndAlso _config.UseNamespaceDocSummaries Then docs.TryGetValue("T:" & If(ns = "", "", ns & ".") & "NamespaceDoc", nsSummary)
                    If _config.SkipNamespacesWithoutSummaries AndAlso String.IsNullOrEmpty(nsSummary) Then Continue For
                    index.Append("<h2>").Append(Encode(ns)).Append("</h2>")
                    If _config.UseNamespaceDocSummaries AndAlso Not String.IsNullOrEmpty(nsSummary) Then index.Append("<p>").Append(Encode(nsSummary)).Append("</p>")
                    index.Append("<ul>")
                    byNamespace(ns).Sort(Function(a, b) String.CompareOrdinal(a.FullName, b.FullName))
                    For Each t As Type In byNamespace(ns)
                        Dim page As String = PageName(t)
                        index.Append("<li><a href=""").Append(page).Append(""">").Append(Encode(t.Name)).Append("</a> ").Append(Encode(Summary(docs, "T:" & t.FullName))).Append("</li>")
                        File.WriteAllText(Path.Combine(outDir, page), TypePage(t, docs), Encoding.UTF8)
                    Next
                    index.Append("</ul>")
                Next
            Next
            index.Append("</body></html>")
            File.WriteAllText(Path.Combine(outDir, "Index.html"), index.ToString(), Encoding.UTF8)
        End Sub

        Private Function TypePage(ByVal t As Type, ByVal docs As Dictionary(Of String, String)) As String
            Dim sb As New StringBuilder()
            sb.Append("<html><head><title>").Append(Encode(t.FullName)).Append("</title></head><body><h1>").Append(Encode(t.FullName)).Append("</h1><p>").Append(Encode(Summary(docs, "T:" & t.FullName))).Append("</p>")
            ' IncludeHierarchy here only adds each type's base-class chain to its own page. NDoc
            ' instead adds a type hierarchy page to each namespace.
            If _config.IncludeHierarchy AndAlso t.BaseType IsNot Nothing Then
                sb.Append("<p>Inherits: ")
                Dim baseType As Type = t.BaseType
                While baseType IsNot Nothing
                    sb.Append(Encode(baseType.FullName)).Append(If(baseType.BaseType Is Nothing, "", " &larr; "))
                    baseType = baseType.BaseType
                End While
                sb.Append("</p>")
            End If
            sb.Append("<ul>")
            Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.DeclaredOnly
            Dim members As New List(Of MemberInfo)
            For Each m As MemberInfo In t.GetMembers(flags)
                If IsDocumented(m) Then members.Add(m)
            Next
            members.Sort(Function(a, b) String.CompareOrdinal(a.Name, b.Name))
            For Each m As MemberInfo In members
                sb.Append("<li><b>").Append(Encode(m.Name)).Append("</b> (").Append(m.MemberType.ToString()).Append(") ").Append(Encode(Summary(docs, MemberId(m)))).Append("</li>")
            Next
            sb.Append("</ul></body></html>")
            Return sb.ToString()
        End Function

        Private Function IsDocumented(ByVal t As Type) As Boolean
            If t.IsNested Then
                If t.IsNestedPublic Then Return IsDocumented(t.DeclaringType)
                If t.IsNestedFamily OrElse t.IsNestedFamORAssem Then Return _config.DocumentProtected AndAlso IsDocumented(t.DeclaringType)
                If t.IsNestedAssembly OrElse t.IsNestedFamANDAssem Then Return _config.DocumentInternals AndAlso IsDocumented(t.DeclaringType)
                Return _config.DocumentPrivates AndAlso IsDocumented(t.DeclaringType)
            End If
            Return t.IsPublic OrElse _config.DocumentInternals
        End Function

        Private Function IsDocumented(ByVal m As MemberInfo) As Boolean
            Dim method As MethodBase = Nothing
            Select Case m.MemberType
                Case MemberTypes.Method, MemberTypes.Constructor
                    method = CType(m, MethodBase)
                    If method.IsSpecialName AndAlso m.MemberType = MemberTypes.Method Then Return False
                Case MemberTypes.Property
                    Dim accessors As MethodInfo() = CType(m, PropertyInfo).GetAccessors(True)
                    If accessors.Length = 0 Then Return False
                    method = accessors(0)
                Case MemberTypes.Event
                    method = CType(m, EventInfo).GetAddMethod(True)
                Case MemberTypes.Field
                    Dim field As FieldInfo = CType(m, FieldInfo)
                    If field.IsSpecialName Then Return False
                    Return Visible(field.IsPublic, field.IsFamily OrElse field.IsFamilyOrAssembly, field.IsAssembly OrElse field.IsFamilyAndAssembly)
                Case Else
                    Return False
            End Select
            If method Is Nothing Then Return False
            Return Visible(method.IsPublic, method.IsFamily OrElse method.IsFamilyOrAssembly, method.IsAssembly OrElse method.IsFamilyAndAssembly)
        End Function

        Private Function Visible(ByVal isPublic As Boolean, ByVal isProtected As Boolean, ByVal isInternal As Boolean) As Boolean
            If isPublic Then Return True
            If isProtected Then Return _config.DocumentProtected
            If isInternal Then Return _config.DocumentInternals
            Return _config.DocumentPrivates
        End Function

        Private Shared Function LoadTypes(ByVal assemblyFile As String) As Type()
            Dim asm As Assembly = Assembly.LoadFrom(assemblyFile)
            Try
                Return asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                Return Array.FindAll(ex.Types, Function(t) t IsNot Nothing)
            End Try
        End Function

        ' The /doc file's member summaries by id (T:, M:, P:, F:, E:, N:).
        Private Shared Function ReadSummaries(ByVal xmlFile As String) As Dictionary(Of String, String)
            Dim result As New Dictionary(Of String, String)(StringComparer.Ordinal)
            If String.IsNullOrEmpty(xmlFile) Then Return result
            Dim doc As New XmlDocument()
            ' Loaded without asking File.Exists first: under Mono's MONO_IOMAP, File.Exists misses a
            ' file in "bin" when the folder is there as both bin and Bin, which opening still finds.
            Try
                doc.Load(xmlFile)
            Catch ex As IOException
                Return result
            End Try
            For Each member As XmlElement In doc.SelectNodes("/doc/members/member")
                Dim summary As XmlNode = member.SelectSingleNode("summary")
                If summary IsNot Nothing Then result(member.GetAttribute("name")) = summary.InnerText.Trim()
            Next
            Return result
        End Function

        Private Shared Function Summary(ByVal docs As Dictionary(Of String, String), ByVal id As String) As String
            Dim text As String = Nothing
            If docs.TryGetValue(id, text) Then Return text
            Return ""
        End Function

        Private Shared Function MemberId(ByVal m As MemberInfo) As String
            Dim owner As String = m.DeclaringType.FullName.Replace("+"c, "."c)
            Select Case m.MemberType
                Case MemberTypes.Property
                    Return "P:" & owner & "." & m.Name
                Case MemberTypes.Field
                    Return "F:" & owner & "." & m.Name
                Case MemberTypes.Event
                    Return "E:" & owner & "." & m.Name
                Case Else
                    Dim method As MethodBase = CType(m, MethodBase)
                    Dim name As String = If(m.MemberType = MemberTypes.Constructor, "#ctor", m.Name)
                    Dim params As ParameterInfo() = method.GetParameters()
                    If params.Length = 0 Then Return "M:" & owner & "." & name
                    Dim types As New List(Of String)
                    For Each p As ParameterInfo In params
                        types.Add(If(p.ParameterType.FullName, p.ParameterType.Name).Replace("+"c, "."c).Replace("&"c, "@"c))
                    Next
                    Return "M:" & owner & "." & name & "(" & String.Join(",", types.ToArray()) & ")"
            End Select
        End Function

        Private Shared Function PageName(ByVal t As Type) As String
            Return t.FullName.Replace("+"c, "."c).Replace("`"c, "-"c) & ".html"
        End Function

        Private Shared Function Encode(ByVal text As String) As String
            Return System.Net.WebUtility.HtmlEncode(If(text, ""))
        End Function
    End Class

End Namespace
