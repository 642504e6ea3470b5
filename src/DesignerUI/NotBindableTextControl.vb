' Wraps a designer-built layout as a control; its constructor does nothing beyond building the
' components.
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace DesignerUI
Partial Friend Class NotBindableTextControl

#Region "Variables"

#End Region

#Region "Constructor & Destructor"

    Friend Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Designer Functions"
#End Region

End Class
End Namespace
