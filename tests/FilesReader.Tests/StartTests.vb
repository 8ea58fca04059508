Imports System.Windows.Forms
Imports FilesReader

Public Class StartTests

    <Fact>
    Public Sub TheWindowOpensWithItsTabsAndChangedSettingsComeBackAfterARestart()
        ' The temp folder exists, so it is accepted and becomes the saved scan path.
        Dim folder = Path.GetTempPath()
        Dim first As New ApplicationForm()
        first.Show()
        Assert.Equal({"tpCsvExport", "tpDatabaseExport", "tpJobBoxExport"}, first.CtrlTab.TabPages.Cast(Of TabPage).Select(Function(p) p.Name))
        Ctl(Of TextBox)(first, "txtScanPath").Text = folder
        ' Both boxes are flipped from their loaded state, so the test holds whichever way the
        ' saved settings start.
        first.chkInventor.Checked = Not first.chkInventor.Checked
        Ctl(Of CheckBox)(first, "chkWithDocCutListItems").Checked = Not Ctl(Of CheckBox)(first, "chkWithDocCutListItems").Checked
        Dim inventor = first.chkInventor.Checked, cutList = Ctl(Of CheckBox)(first, "chkWithDocCutListItems").Checked
        first.Close()

        ' Reload rereads the stored settings, so the second window shows what closing the first
        ' one saved rather than values still in memory.
        Global.FilesReader.My.MySettings.Default.Reload()
        Dim again As New ApplicationForm()
        again.Show()
        Assert.Equal(folder, Ctl(Of TextBox)(again, "txtScanPath").Text)
        Assert.Equal(inventor, again.chkInventor.Checked)
        Assert.Equal(cutList, Ctl(Of CheckBox)(again, "chkWithDocCutListItems").Checked)
        again.Close()
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("/no/such/folder")>
    Public Sub StartOnTheCsvTabRefusesAnEmptyOrMissingFolder(folder As String)
        ' ScanPath is set before the window is created, so the window opens on the empty or
        ' missing folder.
        Global.FilesReader.My.MySettings.Default.ScanPath = folder
        Dim frm As New ApplicationForm()
        frm.Show()
        Dim allFiles = Ctl(Of TextBox)(frm, "txtAllDocumentsCSVFile").Text
        ' The all-documents file is deleted first, so its absence after the refused Start shows
        ' that nothing was written.
        File.Delete(allFiles)
        Dim message = NextMessage()
        Ctl(Of Button)(frm, "btoStart").PerformClick()
        Assert.Equal("Please select an existing folder.", message())
        Assert.False(File.Exists(allFiles))
        frm.Close()
    End Sub

    <Fact>
    Public Sub TheFolderButtonOpensAFolderDialogWhoseChoiceBecomesTheScanPath()
        Dim chosen = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "chosen-scan")).FullName
        Global.FilesReader.My.MySettings.Default.ScanPath = chosen
        Dim frm As New ApplicationForm()
        frm.Show()
        ' Start is disabled beforehand, so its enabled state afterwards shows that choosing a
        ' folder turns it back on.
        Ctl(Of Button)(frm, "btoStart").Enabled = False
        Dim dialog As String = Nothing
        ' The handler is registered before the click, since the folder dialog is shown while
        ' PerformClick is still running.
        WhenOpen("DialogForm", Sub(d)
                                   dialog = d.Text
                                   d.AcceptButton.PerformClick()
                               End Sub)
        Ctl(Of Button)(frm, "btoDocumentPath").PerformClick()
        Assert.Equal("Browse For Folder", dialog)
        ' The dialog opens on the scan folder; OK keeps it, with the "\" the code appends.
        Assert.Equal(chosen & "\", Ctl(Of TextBox)(frm, "txtScanPath").Text)
        Assert.True(Ctl(Of Button)(frm, "btoStart").Enabled)
        frm.Close()
    End Sub

End Class
