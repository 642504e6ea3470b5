Namespace DesignerUI
    Partial Friend Class EditModeStep

        ''' <summary>
        ''' These fields are declared WithEvents without initializers, so each one is Nothing until
        ''' assigned. Assigning a control through a field detaches any Handles-clause handlers from
        ''' the previous control and attaches them to the new one.
        ''' </summary>
        Friend WithEvents iconBulb As System.Windows.Forms.PictureBox
        Friend WithEvents chkDummyForEnter As System.Windows.Forms.CheckBox
        ''' <summary>
        ''' In Windows Forms, radio buttons exclude each other by sharing a parent container, not
        ''' through these field declarations. Reading the choice means testing each button's Checked
        ''' property.
        ''' </summary>
        Friend WithEvents rbtnVisualBasic As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnCSharp As System.Windows.Forms.RadioButton
        Friend WithEvents gbxAdvancedSettings As System.Windows.Forms.GroupBox
        Friend WithEvents txtAppVirtualDirectory As System.Windows.Forms.TextBox
        Friend WithEvents txtAppNamespace As System.Windows.Forms.TextBox
        Friend WithEvents txtAppName As System.Windows.Forms.TextBox
        ''' <summary>
        ''' These four fields use the project's InfoIconControl type instead of a
        ''' System.Windows.Forms control, so only members of that type are available through them.
        ''' </summary>
        Friend WithEvents userApplicationNameSpaceTip As InfoIconControl
        Friend WithEvents virtualDirectoryNameTip As InfoIconControl
        Friend WithEvents gbxApplication As System.Windows.Forms.GroupBox
        Friend WithEvents tbxAppDirectoryVal As System.Windows.Forms.TextBox
        Friend WithEvents tbxAppNameVal As System.Windows.Forms.TextBox
        Friend WithEvents userApplicationDirectoryTip As InfoIconControl
        Friend WithEvents userApplicationNameTip As InfoIconControl
        Friend WithEvents btnBrowseFolder As System.Windows.Forms.Button
        Friend WithEvents lblAppName As System.Windows.Forms.Label
        Friend WithEvents lblAppDirectory As System.Windows.Forms.Label
        ''' <summary>
        ''' txtAppDirectory and tbxAppDirectoryVal are separate TextBox fields, and writing to one
        ''' does not change the other.
        ''' </summary>
        Friend WithEvents txtAppDirectory As System.Windows.Forms.TextBox
        Friend WithEvents lblVirtualDir As System.Windows.Forms.Label
        Friend WithEvents lblNamespace As System.Windows.Forms.Label
        Friend WithEvents lblAppNameSpaceVal As System.Windows.Forms.Label
        Friend WithEvents rbtn20 As System.Windows.Forms.RadioButton
        Friend WithEvents rbtn35 As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnStoredProcedures As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnInline As System.Windows.Forms.RadioButton
        Friend WithEvents gbxCodeLanguage As System.Windows.Forms.GroupBox
        Friend WithEvents gbxFramework As System.Windows.Forms.GroupBox
        Friend WithEvents gbxSQLGeneration As System.Windows.Forms.GroupBox

    End Class
End Namespace
