#Region " Imports "

Imports GalvaVik.DesignerUI.Utility
Imports GalvaVik.Builder
Imports GalvaVik.Licensing
Imports GalvaVik.Designer.BuildTasks
Imports GalvaVik.BuildEngine

#End Region

Namespace DesignerUI.Main
#Region " MainForm "

    Partial Friend Class MainForm
        Inherits System.Windows.Forms.Form

#Region " Code Behind Wire Ups "

        ''' <summary>
        ''' Items of the Build, Deploy and Help menus. WithEvents lets their Click events be bound
        ''' with Handles clauses in MainForm.
        ''' </summary>
        Friend WithEvents miBuild_RunApplication As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents miBuild_RunCurrentPage As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents miBuild_Cancel As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents miDeploy As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents miHelp As Genghis.Windows.Forms.CoolMenuItem
        ''' <summary>
        ''' miHelp_Contents and the three items below it are the Help entries. LoadImages loads a
        ''' matching image for each of them.
        ''' </summary>
        Friend WithEvents miHelp_Contents As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents miHelp_SearchKnowledgeBase As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents miHelp_PrintableManual As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents miHelp_Buy As Genghis.Windows.Forms.CoolMenuItem

#End Region

    End Class

#End Region

End Namespace
