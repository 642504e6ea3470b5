Imports BaseClasses.Data
Imports BaseClasses.Utils
Namespace Designer
''' <summary>
''' Serializable settings for one button. String fields default to empty, IsShown to True and Index
''' to 0.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"), _
 System.ComponentModel.DesignerCategory("code"), _
 DebuggerStepThrough()> _
Public Class ButtonControl

    Private fieldNameField As String = ""

    Private nameField As String = ""

    ''' <summary>
    ''' Index starts at 0 and accepts any Int32, negative values included, because its setter does
    ''' not check the range.
    ''' </summary>
    Private indexField As Int32 = 0

    Private parentNameField As String = ""

    Private tableNameField As String = ""

    Private isShownField As Boolean = True

    ''' <summary>
    ''' No initializer, so this holds the enumeration's zero value until ButtonActionType is set.
    ''' The class summary's list of defaults does not cover it.
    ''' </summary>
    Private buttonActionTypeField As ButtonActionCatalog.ButtonActionTypes

    ''' <summary>
    ''' Starts False, so a new button does not cause validation unless CausesValidation is set.
    ''' IsShown, by contrast, starts True.
    ''' </summary>
    Private causesValidationField As Boolean = False

    Private imageURLField As String = ""

    Private commandNameField As String = ""

    Private consumersField As String = ""

    Private redirectURLField As String = ""

    Private onmouseoverField As String = ""

    Private onmouseoutField As String = ""

    Private toolTipField As String = ""

    Private textField As String = ""

    '''<remarks/>
    Public Property FieldName() As String
        Get
            Return Me.fieldNameField
        End Get
        Set(ByVal value As String)
            ' Setters store whatever they receive without checks. Assigning Nothing here replaces
            ' the empty-string default, and the getter then returns Nothing. CopyFrom treats such
            ' a Nothing value as absent and does not copy it.
            Me.fieldNameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Index() As Int32
        Get
            Return Me.indexField
        End Get
        Set(ByVal value As Int32)
            Me.indexField = value
        End Set
    End Property

    '''<remarks/>
    Public Property ParentName() As String
        Get
            Return Me.parentNameField
        End Get
        Set(ByVal value As String)
            Me.parentNameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property TableName() As String
        Get
            Return Me.tableNameField
        End Get
        Set(ByVal value As String)
            Me.tableNameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property IsShown() As Boolean
        Get
            ' Returns True for a new instance. It becomes False only through an explicit set, or
            ' through CopyFrom from a source whose IsShown is False.
            Return Me.isShownField
        End Get
        Set(ByVal value As Boolean)
            Me.isShownField = value
        End Set
    End Property

    '''<remarks/>
    Public Property ButtonActionType() As ButtonActionCatalog.ButtonActionTypes
        Get
            Return Me.buttonActionTypeField
        End Get
        Set(ByVal value As ButtonActionCatalog.ButtonActionTypes)
            ' Any value of the enumeration's underlying integer type can be stored here, including
            ' one that matches no named member, because the setter does no range check.
            Me.buttonActionTypeField = value
        End Set
    End Property

    '''<remarks/>
    Public Property CausesValidation() As Boolean
        Get
            Return Me.causesValidationField
        End Get
        Set(ByVal value As Boolean)
            Me.causesValidationField = value
        End Set
    End Property

    '''<remarks/>
    Public Property ImageURL() As String
        Get
            Return Me.imageURLField
        End Get
        Set(ByVal value As String)
            Me.imageURLField = value
        End Set
    End Property

    '''<remarks/>
    Public Property CommandName() As String
        Get
            Return Me.commandNameField
        End Get
        Set(ByVal value As String)
            Me.commandNameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Consumers() As String
        Get
            Return Me.consumersField
        End Get
        Set(ByVal value As String)
            Me.consumersField = value
        End Set
    End Property

    '''<remarks/>
    Public Property RedirectURL() As String
        Get
            Return Me.redirectURLField
        End Get
        Set(ByVal value As String)
            Me.redirectURLField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Onmouseover() As String
        Get
            Return Me.onmouseoverField
        End Get
        Set(ByVal value As String)
            Me.onmouseoverField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Onmouseout() As String
        Get
            Return Me.onmouseoutField
        End Get
        Set(ByVal value As String)
            Me.onmouseoutField = value
        End Set
    End Property

    '''<remarks/>
    Public Property ToolTip() As String
        Get
            Return Me.toolTipField
        End Get
        Set(ByVal value As String)
            Me.toolTipField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Text() As String
        Get
            Return Me.textField
        End Get
        Set(ByVal value As String)
            Me.textField = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the properties of source onto this instance, except Text. A Nothing source leaves
    ''' this instance unchanged.
    ''' </summary>
    Friend Sub CopyFrom(ByVal source As ButtonControl)
        ' Returning before any property is read keeps the accesses below from failing on a Nothing
        ' reference.
        If IsNothing(source) Then
            Return
        End If
        ' One variable is reused for every string property. Each block reads the source getter
        ' once and writes through this instance's public setter.
        Dim value As String
        Dim actionType As ButtonActionCatalog.ButtonActionTypes = source.ButtonActionType
        ' The enumeration is a value type, so IsNothing is False here and ButtonActionType is
        ' always copied, even when the source still holds the zero value.
        If Not IsNothing(actionType) Then
            Me.ButtonActionType = actionType
        End If
        ' Boolean and Integer values are never Nothing, so CausesValidation, Index and IsShown are
        ' always copied.
        Dim flag As Boolean = source.CausesValidation
        If Not IsNothing(flag) Then
            Me.CausesValidation = flag
        End If
        ' For string properties, a Nothing value in source keeps this instance's current value,
        ' while an empty string is copied over it.
        value = source.CommandName
        ' Example: this instance's CommandName is "Save". A source CommandName of Nothing leaves
        ' "Save" in place, while a source value of "" overwrites it with "". Every string block
        ' below follows the same pattern.
        If Not IsNothing(value) Then
            Me.CommandName = value
        End If
        value = source.Consumers
        If Not IsNothing(value) Then
            Me.Consumers = value
        End If
        value = source.FieldName
        If Not IsNothing(value) Then
            Me.FieldName = value
        End If
        value = source.ImageURL
        If Not IsNothing(value) Then
            Me.ImageURL = value
        End If
        ' Index is declared as Int32 and read into an Integer, which is the same type, so no
        ' conversion or overflow can occur.
        Dim number As Integer = source.Index
        If Not IsNothing(number) Then
            Me.Index = number
        End If
        ' flag still holds the CausesValidation value from above. It is overwritten before this
        ' test, so that earlier value does not carry into IsShown.
        flag = source.IsShown
        If Not IsNothing(flag) Then
            Me.IsShown = flag
        End If
        value = source.Name
        If Not IsNothing(value) Then
            Me.Name = value
        End If
        value = source.Onmouseout
        If Not IsNothing(value) Then
            Me.Onmouseout = value
        End If
        value = source.Onmouseover
        If Not IsNothing(value) Then
            Me.Onmouseover = value
        End If
        value = source.ParentName
        If Not IsNothing(value) Then
            Me.ParentName = value
        End If
        value = source.RedirectURL
        If Not IsNothing(value) Then
            Me.RedirectURL = value
        End If
        value = source.TableName
        If Not IsNothing(value) Then
            Me.TableName = value
        End If
        ' ToolTip is the last property copied. Each setter touches only its own field, so the
        ' order of these blocks does not change the result.
        value = source.ToolTip
        If Not IsNothing(value) Then
            Me.ToolTip = value
        End If

    End Sub
End Class

End Namespace
