' Gives PropertyBinderRow a parameterless constructor that builds its controls through
' InitializeComponent.
#Region " Imports "

Option Strict On
Option Explicit On

Imports System.Windows.Forms

#End Region

Namespace DesignerUI
Partial Friend Class PropertyBinderRow
#Region "Constructor"
    Friend Sub New()
        Call Me.InitializeComponent()
    End Sub
#End Region


End Class 'PropertyBinderRow
End Namespace
