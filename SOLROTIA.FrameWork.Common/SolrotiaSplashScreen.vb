' Shows a top-most splash window with version, description and a rendered title image, and closes
' it after a set number of seconds or through its close button. The constructor only stores
' settings and fills the controls. The Load handler starts the timers: the form's own timer when
' the window shares the caller's thread, or pool-thread timers when it runs in its own thread. A
' one-second countdown keeps the close button disabled until the lock time has passed. Every close
' path goes through Schliessen, which stops the timers and then closes the form or, in thread
' mode, raises CloseForm on the UI thread.
Imports System.ComponentModel

Friend NotInheritable Class SolrotiaSplashScreen
  ''' <summary>
  ''' Any non-zero value hides the close button; only positive values start an auto-close timer.
  ''' </summary>
  Private ReadOnly _secondsForShow As Integer = 0 ' Zeit, die der SplashScreen gezeigt wird
  ''' <summary>
  ''' Lowered by one on each countdown tick, and shown as the number on the close button until it is
  ''' re-enabled.
  ''' </summary>
  Private _secondsToClose As Integer = 0  ' Falls ungleich 0 kann der SplashScreen erst nach Ablauf dieser Zeit geschlossen werden

  Private ReadOnly _owner As IWin32Window = Nothing
  Private ReadOnly _runInThread As Boolean = False
  Private ReadOnly _license As License
  ''' <summary>
  ''' Captured from the constructing thread, so lookups made later from timer callbacks still use
  ''' that culture unless the constructor overrides it.
  ''' </summary>
  Private ReadOnly _cultureInfo As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
  '
  Private _timerAutoCloseThread As Timers.Timer
  ''' <summary>
  ''' Pool-thread timers: their Elapsed handlers must marshal to the UI thread before touching any
  ''' control.
  ''' </summary>
  Private _timerCloseEnabledThread As Timers.Timer
  '
  Public Event CloseForm()

  Public Sub New(title As String, description As String, version As String, copyright As String, secondsForShow As Integer, secondsToClose As Integer, registerVisible As Boolean, cultureInfo As Globalization.CultureInfo, ByRef lic As License, runInThread As Boolean, owner As IWin32Window)

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    If cultureInfo IsNot Nothing Then _cultureInfo = cultureInfo

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    TopMost = True
    _secondsForShow = secondsForShow
    _runInThread = runInThread
    _license = lic
    _owner = owner

    cmdClose.Image = Nothing
    cmdClose.Visible = secondsForShow = 0

    lblVersion.Text = version
    lblDescription.Text = description

    ' Renders the title at font size 230 and divides its size by 3, or by more if it would be
    ' wider than the picture box.
    picTitle.Image = TitleText(title, 230, 3, picTitle.Width)

    cmdRegister.Visible = registerVisible
    cmdRegister.Text = Util.GetResLang(Function() My.Resources.Language.Button_Register, cultureInfo)

    _secondsToClose = secondsToClose
    ' With a lock time of 5, the button starts disabled and bold and shows the short-seconds text
    ' filled with 5.
    If secondsToClose > 0 Then
      ' Info-Text anzeigen, und OK erst aktivieren nach Ablauf der Zeit
      cmdClose.Enabled = False
      cmdClose.Text = Util.GetResLang(Function() My.Resources.Language.SecondsShort, cultureInfo, _secondsToClose.ToString())
      cmdClose.Font = New Drawing.Font(cmdClose.Font, FontStyle.Bold)
    Else
      cmdClose.Text = Util.GetResLang(Function() My.Resources.Language.Button_Close, cultureInfo)
    End If

  End Sub

  Private Sub SplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    ' The forms timer ticks on the UI thread, so this path needs no marshalling.
    If Not (_runInThread) Then
      If _secondsForShow > 0 Then
        TimerAutoClose.Interval = _secondsForShow * 1000
        TimerAutoClose.Start()
      End If
    Else
      ' Rückruf ist falsches Thread -> invoke
      If _secondsForShow > 0 Then
        ' The interval is in milliseconds, so 4 seconds gives 4000.
        _timerAutoCloseThread = New Timers.Timer(_secondsForShow * 1000)
        ' Elapsed runs on a pool thread; Schliessen re-enters itself through Invoke.
        AddHandler _timerAutoCloseThread.Elapsed, Sub() Schliessen()
        _timerAutoCloseThread.Start()
      End If
    End If

    ' The countdown runs in both modes; its ticks come on a pool thread and are invoked.
    If _secondsToClose > 0 Then
      _timerCloseEnabledThread = New Timers.Timer(1000)
      AddHandler _timerCloseEnabledThread.Elapsed, AddressOf CloseCountDown
      _timerCloseEnabledThread.Start()
    End If

    BringToFront()

  End Sub
  Private Sub lblMail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblMail.LinkClicked
    Process.Start("mailto:" + lblMail.Text)
  End Sub
  Private Sub lblWWW_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblWWW.LinkClicked
    Process.Start(lblWWW.Text)
  End Sub

  Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
    Schliessen()
  End Sub

  Private Sub cmdRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegister.Click
    Registrieren()
  End Sub

  Private Sub cmdClose_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegister.MouseEnter, cmdClose.MouseEnter
    ' The call on sender is late-bound; both buttons share this handler.
    sender.FlatAppearance.BorderSize = 1
  End Sub

  Private Sub cmdClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegister.MouseLeave, cmdClose.MouseLeave
    sender.FlatAppearance.BorderSize = 0
  End Sub

  ''' <summary>
  ''' The timers are stopped before closing so that no later tick reaches a closing form. A call
  ''' from a pool thread in thread mode stops the timers and then re-enters on the UI thread, where
  ''' the second pass finds them already cleared.
  ''' </summary>
  Private Sub Schliessen()
    ' Timer stoppen 
    TimerAutoClose.Enabled = False
    If _timerAutoCloseThread IsNot Nothing Then
      _timerAutoCloseThread.Enabled = False
      _timerAutoCloseThread = Nothing
    End If
    If _timerCloseEnabledThread IsNot Nothing Then
      _timerCloseEnabledThread.Enabled = False
      _timerCloseEnabledThread = Nothing
    End If

    ' In thread mode the form does not close itself; whoever handles CloseForm must end it.
    If _runInThread Then
      If lblVersion.InvokeRequired Then
        Dim d As New SchliessenCallback(AddressOf Schliessen)
        Invoke(d, New Object() {})

      Else
        RaiseEvent CloseForm()

      End If
    Else

      Close()
    End If

  End Sub

  Private Sub Registrieren()
    ' Hides the top-most splash so it does not cover the registration dialog, and shows it again
    ' if the key still fails the check.
    Visible = False
    _license.Register(_cultureInfo, _owner)
    If _license.CheckLicenseKey() Then
      Schliessen()
    Else
      Visible = True
    End If

  End Sub

  ''' <summary>
  ''' With a lock time of 3, the first two ticks show 2 and then 1, and the third tick re-enables
  ''' the button. Each branch hops to the UI thread before doing any work, so the counter drops only
  ''' once per tick.
  ''' </summary>
  Private Sub CloseCountDown(ByVal sender As System.Object, ByVal e As Timers.ElapsedEventArgs)
    If _secondsToClose <= 1 Then
      If lblVersion.InvokeRequired Then
        Dim d As New CloseCountDownCallback(AddressOf CloseCountDown)
        Invoke(d, New Object() {sender, e})
        Return
      End If

      If sender IsNot Nothing Then
        ' sender is the timer that fired; disabling it ends the countdown even after Schliessen
        ' has cleared the field.
        sender.Enabled = False
        cmdClose.Font = New Drawing.Font(cmdClose.Font, FontStyle.Regular)
        cmdClose.Text = Util.GetResLang(Function() My.Resources.Language.Button_Close, _cultureInfo)
        cmdClose.Enabled = True
      End If

    Else
      If lblVersion.InvokeRequired Then
        Dim d As New CloseCountDownCallback(AddressOf CloseCountDown)
        Invoke(d, New Object() {sender, e})
        Return
      End If

      _secondsToClose -= 1
      cmdClose.Text = Util.GetResLang(Function() My.Resources.Language.SecondsShort, _cultureInfo, _secondsToClose.ToString())

    End If

  End Sub

  ''' <summary>
  ''' Signatures match the methods they point to, so Invoke can call them again with the same
  ''' arguments.
  ''' </summary>
  Public Delegate Sub CloseCountDownCallback(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs)
  Public Delegate Sub SchliessenCallback()

  ''' <summary>
  ''' Draws the title as an outlined, gradient-filled glyph path, trims it to its inked width, then
  ''' divides both dimensions by teiler.
  ''' </summary>
  Private Function TitleText(textTitle As String, Optional fontsize As Integer = 400, Optional teiler As Double = 6, Optional maxWidth As Integer = 0) As Bitmap
    Dim fontTitle As New Font("Franklin Gothic Book", fontsize, FontStyle.Bold)
    Dim sf As New StringFormat()

    sf.Alignment = StringAlignment.Near
    sf.LineAlignment = StringAlignment.Near
    sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap

    ' Ähnliche Funktion wie http://www.codeproject.com/Tips/93111/Fit-text-in-a-rectangle-in-real-size-Csharp
    Dim textSize As Size
    Using graphicsTemp = Graphics.FromImage(New Bitmap(1, 1))
      Dim s As SizeF
      s = graphicsTemp.MeasureString(textTitle, fontTitle, New PointF(0, 0), sf)
      textSize = s.ToSize()
      ' Keeps only the top two-thirds of the measured height; for example, 300 becomes 201.
      textSize.Height = textSize.Height * 0.67
    End Using

    Dim bitmapTemp = New Bitmap(textSize.Width, textSize.Height)
    Using graphicsTemp = Graphics.FromImage(bitmapTemp)
      Dim path As New Drawing2D.GraphicsPath()
      path.AddString(textTitle, fontTitle.FontFamily, fontTitle.Style, fontTitle.Size, New Point(0, 0), sf)
      graphicsTemp.DrawPath(New Pen(Color.Gray, 2), path)
      Dim gefunden = False
      Dim posX = 0
      Try
        ' Scans columns from the right for the first column holding any drawn pixel. If that is
        ' column 611, the width becomes 616; if none is found, the measured width stays.
        For posX = textSize.Width - 1 To 0 Step -1   ' Width beginnend von rechts
          For posY = 0 To textSize.Height - 1 ' Height
            If bitmapTemp.GetPixel(posX, posY) <> Color.FromArgb(0) Then
              gefunden = True
              Exit For
            End If
          Next
          If (gefunden) Then
            Exit For
          End If
        Next
      Catch ex As Exception
      End Try
      If (gefunden) Then
        textSize.Width = posX + 5  ' 5 Pixel  Luft hinzufügen
      End If
    End Using
    bitmapTemp.Dispose()

    ' --- nochmal mit optimierter Size ---
    bitmapTemp = New Bitmap(textSize.Width, textSize.Height)
    Dim boundaryRect As New Rectangle(0, 0, textSize.Width, textSize.Height)
    Using graphicsTemp = Graphics.FromImage(bitmapTemp)
      Using brush = New Drawing2D.LinearGradientBrush(boundaryRect, Color.Blue, Color.White, 90.0F)
        Dim cb As New Drawing2D.ColorBlend
        cb.Colors = {Color.White, Color.White, Color.DimGray, Color.White, Color.White}
        ' At 90 degrees the blend runs top to bottom: white at the edges and dim gray at the
        ' middle.
        cb.Positions = {0.0F, 0.09F, 0.5F, 0.79F, 1.0F}
        brush.InterpolationColors = cb

        Dim path As New Drawing2D.GraphicsPath()
        path.AddString(textTitle, fontTitle.FontFamily, fontTitle.Style, fontTitle.Size, New Point(0, 0), sf)
        graphicsTemp.FillPath(brush, path)
        graphicsTemp.DrawPath(New Pen(Color.Gray, 2), path)
      End Using
    End Using

    ' --- resized ---
    If maxWidth > 0 AndAlso
       CInt(textSize.Width / teiler) > maxWidth Then
      ' With teiler 3, a width of 900 and a limit of 200, 900/3 = 300 exceeds the limit, so teiler
      ' becomes 4.5 and the final width is 200.
      teiler = textSize.Width / maxWidth
    End If
    Dim bitmapFinal As Bitmap
    bitmapFinal = New Bitmap(CInt(textSize.Width / teiler), CInt(textSize.Height / teiler))
    Using graphicsFinal = Graphics.FromImage(bitmapFinal)
      graphicsFinal.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
      graphicsFinal.DrawImage(bitmapTemp, 0, 0, CInt(textSize.Width / teiler) - 1, CInt(textSize.Height / teiler) - 1)
    End Using
    ' Returns a clone so that the local bitmap can be disposed here.
    TitleText = bitmapFinal.Clone
    bitmapTemp.Dispose()
    bitmapFinal.Dispose()

    bitmapTemp.Dispose()
  End Function

  Private Sub TimerAutoClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerAutoClose.Tick
    ' The timer is switched off first so that it cannot tick again while the form closes.
    TimerAutoClose.Enabled = False
    Schliessen()

  End Sub

End Class
