Imports System.Globalization
Imports System.Threading

Namespace DesignerUI.Dialogs

    ''' <summary>
    ''' The field properties dialog: its sample values (currency among them) are formatted the way
    ''' the user has set them up for the current culture.
    ''' </summary>
    Friend NotInheritable Class FieldPropertiesDialog

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Puts the thread on its current culture with the user's own settings turned on (currency
        ''' symbol, decimal and group separators). Callers restore the culture they had before.
        ''' </summary>
        Friend Shared Sub TurnOnCurrentCulture()
            Dim current As CultureInfo = Thread.CurrentThread.CurrentCulture
            If current.Name <> "" AndAlso Not current.UseUserOverride Then
                Thread.CurrentThread.CurrentCulture = New CultureInfo(current.Name, True)
            End If
        End Sub

    End Class

End Namespace
