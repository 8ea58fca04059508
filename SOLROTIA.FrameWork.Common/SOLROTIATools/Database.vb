' Static helpers that check, create, drop and list SQL Server databases and compare a stored
' version, each building its own SqlUtil from the connection arguments. Every public method first
' rejects an empty server (and, except GetList, an empty database), then connects, and reports the
' outcome as an enum or Boolean plus a ByRef exception. Check, Create and IsVersionOk turn the
' SolrotiaTool flags into ITablesCheck instances through GetToolsList and hand that list to
' SqlUtil. Check, Create, GetList and IsVersionOk close an open connection in their Finally
' blocks. Check shows MsgBox prompts when called with Message.WithMessage.
Imports System.Reflection
Imports SOLROTIA.FrameWork.Common.SOLROTIATools
Imports SOLROTIA.FrameWork.Common.My.Resources

Namespace SOLROTIATools

    Public NotInheritable Class Database
        ''' <summary>
        ''' The private constructor stops instances from being made, so all members are used through
        ''' the class name.
        ''' </summary>
        Private Sub New()

        End Sub


        ''' <summary>
        ''' Checks, if the database exists and the tables exists.
        ''' </summary>
        ''' <param name="server"></param>
        ''' <param name="database"></param>
        ''' <param name="integratedsecurity"></param>
        ''' <param name="user"></param>
        ''' <param name="password"></param>
        ''' <param name="tool"></param>
        ''' <param name="message"></param>
        ''' <param name="returnError">Exception from message</param>
        ''' <returns></returns>
        Public Shared Function Check(server As String, database As String, integratedsecurity As Boolean, user As String, password As String, tool As SolrotiaTool, message As Message, ByRef returnError As Exception) As Result
            ' The SqlUtil is created outside the Try so the Finally block can always reach its
            ' connection.
            Dim util As New SqlUtil(server, database, user, password, integratedsecurity)
            Dim lastError As Exception = Nothing

            ' _message is a working copy that the prompts can switch to QuietCreate. A Yes to the
            ' database prompt therefore also makes the later tables step create tables without
            ' asking again.
            Dim _message = message
            Try
                If String.IsNullOrEmpty(server) Then
                    returnError = New ApplicationException(Language.SolrotiaTools_Msg_ServerMustNotEmpty)
                    Return Result.ConnectionFailed
                ElseIf String.IsNullOrEmpty(database) Then
                    returnError = New ApplicationException(Language.SolrotiaTools_Msg_DatabaseMustNotEmpty)
                    Return Result.ConnectionFailed
                End If

                ' Only DatabaseNotExists and ConnectionError stop or branch here. Any other result
                ' continues to the table check.
                Dim databaseConnectResult = util.ConnectDatabase(lastError)
                If databaseConnectResult = SqlUtil.ConnectResult.DatabaseNotExists Then
                    '   Check Message
                    Select Case message
                        Case Message.WithMessage
                            ' A No answer ends with DatabaseNotExists. A Yes answer switches to
                            ' quiet creation and jumps into the Case Else branch, so the creation
                            ' code is written once.
                            If MsgBox(String.Format(Language.SolrotiaTools_Msg_DatabaseNotExists, database), MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Database") = MsgBoxResult.No Then
                                Return Result.DatabaseNotExists
                            Else
                                _message = Message.QuietCreate
                                GoTo case_else
                            End If
                        Case Message.QuietDoNotCreate
                            Return Result.DatabaseNotExists
                        ' Reached with QuietCreate, or from the GoTo above after the user agreed
                        ' to create the database.
                        Case Else
case_else:
                            If Not util.CreateDatabase(lastError) Then
                                returnError = lastError
                                Return Result.DatabaseCouldNotCreated
                            End If
                    End Select

                ElseIf databaseConnectResult = SqlUtil.ConnectResult.ConnectionError Then
                    returnError = lastError
                    Return Result.ConnectionFailed
                End If


                ' With SolrotiaTool.All (0) every table check in this assembly runs; with -1 none
                ' run.
                Dim toolslist = GetToolsList(tool)
                ' MainTablesNotExists is read two ways. With lastError set it is returned as a
                ' failure. Without it, the tables are missing and may be created.
                Dim tableCheck = util.CheckTables(toolslist, lastError)
                If tableCheck = SqlUtil.CheckTableResult.MainTablesNotExists Then
                    If lastError IsNot Nothing Then
                        returnError = lastError
                        Return Result.TablesNotExists
                    Else
                        '~  Check Message
                        If _message = Message.WithMessage Then
                            ' This prompt appears only if _message is still WithMessage, which
                            ' means the database already existed. If the user had just agreed to
                            ' create it, _message is QuietCreate and the tables are created
                            ' without a second question.
                            If MsgBox(Language.SolrotiaTools_Msg_MaintablesNotExists, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Database") = MsgBoxResult.Yes Then
                                _message = Message.QuietCreate
                            End If
                        End If
                        ' QuietDoNotCreate, or a No answer above, leaves the tables missing and
                        ' returns TablesNotExists.
                        If _message = Message.QuietCreate Then
                            If Not util.CreateOrUpdateTables(toolslist, lastError) Then
                                returnError = lastError
                                Return Result.TablesCouldNotCreated
                            End If
                        Else
                            Return Result.TablesNotExists
                        End If
                    End If
                ElseIf tableCheck = SqlUtil.CheckTableResult.UnknownError Then
                    returnError = lastError
                    Return Result.TablesCouldNotCreated
                End If

            Catch ex As Exception
                ' Any exception thrown anywhere in the Try is reported as ConnectionFailed,
                ' whatever step raised it.
                returnError = ex
                Return Result.ConnectionFailed
            Finally
                ' The connection is closed only if it is open. Errors from Close are swallowed so
                ' they cannot replace the Result already chosen.
                If util.Connection IsNot Nothing AndAlso util.Connection.State = ConnectionState.Open Then
                    Try
                        util.Connection.Close()
                    Catch

                    End Try
                End If
            End Try

            ' This runs only on the success path, outside the Try, so an exception from it reaches
            ' the caller instead of becoming a Result. Its return value is not used.
            util.TestConnect(15)
            Return Result.Ok
        End Function


        ''' <summary>
        ''' Creates the database and tables
        ''' </summary>
        ''' <param name="server"></param>
        ''' <param name="database"></param>
        ''' <param name="integratedsecurity"></param>
        ''' <param name="user"></param>
        ''' <param name="password"></param>
        ''' <param name="tool"></param>
        ''' <param name="returnError">Error message</param>
        ''' <returns></returns>
        Public Shared Function Create(server As String, database As String, integratedsecurity As Boolean, user As String, password As String, tool As SolrotiaTool, ByRef returnError As Exception) As Result
            ' Unlike Check, this never prompts and never tests whether the database exists. It
            ' connects to master, then always calls CreateDatabase and CreateOrUpdateTables in
            ' that order.
            Dim util As New SqlUtil(server, database, user, password, integratedsecurity)
            Dim lastError As Exception = Nothing

            Try

                If String.IsNullOrEmpty(server) Then
                    returnError = New ApplicationException(Language.SolrotiaTools_Msg_ServerMustNotEmpty)
                    Return Result.ConnectionFailed
                ElseIf String.IsNullOrEmpty(database) Then
                    returnError = New ApplicationException(Language.SolrotiaTools_Msg_DatabaseMustNotEmpty)
                    Return Result.ConnectionFailed
                End If


                ' Only ConnectionError and UnknownError stop here. Every other connect result goes
                ' on to database creation.
                Dim masterConnectResult = util.ConnectMaster(lastError)
                If masterConnectResult = SqlUtil.ConnectResult.ConnectionError OrElse masterConnectResult = SqlUtil.ConnectResult.UnknownError Then
                    returnError = lastError
                    Return Result.ConnectionFailed
                End If

                If Not util.CreateDatabase(lastError) Then
                    returnError = lastError
                    Return Result.DatabaseCouldNotCreated
                End If

                ' For SolrotiaTool.None this list is empty, and the empty list is still passed to
                ' CreateOrUpdateTables.
                Dim toolslist = GetToolsList(tool)
                If Not util.CreateOrUpdateTables(toolslist, lastError) Then
                    returnError = lastError
                    Return Result.TablesCouldNotCreated
                End If

            Catch ex As Exception
                returnError = ex
                Return Result.ConnectionFailed

            Finally
                If util.Connection IsNot Nothing AndAlso util.Connection.State = ConnectionState.Open Then
                    Try
                        util.Connection.Close()
                    Catch

                    End Try
                End If
            End Try

            util.TestConnect(15)
            Return Result.Ok
        End Function

        ''' <summary>
        ''' There is no Try block, so exceptions from the SqlUtil calls reach the caller instead of
        ''' coming back through returnError.
        ''' </summary>
        Public Shared Function Drop(server As String, database As String, integratedsecurity As Boolean, user As String, password As String, ByRef returnError As System.Exception) As Boolean
            Dim util As New SqlUtil(server, database, user, password, integratedsecurity)
            Dim lastError As Exception = Nothing

            If String.IsNullOrEmpty(server) Then
                returnError = New ApplicationException(Language.SolrotiaTools_Msg_ServerMustNotEmpty)
                Return False
            ElseIf String.IsNullOrEmpty(database) Then
                returnError = New ApplicationException(Language.SolrotiaTools_Msg_DatabaseMustNotEmpty)
                Return False
            End If


            Dim databaseConnectResult = util.ConnectDatabase(lastError)
            ' A database that does not exist counts as dropped, so calling Drop twice returns True
            ' both times.
            If databaseConnectResult = SqlUtil.ConnectResult.DatabaseNotExists Then
                Return True ' Database not exists

            ElseIf databaseConnectResult = SqlUtil.ConnectResult.ConnectionError Then
                returnError = lastError
                Return False ' No connection
            End If

            If Not util.DropDatabase(lastError) Then
                returnError = lastError
                Return False
            End If

            Return True
        End Function


        ''' <summary>
        ''' Gets the list of databases for the specified server.
        ''' </summary>
        ''' <param name="server"></param>
        ''' <param name="integratedsecurity"></param>
        ''' <param name="user"></param>
        ''' <param name="password"></param>
        ''' <param name="returnError">Error message (null if no error)</param>
        ''' <returns>List of databases or nothing on connection error</returns>
        Public Shared Function GetList(server As String, integratedsecurity As Boolean, user As String, password As String, ByRef returnError As Exception) As List(Of String)
            Dim lastError As Exception = Nothing
            Dim result As New List(Of String)

            ' The database name is empty because only the master connection is used to enumerate
            ' databases.
            Dim util As New SqlUtil(server, "", user, password, integratedsecurity)
            Try
                If String.IsNullOrEmpty(server) Then
                    returnError = New ApplicationException(Language.SolrotiaTools_Msg_ServerMustNotEmpty)
                    ' Nothing means failure, with the reason in returnError. A successful call
                    ' returns the list from GetDatabaseList.
                    Return Nothing
                End If

                Dim masterConnectResult = util.ConnectMaster(lastError)

                If masterConnectResult = SqlUtil.ConnectResult.ConnectionError OrElse masterConnectResult = SqlUtil.ConnectResult.UnknownError Then
                    returnError = lastError
                    Return Nothing
                End If

                ' Failure is detected through lastError, not by inspecting the returned list.
                result = util.GetDatabaseList(lastError)
                If lastError IsNot Nothing Then
                    returnError = lastError
                    Return Nothing
                End If

            Catch ex As Exception
                returnError = ex
                Return Nothing
            Finally
                If util.Connection IsNot Nothing AndAlso util.Connection.State = ConnectionState.Open Then
                    Try
                        util.Connection.Close()
                    Catch

                    End Try
                End If
            End Try

            Return result
        End Function

        Public Shared Function IsVersionOk(server As String, database As String, integratedsecurity As Boolean, user As String, password As String, tool As SolrotiaTool, ByRef returnError As Exception _
                                        , Optional ByRef returnDbVersion As Version = Nothing _
                                        , Optional major As Integer = -1, Optional minor As Integer = -1, Optional build As Integer = -1 _
                                        ) As VersionOkEnum
            Dim util As New SqlUtil(server, database, user, password, integratedsecurity)
            Dim lastError As Exception = Nothing

            Try
                If String.IsNullOrEmpty(server) Then
                    returnError = New ApplicationException(Language.SolrotiaTools_Msg_ServerMustNotEmpty)
                    Return VersionOkEnum.Error
                ElseIf String.IsNullOrEmpty(database) Then
                    returnError = New ApplicationException(Language.SolrotiaTools_Msg_DatabaseMustNotEmpty)
                    Return VersionOkEnum.Error
                ElseIf MoreThanOneSpecified(tool) Then
                    returnError = New ApplicationException(Language.SolrotiaTools_Msg_MoreThanOneSpecified)
                    Return VersionOkEnum.Error
                End If

                Dim databaseConnectResult = util.ConnectDatabase(lastError)
                ' DatabaseNotExists is not handled here and continues to GetVersion.
                If databaseConnectResult = SqlUtil.ConnectResult.ConnectionError OrElse databaseConnectResult = SqlUtil.ConnectResult.UnknownError Then
                    returnError = lastError
                    Return VersionOkEnum.Error
                End If

                ' For a single flag with no matching ITablesCheck type the list is empty. First
                ' then throws, and the Catch turns that into Error.
                Dim toolslist = GetToolsList(tool)

                returnDbVersion = util.GetVersion(toolslist.First, False, lastError)
                If lastError IsNot Nothing Then
                    returnError = lastError
                    Return VersionOkEnum.Error
                End If

                ' Major, minor and build are compared in that order, and the first part that
                ' differs decides. A negative argument skips its part. Example: the database holds
                ' 2.3.1 and the call passes major=2, minor=4. Major is equal, minor 3 is below 4,
                ' so DbIsLower is returned and build is never looked at. With all three arguments
                ' left at -1, Ok is returned whenever a version could be read.
                Dim compare As Integer
                If major >= 0 Then
                    compare = returnDbVersion.Major.CompareTo(major)
                    If compare < 0 Then
                        Return VersionOkEnum.DbIsLower
                    ElseIf compare > 0 Then
                        Return VersionOkEnum.DbIsHigher
                    End If
                End If
                If minor >= 0 Then
                    compare = returnDbVersion.Minor.CompareTo(minor)
                    If compare < 0 Then
                        Return VersionOkEnum.DbIsLower
                    ElseIf compare > 0 Then
                        Return VersionOkEnum.DbIsHigher
                    End If
                End If
                If build >= 0 Then
                    compare = returnDbVersion.Build.CompareTo(build)
                    If compare < 0 Then
                        Return VersionOkEnum.DbIsLower
                    ElseIf compare > 0 Then
                        Return VersionOkEnum.DbIsHigher
                    End If
                End If

                Return VersionOkEnum.Ok
            Catch ex As Exception
                ' Every exception in the Try, including one from an empty tools list, is reported
                ' as Error.
                returnError = ex
                Return VersionOkEnum.Error

            Finally
                If util.Connection IsNot Nothing AndAlso util.Connection.State = ConnectionState.Open Then
                    Try
                        util.Connection.Close()
                    Catch

                    End Try
                End If
            End Try
        End Function

        ''' <summary>
        ''' All (0) and None (-1) count as more than one tool, so callers that need exactly one flag
        ''' reject them.
        ''' </summary>
        Friend Shared Function MoreThanOneSpecified(tool As SolrotiaTool) As Boolean
            Dim toolVal = CInt(tool)
            If tool = SolrotiaTool.All Then
                Return True
            ElseIf toolVal < 0 Then
                Return True
            Else ' >0
                Dim oneFound As Boolean = False
                Dim i As Integer = 0
                ' Each power of two up to the value is tested, and the function returns True on
                ' the second set bit. Example: 5 (JobBoxServer Or ViewBox) sets bit 1 at i=0 and
                ' bit 4 at i=2, so it returns True. For 4, only i=2 matches, the loop stops at 8,
                ' and it returns False.
                Do While Math.Pow(2, i) <= toolVal
                    If (toolVal And CLng(Math.Pow(2, i))) > 0 Then
                        If oneFound Then
                            Return True
                        Else
                            oneFound = True
                        End If
                    End If
                    i += 1
                Loop
                Return False
            End If

        End Function

        ''' <summary>
        ''' Returns fresh ITablesCheck instances for the selected tools. Their order follows the
        ''' order in which GetTypes returns the types.
        ''' </summary>
        Private Shared Function GetToolsList(tool As SolrotiaTool) As List(Of Tablescheck.ITablesCheck)
            Dim result As New List(Of Tablescheck.ITablesCheck)


            ' None is -1, which has every bit set, so the And test below would match every type.
            ' The early return avoids that.
            If tool = SolrotiaTool.None Then
                Return result
            End If

            Dim types As Type() = Assembly.GetExecutingAssembly().GetTypes()
            Dim implementers As List(Of Type) = _
                (From t As Type In types Where t.GetInterfaces().Contains(GetType(Tablescheck.ITablesCheck))).ToList()
            For Each t In implementers
                ' Each implementing type is created through its public parameterless constructor.
                ' A type without one yields Nothing from GetConstructor, and Invoke then fails.
                Dim obj = TryCast(t.GetConstructor(New Type(-1) {}).Invoke(New Object(-1) {}), Tablescheck.ITablesCheck)
                ' All takes every instance. Otherwise a type is kept when its Tool shares a bit
                ' with the request. Example: a request of 6 (JobList Or ViewBox) keeps a type
                ' whose Tool is 4, because 6 And 4 = 4.
                If tool = SolrotiaTool.All OrElse (tool And obj.Tool) > 0 Then result.Add(obj)
            Next

            Return result
        End Function

#Region "Enums"

        ''' <summary>
        ''' None (-1) and All (0) are sentinels, not bit flags. The real flags are distinct powers
        ''' of two that callers combine with Or.
        ''' </summary>
        <Flags()>
        Public Enum SolrotiaTool As Integer
            None = -1
            All = 0

            JobBoxServer = 1
            JobList = 2
            ViewBox = 4
            TempDb = 8
            BomViewer = 16
            Swood = 32
        End Enum

        ''' <summary>
        ''' Read only by Check. It decides whether a missing database or missing tables lead to a
        ''' prompt, a quiet creation, or a plain result.
        ''' </summary>
        Public Enum Message As Integer
            WithMessage = 0

            QuietDoNotCreate = 1
            QuietCreate = 2
        End Enum

        ''' <summary>
        ''' Returned by Check and Create. Every value except Ok normally comes with an exception in
        ''' returnError.
        ''' </summary>
        Public Enum Result As Integer
            Ok = 0
            ConnectionFailed = 1
            DatabaseNotExists = 2
            DatabaseCouldNotCreated = 3
            TablesNotExists = 4
            TablesCouldNotCreated = 5
        End Enum

        ''' <summary>
        ''' Returned by IsVersionOk. DbIsLower and DbIsHigher describe the database version relative
        ''' to the requested parts, and Error means the comparison could not be made.
        ''' </summary>
        Public Enum VersionOkEnum As Integer
            Ok = 0
            DbIsLower = 1
            DbIsHigher = 2
            [Error] = 99
        End Enum

#End Region

    End Class

End Namespace
