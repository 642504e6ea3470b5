#Region "Imports"

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms

#End Region

Namespace DesignerUI.Main
		Partial Friend Class MainForm
		Inherits System.Windows.Forms.Form 
#Region "Menu Variable Declarations"

#End Region
  End Class
End Namespace
