' HTMLItem stands for one HTML or GEN: tag inside the page editor and builds the text used to show
' it. UpdateIDAttributes reads the raw tag text in _tagHTML and writes _tagPreviewHTML. For TD, TH
' and TR start tags it inserts mouse and drag handlers plus ISDID and ID attributes. For most
' other tags it passes the text through PreprocessHTMLTag, after turning a relative IMG src into a
' path beside the edited file. AppendLayoutHTML writes the raw tag, not the preview, into a layout
' builder. IsSelectable combines the tag name with the component-binding compositor named by the
' NAME attribute. The private helpers query or change that binding, the code-behind file and
' template thumbnails.
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.InteropServices

Imports GalvaVik.DataMapper

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.PageBuilder
Imports GalvaVik.DesignerUI.MenuBuilder
Imports GalvaVik.PlatformSpecifics
Imports GalvaVik.Licensing
Imports GalvaVik.ScreenWriters

Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Web
Imports BaseClasses.Web.UI.WebControls

Namespace DesignerUI.PageBuilder
#If Not Page Then
  Partial Public Class HTMLEditor
    Inherits HTMLUpdator


    Partial Public Class HTMLItem
      Inherits HTMLEditor.BaseItem



#Region "Operations"

      ''' <summary>
      ''' Rebuilds _tagPreviewHTML from _tagHTML and marks ID-able start tags dirty. If the tag is
      ''' not in the ID-able branch and the preview is already set, the old preview is kept, because
      ''' the fallback below only runs while it is empty.
      ''' </summary>
      Public Overrides Sub UpdateIDAttributes()
        If (Me.IsStartTag) Then
          ' Wrapping the name in semicolons makes the lookup match a whole entry of the
          ' semicolon-delimited list, not part of a longer tag name.
          If (IDableTags.IndexOf(";"c & Me.TagName & ";"c) >= 0 OrElse _
              (Me.TagName.StartsWith("GEN:"))) Then
            '
            ' Add Ids to the table-creating tags.
            '
            Dim cca() As Char
            Dim cc, ccBlank As Char
            Dim i As Integer

            cca = CType(_tagHTML, Char())

            ' Finds where the tag name ends: the first character at or below a space, or '>'. For
            ' "<TD class=x>" with TagName "TD", the scan starts at index 2 ('D') and stops at
            ' index 3 (the space). If nothing matches, the loop leaves i equal to cca.Length.
            For i = Me.TagName.Length To cca.Length - 1
              cc = CType(cca.GetValue(i), Char)
              ccBlank = " "c
              If (cc <= ccBlank OrElse cc = ">"c) Then
                Exit For
              End If
            Next

            ' Clearing the preview here means only completed TD/TH/TR tags get their preview in
            ' this block. Every other ID-able tag falls through to the preprocessing branch below,
            ' except GEN:C and GEN:COMMENT, which are left with an empty preview.
            Me._tagPreviewHTML = ""

            If (Me.TagName = "TD") OrElse (Me.TagName = "TH") OrElse (Me.TagName = "TR") Then
              ' i equals cca.Length only when no blank or '>' followed the name, so there is no
              ' place to insert attributes.
              If (i < cca.Length) Then
                Dim selectable As Boolean = Me.Editor.IsSelectable
                Dim drag_drop_string As String

                ' Attributes are injected only when IsTDTagComplete or IsTRTagComplete reports
                ' true. Otherwise the preview stays empty and is built by preprocessing below.
                If (IsTDTagComplete() OrElse IsTRTagComplete()) Then

                  If (selectable) Then
                    Dim generated_table_mode_string As String = ""
                    drag_drop_string = ""

                    drag_drop_string = "onmouseover=""return OnMouseOver(this);"" ondrop=""return OnDrop(this);"" " & _
                     "ondragenter=""return OnDragEnter(this);"" ondragover=""return OnDragOver(this);"" ondragleave=""return OnDragLeave(this);"" "

                    ' generated_table_mode_string is empty here, so the double-click handler
                    ' becomes "DoubleClick(this);return false;". The string starts with a space so
                    ' it can be spliced straight after the tag name.
                    Dim event_string As String = _
                     " unselectable=""on"" onmousedown=""return OnMouseDown(this);"" " & _
                     drag_drop_string & _
                     "onmouseup=""return OnMouseUp(this);"" IGNOREonclick=""return OnClick(this);"" ondblclick=""" & _
                    generated_table_mode_string & "DoubleClick(this);return false;"" "

                    If Not Me.Editor.PreviewMode Then
                      ' Outside preview mode, a cell that holds GEN start tags, or whose children
                      ' are all empty, gets a light grey one-pixel border.
                      If (Me.GetNumberOfGENStartTags() > 0) OrElse (Me.AreAllChildrenEmpty(False)) Then
                        event_string &= "style=""border: solid d0d0d0 1px"" "
                      End If
                    End If

                    ' Splices the handlers and the ISDID/ID pair in at index i. For "<TD class=x>"
                    ' the result starts "<TD unselectable=..." and the original " class=x>"
                    ' follows the ID.
                    Me._tagPreviewHTML = _tagHTML.Substring(0, i) & event_string & _
                      "ISDID=""" & Me.ID & """ ID=""" & Me.ID & """" & _
                          _tagHTML.Substring(i)
                  Else
                    Dim destination_string As String
                    Dim event_string2 As String = ""
                    destination_string = ""
                    ' In a non-selectable editor the cell still gets an ID, but its handlers
                    ' cancel the mousedown bubble and return false for every other event.
                    event_string2 = " unselectable=""on"" " & _
                      "onmousedown=""" & destination_string & "window.event.cancelBubble=true;return false;"" " & _
                      "onmouseover=""return false;"" " & _
                      "onmouseup=""return false;"" " & _
                      "IGNOREonclick=""return false;"" "
                    Me._tagPreviewHTML = _tagHTML.Substring(0, i) & event_string2 & _
                      "ISDID=""" & Me.ID & """ ID=""" & Me.ID & """" & _
                          _tagHTML.Substring(i)
                  End If
                End If
              End If
            End If
            ' Set for every ID-able start tag, even when no preview text was produced above.
            Me.IsDirty = True
          End If
        End If

        If (Me._tagPreviewHTML = "") AndAlso _
            (Me.TagName <> "GEN:C") AndAlso _
            (Me.TagName <> "GEN:COMMENT") Then
          '
          ' We should add a visualization hook to this tag
          ' if it does not alrady have one.
          '
          If (Me.TagName = "SCRIPT") Then
            ' A SCRIPT start tag previews as "<!--" and its end tag as "//-->", so the script body
            ' sits inside an HTML comment in the preview.
            If IsStartTag Then
              Me._tagPreviewHTML = "<!--"
            Else
              Me._tagPreviewHTML = "//-->"
            End If
          Else
            If (Me.IsStartTag) Then
              Dim strSkipPreprocess As Boolean = False
              Dim strText As String
              If (Me.TagName = "IMG") Then
                strText = Me.Attribute("SRC")
                If (strText <> "") Then
                  ' The spacer image with any width other than "1" skips preprocessing entirely,
                  ' which leaves its preview empty.
                  If (strText = "../Images/space.gif") AndAlso (Me.Attribute("WIDTH") <> "1") Then
                    strSkipPreprocess = True
                  Else
                    Dim SrcText As String = strText.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
                    ' Only a bare relative src is rewritten. "images/a.gif" qualifies, while
                    ' "../a.gif", "/a.gif", "\a.gif" and anything with a colon, such as "http:" or
                    ' "C:", do not.
                    If (SrcText.IndexOf(":") < 0 AndAlso Not SrcText.StartsWith("/") AndAlso Not SrcText.StartsWith("\") AndAlso Not SrcText.StartsWith(".")) Then
                      'We need to create a fileID out of current name and
                      'replace the src attribute with a modified value

                      ' Split the full path of the file into its component paths.
                      Dim IndexOfSlash As Integer = Editor.FullFilePath.LastIndexOf("\")

                      Dim currPath As String = ""
                      ' If the editor path has no backslash after its first character, the src is
                      ' left alone and the tag goes through normal preprocessing.
                      If (IndexOfSlash > 0) Then
                        currPath = Editor.FullFilePath.Substring(0, IndexOfSlash)

                        ' Concatanate with relative path of image to get full path
                        strText = currPath & "\" & strText
                        ' For example, with FullFilePath "C:\Site\Pages\Home.aspx" and src
                        ' "img/a.gif", the path becomes "C:\Site\Pages\img\a.gif".
                        strText = strText.Replace("/", "\")

                        Dim UCTagHTML As String = _tagHTML.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
                        Dim IndexOfSrcText As Integer = UCTagHTML.IndexOf("SRC=")
                        If (IndexOfSrcText >= 0) Then
                          ' The search starts one character past "SRC=", skipping the opening
                          ' quote, so the next quote found is taken as the closing one.
                          Dim lastIndexOfQuotesAfterSrcString As Integer = UCTagHTML.IndexOf("""", IndexOfSrcText + "SRC=".Length + 1)

                          If lastIndexOfQuotesAfterSrcString >= 0 Then
                            ' Everything from "SRC=" through the closing quote is replaced with a
                            ' lowercase src attribute holding the absolute path. The text before
                            ' and after is kept unchanged.
                            Dim NewImgTag As String = _tagHTML.Substring(0, IndexOfSrcText) & "src=""" & strText & """" & _tagHTML.Substring(lastIndexOfQuotesAfterSrcString + 1)
                            Me._tagPreviewHTML = PreprocessHTMLTag(NewImgTag)
                            ' If no closing quote is found, this flag stays false and the
                            ' unmodified tag is preprocessed instead.
                            strSkipPreprocess = True
                          End If
                        End If
                      End If
                    End If
                  End If
                End If
              End If

              If Not strSkipPreprocess Then
                Me._tagPreviewHTML = Me.PreprocessHTMLTag(Me._tagHTML)
              End If
            Else
              ' preview text of a closing tag is just the close tag text
              Me._tagPreviewHTML = _tagHTML
            End If
          End If
        End If
      End Sub

      ''' <summary>
      ''' Sets AppendedLayoutHTML and writes either the raw tag text or, when this item's ID equals
      ''' IDToOverride, the caller's replacement HTML. The preview text is never used here.
      ''' </summary>
      Public Overrides Sub AppendLayoutHTML(ByRef builder As StringBuilder, Optional ByVal IDToOverride As String = "", Optional ByRef HTMLToOverride As String = "")
        Me.AppendedLayoutHTML = True
        If Me.ID = IDToOverride Then
          builder.Append(HTMLToOverride)
        Else
          builder.Append(_tagHTML)
        End If
      End Sub

#End Region

#Region "TagHTML Property"

      ''' <summary>
      '''   Returns the raw HTML text for the tag.
      ''' </summary>		
      Public ReadOnly Property TagHTML() As String
        Get
          Return _tagHTML
        End Get
      End Property

#End Region

#Region "TagPreviewHTML Property"

      ''' <summary>
      '''   Returns the Preview HTML text for the tag.
      ''' </summary>		
      Protected Property TagPreviewHTML() As String
        Get
          Return _tagPreviewHTML
        End Get
        Set(ByVal Value As String)
          _tagPreviewHTML = Value
        End Set
      End Property

#End Region

#Region "TagGENPreviewHTML Property"
      ''' <summary>
      '''   Returns the Genenarated preview HTML text for the tag.
      ''' </summary>		
      Public ReadOnly Property TagGENPreviewHTML() As String
        Get
          Return _tagGENPreviewHTML
        End Get
      End Property
#End Region


      ''' <summary>
      '''   Defines whether a tag can be selected by the user, or 
      '''   is part of the LayoutTextBuilder
      ''' </summary>
      Public Overloads Overrides ReadOnly Property IsSelectable() As Boolean
        Get
          '
          '	Do not include end tags or SCRIPT tags for selection
          '
          If (Me.IsStartTag = False) Then
            Return False
          End If

          ' NAME links the tag to a compositor in the editor's component binding. A named tag with
          ' no compositor returns from inside this block, so only unnamed tags, or tags whose
          ' compositor exists, reach the Select below.
          Dim componentName As String = Me.Attribute("NAME")
          Dim groupCdf As ComponentAttributeGroup = Nothing
          If componentName <> "" Then
            groupCdf = PagePropertiesPageUtils.GetCompositor(Me.Editor.ComponentBinding, componentName)
            ' ViewAllButton is never selectable, whether or not a compositor exists.
            If (componentName = "ViewAllButton") Then
              Return False
            End If
            If IsNothing(groupCdf) Then
              '   
              ' FieldFilterLabel is allowed to be generated for the purposes of displaying who is currently
              ' being filtered on.
              '
              If (componentName.StartsWith("FieldFilterLabel")) Then
                Return True
              End If
              If IsNothing(groupCdf) Then
                'Restrict the selection of the field formatter in runtime
                'by breaking down this big OrElse clause and disabling the field formatter 
                Select Case Me.TagName
                  Case "GEN:FIELDLABEL"
                    Return False
                End Select
                Return True
              End If
            Else
              '
              ' Return false for components that are marked hidden.
              '
              If (groupCdf.IsPassthroughAttributePresent("Visible", True)) Then
                Dim isVisible As String = groupCdf.GetPassthroughAttribute("Visible", True)
                If (isVisible.ToUpper(System.Globalization.CultureInfo.InvariantCulture) = "FALSE") Then
                  Return False
                End If
              End If
            End If
          End If
          Select Case Me.TagName
            Case "TD", "TH"
              Return True
            Case "GEN:PAGINGCONTROL"
              ' The match ignores case, so any path ending in ".ascx" is
              ' selectable.
              Return Me.Editor.FullFilePath.EndsWith(".ASCX", StringComparison.OrdinalIgnoreCase)
            Case "GEN:MENU"
              ' A named tag reaching this line always has a compositor, so a named GEN:MENU
              ' returns true. An unnamed one leaves the Select and returns false.
              If (componentName <> "") Then
                Return Not (IsNothing(groupCdf))
              End If
            Case "GEN:HEADER", "GEN:GROUP", "GEN:INSERT", "GEN:TEMPLATE", _
                "GEN:ITEMTEMPLATE", "GEN:ALTERNATINGITEMTEMPLATE"
              'do not allow to duplicate header, group, insert and templates from web forms

              Return False
            Case Else
              ' Any other GEN: tag is selectable, while plain HTML tags other than TD/TH without a
              ' NAME are not.
              If (Me.TagName.StartsWith("GEN:")) Then
                Return True
              End If
          End Select

          Return False
        End Get
      End Property

      ''' <summary>
      ''' Replaces only the first case-insensitive match of searchString in previewString, keeping
      ''' the original casing of the surrounding text. For example, "abcDEF" with search "cd" and
      ''' replacement "Z" gives "abZEF". A missing match leaves the string unchanged.
      ''' </summary>
      Private Sub ReplaceASPString(ByRef previewString As String, _
                                   ByVal searchString As String, _
                                   ByVal replacementString As String)
        Dim comparablePreviewHTML As String = previewString.ToUpper(System.Globalization.CultureInfo.InvariantCulture)

        Dim startIndexOfDataItemName As Integer = comparablePreviewHTML.IndexOf(searchString.ToUpper(System.Globalization.CultureInfo.InvariantCulture))
        If startIndexOfDataItemName >= 0 Then
          Dim prefix As String = ""
          Dim suffix As String = ""
          If startIndexOfDataItemName > 0 Then
            prefix = previewString.Substring(0, startIndexOfDataItemName)
          End If

          ' When the match ends exactly at the end of the string, the suffix stays empty instead
          ' of calling Substring past the end.
          If startIndexOfDataItemName + searchString.Length <= comparablePreviewHTML.Length - 1 Then

            suffix = previewString.Substring(startIndexOfDataItemName + searchString.Length)
          End If

          previewString = prefix & replacementString & suffix
        End If
      End Sub

      ''' <summary>
      ''' Maps the editor's file path to its source-code path through GetFilePathToSourceCode and
      ''' checks whether that file exists on disk.
      ''' </summary>
      Private Function DoesCodeBehindFileExists() As Boolean
        Dim sourcecodepath As String
        Dim sourcepath As String = Me.Editor._fullFilePath
        sourcecodepath = Me.Editor.GetFilePathToSourceCode(sourcepath)
        If File.Exists(sourcecodepath) Then
          Return True
        Else
          Return False
        End If
      End Function

      Private Function IsGenControlConfigured(ByVal groupName As String) As Boolean
        If Me.Editor.ComponentBinding.IsCompositorExisting(groupName) Then
          Return True
        End If
        Return False
      End Function

      ''' <summary>
      ''' Does nothing when the group has no compositor, even if saving was requested. Otherwise it
      ''' removes the group and can write the whole binding to the CDF file named after the
      ''' template.
      ''' </summary>
      Private Sub RemoveCompositor(ByVal groupName As String, Optional ByVal saveCbfToDisk As Boolean = False)
        If Me.Editor.ComponentBinding.IsCompositorExisting(groupName) Then
          Me.Editor.ComponentBinding.RemoveCompositor(groupName)
          If saveCbfToDisk Then
            Dim CDFFilePath As String = CommonUtils.GetCDFNameFromTemplateName(Me.Editor._fullFilePath)
            Me.Editor.ComponentBinding.PrintToFile(CDFFilePath)
          End If
        End If
      End Sub
      ''' <summary>
      ''' Returns the thumbnail path already wrapped in double quotes. The thumbnail for the tag's
      ''' Template attribute is resolved against the designer path. The shared no-image thumbnail is
      ''' used when the attribute is missing or empty, or when the resolved file does not exist.
      ''' </summary>
      Private Function GetImagePath() As String
        Dim strImagePath As String = ""
        Dim strPanelTemplateName As String = ""
        '
        ' this method is called once for each template tag.
        ' Also "tagHTML" could change for each Template tag.
        strPanelTemplateName = Me.Editor.GetHtmlAttrib("Template", TagHTML)

        If Not IsNothing(strPanelTemplateName) AndAlso strPanelTemplateName <> "" Then
          strImagePath = DesignTemplateHelper.GetThumbnailPath(strPanelTemplateName)
          strImagePath = FileUtils.GetFullPathFromRelativePath(CommonUtils.GetDesignerPath("", ""), strImagePath)
          If strImagePath <> "" AndAlso System.IO.File.Exists(strImagePath) Then
            strImagePath = """" & strImagePath & """"
          Else
            strImagePath = SharedUtils.GetNoImageThumbnailPath()
            strImagePath = """" & strImagePath & """"
          End If
        Else
          strImagePath = SharedUtils.GetNoImageThumbnailPath()
          strImagePath = """" & strImagePath & """"
        End If

        Return strImagePath
      End Function

    End Class

  End Class

#End If   ' If Not Page Then

End Namespace
