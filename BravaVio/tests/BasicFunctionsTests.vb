''' <summary>
''' The helpers the licensing API rests on.
''' </summary>
Public Class BasicFunctionsTests

    <Fact>
    Public Sub RegistryStringRoundTripsAndMissingReadsBlank()
        ' Deleting the key first makes the blank read below come from a missing key, not from a
        ' value left over from an earlier run.
        BravaVio.RegDeleteKey(RegistryHive.CurrentUser, "Software\BasicFunctionsTest")
        Assert.Equal("", BravaVio.ReadRegStr(RegistryHive.CurrentUser, "Software\BasicFunctionsTest", "Value"))
        ' The value goes two levels below the deleted key, so the write has to create the keys in
        ' between. The ';' matches how the licensing API stores its serial list.
        Assert.True(BravaVio.WriteRegStr(RegistryHive.CurrentUser, "Software\BasicFunctionsTest\Deeper", "Value", "A;B"))
        Assert.Equal("A;B", BravaVio.ReadRegStr(RegistryHive.CurrentUser, "Software\BasicFunctionsTest\Deeper", "Value"))
        ' A missing value under a key that does exist also reads as blank.
        Assert.Equal("", BravaVio.ReadRegStr(RegistryHive.CurrentUser, "Software\BasicFunctionsTest\Deeper", "Other"))
    End Sub

    <Fact>
    Public Sub RegistryNameKeepsOnlyLettersAndDigits()
        ' Spaces, the hyphen and the dot are all dropped, so "My App-2.0" becomes "MyApp20".
        Assert.Equal("MyApp20", BravaVio.GetRegistryName("My App-2.0"))
    End Sub

    <Fact>
    Public Sub XmlEncodeDropsIllegalCharactersAndKeepsSurrogatePairs()
        ' ChrW(1), U+FFFE and the lone high surrogate U+D800 are removed, while the tab is kept.
        ' The result is "ab", a tab, then "c".
        Assert.Equal("ab" & vbTab & "c", BravaVio.XMLEncode("a" & ChrW(1) & "b" & vbTab & ChrW(&HFFFE) & "c" & ChrW(&HD800)))
        ' U+1F600 is above U+FFFF, so it takes two chars in a .NET string, and the encoder must
        ' keep that high and low pair together.
        Dim strPair As String = Char.ConvertFromUtf32(&H1F600)
        Assert.Equal("x" & strPair, BravaVio.XMLEncode("x" & strPair))
    End Sub

    <Fact>
    Public Sub DateIsNothingForYearOneAndAny1900Date()
        ' Any day in 1900 counts as empty, not just one fixed date.
        Assert.True(BravaVio.DateIsNothing(New Date(1900, 6, 15)))
        Assert.True(BravaVio.DateIsNothing(Date.MinValue))
        Assert.False(BravaVio.DateIsNothing(New Date(2020, 1, 1)))
        ' For DateTimeOffset, the default value in year one also counts as empty.
        Assert.True(BravaVio.DateIsNothing(New DateTimeOffset()))
        Assert.False(BravaVio.DateIsNothing(DateTimeOffset.Now))
    End Sub

    <Fact>
    Public Sub PadFileGivesTheServerAndDatabaseBetweenTheirTags()
        Dim strPAD As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(strPAD, "<pad><database>Sales</database><server>srv1</server></pad>")
        ' The server comes back in upper case with a trailing backslash, while the database name
        ' keeps its case.
        Assert.Equal("SRV1\", BravaVio.GetServerFromPad(strPAD))
        Assert.Equal("Sales", BravaVio.GetDatabaseNameFromPad(strPAD))
        ' Reversing the tag order checks that the database is found wherever its tag sits.
        IO.File.WriteAllText(strPAD, "<pad><server>srv1</server><database>Sales</database></pad>")
        Assert.Equal("Sales", BravaVio.GetDatabaseNameFromPad(strPAD))
        IO.File.Delete(strPAD)
    End Sub
End Class
