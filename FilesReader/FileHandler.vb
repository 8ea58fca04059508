''' <summary>
''' Wraps common file-system operations as shared functions that mostly turn failures into a False
''' or empty result instead of an exception, some showing a message box first. FileCopy builds on
''' CreatePath, FileExists and FileSetRW, so the destination folder exists and a read-only target
''' can be overwritten. FileAccessable and FileDelete retry in loops to wait out handles held
''' elsewhere. WriteASCIIFileUTF8 rethrows after reporting and tagging the error. No state is shared
''' between calls.
''' </summary>
Public Class FileHandler
#Region "File"

    Public Shared Function FileGetFilename(fullFilename As String) As String
        Try
            ' Appending an empty string turns a Nothing from GetFileName into "", so callers
            ' always get a string; for example "C:\in\a.txt" gives "a.txt".
            Return System.IO.Path.GetFileName(fullFilename) & ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Loops until the file opens for exclusive read/write, which succeeds only while no other
    ''' handle is open on it. A missing file gives False after a message.
    ''' </summary>
    Public Shared Function FileAccessable(filename As String) As Boolean
        While True
            Dim fs As System.IO.Stream
            Try
                ' FileShare.None makes the open fail while another handle exists; the retryable
                ' cases below fall through to the half-second sleep, with no limit on attempts.
                fs = System.IO.File.Open(filename, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                fs.Close()
                Return True
            Catch exReadOnly As System.FieldAccessException
            Catch exIO As System.IO.IOException When Not (TypeOf exIO Is System.IO.FileNotFoundException OrElse TypeOf exIO Is System.IO.DirectoryNotFoundException)

            Catch FileNotFound As System.IO.FileNotFoundException
                MsgBox("Die Datei " & filename & " ist nicht vorhanden", MsgBoxStyle.Critical, "FileAccessable")
                Return False
            End Try
            Threading.Thread.Sleep(500)
        End While
    End Function

    Public Shared Function FileExists(filename As String) As Boolean
        Try
            Return System.IO.File.Exists(filename)
        Catch ex As System.IO.FileNotFoundException
            Return False
        End Try
    End Function

    Public Shared Function FileDelete(filename As String) As Boolean
        Try
            ' Setting Normal first removes a read-only flag that would block deletion; on a
            ' missing file this throws FileNotFoundException, so the method returns False without
            ' a message.
            System.IO.File.SetAttributes(filename, System.IO.FileAttributes.Normal)
            ' Eleven tries (0 To 10), pumping window messages before each and ignoring errors,
            ' give another holder time to release the file; Delete on an already removed file does
            ' not throw.
            For i As Integer = 0 To 10
                Try
                    System.Windows.Forms.Application.DoEvents()
                    System.IO.File.Delete(filename)
                Catch ex As Exception
                End Try
            Next
            ' This last attempt sits outside the inner Try, so a file that still cannot be removed
            ' reaches the general handler and is reported.
            System.IO.File.Delete(filename)
        Catch ex As System.IO.FileNotFoundException

            Return False
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "FileDelete")
            Return False
        End Try
        Return True
    End Function

    Public Shared Function isFileRO(filename As String) As Boolean
        Try
            ' Masks the ReadOnly bit out of the combined attributes; when it is clear, control
            ' runs off the end and the default False is returned.
            If (System.IO.File.GetAttributes(filename) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                Return True
            End If
        Catch ex As System.IO.FileNotFoundException
            Return False
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    Public Shared Function FileGetExtension(filename As String) As String
        Dim retVal As String = ""
        Try
            ' The result keeps the leading dot, so "data.csv" gives ".csv".
            retVal = System.IO.Path.GetExtension(filename)
        Catch ex As Exception

        End Try

        Return retVal
    End Function

    Public Shared Function CreatePath(parStrFullFilename As String) As Boolean

        Try
            ' For "C:\out\a\b.csv" this yields "C:\out\a"; CreateDirectory builds every missing
            ' level and does nothing when the folder already exists.
            Dim folder As String = System.IO.Path.GetDirectoryName(parStrFullFilename)
            ' A bare file name has no folder to create.
            If folder <> "" Then My.Computer.FileSystem.CreateDirectory(folder)
        Catch ex As Exception

            ' Exit Function leaves the Boolean at its default, so any failure returns False.
            Exit Function
        End Try
        Return True
    End Function

    Public Shared Function FileSetRW(filename As String) As Boolean
        Try
            ' Normal replaces the whole attribute set, so hidden or archive flags are cleared
            ' along with read-only; FileSetRO likewise replaces rather than adds.
            System.IO.File.SetAttributes(filename, System.IO.FileAttributes.Normal)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Shared Function FileSetRO(filename As String) As Boolean
        Try
            System.IO.File.SetAttributes(filename, System.IO.FileAttributes.ReadOnly)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Shared Function FileMove(sourceFilename As String, destFilename As String) As Boolean
        Try
            ' File.Move throws when the destination exists, and that, like any failure, comes back
            ' as False.
            System.IO.File.Move(sourceFilename, destFilename)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Shared Function FileCopy(sourceFilename As String, destFilename As String) As Boolean
        If Not CreatePath(destFilename) Then
            MsgBox("Fehler beim erstellen des Pfades für den Dateinamen " & destFilename, MsgBoxStyle.Critical, "FileCopy")
            Return False
        End If
        Try
            ' Clearing a read-only attribute first keeps it from making the overwriting copy fail;
            ' the destination stays until the copy replaces it.
            If FileExists(destFilename) Then
                FileSetRW(destFilename)
            End If
            System.IO.File.Copy(sourceFilename, destFilename, True)

        Catch ex As System.IO.FileNotFoundException
            MsgBox("Die Datei :" & sourceFilename & vbCrLf & "ist nicht vorhanden und kann daher nicht kopiert werden!", MsgBoxStyle.Critical, "FileCopy")
            Return False
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "FileCopy")
            Return False
        End Try
        Return True
    End Function

    Public Shared Function WriteASCIIFileUTF8(filename As String, append As Boolean, textLine As String) As Boolean
        Try
            ' The writer creates or truncates the file (append False) even when textLine is
            ' Nothing; Encoding.UTF8 writes a byte-order mark at the start of a new file.
            Using oSW As New System.IO.StreamWriter(filename, append, System.Text.Encoding.UTF8)
                If Not textLine Is Nothing Then oSW.WriteLine(textLine)
            End Using
        Catch ex As ArgumentException
            MsgBox("Target-Filename not set. Result-File was not created. Error-Message:" & vbCrLf & textLine, MsgBoxStyle.Critical, "WriteASCIIFileUTF8")
            Return False
        Catch ex As Exception
            MsgBox("Not possible to write into CSV-File, please close all FilesReader-Output-Files for proper writing!", MsgBoxStyle.Critical)
            ' Stored under the key "WriteASCIIFileUTF8" so a caller catching the rethrown
            ' exception can read the context.
            ex.Data.Add("WriteASCIIFileUTF8", "Not possible to write into CSV-File, please close all FilesReader-Output-Files for proper writing!")
            Throw ex
        End Try
        Return True
    End Function

#End Region
End Class
