' A user control that holds a sorted list of resource items and a display text. It calls
' SetLblShowAs whenever the list field's selection or text changes. Applying a passthrough value
' sets the list edit properties and then the info tooltip.
Namespace DesignerUI
Partial Class ResourceListControl
    Inherits System.Windows.Forms.UserControl

#Region "Member Variables and Constants"
    Friend DisplayText As String
    Friend ResourceItems As System.Collections.SortedList
    Friend Const DisplayAsPrefix As String = "Displays as: "
#End Region

#Region "Constructors"

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns False both when no list has been assigned and when it is empty, so callers need not
    ''' null-check ResourceItems themselves.
    ''' </summary>
    Friend Function HasResourceItems() As Boolean
        If (IsNothing(Me.ResourceItems)) Then
            Return False
        End If
        If (Me.ResourceItems.Count < 1) Then
            Return False
        End If
        Return True
    End Function
    Friend Function GetResourceItems() As System.Collections.SortedList
        Return Me.ResourceItems
    End Function
    Friend Sub ApplyPassthroughValue(ByVal passthroughValue As GalvaVik.Designer.ComponentDefinitions.PassthroughValue)
        ' Runs only at run time: a sited control in design mode returns before touching the list
        ' or the tooltip.
        If Not Me.Site Is Nothing AndAlso Me.Site.DesignMode Then Return
        'Add anything here needed only during normal running, not during IDE design time.
        SetListEditProperties(passthroughValue)
        SetInfoToolTip()
    End Sub

#End Region

#Region "Private methods"
    Private Sub ResourceListField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResourceListField.SelectedIndexChanged
        SetLblShowAs()
    End Sub

    Private Sub ResourceListField_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResourceListField.TextChanged
        SetLblShowAs()
    End Sub
#End Region
End Class
End Namespace
