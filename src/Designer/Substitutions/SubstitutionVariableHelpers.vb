' Turns a component attribute group's substitution variables into lookup tables for the designer.
' GetSubstitutionValues keys entries by a TypeNameHashkey built from type and name, and stores
' database details, a file value found on disk, or the raw value. GetSubstitutionFiles keys
' FileInfo objects by variable name, so a repeated name makes Hashtable.Add throw. Both return
' Nothing when the group has no substitution variables.
Namespace Designer.Substitutions
  Friend Module SubstitutionVariableHelpers

    Friend Function GetSubstitutionValues(ByVal grpNode As ComponentDefinitions.ComponentAttributeGroup) As Hashtable

      If grpNode.SubstitutionVariables Is Nothing Then
        Return Nothing
      End If

      Dim subsVariablesList As Hashtable = New Hashtable()

      For Each variable As ComponentDefinitions.Generated.SubstitutionsTypeVariable In grpNode.SubstitutionVariables
        Dim typeNameHash As ComponentDefinitions.TypeNameHashkey = New ComponentDefinitions.TypeNameHashkey(variable.Type, variable.Name)
        ' In VB a Nothing string compares equal to "", so only a variable with both a server and a
        ' database gets a SubstitutionVariableInformation entry. A variable with only one of them
        ' falls through to the file or plain value branches.
        If variable.Server <> "" AndAlso variable.Database <> "" Then 'Also we need to get the table for the variable here
          Dim svItm As SubstitutionVariableInformation = New SubstitutionVariableInformation(variable.Type, variable.Value)
          svItm.ServerName = variable.[Server]
          svItm.DatabaseName = variable.Database
          svItm.TableName = variable.Table
          Dim databaseConnection As BaseClasses.Configuration.DatabaseConnection = DesignerContext.FindDatabaseConnection(variable.[Server], variable.Database)
          ' When no matching connection is found, the entry is still added, just without
          ' Connection and ServerDisplayName.
          If Not IsNothing(databaseConnection) Then
            svItm.Connection = databaseConnection
            svItm.ServerDisplayName = databaseConnection.DatabaseServerDisplayName
          End If
          subsVariablesList.Add(typeNameHash, svItm)
        Else
          ' The type is lower-cased first, so "File" and "FILE" also take this branch.
          If (variable.Type.ToLowerInvariant = "file") Then
            'We need to see if the file exists and calculate the path. The path should be relative
            Dim value As String = ""
            ' Existence is checked on Filevalue first, then on Value resolved against the
            ' application path, but either way the stored value is Value.
            If (IO.File.Exists(variable.Filevalue)) Then
              value = variable.Value
            Else
              Dim designerAppPath As String = SharedUtils.GetApplicationPath("", "")
              Dim actualFilePath As String = BaseClasses.Utils.FileUtils.GetFullPathFromRelativePath(designerAppPath, variable.Value)
              If (IO.File.Exists(actualFilePath)) Then
                value = variable.Value
              End If
            End If
            ' A file variable found by neither check is left out of the table.
            If value <> "" Then
              subsVariablesList.Add(typeNameHash, value)
            End If
          Else
            ' Any other type is stored as its raw string, even when empty.
            Dim [value] As String = variable.Value
            subsVariablesList.Add(typeNameHash, [value])
          End If

        End If
      Next

      Return subsVariablesList

    End Function

    ''' <summary>
    ''' Tries Filevalue as given, then falls back to Value resolved against the designer application
    ''' path. Variables with no Filevalue, or whose file exists in neither place, are skipped.
    ''' </summary>
    Friend Function GetSubstitutionFiles(ByVal grpNode As ComponentDefinitions.ComponentAttributeGroup) As Hashtable

      If grpNode.SubstitutionVariables Is Nothing Then
        Return Nothing
      End If

      Dim subsFilesList As Hashtable = New Hashtable()
      Dim filename As String, varname As String
      Dim designerAppPath As String, actualFilePath As String

      For Each variable As ComponentDefinitions.Generated.SubstitutionsTypeVariable In grpNode.SubstitutionVariables
        varname = variable.Name
        filename = variable.Filevalue

        If Not IsNothing(filename) AndAlso filename <> "" Then
          'We need to see if the file exists and calculate the path. The path should be relative
          Dim f As IO.FileInfo = New IO.FileInfo(filename)
          If f.Exists Then
            subsFilesList.Add(varname, f)
          Else
            designerAppPath = SharedUtils.GetApplicationPath("", "")
            actualFilePath = BaseClasses.Utils.FileUtils.GetFullPathFromRelativePath(designerAppPath, variable.Value)
            If (IO.File.Exists(actualFilePath)) Then
              f = New IO.FileInfo(actualFilePath)
              subsFilesList.Add(varname, f)
            End If
          End If
        End If
      Next

      Return subsFilesList

    End Function

  End Module
End Namespace
