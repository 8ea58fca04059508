Imports System.Windows.Forms
Imports FilesReader

Public Class LogAndOptionTests

    <Fact>
    Public Sub TheLogBoxShowsMessagesWhileShowLogIsOnAndIsClearedWhenItGoesOff()
        Dim frm As New ApplicationForm()
        frm.Show()
        frm.chkShowLog.Checked = True
        frm.Log("first")
        frm.Log("second", False, True)
        ' Each line is split on two blanks and its last part kept, so only the message after the
        ' line prefix is compared and empty lines are ignored.
        Assert.Equal({"first", "second"}, frm.txtINFO.Lines.Where(Function(l) l.Length > 0).Select(Function(l) l.Split({"  "}, StringSplitOptions.None).Last()))
        frm.Log("only", True, True)
        ' After the call with True as second argument, the first line ends with the new message.
        Assert.EndsWith("  only", frm.txtINFO.Lines.First())

        ' Clearing chkShowLog empties the box, and messages logged while it is off stay hidden.
        frm.chkShowLog.Checked = False
        Assert.Equal("", frm.txtINFO.Text)
        frm.Log("hidden", False, False)
        Assert.Equal("", frm.txtINFO.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub TheSolidworksBoxesEnableTheOptionsThatTheirDocumentTypesHave()
        Dim frm As New ApplicationForm()
        frm.Show()
        Dim enabled = Function(name As String) Ctl(frm, name).Enabled
        Dim sw = Ctl(Of CheckBox)(frm, "chkSOLIDWORKS")
        Dim parts = Ctl(Of CheckBox)(frm, "chkSWParts"), assemblies = Ctl(Of CheckBox)(frm, "chkSWAssemblies"), drawings = Ctl(Of CheckBox)(frm, "chkSWDrawings")

        sw.Checked = True : parts.Checked = True : assemblies.Checked = False : drawings.Checked = False
        ' With parts only, the reference, upgrade-pool and revision-table options are disabled,
        ' while configuration names and document properties are enabled.
        Assert.Equal({False, False, True, False, True}, {enabled("chkWithReferences"), enabled("chkSWForUpgradePool"), enabled("chkGetAllConfigurationnames"), enabled("chkSWDrawingsRevisionTable"), enabled("chkWithDocProperties")})

        drawings.Checked = True
        ' Adding drawings enables the reference, upgrade-pool and revision-table boxes too.
        Assert.Equal({True, True, True, True}, {enabled("chkWithReferences"), enabled("chkSWForUpgradePool"), enabled("chkGetAllConfigurationnames"), enabled("chkSWDrawingsRevisionTable")})

        sw.Checked = False
        ' Clearing chkSOLIDWORKS disables the document-type boxes and the dependent options.
        Assert.Equal({False, False, False, False, False}, {enabled("chkSWParts"), enabled("chkWithReferences"), enabled("chkWithDocProperties"), enabled("chkWithDocVersion"), enabled("chkWithDocCutListItems")})
        frm.Close()
    End Sub

End Class
