Imports System.IO
Imports GalvaVik.Designer.ComponentDefinitions

Namespace Designer

    ''' <summary>
    ''' One page the Application Wizard creates: its name, the folder it goes into under the
    ''' application, the page panel and the inner (table or record) panel it is built from, and the
    ''' menu entry that leads to it. The layout is written as Folder\Name.html with its component
    ''' definition Folder\Name.xml beside it.
    ''' </summary>
    Public Class PreDefinedPageProperties

        Private _PanelProps As PanelProperties = New PanelProperties()
        Private ReadOnly _PagePanelProps As PanelProperties = New PanelProperties()
        Private _DestinationLayoutPageName As String = ""
        Private _DestinationDirectory As String = ""
        Private _ApplicationSourceDirectory As String = ""
        Private _MenuName As String = ""
        Private _ForceInitialize As Boolean = False

        Public Sub New()
        End Sub

        ''' <summary>The inner panel: the table or record panel (or sign in/out panel) of the page.</summary>
        Public Property PanelProps() As PanelProperties
            Get
                Return _PanelProps
            End Get
            Set(ByVal Value As PanelProperties)
                _PanelProps = Value
            End Set
        End Property

        ''' <summary>The page panel the inner panel is merged into.</summary>
        Public ReadOnly Property PagePanelProps() As PanelProperties
            Get
                Return _PagePanelProps
            End Get
        End Property

        ''' <summary>The page name without extension, e.g. "ShowOrdersTable".</summary>
        Public Property DestinationLayoutPageName() As String
            Get
                Return _DestinationLayoutPageName
            End Get
            Set(ByVal Value As String)
                _DestinationLayoutPageName = Value
            End Set
        End Property

        ''' <summary>The page's folder relative to the application, e.g. "Orders".</summary>
        Public Property DestinationDirectory() As String
            Get
                Return _DestinationDirectory
            End Get
            Set(ByVal Value As String)
                _DestinationDirectory = Value
            End Set
        End Property

        Public Property ApplicationSourceDirectory() As String
            Get
                Return _ApplicationSourceDirectory
            End Get
            Set(ByVal Value As String)
                _ApplicationSourceDirectory = Value
            End Set
        End Property

        Public ReadOnly Property DestinationLayoutPageDirectory() As String
            Get
                Return Path.Combine(_ApplicationSourceDirectory, _DestinationDirectory)
            End Get
        End Property

        Public ReadOnly Property DestinationLaoutPageFullPath() As String
            Get
                Return Path.Combine(DestinationLayoutPageDirectory, _DestinationLayoutPageName & ".html")
            End Get
        End Property

        Public ReadOnly Property DestinationCDFFullPath() As String
            Get
                Return Path.Combine(DestinationLayoutPageDirectory, _DestinationLayoutPageName & ".xml")
            End Get
        End Property

        ''' <summary>The address the page's menu entry leads to: "../Orders/ShowOrdersTable.aspx".</summary>
        Public ReadOnly Property RedirectURL() As String
            Get
                Return "../" & _DestinationDirectory & "/" & _DestinationLayoutPageName & ".aspx"
            End Get
        End Property

        ''' <summary>The text of the page's menu entry; "" when the page has none.</summary>
        Public Property MenuName() As String
            Get
                Return _MenuName
            End Get
            Set(ByVal Value As String)
                _MenuName = Value
            End Set
        End Property

        ''' <summary>Set when the page must be read again from the application before it is shown.</summary>
        Public Property ForceInitialize() As Boolean
            Get
                Return _ForceInitialize
            End Get
            Set(ByVal Value As Boolean)
                _ForceInitialize = Value
            End Set
        End Property

        ''' <summary>
        ''' True when the page was changed outside the wizard since it was generated: its layout
        ''' no longer matches the checksum its component definition holds (or is marked
        ''' CUSTOMIZED). A page not written yet, or written without a checksum, is not read-only.
        ''' </summary>
        Public ReadOnly Property IsReadOnly() As Boolean
            Get
                If Not File.Exists(DestinationLaoutPageFullPath) OrElse Not File.Exists(DestinationCDFFullPath) Then
                    Return False
                End If
                Dim cdf As New ComponentDefinition(DestinationCDFFullPath)
                If Not cdf.IsSelfAttributeExisting("CheckSum") Then
                    Return False
                End If
                Return cdf.GetSelfAttribute("CheckSum") <> PredefinedPageManger.GetCheckSum(File.ReadAllText(DestinationLaoutPageFullPath))
            End Get
        End Property

    End Class

End Namespace
