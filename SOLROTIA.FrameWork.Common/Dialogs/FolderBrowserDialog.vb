Namespace Dialogs
    ''' <summary>
    ''' Lets the user pick a folder. SelectedPath preselects a folder and holds the choice after OK.
    ''' </summary>
    Public Class FolderBrowserDialog
        Public Property SelectedPath As String = ""

        ''' <summary>
        ''' True when the user confirmed a folder with OK.
        ''' </summary>
        Public Function ShowDialog() As Boolean
            Using dialog As New System.Windows.Forms.FolderBrowserDialog
                dialog.SelectedPath = SelectedPath
                If dialog.ShowDialog() <> DialogResult.OK Then Return False
                SelectedPath = dialog.SelectedPath
                Return True
            End Using
        End Function
    End Class
End Namespace
