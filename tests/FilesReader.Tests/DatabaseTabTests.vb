Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms
Imports SOLROTIA.FrameWork.Common.SOLROTIATools

''' <summary>The database boxes of the Database Export and JobBox Export tabs on the SQL Server stand-in.</summary>
<Collection("ApplicationForm")>
Public Class DatabaseTabTests
    Implements IClassFixture(Of DatabaseWindow)

    Private ReadOnly _w As DatabaseWindow

    Public Sub New(window As DatabaseWindow)
        _w = window
        ' Fills the connection fields of both tabs. The empty suffix names the Database Export
        ' fields, and "JobBox" names the JobBox Export fields.
        For Each suffix In {"", "JobBox"}
            Ctl(_w.Form, "txtSqlServer" & suffix).Text = DatabaseWindow.Server
            Ctl(_w.Form, "txtSqlUser" & suffix).Text = DatabaseWindow.User
            Ctl(_w.Form, "txtSqlPassword" & suffix).Text = DatabaseWindow.Password
            Ctl(Of CheckBox)(_w.Form, "chkSqlIntegratedSecurity" & suffix).Checked = False
        Next
    End Sub

    ''' <summary>Opens the box's list, which the window fills from the server.</summary>
    Private Shared Function Listed(box As ComboBox) As List(Of String)
        ' OnDropDown is protected, so it is called by reflection. It raises DropDown, which the
        ' window handles to fill the list.
        GetType(ComboBox).GetMethod("OnDropDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
        Return box.Items.Cast(Of String).ToList()
    End Function

    ''' <summary>Picks an item; the window's deferred text changes run before this returns.</summary>
    Private Shared Sub Pick(box As ComboBox, item As String)
        box.SelectedItem = item
        ' DoEvents runs the window's queued work, so the text changes made after the pick are done
        ' before the box is read.
        Application.DoEvents()
    End Sub

    ''' <summary>Picks "&lt;New database&gt;" and types the name into the input box.</summary>
    Private Shared Sub PickNew(box As ComboBox, name As String)
        ' The handler for the input box is set up before Pick, because the box opens during the
        ' pick itself.
        WhenOpen("Form", Sub(f)
                             f.Controls.OfType(Of TextBox).Single().Text = name
                             f.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                         End Sub)
        Pick(box, "<New database>")
    End Sub

    <Fact>
    Public Sub TheListShowsTheServersDatabasesPickingOneChecksItAndNewDatabaseCreatesOne()
        ' created is tracked before it exists, so Dispose drops the database that "<New database>"
        ' makes.
        Dim box = Ctl(Of ComboBox)(_w.Form, "cboSqlDatabase"), existing = _w.NewDatabase(), created = _w.Track("fr_new_" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Dim items = Listed(box)
        Assert.Contains(existing, items)
        Assert.DoesNotContain("master", items)
        Assert.Equal("<New database>", items.Last())
        Pick(box, existing)
        Assert.Equal(existing, box.Text)
        Dim said = DatabaseWindow.Answer(DialogResult.OK)
        PickNew(box, created)
        Assert.Equal({$"Database '{created}' successfully created."}, said)
        Assert.Equal(created, box.Text)
        ' The new name is inserted before "<New database>". With five items listed, entries from
        ' index four onward are the created name followed by "<New database>".
        Assert.Equal({created, "<New database>"}, box.Items.Cast(Of String).Skip(items.Count - 1))
        Assert.Contains(created, Listed(box))
    End Sub

    <Fact>
    Public Sub AListedNameAGoneDatabaseAndAnEmptyOrUnreachableServerEndInTheCodesMessages()
        Dim box = Ctl(Of ComboBox)(_w.Form, "cboSqlDatabase"), server = Ctl(Of TextBox)(_w.Form, "txtSqlServer"), existing = _w.NewDatabase(), ex As Exception = Nothing
        Listed(box)
        ' Five answers in order: OK to "already exists", No to the create question, then OK to
        ' each of the three errors.
        Dim said = DatabaseWindow.Answer(DialogResult.OK, DialogResult.No, DialogResult.OK, DialogResult.OK, DialogResult.OK)
        ' An upper-case copy of an existing name still meets "already exists".
        PickNew(box, existing.ToUpperInvariant())
        Database.Drop(DatabaseWindow.Server, existing, False, DatabaseWindow.User, DatabaseWindow.Password, ex)
        SqlConnection.ClearAllPools()
        ' Picking the dropped name asks whether to create it. The No answer leaves the box empty.
        Pick(box, existing)
        Assert.Equal("", box.Text)
        server.Text = ""
        Assert.Empty(Listed(box))
        ' No server answers on this port, so the listing fails with the client's connection error,
        ' which starts with "Snix_Connect".
        server.Text = "127.0.0.1,1"
        Assert.Empty(Listed(box))
        server.Text = DatabaseWindow.Server
        Assert.Equal({$"Database '{existing.ToUpperInvariant()}' already exists", $"The database {existing} does not exist. Create it?",
                      $"Database '{existing}' does not exists.", "The server must not be empty."}, said.Take(4))
        Assert.StartsWith("Snix_Connect", said(4))
    End Sub

    <Fact>
    Public Sub OnTheJobBoxTabANewDatabaseGetsTheJobBoxServerTablesAndAPickedOneIsAskedFor()
        Dim box = Ctl(Of ComboBox)(_w.Form, "cboSqlDatabaseJobBox"), existing = _w.NewDatabase(), created = _w.Track("fr_new_" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Listed(box)
        ' OK to the creation notice, then Yes to creating the tables in the existing database.
        Dim said = DatabaseWindow.Answer(DialogResult.OK, DialogResult.Yes)
        PickNew(box, created)
        Pick(box, existing)
        Assert.Equal({$"Database '{created}' successfully created.", "The tables do not exist. Create them?"}, said)
        For Each db In {created, existing}
            ' Both databases get the same ConfigValues rows, version setting and empty JOBLIST.
            Assert.Equal({"TIMERINTERVALL", "TIMETOSTART", "TIMETOSTOP", "WORKDIR", "DEBUG"},
                         DatabaseWindow.Query(db, "SELECT CFG_NAME FROM ConfigValues ORDER BY CFG_ID").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            Assert.Equal("1.0.0.0", DatabaseWindow.Query(db, "SELECT Data FROM SOLROTIA_Settings WHERE GUID = 'Table_Version_JobBoxServer'").Rows(0)(0))
            Assert.Empty(DatabaseWindow.Query(db, "SELECT * FROM JOBLIST").Rows)
        Next
    End Sub

End Class
