' Exports scanned file records into a job queue table, writes the progress log shown in txtINFO,
' and keeps the option controls of each document-type group enabled or disabled to match their
' checkboxes. JobBoxExport checks two sets of connection fields, reads the empty JOBLIST schema
' from the target and the file rows from the source, builds one JOBLIST row per file in memory,
' and writes them all with a single Insert. Log is the shared status channel; it pumps window
' messages so the form repaints during long loops. The checkbox handlers follow one rule: a child
' control is enabled only while its parent option is checked. EnableControls recomputes every
' control in its group from the current checkbox states, so the handlers that call it can fire in
' any order.
Imports SOLROTIA.FrameWork.Common
Imports System.IO


Partial Public Class ApplicationForm
    Inherits System.Windows.Forms.Form

    Private Sub JobBoxExport()
        ' An empty message with removelast replaces the whole log with a blank line, so each
        ' export starts with a cleared log. ShowLog is forced True, so the log is cleared even
        ' when _ShowInfo is off.
        Log("", True, True)
        Dim SQL As String = ""
        ' The target (job box) fields are on the current tab, so these checks only focus the
        ' field. The source fields below sit on tpDatabaseExport, so those checks switch tabs
        ' first to make the focused field visible.
        If String.IsNullOrEmpty(txtSqlServerJobBox.Text) Then
            MsgBox("SQL Server is empty", MsgBoxStyle.Critical)
            txtSqlServerJobBox.Focus()
            Exit Sub
        End If
        If String.IsNullOrEmpty(cboSqlDatabaseJobBox.Text) Then
            MsgBox("SQL Database is empty", MsgBoxStyle.Critical)
            cboSqlDatabaseJobBox.Focus()
            Exit Sub
        End If
        ' A user name is required only without integrated security. The password is never checked,
        ' so an empty one is passed through.
        If chkSqlIntegratedSecurityJobBox.Checked = False Then
            If String.IsNullOrEmpty(txtSqlUserJobBox.Text) Then
                MsgBox("SQL User is empty", MsgBoxStyle.Critical)
                txtSqlUserJobBox.Focus()
                Exit Sub
            End If
        End If
        If String.IsNullOrEmpty(txtJobnameJobBox.Text) Then
            MsgBox("Jobname is empty", MsgBoxStyle.Critical)
            txtJobnameJobBox.Focus()
            Exit Sub
        End If

        If String.IsNullOrEmpty(txtSqlServer.Text) Then
            MsgBox("SQL Server is empty", MsgBoxStyle.Critical)
            CtrlTab.SelectedTab = tpDatabaseExport
            txtSqlServer.Focus()
            Exit Sub
        End If
        If String.IsNullOrEmpty(cboSqlDatabase.Text) Then
            MsgBox("SQL Database is empty", MsgBoxStyle.Critical)
            CtrlTab.SelectedTab = tpDatabaseExport
            cboSqlDatabase.Focus()
            Exit Sub
        End If
        If chkSqlIntegratedSecurity.Checked = False Then
            If String.IsNullOrEmpty(txtSqlUser.Text) Then
                MsgBox("SQL User is empty", MsgBoxStyle.Critical)
                CtrlTab.SelectedTab = tpDatabaseExport
                txtSqlUser.Focus()
                Exit Sub
            End If
        End If

        'SQLUtil from Source
        Dim sqlUtilSource = New SqlUtil(txtSqlServer.Text, cboSqlDatabase.Text, txtSqlUser.Text, txtSqlPassword.Text, chkSqlIntegratedSecurity.Checked)
        ' A Nothing connection counts as a failed connect and ends the export. The tab switch
        ' leaves the user on the source settings.
        If sqlUtilSource.Connection Is Nothing Then
            CtrlTab.SelectedTab = tpDatabaseExport
            Exit Sub
        End If
        'SQLUtil to target 
        Dim sqlutilJobbox = New SqlUtil(txtSqlServerJobBox.Text, cboSqlDatabaseJobBox.Text, txtSqlUserJobBox.Text, txtSqlPasswordJobBox.Text, chkSqlIntegratedSecurityJobBox.Checked)
        If sqlutilJobbox.Connection Is Nothing Then
            Exit Sub
        End If

        Log("Read JOBLIST")
        ' The 1=0 filter returns no rows but still returns the JOBLIST column schema. NewRow then
        ' yields rows with the right columns, and Insert can write them back to that table.
        SQL = "SELECT * FROM JOBLIST WHERE 1=0" 'Select no Data to speed up
        Dim dataJOBLIST As DataTable = sqlutilJobbox.Read(SQL)
        If dataJOBLIST Is Nothing Then
            Exit Sub
        End If

        Log("Read FilesReader_Files")
        ' Replace removes the extension text from the file name, e.g. Filename "report.csv" with
        ' Extension ".csv" gives FilenameOnly "report". The rows are sorted by Level as an
        ' integer, highest first, so a Level that is not an integer string makes the query fail on
        ' the server.
        SQL = "Select Fullfilename,Path,Replace(Filename,Extension,'') as FilenameOnly ,Extension, Level FROM FilesReader_Files WHERE Level  IS NOT NULL ORDER BY CONVERT(int,Level) DESC"
        Dim data As DataTable = sqlUtilSource.Read(SQL)
        If data Is Nothing Then
            Exit Sub
        End If
        ' Rows with a null Level are excluded by the query, so this also catches a table whose
        ' rows all lack a Level.
        If data.Rows.Count = 0 Then
            MsgBox("Table ""FilesReader_Files"" have no rows or Level is null.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Try
            Log("Create JobBox entries")
            Log("")
            Dim i As Integer = 0
            Dim countRows As Integer = data.Rows.Count
            For Each rowData As DataRow In data.Rows
                ' Progress is reported every 1000 rows: when i is 999 the line reads "Row 1000/N".
                ' Because removelast is True, each progress line replaces the whole log instead of
                ' piling up.
                If i Mod 1000 = 999 Then
                    Log(String.Format("{0}Row {1}/{2}", vbTab, (i + 1).ToString, countRows.ToString), True, _ShowInfo)
                End If
                i += 1
                Dim rowJOBLIST As DataRow = dataJOBLIST.NewRow
                rowJOBLIST.Item("JOB_TYP") = "CUST"
                rowJOBLIST.Item("JOB_NAME") = txtJobnameJobBox.Text
                ' The parameter packs four fields, each wrapped in "<:" and ":>", always in the
                ' order full name, path, name without extension, extension. Whatever reads
                ' JOB_PARAMETER must split it in that order.
                Dim JOB_PARAMETER As String = ""
                JOB_PARAMETER += "<:" + rowData.Item("Fullfilename") + ":>"
                JOB_PARAMETER += "<:" + rowData.Item("Path") + ":>"
                JOB_PARAMETER += "<:" + rowData.Item("FilenameOnly") + ":>"
                JOB_PARAMETER += "<:" + rowData.Item("Extension") + ":>"
                rowJOBLIST.Item("JOB_PARAMETER") = JOB_PARAMETER
                ' Date and time are taken per row as local-time strings ("dd.MM.yyyy" and
                ' "HH:mm"), so rows built across a minute boundary can carry different times.
                rowJOBLIST.Item("JOB_GETDATE") = Format(Now.ToString("dd.MM.yyyy"), "")
                rowJOBLIST.Item("JOB_GETTIME") = Format(Now.ToString("HH:mm"), "")
                rowJOBLIST.Item("JOB_FROMUSER") = "FilesReader"
                ' Every new job is written with JOB_TYP "CUST", JOB_FROMUSER "FilesReader" and
                ' JOB_STATE "0".
                rowJOBLIST.Item("JOB_STATE") = "0"
                ' Val reads the leading number of the Level text, so the priority equals the
                ' Level. Because of the ORDER BY, rows are added in descending priority.
                rowJOBLIST.Item("JOB_PRIORITY") = Val(rowData.Item("Level").ToString)
                dataJOBLIST.Rows.Add(rowJOBLIST)
            Next
            Log("Write JobBox entries")
            ' All rows go to the target in one Insert after the loop. If building any row throws,
            ' nothing is written. If Insert reports failure, the method ends without the
            ' "Finished" line.
            If Not sqlutilJobbox.Insert(dataJOBLIST) Then
                Exit Sub
            End If
            Log("Finished" & vbNewLine)
        Catch ex As Exception
            ' The error goes both to the on-screen log and, with the full exception text, to the
            ' error file as a line beginning with "ERROR;".
            Log(String.Format("Error: " & ex.Message))
            FileHandler.WriteASCIIFileUTF8(_errorFilename, True, "ERROR;" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The short form appends rather than replaces, and writes only when _ShowInfo is set.
    ''' </summary>
    Public Sub Log(ByVal message As String)
        Log(message, False, _ShowInfo)
    End Sub

    ''' <summary>
    ''' With removelast the text box is overwritten, otherwise the line is appended. An empty
    ''' message omits the timestamp, so Log("") produces a bare separator line. DoEvents processes
    ''' pending window messages, so the form repaints and other UI events can be handled while a
    ''' long loop is still running.
    ''' </summary>
    Public Sub Log(ByVal message As String, ByVal removelast As Boolean, ByVal ShowLog As Boolean)
        If ShowLog Then
            If removelast Then
                txtINFO.Text = String.Format("{0}  {1}", IIf(message.Length > 0, Date.Now.ToString, ""), message & vbNewLine)
            Else
                txtINFO.AppendText(String.Format("{0}  {1}", IIf(message.Length > 0, Date.Now.ToString, ""), message & vbNewLine))
            End If
            Application.DoEvents()
        End If
    End Sub

#Region "Inventor"
    ''' <summary>
    ''' Checking the box resets the path to _referencesFilenameInventor, which overwrites any edit
    ''' the user made. Unchecking only disables the controls and keeps the text.
    ''' </summary>
    Private Sub chkWithReferencesInventor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWithReferencesInventor.CheckedChanged
        If chkWithReferencesInventor.Checked = True Then
            txtReferenceCSVFileInventor.Enabled = True
            btoViewReferencesInventor.Enabled = True
            txtReferenceCSVFileInventor.Text = _referencesFilenameInventor
        Else
            txtReferenceCSVFileInventor.Enabled = False
            btoViewReferencesInventor.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The properties filter controls follow the same checkbox, so a filter can be entered only
    ''' while properties export is on.
    ''' </summary>
    Private Sub chkWithDocPropertiesInventor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWithDocPropertiesInventor.CheckedChanged
        If chkWithDocPropertiesInventor.Checked = True Then
            txtPropertiesCSVFileInventor.Enabled = True
            btoViewPropertiesInventor.Enabled = True
            txtPropertiesCSVFileInventor.Text = _propertiesFilenameInventor
            txtINVPropertiesFilter.Enabled = True
            lblINVPropertiesFilter.Enabled = True
        Else
            txtPropertiesCSVFileInventor.Enabled = False
            btoViewPropertiesInventor.Enabled = False
            txtINVPropertiesFilter.Enabled = False
            lblINVPropertiesFilter.Enabled = False
        End If
    End Sub

    Private Sub chkWithDocVersionInventor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWithDocVersionInventor.CheckedChanged
        If chkWithDocVersionInventor.Checked = True Then
            txtVersionCSVFileInventor.Enabled = True
            txtVersionCSVFileInventor.Text = _versionFilenameInventor
            btoViewVersionInventor.Enabled = True
        Else
            txtVersionCSVFileInventor.Enabled = False
            btoViewVersionInventor.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Process.Start with a file path opens the file in its associated program. A missing file or
    ''' missing association surfaces as a message box, not as a crash.
    ''' </summary>
    Private Sub btoViewReferencesInventor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoViewReferencesInventor.Click
        Try
            System.Diagnostics.Process.Start(txtReferenceCSVFileInventor.Text)
        Catch exc As Exception
            MsgBox(exc.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btoViewPropertiesInventor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoViewPropertiesInventor.Click
        Try
            System.Diagnostics.Process.Start(txtPropertiesCSVFileInventor.Text)
        Catch exc As Exception
            MsgBox(exc.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btoViewVersionInventor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoViewVersionInventor.Click
        Try
            System.Diagnostics.Process.Start(txtVersionCSVFileInventor.Text)
        Catch exc As Exception
            MsgBox(exc.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecking the option empties the log at once. Checking it again does not restore earlier
    ''' text.
    ''' </summary>
    Private Sub chkShowLog_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowLog.CheckedChanged
        If chkShowLog.Checked = False Then
            txtINFO.Text = ""
        End If
    End Sub

#End Region

#Region "SolidWorks"
    Private Sub chkSOLIDWORKS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSOLIDWORKS.CheckedChanged
        ' All four checkboxes of this group route to EnableControls, so the whole group is
        ' recomputed from the full checkbox state whichever one changed.
        EnableControls(sender.name)
    End Sub

    ''' <summary>
    ''' Reads all checkbox states once at the start, then sets each dependent control. When the main
    ''' checkbox is off, every control here ends disabled regardless of the type checkboxes.
    ''' </summary>
    Private Sub EnableControls(ByVal ControlSenderName As String)
        Dim chkSOLIDWORKSChecked As Boolean = chkSOLIDWORKS.Checked
        Dim SWPartsChecked As Boolean = chkSWParts.Checked
        Dim SWAssembliesChecked As Boolean = chkSWAssemblies.Checked
        Dim SWDrawingsChecked As Boolean = chkSWDrawings.Checked
        Dim ToEnable As Boolean
        If chkSOLIDWORKSChecked = False Then
            ToEnable = False
        Else
            ToEnable = True
        End If

        chkSWParts.Enabled = ToEnable
        chkSWAssemblies.Enabled = ToEnable
        chkSWDrawings.Enabled = ToEnable
        chkExtractBitmap.Enabled = ToEnable

        ' chkSWForUpgradePool is set here and then set again by the next block, and the later
        ' assignment wins. Its final state is main checked and (assemblies or drawings): with only
        ' parts checked it ends disabled, and with only drawings checked it ends enabled.
        If (SWAssembliesChecked Or SWPartsChecked) And chkSOLIDWORKSChecked Then
            chkSWForUpgradePool.Enabled = True
        Else
            chkSWForUpgradePool.Enabled = False
        End If

        ' References, references with configurations and the pool folder need assemblies or
        ' drawings to be selected.
        If (SWAssembliesChecked Or SWDrawingsChecked) And chkSOLIDWORKSChecked Then
            chkWithReferences.Enabled = True
            txtReferenceCSVFile.Enabled = True
            btoViewReferences.Enabled = True
            chkWithReferencesAndConfigurations.Enabled = True
            txtReferenceWithConfigurationCSVFile.Enabled = True
            btoViewReferencesWithConfiguration.Enabled = True
            lblSWPoolFolder.Enabled = True
            txtSWPoolfolder.Enabled = True
            chkSWForUpgradePool.Enabled = True
        Else
            chkWithReferences.Enabled = False
            txtReferenceCSVFile.Enabled = False
            btoViewReferences.Enabled = False
            chkWithReferencesAndConfigurations.Enabled = False
            txtReferenceWithConfigurationCSVFile.Enabled = False
            btoViewReferencesWithConfiguration.Enabled = False
            lblSWPoolFolder.Enabled = False
            txtSWPoolfolder.Enabled = False
            chkSWForUpgradePool.Enabled = False
        End If

        ' Properties, version and cut-list controls depend only on the main checkbox, not on which
        ' document types are selected.
        chkWithDocProperties.Enabled = ToEnable
        txtPropertiesCSVFile.Enabled = ToEnable
        btoViewProperties.Enabled = ToEnable
        lblFilter.Enabled = ToEnable
        TXTSWPropertiesFilter.Enabled = ToEnable

        ' Configuration names are offered only when parts or assemblies are selected.
        If ToEnable And (SWAssembliesChecked Or SWPartsChecked) Then
            chkGetAllConfigurationnames.Enabled = True
            txtConfigurationNamesCSVFile.Enabled = True
            btoViewConfigurations.Enabled = True
        Else
            chkGetAllConfigurationnames.Enabled = False
            txtConfigurationNamesCSVFile.Enabled = False
            btoViewConfigurations.Enabled = False
        End If

        chkWithDocVersion.Enabled = ToEnable
        txtVersionCSVFile.Enabled = ToEnable
        btoViewVersion.Enabled = ToEnable

        ' This enables the revision table path without looking at chkSWDrawingsRevisionTable. That
        ' checkbox's own handler adjusts the path and view button when it changes afterwards.
        If ToEnable And SWDrawingsChecked Then
            txtSWRevisonTableCSVFile.Enabled = True
            chkSWDrawingsRevisionTable.Enabled = True
        Else
            txtSWRevisonTableCSVFile.Enabled = False
            chkSWDrawingsRevisionTable.Enabled = False
        End If

        chkWithDocCutListItems.Enabled = ToEnable
        txtCutListItemsCSVFile.Enabled = ToEnable
        btoViewCutListItems.Enabled = ToEnable
    End Sub

    ''' <summary>
    ''' Enables or disables every control of this group together. Child fields therefore become
    ''' enabled even when their own option checkbox is unchecked, until that checkbox changes.
    ''' </summary>
    Private Sub chkInventor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkInventor.CheckedChanged
        Dim ToEnable As Boolean
        If chkInventor.Checked = False Then
            ToEnable = False
        Else
            ToEnable = True
        End If
        chkWithReferencesInventor.Enabled = ToEnable
        txtReferenceCSVFileInventor.Enabled = ToEnable
        btoViewReferencesInventor.Enabled = ToEnable

        chkWithDocPropertiesInventor.Enabled = ToEnable
        txtPropertiesCSVFileInventor.Enabled = ToEnable
        btoViewPropertiesInventor.Enabled = ToEnable
        lblINVPropertiesFilter.Enabled = ToEnable
        txtINVPropertiesFilter.Enabled = ToEnable

        chkWithDocVersionInventor.Enabled = ToEnable
        txtVersionCSVFileInventor.Enabled = ToEnable
        btoViewVersionInventor.Enabled = ToEnable

        chkIsIFactory.Enabled = ToEnable
        txtiFactoryCSVFileInventor.Enabled = ToEnable
        btoViewiFactoryInventor.Enabled = ToEnable
        chkWithReferencesInventor.Enabled = ToEnable
        chkInvParts.Enabled = ToEnable
        chkInvAssemblies.Enabled = ToEnable
        chkInvDrawings.Enabled = ToEnable
    End Sub

    ''' <summary>
    ''' The all-files CSV controls follow the checkbox that includes files outside the named groups.
    ''' </summary>
    Private Sub chkCheckAllOtherFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCheckAllOtherFiles.CheckedChanged
        Dim ToEnable As Boolean
        If chkCheckAllOtherFiles.Checked = False Then
            ToEnable = False
        Else
            ToEnable = True
        End If
        chkGetAllFileInformation.Enabled = ToEnable
        txtAllDocumentsCSVFile.Enabled = ToEnable
        btoViewtxtAllDocuments.Enabled = ToEnable
    End Sub

    ''' <summary>
    ''' Pre-selects the current scan path, with a trailing backslash added, when that folder exists.
    ''' Cancelling leaves both the text box and the Start button unchanged.
    ''' </summary>
    Private Sub btoDocumentPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoDocumentPath.Click
        Dim dialog As New SOLROTIA.FrameWork.Common.Dialogs.FolderBrowserDialog
        _folderName = txtScanPath.Text

        With dialog
            If IO.Directory.Exists(_folderName) Then
                .SelectedPath = _folderName
                If Not .SelectedPath.EndsWith("\") Then
                    .SelectedPath &= "\"
                End If
            End If

            If .ShowDialog() = True Then
                _folderName = .SelectedPath
            Else
                Exit Sub
            End If
        End With
        ' Start is enabled only after a non-empty folder has been chosen.
        If Len(_folderName) = 0 Then Exit Sub

        txtScanPath.Text = _folderName

        btoStart.Enabled = True
    End Sub

    ''' <summary>
    ''' Mirrors chkWithReferencesInventor onto the reference view button.
    ''' </summary>
    Private Sub chkForUpgradeInventor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ToEnable As Boolean
        If chkWithReferencesInventor.Checked = False Then
            ToEnable = False
        Else
            ToEnable = True
        End If
        btoViewReferencesInventor.Enabled = ToEnable
    End Sub

    ''' <summary>
    ''' The pool folder field and its label are usable only while the upgrade pool option is
    ''' checked.
    ''' </summary>
    Private Sub chkSWForUpgradePool_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSWForUpgradePool.CheckedChanged
        Dim ToEnable As Boolean
        If chkSWForUpgradePool.Checked = False Then
            ToEnable = False
        Else
            ToEnable = True
        End If
        txtSWPoolfolder.Enabled = ToEnable
        lblSWPoolFolder.Enabled = ToEnable
    End Sub

    Private Sub btoViewDrawingsRevisionTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoViewDrawingsRevisionTable.Click
        Try
            System.Diagnostics.Process.Start(txtSWRevisonTableCSVFile.Text)
        Catch exc As Exception
            MsgBox(exc.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub chkSWDrawings_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSWDrawings.CheckedChanged
        EnableControls(sender.name)
    End Sub

    ''' <summary>
    ''' The revision table path and its view button follow this checkbox.
    ''' </summary>
    Private Sub chkSWDrawingsRevisionTable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSWDrawingsRevisionTable.CheckedChanged
        Dim ToEnable As Boolean
        If chkSWDrawingsRevisionTable.Checked = False Then
            ToEnable = False
        Else
            ToEnable = True
        End If
        txtSWRevisonTableCSVFile.Enabled = ToEnable
        btoViewDrawingsRevisionTable.Enabled = ToEnable
    End Sub

    ''' <summary>
    ''' ExitApp runs on every closing attempt, before the form is disposed.
    ''' </summary>
    Private Sub ApplicationForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
        Me.Closing
        ExitApp()
    End Sub

#End Region

    ''' <summary>
    ''' Copies the source connection settings into the job box fields, so both exports point at the
    ''' same server and database with the same credentials.
    ''' </summary>
    Private Sub btoCopyDBCredentials_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoCopyDBCredentials.Click
        txtSqlUserJobBox.Text = txtSqlUser.Text
        txtSqlPasswordJobBox.Text = txtSqlPassword.Text
        txtSqlServerJobBox.Text = txtSqlServer.Text
        txtSqlPasswordJobBox.Text = txtSqlPassword.Text
        chkSqlIntegratedSecurityJobBox.Checked = chkSqlIntegratedSecurity.Checked
        cboSqlDatabaseJobBox.Text = cboSqlDatabase.Text
    End Sub

    Private Sub chkSWAssemblies_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSWAssemblies.CheckedChanged
        EnableControls(sender.name)
    End Sub

    Private Sub chkSWParts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSWParts.CheckedChanged
        EnableControls(sender.name)
    End Sub

    ''' <summary>
    ''' Only file drops get the Copy effect. Other data keeps the default effect, so the drop is
    ''' refused.
    ''' </summary>
    Private Sub INFO_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtINFO.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Setting the Copy effect on enter as well lets the cursor show the drop is allowed as soon as
    ''' it enters the box.
    ''' </summary>
    Private Sub INFO_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtINFO.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Log files are set up once per drop, and nothing is analysed if that fails. Each dropped file
    ''' is then analysed with Nothing as the second argument and its own folder as the third.
    ''' </summary>
    Private Sub INFO_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtINFO.DragDrop
        Dim aryFiles() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop, True), String())
        If Not InitLogFiles() Then Exit Sub
        For Each sFile As String In aryFiles
            AnalyseFile(sFile, Nothing, Path.GetDirectoryName(sFile))
        Next
    End Sub

#Region "Datenbank"
    ''' <summary>
    ''' The second test sees the tab the first block just selected. A click on tpCsvExport therefore
    ''' passes through tpDatabaseExport and ends on tpJobBoxExport.
    ''' </summary>
    Private Sub btoNext1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CtrlTab.SelectedTab.Name = "tpCsvExport" Then
            CtrlTab.TabPages("tpDatabaseExport").Visible = True
            CtrlTab.SelectedTab = CtrlTab.TabPages("tpDatabaseExport")
        End If
        If CtrlTab.SelectedTab.Name = "tpDatabaseExport" Then
            CtrlTab.TabPages("tpJobBoxExport").Visible = True
            CtrlTab.SelectedTab = CtrlTab.TabPages("tpJobBoxExport")
        End If
    End Sub

#End Region

#Region "SolidEdge"
    ''' <summary>
    ''' Enables or disables all controls of this group together, including the three document type
    ''' checkboxes.
    ''' </summary>
    Private Sub chkSolidEdge_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSolidEdge.CheckedChanged
        Dim ToEnable As Boolean

        If chkSolidEdge.Checked = True Then
            ToEnable = True
        Else
            ToEnable = False
        End If
        chkWithReferencesSolidEdge.Enabled = ToEnable
        txtReferenceCSVFileSolidEdge.Enabled = ToEnable
        btoViewReferencesSolidEdge.Enabled = ToEnable

        chkWithPropertiesSolidEdge.Enabled = ToEnable
        txtPropertiesCSVFileSolidEdge.Enabled = ToEnable
        btoViewPropertiesSolidEdge.Enabled = ToEnable
        lblSEPropertiesFilter.Enabled = ToEnable
        txtSEPropertiesFilter.Enabled = ToEnable

        chkSEParts.Enabled = ToEnable
        chkSEAssemblies.Enabled = ToEnable
        chkSEDrawings.Enabled = ToEnable
        chkWithReferencesSolidEdge.Enabled = ToEnable
    End Sub

    ''' <summary>
    ''' Checking resets the path to _referencesFilenameSolidedge. Unchecking keeps the text and
    ''' disables the path and button.
    ''' </summary>
    Private Sub chkWithReferencesSolidEdge_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWithReferencesSolidEdge.CheckedChanged
        If chkWithReferencesSolidEdge.Checked = True Then
            txtReferenceCSVFileSolidEdge.Enabled = True
            btoViewReferencesSolidEdge.Enabled = True
            txtReferenceCSVFileSolidEdge.Text = _referencesFilenameSolidedge
        Else
            txtReferenceCSVFileSolidEdge.Enabled = False
            btoViewReferencesSolidEdge.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The properties filter is tied to the properties option, as in the other groups.
    ''' </summary>
    Private Sub chkWithPropertiesSolidEdge_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWithPropertiesSolidEdge.CheckedChanged
        If chkWithPropertiesSolidEdge.Checked = True Then
            txtPropertiesCSVFileSolidEdge.Enabled = True
            btoViewPropertiesSolidEdge.Enabled = True
            txtPropertiesCSVFileSolidEdge.Text = _propertiesFilenameSolidedge
            txtSEPropertiesFilter.Enabled = True
            lblSEPropertiesFilter.Enabled = True
        Else
            txtPropertiesCSVFileSolidEdge.Enabled = False
            btoViewPropertiesSolidEdge.Enabled = False
            txtSEPropertiesFilter.Enabled = False
            lblSEPropertiesFilter.Enabled = False
        End If
    End Sub

    Private Sub btoViewReferencesSolidEdge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoViewReferencesSolidEdge.Click
        Try
            System.Diagnostics.Process.Start(txtReferenceCSVFileSolidEdge.Text)
        Catch exc As Exception
            MsgBox(exc.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btoViewPropertiesSolidEdge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoViewPropertiesSolidEdge.Click
        Try
            System.Diagnostics.Process.Start(txtPropertiesCSVFileSolidEdge.Text)
        Catch exc As Exception
            MsgBox(exc.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves all three type checkboxes. References are disabled only when parts is the
    ''' sole selection. With nothing checked, or with parts plus assemblies or drawings, the else
    ''' branch enables them.
    ''' </summary>
    Private Sub chkSEParts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSEParts.CheckedChanged, chkSEAssemblies.CheckedChanged, chkSEDrawings.CheckedChanged
        ' Properties are re-enabled whenever the parts checkbox itself is enabled, i.e. while the
        ' group is switched on.
        If chkSEParts.Enabled Then
            chkWithPropertiesSolidEdge.Enabled = True
        End If
        If chkSEParts.Checked And (chkSEAssemblies.Checked = False And chkSEDrawings.Checked = False) Then
            txtReferenceCSVFileSolidEdge.Enabled = False
            chkWithReferencesSolidEdge.Enabled = False
            btoViewReferencesSolidEdge.Enabled = False
        Else
            txtReferenceCSVFileSolidEdge.Enabled = True
            chkWithReferencesSolidEdge.Enabled = True
            btoViewReferencesSolidEdge.Enabled = True
        End If
    End Sub


#End Region


    Private Sub btoViewCutlistItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoViewCutListItems.Click
        Try
            System.Diagnostics.Process.Start(txtCutListItemsCSVFile.Text)
        Catch exc As Exception
            MsgBox(exc.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub tabSOLIDWORKS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabSOLIDWORKS.Click

    End Sub

    Private Sub btoViewiFactoryInventor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoViewiFactoryInventor.Click
        Try
            System.Diagnostics.Process.Start(txtiFactoryCSVFileInventor.Text)
        Catch exc As Exception
            MsgBox(exc.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Checking resets the path to _iFactoryFilenameInventor, and unchecking disables the path and
    ''' its view button.
    ''' </summary>
    Private Sub chkIsIFactory_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIsIFactory.CheckedChanged
        If chkIsIFactory.Checked = True Then
            txtiFactoryCSVFileInventor.Enabled = True
            txtiFactoryCSVFileInventor.Text = _iFactoryFilenameInventor
            btoViewiFactoryInventor.Enabled = True
        Else
            txtiFactoryCSVFileInventor.Enabled = False
            btoViewiFactoryInventor.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The base Dispose runs in Finally, so the form is released even if disposing the components
    ''' throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
