' Holds the state of an HTML page preview shown in a WebBrowser: temp file naming, the content and
' its source editor, and which context and goto menus apply. The properties read and write Friend
' fields directly, so both routes reach the same state. Its preview procedures and browser event
' handlers return immediately and change nothing.
Imports System.Text
Imports System.Windows.Forms

Namespace DesignerUI
Partial Class PagePreviewControl
	Inherits UserControl

  ''' <summary>
  ''' Preview files are named prefix &amp; page &amp; suffix, e.g.
  ''' "%isd_page_preview%_Default.preview.html", which PreviewFilePattern also matches when
  ''' searching a folder.
  ''' </summary>
  Friend Const PreviewFilePrefix As String = "%isd_page_preview%_"
  Friend Const PreviewFileSuffix As String = ".preview.html"
  Friend Const PreviewFilePattern As String = "*.preview.html"
  ''' <summary>
  ''' Being WithEvents, the Handles clauses below follow whatever WebBrowser is assigned here and
  ''' leave the previous one.
  ''' </summary>
  Private WithEvents BrowserField As WebBrowser

  Friend IsPending As Boolean
  Friend IsReadyField As Boolean
  Friend PreviewPathField As String
  Friend FileNameField As String
  Friend ContentField As String
  Friend SourceField As Editing.HtmlEditor
  ''' <summary>
  ''' The ampersand makes H the access key in both labels, so switching the text keeps Alt+H.
  ''' </summary>
  Friend Const ShowHtmlText As String = "Show &HTML"
  Friend Const HideHtmlText As String = "Hide &HTML"
  Friend MainMenu As MenuStrip
  ''' <summary>
  ''' Shadows hides the inherited ContextMenu with a MenuStrip; code holding this as a Control still
  ''' reaches the base member.
  ''' </summary>
  Friend Shadows ContextMenu As MenuStrip
  Friend ContextMenuKindField As ContextMenuType
  Friend GotoMenuKindField As GotoMenuType

  Friend Enum ContextMenuType
    None
    PagePreview
    MenuPreview
    StartPagePreview
  End Enum

  Friend Enum GotoMenuType
    None
    GotoCode
    GotoDocs
    GotoCCW
  End Enum

#Region "Class Properties"

  Friend Property UserInterface() As Editing.HtmlEditor
    Get
      Return SourceField
    End Get
    Set(ByVal Value As Editing.HtmlEditor)
      SourceField = Value
    End Set
  End Property

  Friend Property TempFileUrl() As String
    Get
      Return FileNameField
    End Get
    Set(ByVal Value As String)
      FileNameField = Value
    End Set
  End Property ' TempFileUrl

  Friend Property Content() As String
    Get
      Return ContentField
    End Get
    Set(ByVal Value As String)
      ContentField = Value
    End Set
  End Property ' Content

  Friend Property ReservedText() As String
    Get
      ' this should not be called. just use the TempFileUrl instead
      Debug.Assert(False)
      Return Nothing
    End Get
    Set(ByVal Value As String)
      ' this should not be called. just use the Content instead
      Debug.Assert(False)
    End Set
  End Property ' ReservedText

  ''' <summary>
  ''' Always True; being Shared, it needs no instance.
  ''' </summary>
  Friend Shared ReadOnly Property AutoUpdate() As Boolean
    Get
      Return True
    End Get
  End Property ' AutoUpdate

#End Region

#Region "Class Procedures"

  Friend Sub ProcessPreview(ByRef html As String, Optional ByVal saveStaticCopy As Boolean = True)
    Return

  End Sub ' ProcessPreview

  ''' <summary>
  ''' Converts to a String for the other overload; htmlString is a local, so nothing written back
  ''' through ByRef reaches the StringBuilder.
  ''' </summary>
  Friend Sub ProcessPreview(ByRef html As StringBuilder, Optional ByVal saveStaticCopy As Boolean = True)
    Dim htmlString As String = html.ToString()
    ProcessPreview(htmlString, saveStaticCopy)
  End Sub ' ProcessPreview

  ''' <summary>
  ''' Shadows Control.Refresh: only calls made through a PagePreviewControl reference land here,
  ''' while calls through a Control reference run the base Refresh.
  ''' </summary>
  Friend Shadows Sub Refresh()
    Return
  End Sub

#End Region

  Friend ReadOnly Property CurrentContextMenuKind() As ContextMenuType
    Get
      Return ContextMenuKindField
    End Get
  End Property

  Friend ReadOnly Property CurrentGotoMenuKind() As GotoMenuType
    Get
      Return GotoMenuKindField
    End Get
  End Property

  ''' <summary>
  ''' Read-only here, but IsReadyField is Friend, so code in the assembly can still set it.
  ''' </summary>
  Friend ReadOnly Property IsReady() As Boolean
    Get
      Return IsReadyField
    End Get
  End Property

#Region "Context Menu Handlers"

  Friend Function IsPreviewAvailable() As Boolean
    ' Nothing converts to False for a Boolean, so this reports no preview.
    Return Nothing
  End Function ' IsPreviewAvailable

  Friend Sub ContextMenuKind(ByVal menuType As ContextMenuType)
    Return
  End Sub

  Friend Shared Sub ResetState()
    Return
  End Sub 'ResetState

  Friend Shared Sub ReleaseResources()
    Return
  End Sub 'ReleaseResources

  Friend Sub RefreshLayout()
    Return
  End Sub

  Friend Sub ApplyTheme()
    Return
  End Sub

  Friend Sub ShowPreview()
    Return
  End Sub

  Friend Sub HidePreview()
    Return
  End Sub

  Friend Sub GotoMenuKind(ByVal menuType As GotoMenuType)
    Return
  End Sub

  Friend Enum GotoItemType
    PageClass
    TableControlClass
    BaseTableControlClass
    RecordControlClass
    BaseRecordControlClass
  End Enum

  Friend Enum GotoItemAction
    Edit
    View
    Insert
    CCW
  End Enum

  Friend Class GotoItemInfo
    Friend CustomizationType As GotoItemType
    Friend ClassName As String
    Friend MethodName As String
    Friend ItemAction As GotoItemAction
    Friend ItemName As String
    Friend ItemKind As String
    Friend Sub New(ByVal vcustomizationType As GotoItemType, ByVal vClassName As String, ByVal vMethodName As String, ByVal vItemAction As GotoItemAction, ByVal vItemName As String, ByVal vItemType As String)
      Return
    End Sub 'New
  End Class

#End Region

#Region "Event Handlers"

  Private Enum ToggleState
    Hidden
    Shown
  End Enum

  Private Sub BrowserField_Navigating(ByVal eventSender As Object, ByVal eventArgs As WebBrowserNavigatingEventArgs) Handles BrowserField.Navigating
    Return
  End Sub

  Private Sub BrowserField_Navigated(ByVal eventSender As Object, ByVal eventArgs As WebBrowserNavigatedEventArgs) Handles BrowserField.Navigated
    Return
  End Sub


  Private Sub BrowserField_DocumentCompleted(ByVal eventSender As Object, ByVal eventArgs As WebBrowserDocumentCompletedEventArgs) Handles BrowserField.DocumentCompleted
    Return
  End Sub

#End Region

End Class
End Namespace
