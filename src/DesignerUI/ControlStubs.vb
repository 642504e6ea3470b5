' Control-filter and substitution-panel enums; the panel members start at 1, leaving 0 unnamed.
Namespace DesignerUI
    Friend Enum ControlType
        All
        Buttons
        DropdownLists
    End Enum

    Friend Enum SubstitutionValuePanelTypes
        SubstitutionValuesListBox = 1
        TableFieldPanel = 2
        ControlsPanel = 3
        OpenFileDialog = 4
    End Enum
End Namespace
