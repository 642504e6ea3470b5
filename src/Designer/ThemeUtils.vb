' Copies one named theme from the ApplicationThemes folder under CommonUtils.GetCodePath into an
' existing destination directory. It first checks its arguments and the destination, then creates
' the Shared and Images subfolders if needed. HTML templates, Button.xml,
' Menu_Item_Highlighted.xml and the two Pagination XML files are always overwritten. Every other
' XML file is copied only when the destination lacks it, so copies already there are kept. CSS
' files go to the destination root and GIF files to Images. A missing source file makes File.Copy
' throw and stops the run partway, and files copied before that stay in place.
Option Strict On

Imports System.IO

Namespace Designer

Public Class ThemeUtils

    Public Shared Sub Copy(ByVal themeName As String, ByVal destinationDirectory As String)

        ' A name that is empty or only whitespace is rejected. The exception message is just the
        ' parameter name.
        If themeName Is Nothing OrElse themeName.Trim = "" Then
            Throw New ArgumentException("themeName")
        End If

        If destinationDirectory Is Nothing OrElse destinationDirectory.Trim = "" Then
            Throw New ArgumentException("destinationDirectory")
        End If

        ' Only the Shared and Images subfolders are created below; the destination itself must
        ' already exist.
        If Not Directory.Exists(destinationDirectory) Then
            Throw New Exception("The destination directory [" & destinationDirectory & "] does not exist.")
        End If

        ' Paths are joined with "\", so themeName "Blue" reads from GetCodePath &
        ' "\ApplicationThemes\Blue". The theme folder is not checked first; if it is absent, the
        ' first copy fails.
        Dim themeDirectory As String = CommonUtils.GetCodePath & "\" & "ApplicationThemes" & "\" & themeName
        Dim themeSharedDirectory As String = destinationDirectory & "\" & "Shared"
        Dim themeImagesDirectory As String = destinationDirectory & "\" & "Images"

        'Shared directory

        If Not Directory.Exists(themeSharedDirectory) Then
            ' Must exist before the copies below, because File.Copy does not create folders.
            Directory.CreateDirectory(themeSharedDirectory)
        End If

        'Copy shared directory html files
        File.Copy(themeDirectory & "\" & "ThemeButton.html", themeSharedDirectory & "\" & "ThemeButton.html", True)
        ' The True argument overwrites, so these HTML templates are replaced on every run.
        File.Copy(themeDirectory & "\" & "Dialog_Page.html", themeSharedDirectory & "\" & "Dialog_Page.html", True)
        File.Copy(themeDirectory & "\" & "Header_Row_Embedded.html", themeSharedDirectory & "\" & "Header_Row_Embedded.html", True)
        File.Copy(themeDirectory & "\" & "Menu.html", themeSharedDirectory & "\" & "Menu.html", True)
        File.Copy(themeDirectory & "\" & "Menu_Item.html", themeSharedDirectory & "\" & "Menu_Item.html", True)
        File.Copy(themeDirectory & "\" & "Menu_Item_Highlighted.html", themeSharedDirectory & "\" & "Menu_Item_Highlighted.html", True)
        File.Copy(themeDirectory & "\" & "Other.html", themeSharedDirectory & "\" & "Other.html", True)
        File.Copy(themeDirectory & "\" & "Page.html", themeSharedDirectory & "\" & "Page.html", True)
        File.Copy(themeDirectory & "\" & "Record.html", themeSharedDirectory & "\" & "Record.html", True)
        File.Copy(themeDirectory & "\" & "Record_Row_Embedded.html", themeSharedDirectory & "\" & "Record_Row_Embedded.html", True)
        File.Copy(themeDirectory & "\" & "Table_View.html", themeSharedDirectory & "\" & "Table_View.html", True)
        File.Copy(themeDirectory & "\" & "Table_View_Embedded.html", themeSharedDirectory & "\" & "Table_View_Embedded.html", True)
        File.Copy(themeDirectory & "\" & "Footer.html", themeSharedDirectory & "\" & "Footer.html", True)

        'Copy shared directory xml files (if it does not already exist)
        If Not File.Exists(themeSharedDirectory & "\" & "Dialog_Page.xml") Then
            ' No overwrite flag is passed; the Exists check keeps this call from throwing on an
            ' existing target and leaves that file as it is.
            File.Copy(themeDirectory & "\" & "Dialog_Page.xml", themeSharedDirectory & "\" & "Dialog_Page.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Menu.xml") Then
            File.Copy(themeDirectory & "\" & "Menu.xml", themeSharedDirectory & "\" & "Menu.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Menu_Item.xml") Then
            File.Copy(themeDirectory & "\" & "Menu_Item.xml", themeSharedDirectory & "\" & "Menu_Item.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Other.xml") Then
            File.Copy(themeDirectory & "\" & "Other.xml", themeSharedDirectory & "\" & "Other.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Page.xml") Then
            File.Copy(themeDirectory & "\" & "Page.xml", themeSharedDirectory & "\" & "Page.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Record.xml") Then
            File.Copy(themeDirectory & "\" & "Record.xml", themeSharedDirectory & "\" & "Record.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Table_View.xml") Then
            File.Copy(themeDirectory & "\" & "Table_View.xml", themeSharedDirectory & "\" & "Table_View.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Footer.xml") Then
            File.Copy(themeDirectory & "\" & "Footer.xml", themeSharedDirectory & "\" & "Footer.xml")
        End If

        'Always copy & overwrite over shared directory Button.xml
        File.Copy(themeDirectory & "\" & "Button.xml", themeSharedDirectory & "\" & "Button.xml", True)

        'Always copy & overwrite over shared directory Menu_Item_Highlighted.xml
        File.Copy(themeDirectory & "\" & "Menu_Item_Highlighted.xml", themeSharedDirectory & "\" & "Menu_Item_Highlighted.xml", True)


        ' Shared text files
        File.Copy(themeDirectory & "\" & "Grand_Total_Row.html", themeSharedDirectory & "\" & "Grand_Total_Row.html", True)
        ' These row, pagination and filter HTML templates are likewise replaced on every run.
        File.Copy(themeDirectory & "\" & "Grand_Total_Row_Embedded.html", themeSharedDirectory & "\" & "Grand_Total_Row_Embedded.html", True)
        File.Copy(themeDirectory & "\" & "Page_Total_Row.html", themeSharedDirectory & "\" & "Page_Total_Row.html", True)
        File.Copy(themeDirectory & "\" & "Page_Total_Row_Embedded.html", themeSharedDirectory & "\" & "Page_Total_Row_Embedded.html", True)
        File.Copy(themeDirectory & "\" & "Pagination.html", themeSharedDirectory & "\" & "Pagination.html", True)
        File.Copy(themeDirectory & "\" & "Pagination_Button.html", themeSharedDirectory & "\" & "Pagination_Button.html", True)
        File.Copy(themeDirectory & "\" & "Search.html", themeSharedDirectory & "\" & "Search.html", True)
        File.Copy(themeDirectory & "\" & "Header_Row.html", themeSharedDirectory & "\" & "Header_Row.html", True)
        File.Copy(themeDirectory & "\" & "Record_Row.html", themeSharedDirectory & "\" & "Record_Row.html", True)
        File.Copy(themeDirectory & "\" & "Range_Filter.html", themeSharedDirectory & "\" & "Range_Filter.html", True)

        ' The same rule applies to these XML files: copy only when absent, otherwise keep the
        ' destination's file.
        If Not File.Exists(themeSharedDirectory & "\" & "Grand_Total_Row.xml") Then
            File.Copy(themeDirectory & "\" & "Grand_Total_Row.xml", themeSharedDirectory & "\" & "Grand_Total_Row.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Page_Total_Row.xml") Then
            File.Copy(themeDirectory & "\" & "Page_Total_Row.xml", themeSharedDirectory & "\" & "Page_Total_Row.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Search.xml") Then
            File.Copy(themeDirectory & "\" & "Search.xml", themeSharedDirectory & "\" & "Search.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Header_Row.xml") Then
            File.Copy(themeDirectory & "\" & "Header_Row.xml", themeSharedDirectory & "\" & "Header_Row.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Record_Row.xml") Then
            File.Copy(themeDirectory & "\" & "Record_Row.xml", themeSharedDirectory & "\" & "Record_Row.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Range_Filter.xml") Then
            File.Copy(themeDirectory & "\" & "Range_Filter.xml", themeSharedDirectory & "\" & "Range_Filter.xml")
        End If
        If Not File.Exists(themeSharedDirectory & "\" & "Date_Range_Filter.xml") Then
            File.Copy(themeDirectory & "\" & "Date_Range_Filter.xml", themeSharedDirectory & "\" & "Date_Range_Filter.xml")
        End If

        ' Unlike most XML files here, both Pagination XML files are overwritten each time.
        File.Copy(themeDirectory & "\" & "Pagination.xml", themeSharedDirectory & "\" & "Pagination.xml", True)
        File.Copy(themeDirectory & "\" & "Pagination_Button.xml", themeSharedDirectory & "\" & "Pagination_Button.xml", True)


        'General

        If Not Directory.Exists(themeImagesDirectory) Then
            ' Created before the GIF loop, whose copies target this folder.
            Directory.CreateDirectory(themeImagesDirectory)
        End If

        ' Copy any CSS file in the root of the theme directory.  This should probably only be a single file
        ' which holds the base CSS information.
        For Each cssFileName As String In Directory.GetFiles(themeDirectory, "*.css")
            ' GetFiles with "*.css" looks only at the top of the theme folder. The substring
            ' starts at the last "\" and keeps it, so "...\Blue\Theme.css" lands at
            ' destinationDirectory & "\Theme.css", overwriting any file already there.
            File.Copy(cssFileName, destinationDirectory & _
                      cssFileName.Substring(cssFileName.LastIndexOf("\")), True)
        Next

        ' Copy any GIF image files that are in the top level theme directory to the images folder
        Dim filename As String
        For Each filename In Directory.GetFiles(themeDirectory, "*.gif")
            ' The same substring rule applies, so "...\Blue\logo.gif" becomes themeImagesDirectory
            ' & "\logo.gif". Only top-level GIFs are copied.
            File.Copy(filename, themeImagesDirectory & _
                      filename.Substring(filename.LastIndexOf("\")), True)
        Next

    End Sub

End Class

End Namespace
