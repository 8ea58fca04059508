Imports SOLROTIA.FrameWork.Common.SOLROTIATools

Namespace SOLROTIATools.Tablescheck
    ''' <summary>
    ''' Table check for BomViewer, covering the BomViewer_Settings table.
    ''' </summary>
    Friend Class BomViewer
        Implements ITablesCheck

        Private _SolrotiaSettingsName As String = "Table_Version_BomViewer"
        Private _Tool As Database.SolrotiaTool = Database.SolrotiaTool.BomViewer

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

        Public Function MainTablesExists(sqlUtil As Common.SOLROTIATools.SqlUtil, ByRef returnError As System.Exception) _
            As Boolean Implements ITablesCheck.MainTablesExists
            Dim tableNameList As List(Of String) = {"'BomViewer_Settings'"}.ToList

            Return sqlUtil.TablesExists(tableNameList, returnError)
        End Function

        Public Function TableCheck(sqlUtil As Common.SOLROTIATools.SqlUtil, version As System.Version, ByRef returnError As System.Exception) _
            As System.Version Implements ITablesCheck.TableCheck
            Dim sqlstr As String
            Dim lastError As System.Exception = Nothing

            Select Case version
                'Table create, must be increment here
                Case Is = Nothing
                    version = New Version(0, 0, 0, 0)
            End Select

            'Add version checks on the end
            If version.Equals(New Version(0, 0, 0, 0)) Then
                ' The OBJECT_ID guard leaves an existing table untouched, so a rerun is harmless.
                sqlstr = "IF OBJECT_ID (N'BomViewer_Settings', N'U') IS NULL " & _
                         " BEGIN" & _
                         "   CREATE TABLE [dbo].[BomViewer_Settings](" & _
                         "     [GUID] [varchar](50) NOT NULL," & _
                         "     [Data] [text] NULL," & _
                         "     CONSTRAINT [PK_BomViewer_Settings] PRIMARY KEY CLUSTERED ([GUID] ASC) " & _
                         "      WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY])" & _
                         "       ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] END "

                sqlUtil.Execute(sqlstr, lastError)
                ' Execute reports failure only through lastError, so this check decides whether
                ' the version may advance.
                If lastError IsNot Nothing Then
                    returnError = lastError
                    Return version
                End If


                version = New Version("1.0.0.0")
            End If

            Return version
        End Function
    End Class
End Namespace
