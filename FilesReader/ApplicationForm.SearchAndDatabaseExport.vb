' Walks a folder tree, writes one semicolon-separated line of file details per file to the
' all-documents file and hands every file to AnalyseFile, then loads the collected results into a
' SQL Server database. RecursiveSearch fills the fields _fileObjects, _docCounter and the file
' named by _allDocumentFiles. DatabaseExport refuses to run unless that file exists, so a search
' must come before an export. Both methods, and the shared AddError, append failures to the file
' named by _errorFilename, so one error file gathers problems from scanning and exporting alike.
' IsSolidworksFile classifies a path by its name alone and never opens the file.
Option Explicit On

Imports System.Drawing.Printing
Imports System.Text
Imports System.IO
Imports SOLROTIA.FrameWork.Common
Imports SolidWorks.Interop.swdocumentmgr
Imports Microsoft.Win32

Partial Public Class ApplicationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends one "filename;ErrorText" line to the shared error file; unlike the lines built in
    ''' RecursiveSearch, neither field is wrapped in quotes.
    ''' </summary>
    Public Shared Sub AddError(ByVal filename as System.String, ByVal ErrorText as System.String)
        FileHandler.WriteASCIIFileUTF8(ApplicationForm._errorFilename, True, filename & ";" & ErrorText)
    End Sub

    ''' <summary>
    ''' Matches on the name only, case-insensitively. "BRACKET_SLDPRT" is accepted by the suffix
    ''' test even though it has no dot. "a.sldprt" gives the extension ".sldprt", which upper-cases
    ''' to ".SLDPRT" and matches. "a.txt" returns False.
    ''' </summary>
    Public Function IsSolidworksFile(ByVal solidworksFilename As String) As Boolean

        If (solidworksFilename.ToUpper.EndsWith("_SLDPRT") Or solidworksFilename.ToUpper.EndsWith("_SLDASM") Or solidworksFilename.ToUpper.EndsWith("_SLDDRW")) Then Return True

        Select Case UCase(System.IO.Path.GetExtension(solidworksFilename))
            Case ".SLDDRW", ".SLDASM", ".SLDPRT", ".PRT", ".ASM", ".DRW"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Despite its name, this does not recurse; a single AllDirectories enumeration lists the whole
    ''' tree up front and the loop handles each entry in turn. It returns True once the loop
    ''' finishes. If the enumeration itself throws, the error is logged and the function falls out
    ''' without a Return, giving the default False.
    ''' </summary>
    Private Function RecursiveSearch(ByVal path As String, ByVal arrFiles As ArrayList(), ByVal mainFolder As String, ByVal supportedExtensions As List(Of String), ByVal supportedNames As List(Of String)) As Boolean
        Dim rowCounter As Integer
        Dim directory As New DirectoryInfo(path)

        ' Resetting here makes the progress count and percentage restart for each search.
        _docCounter = 0
        Dim errors As String = ""
        Dim setFolder As String
        ' Late-bound COM object, so the FolderExists call below is resolved at run time.
        Dim myFSO = CreateObject("Scripting.FileSystemObject")

        Try
            ' Holds directories as well as files, and its Count sets the progress maximum and the
            ' "/ total" in the log.
            _fileObjects = (From fsi In directory.GetFileSystemInfos("*.*", SearchOption.AllDirectories) Select fsi).ToList
            ' Only files are grouped, keyed by bare name without path, and only names seen at
            ' least twice are kept. This list feeds the duplicate flag written for each file.
            Dim duplicateNames = (From fsi In directory.GetFiles("*.*", SearchOption.AllDirectories) Order By fsi.Name Group fsi By Name = fsi.Name Into newGroup = Group Where newGroup.Count >= 2).ToList()

            'Get Count of files
            rowCounter = _fileObjects.Count

            ctrlProgress.Minimum = 0
            ctrlProgress.Maximum = _fileObjects.Count
            For Each filesearchResult As FileSystemInfo In _fileObjects
                Try
                    ' Directory entries only update the window title; they get no CSV line, no
                    ' progress step and no AnalyseFile call.
                    If myFSO.FolderExists(filesearchResult.FullName) Then
                        Me.Text = "FilesReader: Reading Directory..." & filesearchResult.FullName
                    Else

                        If chkGetAllFileInformation.Checked Then
                            ' A second guard that skips entries whose attributes are exactly
                            ' Directory or Directory plus Archive.
                            If Not (filesearchResult.Attributes = FileAttributes.Directory Or filesearchResult.Attributes = (FileAttributes.Directory Or FileAttributes.Archive)) Then
                                Try
                                    ' Turns the directory path into one quoted field per folder
                                    ' level. For example, C:\Data\Parts becomes
                                    ' "C:";"Data";"Parts" and ends the line.
                                    setFolder = """" & Replace(System.IO.Path.GetDirectoryName(filesearchResult.FullName), "\", """;""") & """"
                                    Dim fi As New System.IO.FileInfo(filesearchResult.FullName)
                                    Dim allFilesLine As New StringBuilder

                                    ' Field order here mirrors the leading columns of
                                    ' FilesReader_Files as created in DatabaseExport. Those
                                    ' columns run from Fullfilename, Path, Filename and Extension
                                    ' through Comment, followed by Dir01 to Dir20.
                                    allFilesLine.Append("""" & filesearchResult.FullName & """" & ";")
                                    allFilesLine.Append("""" & System.IO.Path.GetDirectoryName(filesearchResult.FullName) & """" & ";")
                                    allFilesLine.Append("""" & filesearchResult.Name & """" & ";")
                                    allFilesLine.Append("""" & filesearchResult.Extension & """" & ";")
                                    allFilesLine.Append("""" & fi.Length & """" & ";")
                                    allFilesLine.Append("""" & filesearchResult.CreationTime & """" & ";")
                                    allFilesLine.Append("""" & filesearchResult.LastWriteTime & """" & ";")
                                    allFilesLine.Append("""" & filesearchResult.LastAccessTime & """" & ";")
                                    ' This is the runtime hash code of the FileSystemInfo object;
                                    ' the file's contents are not read.
                                    allFilesLine.Append("""" & filesearchResult.GetHashCode & """" & ";")
                                    ' Writes "1" when any other file in the tree has the same
                                    ' name. For example, two bolt.sldprt files in different
                                    ' subfolders both get "1".
                                    allFilesLine.Append("""" & IIf(duplicateNames.Exists(Function(e) e.Name = filesearchResult.Name), "1", "0") & """" & ";")
                                    ' The check's result fills the Error_Flag position, and
                                    ' whatever errors holds afterwards fills the Comment position.
                                    allFilesLine.Append("""" & EXPERIENCE.FilenameCheck(filesearchResult.Name, errors) & """" & ";")
                                    allFilesLine.Append("""" & errors & """" & ";")
                                    allFilesLine.Append(setFolder)

                                    FileHandler.WriteASCIIFileUTF8(_allDocumentFiles, True, allFilesLine.ToString)
                                Catch ex As Exception
                                    Log("ERROR;" & ex.ToString, False, _ShowInfo)
                                    FileHandler.WriteASCIIFileUTF8(_errorFilename, True, "ERROR;" & ex.ToString)
                                End Try
                            End If
                        End If

                        ' Only files advance the counter, so it can finish below the Maximum set
                        ' from the full entry count.
                        Me._docCounter += 1
                        ctrlProgress.Value = Me._docCounter
                        ' Math.Round rounds halves to even. With 50 of 400 done, 12.5 becomes 12,
                        ' giving "(50 / 400)  12 %".
                        Dim percentageDone As String = "(" & CStr(Me._docCounter) & " / " & CStr(Me._fileObjects.Count) & ")  " & CStr(System.Math.Round((Me._docCounter / Me._fileObjects.Count) * 100, 0)) & " %"
                        ' Text is drawn directly onto the progress bar each step, roughly centred
                        ' by the fixed offsets.
                        Using g = ctrlProgress.CreateGraphics, f As New Font("Arial", 8, FontStyle.Regular)
                            g.DrawString(percentageDone, f, Brushes.Black, New PointF(ctrlProgress.Width / 2 - 10, ctrlProgress.Height / 2 - 7))
                        End Using

                        Log("----------------------------------------------------------------------------", True, Me._ShowInfo)
                        ' Format pads to five digits, so 7 of 123 logs as "(00007/00123)".
                        Log("(" + Format(_docCounter, "00000") + "/" + Format(rowCounter, "00000") + ") " + filesearchResult.FullName, True, Me._ShowInfo)

                        ' Runs for every file whether or not the all-file information option is
                        ' checked.
                        AnalyseFile(filesearchResult.FullName, arrFiles, mainFolder)
                    End If
                Catch ex As Exception
                    Log("ERROR;" & ex.ToString, False, _ShowInfo)
                    FileHandler.WriteASCIIFileUTF8(_errorFilename, True, "ERROR;" & ex.ToString)
                End Try

            Next
            Return True
        Catch ex As Exception
            Log("ERROR;" & ex.ToString, False, _ShowInfo)
            FileHandler.WriteASCIIFileUTF8(_errorFilename, True, "ERROR;" & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Gathers the exported file names of each ticked CAD system, validates the connection inputs,
    ''' creates any missing tables, then runs one DatabaseExportClass pass per system. Any Execute
    ''' returning -2 aborts the whole export at once, leaving the statements already run in effect.
    ''' </summary>
    Private Sub DatabaseExport()

        Dim sqlstring As System.String
        ' The five lists are filled in step, so one index picks the same CAD system's files across
        ' them. Inventor and Solid Edge write no revision-table or configuration file: "" there.
        Dim sqlFiles As New List(Of String)
        Dim sqlRef As New List(Of String)
        Dim sqlVersion As New List(Of String)
        Dim sqlRevision As New List(Of String)
        Dim sqlConf As New List(Of String)

        ' The order SolidWorks, Inventor, Solid Edge fixes which pass handles which system.
        If chkSWXImport.Checked Then
            sqlFiles.Add(Me._propertiesFilename)
            sqlRef.Add(Me._referencesFilename)
            sqlVersion.Add(Me._versionFilename)
            sqlRevision.Add(Me._revisiontableFilename)
            sqlConf.Add(Me._configurationsFilename)
        End If

        If chkInvImport.Checked Then
            sqlFiles.Add(Me._propertiesFilenameInventor)
            sqlRef.Add(Me._referencesFilenameInventor)
            sqlVersion.Add(Me._versionFilenameInventor)
            sqlRevision.Add("")
            sqlConf.Add("")
        End If

        If chkSEImport.Checked Then
            sqlFiles.Add(Me._propertiesFilenameSolidedge)
            sqlRef.Add(Me._referencesFilenameSolidedge)
            sqlVersion.Add(Me._versionFilenameSolidedge)
            sqlRevision.Add("")
            sqlConf.Add("")
        End If

        ' Writes a blank line to the log before export begins.
        Log("", True, True)

        If String.IsNullOrEmpty(Me.txtSqlServer.Text) Then
            MsgBox("SQL Server is empty", MsgBoxStyle.Critical)
            Me.txtSqlServer.Focus()
            Exit Sub
        End If
        If String.IsNullOrEmpty(Me.cboSqlDatabase.Text) Then
            MsgBox("SQL Database is empty", MsgBoxStyle.Critical)
            Me.cboSqlDatabase.Focus()
            Exit Sub
        End If
        ' A password is never required, and a user name is only required when integrated security
        ' is off.
        If Not Me.chkSqlIntegratedSecurity.Checked AndAlso String.IsNullOrEmpty(Me.txtSqlUser.Text) Then
            MsgBox("SQL User is empty", MsgBoxStyle.Critical)
            Me.txtSqlUser.Focus()
            Exit Sub
        End If

        Dim dbUtil As New SqlUtil(Me.txtSqlServer.Text, Me.cboSqlDatabase.Text, Me.txtSqlUser.Text, Me.txtSqlPassword.Text, Me.chkSqlIntegratedSecurity.Checked)

        ' With no connection there is nothing to run, so the export stops silently here.
        If dbUtil.Connection Is Nothing Then Exit Sub

        ' Creates the job table only when it is missing, with JOB_STATE defaulting to 0 for new
        ' rows.
        sqlstring = "If Not EXISTS(SELECT * FROM sysobjects WHERE name='JobList' and xtype='U') BEGIN  CREATE TABLE [dbo].[JOBLIST](      [JOB_ID] [Int] IDENTITY(1, 1) Not NULL,  " & vbTab & "[JOB_TYP] [nvarchar](50) NULL,      [JOB_NAME] [nvarchar](50) NULL,      [JOB_PARAMETER] [Text] NULL,      [JOB_RETCODE] [nvarchar](50) NULL,      [JOB_GETDATE] [nvarchar](50) NULL,      [JOB_GETTIME] [nvarchar](50) NULL,      [JOB_RUNDATE] [nvarchar](50) NULL,      [JOB_RUNTIME] [nvarchar](50) NULL,      [JOB_CLOSEDATE] [nvarchar](50) NULL,      [JOB_CLOSETIME] [nvarchar](50) NULL,      [JOB_FROMUSER] [nvarchar](50) NULL,      [JOB_FROMMACHINE] [nvarchar](50) NULL,      [JOB_STATE] [Int] NULL,      [JOB_PRIORITY] [Int] NULL,   Constraint [PK_JOBLIST] PRIMARY KEY NONCLUSTERED   (  " & vbTab & "[JOB_ID] Asc  )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON, OPTIMIZE_FOR_SEQUENTIAL_KEY = OFF) ON [PRIMARY]  ) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]          ALTER TABLE [dbo].[JOBLIST] ADD  DEFAULT ((0)) FOR [JOB_STATE]  END"

        If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

        ' This file is written by RecursiveSearch only when the all-file information option is
        ' checked; without it the export stops here.
        If Not File.Exists(Me._allDocumentFiles) Then
            MsgBox(String.Format("The file ""{0}"" for All Documents does Not exists.", Me._allDocumentFiles), MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Dir01 to Dir20 give room for twenty folder-level fields, matching the per-folder fields
        ' appended at the end of each all-documents line.
        sqlstring = "If Not EXISTS(SELECT * FROM sysobjects WHERE name='FilesReader_Files' and xtype='U')       CREATE TABLE FilesReader_Files (            Fullfilename varchar(max) Not null,            Path varchar(max) Not null,            Filename varchar(255) Not null,            Extension varchar(25)  Not null,            FileSize varchar(20)  null,           Creationdate datetime null,           Last_Modificationdate datetime null,           Last_Accessdate datetime null,           Hashcode varchar(50)  null,            Douplicate_Filename varchar(1)  null,            Error_Flag varchar(1) null,            Comment varchar(1024)  null,            Dir01 varchar(max)  null,            Dir02 varchar(max)  null,            Dir03 varchar(max)  null,            Dir04 varchar(max)  null,            Dir05 varchar(max)  null,            Dir06 varchar(max)  null,            Dir07 varchar(max)  null,            Dir08 varchar(max)  null,            Dir09 varchar(max)  null,            Dir10 varchar(max)  null,            Dir11 varchar(max)  null,            Dir12 varchar(max)  null,            Dir13 varchar(max)  null,            Dir14 varchar(max)  null,            Dir15 varchar(max)  null,            Dir16 varchar(max)  null,            Dir17 varchar(max)  null,            Dir18 varchar(max)  null,            Dir19 varchar(max)  null,            Dir20 varchar(max)  null,            Level int  null,            [ID] [Int] IDENTITY(1, 1) Not NULL,       CONSTRAINT [PK_FilesReader_Files] PRIMARY KEY CLUSTERED          (          [ID] ASC          )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON, OPTIMIZE_FOR_SEQUENTIAL_KEY = OFF) ON [PRIMARY]          ) ON [PRIMARY] "

        If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

        ' Only the properties files are checked for existence. The first missing one stops the
        ' export before any table is emptied.
        For index As Integer = 0 To sqlFiles.Count - 1

            If Not File.Exists(sqlFiles(index)) Then
                MsgBox(String.Format("The file ""{0}"" For References does Not exists.", sqlFiles(index)), MsgBoxStyle.Critical)
                Exit Sub
            End If

        Next

        ' Stops when this check on the connection settings returns False.
        If Not DbCheckOrCreate(False, SOLROTIA.FrameWork.Common.SOLROTIATools.Database.SolrotiaTool.TempDb,
                        txtSqlServer.Text, cboSqlDatabase.Text, chkSqlIntegratedSecurity.Checked, txtSqlUser.Text, txtSqlPassword.Text) Then Exit Sub

        ' ParentChild is emptied once, so it gathers the references of this export's passes only;
        ' MetaData is emptied on each pass, as each pass inserts every selected system's documents.
        sqlstring = "DELETE FROM ParentChild"

        If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

        For index As Integer = 0 To sqlFiles.Count - 1

            ' A fresh exporter is created for each pass, so no state carries from one system's
            ' pass to the next.
            Dim export As New DatabaseExportClass(_ShowInfo)

            ' These IF NOT EXISTS guards make the create statements no-ops after the first pass.
            sqlstring = "If Not EXISTS(SELECT * FROM sysobjects WHERE name='FilesReader_Properties' and xtype='U')       CREATE TABLE FilesReader_Properties (            Fullfilename varchar(max) Not null,            VariableName varchar(255) Not null,            Configurationname varchar(255) Not null,            VariableValue varchar(1024)  null,            Error_Flag int null ,           Comment varchar(1024) null ,            [ID] [Int] IDENTITY(1, 1) Not NULL,  CONSTRAINT [PK_FilesReader_Properties] PRIMARY KEY CLUSTERED   (  [ID] ASC  )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON, OPTIMIZE_FOR_SEQUENTIAL_KEY = OFF) ON [PRIMARY]  ) On [PRIMARY] "

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub


            sqlstring = "If Not EXISTS(Select * FROM sysobjects WHERE name='FilesReader_Versions' and xtype='U')       CREATE TABLE FilesReader_Versions (            Fullfilename varchar(max) Not null,            Version varchar(50) Not null ,            [ID] [Int] IDENTITY(1, 1) Not NULL,  CONSTRAINT [PK_FilesReader_Versions] PRIMARY KEY CLUSTERED   (  [ID] ASC  )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON, OPTIMIZE_FOR_SEQUENTIAL_KEY = OFF) ON [PRIMARY]  ) On [PRIMARY] "

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            sqlstring = "If Not EXISTS(Select * FROM sysobjects WHERE name='FilesReader_References' and xtype='U')       CREATE TABLE FilesReader_References (            FullParentFilename varchar(max) Not null,            FullChildFilename varchar(max) Not null,            ReferenceStatus varchar(255) null,            ReferenceType varchar(255) null,            ModificationDate datetime null,            Existing varchar(1) null,            [ID] [Int] IDENTITY(1, 1) Not NULL,         CONSTRAINT [PK_FilesReader_References] PRIMARY KEY CLUSTERED              (              [ID] ASC              )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON, OPTIMIZE_FOR_SEQUENTIAL_KEY = OFF) ON [PRIMARY]              ) ON [PRIMARY] "

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            sqlstring = "If Not EXISTS(SELECT * FROM sysobjects WHERE name='FilesReader_Configurations' and xtype='U')       CREATE TABLE FilesReader_Configurations (            FullFilename varchar(max) Not null,            ConfigurationName varchar(255) Not null,            ShowChildComponentsInBOM varchar(255) null,            Error_Flag int null ,            Comment varchar(1024) null,            [ID] [Int] IDENTITY(1, 1) Not NULL, CONSTRAINT [PK_FilesReader_Configurations] PRIMARY KEY CLUSTERED  ( [ID] ASC )With (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = On, ALLOW_PAGE_LOCKS = On, OPTIMIZE_FOR_SEQUENTIAL_KEY = OFF) On [PRIMARY] ) ON [PRIMARY] "

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            sqlstring = "If Not EXISTS(Select * FROM sysobjects WHERE name='FilesReader_RevisionTable' and xtype='U')       CREATE TABLE FilesReader_RevisionTable (            FullFilename varchar(max) Not null,            Columnname varchar(255) Not null,            [ID] [Int] IDENTITY(1, 1) Not NULL, CONSTRAINT [PK_FilesReader_RevisionTable] PRIMARY KEY CLUSTERED  ( [ID] ASC )With (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = On, ALLOW_PAGE_LOCKS = On, OPTIMIZE_FOR_SEQUENTIAL_KEY = OFF) On [PRIMARY] ) ON [PRIMARY] "

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            ' The format text has no placeholder, so the extra argument is ignored and the
            ' statement runs unchanged.
            sqlstring = String.Format("DELETE FROM FilesReader_Files", "{SOLROTIAFilesReader}")

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            ' Every FilesReader_ table is emptied at the start of each pass, before that pass's
            ' export call.
            Log("DELETE FilesReader_Properties")

            sqlstring = String.Format("DELETE FROM FilesReader_Properties ")

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            Log("DELETE FilesReader_Versions")

            sqlstring = String.Format("DELETE FROM FilesReader_Versions ")

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            Log("DELETE FilesReader_Configurations")

            sqlstring = String.Format("DELETE FROM FilesReader_Configurations ")

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            Log("DELETE FilesReader_References")

            sqlstring = String.Format("DELETE FROM FilesReader_References ")

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            Log("DELETE FilesReader_RevisionTable")

            sqlstring = String.Format("DELETE FROM FilesReader_RevisionTable ")

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            Log("DELETE MetaData")

            sqlstring = "DELETE FROM MetaData"

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            ' SQL Server will not alter a column that belongs to a primary key, so the key on
            ' MetaData is dropped before DPSGUID is changed and restored afterwards. On the next
            ' pass the restored key is dropped again.
            sqlstring = "ALTER TABLE [dbo].[MetaData] DROP CONSTRAINT [PK_MetaData] WITH ( ONLINE = OFF )"

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            sqlstring = "alter table Metadata ALTER COLUMN  DPSGUID nvarchar(1000) NOT NULL "

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            ' Rebuilds the key over GUID and DPSGUID, but only when no key of that name exists.
            sqlstring = "If NOT EXISTS(Select * FROM sysobjects WHERE name='PK_MetaData' and xtype='PK')ALTER TABLE [dbo].[MetaData] ADD  CONSTRAINT [PK_MetaData] PRIMARY KEY CLUSTERED (" & vbTab & "[GUID] ASC," & vbTab & "[DPSGUID] ASC) WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, IGNORE_DUP_KEY = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON, OPTIMIZE_FOR_SEQUENTIAL_KEY = OFF) ON [PRIMARY]"

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            ' Both ParentChild GUID columns are widened to unlimited length and made non-nullable
            ' on every pass.
            sqlstring = "alter table ParentChild ALTER COLUMN  DPSGUIDParent nvarchar(max) NOT NULL "

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            sqlstring = "alter table ParentChild ALTER COLUMN  DPSGUIDChild nvarchar(max) NOT NULL"

            If dbUtil.Execute(sqlstring) = -2 Then Exit Sub

            ' One index picks the same system's properties, references, version, revision-table
            ' and configuration files. The shared all-documents file, error file and
            ' circular-reference settings go to every pass.
            export.DatabaseExport(Me, dbUtil, Me._allDocumentFiles, sqlFiles(index), sqlRef(index), sqlVersion(index), sqlRevision(index), sqlConf(index), Me.chkLogCircularReferences.Checked, Me._logCircularReferences, _errorFilename)

        Next


    End Sub
End Class
