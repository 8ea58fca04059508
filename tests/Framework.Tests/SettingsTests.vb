Imports System.Globalization
Imports SOLROTIA.FrameWork.Common
Imports SOLROTIA.FrameWork.Common.Settings

Public Class SettingsTests

    ''' <summary>
    ''' Fast has the value 2, so the file holds "2" for it. A number that is no member, such as 7,
    ''' reads back as Off.
    ''' </summary>
    Public Enum Mode
        Off = 0
        Fast = 2
    End Enum

    ''' <summary>
    ''' There is one property per attribute under test: encrypted, stored under another key, ignored
    ''' both ways, and read-only, which is read from the file but never written to it.
    ''' </summary>
    Public Class Options
        Public Property Count As Integer
        Public Property Factor As Double
        Public Property Started As Date
        Public Property Speed As Mode
        <SettingsCrypt> Public Property Password As String
        <SettingsPropertyName("Server-Name")> Public Property Server As String
        <SettingsIgnore> Public Property Scratch As String
        <SettingsReadonly> Public Property Seen As String
    End Class

    Private Shared Function NewConfig() As String
        ' The GUID-named folder is not created here; the first test shows that SetValue writes the
        ' file there anyway.
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "app.exe.config")
    End Function

    <Fact>
    Public Sub ValuesWrittenToAConfigFileAreReadBackTyped()
        Dim s As New Settings(NewConfig())
        s.SetValue("Count", 12)
        s.SetValue("Factor", 2.5)
        ' Keys are looked up without regard to case, so "count" finds "Count".
        Assert.Equal(12, s.GetValue("count", GetType(Integer)))
        Assert.Equal(2.5, s.GetValue("Factor", GetType(Double)))
        Assert.Equal("fallback", s.GetValue("Missing", GetType(String), "fallback"))
        ' The list keeps the order in which keys were written and holds the double as "2.5".
        Assert.Equal({"Count=12", "Factor=2.5"}, s.GetValueList().Select(Function(kv) kv.Key & "=" & kv.Value))
        Assert.Contains("<appSettings>", File.ReadAllText(s.ConfigFilePath))
    End Sub

    <Fact>
    Public Sub ClassPropertiesComeBackWithTheirAttributesHonoured()
        Dim s As New Settings(NewConfig())
        s.WriteClassProperties(New Options With {.Count = 3, .Factor = 0.25, .Started = #2024-06-15 13:45:10#, .Speed = Mode.Fast,
                                                 .Password = "Grüße", .Server = "db1", .Scratch = "x", .Seen = "y"})
        Dim file = s.GetValueList()
        ' Scratch and Seen are not written, and Server goes under its renamed key.
        Assert.Equal({"Count", "Factor", "Started", "Speed", "Password", "Server-Name"}, file.Keys)
        ' The stored password differs from the plain text, yet it reads back whole, non-ASCII
        ' letters included.
        Assert.NotEqual("Grüße", file("Password"))
        Assert.Equal("2", file("Speed"))
        ' Seen is put in the file directly because WriteClassProperties skips it.
        s.SetValue("Seen", "from file")
        ' Scratch is preset to "kept" to show that ReadClassProperties leaves ignored properties
        ' alone.
        Dim back As New Options With {.Scratch = "kept"}
        s.ReadClassProperties(back)
        Assert.Equal({"3", "0.25", "06/15/2024 13:45:10", "Fast", "Grüße", "db1", "kept", "from file"},
                     {back.Count.ToString(), back.Factor.ToString(CultureInfo.InvariantCulture), back.Started.ToString(CultureInfo.InvariantCulture),
                      back.Speed.ToString(), back.Password, back.Server, back.Scratch, back.Seen})
    End Sub

    <Fact>
    Public Sub SettingAValueToNothingRemovesItsKey()
        Dim s As New Settings(NewConfig())
        s.SetValue("A", "1")
        s.SetValue("B", "2")
        ' Nothing removes the key, found regardless of case: "a" removes "A".
        s.SetValue("a", Nothing)
        Assert.Equal({"B"}, s.GetValueList().Keys)
    End Sub

    <Fact>
    Public Sub ConversionsUseTheInvariantCultureWhateverTheUsersLocale()
        Dim before = Threading.Thread.CurrentThread.CurrentCulture
        ' German formatting uses a decimal comma and a different date order, so any conversion
        ' that followed the thread's culture would fail these round trips.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim table As New DataTable()
            table.Columns.Add("Name")
            table.Rows.Add("Tom")
            ' There is one value of each kind ConvertToString handles here, and each must come
            ' back equal and of the same type.
            Dim values As Object() = {True, CByte(7), CShort(-3), 12345678901L, 1.5F, 2.25, 3.75D, #2024-01-31 08:00:00#, "text", "x"c, Mode.Fast}
            For Each v In values
                Dim text = ConvertToString(v, v.GetType())
                Assert.Equal(v, ConvertFromString(text, v.GetType()))
            Next
            Assert.Equal("2.25", ConvertToString(2.25, GetType(Double)))
            ' A DataTable also survives the trip through text with its column and row.
            Dim back = DirectCast(ConvertFromString(ConvertToString(table, GetType(DataTable)), GetType(DataTable)), DataTable)
            Assert.Equal("Tom", back.Rows(0)("Name"))
        Finally
            ' The culture is restored even on failure, because the thread is reused by later
            ' tests.
            Threading.Thread.CurrentThread.CurrentCulture = before
        End Try
    End Sub

    <Fact>
    Public Sub UnreadableTextsGiveTheTypesDefaultAndUnknownTypesAreRefused()
        ' Text that does not parse gives the type's default instead of an exception: 0, a Double,
        ' or False.
        Assert.Equal(0, ConvertFromString("many", GetType(Integer)))
        Assert.IsType(Of Double)(ConvertFromString("many", GetType(Double)))
        Assert.Equal(False, ConvertFromString("maybe", GetType(Boolean)))
        Assert.Equal(Mode.Off, ConvertFromString("7", GetType(Mode)))
        ' Uri is refused in both directions with NotImplementedException.
        Assert.Throws(Of NotImplementedException)(Function() ConvertFromString("1", GetType(Uri)))
        Assert.Throws(Of NotImplementedException)(Function() ConvertToString(New Uri("http://a"), GetType(Uri)))
    End Sub

    <Fact>
    Public Sub ReadingAValueThatDoesNotFitItsPropertyGivesItsDefaultAndSetsTheOthers()
        Dim s As New Settings(NewConfig())
        s.SetValue("Count", "5")
        s.SetValue("Started", "not a date")
        s.SetValue("Speed", "Warp")
        ' Started and Speed are preset to other values, so the test sees the unreadable texts
        ' replace them with Date.MinValue and Off while Count still gets 5.
        Dim back As New Options With {.Started = Now, .Speed = Mode.Fast}
        s.ReadClassProperties(back)
        Assert.Equal({"5", Date.MinValue.ToString(), "Off"}, {back.Count.ToString(), back.Started.ToString(), back.Speed.ToString()})
    End Sub

    <Fact>
    Public Sub AConfigFileThatCannotBeReadIsReportedAndLeftAsItIs()
        Dim s As New Settings(NewConfig())
        Directory.CreateDirectory(Path.GetDirectoryName(s.ConfigFilePath))
        ' The XML has unclosed elements.
        Dim broken = "<configuration><appSettings><add key=""Server"" value=""db1"" />"
        File.WriteAllText(s.ConfigFilePath, broken)
        ' SetValue throws on the broken file instead of overwriting it, and the file text is
        ' unchanged afterwards.
        Assert.ThrowsAny(Of Xml.XmlException)(Sub() s.SetValue("Count", 1))
        Assert.Equal(broken, File.ReadAllText(s.ConfigFilePath))
    End Sub

End Class
