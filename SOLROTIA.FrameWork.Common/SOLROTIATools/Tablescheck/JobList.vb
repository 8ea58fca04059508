Imports CDBNETCL

Namespace SOLROTIATools.Tablescheck
    Friend Class JobList
        Implements ITablesCheck
        ''' <summary>
        ''' Returned unchanged by SolrotiaSettingsName; the class never reassigns it.
        ''' </summary>
        Private _SolrotiaSettingsName As String = "Table_Version_JobList"
        Public ReadOnly Property SolrotiaSettingsName() As String Implements ITablesCheck.SolrotiaSettingsName
            Get
                Return _SolrotiaSettingsName
            End Get
        End Property

        ''' <summary>
        ''' Always JobList here, returned by the Tool property.
        ''' </summary>
        Private _Tool As Database.SolrotiaTool = Database.SolrotiaTool.JobList
        Public ReadOnly Property Tool() As Database.SolrotiaTool Implements ITablesCheck.Tool
            Get
                Return _Tool
            End Get
        End Property
        Public Function MainTablesExists(ByVal sqlUtil As SqlUtil, ByRef returnError As System.Exception) As Boolean Implements ITablesCheck.MainTablesExists
            ' The table names carry their own single quotes. All three must exist for the result
            ' to be true.
            Dim tables As List(Of String) = New String() {"'JobList_Settings'", "'JobList_Jobs'", "'JobList_Files'"}.ToList
            ' returnError is passed by reference, so whatever TablesExists sets in it reaches the
            ' caller.
            Return sqlUtil.TablesExists(tables, returnError)
        End Function

        Public Function TableCheck(ByVal sqlUtil As SqlUtil, ByVal version As System.Version, ByRef returnError As System.Exception) As System.Version Implements ITablesCheck.TableCheck
            Dim m_Sql As String
            ' One error holder is reused for all three Execute calls. It starts as Nothing, and
            ' any non-Nothing value stops the method at once.
            Dim m_Error As System.Exception = Nothing

            If version Is Nothing Then version = New System.Version(0, 0, 0, 0)

            'check vorhanden
            '0.0.0.0 Kein Check in der Datenbank
            '1.0.0.0 erster Check neuanlage...

            If version.Equals(New System.Version(0, 0, 0, 0)) Then
                ' Each CREATE is guarded by OBJECT_ID. A rerun after a partial failure skips the
                ' tables already there and creates the rest.
                m_Sql = "IF OBJECT_ID (N'JobList_Settings', N'U') IS NULL  BEGIN   CREATE TABLE [dbo].[JobList_Settings](     [GUID] [varchar](50) NOT NULL,     [Data] [text] NULL,     CONSTRAINT [PK_JobList_Settings] PRIMARY KEY CLUSTERED ([GUID] ASC)       WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY])       ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] END "
                sqlUtil.Execute(m_Sql, m_Error)
                If m_Error IsNot Nothing Then
                    returnError = m_Error
                    Return version
                End If

                m_Sql = "IF OBJECT_ID (N'JobList_Jobs', N'U') IS NULL  BEGIN   CREATE TABLE [dbo].[JobList_Jobs](     [GUID] [varchar](50) NOT NULL,     [Name] [nvarchar](255) NULL,     [Description] [text] NULL,     [Data] [text] NULL,     CONSTRAINT [PK_JobList_Jobs] PRIMARY KEY CLUSTERED ([GUID] ASC)       WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY])       ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] END "
                sqlUtil.Execute(m_Sql, m_Error)
                If m_Error IsNot Nothing Then
                    returnError = m_Error
                    Return version
                End If

                ' This statement is left open after the fixed JobList_Files columns. The loop and
                ' the next line finish the column list, the key and the END.
                m_Sql = "IF OBJECT_ID (N'JobList_Files', N'U') IS NULL  BEGIN   CREATE TABLE [dbo].[JobList_Files](     [GUID] [varchar](50) NOT NULL,     [User] [nvarchar](50) NULL,     [Connecttype] [nvarchar](max) NULL,     [JobGuid] [varchar](50) NULL,     [Job] [nvarchar](max) NULL,     [FileID] [nvarchar](10) NULL,     [FolderID] [nvarchar](10) NULL,     [FileVersion] [nvarchar](10) NULL,     [FileName] [nvarchar](max) NULL,     [FolderPath] [nvarchar](max) NULL,     [JobId] [int] NULL,     [Priority] [int] NULL,     [JobBoxServer] [nvarchar](50) NULL, "
                ' Adds Parameter01 to Parameter20. Each fragment ends in a comma so the constraint
                ' can follow it.
                For i As Integer = 1 To 20
                    ' The "00" format pads the number: i = 1 gives Parameter01, and i = 20 gives
                    ' Parameter20.
                    m_Sql += String.Format("    [Parameter{0}] [nvarchar](255) NULL, ", i.ToString("00"))
                Next
                ' Closes the column list with the primary key on GUID, then ends the IF block
                ' opened above.
                m_Sql += "    CONSTRAINT [PK_JobList_Files] PRIMARY KEY CLUSTERED ([GUID] ASC)       WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY])       ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] END "
                sqlUtil.Execute(m_Sql, m_Error)
                If m_Error IsNot Nothing Then
                    returnError = m_Error
                    Return version
                End If

                ' Reached only when all three statements ran without error.
                version = New System.Version("1.0.0.0")
            End If

            If version.Equals(New System.Version("1.0.0.0")) Then
            End If

            Return version
        End Function
    End Class

End Namespace
