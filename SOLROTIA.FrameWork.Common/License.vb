Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net.NetworkInformation
Imports System.DirectoryServices

''' <summary>
''' Builds a hardware-bound identity string (Key1) for the current computer, issues serial numbers
''' from it, and later checks whether a serial number matches it. GetKey1ForComputer joins three
''' 7-character CRC32-based hashes: the machine SID, the domain name and the Azure AD tenant id.
''' GetLicenseKey picks one of those parts (or the whole key), hashes it with MD5 together with the
''' application id, and writes a 16-bit individual code and a CRC8 into fixed bit positions before
''' encoding 25 base-32 characters. GetKeyInformation decodes a serial, tries each part of Key1 in
''' turn, and reports which part it matched; CheckLicenseKey, Code and the constructors all go
''' through it, so each call recomputes the result from the current ApplicationId, Key1 and Sn. The
''' nested NetAPI32 class reads the Azure AD join state through netapi32.dll and returns Nothing
''' when that fails.
''' </summary>
Public Class License

    ''' <summary>
    ''' Hashed in place of the domain part when there is no domain or domains are not allowed, so
    ''' Key1 always keeps three 7-character parts.
    ''' </summary>
    Private Const CNoDomain As String = "NoDomain"
    Private Const CNoAzureAd As String = "NoAzureAD"

    ''' <summary>
    ''' Il hashcode della stringa nodomain e noazureAd
    ''' </summary>
    ''' <remarks></remarks>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)>
    Public Shared Function GetNoDomainHashCode() As String
        ' GetLicenseKey compares the middle 7 characters of Key1 with this value to see that the
        ' key carries no real domain, and then skips the domain part.
        Return HashCode(CNoDomain)
    End Function
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)>
    Public Shared Function GetNoAzureAdHashCode() As String
        Return HashCode(CNoAzureAd)
    End Function
    ''' <summary>
    ''' Ritorna l'hash per PC dell'applicazione,
    '''     passando domainAllowed= true
    '''     si ottiene l'hash anche del dominio (se lo puo calcolare in windows domaine) o della stringa vuota.
    ''' </summary>
    ''' <param name="domainAllowed"></param>
    ''' <remarks></remarks>
    Public Shared Function GetKey1ForComputer(domainAllowed As Boolean) As String
        Dim bId As String
        Dim bDomainId As String
        Dim bAzureId As String

        ' The machine SID can throw here, because GetComputerSid has no exception handling.
        bId = GetComputerSid()
        bDomainId = GetComputerDomain()
        ' The null-conditional operator gives Nothing when the Azure AD query fails, and the next
        ' lines treat that like an empty tenant id.
        bAzureId = NetAPI32.GetAadJoinInformation()?.TenantId

        ' With domainAllowed False, both the domain and the tenant are replaced by the constants,
        ' so the key binds only to the machine SID, yet it is still 21 characters long.
        If Not domainAllowed OrElse String.IsNullOrEmpty(bDomainId) Then bDomainId = CNoDomain
        If Not domainAllowed OrElse String.IsNullOrEmpty(bAzureId) Then bAzureId = CNoAzureAd

        ' Each HashCode result is 7 characters, so Key1 is always 21 characters, which GetKeyType
        ' classifies as Computer, Domain and AzureAd.
        Return HashCode(bId) & HashCode(bDomainId) & HashCode(bAzureId)
    End Function
    ''' <summary>
    ''' Returns the last three sub-authorities of the machine's account-domain SID, each written in
    ''' hex and joined with no separator.
    ''' </summary>
    Private Shared Function GetComputerSid() As String
        Dim bComputerEntry As DirectoryEntry = New DirectoryEntry(String.Format("WinNT://{0},Computer", Environment.MachineName))
        ' Reads objectSID from the first child of the WinNT computer entry; AccountDomainSid then
        ' drops that account's relative id and leaves the machine part of the SID.
        Dim bSid As Byte() = bComputerEntry.Children().Cast(Of DirectoryEntry)().First().InvokeGet("objectSID")
        Dim bSidString As System.Security.Principal.SecurityIdentifier = New System.Security.Principal.SecurityIdentifier(bSid, 0)
        Dim bSidTxt As String

        bSidTxt = bSidString.AccountDomainSid.Value
        Dim bSidValues As String() = Split(bSidTxt, "-", -1, CompareMethod.Text)
        bSidTxt = ""
        ' For example, "S-1-5-21-10-20-30" keeps "10", "20" and "30" and yields "A" & "14" & "1E"
        ' = "A141E".
        For I As Integer = bSidValues.GetUpperBound(0) - 2 To bSidValues.GetUpperBound(0)
            bSidTxt &= Hex(CULng(bSidValues(I)))
        Next
        Return bSidTxt
    End Function
    ''' <summary>
    ''' Returns the upper-cased DNS domain of the host, an empty string when none is set, Nothing
    ''' when no properties come back, and an empty string on any exception; GetKey1ForComputer maps
    ''' all three empty cases to CNoDomain.
    ''' </summary>
    Private Shared Function GetComputerDomain() As String
        Try
            Dim properties = System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties()
            If properties IsNot Nothing Then
                ' Upper-casing means that different spellings of the same domain name give the
                ' same hash.
                Return properties.DomainName.ToUpper()
            Else
                Return Nothing
            End If
        Catch
            Return String.Empty
        End Try
    End Function



    ''' <summary>
    ''' Flag values that say which parts of Key1 are present; GetKeyType combines them with Or, and
    ''' GetLicenseKey tests them from AzureAd down to Computer.
    ''' </summary>
    <Flags()> Public Enum KeyTypeEnum
        Other = &H0                 'Chiave mai creata
        Computer = &H1              'Chiave con solo computer
        Domain = &H2                'Chiave penso con dominio
        AzureAd = &H4               'Chiave con azure_ad
    End Enum
    ''' <summary>
    ''' Immutable result of GetKeyInformation: the inputs it checked, which part matched, and the
    ''' individual code decoded from the serial.
    ''' </summary>
    Friend Class KeyInfo
        ''' <summary>
        ''' These are plain values, not flags; CheckLicenseKey treats only None (0) as invalid, so
        ''' every other value means a valid serial.
        ''' </summary>
        Public Enum InfoEnum
            None = &H0                  'Nessuna informazione
            Pc = &H1                    'Chiave corrispondente al pc
            Domain = &H2                'Chiave corrispondente al dominio
            AzureAD = &H3               'Chiave corrispondente al Azure_ad
            Other = &H4                 'Chiave altra macchna da creare
        End Enum
        Public ReadOnly Property Key() As String
            Get
                Return _Key
            End Get
        End Property
        Public ReadOnly Property Info() As InfoEnum
            Get
                Return _Info
            End Get
        End Property
        Public ReadOnly Property Sn() As String
            Get
                Return _Sn
            End Get
        End Property
        Public ReadOnly Property ApplicationId() As String
            Get
                Return _ApplicationId
            End Get
        End Property
        Public ReadOnly Property Code() As UInt16
            Get
                Return _Code
            End Get
        End Property

        Public Sub New(applicationId As String, key As String, sn As String, info As InfoEnum, code As UInt16)
            _ApplicationId = applicationId
            _Key = key
            _Sn = sn
            _Info = info
            _Code = code
        End Sub

        Private _Key As String
        Private _Info As InfoEnum
        Private _Sn As String
        Private _ApplicationId As String
        Private _Code As UInt16
    End Class
    Public Property ApplicationId() As String
    Public Property Key1() As String
    Public Property Sn As String = ""
    ''' <summary>
    ''' Runs the full GetKeyInformation check on every read, and gives 0 whenever Sn fails the
    ''' length or format checks.
    ''' </summary>
    Public ReadOnly Property Code() As UInt16
        Get
            Return ExtractCode()
        End Get
    End Property
    Public Property AllowOnlineRegistration As Boolean = True


    ''' <summary>
    ''' Each constructor runs CheckLicenseKey and discards its result, but the call can still
    ''' replace Sn and set SnUpdated through the fallback match in GetKeyInformation.
    ''' </summary>
    Public Sub New(appId As String, key1 As String)
        ApplicationId = appId
        Me.Key1 = key1
        CheckLicenseKey()
    End Sub
    Public Sub New(appId As String, key1 As String, sn As String)
        ApplicationId = appId
        Me.Key1 = key1
        Me.Sn = sn
        CheckLicenseKey()
    End Sub
    Public Sub New(appId As String, key1 As String, sn As String, allowOnlineRegistration As Boolean)
        ApplicationId = appId
        Me.Key1 = key1
        Me.Sn = sn
        Me.AllowOnlineRegistration = allowOnlineRegistration
        CheckLicenseKey()
    End Sub

    ''' <summary>
    ''' Shows the registration dialog modally; if it returns OK, the serial entered there replaces
    ''' Sn and a message reports whether it validates. A null culture falls back to the current UI
    ''' culture.
    ''' </summary>
    Public Function Register(cultureInfo As Globalization.CultureInfo, owner As Object) As Boolean
        If cultureInfo Is Nothing Then
            cultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture
        End If
        Dim bFrm As New Register(Me, cultureInfo)
        Dim bRes As DialogResult

        ' When no window can be obtained from owner, the dialog is centred on the screen instead
        ' of on a parent.
        Dim bWndOwner As IWin32Window = Util.GetWindowFromOwner(owner)

        If bWndOwner Is Nothing Then
            bFrm.StartPosition = FormStartPosition.CenterScreen
            bRes = bFrm.ShowDialog()
        Else
            bRes = bFrm.ShowDialog(bWndOwner)
        End If

        If bRes = DialogResult.OK Then
            Sn = bFrm.License.Sn
            ' Runs the check after Sn has been assigned, so the message reflects the serial the
            ' user just entered.
            If CheckLicenseKey() Then
                MsgBox(Util.GetResLang(Function() My.Resources.Language.License_Register_Ok, cultureInfo), MsgBoxStyle.OkOnly, "SOLROTIA Software")
            Else
                MsgBox(Util.GetResLang(Function() My.Resources.Language.License_Register_Failed, cultureInfo), MsgBoxStyle.OkOnly, "SOLROTIA Software")
            End If
        End If
        ' Runs again so that the result is returned even when the dialog was cancelled, in which
        ' case it reflects the Sn held before the dialog opened.
        Return CheckLicenseKey()
    End Function
    ''' <summary>
    ''' Opens the registration page with the default handler, passing the application id and Key1 as
    ''' query parameters so that a serial can be issued for this key.
    ''' </summary>
    Public Sub ShowRegisterWebsite()
        Dim bUrl As New UrlBuilder("http", "www.vendor-extranet.example/downloads/download2.asp")

        bUrl.AddQuery("SOLROTIA_APP", ApplicationId)
        bUrl.AddQuery("SOLROTIA_KEYHOLE", Key1)
        Process.Start(bUrl.ToString())
    End Sub

#Region "TimeBomb"
    Private _timeBomb As TimeBomb
    Private _SnUpdated As Boolean
    ''' <summary>
    ''' Only GetKeyInformation writes this, and only ever True, when it matches a serial by the
    ''' machine SID and rewrites Sn; callers read it to learn that Sn changed.
    ''' </summary>
    Public Property SnUpdated() As Boolean
        Get
            Return _SnUpdated
        End Get
        Set(v As Boolean)
            _SnUpdated = v
        End Set
    End Property
    ''' <summary>
    ''' Timebomb utilizations. In registry Hkcu/software/ApplicationId/TimeBomb and in "isoStore"
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property TimeBomb() As TimeBomb
        Get
            ' Created on first access with the ApplicationId of that moment; later changes to
            ' ApplicationId do not reach the existing instance.
            If _timeBomb Is Nothing Then
                _timeBomb = New TimeBomb(ApplicationId)
            End If
            Return _timeBomb
        End Get
    End Property
#End Region

#Region "Key Download"
    ''' <summary>
    ''' Ricavo la chiave di registrazione per la macchina attuale
    ''' </summary>
    ''' <param name="pwd">La password speciale</param>
    ''' <param name="keytype">La tipologia(s) di chiave da calcolare Domain+Computer/Computer</param>
    ''' <param name="individualCode">Il codice corrispondente per la macchina derivato dalla ricerca del sn nella cartella solrotia</param>
    '''<remarks>Questo metodo non puo essere reso obsoleto, perche in qualunque versione della libreria lo si voglia usare porta informazioni riservate che non possono essere condivise. Questo metodo e delegato alla sola interfaccia di SOLROTIA FrameWork</remarks>
    ''' <returns></returns>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)>
    Public Function GetLicenseKey(pwd As String, keytype As KeyTypeEnum, individualCode As UInt16) As String
        ' Any other password returns an empty string without reading Key1.
        If pwd <> "KEYGEN_PASSWORD_PLACEHOLDER" Then
            Return String.Empty
        End If

        Dim bKey1 As String = ""
        Dim bDom1 As String = ""
        Dim bAzure1 As String = ""
        Dim bKey As String

        'Ricavo partendo dalla chiave completa dell'utente le parti da utilizzare
        If (keytype And KeyTypeEnum.AzureAd) > 0 Then
            ' Key1 must be at least 21 characters here, or Substring throws
            ' ArgumentOutOfRangeException; the Domain branch needs 14 and the Computer branch
            ' needs 7.
            bKey1 = Key1.Substring(0, 7)
            bDom1 = Key1.Substring(7, 7)
            bAzure1 = Key1.Substring(14, 7)

            ' Blanking the no-domain and no-tenant hashes makes the Select below fall through to
            ' the next real part rather than bind the serial to a constant.
            If bDom1.Equals(GetNoDomainHashCode) Then
                bDom1 = ""
            End If
            If bAzure1.Equals(GetNoAzureAdHashCode) Then
                bAzure1 = ""
            End If
        ElseIf (keytype And KeyTypeEnum.Domain) > 0 Then
            bKey1 = Key1.Substring(0, 7)
            bDom1 = Key1.Substring(7, 7)
            If bDom1.Equals(GetNoDomainHashCode) Then
                bDom1 = ""
            End If
        ElseIf (keytype And KeyTypeEnum.Computer) > 0 Then
            bKey1 = Key1.Substring(0, 7)
        End If

        'Se stiamo facendo questo metodo i dati sono validi e la chiave e valida e quella giusta con cui si può accedere a tali informazioni
        '****quindi non esistono divieti di utilizzo in questo senso****""
        Select Case False
            ' Select Case False takes the first Case whose IsNullOrEmpty is False, so it prefers
            ' tenant, then domain, then machine; with keytype Other all three are empty and the
            ' whole Key1 is used.
            Case String.IsNullOrEmpty(bAzure1)
                bKey = bAzure1
            Case String.IsNullOrEmpty(bDom1)
                bKey = bDom1
            Case String.IsNullOrEmpty(bKey1)
                bKey = bKey1
            Case Else
                bKey = Key1
        End Select

        ' An empty application id or key part gives an empty serial rather than a hash of partial
        ' input.
        If String.IsNullOrEmpty(ApplicationId) OrElse String.IsNullOrEmpty(bKey) Then
            Return ""
        Else
            ' The application id comes first, so the same Key1 part gives a different serial for
            ' each application.
            Dim bchiaveb As Byte() = MD5Hash(ApplicationId & bKey)
            'Ricavo il sn dal codice basandomi al app_id+IndividualCode
            Dim bSn As String = Base32Enc(bchiaveb, individualCode)
            ' Base32Enc returns 26 characters, and FormatKeyCode keeps 25 as five dash-separated
            ' groups of five.
            Return FormatKeyCode(bSn)
        End If
    End Function
    ''' <summary>
    ''' Se la chiave e il numero di serie sono validi ken_valid=True
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Function CheckLicenseKey() As Boolean
        ' CBool maps InfoEnum.None (0) to False and every other value to True.
        Return CBool(GetKeyInformation().Info)
    End Function
    ''' <summary>
    ''' Ricavo informazioni relative alla chiave:
    ''' La verifica se quello che c'è nella stringa sn e corretta, quindi calcolo la chiave attuale del pc (con i vari livelli di protezione).
    ''' Se lo e la riporto nella propietà ken myNewKey.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function GetKeyInformation() As KeyInfo
        Dim bKey As String = ""
        Dim bDom As String = ""
        Dim bAzure As String = ""
        ' Holds the whole Key1 as a last candidate, matched as InfoEnum.Other.
        Dim bTilInUseKey As String = Key1
        Dim bKeyLevel As KeyTypeEnum
        Dim bCodice As UInt16 = 0
        Dim bRtn As KeyInfo.InfoEnum = KeyInfo.InfoEnum.None

        ' Key1 is split into parts only when it is 14 or 21 valid base-32 characters; for any
        ' other key, bKey, bDom and bAzure stay empty and only the whole-key and SID checks can
        ' match.
        bKeyLevel = GetKeyType(Key1)

        If (KeyTypeEnum.AzureAd And bKeyLevel) > 0 Then
            bKey = Key1.Substring(0, 7)
            bDom = Key1.Substring(7, 7)
            bAzure = Key1.Substring(14, 7)
        ElseIf (KeyTypeEnum.Domain And bKeyLevel) > 0 Then
            bKey = Key1.Substring(0, 7)
            bDom = Key1.Substring(7, 7)
        End If

        ' A usable serial has exactly 25 characters once dashes are removed; otherwise Info stays
        ' None and the code stays 0.
        If Not String.IsNullOrEmpty(ApplicationId) AndAlso Key1.Length > 0 AndAlso Not String.IsNullOrEmpty(Sn) AndAlso
                Sn.Replace("-", "").Length = 25 Then

            'Vedo se i dati contenuti nella chiave sn sono corretti
            Dim bTmp As Byte() = Base32Dec(Sn.Replace("-", ""))
            ' The code is read before any match, so KeyInfo carries it even when no part matches.
            bCodice = ExtractCodeBits(bTmp)

            'Ricavo la chiave in base ai dati di registro (cartella singola) e  memorizzazione sul PC una su =key e sn del pc
            If bRtn = KeyInfo.InfoEnum.None AndAlso Not String.IsNullOrEmpty(bKey) Then
                ' The expected serial is rebuilt with individual code 0; Base32Compare clears the
                ' code and CRC bits in both arrays, so a serial issued with any code still
                ' matches.
                Dim bCompare As Byte() = Base32Dec(FormatKeyCode(Base32Enc(MD5Hash(ApplicationId & bKey), 0)).Replace("-", ""))
                If Base32Compare(bCompare, bTmp) Then bRtn = KeyInfo.InfoEnum.Pc
            End If
            If bRtn = KeyInfo.InfoEnum.None AndAlso Not String.IsNullOrEmpty(bDom) Then
                Dim bCompare As Byte() = Base32Dec(FormatKeyCode(Base32Enc(MD5Hash(ApplicationId & bDom), 0)).Replace("-", ""))
                If Base32Compare(bCompare, bTmp) Then bRtn = KeyInfo.InfoEnum.Domain
            End If
            If bRtn = KeyInfo.InfoEnum.None AndAlso Not String.IsNullOrEmpty(bAzure) Then
                ' A tenant-bound serial counts only while this machine currently reports an Azure
                ' AD join with a tenant id.
                Dim bAzureInfo = NetAPI32.GetAadJoinInformation()
                If bAzureInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(bAzureInfo.TenantId) Then
                    Dim bCompare As Byte() = Base32Dec(FormatKeyCode(Base32Enc(MD5Hash(ApplicationId & bAzure), 0)).Replace("-", ""))
                    If Base32Compare(bCompare, bTmp) Then bRtn = KeyInfo.InfoEnum.AzureAD
                End If
            End If
            ' Catches serials issued for the whole Key1, which is what GetLicenseKey produces when
            ' keytype has no flag set.
            If bRtn = KeyInfo.InfoEnum.None AndAlso Not String.IsNullOrEmpty(bTilInUseKey) Then
                Dim bCompare As Byte() = Base32Dec(FormatKeyCode(Base32Enc(MD5Hash(ApplicationId & bTilInUseKey), 0)).Replace("-", ""))
                If Base32Compare(bCompare, bTmp) Then bRtn = KeyInfo.InfoEnum.Other
            End If
            If bRtn = KeyInfo.InfoEnum.None Then 'Se qui non sono riuscito ad ottenere qualcosa posso fare un ultima verifica per vedere se la chiave e stata generata per questo pc con il metodo da versioni precedenti 2.7.xx. 
                ' Compares against the current machine SID directly, not against a hash of it, so
                ' the check passes whatever Key1 holds.
                Dim bComputerCode As Byte() = Base32Dec(FormatKeyCode(Base32Enc(MD5Hash(ApplicationId & GetComputerSid()), 0)).Replace("-", ""))
                If Base32Compare(bComputerCode, bTmp) Then
                    bRtn = KeyInfo.InfoEnum.Pc
                    SnUpdated = True
                    ' Replaces Sn with a serial built from the first 7 characters of Key1 while
                    ' keeping the same individual code; this requires Key1 to be at least 7
                    ' characters long.
                    Sn = GetLicenseKey("KEYGEN_PASSWORD_PLACEHOLDER", KeyTypeEnum.Computer, bCodice)
                End If
            End If

        End If
        ' Sn is read after any rewrite above, so the KeyInfo holds the new serial.
        Return New KeyInfo(ApplicationId, Key1, Sn, bRtn, bCodice)
    End Function
    ''' <summary>
    ''' Classifies Key1 by its alphabet and length: 14 characters gives Computer and Domain, 21
    ''' gives all three flags, and anything else, including an empty string, gives Other.
    ''' </summary>
    Private Function GetKeyType(key As String) As KeyTypeEnum
        For Each bSingleChar In key
            ' A single character outside B32Map, such as a lower-case letter or a dash, makes the
            ' key Other.
            If Not B32Map.Contains(bSingleChar) Then Return KeyTypeEnum.Other
        Next
        Select Case key.Length
            Case 14
                Return KeyTypeEnum.Computer Or KeyTypeEnum.Domain
            Case 21
                Return KeyTypeEnum.Computer Or KeyTypeEnum.Domain Or KeyTypeEnum.AzureAd
            Case Else
                Return KeyTypeEnum.Other
        End Select
    End Function
    ''' <summary>
    ''' Recomputes the full key check each time it is called.
    ''' </summary>
    Private Function ExtractCode() As UInt16
        Return GetKeyInformation.Code
    End Function
#End Region

#Region "Helper"
    ''' <summary>
    ''' Base-32 alphabet with 32 characters that leaves out I, O, Q and U; the character at
    ''' zero-based index n encodes the value n.
    ''' </summary>
    Private Const B32Map As String = "0123456789ABCDEFGHJKLMNPRSTVWXYZ"

    ''' <summary>
    ''' Truncates to 25 characters and inserts a dash before indices 5, 10, 15 and 20, so
    ''' "ABCDEFGHIJ" becomes "ABCDE-FGHIJ"; shorter input gives fewer groups.
    ''' </summary>
    Private Function FormatKeyCode(key As String) As String

        key = Left(key, 25)
        Dim bRtn As String = ""

        For bI = 0 To key.Length - 1
            If (bI Mod 5 = 0) And bI > 0 Then bRtn &= "-"
            bRtn &= Mid(key, bI + 1, 1)
        Next
        Return bRtn
    End Function
    ''' <summary>
    ''' Encodes as ASCII, so any non-ASCII character is hashed as '?'; the result is always 16
    ''' bytes.
    ''' </summary>
    Private Function MD5Hash(text As String) As Byte()
        Dim bMd5Hasher As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim bDataToHash As Byte() = System.Text.Encoding.ASCII.GetBytes(text)
        Return bMd5Hasher.ComputeHash(bDataToHash)
    End Function
    Private ReadOnly _codeBits As Integer() = {55, 76, 2, 90, 69, 20, 9, 13, 104, 27, 41, 62, 83, 34, 97, 48}
    Private ReadOnly _crcBits As Integer() = {10, 88, 3, 24, 71, 93, 100, 45}

    ''' <summary>
    ''' Unpacks the bytes least significant bit first, then gathers the 16 flags at _codeBits into a
    ''' UInt16.
    ''' </summary>
    Private Function ExtractCodeBits(buffer As Byte()) As UInt16
        ' A VB array bound is its upper index, so 16 bytes give 129 flags, and index 128 stays
        ' False.
        Dim bFlags(buffer.Length * 8) As Boolean
        For I As Integer = buffer.GetLowerBound(0) To buffer.GetUpperBound(0)
            For J As Integer = 0 To 7
                bFlags(I * 8 + J) = (buffer(I) And Math.Pow(2, J)) > 0
            Next
        Next
        Dim bRtn As UInt16 = 0
        For I As Integer = _codeBits.GetLowerBound(0) To _codeBits.GetUpperBound(0)
            If bFlags(_codeBits(I)) Then bRtn = bRtn Or Math.Pow(2, I)
        Next
        Return bRtn
    End Function
    ''' <summary>
    ''' Compare two base32 arrays
    ''' </summary>
    ''' <param name="buffer1"></param>
    ''' <param name="buffer2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Base32Compare(buffer1 As Byte(), buffer2 As Byte()) As Boolean
        ' Two serials are equal when they agree on every bit outside the code positions; the CRC
        ' is recomputed from those remaining bits in both arrays, so the stored CRC bits do not
        ' affect the result.
        Dim bFlag1(buffer1.Length * 8) As Boolean
        Dim bFlag2(buffer2.Length * 8) As Boolean
        ' The loop runs over buffer1's length, so buffer2 must be at least as long; both come from
        ' 25-character decodes of 16 bytes here.
        For I As Integer = buffer1.GetLowerBound(0) To buffer1.GetUpperBound(0)
            For J As Integer = 0 To 7
                Dim K As Integer = I * 8 + J
                bFlag1(K) = (buffer1(I) And Math.Pow(2, J)) > 0
                bFlag2(K) = (buffer2(I) And Math.Pow(2, J)) > 0
            Next
        Next
        ' Azzeriamo i CodeBits
        For I As Integer = _codeBits.GetLowerBound(0) To _codeBits.GetUpperBound(0)
            bFlag1(_codeBits(I)) = False
            bFlag2(_codeBits(I)) = False
        Next
        ' Azzeriamo i CRC bit
        For I As Integer = _crcBits.GetLowerBound(0) To _crcBits.GetUpperBound(0)
            bFlag1(_crcBits(I)) = False
            bFlag2(_crcBits(I)) = False
        Next
        ' The CRC is taken with both the code and CRC positions cleared, matching the state
        ' Base32Enc hashes.
        Dim bCrc1 As Byte = CRC8(bFlag1)
        Dim bCrc2 As Byte = CRC8(bFlag2)
        ' Inseriamo i CRC bit
        For I As Integer = _crcBits.GetLowerBound(0) To _crcBits.GetUpperBound(0)
            bFlag1(_crcBits(I)) = (bCrc1 And Math.Pow(2, I)) > 0
            bFlag2(_crcBits(I)) = (bCrc2 And Math.Pow(2, I)) > 0
        Next
        ' Comparare i due array di flag
        For I As Integer = bFlag1.GetLowerBound(0) To bFlag1.GetUpperBound(0)
            ' All 129 flags are compared, including the always-False padding flag.
            If bFlag1(I) <> bFlag2(I) Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Spreads the bytes into bits least significant bit first, overwrites the code positions with
    ''' individualCode, stores a CRC8 of the result, and emits one character for every 5 bits.
    ''' </summary>
    Private Function Base32Enc(buffer As Byte(), individualCode As UInt16) As String
        Dim bRtn As String = ""
        Dim bFlag(buffer.Length * 8) As Boolean
        For I As Integer = buffer.GetLowerBound(0) To buffer.GetUpperBound(0)
            For J As Integer = 0 To 7
                bFlag(I * 8 + J) = (buffer(I) And Math.Pow(2, J)) > 0
            Next
        Next
        'Codice individuale nei bit alti (quindi codicebits sono gli alti)
        For I As Integer = _codeBits.GetLowerBound(0) To _codeBits.GetUpperBound(0)
            bFlag(_codeBits(I)) = (individualCode And Math.Pow(2, I)) > 0
        Next
        ' Azzeriamo i CRC bit
        For I As Integer = _crcBits.GetLowerBound(0) To _crcBits.GetUpperBound(0)
            ' The CRC positions must be cleared before CRC8, because Base32Compare clears them the
            ' same way before recomputing.
            bFlag(_crcBits(I)) = False
        Next
        'Ricava il CRC
        Dim bCrc As Byte = CRC8(bFlag)
        ' Inseriamo i CRC bit
        For I As Integer = _crcBits.GetLowerBound(0) To _crcBits.GetUpperBound(0)
            bFlag(_crcBits(I)) = (bCrc And Math.Pow(2, I)) > 0
        Next

        ' Steps 0, 5, …, 125 over 129 flags, giving 26 characters for a 16-byte MD5; the last
        ' group contains only bits 125 to 128.
        For I As Integer = bFlag.GetLowerBound(0) To bFlag.GetUpperBound(0) Step 5
            Dim J As Integer = 0
            For K As Integer = 0 To 4
                ' The first flag of each group becomes bit 4 of the character value, and the bound
                ' check zero-fills a short final group.
                If I + K <= bFlag.GetUpperBound(0) AndAlso bFlag(I + K) Then J = J Or CInt(Math.Pow(2, 4 - K))
            Next
            bRtn &= Mid(B32Map, J + 1, 1)
        Next
        Return bRtn
    End Function
    ''' <summary>
    ''' Reverses Base32Enc's bit order: each character gives 5 flags, most significant first, which
    ''' are then packed 8 at a time least significant first.
    ''' </summary>
    Private Function Base32Dec(base32Text As String) As Byte()
        Dim bFlags(base32Text.Length * 5) As Boolean
        ' Calcolo dei flag
        For I As Integer = 1 To base32Text.Length
            ' A character missing from B32Map makes InStr return 0, so J is -1 and all five of its
            ' bits decode as set.
            Dim J As Integer = InStr(1, B32Map, Mid(base32Text, I, 1), CompareMethod.Binary) - 1
            For K As Integer = 0 To 4
                bFlags((I - 1) * 5 + 4 - K) = (J And CInt(Math.Pow(2, K))) > 0
            Next
        Next
        ' For 25 characters this is Ceiling(125 / 8) = 16 bytes, the size of an MD5 hash.
        Dim bRtn(System.Math.Ceiling(base32Text.Length * 5 / 8) - 1) As Byte
        For I As Integer = bFlags.GetLowerBound(0) To bFlags.GetUpperBound(0) Step 8
            Dim J As Integer = 0
            For K As Integer = 0 To 7
                If I + K <= bFlags.GetUpperBound(0) AndAlso bFlags(I + K) Then J = J Or CInt(Math.Pow(2, K))
            Next
            ' Bytes are filled from index 0 upward, one for every eight flags.
            bRtn(Int(I / 8)) = J
        Next
        Return bRtn
    End Function
    ''' <summary>
    ''' Computes a table-driven CRC-8 with polynomial 0x07, shifting most significant bit first and
    ''' starting from 0; the table is rebuilt on every call.
    ''' </summary>
    Private Function CRC8(data As Boolean()) As Byte
        Dim bTables(255) As Byte
        For I As Integer = 0 To 255
            Dim bCrc As Integer = I
            For J As Integer = 0 To 7
                If (bCrc And &H80) <> 0 Then
                    bCrc <<= 1
                    bCrc = bCrc Xor 7
                    bCrc = bCrc And &HFF
                Else
                    bCrc <<= 1
                End If
            Next
            bTables(I) = bCrc
        Next

        Dim bRtn As Byte = 0
        ' Packs the flags into bytes least significant bit first, so 129 flags give 17 bytes, the
        ' last holding only flag 128.
        For I As Integer = 0 To data.Length - 1 Step 8
            Dim J As Byte = 0
            For K As Integer = 0 To 7
                If (I + K) <= data.Length - 1 AndAlso data(I + K) Then J = J Or CInt(Math.Pow(2, K))
            Next
            bRtn = bTables(bRtn Xor J)
        Next
        Return bRtn
    End Function
    ''' <summary>
    ''' Uses the standard reflected CRC-32 table with polynomial EDB88320 and initial value
    ''' FFFFFFFF; the register is returned without a final inversion, in BitConverter byte order.
    ''' </summary>
    Private Shared Function CRC32(bytes As Byte()) As Byte()
        Const bPOLY As UInt32 = &HEDB88320UI

        'Costruisce la lista
        Dim bCrc32Table(255) As UInt32
        Dim bCrcValue As UInt32

        For I As UInt32 = 0 To bCrc32Table.Length - 1
            Dim iCrc32 As UInt32 = I
            For J As Integer = 8 To 1 Step -1
                If (iCrc32 And 1) = 1 Then
                    iCrc32 = (iCrc32 >> 1) Xor bPOLY
                Else
                    iCrc32 >>= 1
                End If
            Next
            bCrc32Table(I) = iCrc32
        Next
        bCrcValue = &HFFFFFFFFUI
        For I As Integer = 0 To bytes.Length - 1
            Dim bIndx As Byte = (bCrcValue And &HFF) Xor bytes(I)
            bCrcValue = (bCrcValue >> 8) Xor bCrc32Table(bIndx)
        Next
        Return BitConverter.GetBytes(bCrcValue)
    End Function
    ''' <summary>
    ''' Turns the 32 CRC bits, plus one False padding flag, into base-32 characters, five bits at a
    ''' time and most significant bit first.
    ''' </summary>
    Private Shared Function HashCode(txt As String) As String
        Dim bCrc As Byte() = CRC32(System.Text.Encoding.ASCII.GetBytes(txt))
        Dim bFlag(bCrc.Length * 8) As Boolean
        For I As Integer = bCrc.GetLowerBound(0) To bCrc.GetUpperBound(0)
            For J As Integer = 0 To 7
                bFlag(I * 8 + J) = (bCrc(I) And Math.Pow(2, J)) > 0
            Next
        Next
        HashCode = ""
        ' Steps 0, 5, …, 30 over 33 flags, giving exactly 7 characters, which sets the 7-character
        ' part width used throughout Key1.
        For I As Integer = bFlag.GetLowerBound(0) To bFlag.GetUpperBound(0) Step 5
            Dim J As Integer = 0
            For K As Integer = 0 To 4
                If I + K <= bFlag.GetUpperBound(0) AndAlso bFlag(I + K) Then J = J Or CInt(Math.Pow(2, 4 - K))
            Next
            HashCode &= Mid(B32Map, J + 1, 1)
        Next
    End Function
    ''' <summary>
    ''' Wraps the native Azure AD join query and copies its result into managed objects.
    ''' </summary>
    Private Class NetAPI32

        ''' <summary>
        ''' Legge "netapi32.dll"
        ''' </summary>
        ''' <param name="pJoinInfo">Informazioni sul dominio</param>
        ''' <remarks></remarks>
        <Runtime.InteropServices.DllImport("netapi32.dll", EntryPoint:="NetFreeAadJoinInformation" _
            , SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Unicode)>
        Private Shared Sub NetFreeAadJoinInformation(ByVal pJoinInfo As IntPtr)
        End Sub

        ''' <summary>
        ''' Legge "netapi32.dll"
        ''' </summary>
        ''' <param name="pcszTenantId">Tenant ID</param>
        ''' <param name="ppJoinInfo">Informazioni sull'Azure AD (se è Device ID)</param>
        <Runtime.InteropServices.DllImport("netapi32.dll", EntryPoint:="NetGetAadJoinInformation", SetLastError:=True,
                                               CharSet:=Runtime.InteropServices.CharSet.Unicode)>
        Private Shared Function NetGetAadJoinInformation(
                            ByVal pcszTenantId As String,
                            <Runtime.InteropServices.Out()> ByRef ppJoinInfo As IntPtr) As Integer
        End Function

        ''' <summary>
        ''' Returns Nothing when the native call fails, returns a non-zero code or throws, because
        ''' exceptions are swallowed; otherwise it returns a copy of the join details.
        ''' </summary>
        Public Shared Function GetAadJoinInformation() As JoinInfo
            Dim pcszTenantId As String = String.Empty
            Dim ppJoinInfo As IntPtr = IntPtr.Zero
            Dim returnCode As Integer
            Dim joinInfo As JoinInfo = Nothing
            Try
                ' An empty tenant id is passed, so the call is not limited to one tenant.
                returnCode = NetGetAadJoinInformation(pcszTenantId, ppJoinInfo)

                If (returnCode = 0) Then
                    ' PtrToStructure copies the LPWStr fields into managed strings, so the values
                    ' remain valid after the native buffer is freed below.
                    Dim info As DSREG_JOIN_INFO = DirectCast(Marshal.PtrToStructure(ppJoinInfo, GetType(DSREG_JOIN_INFO)), DSREG_JOIN_INFO)
                    joinInfo = New JoinInfo() With {
                        .DeviceId = info.DeviceId,
                        .IdpDomain = info.IdpDomain,
                        .JoinType = CType(info.joinType, JoinInfo.JoinTypeEnum),
                        .JoinUserEmail = info.JoinUserEmail,
                        .MdmComplianceUrl = info.MdmComplianceUrl,
                        .MdmEnrollmentUrl = info.MdmEnrollmentUrl,
                        .MdmTermsOfUseUrl = info.MdmTermsOfUseUrl,
                        .TenantDisplayName = info.TenantDisplayName,
                        .TenantId = info.TenantId,
                        .UserSettingSyncUrl = info.UserSettingSyncUrl
                        }
                End If
            Catch
            Finally
                Try
                    ' The native buffer is released on every path where the call set the pointer,
                    ' including after an exception during marshalling.
                    If ppJoinInfo <> IntPtr.Zero Then NetFreeAadJoinInformation(ppJoinInfo)
                Catch
                End Try
            End Try

            Return joinInfo
        End Function

        ''' <summary>
        ''' Managed copy of the join details; casting from the native integer relies on JoinTypeEnum
        ''' having the same numbering as DSREG_JOIN_TYPE.
        ''' </summary>
        Public Class JoinInfo
            Public Enum JoinTypeEnum
                UnknownJoin = 0
                DeviceJoin = 1
                WorkplaceJoin = 2
            End Enum

            Private _JoinType As JoinTypeEnum
            Public Property JoinType() As JoinTypeEnum
                Get
                    Return _JoinType
                End Get
                Set(ByVal value As JoinTypeEnum)
                    _JoinType = value
                End Set
            End Property

            Private _DeviceId As String
            Public Property DeviceId() As String
                Get
                    Return _DeviceId
                End Get
                Set(ByVal value As String)
                    _DeviceId = value
                End Set
            End Property

            Private _IdpDomain As String
            Public Property IdpDomain() As String
                Get
                    Return _IdpDomain
                End Get
                Set(ByVal value As String)
                    _IdpDomain = value
                End Set
            End Property

            Private _TenantId As String
            Public Property TenantId() As String
                Get
                    Return _TenantId
                End Get
                Set(ByVal value As String)
                    _TenantId = value
                End Set
            End Property

            Public JoinUserEmail As String
            Public TenantDisplayName As String
            Public MdmEnrollmentUrl As String
            Public MdmTermsOfUseUrl As String
            Public MdmComplianceUrl As String

            Private _UserSettingSyncUrl As String
            Public Property UserSettingSyncUrl() As String
                Get
                    Return _UserSettingSyncUrl
                End Get
                Set(ByVal value As String)
                    _UserSettingSyncUrl = value
                End Set
            End Property
            ''' <summary>
            ''' Every string starts empty rather than Nothing, although values copied from the
            ''' native structure may still be Nothing.
            ''' </summary>
            Public Sub New()
                JoinType = JoinTypeEnum.UnknownJoin
                DeviceId = String.Empty
                IdpDomain = String.Empty
                TenantId = String.Empty
                JoinUserEmail = String.Empty
                TenantDisplayName = String.Empty
                MdmEnrollmentUrl = String.Empty
                MdmTermsOfUseUrl = String.Empty
                MdmComplianceUrl = String.Empty
                UserSettingSyncUrl = String.Empty
            End Sub
        End Class

        Private Enum DSREG_JOIN_TYPE
            DSREG_UNKNOWN_JOIN = 0
            DSREG_DEVICE_JOIN = 1
            DSREG_WORKPLACE_JOIN = 2
        End Enum

        ''' <summary>
        ''' Sequential layout with Unicode strings must match the native structure's field order and
        ''' widths, or every later field is read from the wrong offset.
        ''' </summary>
        <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Unicode)>
        Private Structure DSREG_JOIN_INFO
            Public joinType As Integer
            Public pJoinCertificate As IntPtr

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)>
            Public DeviceId As String

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)>
            Public IdpDomain As String

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)>
            Public TenantId As String

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)>
            Public JoinUserEmail As String

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)>
            Public TenantDisplayName As String

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)>
            Public MdmEnrollmentUrl As String

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)>
            Public MdmTermsOfUseUrl As String

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)>
            Public MdmComplianceUrl As String

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)>
            Public UserSettingSyncUrl As String

            Public pUserInfo As IntPtr
        End Structure
    End Class
#End Region

End Class
