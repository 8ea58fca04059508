' Wraps one SqlConnection to SQL Server for creating, dropping and listing databases and for
' running text SQL against the configured database. The Connection property is shared state.
' ConnectMaster and ConnectDatabase either rebuild and open it for the catalog they need or switch
' the catalog of an already open one. Read, Execute, Count and GetFieldLength then run on whatever
' catalog it points to, so callers connect first. CheckTables and CreateOrUpdateTables drive a
' list of ITablesCheck objects, pass this object to them, and keep each tool's schema version as
' text in a settings table keyed by the tool's settings name. Most methods report failure through
' a ByRef exception parameter rather than a return value alone.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports SOLROTIA.FrameWork.Common.SOLROTIATools.Tablescheck


Namespace SOLROTIATools

    Friend Class SqlUtil

        Private ReadOnly _sqlUser As String
        Private ReadOnly _sqlDatabase As String
        Private ReadOnly _sqlServer As String
        Private ReadOnly _sqlPwd As String
        Private ReadOnly _sqlIntegratedSecurity As Boolean
        ''' <summary>
        ''' Set in the constructor from the server name. It decides whether CreateDatabase places
        ''' the data and log files itself, so the False initializer never survives construction.
        ''' </summary>
        Private ReadOnly _localDb As Boolean = False
        ''' <summary>
        ''' Settings table holding one row per tool. The GUID column holds the tool's settings name
        ''' and the Data column holds its version as text.
        ''' </summary>
        Private Const CSolrotiaSettingsTable As String = "SOLROTIA_Settings"

        ''' <summary>
        ''' Initalisiert ein SQL-Hilfsobjekt
        ''' </summary>
        ''' <param name="server"></param>
        ''' <param name="database"></param>
        ''' <param name="user"></param>
        ''' <param name="password"></param>
        ''' <param name="integratedSecurity"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal server As String, ByVal database As String, ByVal user As String, ByVal password As String,
                       ByVal integratedSecurity As Boolean)
            _sqlUser = user
            _sqlDatabase = database
            _sqlServer = server
            _sqlPwd = password
            _sqlIntegratedSecurity = integratedSecurity

            ' The text comparison ignores case, so "(LocalDB)\MSSQLLocalDB" gives position 1,
            ' which is greater than 0, and the flag becomes True.
            _localDb = InStr(_sqlServer, "(localdb)", CompareMethod.Text) > 0

            ' The connection starts aimed at the configured database but is not opened here.
            ' ConnectMaster and ConnectDatabase open it, replace it or switch its catalog later.
            Connection = New SqlConnection(GetConnectionsstring(False))
        End Sub


        ''' <summary>
        ''' Looks the name up in sys.databases while on master and creates the database only when no
        ''' row comes back. An existing database is left as it is and still counts as success. On
        ''' True the connection has been moved on and is open on the configured database.
        ''' </summary>
        Public Function CreateDatabase(ByRef returnError As Exception) As Boolean
            returnError = Nothing
            Try
                Dim connectionmasterReturn As Exception = Nothing
                If ConnectMaster(connectionmasterReturn) <> ConnectResult.Ok Then
                    returnError = connectionmasterReturn
                    Return False
                End If

                Try
                    ' The name goes into a string literal here, so single quotes are doubled. In
                    ' the CREATE statements below it is an identifier, so closing brackets are
                    ' doubled instead.
                    Using sqlReadCommand As New SqlCommand(
                            String.Format("SELECT * FROM Sys.databases WHERE name='{0}'", _sqlDatabase.Replace("'", "''")), Connection)

                        ' ExecuteScalar yields the first column of the first row, or Nothing when
                        ' sys.databases has no row with that name.
                        If sqlReadCommand.ExecuteScalar Is Nothing Then
                            Dim sql As String
                            Dim datafile As String = ""
                            Dim logfile As String = ""
                            ' For a localdb server the files are named after the database inside
                            ' the folder from Standard.LocalDb.Path. Database Foo gives Foo.mdf
                            ' and Foo_log.ldf there, while other servers use their own default
                            ' file locations.
                            If _localDb Then
                                Dim dbFolder As String = Standard.LocalDb.Path
                                datafile = String.Format("{0}\{1}.mdf", dbFolder, _sqlDatabase)
                                logfile = String.Format("{0}\{1}_log.ldf", dbFolder, _sqlDatabase)

                                sql =
                                    String.Format(
                                        "CREATE DATABASE [{0}] ON PRIMARY (NAME = [{1}], FILENAME = '{2}', SIZE = 4MB, MAXSIZE = 10GB, FILEGROWTH = 10%) " &
                                        "LOG ON (NAME =[{3}_log], FILENAME = '{4}', SIZE = 1MB, MAXSIZE = 5GB, FILEGROWTH = 10%)",
                                        _sqlDatabase.Replace("]", "]]"), _sqlDatabase.Replace("]", "]]"), datafile.Replace("'", "''"),
                                        _sqlDatabase.Replace("]", "]]"), logfile.Replace("'", "''"))
                            Else
                                sql = String.Format("CREATE DATABASE [{0}]", _sqlDatabase.Replace("]", "]]"))
                            End If
                            ' The same command object, still bound to the master connection, now
                            ' runs the CREATE statement.
                            sqlReadCommand.CommandText = sql
                            sqlReadCommand.ExecuteNonQuery()

                            ' Both new files get a full control allow rule for authenticated
                            ' users. If that throws, the catch below returns False even though the
                            ' database already exists.
                            If _localDb Then
                                SetFileAccess(datafile)
                                SetFileAccess(logfile)
                            End If
                        End If
                    End Using
                Catch ex As Exception
                    returnError = ex
                    Return False
                End Try

                ' The connection is still open on master at this point, so ConnectDatabase
                ' switches it with ChangeDatabase instead of building a new one.
                Dim connectiondbReturn As Exception = Nothing
                If ConnectDatabase(connectiondbReturn) <> ConnectResult.Ok Then
                    returnError = connectiondbReturn
                    Return False
                End If
            Catch ex As Exception
                returnError = ex
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Drops the database only if sys.databases lists it, so a missing database also returns
        ''' True. The Finally block closes the connection on every path after the master connect, so
        ''' callers must reconnect before further queries.
        ''' </summary>
        Public Function DropDatabase(ByRef returnError As Exception) As Boolean
            returnError = Nothing
            Dim connectmasterReturn As Exception = Nothing
            If ConnectMaster(connectmasterReturn) <> ConnectResult.Ok Then
                returnError = connectmasterReturn
                Return False
            End If
            Try
                Using sqlReadCommand As New SqlCommand(
                    String.Format("SELECT * FROM Sys.databases WHERE name='{0}'", _sqlDatabase.Replace("'", "''")), Connection)

                    If sqlReadCommand.ExecuteScalar IsNot Nothing Then
                        ' Single user mode with immediate rollback disconnects other sessions so
                        ' they cannot hold the database open. An exception here is not reported
                        ' and the DROP is still attempted.
                        sqlReadCommand.CommandText =
                            String.Format("ALTER DATABASE [{0}] SET SINGLE_USER WITH ROLLBACK IMMEDIATE", _sqlDatabase.Replace("]", "]]"))

                        Try
                            sqlReadCommand.ExecuteNonQuery()
                        Catch ex As Exception

                        End Try


                        Dim sql As String = String.Format("DROP DATABASE [{0}]", _sqlDatabase.Replace("]", "]]"))
                        sqlReadCommand.CommandText = sql
                        sqlReadCommand.ExecuteNonQuery()
                    End If
                End Using
            Catch ex As Exception
                returnError = ex
                Return False
            Finally
                Try
                    Connection.Close()
                Catch

                End Try

            End Try
            Return True
        End Function

        ''' <summary>
        ''' Runs sp_helpdb on master and takes the first column of each row as the database name. It
        ''' returns Nothing on error and an empty list when only system databases exist, and the
        ''' connection is closed afterwards in both cases.
        ''' </summary>
        Public Function GetDatabaseList(ByRef returnError As Exception) As List(Of String)
            returnError = Nothing
            Dim returnvalue As New List(Of String)
            Dim connectmasterReturn As Exception = Nothing
            If ConnectMaster(connectmasterReturn) <> ConnectResult.Ok Then
                returnError = connectmasterReturn
                Return Nothing
            End If

            Try
                Using sqlReadCommand As New SqlCommand("sp_helpdb", Connection)
                    ' The lookup ignores case, so rows master, MyDb and TempDB leave just MyDb in
                    ' the result.
                    Dim systemDatabases = {"master", "model", "msdb", "tempdb"}.ToList()
                    Dim dr As SqlDataReader = sqlReadCommand.ExecuteReader
                    While dr.Read
                        Dim dbname As String = dr(0).ToString
                        If Not systemDatabases.Contains(dbname, StringComparer.OrdinalIgnoreCase) Then
                            returnvalue.Add(dbname)
                        End If
                    End While
                    dr.Close()
                End Using
            Catch ex As Exception
                returnError = ex
                Return Nothing
            Finally
                Try
                    Connection.Close()
                Catch

                End Try

            End Try
            Return returnvalue
        End Function


        ''' <summary>
        ''' Uses a separate connection to the configured database, not the shared Connection. It
        ''' makes up to countTry attempts and sleeps one second after each failure. With countTry 0
        ''' or below the loop never runs and the result is False. With 3 attempts against an
        ''' unreachable server, each can wait up to the 15 second timeout plus the one second pause.
        ''' </summary>
        Public Function TestConnect(ByVal countTry As Integer) As Boolean
            Dim connectionstring As String = GetConnectionsstring(False)

            For i As Integer = 1 To countTry
                Try
                    Using newconnect As New SqlConnection(connectionstring)
                        newconnect.Open()
                        If newconnect.State = ConnectionState.Open Then
                            newconnect.Close()
                            Return True
                        End If
                    End Using
                Catch ex As Exception
                    Threading.Thread.Sleep(1000)
                End Try
            Next
            Return False
        End Function


        ''' <summary>
        ''' Ok is 0, MainTablesNotExists is 1 and UnknownError is fixed at 99.
        ''' </summary>
        Public Enum CheckTableResult
            Ok
            MainTablesNotExists
            UnknownError = 99
        End Enum

        ''' <summary>
        ''' Prüfung aller Tabellen und deren Versionen.
        ''' </summary>
        ''' <param name="tools"></param>
        ''' <param name="returnError"></param>
        ''' <returns></returns>
        ''' <remarks>Prüfung der HauptTabellen aller Tools, wenn diese fehlen, gibt CheckTableResult.MainTablesNotExists zurück-> Hier abbrechen!</remarks>
        Public Function CheckTables(ByVal tools As List(Of ITablesCheck),
                                    ByRef returnError As Exception) As CheckTableResult


            ' Asks each tool first whether its main tables exist and stops at the first tool that
            ' says no. If the tool also set an error the result is UnknownError, otherwise it is
            ' MainTablesNotExists. Only when every tool passes does CreateOrUpdateTables run, so
            ' this method never builds main tables in a fresh database.
            Dim connectReturn As Exception = Nothing
            If ConnectDatabase(connectReturn) <> ConnectResult.Ok Then
                returnError = connectReturn
                Return CheckTableResult.UnknownError
            End If

            Try
                For Each tablesCheck As ITablesCheck In tools
                    If Not tablesCheck.MainTablesExists(Me, connectReturn) Then
                        'Exception oder nicht existent??? Beides erstmal abbrechen -> entweder neue Datenbank oder Rechtefehler!!!!!
                        If connectReturn IsNot Nothing Then
                            returnError = connectReturn
                            Return CheckTableResult.UnknownError
                        Else
                            Return CheckTableResult.MainTablesNotExists
                        End If
                    End If
                Next
            Catch ex As Exception
                returnError = ex
                Return CheckTableResult.UnknownError
            End Try

            'OK, erstmal versuchen die Tabellen anzulegen/updaten
            If Not CreateOrUpdateTables(tools, connectReturn) Then
                returnError = connectReturn
                Return CheckTableResult.UnknownError
            End If

            Return CheckTableResult.Ok
        End Function

        ''' <summary>
        ''' For each tool: read the stored version, creating SOLROTIA_Settings if needed, let
        ''' TableCheck upgrade from it, then store the result. The first read, check or store error
        ''' stops the loop, and tools already handled keep their new versions.
        ''' </summary>
        Public Function CreateOrUpdateTables(ByVal tools As List(Of ITablesCheck), ByRef returnError As Exception) As Boolean

            Dim connectReturn As Exception = Nothing
            If ConnectDatabase(connectReturn) <> ConnectResult.Ok Then
                returnError = connectReturn
                Return False
            End If

            Try
                'Tabellen anlegen und versionen checken
                For Each tablesCheck As ITablesCheck In tools
                    Dim actualVersion As Version = GetVersion(tablesCheck, True, connectReturn)
                    If connectReturn IsNot Nothing Then
                        returnError = connectReturn
                        Return False
                    End If

                    ' TableCheck receives the stored version and returns the version the tables
                    ' have been brought to.
                    Dim newVersion As Version = tablesCheck.TableCheck(Me, actualVersion, connectReturn)
                    If connectReturn IsNot Nothing Then
                        returnError = connectReturn
                        Return False
                    End If

                    If actualVersion.CompareTo(newVersion) < 0 Then
                        SetVersion(tablesCheck, newVersion, connectReturn)
                        If connectReturn IsNot Nothing Then
                            returnError = connectReturn
                            Return False
                        End If
                    End If
                Next
            Catch ex As Exception
                returnError = ex
                Return False
            End Try
            Return True
        End Function



        Public Function GetVersion(ByVal tool As ITablesCheck, ByVal autoCreate As Boolean,
                                   ByRef returnError As Exception) As Version
            Dim returnErrorSub As Exception = Nothing
            If Not TableExists(CSolrotiaSettingsTable, returnErrorSub) Then
                If autoCreate Then
                    'anlegen
                    Dim sql =
                            "CREATE TABLE [dbo].[SOLROTIA_Settings](   [GUID] [varchar](50) Not NULL,   [Data] [text] NULL,   CONSTRAINT [PK_SOLROTIA_Settings] PRIMARY KEY CLUSTERED ([GUID] ASC) With (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = On, ALLOW_PAGE_LOCKS = On) On [PRIMARY]) On [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                    ' The table has a varchar(50) primary key GUID and a nullable text Data
                    ' column, so each settings name can appear at most once.
                    Execute(sql, returnErrorSub)
                    If returnErrorSub IsNot Nothing Then
                        returnError = returnErrorSub
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            End If

            ' SolrotiaSettingsName is the key in the GUID column. An empty name is rejected, and the
            ' message shows the numeric Tool value.
            Dim guid As String = tool.SolrotiaSettingsName
            If String.IsNullOrEmpty(guid) Then
                returnError = New ApplicationException(
                    String.Format(My.Resources.Language.SolrotiaTools_Msg_WrongSolrotiaToolEnumeration, CInt(tool.Tool).ToString))
                Return Nothing
            End If

            ' Single quotes in the key are doubled for the literal. Because GUID is the primary
            ' key, at most one row can match.
            Dim sqlcmd As String = String.Format("Select * FROM {0} WHERE GUID='{1}'", CSolrotiaSettingsTable, guid.Replace("'", "''"))
            Using daten As DataTable = Read(sqlcmd, returnErrorSub)
                If returnErrorSub IsNot Nothing Then
                    returnError = returnErrorSub
                    Return Nothing
                End If
                If daten.Rows.Count > 0 Then
                    'Entweder stimmt vielleicht die Überprüfung nicht, oder es steht noch die "Version" vor der 2.3.2
                    'drin. In diesem Fall würde ich die 1 als 1.0.0.0 akzeptieren.
                    Try
                        Dim value As String = daten.Rows(0)("Data").ToString
                        ' Version needs at least two components, so a bare "1" would throw. It is
                        ' therefore read as 1.0.0.0.
                        If value = "1" Then
                            value = "1.0.0.0"
                        End If
                        ' For example "2.3.2" parses to major 2, minor 3 and build 2, with
                        ' revision -1.
                        Return New Version(value)
                    Catch ex As Exception
                        'Fehler bei Version einlesen
                        returnError =
                            New ApplicationException(String.Format("Fehlerhaftes Format der Version ({0})",
                                                                   daten.Rows(0)("Data").ToString))
                        Return Nothing
                    End Try
                End If
            End Using
            Return New Version(0, 0, 0, 0)
        End Function

        ''' <summary>
        ''' Validates the key and the version, counts rows with that key to choose between INSERT
        ''' and UPDATE, and writes version.ToString. Like GetVersion, it sets returnError only on
        ''' failure.
        ''' </summary>
        Private Sub SetVersion(ByVal tablesCheck As ITablesCheck, ByVal version As Version, ByRef returnError As Exception)

            Dim returnErrorSub As Exception = Nothing

            Dim guid As String = tablesCheck.SolrotiaSettingsName
            If String.IsNullOrEmpty(guid) Then
                returnError = New ApplicationException(
                    String.Format(My.Resources.Language.SolrotiaTools_Msg_WrongSolrotiaToolEnumeration,
                                  CInt(tablesCheck.Tool).ToString))
                Return
            End If

            If version Is Nothing Then
                returnError = New ApplicationException(My.Resources.Language.SolrotiaTools_Msg_VersionIsNull)
                Return
            End If

            Dim sqlcmd As String = String.Format("SELECT COUNT(*) FROM {0} WHERE GUID='{1}'", CSolrotiaSettingsTable, guid.Replace("'", "''"))
            Dim anzahl As Integer = Count(sqlcmd, returnErrorSub)
            If returnErrorSub IsNot Nothing Then
                returnError = returnErrorSub
                Return
            End If

            If anzahl = 0 Then
                sqlcmd = String.Format("INSERT INTO {0} (GUID, Data) VALUES ('{1}','{2}')", CSolrotiaSettingsTable, guid.Replace("'", "''"),
                                       version.ToString)
            Else
                sqlcmd = String.Format("UPDATE {0} SET Data='{1}' WHERE GUID='{2}'", CSolrotiaSettingsTable,
                                       version.ToString, guid.Replace("'", "''"))
            End If
            Execute(sqlcmd, returnErrorSub)
            If returnErrorSub IsNot Nothing Then
                returnError = returnErrorSub
            End If
        End Sub

        ''' <summary>
        ''' If the connection is closed and its catalog differs from the configured one, it is
        ''' replaced with a new connection built for that database and then opened. Catalog and
        ''' connection details come from the same constructor values. If it is open, only the
        ''' catalog is switched. A SqlException whose errors include number 4060 is reported as
        ''' DatabaseNotExists, and any other SqlException as ConnectionError.
        ''' </summary>
        Public Function ConnectDatabase(ByRef returnError As Exception) As ConnectResult
            returnError = Nothing
            Try
                If Connection.State = ConnectionState.Closed Then
                    If Not Connection.Database.Equals(_sqlDatabase) Then
                        ' ChangeDatabase needs an open connection, so a closed connection is
                        ' rebuilt from a new connection string instead.
                        Connection = New SqlConnection(GetConnectionsstring(False))
                    End If
                    Connection.Open()
                Else
                    If Not Connection.Database.Equals(_sqlDatabase) Then
                        Connection.ChangeDatabase(_sqlDatabase)
                    End If
                End If
            Catch ex As InvalidOperationException
                returnError = ex
                Return ConnectResult.UnknownError
            Catch ex As SqlException
                returnError = ex
                If ex.Errors.Cast(Of SqlError).Where(Function(e) e.Number = 4060).Count > 0 Then
                    Return ConnectResult.DatabaseNotExists
                Else
                    Return ConnectResult.ConnectionError
                End If
            Catch ex As Exception
                returnError = ex
                'Verbindung vielleicht nicht möglich
                Return ConnectResult.ConnectionError
            End Try
            Return ConnectResult.Ok
        End Function

        ''' <summary>
        ''' Verbinde zur Master Datenbank
        ''' </summary>
        ''' <param name="returnError">Fehler, wenn er aufgetreten ist.</param>
        ''' <returns>Ergebnis des Connecttversuchs</returns>
        ''' <remarks></remarks>
        Public Function ConnectMaster(ByRef returnError As Exception) As ConnectResult
            returnError = Nothing
            Try
                If Connection.State = ConnectionState.Closed Then
                    If Not Connection.Database.Equals("master") Then
                        Connection = New SqlConnection(GetConnectionsstring(True))
                    End If
                    Connection.Open()
                Else
                    If Not Connection.Database.Equals("master") Then
                        Connection.ChangeDatabase("master")
                    End If
                End If
            Catch ex As InvalidOperationException
                returnError = ex
                Return ConnectResult.UnknownError
            Catch ex As SqlException
                returnError = ex
                Return ConnectResult.ConnectionError
            End Try
            Return ConnectResult.Ok
        End Function

        ''' <summary>
        ''' Ok is 0, DatabaseNotExists is 1, ConnectionError is 2 and UnknownError is fixed at 99.
        ''' </summary>
        Public Enum ConnectResult
            Ok
            DatabaseNotExists
            ConnectionError
            UnknownError = 99
        End Enum

        ''' <summary>
        ''' User ID and password are set only when integrated security is off. The master flag picks
        ''' the initial catalog. MultipleActiveResultSets lets a data reader stay open while another
        ''' command runs on the same connection.
        ''' </summary>
        Private Function GetConnectionsstring(master As Boolean) As String
            Dim sqlConnectStrBuilder As New SqlConnectionStringBuilder
            sqlConnectStrBuilder.PersistSecurityInfo = True
            sqlConnectStrBuilder.IntegratedSecurity = _sqlIntegratedSecurity
            If Not _sqlIntegratedSecurity Then
                sqlConnectStrBuilder.UserID = _sqlUser
                sqlConnectStrBuilder.Password = _sqlPwd
            End If
            If master Then
                sqlConnectStrBuilder.InitialCatalog = "master"
            Else
                sqlConnectStrBuilder.InitialCatalog = _sqlDatabase
            End If

            sqlConnectStrBuilder.DataSource = _sqlServer
            sqlConnectStrBuilder.ConnectTimeout = 15

            sqlConnectStrBuilder.MultipleActiveResultSets = True

            Return sqlConnectStrBuilder.ConnectionString
        End Function

        ''' <summary>
        ''' Public and settable. The connect methods may replace the instance, so a reference taken
        ''' earlier can point at an older, closed connection.
        ''' </summary>
        Public Property Connection As SqlConnection

#Region "Funktionen"

        ''' <summary>
        ''' Prüft, ob eine Tabelle existiert (oder eine View)
        ''' </summary>
        ''' <param name="table">Tabellennanme</param>
        ''' <param name="returnError">Fehler, wenn er aufgetreten ist</param>
        ''' <returns>Wahr/Falsch</returns>
        ''' <remarks></remarks>
        Private Function TableExists(ByVal table As String, ByRef returnError As Exception) As Boolean
            ' Matches user tables (U) and views (V) by name in any schema. Unlike the other
            ' helpers, it overwrites returnError with Nothing on success. A failed query gives
            ' False with the error set.
            Dim cmd = String.Format("SELECT COUNT(*) FROM sys.objects WHERE type In('U','V') AND name='{0}'", table.Replace("'", "''"))
            Dim returnErrorSub As Exception = Nothing
            Dim daten As DataTable = Read(cmd, returnErrorSub)
            returnError = returnErrorSub
            If daten IsNot Nothing AndAlso daten.Rows.Count > 0 AndAlso CInt(daten.Rows(0)(0).ToString) > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Prüft, ob alle Tabellen exitieren (oder Views)
        ''' </summary>
        ''' <param name="tables">Die Liste der Tabellen als String, Reihenfolge spielt keine Rolle.</param>
        ''' <param name="returnError">Technischer Fehler, wenn er aufgetreten ist.</param>
        ''' <returns>Wahr/Falsch (oder Fehler)</returns>
        ''' <remarks></remarks>
        Public Function TablesExists(ByVal tables As List(Of String), ByRef returnError As Exception) As Boolean
            If tables Is Nothing Then
                returnError = New ApplicationException("Keine Tabellen angegeben")
                Return False
            End If
            Dim returnErrorSub As Exception = Nothing
            ' The names are joined exactly as given, so each one must already be a quoted SQL
            ' literal: 'TabA' and 'TabB' give IN('TabA','TabB'). The result is True only when every
            ' one of them exists. An empty list produces IN(), which fails, is logged and returns
            ' False with returnError set.
            Dim cmd = String.Format("SELECT COUNT(*) FROM sys.objects WHERE type In('U','V') AND name IN({0})", Join(tables.ToArray, ","))
            Dim anzahl As Integer = Count(cmd, returnErrorSub)
            If returnErrorSub IsNot Nothing Then
                InternalLog("SqlUtil.TablesExists", returnErrorSub, cmd)
                returnError = returnErrorSub
                Return False
            End If
            ' The number of matching objects is compared with the list length. Listing 'A' twice
            ' when only A exists gives 1 against 2, so the result is False, while one name
            ' existing in two schemas counts twice.
            Return anzahl >= tables.Count
        End Function

        ''' <summary>
        ''' Liest Daten aus der Datenbank in eine Tabelle
        ''' </summary>
        ''' <param name="command">Kommando (SQL) das ausgeführt werden soll</param>
        ''' <param name="returnError">Fehler, wenn er aufgetreten ist</param>
        ''' <returns>Tabelle mit Daten (oder Nothing)</returns>
        ''' <remarks></remarks>
        Public Function Read(ByVal command As String, ByRef returnError As Exception) As DataTable
            'Abfragen in eine Tabelle einlesen
            Dim tbl As DataTable = Nothing
            ' Fills a new DataTable through a SqlDataAdapter on the shared Connection with a 3600
            ' second timeout. If Connection is closed, Fill opens it and closes it again itself.
            ' On failure returnError is set and the result is Nothing, or the empty table created
            ' just before, when Fill itself throws.
            Try
                Using objCMD As New SqlCommand()
                    Using adp As New SqlDataAdapter()
                        objCMD.Connection = Connection
                        objCMD.CommandTimeout = 3600
                        objCMD.CommandType = CommandType.Text
                        objCMD.CommandText = command
                        adp.SelectCommand = objCMD
                        tbl = New DataTable()
                        adp.Fill(tbl)

                        ' The query text is stored in the table's ExtendedProperties under
                        ' "SELECT", so code holding the table can see which command produced it.
                        tbl.ExtendedProperties.Add("SELECT", command)
                    End Using
                End Using
            Catch ex As Exception
                InternalLog("SqlUtil.Read", ex, command)
                returnError = ex
            End Try
            Return tbl
        End Function

        ''' <summary>
        ''' Einfache Ausführung, Rückgabe der betroffenen Zeilen
        ''' </summary>
        ''' <param name="command">Kommando (SQL) das ausgeführt werden soll</param>
        ''' <param name="returnError">Fehler, wenn er aufgetreten ist</param>
        ''' <returns>Zeilenanzahl</returns>
        ''' <remarks></remarks>
        Public Function Execute(ByVal command As String, ByRef returnError As Exception) As Integer
            ' -2 marks a failure before ExecuteNonQuery returned. Otherwise the result is the
            ' affected row count, which is -1 for statements such as CREATE TABLE. returnError is
            ' written only on failure.
            Dim result As Integer = -2
            Try
                Using objCMD As New SqlCommand()
                    objCMD.Connection = Connection
                    objCMD.CommandTimeout = 3600
                    objCMD.CommandType = CommandType.Text
                    objCMD.CommandText = command
                    result = objCMD.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                InternalLog("SqlUtil.Execute", ex, command)
                returnError = ex
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Gibt einen Wert zurück
        ''' </summary>
        ''' <param name="command">Kommando (SQL) das ausgeführt werden soll</param>
        ''' <param name="returnError">Fehler, wenn er aufgetreten ist</param>
        ''' <returns>Wert (evtl. Count)</returns>
        ''' <remarks></remarks>
        Public Function Count(ByVal command As String, ByRef returnError As Exception) As Integer
            Dim result As Integer = -2
            Try
                Using objCMD As New SqlCommand()
                    objCMD.Connection = Connection
                    objCMD.CommandTimeout = 3600
                    objCMD.CommandType = CommandType.Text
                    objCMD.CommandText = command
                    ' Val reads the leading number of the text, so scalar 5 gives 5 and a database
                    ' NULL gives 0 through its empty string. If there is no row at all,
                    ' ExecuteScalar is Nothing, ToString throws, and the result stays -2.
                    result = CInt(Val(objCMD.ExecuteScalar.ToString))
                End Using
            Catch ex As Exception
                InternalLog("SqlUtil.Count", ex, command)
                returnError = ex
            End Try
            Return result
        End Function

        ''' <summary>
        ''' The WHERE 1=0 query returns no rows but still exposes the column schema. In
        ''' GetSchemaTable, column 0 is the column name and column 2 its size. The result is -1 when
        ''' either argument is empty, the field is not found, or an error occurs. The table name is
        ''' bracket-quoted as a single name, so a value like dbo.T is treated as one name.
        ''' </summary>
        Public Function GetFieldLength(ByVal table As String, ByVal field As String, ByRef returnError As Exception) _
            As Integer
            'Funktion um die Feld- länge bei varchar etc. festzustellen
            If Not String.IsNullOrEmpty(table) AndAlso Not String.IsNullOrEmpty(field) Then
                Try
                    Using objCMD As New SqlCommand()
                        objCMD.Connection = Connection
                        objCMD.CommandTimeout = 3600
                        objCMD.CommandType = CommandType.Text
                        objCMD.CommandText = "SELECT * FROM [" & table.Replace("]", "]]") & "] WHERE 1=0"
                        Using reader As SqlDataReader = objCMD.ExecuteReader()
                            If reader IsNot Nothing Then
                                'zuerst Schema lesen
                                Dim schemaTable As DataTable = reader.GetSchemaTable()
                                For Each row As DataRow In schemaTable.Rows
                                    ' The match ignores case, so field "name" finds column Name.
                                    If row(0).ToString.Equals(field, System.StringComparison.InvariantCultureIgnoreCase) Then
                                        Return CInt(row(2))
                                    End If
                                Next
                            End If
                        End Using
                    End Using
                Catch ex As Exception
                    InternalLog("SqlUtil.GetFieldLength", ex, "SELECT * FROM [" & table.Replace("]", "]]") & "] WHERE 1=0")
                    returnError = ex
                End Try
            End If
            Return -1
        End Function

#End Region

#Region "Helper"

        ''' <summary>
        ''' Reads the file's access control list, adds an allow rule granting full control to
        ''' authenticated users, and writes it back. Exceptions are not caught here and reach the
        ''' caller.
        ''' </summary>
        Private Sub SetFileAccess(ByVal file As String)
            Dim myFile As New FileInfo(file)
            Dim fs As FileSecurity = myFile.GetAccessControl()
            Dim identity As New SecurityIdentifier(WellKnownSidType.AuthenticatedUserSid, Nothing)
            fs.AddAccessRule(New FileSystemAccessRule(identity, FileSystemRights.FullControl, AccessControlType.Allow))
            myFile.SetAccessControl(fs)
        End Sub

        ''' <summary>
        ''' Logt Fehler ins Errofile
        ''' </summary>
        ''' <param name="procedurename"></param>
        ''' <param name="ex"></param>
        ''' <param name="sql"></param>
        ''' <remarks></remarks>
        Private Sub InternalLog(procedurename As String, ex As Exception, sql As String)
            ' The Static paths are computed once and then reused by later calls. Each entry holds
            ' date, procedure, message and SQL, followed by a blank line. Every exception is
            ' swallowed, so logging never replaces the error the caller is reporting.
            Try
                Static poolfolder As String =
                           IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                           "SOLROTIA Software", "SOLROTIA.FrameWork")
                Static logName As String = IO.Path.Combine(poolfolder, "errorlog.txt")

                Dim exist As Boolean
                If Not IO.Directory.Exists(poolfolder) Then
                    IO.Directory.CreateDirectory(poolfolder)
                End If
                ' Existence is checked before the append so that a file created by this very write
                ' gets its access rule, and only that time.
                exist = IO.File.Exists(logName)
                IO.File.AppendAllText(logName,
                                      String.Format("DATE: {0}{1}PROC: {2}{3}ERROR: {4}{5}SQL: {6}{7}",
                                                    Now.ToString, vbCrLf, procedurename, vbCrLf, ex.Message, vbCrLf, sql,
                                                    vbCrLf & vbCrLf))
                If Not exist Then
                    SetFileAccess(logName)
                End If
            Catch

            End Try
        End Sub

#End Region

    End Class

End Namespace
