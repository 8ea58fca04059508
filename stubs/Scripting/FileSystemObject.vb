' Stand-in, not Windows' Scripting runtime: there is no COM here, so CreateObject finds this class
' by its ProgId. It holds the one member that FilesReader calls.
<Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function FolderExists(folderSpec As String) As Boolean
        Return IO.Directory.Exists(folderSpec)
    End Function

End Class
