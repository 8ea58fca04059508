Imports CDBNETCL

Namespace SOLROTIATools.Tablescheck
    Friend Class TempDb
        Implements ITablesCheck

        Private _SolrotiaSettingsName As String = "Table_Version_TempDB"
        Public ReadOnly Property SolrotiaSettingsName() As String Implements ITablesCheck.SolrotiaSettingsName
            Get
                Return _SolrotiaSettingsName
            End Get
        End Property

        Private _Tool As Database.SolrotiaTool = Database.SolrotiaTool.TempDb
        Public ReadOnly Property Tool() As Database.SolrotiaTool Implements ITablesCheck.Tool
            Get
                Return _Tool
            End Get
        End Property
        Public Function MainTablesExists(ByVal sqlUtil As SqlUtil, ByRef returnError As System.Exception) As Boolean Implements ITablesCheck.MainTablesExists
            Dim tables As List(Of String) = New String() {"'MetaData'", "'ParentChild'"}.ToList
            Return sqlUtil.TablesExists(tables, returnError)
        End Function

        Public Function TableCheck(ByVal sqlUtil As SqlUtil, ByVal version As System.Version, ByRef returnError As System.Exception) As System.Version Implements ITablesCheck.TableCheck

            Dim m_Sql As String
            Dim m_Error As System.Exception = Nothing

            If version Is Nothing Then version = New System.Version(0, 0, 0, 0)

            'check vorhanden
            '0.0.0.0 Kein Check in der Datenbank
            '1.0.0.0 erster Check neuanlage...

            If version.Equals(New System.Version(0, 0, 0, 0)) Then

                ' MetaData is keyed on the pair GUID and DPSGUID. Fifty nullable nvarchar(max)
                ' columns follow, each named with a two-digit number: i = 7 gives Attribute07 and
                ' i = 50 gives Attribute50.
                m_Sql = "IF OBJECT_ID (N'MetaData', N'U') IS NULL  BEGIN   CREATE TABLE [dbo].[MetaData](     [GUID] [nvarchar](50) NOT NULL,     [DPSGUID] [nvarchar](50) NOT NULL, "
                For i As Integer = 1 To 50
                    m_Sql += String.Format("    [Attribute{0}] [nvarchar](max) NULL, ", i.ToString("00"))
                Next

                ' Each loop fragment already ends in ", ", so the constraint clause follows
                ' Attribute50 directly.
                m_Sql += "    CONSTRAINT [PK_MetaData] PRIMARY KEY CLUSTERED ([GUID] ASC, [DPSGUID] ASC) " & _
                      "      WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY])" & _
                      "       ON [PRIMARY] END "

                ' Each CREATE is guarded by OBJECT_ID, so a table that already exists is left
                ' untouched.
                sqlUtil.Execute(m_Sql, m_Error)
                If m_Error IsNot Nothing Then
                    returnError = m_Error
                    Return version
                End If

                'Table "ParentChild" anlegen
                m_Sql = "IF OBJECT_ID (N'ParentChild', N'U') IS NULL  BEGIN   CREATE TABLE [dbo].[ParentChild](     [GUID] [nvarchar](50) NULL, " & _
                  "    [DPSGUIDParent] [nvarchar](50) NULL,     [DPSGUIDChild] [nvarchar](50) NULL, "

                ' ParentChild has no primary key. It gets ten attribute columns, Attribute01
                ' through Attribute10.
                For i As Integer = 1 To 10
                    m_Sql += String.Format("    [Attribute{0}] [nvarchar](max) NULL, ", i.ToString("00"))
                Next
                ' Removes only the last character, the trailing space of the Attribute10 fragment,
                ' before the closing parenthesis is appended.
                m_Sql = m_Sql.Substring(0, m_Sql.Length - 1)
                m_Sql += "  ) ON [PRIMARY] END"

                sqlUtil.Execute(m_Sql, m_Error)
                If m_Error IsNot Nothing Then
                    returnError = m_Error
                    Return version
                End If

                version = New System.Version("1.0.0.0")
            End If

            If version.Equals(New System.Version("1.0.0.0")) Then

            End If

            Return version
        End Function
    End Class
End Namespace
