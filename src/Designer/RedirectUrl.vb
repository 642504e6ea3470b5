' Splits a URL into the part before the first "?" and a list of parsed query parameters. ToString
' joins them back with "?" and "&".
Imports System.Text

Namespace Designer
    Public Class RedirectUrl
        Private _baseUrl As String
        Private _params As ArrayList

        Public ReadOnly Property BaseUrl() As String
            Get
                Return _baseUrl
            End Get
        End Property

        Public ReadOnly Property Params() As ArrayList
            Get
                Return _params
            End Get
        End Property

        Public Sub New(ByVal url As String)
            If IsNothing(url) OrElse url.Length = 0 Then
                Throw New ArgumentException("Invalid url format.")
            End If

            _baseUrl = url
            _params = New ArrayList()

            ' IndexOf > 0 means a "?" at position 0 is not a query separator, so "?a=1" stays
            ' whole as the base URL with no parameters.
            If url.IndexOf("?") > 0 Then
                Me._baseUrl = url.Substring(0, url.IndexOf("?"))
                Dim qstr As String = url.Substring(url.IndexOf("?") + 1)
                ' Splitting keeps empty pieces, so "a=1&&b=2" hands three pieces, one of them
                ' empty, to RedirectUrlParameter.Parse.
                Dim queryParams As String() = qstr.Split("&"c)

                Dim i As Integer

                For i = 0 To queryParams.Length - 1
                    Dim p As RedirectUrlParameter = RedirectUrlParameter.Parse(queryParams(i))
                    Me._params.Add(p)
                Next
            End If
        End Sub

        Public Overrides Function ToString() As String
            ' A URL without "?" has no parameters and comes back exactly as given.
            If Me.Params.Count = 0 Then
                Return _baseUrl
            End If

            Dim i As Integer
            Dim b As StringBuilder = New StringBuilder()

            b.Append(_baseUrl)
            b.Append("?")

            For i = 0 To Me.Params.Count - 1
                b.Append(CType(CType(Me.Params(i), Object), RedirectUrlParameter).ToString)
                ' The ampersand goes only between parameters, never after the last one.
                If i < (Me.Params.Count - 1) Then
                    b.Append("&")
                End If
            Next

            Return b.ToString
        End Function 'ToString

    End Class
End Namespace
