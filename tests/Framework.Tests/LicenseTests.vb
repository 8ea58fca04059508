Imports System.Windows.Forms
Imports SOLROTIA.FrameWork.Common

Public Class LicenseTests

    <Fact>
    Public Sub RegisterFormStoresTheTypedSerialAndReportsThatItFails()
        ' Built from an app name and a request code only, the licence has no serial, so the form
        ' opens with an empty serial box.
        Dim lic As New License("APP", "ABCDEFGHJKLMNP")
        Dim shown As String = Nothing, message As String = Nothing
        ' The handler is armed before Register is called, because Register shows its form modally
        ' and returns only after it closes. The timer fires inside that modal loop.
        WhenOpen("Register", Sub(f)
                                 shown = f.Text & "|" & Ctl(f, "txtApp").Text & "|" & Ctl(f, "txtKey1").Text & "|" & Ctl(f, "txtSN").Text
                                 Ctl(f, "txtSN").Text = "12345-ABCDE"
                                 ' This must be armed before the OK click, since the click opens a
                                 ' modal message box and PerformClick returns only after it is
                                 ' closed.
                                 WhenOpen("MessageBoxForm", Sub(m)
                                                                message = m.Text & "|" & MessageText(m)
                                                                m.Close()
                                                            End Sub)
                                 CType(Ctl(f, "cmdOK"), Button).PerformClick()
                             End Sub)
        ' Register reports failure for the invalid serial, yet keeps the typed text, as Sn shows
        ' below.
        Assert.False(lic.Register(Nothing, Nothing))
        Assert.Equal("Registration|APP|ABCDEFGHJKLMNP|", shown)
        Assert.Equal("SOLROTIA Software|The licence key is not valid.", message)
        Assert.Equal("12345-ABCDE", lic.Sn)
    End Sub

    <Fact>
    Public Sub CancelKeepsTheOldSerialAndReportsNothing()
        ' The third argument is the serial already held, "OLD", which Cancel must leave in place.
        Dim lic As New License("APP", "ABCDEFGHJKLMNP", "OLD")
        Dim shown As String = Nothing
        WhenOpen("Register", Sub(f)
                                 shown = Ctl(f, "txtSN").Text & "|" & Ctl(f, "lblLicenseUsed").Text
                                 Ctl(f, "txtSN").Text = "NEW"
                                 ' Cancel must drop the "NEW" typed into the box.
                                 CType(Ctl(f, "cmdCancel"), Button).PerformClick()
                             End Sub)
        Assert.False(lic.Register(Nothing, Nothing))
        Assert.Equal("OLD|The licence key does not fit the request code.", shown)
        Assert.Equal("OLD", lic.Sn)
    End Sub

    <Fact>
    Public Sub RegisterButtonOnTheSplashOpensTheFormAndShowsTheSplashAgainWhenStillUnlicensed()
        Dim steps As New List(Of String)
        ' The Register handler is armed inside the splash handler before clicking cmdRegister,
        ' because that click opens the modal Register form and blocks until it closes.
        WhenOpen("SolrotiaSplashScreen", Sub(s)
                                             WhenOpen("Register", Sub(f)
                                                                      steps.Add("register, splash visible " & s.Visible)
                                                                      CType(Ctl(f, "cmdCancel"), Button).PerformClick()
                                                                  End Sub)
                                             CType(Ctl(s, "cmdRegister"), Button).PerformClick()
                                             ' This line runs only after Register has closed. The
                                             ' splash was hidden while Register was open and is
                                             ' shown again because the licence is still not valid.
                                             steps.Add("back, splash visible " & s.Visible)
                                             ' Closing the splash lets SplashScreen.Register
                                             ' return.
                                             CType(Ctl(s, "cmdClose"), Button).PerformClick()
                                         End Sub)
        SplashScreen.Register("Tool", "Reads files", "1.2", "(c)", New License("APP", "ABCDEFGHJKLMNP"), Nothing, Nothing)
        Assert.Equal({"register, splash visible False", "back, splash visible True"}, steps)
    End Sub

    <Fact>
    Public Sub RegisterFormOffersOnlineRegistrationOnlyWhenAllowed()
        Dim shown As String = Nothing
        WhenOpen("Register", Sub(f)
                                 shown = Ctl(f, "cmdRegisterOnline").Visible & "|" & Ctl(f, "lblRegisterOnline").Visible
                                 CType(Ctl(f, "cmdCancel"), Button).PerformClick()
                             End Sub)
        ' The fourth constructor argument, False, hides the online button while its label stays
        ' visible.
        Call New License("APP", "ABCDEFGHJKLMNP", "", False).Register(Nothing, Nothing)
        Assert.Equal("False|True", shown)
    End Sub

    <Fact>
    Public Sub KeyCheckRefusesMissingOrMalformedParts()
        ' sn has groups of 5, 5, 5, 5 and 4 characters. The four licences lack a serial, keep that
        ' 4-character last group, have an empty app name, or have an empty request code, with the
        ' last two given a fifth character.
        Dim sn = "00000-00000-00000-00000-0000"
        For Each lic In {New License("APP", "ABCDEFGHJKLMNP"), New License("APP", "ABCDEFGHJKLMNP", sn),
                         New License("", "ABCDEFGHJKLMNP", sn & "0"), New License("APP", "", sn & "0")}
            Assert.False(lic.CheckLicenseKey())
            ' A refused check leaves Code at 0.
            Assert.Equal(0US, lic.Code)
        Next
    End Sub

    <Fact>
    Public Sub WellFormedSerialThatDoesNotFitTheRequestCodeNeverPasses()
        Dim lic As New License("APP", "ABCDEFGHJKLMNP")
        lic.Sn = "ABCDE-FGHJK-LMNPR-STVWX-YZ012"
        Dim passed As Boolean? = Nothing
        ' If the check throws, passed stays Nothing; NotEqual(True) accepts both False and
        ' Nothing.
        Try
            passed = lic.CheckLicenseKey()
        Catch ex As UriFormatException
            ' Mono has no WinNT:// directory, so the last try, the computer's SID, can't be read.
        End Try
        Assert.NotEqual(True, passed)
    End Sub

    <Fact>
    Public Sub TrialCountsDownFromItsDaysAndItsSavedKeysComeBack()
        Dim first = New License("APP", "").TimeBomb
        first.Init("", "", 30)
        Assert.True(first.Ok())
        Assert.Equal(30, first.DaysLeft())
        Dim again = New License("APP", "").TimeBomb
        ' The two keys that Init produced, read back as first(1) and first(2), restore the same
        ' trial for the same app with all 30 days.
        again.Init(first(1), first(2), 30)
        Assert.True(again.Ok())
        Assert.Equal(30, again.DaysLeft())
    End Sub

    <Fact>
    Public Sub TrialAcceptsOneKeyMissingButRefusesForeignSwappedOrDamagedKeys()
        Dim saved = New License("APP", "").TimeBomb
        saved.Init("", "", 30)
        Dim k1 = saved(1), k2 = saved(2)
        Dim foreign = New License("OTHER", "").TimeBomb
        foreign.Init("", "", 30)
        ' Each case pairs the keys given to Init with whether the trial must pass. Either key
        ' alone passes. Swapped keys, a prefixed key, junk, both keys of another app, or one of
        ' them mixed in all fail.
        Dim cases = {({k1, ""}, True), ({"", k2}, True), ({k2, k1}, False), ({k1, "x" & k2}, False),
                     ({"garbage", ""}, False), ({foreign(1), foreign(2)}, False), ({k1, foreign(2)}, False)}
        For Each c In cases
            Dim tb = New License("APP", "").TimeBomb
            tb.Init(c.Item1(0), c.Item1(1), 30)
            Assert.Equal(c.Item2, tb.Ok())
            ' A refused trial reports 0 days, and an accepted one the full 30 given to Init.
            Assert.Equal(If(c.Item2, 30, 0), tb.DaysLeft())
        Next
    End Sub

    <Fact>
    Public Sub TrialWithNoDaysLeftHasExpired()
        Dim tb = New License("APP", "").TimeBomb
        ' With 0 days a fresh trial has already expired.
        tb.Init("", "", 0)
        Assert.False(tb.Ok())
        Assert.Equal(0, tb.DaysLeft())
    End Sub

End Class
