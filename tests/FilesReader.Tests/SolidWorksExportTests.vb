Imports System.Windows.Forms
Imports FilesReader

''' <summary>
''' SOLIDWORKS stand-in documents written under a temp folder: parts, an assembly (two equal
''' instances of a part, one suppressed, one excluded from the BOM, one missing, one found only in
''' the pool folder, one virtual) and a drawing with a revision table. The window's output paths are
''' moved into the temp folder.
''' </summary>
Public Class SolidWorksFolder
    Implements IDisposable

    ''' <summary>
    ''' Root is unique per instance, and Scan, Pool and Out are created under it by the field
    ''' initialisers, before the constructor body runs.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "swexport-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Scan As String = Directory.CreateDirectory(Path.Combine(Root, "scan")).FullName
    Public ReadOnly Pool As String = Directory.CreateDirectory(Path.Combine(Root, "pool")).FullName
    Public ReadOnly Out As String = Directory.CreateDirectory(Path.Combine(Root, "out")).FullName
    Public ReadOnly PreviewPng As Byte()
    ''' <summary>
    ''' The form is created with the fields, but it is shown only after ScanPath is set in the
    ''' constructor.
    ''' </summary>
    Public ReadOnly Form As New ApplicationForm()

    Public Sub New()
        ' A 2x2 bitmap is saved as PNG; its bytes are kept in PreviewPng and embedded in Bracket
        ' as Base64, so the extracted preview can be compared byte for byte.
        Using bmp As New Drawing.Bitmap(2, 2), png As New MemoryStream()
            bmp.Save(png, Drawing.Imaging.ImageFormat.Png)
            PreviewPng = png.ToArray()
        End Using
        ' Bracket has file properties (Weight typed as a number after '|'), a Default
        ' configuration and a Long/1 configuration whose '/' the name check later flags,
        ' configuration properties, one cut-list item and a preview section.
        Doc(Scan, "Bracket.SLDPRT", "[Document]", "version=13000",
            "[CustomProperties]", "Description=Bracket 40x40", "Weight=1.2|Number",
            "[Configuration:Default]", "bom=FALSE", "[ConfigurationProperties:Default]", "Material=Steel", "Part/No=4711",
            "[Configuration:Long/1]", "bom=TRUE", "[ConfigurationProperties:Long/1]", "Material=Aluminium",
            "[CutListItem:Default]", "name=Cut-List-Item1", "quantity=2", "LENGTH=120|Number|LENGTH@@Cut-List-Item1@Bracket.SLDPRT", "Description=Angle",
            "[Preview]", "png=" & Convert.ToBase64String(PreviewPng))
        ' Bolt has the single configuration M8 that the assembly's Bolt components name.
        Doc(Scan, "Bolt.SLDPRT", "[Document]", "version=12000", "[Configuration:M8]", "bom=FALSE")
        ' Pooled exists only in the pool folder, while the assembly refers to it under a folder
        ' that doesn't exist, so it is found only when the pool lookup is on.
        Doc(Pool, "Pooled.SLDPRT", "[Document]", "version=12000")
        ' Frame's Default configuration holds two equal Bolt instances, a suppressed third one, an
        ' excluded Bracket, a missing part, Pooled under the absent folder and a virtual part
        ' named with '^'; each child also has an external reference with its modification time.
        Doc(Scan, "Frame.SLDASM", "[Document]", "version=14000", "[Configuration:Default]", "bom=TRUE",
            "[Component:Default]", "file=Bolt.SLDPRT", "configuration=M8", "excluded=0",
            "[Component:Default]", "file=Bolt.SLDPRT", "configuration=M8", "excluded=0",
            "[Component:Default]", "file=Bolt.SLDPRT", "configuration=M8", "excluded=0", "suppressed=1",
            "[Component:Default]", "file=Bracket.SLDPRT", "configuration=Default", "excluded=1",
            "[Component:Default]", "file=Missing.SLDPRT", "configuration=Default", "excluded=0",
            "[Component:Default]", "file=" & Path.Combine(Root, "gone", "Pooled.SLDPRT"), "configuration=Default", "excluded=0",
            "[Component:Default]", "file=Spacer^Frame.SLDPRT", "configuration=Default", "excluded=0", "virtual=1",
            "[ExternalReference]", "file=Bolt.SLDPRT", "modified=2024-05-01 10:00:00",
            "[ExternalReference]", "file=Bracket.SLDPRT", "modified=2024-05-02 11:30:00",
            "[ExternalReference]", "file=Missing.SLDPRT", "modified=2024-05-03 12:00:00",
            "[ExternalReference]", "file=" & Path.Combine(Root, "gone", "Pooled.SLDPRT"), "modified=2024-05-04 08:15:00",
            "[ExternalReference]", "file=Spacer^Frame.SLDPRT", "virtual=1", "modified=2024-05-05 09:00:00")
        ' The drawing refers to Frame.SLDASM and has one revision table with a header row and one
        ' data row.
        Doc(Scan, "Frame.SLDDRW", "[Document]", "version=14000", "[ExternalReference]", "file=Frame.SLDASM", "modified=2024-05-06 10:00:00",
            "[RevisionTable:Revision Table1]", "row=ZONE|REV|DESCRIPTION|DATE|APPROVED", "row=|A|First release|2024-05-06|JD")

        ' A Bracket preview left in the program folder by an earlier run is removed, so the
        ' extraction checks see only this run's file.
        File.Delete(PreviewFile("Bracket.SLDPRT"))
        ' ScanPath is set before Show, so the window opens on the scan folder.
        Global.FilesReader.My.MySettings.Default.ScanPath = Scan
        Form.Show()
        ' From here on the window's output files land in Out, which is where Rows reads them.
        WriteOutputsTo(Form, Out)
        ' chkInventor and chkSolidEdge are cleared and the four SOLIDWORKS boxes set, so a run
        ' reads only the part, assembly and drawing documents written above.
        For Each name In {"chkInventor", "chkSolidEdge"}
            Ctl(Of CheckBox)(Form, name).Checked = False
        Next
        For Each name In {"chkSOLIDWORKS", "chkSWParts", "chkSWAssemblies", "chkSWDrawings"}
            Ctl(Of CheckBox)(Form, name).Checked = True
        Next
        Ctl(Of TextBox)(Form, "txtSWPoolfolder").Text = Pool
        ' The filter names three properties separated by ';', so Bracket's Weight is left out of
        ' the default run.
        Ctl(Of TextBox)(Form, "TXTSWPropertiesFilter").Text = "Description;Material;Part/No"
    End Sub

    ''' <summary>
    ''' Each document is written as lines after a fixed first line, and the full path is returned so
    ''' a caller can, for example, set attributes on the file.
    ''' </summary>
    Public Shared Function Doc(folder As String, name As String, ParamArray lines As String()) As String
        Dim full = Path.Combine(folder, name)
        File.WriteAllLines(full, {"CAD STAND-IN DOCUMENT"}.Concat(lines))
        Return full
    End Function

    ''' <summary>
    ''' The order matters: the first seven entries line up with the seven CSV outputs checked in
    ''' EachOptionBoxSwitchesItsOwnOutput, and the last two control the preview file and the pool
    ''' lookup.
    ''' </summary>
    Public Shared ReadOnly Options As String() = {"chkWithDocVersion", "chkWithDocProperties", "chkGetAllConfigurationnames", "chkWithReferences",
        "chkWithReferencesAndConfigurations", "chkSWDrawingsRevisionTable", "chkWithDocCutListItems", "chkExtractBitmap", "chkSWForUpgradePool"}

    ''' <summary>Sets the SOLIDWORKS option boxes and clicks Start on the CSV Export tab.</summary>
    Public Sub Start(ParamArray checkedOptions As String())
        For Each name In Options
            ' Every option box is set on or off, so a Start never inherits boxes from an earlier
            ' Start on the same form.
            Ctl(Of CheckBox)(Form, name).Checked = checkedOptions.Contains(name)
        Next
        Form.CtrlTab.SelectedTab = Form.CtrlTab.TabPages("tpCsvExport")
        Ctl(Of Button)(Form, "btoStart").PerformClick()
    End Sub

    ''' <summary>The data rows of an output file, without its header ("FullFilename";...); none when it is missing.</summary>
    Public Function Rows(csv As String) As String()
        If Not File.Exists(Path.Combine(Out, csv)) Then Return {}
        ' Header lines begin with a quote followed by Full and are dropped; a missing output gives
        ' an empty array, which lets tests assert that an output was not written at all.
        Return File.ReadAllLines(Path.Combine(Out, csv)).Where(Function(l) Not l.StartsWith("""Full")).ToArray()
    End Function

    Public Function PreviewFile(document As String) As String
        ' Previews are written to a Preview folder in the program folder rather than Out, which is
        ' why the constructor and Dispose delete Bracket's preview themselves.
        Return Path.Combine(Application.StartupPath, "Preview", document & ".png")
    End Function

    Public Function Q(ParamArray fields As String()) As String
        ' Each field is wrapped in double quotes and the fields are joined by ';', e.g. Q("a",
        ' "1") gives "a";"1", matching the quoted CSV rows.
        Return String.Join(";", fields.Select(Function(f) """" & f & """"))
    End Function

    Public Function InScan(name As String) As String
        Return Path.Combine(Scan, name)
    End Function

    Public Shared Function Local(utc As String) As String
        ' The time is parsed with the invariant culture as UTC, converted to local time and
        ' formatted with the current culture's default, as the reference rows are expected to hold
        ' it.
        Return Date.SpecifyKind(Date.Parse(utc, Globalization.CultureInfo.InvariantCulture), DateTimeKind.Utc).ToLocalTime().ToString()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is disposed first, then Bracket's preview and the whole temp tree are deleted.
        Form.Dispose()
        File.Delete(PreviewFile("Bracket.SLDPRT"))
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>One Start on the CSV Export tab with every SOLIDWORKS option and the pool folder on.</summary>
Public Class SolidWorksExportRun
    Inherits SolidWorksFolder

    Public Sub New()
        ' Starting in the constructor makes a single run whose outputs are shared by every test in
        ' SolidWorksExportTests through the class fixture.
        Start(Options)
    End Sub
End Class

''' <summary>
''' Being in the ApplicationForm collection keeps these tests from running in parallel with the
''' other tests of that collection.
''' </summary>
<Collection("ApplicationForm")>
Public Class SolidWorksExportTests
    Implements IClassFixture(Of SolidWorksExportRun)

    Private ReadOnly _run As SolidWorksExportRun

    Public Sub New(run As SolidWorksExportRun)
        _run = run
    End Sub

    <Fact>
    Public Sub VersionOfEveryDocument()
        ' Rows are sorted before the comparison because the export's document order isn't part of
        ' the expectation.
        Assert.Equal({_run.Q(_run.InScan("Bolt.SLDPRT"), "12000"), _run.Q(_run.InScan("Bracket.SLDPRT"), "13000"),
                      _run.Q(_run.InScan("Frame.SLDASM"), "14000"), _run.Q(_run.InScan("Frame.SLDDRW"), "14000")},
                     _run.Rows("SWDocVersions.csv").OrderBy(Function(r) r))
    End Sub

    <Fact>
    Public Sub PropertiesOfTheFileAndItsConfigurationsThatPassTheFilterWithTheirCheck()
        Dim bracket = _run.InScan("Bracket.SLDPRT")
        ' The file's own properties come first with an empty configuration column, then each
        ' configuration's; Weight is absent because of the filter, and Part/No fails the name
        ' check on '/'.
        Assert.Equal({_run.Q(bracket, "Description", "", "Bracket 40x40", "0", ""),
                      _run.Q(bracket, "Material", "Default", "Steel", "0", ""),
                      _run.Q(bracket, "Part/No", "Default", "4711", "1", "forbidden character '/'"),
                      _run.Q(bracket, "Material", "Long/1", "Aluminium", "0", "")}, _run.Rows("SWDocProperties.csv"))
    End Sub

    <Fact>
    Public Sub ConfigurationsWithTheirBomOptionAndCheck()
        ' Long/1 is flagged for its '/', and each configuration's bom value maps to the matching
        ' _TRUE or _FALSE entry.
        Assert.Equal({_run.Q(_run.InScan("Bolt.SLDPRT"), "M8", "swDmShowChildComponentsInBOM_FALSE", "0", ""),
                      _run.Q(_run.InScan("Bracket.SLDPRT"), "Default", "swDmShowChildComponentsInBOM_FALSE", "0", ""),
                      _run.Q(_run.InScan("Bracket.SLDPRT"), "Long/1", "swDmShowChildComponentsInBOM_TRUE", "1", "forbidden character '/'"),
                      _run.Q(_run.InScan("Frame.SLDASM"), "Default", "swDmShowChildComponentsInBOM_TRUE", "0", "")},
                     _run.Rows("SWDocConfigurations.csv").OrderBy(Function(r) r))
    End Sub

    <Fact>
    Public Sub ReferencesSayWhetherTheChildExistsOnePoolPartFound()
        Dim frame = _run.InScan("Frame.SLDASM")
        ' The last column is 1 when the child exists: Missing is broken with 0, Pooled is reported
        ' at its pool-folder path and found, and the virtual part keeps its bare name with status
        ' Unknown and type -1.
        Assert.Equal({_run.Q(frame, _run.InScan("Bolt.SLDPRT"), "swDmReferenceStatusNotBroken", "extern (0)", SolidWorksFolder.Local("2024-05-01 10:00:00"), "1"),
                      _run.Q(frame, _run.InScan("Bracket.SLDPRT"), "swDmReferenceStatusNotBroken", "extern (0)", SolidWorksFolder.Local("2024-05-02 11:30:00"), "1"),
                      _run.Q(frame, _run.InScan("Missing.SLDPRT"), "swDmReferenceStatusBroken", "extern (0)", SolidWorksFolder.Local("2024-05-03 12:00:00"), "0"),
                      _run.Q(frame, Path.Combine(_run.Pool, "Pooled.SLDPRT"), "swDmReferenceStatusNotBroken", "extern (0)", SolidWorksFolder.Local("2024-05-04 08:15:00"), "1"),
                      _run.Q(frame, "Spacer^Frame.SLDPRT", "swDmReferenceStatusUnknown", "virtuell (-1)", SolidWorksFolder.Local("2024-05-05 09:00:00"), "0"),
                      _run.Q(_run.InScan("Frame.SLDDRW"), frame, "swDmReferenceStatusNotBroken", "extern (0)", SolidWorksFolder.Local("2024-05-06 10:00:00"), "1")}.OrderBy(Function(r) r),
                     _run.Rows("SWDocReferences.csv").OrderBy(Function(r) r))
    End Sub

    <Fact>
    Public Sub ReferencesWithConfigurationsCountEqualInstances()
        Dim frame = _run.InScan("Frame.SLDASM")
        Dim bolt = _run.InScan("Bolt.SLDPRT"), boltTime = SolidWorksFolder.Local("2024-05-01 10:00:00")
        ' The two unsuppressed Bolt instances merge into one row with count 2, the suppressed one
        ' gets its own row with count 1, and Bracket's excluded=1 gives swDmExcludeFromBOM_TRUE.
        Assert.Equal({_run.Q(frame, "Default", bolt, "M8", "swDmReferenceStatusNotBroken", "extern (0)", boltTime, "False", "swDmExcludeFromBOM_FALSE", "2", "1"),
                      _run.Q(frame, "Default", bolt, "M8", "swDmReferenceStatusNotBroken", "extern (0)", boltTime, "True", "swDmExcludeFromBOM_FALSE", "1", "1"),
                      _run.Q(frame, "Default", _run.InScan("Bracket.SLDPRT"), "Default", "swDmReferenceStatusNotBroken", "extern (0)", SolidWorksFolder.Local("2024-05-02 11:30:00"), "False", "swDmExcludeFromBOM_TRUE", "1", "1"),
                      _run.Q(frame, "Default", _run.InScan("Missing.SLDPRT"), "Default", "swDmReferenceStatusBroken", "extern (0)", SolidWorksFolder.Local("2024-05-03 12:00:00"), "False", "swDmExcludeFromBOM_FALSE", "1", "0"),
                      _run.Q(frame, "Default", Path.Combine(_run.Pool, "Pooled.SLDPRT"), "Default", "swDmReferenceStatusNotBroken", "extern (0)", SolidWorksFolder.Local("2024-05-04 08:15:00"), "False", "swDmExcludeFromBOM_FALSE", "1", "1"),
                      _run.Q(frame, "Default", "Spacer^Frame.SLDPRT", "Default", "swDmReferenceStatusUnknown", "virtuell (-1)", SolidWorksFolder.Local("2024-05-05 09:00:00"), "False", "swDmExcludeFromBOM_FALSE", "1", "0")}.OrderBy(Function(r) r),
                     _run.Rows("SWDocReferencesWithConf.csv").OrderBy(Function(r) r))
    End Sub

    <Fact>
    Public Sub RevisionTableColumnsOfTheDrawing()
        Dim drawing = """" & _run.InScan("Frame.SLDDRW") & """;"
        ' Only the column names of the header row are written, one row each after the drawing
        ' path; the data row's values don't appear.
        Assert.Equal({"""APPROVED""", """DATE""", """DESCRIPTION""", """REV""", """ZONE"""}.Select(Function(c) drawing & c),
                     _run.Rows("SWDocRevisionTable.csv").OrderBy(Function(r) r))
    End Sub

    <Fact>
    Public Sub CutListItemsWithTheirProperties()
        Dim bracket = """" & _run.InScan("Bracket.SLDPRT") & """;"
        ' Unlike the other outputs, only the path is quoted; the text property has an empty
        ' expression field, the numeric LENGTH carries its expression, and each row ends with ';'.
        Assert.Equal({bracket & "Default;Cut-List-Item1;2;Description;Angle;swDmCustomInfoText;;",
                      bracket & "Default;Cut-List-Item1;2;LENGTH;120;swDmCustomInfoNumber;LENGTH@@Cut-List-Item1@Bracket.SLDPRT;"},
                     _run.Rows("SWDocCutlistItems.csv").OrderBy(Function(r) r))
    End Sub

    <Fact>
    Public Sub PreviewSavedAndADocumentWithoutOneLogged()
        ' The saved preview must equal the embedded bytes; Frame.SLDASM has no preview section, so
        ' no file is written for it and DocErrors records NoPreview.
        Assert.Equal(_run.PreviewPng, File.ReadAllBytes(_run.PreviewFile("Bracket.SLDPRT")))
        Assert.False(File.Exists(_run.PreviewFile("Frame.SLDASM")))
        Assert.Contains(_run.InScan("Frame.SLDASM") & ";Document Manager: swDmPreviewErrorNoPreview", _run.Rows("DocErrors.csv"))
    End Sub

End Class

''' <summary>
''' There is no class fixture here: each test builds its own SolidWorksFolder and disposes it when
''' done.
''' </summary>
<Collection("ApplicationForm")>
Public Class SolidWorksRuleTests

    ''' <summary>
    ''' Half of the option boxes on, the other half off: each output follows its own box. With the
    ''' pool folder off the part found only there is a broken reference.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub EachOptionBoxSwitchesItsOwnOutput(half As Integer)
        Using run As New SolidWorksFolder()
            ' half picks the even (0) or odd (1) indexes of Options, so each box is on in exactly
            ' one of the two runs; half 1 checks chkWithDocProperties, chkWithReferences,
            ' chkSWDrawingsRevisionTable and chkExtractBitmap.
            Dim checked = SolidWorksFolder.Options.Where(Function(o, i) i Mod 2 = half).ToArray()
            run.Start(checked)
            Dim outputs = {"SWDocVersions.csv", "SWDocProperties.csv", "SWDocConfigurations.csv", "SWDocReferences.csv",
                           "SWDocReferencesWithConf.csv", "SWDocRevisionTable.csv", "SWDocCutlistItems.csv"}
            For i = 0 To outputs.Length - 1
                ' Output i must have rows exactly when Options(i) is checked, which relies on
                ' outputs and Options sharing their order.
                Assert.Equal(checked.Contains(SolidWorksFolder.Options(i)), run.Rows(outputs(i)).Length > 0)
            Next
            Assert.Equal(checked.Contains("chkExtractBitmap"), File.Exists(run.PreviewFile("Bracket.SLDPRT")))
            ' Only half 1 leaves chkSWForUpgradePool (index 8) off while chkWithReferences is on,
            ' so only then is Pooled reported broken at its original path.
            If half = 1 Then
                Assert.Contains(run.Q(run.InScan("Frame.SLDASM"), Path.Combine(run.Root, "gone", "Pooled.SLDPRT"), "swDmReferenceStatusBroken", "extern (0)",
                                      SolidWorksFolder.Local("2024-05-04 08:15:00"), "0"), run.Rows("SWDocReferences.csv"))
            End If
        End Using
    End Sub

    ''' <summary>An empty filter writes every property; names match whole, in any case, the last one of a list too.</summary>
    <Theory>
    <InlineData("", "Description|Weight|Material|Part/No|Material")>
    <InlineData("material", "Material|Material")>
    <InlineData("description;WEIGHT", "Description|Weight")>
    Public Sub PropertyFilter(filter As String, written As String)
        Using run As New SolidWorksFolder()
            Ctl(Of TextBox)(run.Form, "TXTSWPropertiesFilter").Text = filter
            run.Start("chkWithDocProperties")
            ' The second field of each row is the property name, so the joined names show which
            ' properties passed the filter; Material appears twice because both configurations
            ' have it.
            Assert.Equal(written, String.Join("|", run.Rows("SWDocProperties.csv").Select(Function(r) r.Split(";"c)(1).Trim(""""c))))
        End Using
    End Sub

    ''' <summary>
    ''' Equal instances (file, configuration in any case, suppression, BOM exclusion) of one parent
    ''' configuration are counted together; a missing BOM exclusion stays NotDefined.
    ''' </summary>
    <Fact>
    Public Sub EqualComponentsOfAConfigurationAreCountedIntoQuantity()
        Using run As New SolidWorksFolder()
            ' Counted's configuration A has components that differ only in letter case, in
            ' exclusion, in missing the excluded line, or in configuration, so each part of the
            ' grouping key can be traced; B repeats one of them.
            Dim assembly = SolidWorksFolder.Doc(run.Scan, "Counted.SLDASM", "[Configuration:A]", "[Configuration:B]",
                "[Component:A]", "file=Bolt.SLDPRT", "configuration=M8", "excluded=0",
                "[Component:A]", "file=bolt.sldprt", "configuration=m8", "excluded=0",
                "[Component:A]", "file=Bolt.SLDPRT", "configuration=M8", "excluded=1",
                "[Component:A]", "file=Bolt.SLDPRT", "configuration=M8",
                "[Component:A]", "file=Bolt.SLDPRT", "configuration=M10", "excluded=0",
                "[Component:B]", "file=Bolt.SLDPRT", "configuration=M8", "excluded=0",
                "[ExternalReference]", "file=Bolt.SLDPRT")
            Dim reader As New SWDocumentManager With {.Filename = assembly}
            Assert.True(reader.Load())
            ' Tabs and quotes are stripped before splitting on ';'; as the expected lines show,
            ' fields 0, 2, 7 and 8 come out as parent configuration, child configuration, BOM
            ' exclusion and count.
            Dim rows = reader.GetXRefsWithConftoHashtable(run.Scan, Nothing).Values.Cast(Of String)().
                Select(Function(v) v.Replace(vbTab, "").Replace("""", "").Split(";"c)).
                Select(Function(f) String.Join(" ", f(0), f(2), f(7), f(8))).OrderBy(Function(r) r)
            ' Bolt/M8 and bolt.sldprt/m8 merge into the count of 2, the component without an
            ' excluded line is NotDefined, and B's identical instance is counted apart from A's.
            Assert.Equal({"A M10 swDmExcludeFromBOM_FALSE 1", "A M8 swDmExcludeFromBOM_FALSE 2", "A M8 swDmExcludeFromBOM_NotDefined 1",
                          "A M8 swDmExcludeFromBOM_TRUE 1", "B M8 swDmExcludeFromBOM_FALSE 1"}, rows)
        End Using
    End Sub

    ''' <summary>
    ''' A document that can't be opened goes to DocErrors with the Document Manager's reason: not a
    ''' SOLIDWORKS file, newer than the Document Manager reads, read-only while opened for the
    ''' upgrade pool. A bare _SLDPRT name opens as a part.
    ''' </summary>
    <Fact>
    Public Sub DocumentsThatCantBeOpenedAreLoggedWithTheReason()
        Using run As New SolidWorksFolder()
            ' Old.SLDPRT contains none of the lines Doc writes, so it is logged as a
            ' non-SOLIDWORKS document.
            File.WriteAllText(run.InScan("Old.SLDPRT"), "saved by something else")
            ' A version of 40000 is beyond what is read, so the drawing is logged as a future
            ' version.
            SolidWorksFolder.Doc(run.Scan, "Future.SLDDRW", "[Document]", "version=40000")
            ' The read-only attribute matters only with chkSWForUpgradePool: that run refuses the
            ' file, while the second run below reads its version.
            File.SetAttributes(SolidWorksFolder.Doc(run.Scan, "Locked.SLDASM", "[Document]", "version=14000"), FileAttributes.ReadOnly)
            ' _SLDPRT has no extension, yet it is read as a part and its version is written.
            SolidWorksFolder.Doc(run.Scan, "_SLDPRT", "[Document]", "version=11000")
            run.Start("chkWithDocVersion", "chkSWForUpgradePool")
            Assert.Equal({run.InScan("Future.SLDDRW") & ";Document Manager: swDmDocumentOpenErrorFutureVersion",
                          run.InScan("Locked.SLDASM") & ";Document Manager: swDmDocumentOpenErrorFileReadOnly",
                          run.InScan("Old.SLDPRT") & ";Document Manager: swDmDocumentOpenErrorNonSW"}, run.Rows("DocErrors.csv").OrderBy(Function(r) r))
            Assert.Contains(run.Q(run.InScan("_SLDPRT"), "11000"), run.Rows("SWDocVersions.csv"))
            ' Outputs are deleted before the second Start, so Rows sees only that run's rows.
            Array.ForEach(Directory.GetFiles(run.Out), AddressOf File.Delete)
            run.Start("chkWithDocVersion")
            Assert.Contains(run.Q(run.InScan("Locked.SLDASM"), "14000"), run.Rows("SWDocVersions.csv"))
        End Using
    End Sub

End Class
