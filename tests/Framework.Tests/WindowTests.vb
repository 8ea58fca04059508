Imports System.Windows.Forms
Imports SOLROTIA.FrameWork.Common

''' <summary>
''' Tests the semicolon config string that Window reads and writes, laid out as
''' left;top;width;height;state.
''' </summary>
Public Class WindowTests

    <Fact>
    Public Sub SavedPositionAndSizeOfAShownFormAreRestored()
        Using f As New Form()
            f.Show()
            Assert.True(Window.SetPositionAndSize(f, "200;100;640;480;0"))
            ' Lets pending window messages run so the form's bounds have settled before they are
            ' read back.
            Application.DoEvents()
            Dim saved = Window.GetPositionAndSize(f)
            ' Moves and resizes the form first, so the restore below has to change the bounds
            ' rather than leave them as they are.
            f.SetBounds(10, 10, 300, 200)
            Application.DoEvents()
            Assert.True(Window.SetPositionAndSize(f, saved))
            Assert.Equal("200;100;640;480;0", saved)
            Assert.Equal(New Drawing.Rectangle(200, 100, 640, 480), f.Bounds)
        End Using
    End Sub

    <Fact>
    Public Sub PositionsOffTheScreensSnapToTheirEdge()
        Dim area = Screen.PrimaryScreen.WorkingArea
        Using f As New Form()
            ' With its left edge 39 pixels inside the working area's right and its top 39 inside
            ' the bottom, the form is moved to the area's top-left corner.
            Window.SetPositionAndSize(f, (area.Right - 39) & ";" & (area.Bottom - 39) & ";300;200;0")
            Assert.Equal(New Drawing.Point(area.Left, area.Top), f.Location)
            Window.SetPositionAndSize(f, (area.Left - 1) & ";" & (area.Top - 500) & ";300;200;0")
            Assert.Equal(New Drawing.Point(area.Left, area.Top), f.Location)
            ' At 40 pixels inside, the position is kept unchanged.
            Window.SetPositionAndSize(f, (area.Right - 40) & ";" & (area.Bottom - 40) & ";300;200;0")
            Assert.Equal(New Drawing.Point(area.Right - 40, area.Bottom - 40), f.Location)
        End Using
    End Sub

    <Fact>
    Public Sub StatesAreRestoredAndSavedWithTheNormalBounds()
        Dim states As New List(Of String)
        ' State digits 2 and 1 restore Maximized and Minimized, while 7 restores Normal and is
        ' saved back as 0.
        For Each config In {"100;50;800;600;2", "100;50;800;600;1", "100;50;800;600;7"}
            Using f As New Form()
                Window.SetPositionAndSize(f, config)
                states.Add(f.WindowState.ToString() & " " & Window.GetPositionAndSize(f))
            End Using
        Next
        ' Even for maximized or minimized forms, the saved string holds the bounds as given.
        Assert.Equal({"Maximized 100;50;800;600;2", "Minimized 100;50;800;600;1", "Normal 100;50;800;600;0"}, states)
    End Sub

    <Fact>
    Public Sub ShortConfigsLeaveTheFormAloneAndOtherObjectsAreRefused()
        Using f As New Form With {.Bounds = New Drawing.Rectangle(10, 20, 300, 200)}
            ' A config with only four fields returns False and leaves the bounds untouched.
            Assert.False(Window.SetPositionAndSize(f, "100;50;800;600"))
            Assert.Equal(New Drawing.Rectangle(10, 20, 300, 200), f.Bounds)
        End Using
        ' xUnit's Throws matches only the exact type Exception, not subclasses.
        Assert.Throws(Of Exception)(Function() Window.SetPositionAndSize("form", "1;2;3;4;0"))
        Assert.Throws(Of Exception)(Function() Window.GetPositionAndSize(Nothing))
    End Sub

End Class
