' Stand-in for NDoc.Core (Project, AssemblySlashDoc, IDocumenter, IDocumenterConfig), written from
' the program's callers: a documentation project holds the assemblies with their /doc XML files and
' the documenters that build documentation from them.
Namespace NDoc.Core

    Public Class AssemblySlashDoc
        Private ReadOnly _assemblyFilename As String
        Private ReadOnly _slashDocFilename As String

        Public Sub New(ByVal assemblyFilename As String, ByVal slashDocFilename As String)
            _assemblyFilename = assemblyFilename
            _slashDocFilename = slashDocFilename
        End Sub

        Public ReadOnly Property AssemblyFilename() As String
            Get
                Return _assemblyFilename
            End Get
        End Property

        Public ReadOnly Property SlashDocFilename() As String
            Get
                Return _slashDocFilename
            End Get
        End Property
    End Class

    Public Interface IDocumenterConfig
        ''' <summary>Sets the configuration property of that name from its text form.</summary>
        Sub SetValue(ByVal name As String, ByVal value As String)
    End Interface

    Public Interface IDocumenter
        ReadOnly Property Name() As String
        ReadOnly Property Config() As IDocumenterConfig
        Sub Build(ByVal project As Project)
    End Interface

    Public Class Project
        Private ReadOnly _documenters As New ArrayList()
        Private ReadOnly _assemblySlashDocs As New List(Of AssemblySlashDoc)

        Public ReadOnly Property Documenters() As ArrayList
            Get
                Return _documenters
            End Get
        End Property

        Public ReadOnly Property AssemblySlashDocs() As List(Of AssemblySlashDoc)
            Get
                Return _assemblySlashDocs
            End Get
        End Property

        Public Sub AddAssemblySlashDoc(ByVal assemblySlashDoc As AssemblySlashDoc)
            _assemblySlashDocs.Add(assemblySlashDoc)
        End Sub

        ''' <summary>The documenter of that name, or Nothing.</summary>
        Public Function GetDocumenter(ByVal name As String) As IDocumenter
            For Each documenter As IDocumenter In _documenters
                If String.Equals(documenter.Name, name, StringComparison.OrdinalIgnoreCase) Then Return documenter
            Next
            Return Nothing
        End Function
    End Class

End Namespace
