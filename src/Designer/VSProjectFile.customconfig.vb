Imports System.IO
Imports System.Xml

Namespace Designer

    Partial Friend Class VsProjectFile

        ''' <summary>
        ''' Makes the project item of the given name ready to be written anew: the item the project
        ''' lists under that name is taken out, so Customize adds it with its new settings.
        ''' </summary>
        Friend Sub Create(ByVal itemName As String)
            Dim item As XmlNode = ProjectNode.SelectSingleNode("//*[@Name=" + XPathLiteral(itemName) + "]")
            If Not item Is Nothing AndAlso Not item.ParentNode Is Nothing Then
                item.ParentNode.RemoveChild(item)
                IsModified = True
            End If
        End Sub

        ''' <summary>
        ''' Lists the customization's assembly in the project: a reference of the given name to the
        ''' assembly, with the hint path given (relative to the project, e.g. "bin\Tools.dll").
        ''' Returns whether the project lists it afterwards.
        ''' </summary>
        Friend Function Customize(ByVal name As String, ByVal assemblyName As String, ByVal hintPath As String, ByVal saveNow As Boolean) As Boolean
            Try
                AddReference(name, assemblyName, hintPath, saveNow)
            Catch ex As Exception
                Return False
            End Try
            Return HasNamedItem(name)
        End Function

        ''' <summary>
        ''' Writes the project file with the items the customization changed (see Save for the
        ''' two flags). Returns False when the file cannot be written.
        ''' </summary>
        Friend Function WriteCodehooks(ByVal onlyIfModified As Boolean, ByVal forceSave As Boolean) As Boolean
            Try
                Save(onlyIfModified, forceSave)
            Catch ex As IOException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            End Try
            Return True
        End Function

    End Class

End Namespace
