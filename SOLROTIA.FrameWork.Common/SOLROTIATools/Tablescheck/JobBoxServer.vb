Imports SOLROTIA.FrameWork.Common.SOLROTIATools

Namespace SOLROTIATools.Tablescheck
    ''' <summary>
    ''' Table check for JobBoxServer, covering the JOBLIST and ConfigValues tables.
    ''' </summary>
    Friend Class JobBoxServer
        Implements ITablesCheck

        ''' <summary>
        ''' Exposed through ITablesCheck.SolrotiaSettingsName. Each check has its own value;
        ''' BomViewer uses Table_Version_BomViewer.
        ''' </summary>
        Private _SolrotiaSettingsName As String = "Table_Version_JobBoxServer"
        ''' <summary>
        ''' JobBoxServer is bit 1. GetToolsList in Database picks this check for All, or for any
        ''' flag value that has this bit set. Example: 5 (JobBoxServer Or ViewBox) selects it, 4
        ''' does not.
        ''' </summary>
        Private _Tool As Database.SolrotiaTool = Database.SolrotiaTool.JobBoxServer

        Public ReadOnly Property SolrotiaSettingsName As String Implements ITablesCheck.SolrotiaSettingsName
            Get
                Return _SolrotiaSettingsName
            End Get
        End Property

        Public ReadOnly Property Tool As Database.SolrotiaTool Implements ITablesCheck.Tool
            Get
                Return _Tool
            End Get
        End Property

        ''' <summary>
        ''' Returns what TablesExists returns for both names, JOBLIST and ConfigValues. TablesExists
        ''' also fills returnError itself.
        ''' </summary>
        Public Function MainTablesExists(sqlUtil As Common.SOLROTIATools.SqlUtil, ByRef returnError As System.Exception) _
            As Boolean Implements ITablesCheck.MainTablesExists
            ' The names carry their SQL single quotes and are passed to TablesExists as given.
            Dim tableNameList As List(Of String) = {"'JOBLIST'", "'ConfigValues'"}.ToList

            Return sqlUtil.TablesExists(tableNameList, returnError)
        End Function

        Public Function TableCheck(sqlUtil As Common.SOLROTIATools.SqlUtil, version As System.Version, ByRef returnError As System.Exception) _
            As System.Version Implements ITablesCheck.TableCheck
            Dim sqlstr As String
            ' One lastError is shared by every step below. Each step is judged by reading it right
            ' after its call.
            Dim lastError As System.Exception = Nothing

            Select Case version
                'Table create, must be increment here
                Case Is = Nothing
                    version = New Version(0, 0, 0, 0)
            End Select

            'Add version checks on the end
            If version.Equals(New Version(0, 0, 0, 0)) Then
                ' The OBJECT_ID guard makes a rerun harmless when the table already exists, for
                ' example when the stored version was lost.
                sqlstr = "IF OBJECT_ID (N'JOBLIST', N'U') IS NULL BEGIN " & _
                          "  CREATE TABLE [dbo].[JOBLIST](" & _
                          "     [JOB_ID] [int] IDENTITY(1,1) NOT NULL," & _
                          "     [JOB_TYP] [nvarchar](50) NULL," & _
                          "     [JOB_NAME] [nvarchar](50) NULL," & _
                          "     [JOB_PARAMETER] [text] NULL," & _
                          "     [JOB_RETCODE] [nvarchar](50) NULL," & _
                          "     [JOB_GETDATE] [nvarchar](50) NULL," & _
                          "     [JOB_GETTIME] [nvarchar](50) NULL," & _
                          "     [JOB_RUNDATE] [nvarchar](50) NULL," & _
                          "     [JOB_RUNTIME] [nvarchar](50) NULL," & _
                          "     [JOB_CLOSEDATE] [nvarchar](50) NULL," & _
                          "     [JOB_CLOSETIME] [nvarchar](50) NULL," & _
                          "     [JOB_FROMUSER] [nvarchar](50) NULL," & _
                          "     [JOB_FROMMACHINE] [nvarchar](50) NULL," & _
                          "     [JOB_STATE] [int] NULL DEFAULT ((0))," & _
                          "     [JOB_PRIORITY] [int] NULL CONSTRAINT [DF_JOBLIST_JOB_PRIORITY]  DEFAULT ((3))," & _
                          "     CONSTRAINT [PK_JOBLIST] PRIMARY KEY NONCLUSTERED ([JOB_ID] ASC) " & _
                          vbTab & vbTab & "  WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY])" & _
                          "        ON [PRIMARY] END "
                sqlUtil.Execute(sqlstr, lastError)
                If lastError IsNot Nothing Then
                    returnError = lastError

                End If

                ' The seed rows are inserted only when the table is created in this batch, with
                ' fixed IDs through IDENTITY_INSERT. After the explicit ID 6, new rows get IDs
                ' from 7 on.
                sqlstr = "IF OBJECT_ID (N'ConfigValues', N'U') IS NULL " & _
                         " BEGIN" & _
                         "   CREATE TABLE [dbo].[ConfigValues](" & _
                         "     [CFG_ID] [int] IDENTITY(1,1) NOT NULL," & _
                         "     [CFG_NAME] [nvarchar](50) NULL," & _
                         "     [CFG_VALUE] [nvarchar](max) NULL," & _
                         "     [CFG_DESCRIPTION_GER] [ntext] NULL," & _
                         "     [CFG_JOBNAME] [nvarchar](50) NULL," & _
                         "     [upsize_ts] [timestamp] NULL," & _
                         "     CONSTRAINT [PK_ConfigValues] PRIMARY KEY NONCLUSTERED ([CFG_ID] ASC) " & _
                         "      WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY])" & _
                         "       ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]" & _
                         "   SET IDENTITY_INSERT [dbo].[ConfigValues] ON " & _
                         "   INSERT [dbo].[ConfigValues] ([CFG_ID], [CFG_NAME], [CFG_VALUE], [CFG_DESCRIPTION_GER], [CFG_JOBNAME]) VALUES (2, N'TIMERINTERVALL', N'4000', N'Zeitraum des DB Abfrageintervalls in ms', N'GLOBAL')" & _
                         "   INSERT [dbo].[ConfigValues] ([CFG_ID], [CFG_NAME], [CFG_VALUE], [CFG_DESCRIPTION_GER], [CFG_JOBNAME]) VALUES (3, N'TIMETOSTART', N'00:00:00', N'', N'GLOBAL')" & _
                         "   INSERT [dbo].[ConfigValues] ([CFG_ID], [CFG_NAME], [CFG_VALUE], [CFG_DESCRIPTION_GER], [CFG_JOBNAME]) VALUES (4, N'TIMETOSTOP', N'23:59:59', N'', N'GLOBAL')" & _
                         "   INSERT [dbo].[ConfigValues] ([CFG_ID], [CFG_NAME], [CFG_VALUE], [CFG_DESCRIPTION_GER], [CFG_JOBNAME]) VALUES (5, N'WORKDIR', N'C:\JobBox\JobBoxWork', N'Arbeitsverzeichnis des Servers', N'GLOBAL')" & _
                         "   INSERT [dbo].[ConfigValues] ([CFG_ID], [CFG_NAME], [CFG_VALUE], [CFG_DESCRIPTION_GER], [CFG_JOBNAME]) VALUES (6, N'DEBUG', N'0', N'', N'GLOBAL')" & _
                         "   SET IDENTITY_INSERT [dbo].[ConfigValues] OFF" & _
                         " END "
                ' If this fails, the method returns before the column check, so JOB_PARAMETER is
                ' not touched and the version stays as received.
                sqlUtil.Execute(sqlstr, lastError)
                If lastError IsNot Nothing Then
                    returnError = lastError
                    Return version
                End If

                ' Covers a JOBLIST that already existed with a shorter JOB_PARAMETER, which the
                ' guard above leaves as it was.
                Dim size = sqlUtil.GetFieldLength("JOBLIST", "JOB_PARAMETER", lastError)
                ' GetFieldLength reports errors only through lastError, so size is used only after
                ' this check passes.
                If lastError IsNot Nothing Then
                    returnError = lastError
                    Return version
                End If

                ' A length of 4000 or less leads to the ALTER, and a larger length leaves the
                ' column alone. Example: 4000 triggers the change, 4001 does not.
                If size <= 4000 Then
                    ' Sets the column to text, the type the CREATE TABLE above gives it, so old
                    ' and new tables end up alike.
                    sqlstr = "ALTER TABLE JOBLIST ALTER COLUMN JOB_PARAMETER [text]"
                    sqlUtil.Execute(sqlstr, lastError)
                    If lastError IsNot Nothing Then
                        returnError = lastError
                        Return version
                    End If
                End If

                ' Reached only when the ConfigValues, length and ALTER steps left lastError empty.
                version = New Version("1.0.0.0")
            End If

            Return version
        End Function
    End Class
End Namespace
