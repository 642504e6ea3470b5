Namespace Tools

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute("sRC", [Namespace]:="http://www.galvavik.com/AcS")>  _
Public Class ActivationResult

    Private vField As Integer

    Private sField As Boolean

    Private rcField As Integer

    Private mField As String

    Private nkField As String

    Private wrField As String

    <System.Xml.Serialization.XmlElementAttribute("V")> _
    Public Property Version() As Integer
        Get
            Return Me.vField
        End Get
        Set
            Me.vField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("S")> _
    Public Property Success() As Boolean
        Get
            Return Me.sField
        End Get
        Set
            Me.sField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("RC")> _
    Public Property ResultCode() As Integer
        Get
            Return Me.rcField
        End Get
        Set
            Me.rcField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("M")> _
    Public Property Message() As String
        Get
            Return Me.mField
        End Get
        Set
            Me.mField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("NK")> _
    Public Property NexusKey() As String
        Get
            Return Me.nkField
        End Get
        Set
            Me.nkField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("WR")> _
    Public Property WebRegistration() As String
        Get
            Return Me.wrField
        End Get
        Set
            Me.wrField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute("sTR", [Namespace]:="http://www.galvavik.com/AcS")>  _
Public Class LicenseRequest

    Private vField As Integer

    Private pV2Field As String

    Private pV3Field As String

    Private fField As String

    Private lField As String

    Private cField As String

    Private ccField As String

    Private acField As String

    Private pField As String

    Private eField As String

    Private kField As String

    Private maField As String

    Private ipField As String

    Private hkField As String

    Private oField As String

    Private mnField As String

    Private viField As String

    Private srField As String

    Private nkField As String

    Private wrField As String

    Private miField As String

    Private vMTField As String

    Private vMIField As String

    Private vMHField As String

    <System.Xml.Serialization.XmlElementAttribute("V")> _
    Public Property Version() As Integer
        Get
            Return Me.vField
        End Get
        Set
            Me.vField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("PV2")> _
    Public Property ProductVersion() As String
        Get
            Return Me.pV2Field
        End Get
        Set
            Me.pV2Field = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("PV3")> _
    Public Property ProductEdition() As String
        Get
            Return Me.pV3Field
        End Get
        Set
            Me.pV3Field = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("F")> _
    Public Property FirstName() As String
        Get
            Return Me.fField
        End Get
        Set
            Me.fField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("L")> _
    Public Property LastName() As String
        Get
            Return Me.lField
        End Get
        Set
            Me.lField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("C")> _
    Public Property Country() As String
        Get
            Return Me.cField
        End Get
        Set
            Me.cField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("CC")> _
    Public Property CompanyCode() As String
        Get
            Return Me.ccField
        End Get
        Set
            Me.ccField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("AC")> _
    Public Property AccountCode() As String
        Get
            Return Me.acField
        End Get
        Set
            Me.acField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("P")> _
    Public Property Phone() As String
        Get
            Return Me.pField
        End Get
        Set
            Me.pField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("E")> _
    Public Property Email() As String
        Get
            Return Me.eField
        End Get
        Set
            Me.eField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("K")> _
    Public Property KeyCode() As String
        Get
            Return Me.kField
        End Get
        Set
            Me.kField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("MA")> _
    Public Property MachineAddress() As String
        Get
            Return Me.maField
        End Get
        Set
            Me.maField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("IP")> _
    Public Property IpAddress() As String
        Get
            Return Me.ipField
        End Get
        Set
            Me.ipField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("HK")> _
    Public Property HardwareKey() As String
        Get
            Return Me.hkField
        End Get
        Set
            Me.hkField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("O")> _
    Public Property Organization() As String
        Get
            Return Me.oField
        End Get
        Set
            Me.oField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("MN")> _
    Public Property MachineName() As String
        Get
            Return Me.mnField
        End Get
        Set
            Me.mnField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("VI")> _
    Public Property VolumeId() As String
        Get
            Return Me.viField
        End Get
        Set
            Me.viField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("SR")> _
    Public Property SerialRequest() As String
        Get
            Return Me.srField
        End Get
        Set
            Me.srField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("NK")> _
    Public Property RequestNexusKey() As String
        Get
            Return Me.nkField
        End Get
        Set
            Me.nkField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("WR")> _
    Public Property RequestWebRegistration() As String
        Get
            Return Me.wrField
        End Get
        Set
            Me.wrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("MI")> _
    Public Property MachineId() As String
        Get
            Return Me.miField
        End Get
        Set
            Me.miField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("VMT")> _
    Public Property VmType() As String
        Get
            Return Me.vMTField
        End Get
        Set
            Me.vMTField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("VMI")> _
    Public Property VmId() As String
        Get
            Return Me.vMIField
        End Get
        Set
            Me.vMIField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("VMH")> _
    Public Property VmHost() As String
        Get
            Return Me.vMHField
        End Get
        Set
            Me.vMHField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ActivateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Friend _results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me._results = results
    End Sub

    Public ReadOnly Property Result() As ActivationResult
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me._results(0), ActivationResult)
        End Get
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class DeactivateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Friend _results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me._results = results
    End Sub

    Public ReadOnly Property Result() As ActivationResult
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me._results(0), ActivationResult)
        End Get
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ValidateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Friend _results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me._results = results
    End Sub

    Public ReadOnly Property Result() As ActivationResult
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me._results(0), ActivationResult)
        End Get
    End Property

End Class

End Namespace
