Imports System.Windows.Forms
Imports FilesReader

''' <summary>FilesReader's SqlUtil when no server answers; each failure shows its message box.</summary>
Public Class SqlUtilTests

    <Fact>
    Public Sub WithoutAServerReadGivesNothingAndExecuteGivesMinusTwo()
        Dim util As New SqlUtil("127.0.0.1,1", "db", "sa", "none", False)
        ' Read: no connection, then the failed read; Execute: no connection twice, then the failed command.
        Dim said = DatabaseWindow.Answer(DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK)
        Assert.Null(util.Read("SELECT 1"))
        Assert.Equal(-2, util.Execute("DELETE FROM MetaData"))
        Assert.Equal(5, said.Count)
        Assert.StartsWith("Error connecting to SQL server", said(0))
        Assert.StartsWith("Error executing SQL command (DELETE FROM MetaData)", said(4))
    End Sub

End Class
