#Region "Imports directives"

Option Strict On
Option Explicit On 

#End Region

Namespace DesignerUI
Partial Friend Class ImageUrlPropertyEditor
    Inherits ComponentEditorPanel

    ''' <summary>
    ''' Holds the controls for a button's text, image URL and tooltip, which InitializeComponent
    ''' creates and places in a single column, and carries the editor's state. That state is a
    ''' button type, restricted by the buttonType setter, and two PassthroughValue fields. The three
    ''' Friend constants give the key strings for the tooltip, text and image URL entries.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ButtonTextLabel As System.Windows.Forms.Label
    Friend WithEvents ImageUrlLabel As System.Windows.Forms.Label
    Friend WithEvents ImageUrlTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents TooltipPickerField As ResourceListControl
    Friend WithEvents ImageUrlInfoTipField As InfoIconControl
    Friend WithEvents OverrideExplanationLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonTextPickerField As ResourceListControl
    Friend WithEvents DisplayPropertiesGroupField As LineEditorControl

    Friend Const ToolTipKey As String = "ToolTip"
    Friend Const TextKey As String = "Text"
    ''' <summary>
    ''' The key string is spelled ImageURL, with URL in capitals, which differs from the casing used
    ''' in the member names.
    ''' </summary>
    Friend Const ImageUrlKey As String = "ImageURL"

    Friend ToolTipValue As GalvaVik.Designer.ComponentDefinitions.PassthroughValue

    Friend WithEvents ToolTipLabelField As System.Windows.Forms.Label

    ''' <summary>
    ''' This field can be set directly, which skips the check done in the buttonType setter.
    ''' </summary>
    Friend ButtonTypeValue As String
    Friend ImageUrlValue As GalvaVik.Designer.ComponentDefinitions.PassthroughValue

    Friend Sub New()
        MyBase.New()
        ' The designer controls exist only after this call, so nothing may touch them before it.
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only the four listed names are accepted, compared with case. Any other value, including
    ''' Nothing, is ignored and the previous value is kept.
    ''' </summary>
    Friend Property buttonType() As String
        Get
            ' This returns Nothing until a valid name is set or ButtonTypeValue is assigned
            ' directly.
            Return ButtonTypeValue
        End Get
        Set(ByVal Value As String)
            ' There is no Case Else, so after "LinkButton" is set, assigning "button" leaves the
            ' property still reading "LinkButton".
            Select Case Value
                Case "ImageButton", "PushButton", "LinkButton", "Button"
                    ButtonTypeValue = Value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Components is released only when disposing is True; the base Dispose is always called.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.components Is Nothing Then
                Me.components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ButtonTextLabel = New System.Windows.Forms.Label()
        Me.ImageUrlLabel = New System.Windows.Forms.Label()
        Me.ImageUrlTextBoxField = New System.Windows.Forms.TextBox()
        Me.TooltipPickerField = New ResourceListControl()
        Me.ImageUrlInfoTipField = New InfoIconControl()
        Me.OverrideExplanationLabel = New System.Windows.Forms.Label()
        Me.ButtonTextPickerField = New ResourceListControl()
        Me.DisplayPropertiesGroupField = New LineEditorControl()
        Me.ToolTipLabelField = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ButtonTextLabel
        '
        Me.ButtonTextLabel.Name = "ButtonTextLabel"
        Me.ButtonTextLabel.Location = New System.Drawing.Point(8, 8)
        Me.ButtonTextLabel.Size = New System.Drawing.Size(320, 20)
        Me.ButtonTextLabel.TabIndex = 0
        Me.Controls.Add(Me.ButtonTextLabel)
        '
        'ImageUrlLabel
        '
        Me.ImageUrlLabel.Name = "ImageUrlLabel"
        Me.ImageUrlLabel.Location = New System.Drawing.Point(8, 34)
        Me.ImageUrlLabel.Size = New System.Drawing.Size(320, 20)
        Me.ImageUrlLabel.TabIndex = 1
        Me.Controls.Add(Me.ImageUrlLabel)
        '
        'ImageUrlTextBoxField
        '
        Me.ImageUrlTextBoxField.Name = "ImageUrlTextBoxField"
        Me.ImageUrlTextBoxField.Location = New System.Drawing.Point(8, 60)
        Me.ImageUrlTextBoxField.Size = New System.Drawing.Size(320, 20)
        Me.ImageUrlTextBoxField.TabIndex = 2
        Me.Controls.Add(Me.ImageUrlTextBoxField)
        '
        'TooltipPickerField
        '
        Me.TooltipPickerField.Name = "TooltipPickerField"
        Me.TooltipPickerField.Location = New System.Drawing.Point(8, 86)
        Me.TooltipPickerField.Size = New System.Drawing.Size(320, 96)
        Me.TooltipPickerField.TabIndex = 3
        Me.Controls.Add(Me.TooltipPickerField)
        '
        'ImageUrlInfoTipField
        '
        Me.ImageUrlInfoTipField.Name = "ImageUrlInfoTipField"
        Me.ImageUrlInfoTipField.Location = New System.Drawing.Point(8, 188)
        Me.ImageUrlInfoTipField.Size = New System.Drawing.Size(16, 16)
        Me.ImageUrlInfoTipField.TabIndex = 4
        Me.Controls.Add(Me.ImageUrlInfoTipField)
        '
        'OverrideExplanationLabel
        '
        Me.OverrideExplanationLabel.Name = "OverrideExplanationLabel"
        Me.OverrideExplanationLabel.Location = New System.Drawing.Point(8, 210)
        Me.OverrideExplanationLabel.Size = New System.Drawing.Size(320, 20)
        Me.OverrideExplanationLabel.TabIndex = 5
        Me.Controls.Add(Me.OverrideExplanationLabel)
        '
        'ButtonTextPickerField
        '
        Me.ButtonTextPickerField.Name = "ButtonTextPickerField"
        Me.ButtonTextPickerField.Location = New System.Drawing.Point(8, 236)
        Me.ButtonTextPickerField.Size = New System.Drawing.Size(320, 96)
        Me.ButtonTextPickerField.TabIndex = 6
        Me.Controls.Add(Me.ButtonTextPickerField)
        '
        'DisplayPropertiesGroupField
        '
        Me.DisplayPropertiesGroupField.Name = "DisplayPropertiesGroupField"
        Me.DisplayPropertiesGroupField.Location = New System.Drawing.Point(8, 338)
        Me.DisplayPropertiesGroupField.Size = New System.Drawing.Size(320, 14)
        Me.DisplayPropertiesGroupField.TabIndex = 7
        Me.Controls.Add(Me.DisplayPropertiesGroupField)
        '
        'ToolTipLabelField
        '
        Me.ToolTipLabelField.Name = "ToolTipLabelField"
        Me.ToolTipLabelField.Location = New System.Drawing.Point(8, 358)
        Me.ToolTipLabelField.Size = New System.Drawing.Size(320, 20)
        Me.ToolTipLabelField.TabIndex = 8
        Me.Controls.Add(Me.ToolTipLabelField)
        '
        'ImageUrlPropertyEditor
        '
        Me.Name = "ImageUrlPropertyEditor"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
