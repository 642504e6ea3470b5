Imports System.Globalization
Imports GalvaVik.Designer

Namespace DesignerUI

Partial Friend Class DomainSourceStep

    Friend Const DefaultSuffix As String = " (default)"
    ''' <summary>
    ''' Returned by GetValue when the key is absent, so it stays distinct from the empty string
    ''' returned for a key with no quoted value.
    ''' </summary>
    Friend Const NotFoundMarker As String = "___!not0123456789Found!___"
    Friend TipsEnabled As Boolean
    Friend ConnectionString As String
    Friend DomainsLoaded As Boolean
    Friend Const EditSuffix As String = " (to edit...)"
    Friend IsEditing As Boolean
    Friend DomainList As List(Of String)
    Friend Shared AutoLoadEnabled As Boolean = True
    Friend Shared SharedDomains As New List(Of String)

#Region "DB Page Methods"

    Protected Overrides Sub OnInitializeStep(ByVal e As EventArgs)

    End Sub

#End Region


#Region "AD"

    Private Sub GetADDomains()

        Dim domains As String
        Dim t() As String
        Dim x() As Char
        Dim i As Integer

        domains = AppInfoSettings.Current.GetOptionString("ConnectionStringFromAD", Nothing, "")

        If domains <> "" Then
            ReDim x(0)
            x(0) = ";"c
            ' The option holds domains separated by semicolons. RemoveEmptyEntries drops empty
            ' pieces, such as those from ";;".
            t = domains.Split(x, StringSplitOptions.RemoveEmptyEntries)

            For i = 0 To t.Length - 1
                ' Duplicates are skipped regardless of case and surrounding spaces, but the entry
                ' is added untrimmed. DomainList must already exist.
                If (Not ContainsEntry(DomainList, t(i))) Then DomainList.Add(t(i))
            Next
        End If

    End Sub

    Private Function CreateConnectionString(ByVal domain As String, ByVal name As String) _
                                               As String
        Dim cs As String
        Dim sNameSufix As String

        ' Return empty string if domain or name string not provided
        If name Is Nothing Or domain Is Nothing Then Return ""

        ' Return empty string domain not a web domain
        If domain.IndexOf(".") < 0 Then Return ""

        sNameSufix = name.Substring(6)

        ' Create connection string
        cs = "LDAP://" & domain & sNameSufix

        ' Return connection string
        Return cs
    End Function


    Private Sub PopulateDomainComboBox()

        Me.DoPopulateStringListBox(DomainList, False)
    End Sub

    Friend Function ContainsEntry(ByVal csList As List(Of String), ByVal str As String) As Boolean
        Dim csItem As String

        For Each csItem In csList
            ' Matching uses invariant-culture uppercase and trims whitespace. str must not be
            ' Nothing.
            If csItem.ToUpper(CultureInfo.InvariantCulture).Trim = str.ToUpper(CultureInfo.InvariantCulture).Trim Then
                Return True
            End If
        Next

        Return False

    End Function

    Friend Function ContainsEntry(ByVal csListBoxItemsCollection As CheckedListBox.ObjectCollection, ByVal str As String) As Boolean
        Dim item As Object

        For Each item In csListBoxItemsCollection
            If item.ToString.ToUpper(CultureInfo.InvariantCulture).Trim = str.ToUpper(CultureInfo.InvariantCulture).Trim Then
                Return True
            End If
        Next

        Return False

    End Function

    Private Shared Function GetValue(ByVal strName As String, ByVal input As String) As String

        ' Given search string (strName) find value string in DB connection string.
        ' Return "not found" string if search string is not found
        ' Return empty value string if there is no '"' character after the '=' before the next ';'.
        ' Otherwise, return value string.

        Dim index As Integer

        ' If nothing or empty string for inputs
        ' return special string
        If input Is Nothing OrElse input = "" OrElse strName Is Nothing OrElse strName = "" Then
            Return NotFoundMarker
        End If

        index = 0

        ' This skips any match of strName not followed by '='. For example, "Server" in 'Server =
        ' "db1";' stops at index 6, and the value returned is db1.
        Do While Not input.Substring(index).Trim().StartsWith("=") ' Value not delimited with '=' yet
            index = input.IndexOf(strName, index)
            If index < 0 Then Return NotFoundMarker
            index = index + strName.Length
        Loop

        Dim segEnd As Integer = input.IndexOf(";"c, index)
        If segEnd < 0 Then segEnd = input.Length
        index = input.IndexOf(""""c, index, segEnd - index) + 1  ' Get '"' after '='
        ' IndexOf gives -1 when no quote follows before the next ';' (or the end), so 0 here
        ' means there is none.
        If index = 0 Then Return ""

        Dim last As Integer = input.IndexOf(""""c, index)
        If last < 0 Then last = input.Length

        Return input.Substring(index, last - index)

    End Function


#End Region

#Region "Step navigation methods"

    Private Sub DomainSourceStep_ShowStep(ByVal sender As Object, ByVal e As TSWizards.ShowStepEventArgs)


    End Sub
#End Region

End Class


End Namespace
