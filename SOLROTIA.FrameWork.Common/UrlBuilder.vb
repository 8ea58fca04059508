''' <summary>
''' Builds a URL from a scheme, a host with its path, and query values added one by one.
''' </summary>
Public Class UrlBuilder
    Private ReadOnly _scheme As String
    Private ReadOnly _hostAndPath As String
    Private ReadOnly _query As New List(Of String)

    Public Sub New(scheme As String, hostAndPath As String)
        _scheme = scheme
        _hostAndPath = hostAndPath
    End Sub

    ''' <summary>
    ''' Name and value are escaped, so "a b" is sent as "a%20b".
    ''' </summary>
    Public Sub AddQuery(name As String, value As String)
        _query.Add(Uri.EscapeDataString(name) & "=" & Uri.EscapeDataString(If(value, "")))
    End Sub

    Public Overrides Function ToString() As String
        Dim url As String = _scheme & "://" & _hostAndPath
        If _query.Count > 0 Then url &= "?" & String.Join("&", _query)
        Return url
    End Function
End Class
