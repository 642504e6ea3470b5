' Builds a predefined page or user control on disk as an HTML layout plus an XML component
' definition beside it, sharing directory and page name. The constructors may load an existing
' definition; Process creates one through BindSelf only when none is held. Process renders the
' outer page panel and an optional inner panel through PanelBuilder, merges them and sets the
' title. It writes the HTML before the XML because the checksum stored in the XML comes from that
' HTML. Sign-in and sign-out templates also update application-wide settings, and UpdatePage
' rebuilds the inner panel properties from a record, reporting any failure as False.
#Region " Imports "

Imports System
Imports GalvaVik.Designer.SchemaManagement
Imports System.IO
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.SchemaManagement.StatusMessage
Imports GalvaVik.DesignerUI.PageBuilder
Imports System.Web.UI
Imports System.Web.UI.WebControls

#End Region

Namespace Designer

    Public Class PreDefinedPageBuilder
        Inherits HTMLUpdator

#Region " Class Member Declarations "

        ''' <summary>
        ''' Page-level settings read by almost every method. Process and UpdatePage check for
        ''' Nothing, while the private helpers assume it is set.
        ''' </summary>
        Private _PreDefinedPageProps As PreDefinedPageProperties
        Private _ReportStatusProc As StatusMessage.ReportStatusCallBack

        ''' <summary>
        ''' The component definition being built. Nothing means BindSelf will create a fresh one on
        ''' the next Process.
        ''' </summary>
        Private _CdfComponent As ComponentDefinition
        ''' <summary>
        ''' Set by WriteTemplate from the HTML it writes and read by WriteCDF. It stays Nothing
        ''' until a template has been written.
        ''' </summary>
        Private _CheckSum As String = Nothing


#End Region

#Region " Properites "

        Public Property PreDefinedPageProps() As PreDefinedPageProperties
            Get
                Return _PreDefinedPageProps
            End Get
            Set(ByVal Value As PreDefinedPageProperties)
                _PreDefinedPageProps = Value
            End Set
        End Property

        Public Property ReportStatusProc() As StatusMessage.ReportStatusCallBack
            Get
                Return _ReportStatusProc
            End Get
            Set(ByVal Value As StatusMessage.ReportStatusCallBack)
                _ReportStatusProc = Value
            End Set
        End Property

        Private Property CdfComponent() As ComponentDefinition
            Get
                Return _CdfComponent
            End Get
            Set(ByVal Value As ComponentDefinition)
                _CdfComponent = Value
            End Set
        End Property

        Private Property CheckSum() As String
            Get
                Return _CheckSum
            End Get
            Set(ByVal Value As String)
                _CheckSum = Value
            End Set
        End Property

#End Region

#Region " Constructor "

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal predefinedPageProps As PreDefinedPageProperties, ByVal reportStatusProc As StatusMessage.ReportStatusCallBack)
            ' Keeps any existing definition file, so a later Process edits the loaded definition
            ' instead of rebuilding it.
            Me.New(predefinedPageProps, False, reportStatusProc)
        End Sub

        Public Sub New(ByVal predefinedPageProps As PreDefinedPageProperties, ByVal overwriteCDF As Boolean, ByVal reportStatusProc As StatusMessage.ReportStatusCallBack)
            Me.New()
            Me.PreDefinedPageProps = predefinedPageProps
            Me.ReportStatusProc = reportStatusProc

            ' The path comes from the properties set just above, e.g. directory "C:\App\Orders"
            ' and page "AddOrder" give "C:\App\Orders\AddOrder.xml".
            Dim xmlPath As String = Me.GetDestinationLayoutFilePath("xml")
            ' When overwriteCDF is True the file is ignored and CdfComponent stays Nothing.
            ' BindSelf then builds a new definition, which WriteCDF later writes over the old
            ' file.
            If File.Exists(xmlPath) AndAlso Not overwriteCDF Then
                Me.CdfComponent = New ComponentDefinition(xmlPath)
            End If
        End Sub

#End Region

#Region " Updator "

        Public Overloads Sub Process()
            Me.Process(False)
        End Sub


        Public Overloads Sub Process(ByVal createPlaceHoldersOnly As Boolean)
            ' Without page properties there is nothing to build, so the call returns without
            ' writing anything.
            If Me.PreDefinedPageProps Is Nothing Then
                Return
            End If

            ' Check if the file is newly created or not
            Dim xmlPath As String = Me.GetDestinationLayoutFilePath("xml")
            ' A missing definition file means a new page. Any definition loaded by the constructor
            ' is dropped so BindSelf starts fresh, and both panel property sets are marked new.
            If Not File.Exists(xmlPath) Then
                Me.CdfComponent = Nothing ' start with a fresh CDF component.
                Me.PreDefinedPageProps.PagePanelProps.IsNew = True
                If Me.PreDefinedPageProps.PanelProps IsNot Nothing Then
                    Me.PreDefinedPageProps.PanelProps.IsNew = True
                End If
            End If

            ' Updating the sign in or sign out global options in web.config file as it required.
            ' The following operation is only required when it is one of the specific pre-defined templates selected for a page.
            If Me.PreDefinedPageProps.PanelProps IsNot Nothing Then
                ' Only the sign-in and sign-out templates touch application-wide settings, and
                ' they do so on every Process, not just for new pages.
                If Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Sign In" Then
                    Me.SetApplicationSignInPage()
                ElseIf Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Sign Out" Then
                    Me.SetApplicationSignOutPage()
                End If
            End If

            ' Set the component attribute values
            Me.BindSelf()
            ' Menu name and redirect URL are copied into the page panel properties so they are in
            ' place when the page panel builder is constructed from them below.
            Me.PreDefinedPageProps.PagePanelProps.MenuName = Me.PreDefinedPageProps.MenuName
            Me.PreDefinedPageProps.PagePanelProps.MenuRedirectURL = Me.PreDefinedPageProps.RedirectURL

            ' Prepare HTML for the complete page
            Dim pagePanelBuilder As New PanelBuilder(Me.PreDefinedPageProps.PagePanelProps, Me.CdfComponent)

            ' A user control is its panel alone, without the page layout around it.
            Dim pageHTML As String = If(Me.PreDefinedPageProps.PagePanelProps.PanelTemplateObj.PanelType = "UserControl", "", pagePanelBuilder.GetHTML())

            ' Prepare the inner HTML and merge with the page panel
            Dim panelHTML As String = ""
            ' The inner panel is rendered only when its template has a non-blank file path.
            ' Otherwise panelHTML stays empty and is passed to MergePanels as an empty string.
            If Me.PreDefinedPageProps.PanelProps IsNot Nothing AndAlso Me.PreDefinedPageProps.PanelProps.PanelTemplateObj IsNot Nothing AndAlso Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.FilePath IsNot Nothing AndAlso _
                Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.FilePath.Trim <> "" Then
                Dim innerPanelBuilder As New PanelBuilder(Me.PreDefinedPageProps.PanelProps, Me.CdfComponent)

                ' Placeholder mode asks the builder for placeholder markup instead of the full
                ' panel HTML.
                If createPlaceHoldersOnly Then
                    panelHTML = innerPanelBuilder.GetPlaceHolderHTML(Nothing)
                Else
                    panelHTML = innerPanelBuilder.GetHTML()
                End If
            End If

            pageHTML = PanelBuilder.MergePanels(pageHTML, panelHTML)

            ' Set the <title>~~Title~~</title> tag in the merged html
            ' Set the Title tag replacement as the text name of the page.
            Dim layoutFileName As String = Path.GetFileNameWithoutExtension(xmlPath)
            ' The title comes from the layout file name without extension, e.g. "AddOrder" for
            ' "...\AddOrder.xml".
            Dim mergedPageHtmlWithTitle As String = DesignTemplateHelper.SetElementValue(pageHTML, "Title", layoutFileName, -1)

            ' An empty result leaves the merged HTML unchanged instead of blanking the page.
            If mergedPageHtmlWithTitle <> "" Then
                pageHTML = mergedPageHtmlWithTitle
            End If

            ' Order matters here. WriteTemplate computes the checksum that WriteCDF stores, so
            ' reversing these calls would write the definition without the new checksum.
            Me.WriteTemplate(pageHTML)
            Me.WriteCDF()

            ' Flags are cleared only after both files are written. If either write throws, they
            ' keep their earlier values.
            Me.PreDefinedPageProps.PagePanelProps.IsNew = False
            Me.PreDefinedPageProps.PagePanelProps.Changed = False
            If Me.PreDefinedPageProps.PanelProps IsNot Nothing Then
                Me.PreDefinedPageProps.PanelProps.IsNew = False
                Me.PreDefinedPageProps.PanelProps.Changed = False
            End If
        End Sub

        Public Function RestoreRecordInfo(ByVal record As RecordInfo) As RecordInfo
            ' No special treatment is needed - just return the original object.
            Return record
        End Function

        ''' <summary>
        ''' Rebuilds the inner panel properties from the record and schema manager, then runs
        ''' Process. Missing page properties throw before the Try, and any exception inside it is
        ''' reported only as a False result. errorMessage and problematicStep are reset to empty
        ''' strings and stay that way.
        ''' </summary>
        Public Overloads Function UpdatePage(ByRef record As RecordInfo, ByRef schemeMgr As SchemaManagement.SchemaManager, ByRef errorMessage As String, ByRef problematicStep As String) As Boolean
            errorMessage = ""
            problematicStep = ""

            If PreDefinedPageProps Is Nothing Then
                Throw New InvalidOperationException("The builder cannot be called without initializing the page properties.")
            End If

            Dim isSuccessful As Boolean = True

            Try
                PreDefinedPageProps.PanelProps = PanelBuilder.InstantiatePanelProps(record, schemeMgr)

                Me.Process()
            Catch ex As Exception
                isSuccessful = False
            End Try

            Return isSuccessful
        End Function

#End Region

#Region " CDF Related Methods "

        ''' <summary>
        ''' Creates the definition only when none is held, so an existing or loaded definition is
        ''' not altered here. It derives name, text and description from the panel template type and
        ''' creates the component. It then adds header and footer compositors for pages and panel or
        ''' sign-in compositors for the inner panel.
        ''' </summary>
        Private Sub BindSelf()
            If Me.CdfComponent Is Nothing Then
                ' Create the "self" (the DIV tag) definition for the pre-defined template
                ' Set the compositor attributes for the self
                Dim preDefinedPageName As String = Me.PreDefinedPageProps.DestinationLayoutPageName
                ' Only the page panel type "UserControl" yields a user control; every other type
                ' yields "Page".
                Dim preDefinedPageType As String = If(Me.PreDefinedPageProps.PagePanelProps.PanelTemplateObj.PanelType = "UserControl", "UserControl", "Page")
                ' Path.GetFileName on a directory path returns its last folder, e.g.
                ' "C:\App\Orders" gives "Orders", so the template URL below becomes
                ' "Orders\AddOrder.html".
                Dim modifiedPageDirectory As String = Path.GetFileName(Me.PreDefinedPageProps.DestinationLayoutPageDirectory)
                Dim preDefinedTemplateUrl As String = modifiedPageDirectory & "\" & Me.PreDefinedPageProps.DestinationLayoutPageName & ".html"
                Dim tableName As String = ""
                Dim description As String
                Dim text As String

                If Me.PreDefinedPageProps.PanelProps IsNot Nothing Then
                    If Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.IsRecordPanel OrElse Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.IsTablePanel Then
                        ' Set the component attribute values
                        tableName = "Table"
                        If Me.PreDefinedPageProps.PanelProps.TablePropsList IsNot Nothing Then
                            tableName = DesignerUtilities.FormatDisplayName(Me.PreDefinedPageProps.PanelProps.TablePropsList.TableDef.GetTableName())
                        End If

                        ' For example, table "Orders" with "Edit One Record" gives description
                        ' "Edit Orders record page." and text "Edit Orders". The two
                        ' multiple-record types use the bare table name as text, and other panel
                        ' types leave both variables Nothing here.
                        If Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Add One Record" Then
                            description = "Add " & tableName & " record page."
                            text = "Add " & tableName
                        ElseIf Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Edit One Record" Then
                            description = "Edit " & tableName & " record page."
                            text = "Edit " & tableName
                        ElseIf Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Show One Record" Then
                            description = "Show " & tableName & " record page."
                            text = "Show " & tableName
                        ElseIf Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Edit Multiple Records" Then
                            description = "Edit " & tableName & " records page."
                            text = tableName
                        ElseIf Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Show Multiple Records" Then
                            description = "Show " & tableName & " records page."
                            text = tableName
                        End If
                    End If
                End If

                ' The title of a record or table panel names its table (as the text above).
                Dim panelTitle As String = text

                ' Set default description
                If Me.PreDefinedPageProps.PanelProps IsNot Nothing AndAlso Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Sign In" Then
                    description = "Sign In page."
                    text = "Sign In"
                ElseIf Me.PreDefinedPageProps.PanelProps IsNot Nothing AndAlso Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Sign Out" Then
                    description = "Sign out confirmation page."
                    text = "Sign Out"
                ElseIf Me.PreDefinedPageProps.PagePanelProps.PanelTemplateObj.PanelType = "Page" Then
                    ' The description comes from the inner panel's template, or is Nothing when
                    ' there is no inner panel.
                    description = If(Me.PreDefinedPageProps.PanelProps Is Nothing, Nothing, Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.Description)
                    ' For a plain page the text becomes the page name, while panelTitle keeps the
                    ' table-based text copied above, so the inner panel is still titled after its
                    ' table.
                    text = preDefinedPageName
                End If

                Me.CdfComponent = PanelBuilder.CreateComponent( _
                preDefinedPageName, _
                text, _
                preDefinedTemplateUrl, _
                modifiedPageDirectory, _
                preDefinedPageType, _
                description)
                ' A page carries the application's header and footer in its layout's places for them.
                If preDefinedPageType = "Page" Then
                    ' Header and footer compositors are added only for pages, not user controls.
                    CompositorHelper.CreateHeaderCompositor("PageHeader", DesignerUI.PageDesignerHelpers.HeaderHtmlPath, Nothing, False, Me.CdfComponent)
                    CompositorHelper.CreateFooterCompositor("PageFooter", DesignerUI.PageDesignerHelpers.FooterHtmlPath, Nothing, False, Me.CdfComponent)
                End If
                ' Record and table compositors need TablePropsList, so a record or table panel
                ' without it gets no panel compositors at all.
                If Me.PreDefinedPageProps.PanelProps IsNot Nothing AndAlso Me.PreDefinedPageProps.PanelProps.TablePropsList IsNot Nothing AndAlso _
                    (Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.IsRecordPanel OrElse Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.IsTablePanel) Then
                    PanelBuilder.AddPanelCompositors(Me.CdfComponent, Me.PreDefinedPageProps.PanelProps, panelTitle)
                ElseIf Me.PreDefinedPageProps.PanelProps IsNot Nothing AndAlso (Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Sign In" OrElse Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.PanelType = "Sign Out") Then
                    ' Sign-in and sign-out panels get compositors labelled with the text set
                    ' above, "Sign In" or "Sign Out".
                    PanelBuilder.AddSignInPanelCompositors(Me.CdfComponent, Me.PreDefinedPageProps.PanelProps, text)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes the merged HTML to the layout's .html path after recording a checksum of the form
        ''' hash-length, e.g. ending in "-1200" for 1200 characters, and creating any missing
        ''' directories.
        ''' </summary>
        Private Sub WriteTemplate(ByVal srcContent As String)
            Dim layoutPath As String = GetDestinationLayoutFilePath("html")

            ' Creating checksum for validating the integratity of the file when it is written back
            Me.CheckSum = srcContent.GetHashCode() & "-" & srcContent.Length

            ' Creates the layout directory if not exists
            Dim pageDirectoryName As String = Me.PreDefinedPageProps.DestinationLayoutPageDirectory
            ' Two directories are ensured: the layout page directory the file goes into, and the
            ' destination directory resolved under the application directory.
            Dim destinationDirectoryName As String = Path.Combine(ApplicationFunctions.GetApplicationDirectory, Me.PreDefinedPageProps.DestinationDirectory)

            If Not Directory.Exists(pageDirectoryName) Then
                Directory.CreateDirectory(pageDirectoryName)
            End If

            If Not Directory.Exists(destinationDirectoryName) Then
                Directory.CreateDirectory(destinationDirectoryName)
            End If

            CommonUtils.WriteTextFile(layoutPath, srcContent, False)
        End Sub

        ''' <summary>
        ''' Stores the checksum as a self attribute only when WriteTemplate has produced one, then
        ''' prints the whole definition to the .xml path. CdfComponent must already exist, which
        ''' Process ensures by calling BindSelf first.
        ''' </summary>
        Private Sub WriteCDF()
            If Me.CheckSum IsNot Nothing Then
                Me.CdfComponent.CreateOrUpdateSelfAttribute("CheckSum", Me.CheckSum)
            End If

            Dim xmlPath As String = Me.GetDestinationLayoutFilePath("xml")
            Me.CdfComponent.PrintToFile(xmlPath)
        End Sub

#End Region

#Region " Miscellaneous "

        ''' <summary>
        ''' The URL is built from the last folder name of the layout directory and the page name
        ''' with ".aspx", e.g. "Orders" and "SignIn.aspx". It goes into the application settings
        ''' and into the Login setting of Web.config, which the application and Tools > Configure
        ''' Start Page read.
        ''' </summary>
        Private Sub SetApplicationSignInPage()
            ' The same page URL goes to three settings calls, while the template setting takes the
            ' inner panel's template file path.
            Dim pageUrl As String = DesignerUtilities.CombinePath(Path.GetFileName(Me.PreDefinedPageProps.DestinationLayoutPageDirectory), Me.PreDefinedPageProps.DestinationLayoutPageName & ".aspx")
            Dim template As String = Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.FilePath
            ApplicationFunctions.SetSignInPage(pageUrl)
            DesignerContext.SetConfigValueKey6(pageUrl)
            ApplicationFunctions.SetSignInTemplate(template)
        End Sub

        ''' <summary>
        ''' Builds the same kind of page URL as the sign-in case but passes it only to the
        ''' signed-out page setting, with no extra configuration call.
        ''' </summary>
        Private Sub SetApplicationSignOutPage()
            Dim pageUrl As String = DesignerUtilities.CombinePath(Path.GetFileName(Me.PreDefinedPageProps.DestinationLayoutPageDirectory), Me.PreDefinedPageProps.DestinationLayoutPageName & ".aspx")
            Dim template As String = Me.PreDefinedPageProps.PanelProps.PanelTemplateObj.FilePath
            ApplicationFunctions.SetSignedOutPage(pageUrl)
            ApplicationFunctions.SetSignOutTemplate(template)
        End Sub

#End Region

#Region " Helper Methods "

        ''' <summary>
        ''' Joins directory, a backslash, page name, a dot and the extension, e.g. "html" gives
        ''' "C:\App\Orders\AddOrder.html".
        ''' </summary>
        Private Function GetDestinationLayoutFilePath(ByVal extention As String) As String
            Return PreDefinedPageProps.DestinationLayoutPageDirectory & "\" & PreDefinedPageProps.DestinationLayoutPageName & "." & extention
        End Function

#End Region

    End Class

End Namespace
