' Holds a panel header's settings as plain properties over private fields, in a class marked
' Serializable: the title, the display text, an item total and that total's text, and whether an
' expand/collapse icon and a panel button appear. The setters store values with no checks, so
' state changes only through them or through CopyFrom. CopyFrom merges another header into this
' one, carrying over the four text values and the icon flag but leaving both button members alone.
Imports System.Xml.Serialization

Namespace Designer

<System.SerializableAttribute()> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class PanelHeader
    
    ''' <summary>
    ''' The string fields start as empty strings rather than Nothing, so a new header returns ""
    ''' from each text property until it is set.
    ''' </summary>
    Private panelTitleField As String = ""
    
    Private panelHeaderDisplayTextField As String = ""
    
    Private totalItemsField As String = ""
    
    Private totalItemsTextField As String = ""
    
    ''' <summary>
    ''' A new header shows the expand/collapse icon by default but has no panel button.
    ''' </summary>
    Private hasExpandCollapseIconField As Boolean = True
    
    Private hasPanelButtonField As Boolean = False
    
    ''' <summary>
    ''' This field has no initializer, so PanelButton returns Nothing until it is assigned.
    ''' </summary>
    Private panelButtonField As ButtonControl
    
    Public Property PanelTitle() As String
        Get
            Return Me.panelTitleField
        End Get
        Set(ByVal value As String)
            Me.panelTitleField = value
        End Set
    End Property
    
    Public Property PanelHeaderDisplayText() As String
        Get
            Return Me.panelHeaderDisplayTextField
        End Get
        Set(ByVal value As String)
            Me.panelHeaderDisplayTextField = value
        End Set
    End Property
    
    Public Property TotalItems() As String
        Get
            Return Me.totalItemsField
        End Get
        Set(ByVal value As String)
            Me.totalItemsField = value
        End Set
    End Property
    
    Public Property TotalItemsText() As String
        Get
            Return Me.totalItemsTextField
        End Get
        Set(ByVal value As String)
            Me.totalItemsTextField = value
        End Set
    End Property
    
    Public Property HasExpandCollapseIcon() As Boolean
        Get
            Return Me.hasExpandCollapseIconField
        End Get
        Set(ByVal value As Boolean)
            Me.hasExpandCollapseIconField = value
        End Set
    End Property
    
    Public Property HasPanelButton() As Boolean
        Get
            Return Me.hasPanelButtonField
        End Get
        Set(ByVal value As Boolean)
            Me.hasPanelButtonField = value
        End Set
    End Property
    
    Public Property PanelButton() As ButtonControl
        Get
            Return Me.panelButtonField
        End Get
        Set(ByVal value As ButtonControl)
            Me.panelButtonField = value
        End Set
    End Property
    
    ''' <summary>
    ''' CopyFrom leaves PanelButton and HasPanelButton as they were, and a Nothing source changes
    ''' nothing.
    ''' </summary>
    Friend Sub CopyFrom(ByVal source As PanelHeader)
        If IsNothing(source) Then Exit Sub
        Dim text As String
        Dim expandCollapseIcon As Boolean = source.HasExpandCollapseIcon
        If Not IsNothing(expandCollapseIcon) Then Me.HasExpandCollapseIcon = expandCollapseIcon


        ' Each text property is copied only when the source value is not Nothing, but an empty
        ' string still overwrites. For example, a source whose PanelTitle is Nothing keeps this
        ' header's title, while a source whose PanelTitle is "" clears it.
        text = source.PanelHeaderDisplayText
        If Not IsNothing(text) Then Me.PanelHeaderDisplayText = text

        text = source.PanelTitle
        If Not IsNothing(text) Then Me.PanelTitle = text

        text = source.TotalItems
        If Not IsNothing(text) Then Me.TotalItems = text

        text = source.TotalItemsText
        If Not IsNothing(text) Then Me.TotalItemsText = text

    End Sub

End Class
End Namespace
