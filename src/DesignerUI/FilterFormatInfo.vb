' Keeps three values for one filter entry. Each property reads and writes its backing field
' directly, with no checks or conversion, so going through the property or the field gives the
' same result.
#Region "Imports statements"

Imports GalvaVik.DesignerUI.Editing

#End Region

Namespace DesignerUI
    ''' <summary>
    ''' Class to hold a filter's label, its pattern and its format type.
    ''' </summary>
    Friend Class FilterFormatInfo
        ''' <summary>
        ''' The fields are Friend, so code in the assembly can set them without the properties.
        ''' Until assigned, both strings are Nothing.
        ''' </summary>
        Friend LabelValue As String
        Friend PatternValue As String
        ''' <summary>
        ''' Until assigned, this holds the enum's zero value.
        ''' </summary>
        Friend FormatTypeValue As FilterItem.FilterFormatType

        Friend Property Label() As String
            Get
                Return Me.LabelValue
            End Get
            Set(ByVal Value As String)
                Me.LabelValue = Value
            End Set
        End Property


        Friend Property Pattern() As String
            Get
                Return Me.PatternValue
            End Get
            Set(ByVal Value As String)
                Me.PatternValue = Value
            End Set
        End Property


        Friend Property FormatType() As FilterItem.FilterFormatType
            Get
                Return Me.FormatTypeValue
            End Get
            Set(ByVal Value As FilterItem.FilterFormatType)
                Me.FormatTypeValue = Value
            End Set
        End Property

    End Class
End Namespace
