' Holds the state of a field-properties editor control and provides shared helpers that turn
' formatted text into display values. Two helpers split a numeric string at a dot or, if there is
' none, at the current culture's currency decimal separator. One keeps the part before that point
' and the other the part after it. A third maps a case-option code to its label.
Imports System.Globalization
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Schema

Namespace DesignerUI.FieldEditor
Partial Friend Class FieldPropertiesPanel
    Inherits System.Windows.Forms.UserControl

    Friend SettingsTable As System.Collections.Hashtable

    Friend CurrentColumn As GalvaVik.Designer.Schema.ApplicationDataCache

    Friend IsLoaded As Boolean

    Friend IsEditing As Boolean = False

    Friend CurrentField As TypedTreeNode

    Friend IsReadOnly As Boolean

    Friend SelectedFieldName As String
    Friend ParentControl As System.Windows.Forms.UserControl
    Friend FieldList As System.Collections.ArrayList
    Friend PrimaryKeys As GalvaVik.Designer.Schema.ColumnDefinition()
    Friend VirtualKeys As GalvaVik.Designer.Schema.ColumnDefinition()
    Friend DbTable As GalvaVik.Designer.DesignerOptions
    Friend DbSchema As GalvaVik.Designer.Schema.TableDefinition2
    Friend PendingChanges As System.Collections.ArrayList

    Friend Const DefaultScaleFactor As Decimal = 1D

    Friend Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps the text before the first "." or, if there is none, before the first currency decimal
    ''' separator, then passes it to RemoveInvalidCharsFromString with the digits 0–9; "12.50"
    ''' becomes "12" before that call.
    ''' </summary>
    Friend Shared Function GetIntegerDigits(ByVal by As String) As String
        Try
            If (by.IndexOf(".") >= 0) Then
                by = by.Substring(0, by.IndexOf("."))
            Else
                Dim _do As String = NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator
                If (by.IndexOf(_do) >= 0) Then
                    by = by.Substring(0, by.IndexOf(_do))
                End If
            End If

            by = BaseClasses.Utils.StringUtils.RemoveInvalidCharsFromString("0123456789".ToCharArray(), by)
            Return by
        Catch ex As Exception
            Return by
        End Try
    End Function

    ''' <summary>
    ''' Works like GetIntegerDigits but on the last separator, so "12.50" gives "50"; there is no
    ''' Try, so a Nothing input throws.
    ''' </summary>
    Friend Shared Function ForeignKeysPanel(ByVal by As String) As String
        If (by.LastIndexOf(".") >= 0) Then
            by = by.Substring(by.LastIndexOf(".") + 1)
        Else
            Dim _do As String = NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator
            If (by.LastIndexOf(_do) >= 0) Then
                by = by.Substring(by.LastIndexOf(_do) + 1)
            End If
        End If

        by = BaseClasses.Utils.StringUtils.RemoveInvalidCharsFromString("0123456789".ToCharArray(), by)
        Return by
    End Function

    Private Function ToYesNo(ByVal by As Boolean) As String
        If (by) Then
            Return "Yes"
        Else
            Return "No"
        End If

    End Function

    Friend Shared Function LookupDisplayName(ByVal by As String) As String
        Dim exp As SelectOption
        ' "A,notrim" is compared as "A"; the first option with an equal Value supplies the
        ' Display, and "" is returned when none matches.
        by = by.Replace("notrim", "").Replace(",", "")

        Dim availableFormats As System.Collections.ArrayList = FieldTypeRegistry.GetCaseOptions("String")
        For Each exp In availableFormats
            If exp.Value = by Then
                Return exp.Display
            End If
        Next

        Return ""
    End Function

End Class
End Namespace
