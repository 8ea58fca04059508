Imports System.Reflection
Imports System.Windows.Forms
Imports FilesReader

Friend Module Outputs

    ''' <summary>Moves the window's output files from the program folder into folder.</summary>
    Friend Sub WriteOutputsTo(form As ApplicationForm, folder As String)
        ' Every non-public string field, shared or instance, is examined; one holding a path under
        ' the program folder is re-rooted, e.g. StartupPath\a.csv becomes folder\a.csv, and other
        ' values stay as they are.
        For Each field In GetType(ApplicationForm).GetFields(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
            Dim value = TryCast(field.GetValue(form), String)
            If value IsNot Nothing AndAlso value.StartsWith(Application.StartupPath & "\") Then
                field.SetValue(form, Path.Combine(folder, value.Substring(Application.StartupPath.Length + 1)))
            End If
        Next
    End Sub

End Module
