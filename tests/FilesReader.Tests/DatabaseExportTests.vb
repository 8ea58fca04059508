Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports FilesReader
Imports SOLROTIA.FrameWork.Common.SOLROTIATools

''' <summary>
''' The CSV export of SOLIDWORKS stand-in documents in a temp folder (an assembly tree with a
''' drawing, and two assemblies that hold each other), with the window's output paths moved there,
''' and the window's connection fields set to the SQL Server stand-in that .ci/run starts
''' (SQLSERVER_STANDIN, SQLSERVER_STANDIN_USER, SQLSERVER_STANDIN_PASSWORD).
''' </summary>
Public Class DatabaseWindow
    Implements IDisposable

    ''' <summary>
    ''' Each connection setting is read from its environment variable, and the literal after If is
    ''' used only when that variable is unset. Query, NewDatabase and Dispose all connect with these
    ''' shared values.
    ''' </summary>
    Public Shared ReadOnly Server As String = If(Environment.GetEnvironmentVariable("SQLSERVER_STANDIN"), "127.0.0.1,14330")
    Public Shared ReadOnly User As String = If(Environment.GetEnvironmentVariable("SQLSERVER_STANDIN_USER"), "sa")
    Public Shared ReadOnly Password As String = If(Environment.GetEnvironmentVariable("SQLSERVER_STANDIN_PASSWORD"), "Stand-in1")
    ''' <summary>
    ''' A fresh GUID in the name keeps each fixture's folder apart from every other run. Dispose
    ''' deletes this folder with everything beneath it.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dbexport-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Scan and Out are created while the fields initialize, so both exist before the constructor
    ''' body writes documents into Scan.
    ''' </summary>
    Public ReadOnly Scan As String = Directory.CreateDirectory(Path.Combine(Root, "scan")).FullName
    Public ReadOnly Out As String = Directory.CreateDirectory(Path.Combine(Root, "out")).FullName
    ''' <summary>
    ''' Every test that uses this fixture drives this one window. Checkbox and text settings that a
    ''' test changes therefore stay in force for the tests that run after it.
    ''' </summary>
    Public ReadOnly Form As New ApplicationForm()
    ''' <summary>
    ''' Names of the databases that NewDatabase created or Track recorded. Dispose drops each of
    ''' them.
    ''' </summary>
    Private ReadOnly _databases As New List(Of String)

    Public Sub New()
        ' Top holds Sub and Inner, Sub holds Inner; the drawing shows Top; LoopA and LoopB hold each other.
        Doc(Scan, "Top.SLDASM", "Sub.SLDASM", "Inner.SLDASM", "Bolt.SLDPRT")
        ' Inner is held by Top and by Sub, so it must land a level below both of them. The
        ' expected levels are Top 1, Sub 2 and Inner 3, not 2.
        Doc(Scan, "Sub.SLDASM", "Inner.SLDASM", "Plate.SLDPRT")
        Doc(Scan, "Inner.SLDASM", "Bolt.SLDPRT")
        Doc(Scan, "Top.SLDDRW", "Top.SLDASM")
        Doc(Scan, "LoopA.SLDASM", "LoopB.SLDASM")
        Doc(Scan, "LoopB.SLDASM", "LoopA.SLDASM")
        ' The parts reference nothing, but they are still written as files so that the scan lists
        ' them as documents.
        Doc(Scan, "Bolt.SLDPRT") : Doc(Scan, "Plate.SLDPRT")
        Global.FilesReader.My.MySettings.Default.ScanPath = Scan
        Form.Show()
        WriteOutputsTo(Form, Out)
        ' Inventor and Solid Edge are read too; Scan holds SOLIDWORKS documents only.
        Dim checked = {"chkSOLIDWORKS", "chkSWParts", "chkSWAssemblies", "chkSWDrawings", "chkWithReferences", "chkWithDocVersion", "chkWithDocProperties",
                       "chkGetAllConfigurationnames", "chkSWDrawingsRevisionTable", "chkInventor", "chkWithReferencesInventor", "chkWithDocPropertiesInventor",
                       "chkWithDocVersionInventor", "chkSolidEdge", "chkWithPropertiesSolidEdge", "chkWithReferencesSolidEdge"}
        ' Builds the checked names plus four more, and sets each box to whether its name is in
        ' checked. The four extra boxes therefore end up unticked.
        For Each name In checked.Concat({"chkWithReferencesAndConfigurations", "chkWithDocCutListItems", "chkExtractBitmap", "chkSWForUpgradePool"})
            Ctl(Of CheckBox)(Form, name).Checked = checked.Contains(name)
        Next
        ' Runs one CSV export of Scan, so Out holds the CSV files and logs before any database
        ' test loads them.
        StartOn("tpCsvExport")
        Ctl(Of TextBox)(Form, "txtSqlServer").Text = Server
        Ctl(Of TextBox)(Form, "txtSqlUser").Text = User
        Ctl(Of TextBox)(Form, "txtSqlPassword").Text = Password
        Ctl(Of CheckBox)(Form, "chkSqlIntegratedSecurity").Checked = False
        ' By default only the chkSWXImport pass runs. WithScanOf brings back this same state after
        ' each test that changes it.
        Form.chkSWXImport.Checked = True : Form.chkInvImport.Checked = False : Form.chkSEImport.Checked = False
    End Sub

    ''' <summary>A SOLIDWORKS stand-in document with its external references (in the same folder).</summary>
    Public Shared Sub Doc(folder As String, name As String, ParamArray references As String())
        ' Each file gets three header lines, then three lines per reference, and each reference
        ' names a file in the same folder. For example, Sub.SLDASM with two references is written
        ' as 3 + 6 = 9 lines.
        File.WriteAllLines(Path.Combine(folder, name), {"CAD STAND-IN DOCUMENT", "[Document]", "version=14000"}.Concat(
                           references.SelectMany(Function(r) {"[ExternalReference]", "file=" & r, "modified=2024-05-01 10:00:00"})))
    End Sub

    ''' <summary>
    ''' The CSV export of a new folder that make fills, then act; after it the CSV export of Scan
    ''' again, with the SOLIDWORKS import alone, as the other tests expect.
    ''' </summary>
    Public Sub WithScanOf(make As Action(Of String), act As Action)
        ' The folder is created under Root, so Dispose removes it along with the rest.
        Dim folder = Directory.CreateDirectory(Path.Combine(Root, Guid.NewGuid().ToString("N"))).FullName
        ' make runs before the Try, so the restore in Finally is reached only once make has
        ' returned.
        make(folder)
        Try
            ScanFolder(folder)
            act()
        Finally
            ' The import boxes are reset before the rescan, because act may have switched systems.
            ' Later tests expect Scan's output from the chkSWXImport pass alone.
            Form.chkSWXImport.Checked = True : Form.chkInvImport.Checked = False : Form.chkSEImport.Checked = False
            ' Scanning Scan again rewrites Out, replacing the CSV files and logs that the scan of
            ' folder left there.
            ScanFolder(Scan)
        End Try
    End Sub

    Private Sub ScanFolder(folder As String)
        ' Sets the window's private _folderName field by reflection, so the next CSV export reads
        ' folder instead of the folder the window had.
        GetType(ApplicationForm).GetField("_folderName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Form, folder)
        ' The timer is armed before Start because the CSV export asks whether to overwrite the
        ' last log files (as the first test checks), and the timer answers Yes.
        Answer(DialogResult.Yes)
        StartOn("tpCsvExport")
    End Sub

    Public Sub StartOn(tab As String)
        ' Start is one button shared by the tabs, so the tab selected here decides which export
        ' the click runs.
        Form.CtrlTab.SelectedTab = Form.CtrlTab.TabPages(tab)
        Ctl(Of Button)(Form, "btoStart").PerformClick()
    End Sub

    ''' <summary>Selects a database in the tab's box and runs the Database Export tab's Start.</summary>
    Public Sub ExportTo(database As String)
        ' Setting Text needs no list fetched from the server, so any name can be tried, including
        ' "", as StartRefusesEmptyFieldsAndAMissingFileList does.
        Ctl(Of ComboBox)(Form, "cboSqlDatabase").Text = database
        StartOn("tpDatabaseExport")
    End Sub

    ''' <summary>A new empty database on the stand-in (or the tables of a tool), dropped at the end.</summary>
    Public Function NewDatabase(Optional tool As Database.SolrotiaTool = Database.SolrotiaTool.None) As String
        ' The name is "fr_" plus the first eight hex digits of a GUID. ex receives any error that
        ' Create reports.
        Dim name = "fr_" & Guid.NewGuid().ToString("N").Substring(0, 8), ex As Exception = Nothing
        ' The test stops here unless Create returns Result.Ok.
        Assert.Equal(Database.Result.Ok, Database.Create(Server, name, False, User, Password, tool, ex))
        ' The name is tracked before it is returned, so Dispose drops the database even if the
        ' test using it fails.
        Return Track(name)
    End Function

    ''' <summary>
    ''' Also records databases that the window creates by itself, such as those made through
    ''' "&lt;New database&gt;", so Dispose drops them too.
    ''' </summary>
    Public Function Track(name As String) As String
        _databases.Add(name)
        Return name
    End Function

    ''' <summary>A new database exported to once; the first check asks for MetaData and ParentChild.</summary>
    Public Function Exported() As String
        Dim db = NewDatabase()
        ' Armed before ExportTo, so the timer is already polling when the question appears during
        ' Start.
        Dim asked = Answer(DialogResult.Yes)
        ExportTo(db)
        ' A new database has none of the export's tables, so exactly one box must ask to create
        ' them.
        Assert.Equal({"The tables do not exist. Create them?"}, asked)
        Return db
    End Function

    Public Shared Function Query(database As String, sql As String) As DataTable
        Dim table As New DataTable()
        ' Each call builds its own SQL-login connection string. Fill opens and closes the
        ' connection itself, and Using disposes the adapter.
        Using a As New SqlDataAdapter(sql, $"Data Source={Server};Initial Catalog={database};User ID={User};Password={Password}")
            a.Fill(table)
        End Using
        Return table
    End Function

    ''' <summary>Answers the next message boxes in turn; the list holds their texts.</summary>
    Public Shared Function Answer(ParamArray results As DialogResult()) As List(Of String)
        ' This is the Windows Forms timer, so its Tick runs on the UI thread every 200 ms. That
        ' lets it run while a modal message box pumps messages.
        Dim texts As New List(Of String), t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' A box counts only while its DialogResult is still None, so a box
                               ' that has been answered but not yet closed is not taken twice.
                               Dim m = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "MessageBoxForm" AndAlso x.DialogResult = DialogResult.None)
                               If m Is Nothing Then Return
                               texts.Add(MessageText(m))
                               ' The n-th box found gets results(n - 1). With results Yes, No, the
                               ' first box gets Yes and the second gets No.
                               m.DialogResult = results(texts.Count - 1)
                               ' After the last expected answer the timer stops. If fewer boxes
                               ' appear, it keeps polling and the list stays short, which the
                               ' caller's assertion then shows.
                               If texts.Count = results.Length Then t.Stop()
                           End Sub
        t.Start()
        ' The timer fills the list later, so callers read it only after the actions that raise the
        ' boxes.
        Return texts
    End Function

    Public Function CsvRows(name As String) As Integer
        ' Counts every line but the first, which is the number of rows a table should hold when
        ' the CSV starts with a header line.
        Return File.ReadAllLines(Path.Combine(Out, name)).Length - 1
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        Dim ex As Exception = Nothing
        For Each name In _databases
            ' Drop reports errors through ex instead of stopping the loop. This matters when a
            ' test has already dropped a tracked database, as AListedNameAGoneDatabase... does.
            Database.Drop(Server, name, False, User, Password, ex)
            SqlConnection.ClearAllPools()
        Next
        ' The recursive delete removes Scan, Out, pool and every folder that WithScanOf made.
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>Start on the Database Export tab, on the fixture's CSV export.</summary>
<Collection("ApplicationForm")>
Public Class DatabaseExportTests
    Implements IClassFixture(Of DatabaseWindow)

    ''' <summary>
    ''' Shared fixture window. State that one test leaves in it is what the next test in the
    ''' "ApplicationForm" collection starts from.
    ''' </summary>
    Private ReadOnly _w As DatabaseWindow

    ''' <summary>Each table of the export and the CSV file it is loaded from.</summary>
    Private Shared ReadOnly Loaded As New Dictionary(Of String, String) From {
        {"FilesReader_Files", "AllDocumentFiles.csv"}, {"FilesReader_References", "SWDocReferences.csv"}, {"FilesReader_Versions", "SWDocVersions.csv"},
        {"FilesReader_Properties", "SWDocProperties.csv"}, {"FilesReader_Configurations", "SWDocConfigurations.csv"}, {"FilesReader_RevisionTable", "SWDocRevisionTable.csv"}}

    Public Sub New(window As DatabaseWindow)
        _w = window
    End Sub

    Private Shared Function Levels(database As String) As Dictionary(Of String, Object)
        ' Values stay Object so that DBNull and numbers compare as they come from the table.
        ' ToDictionary throws if a Filename appears twice.
        Return DatabaseWindow.Query(database, "SELECT Filename, Level FROM FilesReader_Files").Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r(0)), Function(r) r(1))
    End Function

    <Fact>
    Public Sub StartLoadsEveryCsvRowAndWritesTheLevelsAgainAfterTheCsvExportOverwroteItsLogs()
        Dim db = _w.Exported()
        ' The first run checks the first export. In between, a second CSV export overwrites the
        ' logs and a second database export reloads the same database, and the second run checks
        ' that result.
        For Each run In {1, 2}
            For Each pair In Loaded
                Assert.Equal(_w.CsvRows(pair.Value), DatabaseWindow.Query(db, "SELECT * FROM " & pair.Key).Rows.Count)
            Next
            ' Scan holds eight documents, and every one of them must have a non-null level after
            ' each run.
            Assert.Equal(8, Levels(db).Values.Where(Function(v) Not IsDBNull(v)).Count())
            If run = 2 Then Exit For
            Dim overwrite = DatabaseWindow.Answer(DialogResult.Yes)
            _w.StartOn("tpCsvExport")
            Assert.StartsWith("Do you want to overwrite the last logfiles?", overwrite.Single())
            ' The tables exist now, so this export asks nothing.
            _w.ExportTo(db)
        Next
    End Sub

    <Fact>
    Public Sub DrawingsGetZeroUnparentedDocuments999AndAssembliesALevelBelowAllTheirParents()
        Dim db = _w.Exported()
        ' The drawing gets 0 and both parts get 999, even though assemblies reference them. Inner
        ' gets 3 because it sits below Sub, which is at 2. The looped pair shares level 4.
        Dim expected As New Dictionary(Of String, Object) From {
            {"Top.SLDDRW", 0}, {"Bolt.SLDPRT", 999}, {"Plate.SLDPRT", 999}, {"Top.SLDASM", 1}, {"Sub.SLDASM", 2}, {"Inner.SLDASM", 3}, {"LoopA.SLDASM", 4}, {"LoopB.SLDASM", 4}}
        Assert.Equal(expected, Levels(db))
    End Sub

    <Fact>
    Public Sub ACycleTakesTheFirstLevelWithoutProgressAndIsLoggedOnlyWhenTheBoxIsOn()
        Dim log = Path.Combine(_w.Out, "CircularReferences.txt"), box = Ctl(Of CheckBox)(_w.Form, "chkLogCircularReferences")
        ' The log is deleted first, so the File.Exists check below can see only a file written by
        ' this export.
        box.Checked = False
        File.Delete(log)
        Assert.Equal(4, Levels(_w.Exported())("LoopA.SLDASM"))
        Assert.False(File.Exists(log))
        box.Checked = True
        Assert.Equal(4, Levels(_w.Exported())("LoopB.SLDASM"))
        ' Each document of the cycle gets the level and its path, from the repeated key back to it.
        Dim a = Path.Combine(_w.Scan, "LoopA.SLDASM"), b = Path.Combine(_w.Scan, "LoopB.SLDASM")
        Dim lines = File.ReadAllLines(log)
        Assert.Equal("*** List (Level: 4)***", lines(0))
        ' Both sides are sorted, so the check holds whatever order the log lines are written in.
        Assert.Equal({"", "", "DPSGUID - dpsguid", $"{a} - {a}", $"{b} - {b}", $"{a} - {a}", "", "", "DPSGUID - dpsguid", $"{b} - {b}", $"{a} - {a}", $"{b} - {b}"}.OrderBy(Function(l) l),
                     lines.Skip(1).OrderBy(Function(l) l))
    End Sub

    <Fact>
    Public Sub StartRefusesEmptyFieldsAndAMissingFileList()
        Dim server = Ctl(Of TextBox)(_w.Form, "txtSqlServer"), user = Ctl(Of TextBox)(_w.Form, "txtSqlUser"), allFiles = Path.Combine(_w.Out, "AllDocumentFiles.csv")
        Dim db = _w.NewDatabase()
        server.Text = ""
        ' Four OK answers for four error boxes, one for each refused Start below.
        Dim said = DatabaseWindow.Answer(DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK)
        _w.ExportTo(db)
        ' Each field is put back before the next case, so each Start fails only on the check meant
        ' for it.
        server.Text = DatabaseWindow.Server
        _w.ExportTo("")
        user.Text = ""
        _w.ExportTo(db)
        user.Text = DatabaseWindow.User
        ' The file list is moved away for one Start and then moved back, so later tests still find
        ' it.
        File.Move(allFiles, allFiles & ".away")
        _w.ExportTo(db)
        File.Move(allFiles & ".away", allFiles)
        Assert.Equal({"SQL Server is empty", "SQL Database is empty", "SQL User is empty", $"The file ""{allFiles}"" for All Documents does Not exists."}, said)
        ' None of the refused Starts may have created a FilesReader table.
        Assert.Empty(DatabaseWindow.Query(db, "SELECT name FROM sys.objects WHERE name LIKE 'FilesReader%'").Rows)
    End Sub

    ''' <summary>An Inventor stand-in document with its property sets; its references follow.</summary>
    Private Shared ReadOnly Inv As String() = {"[Document]", "Version=2024", "[Properties:Inventor Summary Information]", "Title=T", "[Properties:Inventor User Defined Properties]",
                                               "[Properties:Design Tracking Properties]", "Part Number=P-1", "[References]"}

    Private Shared Sub AssertLevels(database As String, expected As Dictionary(Of String, Object))
        ' Only the expected keys are compared, so extra documents in the database don't fail the
        ' check. A missing key throws.
        Dim levels = DatabaseExportTests.Levels(database)
        Assert.Equal(expected, expected.Keys.ToDictionary(Function(k) k, Function(k) levels(k)))
    End Sub

    <Fact>
    Public Sub EachTickedSystemsPassLoadsItsOwnCsvFilesAndItsDocumentsGetTheLevelsOfTheirOwnReferences()
        _w.WithScanOf(
            Sub(f)
                DatabaseWindow.Doc(f, "Top.SLDASM", "Bolt.SLDPRT") : DatabaseWindow.Doc(f, "Bolt.SLDPRT")
                SolidWorksFolder.Doc(f, "frame.idw", Inv.Concat({"frame.iam"}).ToArray()) : SolidWorksFolder.Doc(f, "frame.iam", Inv.Concat({"sub.iam", "plate.ipt"}).ToArray())
                SolidWorksFolder.Doc(f, "sub.iam", Inv.Concat({"plate.ipt"}).ToArray()) : SolidWorksFolder.Doc(f, "plate.ipt", Inv)
                Dim se = {"[Properties:SummaryInformation]", "Title=T", "[Properties:Custom]", "Finish=Painted", "[Properties:ProjectInformation]",
                          "[Properties:MechanicalModeling]", "[References]"}
                ' frame.asm references bracket.par by full path, while the other documents use
                ' bare names.
                SolidWorksFolder.Doc(f, "bracket.par", se) : SolidWorksFolder.Doc(f, "frame.asm", se.Concat({Path.Combine(f, "bracket.par")}).ToArray())
            End Sub,
            Sub()
                Dim inventor As New Dictionary(Of String, Object) From {{"frame.idw", 1}, {"frame.iam", 2}, {"sub.iam", 3}, {"plate.ipt", 999}}
                ' Only the chkInvImport pass runs, so its CSV files alone feed the tables.
                _w.Form.chkSWXImport.Checked = False : _w.Form.chkInvImport.Checked = True
                Dim db = _w.Exported()
                Dim loadedFrom = Sub(system As String)
                                     For Each table In {"Properties", "References", "Versions"}
                                         ' Each table is loaded from its system's CSV, for example
                                         ' InvDocProperties.csv for FilesReader_Properties.
                                         Assert.Equal(_w.CsvRows($"{system}Doc{table}.csv"), DatabaseWindow.Query(db, "SELECT * FROM FilesReader_" & table).Rows.Count)
                                     Next
                                 End Sub
                loadedFrom("Inv")
                AssertLevels(db, inventor)
                ' All three: the tables keep the last pass's (Solid Edge) files, the levels come from every pass.
                _w.Form.chkSWXImport.Checked = True : _w.Form.chkSEImport.Checked = True
                _w.ExportTo(db)
                ' The tables now hold only the rows of the last pass, loaded from the SE files.
                loadedFrom("SE")
                ' The levels keep Inventor's entries and gain the chkSWXImport pass's documents.
                inventor.Add("Top.SLDASM", 1) : inventor.Add("Bolt.SLDPRT", 999)
                AssertLevels(db, inventor)
            End Sub)
    End Sub

    <Fact>
    Public Sub AnExportsLevelsComeFromTheDocumentsAndReferencesOfItsOwnCsvFilesOnly()
        Dim db = _w.Exported(), log = Path.Combine(_w.Out, "CircularReferences.txt")
        Ctl(Of CheckBox)(_w.Form, "chkLogCircularReferences").Checked = True
        _w.ExportTo(db)
        ' One MetaData row for each of Scan's eight documents.
        Assert.Equal(8, DatabaseWindow.Query(db, "SELECT * FROM MetaData").Rows.Count)
        Assert.Contains(Path.Combine(_w.Scan, "LoopA.SLDASM"), File.ReadAllText(log))
        _w.WithScanOf(
            Sub(f)
                DatabaseWindow.Doc(f, "top2.sldasm", "mid2.sldasm") : DatabaseWindow.Doc(f, "mid2.sldasm", "low2.sldasm")
                DatabaseWindow.Doc(f, "low2.sldasm", "p2.sldprt") : DatabaseWindow.Doc(f, "p2.sldprt")
            End Sub,
            Sub()
                _w.ExportTo(db)
                Assert.Equal(New Dictionary(Of String, Object) From {{"top2.sldasm", 1}, {"mid2.sldasm", 2}, {"low2.sldasm", 3}, {"p2.sldprt", 999}}, Levels(db))
                ' Four documents and three references (top2 to mid2, mid2 to low2, low2 to p2).
                ' Nothing is kept from the earlier export of Scan.
                Assert.Equal({4, 3}, {"MetaData", "ParentChild"}.Select(Function(t) DatabaseWindow.Query(db, "SELECT * FROM " & t).Rows.Count))
                ' This folder has no cycle, so the log must come back empty.
                Assert.Equal("", File.ReadAllText(log))
            End Sub)
    End Sub

    <Fact>
    Public Sub NamesThatDifferInCaseAreSearchedInTheOrderOfTheServer()
        _w.WithScanOf(
            Sub(f)
                DatabaseWindow.Doc(f, "Top.SLDASM", "SubA.sldasm") : DatabaseWindow.Doc(f, "SubA.sldasm", "Bolt.SLDPRT", "Plate.SLDPRT")
                DatabaseWindow.Doc(f, "Top.SLDDRW", "Top.SLDASM")
                DatabaseWindow.Doc(f, "CycA.SLDASM", "cycB.sldasm") : DatabaseWindow.Doc(f, "cycB.sldasm", "CycA.SLDASM")
                DatabaseWindow.Doc(f, "Bolt.SLDPRT") : DatabaseWindow.Doc(f, "Plate.SLDPRT")
            End Sub,
            Sub()
                ' The cycle CycA and cycB, whose names differ in case, gets level 3 here.
                Assert.Equal(New Dictionary(Of String, Object) From {
                    {"Top.SLDDRW", 0}, {"Top.SLDASM", 1}, {"SubA.sldasm", 2}, {"Bolt.SLDPRT", 999}, {"Plate.SLDPRT", 999}, {"CycA.SLDASM", 3}, {"cycB.sldasm", 3}},
                    Levels(_w.Exported()))
            End Sub)
    End Sub

    <Fact>
    Public Sub AnInventorReferenceFoundInTheSearchFolderIsLoadedWithItsPathAsReferenceTypeAndNoDate()
        Dim pool = Directory.CreateDirectory(Path.Combine(_w.Root, "pool")).FullName, search = Ctl(Of CheckBox)(_w.Form, "chkINVforUpgradePool")
        _w.WithScanOf(
            Sub(f)
                SolidWorksFolder.Doc(f, "asm.idw", Inv.Concat({"asm.iam"}).ToArray()) : SolidWorksFolder.Doc(f, "asm.iam", Inv.Concat({"old/bolt.ipt", "nut.ipt"}).ToArray())
                SolidWorksFolder.Doc(f, "nut.ipt", Inv) : SolidWorksFolder.Doc(pool, "bolt.ipt", Inv)
                ' The search box is on during the CSV scan of the folder, which runs right after
                ' make. It is turned off again before the database export in act.
                search.Checked = True
                Ctl(Of TextBox)(_w.Form, "txtINVPoolfolder").Text = pool
            End Sub,
            Sub()
                search.Checked = False
                _w.Form.chkSWXImport.Checked = False : _w.Form.chkInvImport.Checked = True
                Dim db = _w.Exported()
                Dim references = DatabaseWindow.Query(db, "SELECT FullChildFilename, ReferenceType, ModificationDate FROM FilesReader_References").Rows.Cast(Of DataRow)
                Assert.Equal(3, references.Count())
                ' The reference found in pool stores that path in ReferenceType and has no
                ' modification date.
                Assert.Equal({pool & "\bolt.ipt", DBNull.Value}, references.Single(Function(r) CStr(r(0)).EndsWith("bolt.ipt")).ItemArray.Skip(1))
                ' bolt.ipt sits outside the scanned folder, so it is left out of the checked
                ' levels.
                AssertLevels(db, New Dictionary(Of String, Object) From {{"asm.idw", 1}, {"asm.iam", 2}, {"nut.ipt", 999}})
            End Sub)
    End Sub

End Class
