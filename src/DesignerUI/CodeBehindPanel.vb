' A user control that keeps one FileInfo in a field and exposes it through a property that reads
' and writes it unchanged.
Namespace DesignerUI
Partial Friend Class CodeBehindPanel
    Inherits System.Windows.Forms.UserControl

    Friend CodeBehindFileField As System.IO.FileInfo

#Region " Windows Form Designer generated code "

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    Friend Property CodeBehindFile As System.IO.FileInfo
        Get
            Return CodeBehindFileField
        End Get
        Set(value As System.IO.FileInfo)
            CodeBehindFileField = value
        End Set
    End Property

End Class
End Namespace
