#Region "Imports directives"

Option Strict On
Option Explicit On 

#End Region

Namespace DesignerUI
Partial Friend Class ImageUrlPropertyEditor
    Inherits ComponentEditorPanel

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
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only the four listed names are accepted, compared with case. Any other value, including
    ''' Nothing, is ignored and the previous value is kept.
    ''' </summary>
    Friend Property buttonType() As String
        Get
            Return ButtonTypeValue
        End Get
        Set(ByVal Value As String)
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

End Class
End Namespace
