' Stand-in, not SQL Server: the server's databases. Each database is a SQLite file <name>.sqlite in
' the data folder given at the start; master, tempdb, model and msdb are made there at the start.
' master's catalog (sys.databases, sp_helpdb) is read from the files. The open sessions are kept
' here, so that ALTER DATABASE ... SET SINGLE_USER WITH ROLLBACK IMMEDIATE can end the others and
' DROP DATABASE refuses a database that is still in use.
Friend Module Catalog
    Public Folder As String
    Private _user, _password As String
    Private ReadOnly SystemDatabases As String() = {"master", "tempdb", "model", "msdb"}
    Private ReadOnly Sessions As New List(Of SqlSession)

    Public Sub Init(dataFolder As String, user As String, password As String)
        Folder = Path.GetFullPath(dataFolder)
        Directory.CreateDirectory(Folder)
        _user = user : _password = password
        SqliteFunction.RegisterFunction(GetType(NewIdFunction))
        SqliteFunction.RegisterFunction(GetType(CaseInsensitiveCollation))
        For Each name In SystemDatabases
            If Not File.Exists(PathOf(name)) Then Open(name).Dispose()
        Next
    End Sub

    ''' <summary>Only the login given at the start; its name is compared without case, as SQL Server does.</summary>
    Public Function CheckLogin(user As String, password As String) As Boolean
        Return String.Equals(user, _user, StringComparison.OrdinalIgnoreCase) AndAlso password = _password
    End Function

    Public Function PathOf(name As String) As String
        Return Path.Combine(Folder, name & ".sqlite")
    End Function

    ''' <summary>The system databases first, then the others by name.</summary>
    Public Function Names() As List(Of String)
        Dim others = Directory.GetFiles(Folder, "*.sqlite").Select(Function(f) Path.GetFileNameWithoutExtension(f)).
            Where(Function(n) Not SystemDatabases.Contains(n, StringComparer.OrdinalIgnoreCase)).OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase)
        Return SystemDatabases.Concat(others).ToList()
    End Function

    Public Function Created(name As String) As DateTime
        Return File.GetCreationTime(PathOf(name))
    End Function

    ''' <summary>The database's name as stored, or Nothing; names compare without case.</summary>
    Public Function Find(name As String) As String
        Return Names().FirstOrDefault(Function(n) n.Equals(name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function Open(name As String) As SqliteConnection
        Dim c As New SqliteConnection("Data Source=" & PathOf(name) & ";Synchronous=Off")
        c.Open()
        Return c
    End Function

    Public Sub Create(name As String)
        SyncLock Sessions
            If Find(name) IsNot Nothing Then Throw New SqlFault(1801, $"Database '{name}' already exists. Choose a different database name.")
            Open(name).Dispose()
        End SyncLock
    End Sub

    Public Sub Drop(name As String, self As SqlSession)
        SyncLock Sessions
            Dim found = Find(name)
            If found Is Nothing Then Throw New SqlFault(3701, $"Cannot drop the database '{name}', because it does not exist or you do not have permission.", 11)
            If SystemDatabases.Contains(found) Then Throw New SqlFault(3708, $"Cannot drop the database '{found}' because it is a system database.")
            If Sessions.Any(Function(s) s.Database = found) Then Throw New SqlFault(3702, $"Cannot drop database ""{found}"" because it is currently in use.")
            File.Delete(PathOf(found))
        End SyncLock
    End Sub

    ''' <summary>Ends the other connections that use the database (their sockets are closed).</summary>
    Public Sub KillOthers(name As String, self As SqlSession)
        SyncLock Sessions
            For Each s In Sessions.Where(Function(x) x IsNot self AndAlso x.Database.Equals(name, StringComparison.OrdinalIgnoreCase)).ToList()
                Sessions.Remove(s)
                s.Kill()
            Next
        End SyncLock
    End Sub

    Public Sub Register(s As SqlSession)
        SyncLock Sessions : Sessions.Add(s) : End SyncLock
    End Sub

    Public Sub Unregister(s As SqlSession)
        SyncLock Sessions : Sessions.Remove(s) : End SyncLock
    End Sub
End Module
