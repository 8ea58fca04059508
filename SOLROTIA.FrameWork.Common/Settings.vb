Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Security.AccessControl
Imports System.IO
Imports System.Text
Imports System.Linq.Expressions
Imports System.Xml

''' <summary>
''' Bietet Zugriff auf appSettings-Einträge einer vorhandenen *.config-Datei.
''' </summary>
Public Class Settings
    ''' <summary>
    ''' Full path of the .config file. It stays empty when the instance is built from an XmlDocument
    ''' and node.
    ''' </summary>
    Private _configFilePath As String = String.Empty
    ''' <summary>
    ''' Element whose "add" children hold the key/value pairs. When set, GetValueList reads from it
    ''' instead of from a file, and together with _doc it makes SetValue edit it in place.
    ''' </summary>
    Private _node As XmlNode = Nothing
    ''' <summary>
    ''' Document that owns _node. When set, SetValue edits it in memory and does not save it, so
    ''' saving is left to whoever holds the document.
    ''' </summary>
    Private _doc As XmlDocument = Nothing

    ''' <summary>
    ''' Erzeugt neue Instanz.
    ''' </summary>
    ''' <param name="productname">Name der Software, z.B: "Schulfrühstück".</param>
    ''' <param name="configname">Name der Konfigurationsdatei (ohne *.config-Erweiterung), z.B: "Schulfrühstück.exe".</param>
    Sub New(destination As Destination, productname As String, configname As String)
        ' Any value other than Appdata, including Programdata, resolves to the machine-wide
        ' CommonApplicationData folder. The path is folder, "SOLROTIA Software", productname, then
        ' configname plus ".config", so configname "Schulfrühstück.exe" gives the file
        ' "Schulfrühstück.exe.config".
        If destination = SOLROTIA.FrameWork.Common.Settings.Destination.Appdata Then
            _configFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SOLROTIA Software", productname, configname & ".config")
        Else
            _configFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", productname, configname & ".config")
        End If

    End Sub

    ''' <summary>
    ''' Erzeugt neue Instanz.
    ''' </summary>
    ''' <param name="configFilePath">Kompletter Pfad der Konfigurationsdatei.</param>
    Sub New(configFilePath As String)
        ' The path is taken as given and the file need not exist: GetValueList then returns an
        ' empty list, and SetValue creates the file.
        _configFilePath = configFilePath
    End Sub

    ''' <summary>
    ''' Erzeugt neue Instanz.
    ''' </summary>
    ''' <param name="doc">XmlDocument die *.config-Einstellungen enthält.</param>
    ''' <param name="node">XmlNode von der aus Untereinstellungen ausgewertet werden.</param>
    Sub New(doc As XmlDocument, node As XmlNode)
        ' No file path is set here. Reads come from the "add" children of node, and SetValue
        ' writes into doc without saving it.
        _doc = doc
        _node = node
    End Sub

    Public ReadOnly Property ConfigFilePath As String
        Get
            ' Empty for an instance built from an XmlDocument and node.
            Return _configFilePath
        End Get
    End Property

    ''' <summary>
    ''' Liefert den Konfigurationswert zu einem Schlüssel.
    ''' </summary>
    ''' <param name="key">Name des Konfigurationsschlüssels.</param>
    ''' <param name="valueType">Erwarteter Rückgabetyp</param>
    ''' <returns>Wert vom Typ valueType</returns>
    Public Function GetValue(key As String, valueType As Type, Optional defaultvalue As Object = Nothing) As Object
        Dim value As Object
        ' The key match ignores case even though the dictionary's own keys are case-sensitive. If
        ' the file holds both "Port" and "port", whichever comes first in the dictionary wins.
        Dim tmp = (From kv In GetValueList() Where kv.Key.Equals(key, StringComparison.OrdinalIgnoreCase) Select kvValue = kv.Value).FirstOrDefault()
        ' Only a missing key gives the default. A key that is present with an empty value is still
        ' converted, so "" as Integer gives 0 rather than defaultvalue.
        If tmp IsNot Nothing Then
            Try
                ' An unsupported valueType makes ConvertFromString throw NotImplementedException,
                ' which reaches the caller unchanged. A parse failure for a supported type does
                ' not throw but yields that type's zero value.
                value = ConvertFromString(tmp, valueType)
            Catch ex As System.NotImplementedException
                Throw
            End Try
        Else
            ' defaultvalue is returned as passed, without conversion to valueType.
            value = defaultvalue
        End If

        Return value
    End Function

    ''' <summary>
    ''' Liefert alle Konfigurationswerte als kv-Liste.
    ''' </summary>
    Public Function GetValueList() As Dictionary(Of String, String)

        ' Keys are compared case-sensitively here, and a later "add" element with the same key
        ' overwrites an earlier one.
        Dim valList As New Dictionary(Of String, String)

        If _node IsNot Nothing Then
            Try
                ' In node mode only direct "add" children of _node count, and any error is
                ' swallowed, so a broken node yields whatever was read so far, possibly nothing.
                Dim nodes As XmlNodeList = _node.SelectNodes("add")
                For Each node As XmlNode In nodes
                    Dim xmlelement = TryCast(node, XmlElement)
                    If xmlelement IsNot Nothing Then
                        ' GetAttribute returns an empty string for a missing attribute. An element
                        ' without "value" therefore maps its key to "", and one without "key" is
                        ' stored under "".
                        valList(xmlelement.GetAttribute("key")) = xmlelement.GetAttribute("value")
                    End If
                Next
            Catch ex As Exception
            End Try
        Else
            ' File mode reads only configuration/appSettings/add; all other sections of the file
            ' are ignored.
            If File.Exists(_configFilePath) Then
                Dim doc As New XmlDocument()
                Try
                    doc.Load(_configFilePath)
                    Dim nodes As XmlNodeList = doc.SelectNodes("configuration/appSettings/add")
                    For Each node As XmlNode In nodes
                        Dim xmlelement = TryCast(node, XmlElement)
                        If xmlelement IsNot Nothing Then
                            valList(xmlelement.GetAttribute("key")) = xmlelement.GetAttribute("value")
                        End If
                    Next
                Catch ex As Exception
                    ' A file that can't be read is reported, not taken for one without settings.
                    Throw
                End Try
            Else
                ' A missing file is not an error and yields an empty list. For a path under
                ' CommonApplicationData the folder is created now, with its access rules, so a
                ' later SetValue can write there.
                If _configFilePath.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), StringComparison.OrdinalIgnoreCase) Then
                    CreateDir()
                End If
            End If
        End If

        Return valList
    End Function

    ''' <summary>
    ''' Speichert Konfigurationswert mit einem Schlüssel.
    ''' </summary>
    ''' <param name="key">Name des Konfigurationsschlüssels.</param>
    ''' <param name="value">Konfigurationswert.</param>
    Public Sub SetValue(key As String, value As Object)
        ' Wraps the single pair so the file is loaded and saved once through the dictionary
        ' overload. A value of Nothing removes the key.
        Dim keyValueList = New Dictionary(Of String, Object)()
        keyValueList.Add(key, value)

        Me.SetValue(keyValueList)
    End Sub

    ''' <summary>
    ''' Schreibt die übergebenen Konfigurationswerte in die Config-Datei.
    ''' </summary>
    Public Sub SetValue(keyvalueList As Dictionary(Of String, Object))
        Dim doc As New XmlDocument()
        ' True only when a new file is created under CommonApplicationData. Access rules are then
        ' set on it after the first save, and never on a file that already existed.
        Dim setfilePermission As Boolean = False
        Dim appSettingsNode As XmlNode = Nothing

        ' Three sources are checked in this order: the in-memory document given to the
        ' constructor, the existing file, or a fresh document with an XML declaration for a file
        ' that does not exist yet.
        If (_doc IsNot Nothing AndAlso _node IsNot Nothing) Then
            doc = _doc
            appSettingsNode = _node
        ElseIf File.Exists(_configFilePath) Then
            Try
                doc.Load(_configFilePath)
            Catch ex As Exception
                ' A file that can't be read is left as it is: saving a new document over it would
                ' lose its other settings.
                Throw
            End Try
        Else
            setfilePermission = _configFilePath.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), StringComparison.OrdinalIgnoreCase)
            ' The folder must exist before the doc.Save at the end can write the new file.
            CreateDir()
            Dim xdeclar As XmlDeclaration = doc.CreateXmlDeclaration("1.0", "utf-8", "")
            doc.AppendChild(xdeclar)
        End If

        ' Builds any missing configuration and appSettings elements, so a fresh or incomplete file
        ' ends up with the structure GetValueList reads.
        If appSettingsNode Is Nothing Then
            Dim configNode = doc.SelectSingleNode("configuration")
            If configNode Is Nothing Then
                configNode = doc.CreateElement("configuration")
                doc.AppendChild(configNode)
            End If

            appSettingsNode = configNode.SelectSingleNode("appSettings")
            If appSettingsNode Is Nothing Then
                appSettingsNode = doc.CreateElement("appSettings")
                configNode.AppendChild(appSettingsNode)
            End If
        End If

        ' The "add" elements are gathered once, before the loop over the pairs to apply.
        Dim xnodes As XmlNodeList = appSettingsNode.SelectNodes("add")
        For Each kv As KeyValuePair(Of String, Object) In keyvalueList
            Dim found = False
            Dim delnode As XmlNode = Nothing
            ' Linear search with a case-insensitive key match. Only the first matching element is
            ' updated or removed, so duplicates further down stay as they were.
            For Each node As XmlNode In xnodes
                Dim xmlelement = TryCast(node, XmlElement)
                If xmlelement IsNot Nothing AndAlso xmlelement.GetAttribute("key").Equals(kv.Key, StringComparison.OrdinalIgnoreCase) Then
                    found = True
                    If kv.Value IsNot Nothing Then
                        ' Conversion uses the runtime type of the value, not a declared type.
                        ' Strings prepared by WriteClassProperties therefore pass through
                        ' unchanged.
                        xmlelement.SetAttribute("value", ConvertToString(kv.Value, kv.Value.GetType()))
                        Exit For
                    Else
                        delnode = node
                        Exit For
                    End If
                End If
            Next
            ' Removal happens after the search loop, outside the enumeration of xnodes.
            If delnode IsNot Nothing Then
                appSettingsNode.RemoveChild(delnode)
            Else
                ' A Nothing value for a key that is not present changes nothing. Otherwise a
                ' missing key is appended as a new "add" element at the end of appSettings.
                If found = False AndAlso kv.Value IsNot Nothing Then
                    Dim xmlelement As XmlElement = doc.CreateElement("add")
                    xmlelement.SetAttribute("key", kv.Key)
                    xmlelement.SetAttribute("value", ConvertToString(kv.Value, kv.Value.GetType()))
                    appSettingsNode.AppendChild(xmlelement)
                End If
            End If
        Next

        ' A document supplied by the caller is only modified here, never saved.
        If _doc Is Nothing Then
            doc.Save(_configFilePath)
            ' Access rules come after Save because SetFileAccess reads and changes the ACL of the
            ' file, which must exist by then.
            If setfilePermission Then
                SetFileAccess(_configFilePath)
            End If
        End If
    End Sub

    Private Sub CreateDir()
        ' The folder and any missing parents are created only when absent. Access rules are set
        ' only on a folder that this call created under CommonApplicationData, never on one that
        ' already existed.
        Dim configDir = Path.GetDirectoryName(_configFilePath)
        If Not Directory.Exists(configDir) Then
            Directory.CreateDirectory(configDir)
            If _configFilePath.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), StringComparison.OrdinalIgnoreCase) Then
                SetDirectoryAccess(configDir)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Schreibt die Werte der Eigenschaften einer Klasse in eine Config-Datei.
    ''' </summary>
    ''' <param name="classobject">Objekt der Klasse. Es werden nur Eigenschaften verarbeitet die nicht ignoriert oder nicht nur gelesen werden.</param>
    Public Sub WriteClassProperties(classobject As Object)
        If classobject Is Nothing Then
            Return
        End If

        ' GetProperties() yields public properties only. Each one is read by reflection, and the
        ' selected ones go into a single dictionary so the file is written once.
        Dim arrPropInfo As System.Reflection.PropertyInfo() = classobject.[GetType]().GetProperties()
        Dim keyvalueList = New Dictionary(Of String, Object)

        For Each info As System.Reflection.PropertyInfo In arrPropInfo
            ' Schreib-, lesberechtigt, nicht ignoriert, nicht als read-only markiert, 
            ' weder Index-Set, noch Index-Get
            If Not (info.CanRead AndAlso info.CanWrite AndAlso Not info.GetCustomAttributes(GetType(SettingsIgnoreAttribute), False).Length > 0 AndAlso Not info.GetCustomAttributes(GetType(SettingsReadonlyAttribute), False).Length > 0 AndAlso info.GetIndexParameters().Length <= 0) Then
                Continue For
            End If

            ' A property holding Nothing is skipped, so writing never removes an existing key; the
            ' old value stays in the file.
            Dim value As Object = info.GetValue(classobject, Nothing)
            If value IsNot Nothing Then
                Try
                    Dim key As String = info.Name
                    ' Conversion uses the declared property type. An enum property is written as
                    ' its number, and a type that ConvertToString does not handle raises
                    ' NotImplementedException.
                    Dim v As String = ConvertToString(value, info.PropertyType)
                    If info.GetCustomAttributes(GetType(SettingsCryptAttribute), False).Length > 0 Then
                        ' Encryption runs on the converted string, and ReadClassProperties
                        ' decrypts before converting back, so the two orders must stay mirrored.
                        v = Crypto.Encrypt(v)
                    End If

                    Dim attrName = DirectCast(info.GetCustomAttributes(GetType(SettingsPropertyNameAttribute), False).FirstOrDefault(), SettingsPropertyNameAttribute)
                    If attrName IsNot Nothing AndAlso Not String.IsNullOrEmpty(attrName.Name) Then
                        key = attrName.Name
                    End If

                    ' Two properties mapped to the same key make Add throw. That error is reported
                    ' through the generic handler below, with the second property's name.
                    keyvalueList.Add(key, v)
                Catch ex As System.NotImplementedException
                    ' NotImplementedException keeps its type so callers can tell an unsupported
                    ' property type from other faults. Other exceptions are rethrown as plain
                    ' Exception carrying only the message and the property name.
                    Throw New System.NotImplementedException(String.Format("{0} in property '{1}'", ex.Message, info.Name))
                Catch ex As Exception
                    Throw New Exception(String.Format("Error '{0}' handling property '{1}'", ex.Message, info.Name))
                End Try
            End If
        Next

        ' When no property had a value, nothing is written and no file is created.
        If keyvalueList.Count > 0 Then
            Me.SetValue(keyvalueList)
        End If
    End Sub

    ''' <summary>
    ''' Schreibt die aus einer Config-Datei gelesenen Werte in die einer Klasse.
    ''' </summary>
    ''' <param name="classobject">Objekt der Klasse. Es werden nur Eigenschaften verarbeitet die nicht ignoriert oder nicht nur gelesen werden.</param>
    Public Sub ReadClassProperties(classobject As Object)
        If classobject Is Nothing Then
            Return
        End If

        ' Failures are collected rather than thrown at once, so every other property is still set
        ' before the errors are raised after the loop.
        Dim fehlerVonSetTypen As New List(Of String)
        Dim fehlerVonSetSonst As New List(Of String)

        ' The file is read once for all properties.
        Dim valuelist = GetValueList()

        Dim arrPropInfo As System.Reflection.PropertyInfo() = classobject.[GetType]().GetProperties()
        For Each info As System.Reflection.PropertyInfo In arrPropInfo
            ' Schreib-, lesberechtigt, nicht ignoriert, 
            If Not (info.CanRead AndAlso info.CanWrite AndAlso Not info.GetCustomAttributes(GetType(SettingsIgnoreAttribute), False).Length > 0) Then
                Continue For
            End If

            ' SettingsReadonlyAttribute is not checked here, so properties marked with it are
            ' filled from the file even though WriteClassProperties never writes them.
            Dim key As String = info.Name

            Dim attrName = DirectCast(info.GetCustomAttributes(GetType(SettingsPropertyNameAttribute), False).FirstOrDefault(), SettingsPropertyNameAttribute)
            If attrName IsNot Nothing AndAlso Not String.IsNullOrEmpty(attrName.Name) Then
                key = attrName.Name
            End If

            ' This lookup is case-sensitive, unlike GetValue, so a key written as "port" does not
            ' fill a property named Port. Indexed properties are skipped.
            If valuelist.Keys.Contains(key) AndAlso info.GetIndexParameters().Length <= 0 Then

                Dim value As String = valuelist(key)
                If info.GetCustomAttributes(GetType(SettingsCryptAttribute), False).Length > 0 Then
                    ' Decrypt returns an empty string on any failure. A value that is not valid
                    ' ciphertext therefore becomes "" and converts to the type's zero value, e.g.
                    ' 0 for Integer, instead of raising an error.
                    value = Crypto.Decrypt(value)
                End If

                Dim v As Object
                Try
                    ' Conversion errors for unsupported types and setter failures are caught
                    ' separately, so each lands in its own list.
                    v = ConvertFromString(value, info.PropertyType)
                    Try
                        info.SetValue(classobject, v, Nothing)
                    Catch ex As Exception
                        fehlerVonSetSonst.Add(String.Format("Error '{0}' setting property '{1}'", ex.Message, info.Name))
                    End Try
                Catch ex As System.NotImplementedException
                    fehlerVonSetTypen.Add(String.Format("{0} in property '{1}'", ex.Message, info.Name))
                End Try
            End If
        Next

        ' Fehler von den Settern bearbeiten:
        If fehlerVonSetTypen.Count > 0 AndAlso fehlerVonSetSonst.Count = 0 Then
            ' The three cases are exclusive. Type errors alone raise NotImplementedException,
            ' setter errors alone raise a plain Exception, and both together raise a
            ' NotImplementedException listing type errors first, one message per line.
            Throw New System.NotImplementedException(String.Join(vbNewLine, fehlerVonSetTypen))
        End If
        If fehlerVonSetTypen.Count = 0 AndAlso fehlerVonSetSonst.Count > 0 Then
            Throw New System.Exception(String.Join(vbNewLine, fehlerVonSetSonst))
        End If
        If fehlerVonSetTypen.Count > 0 AndAlso fehlerVonSetSonst.Count > 0 Then
            Throw New System.NotImplementedException(String.Format("{0}{1}{2}", String.Join(vbNewLine, fehlerVonSetTypen), vbNewLine, String.Join(vbNewLine, fehlerVonSetSonst)))
        End If

    End Sub

    Private Sub SetFileAccess([file] As String)
        ' Adds Full Control allow rules for Authenticated Users, Creator Owner and the built-in
        ' Administrators to the file's existing ACL. Any signed-in account on the machine can then
        ' change the shared file.
        Dim FileInfo As New FileInfo(file)
        Dim FileACL As FileSecurity = FileInfo.GetAccessControl()
        Dim IdentityList As New List(Of Security.Principal.SecurityIdentifier)(New Security.Principal.SecurityIdentifier() _
        {New Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.AuthenticatedUserSid, Nothing), _
        New Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.CreatorOwnerSid, Nothing), _
        New Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.BuiltinAdministratorsSid, Nothing)})

        For Each identity As Security.Principal.SecurityIdentifier In IdentityList
            ' Rules are added to the existing entries; none are removed.
            FileACL.AddAccessRule(New FileSystemAccessRule(identity, FileSystemRights.FullControl, AccessControlType.Allow))
        Next

        FileInfo.SetAccessControl(FileACL)
    End Sub

    Private Sub SetDirectoryAccess(directory As String)
        ' Grants the same three accounts as SetFileAccess, but the rules inherit to subfolders and
        ' files, so files created later in the folder get them too.
        Dim DirInfo As DirectoryInfo = New DirectoryInfo(directory)
        Dim DirSec As DirectorySecurity = DirInfo.GetAccessControl()
        Dim IdentityList As New List(Of Security.Principal.SecurityIdentifier)(New Security.Principal.SecurityIdentifier() _
        {New Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.AuthenticatedUserSid, Nothing), _
        New Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.CreatorOwnerSid, Nothing), _
        New Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.BuiltinAdministratorsSid, Nothing)})

        For Each identity As Security.Principal.SecurityIdentifier In IdentityList
            DirSec.AddAccessRule(New FileSystemAccessRule(identity, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
        Next

        DirInfo.SetAccessControl(DirSec)
    End Sub


#Region "Crypto Utils"

    ''' <summary>
    ''' Encrypts and decrypts the strings of properties marked with SettingsCryptAttribute, storing
    ''' the ciphertext as Base64 text.
    ''' </summary>
    Private Class Crypto

        ''' <summary>
        ''' One AES instance is shared by every call, and its key and mode are set again on each
        ''' call before a transform is made.
        ''' </summary>
        Private Shared ReadOnly AES As New AesCryptoServiceProvider()
        Private Shared ReadOnly MD5 As New MD5CryptoServiceProvider()

        Private Shared Function MD5Hash(value As String) As Byte()
            ' MD5 gives 16 bytes, so the derived AES key is 128 bits. The passphrase string is
            ' encoded as ASCII.
            Return MD5.ComputeHash(ASCIIEncoding.ASCII.GetBytes(value))
        End Function

        Public Shared Function Encrypt(stringToEncrypt As String) As String
            AES.Key = MD5Hash("<ENCRYPTION_PASSPHRASE>")
            ' ECB needs no IV, so the stored Base64 text plus the key is all that Decrypt needs.
            AES.Mode = CipherMode.ECB

            Dim DataToEncrypt As Byte() = Encoding.UTF8.GetBytes(stringToEncrypt)

            Dim Encryptor As ICryptoTransform = AES.CreateEncryptor()
            ' Input is UTF-8 bytes padded to whole 16-byte blocks by the provider's default
            ' padding. A 5-byte string becomes one block, i.e. 24 Base64 characters.
            Return Convert.ToBase64String((Encryptor.TransformFinalBlock(DataToEncrypt, 0, DataToEncrypt.Length)))
        End Function

        Public Shared Function Decrypt(encryptedString As String) As String

            ' Any failure, such as text that is not Base64 or a padding mismatch, returns an empty
            ' string instead of throwing.
            Try
                AES.Key = MD5Hash("<ENCRYPTION_PASSPHRASE>")
                AES.Mode = CipherMode.ECB

                Dim DataToDecrypt As Byte() = Convert.FromBase64String(encryptedString)
                Dim Decryptor As ICryptoTransform = AES.CreateDecryptor()
                Return Encoding.UTF8.GetString((Decryptor.TransformFinalBlock(DataToDecrypt, 0, DataToDecrypt.Length)))
            Catch
                Return String.Empty
            End Try
        End Function
    End Class

#End Region

#Region "Converting Utils"

    ''' <summary>
    ''' Turns a stored string into a value of valueType. A parse failure gives the type's zero value
    ''' instead of an error; only an unsupported type throws.
    ''' </summary>
    Public Shared Function ConvertFromString(value As String, valueType As Type) As Object
        Select Case valueType
            Case GetType(Boolean)
                Dim v As Boolean = False
                ' Boolean.TryParse accepts "True" and "False" in any case, with surrounding
                ' whitespace; anything else gives False.
                If Boolean.TryParse(value, v) Then
                    Return v
                End If
                Return v

            Case GetType(Byte)
                Dim v As Byte = 0
                ' NumberStyles.Any with InvariantCulture allows signs, "," as the thousands
                ' separator and "." as the decimal point. For example, "1,234" as Integer gives
                ' 1234 and "abc" gives 0, while "300" as Byte overflows and gives 0.
                If Byte.TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(SByte)
                Dim v As SByte = 0
                If SByte.TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(Integer)
                Dim v As Integer = 0
                If Integer.TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(UInteger)
                Dim v As UInteger = 0
                If UInteger.TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(Short)
                Dim v As Short = 0
                If Short.TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(UShort)
                Dim v As UShort = 0
                If UShort.TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(Long)
                Dim v As Long = 0
                If Long.TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(ULong)
                Dim v As ULong = 0
                If ULong.TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(Single)
                Dim v As Single = 0
                If [Single].TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(Double)
                Dim v As Double = 0!
                If [Double].TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(Decimal)
                ' New Decimal() is 0.
                Dim v As New Decimal()
                If [Decimal].TryParse(value, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, v) Then
                    Return v
                End If
                Return v

            Case GetType(DateTime)
                Dim v As DateTime = DateTime.MinValue
                ' Parses the invariant format that ConvertToString writes; an unparseable string
                ' gives DateTime.MinValue.
                If Date.TryParse(value, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, v) Then
                    Return v
                End If
                Return v

            Case GetType(String)
                Return value

            Case GetType(Char)
                ' Returns the first character, or the null character for an empty string.
                Return value.FirstOrDefault()

            Case GetType(DataTable)
                ' Reads a table that ConvertToString wrote with its schema. Any read failure
                ' returns Nothing rather than an error.
                Dim data As DataTable = Nothing
                Try
                    Dim tmpdatatable As New DataTable()
                    Using ms As MemoryStream = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(value))
                        Try
                            tmpdatatable.ReadXml(ms)
                            data = tmpdatatable
                        Catch
                        End Try
                    End Using
                Catch
                End Try
                Return data

            Case Else
                If valueType.IsEnum Then
                    Try
                        ' Enum.Parse accepts member names (case-sensitive) and numeric strings.
                        ' IsDefined then rejects numbers that match no member, so "7" for
                        ' Destination falls through to the value 0, Programdata.
                        If [Enum].IsDefined(valueType, [Enum].Parse(valueType, value)) = True Then
                            Return [Enum].Parse(valueType, value)
                        End If
                    Catch ex As ArgumentException
                    End Try
                    ' As for the other types, a value that is no member gives the type's default.
                    Return [Enum].ToObject(valueType, 0)
                Else
                    ' GetValue, WriteClassProperties and ReadClassProperties treat this exception
                    ' type separately, so they depend on it to tell unsupported types from other
                    ' errors.
                    Throw New System.NotImplementedException(String.Format("Unknown type: {0}", valueType))
                End If
        End Select
    End Function

#End Region

#Region "ToString Utils"

    ''' <summary>
    ''' Inverse of ConvertFromString. InvariantCulture is used throughout so a file reads the same
    ''' on machines with different regional settings.
    ''' </summary>
    Public Shared Function ConvertToString(value As Object, valueType As Type) As String
        Select Case valueType
            Case GetType(Boolean)
                Return CBool(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(Byte)
                Return CByte(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(SByte)
                Return CSByte(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(Integer)
                Return CInt(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(UInteger)
                Return CUInt(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(Short)
                Return CShort(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(UShort)
                Return CUShort(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(Long)
                Return CLng(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(ULong)
                Return CULng(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(Single)
                Return CSng(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(Double)
                Return CDbl(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(Decimal)
                Return CDec(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(DateTime)
                ' Uses the invariant general format: month/day/year with seconds. Fractional
                ' seconds and DateTimeKind are not written.
                Return CDate(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(String)
                Return value.ToString()

            Case GetType(Char)
                ' Only the first character is kept.
                Return CStr(value.ToString().FirstOrDefault())

            ' Matches only when the declared type is System.Enum itself; concrete enum types reach
            ' Case Else.
            Case GetType([Enum])
                Return CInt(value).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case GetType(DataTable)
                Dim tmpdata As DataTable = DirectCast(value, DataTable)
                Using ms As New MemoryStream()
                    ' DataTable.WriteXml needs a table name, so an unnamed caller's table is
                    ' renamed in place.
                    If String.IsNullOrEmpty(tmpdata.TableName) Then
                        tmpdata.TableName = "dummy"
                    End If
                    ' The schema is embedded so that ReadXml in ConvertFromString can rebuild the
                    ' columns and their types.
                    tmpdata.WriteXml(ms, XmlWriteMode.WriteSchema)
                    Return Encoding.UTF8.GetString(ms.ToArray())
                End Using

            Case Else
                ' A concrete enum is stored as its number via CInt, e.g. Destination.Appdata as
                ' "1", which ConvertFromString parses back through Enum.Parse.
                If valueType.BaseType Is GetType([Enum]) Then
                    Return CInt(value).ToString(System.Globalization.CultureInfo.InvariantCulture)
                Else
                    ' The message names the runtime type of value.
                    Throw New System.NotImplementedException(String.Format("Unknown type: {0}", TypeName(value)))
                End If
        End Select
    End Function

#End Region
    ''' <summary>
    ''' Excludes a property from both WriteClassProperties and ReadClassProperties.
    ''' </summary>
    <AttributeUsageAttribute(AttributeTargets.Property)> _
    Public Class SettingsIgnoreAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Excludes a property from WriteClassProperties only; ReadClassProperties still fills it from
    ''' the file.
    ''' </summary>
    <AttributeUsageAttribute(AttributeTargets.Property)> _
    Public Class SettingsReadonlyAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' The property's string form is stored encrypted by Crypto and decrypted on read.
    ''' </summary>
    <AttributeUsageAttribute(AttributeTargets.Property)> _
    Public Class SettingsCryptAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Stores the property under Name instead of its own name. Nothing or an empty Name falls back
    ''' to the property name.
    ''' </summary>
    <AttributeUsageAttribute(AttributeTargets.Property)> _
    Public Class SettingsPropertyNameAttribute
        Inherits Attribute

        Public Property Name As String

        Public Sub New(name As String)
            _Name = name
        End Sub
    End Class

    ''' <summary>
    ''' The constructor maps Appdata to the per-user ApplicationData folder and every other value to
    ''' CommonApplicationData. Programdata is 0 and thus the enum's default.
    ''' </summary>
    Public Enum Destination
        <ComponentModel.Description("Verzeichnis %programdata%")> Programdata = 0
        <ComponentModel.Description("Verzeichnis %appdata%")> Appdata = 1
    End Enum
End Class
