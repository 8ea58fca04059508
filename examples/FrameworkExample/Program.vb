Imports SOLROTIA.FrameWork.Common

''' <summary>
''' Starts a Windows Forms app that calls the framework and logs each result or error in a list.
''' Program creates MainForm and sends UI-thread exceptions to its log. MainForm makes one button
''' per framework call. All handlers share one Settings object for the app's data folder. The
''' splash, about and licence handlers share one License that is built on first use. The serial
''' saved by registration is read only when that License is first built, and Restore window needs an
''' earlier Save window.
''' </summary>
Module Program
    Sub Main()
        Application.EnableVisualStyles()
        Dim main As New MainForm()
        ' An error in any call, also inside the framework's dialogs, is shown in the list.
        AddHandler Application.ThreadException, Sub(sender, e) main.Log(e.Exception.GetType().Name & ": " & e.Exception.Message)
        ' The handler is added before Run, so exceptions thrown in button clicks inside the
        ' message loop go to the log instead of the default error dialog.
        Application.Run(main)
    End Sub
End Module

''' <summary>One button per call of the framework; each result or error goes to the list.</summary>
Public Class MainForm
    Inherits Form

    Private Const App As String = "FrameworkExample"
    Private ReadOnly _log As New ListBox With {.Dock = DockStyle.Fill, .HorizontalScrollbar = True}
    Private ReadOnly _settings As New Settings(Settings.Destination.Appdata, App, App)
    Private _license As License

    Public Class Options
        Public Property Runs As Integer
        Public Property LastRun As Date
        <Settings.SettingsCrypt> Public Property Password As String
    End Class

    Public Sub New()
        Text = "Framework example"
        Size = New Size(640, 420)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 100}
        ' Docking follows reverse add order, so the panel added after the list takes the top and
        ' the list fills the rest.
        Controls.Add(_log)
        Controls.Add(buttons)
        ' The CType on the first entry types the tuple array as (String, Action), so the later
        ' AddressOf entries convert to Action.
        For Each b In {("Splash", CType(AddressOf ShowSplash, Action)), ("Splash in thread", AddressOf ShowSplashInThread),
                       ("Register splash", AddressOf ShowRegisterSplash), ("About", AddressOf ShowAbout), ("About HTML", AddressOf ShowAboutHtml),
                       ("Licence", AddressOf RegisterLicence), ("Settings", AddressOf WriteAndReadSettings),
                       ("Save window", AddressOf SaveWindow), ("Restore window", AddressOf RestoreWindow), ("Tools", AddressOf UseTools)}
            Dim act = b.Item2
            Dim button As New Button With {.Text = b.Item1, .AutoSize = True}
            AddHandler button.Click, Sub() act()
            buttons.Controls.Add(button)
        Next
    End Sub

    Friend Sub Log(text As String)
        _log.Items.Add(text)
        ' Scrolls so the newest line stays in view.
        _log.TopIndex = _log.Items.Count - 1
    End Sub

    ''' <summary>The licence is bound to this computer's request code; Mono can't compute one.</summary>
    Private Function Licence() As License
        ' Built once and reused, so later Serial values in the settings are not reread until
        ' restart.
        If _license Is Nothing Then
            Dim key1 = ""
            Try
                ' If no key can be computed, key1 keeps its initial value and the licence is still
                ' built.
                key1 = License.GetKey1ForComputer(True)
            Catch ex As Exception
                Log("No request code for this computer: " & ex.Message)
            End Try
            _license = New License(App, key1, CStr(_settings.GetValue("Serial", GetType(String), "")))
        End If
        Return _license
    End Function

    Private Sub ShowSplash()
        ' The extra True is the only difference from the call in ShowSplashInThread.
        SplashScreen.Show(App, "Calls the framework", "1.0", "(c) example", Nothing, Me, True)
        Log("Splash closed itself")
    End Sub

    Private Sub ShowSplashInThread()
        SplashScreen.Show(App, "Calls the framework", "1.0", "(c) example", Nothing, Me)
        Log("Splash runs in its own thread")
    End Sub

    Private Sub ShowRegisterSplash()
        SplashScreen.Register(App, "Calls the framework", "1.0", "(c) example", Licence(), Nothing, Me)
        Log("Licence valid: " & Licence().CheckLicenseKey())
    End Sub

    Private Sub ShowAbout()
        About.Show(App, "Calls the framework", "1.0", "(c) example", App, "-", "", Licence(), Nothing, Me)
    End Sub

    Private Sub ShowAboutHtml()
        Dim html = About.Html.StandardHtml(AboutHtml.StandardHtmlType.AgbDe)
        html = About.Html.TextAdd(html, "Example", "Shown by the about box.", AboutHtml.Position.End)
        ' Line breaks become spaces so the whole HTML fits on one list line.
        Log(About.Html.HtmlAdd(html, "<hr>", AboutHtml.Position.Beginn).Replace(vbCrLf, " "))
    End Sub

    Private Sub RegisterLicence()
        Dim ok = Licence().Register(Nothing, Me)
        ' The serial is stored whether or not registration succeeded.
        _settings.SetValue("Serial", Licence().Sn)
        Log("Licence valid: " & ok & ", serial: " & Licence().Sn)
    End Sub

    Private Sub WriteAndReadSettings()
        Dim options As New Options()
        _settings.ReadClassProperties(options)
        options.Runs += 1
        options.LastRun = Now
        options.Password = "secret"
        _settings.WriteClassProperties(options)
        Dim back As New Options()
        ' A fresh instance shows what the round trip through the settings really returns.
        _settings.ReadClassProperties(back)
        ' Puts the stored entry of the SettingsCrypt property next to the value read back.
        Log(String.Format("Runs {0}, last run {1}, password {2}, stored as {3} in {4}", back.Runs, back.LastRun, back.Password,
                          _settings.GetValueList()("Password"), _settings.ConfigFilePath))
    End Sub

    Private Sub SaveWindow()
        _settings.SetValue("Window", Window.GetPositionAndSize(Me))
        Log("Window saved: " & CStr(_settings.GetValue("Window", GetType(String))))
    End Sub

    Private Sub RestoreWindow()
        ' With nothing saved, the empty default is passed. The log shows the call's result and the
        ' form's bounds afterwards.
        Log("Window restored: " & Window.SetPositionAndSize(Me, CStr(_settings.GetValue("Window", GetType(String), ""))) & " " & Bounds.ToString())
    End Sub

    Private Sub UseTools()
        ' Turns the ListBox's untyped item collection into a typed list.
        Dim lines = Tools.CastObjectCollectionTo(Of String)(_log.Items)
        Log("As List(Of String) the log holds " & lines.Count & " lines")
        Log("Document Manager key without its access key: '" & Tools.GetDokumentManagerKey(16001, "") & "'")
    End Sub

End Class
