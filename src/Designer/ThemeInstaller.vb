' Installs a named theme into an application folder by copying its template files from the
' ApplicationThemes folder beside the running code. InstallTheme checks its arguments, then copies
' the HTML and XML templates into a Shared subfolder, the style sheets into the destination root
' and the GIF images into an Images subfolder. Most copies go through
' MigrationHelpers.CopyFileWithPrompt, and a Cancel result from it ends the whole install at once.
' Several XML files instead use File.Copy and are skipped when they are already present. Nothing
' is rolled back, so a cancel leaves the files copied so far in place.
Imports GalvaVik.ApplicationDefinition
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Editing
Imports System.IO
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports GalvaVik.Policy
Imports Khendys.Controls

Namespace Designer
''' <summary>
''' Holds only the shared InstallTheme routine and keeps no state between calls.
''' </summary>
Friend Class ThemeInstaller

	''' <summary>
	''' Copies in a fixed order: the first batch of HTML, the first batch of XML, the second batch
	''' of HTML, the second batch of XML, then style sheets and images. A cancel at any step skips
	''' every later step, so moving a file earlier or later in this sequence changes what a
	''' cancelled install leaves behind.
	''' </summary>
	Friend Shared Sub InstallTheme(ByVal themeName As String, ByVal destinationDirectory As String)
		' A name made only of whitespace is rejected just like Nothing, but the untrimmed value is
		' what gets used to build the source path. The exception message is just the parameter
		' name.
		If (themeName Is Nothing) OrElse (themeName.Trim = "") Then
			Throw New ArgumentException("themeName")
		End If
		If (destinationDirectory Is Nothing) OrElse (destinationDirectory.Trim = "") Then
			Throw New ArgumentException("destinationDirectory")
		End If
		' The destination itself must already exist, because only the Shared and Images subfolders
		' beneath it are created here.
		If Directory.Exists(destinationDirectory) = False Then
			Throw New Exception("The destination directory [" & destinationDirectory & "] does not exist.")
		End If
#Region "set up some variables"

		' For a code path P and the theme Blue, the source folder becomes
		' P\ApplicationThemes\Blue. The routine does not check here that this folder exists.
		Dim sourceDirectory As String = SharedUtils.GetCodePath()
		sourceDirectory &= "\ApplicationThemes\" & themeName

		' The HTML and XML templates all land in this one subfolder, whatever the theme name is,
		' so installing a second theme writes into the same Shared folder.
		Dim sharedDirectory As String = destinationDirectory & "\Shared"

		' Creating the folder first lets every later copy into Shared assume that its parent
		' directory exists.
		If Directory.Exists(sharedDirectory) = False Then
			Directory.CreateDirectory(sharedDirectory)
		End If

#End Region

#Region "copy all of the .html files"

		'	ThemeButton.html 
		'	Dialog_Page.html 
		'	Header_Row_Embedded.html 
		'	Menu.html 
		'	Menu_Item.html 
		'	Menu_Item_Highlighted.html 
		'	Other.html 
		'	Page.html 
		'	Record.html 
		'	Record_Row_Embedded.html 
		'	Table_View.html 
		'	Table_View_Embedded.html 
		'	Footer.html

		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\ThemeButton.html", sharedDirectory & "\ThemeButton.html", False, True) = DialogResult.Cancel Then
			' A Cancel from the prompt returns at once, and any files already copied in this call
			' stay where they are. The same pattern repeats for every prompted copy below.
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Dialog_Page.html", sharedDirectory & "\Dialog_Page.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Header_Row_Embedded.html", sharedDirectory & "\Header_Row_Embedded.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Menu.html", sharedDirectory & "\Menu.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Menu_Item.html", sharedDirectory & "\Menu_Item.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Menu_Item_Highlighted.html", sharedDirectory & "\Menu_Item_Highlighted.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Other.html", sharedDirectory & "\Other.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Page.html", sharedDirectory & "\Page.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Record.html", sharedDirectory & "\Record.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Record_Row_Embedded.html", sharedDirectory & "\Record_Row_Embedded.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Table_View.html", sharedDirectory & "\Table_View.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Table_View_Embedded.html", sharedDirectory & "\Table_View_Embedded.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Footer.html", sharedDirectory & "\Footer.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If

#End Region

#Region "copy most of the .xml files"

		'	Dialog_Page.xml 
		'	Menu.xml 
		'	Menu_Item.xml 
		'	Other.xml 
		'	Page.xml 
		'	Record.xml 
		'	Table_View.xml 
		'	Footer.xml
		'	
		'	Button.xml
		'	Menu_Item_Highlighted.xml

		If File.Exists(sharedDirectory & "\Dialog_Page.xml") = False Then
			' These XML files are copied only when they are missing, so an existing copy in Shared
			' is never replaced and no prompt is shown. The File.Exists check also stops
			' File.Copy, which does not overwrite by default, from throwing on an existing target.
			File.Copy(sourceDirectory & "\Dialog_Page.xml", sharedDirectory & "\Dialog_Page.xml")
		End If
		If File.Exists(sharedDirectory & "\Menu.xml") = False Then
			File.Copy(sourceDirectory & "\Menu.xml", sharedDirectory & "\Menu.xml")
		End If
		If File.Exists(sharedDirectory & "\Menu_Item.xml") = False Then
			File.Copy(sourceDirectory & "\Menu_Item.xml", sharedDirectory & "\Menu_Item.xml")
		End If
		If File.Exists(sharedDirectory & "\Other.xml") = False Then
			File.Copy(sourceDirectory & "\Other.xml", sharedDirectory & "\Other.xml")
		End If
		If File.Exists(sharedDirectory & "\Page.xml") = False Then
			File.Copy(sourceDirectory & "\Page.xml", sharedDirectory & "\Page.xml")
		End If
		If File.Exists(sharedDirectory & "\Record.xml") = False Then
			File.Copy(sourceDirectory & "\Record.xml", sharedDirectory & "\Record.xml")
		End If
		If File.Exists(sharedDirectory & "\Table_View.xml") = False Then
			File.Copy(sourceDirectory & "\Table_View.xml", sharedDirectory & "\Table_View.xml")
		End If
		If File.Exists(sharedDirectory & "\Footer.xml") = False Then
			File.Copy(sourceDirectory & "\Footer.xml", sharedDirectory & "\Footer.xml")
		End If

		' Unlike the XML files just above, Button.xml and Menu_Item_Highlighted.xml go through the
		' prompting copy. The helper therefore decides what happens when the target already
		' exists, and the user can cancel here.
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Button.xml", sharedDirectory & "\Button.xml", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Menu_Item_Highlighted.xml", sharedDirectory & "\Menu_Item_Highlighted.xml", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If

#End Region

#Region "copy more of the .html files"

		'	Grand_Total_Row.html
		'	Grand_Total_Row_Embedded.html
		'	Page_Total_Row.html
		'	Page_Total_Row_Embedded.html
		'	Pagination.html
		'	Pagination_Button.html
		'	Search.html
		'	Header_Row.html
		'	Record_Row.html
		'	Range_Filter.html

		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Grand_Total_Row.html", sharedDirectory & "\Grand_Total_Row.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Grand_Total_Row_Embedded.html", sharedDirectory & "\Grand_Total_Row_Embedded.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Page_Total_Row.html", sharedDirectory & "\Page_Total_Row.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Page_Total_Row_Embedded.html", sharedDirectory & "\Page_Total_Row_Embedded.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Pagination.html", sharedDirectory & "\Pagination.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Pagination_Button.html", sharedDirectory & "\Pagination_Button.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Search.html", sharedDirectory & "\Search.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Header_Row.html", sharedDirectory & "\Header_Row.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Record_Row.html", sharedDirectory & "\Record_Row.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Range_Filter.html", sharedDirectory & "\Range_Filter.html", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If

#End Region

#Region "copy more of the .xml files"

		'	Grand_Total_Row.xml
		'	Page_Total_Row.xml
		'	Search.xml
		'	Header_Row.xml
		'	Record_Row.xml
		'	Range_Filter.xml
		'	Date_Range_Filter.xml

		If File.Exists(sharedDirectory & "\Grand_Total_Row.xml") = False Then
			' Follows the same copy-only-if-missing rule as the first XML batch, so no prompt or
			' cancel can happen for these seven files.
			File.Copy(sourceDirectory & "\Grand_Total_Row.xml", sharedDirectory & "\Grand_Total_Row.xml")
		End If
		If File.Exists(sharedDirectory & "\Page_Total_Row.xml") = False Then
			File.Copy(sourceDirectory & "\Page_Total_Row.xml", sharedDirectory & "\Page_Total_Row.xml")
		End If
		If File.Exists(sharedDirectory & "\Search.xml") = False Then
			File.Copy(sourceDirectory & "\Search.xml", sharedDirectory & "\Search.xml")
		End If
		If File.Exists(sharedDirectory & "\Header_Row.xml") = False Then
			File.Copy(sourceDirectory & "\Header_Row.xml", sharedDirectory & "\Header_Row.xml")
		End If
		If File.Exists(sharedDirectory & "\Record_Row.xml") = False Then
			File.Copy(sourceDirectory & "\Record_Row.xml", sharedDirectory & "\Record_Row.xml")
		End If
		If File.Exists(sharedDirectory & "\Range_Filter.xml") = False Then
			File.Copy(sourceDirectory & "\Range_Filter.xml", sharedDirectory & "\Range_Filter.xml")
		End If
		If File.Exists(sharedDirectory & "\Date_Range_Filter.xml") = False Then
			File.Copy(sourceDirectory & "\Date_Range_Filter.xml", sharedDirectory & "\Date_Range_Filter.xml")
		End If

		' Pagination.xml and Pagination_Button.xml are prompted like Button.xml instead of being
		' skipped when present.
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Pagination.xml", sharedDirectory & "\Pagination.xml", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If
		If MigrationHelpers.CopyFileWithPrompt(sourceDirectory & "\Pagination_Button.xml", sharedDirectory & "\Pagination_Button.xml", False, True) = DialogResult.Cancel Then
			Exit Sub
		End If

#End Region

#Region "copy all of the .gif files"

		' Images is created before the style-sheet loop runs. It therefore exists even if the
		' install is cancelled while the style sheets are being copied.
		Dim imagesDirectory As String = destinationDirectory & "\Images"
		If Directory.Exists(imagesDirectory) = False Then
			Directory.CreateDirectory(imagesDirectory)
		End If

		' Directory.GetFiles lists only the top level of the theme folder, so style sheets in its
		' subfolders are not copied. Its order is not guaranteed, so which files are already
		' copied when a cancel happens can vary. When nothing matches, the array is empty and the
		' loop does nothing.
		Dim styleSheetFiles() As String = Directory.GetFiles(sourceDirectory, "*.css")
		Dim styleSheetFile As String
		For Each styleSheetFile In styleSheetFiles
			' Only the file name is kept. For example, "...\Blue\site.css" gives "\site.css", so
			' the file lands directly in the destination root.
			If MigrationHelpers.CopyFileWithPrompt(styleSheetFile, destinationDirectory & "\" & Path.GetFileName(styleSheetFile), False, True) = DialogResult.Cancel Then
				Exit Sub
			End If
		Next

		' GIFs go to Images and not to the destination root. For example, ...\Blue\logo.gif is
		' copied to destinationDirectory\Images\logo.gif. As with the style sheets, only the top
		' level of the theme folder is searched.
		Dim graphicsFiles() As String = Directory.GetFiles(sourceDirectory, "*.gif")
		Dim graphicsFile As String
		For Each graphicsFile In graphicsFiles
			If MigrationHelpers.CopyFileWithPrompt(graphicsFile, imagesDirectory & "\" & Path.GetFileName(graphicsFile), False, True) = DialogResult.Cancel Then
				Exit Sub
			End If
		Next

#End Region

	End Sub
End Class
End Namespace
