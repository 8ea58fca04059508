' Holds the form's pool-folder text box and upgrade check box, a comparer that sorts string arrays
' by their first element, and an enum choosing between root-path and dragged-file search.
Partial Class ApplicationForm
    Inherits System.Windows.Forms.Form

    Private WithEvents txtINVPoolfolder As TextBox
    Private WithEvents chkINVforUpgradePool As CheckBox

    Private Class ArrComparer
        Implements IComparer

        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim xArr As String() = TryCast(x, String())
            Dim yArr As String() = TryCast(y, String())
            ' Only the first element decides the order, and case is ignored, so {"apple", …} sorts
            ' before {"Banana", …}.
            Return String.Compare(xArr(0), yArr(0), True)
        End Function
    End Class

    Private Enum Analysesearchpattern As Integer
        Rootpath = 0
        DraggedFiles = 1
    End Enum
End Class
