Namespace DesignerUI
Partial Friend Class TableAliasStep

    Friend IsModified As Boolean

    Friend IsLoaded As Boolean
    Friend IsAliasSelected As Boolean
    Friend IsDirty As Boolean

    Friend TablesNode As System.Windows.Forms.TreeNode

    Friend AliasesNode As System.Windows.Forms.TreeNode
    Friend QueryNode As System.Windows.Forms.TreeNode
    Friend Sub New()

        MyBase.New()
        IsDirty = False
        IsAliasSelected = False
        IsLoaded = False
        IsModified = False


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        InitializeStep()

        ' Handlers are attached after InitializeStep, so control values set during setup do not
        ' trigger them.
        AddHandler EnableStep.CheckedChanged, AddressOf EnableStep_CheckedChanged
        AddHandler btnDeleteAlias.Click, AddressOf btnDeleteAlias_Click
        AddHandler btnNewAlias.Click, AddressOf btnNewAlias_Click
        AddHandler DatabaseTableSelection1.ActionPerformed, AddressOf DatabaseTableSelection1_ActionPerformed

    End Sub

    Overloads Friend Property Bulb() As String
        Get
            Return (Me.lblStepDescription.Text)
        End Get
        Set(ByVal Value As String)
            Me.lblStepDescription.Text = Value
        End Set
    End Property

    Friend Function GetColumnMappings() As GalvaVik.Designer.ColumnInfo()
        Return GetColumnMappings(True)
    End Function

    ''' <summary>
    ''' Buttons match by the text of their action type, not by reference: a different control with
    ''' the same ButtonActionType counts as found. An empty list gives False.
    ''' </summary>
    Private Function findButtonInArray(ByVal btnArr As System.Collections.ArrayList, ByVal btnCtrlMember As GalvaVik.Designer.ButtonControl) As Boolean
        For Each btnCtrl As GalvaVik.Designer.ButtonControl In btnArr
            If btnCtrl.ButtonActionType.ToString.Equals(btnCtrlMember.ButtonActionType.ToString) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function findSimilarButton(ByVal btnArr As System.Collections.ArrayList, ByVal btnCtrlMember As GalvaVik.Designer.ButtonControl) As Boolean
        For Each btnCtrl As GalvaVik.Designer.ButtonControl In btnArr
        Next
        Return False
    End Function

    ''' <summary>
    ''' Compares case-insensitively using the invariant culture, e.g. Description "OrderID" and
    ''' Alias "orderid" are not different.
    ''' </summary>
    Private Function isAliasDifferent(ByVal column As GalvaVik.Designer.ColumnInfo) As Boolean
        If BaseClasses.Utils.StringUtils.InvariantLCase(column.Description) = BaseClasses.Utils.StringUtils.InvariantLCase(column.Alias) Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
End Namespace
