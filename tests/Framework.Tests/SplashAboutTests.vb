Imports System.Windows.Forms
Imports SOLROTIA.FrameWork.Common

Public Class SplashAboutTests

    <Fact>
    Public Sub ModalSplashShowsItsTextsAndClosesItselfAfterThreeSeconds()
        Dim seen As String = Nothing
        ' The timed splash hides its close button.
        WhenOpen("SolrotiaSplashScreen", Sub(f) seen = Ctl(f, "lblDescription").Text & "|" & Ctl(f, "lblVersion").Text & "|" & Ctl(f, "cmdClose").Visible)
        Dim sw = Diagnostics.Stopwatch.StartNew()
        ' The final True makes the call modal, so it returns only once the splash has closed
        ' itself.
        SplashScreen.Show("Tool", "Reads files", "1.2", "(c)", Nothing, Nothing, True)
        Assert.Equal("Reads files|1.2|False", seen)
        ' The lower bound leaves a little slack under the three seconds for timer timing.
        Assert.InRange(sw.ElapsedMilliseconds, 2900, 8000)
    End Sub

    <Fact>
    Public Sub SplashInItsThreadReturnsAtOnceAndClosesItself()
        ' ToArray copies OpenForms first because the splash runs on another thread and may change
        ' the collection while it is being read.
        Dim isOpen = Function() Application.OpenForms.Cast(Of Form).ToArray().Any(Function(x) x.GetType().Name = "SolrotiaSplashScreen")
        Dim sw = Diagnostics.Stopwatch.StartNew()
        SplashScreen.Show("Tool", "Reads files", "1.2", "(c)", Nothing, Nothing)
        Assert.True(sw.ElapsedMilliseconds < 1500)
        ' The test waits up to 2.5 seconds for the splash to appear, then up to 10 for it to close
        ' itself.
        While Not isOpen() AndAlso sw.ElapsedMilliseconds < 2500
            Threading.Thread.Sleep(50)
        End While
        Assert.True(isOpen())
        While isOpen() AndAlso sw.ElapsedMilliseconds < 10000
            Threading.Thread.Sleep(50)
        End While
        Assert.False(isOpen())
        Assert.InRange(sw.ElapsedMilliseconds, 2900, 10000)
    End Sub

    <Fact>
    Public Sub AModalSplashsCloseButtonIsEnabledWhenItsCountdownEnds()
        Dim enabled As New List(Of Boolean)
        WhenOpen("SolrotiaSplashScreen", Sub(f)
                                             ' The button must be disabled when the form opens and
                                             ' enabled 3.5 seconds later, past the 2-second
                                             ' countdown.
                                             Dim close = CType(Ctl(f, "cmdClose"), Button)
                                             enabled.Add(close.Enabled)
                                             ' A second timer started inside the first handler
                                             ' does the later check and then closes the form so
                                             ' ShowDialog returns.
                                             Dim later As New Timer With {.Interval = 3500}
                                             AddHandler later.Tick, Sub()
                                                                        later.Stop()
                                                                        enabled.Add(close.Enabled)
                                                                        f.Close()
                                                                    End Sub
                                             later.Start()
                                         End Sub)
        ' No public call asks for a countdown: seconds to show 0, seconds to close 2, not in a thread.
        Dim splashType = GetType(SplashScreen).Assembly.GetType("SOLROTIA.FrameWork.Common.SolrotiaSplashScreen")
        ' The arguments are positional, as the comment above gives them: 0 seconds to show, 2 to
        ' close, and False for not in a thread.
        Using splash = CType(Activator.CreateInstance(splashType, "Tool", "Reads files", "1.2", "(c)", 0, 2, False, Nothing, Nothing, False, Nothing), Form)
            splash.ShowDialog()
        End Using
        Assert.Equal({False, True}, enabled)
    End Sub

    <Fact>
    Public Sub RegisterSplashAppearsForAnUnlicensedKeyAndWaitsForClose()
        Dim seen As String = Nothing
        WhenOpen("SolrotiaSplashScreen", Sub(f)
                                             ' An unlicensed key shows the register button, and
                                             ' the version label gets a "Version " prefix.
                                             seen = Ctl(f, "lblVersion").Text & "|" & Ctl(f, "cmdRegister").Visible
                                             CType(Ctl(f, "cmdClose"), Button).PerformClick()
                                         End Sub)
        SplashScreen.Register("Tool", "Reads files", "1.2", "(c)", New License("APP", "ABCDEFGHJKLMNP"), Nothing, Nothing)
        Assert.Equal("Version 1.2|True", seen)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndTheRegisterButtonOnlyWithALicence()
        Dim seen As New List(Of String)
        ' A new WhenOpen is armed before each About call because its timer stops after the first
        ' form it finds.
        Dim closeIt = Sub(f As Form)
                          seen.Add(Ctl(f, "lblVersion").Text & "|" & Ctl(f, "cmdRegister").Visible & "|" & Ctl(f, "cmdClose").Visible)
                          CType(Ctl(f, "cmdClose"), Button).PerformClick()
                      End Sub
        WhenOpen("SolrotiaSplashScreen", closeIt)
        About.Show("Tool", "Reads files", "1.2", "(c)", "Product", "Mark", "<p>x</p>", Nothing, Nothing, Nothing)
        WhenOpen("SolrotiaSplashScreen", closeIt)
        ' Only this call passes a licence, and only this one must show the register button.
        About.Show("Tool", "Reads files", "1.2", "(c)", "Product", "Mark", "<p>x</p>", New License("APP", "ABCDEFGHJKLMNP"), Nothing, Nothing)
        Assert.Equal({"Version 1.2|False|True", "Version 1.2|True|True"}, seen)
    End Sub

    <Fact>
    Public Sub AboutHtmlInsertsTextIntoTheStandardPage()
        ' TextAdd puts a CRLF, the caption in h1, another CRLF and the text in p just before
        ' </body>.
        Dim html = About.Html.TextAdd(About.Html.StandardHtml(AboutHtml.StandardHtmlType.EmptyBopdy), "Terms", "Read them.", AboutHtml.Position.End)
        Assert.Equal("<html><head><meta charset=""utf-8""></head><body>" & vbCrLf & "<h1>Terms</h1>" & vbCrLf & "<p>Read them.</p></body></html>", html)
    End Sub

    <Fact>
    Public Sub StandardHtmlGivesOnePagePerTypeAndNothingForNone()
        ' Each Agb type gives a page with its own lang attribute.
        Assert.Contains("lang=""de-AT""", About.Html.StandardHtml(AboutHtml.StandardHtmlType.AgbAt))
        Assert.Contains("lang=""de-CH""", About.Html.StandardHtml(AboutHtml.StandardHtmlType.AgbCh))
        Assert.Contains("lang=""de-DE""", About.Html.StandardHtml(AboutHtml.StandardHtmlType.AgbDe))
        Assert.Equal("", About.Html.StandardHtml(AboutHtml.StandardHtmlType.None))
    End Sub

    <Fact>
    Public Sub HtmlAddPlacesTheInsertAtEitherEndOfTheBody()
        ' Beginn inserts right after the opening tag and End right before the closing one, with
        ' tags found in either letter case.
        Assert.Equal("<html><BODY>[x]old</BODY></html>", About.Html.HtmlAdd("<html><BODY>old</BODY></html>", "[x]", AboutHtml.Position.Beginn))
        Assert.Equal("<body>old[x]</body>", About.Html.HtmlAdd("<body>old</body>", "[x]", AboutHtml.Position.End))
        ' Empty caption and text add nothing.
        Assert.Equal("<body>old</body>", About.Html.TextAdd("<body>old</body>", "", "", AboutHtml.Position.End))
    End Sub

    <Fact>
    Public Sub HtmlAddLeavesPagesWithoutAPlainBodyTagUnchanged()
        ' Only a bare body tag counts: a page without one, or with attributes on it, comes back
        ' unchanged.
        Assert.Equal("<p>no body</p>", About.Html.HtmlAdd("<p>no body</p>", "[x]", AboutHtml.Position.End))
        Assert.Equal("<body class=""a"">old</body>", About.Html.HtmlAdd("<body class=""a"">old</body>", "[x]", AboutHtml.Position.End))
    End Sub

End Class
