<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Register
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Register))
        Me.cmdRegisterOnline = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtSN = New System.Windows.Forms.TextBox()
        Me.lblLicense = New System.Windows.Forms.Label()
        Me.lblRequestcode = New System.Windows.Forms.Label()
        Me.txtKey1 = New System.Windows.Forms.TextBox()
        Me.lblApplication = New System.Windows.Forms.Label()
        Me.txtApp = New System.Windows.Forms.TextBox()
        Me.lblLicenseUsed = New System.Windows.Forms.Label()
        Me.lblRegisterOnline = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdRegisterOnline
        '
        Me.cmdRegisterOnline.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRegisterOnline.Location = New System.Drawing.Point(72, 22)
        Me.cmdRegisterOnline.Name = "cmdRegisterOnline"
        Me.cmdRegisterOnline.Size = New System.Drawing.Size(236, 23)
        Me.cmdRegisterOnline.TabIndex = 0
        Me.cmdRegisterOnline.Text = "Lizenz online anfordern"
        Me.cmdRegisterOnline.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(223, 182)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(304, 182)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtSN
        '
        Me.txtSN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSN.Location = New System.Drawing.Point(137, 120)
        Me.txtSN.Name = "txtSN"
        Me.txtSN.Size = New System.Drawing.Size(211, 20)
        Me.txtSN.TabIndex = 3
        Me.txtSN.Text = "00000-00000-00000-00000-00000"
        '
        'lblLicense
        '
        Me.lblLicense.Location = New System.Drawing.Point(16, 123)
        Me.lblLicense.Name = "lblLicense"
        Me.lblLicense.Size = New System.Drawing.Size(115, 17)
        Me.lblLicense.TabIndex = 5
        Me.lblLicense.Text = "Lizenz"
        Me.lblLicense.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblRequestcode
        '
        Me.lblRequestcode.Location = New System.Drawing.Point(13, 97)
        Me.lblRequestcode.Name = "lblRequestcode"
        Me.lblRequestcode.Size = New System.Drawing.Size(118, 17)
        Me.lblRequestcode.TabIndex = 7
        Me.lblRequestcode.Text = "Anforderungscode"
        Me.lblRequestcode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtKey1
        '
        Me.txtKey1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtKey1.Location = New System.Drawing.Point(137, 94)
        Me.txtKey1.Name = "txtKey1"
        Me.txtKey1.ReadOnly = True
        Me.txtKey1.Size = New System.Drawing.Size(211, 20)
        Me.txtKey1.TabIndex = 6
        '
        'lblApplication
        '
        Me.lblApplication.Location = New System.Drawing.Point(10, 71)
        Me.lblApplication.Name = "lblApplication"
        Me.lblApplication.Size = New System.Drawing.Size(121, 17)
        Me.lblApplication.TabIndex = 9
        Me.lblApplication.Text = "Applikation"
        Me.lblApplication.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtApp
        '
        Me.txtApp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtApp.Location = New System.Drawing.Point(137, 68)
        Me.txtApp.Name = "txtApp"
        Me.txtApp.ReadOnly = True
        Me.txtApp.Size = New System.Drawing.Size(211, 20)
        Me.txtApp.TabIndex = 8
        '
        'lblLicenseUsed
        '
        Me.lblLicenseUsed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLicenseUsed.Location = New System.Drawing.Point(137, 143)
        Me.lblLicenseUsed.Name = "lblLicenseUsed"
        Me.lblLicenseUsed.Size = New System.Drawing.Size(211, 18)
        Me.lblLicenseUsed.TabIndex = 10
        Me.lblLicenseUsed.Text = "-"
        '
        'lblRegisterOnline
        '
        Me.lblRegisterOnline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegisterOnline.Location = New System.Drawing.Point(72, 22)
        Me.lblRegisterOnline.Name = "lblRegisterOnline"
        Me.lblRegisterOnline.Size = New System.Drawing.Size(224, 23)
        Me.lblRegisterOnline.TabIndex = 11
        Me.lblRegisterOnline.Text = "Label1"
        Me.lblRegisterOnline.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblRegisterOnline.Visible = False
        '
        'Register
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(391, 217)
        Me.Controls.Add(Me.lblLicenseUsed)
        Me.Controls.Add(Me.lblApplication)
        Me.Controls.Add(Me.txtApp)
        Me.Controls.Add(Me.lblRequestcode)
        Me.Controls.Add(Me.txtKey1)
        Me.Controls.Add(Me.lblLicense)
        Me.Controls.Add(Me.txtSN)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdRegisterOnline)
        Me.Controls.Add(Me.lblRegisterOnline)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Register"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Lizenzeingabe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents lblLicense As System.Windows.Forms.Label
    Private WithEvents lblRequestcode As System.Windows.Forms.Label
    Private WithEvents lblApplication As System.Windows.Forms.Label
    Private WithEvents lblLicenseUsed As System.Windows.Forms.Label
    Private WithEvents lblRegisterOnline As System.Windows.Forms.Label
    Private WithEvents cmdRegisterOnline As System.Windows.Forms.Button
    Private WithEvents txtSN As System.Windows.Forms.TextBox
    Private WithEvents txtKey1 As System.Windows.Forms.TextBox
    Private WithEvents txtApp As System.Windows.Forms.TextBox

End Class
