Imports FilesReader

''' <summary>FileHandler on files in a temp folder; message boxes are answered with FormDriver.</summary>
Public Class FileHandlerTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance creates its own GUID-named folder and Dispose deletes it with its
    ''' contents, so tests don't see each other's files.
    ''' </summary>
    Private ReadOnly _dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "filehandler-" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    <Fact>
    Public Sub FileAccessableWaitsForAFileHeldOpenAndGivesFalseForAMissingOne()
        Dim held = Path.Combine(_dir, "held.csv")
        Dim stream = File.Open(held, FileMode.Create, FileAccess.ReadWrite, FileShare.None)
        ' The timer closes the exclusive handle after one second, so FileAccessable has to keep
        ' retrying; the 900 ms lower bound shows it waited instead of answering at once.
        Using release As New Threading.Timer(Sub() stream.Dispose(), Nothing, 1000, Threading.Timeout.Infinite)
            Dim sw = Diagnostics.Stopwatch.StartNew()
            Assert.True(FileHandler.FileAccessable(held))
            Assert.InRange(sw.ElapsedMilliseconds, 900, 10000)
        End Using
        Dim message = NextMessage()
        Assert.False(FileHandler.FileAccessable(Path.Combine(_dir, "missing.csv")))
        Assert.Equal("Die Datei " & Path.Combine(_dir, "missing.csv") & " ist nicht vorhanden", message())
    End Sub

    <Fact>
    Public Sub AFailedCopyKeepsTheDestinationAndAWriteWithoutAFileNameGivesFalse()
        Dim dest = Path.Combine(_dir, "dest.csv")
        File.WriteAllText(dest, "kept")
        Dim message = NextMessage()
        ' The copy from a missing source fails, and the check below shows the existing destination
        ' keeps its text.
        Assert.False(FileHandler.FileCopy(Path.Combine(_dir, "missing.csv"), dest))
        Assert.StartsWith("Die Datei :", message())
        Assert.Equal("kept", File.ReadAllText(dest))

        message = NextMessage()
        ' An empty target name is refused before any write, with its own message.
        Assert.False(FileHandler.WriteASCIIFileUTF8("", True, "row"))
        Assert.StartsWith("Target-Filename not set.", message())
    End Sub

End Class
