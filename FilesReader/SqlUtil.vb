' Wraps one lazily created SQL Server connection and uses it to read query results into
' DataTables, run commands, create a database through the master catalog, and write DataTable
' changes back to tables. Read stores its query text in the table's ExtendedProperties under
' "SELECT", and Insert later reuses that text as the adapter's select so a SqlCommandBuilder can
' derive the statements. Write derives its commands from an empty "WHERE 1=0" select, and when the
' builder cannot produce update and delete commands it falls back to BuildUpdateDelete, which
' builds them from the schema returned by Fields and the given key names. The data methods open
' the shared connection and close it again in a Finally, so they share that one connection. Read,
' Insert, Execute, ConnectMaster and Connection report errors in a message box, Create returns
' False, and Write and Fields rethrow.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Data.SqlClient

Public Class SqlUtil
    ''' <summary>
    ''' Built once in the constructor; if building fails, a message is shown and the field stays
    ''' Nothing.
    ''' </summary>
    Private ReadOnly _connectionString As String
    Private ReadOnly Property ConnectionString As String
        Get
            Return _connectionString
        End Get
    End Property
    ''' <summary>
    ''' Set only by Connection, and only after a test open succeeds.
    ''' </summary>
    Private _connection As SqlConnection = Nothing
    ''' <summary>
    ''' The parts are kept so ConnectMaster can build a second connection string for master with the
    ''' same credentials.
    ''' </summary>
    Private Property SqlUser As String
    Private Property SqlDatabase As String
    Private Property SqlServer As String
    Private Property SqlPwd As String
    Private Property SqlIntegratedSecurity As Boolean


    Public Sub New(server As String, database As String, user As String, password As String, integratedSecurity As Boolean)

        SqlUser = user
        SqlDatabase = database
        SqlServer = server
        SqlPwd = password
        SqlIntegratedSecurity = integratedSecurity

        Try
            Dim sb As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()
            sb.IntegratedSecurity = integratedSecurity
            ' With integrated security the user and password are left out of the string.
            If Not integratedSecurity Then
                sb.UserID = SqlUser
                sb.Password = SqlPwd
            End If
            sb.InitialCatalog = SqlDatabase
            sb.DataSource = SqlServer
            sb.ConnectTimeout = 15
            ' Lets more than one active command or reader share the one connection.
            sb.MultipleActiveResultSets = True
            _connectionString = sb.ConnectionString
        Catch ex As Exception
            MsgBox("Error building the connection string" + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub


    ''' <summary>
    ''' Returns Nothing after a message if the connection or query fails; on success the query text
    ''' rides along on the table under "SELECT" for Insert.
    ''' </summary>
    Public Function Read(command As String) As DataTable

        Dim table As DataTable = Nothing
        Try
            ' If Connection returns Nothing, this line throws and the Catch shows the message,
            ' leaving table as Nothing.
            Connection().Open()
            Using cmd = New SqlCommand()

                Using da = New SqlDataAdapter

                    cmd.Connection = Connection()
                    ' 3600 seconds, so a query may run for up to one hour.
                    cmd.CommandTimeout = 3600
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = command
                    da.SelectCommand = cmd

                    table = New DataTable()
                    da.Fill(table)
                    table.ExtendedProperties.Add("SELECT", command)

                End Using
            End Using
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        Finally
            ' The null-conditional close covers the case where no connection was ever created.
            _connection?.Close()
        End Try

        Return table

    End Function


    ''' <summary>
    ''' Returns an already opened connection that the caller owns and must dispose, or Nothing after
    ''' a message.
    ''' </summary>
    Public Function ConnectMaster() As SqlConnection
        Try
            Dim sb As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()
            sb.IntegratedSecurity = SqlIntegratedSecurity
            If Not SqlIntegratedSecurity Then
                sb.UserID = SqlUser
                sb.Password = SqlPwd
            End If
            sb.InitialCatalog = "master"
            sb.DataSource = SqlServer
            sb.ConnectTimeout = 15
            sb.MultipleActiveResultSets = True
            Dim conn = New SqlConnection(sb.ConnectionString)
            conn.Open()
            Return conn
        Catch ex As Exception
            MsgBox("Error get Connection to master" + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The parameter hides the SqlDatabase property. Returns True both when the database is created
    ''' and when it already exists; any exception, including a Nothing connection from
    ''' ConnectMaster, gives False.
    ''' </summary>
    Public Function Create(SqlDatabase As String) As Boolean
        Dim ex As Exception = Nothing
        Try

            Using conn = ConnectMaster()


                Using cmd As SqlCommand = New SqlCommand("SELECT * FROM Sys.databases WHERE name=@name", conn)

                    cmd.Parameters.AddWithValue("@name", SqlDatabase)

                    ' ExecuteScalar gives Nothing when no row matches the name.
                    Dim scalar = cmd.ExecuteScalar()


                    If Nothing Is scalar Then
                        ' create the new database if it does not exist already
                        Dim sql As String = "CREATE DATABASE [" & SqlDatabase.Replace("]", "]]") & "]"

                        cmd.Parameters.Clear()
                        cmd.CommandText = sql
                        cmd.ExecuteNonQuery()
                        conn.Close()
                    End If
                End Using
            End Using



        Catch ex

            Return False

        End Try

        Return True

    End Function
    ''' <summary>
    ''' Depends on the "SELECT" property that Read put on the table; the command builder derives the
    ''' insert, update and delete statements from that select when Update runs.
    ''' </summary>
    Public Function Insert(table As DataTable) As Boolean


        Using cmd = New SqlCommand()

            Using da = New SqlDataAdapter

                Using custCB = New SqlCommandBuilder(da)

                    Try

                        cmd.Connection = Connection()
                        cmd.CommandTimeout = 3600
                        cmd.CommandType = CommandType.Text
                        cmd.CommandText = CStr(table.ExtendedProperties("SELECT"))
                        da.SelectCommand = cmd
                        da.Update(table)

                    Catch ex As Exception
                        MsgBox("Error Insert into database" + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.Critical)
                        Return False

                    End Try

                End Using
            End Using
        End Using

        Return True

    End Function
    ''' <summary>
    ''' Returns the number of rows changed by the adapter; errors go to the caller.
    ''' </summary>
    Public Function Write(table As DataTable, tableName As String, primary As List(Of String)) As Integer

        Using cmd = New SqlCommand()

            Using da = New SqlDataAdapter

                Using custCB = New SqlCommandBuilder(da)

                    Try
                        Connection().Open()

                        cmd.Connection = Connection()
                        cmd.CommandTimeout = 3600
                        cmd.CommandType = CommandType.Text
                        ' 1=0 returns no rows, only the column schema the builder needs.
                        cmd.CommandText = "SELECT * FROM [" + tableName.Replace("]", "]]") + "] WHERE 1=0"
                        da.SelectCommand = cmd

                        ' OverwriteChanges makes the generated update and delete match on the key
                        ' only, not on every original value.
                        custCB.ConflictOption = ConflictOption.OverwriteChanges

                        da.InsertCommand = custCB.GetInsertCommand()

                        Dim count As Integer
                        Try
                            ' The builder throws here when the select returns no key column
                            ' information, which sends control to the manual build below.
                            da.UpdateCommand = custCB.GetUpdateCommand()
                            da.DeleteCommand = custCB.GetDeleteCommand()
                        Catch ex As Exception
                            ' Fields opens and closes the shared connection itself, so it is
                            ' closed first and reopened afterwards for Update.
                            Connection().Close()
                            BuildUpdateDelete(tableName, primary, da)
                            Connection().Open()
                        End Try


                        count = da.Update(table)

                        Return count

                    Catch ex As Exception
                        Throw ex
                    Finally
                        _connection?.Close()
                    End Try

                End Using
            End Using
        End Using

    End Function
    Private Sub BuildUpdateDelete(tableName As String, primary As List(Of String), da As SqlDataAdapter)

        Dim ucmd = New SqlCommand("", Connection())
        Dim dcmd = New SqlCommand("", Connection())

        Dim updateCMD = "UPDATE [" & tableName.Replace("]", "]]") & "] SET "
        Dim deleteCMD = "DELETE FROM [" & tableName.Replace("]", "]]") & "] "
        Dim whereCMD = " WHERE "
        Dim columns = Fields(tableName)

        ' Matching ignores case; index is the 1-based position in primary, so a key name with no
        ' matching column is dropped but leaves a gap in the numbering.
        Dim keys = (From k In primary Join f In columns On k.ToLower Equals f.Name.ToLower
                    Select New With {.key = k, .index = primary.IndexOf(k) + 1, .field = f}).ToList

        ' build the 'WHERE' clause
        For Each p In keys
            ' Reference comparison against the first element decides where " AND " goes.
            If p IsNot keys.First Then
                whereCMD += " AND "
            End If
            whereCMD += "[" + p.key + "]=@primary" + p.index.ToString
        Next
        ' build out the UPDATE command
        Dim scon = ComponentModel.TypeDescriptor.GetConverter(GetType(SqlDbType))
        Dim index = 0
        For Each f In columns
            If Not primary.Contains(f.Name, StringComparer.OrdinalIgnoreCase) AndAlso
                Not f.ReadOnly Then
                index += 1
                ' Only writable non-key columns are set. With columns Id, Name and Price and key
                ' Id this gives " [Name]=@v1, [Price]=@v2," before the trailing comma is cut.
                updateCMD += " [" + f.Name + "]=@v" + index.ToString + ","
                ' The source column name lets the adapter fill each parameter from the matching
                ' column of the row being saved.
                ucmd.Parameters.Add("@v" + index.ToString, CType(scon.ConvertFrom(f.DataTypeName), SqlDbType), CType(f.Size, Integer), f.Name)
            End If
        Next
        If updateCMD.Last = "," Then
            updateCMD = updateCMD.Substring(0, updateCMD.Length - 1)
        End If
        ucmd.CommandText = updateCMD + whereCMD

        ' add parameters to UPDATE command
        For Each p In keys
            ' The key parameters read their values from the row's key columns, so the WHERE clause
            ' finds the row by its key.
            ucmd.Parameters.Add("@primary" + p.index.ToString, CType(scon.ConvertFrom(p.field.DataTypeName), SqlDbType), CType(p.field.Size, Integer), p.key)
        Next
        ' add parameters to DELETE command
        dcmd.CommandText = deleteCMD + whereCMD
        For Each p In keys
            ' The delete command gets its own parameter objects, since one parameter cannot belong
            ' to two commands.
            dcmd.Parameters.Add("@primary" + p.index.ToString, CType(scon.ConvertFrom(p.field.DataTypeName), SqlDbType), CType(p.field.Size, Integer), p.key)
        Next
        ' add the 2 commands to the SqlDataAdapter
        da.UpdateCommand = ucmd
        da.DeleteCommand = dcmd

    End Sub
    ''' <summary>
    ''' Returns the ExecuteNonQuery count, or -2 after a message when anything fails.
    ''' </summary>
    Public Function Execute(command As String) As Integer
        Dim rows As Integer = -2
        Try

            Try
                ' Errors from opening, such as the connection already being open, are ignored
                ' here; a real connection failure shows up at ExecuteNonQuery.
                Connection().Open()
            Catch
            End Try

            Using cmd = New SqlCommand()

                cmd.Connection = Connection()
                cmd.CommandTimeout = 3600
                cmd.CommandType = CommandType.Text
                cmd.CommandText = command

                rows = cmd.ExecuteNonQuery()

            End Using
        Catch ex As Exception
            MsgBox("Error executing SQL command (" + command + ")" + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.Critical)
        Finally
            _connection?.Close()
        End Try

        Return rows

    End Function
    ''' <summary>
    ''' Returns one Field per column of the table, or an empty list when the name is null or empty.
    ''' </summary>
    Private Function Fields(tableName As String) As List(Of Field)

        Dim list = New List(Of Field)

        If Not String.IsNullOrEmpty(tableName) Then

            Try
                Connection().Open()

                Using cmd = New SqlCommand()
                    cmd.Connection = Connection()
                    cmd.CommandTimeout = 3600
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = "SELECT * FROM [" + tableName.Replace("]", "]]") + "] WHERE 1=0"

                    Dim rdr = cmd.ExecuteReader
                    If Not rdr Is Nothing Then
                        ' The schema table has one row per column of the result.
                        Dim tbl = rdr.GetSchemaTable()


                        For Each col As DataRow In tbl.Rows

                            ' The positional schema columns feed the constructor's name, type,
                            ' server type name, size, read-only and nullability arguments.
                            Dim f = New Field(CType(col(0), String), CType(col(12), Type), CType(col(24), String), CType(col(2), Long), CType(col(22), Boolean), CType(col(13), Boolean))

                            list.Add(f)

                        Next
                    End If
                End Using

            Catch ex As Exception
                Throw ex
            Finally
                _connection?.Close()
            End Try

        End If

        Return list

    End Function
    ''' <summary>
    ''' The single connection is created lazily and tested with one open and close. On failure this
    ''' returns Nothing after a message, and the field stays Nothing, so the next call tries again
    ''' (the Finally blocks close only a connection that was made).
    ''' </summary>
    Public Function Connection() As SqlConnection
        If _connection Is Nothing Then
            Dim conn = New SqlConnection(ConnectionString)

            Try
                conn.Open()
                conn.Close()
                _connection = conn
            Catch ex As Exception
                MsgBox("Error connecting to SQL server" + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.Critical)
                Return Nothing
            End Try
        End If

        Return _connection

    End Function

    ''' <summary>
    ''' Immutable description of one table column, used to type the hand-built parameters.
    ''' </summary>
    Private Class Field

        Public ReadOnly Name As String = ""
        Public ReadOnly TypeName As String = ""
        Public ReadOnly Type As Type = Nothing
        Public ReadOnly Size As Long = 0
        Public ReadOnly [ReadOnly] As Boolean = False
        Public ReadOnly AllowDbNull As Boolean = True
        Public ReadOnly DataTypeName As String = ""

        Public Sub New(name As String, type As Type, dataTypeName As String, size As Long, [readonly] As Boolean, allowDbNull As Boolean)

            Me.Name = name
            Me.Type = type
            Me.Size = size
            Me.ReadOnly = [readonly]
            Me.AllowDbNull = allowDbNull
            ' SqlDbType names the server's numeric and sql_variant types Decimal and Variant.
            Me.DataTypeName = If(dataTypeName = "numeric", "decimal", If(dataTypeName = "sql_variant", "variant", dataTypeName))

            ' The short CLR type name, such as Int32.
            Me.TypeName = type.Name

        End Sub


    End Class

End Class
