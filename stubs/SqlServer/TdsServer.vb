' Stand-in, not SQL Server: a small TDS 7.4 server for Mono's managed System.Data.SqlClient. It
' listens on 127.0.0.1 at the given port and answers PRELOGIN (no encryption; MARS through SMUX
' when the client asks for it), LOGIN7 with the one SQL login given at its start, SQL batches,
' RPC calls (sp_executesql with typed parameters) and attention, and writes result sets
' (COLMETADATA, browse-mode TABNAME/COLINFO, ROW), row counts (DONE), errors with SQL Server's
' numbers and database changes (ENVCHANGE). The SQL runs in TSql.vb on the SQLite files of
' Catalog.vb.
' Start: mono SqlServer.exe <port> <datafolder> <user> <password>
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program
    Public Sub Main(args As String())
        If args.Length <> 4 Then
            Console.Error.WriteLine("Usage: mono SqlServer.exe <port> <datafolder> <user> <password>")
            Environment.Exit(2)
        End If
        Catalog.Init(args(1), args(2), args(3))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," & args(0) & ", data folder " & Catalog.Folder)
        Do
            Dim conn As New TdsConnection(listener.AcceptTcpClient())
            Dim t As New Thread(AddressOf conn.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub
End Module

''' <summary>One client connection: TDS packets, plain or inside SMUX (MARS) sessions.</summary>
Friend Class TdsConnection
    Private Shared _lastSpid As Integer = 50
    Private ReadOnly _client As TcpClient
    Private ReadOnly _net As NetworkStream
    Private ReadOnly _spid As Integer = Interlocked.Increment(_lastSpid)
    Private ReadOnly _smux As New Dictionary(Of Integer, SmuxSession)
    Private _mars As Boolean
    Private _packetSize As Integer = 4096
    Private _packetId As Byte
    Private _session As SqlSession

    ''' <summary>A MARS session: its TDS bytes not yet handled and its SMUX sequence numbers.</summary>
    Private Class SmuxSession
        Public Bytes As New List(Of Byte), Message As New MemoryStream
        Public Type, Status As Byte, Started As Boolean
        Public InSeq, OutSeq As UInteger
    End Class

    Public Sub New(client As TcpClient)
        _client = client
        _client.NoDelay = True
        _net = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            If Not Login() Then Return
            Do
                If _mars Then
                    Dim h = ReadExact(16)
                    Dim sid As Integer = BitConverter.ToUInt16(h, 2)
                    Select Case h(1)
                        Case 1 : _smux(sid) = New SmuxSession        ' SYN
                        Case 4 : _smux.Remove(sid)                   ' FIN
                        Case 8                                       ' DATA
                            Dim s = _smux(sid)
                            s.InSeq = BitConverter.ToUInt32(h, 8)
                            s.Bytes.AddRange(ReadExact(CInt(BitConverter.ToUInt32(h, 4)) - 16))
                            ' A message of several packets: the ACK widens the client's window.
                            If Not TakePackets(s, sid) Then SendSmux(sid, 2, Nothing)
                    End Select
                Else
                    Dim type, status As Byte
                    Dim payload = ReadMessage(type, status)
                    Dispatch(type, status, payload, -1)
                End If
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("connection " & _spid & ": " & ex.ToString)
        Finally
            If _session IsNot Nothing Then Catalog.Unregister(_session) : _session.Close()
            _client.Close()
        End Try
    End Sub

    ''' <summary>Takes whole TDS packets out of a MARS session's bytes; True when a message was handled.</summary>
    Private Function TakePackets(s As SmuxSession, sid As Integer) As Boolean
        Dim handled = False
        Do While s.Bytes.Count >= 8
            Dim len = s.Bytes(2) * 256 + s.Bytes(3)
            If s.Bytes.Count < len Then Exit Do
            Dim pkt = s.Bytes.GetRange(0, len).ToArray()
            s.Bytes.RemoveRange(0, len)
            If Not s.Started Then s.Type = pkt(0) : s.Status = pkt(1) : s.Started = True
            s.Message.Write(pkt, 8, len - 8)
            If (pkt(1) And 1) = 1 Then
                Dim payload = s.Message.ToArray()
                s.Message = New MemoryStream() : s.Started = False
                Dispatch(s.Type, s.Status, payload, sid)
                handled = True
            End If
        Loop
        Return handled
    End Function

    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim k = _net.Read(b, got, n - got)
            If k = 0 Then Throw New IOException("closed")
            got += k
        End While
        Return b
    End Function

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream(), first = True
        Do
            Dim h = ReadExact(8)
            If first Then type = h(0) : status = h(1) : first = False
            Dim body = ReadExact(h(2) * 256 + h(3) - 8)
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) = 1 Then Return ms.ToArray()
        Loop
    End Function

    ''' <summary>Writes a message as TDS packets of the negotiated size, inside SMUX when sid >= 0.</summary>
    Private Sub Send(sid As Integer, data As Byte())
        Dim pos = 0, last = False
        Do
            Dim n = Math.Min(_packetSize - 8, data.Length - pos)
            last = pos + n >= data.Length
            Dim pkt(n + 7) As Byte
            pkt(0) = 4 : pkt(1) = CByte(If(last, 1, 0))
            pkt(2) = CByte((n + 8) >> 8) : pkt(3) = CByte((n + 8) And 255)
            pkt(4) = CByte(_spid >> 8) : pkt(5) = CByte(_spid And 255)
            pkt(6) = _packetId : _packetId = CByte((_packetId + 1) And 255)
            Buffer.BlockCopy(data, pos, pkt, 8, n)
            If sid < 0 Then _net.Write(pkt, 0, pkt.Length) Else SendSmux(sid, 8, pkt)
            pos += n
        Loop Until last
    End Sub

    Private Sub SendSmux(sid As Integer, flags As Byte, payload As Byte())
        Dim s = _smux(sid), n = If(payload Is Nothing, 0, payload.Length)
        If flags = 8 Then s.OutSeq += 1UI
        Dim h(15) As Byte
        h(0) = &H53 : h(1) = flags
        BitConverter.GetBytes(CUShort(sid)).CopyTo(h, 2)
        BitConverter.GetBytes(CUInt(16 + n)).CopyTo(h, 4)
        BitConverter.GetBytes(s.OutSeq).CopyTo(h, 8)
        BitConverter.GetBytes(s.InSeq + 16UI).CopyTo(h, 12)   ' the client may send 16 packets more
        _net.Write(h, 0, 16)
        If n > 0 Then _net.Write(payload, 0, n)
    End Sub

    ''' <summary>PRELOGIN and LOGIN7; False when the login is refused.</summary>
    Private Function Login() As Boolean
        Dim type, status As Byte
        Dim pre = ReadMessage(type, status)
        If type <> &H12 Then Return False
        Dim clientMars = False, i = 0
        While i < pre.Length AndAlso pre(i) <> &HFF
            If pre(i) = 4 AndAlso pre(i + 4) > 0 Then clientMars = pre(pre(i + 1) * 256 + pre(i + 2)) = 1
            i += 5
        End While
        ' VERSION 15.0.2000, ENCRYPTION NOT_SUP, INSTOPT ok, THREADID, MARS as asked.
        Dim opts As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {CByte(If(clientMars, 1, 0))}}
        Dim ms As New MemoryStream(), off = opts.Length * 5 + 1
        For k = 0 To opts.Length - 1
            ms.Write(New Byte() {CByte(k), CByte(off >> 8), CByte(off And 255), 0, CByte(opts(k).Length)}, 0, 5)
            off += opts(k).Length
        Next
        ms.WriteByte(&HFF)
        For Each o In opts : ms.Write(o, 0, o.Length) : Next
        Send(-1, ms.ToArray())

        Dim l = ReadMessage(type, status)
        If type <> &H10 Then Return False
        Dim field = Function(p As Integer, scrambled As Boolean) As String
                        Dim b(BitConverter.ToUInt16(l, p + 2) * 2 - 1) As Byte
                        Array.Copy(l, BitConverter.ToUInt16(l, p), b, 0, b.Length)
                        If scrambled Then
                            For j = 0 To b.Length - 1
                                Dim x = b(j) Xor &HA5
                                b(j) = CByte(((x << 4) Or (x >> 4)) And 255)
                            Next
                        End If
                        Return Encoding.Unicode.GetString(b)
                    End Function
        _packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(l, 8)))
        Dim user = field(40, False), database = field(68, False)
        Dim w As New TokenWriter()
        If Not Catalog.CheckLogin(user, field(44, True)) Then
            w.Err(18456, 14, $"Login failed for user '{user}'.")
            w.Done(&HFD, 2, 0, 0) : Send(-1, w.ToArray())
            Return False
        End If
        If database = "" Then database = "master"
        Dim found = Catalog.Find(database)
        If found Is Nothing Then
            w.Err(4060, 11, $"Cannot open database ""{database}"" requested by the login. The login failed.")
            w.Err(18456, 14, $"Login failed for user '{user}'.")
            w.Done(&HFD, 2, 0, 0) : Send(-1, w.ToArray())
            Return False
        End If
        _session = New SqlSession(found) With {.Kill = Sub() _client.Close()}
        Catalog.Register(_session)
        w.EnvChange(1, found, "master")
        w.Collation()
        w.LoginAck()
        w.EnvChange(4, _packetSize.ToString(), "4096")
        w.Done(&HFD, 0, 0, 0)
        Send(-1, w.ToArray())
        _mars = clientMars
        Return True
    End Function

    Private Sub Dispatch(type As Byte, status As Byte, p As Byte(), sid As Integer)
        If (status And &H18) <> 0 Then _session.Reset()   ' a pooled connection taken again
        Dim w As New TokenWriter()
        Try
            Select Case type
                Case 1      ' SQL batch after ALL_HEADERS
                    Dim hl = BitConverter.ToInt32(p, 0)
                    WriteResults(w, _session.Execute(Encoding.Unicode.GetString(p, hl, p.Length - hl), Nothing), False)
                Case 3 : Rpc(w, p)
                Case 6 : w.Done(&HFD, &H20, 0, 0)  ' attention: everything has been answered already
                Case Else
                    w.Err(50000, 16, "Unsupported TDS message type " & type)
                    w.Done(&HFD, 2, 0, 0)
            End Select
        Catch ex As Exception
            w = New TokenWriter()
            ' Any exception raised while handling the request goes out here as message 50000,
            ' class 16, carrying the exception's text. SQL Server would instead send the number
            ' and class of the error that actually occurred.
            w.Err(50000, 16, ex.Message)
            w.Done(&HFD, 2, 0, 0)
        End Try
        Send(sid, w.ToArray())
    End Sub

    ''' <summary>An RPC request: sp_executesql (statement, declarations, typed values) or a procedure name.</summary>
    Private Sub Rpc(w As TokenWriter, p As Byte())
        Dim r As New TdsReader(p, BitConverter.ToInt32(p, 0))
        Dim nameLen = r.U16()
        Dim proc As String
        If nameLen = &HFFFF Then
            Dim id = r.U16()
            ' Only procedure id 10 gets a name. Every other id becomes sp_id plus the number and
            ' is run through EXEC, whereas SQL Server runs the system procedure that the id stands
            ' for, such as sp_prepexec.
            proc = If(id = 10, "sp_executesql", "sp_id" & id)
        Else
            proc = r.Str(nameLen)
        End If
        r.U16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While r.Pos < p.Length
            Dim name = r.Str(r.B())
            ' The parameter's status byte is skipped. An output parameter is therefore read only
            ' as an input value and no RETURNVALUE token comes back, unlike SQL Server.
            r.B()
            values.Add(New KeyValuePair(Of String, Object)(name, r.Value(r.TypeInfo())))
        End While
        Dim results As List(Of SqlResult)
        If proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Dim args = values.Skip(2).ToDictionary(Function(v) v.Key, Function(v) v.Value, StringComparer.OrdinalIgnoreCase)
            results = _session.Execute(CStr(values(0).Value), args)
        Else
            ' Parameters sent with a named procedure are read above but dropped here, so only the
            ' bare EXEC text reaches the session. SQL Server passes them to the procedure.
            results = _session.Execute("EXEC " & proc, Nothing)
        End If
        WriteResults(w, results, True)
    End Sub

    Private Sub WriteResults(w As TokenWriter, results As List(Of SqlResult), rpc As Boolean)
        Dim failed = False
        For Each r In results
            If r Is Nothing Then Continue For
            If r.ErrMessage IsNot Nothing Then w.Err(r.ErrNumber, r.ErrClass, r.ErrMessage) : failed = True : Exit For
            If r.NewDatabase IsNot Nothing Then w.EnvChange(1, r.NewDatabase, r.OldDatabase)
            If r.Columns IsNot Nothing Then
                w.ColMetadata(r.Columns)
                If r.Browse Then w.BrowseInfo(r.Columns)
                For Each row In r.Rows : w.Row(r.Columns, row) : Next
            End If
            w.Done(If(rpc, &HFF, &HFD), 1 Or If(r.Count >= 0, &H10, 0), r.CurCmd, Math.Max(r.Count, 0))
        Next
        If rpc Then w.ReturnStatus(If(failed, 1, 0))
        w.Done(If(rpc, &HFE, &HFD), If(failed, 2, 0), 0, 0)
    End Sub
End Class

''' <summary>Reads the values of a TDS request (little-endian).</summary>
Friend Class TdsReader
    Private ReadOnly _b As Byte()
    Public Pos As Integer

    Public Class TypeInf
        Public Code As Byte, Len As Integer, Scale As Byte, Fixed As Boolean
    End Class

    Public Sub New(b As Byte(), pos As Integer)
        _b = b : Me.Pos = pos
    End Sub

    Public Function B() As Integer
        Pos += 1 : Return _b(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(_b, Pos - 2)
    End Function
    Public Function Bytes(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(_b, Pos, r, 0, n) : Pos += n
        Return r
    End Function
    Public Function Str(chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    Public Function TypeInfo() As TypeInf
        Dim t As New TypeInf With {.Code = CByte(B())}
        Select Case t.Code
            Case &H30, &H32 : t.Len = 1 : t.Fixed = True
            Case &H34 : t.Len = 2 : t.Fixed = True
            Case &H38, &H3B, &H3A, &H7A : t.Len = 4 : t.Fixed = True
            Case &H7F, &H3E, &H3D, &H3C : t.Len = 8 : t.Fixed = True
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F : t.Len = B()
            Case &H6A, &H6C : t.Len = B() : B() : t.Scale = CByte(B())
            Case &H28
            Case &H29, &H2A : t.Scale = CByte(B())
            Case &HA5, &HAD : t.Len = U16()
            Case &HA7, &HAF, &HE7, &HEF : t.Len = U16() : Pos += 5
            Case &H23, &H63 : t.Len = BitConverter.ToInt32(_b, Pos) : Pos += 9
            Case &H22 : t.Len = BitConverter.ToInt32(_b, Pos) : Pos += 4
            Case Else : Throw New NotSupportedException("TDS parameter type 0x" & Hex(t.Code))
        End Select
        Return t
    End Function

    Public Function Value(t As TypeInf) As Object
        Dim n As Integer
        Select Case t.Code
            Case &H26, &H30, &H34, &H38, &H7F, &H68, &H32, &H6D, &H3B, &H3E, &H6F, &H3D, &H3A, &H24
                n = If(t.Fixed, t.Len, B())
                If n = 0 Then Return DBNull.Value
                Dim v = Bytes(n)
                Select Case t.Code
                    Case &H68, &H32 : Return v(0) <> 0
                    Case &H6D, &H3B, &H3E : Return If(n = 4, CDbl(BitConverter.ToSingle(v, 0)), BitConverter.ToDouble(v, 0))
                    Case &H6F, &H3D, &H3A
                        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(v, 4) * 10 / 3.0))
                    Case &H24 : Return New Guid(v)
                    Case Else
                        Dim x As Long = 0
                        For k = n - 1 To 0 Step -1 : x = (x << 8) Or v(k) : Next
                        If n < 8 AndAlso v(n - 1) >= 128 AndAlso n > 1 Then x -= 1L << (8 * n)
                        Return x
                End Select
            Case &H6A, &H6C
                n = B()
                If n = 0 Then Return DBNull.Value
                Dim positive = B() = 1, m As Decimal = 0
                Dim v = Bytes(n - 1)
                For k = v.Length - 1 To 0 Step -1 : m = m * 256D + v(k) : Next
                m /= CDec(Math.Pow(10, t.Scale))
                Return If(positive, m, -m)
            Case &H28, &H2A
                n = B()
                If n = 0 Then Return DBNull.Value
                Dim v = Bytes(n), ticks As Long = 0
                For k = n - 4 To 0 Step -1 : ticks = (ticks << 8) Or v(k) : Next
                Dim d = New DateTime(1, 1, 1).AddDays(v(n - 3) Or (v(n - 2) << 8) Or (v(n - 1) << 16))
                Return If(t.Code = &H28, d, d.AddTicks(ticks * CLng(Math.Pow(10, 7 - t.Scale))))
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF, &H23, &H63, &H22
                Dim raw As Byte()
                If t.Len = &HFFFF Then
                    Dim total = BitConverter.ToUInt64(_b, Pos) : Pos += 8
                    If total = UInt64.MaxValue Then Return DBNull.Value
                    Dim ms As New MemoryStream()
                    Do
                        Dim chunk = BitConverter.ToInt32(_b, Pos) : Pos += 4
                        If chunk = 0 Then Exit Do
                        ms.Write(_b, Pos, chunk) : Pos += chunk
                    Loop
                    raw = ms.ToArray()
                ElseIf t.Code = &H23 OrElse t.Code = &H63 OrElse t.Code = &H22 Then
                    n = BitConverter.ToInt32(_b, Pos) : Pos += 4
                    If n = -1 Then Return DBNull.Value
                    raw = Bytes(n)
                Else
                    n = U16()
                    If n = &HFFFF Then Return DBNull.Value
                    raw = Bytes(n)
                End If
                Select Case t.Code
                    Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(raw)
                    Case &HA7, &HAF, &H23 : Return TokenWriter.Ansi.GetString(raw)
                    Case Else : Return raw
                End Select
            Case Else
                Throw New NotSupportedException("TDS parameter type 0x" & Hex(t.Code))
        End Select
    End Function
End Class

''' <summary>Writes TDS tokens (little-endian).</summary>
Friend Class TokenWriter
    ' SQL_Latin1_General_CP1_CI_AS: LCID 0x0409, ignore case/kana/width, sort id 52 (code page 1252).
    Public Shared ReadOnly CollationBytes As Byte() = {&H9, &H4, &HD0, 0, &H34}
    Public Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)
    Private ReadOnly _m As New MemoryStream()

    Public Function ToArray() As Byte()
        Return _m.ToArray()
    End Function
    Public Sub B(v As Integer)
        _m.WriteByte(CByte(v And 255))
    End Sub
    Public Sub U16(v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Public Sub U32(v As Long)
        U16(CInt(v And &HFFFF)) : U16(CInt((v >> 16) And &HFFFF))
    End Sub
    Public Sub U64(v As Long)
        U32(v And &HFFFFFFFFL) : U32((v >> 32) And &HFFFFFFFFL)
    End Sub
    Public Sub Bytes(b As Byte())
        _m.Write(b, 0, b.Length)
    End Sub
    Public Sub BStr(s As String)
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub UsStr(s As String)
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A token with a USHORT length before its body.</summary>
    Private Sub Token(type As Integer, body As TokenWriter)
        Dim b = body.ToArray()
        Me.B(type) : U16(b.Length) : Bytes(b)
    End Sub

    Public Sub Err(number As Integer, cls As Integer, message As String)
        Dim t As New TokenWriter()
        ' In this stub the state is always 1, the server name always STANDIN, the procedure name
        ' empty and the line number 1. SQL Server fills these in from the actual error and
        ' instance.
        t.U32(number) : t.B(1) : t.B(cls) : t.UsStr(message) : t.BStr("STANDIN") : t.BStr("") : t.U32(1)
        Token(&HAA, t)
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Dim t As New TokenWriter()
        t.B(type) : t.BStr(newValue) : t.BStr(If(oldValue, ""))
        Token(&HE3, t)
    End Sub

    Public Sub Collation()
        Dim t As New TokenWriter()
        t.B(7) : t.B(5) : t.Bytes(CollationBytes) : t.B(0)
        Token(&HE3, t)
    End Sub

    Public Sub LoginAck()
        Dim t As New TokenWriter()
        t.B(1) : t.Bytes(New Byte() {&H74, 0, 0, 4}) : t.BStr("SQL Server stand-in") : t.Bytes(New Byte() {15, 0, 7, &HD0})
        Token(&HAD, t)
    End Sub

    Public Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        B(token) : U16(status) : U16(curCmd) : U64(count)
    End Sub

    Public Sub ReturnStatus(v As Integer)
        B(&H79) : U32(v)
    End Sub

    Public Sub ColMetadata(cols As List(Of SqlColumn))
        B(&H81) : U16(cols.Count)
        For Each c In cols
            U32(If(c.SqlType = "timestamp", 80, 0))
            Dim flags = If(c.Nullable, 1, 0) Or If(c.Identity, &H10, 0) Or If(c.Identity OrElse c.Expression OrElse c.SqlType = "timestamp", 0, 8)
            U16(flags)
            Dim code = TypeCode(c)
            B(code)
            Select Case code
                Case &H26 : B(IntSize(c.SqlType))
                Case &H68 : B(1)
                Case &H6D, &H6F : B(8)
                Case &H24 : B(16)
                Case &HAD : U16(8)
                Case &HA5 : U16(If(c.Size < 0, &HFFFF, c.Size))
                Case &HA7 : U16(If(c.Size < 0, &HFFFF, c.Size)) : Bytes(CollationBytes)
                Case &HE7 : U16(If(c.Size < 0, &HFFFF, c.Size * 2)) : Bytes(CollationBytes)
                Case &H23, &H63
                    U32(If(code = &H23, &H7FFFFFFF, &H7FFFFFFE)) : Bytes(CollationBytes)
                    B(1) : UsStr(If(c.BaseTable, ""))
            End Select
            BStr(c.Name)
        Next
    End Sub

    ''' <summary>TABNAME and COLINFO: the base table, base column and key flag of each column.</summary>
    Public Sub BrowseInfo(cols As List(Of SqlColumn))
        Dim tables = cols.Where(Function(c) c.BaseTable IsNot Nothing).Select(Function(c) c.BaseTable).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        Dim t As New TokenWriter()
        For Each name In tables : t.B(1) : t.UsStr(name) : Next
        Token(&HA4, t)
        t = New TokenWriter()
        For i = 0 To cols.Count - 1
            Dim c = cols(i), table = If(c.BaseTable Is Nothing, 0, tables.FindIndex(Function(n) n.Equals(c.BaseTable, StringComparison.OrdinalIgnoreCase)) + 1)
            Dim renamed = c.BaseColumn IsNot Nothing AndAlso c.BaseColumn <> c.Name
            t.B(i + 1) : t.B(table) : t.B(If(table = 0, 4, 0) Or If(c.IsKey, 8, 0) Or If(renamed, &H20, 0))
            If renamed Then t.BStr(c.BaseColumn)
        Next
        Token(&HA5, t)
    End Sub

    Public Sub Row(cols As List(Of SqlColumn), values As Object())
        B(&HD1)
        For i = 0 To cols.Count - 1
            Dim c = cols(i), v = values(i), code = TypeCode(c)
            Dim isNull = v Is Nothing OrElse IsDBNull(v)
            ' A column that is not nullable is read as the fixed type: no length byte then.
            Dim lengthByte = Sub(n As Integer)
                                 If c.Nullable Then B(n)
                             End Sub
            Select Case code
                Case &H26
                    If isNull Then B(0) : Continue For
                    Dim n = IntSize(c.SqlType)
                    lengthByte(n) : Bytes(BitConverter.GetBytes(CLng(v)).Take(n).ToArray())
                Case &H68
                    If isNull Then B(0) Else lengthByte(1) : B(If(CBool(v), 1, 0))
                Case &H6D
                    If isNull Then B(0) Else lengthByte(8) : Bytes(BitConverter.GetBytes(CDbl(v)))
                Case &H24
                    If isNull Then B(0) Else B(16) : Bytes(Guid.Parse(v.ToString()).ToByteArray())
                Case &H6F
                    If isNull Then B(0) : Continue For
                    Dim d = If(TypeOf v Is DateTime, CDate(v), DateTime.Parse(v.ToString(), Globalization.CultureInfo.InvariantCulture))
                    lengthByte(8) : U32((d.Date - New DateTime(1900, 1, 1)).Days) : U32(CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                Case &HA5, &HAD
                    Dim raw = If(isNull, Nothing, If(TypeOf v Is Byte(), DirectCast(v, Byte()), BitConverter.GetBytes(CLng(v))))
                    If code = &HAD AndAlso raw IsNot Nothing Then raw = raw.Concat(New Byte(7) {}).Take(8).ToArray()
                    Chars(raw, c.Size < 0 AndAlso code = &HA5)
                Case &H23, &H63
                    If isNull Then B(0) : Continue For
                    ' The text pointer and timestamp are sent as zero bytes here, whereas SQL
                    ' Server sends a real pointer and timestamp for text and ntext values.
                    B(16) : Bytes(New Byte(15) {}) : Bytes(New Byte(7) {})
                    Dim raw = If(code = &H23, Ansi, Encoding.Unicode).GetBytes(Text(v))
                    U32(raw.Length) : Bytes(raw)
                Case Else
                    Chars(If(isNull, Nothing, If(code = &HA7, Ansi, Encoding.Unicode).GetBytes(Text(v))), c.Size < 0)
            End Select
        Next
    End Sub

    ''' <summary>A USHORT-length value, or PLP chunks for the (max) types; Nothing writes NULL.</summary>
    Private Sub Chars(raw As Byte(), plp As Boolean)
        If plp Then
            If raw Is Nothing Then U64(-1) : Return
            U64(raw.Length)
            If raw.Length > 0 Then U32(raw.Length) : Bytes(raw)
            U32(0)
        ElseIf raw Is Nothing Then
            U16(&HFFFF)
        Else
            U16(raw.Length) : Bytes(raw)
        End If
    End Sub

    Private Shared Function Text(v As Object) As String
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff")
        If TypeOf v Is Double Then Return CDbl(v).ToString(Globalization.CultureInfo.InvariantCulture)
        Return v.ToString()
    End Function

    Private Shared Function IntSize(t As String) As Integer
        Select Case t
            Case "bigint" : Return 8
            Case "smallint" : Return 2
            Case "tinyint" : Return 1
            Case Else : Return 4
        End Select
    End Function

    ''' <summary>The TDS type a column is sent as; unknown types go as nvarchar.</summary>
    Private Shared Function TypeCode(c As SqlColumn) As Integer
        Select Case c.SqlType
            Case "int", "bigint", "smallint", "tinyint" : Return &H26
            Case "bit" : Return &H68
            ' decimal, numeric and money go out as an 8-byte FLTN and Row converts them with CDbl,
            ' so the client reads a Double and can lose digits. SQL Server sends DECIMALN,
            ' NUMERICN or MONEYN, which the client reads as Decimal.
            Case "float", "real", "decimal", "numeric", "money" : Return &H6D
            ' date and datetime2 go out as an 8-byte DATETIMN, and Row rounds their time of day to
            ' 1/300-second steps. SQL Server sends DATEN and DATETIME2N, which keep their own
            ' types and precision.
            Case "datetime", "smalldatetime", "date", "datetime2" : Return &H6F
            Case "uniqueidentifier" : Return &H24
            Case "timestamp", "rowversion" : Return &HAD
            Case "varbinary", "binary", "image" : Return &HA5
            Case "varchar", "char" : Return &HA7
            Case "text" : Return &H23
            Case "ntext" : Return &H63
            Case Else : Return &HE7
        End Select
    End Function
End Class
