Imports System.Reflection
Imports System.Windows.Forms
Imports FilesReader

''' <summary>
''' CSV export (Start on the CSV Export tab), dropped files and the view buttons, on Inventor and
''' Solid Edge stand-in documents written under a temp folder for each test. The window's output
''' paths are moved from the program folder into that temp folder; message boxes are answered with
''' FormDriver.
''' </summary>
Public Class CsvExportTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "csvexport-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Field initializers run in declaration order, so _root is set before these two lines create
    ''' scan and out beneath it. xUnit builds a new instance for each Fact, so every test starts
    ''' with empty folders under its own GUID-named root.
    ''' </summary>
    Private ReadOnly _scan As String = Directory.CreateDirectory(Path.Combine(_root, "scan")).FullName
    Private ReadOnly _out As String = Directory.CreateDirectory(Path.Combine(_root, "out")).FullName
    Private ReadOnly _form As New ApplicationForm()

    Public Sub New()
        _form.Show()
        WriteOutputsTo(_form, _out)
        SetField("_folderName", _scan)
        ' Unchecking and then checking each box makes CheckedChanged fire even when the designer
        ' already had it checked. Every option's handler therefore runs once before a test changes
        ' anything.
        For Each box In {_form.chkInventor, Ctl(Of CheckBox)(_form, "chkWithReferencesInventor"), Ctl(Of CheckBox)(_form, "chkWithDocPropertiesInventor"), _form.chkWithDocVersionInventor,
                         _form.chkIsIFactory, _form.chkSolidEdge, Ctl(Of CheckBox)(_form, "chkWithPropertiesSolidEdge"), Ctl(Of CheckBox)(_form, "chkWithReferencesSolidEdge")}
            box.Checked = False
            box.Checked = True
        Next
        ' Empty filters are the baseline for most tests; the options test sets real filters itself
        ' before Start.
        SetField("_InvPropertiesFilter", "")
        SetField("_SEPropertiesFilter", "")
    End Sub

    ''' <summary>Sets what Init reads from the settings: the scan folder and the (read-only) property filters.</summary>
    Private Sub SetField(name As String, value As String)
        ' GetField returns Nothing when no private instance field has this exact name, so a
        ' renamed field shows up here as a NullReferenceException, not as a wrong result.
        GetType(ApplicationForm).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(_form, value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
        ' The True argument deletes the whole tree, including scan, out and any pool folder. It
        ' runs after the form has been disposed.
        Directory.Delete(_root, True)
    End Sub

    Private Function Doc(relative As String, ParamArray lines As String()) As String
        Dim full = Path.Combine(_scan, relative)
        Directory.CreateDirectory(Path.GetDirectoryName(full))
        ' Each document begins with this marker line. se/old.psm is written without it, and it is
        ' the file that the first test expects to find in DocErrors.csv.
        File.WriteAllLines(full, {"CAD STAND-IN DOCUMENT"}.Concat(lines))
        Return full
    End Function

    Private Shared Function Inventor(version As String, factory As Boolean, ParamArray references As String()) As String()
        ' Concatenating a Boolean yields "True" or "False", so Factory=True marks plate.ipt, the
        ' file the first test looks for in InvDociFactory.csv.
        Return {"[Document]", "Version=" & version, "Factory=" & factory,
                "[Properties:Inventor Summary Information]", "Title=Frame part",
                "[Properties:Inventor User Defined Properties]", "Supplier=ACME",
                "[Properties:Design Tracking Properties]", "Part Number=P-1", "Description=Hex bolt", "[References]"}.Concat(references).ToArray()
    End Function

    Private Shared Function SolidEdge(ParamArray references As String()) As String()
        Return {"[Properties:SummaryInformation]", "Title=Bracket", "[Properties:Custom]", "Organizer=me", "Finish=Painted",
                "[Properties:ProjectInformation]", "Document Number=BR-1", "[Properties:MechanicalModeling]", "Material=Steel",
                "[References]"}.Concat(references).ToArray()
    End Function

    ''' <summary>Parts, an assembly with one reference missing, drawings, an unreadable file and other files.</summary>
    Private Sub MakeFolder()
        Doc("parts/bolt.ipt", Inventor("2023", False))
        Doc("parts/plate.ipt", Inventor("2023", True))
        ' washer.ipt is listed as a reference but never written, so the assembly has exactly one
        ' missing reference. Inventor references are relative to the document's folder, while the
        ' Solid Edge ones below are absolute paths.
        Doc("asm/frame.iam", Inventor("2024", False, "../parts/bolt.ipt", "../parts/plate.ipt", "../parts/washer.ipt"))
        Doc("asm/frame.idw", Inventor("2024", False, "frame.iam"))
        Dim bracket = Doc("se/bracket.par", SolidEdge())
        Doc("se/frame.asm", SolidEdge(bracket, Path.Combine(_scan, "se/gone.par")))
        Doc("se/frame.dft", SolidEdge(Path.Combine(_scan, "se/frame.asm")))
        File.WriteAllText(Path.Combine(_scan, "se/old.psm"), "saved by something else")
        File.WriteAllText(Path.Combine(_scan, "se/readme.txt"), "a")
        Doc("readme.txt")
    End Sub

    Private Sub Start()
        _form.CtrlTab.SelectedTab = Ctl(Of TabPage)(_form, "tpCsvExport")
        Ctl(Of Button)(_form, "btoStart").PerformClick()
    End Sub

    Private Sub Drop(ParamArray files As String())
        ' Invoking the protected OnDragDrop of txtINFO through reflection raises its DragDrop
        ' event with a FileDrop of these paths, without a real drag.
        Dim args As New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_form.txtINFO, {args})
    End Sub

    Private Sub AnswerNextMessage(answer As DialogResult)
        WhenOpen("MessageBoxForm", Sub(m) m.DialogResult = answer)
    End Sub

    Private Function Csv(name As String) As String()
        Return File.ReadAllLines(Path.Combine(_out, name))
    End Function

    Private Function Q(ParamArray fields As String()) As String
        ' Each field is wrapped in double quotes and the fields are joined with semicolons, so
        ' Q("a", "b") gives "a";"b". Quotes inside a field are not doubled.
        Return String.Join(";", fields.Select(Function(f) """" & f & """"))
    End Function

    Private Function InScan(relative As String) As String
        Return Path.Combine(_scan, relative)
    End Function

    <Fact>
    Public Sub StartWritesTheCsvFilesOfAFolder()
        MakeFolder()
        Start()

        Assert.StartsWith("FilesReader: Finished", _form.Text)
        ' MakeFolder writes 10 files (4 Inventor documents, 3 Solid Edge documents, old.psm and
        ' two readme.txt files), and the header makes 11 lines.
        Assert.Equal(11, Csv("AllDocumentFiles.csv").Length)
        ' The rows are sorted by ordinal comparison before comparing, so the order in which files
        ' are scanned does not matter.
        Assert.Equal({Q(InScan("asm/frame.iam"), "2024"), Q(InScan("asm/frame.idw"), "2024"), Q(InScan("parts/bolt.ipt"), "2023"), Q(InScan("parts/plate.ipt"), "2023")},
                     Csv("InvDocVersions.csv").Skip(1).OrderBy(Function(l) l, StringComparer.Ordinal))
        Assert.Contains(Q(InScan("parts/plate.ipt"), "True"), Csv("InvDociFactory.csv"))
        Assert.Contains(Q(InScan("asm/frame.iam"), InScan("parts/washer.ipt"), "False", ""), Csv("InvDocReferences.csv"))
        Assert.Contains(Q(InScan("asm/frame.idw"), InScan("asm/frame.iam"), "True", ""), Csv("InvDocReferences.csv"))
        Assert.Contains(Q(InScan("parts/bolt.ipt"), "Part Number", "Design Tracking Properties", "P-1"), Csv("InvDocProperties.csv"))
        Assert.Equal({"Title", "Finish", "Document Number", "Material"},
                     Csv("SEDocProperties.csv").Where(Function(l) l.StartsWith(Q(InScan("se/bracket.par")))).Select(Function(l) l.Split(";"c)(1).Trim(""""c)))
        ' The third header field carries its own semicolon inside the quotes, and the line ends
        ' with one more semicolon, which Q does not add.
        Assert.Equal(Q("FullFilename", "VariableName", "Configurationname;", "VariableValue", "Error_Flag", "Comment") & ";", Csv("SEDocProperties.csv")(0))
        Assert.Contains(Q(InScan("se/bracket.par"), "Finish", "Solid Edge Custom Properties", "Painted", "0", "") & ";", Csv("SEDocProperties.csv"))
        Assert.Equal({Q(InScan("se/frame.asm"), InScan("se/bracket.par")), Q(InScan("se/frame.asm"), InScan("se/gone.par")), Q(InScan("se/frame.dft"), InScan("se/frame.asm"))},
                     Csv("SEDocReferences.csv").Skip(1).OrderBy(Function(l) l, StringComparer.Ordinal))
        ' After the run, no file ending in FRAME.ASM may remain in the system temp folder.
        Assert.Empty(Directory.GetFiles(Path.GetTempPath(), "*FRAME.ASM"))
        ' Assert.Single with a predicate requires exactly one data row to start with the old.psm
        ' path followed by a semicolon.
        Assert.Single(Csv("DocErrors.csv").Skip(1), Function(l) l.StartsWith(InScan("se/old.psm") & ";"))
    End Sub

    <Fact>
    Public Sub DroppedFilesAreAnalysedAndAppended()
        MakeFolder()
        Start()
        ' The files are read before the drop so that the appended rows can be compared against
        ' these snapshots.
        Dim versions = Csv("InvDocVersions.csv"), properties = Csv("SEDocProperties.csv")

        ' The overwrite prompt test shows that No appends, so the rows for the dropped files
        ' should follow the existing ones unchanged.
        AnswerNextMessage(DialogResult.No)
        Drop(InScan("parts/bolt.ipt"), InScan("se/bracket.par"))

        Assert.Equal(versions.Concat({Q(InScan("parts/bolt.ipt"), "2023")}), Csv("InvDocVersions.csv"))
        Assert.Equal(properties.Concat(properties.Where(Function(l) l.StartsWith(Q(InScan("se/bracket.par"))))), Csv("SEDocProperties.csv"))
    End Sub

    <Fact>
    Public Sub EachViewButtonOfAMissingFileEndsInAMessageBox()
        Dim shown As New List(Of String)
        _form.chkSOLIDWORKS.Checked = True
        Dim csvTab = Ctl(Of TabPage)(_form, "tpCsvExport")
        For Each page In {csvTab, _form.tabSOLIDWORKS, _form.tabInventor, _form.tabSE, _form.tabOther}
            _form.CtrlTab.SelectedTab = csvTab
            If page IsNot csvTab Then _form.tabApplications.SelectedTab = page
            ' Each .csv text box is pointed at a file named after the box inside the empty out
            ' folder, so every view button is given a file that does not exist.
            For Each box In page.Controls.OfType(Of TextBox).Where(Function(t) t.Text.EndsWith(".csv"))
                box.Text = Path.Combine(_out, box.Name & ".csv")
            Next
            For Each button In page.Controls.OfType(Of Button).Where(Function(b) b.Name.StartsWith("btoView") AndAlso b.Enabled)
                Dim message = NextMessage()
                button.PerformClick()
                Application.DoEvents()
                shown.Add(button.Name & ": " & message())
            Next
        Next
        ' At least 14 enabled view buttons must have been clicked across the five pages. The
        ' joined names and messages become the failure text.
        Assert.True(shown.Count >= 14, String.Join(vbLf, shown))
        ' A line ending in ": " means a button produced an empty message, which fails the test.
        Assert.All(shown, Sub(s) Assert.DoesNotMatch(": $", s))
        ' Viewing must not create any of the missing files.
        Assert.Empty(Directory.GetFiles(_out))
    End Sub

    <Fact>
    Public Sub TheOverwritePromptRewritesAppendsOrCancels()
        Doc("bolt.ipt", Inventor("2023", False))
        Dim header = Q("FullFilename", "InventorRelease"), row = Q(InScan("bolt.ipt"), "2023")

        ' No answer is queued before the first Start, which suggests a new file is written without
        ' a prompt. Each later Start then meets the prompt with Yes (rewrite), No (append) or
        ' Cancel.
        Start()
        Assert.Equal({header, row}, Csv("InvDocVersions.csv"))
        AnswerNextMessage(DialogResult.Yes)
        Start()
        Assert.Equal({header, row}, Csv("InvDocVersions.csv"))
        AnswerNextMessage(DialogResult.No)
        Start()
        Assert.Equal({header, row, row}, Csv("InvDocVersions.csv"))
        AnswerNextMessage(DialogResult.Cancel)
        Start()
        Assert.Equal({header, row, row}, Csv("InvDocVersions.csv"))
        ' After Cancel the title stays "FilesReader" rather than starting with "FilesReader:
        ' Finished".
        Assert.Equal("FilesReader", _form.Text)
    End Sub

    <Fact>
    Public Sub OptionsAndPropertyFiltersOfTheInventorAndSolidEdgeTabsDecideWhatIsWritten()
        MakeFolder()
        _form.chkIsIFactory.Checked = False
        Ctl(Of CheckBox)(_form, "chkWithReferencesSolidEdge").Checked = False
        SetField("_InvPropertiesFilter", "Part Number;Description")
        SetField("_SEPropertiesFilter", "Title;Material")
        Start()

        ' Distinct keeps the order of first appearance, so the property names come out in the
        ' order given by the filter.
        Assert.Equal({"Part Number", "Description"}, Csv("InvDocProperties.csv").Skip(1).Select(Function(l) l.Split(";"c)(1).Trim(""""c)).Distinct())
        Assert.Equal({"Title", "Material"}, Csv("SEDocProperties.csv").Skip(1).Select(Function(l) l.Split(";"c)(1).Trim(""""c)).Distinct())
        ' With iFactory and the Solid Edge references switched off, these two files hold only
        ' their header line.
        Assert.Single(Csv("InvDociFactory.csv"))
        Assert.Single(Csv("SEDocReferences.csv"))
    End Sub

    <Fact>
    Public Sub AMissingInventorReferenceIsListedAndFoundInAPoolFolder()
        Dim frame = Doc("frame.iam", Inventor("2024", False, "bolt.ipt", "washer.ipt"))
        Doc("bolt.ipt", Inventor("2023", False))
        Dim pool = Directory.CreateDirectory(Path.Combine(_root, "pool")).FullName
        File.WriteAllText(Path.Combine(pool, "washer.ipt"), "")

        Start()
        Assert.Equal({Q(frame, InScan("bolt.ipt"), "True", ""), Q(frame, InScan("washer.ipt"), "False", "")},
                     Csv("InvDocReferences.csv").Skip(1).OrderBy(Function(l) l, StringComparer.Ordinal))

        Ctl(Of CheckBox)(_form, "chkINVforUpgradePool").Checked = True
        ' The first pool path does not exist; the second holds an empty washer.ipt, whose path is
        ' expected to appear in the fourth field.
        Ctl(Of TextBox)(_form, "txtINVPoolfolder").Text = "/no/such/folder;" & pool
        AnswerNextMessage(DialogResult.Yes)
        Start()
        Assert.Contains(Q(frame, InScan("washer.ipt"), "False", pool & "\washer.ipt", ""), Csv("InvDocReferences.csv"))
    End Sub

    <Fact>
    Public Sub GetAllFilesCountsTheMatchingFilesOfEverySubfolder()
        Doc("top.ipt") : Doc("parts/bolt.ipt") : Doc("parts/deep/nut.ipt") : Doc("parts/frame.iam")
        ' Three .ipt files are counted: top, parts/bolt and parts/deep/nut. The search goes into
        ' nested subfolders, and frame.iam does not match the pattern.
        Assert.Equal(3, _form.GetAllFiles(_scan, "*.ipt"))
    End Sub

    <Fact>
    Public Sub AllDocumentFilesFlagsDuplicateNamesAndFailedNameChecks()
        Doc("a/part.txt")
        Doc("b/part.txt")
        Doc("b/odd;name.txt")
        Start()

        ' Splitting on the quote-semicolon-quote sequence keeps odd;name.txt in one field. The
        ' first field keeps its leading quote, which is trimmed below.
        Dim rows = Csv("AllDocumentFiles.csv").Skip(1).Select(Function(l) l.Split({""";"""}, StringSplitOptions.None)).ToList()
        ' Both part.txt files share a name and are expected with 1 in the tenth field. The name
        ' with a semicolon is expected with 1 in the eleventh field and the reason in the twelfth.
        Assert.Equal({"a/part.txt 1 0 ", "b/odd;name.txt 0 1 forbidden character ';'", "b/part.txt 1 0 "},
                     rows.Select(Function(r) r(0).TrimStart(""""c).Substring(_scan.Length + 1) & " " & r(9) & " " & r(10) & " " & r(11)).OrderBy(Function(s) s))
    End Sub

End Class
