Imports CDBNETCL

Namespace SOLROTIATools.Tablescheck
    Friend Class Swood
        Implements ITablesCheck
        Private _SolrotiaSettingsName As String = "Table_Version_SWOOD"
        Public ReadOnly Property SolrotiaSettingsName() As String Implements ITablesCheck.SolrotiaSettingsName
            Get
                Return _SolrotiaSettingsName
            End Get
        End Property

        Private _Tool As Database.SolrotiaTool = Database.SolrotiaTool.Swood
        Public ReadOnly Property Tool() As Database.SolrotiaTool Implements ITablesCheck.Tool
            Get
                Return _Tool
            End Get
        End Property
        Public Function MainTablesExists(ByVal sqlUtil As SqlUtil, ByRef returnError As System.Exception) As Boolean Implements ITablesCheck.MainTablesExists
            ' The table name carries its own single quotes, the same form TempDb uses for its
            ' names.
            Dim tables As List(Of String) = New String() {"'SWOOD_ID'"}.ToList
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

                m_Sql = "IF OBJECT_ID (N'SWOOD_ID', N'U') IS NULL  
                       BEGIN
                       CREATE TABLE [dbo].[SWOOD_ID](
                          [ID] [int] IDENTITY(1,1) NOT NULL, 
                          [ItemNumber] [nvarchar](50) NULL, 
                          [Matchcode] [nvarchar](50) NULL,
                          [Description] [nvarchar](4000) NULL,
                          CONSTRAINT [PK_SWOOD_ID] PRIMARY KEY NONCLUSTERED ([ID] ASC) 
                           WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY])
                           ON [PRIMARY] 
                       END "
                sqlUtil.Execute(m_Sql, m_Error)
                If m_Error IsNot Nothing Then
                    returnError = m_Error
                    Return version
                End If

                ' Reached only when Execute left m_Error as Nothing.
                version = New System.Version("1.0.0.0")
            End If

            Return version


        End Function
    End Class

End Namespace
