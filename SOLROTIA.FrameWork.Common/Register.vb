' A localized dialog that shows a License's application id, serial number and key, with a label
' naming the kind of license the key is bound to. The constructor reads everything from
' License.GetKeyInformation, so the License must be set before anything else. OK copies only the
' serial-number text back into License.Sn and closes with DialogResult.OK. Cancel closes without
' touching the License. The online-registration button passes the work to
' License.ShowRegisterWebsite.
Imports System.Threading
Imports System.Globalization

''' <summary> Registration form. </summary>
Friend NotInheritable Class Register

#Region " Members "

    ''' <summary>
    ''' Backing field for the License property, which the constructor assigns before its first read.
    ''' </summary>
    Private _License As License

#End Region

#Region " Constructors "

    ''' <summary> Constructs a register form. </summary>
    ''' <param name="license"> License. </param>
    ''' <param name="cultureInfo"> Current culture. </param>
    Public Sub New(license As License, cultureInfo As CultureInfo)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.License = license

        ' A Nothing culture falls back to the current thread's culture, so every GetResLang call
        ' below gets a culture.
        If cultureInfo Is Nothing Then cultureInfo = Thread.CurrentThread.CurrentCulture

        ' Info selects the label text below, and Key fills txtKey1 in every case except None.
        Dim keyInfo = Me.License.GetKeyInformation()
        Me.txtApp.Text = keyInfo.ApplicationId
        Me.txtSN.Text = keyInfo.Sn

        ' Pc, Domain and AzureAD each get their own localized label, and Other gets an empty
        ' label.
        Select Case keyInfo.Info
            Case License.KeyInfo.InfoEnum.Pc
                Me.lblLicenseUsed.Text = GetResLang(Function() My.Resources.Language.Register_LicenseUsed_Pc, cultureInfo)
                Me.txtKey1.Text = keyInfo.Key
            Case License.KeyInfo.InfoEnum.Domain
                Me.lblLicenseUsed.Text = GetResLang(Function() My.Resources.Language.Register_LicenseUsed_Domain, cultureInfo)
                Me.txtKey1.Text = keyInfo.Key
            Case License.KeyInfo.InfoEnum.AzureAD
                Me.lblLicenseUsed.Text = GetResLang(Function() My.Resources.Language.Register_LicenseUsed_AzureAD, cultureInfo)
                Me.txtKey1.Text = keyInfo.Key
            Case License.KeyInfo.InfoEnum.Other
                Me.lblLicenseUsed.Text = ""
                Me.txtKey1.Text = keyInfo.Key
            Case License.KeyInfo.InfoEnum.None
                ' With no recognised key, the box shows License.Key1 instead. The label stays
                ' blank when no serial was entered (Sn empty), and shows the wrong-key text when a
                ' serial exists but matched nothing.
                Me.txtKey1.Text = Me.License.Key1

                If String.IsNullOrEmpty(keyInfo.Sn) Then
                    Me.lblLicenseUsed.Text = ""
                Else
                    Me.lblLicenseUsed.Text = GetResLang(Function() My.Resources.Language.Register_LicenseUsed_WrongKey, cultureInfo)
                End If
        End Select

        Me.Text = GetResLang(Function() My.Resources.Language.Register_Title, cultureInfo)
        Me.lblApplication.Text = GetResLang(Function() My.Resources.Language.Register_Application, cultureInfo)
        Me.lblRequestcode.Text = GetResLang(Function() My.Resources.Language.Register_Requestcode, cultureInfo)
        Me.lblLicense.Text = GetResLang(Function() My.Resources.Language.Register_License, cultureInfo)
        Me.cmdOK.Text = GetResLang(Function() My.Resources.Language.Button_OK, cultureInfo)
        Me.cmdCancel.Text = GetResLang(Function() My.Resources.Language.Button_Cancel, cultureInfo)
        Me.cmdRegisterOnline.Text = GetResLang(Function() My.Resources.Language.Button_RegisterOnline, cultureInfo)

        ' The button and the offline label have opposite visibility: True shows only the button,
        ' and False shows only the label.
        Me.cmdRegisterOnline.Visible = Me.License.AllowOnlineRegistration
        Me.lblRegisterOnline.Text = GetResLang(Function() My.Resources.Language.Button_RegisterOffline, cultureInfo)
        Me.lblRegisterOnline.Visible = Not Me.License.AllowOnlineRegistration
        Me.lblRegisterOnline.AutoSize = True

        Me.cmdRegisterOnline.Enabled = Me.License.AllowOnlineRegistration

    End Sub

#End Region

#Region " Properties "

    ''' <summary> License </summary>
    Public Property License As License
        Get
            Return Me._License
        End Get
        Set(value As License)
            Me._License = value
        End Set
    End Property

#End Region

#Region " Events "

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' Only the serial number is written back, so edits to the application or key boxes are not
        ' stored in the License.
        Me.License.Sn = Me.txtSN.Text
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub cmdRegisterOnline_Click(sender As Object, e As EventArgs) Handles cmdRegisterOnline.Click

        ' The dialog stays open while the registration website is shown.
        Me.License.ShowRegisterWebsite()

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        ' The License is left as it was when the user cancels.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

#End Region

End Class
