' Keeps a list of "name=value" URL parameters for a dialog and lets the user edit one entry at a
' time from ParameterListBox. ParameterList has no list of its own at first, so edits have no
' effect until a caller assigns one directly or through RedirectURLParams. An edit writes to the
' same index in the list and in the list box, so the two must hold the entries in the same order.
' Helper functions split a query string on "&", decide from a {token} whether a value should be
' URL-encoded, test integer text and test whether a file exists.
Namespace DesignerUI
Partial Friend Class RedirectUrlDialog

#Region "VARIABLES"
    ''' <summary>
    ''' Declared without New, so it stays Nothing until it is assigned directly or through
    ''' RedirectURLParams.
    ''' </summary>
    Friend ParameterList As System.Collections.ArrayList

    Friend Property RedirectURLParams() As System.Collections.ArrayList
        Get
            Return ParameterList
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            ParameterList = Value
        End Set
    End Property

#End Region

#Region "EVENTS"

    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RedirectHelpPictureBox.Click
        Dim helpPath As System.String
        helpPath = "URLParameterProperties"
        HelpLauncher.ShowHelpTopic(Me, helpPath)
    End Sub

    ''' <summary>
    ''' Double-clicking an entry runs the same path as the Edit button, with the same guards.
    ''' </summary>
    Private Sub ParameterListBox_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ParameterListBox.DoubleClick
        EditParameterButton_Click(eventSender, eventArgs)
    End Sub

#End Region

#Region "FUNCTIONS"
    ''' <summary>
    ''' Splits a query string into its "&amp;"-separated parts, for example "a=1&amp;b=2" gives
    ''' {"a=1", "b=2"}. If there is no "&amp;", or the first one is at position 0, the text comes
    ''' back whole as a one-element array. Nothing gives Nothing.
    ''' </summary>
    Private Function GetPeviousURLParameters(ByVal textvalues As String) As String()

        If Not IsNothing(textvalues) Then
            If textvalues.IndexOf("&") > 0 Then
                Dim delimStr As String = "&"
                Dim delimiter() As Char = delimStr.ToCharArray()
                Return textvalues.Split(delimiter)
            Else
                Dim temparray() As String
                ReDim temparray(0)
                temparray(0) = textvalues
                Return temparray
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns False for "NoUrlEncode" right after the first "{": in "{NoUrlEncode:x}" the marker
    ''' is at 1 and "{" is at 0, so 1 - 0 - 1 = 0. The marker anywhere else returns True. Otherwise
    ''' the token runs from the first "{" to the next ":", or to "}", and is upper-cased
    ''' invariantly. Listed names give False and any other token gives True.
    ''' </summary>
    Friend Function ShouldUrlEncode(ByVal TextValue As String) As Boolean

        Dim strToken As String = ""
        ' Nothing or an empty string skips every Return, so the function yields False, the Boolean
        ' default.
        If Not IsNothing(TextValue) Then
            If Not TextValue = "" Then
                If TextValue.IndexOf("NoUrlEncode") >= 0 Then
                    If TextValue.IndexOf("NoUrlEncode") - TextValue.IndexOf("{") - 1 = 0 Then
                        Return False
                    End If

                    Return True
                End If

                ' The ":" search starts just after the first "{", so a colon that comes before the
                ' brace is not used as the token's end.
                If TextValue.IndexOf(":", TextValue.IndexOf("{") + 1) > 0 Then
                    strToken = TextValue.Substring(TextValue.IndexOf("{") + 1, TextValue.IndexOf(":", TextValue.IndexOf("{") + 1) - TextValue.IndexOf("{") - 1)
                ElseIf TextValue.IndexOf("}") < 0 Then
                    Return True
                Else
                    strToken = TextValue.Substring(TextValue.IndexOf("{") + 1, TextValue.IndexOf("}") - TextValue.IndexOf("{") - 1)
                End If

                strToken = BaseClasses.Utils.StringUtils.InvariantUCase(strToken)

                ' For example, "{fv:Name}" yields "FV" and returns False, while "{Custom}" yields
                ' "CUSTOM" and returns True.
                If strToken.Equals("FK") = False AndAlso strToken.Equals("FV") = False AndAlso strToken.Equals("FDV") = False Then
                    If strToken.Equals("FVS") = False AndAlso strToken.Equals("DK") = False AndAlso strToken.Equals("PAGE") = False Then
                        If strToken.Equals("PAGECOUNT") = False AndAlso strToken.Equals("TNAME") = False AndAlso strToken.Equals("PK") = False Then
                            If strToken.Equals("ID") = False Then
                                Return True
                            End If
                        End If
                    End If
                End If
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Integer.Parse throws on null, on non-integer text and on values outside the Integer range,
    ''' and any such exception makes the result False. For example, "-12" gives True and "1.5" gives
    ''' False.
    ''' </summary>
    Private Function isnumeric(ByVal stNumber As String) As Boolean
        Dim isNums As Boolean = True
        Try
            Dim numValue As Integer = Integer.Parse(stNumber)
        Catch ex As System.Exception
            isNums = False
        End Try
        Return isNums
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '	This function checks if a file with the path "stfileName" exists.
    '	If the file exists, return TRUE, else returns FALSE
    '------------------------------------------------------------------------------------------------------------------------------
    Private Function FileValid(ByVal stfileName As String, ByRef newfileName As String) As Boolean
        ' The output parameter is always cleared and never filled, so callers get only the
        ' existence result.
        newfileName = ""
        If Not IsNothing(stfileName) AndAlso System.IO.File.Exists(stfileName) Then
            Return True
        End If

        Return False
    End Function

#End Region

    ''' <summary>
    ''' Edits the selected "name=value" parameter in place; nothing selected, or no list set, does
    ''' nothing.
    ''' </summary>
    Private Sub EditParameterButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditParameterButton.Click
        ' The list box index is used directly on ParameterList, so both must hold the entries in
        ' the same order.
        Dim index As Integer = ParameterListBox.SelectedIndex
        If index < 0 OrElse ParameterList Is Nothing Then Return
        Dim parameter As String = InputBox("Parameter (name=value):", "Edit Parameter", CStr(ParameterListBox.Items(index)))
        ' InputBox returns an empty string on Cancel, so Cancel and whitespace-only input both
        ' leave the entry unchanged.
        If parameter.Trim() = "" Then Return
        ParameterList(index) = parameter
        ParameterListBox.Items(index) = parameter
    End Sub

End Class
End Namespace
