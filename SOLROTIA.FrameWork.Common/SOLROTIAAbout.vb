' A Windows form that shows product details in labels and HTML info text in a browser control. The
' constructor fills the labels from its arguments. The background is painted as two vertical
' gradients, split at the header panel's height. The web and e-mail link labels both hand their
' targets to ShellExecute.
Imports System.Drawing.Drawing2D

Friend NotInheritable Class SolrotiaAbout
    Public Sub New(ByVal titel As String, ByVal version As String, ByVal copyright As String, ByVal firma As String, ByVal beschreibung As String, ByVal produkt As String, ByVal marke As String, ByVal infotextHtml As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.lblTitelÜberschrift.Text = titel
        Me.lblTitel.Text = titel
        Me.lblVersion.Text = version
        Me.lblCopyright.Text = copyright
        Me.lblFirma.Text = firma
        Me.lblProdukt.Text = produkt
        Me.lblMarke.Text = marke
        Me.lblBeschreibung.Text = beschreibung

        ' The browser renders this string directly, so no file or address is needed.
        Me.WebBrowser1.DocumentText = infotextHtml

    End Sub

    Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Protected Overrides Sub OnPaintBackground(e As System.Windows.Forms.PaintEventArgs)
        ' At 90 degrees each gradient runs from top to bottom. This first one fills only the
        ' header band, and the second fills everything beneath it.
        Using bürste = New LinearGradientBrush(Me.ClientRectangle, Color.White, Color.FromArgb(&HF5, &HF9, &HFF), 90.0F)
            e.Graphics.FillRectangle(bürste, Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, fraÜberschrift.Height)
        End Using

        Using bürste = New LinearGradientBrush(Me.ClientRectangle, Color.FromArgb(&HD0, &HD6, &HDA), Color.FromArgb(&HB9, &HD1, &HEA), 90.0F)
            e.Graphics.FillRectangle(bürste, Me.ClientRectangle.X, Me.ClientRectangle.Y + fraÜberschrift.Height, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        End Using
    End Sub

    Private Sub frmAbout_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The brushes are sized to ClientRectangle, so the form is repainted after a resize to
        ' stretch the gradients.
        Me.Invalidate()
    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub lblWWW_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblWWW.LinkClicked
        ShellExecute(Me.lblWWW.Text)
    End Sub

    Private Sub lblEMail_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblEMail.LinkClicked
        ' Spaces become %20 so that the subject stays intact inside the mailto link. The body
        ' starts with a German greeting and two line breaks.
        Dim text As String = Replace(Me.lblTitel.Text & " (" & Me.lblProdukt.Text & ")  " & "Version: " & Me.lblVersion.Text, " ", "%20")
        ShellExecute("mailto:hotline@vendor.example?Subject=" & text & "&Body=Sehr%20geehrtes%20SOLROTIA%20Team.%0D%0A%0D%0A")
    End Sub

    ' Ohne Reture der Datei wird das VS mit der angegebenen Datei geöffnet, wird MS Word mit der Datei geöffnet ...
    Private Function ShellExecute(ByVal datei As String, Optional ByVal parameter As String = "", Optional ByVal ausführenInVerzeichnis As String = "", Optional ByVal showCmd As ProcessWindowStyle = ProcessWindowStyle.Normal) As Process
        ' UseShellExecute lets the system open the target with its registered handler, such as a
        ' browser for a web address. Any failure is swallowed and Nothing is returned.
        Try
            Return Process.Start(New ProcessStartInfo() With {.Verb = "open", .WindowStyle = showCmd, .FileName = datei, .WorkingDirectory = ausführenInVerzeichnis, .Arguments = parameter, .UseShellExecute = True})
        Catch
            Return Nothing
        End Try
    End Function


End Class
