Imports System.Windows.Forms
Imports SOLROTIA.FrameWork.Common

Public Class ToolsTests

    <Fact>
    Public Sub ListBoxItemsBecomeATypedListWithoutEmptyEntries()
        Using box As New ListBox()
            box.Items.AddRange({"a.sldprt", "b.sldasm"})
            ' The ListBox's item collection comes back as a List(Of String).
            Assert.Equal({"a.sldprt", "b.sldasm"}, Tools.CastObjectCollectionTo(Of String)(box.Items))
        End Using
        ' Nothing entries are dropped, and a Nothing collection gives an empty list instead of an
        ' error.
        Assert.Equal({1, 3}, Tools.CastObjectCollectionTo(Of Integer)(New ArrayList From {1, Nothing, 3}))
        Assert.Empty(Tools.CastObjectCollectionTo(Of String)(Nothing))
    End Sub

    <Fact>
    Public Sub ItemsOfAnotherTypeAreRefused()
        ' An item of another type throws instead of being skipped.
        Assert.Throws(Of InvalidCastException)(Function() Tools.CastObjectCollectionTo(Of Integer)(New ArrayList From {1, "two"}))
    End Sub

    <Fact>
    Public Sub DocumentManagerKeyNeedsItsAccessKey()
        ' A wrong access key gives an empty string, not a key.
        Assert.Equal("", Tools.GetDokumentManagerKey(10000, "guess"))
    End Sub

End Class
