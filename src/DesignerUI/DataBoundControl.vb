' Base user control for editors bound to a DatabaseServerSelection. It stores that selection and
' offers overridable hooks for read-only mode, visibility, display text, dirty and valid checks,
' commit and reset. By default these hooks do nothing, return Nothing or return False.
Namespace DesignerUI
Friend Class DataBoundControl
    Inherits System.Windows.Forms.UserControl

    Friend DbControlValue As DatabaseServerSelection
    Friend Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal dbCtl As DatabaseServerSelection)
        DbControl = dbCtl
    End Sub

    Friend Property DbControl() As DatabaseServerSelection
        Get
            Return DbControlValue
        End Get
        Set(ByVal value As DatabaseServerSelection)
            DbControlValue = value
        End Set
    End Property

    Friend Overridable Sub ApplyReadOnly(ByVal isReadOnlyMode As Boolean)

    End Sub

    Friend Overridable Function GetDisplayText() As String
        Return Nothing
    End Function

    Friend Overridable Sub ApplyVisibility(ByVal isVisibleMode As Boolean)

    End Sub

    Friend Overridable Function IsDirty() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' By default this reports False, so a subclass that does not override it never reports itself
    ''' valid.
    ''' </summary>
    Friend Overridable Function IsValid() As Boolean
        Return False
    End Function

    Friend Overridable Sub Commit()

    End Sub

    Friend Overridable Sub Reset()

    End Sub

End Class
End Namespace
