''' <summary>Settings kept in SHPTool.txt: SaveFileSetting writes them, ReadSHPToolIniFile reads them.</summary>
Public Class SettingsTests
    <Fact>
    Public Sub SavedSettingsReadBackAndIpRangesStayLast()
        Dim oForm As frmMain = AppFixture.Form
        Assert.True(SaveFileSetting(g_szShpToolFilePath, "SmtpServer", "mail.test"))
        Assert.True(SaveFileSetting(g_szShpToolFilePath, "TestAddedKey", "42"))
        Dim aszValues As String() = Nothing
        Assert.Equal(ErrorCode.Ok, oForm.ReadSHPToolIniFile(g_szShpToolFilePath, {"SmtpServer", "TestAddedKey", "NoSuchKey"}, aszValues))
        Assert.Equal({"mail.test", "42", ""}, aszValues)
        ' A new key goes right under [General]; the IP table that follows [IP-Range] is rewritten
        ' without losing it.
        Assert.True(AppFixture.OnUi(Function() oForm.WriteIPRangeToFile()))
        Dim aszLines As String() = File.ReadAllLines(g_szShpToolFilePath)
        Assert.Equal("TestAddedKey=42", aszLines(Array.IndexOf(aszLines, "[General]") + 1))
        Assert.True(aszLines.Skip(Array.IndexOf(aszLines, "[IP-Range]") + 1).All(Function(l) l.StartsWith("IPRange_")))
        ' Keys missing from the shipped file were added with their defaults at start-up.
        Assert.Contains("ConcurrentThread=20", aszLines)
        SaveFileSetting(g_szShpToolFilePath, "SmtpServer", "")
    End Sub

    <Fact>
    Public Sub ReaderAndWriterRules()
        Dim oForm As frmMain = AppFixture.Form
        Dim szPath As String = Path.Combine(Path.GetTempPath(), "cynorel-settings.txt")
        File.WriteAllLines(szPath, {"[General]", "Key=a=b", "Spaced = 1", ";Key=commented", "Note=x ; y", "Key2=1", "Key2=2"})
        Dim aszValues As String() = Nothing
        ' Only the text between the first and second "=" counts, keys are matched untrimmed, lines
        ' holding ";" are skipped and the last duplicate wins.
        Assert.Equal(ErrorCode.Ok, oForm.ReadSHPToolIniFile(szPath, {"Key", "Spaced", "Note", "Key2"}, aszValues))
        Assert.Equal({"a", "", "", "2"}, aszValues)
        Assert.Equal(ErrorCode.ReadShpInitFileFail, oForm.ReadSHPToolIniFile(szPath, {"Key", ""}, aszValues))
        ' The writer trims the key it looks for and leaves commented lines alone.
        Assert.True(SaveFileSetting(szPath, "Spaced", "9"))
        Assert.Contains("Spaced =9", File.ReadAllLines(szPath))
        Assert.Contains(";Key=commented", File.ReadAllLines(szPath))
        ' Without a [General] line a new key has nowhere to go, and an empty file has none.
        File.WriteAllLines(szPath, {"[IP-Range]"})
        Assert.False(SaveFileSetting(szPath, "NewKey", "1"))
        Assert.Equal({"[IP-Range]"}, File.ReadAllLines(szPath))
        File.WriteAllText(szPath, "")
        Assert.False(SaveFileSetting(szPath, "NewKey", "1"))
        File.Delete(szPath)
        Assert.False(SaveFileSetting(szPath, "Key", "1"))
        Assert.Equal(ErrorCode.ToolInitFileNotExisted, oForm.ReadSHPToolIniFile(szPath, {"Key"}, aszValues))
    End Sub
End Class
