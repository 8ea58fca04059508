' Stand-in, not SQL Server: runs the T-SQL that the project sends on SQLite (Mono.Data.Sqlite).
' A batch is cut into statements (IF ... BEGIN ... END, SET, USE, CREATE/ALTER/DROP, EXEC, INSERT,
' UPDATE, DELETE, SELECT); names and literals become SQLite's ([x] -> "x", N'x' -> 'x', dbo.
' dropped); CONVERT, OBJECT_ID, COLUMNPROPERTY, sysobjects, sys.objects and sys.databases become
' SQLite expressions and temporary tables; UPDATE ... FROM ... INNER JOIN becomes SQLite's
' UPDATE ... FROM. Tables keep SQL Server's column types as their declared types, text columns
' compare case-insensitively (collation CI) like SQL Server's default collation, (n)(var)char(n)
' columns refuse longer values, IDENTITY becomes INTEGER PRIMARY KEY AUTOINCREMENT, and ALTER TABLE
' rebuilds the table.
Imports System.Text.RegularExpressions

''' <summary>A result column with the SQL Server type the client is told.</summary>
Friend Class SqlColumn
    Public Name As String, SqlType As String = "nvarchar", Size As Integer = 4000
    Public Nullable As Boolean = True, Identity, IsKey, Expression As Boolean
    Public BaseTable, BaseColumn As String
End Class

''' <summary>What one statement gives back: rows, a row count, a database change or an error.</summary>
Friend Class SqlResult
    Public Columns As List(Of SqlColumn), Rows As New List(Of Object()), Browse As Boolean
    Public Count As Long = -1, CurCmd As Integer
    Public NewDatabase, OldDatabase As String
    Public ErrNumber As Integer, ErrClass As Integer = 16, ErrMessage As String
End Class

''' <summary>An error with SQL Server's number.</summary>
Friend Class SqlFault
    Inherits Exception
    Public ReadOnly Number, Cls As Integer
    Public Sub New(number As Integer, message As String, Optional cls As Integer = 16)
        MyBase.New(message)
        Me.Number = number : Me.Cls = cls
    End Sub
End Class

''' <summary>
''' NEWID gives a text value here, so Query reports a result column of it as nvarchar, while SQL
''' Server types it uniqueidentifier.
''' </summary>
<SqliteFunction(Name:="newid", Arguments:=0, FuncType:=FunctionType.Scalar)>
Public Class NewIdFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return Guid.NewGuid().ToString().ToUpperInvariant()
    End Function
End Class

''' <summary>Text compares as SQL Server's default collation does: without case (also beyond ASCII).</summary>
<SqliteFunction(Name:="CI", FuncType:=FunctionType.Collation)>
Public Class CaseInsensitiveCollation
    Inherits SqliteFunction
    Public Overrides Function Compare(a As String, b As String) As Integer
        Return String.Compare(a, b, Globalization.CultureInfo.InvariantCulture, Globalization.CompareOptions.IgnoreCase)
    End Function
End Class

Friend Class Tok
    Public Kind As Char   ' w word, i [identifier], s 'string', n number, p @parameter, y symbol
    Public Text As String
    Public Function [Is](word As String) As Boolean
        Return Kind = "w"c AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
    End Function
    Public Function Sym(s As String) As Boolean
        Return Kind = "y"c AndAlso Text = s
    End Function
End Class

Friend Class Stmt
    Public Toks, Cond As List(Of Tok), ThenS, ElseS As Stmt, Block As List(Of Stmt)
End Class

''' <summary>A table's columns and primary key, read from SQLite or parsed from CREATE TABLE.</summary>
Friend Class TableDef
    Public Class ColDef
        Public Name, Type, DefaultSql As String, NotNull, Identity As Boolean
    End Class
    Public Name, PkName As String, Cols As New List(Of ColDef), PkCols As New List(Of String)

    Public Function Col(name As String) As ColDef
        Return Cols.FirstOrDefault(Function(c) c.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function Ddl(tableName As String) As String
        Dim parts As New List(Of String)
        For Each c In Cols
            Dim rowid = c.Identity AndAlso PkCols.Count = 1 AndAlso PkCols(0).Equals(c.Name, StringComparison.OrdinalIgnoreCase)
            Dim s = Q(c.Name) & " " & If(rowid, "INTEGER", c.Type & If(IsText(c.Type), " COLLATE CI", ""))
            If c.NotNull AndAlso Not rowid Then s &= " NOT NULL"
            ' SQL Server refuses a longer value (error 8152) rather than keeping it.
            Dim size = Regex.Match(c.Type, "^n?(var)?char\((\d+)\)$")
            If size.Success Then s &= " CHECK (length(" & Q(c.Name) & ") <= " & size.Groups(2).Value & ")"
            If c.DefaultSql IsNot Nothing Then s &= " DEFAULT (" & c.DefaultSql & ")"
            If rowid Then s &= " CONSTRAINT " & Q(PkName) & " PRIMARY KEY AUTOINCREMENT"
            parts.Add(s)
        Next
        If PkName IsNot Nothing AndAlso Not parts.Any(Function(p) p.EndsWith("AUTOINCREMENT")) Then
            parts.Add("CONSTRAINT " & Q(PkName) & " PRIMARY KEY (" & String.Join(", ", PkCols.Select(AddressOf Q)) & ")")
        End If
        Return "CREATE TABLE " & Q(tableName) & " (" & String.Join(", ", parts) & ")"
    End Function

    Public Shared Function Load(db As SqliteConnection, name As String) As TableDef
        Dim sql = CStr(SqlSession.Scalar(db, "SELECT sql FROM main.sqlite_master WHERE type = 'table' AND name = " & Lit(name) & " COLLATE NOCASE"))
        If sql Is Nothing Then Throw New SqlFault(4902, $"Cannot find the object ""{name}"" because it does not exist or you do not have permissions.")
        Dim t As New TableDef With {.Name = CStr(SqlSession.Scalar(db, "SELECT name FROM main.sqlite_master WHERE type = 'table' AND name = " & Lit(name) & " COLLATE NOCASE"))}
        Dim pk = Regex.Match(sql, "CONSTRAINT ""((?:[^""]|"""")*)"" PRIMARY KEY")
        If pk.Success Then t.PkName = pk.Groups(1).Value.Replace("""""", """")
        Dim keys As New SortedList(Of Integer, String)
        Using cmd As New SqliteCommand("PRAGMA main.table_info(" & Q(t.Name) & ")", db), r = cmd.ExecuteReader()
            While r.Read()
                Dim c As New ColDef With {.Name = r.GetString(1), .Type = r.GetString(2).ToLowerInvariant(), .NotNull = r.GetInt32(3) = 1,
                                          .DefaultSql = If(r.IsDBNull(4), Nothing, r.GetString(4))}
                If r.GetInt32(5) > 0 Then keys.Add(r.GetInt32(5), c.Name)
                If c.Type = "integer" AndAlso r.GetInt32(5) > 0 AndAlso sql.Contains("AUTOINCREMENT") Then c.Type = "int" : c.Identity = True : c.NotNull = True
                t.Cols.Add(c)
            End While
        End Using
        t.PkCols.AddRange(keys.Values)
        Return t
    End Function

    Public Shared Function IsText(type As String) As Boolean
        Return Regex.IsMatch(type, "^n?(var)?char|^n?text")
    End Function
    Public Shared Function Q(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function
    Public Shared Function Lit(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function
End Class

''' <summary>The state of one client connection: its database (a SQLite connection) and SET options.</summary>
Friend Class SqlSession
    Private Shared ReadOnly Keywords As New HashSet(Of String)(
        {"SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "SET", "IF", "BEGIN", "END", "ELSE", "USE", "EXEC", "EXECUTE", "DECLARE", "PRINT", "TRUNCATE"},
        StringComparer.OrdinalIgnoreCase)
    Public Database As String, Kill As Action
    Private ReadOnly _loginDatabase As String
    Private _db As SqliteConnection
    Private _fmtOnly, _browse, _noCount As Boolean
    Private _params As Dictionary(Of String, Object)

    Public Sub New(database As String)
        _loginDatabase = database
        Open(database)
    End Sub

    Private Sub Open(name As String)
        If _db IsNot Nothing Then _db.Dispose()
        _db = Catalog.Open(name)
        Database = name
    End Sub

    ''' <summary>sp_reset_connection: back to the login's database and the default options.</summary>
    Public Sub Reset()
        _fmtOnly = False : _browse = False : _noCount = False
        If Database <> _loginDatabase AndAlso Catalog.Find(_loginDatabase) IsNot Nothing Then Open(_loginDatabase)
    End Sub

    Public Sub Close()
        If _db IsNot Nothing Then _db.Dispose() : _db = Nothing
    End Sub

    ''' <summary>Runs a batch; the first error ends it and comes last in the list.</summary>
    Public Function Execute(sql As String, params As Dictionary(Of String, Object)) As List(Of SqlResult)
        Dim results As New List(Of SqlResult)
        _params = params
        Try
            Dim toks = Tokenize(sql), i = 0, stmts As New List(Of Stmt)
            Do
                Dim s = ParseOne(toks, i)
                If s Is Nothing Then Exit Do
                stmts.Add(s)
            Loop
            For Each s In stmts : Run(s, results) : Next
        Catch f As SqlFault
            results.Add(New SqlResult With {.ErrNumber = f.Number, .ErrClass = f.Cls, .ErrMessage = f.Message})
        Catch ex As SqliteException
            Dim f = Fault(ex)
            results.Add(New SqlResult With {.ErrNumber = f.Number, .ErrMessage = f.Message})
        End Try
        Return results
    End Function

#Region "Parsing"
    Private Shared Function Tokenize(sql As String) As List(Of Tok)
        Dim list As New List(Of Tok), i = 0
        While i < sql.Length
            Dim ch = sql(i), start = i
            If Char.IsWhiteSpace(ch) Then
                i += 1 : Continue While
            ElseIf sql.Substring(i).StartsWith("--") Then
                i = sql.IndexOf(vbLf, i) : If i < 0 Then i = sql.Length
                Continue While
            ElseIf sql.Substring(i).StartsWith("/*") Then
                i = sql.IndexOf("*/", i) + 2 : If i < 2 Then i = sql.Length
                Continue While
            End If
            Dim t As New Tok()
            If ch = "["c OrElse ch = """"c Then
                Dim close = If(ch = "["c, "]"c, """"c), sb As New StringBuilder()
                i += 1
                While i < sql.Length
                    If sql(i) = close Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = close Then sb.Append(close) : i += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(sql(i)) : i += 1
                End While
                i += 1 : t.Kind = "i"c : t.Text = sb.ToString()
            ElseIf ch = "'"c OrElse ((ch = "N"c OrElse ch = "n"c) AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "'"c) Then
                If ch <> "'"c Then i += 1
                Dim sb As New StringBuilder()
                i += 1
                While i < sql.Length
                    If sql(i) = "'"c Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = "'"c Then sb.Append("'"c) : i += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(sql(i)) : i += 1
                End While
                i += 1 : t.Kind = "s"c : t.Text = sb.ToString()
            ElseIf Char.IsDigit(ch) Then
                ' A number here is only digits and dots, so 1E5 and 0x1F each split into a number
                ' and a word, while SQL Server reads each as one float or binary literal.
                While i < sql.Length AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c) : i += 1 : End While
                t.Kind = "n"c : t.Text = sql.Substring(start, i - start)
            ElseIf Char.IsLetter(ch) OrElse ch = "_"c OrElse ch = "@"c OrElse ch = "#"c Then
                i += 1
                While i < sql.Length AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse "_@#$".Contains(sql(i))) : i += 1 : End While
                t.Kind = If(ch = "@"c, "p"c, "w"c) : t.Text = sql.Substring(start, i - start)
            Else
                Dim two = If(i + 1 < sql.Length, sql.Substring(i, 2), "")
                t.Kind = "y"c
                If {"!=", "<>", ">=", "<=", "!<", "!>"}.Contains(two) Then t.Text = two : i += 2 Else t.Text = ch : i += 1
            End If
            list.Add(t)
        End While
        Return list
    End Function

    Private Shared Function ParseOne(t As List(Of Tok), ByRef i As Integer) As Stmt
        While i < t.Count AndAlso t(i).Sym(";") : i += 1 : End While
        If i >= t.Count Then Return Nothing
        If t(i).Is("IF") Then
            i += 1
            Dim s As New Stmt With {.Cond = Span(t, i, True)}
            s.ThenS = ParseOne(t, i)
            If s.ThenS Is Nothing Then Throw New SqlFault(102, "Incorrect syntax near 'IF'.")
            While i < t.Count AndAlso t(i).Sym(";") : i += 1 : End While
            If i < t.Count AndAlso t(i).Is("ELSE") Then i += 1 : s.ElseS = ParseOne(t, i)
            Return s
        End If
        If t(i).Is("BEGIN") Then
            i += 1
            Dim s As New Stmt With {.Block = New List(Of Stmt)}
            Do
                While i < t.Count AndAlso t(i).Sym(";") : i += 1 : End While
                If i >= t.Count Then Throw New SqlFault(102, "Incorrect syntax near 'BEGIN'.")
                If t(i).Is("END") Then i += 1 : Exit Do
                s.Block.Add(ParseOne(t, i))
            Loop
            Return s
        End If
        If t(i).Is("END") OrElse t(i).Is("ELSE") Then Throw New SqlFault(156, $"Incorrect syntax near the keyword '{t(i).Text}'.")
        Return New Stmt With {.Toks = Span(t, i, False)}
    End Function

    ''' <summary>
    ''' The tokens of one statement (or of an IF condition): up to a ';' or a keyword that opens the
    ''' next statement outside parentheses. INSERT takes its SELECT, UPDATE its SET, ALTER its
    ''' ALTER COLUMN, DROP CONSTRAINT or SET.
    ''' </summary>
    Private Shared Function Span(t As List(Of Tok), ByRef i As Integer, cond As Boolean) As List(Of Tok)
        Dim start = i, depth = 0, cases = 0, absorb = ""
        If Not cond Then
            Select Case t(i).Text.ToUpperInvariant()
                Case "INSERT" : absorb = " SELECT "
                Case "UPDATE" : absorb = " SET "
                Case "ALTER" : absorb = " ALTER DROP SET "
            End Select
            i += 1
        End If
        While i < t.Count
            Dim k = t(i)
            If k.Sym("(") Then
                depth += 1
            ElseIf k.Sym(")") Then
                depth -= 1
            ElseIf k.Sym(";") AndAlso depth = 0 Then
                Exit While
            ElseIf k.Kind = "w"c AndAlso depth = 0 Then
                If k.Is("CASE") Then
                    cases += 1
                ElseIf k.Is("END") AndAlso cases > 0 Then
                    cases -= 1
                ElseIf cases = 0 AndAlso Keywords.Contains(k.Text) Then
                    If Not absorb.Contains(" " & k.Text.ToUpperInvariant() & " ") Then Exit While
                    absorb = ""
                End If
            End If
            i += 1
        End While
        If i = start Then Throw New SqlFault(102, "Incorrect syntax near '" & If(i < t.Count, t(i).Text, "") & "'.")
        Return t.GetRange(start, i - start)
    End Function

    ''' <summary>Index of the parenthesis closing the one at i.</summary>
    Private Shared Function Closing(t As List(Of Tok), i As Integer) As Integer
        Dim depth = 0
        For j = i To t.Count - 1
            If t(j).Sym("(") Then depth += 1
            If t(j).Sym(")") Then depth -= 1 : If depth = 0 Then Return j
        Next
        Throw New SqlFault(102, "Incorrect syntax near '('.")
    End Function

    ''' <summary>The items of a parenthesised list, split at its commas.</summary>
    Private Shared Function Items(t As List(Of Tok), open As Integer) As List(Of List(Of Tok))
        Dim list As New List(Of List(Of Tok)), cur As New List(Of Tok), depth = 0
        For j = open + 1 To Closing(t, open) - 1
            If t(j).Sym("(") Then depth += 1
            If t(j).Sym(")") Then depth -= 1
            If t(j).Sym(",") AndAlso depth = 0 Then list.Add(cur) : cur = New List(Of Tok) : Continue For
            cur.Add(t(j))
        Next
        list.Add(cur)
        Return list.Where(Function(x) x.Count > 0).ToList()
    End Function

    ''' <summary>Index of the word outside parentheses, or -1.</summary>
    Private Shared Function TopLevel(t As List(Of Tok), word As String) As Integer
        Dim depth = 0
        For j = 0 To t.Count - 1
            If t(j).Sym("(") Then depth += 1
            If t(j).Sym(")") Then depth -= 1
            If depth = 0 AndAlso t(j).Is(word) Then Return j
        Next
        Return -1
    End Function

    ''' <summary>The last part of a name such as [dbo].[Table] starting at i.</summary>
    Private Shared Function NameAt(t As List(Of Tok), ByRef i As Integer) As String
        Dim name = t(i).Text
        While i + 2 < t.Count AndAlso t(i + 1).Sym(".")
            i += 2 : name = t(i).Text
        End While
        i += 1
        Return name
    End Function
#End Region

#Region "Translation to SQLite"
    Private Function Translate(t As List(Of Tok), Optional from As Integer = 0, Optional [to] As Integer = -1) As String
        If [to] < 0 Then [to] = t.Count
        Dim sb As New StringBuilder(), i = from
        While i < [to]
            Dim k = t(i), up = k.Text.ToUpperInvariant()
            If (k.Is("dbo") OrElse (k.Kind = "i"c AndAlso up = "DBO")) AndAlso i + 1 < [to] AndAlso t(i + 1).Sym(".") Then
                i += 2 : Continue While
            ElseIf k.Is("sys") AndAlso i + 2 < [to] AndAlso t(i + 1).Sym(".") Then
                sb.Append(" sys_" & t(i + 2).Text.ToLowerInvariant()) : Refresh(t(i + 2).Text) : i += 3 : Continue While
            ElseIf k.Is("sysobjects") Then
                Refresh("objects")
            ElseIf (k.Is("OBJECT_ID") OrElse k.Is("CONVERT") OrElse k.Is("COLUMNPROPERTY")) AndAlso i + 1 < [to] AndAlso t(i + 1).Sym("(") Then
                Dim args = Items(t, i + 1), close = Closing(t, i + 1)
                Select Case up
                    Case "OBJECT_ID"
                        ' The first argument is taken as written, so a variable is looked up by
                        ' its own text, and any database or schema prefix is dropped. SQL Server
                        ' evaluates the argument and searches the named database. Only tables (U)
                        ' and primary keys (PK) are listed, so a view, procedure or other
                        ' constraint gives NULL here.
                        Refresh("objects")
                        Dim n = args(0)(0).Text
                        sb.Append(" (SELECT object_id FROM sys_objects WHERE name = " & TableDef.Lit(n.Substring(n.LastIndexOf("."c) + 1).Trim("["c, "]"c)))
                        If args.Count > 1 Then sb.Append(" AND type = " & TableDef.Lit(args(1)(0).Text.Trim()))
                        sb.Append(")")
                    Case "CONVERT"
                        Dim type = args(0)(0).Text.ToLowerInvariant()
                        ' Only three target types are produced here: a name containing int gives
                        ' INTEGER, float, real, decimal and numeric give REAL, and all else gives
                        ' TEXT. Lengths and any style argument are ignored, so
                        ' CONVERT(varchar(10), x) does not cut x and CONVERT(varchar, d, 120) does
                        ' not format d, unlike SQL Server.
                        sb.Append(" CAST(" & Translate(args(1)) & " AS " & If(type.Contains("int"), "INTEGER", If(type = "float" OrElse type = "real" OrElse type = "decimal" OrElse type = "numeric", "REAL", "TEXT")) & ")")
                    Case "COLUMNPROPERTY"
                        Refresh("objects")
                        ' The third argument is ignored, so every property gives the column's
                        ' 1-based position, while SQL Server answers each property by its name,
                        ' such as IsIdentity or AllowsNull.
                        sb.Append(" (SELECT c.cid + 1 FROM sys_objects o, pragma_table_info(o.name) c WHERE o.object_id = (" & Translate(args(0)) & ") AND c.name = " & Translate(args(1)) & " COLLATE NOCASE)")
                End Select
                i = close + 1 : Continue While
            End If
            Select Case k.Kind
                Case "i"c : sb.Append(" " & TableDef.Q(k.Text))
                Case "s"c : sb.Append(" " & TableDef.Lit(k.Text))
                Case Else : sb.Append(" " & k.Text)
            End Select
            i += 1
        End While
        Return sb.ToString()
    End Function

    ''' <summary>UPDATE a SET ... FROM T1 a INNER JOIN T2 b ON cond [WHERE w] as SQLite's UPDATE ... FROM.</summary>
    Private Function UpdateFrom(t As List(Of Tok), fromAt As Integer) As String
        Dim target = t(1).Text, refs As New List(Of String()), i = fromAt + 1, onAt = -1, whereAt = t.Count
        While i < t.Count
            If t(i).Is("ON") Then onAt = i : Exit While
            If t(i).Is("INNER") OrElse t(i).Is("JOIN") OrElse t(i).Sym(",") Then i += 1 : Continue While
            Dim table = NameAt(t, i), aliasName = table
            If i < t.Count AndAlso t(i).Is("AS") Then i += 1
            If i < t.Count AndAlso (t(i).Kind = "w"c OrElse t(i).Kind = "i"c) AndAlso Not t(i).Is("INNER") AndAlso Not t(i).Is("JOIN") AndAlso Not t(i).Is("ON") Then aliasName = t(i).Text : i += 1
            refs.Add({table, aliasName})
        End While
        If TopLevel(t, "WHERE") > onAt Then whereAt = TopLevel(t, "WHERE")
        Dim own = refs.FirstOrDefault(Function(r) r(1).Equals(target, StringComparison.OrdinalIgnoreCase))
        If own Is Nothing OrElse refs.Count <> 2 OrElse onAt < 0 Then Throw New SqlFault(102, "Incorrect syntax near 'FROM'.")
        Dim other = refs.First(Function(r) r IsNot own)
        Dim sql = "UPDATE " & TableDef.Q(own(0)) & " AS " & TableDef.Q(own(1)) & Translate(t, 2, fromAt) &
                  " FROM " & TableDef.Q(other(0)) & " AS " & TableDef.Q(other(1)) & " WHERE (" & Translate(t, onAt + 1, whereAt) & ")"
        If whereAt < t.Count Then sql &= " AND (" & Translate(t, whereAt + 1) & ")"
        Return sql
    End Function

    ''' <summary>Fills the temporary tables that stand for the catalog views.</summary>
    Private Sub Refresh(view As String)
        Select Case view.ToLowerInvariant()
            Case "objects"
                Exec("CREATE TEMP TABLE IF NOT EXISTS sys_objects (name nvarchar(128) COLLATE NOCASE, object_id int, type char(2) COLLATE NOCASE, parent_object_id int);" &
                     "CREATE TEMP TABLE IF NOT EXISTS sysobjects (name nvarchar(128) COLLATE NOCASE, id int, xtype char(2) COLLATE NOCASE, type char(2) COLLATE NOCASE, parent_obj int);" &
                     "DELETE FROM temp.sys_objects; DELETE FROM temp.sysobjects;" &
                     "INSERT INTO temp.sys_objects SELECT name, rowid * 1000, 'U', 0 FROM main.sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%'")
                Dim pks As New List(Of String)
                Using cmd As New SqliteCommand("SELECT rowid, sql FROM main.sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%'", _db), r = cmd.ExecuteReader()
                    While r.Read()
                        Dim m = Regex.Match(r.GetString(1), "CONSTRAINT ""((?:[^""]|"""")*)"" PRIMARY KEY")
                        If m.Success Then pks.Add($"INSERT INTO temp.sys_objects VALUES ({TableDef.Lit(m.Groups(1).Value.Replace("""""", """"))}, {r.GetInt64(0) * 1000 + 1}, 'PK', {r.GetInt64(0) * 1000})")
                    End While
                End Using
                If pks.Count > 0 Then Exec(String.Join(";", pks))
                Exec("INSERT INTO temp.sysobjects SELECT name, object_id, type, CASE type WHEN 'PK' THEN 'K' ELSE type END, parent_object_id FROM temp.sys_objects")
            Case "databases"
                Exec("CREATE TEMP TABLE IF NOT EXISTS sys_databases (name nvarchar(128) COLLATE NOCASE, database_id int, create_date datetime, compatibility_level tinyint, collation_name nvarchar(128), state_desc nvarchar(60));" &
                     "DELETE FROM temp.sys_databases")
                Dim names = Catalog.Names()
                ' database_id here is the position in Catalog.Names(), so a new database can shift
                ' the ids of others, while SQL Server keeps each id fixed. Compatibility level,
                ' collation and state are the same for every database.
                Exec(String.Join(";", names.Select(Function(n, k) $"INSERT INTO temp.sys_databases VALUES ({TableDef.Lit(n)}, {k + 1}, {TableDef.Lit(Catalog.Created(n).ToString("yyyy-MM-dd HH:mm:ss.fff"))}, 150, 'SQL_Latin1_General_CP1_CI_AS', 'ONLINE')")))
        End Select
    End Sub
#End Region

#Region "Execution"
    Private Sub Run(s As Stmt, results As List(Of SqlResult))
        If s.Block IsNot Nothing Then
            For Each b In s.Block : Run(b, results) : Next
        ElseIf s.Cond IsNot Nothing Then
            Dim yes As Boolean
            Using cmd = Command("SELECT CASE WHEN " & Translate(s.Cond) & " THEN 1 ELSE 0 END")
                yes = CLng(cmd.ExecuteScalar()) = 1
            End Using
            If yes Then
                Run(s.ThenS, results)
            ElseIf s.ElseS IsNot Nothing Then
                Run(s.ElseS, results)
            End If
        Else
            results.Add(Simple(s.Toks))
        End If
    End Sub

    Private Function Simple(t As List(Of Tok)) As SqlResult
        Dim second = If(t.Count > 1, t(1).Text.ToUpperInvariant(), "")
        Select Case t(0).Text.ToUpperInvariant()
            Case "SELECT" : Return Query(t)
            Case "INSERT", "UPDATE", "DELETE" : Return Dml(t)
            ' CREATE and DROP handle only DATABASE and TABLE here. CREATE INDEX, VIEW or PROCEDURE
            ' falls through to error 156, while SQL Server runs them.
            Case "CREATE"
                If second = "DATABASE" Then Catalog.Create(NameAt(t, 2)) : Return New SqlResult()
                If second = "TABLE" Then CreateTable(t) : Return New SqlResult()
            Case "DROP"
                If second = "DATABASE" Then Catalog.Drop(NameAt(t, 2), Me) : Return New SqlResult()
                If second = "TABLE" Then
                    If _fmtOnly Then Return New SqlResult()
                    Exec("DROP TABLE " & TableDef.Q(NameAt(t, 2))) : Return New SqlResult()
                End If
            Case "ALTER"
                If second = "TABLE" Then AlterTable(t) : Return New SqlResult()
                If second = "DATABASE" Then
                    Dim i = 2, name = NameAt(t, i)
                    If Catalog.Find(name) Is Nothing Then Throw New SqlFault(5011, $"User does not have permission to alter database '{name}', the database does not exist, or the database is not in a state that allows access checks.", 14)
                    ' SINGLE_USER WITH ROLLBACK IMMEDIATE ends the other connections to that database.
                    If t.Any(Function(x) x.Is("SINGLE_USER")) AndAlso t.Any(Function(x) x.Is("ROLLBACK")) Then Catalog.KillOthers(name, Me)
                    ' Every other ALTER DATABASE option is accepted and does nothing here.
                    ' SINGLE_USER does not keep later connections out, unlike SQL Server.
                    Return New SqlResult()
                End If
            Case "SET"
                ' Only FMTONLY, NO_BROWSETABLE and NOCOUNT change anything here. Any other SET,
                ' whether an option or a variable assignment, is accepted and ignored, while SQL
                ' Server applies it.
                Dim opt = second, onOff = t.Last().Is("ON")
                If opt = "FMTONLY" Then _fmtOnly = onOff
                If opt = "NO_BROWSETABLE" Then _browse = onOff
                If opt = "NOCOUNT" Then _noCount = onOff
                Return Nothing
            Case "USE"
                Dim name = Catalog.Find(t(1).Text)
                If name Is Nothing Then Throw New SqlFault(911, $"Database '{t(1).Text}' does not exist. Make sure that the name is entered correctly.")
                Dim old = Database
                Open(name)
                Return New SqlResult With {.NewDatabase = name, .OldDatabase = old}
            Case "EXEC", "EXECUTE" : Return Proc(t(1).Text)
            ' DECLARE, PRINT and TRUNCATE end the previous statement in Span, but no case here
            ' runs them, so they fail with error 156, while SQL Server runs them.
            Case Else
                If t.Count = 1 AndAlso t(0).Kind = "w"c AndAlso Not Keywords.Contains(t(0).Text) Then Return Proc(t(0).Text)
        End Select
        Throw New SqlFault(156, $"Incorrect syntax near the keyword '{t(0).Text}'.")
    End Function

    Private Function Proc(name As String) As SqlResult
        ' sp_helpdb is the only procedure here, and it ignores a database-name argument and lists
        ' every database. Any other procedure, system ones included, gives error 2812.
        If Not name.Equals("sp_helpdb", StringComparison.OrdinalIgnoreCase) Then Throw New SqlFault(2812, $"Could not find stored procedure '{name}'.")
        Dim r As New SqlResult With {.Columns = New List(Of SqlColumn), .CurCmd = &HC1}
        For Each c In {"name:128", "db_size:13", "owner:128", "dbid:smallint", "created:11", "status:600", "compatibility_level:tinyint"}
            Dim p = c.Split(":"c), n As Integer
            r.Columns.Add(If(Integer.TryParse(p(1), n), New SqlColumn With {.Name = p(0), .Size = n}, New SqlColumn With {.Name = p(0), .SqlType = p(1)}))
        Next
        Dim names = Catalog.Names()
        For k = 0 To names.Count - 1
            Dim size = New FileInfo(Catalog.PathOf(names(k))).Length / 1048576.0
            ' Every row here names sa as owner, 150 as level and only Status=ONLINE, whereas SQL
            ' Server reports each database's own owner, level and status.
            r.Rows.Add({names(k), size.ToString("0.00", Globalization.CultureInfo.InvariantCulture).PadLeft(10) & " MB", "sa", k + 1,
                        Catalog.Created(names(k)).ToString("MMM dd yyyy", Globalization.CultureInfo.InvariantCulture), "Status=ONLINE", 150})
        Next
        r.Count = r.Rows.Count
        Return r
    End Function

    Private Function Query(t As List(Of Tok)) As SqlResult
        Dim r As New SqlResult With {.Columns = New List(Of SqlColumn), .CurCmd = &HC1, .Browse = _browse}
        Using cmd = Command(Translate(t)), rd = cmd.ExecuteReader()
            Dim schema = rd.GetSchemaTable()
            For c = 0 To rd.FieldCount - 1
                Dim info = schema.Rows(c), decl = rd.GetDataTypeName(c)
                Dim col As New SqlColumn With {.Name = rd.GetName(c)}
                If String.IsNullOrEmpty(decl) OrElse IsDBNull(info("BaseTableName")) OrElse CStr(info("BaseTableName")) = "" Then
                    col.Expression = True
                Else
                    col.BaseTable = CStr(info("BaseTableName")) : col.BaseColumn = CStr(info("BaseColumnName"))
                    col.IsKey = CBool(info("IsKey")) : col.Nullable = CBool(info("AllowDBNull"))
                    SetType(col, decl.ToLowerInvariant())
                    col.Identity = decl = "INTEGER" AndAlso col.IsKey
                    If col.Identity Then col.Nullable = False
                End If
                r.Columns.Add(col)
            Next
            While rd.Read()
                Dim v(rd.FieldCount - 1) As Object
                For c = 0 To rd.FieldCount - 1 : v(c) = rd.GetValue(c) : Next
                r.Rows.Add(v)
            End While
        End Using
        ' Expressions take the type of their first value: integers are int (bigint when large).
        For c = 0 To r.Columns.Count - 1
            Dim col = r.Columns(c), index = c
            Dim values = r.Rows.Select(Function(row) row(index)).Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).ToList()
            If values.Count < r.Rows.Count Then col.Nullable = True
            If Not col.Expression Then Continue For
            ' The reported type here depends on the rows returned, so the same query can give int,
            ' bigint or nvarchar. An empty result keeps nvarchar(4000). SQL Server derives the
            ' type from the expression instead.
            Dim first = values.FirstOrDefault()
            If TypeOf first Is Long OrElse TypeOf first Is Integer Then
                col.SqlType = If(values.All(Function(v) CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue), "int", "bigint")
            ElseIf TypeOf first Is Double Then
                col.SqlType = "float"
            ElseIf TypeOf first Is Byte() Then
                col.SqlType = "varbinary" : col.Size = -1
            ElseIf values.Any(Function(v) v.ToString().Length > 4000) Then
                col.Size = -1
            End If
        Next
        r.Count = r.Rows.Count
        ' Under FMTONLY ON the query here still runs in full and only its rows are dropped
        ' afterwards, while SQL Server returns the metadata without running it.
        If _fmtOnly Then r.Rows.Clear() : r.Count = -1
        Return r
    End Function

    Private Shared Sub SetType(col As SqlColumn, decl As String)
        Dim m = Regex.Match(decl, "^(\w+)\s*(?:\(\s*(-?\w+))?")
        col.SqlType = If(m.Success, m.Groups(1).Value, decl)
        If col.SqlType = "integer" Then col.SqlType = "int"
        If m.Success AndAlso m.Groups(2).Success Then col.Size = CInt(Val(m.Groups(2).Value))
    End Sub

    Private Function Dml(t As List(Of Tok)) As SqlResult
        Dim kind = t(0).Text.ToUpperInvariant(), sql As String
        Dim fromAt = If(kind = "UPDATE", TopLevel(t, "FROM"), -1)
        If fromAt > 0 Then
            sql = UpdateFrom(t, fromAt)
        ElseIf kind = "INSERT" AndAlso Not t(1).Is("INTO") Then
            sql = "INSERT INTO" & Translate(t, 1)
        Else
            sql = Translate(t)
        End If
        If _fmtOnly Then Return New SqlResult()
        Using cmd = Command(sql)
            Dim n = cmd.ExecuteNonQuery()
            Return New SqlResult With {.Count = If(_noCount, -1, n), .CurCmd = If(kind = "INSERT", &HC3, If(kind = "UPDATE", &HC5, &HC4))}
        End Using
    End Function

    ''' <summary>A column definition: name type [IDENTITY] [NOT NULL] [CONSTRAINT x] [DEFAULT (..)] [PRIMARY KEY].</summary>
    Private Function ParseColumn(t As List(Of Tok), table As TableDef) As TableDef.ColDef
        ' Any word other than IDENTITY, NOT NULL, CONSTRAINT, DEFAULT or PRIMARY is passed over,
        ' so UNIQUE, CHECK and REFERENCES are lost. An IDENTITY seed and step are also ignored, so
        ' AUTOINCREMENT counts from 1 by 1. A constraint name is kept only for PRIMARY KEY, so a
        ' named default loses its name, unlike SQL Server.
        Dim c As New TableDef.ColDef With {.Name = t(0).Text}, i = 2, constraint As String = Nothing
        c.Type = t(1).Text.ToLowerInvariant()
        If i < t.Count AndAlso t(i).Sym("(") Then
            Dim close = Closing(t, i)
            c.Type &= "(" & String.Join(",", t.GetRange(i + 1, close - i - 1).Where(Function(x) Not x.Sym(",")).Select(Function(x) If(x.Is("max"), "-1", x.Text))) & ")"
            i = close + 1
        End If
        While i < t.Count
            If t(i).Is("IDENTITY") Then
                c.Identity = True : c.NotNull = True
                If i + 1 < t.Count AndAlso t(i + 1).Sym("(") Then i = Closing(t, i + 1)
            ElseIf t(i).Is("NOT") AndAlso i + 1 < t.Count AndAlso t(i + 1).Is("NULL") Then
                c.NotNull = True : i += 1
            ElseIf t(i).Is("CONSTRAINT") Then
                i += 1 : constraint = t(i).Text
            ElseIf t(i).Is("DEFAULT") Then
                Dim e = i + 1
                If t(e).Sym("(") Then
                    e = Closing(t, e)
                ElseIf e + 1 < t.Count AndAlso t(e + 1).Sym("(") Then
                    e = Closing(t, e + 1)
                End If
                c.DefaultSql = Translate(t, i + 1, e + 1).Trim()
                i = e
            ElseIf t(i).Is("PRIMARY") Then
                table.PkName = If(constraint, "PK_" & table.Name) : table.PkCols.Clear() : table.PkCols.Add(c.Name)
            End If
            i += 1
        End While
        Return c
    End Function

    ''' <summary>CONSTRAINT name PRIMARY KEY [CLUSTERED] (col [ASC], ...) [WITH (...)] [ON ...]</summary>
    Private Shared Sub ParsePrimaryKey(t As List(Of Tok), table As TableDef)
        Dim open = t.FindIndex(Function(x) x.Sym("("))
        ' An unnamed primary key is called PK_ plus the table name here, while SQL Server
        ' generates a name of the form PK__table__ followed by hex digits.
        table.PkName = If(t(0).Is("CONSTRAINT"), t(1).Text, "PK_" & table.Name)
        table.PkCols.Clear()
        table.PkCols.AddRange(Items(t, open).Select(Function(x) x(0).Text))
    End Sub

    Private Sub CreateTable(t As List(Of Tok))
        Dim i = 2, table As New TableDef With {.Name = NameAt(t, i)}
        If Scalar(_db, "SELECT 1 FROM main.sqlite_master WHERE type = 'table' AND name = " & TableDef.Lit(table.Name) & " COLLATE NOCASE") IsNot Nothing Then
            Throw New SqlFault(2714, $"There is already an object named '{table.Name}' in the database.")
        End If
        For Each item In Items(t, i)
            ' A CONSTRAINT item that is not a primary key is dropped here, while SQL Server
            ' enforces it.
            If item(0).Is("CONSTRAINT") OrElse item(0).Is("PRIMARY") Then
                If item.Any(Function(x) x.Is("PRIMARY")) Then ParsePrimaryKey(item, table)
            Else
                table.Cols.Add(ParseColumn(item, table))
            End If
        Next
        If Not _fmtOnly Then Exec(table.Ddl(table.Name))
    End Sub

    ''' <summary>ADD DEFAULT/CONSTRAINT/columns, DROP CONSTRAINT, ALTER COLUMN; SQLite rebuilds the table.</summary>
    Private Sub AlterTable(t As List(Of Tok))
        Dim i = 2, name = NameAt(t, i)
        Dim table = TableDef.Load(_db, name), old = TableDef.Load(_db, name)
        Dim rest = t.GetRange(i + 1, t.Count - i - 1)
        If t(i).Is("ADD") Then
            Dim constraint As String = Nothing
            If rest(0).Is("CONSTRAINT") Then constraint = rest(1).Text
            Dim defAt = rest.FindIndex(Function(x) x.Is("DEFAULT")), forAt = rest.FindIndex(Function(x) x.Is("FOR"))
            If defAt >= 0 AndAlso forAt > defAt Then
                Dim col = table.Col(rest(forAt + 1).Text)
                If col Is Nothing Then Throw New SqlFault(1752, $"Column '{rest(forAt + 1).Text}' in table '{name}' is invalid for creating a default constraint.")
                col.DefaultSql = Translate(rest, defAt + 1, forAt).Trim()
            ElseIf rest.Any(Function(x) x.Is("PRIMARY")) Then
                If table.PkName IsNot Nothing Then Throw New SqlFault(1779, $"Table '{name}' already has a primary key defined on it.")
                ParsePrimaryKey(rest, table)
            Else
                Dim item As New List(Of Tok), depth = 0
                For Each x In rest.Concat({New Tok With {.Kind = "y"c, .Text = ","}})
                    If x.Sym("(") Then depth += 1
                    If x.Sym(")") Then depth -= 1
                    If x.Sym(",") AndAlso depth = 0 Then table.Cols.Add(ParseColumn(item, table)) : item = New List(Of Tok) Else item.Add(x)
                Next
            End If
        ElseIf t(i).Is("DROP") AndAlso rest(0).Is("CONSTRAINT") Then
            ' Only the primary key can be dropped by name here. A default's name was never kept,
            ' so dropping it gives error 3728, while SQL Server drops any named constraint.
            If Not String.Equals(table.PkName, rest(1).Text, StringComparison.OrdinalIgnoreCase) Then
                Throw New SqlFault(3728, $"'{rest(1).Text}' is not a constraint.")
            End If
            table.PkName = Nothing : table.PkCols.Clear()
        ElseIf t(i).Is("ALTER") AndAlso rest(0).Is("COLUMN") Then
            Dim changed = ParseColumn(rest.Skip(1).ToList(), New TableDef())
            Dim col = table.Col(changed.Name)
            If col Is Nothing Then Throw New SqlFault(4924, $"ALTER TABLE ALTER COLUMN failed because column '{changed.Name}' does not exist in table '{name}'.")
            col.Type = changed.Type : col.NotNull = changed.NotNull
        Else
            ' DROP COLUMN ends here with error 102, while SQL Server runs it.
            Throw New SqlFault(102, $"Incorrect syntax near '{t(i).Text}'.")
        End If
        If _fmtOnly Then Return
        Dim cols = String.Join(", ", old.Cols.Where(Function(c) table.Col(c.Name) IsNot Nothing).Select(Function(c) TableDef.Q(c.Name)))
        Dim tmp = "standin_rebuild_" & table.Name
        Exec("BEGIN")
        Try
            Exec(table.Ddl(tmp) & "; INSERT INTO " & TableDef.Q(tmp) & " (" & cols & ") SELECT " & cols & " FROM " & TableDef.Q(table.Name) &
                 "; DROP TABLE " & TableDef.Q(table.Name) & "; ALTER TABLE " & TableDef.Q(tmp) & " RENAME TO " & TableDef.Q(table.Name))
            Exec("COMMIT")
        Catch
            Exec("ROLLBACK")
            Throw
        End Try
    End Sub

    Private Function Command(sql As String) As SqliteCommand
        Dim cmd As New SqliteCommand(sql, _db) With {.CommandTimeout = 30}
        If _params IsNot Nothing Then
            For Each p In _params
                If Not Regex.IsMatch(sql, Regex.Escape(p.Key) & "\b", RegexOptions.IgnoreCase) Then Continue For
                Dim v = p.Value
                If TypeOf v Is DateTime Then v = CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff")
                If TypeOf v Is Guid Then v = v.ToString().ToUpperInvariant()
                If TypeOf v Is Boolean Then v = If(CBool(v), 1L, 0L)
                ' Decimal becomes Double here, so values beyond about 15 significant digits lose
                ' precision, while SQL Server's decimal keeps up to 38 digits.
                If TypeOf v Is Decimal Then v = CDbl(v)
                cmd.Parameters.AddWithValue(p.Key, v)
            Next
        End If
        Return cmd
    End Function

    Private Sub Exec(sql As String)
        Using cmd As New SqliteCommand(sql, _db)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Friend Shared Function Scalar(db As SqliteConnection, sql As String) As Object
        Using cmd As New SqliteCommand(sql, db)
            Dim v = cmd.ExecuteScalar()
            Return If(IsDBNull(v), Nothing, v)
        End Using
    End Function

    ''' <summary>SQLite's message as SQL Server's error.</summary>
    Private Shared Function Fault(ex As SqliteException) As SqlFault
        Dim msg = ex.Message, m As Match
        m = Regex.Match(msg, "no such table: (?:\w+\.)?(\S+)")
        If m.Success Then Return New SqlFault(208, $"Invalid object name '{m.Groups(1).Value}'.")
        m = Regex.Match(msg, "no such column: (\S+)")
        If m.Success Then Return New SqlFault(207, $"Invalid column name '{m.Groups(1).Value}'.")
        m = Regex.Match(msg, "NOT NULL constraint failed: (\w+)\.(\w+)")
        If m.Success Then Return New SqlFault(515, $"Cannot insert the value NULL into column '{m.Groups(2).Value}', table '{m.Groups(1).Value}'; column does not allow nulls. INSERT fails.")
        If msg.Contains("CHECK constraint failed") Then Return New SqlFault(8152, "String or binary data would be truncated.")
        m = Regex.Match(msg, "UNIQUE constraint failed: (\w+)")
        ' Every UNIQUE failure is reported here as a primary-key violation on dbo., without the
        ' constraint's name, which SQL Server's message includes.
        If m.Success Then Return New SqlFault(2627, $"Violation of PRIMARY KEY constraint. Cannot insert duplicate key in object 'dbo.{m.Groups(1).Value}'.", 14)
        ' Any other SQLite error becomes 102 or 50000 with SQLite's own wording, where SQL Server
        ' would give its own number and message.
        Return New SqlFault(If(msg.Contains("syntax error"), 102, 50000), msg.Replace(vbCr, " ").Replace(vbLf, " "))
    End Function
#End Region
End Class
