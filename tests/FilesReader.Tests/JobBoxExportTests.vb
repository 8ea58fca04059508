Imports System.Windows.Forms
Imports SOLROTIA.FrameWork.Common.SOLROTIATools

''' <summary>The JobBox Export tab on the SQL Server stand-in, with the fixture's database export as source.</summary>
<Collection("ApplicationForm")>
Public Class JobBoxExportTests
    Implements IClassFixture(Of DatabaseWindow)

    ''' <summary>
    ''' The window comes from a class fixture, so it is shared by all tests here and field texts set
    ''' by one test remain for the next; each test sets the fields it depends on.
    ''' </summary>
    Private ReadOnly _w As DatabaseWindow

    Public Sub New(window As DatabaseWindow)
        _w = window
    End Sub

    Private Function Field(name As String) As Control
        Return Ctl(_w.Form, name)
    End Function

    ''' <summary>The button is clicked on its tab, the JobBox Export tab.</summary>
    Private Sub CopyCredentials()
        _w.Form.CtrlTab.SelectedTab = _w.Form.CtrlTab.TabPages("tpJobBoxExport")
        Ctl(Of Button)(_w.Form, "btoCopyDBCredentials").PerformClick()
    End Sub

    <Fact>
    Public Sub StartQueuesOneJobPerFileWithALevelHighestLevelFirst()
        Dim source = _w.Exported(), jobs = _w.NewDatabase(Database.SolrotiaTool.JobBoxServer)
        CopyCredentials()
        ' Credentials are copied from the source first, then only the database name is pointed at
        ' the newly created job database.
        Field("cboSqlDatabaseJobBox").Text = jobs
        _w.StartOn("tpJobBoxExport")
        Dim rows = DatabaseWindow.Query(jobs, "SELECT JOB_TYP, JOB_NAME, JOB_PARAMETER, JOB_PRIORITY, JOB_STATE, JOB_FROMUSER FROM JOBLIST ORDER BY JOB_ID").Rows.Cast(Of DataRow).ToList()
        ' The eight jobs, read in JOB_ID order, have priorities that never rise, so jobs are
        ' inserted from the highest level down.
        Assert.Equal({999, 999, 4, 4, 3, 2, 1, 0}, rows.Select(Function(r) CInt(r("JOB_PRIORITY"))))
        Assert.All(rows, Sub(r) Assert.Equal({"CUST", "ConvertDocument", "0", "FilesReader"}, {r("JOB_TYP"), r("JOB_NAME"), r("JOB_STATE").ToString(), r("JOB_FROMUSER")}))
        Dim top = Path.Combine(_w.Scan, "Top.SLDASM")
        ' JOB_PARAMETER wraps the full path, folder, stem and extension each in <: and :>, as the
        ' priority 1 row for Top.SLDASM shows.
        Assert.Equal($"<:{top}:><:{_w.Scan}:><:Top:><:.SLDASM:>", rows.Single(Function(r) CInt(r("JOB_PRIORITY")) = 1)("JOB_PARAMETER"))
    End Sub

    <Fact>
    Public Sub TheTabSumsUpTheSourceConnectionWithTheMaskedPassword()
        Field("cboSqlDatabase").Text = "Parts"
        _w.Form.CtrlTab.SelectedTab = _w.Form.CtrlTab.TabPages("tpCsvExport")
        ' The test leaves the tab and enters it again after changing the database name, before
        ' reading lblMetadata.
        _w.Form.CtrlTab.SelectedTab = _w.Form.CtrlTab.TabPages("tpJobBoxExport")
        ' The password appears as one asterisk per character, e.g. an eight-character password
        ' gives eight asterisks.
        Assert.Equal($"Server      : {DatabaseWindow.Server}{vbCrLf}Database : Parts{vbCrLf}Integ.Sec: False{vbCrLf}User         : {DatabaseWindow.User}{vbCrLf}Password : {New String("*"c, DatabaseWindow.Password.Length)}",
                     Field("lblMetadata").Text)
    End Sub

    <Fact>
    Public Sub CopyCredentialsTakesTheSourceConnection()
        Field("cboSqlDatabase").Text = "Parts"
        ' Integrated security is on during the copy and cleared afterwards, yet the JobBox box
        ' stays checked, so the copy takes the value at that moment rather than following the
        ' source box.
        Ctl(Of CheckBox)(_w.Form, "chkSqlIntegratedSecurity").Checked = True
        For Each name In {"txtSqlServerJobBox", "txtSqlUserJobBox", "txtSqlPasswordJobBox", "cboSqlDatabaseJobBox"}
            Field(name).Text = ""
        Next
        CopyCredentials()
        Ctl(Of CheckBox)(_w.Form, "chkSqlIntegratedSecurity").Checked = False
        Assert.Equal({DatabaseWindow.Server, DatabaseWindow.User, DatabaseWindow.Password, "Parts"},
                     {"txtSqlServerJobBox", "txtSqlUserJobBox", "txtSqlPasswordJobBox", "cboSqlDatabaseJobBox"}.Select(Function(n) Field(n).Text))
        Assert.True(Ctl(Of CheckBox)(_w.Form, "chkSqlIntegratedSecurityJobBox").Checked)
    End Sub

    <Fact>
    Public Sub StartRefusesAnEmptyJobNameOrSourceDatabase()
        CopyCredentials()
        Field("cboSqlDatabaseJobBox").Text = "Jobs"
        Field("txtJobnameJobBox").Text = ""
        ' Two OK answers are queued, one per refused Start, and said gathers the shown texts in
        ' order.
        Dim said = DatabaseWindow.Answer(DialogResult.OK, DialogResult.OK)
        _w.StartOn("tpJobBoxExport")
        Field("txtJobnameJobBox").Text = "ConvertDocument"
        Field("cboSqlDatabase").Text = ""
        _w.StartOn("tpJobBoxExport")
        Assert.Equal({"Jobname is empty", "SQL Database is empty"}, said)
        ' After the refused Starts the selected tab is expected to be tpDatabaseExport.
        Assert.Same(_w.Form.CtrlTab.TabPages("tpDatabaseExport"), _w.Form.CtrlTab.SelectedTab)
    End Sub

End Class
