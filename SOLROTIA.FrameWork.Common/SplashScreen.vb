''' <summary>
''' Shows the splash form, and shows a dialog when licensing fails. Show and Register fall back to
''' the current thread's culture when none is given. When no owner window can be resolved, the
''' dialog has no owner. In modal mode, Show uses ShowDialog and disposes the form afterwards;
''' otherwise it passes the same values to SplashScreenThread.Show. Register does nothing when a
''' license exists and CheckLicenseKey returns True. Otherwise it shows the dialog with the
''' localized Version prefix, passing True where Show passes False.
''' </summary>
Public Class SplashScreen

    Public Shared Sub Show(ByVal title As String, ByVal description As String, ByVal version As String, ByVal copyright As String, ByVal cultureInfo As System.Globalization.CultureInfo, ByVal owner As Object, Optional ByVal modal As Boolean = False)
        If cultureInfo Is Nothing Then
            cultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        End If
        Dim frm As IWin32Window = Util.GetWindowFromOwner(owner)
        If modal Then
            Dim splash As SolrotiaSplashScreen
            splash = New SolrotiaSplashScreen(title, description, version, copyright, 3, 0, False, cultureInfo, Nothing, False, frm)
            If frm Is Nothing Then
                splash.ShowDialog()
            Else
                splash.ShowDialog(frm)
            End If
            splash.Dispose()
            splash = Nothing
            Exit Sub
        End If
        Dim splashThread As New SplashScreenThread()
        splashThread.Show(title, description, version, copyright, 3, 0, False, cultureInfo, Nothing, frm)
    End Sub

    Public Shared Sub Register(ByVal title As String, ByVal description As String, ByVal version As String, ByVal copyright As String, ByVal license As License, ByVal cultureInfo As System.Globalization.CultureInfo, ByVal owner As Object)
        If license Is Nothing OrElse Not license.CheckLicenseKey() Then
            If cultureInfo Is Nothing Then
                cultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
            End If
            Dim frm As IWin32Window = Util.GetWindowFromOwner(owner)
            Dim splash = New SolrotiaSplashScreen(title, description, Util.GetResLang(Function() My.Resources.Language.Version, cultureInfo) & " " & version, copyright, 0, 0, True, cultureInfo, license, False, frm)
            If frm Is Nothing Then
                splash.ShowDialog()
            Else
                splash.ShowDialog(frm)
            End If
            splash.Dispose()
            splash = Nothing
        End If
    End Sub

End Class
