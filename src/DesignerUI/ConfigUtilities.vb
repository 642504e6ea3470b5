' Shared helpers for the designer window. Shared fields behind properties hold the current
' project, site and settings controls for the whole process. ResolveUrl loads a menu XML file and
' uses CurrentProject and GetUrl to pick the child whose type contains a page name. It then points
' relative URLs into the designer's Html folder and passes the result through ReplaceVersionToken.
' The other routines create, find, add or refresh controls, and those that read
' Main.MainForm.Instance return early while it is Nothing.
Imports System.Xml

Imports BaseClasses.Utils
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class ConfigUtilities
  Friend Shared CurrentProjectField As PagePropertiesControl = Nothing

  Friend Shared CurrentSiteField As PageEditorControl = Nothing
  Friend Shared ServerInfo As TypedTreeNode = Nothing
  Friend Shared Log As StartPageControl = Nothing
  ''' <summary>
  ''' ReplaceVersionToken swaps this token for the running major.minor.build version inside resolved
  ''' URLs.
  ''' </summary>
  Friend Shared VersionPlaceholder As String = "${Version Number}"
  Friend Shared CurrentSettingsField As FieldEditor.TableSettingsPage = Nothing

  Friend Shared Property ActiveProject() As PagePropertiesControl
    Get
      Return CurrentProjectField
    End Get
    Set(ByVal Value As PagePropertiesControl)
      CurrentProjectField = Value
    End Set
  End Property

  Friend Shared Property CurrentSite() As PageEditorControl
    Get
      Return CurrentSiteField
    End Get
    Set(ByVal Value As PageEditorControl)
      CurrentSiteField = Value
    End Set
  End Property

  Friend Shared Property CurrentSettings() As FieldEditor.TableSettingsPage
    Get
      Return CurrentSettingsField
    End Get
    Set(ByVal Value As FieldEditor.TableSettingsPage)
      CurrentSettingsField = Value
    End Set
  End Property

#Region "Version"

  ''' <summary>
  ''' Returns the InnerText of the first direct child whose name is exactly "type", or Nothing when
  ''' there is none; ResolveUrl treats it as the page type.
  ''' </summary>
  Friend Shared Function CurrentProject(ByVal menuNode As XmlNode) As String
    Dim pageType As String
    If menuNode.HasChildNodes Then
      Dim childNode As XmlNode
      Dim ChildNodes As XmlNodeList = menuNode.ChildNodes
      For Each childNode In ChildNodes
        If childNode.Name.Equals("type") Then
          pageType = childNode.InnerText
          Exit For
        End If
      Next
    End If
    Return pageType
  End Function

  ''' <summary>
  ''' Same scan as CurrentProject but for a child named "url"; returns an empty string rather than
  ''' Nothing when there is none.
  ''' </summary>
  Friend Shared Function GetUrl(ByVal menuNode As XmlNode) As String
    If menuNode.HasChildNodes Then
      Dim childNode As XmlNode
      Dim ChildNodes As XmlNodeList = menuNode.ChildNodes
      For Each childNode In ChildNodes
        If childNode.Name.Equals("url") Then
          Return (childNode.InnerText)
        End If
      Next
    End If
    Return ""
  End Function

  ''' <summary>
  ''' The xpath is "/" &amp; nodeValue, so the file's document element must carry that name. Each
  ''' child whose type contains pageName overwrites pageUrl, so the last match wins, and sets
  ''' exactMatch True. With no match, exactMatch keeps the caller's value and the result is "".
  ''' </summary>
  Friend Shared Function ResolveUrl(ByVal xmlFileName As String, ByVal nodeValue As String, ByVal pageName As String, ByRef exactMatch As Boolean) As String
    Dim xpath As String = "" & "/" & nodeValue
    Dim doc = New XmlDocument
    doc.Load(xmlFileName)
    Dim rootNode As XmlNode = doc.SelectSingleNode(xpath)
    Dim xmlNodeList As XmlNodeList = rootNode.ChildNodes

    Dim pageType As String
    Dim pageUrl As String = ""
    Dim xmlNode As XmlNode
    For Each xmlNode In xmlNodeList
      pageType = CurrentProject(xmlNode)
      ' Substring test ignoring case: pageName "edit" matches a type of "RecordEditPage".
      If StringUtils.InvariantUCase(pageType).IndexOf(StringUtils.InvariantUCase(pageName)) >= 0 Then
        pageUrl = GetUrl(xmlNode)
        ' A URL containing HTTP anywhere is kept as is; "help/start.html" becomes the designer
        ' Html folder & "/help/start.html".
        If StringUtils.InvariantUCase(pageUrl).IndexOf(StringUtils.InvariantUCase("HTTP")) < 0 Then
          pageUrl = SharedUtils.GetDesignerPath("DesignerUI", "Html") & "/" & pageUrl
        End If
        exactMatch = True
      End If
    Next xmlNode

    ' let's replace if there is a version number token present
    pageUrl = ReplaceVersionToken(pageUrl)

    Return pageUrl
  End Function

  Friend Shared Function ReplaceVersionToken(ByVal s As String) As String
    If (IsNothing(s) OrElse s = "") Then
      Return s
    End If
    Dim idx As Integer
    idx = StringUtils.InvariantUCase(s).IndexOf(StringUtils.InvariantUCase(VersionPlaceholder))
    ' The index only decides whether to substitute; Replace then swaps every occurrence, e.g.
    ' "docs/${Version Number}/x.html" gets the version text in the middle.
    If (idx >= 0) Then
      Dim Version As String = SharedUtils.GetVersionMajorMinorBuild()
      s = s.Replace(VersionPlaceholder, Version)
    End If
    Return (s)
  End Function

#End Region

#Region "Designer Output Window"

  Friend Shared Sub OpenInitialPage()
    WebBrowserUtils.Browse(SharedUtils.GetDesignerPath("DesignerUI", "Html") & "\Initialize.html")
  End Sub

#End Region

#Region "Design workspace pages"

  ''' <summary>
  ''' A new work area for a tab of the design workspace, named so EnsureWorkArea recognises it.
  ''' </summary>
  Friend Shared Function CreatePageForApplicationWorkArea() As ApplicationWorkAreaControl
    Dim workArea As New ApplicationWorkAreaControl()
    workArea.Name = DesignWorkspace.WorkAreaControlName
    workArea.Dock = DockStyle.Fill
    Return workArea
  End Function

  ''' <summary>
  ''' The control of that name anywhere in the main window, or Nothing.
  ''' </summary>
  Friend Shared Function FindPage(ByVal pageName As String) As Control
    If IsNothing(Main.MainForm.Instance) Then
      Return Nothing
    End If
    ' The True argument searches nested controls too; when several share the name, the first found
    ' is returned.
    Dim found As Control() = Main.MainForm.Instance.Controls.Find(pageName, True)
    If found.Length = 0 Then
      Return Nothing
    End If
    Return found(0)
  End Function

  ''' <summary>
  ''' Puts a source page on the Source tab of the main window's page properties, in place of what
  ''' the tab held, unless it already shows one.
  ''' </summary>
  Friend Shared Sub CreatePagePagePropertiesSourcePage()
    If IsNothing(Main.MainForm.Instance) OrElse IsNothing(Main.MainForm.Instance.objPagePropertiesTabControl) Then
      Return
    End If
    Dim sourceTab As Crownwood.DotNetMagic.Controls.TabPage = Main.MainForm.Instance.objPagePropertiesTabControl.tabpageSource
    ' Testing only the first control is enough to stop repeated calls from replacing an existing
    ' source page.
    If sourceTab.Controls.Count > 0 AndAlso TypeOf sourceTab.Controls(0) Is PagePropertiesSourcePage Then
      Return
    End If
    Dim sourcePage As New PagePropertiesSourcePage()
    sourcePage.Dock = DockStyle.Fill
    ' Suspending layout lets the tab lay out once after Clear and Add, not after each change.
    sourceTab.SuspendLayout()
    sourceTab.Controls.Clear()
    sourceTab.Controls.Add(sourcePage)
    sourceTab.ResumeLayout()
  End Sub

  ''' <summary>
  ''' Gives the page's code-behind editor its type and member drop-down list, docked above the
  ''' source, once.
  ''' </summary>
  Friend Shared Sub SetUpComboBoxesOnPage(ByVal page As PageEditorControl)
    ' This guard keeps repeated calls from adding another drop-down to SourcePanel.
    If Not IsNothing(page.TypeMemberDropDown) Then
      Return
    End If
    page.TypeMemberDropDown = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.TypeMemberDropDownList()
    page.TypeMemberDropDown.DropDownStyle = ComboBoxStyle.DropDownList
    page.TypeMemberDropDown.Dock = DockStyle.Top
    page.SourcePanel.Controls.Add(page.TypeMemberDropDown)
  End Sub

  ''' <summary>
  ''' Reads the application's code into every code telescope of the main window again.
  ''' </summary>
  Friend Shared Sub ImportDesignerCodeTelescope()
    If IsNothing(Main.MainForm.Instance) Then
      Return
    End If
    RefreshCodeTelescopes(Main.MainForm.Instance)
  End Sub

  Private Shared Sub RefreshCodeTelescopes(ByVal parent As Control)
    ' Depth-first walk; a telescope's own children are not searched, so nested telescopes inside
    ' one are not refreshed.
    For Each child As Control In parent.Controls
      If TypeOf child Is CodeTelescopeControl Then
        CType(child, CodeTelescopeControl).RefreshView()
      Else
        RefreshCodeTelescopes(child)
      End If
    Next
  End Sub

#End Region

End Class
End Namespace
