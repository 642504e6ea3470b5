' Shows the chosen panel template's name, description and thumbnail when the step loads, reading
' them from the shared PageBuilderWizardDialog.Instance, and enables Finish only in edit mode or
' when IsVisibleOnce is set. TemplatesComparer sorts PanelTemplate objects by a fixed rank of
' their PanelType text, so known list and record types come first in a set order and any other
' type sorts after them.
Imports GalvaVik.DesignerUI
Imports GalvaVik.Designer
Imports System.ComponentModel

Namespace DesignerUI

Partial Public Class PanelTypeStep
    Inherits PageBuilderBaseWizardStep

    Private _currentTemplateListPanel As System.Windows.Forms.Panel

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' The label reads as the display name followed by the description in parentheses, e.g.
        ' "Orders (All orders)".
        lblPanelType.Text = PageBuilderWizardDialog.Instance.TemplateDisplayName & " (" & PageBuilderWizardDialog.Instance.TemplateDescription & ")"

        ' With an empty path the picture box keeps whatever image it already had.
        If PageBuilderWizardDialog.Instance.ThumbnailPath <> "" Then
            Dim ThumbnailImage As New Drawing.Bitmap(PageBuilderWizardDialog.Instance.ThumbnailPath)
            Dim previousImage As System.Drawing.Image = pbxThumbnail.Image
            pbxThumbnail.Image = CType(ThumbnailImage, System.Drawing.Image)
            ' The old image is disposed only after the new one is assigned, so the picture box
            ' never holds a disposed bitmap; the box is then sized to the bitmap's own pixel size.
            If previousImage IsNot Nothing Then previousImage.Dispose()
            pbxThumbnail.Size = ThumbnailImage.Size
        End If

        If IsEditMode OrElse IsVisibleOnce Then
            Me.CurrentWizard.FinishEnabled = True
        Else
            Me.CurrentWizard.FinishEnabled = False
        End If

    End Sub

End Class

Friend Class TemplatesComparer
    Implements Collections.IComparer
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Compares the two ranks from GetTempateOrder, e.g. "Show One Record" (3) against "Edit
    ''' Multiple Records" (2) returns 1. Two unrecognized types both rank 1000 and compare equal. An
    ''' argument that is not a PanelTemplate makes CType throw InvalidCastException.
    ''' </summary>
    Public Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements Collections.IComparer.Compare
        Dim xOrder As Integer
        Dim yOrder As Integer
        Dim xTemplate As Designer.PanelTemplate = CType(x, Designer.PanelTemplate)
        Dim yTemplate As Designer.PanelTemplate = CType(y, Designer.PanelTemplate)

        xOrder = GetTempateOrder(xTemplate)
        yOrder = GetTempateOrder(yTemplate)
        If xOrder > yOrder Then
            Return 1
        ElseIf xOrder < yOrder Then
            Return -1
        Else
            Return 0
        End If
    End Function 'IComparer.Compare

    Private Function GetTempateOrder(ByVal template As Designer.PanelTemplate) As Integer
        Dim panelType As String = template.PanelType
        ' Only these exact strings get ranks 1 to 5; anything else falls through to 1000 and sorts
        ' last.
        If panelType = "Show Multiple Records" Then
            Return 1
        ElseIf panelType = "Edit Multiple Records" Then
            Return 2
        ElseIf panelType = "Show One Record" Then
            Return 3
        ElseIf panelType = "Edit One Record" Then
            Return 4
        ElseIf panelType = "Add One Record" Then
            Return 5
        Else
            Return 1000
        End If
    End Function
End Class

End Namespace
