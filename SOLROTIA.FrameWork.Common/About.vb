' Shows the about dialog and builds HTML text for it. About.Show resolves an owner window, puts a
' localized label before the version, and shows the splash form modally. AboutHtml is reachable
' only through About.Html. It returns stored HTML templates and splices extra markup into an HTML
' body.
Imports System.Drawing.Drawing2D

Public Class About

    Public Shared Sub Show(ByVal title As String, ByVal description As String, ByVal version As String, ByVal copyright As String, ByVal productname As String, ByVal trademark As String, ByVal infotextHtml As String, ByVal license As License, ByVal cultureInfo As System.Globalization.CultureInfo, ByVal owner As Object)

        Dim frm As IWin32Window = Util.GetWindowFromOwner(owner)
        ' The version line reads as the culture's localized Version word, then a space, then
        ' version. The license flag is True only when a license object was passed.
        Dim splash = New SolrotiaSplashScreen(title, description, Util.GetResLang(Function() My.Resources.Language.Version, cultureInfo) & " " & version, copyright, 0, 0, license IsNot Nothing, cultureInfo, license, False, frm)
        If frm Is Nothing Then
            splash.ShowDialog()
        Else
            splash.ShowDialog(frm)
        End If
        ' ShowDialog does not dispose the form when it closes, so it is disposed here once the
        ' dialog returns.
        splash.Dispose()
        splash = Nothing
    End Sub

    ''' <summary>
    ''' Each read returns a new instance, and the constructor is Friend.
    ''' </summary>
    Public Shared ReadOnly Property Html() As AboutHtml
        Get
            Return New AboutHtml()
        End Get
    End Property

End Class

<System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public NotInheritable Class AboutHtml
    Friend Sub New()
    End Sub
    Public Enum Position
        Beginn
        [End]
    End Enum

    Public Enum StandardHtmlType
        None
        EmptyBopdy
        AgbDe
        AgbAt
        AgbCh
    End Enum

    Public Function StandardHtml(ByVal type As StandardHtmlType) As String
        Select Case type
            Case StandardHtmlType.EmptyBopdy
                Return My.Resources.Leer_HTML
            Case StandardHtmlType.AgbDe
                Return My.Resources.AGB_de_HTML
            Case StandardHtmlType.AgbAt
                Return My.Resources.AGB_at_HTML
            Case StandardHtmlType.AgbCh
                Return My.Resources.AGB_ch_HTML
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' caption and text must not be Nothing, since their Length is read. Empty parts are left out,
    ''' and each present part starts on a new line.
    ''' </summary>
    Public Function TextAdd(ByVal html As String, ByVal caption As String, ByVal text As String, ByVal position As Position) As String
        Dim insidetext As String = ""
        If caption.Length > 0 Then insidetext &= vbCrLf & "<h1>" & caption & "</h1>"
        If text.Length > 0 Then insidetext &= vbCrLf & "<p>" & text & "</p>"
        Return HtmlAdd(html, insidetext, position)
    End Function

    Public Function HtmlAdd(ByVal html As String, ByVal htmlInsidebBody As String, ByVal position As Position) As String
        Dim before As String = ""
        Dim actual As String = ""
        Dim after As String = ""
        ' The tags are matched case-insensitively, and the positions are 1-based. For
        ' "<html><body>X</body></html>", bodyStart is 7 and bodyEnd is 14. That gives before
        ' "<html><body>", actual "X" and after "</body></html>".
        Dim bodyStart As Long = InStr(html, "<body>", CompareMethod.Text)
        Dim bodyEnd As Long = InStr(html, "</body>", CompareMethod.Text)
        If bodyStart > 0 And bodyEnd > 0 Then
            before = Left(html, CInt(bodyStart + 5))
            actual = Mid(html, CInt(bodyStart + 6), CInt(bodyEnd - bodyStart - 6))
            after = Right(html, CInt(html.Length - bodyEnd + 1))

        End If
        ' Joining before, actual and after rebuilds html exactly. If a tag is missing, html comes
        ' back unchanged.
        If before.Length > 0 And after.Length > 0 Then
            Select Case position
                Case Position.Beginn
                    Return before & htmlInsidebBody & actual & after
                Case Position.End
                    Return before & actual & htmlInsidebBody & after
                Case Else
                    Return before & actual & after
            End Select
        Else
            Return html
        End If
    End Function

End Class
