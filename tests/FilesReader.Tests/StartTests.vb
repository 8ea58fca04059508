Imports System.Windows.Forms
Imports FilesReader

Public Class StartTests

    <Fact>
    Public Sub TheWindowOpensWithItsTabsAndChangedSettingsComeBackAfterARestart()
        Dim folder = Path.GetTempPath()
        Dim first As New ApplicationForm()
        first.Show()
        Assert.Equal({"tpCsvExport", "tpDatabaseExport", "tpJobBoxExport"}, first.CtrlTab.TabPages.Cast(Of TabPage).Select(Function(p) p.Name))
        Ctl(Of TextBox)(first, "txtScanPath").Text = folder
        first.chkInventor.Checked = Not first.chkInventor.Checked
        Ctl(Of CheckBox)(first, "chkWithDocCutListItems").Checked = Not Ctl(Of CheckBox)(first, "chkWithDocCutListItems").Checked
        Dim inventor = first.chkInventor.Checked, cutList = Ctl(Of CheckBox)(first, "chkWithDocCutListItems").Checked
        first.Close()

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
        Dim frm As New ApplicationForm()
        frm.Show()
        Ctl(Of TextBox)(frm, "txtScanPath").Text = folder
        Dim message = NextMessage()
        Ctl(Of Button)(frm, "btoStart").PerformClick()
        Assert.Equal("Please select an existing folder.", message())
        Assert.False(File.Exists(Ctl(Of TextBox)(frm, "txtAllDocumentsCSVFile").Text))
        frm.Close()
    End Sub

End Class
