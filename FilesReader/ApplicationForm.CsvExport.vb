' Prepares semicolon-separated log files and runs a recursive search for CAD files whose results
' go into them. CsvExport calls InitLogFiles first, which decides whether the logs are rewritten
' with header rows or appended to; a cancel there stops the run. CsvExport then turns the enabled
' and checked file-type boxes into extension lists and passes them, with _folderName, to
' RecursiveSearch. GetFilesArray lists every file below a path as name/full-path pairs sorted by
' ArrComparer, and GetAllFiles counts filter matches through the recursive GetFiles. Log filename
' fields, _ShowInfo, the window title and the form controls are shared state.
Imports SOLROTIA.FrameWork.Common.Converters.Csv
Imports SOLROTIA.SOLIDWORKS.Common.Sw.TreeView
Imports System.Runtime.InteropServices
Imports System.Threading
Imports SolidWorks.Interop.swdocumentmgr
Imports SOLROTIA.FrameWork.Common.Io
Imports ThreadState = System.Threading.ThreadState
Imports SOLROTIA.FrameWork.Common.Converters
Imports SOLROTIA.FrameWork.Common
Imports SOLROTIA.SOLIDWORKS.Common.Sw.ModelDoc2
Imports System.Runtime.InteropServices.ComTypes
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.IO

Partial Public Class ApplicationForm
    Inherits System.Windows.Forms.Form

    'Inventor Dateien

    'SolidEdge Dateien

    Private Function InitLogFiles() As Boolean
        ' The prompt appears only when one of the four main SOLIDWORKS logs or the
        ' references-with-configuration log already exists. Otherwise every log is written with its
        ' header without asking. Cancel returns False, so the caller analyses nothing.
        Dim myMsgBoxResult = MsgBoxResult.Yes
        If Not (Not System.IO.File.Exists(_allDocumentFiles) AndAlso Not System.IO.File.Exists(_referencesFilename) AndAlso Not System.IO.File.Exists(_propertiesFilename) AndAlso Not System.IO.File.Exists(_versionFilename)) _
            OrElse System.IO.File.Exists(_referencesWithConfFilename) Then

            ' MsgBoxStyle.OkCancel (1) Or MsgBoxStyle.AbortRetryIgnore (2) gives 3, the
            ' Yes/No/Cancel button set, which is why the result is compared with Yes and Cancel
            ' below; a No answer matches neither branch.
            myMsgBoxResult = MsgBox("Do you want to overwrite the last logfiles?" + vbCrLf +
                                        "If you choose >>No<<:  New information will be appended to" + _
                                        " the last logfiles!" + vbCrLf +
                                        "If you choose >>>Yes<<, the last logfiles will be overwritten!",
                   MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Information,
                   "Overwrite Logfiles?")
        End If

            ' Yes, or no prompt at all, rewrites every SOLIDWORKS, Solid Edge and Inventor log
            ' with only its header row, because the append argument is False. No leaves all files
            ' untouched, so later rows are appended, and any log that did not exist gets no
            ' header.
            If myMsgBoxResult = MsgBoxResult.Yes Then
                ' This header ends with a semicolon and names twenty directory columns plus Level,
                ' so rows written to this file must keep the same column order.
                FileHandler.WriteASCIIFileUTF8(_allDocumentFiles, False, """FullFilename"";""Path"";""Filename"";""Extension"";""FileSize"";""Creationdate"";""Last_Modificationdate"";""Last_Accessdate"";""Hashcode"";""Douplicate"";""Error_Flag"";""Comment"";""Dir01"";""Dir02"";""Dir03"";""Dir04"";""Dir05"";""Dir06"";""Dir07"";""Dir08"";""Dir09"";""Dir10"";""Dir11"";""Dir12"";""Dir13"";""Dir14"";""Dir15"";""Dir16"";""Dir17"";""Dir18"";""Dir19"";""Dir20"";""Level"";")
                FileHandler.WriteASCIIFileUTF8(_referencesFilename, False, """FullParentFilename"";""FullChildFilename"";""ReferenceStatus"";""ReferenceType"";""ModificationDate"";""Existing""")
                FileHandler.WriteASCIIFileUTF8(_referencesWithConfFilename, False, """FullParentFilename"";""ParentConfiguration"";""FullChildFilename"";""ChildConfiguration"";""ReferenceStatus"";""ReferenceType"";""ModificationDate"";""Suppressed"";""Excluded from BOM"";""Quantity (Please check before use)"";""Existing""")
                FileHandler.WriteASCIIFileUTF8(_propertiesFilename, False, """FullFilename"";""VariableName"";""Configurationsname"";""VariableValue"";""Error_Flag"";""Comment""")
                FileHandler.WriteASCIIFileUTF8(_versionFilename, False, """FullFilename"";""SOLIDWORKSRelease""")
                FileHandler.WriteASCIIFileUTF8(_configurationsFilename, False, """FullFilename"";""ConfigurationName"";""ShowChildComponentsInBOM"";""Error_Flag"";""Comment""")
                FileHandler.WriteASCIIFileUTF8(_revisiontableFilename, False, """FullFilename"";""Columnname""")
                FileHandler.WriteASCIIFileUTF8(_CutlistFilename, False, """FullFilename"";""Configuration"";""CutListName"";""CutListItemQuantity"";""CutListItemName"";""CutListItemValue"";""Type"";""Link""")
                FileHandler.WriteASCIIFileUTF8(_errorFilename, False, """FullFilename"";""Errormessage""")
                'Solidedge Logfiles anlegen
                FileHandler.WriteASCIIFileUTF8(_referencesFilenameSolidedge, False, """FullParentFilename"";""FullChildFilename"";""ReferenceStatus"";""ReferenceType"";""ModificationDate""")
                FileHandler.WriteASCIIFileUTF8(_propertiesFilenameSolidedge, False, """FullFilename"";""VariableName"";""Configurationname;"";""VariableValue"";""Error_Flag"";""Comment"";")
                FileHandler.WriteASCIIFileUTF8(_versionFilenameSolidedge, False, """FullFilename"";""Release""")

                'Inventor Logfiles anlegen
                FileHandler.WriteASCIIFileUTF8(_referencesFilenameInventor, False, """FullParentFilename"";""FullChildFilename"";""Existing"";""SearchFound""")
                FileHandler.WriteASCIIFileUTF8(_propertiesFilenameInventor, False, """FullFilename"";""VariableName"";""Configurationname;"";""VariableValue"";""Error_Flag"";""Comment"";")
                FileHandler.WriteASCIIFileUTF8(_versionFilenameInventor, False, """FullFilename"";""InventorRelease""")
                FileHandler.WriteASCIIFileUTF8(_iFactoryFilenameInventor, False, """FullFilename"";""IsiFactory""")
            ElseIf myMsgBoxResult = MsgBoxResult.Cancel Then
                Return False
            End If
        ' Reached after Yes, after No and when no prompt was shown.
        Return True
    End Function

    ''' <param name="SearchPattern">Analysesearchpattern.DraggedFiles or Analysesearchpattern.Rootpath</param>
    Private Sub CsvExport(ByVal SearchPattern As Analysesearchpattern)
        Me.Text = "FilesReader"
        ' On cancel only the title has been reset; Start stays enabled and no search runs.
        If Not InitLogFiles() Then Exit Sub
        Select Case SearchPattern
            Case Analysesearchpattern.DraggedFiles
            Case Analysesearchpattern.Rootpath
        End Select

        ' Start is disabled while the search runs and enabled again when it ends.
        btoStart.Enabled = False

        Dim SearchPatterns = New List(Of String)
        Dim SearchPatternsAlternative = New List(Of String)

        ' A type is searched only when its box is both enabled and checked. SOLIDWORKS types add
        ' dotted extensions plus a parallel list of underscore forms. Patterns can repeat: with
        ' both assembly boxes checked, ".ASM" is in the list twice.
        If chkSWAssemblies.Enabled And chkSWAssemblies.Checked Then
            SearchPatterns.AddRange({".SLDASM", ".ASM"})
            SearchPatternsAlternative.AddRange({"_SLDASM", "_ASM"})
        End If

        If chkSWParts.Enabled And chkSWParts.Checked Then
            SearchPatterns.AddRange({".SLDPRT", ".PRT"})
            SearchPatternsAlternative.AddRange({"_SLDPRT", "_PRT"})
        End If

        If chkSWDrawings.Enabled And chkSWDrawings.Checked Then
            SearchPatterns.AddRange({".SLDDRW", ".DRW"})
            SearchPatternsAlternative.AddRange({"_SLDDRW", "_DRW"})
        End If

        If chkInvAssemblies.Enabled And chkInvAssemblies.Checked Then
            SearchPatterns.AddRange({".IAM"})
        End If

        If chkInvParts.Enabled And chkInvParts.Checked Then
            SearchPatterns.AddRange({".IPT"})
        End If

        If chkInvDrawings.Enabled And chkInvDrawings.Checked Then
            SearchPatterns.AddRange({".IDW", "DRW"})
        End If

        If chkSEAssemblies.Enabled And chkSEAssemblies.Checked Then
            SearchPatterns.AddRange({".ASM"})
        End If

        If chkSEParts.Enabled And chkSEParts.Checked Then
            SearchPatterns.AddRange({".PAR", ".PSM"})
        End If

        If chkSEDrawings.Enabled And chkSEDrawings.Checked Then
            SearchPatterns.AddRange({".DFT"})
        End If


        Dim FilesFound As ArrayList()

        'FilesFound(0)(0) ist der Filename, FilesFound(0)(1) der Path, FilesFound(0)(2) die sortier zahl
        FilesFound = Nothing

        ' The boolean result of RecursiveSearch decides between the error log and the finish
        ' message. Start is re-enabled in both cases.
        If Not RecursiveSearch(_folderName, FilesFound, _folderName, SearchPatterns, SearchPatternsAlternative) Then
            Log("ERROR: Critical Problem on analyzing files/structur", False, _ShowInfo)
        Else
            ' The finish text with the current date and time goes to both the log and the window
            ' title.
            Dim endText As String = "FilesReader: Finished " & DateAndTime.Now

            ctrlProgress.Value = 0
            Log(endText, False, _ShowInfo)

            Me.Text = endText
        End If
        btoStart.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns Nothing when listing the folder or building the pairs throws; the error is logged
    ''' and appended to the error file.
    ''' </summary>
    Private Function GetFilesArray(path As String) As ArrayList()

        Dim AllFiles() As ArrayList = Nothing

        Try
            ' Searches the whole subtree with "*.*", so every file is listed whatever its type.
            Dim filesRaw As String() = System.IO.Directory.GetFiles(path, "*.*", System.IO.SearchOption.AllDirectories)
            Dim files() As ArrayList = Nothing
            ' ReDim to the upper bound gives one slot per file. For an empty folder the bound is
            ' -1 and ReDim files(-1) gives a zero-length array, so the caller gets an empty array,
            ' not Nothing.
            ReDim files(filesRaw.GetUpperBound(0))
            Dim i As Integer = 0
            'Wir bringen die Dateien schon hier in einen Filename und einen Path Zustand
            'ausserdem ist das Array von SearchOption.AllDirectories sortiert, warum auch immer...
            'Damit ergibt sich das Problem, dass Dateien in einem Unterverzeichnis und in dem selben Hauptverzeichnis
            'einen Datensatz nicht ohen Unterbrechung liefert
            For Each fullFilename As String In filesRaw
                ' Setting an ArrayList index only works for indexes that already exist, so the
                ' list is seeded with a two-element array of Nothing to give it Count 2 before
                ' slots 0 and 1 are assigned.
                files(i) = New ArrayList(New Object(1) {})
                files(i)(0) = System.IO.Path.GetFileName(fullFilename)
                files(i)(1) = fullFilename
                i += 1
            Next
            ' The order of the pairs depends entirely on ArrComparer.
            Array.Sort(files, New ArrComparer())

            AllFiles = files

        Catch ex As Exception
            Log("ERROR:" & ex.ToString, False, _ShowInfo)
            ' The leading semicolon leaves the FullFilename column empty and puts the exception
            ' text in the Errormessage column.
            FileHandler.WriteASCIIFileUTF8(_errorFilename, True, ";" & ex.ToString)


        End Try

        GetFilesArray = AllFiles
    End Function


    ''' <summary>
    ''' The counter starts at 0 and GetFiles adds to it by reference. Example: a root with 3 matches
    ''' and one subfolder with 2 returns 5.
    ''' </summary>
    Public Function GetAllFiles(ByVal strPath As String, ByVal strFilter As String) As Long
        Dim countFiles As Long
        GetFiles(strPath, strFilter, countFiles)
        Return countFiles
    End Function

    Public Sub GetFiles(ByVal strpath As String, ByVal strFilter As String, ByRef countFiles As Long)

        ' Every exception is swallowed per call, so an unreadable directory adds nothing while its
        ' sibling folders are still counted. If it fails after its own files were counted, that
        ' count stays in the total.
        Try
            ' Files in this directory are counted before its subdirectories are descended into;
            ' the filter is for the files, every subdirectory is searched.
            countFiles += System.IO.Directory.GetFiles(strpath, strFilter, System.IO.SearchOption.TopDirectoryOnly).Count
            Dim dirList() As String = System.IO.Directory.GetDirectories(strpath, "*", System.IO.SearchOption.TopDirectoryOnly)
            For Each dirName As String In dirList
                ' an additional check on Hidden and listing for Admin Priviliges
                ' can be done for each vfs.File using the attribute system
                Log("Anzahl der zu analysierenden Dateien:" & countFiles)
                ' The title shows the folder about to be entered, just after the running total has
                ' been logged.
                Me.Text = "FilesReader: Reading Directory..." & dirName

                ' countFiles is passed ByRef, so each recursive call adds its matches to the same
                ' total.
                GetFiles(dirName, strFilter, countFiles)
            Next


        Catch ex As UnauthorizedAccessException
        Catch ex As Exception
        End Try
    End Sub


End Class
