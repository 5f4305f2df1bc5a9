''' <summary>The model list: the embedded _AllModels.txt and CustomModels.txt beside the program.</summary>
Public Class ModelTests
    ''' <summary>Loads the lists with the given CustomModels.txt and returns the messages shown.</summary>
    Private Shared Function LoadWithCustomModels(szText As String) As String
        Dim szPath As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "CustomModels.txt")
        File.WriteAllText(szPath, szText)
        Try
            AppFixture.Said()
            AppFixture.OnUi(Sub() LoadAllModelListFile())
            Return AppFixture.Said()
        Finally
            File.Delete(szPath)
        End Try
    End Function

    <Fact>
    Public Sub BuiltInAndCustomModelsAreLoaded()
        Try
            Assert.Equal("", LoadWithCustomModels("# our own" & vbCrLf & " MY-PHONE_1 " & vbCrLf & vbCrLf))
            Assert.Equal({"CTM-Series", "CL-Series", "LS-Series", "MY-PHONE_1"}, g_dicAllModel.Keys)
            Assert.Equal({1, 1, 2, 2}, g_dicAllModel.Values.Select(Function(m) m.m_iGeneration))
        Finally
            AppFixture.OnUi(Sub() LoadAllModelListFile())
        End Try
    End Sub

    <Fact>
    Public Sub CustomNamesWithBadCharactersOrRepeatedAreReported()
        Try
            Dim szSaid As String = LoadWithCustomModels("GOOD-2" & vbCrLf & "BAD NAME" & vbCrLf & "Bad.Name" & vbCrLf & "LS-Series" & vbCrLf)
            Assert.Equal({"CustomModels.txt had format error.", "CustomModels.txt had duplicate model numbers."},
                         szSaid.Split(CChar(vbLf)).Select(Function(s) Path.GetFileName(s.Replace("\", "/"))))
            Assert.Equal({"CTM-Series", "CL-Series", "LS-Series", "GOOD-2"}, g_dicAllModel.Keys)
        Finally
            AppFixture.OnUi(Sub() LoadAllModelListFile())
        End Try
    End Sub
End Class
