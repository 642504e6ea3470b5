' Builds the designer main window's menus in code, with the View, Database and Application menus
' filled by their own Build methods. The Code, Deploy and Help menus are filled lazily: each is
' wired with Handles to its top item's Click and appends its entries only on the first click. A
' "-" entry acts as a separator, and the order of each AddRange or Add sequence is the order shown
' to the user. The View menu's check marks come from DesignerSettings.Current. Menu items kept in
' fields are declared WithEvents, so the class can bind their Click events with Handles clauses.
Imports TSWizards
Imports CSharpUtilities

Imports CommonSupport
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.Main
Imports genghis.Windows.Forms

Namespace DesignerUI.Main
    Partial Friend Class MainForm
        Inherits Form

        ''' <summary>
        ''' The Deploy and Help item fields below stay Nothing until the first click on
        ''' DeployTopMenuItem or HelpTopMenuItem runs the matching builder; HowToDeployMenuItem and
        ''' CommonProblemsMenuItem come from BuildDeployMenu, and the help items from BuildHelpMenu.
        ''' </summary>
        Friend WithEvents HowToDeployMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents CommonProblemsMenuItem As genghis.Windows.Forms.CoolMenuItem
        ''' <summary>
        ''' BuildHelpMenu fills this item with its entries, not HelpTopMenuItem, and it also uses
        ''' this item's contents to tell whether the Help menu is already built.
        ''' </summary>
        Friend WithEvents HelpMenu As genghis.Windows.Forms.CoolMenuItem
        ''' <summary>
        ''' The Click events of this item and the next two trigger BuildCodeMenu, BuildDeployMenu
        ''' and BuildHelpMenu through their Handles clauses.
        ''' </summary>
        Friend WithEvents CodeTopMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents DeployTopMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents HelpTopMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents OnlineHelpMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents SearchKnowledgeBaseMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents GettingStartedMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents CustomizingApplicationMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ConfiguringComponentMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents CustomizingLayoutPagesMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents CustomizingGeneratedCodeMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents DeployingApplicationsMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents TroubleshootingApplicationsMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ExtendingCodeGeneratorMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ReferenceMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ApplicationMigrationMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ExtraHelpMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents TrainingVideosMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ContactSupportMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents TechnicalForumsMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents DownloadLocalCopyMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents DownloadPageStylesMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents BuyMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ActivateMenuItem As genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents AboutMenuItem As genghis.Windows.Forms.CoolMenuItem

        ' ==================================================================================================================================
        Private Sub BuildViewMenu()

            ' Every shortcut in this file is Ctrl+Shift plus a letter, and the letters used (E, G,
            ' X, L, D, H, U, R, W, Z, C, V) are distinct; a new item must avoid them.
            Me.ClickMenuItem01 = New CoolMenuItem("Application &Explorer")
            With Me.ClickMenuItem01
                .Shortcut = Shortcut.CtrlShiftE
            End With

            Me.ClickMenuItem07 = New CoolMenuItem("Pa&ge Panels")
            With Me.ClickMenuItem07
                .Shortcut = Shortcut.CtrlShiftG
            End With

            Me.ClickMenuItem06 = New CoolMenuItem("&Toolbox")
            With Me.ClickMenuItem06
                .Shortcut = Shortcut.CtrlShiftX
            End With

            Me.ClickMenuItem08 = New CoolMenuItem("Live &Preview")
            With Me.ClickMenuItem08
                .Shortcut = Shortcut.CtrlShiftL
            End With

            Me.ClickMenuItem09 = New CoolMenuItem("Design &Mode")
            With Me.ClickMenuItem09
                .Shortcut = Shortcut.CtrlShiftD
            End With

            Me.ClickMenuItem10 = New CoolMenuItem("&HTML Tab")
            With Me.ClickMenuItem10
                .Shortcut = Shortcut.CtrlShiftH
            End With

            ' This item gets no shortcut; its check state comes from ViewBuildDialog further down.
            Me.ClickMenuItem11 = New CoolMenuItem("Always Show Generating Application &Dialog")

            Me.PlainMenuItem01 = New CoolMenuItem("&See Also")

            Me.ClickMenuItem12 = New CoolMenuItem("&Output")
            With Me.ClickMenuItem12
                .Shortcut = Shortcut.CtrlShiftU
            End With

            Me.ClickMenuItem04 = New CoolMenuItem("&Refresh")

            ' Line Numbers starts unchecked here and, unlike the panel toggles, does not read its
            ' state from DesignerSettings in this method.
            Me.ClickMenuItem05 = New CoolMenuItem("&Line Numbers")
            With Me.ClickMenuItem05
                CType(Me.ClickMenuItem05, genghis.Windows.Forms.CoolMenuItem).Checked = False
            End With

            ' Safe Source Files Only starts checked and All Source Files starts unchecked, so the
            ' pair opens with one of its two choices selected; they share a separator group in the
            ' menu.
            Me.ClickMenuItem02 = New CoolMenuItem("Sa&fe Source Files Only")
            With Me.ClickMenuItem02
                CType(Me.ClickMenuItem02, genghis.Windows.Forms.CoolMenuItem).Checked = True
            End With

            Me.ClickMenuItem03 = New CoolMenuItem("&All Source Files")
            With Me.ClickMenuItem03
                CType(Me.ClickMenuItem03, genghis.Windows.Forms.CoolMenuItem).Checked = False
            End With

            ' .. ----------------------------------------------------------------------------------------------------------------------------
            Me.PopupMenuItem01.MenuItems.AddRange(New CoolMenuItem() { _
                Me.ClickMenuItem01, Me.ClickMenuItem07, Me.ClickMenuItem06, Me.ClickMenuItem12, Me.ClickMenuItem05, _
                New CoolMenuItem("-"), _
                Me.ClickMenuItem02, Me.ClickMenuItem03, _
                New CoolMenuItem("-"), _
                Me.ClickMenuItem08, Me.ClickMenuItem09, Me.ClickMenuItem10, _
                New CoolMenuItem("-"), Me.ClickMenuItem11, _
                New CoolMenuItem("-"), Me.ClickMenuItem04})

            ' Check marks are set from the saved settings once the items exist and have been
            ' added; each panel toggle mirrors one Boolean of DesignerSettings.Current.
            Me.ClickMenuItem01.Checked = GalvaVik.Designer.DesignerSettings.Current.ViewAppExplorer
            Me.PlainMenuItem01.Checked = GalvaVik.Designer.DesignerSettings.Current.ViewSeeAlso
            Me.ClickMenuItem06.Checked = GalvaVik.Designer.DesignerSettings.Current.ViewToolbox
            Me.ClickMenuItem07.Checked = GalvaVik.Designer.DesignerSettings.Current.ViewConfigurator
            Me.ClickMenuItem08.Checked = GalvaVik.Designer.DesignerSettings.Current.ViewLivePreview
            ' Design Mode is not stored on its own; it is the inverse of Live Preview, so exactly
            ' one of the two is checked. For example, ViewLivePreview = True leaves Live Preview
            ' checked and Design Mode unchecked.
            Me.ClickMenuItem09.Checked = Not Me.ClickMenuItem08.Checked
            Me.ClickMenuItem10.Checked = GalvaVik.Designer.DesignerSettings.Current.ViewHTMLTab
            Me.ClickMenuItem11.Checked = GalvaVik.Designer.DesignerSettings.Current.ViewBuildDialog

        End Sub

        ' ==================================================================================================================================
        Private Sub BuildDatabaseMenu()

            ' Only some database items get a bitmap from My.Resources; the server and virtual-key
            ' items are plain text.
            Me.ClickMenuItem13 = New CoolMenuItem("New Custom &Query...")
            Me.ClickMenuItem13.Image = My.Resources.Bmp_16_NewQuery

            Me.ClickMenuItem16 = New CoolMenuItem("New Virtual &Primary Key...")
            Me.ClickMenuItem15 = New CoolMenuItem("New Virtual &Foreign Key...")
            Me.ClickMenuItem14 = New CoolMenuItem("New &Database Server...")


            ' The scan-only and full synchronize commands are separate items with different images
            ' (SyncData and SyncDBSchema).
            Me.ClickMenuItem21 = New CoolMenuItem("Synchronize Database Schema (Scan &Only)")
            Me.ClickMenuItem21.Image = My.Resources.Bmp_16_SyncData
            Me.ClickMenuItem22 = New CoolMenuItem("&Synchronize Database Schema")
            Me.ClickMenuItem22.Image = My.Resources.Bmp_16_SyncDBSchema
            Me.ClickMenuItem23 = New CoolMenuItem("Accept Changes for Se&lected Table")
            Me.ClickMenuItem23.Image = My.Resources.Bmp_16_SyncTableColumns

            ' The display order differs from creation order: full synchronize (item 22) comes
            ' before scan-only (item 21), then Accept Changes, and the server and query items are
            ' shown in reverse of their creation.
            Me.PlainMenuItem03.MenuItems.AddRange(New CoolMenuItem() { _
                    Me.ClickMenuItem22, Me.ClickMenuItem21, Me.ClickMenuItem23, _
                    New CoolMenuItem("-"), _
                    Me.ClickMenuItem14, Me.ClickMenuItem13, _
                    New CoolMenuItem("-"), _
                    Me.ClickMenuItem16, Me.ClickMenuItem15})

        End Sub

        ' ==================================================================================================================================
        Private Sub BuildApplicationMenu()

            ' Properties uses Ctrl+Shift+R and the EditPageProp bitmap and is shown alone above
            ' the first separator.
            Me.ClickMenuItem20 = New CoolMenuItem("&Properties...")
            Me.ClickMenuItem20.Image = My.Resources.Bmp_16_EditPageProp
            Me.ClickMenuItem20.Shortcut = Shortcut.CtrlShiftR

            Me.ClickMenuItem17 = New CoolMenuItem("Application &Wizard...")
            ' The Generation Options item is created here with no image or shortcut; the two lines
            ' after it style only the Wizard item.
            Me.ClickMenuItem18 = New CoolMenuItem("Application &Generation Options...")
            Me.ClickMenuItem17.Shortcut = Shortcut.CtrlShiftW
            Me.ClickMenuItem17.Image = My.Resources.Bmp_16_AppWizard

            Me.ClickMenuItem19 = New CoolMenuItem("Configure &Start Page...")
            Me.ClickMenuItem19.Image = My.Resources.Bmp_16_ConfStartPage

            Me.ClickMenuItem24 = New CoolMenuItem("&Application Security Wizard...")
            Me.ClickMenuItem24.Image = My.Resources.bmp_16_roles

            Me.ClickMenuItem25 = New CoolMenuItem("Configure &Email Server Connection...")
            Me.ClickMenuItem25.Image = My.Resources.bmp_16_email

            ' This yields four groups: Properties; Wizard and Generation Options; Security Wizard;
            ' then Start Page and Email Server.
            Me.PlainMenuItem02.MenuItems.AddRange(New CoolMenuItem() { _
                Me.ClickMenuItem20, _
                New CoolMenuItem("-"), Me.ClickMenuItem17, Me.ClickMenuItem18, _
                New CoolMenuItem("-"), Me.ClickMenuItem24, _
                New CoolMenuItem("-"), Me.ClickMenuItem19, Me.ClickMenuItem25})

        End Sub

        ' ==================================================================================================================================
        Private Sub BuildCodeMenu() Handles CodeTopMenuItem.Click

            ' This runs on every click of CodeTopMenuItem. The first run creates the item instances and
            ' appends them to PopupMenuItem02; later runs keep the existing items.
            If Me.PopupMenuItem02.MenuItems.Contains(Me.ClickMenuItem26) Then Exit Sub
            ' This item is also the one checked by the guard above, and since it comes first in
            ' the single AddRange below, finding it in PopupMenuItem02 means the whole Code menu
            ' was added.
            Me.ClickMenuItem26 = New CoolMenuItem("Code Customization &Wizard (examples)...")
            Me.ClickMenuItem26.Shortcut = Shortcut.CtrlShiftZ
            Me.ClickMenuItem26.Image = My.Resources.BaseClass
            ' The documentation item carries Ctrl+Shift+C, and the customization wizard above
            ' carries Ctrl+Shift+Z.
            Me.ClickMenuItem27 = New CoolMenuItem("Your Application's &Code Documentation...")
            Me.ClickMenuItem27.Image = My.Resources.bmp_16_codedocs
            Me.ClickMenuItem27.Shortcut = Shortcut.CtrlShiftC
            Me.ClickMenuItem28 = New CoolMenuItem("Code Customization &Tutorial...")
            Me.ClickMenuItem29 = New CoolMenuItem("Additional Code &Examples...")
            Me.ClickMenuItem30 = New CoolMenuItem("&Base Classes Documentation...")
            Me.ClickMenuItem31 = New CoolMenuItem("Launch Microsoft &Visual Studio...")
            Me.ClickMenuItem31.Shortcut = Shortcut.CtrlShiftV

            ' The display order is wizard, separator, tutorial and examples, separator, code
            ' documentation and base-class docs, separator, Visual Studio launcher, which differs
            ' from the order the fields are assigned.
            Me.PopupMenuItem02.MenuItems.AddRange(New CoolMenuItem() { _
            Me.ClickMenuItem26, New CoolMenuItem("-"), Me.ClickMenuItem28, Me.ClickMenuItem29, New CoolMenuItem("-"), Me.ClickMenuItem27, Me.ClickMenuItem30, New CoolMenuItem("-"), Me.ClickMenuItem31})

        End Sub

        ' ==================================================================================================================================
        Private Sub BuildDeployMenu() Handles DeployTopMenuItem.Click

            ' This runs on every click of DeployTopMenuItem. The first run appends five new items and
            ' two separators to PlainMenuItem07; later runs keep the existing items.
            If Me.PlainMenuItem07.MenuItems.Contains(Me.CommonProblemsMenuItem) Then Exit Sub
            ' The Deploy items go into PlainMenuItem07 one Add at a time, in the order they should
            ' appear.
            Me.ClickMenuItem48 = New CoolMenuItem("Edit Application Assembly &Information...")
            Me.ClickMenuItem48.Image = My.Resources.Bmp_16_AssemblyInfo

            Me.ClickMenuItem49 = New CoolMenuItem("Generate &Deployment Installer (MSI)...")
            Me.ClickMenuItem49.Image = My.Resources.Bmp_16_GenerateInstaller

            Me.ClickMenuItem50 = New CoolMenuItem("&Troubleshooting Wizard (production)...")
            Me.ClickMenuItem50.Image = My.Resources.bmp_16_troubleshooting

            ' Both help-style Deploy entries reuse the shared bmp_16_help bitmap that the Help
            ' menu also uses.
            Me.HowToDeployMenuItem = New CoolMenuItem("&How to Deploy...")
            Me.HowToDeployMenuItem.Image = My.Resources.bmp_16_help

            ' In menu text "&&" shows a literal ampersand, while a single "&" marks the next
            ' letter as the access key, so this reads "Common Problems & Errors" with C
            ' underlined.
            Me.CommonProblemsMenuItem = New CoolMenuItem("&Common Problems && Errors...")
            Me.CommonProblemsMenuItem.Image = My.Resources.bmp_16_help

            Me.PlainMenuItem07.MenuItems.Add(Me.ClickMenuItem48)
            Me.PlainMenuItem07.MenuItems.Add(Me.ClickMenuItem49)
            Me.PlainMenuItem07.MenuItems.Add(New CoolMenuItem("-"))
            Me.PlainMenuItem07.MenuItems.Add(Me.ClickMenuItem50)
            Me.PlainMenuItem07.MenuItems.Add(New CoolMenuItem("-"))
            Me.PlainMenuItem07.MenuItems.Add(Me.HowToDeployMenuItem)
            ' CommonProblemsMenuItem is the last entry appended, and it is the item the guard
            ' looks for, so the check passes only once this whole Add sequence has run.
            Me.PlainMenuItem07.MenuItems.Add(Me.CommonProblemsMenuItem)

        End Sub

        ' ==================================================================================================================================
        Private Sub BuildHelpMenu() Handles HelpTopMenuItem.Click

            ' This runs on every click of HelpTopMenuItem. The first run creates the item instances and
            ' appends them to HelpMenu, not to HelpTopMenuItem itself; later runs keep them.
            If Me.HelpMenu.MenuItems.Contains(Me.AboutMenuItem) Then Exit Sub
            ' Every topic item gets the same bmp_16_help bitmap; only the videos, forums and Buy
            ' entries use different images, and several entries have none.
            Me.SearchKnowledgeBaseMenuItem = New CoolMenuItem("Search &Knowledge Base...")
            Me.SearchKnowledgeBaseMenuItem.Image = My.Resources.bmp_16_help
            Me.GettingStartedMenuItem = New CoolMenuItem("Getting &Started...")
            Me.GettingStartedMenuItem.Image = My.Resources.bmp_16_help

            Me.CustomizingApplicationMenuItem = New CoolMenuItem("&Customizing Your Application...")
            Me.CustomizingApplicationMenuItem.Image = My.Resources.bmp_16_help

            Me.ConfiguringComponentMenuItem = New CoolMenuItem("Configuring Component &Properties...")
            Me.ConfiguringComponentMenuItem.Image = My.Resources.bmp_16_help

            Me.CustomizingLayoutPagesMenuItem = New CoolMenuItem("Customizing &Layout Pages...")
            Me.CustomizingLayoutPagesMenuItem.Image = My.Resources.bmp_16_help

            Me.CustomizingGeneratedCodeMenuItem = New CoolMenuItem("Customizing &Generated Application Code...")
            Me.CustomizingGeneratedCodeMenuItem.Image = My.Resources.bmp_16_help

            Me.DeployingApplicationsMenuItem = New CoolMenuItem("&Deploying Applications Into Production...")
            Me.DeployingApplicationsMenuItem.Image = My.Resources.bmp_16_help

            Me.TroubleshootingApplicationsMenuItem = New CoolMenuItem("&Troubleshooting Applications...")
            Me.TroubleshootingApplicationsMenuItem.Image = My.Resources.bmp_16_help

            Me.ExtendingCodeGeneratorMenuItem = New CoolMenuItem("&Extending the Code Generator...")
            Me.ExtendingCodeGeneratorMenuItem.Image = My.Resources.bmp_16_help

            Me.ReferenceMenuItem = New CoolMenuItem("&Reference...")
            Me.ReferenceMenuItem.Image = My.Resources.bmp_16_help

            Me.ApplicationMigrationMenuItem = New CoolMenuItem("Application &Migration...")
            Me.ApplicationMigrationMenuItem.Image = My.Resources.bmp_16_help

            ' The Download Local Copy item goes at the bottom of the Online Help submenu, while
            ' Download Additional Page Styles goes in the top-level Help list.
            Me.DownloadLocalCopyMenuItem = New CoolMenuItem("Download &Local Copy...")
            Me.DownloadPageStylesMenuItem = New CoolMenuItem("Download &Additional Page Styles...")

            Me.OnlineHelpMenuItem = New CoolMenuItem("Online &Help...")
            Me.OnlineHelpMenuItem.Image = My.Resources.bmp_16_help
            ' Online Help becomes a submenu: ten topic items, a separator, then Download Local
            ' Copy. The topic items must be created before this AddRange, or their fields would
            ' still be Nothing here.
            Me.OnlineHelpMenuItem.MenuItems.AddRange(New CoolMenuItem() { _
                    Me.GettingStartedMenuItem, _
                    Me.CustomizingApplicationMenuItem, Me.ConfiguringComponentMenuItem, Me.CustomizingLayoutPagesMenuItem, Me.CustomizingGeneratedCodeMenuItem, Me.DeployingApplicationsMenuItem, Me.TroubleshootingApplicationsMenuItem, Me.ExtendingCodeGeneratorMenuItem, Me.ReferenceMenuItem, Me.ApplicationMigrationMenuItem, _
                    New CoolMenuItem("-"), Me.DownloadLocalCopyMenuItem})

            Me.TrainingVideosMenuItem = New CoolMenuItem("Training &Videos...")
            Me.TrainingVideosMenuItem.Image = My.Resources.bmp_16_video

            ' Contact Technical Support is created without an image, although it sits in the same
            ' group as the videos and forums items, which have theirs.
            Me.ContactSupportMenuItem = New CoolMenuItem("Contact &Technical Support...")
            Me.TechnicalForumsMenuItem = New CoolMenuItem("Technical &Forums...")
            Me.TechnicalForumsMenuItem.Image = My.Resources.bmp_16_forums

            Me.BuyMenuItem = New CoolMenuItem("&Buy...")
            Me.BuyMenuItem.Image = My.Resources.bmp_16_cart
            Me.ActivateMenuItem = New CoolMenuItem("Acti&vate...")
            ' AboutMenuItem is the key for the guard at the top of this method, and as the last
            ' element of the final AddRange it appears only once the whole Help menu has been
            ' added.
            Me.AboutMenuItem = New CoolMenuItem("&About GalvaVik Designer")

            ' Top-level Help order is Online Help submenu, Knowledge Base, Page Styles; then
            ' videos, forums, support; then Buy and Activate; then About, with separators between
            ' the four groups.
            Me.HelpMenu.MenuItems.AddRange(New CoolMenuItem() { _
                Me.OnlineHelpMenuItem, Me.SearchKnowledgeBaseMenuItem, Me.DownloadPageStylesMenuItem, _
                New CoolMenuItem("-"), Me.TrainingVideosMenuItem, Me.TechnicalForumsMenuItem, Me.ContactSupportMenuItem, _
                New CoolMenuItem("-"), Me.BuyMenuItem, Me.ActivateMenuItem, _
                New CoolMenuItem("-"), Me.AboutMenuItem})

        End Sub


        ' ==================================================================================================================================
        Friend WithEvents ToolbarSeparator As System.Windows.Forms.ToolStripSeparator

    End Class
End Namespace
