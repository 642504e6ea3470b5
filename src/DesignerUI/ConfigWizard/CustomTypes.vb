' Enums for the configuration wizard: which custom controls to list, and which value-entry panel
' to show.
Namespace DesignerUI.ConfigWizard
    Friend Enum CustomControlType
        All
        Buttons
        DropdownLists
    End Enum

    Friend Enum CustomValuePanelTypes
        SubstitutionValuesListBox = 1
        TableFieldPanel = 2
        ControlsPanel = 3
        OpenFileDialog = 4
        EnterValue = 5
        EnterResource = 6
    End Enum
End Namespace
