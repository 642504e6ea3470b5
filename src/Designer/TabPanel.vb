Option Strict On
Option Explicit On 

Imports System.ComponentModel

Namespace Designer
''' <summary>
''' A class that represents a JQuery Tab Panel that is on an Edit page tab
''' </summary>
<Serializable()> _
<System.Diagnostics.DebuggerStepThrough()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class TabPanel

    ''' <summary>
    ''' Fields start as empty strings, so an unset property reads "" rather than Nothing. A setter
    ''' can still store Nothing.
    ''' </summary>
    Private nameField As String = ""
    Private parentContainerNameField As String = ""
    Private uIHeaderTextField As String = ""
    Private insideControlField As String = ""
    Private insideItemTemplateField As Boolean = False


    ''' <summary>
    ''' (Required attribute) The name of the panel. This should use all CamelNameing. No spaces.
    ''' </summary>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            ' No validation happens here. The camel-case, no-spaces rule is documented but not
            ' enforced.
            Me.nameField = value
        End Set
    End Property

    ''' <summary>
    ''' (Required attribute) The name of the container in which the panel will be added
    ''' </summary>
    Public Property ParentContainerName() As String
        Get
            Return Me.parentContainerNameField
        End Get
        Set(ByVal value As String)
            Me.parentContainerNameField = value
        End Set
    End Property


    ''' <summary>
    ''' The text that will be displayed on the tab header
    ''' </summary>
    Public Property UIHeaderText() As String
        Get
            Return Me.uIHeaderTextField
        End Get
        Set(ByVal value As String)
            Me.uIHeaderTextField = value
        End Set
    End Property


    ''' <summary>
    ''' The name of the other control that will be inside this tab
    ''' </summary>
    Public Property InsideControl() As String
        Get
            Return Me.insideControlField
        End Get
        Set(ByVal value As String)
            Me.insideControlField = value
        End Set
    End Property

    ''' <summary>
    ''' whether or not the tab panel will be inside an item template
    ''' </summary>
    Public Property InsideItemTemplate() As Boolean
        Get
            Return Me.insideItemTemplateField
        End Get
        Set(ByVal value As Boolean)
            ' False unless set. The setter stores the value without checking anything else on the
            ' panel.
            Me.insideItemTemplateField = value
        End Set
    End Property

End Class
End Namespace
