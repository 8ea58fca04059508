<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SolrotiaAbout
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SolrotiaAbout))
        Me.fraÜberschrift = New System.Windows.Forms.Panel()
        Me.lblTitelÜberschrift = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblFirma = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblTitel = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblProdukt = New System.Windows.Forms.Label()
        Me.lblMarke = New System.Windows.Forms.Label()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.lblWWW = New System.Windows.Forms.LinkLabel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblEMail = New System.Windows.Forms.LinkLabel()
        Me.lblBeschreibung = New System.Windows.Forms.Label()
        Me.fraÜberschrift.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraÜberschrift
        '
        Me.fraÜberschrift.BackColor = System.Drawing.Color.Transparent
        Me.fraÜberschrift.Controls.Add(Me.lblTitelÜberschrift)
        Me.fraÜberschrift.Controls.Add(Me.PictureBox1)
        Me.fraÜberschrift.Dock = System.Windows.Forms.DockStyle.Top
        Me.fraÜberschrift.Location = New System.Drawing.Point(0, 0)
        Me.fraÜberschrift.Name = "fraÜberschrift"
        Me.fraÜberschrift.Size = New System.Drawing.Size(703, 64)
        Me.fraÜberschrift.TabIndex = 1
        '
        'lblTitelÜberschrift
        '
        Me.lblTitelÜberschrift.AutoSize = True
        Me.lblTitelÜberschrift.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitelÜberschrift.Location = New System.Drawing.Point(143, 21)
        Me.lblTitelÜberschrift.Name = "lblTitelÜberschrift"
        Me.lblTitelÜberschrift.Size = New System.Drawing.Size(180, 26)
        Me.lblTitelÜberschrift.TabIndex = 1
        Me.lblTitelÜberschrift.Text = "Titel Überschrift"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(117, 64)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lblFirma
        '
        Me.lblFirma.AutoSize = True
        Me.lblFirma.BackColor = System.Drawing.Color.Transparent
        Me.lblFirma.Location = New System.Drawing.Point(12, 129)
        Me.lblFirma.Name = "lblFirma"
        Me.lblFirma.Size = New System.Drawing.Size(32, 13)
        Me.lblFirma.TabIndex = 2
        Me.lblFirma.Text = "Firma"
        '
        'lblCopyright
        '
        Me.lblCopyright.AutoSize = True
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright.Location = New System.Drawing.Point(12, 105)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(51, 13)
        Me.lblCopyright.TabIndex = 3
        Me.lblCopyright.Text = "Copyright"
        '
        'lblTitel
        '
        Me.lblTitel.AutoSize = True
        Me.lblTitel.BackColor = System.Drawing.Color.Transparent
        Me.lblTitel.Location = New System.Drawing.Point(12, 81)
        Me.lblTitel.Name = "lblTitel"
        Me.lblTitel.Size = New System.Drawing.Size(27, 13)
        Me.lblTitel.TabIndex = 5
        Me.lblTitel.Text = "Titel"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Location = New System.Drawing.Point(340, 81)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(42, 13)
        Me.lblVersion.TabIndex = 6
        Me.lblVersion.Text = "Version"
        '
        'lblProdukt
        '
        Me.lblProdukt.AutoSize = True
        Me.lblProdukt.BackColor = System.Drawing.Color.Transparent
        Me.lblProdukt.Location = New System.Drawing.Point(340, 105)
        Me.lblProdukt.Name = "lblProdukt"
        Me.lblProdukt.Size = New System.Drawing.Size(44, 13)
        Me.lblProdukt.TabIndex = 7
        Me.lblProdukt.Text = "Produkt"
        '
        'lblMarke
        '
        Me.lblMarke.AutoSize = True
        Me.lblMarke.BackColor = System.Drawing.Color.Transparent
        Me.lblMarke.Location = New System.Drawing.Point(340, 129)
        Me.lblMarke.Name = "lblMarke"
        Me.lblMarke.Size = New System.Drawing.Size(37, 13)
        Me.lblMarke.TabIndex = 8
        Me.lblMarke.Text = "Marke"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.AllowNavigation = False
        Me.WebBrowser1.AllowWebBrowserDrop = False
        Me.WebBrowser1.Location = New System.Drawing.Point(15, 202)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(667, 267)
        Me.WebBrowser1.TabIndex = 9
        Me.WebBrowser1.WebBrowserShortcutsEnabled = False
        '
        'lblWWW
        '
        Me.lblWWW.AutoSize = True
        Me.lblWWW.BackColor = System.Drawing.Color.Transparent
        Me.lblWWW.Location = New System.Drawing.Point(12, 153)
        Me.lblWWW.Name = "lblWWW"
        Me.lblWWW.Size = New System.Drawing.Size(140, 13)
        Me.lblWWW.TabIndex = 10
        Me.lblWWW.TabStop = True
        Me.lblWWW.Text = "http://www.vendor.example"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(587, 484)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(95, 21)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblEMail
        '
        Me.lblEMail.AutoSize = True
        Me.lblEMail.BackColor = System.Drawing.Color.Transparent
        Me.lblEMail.Location = New System.Drawing.Point(12, 177)
        Me.lblEMail.Name = "lblEMail"
        Me.lblEMail.Size = New System.Drawing.Size(124, 13)
        Me.lblEMail.TabIndex = 12
        Me.lblEMail.TabStop = True
        Me.lblEMail.Text = "hotline@vendor.example"
        '
        'lblBeschreibung
        '
        Me.lblBeschreibung.AutoSize = True
        Me.lblBeschreibung.BackColor = System.Drawing.Color.Transparent
        Me.lblBeschreibung.Location = New System.Drawing.Point(340, 153)
        Me.lblBeschreibung.Name = "lblBeschreibung"
        Me.lblBeschreibung.Size = New System.Drawing.Size(72, 13)
        Me.lblBeschreibung.TabIndex = 13
        Me.lblBeschreibung.Text = "Beschreibung"
        '
        'SOLROTIAAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(703, 519)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblBeschreibung)
        Me.Controls.Add(Me.lblEMail)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblWWW)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.lblMarke)
        Me.Controls.Add(Me.lblProdukt)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblTitel)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblFirma)
        Me.Controls.Add(Me.fraÜberschrift)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SOLROTIAAbout"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Info"
        Me.fraÜberschrift.ResumeLayout(False)
        Me.fraÜberschrift.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fraÜberschrift As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitelÜberschrift As System.Windows.Forms.Label
    Friend WithEvents lblFirma As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblTitel As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblProdukt As System.Windows.Forms.Label
    Friend WithEvents lblMarke As System.Windows.Forms.Label
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents lblWWW As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblEMail As System.Windows.Forms.LinkLabel
    Friend WithEvents lblBeschreibung As System.Windows.Forms.Label
End Class
