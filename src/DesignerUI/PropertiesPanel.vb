' Keeps the properties panel in step with its bound control. Name and value changes rerun
' RefreshRows through RefreshContent, and added or removed binder rows rerun RefreshPanels through
' ApplyState. Name changes and row changes are ignored while the panel is hidden, but value
' changes refresh either way.
#Region " Imports "

Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

Imports GalvaVik.Designer

#End Region

Namespace DesignerUI

Partial Friend Class PropertiesPanel

#Region "Private methods and properties"

    Private Shared Function GetPropertyRowNumberFromThisBinderRow(ByVal propertyNameRow As PropertyBinderRow) As Integer
        ' Takes the digits after the "usrPropertiesBinderRow" prefix of the row's Name, so
        ' "usrPropertiesBinderRow12" gives 12. A shorter name makes Substring throw, and a
        ' non-numeric remainder makes CInt throw.
        Return CInt(propertyNameRow.Name.Substring("usrPropertiesBinderRow".Length))
    End Function

    Private Shared Function GetParentWebControlPropertyBinderRow(ByVal div As Control) As PropertyBinderRow
        ' Starts with div itself and climbs the Parent links, returning the nearest
        ' PropertyBinderRow, or Nothing once past the top.
        While (Not IsNothing(div))
            If (TypeOf div Is PropertyBinderRow) Then
                Return DirectCast(div, PropertyBinderRow)
            End If
            div = div.Parent
        End While
        Return Nothing
    End Function

    'Object methods and properties
    Private Sub BindedWebControl_OnNameChange(ByVal sender As Object, ByVal e As EventArgs)
        If (Me.Visible()) Then
            Me.RefreshContent()
        End If
    End Sub

    Private Sub BindedWebControl_OnPropertyBinderRowAddedOrRemoved(ByVal sender As Object, ByVal e As EventArgs)
        If (Me.Visible()) Then
            Me.ApplyState()
        End If
    End Sub

    Private Sub BindedWebControl_OnPropertyValueChanges(ByVal sender As Object, ByVal e As EventArgs)
        Me.RefreshContent()
    End Sub

    Private Sub Me_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Both hiding and showing refresh the rows; showing then also reapplies the panel state.
        Dim wasVisible As Boolean = Me.Visible()
        Me.RefreshContent()
        If wasVisible Then
            Me.ApplyState()
        End If
    End Sub

    Private Sub Me_GotFocus(ByVal sender As Object, ByVal e As CancelEventArgs)
        ' ContainsFocus is also true when a child control has the focus.
        If (Me.Visible() AndAlso Me.ContainsFocus()) Then
            Me.RefreshContent()
        End If
    End Sub

    Protected Overrides Sub RefreshContent()
        Me.RefreshRows()
    End Sub

    Friend Sub ApplyState()
        Me.RefreshPanels()
    End Sub

    Private Sub LinkLblHelp_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles helpLink.LinkClicked
        Me.ShowHelpTopic(sender, e)
    End Sub


#End Region

End Class
End Namespace
