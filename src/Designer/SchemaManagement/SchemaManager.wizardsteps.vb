Namespace Designer.SchemaManagement

    Partial Public Class SchemaManager

        Private _ReportStatusProc As StatusMessage.ReportStatusCallBack

        ''' <summary>Where the schema manager's status messages go while a wizard step works with it.</summary>
        Public Property ReportStatusProc() As StatusMessage.ReportStatusCallBack
            Get
                Return _ReportStatusProc
            End Get
            Set(ByVal Value As StatusMessage.ReportStatusCallBack)
                _ReportStatusProc = Value
            End Set
        End Property

    End Class

End Namespace
