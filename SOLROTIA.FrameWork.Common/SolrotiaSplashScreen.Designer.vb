<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SolrotiaSplashScreen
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SolrotiaSplashScreen))
        Me.picTitle = New System.Windows.Forms.PictureBox()
        Me.picLogos = New System.Windows.Forms.PictureBox()
        Me.picSOLROTIA = New System.Windows.Forms.PictureBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.PanelSOLROTIAAdresse = New System.Windows.Forms.Panel()
        Me.lblWWW = New System.Windows.Forms.LinkLabel()
        Me.lblMail = New System.Windows.Forms.LinkLabel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.cmdRegister = New System.Windows.Forms.Button()
        Me.picBranchen = New System.Windows.Forms.PictureBox()
        Me.TimerAutoClose = New System.Windows.Forms.Timer(Me.components)
        CType(Me.picTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSOLROTIA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelSOLROTIAAdresse.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        CType(Me.picBranchen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picTitle
        '
        Me.picTitle.Location = New System.Drawing.Point(0, 53)
        Me.picTitle.Name = "picTitle"
        Me.picTitle.Size = New System.Drawing.Size(528, 100)
        Me.picTitle.TabIndex = 10
        Me.picTitle.TabStop = False
        '
        'picLogos
        '
        Me.picLogos.Image = CType(resources.GetObject("picLogos.Image"), System.Drawing.Image)
        Me.picLogos.Location = New System.Drawing.Point(3, 3)
        Me.picLogos.Name = "picLogos"
        Me.picLogos.Size = New System.Drawing.Size(392, 53)
        Me.picLogos.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picLogos.TabIndex = 9
        Me.picLogos.TabStop = False
        '
        'picSOLROTIA
        '
        Me.picSOLROTIA.Image = CType(resources.GetObject("picSOLROTIA.Image"), System.Drawing.Image)
        Me.picSOLROTIA.Location = New System.Drawing.Point(526, 3)
        Me.picSOLROTIA.Name = "picSOLROTIA"
        Me.picSOLROTIA.Size = New System.Drawing.Size(143, 63)
        Me.picSOLROTIA.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picSOLROTIA.TabIndex = 0
        Me.picSOLROTIA.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.Font = New System.Drawing.Font("Franklin Gothic Book", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(3, 146)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(666, 82)
        Me.lblDescription.TabIndex = 11
        Me.lblDescription.Text = "Description"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("Franklin Gothic Book", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(4, 228)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(665, 41)
        Me.lblVersion.TabIndex = 8
        Me.lblVersion.Text = "Version {0}.{1:00}.{2:0000}.{3}"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.Color.Transparent
        Me.cmdClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdClose.FlatAppearance.BorderSize = 0
        Me.cmdClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.cmdClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.White
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdClose.Location = New System.Drawing.Point(591, 379)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(78, 25)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.TabStop = False
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'PanelSOLROTIAAdresse
        '
        Me.PanelSOLROTIAAdresse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelSOLROTIAAdresse.Controls.Add(Me.lblWWW)
        Me.PanelSOLROTIAAdresse.Controls.Add(Me.lblMail)
        Me.PanelSOLROTIAAdresse.Controls.Add(Me.Label7)
        Me.PanelSOLROTIAAdresse.Controls.Add(Me.Label6)
        Me.PanelSOLROTIAAdresse.Controls.Add(Me.Label5)
        Me.PanelSOLROTIAAdresse.Controls.Add(Me.Label3)
        Me.PanelSOLROTIAAdresse.Controls.Add(Me.Label2)
        Me.PanelSOLROTIAAdresse.Controls.Add(Me.Label1)
        Me.PanelSOLROTIAAdresse.Location = New System.Drawing.Point(3, 272)
        Me.PanelSOLROTIAAdresse.Name = "PanelSOLROTIAAdresse"
        Me.PanelSOLROTIAAdresse.Size = New System.Drawing.Size(666, 80)
        Me.PanelSOLROTIAAdresse.TabIndex = 1
        '
        'lblWWW
        '
        Me.lblWWW.AutoSize = True
        Me.lblWWW.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWWW.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.lblWWW.Location = New System.Drawing.Point(161, 54)
        Me.lblWWW.Name = "lblWWW"
        Me.lblWWW.Size = New System.Drawing.Size(181, 16)
        Me.lblWWW.TabIndex = 8
        Me.lblWWW.TabStop = True
        Me.lblWWW.Text = "http://www.vendor.example"
        '
        'lblMail
        '
        Me.lblMail.AutoSize = True
        Me.lblMail.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMail.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.lblMail.Location = New System.Drawing.Point(5, 54)
        Me.lblMail.Name = "lblMail"
        Me.lblMail.Size = New System.Drawing.Size(145, 16)
        Me.lblMail.TabIndex = 7
        Me.lblMail.TabStop = True
        Me.lblMail.Text = "info@vendor.example"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(353, 54)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(313, 16)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Schneller und effizienter - Ihr Mehrwert mit Musterfirma"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Gray
        Me.Label6.Location = New System.Drawing.Point(342, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(11, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "|"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Gray
        Me.Label5.Location = New System.Drawing.Point(150, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(11, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "|"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Gray
        Me.Label3.Location = New System.Drawing.Point(5, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(349, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Telefon: +49 (0)000-000000-0" & ChrW(160) & "| Fax: +49 (0)000-000000-29"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Gray
        Me.Label2.Location = New System.Drawing.Point(5, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(421, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Musterstraße 1 | 12345 Musterstadt" & ChrW(160) & "| Deutschland "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Musterfirma GmbH "
        '
        'PanelMain
        '
        Me.PanelMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelMain.BackColor = System.Drawing.SystemColors.Window
        Me.PanelMain.Controls.Add(Me.cmdRegister)
        Me.PanelMain.Controls.Add(Me.cmdClose)
        Me.PanelMain.Controls.Add(Me.lblVersion)
        Me.PanelMain.Controls.Add(Me.PanelSOLROTIAAdresse)
        Me.PanelMain.Controls.Add(Me.lblDescription)
        Me.PanelMain.Controls.Add(Me.picTitle)
        Me.PanelMain.Controls.Add(Me.picSOLROTIA)
        Me.PanelMain.Controls.Add(Me.picLogos)
        Me.PanelMain.Controls.Add(Me.picBranchen)
        Me.PanelMain.Location = New System.Drawing.Point(3, 3)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(672, 405)
        Me.PanelMain.TabIndex = 13
        '
        'cmdRegister
        '
        Me.cmdRegister.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRegister.BackColor = System.Drawing.Color.Transparent
        Me.cmdRegister.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdRegister.FlatAppearance.BorderSize = 0
        Me.cmdRegister.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.cmdRegister.FlatAppearance.MouseOverBackColor = System.Drawing.Color.White
        Me.cmdRegister.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRegister.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdRegister.Location = New System.Drawing.Point(507, 379)
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdRegister.Size = New System.Drawing.Size(78, 25)
        Me.cmdRegister.TabIndex = 14
        Me.cmdRegister.TabStop = False
        Me.cmdRegister.Text = "Registrieren"
        Me.cmdRegister.UseVisualStyleBackColor = False
        '
        'picBranchen
        '
        Me.picBranchen.Image = CType(resources.GetObject("picBranchen.Image"), System.Drawing.Image)
        Me.picBranchen.Location = New System.Drawing.Point(3, 358)
        Me.picBranchen.Name = "picBranchen"
        Me.picBranchen.Size = New System.Drawing.Size(666, 35)
        Me.picBranchen.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picBranchen.TabIndex = 13
        Me.picBranchen.TabStop = False
        '
        'SolrotiaSplashScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(678, 411)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SolrotiaSplashScreen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.picTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSOLROTIA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelSOLROTIAAdresse.ResumeLayout(False)
        Me.PanelSOLROTIAAdresse.PerformLayout()
        Me.PanelMain.ResumeLayout(False)
        CType(Me.picBranchen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents picTitle As System.Windows.Forms.PictureBox
    Private WithEvents picLogos As System.Windows.Forms.PictureBox
    Private WithEvents picSOLROTIA As System.Windows.Forms.PictureBox
    Private WithEvents lblDescription As System.Windows.Forms.Label
    Private WithEvents lblVersion As System.Windows.Forms.Label
    Private WithEvents cmdClose As System.Windows.Forms.Button
    Private WithEvents PanelSOLROTIAAdresse As System.Windows.Forms.Panel
    Private WithEvents lblWWW As System.Windows.Forms.LinkLabel
    Private WithEvents lblMail As System.Windows.Forms.LinkLabel
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Private WithEvents picBranchen As System.Windows.Forms.PictureBox
    Private WithEvents cmdRegister As System.Windows.Forms.Button
    Friend WithEvents TimerAutoClose As System.Windows.Forms.Timer
End Class
