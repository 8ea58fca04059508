' Loads a file scan's CSV output into FilesReader_* staging tables. It copies the selected CAD
' documents and their references into MetaData and ParentChild, then gives those documents a
' structure level. TableExport parses one CSV into a schema-only DataTable and inserts it.
' DatabaseExport calls it once per file, runs two INSERT…SELECT statements built from the form's
' import checkboxes, and then calls Sort. Sort sets drawings to 0 and documents that are no one's
' parent to 999, then levels the rest top-down, pass by pass, over a child-sorted pair array
' searched by FindChild, and breaks cycles found through CheckRecursive and GetParents. Levels are
' written back to MetaData and copied into FilesReader_Files.
Imports System.IO
Imports System.Runtime.InteropServices


Public Class DatabaseExportClass

    ''' <summary>
    ''' Sort compares this MetaData column against drawing extensions and logs its value beside each
    ''' circular-reference path; DatabaseExport fills DPSGUID with the full file name.
    ''' </summary>
    Public Const CMetaDataFieldSolrotiaKeyId As String = "dpsguid"
    ''' <summary>
    ''' MetaData column holding the level: NULL while unassigned, 0 for drawings, 999 for documents
    ''' that are no one's parent, 1 and up for the rest.
    ''' </summary>
    Public Const CMetaDataFieldLevel As String = "Attribute50"
    ''' <summary>
    ''' ParentChild columns, filled from FullParentFilename and FullChildFilename, that Sort reads
    ''' as the edges of the document graph.
    ''' </summary>
    Public Const CParentChildFieldParent As String = "DPSGUIDParent"
    Public Const CParentChildFieldChild As String = "DPSGUIDChild"
    Public Const CSolrotiaTaskId As String = "{SOLROTIAFilesReader}"

    Private _ShowInfo As Boolean
    ''' <summary>
    ''' Template for ApplicationException messages: {0} is the failing SQL text and {1} a label for
    ''' the table.
    ''' </summary>
    Private Const cErrSql As String = "Fehler bei der Ausführung des SQL Statements ""{0}"" für {1}"


    ''' <summary>
    ''' Returns True only after every CSV line was added and the whole table inserted. A schema read
    ''' yielding Nothing or a failed insert returns False. An exception shows a message box and
    ''' falls off the end, which returns the Boolean default False. dtResult already holds the
    ''' filled table when the insert runs, so it is set even if that insert fails.
    ''' </summary>
    Public Function TableExport(ByVal frm As ApplicationForm, ByVal sqlUtil As SqlUtil, ByVal Tablename As String, ByVal csvFilename As String, ByRef dtResult As DataTable) As Boolean
        Try

            Dim Sqlstr As String = String.Empty
            Dim rownummer As Integer
            ' WHERE 1=0 returns no rows, so the DataTable carries only the table's column names
            ' and types; these drive the conversions in Rows.Add and the typed-column test below.
            Sqlstr = "Select * FROM " & Tablename & "  WHERE 1=0"

            Dim dttable As DataTable = sqlUtil.Read(Sqlstr)
            If dttable Is Nothing Then
                Return False
            Else

                ' Semicolons separate fields and quoted fields are honoured, so a semicolon inside
                ' quotes stays part of the value.
                Using parser As Microsoft.VisualBasic.FileIO.TextFieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(csvFilename)
                    With parser
                        .SetDelimiters(";")
                        .HasFieldsEnclosedInQuotes = True
                        ' The first line is a header and is skipped unparsed, so rownummer counts
                        ' data lines from 1.
                        parser.ReadLine()
                        While Not .EndOfData
                            rownummer += 1
                            Dim columns() As String = .ReadFields
                            If Tablename = "FilesReader_Files" Then
                                ' For FilesReader_Files the last field is overwritten with the
                                ' 1-based line number, e.g. the third data line gets 3, whatever
                                ' the CSV held there.
                                columns(columns.Length - 1) = rownummer
                            ElseIf columns.Length <= dttable.Columns.Count AndAlso columns(columns.Length - 1) = "" AndAlso dttable.Columns(columns.Length - 1).DataType IsNot GetType(String) Then
                                ' A line that ends with ";" (Solid Edge properties) or with an empty field
                                ' after a search-folder path (Inventor references) gives an empty field
                                ' after its last value; it is no value for a non-text column (ID,
                                ' ModificationDate). An empty text field, as ReferenceType, stays.
                                ReDim Preserve columns(columns.Length - 2)
                            End If
                            ' Values go to columns by position and are converted to each column's
                            ' type. A line with fewer fields leaves the trailing columns at their
                            ' defaults. A line with more fields than the table has columns raises
                            ' an exception, which ends this table's import.
                            dttable.Rows.Add(columns)
                        End While
                    End With
                End Using

                dtResult = dttable

                frm.Log(String.Format("Insert {0} rows into " & Tablename, dttable.Rows.Count.ToString))

                ' The whole parsed table goes to Insert in one call; a False result makes
                ' DatabaseExport stop before any later CSV is loaded.
                If sqlUtil.Insert(dttable) = False Then
                    MsgBox("Error inserting datasets to table " & Tablename, MsgBoxStyle.Critical)
                    Return False
                End If

                Return True

            End If

        Catch ex As Exception
            ' No Return follows, so the function yields False and DatabaseExport stops.
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try

    End Function


    ''' <summary>
    ''' The six CSV tables are loaded first (an empty revision-table or configurations file name is
    ''' skipped), and the first failure stops the export before anything else runs. MetaData and
    ''' ParentChild must both be filled before Sort reads them. Errors after
    ''' loading are logged and appended to errorFilename.
    ''' </summary>
    Public Sub DatabaseExport(ByVal frm As ApplicationForm, ByVal sqlUtil As SqlUtil, ByVal allDocumentFiles As String, ByVal propertiesFilename As String, ByVal referencesFilename As String, ByVal VersionsFilename As String, ByVal RevisionTableFilename As String, ByVal ConfigurationsFilename As String, ByVal logCircularReferences As Boolean, ByVal logCircularReferencesFile As String, ByVal errorFilename As String)
        Dim Sqlstr As String = String.Empty

        ' Receives the FilesReader_Files table from TableExport, and dtResult receives the
        ' references table; both serve afterwards only for the row counts in the log.
        Dim dttable As New DataTable
        Dim dtResult As New DataTable

        If TableExport(frm, sqlUtil, "FilesReader_Files", allDocumentFiles, dttable) = False Then Exit Sub
        If TableExport(frm, sqlUtil, "FilesReader_References", referencesFilename, dtResult) = False Then Exit Sub
        ' Nothing is passed where the parsed rows are not needed later; a ByRef literal writes to
        ' a temporary, so that table is simply dropped.
        If TableExport(frm, sqlUtil, "FilesReader_Versions", VersionsFilename, Nothing) = False Then Exit Sub
        If TableExport(frm, sqlUtil, "FilesReader_Properties", propertiesFilename, Nothing) = False Then Exit Sub
        If RevisionTableFilename <> "" AndAlso TableExport(frm, sqlUtil, "FilesReader_RevisionTable", RevisionTableFilename, Nothing) = False Then Exit Sub
        If ConfigurationsFilename <> "" AndAlso TableExport(frm, sqlUtil, "FilesReader_Configurations", ConfigurationsFilename, Nothing) = False Then Exit Sub

        Try

            ' The INSERT below maps Fullfilename to DPSGUID, the key Sort works on. The remaining
            ' staging columns go in order to Attribute01 through Attribute33, so Level lands in
            ' Attribute32 and ID in Attribute33. Each row gets a fresh GUID from newid().
            frm.Log(String.Format("Prozessing Documents ({0} rows)", dttable.Rows.Count.ToString))
            'SWX
            Sqlstr = "Insert into MetaData (GUID,DPSGUID, Attribute01, Attribute02, Attribute03, Attribute04, Attribute05, " &
                        "Attribute06, Attribute07, Attribute08, Attribute09, Attribute10, Attribute11, Attribute12, Attribute13, " &
                        "Attribute14, Attribute15, Attribute16, Attribute17, Attribute18, Attribute19, Attribute20, Attribute21, " &
                        "Attribute22, Attribute23, Attribute24, Attribute25, Attribute26, Attribute27, Attribute28, Attribute29, " &
                        "Attribute30, Attribute31, Attribute32, Attribute33 ) " & _
                        "Select  distinct newid(), [Fullfilename],[Path],[Filename],[Extension],[FileSize],[Creationdate],[Last_Modificationdate],[Last_Accessdate],[Hashcode]" & _
                        "        ,[Douplicate_Filename],[Error_Flag],[Comment],[Dir01],[Dir02],[Dir03],[Dir04],[Dir05],[Dir06],[Dir07],[Dir08]" & _
                        "        ,[Dir09],[Dir10],[Dir11],[Dir12],[Dir13],[Dir14],[Dir15],[Dir16],[Dir17],[Dir18],[Dir19],[Dir20]" & _
                        "        ,[Level],[ID]  From [dbo].[FilesReader_Files]   "


            ' When chkSWXImport is off, 'Where 1=0' opens the clause instead. The Inventor and
            ' Solid Edge fragments each begin with Or, so they always extend a valid condition
            ' that matches nothing by itself.
            If frm.chkSWXImport.Checked Then Sqlstr += " Where   [Extension] Like '.sldasm'    Or [Extension] Like '.asm'      Or [Extension] Like '.drw'      Or [Extension] Like '.slddrw'      Or [Extension] Like '.prt'      Or [Extension] Like '.sldprt' "
            If Not frm.chkSWXImport.Checked Then Sqlstr += " Where 1=0 "
            'INV
            If frm.chkInvImport.Checked Then Sqlstr += "     Or [Extension] Like '.dwf'      Or [Extension] Like '.dwg'      Or [Extension] Like '.iam'      Or [Extension] Like '.idw'      Or [Extension] Like '.ipt'"
            ' Extensions overlap between fragments (.asm, .drw, .iam, .ipt); repeated OR terms
            ' only restate a condition and add no rows.
            If frm.chkSEImport.Checked Then Sqlstr += "     Or [Extension] Like '.asm'      Or [Extension] Like '.drw'      Or [Extension] Like '.iam'      Or [Extension] Like '.prt'      Or [Extension] Like '.ipt'"

            ' The check runs after the statement is built but before anything executes, so with no
            ' box ticked neither MetaData nor ParentChild is written and Sort does not run.
            If Not frm.chkSEImport.Checked And Not frm.chkInvImport.Checked And Not frm.chkSWXImport.Checked Then
                MsgBox("Nothing selected! Exit", MsgBoxStyle.Critical)
                Exit Sub
            End If

            sqlUtil.Execute(Sqlstr)
            ' Lets the form handle pending messages so the log display keeps up between long
            ' statements.
            System.Windows.Forms.Application.DoEvents()

            frm.Log("Metadata successfully written.")

            frm.Log(String.Format("Prozessing References ({0} rows)", dtResult.Rows.Count.ToString))
            'References
            Sqlstr = "insert into ParentChild (GUID, DPSGUIDParent, DPSGUIDChild, Attribute01, Attribute02, Attribute03, Attribute04 )   " & _
                                         "Select  newid(),FullParentFilename,FullChildFilename,ReferenceStatus,ReferenceType,ModificationDate,Existing " &
                                         "from FilesReader_References  where ("
            ' Same 1=0 opening as the MetaData filter, so the optional Or fragments always attach
            ' to something.
            If frm.chkSWXImport.Checked Then Sqlstr += " FullParentFilename Like '%.sldasm'  Or FullParentFilename Like '%.asm'  Or FullParentFilename Like '%.drw'  Or FullParentFilename Like '%.slddrw' "
            If Not frm.chkSWXImport.Checked Then Sqlstr += " 1=0 "
            If frm.chkInvImport.Checked Then Sqlstr += " Or FullParentFilename Like '%.dwf'  Or FullParentFilename Like '%.asm'  Or FullParentFilename Like '%.IAM'  Or FullParentFilename Like '%.IDW'  Or FullParentFilename Like '%.DWG' "
            If frm.chkSEImport.Checked Then Sqlstr += " Or FullParentFilename Like '%.asm'  Or FullParentFilename Like '%.DWG' "
            ' Closing the parenthesis before the And makes the broken-status and virtual-reference
            ' exclusions apply to every OR term, not just the last one.
            Sqlstr += " )  And  ReferenceStatus !='SWDMREFERENCESTATUSBROKEN'  And ReferenceType != 'virtuell (-1)' "

            sqlUtil.Execute(Sqlstr)
            System.Windows.Forms.Application.DoEvents()

            frm.Log("ParentChild successfully written.")

            frm.Log("Sorting...")

            ' An empty path tells Sort to write no circular-reference log. When logging is on, the
            ' file is truncated first, so each export starts a fresh log.
            Dim _logCircularReferencesFile As String = ""
            If logCircularReferences Then
                File.WriteAllText(logCircularReferencesFile, "")
                _logCircularReferencesFile = logCircularReferencesFile
            End If

            Try
                ' Runs only after both INSERTs because it reads MetaData and ParentChild. Its
                ' failures, SQL errors wrapped as ApplicationException, end the export with a
                ' message box instead of going to the error file.
                Sort(frm, sqlUtil, _logCircularReferencesFile)
            Catch ex As Exception
                MsgBox(String.Format("Error running Sorter: {0}", ex.Message), MsgBoxStyle.Critical)
                Exit Sub
            Finally

            End Try

            frm.Log("Sorting finished" & vbCrLf)

        Catch ex As Exception
            frm.Log(String.Format("Error: " & ex.Message))
            ' Records the full exception text, stack trace included, after an ERROR; prefix.
            FileHandler.WriteASCIIFileUTF8(errorFilename, True, String.Concat("ERROR;", ex.ToString))

        End Try

    End Sub

    ''' <summary>
    ''' Splits expression at delimiter except inside qualifier pairs, and drops the qualifier
    ''' characters. Splitting on qualifier leaves the outside-quote text at even indexes, so only
    ''' there is the delimiter swapped for Chr(0), which then marks the split points. With ; and a
    ''' double quote, a;"b;c";d gives a;, b;c and ;d, and then a, b;c and d. An odd number of
    ''' qualifiers (odd upper bound) returns Nothing, and a Chr(0) already in the text also splits.
    ''' </summary>
    Private Function MySplit(expression As String, delimiter As String, qualifier As String) As String()
        MySplit = Nothing
        Dim substrings() As String = Split(expression, qualifier)
        If (UBound(substrings) Mod 2 = 0) Then
            Dim i As Integer
            For i = 0 To UBound(substrings) Step 2
                substrings(i) = Replace(substrings(i), delimiter, Chr(0))
            Next
            MySplit = Split(Join(substrings, ""), Chr(0))
        Else
        End If
    End Function

    ''' <summary>
    ''' Same level algorithm as Sort, run on the staging tables and keyed on Fullfilename. It counts
    ''' .idw, .dft and .dwg as drawings too. It reads only references whose parent and child both
    ''' exist in FilesReader_Files, neither being .slddrw, and writes the levels back to
    ''' FilesReader_Files.
    ''' </summary>
    Private Sub SortFiles(ByVal frm As ApplicationForm, ByVal db As SqlUtil, ByVal logFile As String)

        Dim Command As String = String.Empty

        'Level für alle auf NULL setzen
        Try
            Command = "UPDATE FilesReader_Files SET Level=NULL "
            db.Execute(Command)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(cErrSql, Command, "FilesReader_Files"), ex)
        End Try

        Try
            frm.Log("Set Level to 0 for drawings")

            Command = "UPDATE FilesReader_Files SET Level=0 WHERE ( Extension = '.slddrw' OR Extension = '.drw'  OR Extension = '.idw'  OR Extension = '.dft' OR Extension = '.dwg') "
            db.Execute(Command)

        Catch ex As Exception
            Throw New ApplicationException(String.Format(cErrSql, Command, "FilesReader_Files"), ex)
        End Try

        'Alle Objekte, die keine Parents haben auf Level 999 setzen
        frm.Log("Set Level to 999 for documents without parents")
        ' Runs after the drawing update and only where Level IS NULL, so drawings keep 0 even when
        ' they reference nothing.
        Command = "UPDATE FilesReader_Files SET Level=999 WHERE Level IS NULL AND NOT EXISTS (SELECT * FROM FilesReader_References WHERE FilesReader_References.FullParentFilename=FilesReader_Files.Fullfilename ) "
        If db.Execute(Command) = -2 Then Exit Sub

        'Metadaten einlesen
        Dim tableMetaData As DataTable
        frm.Log("Read MetaData")
        ' Rows already at 0 or 999 are not loaded, so only documents that are a parent somewhere
        ' enter the level loop.
        Command = "SELECT * FROM FilesReader_Files WHERE Level IS NULL"
        tableMetaData = db.Read(Command)
        If tableMetaData Is Nothing Then Exit Sub

        'ParentChildBeziehungen einlesen
        Dim tableParentChild As DataTable

        frm.Log("Reading FilesReader_References")
        ' The ORDER BY on the child is required: FindChild and GetParents binary-search row 1 of
        ' the array built from this result.
        Command = "SELECT FilesReader_References.FullParentFilename, FilesReader_References.FullChildFilename " &
        " FROM            FilesReader_Files AS FilesReader_Files_Child INNER JOIN " &
        " FilesReader_References On FilesReader_Files_Child.Fullfilename = FilesReader_References.FullChildFilename INNER JOIN " &
        " FilesReader_Files AS FilesReader_Files_Parent ON   FilesReader_References.FullParentFilename = FilesReader_Files_Parent.Fullfilename " &
        " where FilesReader_Files_Parent.Extension not in ('.slddrw') " &
        " And FilesReader_Files_Child.Extension Not in ('.slddrw')" &
        " ORDER BY FullChildFilename"

        tableParentChild = db.Read(Command)
        If tableParentChild Is Nothing Then Exit Sub

        Dim index As Integer = 1
        Dim parentChilds(,) As String
        frm.Log("Build array")

        ReDim parentChilds(2, tableParentChild.Rows.Count - 1)
        For i As Integer = 0 To tableParentChild.Rows.Count - 1
            With tableParentChild.Rows(i)
                parentChilds(0, i) = .Item(0)
                parentChilds(1, i) = .Item(1)
                parentChilds(2, i) = ""
            End With
        Next
        Dim logWasWritten As Boolean = False

        frm.Log("Processing")
        Debug.Print(Now.ToString & "   Processing")

        While True

            frm.Log("Level:  " & index.ToString)

            Dim childView As New DataView(tableMetaData)
            childView.RowFilter = "[Level] IS NULL"

            If childView.Count = 0 Then Exit While

            frm.Log("Processing FilesReader_Files rows: " & childView.Count.ToString)

            Dim successfull As Boolean = False

            Dim rIndex As Integer = 0
            Dim rIndex_success As Integer = 0

            For Each row As DataRowView In childView

                rIndex += 1

                ' Reports progress at rows 999, 1999 and so on.
                If rIndex Mod 1000 = 999 Then
                    Debug.Print(Now.ToString & "  Row " & rIndex.ToString & " / " & rIndex_success.ToString)
                    frm.Log("Row " & rIndex.ToString & " / " & rIndex_success.ToString)
                End If

                If FindChild(parentChilds, row.Row("Fullfilename").ToString) = -1 Then

                    row("level") = index
                    Dim parent As String = row.Row("Fullfilename").ToString

                    For j As Integer = parentChilds.GetLowerBound(1) To parentChilds.GetUpperBound(1)
                        If parentChilds(0, j).Equals(parent) Then
                            rIndex_success += 1
                            parentChilds(2, j) = "*"
                        End If
                    Next

                    successfull = True
                End If

            Next

            frm.Log("Processed FilesReader_References rows:  " & rIndex_success.ToString)

            'falls kein Dokument den Level ändert, da alle noch einen Parent haben, dann -> Suche nach Circular references
            If Not successfull AndAlso childView.Count > 0 Then

                If Not logWasWritten Then

                    frm.Log("Circular references found.")

                    If Not String.IsNullOrEmpty(logFile) Then
                        frm.Log(String.Format("Write circular references in log '{0}'", logFile))
                        File.WriteAllText(logFile, String.Format("*** List (Level: {0})***", index) & vbCrLf)
                    Else
                        logWasWritten = True
                    End If

                End If

                Dim viewEmpty As DataView = New DataView(tableMetaData)
                viewEmpty.RowFilter = "[Level] IS NULL"

                Dim viewUpdate As DataView = New DataView(tableMetaData)

                For Each row As DataRowView In viewEmpty

                    Dim recursives As List(Of String) = CheckRecursive(parentChilds, row("Fullfilename"))

                    If recursives.Count > 0 Then

                        'complete take 1st
                        viewUpdate.RowFilter = String.Format("Fullfilename='{0}' AND [Level] IS NULL", Replace(recursives.Last, "'", "''"))
                        If viewUpdate.Count > 0 Then
                            viewUpdate(0)("Level") = index

                            Dim parent As String = recursives.Last
                            For j As Integer = parentChilds.GetLowerBound(1) To parentChilds.GetUpperBound(1)
                                If parentChilds(0, j).Equals(parent) Then
                                    rIndex_success += 1
                                    parentChilds(2, j) = "*"
                                End If
                            Next

                        End If

                        If Not logWasWritten Then

                            File.AppendAllText(logFile, String.Format("{0}{1}Fullfilename{2}", vbCrLf, vbCrLf, vbCrLf))
                            Dim lst As New List(Of Tuple(Of String, String))

                            For Each fg As String In recursives
                                Dim guid As String
                                guid = ""
                                viewUpdate.RowFilter = String.Format("Fullfilename='{0}'", Replace(fg, "'", "''"))
                                If viewUpdate.Count > 0 Then
                                    guid = viewUpdate(0)(CMetaDataFieldSolrotiaKeyId)
                                End If
                                lst.Insert(0, New Tuple(Of String, String)(fg, guid))
                            Next

                            For Each tpe As Tuple(Of String, String) In lst
                                File.AppendAllText(logFile, tpe.Item1 & " - " & tpe.Item2 & vbCrLf)
                            Next

                        End If

                    End If
                Next

                logWasWritten = True

            End If

            'Array bereinigen -> entfernen bearbeitete Werte
            Dim _parentChilds(,) As String
            ReDim _parentChilds(2, parentChilds.GetUpperBound(1))

            Dim idx As Integer = -1
            For i As Integer = parentChilds.GetLowerBound(1) To parentChilds.GetUpperBound(1)
                If parentChilds(2, i).Equals("") Then
                    idx += 1
                    _parentChilds(0, idx) = parentChilds(0, i)
                    _parentChilds(1, idx) = parentChilds(1, i)
                    _parentChilds(2, idx) = ""
                End If
            Next

            ReDim Preserve _parentChilds(2, idx)

            parentChilds = _parentChilds

            frm.Log("Write Fullfilename")

            'next level
            index += 1

        End While

        'update
        'Level mit Fullfilename zurückschreiben
        If db.Write(tableMetaData, "FilesReader_Files", (New String() {"Fullfilename"}).ToList) = -2 Then Exit Sub

    End Sub

    ''' <summary>
    ''' Levels are computed in memory on tableMetaData and written back once, after the loop ends.
    ''' Sort expects MetaData and ParentChild to be filled already. SQL failures in the reset and
    ''' drawing steps are rethrown as ApplicationException with cErrSql text, while a -2 or Nothing
    ''' result from the database ends Sort quietly.
    ''' </summary>
    Private Sub Sort(ByVal frm As ApplicationForm, ByVal db As SqlUtil, ByVal logFile As String)

        Dim Command As String = String.Empty

        'Level für alle auf NULL setzen
        Try
            Command = String.Format("UPDATE MetaData SET {0}=NULL ", CMetaDataFieldLevel)
            db.Execute(Command)

        Catch ex As Exception
            Throw New ApplicationException(String.Format(cErrSql, Command, "Metadaten Tabelle"), ex)
        End Try

        'Alle Zeichnungen auf Level 0 setzen
        Try
            frm.Log("Set Level to 0 for drawings")

            ' Drawings are recognised by the DPSGUID text, which holds the full file name ending
            ' in .slddrw or .drw.
            Command = String.Format("UPDATE MetaData SET {0}=0 WHERE ({1} LIKE '%.slddrw' OR {2} LIKE '%.drw' ) ", CMetaDataFieldLevel, CMetaDataFieldSolrotiaKeyId, CMetaDataFieldSolrotiaKeyId)
            db.Execute(Command)

        Catch ex As Exception
            Throw New ApplicationException(String.Format(cErrSql, Command, "Metadaten Tabelle"), ex)

        End Try

        'Alle Objekte, die keine Parents haben auf Level 999 setzen
        frm.Log("Set Level to 999 for documents without parents")
        ' A document that never appears as a parent gets 999 directly in the database; the IS NULL
        ' condition keeps drawings at 0.
        Command = String.Format("UPDATE MetaData SET {0}=999 WHERE {1} IS NULL AND NOT EXISTS (SELECT * FROM ParentChild WHERE ParentChild.{2}=MetaData.DPSGUID )  ", CMetaDataFieldLevel, CMetaDataFieldLevel, CParentChildFieldParent)
        ' A -2 from Execute ends Sort, leaving every level except drawings and the 999 rows NULL.
        If db.Execute(Command) = -2 Then Exit Sub

        'Metadaten einlesen
        Dim tableMetaData As DataTable
        frm.Log("Read MetaData")
        ' Loads only the documents still without a level, that is, non-drawing documents that are
        ' a parent somewhere; the loop levels exactly these rows.
        Command = String.Format("SELECT * FROM MetaData WHERE {0} IS NULL ", CMetaDataFieldLevel)
        tableMetaData = db.Read(Command)
        If tableMetaData Is Nothing Then Exit Sub

        'ParentChildBeziehungen einlesen
        Dim tableParentChild As DataTable
        frm.Log("Read ParentChild")
        ' Pairs with a drawing parent are left out: drawings are not in tableMetaData, so their
        ' pairs would never be marked and their children would never become free. The child order
        ' feeds the binary searches over row 1.
        Command = String.Format("SELECT {0},{1} FROM ParentChild " &
                                " WHERE({2} not Like '%.slddrw' AND {3} not LIKE '%.drw' ) " &
                                " ORDER BY {4}",
                                CParentChildFieldParent, CParentChildFieldChild, CParentChildFieldParent, CParentChildFieldParent, CParentChildFieldChild)
        tableParentChild = db.Read(Command)
        If tableParentChild Is Nothing Then Exit Sub

        Dim index As Integer = 1
        Dim parentChilds(,) As String
        frm.Log("Build array")

        ' Column j of the 3×N array is one pair: row 0 the parent, row 1 the child, row 2 a mark
        ' that is "" while open and "*" once the parent has a level. Pairs run along the last
        ' dimension because ReDim Preserve can resize only that one. With no pairs the bounds are
        ' (2,-1), an empty array the searches accept.
        ReDim parentChilds(2, tableParentChild.Rows.Count - 1)
        For i As Integer = 0 To tableParentChild.Rows.Count - 1
            With tableParentChild.Rows(i)
                parentChilds(0, i) = .Item(0)
                parentChilds(1, i) = .Item(1)
                parentChilds(2, i) = ""
            End With
        Next
        Dim logWasWritten As Boolean = False

        frm.Log("Processing")
        Debug.Print(Now.ToString & "   Processing")

        ' With pairs A→B, B→C and A→C: in pass 1 A is nobody's child, so it gets 1 and both its
        ' pairs are marked, while B still finds the A→B pair and waits. Compaction leaves B→C, so
        ' in pass 2 B gets 2. Pass 3 finds no NULL rows and ends the loop; C keeps its 999.
        While True

            frm.Log("Level:  " & index.ToString)

            Dim childView As New DataView(tableMetaData)
            childView.RowFilter = String.Format("[{0}] IS NULL", CMetaDataFieldLevel)

            If childView.Count = 0 Then Exit While

            frm.Log("Processing MetaData rows: " & childView.Count.ToString)

            Dim successfull As Boolean = False

            Dim rIndex As Integer = 0
            Dim rIndex_success As Integer = 0

            For Each row As DataRowView In childView

                rIndex += 1

                ' rIndex_success counts marked pairs, not levelled rows.
                If rIndex Mod 1000 = 0 Then
                    Debug.Print(Now.ToString & "  Row " & rIndex.ToString & " / " & rIndex_success.ToString)
                    frm.Log("Row " & rIndex.ToString & " / " & rIndex_success.ToString)
                End If

                ' A document is levelled when no open pair names it as the child. Pairs marked in
                ' this pass stay in the array until compaction, so a child of a document levelled
                ' now is still found and waits for the next pass. That is why the level follows
                ' depth rather than scan order.
                If FindChild(parentChilds, row.Row("DPSGUID").ToString) = -1 Then

                    row(CMetaDataFieldLevel) = index
                    Dim parent As String = row.Row("DPSGUID").ToString

                    ' Linear scan, because the array is sorted by child rather than parent; every
                    ' pair of this parent is marked, since a parent can have several children.
                    For j As Integer = parentChilds.GetLowerBound(1) To parentChilds.GetUpperBound(1)
                        If parentChilds(0, j).Equals(parent) Then
                            rIndex_success += 1
                            parentChilds(2, j) = "*"
                        End If
                    Next

                    successfull = True
                End If

            Next

            frm.Log("Processed ParentChild rows: " & rIndex_success.ToString)

            'falls kein Dokument den Level ändert, da alle noch einen Parent haben, dann -> Suche nach Circular references
            If Not successfull AndAlso childView.Count > 0 Then

                ' Only the first stuck pass writes the header and paths. With no log file,
                ' logWasWritten is set here so nothing is written; after the pass it is set in any
                ' case.
                If Not logWasWritten Then

                    frm.Log("Circular references found.")

                    If Not String.IsNullOrEmpty(logFile) Then
                        frm.Log(String.Format("Write circular references in log '{0}'", logFile))
                        ' Overwrites the file DatabaseExport emptied, opening it with the level at
                        ' which the first cycle showed.
                        File.WriteAllText(logFile, String.Format("*** List (Level: {0})***", index) & vbCrLf)
                    Else
                        logWasWritten = True
                    End If

                End If

                Dim viewEmpty As DataView = New DataView(tableMetaData)
                viewEmpty.RowFilter = String.Format("[{0}] IS NULL", CMetaDataFieldLevel)

                Dim viewUpdate As DataView = New DataView(tableMetaData)

                For Each row As DataRowView In viewEmpty

                    ' CheckRecursive returns the path up through parents that ends at the first
                    ' repeated document, e.g. D, P, Q, P; an empty list means no cycle is
                    ' reachable from this row.
                    Dim recursives As List(Of String) = CheckRecursive(parentChilds, row("DPSGUID"))

                    If recursives.Count > 0 Then

                        'complete take 1st
                        viewUpdate.RowFilter = String.Format("DPSGUID='{0}' AND [{1}] IS NULL", Replace(recursives.Last, "'", "''"), CMetaDataFieldLevel)
                        If viewUpdate.Count > 0 Then
                            viewUpdate(0)(CMetaDataFieldLevel) = index

                            Dim parent As String = recursives.Last
                            For j As Integer = parentChilds.GetLowerBound(1) To parentChilds.GetUpperBound(1)
                                If parentChilds(0, j).Equals(parent) Then
                                    rIndex_success += 1
                                    parentChilds(2, j) = "*"
                                End If
                            Next

                        End If

                        If Not logWasWritten Then

                            ' Each path is logged in reverse, from the repeated document back to
                            ' the start row, beside the value of the CMetaDataFieldSolrotiaKeyId
                            ' column; a path element with no row in tableMetaData logs an empty
                            ' second value.
                            File.AppendAllText(logFile, String.Format("{0}{1}DPSGUID - {2}{3}", vbCrLf, vbCrLf, CMetaDataFieldSolrotiaKeyId, vbCrLf))
                            Dim lst As New List(Of Tuple(Of String, String))

                            For Each fg As String In recursives
                                Dim guid As String
                                guid = ""
                                ' No level condition here, so rows levelled earlier in this pass
                                ' are still found for the log.
                                viewUpdate.RowFilter = String.Format("DPSGUID='{0}'", Replace(fg, "'", "''"))
                                If viewUpdate.Count > 0 Then
                                    guid = viewUpdate(0)(CMetaDataFieldSolrotiaKeyId)
                                End If
                                lst.Insert(0, New Tuple(Of String, String)(fg, guid))
                            Next

                            For Each tpe As Tuple(Of String, String) In lst
                                File.AppendAllText(logFile, tpe.Item1 & " - " & tpe.Item2 & vbCrLf)
                            Next

                        End If

                    End If
                Next

                ' Set after the first stuck pass, so later cycles are still cut but no longer
                ' logged.
                logWasWritten = True

            End If

            'Array bereinigen -> entfernen bearbeitete Werte
            Dim _parentChilds(,) As String
            ' Open pairs are copied, in their existing order, into an array of the old size, which
            ' is then shrunk to the number copied. Keeping the order keeps row 1 sorted for
            ' FindChild. If every pair was marked, idx stays -1 and the array becomes empty.
            ReDim _parentChilds(2, parentChilds.GetUpperBound(1))

            Dim idx As Integer = -1
            For i As Integer = parentChilds.GetLowerBound(1) To parentChilds.GetUpperBound(1)
                If parentChilds(2, i).Equals("") Then
                    idx += 1
                    _parentChilds(0, idx) = parentChilds(0, i)
                    _parentChilds(1, idx) = parentChilds(1, i)
                    _parentChilds(2, idx) = ""
                End If
            Next

            ReDim Preserve _parentChilds(2, idx)

            parentChilds = _parentChilds

            'next level
            index += 1

        End While

        ' db.Write stores the in-memory levels keyed on GUID and DPSGUID; a -2 result ends Sort
        ' before the levels are copied to FilesReader_Files.
        frm.Log("Write MetaData")
        'Level mit Senderobjekt-ID zurückschreiben
        If db.Write(tableMetaData, "MetaData", (New String() {"GUID", "DPSGUID"}).ToList) = -2 Then Exit Sub

        'Level mit Fullfilename in Files zurückschreiben
        Try
            ' Copies every MetaData level, including the 0 and 999 set directly in SQL, onto the
            ' staging rows whose Fullfilename equals DPSGUID.
            Command = String.Format("update FF set Level=MD.{0} from FilesReader_Files FF inner join MetaData MD on FF.Fullfilename=md.DPSGUID ", CMetaDataFieldLevel)
            db.Execute(Command)

        Catch ex As Exception
            Throw New ApplicationException(String.Format(cErrSql, Command, "Metadaten Tabelle"), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Binary search over row 1 (the child) of the pair array for an exact match. Returns the
    ''' column index, or -1. Row 1 is sorted as the server's ORDER BY on the child column sorts,
    ''' without case (SQL Server's default collation), so the comparison below ignores case too; the
    ''' order-keeping compaction in Sort keeps that order. An empty array (upper bound -1) finds
    ''' nothing.
    ''' </summary>
    Private Function FindChild(ByVal sArr(,) As String, ByVal child As String) As Integer

        Dim min As Integer = sArr.GetLowerBound(1)
        Dim max As Integer = sArr.GetUpperBound(1)

        If max = -1 Then
            Return -1
        Else

            ' / is floating division, and the Integer conversion rounds halves to even: (0+1)/2
            ' gives 0, (1+2)/2 gives 2 and (2+3)/2 gives 2.
            Dim c As Integer = (max + min) / 2

            Do While True

                'gefunden
                Dim str As String = sArr(1, c)
                If str.Equals(child) Then
                    Return c
                End If

                ' The bounds move onto c, not past it, so the midpoint can stop moving; the check
                ' below handles that.
                If String.Compare(child, str, StringComparison.InvariantCultureIgnoreCase) < 0 Then
                    max = c
                Else
                    min = c
                End If

                Dim cnew As Integer = (max + min) / 2

                ' If the midpoint did not move and the gap is one, only max is still unprobed, so
                ' it is tried once by setting min to max; a gap of zero means the value is absent.
                ' Searching d among a, b, c probes 1, then 2, then gets gap 0 and returns -1.
                If c = cnew Then
                    If (max - min) = 1 Then
                        min = max
                        cnew = min
                    Else
                        Return -1
                    End If
                End If

                c = cnew

            Loop

        End If

    End Function

    ''' <summary>
    ''' Finds one matching column with the same binary search as FindChild, then widens to the run
    ''' of equal children on both sides and returns their parents in array order. An empty array or
    ''' no match gives an empty list. The run is bounded with exact Equals, so spellings that differ
    ''' only in case are not collected.
    ''' </summary>
    Private Function GetParents(ByVal sArr(,) As String, ByVal child As String) As List(Of String)

        Dim min As Integer = sArr.GetLowerBound(1)
        Dim max As Integer = sArr.GetUpperBound(1)

        If max = -1 Then
            Return New List(Of String)
        Else

            Dim c As Integer = (max + min) / 2

            Do While True

                'gefunden
                Dim str As String = sArr(1, c)
                If str.Equals(child) Then
                    Dim fnd As Integer = c
                    Dim last As Integer = c

                    For i As Integer = c To sArr.GetLowerBound(1) Step -1
                        If sArr(1, i).Equals(child) Then
                            fnd = i
                        Else : Exit For
                        End If
                    Next

                    For i As Integer = c To sArr.GetUpperBound(1)
                        If sArr(1, i).Equals(child) Then
                            last = i
                        Else : Exit For
                        End If
                    Next

                    Dim data As New List(Of String)
                    For i As Integer = fnd To last
                        data.Add(sArr(0, i))
                    Next

                    Return data

                End If

                If String.Compare(child, str, StringComparison.InvariantCultureIgnoreCase) < 0 Then
                    max = c
                Else
                    min = c
                End If

                Dim cnew As Integer = (max + min) / 2

                If c = cnew Then
                    If (max - min) = 1 Then
                        min = max
                        cnew = min
                    Else
                        Return New List(Of String)
                    End If
                End If

                c = cnew

            Loop

        End If

    End Function

    ''' <summary>
    ''' Depth-first walk upward through parents, where list holds the path from the start document.
    ''' Each branch extends its own copy (ToList), so sibling branches never see each other's
    ''' entries. The first parent already on the path ends the search with that parent appended, so
    ''' the last element is the document that closes the cycle. If no branch reaches a repeat, an
    ''' empty list is returned.
    ''' </summary>
    Private Function CheckRecursive(ByVal sArr(,) As String, ByVal guid As String, Optional list As List(Of String) = Nothing) As List(Of String)

        If list Is Nothing Then
            list = New List(Of String)
            list.Add(guid)
        End If

        For Each fg As String In GetParents(sArr, guid)
            If list.Contains(fg) Then
                Dim check As List(Of String) = list.ToList
                check.Add(fg)
                Return check
            Else
                Dim check As List(Of String) = list.ToList
                check.Add(fg)
                Dim ck As List(Of String) = CheckRecursive(sArr, fg, check)
                If ck.Count > 0 Then
                    Return ck
                End If
            End If
        Next

        Return New List(Of String)

    End Function

    Sub New(ByVal ShowInfo As Boolean)
        _ShowInfo = ShowInfo
    End Sub

End Class
