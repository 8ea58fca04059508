Imports System.Data.SqlClient
Imports SOLROTIA.FrameWork.Common.SOLROTIATools
Imports Tool = SOLROTIA.FrameWork.Common.SOLROTIATools.Database.SolrotiaTool

''' <summary>
''' SOLROTIATools.Database on the SQL Server stand-in, which .ci/run starts before the tests. Its
''' address and login come from SQLSERVER_STANDIN, SQLSERVER_STANDIN_USER and
''' SQLSERVER_STANDIN_PASSWORD.
''' </summary>
Public Class DatabaseTests
    ''' <summary>
    ''' Each connection setting falls back to a built-in default only when its variable is unset: If
    ''' returns the first operand unless it is Nothing, so a variable that is set but empty is used
    ''' as it is.
    ''' </summary>
    Private Shared ReadOnly Server As String = If(Environment.GetEnvironmentVariable("SQLSERVER_STANDIN"), "127.0.0.1,14330")
    Private Shared ReadOnly User As String = If(Environment.GetEnvironmentVariable("SQLSERVER_STANDIN_USER"), "sa")
    Private Shared ReadOnly Password As String = If(Environment.GetEnvironmentVariable("SQLSERVER_STANDIN_PASSWORD"), "Stand-in1")
    ''' <summary>
    ''' This is the ByRef error output of every Database call in this class. xUnit builds a new
    ''' instance for each test, so it starts as Nothing there, and the Null asserts check that a
    ''' successful call left it untouched.
    ''' </summary>
    Private _ex As Exception

    ''' <summary>
    ''' Makes a fresh database name for each test: "fw_" plus the first 8 of the 32 hex digits that
    ''' the N format gives, e.g. 11 characters in all. Parallel or earlier runs therefore never meet
    ''' the same name.
    ''' </summary>
    Private Shared Function NewName() As String
        Return "fw_" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Private Shared Function Scalar(database As String, sql As String, value As String) As Object
        Using c As New SqlConnection($"Data Source={Server};Initial Catalog={database};User ID={User};Password={Password}"), cmd As New SqlCommand(sql, c)
            cmd.Parameters.AddWithValue("@p0", value)
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Reads the Data column of the SOLROTIA_Settings row whose GUID holds the key. When no row
    ''' matches, ExecuteScalar gives Nothing and CStr passes it on, which the NotNull checks below
    ''' rely on.
    ''' </summary>
    Private Shared Function StoredVersion(database As String, key As String) As String
        Return CStr(Scalar(database, "SELECT Data FROM SOLROTIA_Settings WHERE GUID = @p0", key))
    End Function

    ''' <summary>
    ''' Only user tables (type 'U') of exactly that name are counted, and the count must be 1.
    ''' </summary>
    Private Shared Function HasTable(database As String, table As String) As Boolean
        Return CInt(Scalar(database, "SELECT COUNT(*) FROM sys.objects WHERE type = 'U' AND name = @p0", table)) = 1
    End Function

    ''' <summary>
    ''' Wraps Database.Create with the shared server, login and _ex, so each test passes only the
    ''' name and the tool flags.
    ''' </summary>
    Private Function Create(name As String, tools As Tool) As Database.Result
        Return Database.Create(Server, name, False, User, Password, tools, _ex)
    End Function

    Private Function Check(name As String, tools As Tool, message As Database.Message) As Database.Result
        Return Database.Check(Server, name, False, User, Password, tools, message, _ex)
    End Function

    ''' <summary>
    ''' SINGLE_USER WITH ROLLBACK IMMEDIATE ends every connection still in the database, pooled
    ''' master connections that Create moved there too, as SQL Server does; the pools are emptied.
    ''' </summary>
    Private Function Drop(name As String) As Boolean
        ' Drop's result is taken before the pools are cleared, so the helper returns what
        ' Database.Drop reported.
        Dim dropped = Database.Drop(Server, name, False, User, Password, _ex)
        ' After a drop, later tests must open fresh connections instead of reusing pooled ones
        ' that the server has already ended.
        SqlConnection.ClearAllPools()
        Return dropped
    End Function

    ''' <summary>
    ''' Passes the shared _ex along; on a refused server GetList gives Nothing, as the empty-server
    ''' test below shows.
    ''' </summary>
    Private Function List() As List(Of String)
        Return Database.GetList(Server, False, User, Password, _ex)
    End Function

    <Theory>
    <InlineData(Tool.JobBoxServer, "JOBLIST", "Table_Version_JobBoxServer", "1.0.0.0")>
    <InlineData(Tool.JobList, "JobList_Files", "Table_Version_JobList", "1.0.0.0")>
    <InlineData(Tool.ViewBox, "ViewBox_Connected", "Table_Version_ViewBox", "1.0.0.1")>
    <InlineData(Tool.TempDb, "ParentChild", "Table_Version_TempDB", "1.0.0.0")>
    <InlineData(Tool.BomViewer, "BomViewer_Settings", "Table_Version_BomViewer", "1.0.0.0")>
    <InlineData(Tool.Swood, "SWOOD_ID", "Table_Version_SWOOD", "1.0.0.0")>
    Public Sub CreateMakesTheToolsTablesAndStoresTheirVersion(flag As Tool, table As String, key As String, version As String)
        Dim name = NewName()
        Assert.Equal(Database.Result.Ok, Create(name, flag))
        ' An Ok result alone is not enough: _ex must stay Nothing, the table must exist and the
        ' version row must hold the expected text.
        Assert.Null(_ex)
        Assert.True(HasTable(name, table))
        Assert.Equal(version, StoredVersion(name, key))
        Assert.True(Drop(name))
    End Sub

    <Fact>
    Public Sub CheckCreatesAMissingDatabaseOnlyWhenToldTo()
        Dim name = NewName()
        ' With QuietDoNotCreate a missing database is reported and not made, so the name must also
        ' be absent from the server's list.
        Assert.Equal(Database.Result.DatabaseNotExists, Check(name, Tool.BomViewer, Database.Message.QuietDoNotCreate))
        Assert.DoesNotContain(name, List())
        Assert.Equal(Database.Result.Ok, Check(name, Tool.BomViewer, Database.Message.QuietCreate))
        Assert.True(HasTable(name, "BomViewer_Settings"))
        ' A second check on the database that QuietCreate just built finds everything in place and
        ' returns Ok.
        Assert.Equal(Database.Result.Ok, Check(name, Tool.BomViewer, Database.Message.QuietDoNotCreate))
        Assert.Equal("1.0.0.0", StoredVersion(name, "Table_Version_BomViewer"))
        Assert.True(Drop(name))
    End Sub

    <Fact>
    Public Sub CheckReportsTheTablesOfAnotherToolAsMissingUntilToldToCreate()
        Dim name = NewName()
        ' This database holds only BomViewer's tables, so the Swood check finds the database but
        ' not that tool's tables.
        Create(name, Tool.BomViewer)
        Assert.Equal(Database.Result.TablesNotExists, Check(name, Tool.Swood, Database.Message.QuietDoNotCreate))
        Assert.False(HasTable(name, "SWOOD_ID"))
        ' QuietCreate adds the missing tool's tables and its version row while the first tool's
        ' row stays as it was.
        Assert.Equal(Database.Result.Ok, Check(name, Tool.Swood, Database.Message.QuietCreate))
        Assert.Equal("1.0.0.0", StoredVersion(name, "Table_Version_SWOOD"))
        Assert.Equal("1.0.0.0", StoredVersion(name, "Table_Version_BomViewer"))
        Assert.True(Drop(name))
    End Sub

    <Fact>
    Public Sub CheckReportsAToolWithOnlySomeOfItsTablesAsMissing()
        Dim name = NewName()
        ' Tool.None makes a database without tool tables. One JobList table is then made by hand,
        ' so Check meets a tool that is only partly there.
        Create(name, Tool.None)
        Scalar(name, "CREATE TABLE JobList_Settings (ID int)", "")
        Assert.Equal(Database.Result.TablesNotExists, Check(name, Tool.JobList, Database.Message.QuietDoNotCreate))
        Assert.False(HasTable(name, "JobList_Jobs"))
        Assert.True(Drop(name))
    End Sub

    <Fact>
    Public Sub CreateReportsAnErrorWhileConnectingAsAFailure()
        ' Mono's client can't open a named pipe: connecting throws PlatformNotSupportedException.
        Assert.Equal(Database.Result.ConnectionFailed, Database.Create("np:\\.\pipe\sql\query", NewName(), False, User, Password, Tool.Swood, _ex))
        ' The connection error comes back through _ex instead of being thrown, and Create maps it
        ' to ConnectionFailed.
        Assert.IsType(Of PlatformNotSupportedException)(_ex)
    End Sub

    <Fact>
    Public Sub GetListNamesTheDatabasesButNotTheSystemOnes()
        Dim a = NewName(), b = NewName()
        Create(a, Tool.Swood) : Create(b, Tool.Swood)
        Dim names = List()
        Assert.Null(_ex)
        Assert.Contains(a, names) : Assert.Contains(b, names)
        ' The system databases must be absent in any letter case, hence the case-insensitive
        ' intersection.
        Assert.Empty(names.Intersect({"master", "tempdb", "model", "msdb"}, StringComparer.OrdinalIgnoreCase))
        Drop(a) : Drop(b)
    End Sub

    <Fact>
    Public Sub DropRemovesTheDatabaseAndAMissingOneCountsAsDropped()
        Dim name = NewName()
        Create(name, Tool.Swood)
        Assert.True(Drop(name))
        Assert.DoesNotContain(name, List())
        ' A second drop of a name that no longer exists must still report True and leave _ex
        ' Nothing.
        Assert.True(Drop(name))
        Assert.Null(_ex)
    End Sub

    <Fact>
    Public Sub IsVersionOkComparesMajorMinorAndBuildButNeverRevision()
        ' dbVersion is a ByRef output, and each IsVersionOk call below overwrites it.
        Dim name = NewName(), dbVersion As Version = Nothing
        Create(name, Tool.ViewBox)
        Assert.Equal(Database.VersionOkEnum.Ok, Database.IsVersionOk(Server, name, False, User, Password, Tool.ViewBox, _ex, dbVersion, 1, 0, 0))
        Assert.Equal(New Version(1, 0, 0, 1), dbVersion)
        ' Asking for minor 1 makes the stored 1.0 the lower version, while major 0 below makes it
        ' the higher.
        Assert.Equal(Database.VersionOkEnum.DbIsLower, Database.IsVersionOk(Server, name, False, User, Password, Tool.ViewBox, _ex, dbVersion, 1, 1))
        Assert.Equal(Database.VersionOkEnum.DbIsHigher, Database.IsVersionOk(Server, name, False, User, Password, Tool.ViewBox, _ex, dbVersion, 0))
        ' A tool without a row in SOLROTIA_Settings has 0.0.0.0.
        Assert.Equal(Database.VersionOkEnum.DbIsLower, Database.IsVersionOk(Server, name, False, User, Password, Tool.Swood, _ex, dbVersion, 1))
        ' Swood has no row here, so its version is all zeros and asking for major 1 gives
        ' DbIsLower.
        Assert.Equal(New Version(0, 0, 0, 0), dbVersion)
        Assert.True(Drop(name))
    End Sub

    <Fact>
    Public Sub IsVersionOkTakesExactlyOneTool()
        ' All, a two-flag combination and -1 (every bit set) each name more than one tool.
        For Each tools In {Tool.All, Tool.JobBoxServer Or Tool.ViewBox, CType(-1, Tool)}
            ' _ex is reset each round so the message checked is the one this call wrote.
            _ex = Nothing
            Assert.Equal(Database.VersionOkEnum.Error, Database.IsVersionOk(Server, "any", False, User, Password, tools, _ex))
            Assert.Equal("Only one tool may be specified.", _ex.Message)
        Next
    End Sub

    <Fact>
    Public Sub CreateMakesTheTablesOfTheSelectedToolsOnlyAndAllMakesEvery()
        Dim some = NewName(), every = NewName()
        Create(some, Tool.JobList Or Tool.Swood)
        Assert.True(HasTable(some, "JobList_Files")) : Assert.True(HasTable(some, "SWOOD_ID"))
        Assert.False(HasTable(some, "JOBLIST")) : Assert.False(HasTable(some, "ViewBox_Classes"))
        Create(every, Tool.All)
        ' These suffixes must match the settings keys exactly, e.g. TempDB and SWOOD rather than
        ' the flag names' spelling.
        For Each key In {"JobBoxServer", "JobList", "ViewBox", "TempDB", "BomViewer", "SWOOD"}
            Assert.NotNull(StoredVersion(every, "Table_Version_" & key))
        Next
        Drop(some) : Drop(every)
    End Sub

    <Fact>
    Public Sub AnEmptyServerOrDatabaseIsRefusedBeforeConnecting()
        ' Every entry point refuses an empty server or database before connecting, each in its own
        ' way: Check and Create give ConnectionFailed, Drop gives False, GetList gives Nothing and
        ' IsVersionOk gives Error. In every case _ex carries the message.
        Assert.Equal(Database.Result.ConnectionFailed, Database.Check("", "x", False, User, Password, Tool.Swood, Database.Message.QuietCreate, _ex))
        Assert.Equal("The server must not be empty.", _ex.Message)
        Assert.Equal(Database.Result.ConnectionFailed, Database.Create(Server, "", False, User, Password, Tool.Swood, _ex))
        Assert.Equal("The database must not be empty.", _ex.Message)
        Assert.False(Database.Drop(Server, "", False, User, Password, _ex))
        Assert.Equal("The database must not be empty.", _ex.Message)
        Assert.Null(Database.GetList("", False, User, Password, _ex))
        Assert.Equal("The server must not be empty.", _ex.Message)
        Assert.Equal(Database.VersionOkEnum.Error, Database.IsVersionOk(Server, "", False, User, Password, Tool.Swood, _ex))
        Assert.Equal("The database must not be empty.", _ex.Message)
    End Sub

    <Fact>
    Public Sub AWrongLoginEndsInConnectionFailed()
        ' A wrong password and an unknown user both come back as a SqlException in _ex with the
        ' same server error number instead of being thrown.
        Assert.Equal(Database.Result.ConnectionFailed, Database.Check(Server, NewName(), False, User, "wrong", Tool.Swood, Database.Message.QuietCreate, _ex))
        Assert.Equal(18456, DirectCast(_ex, SqlException).Number)
        Assert.Null(Database.GetList(Server, False, "nobody", Password, _ex))
        Assert.Equal(18456, DirectCast(_ex, SqlException).Number)
    End Sub

End Class
