Imports System.Windows.Forms

' The forms are modal and share Mono's one list of open forms, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Answers the program's modal boxes from the test's own message loop.</summary>
Friend Module FormDriver

    ''' <summary>Runs act on the first visible open form of this type name, once it is shown.</summary>
    Friend Sub WhenOpen(formName As String, act As Action(Of Form))
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = formName)
                               If f Is Nothing Then Return
                               t.Stop()
                               act(f)
                           End Sub
        t.Start()
    End Sub

    ''' <summary>A control of the form by its designer name, private ones too.</summary>
    Friend Function Ctl(f As Form, name As String) As Control
        Return f.Controls.Find(name, True).Single()
    End Function

    Friend Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(Ctl(f, name), T)
    End Function

    ''' <summary>Mono's message box keeps its text in this field.</summary>
    Friend Function MessageText(f As Form) As String
        Return f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f)
    End Function

    ''' <summary>Closes the next message box and hands back its text.</summary>
    Friend Function NextMessage() As Func(Of String)
        Dim text As String = Nothing
        WhenOpen("MessageBoxForm", Sub(m)
                                       text = MessageText(m)
                                       m.Close()
                                   End Sub)
        Return Function() text
    End Function

End Module
