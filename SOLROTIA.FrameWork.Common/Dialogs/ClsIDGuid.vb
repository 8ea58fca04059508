' Groups GUID strings as constants in one module; Friend scope keeps them readable only from code
' inside this assembly.
Namespace Dialogs

    Module CLSIDGuid

        Friend Const FileOpenDialog As String = "DC1C5A9C-E88A-4dde-A5A1-60F82A20AEF7"
        Friend Const FileSaveDialog As String = "C0B4E2F3-BA21-4773-8DBA-335EC946EB8B"
        Friend Const KnownFolderManager As String = "4df0c730-df9d-4ae3-9153-aa6b82e9795a"
        Friend Const ProgressDialog As String = "F8383852-FCD3-11d1-A6B9-006097DF5BD4"


    End Module

End Namespace
