' Serializable data holders for one menu entry (MenuInfo) and for the ancestor nodes listed in its
' Parents array (MenuNode). Both types start from empty strings, zero levels and order, and
' IsPresentInMenu set to True, so a freshly created entry has no Nothing strings. Each type's
' CopyFrom takes only selected values from another instance and resets or keeps the rest.
Imports GalvaVik.Designer.ComponentDefinitions
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils

Namespace Designer

<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"), ComponentModel.DesignerCategory("code")> Partial Public Class MenuInfo

    Private nameField As String = ""
    Private layoutField As String = ""
    Private hiliteSettingsField As String = ""
    Private orientationField As String = ""
    Private imageURLField As String = ""
    ''' <summary>
    ''' New entries count as shown in the menu unless set otherwise.
    ''' </summary>
    Private isPresentInMenuField As Boolean = True
    Private displayNameField As String = ""
    Private typeField As String = ""
    Private tooltipField As String = ""
    Private levelField As Int32 = 0
    Private orderField As Int32 = 0
    Private parentsField() As MenuNode

    Public Property Name() As String
        Get
            Return nameField
        End Get
        Set(ByVal value As String)
            nameField = value
        End Set
    End Property

    Public Property Layout() As String
        Get
            Return layoutField
        End Get
        Set(ByVal value As String)
            layoutField = value
        End Set
    End Property

    Public Property HiliteSettings() As String
        Get
            Return hiliteSettingsField
        End Get
        Set(ByVal value As String)
            hiliteSettingsField = value
        End Set
    End Property

    Public Property Orientation() As String
        Get
            Return orientationField
        End Get
        Set(ByVal value As String)
            orientationField = value
        End Set
    End Property

    Public Property ImageURL() As String
        Get
            Return imageURLField
        End Get
        Set(ByVal value As String)
            imageURLField = value
        End Set
    End Property

    Public Property IsPresentInMenu() As Boolean
        Get
            Return isPresentInMenuField
        End Get
        Set(ByVal value As Boolean)
            isPresentInMenuField = value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return displayNameField
        End Get
        Set(ByVal value As String)
            displayNameField = value
        End Set
    End Property

    Public Property [Type]() As String
        Get
            Return typeField
        End Get
        Set(ByVal value As String)
            typeField = value
        End Set
    End Property

    Public Property Tooltip() As String
        Get
            Return tooltipField
        End Get
        Set(ByVal value As String)
            tooltipField = value
        End Set
    End Property

    Public Property Level() As Int32
        Get
            Return levelField
        End Get
        Set(ByVal value As Int32)
            levelField = value
        End Set
    End Property

    ''' <summary>
    ''' With XmlSerializer, an Order of 0 matches the default and is left out of the written XML.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Order() As Int32
        Get
            Return orderField
        End Get
        Set(ByVal value As Int32)
            orderField = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing entries in the array are not written as nil XML elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property Parents() As MenuNode()
        Get
            Return parentsField
        End Get
        Set(ByVal value As MenuNode())
            parentsField = value
        End Set
    End Property

    ''' <summary>
    ''' Orientation, Level, Order, Type and IsPresentInMenu come from source or settings.
    ''' DisplayName, HiliteSettings and Tooltip are cleared, while ImageURL and Parents keep this
    ''' instance's current values. A Nothing source leaves everything unchanged.
    ''' </summary>
    Friend Sub CopyFrom(ByVal source As MenuInfo)

        Dim sourceMenu As MenuInfo = source
        If IsNothing(sourceMenu) Then
            Return
        End If
        ' Orientation must be set before the Name check below, which reads it.
        Orientation = GetOrientation()
        DisplayName = ""
        HiliteSettings = ""
        IsPresentInMenu = sourceMenu.IsPresentInMenu
        ' Builds a path one level up from the DefaultMenuLocation option. For example,
        ' "Menus\Main.menu" becomes "..\Menus\Main.menu".
        Layout = "..\" & CStr(AppInfoSettings.Current.GetOptionString("DefaultMenuLocation", Nothing, ""))
        Level = sourceMenu.Level
        Name = sourceMenu.Name
        Order = sourceMenu.Order
        ' The comparison ignores case. Horizontal entries are renamed "Menu" and vertical ones
        ' "MenuV"; any other orientation keeps the source's name.
        If InvariantUCase(Orientation).Equals("HORIZONTAL") Then
            Name = "Menu"
        ElseIf InvariantUCase(Orientation).Equals("VERTICAL") Then
            Name = "MenuV"
        End If
        Tooltip = ""
        [Type] = sourceMenu.Type
    End Sub
End Class

<Serializable(), DebuggerStepThrough(), ComponentModel.DesignerCategory("code"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42")> Public Class MenuNode

    Private nodeNameField As String = ""
    Private nodeLevelField As Int32 = 0
    Private imageURLField As String = ""

    Public Property NodeName() As String
        Get
            Return nodeNameField
        End Get
        Set(ByVal value As String)
            nodeNameField = value
        End Set
    End Property

    Public Property NodeLevel() As Int32
        Get
            Return nodeLevelField
        End Get
        Set(ByVal value As Int32)
            nodeLevelField = value
        End Set
    End Property

    Public Property ImageURL() As String
        Get
            Return imageURLField
        End Get
        Set(ByVal value As String)
            imageURLField = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the level and the name from source. ImageURL is not copied, and a Nothing source
    ''' changes nothing.
    ''' </summary>
    Friend Sub CopyFrom(ByVal source As MenuNode)

        If Not IsNothing(source) Then

            Dim levelValue As Int32 = source.NodeLevel
            ' levelValue is an Int32, which is never Nothing, so the level is always copied.
            If Not IsNothing(levelValue) Then
                NodeLevel = levelValue
            End If
            Dim nameValue As String = source.NodeName
            ' A Nothing name in source leaves the current NodeName in place.
            If Not IsNothing(nameValue) Then
                NodeName = nameValue
            End If
        End If
    End Sub
End Class
End Namespace
