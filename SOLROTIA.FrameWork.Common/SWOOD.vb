''' <summary>
''' Public class with only an empty parameterless constructor and nothing else.
''' </summary>
Public Class SWOOD

    Public Sub New()

    End Sub

End Class
