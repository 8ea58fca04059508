' Restores the scan options from application settings when the form loads, builds every CSV and
' log output path beside the executable, and writes the options back to settings in ExitApp. The
' Start button validates input and then hands off to the CSV, database or JobBox export, depending
' on which tab is selected. The option checkboxes report their control name to EnableControls, and
' the view buttons open an output file in its associated program. Both SQL database combo boxes
' share one drop-down handler and one selection handler. These list the databases on a server and
' add a trailing entry for creating a new one. DbCheckOrCreate then checks or creates the chosen
' database, and text changes are deferred through BeginInvoke.
Imports System.Reflection
Imports System.IO
Imports SolidWorks.Interop.SwDocumentMgr
Imports System.Data.SqlClient
Imports SOLROTIA.FrameWork.Common


Partial Public Class ApplicationForm
    Inherits System.Windows.Forms.Form

    Private _docCounter As Long = 0

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Control setup beyond the designer defaults is done in Init, which the Load handler calls,
    ''' not here.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Clears the log box and progress bar, derives each output path from Application.StartupPath
    ''' and shows it in its text box, and restores checkbox states and filters from My.Settings.
    ''' EnableControls runs only after every state is loaded, so the enabled state matches the
    ''' restored values.
    ''' </summary>
    Private Sub Init()

        txtINFO.Clear()
        ' _ShowInfo is read from the checkbox only here, so it holds the checkbox state at
        ' startup.
        _ShowInfo = chkShowLog.Checked
        txtINFO.AllowDrop = True
        ctrlProgress.Value = 0

        ' File for exact position of all documents
        _allDocumentFiles = Application.StartupPath & "\AllDocumentFiles.csv"
        txtAllDocumentsCSVFile.Text = _allDocumentFiles


        ' These two options are not taken from settings and always start checked, and ExitApp does
        ' not save them.
        chkCheckAllOtherFiles.Checked = True
        chkGetAllFileInformation.Checked = True

        txtScanPath.Text = My.Settings.ScanPath
        ' btoStart_Click checks _folderName, which is copied from the text box only at this point.
        _folderName = txtScanPath.Text

        _referencesFilename = Application.StartupPath & "\SWDocReferences.csv"
        txtReferenceCSVFile.Text = _referencesFilename

        _referencesWithConfFilename = Application.StartupPath & "\SWDocReferencesWithConf.csv"
        txtReferenceWithConfigurationCSVFile.Text = _referencesWithConfFilename

        _propertiesFilename = Application.StartupPath & "\SWDocProperties.csv"
        txtPropertiesCSVFile.Text = _propertiesFilename


        _versionFilename = Application.StartupPath & "\SWDocVersions.csv"
        txtVersionCSVFile.Text = _versionFilename

        _configurationsFilename = Application.StartupPath & "\SWDocConfigurations.csv"
        txtConfigurationNamesCSVFile.Text = _configurationsFilename

        _revisiontableFilename = Application.StartupPath & "\SWDocRevisionTable.csv"
        txtSWRevisonTableCSVFile.Text = _revisiontableFilename

        _CutlistFilename = Application.StartupPath & "\SWDocCutlistItems.csv"
        txtCutListItemsCSVFile.Text = _CutlistFilename

        _errorFilename = Application.StartupPath & "\DocErrors.csv"
        txtErrorCSVFile.Text = _errorFilename

        _logCircularReferences = Application.StartupPath & "\CircularReferences.txt"
        txtLogCircularReferences.Text = _logCircularReferences

        chkSOLIDWORKS.Checked = My.Settings.ScanSOLIDWORKS
        chkSWParts.Checked = My.Settings.SWScanParts
        chkSWAssemblies.Checked = My.Settings.SWScanAssemblies
        chkSWDrawings.Checked = My.Settings.SWScanDrawings
        chkSWDrawingsRevisionTable.Checked = My.Settings.SWWithDrawingRevisionTable
        chkWithReferences.Checked = My.Settings.SWWithReferences
        chkSWForUpgradePool.Checked = My.Settings.SWWithPoolFolder
        txtSWPoolfolder.Text = My.Settings.SWPoolFolder
        chkWithDocProperties.Checked = My.Settings.SWWithProperties
        ' The field gets a leading ';' that the text box and the saved setting lack. For example,
        ' a setting of "A;B" gives ";A;B". ExitApp saves the text box, so the prefix is added only
        ' once per start. The Inventor and Solid Edge filters keep the raw value.
        _SWPropertiesFilter = ";" & My.Settings.SWPropertiesFilter
        TXTSWPropertiesFilter.Text = My.Settings.SWPropertiesFilter
        chkGetAllConfigurationnames.Checked = My.Settings.SWWithConfigurations
        chkWithDocVersion.Checked = My.Settings.SWWithVersions
        chkExtractBitmap.Checked = My.Settings.SWWithPreView
        chkWithDocCutListItems.Checked = My.Settings.SWWithCutlistItems
        ' These Inventor output paths are set in fields only and get no text box here.
        _referencesFilenameInventor = Application.StartupPath & "\InvDocReferences.csv"
        _propertiesFilenameInventor = Application.StartupPath & "\InvDocProperties.csv"
        _versionFilenameInventor = Application.StartupPath & "\InvDocVersions.csv"
        _iFactoryFilenameInventor = Application.StartupPath & "\InvDociFactory.csv"
        chkInventor.Checked = My.Settings.ScanInventor
        ' The Inventor part, assembly and drawing checkboxes are disabled regardless of any
        ' setting.
        chkInvParts.Enabled = False
        chkInvAssemblies.Enabled = False
        chkInvDrawings.Enabled = False
        chkWithReferencesInventor.Checked = My.Settings.InvWithReferences
        _InvPropertiesFilter = My.Settings.InvPropertiesFilter
        txtINVPropertiesFilter.Text = _InvPropertiesFilter
        chkWithDocVersionInventor.Checked = My.Settings.InvWithVersions

        _referencesFilenameSolidedge = Application.StartupPath & "\SEDocReferences.csv"
        _propertiesFilenameSolidedge = Application.StartupPath & "\SEDocProperties.csv"
        _versionFilenameSolidedge = Application.StartupPath & "\SEDocVersions.csv"
        chkSolidEdge.Checked = My.Settings.ScanSolidEdge
        chkWithReferencesSolidEdge.Checked = My.Settings.SEWithReferences
        _SEPropertiesFilter = My.Settings.SEPropertiesFilter
        txtSEPropertiesFilter.Text = _SEPropertiesFilter
        chkWithDocVersionInventor.Checked = My.Settings.InvWithVersions
        ' Called with an empty name once all states are restored, unlike the checkbox handlers,
        ' which pass the name of the control that changed.
        EnableControls("")

        Dim assem As Assembly = GetType(ApplicationForm).Assembly()
        Dim assemName As AssemblyName = assem.GetName
        Dim ver As Version = assemName.Version()

        lblVersion.Text = ("Build:" + ver.ToString())
    End Sub

    ''' <summary>
    ''' Copies the persisted subset of options back into My.Settings. Save then writes them, so the
    ''' next Init restores the same values. Text fields are stored as typed, including the
    ''' SOLIDWORKS filter without its ';' prefix.
    ''' </summary>
    Private Sub ExitApp()

        My.Settings.ScanPath = txtScanPath.Text

        ' Files to be scanned
        My.Settings.ScanSOLIDWORKS = chkSOLIDWORKS.Checked
        My.Settings.SWScanParts = chkSWParts.Checked
        My.Settings.SWScanAssemblies = chkSWAssemblies.Checked
        My.Settings.SWScanDrawings = chkSWDrawings.Checked
        My.Settings.SWWithDrawingRevisionTable = chkSWDrawingsRevisionTable.Checked

        My.Settings.SWWithReferences = chkWithReferences.Checked
        My.Settings.SWWithPoolFolder = chkSWForUpgradePool.Checked
        My.Settings.SWPoolFolder = txtSWPoolfolder.Text
        My.Settings.SWWithProperties = chkWithDocProperties.Checked
        My.Settings.SWPropertiesFilter = TXTSWPropertiesFilter.Text
        My.Settings.SWWithConfigurations = chkGetAllConfigurationnames.Checked
        My.Settings.SWWithVersions = chkWithDocVersion.Checked
        My.Settings.SWWithPreView = chkExtractBitmap.Checked
        My.Settings.SWWithCutlistItems = chkWithDocCutListItems.Checked
        My.Settings.ScanInventor = chkInventor.Checked
        My.Settings.InvWithReferences = chkWithReferencesInventor.Checked
        My.Settings.InvPropertiesFilter = txtINVPropertiesFilter.Text
        My.Settings.InvWithVersions = chkWithDocVersionInventor.Checked

        My.Settings.ScanSolidEdge = chkSolidEdge.Checked
        My.Settings.SEWithReferences = chkWithReferencesSolidEdge.Checked
        My.Settings.SEPropertiesFilter = txtSEPropertiesFilter.Text
        My.Settings.InvWithVersions = chkWithDocVersionInventor.Checked

        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The folder check and the pool prompt apply only to the CSV tab. A tab other than the three
    ''' handled here does nothing.
    ''' </summary>
    Private Sub btoStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoStart.Click

        If CtrlTab.SelectedTab Is tpCsvExport Then
            ' An empty or nonexistent folder stops the start whichever message box button is
            ' pressed.
            If ((_folderName.Length = 0) Or (Not Directory.Exists(_folderName))) Then
                MsgBox("Please select an existing folder.", MsgBoxStyle.AbortRetryIgnore)
                Exit Sub
            End If
        End If

        If CtrlTab.SelectedTab Is tpCsvExport Then
            ' Shown only when pool upgrade and references are both on while full file information
            ' is off.
            If (chkSWForUpgradePool.Checked AndAlso chkWithReferences.Checked AndAlso (Not chkGetAllFileInformation.Checked)) Then
                ' Cancel aborts the start. Any other result goes on to CsvExport, and only a Yes
                ' result turns the file information option on.
                Select Case MsgBox("'Get all Fileinformation' is not set. For upgrade the fileinformation are needed. Should 'Get all Fileinformation' be set?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or vbAbortRetryIgnore, "")
                    Case MsgBoxResult.Yes
                        chkGetAllFileInformation.Checked = True
                        btoViewtxtAllDocuments.Enabled = True
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
            End If
            CsvExport(Analysesearchpattern.Rootpath)
        ElseIf CtrlTab.SelectedTab Is tpDatabaseExport Then
            DatabaseExport()
        ElseIf CtrlTab.SelectedTab Is tpJobBoxExport Then
            JobBoxExport()
        End If
    End Sub

    ''' <summary>
    ''' Passes the control's Name so EnableControls can tell which option changed. The call
    ''' sender.name is resolved late-bound at run time because sender is typed as Object.
    ''' </summary>
    Private Sub CHKWithDocVersion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        chkWithDocVersion.CheckedChanged
        EnableControls(sender.name)
    End Sub

    Private Sub chkWithDocProperties_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        chkWithDocProperties.CheckedChanged
        EnableControls(sender.name)
    End Sub

    Private Sub chkWithReferences_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        chkWithReferences.CheckedChanged
        EnableControls(sender.name)
    End Sub

    Private Sub chkWithReferencesAndConfigurations_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chkWithReferencesAndConfigurations.CheckedChanged
        EnableControls(sender.name)
    End Sub

    ''' <summary>
    ''' Init runs on Load rather than in the constructor, after InitializeComponent has created the
    ''' controls.
    ''' </summary>
    Private Sub ApplicationForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

    Private Sub btoViewReferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        btoViewReferences.Click
        Try
            ' Opens whatever path the text box currently holds, so a path edited there is the one
            ' launched. A missing file or a file type with no associated program throws, and the
            ' error is shown as a critical message.
            Process.Start(txtReferenceCSVFile.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btoViewReferencesWithConfiguration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        btoViewReferencesWithConfiguration.Click
        Try
            Process.Start(txtReferenceWithConfigurationCSVFile.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btoViewProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        btoViewProperties.Click
        Try
            Process.Start(txtPropertiesCSVFile.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btoViewVersion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btoViewVersion.Click
        Try
            Process.Start(txtVersionCSVFile.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btoViewError_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btoViewError.Click
        Try
            Process.Start(txtErrorCSVFile.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btoViewtxtAllDocuments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        btoViewtxtAllDocuments.Click
        Try
            Process.Start(txtAllDocumentsCSVFile.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub chkGetAllFileInformation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        chkGetAllFileInformation.CheckedChanged
        EnableControls(sender.name)
    End Sub

    Private Sub chkGetAllConfigurationnames_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        chkGetAllConfigurationnames.CheckedChanged
        EnableControls(sender.name)
    End Sub

    Private Sub btoViewConfigurations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        btoViewConfigurations.Click
        Try
            Process.Start(txtConfigurationNamesCSVFile.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Besides toggling the text box, this resets its text to the startup-path default, which
    ''' discards any edit.
    ''' </summary>
    Private Sub chkLogCircularReferences_CheckedChanged(sender As Object, e As EventArgs) Handles chkLogCircularReferences.CheckedChanged
        txtLogCircularReferences.Enabled = chkLogCircularReferences.Checked
        txtLogCircularReferences.Text = _logCircularReferences

    End Sub

    ''' <summary>
    ''' Unlike the other view buttons, this opens the _logCircularReferences field rather than the
    ''' text box contents.
    ''' </summary>
    Private Sub cmdLogCircularReferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Process.Start(_logCircularReferences)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' On switching to the JobBox tab, summarises the connection fields of the database-export tab,
    ''' not the JobBox fields, in lblMetadata.
    ''' </summary>
    Private Sub CtrlTab_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CtrlTab.SelectedIndexChanged
        If CtrlTab.SelectedTab Is tpJobBoxExport Then
            'connection
            Dim info = "Server      : " & txtSqlServer.Text
            info &= vbCrLf & "Database : " & cboSqlDatabase.Text
            info &= vbCrLf & "Integ.Sec: " & chkSqlIntegratedSecurity.Checked.ToString
            info &= vbCrLf & "User         : " & txtSqlUser.Text
            ' Masks the password with one asterisk per character, so a six-character password
            ' shows as "******".
            info &= vbCrLf & "Password : " & StrDup(txtSqlPassword.Text.Length, "*")

            lblMetadata.Text = info
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the item list every time the list is opened. Select Case True picks the server and
    ''' credential fields that belong to the combo box that raised the event.
    ''' </summary>
    Private Sub cboSqlDatabase_DropDown(sender As Object, e As EventArgs) Handles cboSqlDatabase.DropDown, cboSqlDatabaseJobBox.DropDown
        Dim _databases As List(Of String) = Nothing
        Dim _Exp As Exception = Nothing
        Dim currentControl = TryCast(sender, ComboBox)

        currentControl.Items.Clear()

        Select Case True
            Case currentControl Is cboSqlDatabase
                _databases = SOLROTIATools.Database.GetList(txtSqlServer.Text, chkSqlIntegratedSecurity.Checked, txtSqlUser.Text, txtSqlPassword.Text, _Exp)

            Case currentControl Is cboSqlDatabaseJobBox
                _databases = SOLROTIATools.Database.GetList(txtSqlServerJobBox.Text, chkSqlIntegratedSecurityJobBox.Checked, txtSqlUserJobBox.Text, txtSqlPasswordJobBox.Text, _Exp)

        End Select


        ' If the listing fails, the message is shown and the list stays empty.
        If Not _Exp Is Nothing Then
            MsgBox(_Exp.Message)
            Exit Sub
        End If

        If Not _databases Is Nothing Then
            currentControl.Items.AddRange(_databases.ToArray())
            ' The new-database entry is appended last. The selection handler relies on this
            ' position when it inserts a newly created name.
            currentControl.Items.Add(CNewDatabase)
        End If


    End Sub
    ''' <summary>
    ''' Lets a combo box's text be set after the current event has finished, through BeginInvoke.
    ''' </summary>
    Private Delegate Sub ChangeComboBoxTextDelegate(sender As ComboBox, txt As String)

    ''' <summary>
    ''' Selecting the new-database entry prompts for a name and creates that database. Selecting any
    ''' other entry checks the chosen database. A failed check or create leaves the text cleared.
    ''' </summary>
    Private Sub cboSqlDatabase_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboSqlDatabase.SelectedValueChanged, cboSqlDatabaseJobBox.SelectedValueChanged
        Debug.Print("SelectedValueChanged")
        Dim CurrentControl As ComboBox = TryCast(sender, ComboBox)
        Dim ActDatabase As String = ""
        Dim create As Boolean = False
        If CurrentControl.Text.Equals(CNewDatabase) Then
            ' The call is queued on the UI thread, so the sentinel text is cleared after this
            ' handler returns rather than while the selection is still being processed.
            Me.BeginInvoke(New ChangeComboBoxTextDelegate(AddressOf ChangeComboBoxText), CurrentControl, "")
            create = True
            ActDatabase = InputBox("Name of the new database", "Database")
            ' If the input box is cancelled or left empty, the handler returns, and the queued
            ' clear still runs.
            If String.IsNullOrEmpty(ActDatabase) Then Exit Sub

            Dim dbs As New List(Of String)
            For Each dbObj In CurrentControl.Items
                dbs.Add(dbObj.ToString)
            Next
            ' The comparison ignores case, and the list still contains the sentinel entry, so a
            ' name equal to the sentinel text is rejected too.
            If dbs.Contains(ActDatabase, StringComparer.OrdinalIgnoreCase) Then
                MsgBox($"Database '{ActDatabase}' already exists", MsgBoxStyle.Critical, "Database")
                Exit Sub
            End If
        Else
            ' Text that is blank or only whitespace is ignored, but a non-blank name is used
            ' untrimmed.
            If String.IsNullOrEmpty(CurrentControl.Text.Trim) Then Exit Sub
            ActDatabase = CurrentControl.Text
        End If


        Dim checkResult = False

        Select Case True
            Case CurrentControl Is cboSqlDatabase
                checkResult = DbCheckOrCreate(create, SOLROTIATools.Database.SolrotiaTool.None, txtSqlServer.Text, ActDatabase, chkSqlIntegratedSecurity.Checked, txtSqlUser.Text, txtSqlPassword.Text)

            Case CurrentControl Is cboSqlDatabaseJobBox
                checkResult = DbCheckOrCreate(create, SOLROTIATools.Database.SolrotiaTool.JobBoxServer, txtSqlServerJobBox.Text, ActDatabase, chkSqlIntegratedSecurityJobBox.Checked, txtSqlUserJobBox.Text, txtSqlPasswordJobBox.Text)

        End Select

        If checkResult Then
            If create Then
                ' Inserts the new name just before the trailing sentinel. For example, [A, B,
                ' sentinel] has Count 3, so the name goes in at index 2, giving [A, B, X,
                ' sentinel].
                CurrentControl.Items.Insert(CurrentControl.Items.Count - 1, ActDatabase)
                Me.BeginInvoke(New ChangeComboBoxTextDelegate(AddressOf ChangeComboBoxText), CurrentControl, ActDatabase)
            End If
        Else
            ' On failure the combo box text is cleared through the same deferred call.
            Me.BeginInvoke(New ChangeComboBoxTextDelegate(AddressOf ChangeComboBoxText), CurrentControl, "")
        End If
    End Sub
    Private Sub ChangeComboBoxText(sender As ComboBox, txt As String)
        sender.Text = txt
    End Sub

    ''' <summary>
    ''' Returns True only for Result.Ok. Every other result, including any value not listed below,
    ''' leaves the default False. Failures are logged and shown; a successful check stays silent,
    ''' while a successful create is announced.
    ''' </summary>
    Private Function DbCheckOrCreate(create As Boolean, tool As SOLROTIATools.Database.SolrotiaTool, server As String, database As String, integratedSecurity As Boolean, user As String, password As String) As Boolean
        Dim LiResult As SOLROTIATools.Database.Result = Nothing
        Dim LiExp As Exception = Nothing
        If create Then

            Log("Create database '" & database & "'")
            LiResult = SOLROTIATools.Database.Create(server, database, integratedSecurity, user, password, tool, LiExp)
        Else

            Log("Check database '" & database & "'")
            Dim LoMsg As SOLROTIATools.Database.Message = Nothing
            ' Only the standard LocalDb server and database pair gets QuietCreate, matched by
            ' exact, case-sensitive Equals. For any other pair the message argument stays Nothing.
            If server.Equals(SOLROTIATools.Standard.LocalDb.Server) AndAlso database.Equals(SOLROTIATools.Standard.LocalDb.Database) Then
                LoMsg = SOLROTIATools.Database.Message.QuietCreate
            End If
            LiResult = SOLROTIATools.Database.Check(server, database, integratedSecurity, user, password, tool, LoMsg, LiExp)
        End If

        Dim LoErrMsg As String
        Select Case LiResult
            Case SOLROTIATools.Database.Result.ConnectionFailed
                ' The null-conditional yields an empty message part when no exception was
                ' returned.
                LoErrMsg = $"Error connecting to server: {LiExp?.Message}"
                Log(LoErrMsg)
                MsgBox(LoErrMsg, MsgBoxStyle.Critical, "Database")
            Case SOLROTIATools.Database.Result.DatabaseCouldNotCreated
                LoErrMsg = $"Error creating database: {LiExp?.Message}"
                Log(LoErrMsg)
                MsgBox(LoErrMsg, MsgBoxStyle.Critical, "Database")
            Case SOLROTIATools.Database.Result.TablesCouldNotCreated
                LoErrMsg = $"Error creating tables: {LiExp?.Message}"
                Log(LoErrMsg)
                MsgBox(LoErrMsg, MsgBoxStyle.Critical, "Database")
            Case SOLROTIATools.Database.Result.DatabaseNotExists
                LoErrMsg = $"Database '{database}' does not exists."
                Log(LoErrMsg)
                MsgBox(LoErrMsg, MsgBoxStyle.Critical, "Database")
            Case SOLROTIATools.Database.Result.Ok
                ' Assigning to the function name sets the return value, which is otherwise left at
                ' its False default.
                DbCheckOrCreate = True
                If create Then
                    Dim LoCreatestr = $"Database '{database}' successfully created."
                    Log(LoCreatestr)
                    MsgBox(LoCreatestr, MsgBoxStyle.Information, "Database")
                End If
        End Select
    End Function

End Class
