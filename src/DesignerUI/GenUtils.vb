' Shared helpers for the designer's Windows Forms screens: filling combo boxes with a table's
' column names, guessing which column holds a user name, password, user key or role, letting the
' user pick an output folder, and reading template and definition files. LoadCodeTable gets its
' columns from DBTableInfo.GetStats, which turns each column of the application's table definition
' into a DesignDBColumn. The columns are sorted by name and become ListItem entries whose text and
' value are both that name. The AutoSelect routines rely on that layout: they read each item's
' Value and try SelectComboItem patterns in priority order. BrowseForFolder reopens its dialog
' until IsValidGenDirectory accepts the choice or the user cancels.
Imports System
Imports System.IO

Imports System.Windows.Forms



Imports System.Security.Cryptography

Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Imports GalvaVik.DesignerUI
Imports GalvaVik.Designer
Imports BaseClasses.Utils


Imports System.Xml


Namespace DesignerUI

	Public Class GenUtils

		''' <summary>
		''' Prefix bound to the template serializer's namespace in GetNodeForLayoutFile. XPath
		''' queries there must use it, as in /GEN:TEMPLATE.
		''' </summary>
		Friend Const GEN As String = "GEN"
		''' <summary>
		''' Refills the box with the columns of tableName, sorted by name, behind a blank first
		''' entry, then reselects the previous value if it is still listed. With restricted set,
		''' columns whose type IsItemText rejects are left out. An empty tableName returns before
		''' anything is cleared, so the box keeps its items.
		''' </summary>
		Public Shared Sub LoadCodeTable(ByVal tableName As String, ByVal itemCBox As System.Windows.Forms.ComboBox, Optional ByVal restricted As Boolean = False)
			' save the current table value so the new values can be reselected
			Dim itemValue As String
			If Not itemCBox.SelectedItem Is Nothing Then
				' Items must be ListItem; any other item type makes this cast throw.
				itemValue = CType(itemCBox.SelectedItem, ListItem).Value
			Else
				itemValue = ""
			End If
			If tableName = "" Then
				Return
			End If
			itemCBox.Items.Clear()
			itemCBox.Items.Add(New ListItem("", ""))

			' An unknown table yields an empty list, leaving only the blank entry.
			Dim codeValues As ArrayList = DBTableInfo.GetStats(tableName)
			' Sorting uses DesignDBColumn.CompareTo, so the order is by name with case ignored.
			codeValues.Sort()
			Dim ddv As DesignDBColumn
			For Each ddv In codeValues
				If restricted = False OrElse IsItemText(ddv.DataType) Then
					itemCBox.Items.Add(New ListItem(ddv.Name, ddv.Name))
				End If
			Next

			Try
				' FindStringExact compares display text, which equals the value here because both
				' are the column name, and it ignores case. Example: a previous selection "Email"
				' finds a new item "EMAIL". A result of -1 falls back to the blank entry at index
				' 0.
				Dim foundIndex As Integer = itemCBox.FindStringExact(itemValue)
				If foundIndex < 0 Then foundIndex = 0
				itemCBox.SelectedIndex = foundIndex
			Catch
				itemCBox.SelectedIndex = 0
			End Try


		End Sub

		''' <summary>
		''' Performs the same fill as the table-name overload, but from a caller-supplied list of
		''' DesignDBColumn. An empty list changes nothing, so the box keeps its old items and
		''' selection. With useOldSelection False, the cleared box ends with no item selected.
		''' </summary>
		Public Shared Sub LoadCodeTable(ByVal codeValues As ArrayList, ByVal itemCBox As System.Windows.Forms.ComboBox, Optional ByVal restricted As Boolean = False, Optional ByVal useOldSelection As Boolean = True)
			' save the current table value so the new values can be reselected
			Dim itemValue As String = ""
			If useOldSelection Then
				If Not itemCBox.SelectedItem Is Nothing Then
					itemValue = CType(itemCBox.SelectedItem, ListItem).Value
				Else
					itemValue = ""
				End If
			End If

			If codeValues.Count > 0 Then
				itemCBox.Items.Clear()
				itemCBox.Items.Add(New ListItem("", ""))
				' Sorts the caller's ArrayList in place, so the caller sees it reordered.
				codeValues.Sort()
				Dim ddv As DesignDBColumn
				For Each ddv In codeValues
					If restricted = False OrElse IsItemText(ddv.DataType) Then
						itemCBox.Items.Add(New ListItem(ddv.Name, ddv.Name))
					End If
				Next

				If (useOldSelection) Then
					Try
						Dim foundIndex As Integer = itemCBox.FindStringExact(itemValue)
						If foundIndex < 0 Then foundIndex = 0
						itemCBox.SelectedIndex = foundIndex
					Catch
						itemCBox.SelectedIndex = 0
					End Try
				End If
			End If

		End Sub

		''' <summary>
		''' Types holding binary or very large content are rejected. Every other type string,
		''' including unknown ones, counts as text. The match is exact and case-sensitive, so
		''' "image" returns True.
		''' </summary>
		Public Shared Function IsItemText(ByVal itemType As String) As Boolean
			Dim tmpItemType As String
			tmpItemType = itemType
			Select Case tmpItemType
				Case "Binary"
					Return False
				Case "Image"
					Return False
				Case "File"
					Return False
				Case "Very Large String"
					Return False
				Case Else
					Return True
			End Select
		End Function

		''' <summary>
		''' Selects the first item whose Value equals itemValue after invariant upper-casing of
		''' both, so case is ignored. Returns True on a match; when nothing matches, the selection
		''' is left as it was.
		''' </summary>
		Public Shared Function SelectComboItem(ByRef cb As ComboBox, ByVal itemValue As String) As Boolean
			For i As Integer = 0 To cb.Items.Count - 1
				Dim compareFieldName As String = CType(cb.Items(i), ListItem).Value
				If (StringUtils.InvariantUCase(compareFieldName) = StringUtils.InvariantUCase(itemValue)) Then
					cb.SelectedIndex = i
					Return True
				End If
			Next
			Return False
		End Function
		''' <summary>
		''' Substring form of the search: picks the first item whose upper-cased Value contains
		''' itemValueContained and, when itemValueNotContained is given, does not contain it.
		''' Example: with items "RoleId" then "UserId", the arguments ("ID", "ROLE") skip "ROLEID"
		''' and select "USERID".
		''' </summary>
		Public Shared Function SelectComboItem(ByRef cb As ComboBox, ByVal itemValueContained As String, ByVal itemValueNotContained As String) As Boolean
			For i As Integer = 0 To cb.Items.Count - 1
				Dim compareFieldName As String = StringUtils.InvariantUCase(CType(cb.Items(i), ListItem).Value)

				' Nothing as the second argument turns off the exclusion test.
				If IsNothing(itemValueNotContained) Then
					If compareFieldName.IndexOf(StringUtils.InvariantUCase(itemValueContained)) > -1 Then
						cb.SelectedIndex = i
						Return True
					End If
				Else
					If compareFieldName.IndexOf(StringUtils.InvariantUCase(itemValueContained)) > -1 AndAlso compareFieldName.IndexOf(StringUtils.InvariantUCase(itemValueNotContained)) < 0 Then
						cb.SelectedIndex = i
						Return True
					End If
				End If

			Next
			Return False
		End Function

		''' <summary>
		''' Starts at the blank entry, then tries patterns from most to least specific. Select Case
		''' True evaluates the cases in order and stops at the first call that returns True, so the
		''' empty case bodies are intended: each call's selection is its effect. The box needs at
		''' least one item, because index 0 is set unconditionally.
		''' </summary>
		Public Shared Sub AutoSelectUserNameField(ByRef cb As ComboBox)
			cb.SelectedIndex = 0

			Select Case True
				Case SelectComboItem(cb, "USERNAME")
				Case SelectComboItem(cb, "USER")
				' The Nothing argument switches to substring matching; for example, "ContactEmail"
				' matches here when no column is named USERNAME or USER.
				Case SelectComboItem(cb, "EMAIL", Nothing)
				Case SelectComboItem(cb, "USR", Nothing)
				Case SelectComboItem(cb, "SIGN", Nothing)

				' If no name-like column exists, an exact USERID or ID column comes before the
				' broadest substring matches below.
				Case SelectComboItem(cb, "USERID")
				Case SelectComboItem(cb, "ID")

				Case SelectComboItem(cb, "USER", Nothing)
				Case SelectComboItem(cb, "ID", Nothing)
			End Select

		End Sub

		''' <summary>
		''' Uses the same scheme as AutoSelectUserNameField: exact PASSWORD or PIN first, then
		''' substrings down to fragments such as WRD and PSS. Example: "LoginPassword" is chosen by
		''' the PASSWORD substring case. If nothing matches, the blank entry stays selected.
		''' </summary>
		Public Shared Sub AutoSelectPasswordField(ByRef cb As ComboBox)
			cb.SelectedIndex = 0

			Select Case True
				Case SelectComboItem(cb, "PASSWORD")
				Case SelectComboItem(cb, "PIN")

				Case SelectComboItem(cb, "PASSWORD", Nothing)
				Case SelectComboItem(cb, "PIN", Nothing)

				Case SelectComboItem(cb, "PASS", Nothing)
				Case SelectComboItem(cb, "WORD", Nothing)

				Case SelectComboItem(cb, "WRD", Nothing)
				Case SelectComboItem(cb, "PSS", Nothing)
			End Select

		End Sub

		''' <summary>
		''' Prefers exact USERID, ID or USER, then broader name and email matches as fallbacks.
		''' </summary>
		Public Shared Sub AutoSelectUserPrimaryKeyField(ByRef cb As ComboBox)
			cb.SelectedIndex = 0

			Select Case True
				Case SelectComboItem(cb, "USERID")
				Case SelectComboItem(cb, "ID")
				Case SelectComboItem(cb, "USER")

				Case SelectComboItem(cb, "USERID", Nothing)
				Case SelectComboItem(cb, "USERNAME")
				Case SelectComboItem(cb, "EMAIL", Nothing)
				' At this step an ID column qualifies only if ROLE is absent, so a column such as
				' "RoleId" is passed over here.
				Case SelectComboItem(cb, "ID", "ROLE")
				Case SelectComboItem(cb, "USER", Nothing)
				Case SelectComboItem(cb, "USR", Nothing)
				Case SelectComboItem(cb, "SIGN", Nothing)
			End Select

		End Sub

		''' <summary>
		''' Sets index 0 only when the box has items. On an empty box every SelectComboItem returns
		''' False and nothing is selected.
		''' </summary>
		Public Shared Sub AutoSelectRoleNameField(ByRef cb As ComboBox)
			If cb.Items.Count > 0 Then
				cb.SelectedIndex = 0
			End If

			Select Case True
				Case SelectComboItem(cb, "ROLEID")
				Case SelectComboItem(cb, "ROLE")

				Case SelectComboItem(cb, "ROLE", Nothing)
				' Accepts a column containing ID but not USER, so "GroupId" is taken here and
				' "UserId" is not.
				Case SelectComboItem(cb, "ID", "USER")
				Case SelectComboItem(cb, "NAME")

				Case SelectComboItem(cb, "NAME", Nothing)
				Case SelectComboItem(cb, "DISPLAY", Nothing)
				Case SelectComboItem(cb, "VALUE", Nothing)
			End Select

		End Sub

		''' <summary>
		''' Opens the picker at currentSelectedPath when that directory exists, otherwise at the
		''' application directory. Returns the chosen path, or Nothing when the dialog ends with
		''' anything but OK.
		''' </summary>
		Public Shared Function BrowseForFolder(ByVal title As String, Optional ByVal currentSelectedPath As String = "", Optional ByVal checkUnderAppDir As Boolean = True) As String
			Dim browse As FolderBrowserDialog = New FolderBrowserDialog
			browse.RootFolder = Environment.SpecialFolder.MyComputer
			browse.ShowNewFolderButton = True
			If (currentSelectedPath <> "") Then
				If System.IO.Directory.Exists(currentSelectedPath) Then
					browse.SelectedPath = currentSelectedPath
				Else
					browse.SelectedPath = SharedUtils.GetApplicationDirectory()
				End If

			Else
				browse.SelectedPath = SharedUtils.GetApplicationDirectory()
			End If

			browse.Description = title
			Dim isOK As Boolean = False

			' With checkUnderAppDir, an OK on a folder that IsValidGenDirectory rejects reopens
			' the dialog, after that method has shown its warning. The loop ends only on an
			' accepted folder or a non-OK result.
			Do
				Dim res As DialogResult = browse.ShowDialog()

				If (res = DialogResult.OK) Then
					If checkUnderAppDir Then
						If IsValidGenDirectory(browse.SelectedPath) Then
							isOK = True
							Exit Do
						End If
					Else
						isOK = True
						Exit Do
					End If
				Else
					Exit Do
				End If

			Loop While (True)

			If (isOK) Then
				Return browse.SelectedPath
			Else
				Return Nothing
			End If

		End Function

		''' <summary>
		''' Accepts only an unreserved folder exactly one level below the application directory.
		''' Every rejection shows a warning before returning False, so callers need not report it.
		''' Paths are compared as invariant upper-case strings.
		''' </summary>
		Public Shared Function IsValidGenDirectory(ByVal dir As String) As Boolean
			Dim appDir As String = SharedUtils.GetApplicationDirectory()
			Dim appDirUpper As String = StringUtils.InvariantUCase(appDir)
			Dim dirUp As String = StringUtils.InvariantUCase(dir)
			Dim dirInfo As DirectoryInfo

			Try
				' DirectoryInfo throws on malformed paths; its message is shown to the user
				' together with the prompt.
				dirInfo = New DirectoryInfo(dir)
			Catch ex As Exception
				MessageBox.Show(ex.Message & "  Please select a valid directory name.", "Invalid Folder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			End Try

			' Rejects the application directory itself, the same path with one extra trailing
			' character, and any path not starting with it. Example: with appDir C:\App, the path
			' C:\App\ loses its last character to give C:\APP and is refused.
			If (dirUp = appDirUpper OrElse dirUp.Substring(0, dirUp.Length - 1) = appDirUpper OrElse Not dirUp.StartsWith(appDirUpper)) Then
				MessageBox.Show("Please select a subfolder directly underneath the application folder at " & appDir & ".", "Invalid Folder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			End If

			Dim relativePath As String = FileUtils.GetRelativePathFromFullPath(appDir, dir)
			' A separator after the first character of the relative path means a nested folder.
			' Example: a relative path Pages\Sub is refused, while Pages passes.
			If (relativePath.IndexOf("\") > 0 OrElse (relativePath.IndexOf("/") > 0)) Then
				MessageBox.Show("Please select a subfolder directly underneath the application folder at " & appDir & ".", "Invalid Folder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			End If


			' Checks the named application subfolders in order, then the designer context's
			' reserved and standard folder lists. The first match sets msg, and msg is read only
			' when isReserved is True.
			Dim isReserved As Boolean = False
			Dim msg As String

			If (dirUp = StringUtils.InvariantUCase(SharedUtils.GetApplicationPath("BaseClasses", Nothing))) Then
				msg = "The BaseClasses folder is reserved for GalvaVik base class files. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf (dirUp = StringUtils.InvariantUCase(SharedUtils.GetApplicationPath("bin", Nothing))) Then
				msg = "The bin folder is reserved for binary files. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf (dirUp = StringUtils.InvariantUCase(DesignerUtilities.GetDataAccessPath(Nothing, Nothing))) Then
				msg = "The DataAccess folder is reserved for data access class files. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf (dirUp = StringUtils.InvariantUCase(SharedUtils.GetApplicationPath("doc", Nothing))) Then
				msg = "The doc folder is reserved for application documentation. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf (dirUp = StringUtils.InvariantUCase(SharedUtils.GetApplicationPath("Images", Nothing))) Then
				msg = "The Images folder is reserved for image files. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf (dirUp = StringUtils.InvariantUCase(SharedUtils.GetApplicationPath("Styles", Nothing))) Then
				msg = "The Styles folder is reserved for style sheet files. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf (dirUp = StringUtils.InvariantUCase(SharedUtils.GetApplicationPath("StoredProcedures", Nothing))) Then
				msg = "The StoredProcedures folder is reserved for stored procedure files. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf (dirUp = StringUtils.InvariantUCase(SharedUtils.GetApplicationPath("Web References", Nothing))) Then
				msg = "The Web References folder is reserved for Visual Studio web references. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf (dirUp = StringUtils.InvariantUCase(SharedUtils.GetApplicationPath("TestConfiguration", Nothing))) Then
				msg = "The TestConfiguration folder is reserved for a test application used to test your system configuration. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf (dirUp = StringUtils.InvariantUCase(SharedUtils.GetApplicationPath("Troubleshooting", Nothing))) Then
				msg = "The TroubleShootingWizard folder is reserved for a test application used to test your system configuration. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf DesignerContext.IsReservedFolder(dirUp, True) Then
				msg = "The selected folder is reserved. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			ElseIf DesignerContext.IsStandardFolder(dirUp, True) Then
				msg = "The selected folder is reserved. Please select a different folder under the application folder " & appDir & "."
				isReserved = True
			End If

			If (isReserved) Then
				MessageBox.Show(msg, "Reserved Folder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			Else
				Return True
			End If

		End Function

		''' <summary>
		''' Splits a forward-slash layout path. Every segment but the last is joined onto the
		''' application directory to form dirName. The last segment, with each ".aspx" removed
		''' (case-sensitive), becomes the name. Example: "Admin/Users/List.aspx" gives the
		''' application directory combined with Admin and Users, and "List".
		''' </summary>
		Public Shared Sub ParseFilePath(ByVal layoutFile As String, ByRef dirName As String, ByRef layoutFileNameWithoutExt As String)
			dirName = SharedUtils.GetApplicationDirectory()
			Dim parts() As String = layoutFile.Split(New Char() {"/"c})
			If parts.Length > 1 Then
				For i As Integer = 0 To parts.Length - 2
					dirName = Path.Combine(dirName, parts(i))
				Next
			End If
			If parts.Length > 0 Then
				layoutFileNameWithoutExt = parts(parts.Length - 1).Replace(".aspx", "")
			Else
				layoutFileNameWithoutExt = ""
			End If
		End Sub

		''' <summary>
		''' Parses a template file, serializes the parsed tree to an XML DOM, and returns its root
		''' GEN:TEMPLATE element, or Nothing when that root is absent. A parse failure is rethrown
		''' as a new Exception carrying only the parser's message.
		''' </summary>
		Public Shared Function GetNodeForLayoutFile(ByVal layoutFile As String) As XmlNode
			Dim parser As New GalvaVik.Designer.ImlParser.TemplateParser()
			Dim isdRoot As GalvaVik.Designer.ImlParser.IsdRootElement
			Try
				isdRoot = parser.Parse(layoutFile)
			Catch ex As Exception
				Throw New Exception(" The template file is invalid:" & ControlChars.NewLine & ex.Message)
			End Try

			Dim isdXmlVisitor As New GalvaVik.Designer.ImlParser.IsdXmlSerializer()
			Dim isdAsXmlDom As XmlNode = isdXmlVisitor.Visit(isdRoot)
			' Get an XmlNamespaceManager. You will need this to acces the 
			' Generator's namespace
			Dim xmlNsMgr As New XmlNamespaceManager(isdAsXmlDom.OwnerDocument.NameTable)
			' Add the generator's namespace to our XmlNamespaceManager
			xmlNsMgr.AddNamespace(GEN, GalvaVik.Designer.ImlParser.IsdXmlSerializer.NameSpaceUri)
			' Get the document element. Must exist.
			Dim docElement As XmlNode = isdAsXmlDom.SelectSingleNode("/GEN:TEMPLATE", xmlNsMgr)
			Return docElement
		End Function

		''' <summary>
		''' Finds the button text of a menu component. It takes the Menu compositor (or MenuV) from
		''' the component's definition, follows its Layout attribute to the item file's definition,
		''' and reads Button-Text from the compositor named by HiliteSettings. Any missing file,
		''' compositor, attribute or property, and any exception, yields Nothing.
		''' </summary>
		Public Shared Function GetMenuItemDisplayTextForMenu(ByVal componentName As String) As String
			Try
				Dim layoutFile As String = PageFileOperations.GetLayoutXmlPath(componentName)
				If Not IsNothing(layoutFile) AndAlso File.Exists(layoutFile) Then
					Dim menuDF As ComponentDefinitions.ComponentDefinition = New ComponentDefinitions.ComponentDefinition(layoutFile)
					If Not IsNothing(menuDF) Then
						Dim cag As ComponentDefinitions.ComponentAttributeGroup
						If menuDF.IsCompositorExisting("Menu") Then
							cag = menuDF.GetCompositor("Menu")
						ElseIf menuDF.IsCompositorExisting("MenuV") Then
							cag = menuDF.GetCompositor("MenuV")
						End If

						If Not IsNothing(cag) Then
							Dim hiliteSettingsNameProperty As String = cag.GetPropertyString("HiliteSettings", False)
							Dim layoutAttr As String = cag.GetAttribute("Layout")
							If Not IsNothing(layoutAttr) AndAlso Not IsNothing(hiliteSettingsNameProperty) Then
								Dim appDir As String = SharedUtils.GetApplicationDirectory()
								' Takes the part of Layout after the first backslash, relative to
								' the application directory. Example: "Skin\Menu\Item" gives the
								' application directory combined with Menu\Item. Without a
								' backslash, IndexOf returns -1 and the whole value is used.
								Dim styleSheetFile As String = Path.Combine(appDir, layoutAttr.Substring(layoutAttr.IndexOf("\") + 1))
								If File.Exists(styleSheetFile) Then
									Dim menuItemDF As String = PageFileOperations.GetLayoutXmlPath(styleSheetFile)
									If File.Exists(menuItemDF) Then
										Dim menuItemCDF As ComponentDefinitions.ComponentDefinition = New ComponentDefinitions.ComponentDefinition(menuItemDF)

										Dim cagItem As ComponentDefinitions.ComponentAttributeGroup = menuItemCDF.GetCompositor(hiliteSettingsNameProperty)
										If Not IsNothing(cagItem) Then
											Return cagItem.GetPropertyString("Button-Text", False)
										End If
									End If

								End If

							End If
						End If

					End If
				End If

			Catch e As Exception
			End Try

			Return Nothing
		End Function

		''' <summary>
		''' Returns the definition file's column schema XML. Returns "" when the name is Nothing,
		''' the file is absent, it has no schema element, or reading it throws.
		''' </summary>
		Public Shared Function GetBaseClassText(ByVal dfName As String) As String
			If Not IsNothing(dfName) AndAlso File.Exists(dfName) Then
				Dim baseClassText As String = ""
				Try
					baseClassText = DBSchema.GetTableSchema(dfName)
				Catch ex As Exception
					baseClassText = ""
				End Try
				Return baseClassText
			Else
				Return ""
			End If
		End Function

	End Class

	''' <summary>
	''' A column of a table of the open application: its name and its field type ("String",
	''' "Image", "Very Large String" ...). Columns sort by name, case ignored.
	''' </summary>
	Friend Class DesignDBColumn
		Implements IComparable

		''' <summary>
		''' Display name of the column; used as both item text and value, and as the sort key.
		''' </summary>
		Friend ReadOnly Name As String
		''' <summary>
		''' Field type string that IsItemText tests.
		''' </summary>
		Friend ReadOnly DataType As String

		Friend Sub New(ByVal name As String, ByVal dataType As String)
			Me.Name = name
			Me.DataType = dataType
		End Sub

		''' <summary>
		''' ArrayList.Sort calls this method, so every element of a sorted list must be a
		''' DesignDBColumn or the cast throws.
		''' </summary>
		Friend Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
			Return String.Compare(Me.Name, CType(obj, DesignDBColumn).Name, StringComparison.InvariantCultureIgnoreCase)
		End Function
	End Class

	Friend NotInheritable Class DBTableInfo

		Private Sub New()
		End Sub

		''' <summary>
		''' The columns (DesignDBColumn) of the application's table, in the order of its
		''' definition; an empty list when the application has no such table.
		''' </summary>
		Friend Shared Function GetStats(ByVal tableName As String) As ArrayList
			Dim result As New ArrayList()
			Dim definition As Schema.TableDefinition2 = Nothing
			Dim fileName As String = Nothing
			' When loading fails or the definition has no column list, nothing is added, so
			' callers always receive a list, possibly empty.
			If DesignerContext.TryLoadApplicationDefinition(tableName, definition, fileName) AndAlso definition.ColumnDefinitions IsNot Nothing Then
				For Each column As Schema.ColumnDefinition In definition.ColumnDefinitions
					' The column's DisplayName becomes the name that the combo boxes show and
					' match on.
					result.Add(New DesignDBColumn(column.DisplayName, column.Type))
				Next
			End If
			Return result
		End Function

	End Class

	Friend NotInheritable Class DBSchema

		Private Sub New()
		End Sub

		''' <summary>
		''' The table schema held in a definition file: its column definitions element as XML, or
		''' "" when the file has none. A file that cannot be read as XML throws.
		''' </summary>
		Friend Shared Function GetTableSchema(ByVal definitionFile As String) As String
			Dim document As New XmlDocument()
			' Load throws on a missing or malformed file; GetBaseClassText turns that into "".
			document.Load(definitionFile)
			' The // search scans the whole document, and the first element with the column
			' definitions tag is used.
			Dim schemaNode As XmlNode = document.SelectSingleNode("//" & DefinitionDocument.ColumnDefinitionTag)
			If schemaNode Is Nothing Then
				Return ""
			End If
			Return schemaNode.OuterXml
		End Function

	End Class

End Namespace
