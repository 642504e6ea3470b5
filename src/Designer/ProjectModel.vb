Imports System.IO
Imports System.Text.RegularExpressions

Namespace Designer

    ''' <summary>
    ''' The assembly attributes of an application (its AssemblyInfo.vb or AssemblyInfo.cs):
    ''' product, copyright, company and version, read from the file and written back by SaveChanges.
    ''' </summary>
    Friend Class ProjectModel

        Private ReadOnly m_Path As String
        Private m_Text As String = ""

        ''' <summary>The AssemblyInfo file of the open application.</summary>
        Friend Sub New()
            ' Looks for AssemblyInfo.vb first, then AssemblyInfo.cs, in the application folder;
            ' when neither exists the path is Nothing and the text stays empty.
            Me.New(FindAssemblyInfo())
        End Sub

        Friend Sub New(ByVal assemblyInfoPath As String)
            m_Path = assemblyInfoPath
            ' The whole file is held in m_Text, and the setters change only this copy until
            ' SaveChanges writes it. A missing file leaves the text empty, so every getter returns
            ' "".
            If m_Path IsNot Nothing AndAlso File.Exists(m_Path) Then m_Text = File.ReadAllText(m_Path)
        End Sub

        Private Shared Function FindAssemblyInfo() As String
            For Each name As String In New String() {"AssemblyInfo.vb", "AssemblyInfo.cs"}
                Dim candidate As String = SharedUtils.GetApplicationPath("", name)
                If File.Exists(candidate) Then Return candidate
            Next
            Return Nothing
        End Function

        ''' <summary>The pattern of one attribute: &lt;Assembly: AssemblyX("v")&gt; or [assembly: AssemblyX("v")].</summary>
        Private Shared Function AttributePattern(ByVal attributeName As String) As Regex
            Return New Regex("(?<head>[<\[]\s*assembly\s*:\s*" & attributeName & "(Attribute)?\s*\(\s*"")(?<value>[^""]*)(?<tail>"")", RegexOptions.IgnoreCase)
        End Function

        Private Function GetValue(ByVal attributeName As String) As String
            Dim m As Match = AttributePattern(attributeName).Match(m_Text)
            ' Only the first matching attribute is read.
            If m.Success Then Return m.Groups("value").Value
            Return ""
        End Function

        Private Sub SetValue(ByVal attributeName As String, ByVal value As String)
            ' A quote in the value is escaped in the style of the file's language: a"b becomes
            ' a\"b in a .cs file and a""b otherwise.
            Dim escaped As String = If(m_Path.EndsWith(".cs", StringComparison.OrdinalIgnoreCase), value.Replace("""", "\"""), value.Replace("""", """"""))
            ' The match evaluator inserts the escaped value literally, so a $ in it is not read as
            ' a group reference. The count of 1 changes only the first occurrence, and an
            ' attribute that is absent is not added.
            m_Text = AttributePattern(attributeName).Replace(m_Text, Function(m As Match) m.Groups("head").Value & escaped & m.Groups("tail").Value, 1)
        End Sub

        Friend Property Product() As String
            Get
                Return GetValue("AssemblyProduct")
            End Get
            Set(ByVal value As String)
                SetValue("AssemblyProduct", value)
            End Set
        End Property

        Friend Property Copyright() As String
            Get
                Return GetValue("AssemblyCopyright")
            End Get
            Set(ByVal value As String)
                SetValue("AssemblyCopyright", value)
            End Set
        End Property

        Friend Property Company() As String
            Get
                Return GetValue("AssemblyCompany")
            End Get
            Set(ByVal value As String)
                SetValue("AssemblyCompany", value)
            End Set
        End Property

        Friend Property AssemblyVersion() As String
            Get
                Return GetValue("AssemblyVersion")
            End Get
            Set(ByVal value As String)
                SetValue("AssemblyVersion", value)
            End Set
        End Property

        Friend Property Description() As String
            Get
                Return GetValue("AssemblyDescription")
            End Get
            Set(ByVal value As String)
                SetValue("AssemblyDescription", value)
            End Set
        End Property

        Friend Property Trademark() As String
            Get
                Return GetValue("AssemblyTrademark")
            End Get
            Set(ByVal value As String)
                SetValue("AssemblyTrademark", value)
            End Set
        End Property

        Friend Sub SaveChanges()
            ' Writes back the whole held text, so all setter changes since loading are saved
            ' together.
            File.WriteAllText(m_Path, m_Text)
        End Sub

    End Class

End Namespace
