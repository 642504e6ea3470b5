' Builds a flat DataTable listing the HTML pages under the application directory and the
' components bound to them. BuildComponentTable creates the columns, then hands each top-level
' folder and file to the Add2PresentDataCM overloads, which Visual Basic treats as one name
' resolved by parameter list. Folders recurse into their contents, pages look for a companion
' binding file, and each binding's attribute groups recurse into sub-component definitions found
' beside the page. Every row goes through the nine-argument overload, whose Parent column holds
' "root", a folder path or the containing page's path, so the hierarchy can be rebuilt from the
' rows. Rows are added in traversal order, and inTSW relies on that order to flag a later page
' that repeats an earlier page's file name.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports GalvaVik.Designer.ComponentDefinitions

Namespace Designer
  Class ComponentTableBuilder

    ''' <summary>
    ''' Column names shared by InitPagesCM, the row writer and callers reading the table; DataTable
    ''' column lookup ignores case, which is why inTSW can refer to "templatePath".
    ''' </summary>
    Friend Const IdColumnName As String = "ID"
    Friend Const TypeColumnName As String = "Type"
    Friend Const ParentColumnName As String = "Parent"
    Friend Const TemplatePathColumnName As String = "TemplatePath"
    Friend Const CdfPathColumnName As String = "CDFPath"
    Friend Const DescriptionColumnName As String = "Description"
    Friend Const NameColumnName As String = "Name"
    Friend Const IsValidColumnName As String = "IsValid"
    Friend Const InvalidLayoutErrorMessageColumnName As String = "InvalidLayoutErrorMessage"

    ''' <summary>
    ''' Only the top level of the application directory is read here; deeper levels are reached
    ''' through the directory overload, and top-level entries all get "root" as their parent.
    ''' </summary>
    Friend Shared Function BuildComponentTable() As System.Data.DataTable
      Dim presentData As New System.Data.DataTable
      Dim Appdir As DirectoryInfo
      InitPagesCM(presentData)
      Appdir = New DirectoryInfo(SharedUtils.GetApplicationDirectory)

      Dim fsi As FileSystemInfo
      Dim f As FileInfo
      Dim d As DirectoryInfo
      For Each fsi In Appdir.GetFileSystemInfos

        If TypeOf fsi Is DirectoryInfo Then

          d = CType(fsi, DirectoryInfo)
          Add2PresentDataCM(presentData, d, "root")

        Else

          f = CType(fsi, FileInfo)
          Add2PresentDataCM(presentData, f, "root")
        End If


      Next
      Return presentData
    End Function

    ''' <summary>
    ''' Handles one file: anything other than a visible .html file adds no row. A page whose file
    ''' name is already in the table gets an invalid row; otherwise it gets a bound row when a
    ''' binding file exists, or an unbound but valid row when none does.
    ''' </summary>
    Private Shared Sub Add2PresentDataCM(ByRef presentData As System.Data.DataTable, ByVal f As FileInfo, ByVal parent As String)
      Dim cdf As FileInfo
      Dim name As String

      ' System, temporary, hidden and offline files are skipped before any row is written for
      ' them.
      If Not IsNothing(f) AndAlso ((f.Attributes And (FileAttributes.System Or FileAttributes.Temporary Or FileAttributes.Hidden Or FileAttributes.Offline)) <> 0) Then Exit Sub

      Dim tmpltPath As String
      ' The extension test lower-cases with the invariant culture, so "Page.HTML" is treated like
      ' "page.html".
      If f.Extension.ToLower(CultureInfo.InvariantCulture) = ".html" Then

        Dim nameRegex As Regex = New Regex("^[a-zA-Z0-9_-]+$")
        name = f.Name.Substring(0, f.Name.IndexOf("."))

        'ok, lets load those bindings
        If Not inTSW(presentData, f, tmpltPath) Then
          Try
            ' ReplaceHtmlExtension gives the path of the binding file that belongs to this page;
            ' only that file's existence decides between a bound and an unbound row.
            cdf = New FileInfo(DesignerUtilities.ReplaceHtmlExtension(f.FullName))
            If (cdf.Exists) Then
              Add2PresentDataCM(presentData, f, cdf)
            Else
              add2PresentDataCM(presentData, parent, "", f.FullName, "", "", "", True, "")

            End If
          Catch E As Exception
            Dim Message As String = E.Message
            ' Any failure while reading the binding is rethrown with the binding path in the
            ' message and the original exception as the inner exception.
            Throw New Exception("Invalid component binding file:" & cdf.FullName, E)
          End Try
        Else
          ' The conflicting page's full path from inTSW goes into the message, and the row is
          ' stored with IsValid False and no type, binding path, description or name.
          Dim invalidLayoutErrorMessage As String = "This page is invalid because it has a duplicate file name (it conflicts with " & tmpltPath & "). You must rename this file (via the Windows Explorer Rename function) before it can be bound."
          add2PresentDataCM(presentData, parent, "", f.FullName, "", "", "", False, invalidLayoutErrorMessage)
        End If

      End If


    End Sub

    ''' <summary>
    ''' Handles one folder: hidden, system, temporary and offline folders and any folder named
    ''' _vti_cnf (ignoring case) are skipped. Only a folder for which IsReservedFolderName returns
    ''' True gets a row and has its contents walked; any other folder and everything beneath it is
    ''' left out.
    ''' </summary>
    Private Shared Sub Add2PresentDataCM(ByRef presentData As System.Data.DataTable, ByVal d As DirectoryInfo, ByVal parent As String)
      If Not IsNothing(d) Then
        If ((d.Attributes And (FileAttributes.System Or FileAttributes.Temporary Or FileAttributes.Hidden Or FileAttributes.Offline)) <> 0) Then
          Exit Sub
        End If
        If BaseClasses.Utils.StringUtils.InvariantLCase(d.Name) = BaseClasses.Utils.StringUtils.InvariantLCase("_vti_cnf") Then
          Exit Sub
        End If
      End If
      If DesignerUtilities.IsReservedFolderName(d.Name) Then

        ' The folder row stores only the folder's short name as TemplatePath and "(folder)" as
        ' Type, while its children below use the folder's full path as Parent.
        add2PresentDataCM(presentData, parent, "(folder)", d.Name, "", "", "", True, "")

        Dim fsi As FileSystemInfo
        Dim f As FileInfo
        Dim d2 As DirectoryInfo
        For Each fsi In d.GetFileSystemInfos
          If TypeOf fsi Is DirectoryInfo Then
            d2 = CType(fsi, DirectoryInfo)
            Add2PresentDataCM(presentData, d2, d.FullName)
          Else
            f = CType(fsi, FileInfo)
            Add2PresentDataCM(presentData, f, d.FullName)
          End If
        Next fsi
      End If
    End Sub

    ''' <summary>
    ''' Adds the row for a page that has a binding file, filled from the binding's own Type, Name
    ''' and Description attributes, then descends into its sub-components.
    ''' </summary>
    Private Shared Sub Add2PresentDataCM(ByVal presentData As System.Data.DataTable, ByVal htmlFile As FileInfo, ByVal cdfFile As FileInfo)
      ' The definition comes from DesignerCache, keyed by the binding file's full path.
      Dim cdf As ComponentDefinition = DesignerCache.GetOrCreateComponentDefinition(cdfFile.FullName)

      Dim type As String = cdf.GetSelfAttribute("Type")
      Dim name As String = cdf.GetSelfAttribute("Name")
      Dim theDescription As String
      Try
        ' Description is optional: any exception while reading it leaves the description empty,
        ' whereas a missing Type or Name is left to propagate to the caller's handler.
        theDescription = cdf.GetSelfAttribute("Description")
      Catch
        theDescription = ""
      End Try
      ' The parent of a bound page is its directory's full path, not the parent value passed down
      ' to the file overload.
      Dim parent As String = htmlFile.Directory.FullName

      If htmlFile.Name <> "" Then
        add2PresentDataCM(presentData, parent, type, htmlFile.FullName, cdfFile.FullName, theDescription, name, True, "")

        Add2PresentDataCM(presentData, htmlFile, cdfFile, cdf)
      End If

    End Sub

    ''' <summary>
    ''' Walks the attribute groups of a definition; each group names a sub-component whose type
    ''' selects a "&lt;type&gt;.xml" definition in the page's own directory. Groups whose definition
    ''' file is absent add nothing, and each found one adds a row and is walked the same way.
    ''' </summary>
    Private Shared Sub Add2PresentDataCM(ByVal presentData As System.Data.DataTable, ByVal htmlFile As FileInfo, ByVal cdfFile As FileInfo, ByVal cdf As ComponentDefinition)
      Dim groups As ComponentAttributeGroup
      Dim group As DictionaryEntry


      Dim groupList As IDictionary = cdf.GetAttributeGroups()
      Dim grpEnum As IDictionaryEnumerator = groupList.GetEnumerator()
      While grpEnum.MoveNext()
        group = grpEnum.Current
        groups = CType(group.Value, ComponentAttributeGroup)

        Dim cName As String = groups.GetAttribute("Name")
        ' The group's Name is passed to GetCompositorAttribute to look up the sub-component's
        ' Type.
        Dim type As String = cdf.GetCompositorAttribute(cName, "Type")
        Dim name As String = groups.GetAttribute("Name")

        ' For a type "Menu" and a page in C:\App\Pages this probes C:\App\Pages\Menu.xml.
        Dim compCDF As FileInfo = New FileInfo(htmlFile.Directory.FullName & "\" & type & ".xml")
        If compCDF.Exists Then
          ' Sub-component definitions are built directly from the file, not taken from
          ' DesignerCache.
          Dim compCDFContents As New ComponentDefinition(compCDF.FullName)
          ' The group's Layout attribute names the sub-component's HTML file, resolved against the
          ' same directory as the page.
          Dim compHTML As New FileInfo(htmlFile.Directory.FullName & "\" & groups.GetAttribute("Layout"))
          ' The containing page's full path becomes the Parent, and the fixed text "subCompDesc"
          ' stands in for the description.
          add2PresentDataCM(presentData, htmlFile.FullName, type, compHTML.FullName, compCDF.FullName, "subCompDesc", name, _
                               True, "")
          Add2PresentDataCM(presentData, compHTML, compCDF, compCDFContents)
        End If


      End While

    End Sub

    ''' <summary>
    ''' Creates the nine columns. Only ID is filled automatically; every other value is set by the
    ''' row writer.
    ''' </summary>
    Private Shared Sub InitPagesCM(ByVal presentData As System.Data.DataTable)
      Dim id As System.Data.DataColumn = New System.Data.DataColumn(IdColumnName)

      ' IDs count 0, 1, 2… in the order rows are added, so they follow the traversal order.
      id.AutoIncrement = True
      id.AutoIncrementSeed = 0
      id.AutoIncrementStep = 1

      Dim type As New System.Data.DataColumn(TypeColumnName)
      Dim parent As New System.Data.DataColumn(ParentColumnName)
      Dim templatePath As New System.Data.DataColumn(TemplatePathColumnName)
      Dim cdfPath As New System.Data.DataColumn(CdfPathColumnName)
      Dim description As New System.Data.DataColumn(DescriptionColumnName)
      Dim name As New System.Data.DataColumn(NameColumnName)
      Dim isValid As New System.Data.DataColumn(IsValidColumnName)
      Dim invalidLayoutErrorMessage As New System.Data.DataColumn(InvalidLayoutErrorMessageColumnName)
      ' Columns are added in this order, so Parent comes before Type in the table even though Type
      ' is created first.
      presentData.Columns.Add(id)
      presentData.Columns.Add(parent)
      presentData.Columns.Add(type)
      presentData.Columns.Add(templatePath)
      presentData.Columns.Add(cdfPath)
      presentData.Columns.Add(description)
      presentData.Columns.Add(name)
      presentData.Columns.Add(isValid)
      presentData.Columns.Add(invalidLayoutErrorMessage)
    End Sub

    ''' <summary>
    ''' The only method that appends rows; every other overload ends here.
    ''' </summary>
    Private Shared Sub add2PresentDataCM(ByVal presentData As System.Data.DataTable, ByVal parent As String, _
             ByVal type As String, ByVal templatePath As String, ByVal cdfPath As String, _
                  ByVal description As String, ByVal name As String, ByVal isValid As Boolean, _
                  ByVal invalidLayoutErrorMessage As String)
      Dim newRow As System.Data.DataRow = presentData.NewRow()
      newRow.Item(ParentColumnName) = parent
      newRow.Item(TypeColumnName) = type
      newRow.Item(TemplatePathColumnName) = templatePath
      newRow.Item(CdfPathColumnName) = cdfPath
      newRow.Item(DescriptionColumnName) = description
      newRow.Item(NameColumnName) = name
      newRow.Item(IsValidColumnName) = isValid
      newRow.Item(InvalidLayoutErrorMessageColumnName) = invalidLayoutErrorMessage
      presentData.Rows.Add(newRow)
    End Sub

    ''' <summary>
    ''' Tells whether a row already exists whose TemplatePath ends in a backslash followed by this
    ''' file's name, and if so returns that row's path through relativeValidPath.
    ''' </summary>
    Private Shared Function inTSW(ByRef presentData As System.Data.DataTable, ByVal f As FileInfo, ByRef relativeValidPath As String) As Boolean
      Dim inNamePart As String = f.Name
      ' Single quotes in the file name are doubled to keep the filter literal valid. With
      ' Home.html the filter is templatePath LIKE '%\Home.html', which matches
      ' C:\App\Pages\Home.html but not C:\App\MyHome.html. The comparison follows the table's
      ' CaseSensitive setting, which defaults to False.
      Dim inNameSearch As String = "templatePath LIKE '%\" & inNamePart.Replace("'", "''") & "'"
      Dim matchingRows() As System.Data.DataRow = presentData.Select(inNameSearch)
      If (matchingRows.Length > 0) Then
        ' When several rows match, only the first one returned by Select is reported.
        Dim row As System.Data.DataRow = matchingRows(0)
        relativeValidPath = CStr(row.Item("templatePath"))
        Return True
      Else
        Return False
      End If
    End Function

  End Class
End Namespace
