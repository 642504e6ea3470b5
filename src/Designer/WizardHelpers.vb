Option Strict On
Option Explicit On

Namespace Designer
Partial Friend Class WizardHelpers

    Friend Const ApplicationWizardTitle As String = "Application Wizard"

    Friend Const HeaderFooterImageFormat As String = "HeaderFooter - {0}.gif"

    ''' <summary>
    ''' GetMenuImageUrl fills {0} with the theme name, so theme Blue gives "Menu - Blue.gif".
    ''' </summary>
    Friend Const MenuImageFormat As String = "Menu - {0}.gif"

    ''' <summary>
    ''' Exactly one dot with a leading letter before it: "Orders.Edit" matches, while "A.B.C" and
    ''' "Orders" do not.
    ''' </summary>
    Friend Const DottedNamePattern As String = "^[a-zA-Z]+[a-zA-Z0-9_]*\.[a-zA-Z0-9_]*$"

    Friend Const MinimumDuplicateSuffix As Integer = 2

    Friend Const MaxApplicationNameLength As Integer = 20

    Friend Const MaxVirtualDirectoryNameLength As Integer = 50

    'user preference key for determining whether to ask the user when there is a existing 
    'menu file and one is regenerated or not.
    Friend Const AppWizardAskOverwriteMenusKey As String = "APP_WIZARD_ASK_OVERWRITE_MENUS"

    'user preference key for determining whether to ask the user when there is a existing 
    'menu file and one is regenerated or not when calling the Page Style Wizard.
    Friend Const AppWizardPageStyleAskOverwriteMenusKey As String = "APP_WIZARD_PAGE_STYLE_ASK_OVERWRITE_MENUS"

    'user preference key for determining whether to ask the user when there is a existing 
    'menu file and one is regenerated or not.
    Friend Const SecurityWizardAskOverwriteMenusKey As String = "SECURITY_WIZARD_ASK_OVERWRITE_MENUS"

    'user preference key for determining whether to ask the user when there is a existing 
    'panel file and one is regenerated or not.
    Friend Const AppWizardAskOverwritePanelsKey As String = "APP_WIZARD_ASK_OVERWRITE_PANELS"

    ''' <summary>
    ''' BuildConnectionKey joins server and database with this text and SplitConnectionKey splits on
    ''' it, so neither part may contain it.
    ''' </summary>
    Friend Const ConnectionTableSeparator As String = "<ISD_UNIQUE_CONNECTION_TABLE>"

End Class
End Namespace
