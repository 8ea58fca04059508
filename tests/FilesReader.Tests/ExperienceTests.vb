Imports FilesReader

''' <summary>The EXPERIENCE rules behind the Error_Flag and Comment columns.</summary>
Public Class ExperienceTests

    ''' <summary>
    ''' Seeds comment with "stale" so every assertion also proves FilenameCheck overwrites it, and
    ''' returns flag and comment joined by one blank; a passing name therefore gives "0 " with an
    ''' empty comment.
    ''' </summary>
    Private Shared Function Filename(name As String) As String
        Dim comment As String = "stale"
        Return EXPERIENCE.FilenameCheck(name, comment) & " " & comment
    End Function

    <Fact>
    Public Sub FileNamesFailOnBlanksAroundTheNameAndOnForbiddenCharacters()
        Assert.Equal("0 ", Filename("bolt M10.ipt"))
        Assert.Equal("0 ", Filename("readme"))
        ' Blanks count only at the ends of the part before the extension, so "bolt .ipt" fails
        ' while the inner blank of "bolt M10.ipt" passes.
        Assert.Equal("1 leading or trailing blank", Filename("bolt .ipt"))
        Assert.Equal("1 leading or trailing blank", Filename(" bolt.ipt"))
        Assert.Equal("1 empty name", Filename(".ipt"))
        ' Each forbidden character is reported once although ';' occurs twice, and the findings
        ' are joined with ", ".
        Assert.Equal("1 forbidden character ';', forbidden character '|'", Filename("a;b|c;d.txt"))
        ' A tab is both a trailing blank and control character 9, so one character yields two
        ' findings.
        Assert.Equal("1 leading or trailing blank, control character 9", Filename("bolt" & vbTab & ".ipt"))
    End Sub

    <Fact>
    Public Sub PropertiesAndConfigurationsFailOnTheNameRulesAndValuesOnControlCharactersOrLength()
        Dim result As String = "stale"
        Assert.Equal(0, EXPERIENCE.FilePropertyCheck("Part Number", "M10 x 1,5 ""fine""; 3/4", result))
        Assert.Equal("", result)
        Assert.Equal(1, EXPERIENCE.FilePropertyCheck("Part:Number ", "a" & vbCrLf & "b", result))
        Assert.Equal("leading or trailing blank, forbidden character ':', value holds a control character", result)
        ' 1024 characters is the longest value that passes; one more fails with the length
        ' finding.
        Assert.Equal(0, EXPERIENCE.FilePropertyCheck("Note", New String("x"c, 1024), result))
        Assert.Equal(1, EXPERIENCE.FilePropertyCheck("Note", New String("x"c, 1025), result))
        Assert.Equal("value longer than 1024 characters", result)
        Assert.Equal(0, EXPERIENCE.ConfigurationCheck("Default", result))
        Assert.Equal("", result)
        Assert.Equal(1, EXPERIENCE.ConfigurationCheck("", result))
        Assert.Equal("empty name", result)
        Assert.Equal(1, EXPERIENCE.ConfigurationCheck("Var<1>", result))
        Assert.Equal("forbidden character '<', forbidden character '>'", result)
    End Sub

End Class
