Imports SpreadsheetLight

''' <summary>Small xlsx files for the tests, written and read through the SpreadsheetLight stand-in.</summary>
Friend NotInheritable Class Xlsx
    ''' <summary>A path in the temp folder for a test's own file.</summary>
    Shared Function Temp(szName As String) As String
        Return Path.Combine(Path.GetTempPath(), "cynorel-" & szName)
    End Function

    ''' <summary>Writes sheets given as name and rows: rows split by "|", cells by ",".</summary>
    Shared Sub Write(szPath As String, ParamArray aszSheets As String())
        Dim oDoc As New SLDocument()
        For i As Integer = 0 To aszSheets.Length - 1 Step 2
            If i = 0 Then oDoc.RenameWorksheet(SLDocument.DefaultFirstSheetName, aszSheets(i)) Else oDoc.AddWorksheet(aszSheets(i))
            Dim aszRows As String() = aszSheets(i + 1).Split("|"c)
            For iRow As Integer = 0 To aszRows.Length - 1
                Dim aszCells As String() = aszRows(iRow).Split(","c)
                For iCol As Integer = 0 To aszCells.Length - 1
                    oDoc.SetCellValue(iRow + 1, iCol + 1, aszCells(iCol))
                Next
            Next
        Next
        oDoc.SaveAs(szPath)
    End Sub

    ''' <summary>A sheet's used area in the same notation.</summary>
    Shared Function Read(szPath As String, szSheet As String) As String
        Dim oDoc As New SLDocument(szPath, szSheet)
        Dim oStats As SLWorksheetStatistics = oDoc.GetWorksheetStatistics()
        If oStats.NumberOfRows = 0 Then Return ""
        Return String.Join("|", Enumerable.Range(1, oStats.EndRowIndex).Select(
            Function(r) String.Join(",", Enumerable.Range(1, oStats.EndColumnIndex).Select(Function(c) oDoc.GetCellValueAsString(r, c)))))
    End Function

    ''' <summary>A data row of a sheet as header to value.</summary>
    Shared Function Row(szPath As String, szSheet As String, iRow As Integer) As Dictionary(Of String, String)
        Dim oDoc As New SLDocument(szPath, szSheet)
        Return Enumerable.Range(1, oDoc.GetWorksheetStatistics().EndColumnIndex).ToDictionary(
            Function(c) oDoc.GetCellValueAsString(1, c), Function(c) oDoc.GetCellValueAsString(iRow, c))
    End Function

    Shared Function Sheets(szPath As String) As String()
        Return New SLDocument(szPath).GetSheetNames().ToArray()
    End Function
End Class

''' <summary>The workbook wrappers on g_SL (clsSpreadSheetLight).</summary>
Public Class ExcelTests
    <Fact>
    Public Sub WrittenWorkbookReadsBackTheSameValues()
        Dim oForm As frmMain = AppFixture.Form
        Dim szPath As String = Xlsx.Temp("roundtrip.xlsx"), szError As String = ""
        Assert.Equal(ErrorCode.Ok, g_SL.CreateExcelSheet(szPath, "CTM_CL_Series", {"MacAddress", "SIP_account_1/user_name", "hotel_user_setting/RoomNumber"}, szError))
        Assert.Equal(ErrorCode.Ok, g_SL.AddSheet(szPath, "LS_Series", {"MacAddress", "sip_account.1.user_id", "sip_account.1.label"}, szError))
        Assert.Equal(ErrorCode.Ok, g_SL.WriteExcelAll(szPath, "DefaultValues", {"SIP_account_1/user_name", "phone_settings/ring_tone"}, {"""""", "1"}, szError))
        Dim oRows As New Dictionary(Of Integer, Dictionary(Of String, String))
        For i As Integer = 0 To 1
            oRows.Add(i, New Dictionary(Of String, String) From {{"MacAddress", "00AABBCC000" & i}, {"SIP_account_1/user_name", "20" & i}, {"hotel_user_setting/RoomNumber", "Room 20" & i}})
        Next
        Assert.Equal(ErrorCode.Ok, g_SL.WriteExcelCfgParamWholePage(szPath, "CTM_CL_Series", {}, {}, oRows, szError))

        Assert.Equal({"CTM_CL_Series", "LS_Series", "DefaultValues"}, Xlsx.Sheets(szPath))
        Dim iStart, iEnd, iEndCol As Integer
        Assert.Equal(ErrorCode.Ok, g_SL.GetExcelStructureInfo(szPath, "CTM_CL_Series", iStart, iEnd, iEndCol, szError))
        Assert.Equal({1, 3, 3}, {iStart, iEnd, iEndCol})
        Assert.Equal(ErrorCode.Ok, g_SL.GetExcelStructureInfo(szPath, "LS_Series", iStart, iEnd, iEndCol, szError))
        Assert.Equal({1, 1, 3}, {iStart, iEnd, iEndCol})

        Dim aszValues As String() = Nothing
        Assert.Equal(ErrorCode.Ok, g_SL.ReadExcelColumn(szPath, "CTM_CL_Series", "SIP_account_1/user_name;hotel_user_setting/RoomNumber", aszValues, szError))
        Assert.Equal({"200;Room 200", "201;Room 201"}, aszValues)
        aszValues = Nothing
        Assert.Equal(ErrorCode.Ok, g_SL.ReadExcelCfgParams(szPath, "CTM_CL_Series", {"hotel_user_setting/RoomNumber", "MacAddress"}, "SIP_account_1/user_name", "201", aszValues, szError))
        Assert.Equal({"Room 201", "00AABBCC0001"}, aszValues)
        Assert.Equal(ErrorCode.ReadExcelFail, g_SL.ReadExcelCfgParams(szPath, "CTM_CL_Series", {"MacAddress"}, "SIP_account_1/user_name", "999", aszValues, szError))
        Assert.Equal("Error: key '999' not exist.", szError)
        aszValues = Nothing
        ' The monitor's lookup of a key over every sheet; DefaultValues is no table and is skipped.
        Assert.Equal(ErrorCode.Ok, g_SL.ReadExcelParamsInAllSheet(szPath, "extension;roomnumber", aszValues, szError))
        Assert.Equal({"200;Room 200", "201;Room 201"}, aszValues)

        Dim aszCfg As String() = Nothing, aszField As String() = Nothing, bMac As Boolean
        Assert.Equal(ErrorCode.Ok, g_SL.GetCfgAndFieldNameFromExcelHeader(szPath, "CTM_CL_Series", aszCfg, aszField, bMac, szError))
        Assert.Equal({"SIP_account_1", "hotel_user_setting"}, aszCfg)
        Assert.Equal({"user_name", "RoomNumber"}, aszField)
        Assert.True(bMac)
        Dim aszNames As String() = Nothing, aszDefaults As String() = Nothing
        Assert.Equal(ErrorCode.Ok, g_SL.ReadExcelDefaultPage(szPath, "DefaultValues", aszNames, aszDefaults, szError))
        Assert.Equal({"SIP_account_1/user_name", "phone_settings/ring_tone"}, aszNames)
        Assert.Equal({"""""", "1"}, aszDefaults)
    End Sub

    <Fact>
    Public Sub BlankRowsMissingSheetsAndFilesGiveErrorCodes()
        Dim oForm As frmMain = AppFixture.Form
        Dim szPath As String = Xlsx.Temp("gaps.xlsx"), szError As String = ""
        Xlsx.Write(szPath, "CTM_CL_Series", "SIP_account_1/user_name,MacAddress|201,A1||203,A3", "DefaultValues", "||||phone_settings/ring_tone,1")
        Dim iStart, iEnd, iEndCol As Integer
        ' A blank row inside the table, or above it, makes the sheet unreadable.
        Assert.Equal(ErrorCode.IllegalRowContentInExcelSheet, g_SL.GetExcelStructureInfo(szPath, "CTM_CL_Series", iStart, iEnd, iEndCol, szError))
        Assert.Equal("Illegal row content between row (3) and row (4) in Excel sheet (CTM_CL_Series)", szError)
        Assert.Equal({-1, -1, -1}, {iStart, iEnd, iEndCol})
        Dim aszValues As String() = Nothing
        Assert.Equal(ErrorCode.IllegalRowContentInExcelSheet, g_SL.ReadExcelColumn(szPath, "DefaultValues", "phone_settings/ring_tone", aszValues, szError))
        Assert.Equal(ErrorCode.IllegalRowContentInExcelSheet, g_SL.ReadExcelCfgParams(szPath, "CTM_CL_Series", {"MacAddress"}, "SIP_account_1/user_name", "201", aszValues, szError))
        ' A sheet the workbook lacks: the first sheet is read instead, and its columns do not match.
        Xlsx.Write(szPath, "CTM_CL_Series", "SIP_account_1/user_name,MacAddress|201,A1")
        Assert.Equal(ErrorCode.ReadExcelFail, g_SL.ReadExcelColumn(szPath, "LS_Series", "sip_account.1.user_id", aszValues, szError))
        Assert.Null(aszValues)
        ' A missing file.
        Dim szNone As String = Xlsx.Temp("none.xlsx")
        File.Delete(szNone)
        Assert.Equal(ErrorCode.ReadExcelFail, g_SL.GetExcelStructureInfo(szNone, "CTM_CL_Series", iStart, iEnd, iEndCol, szError))
        Assert.Equal(ErrorCode.ReadExcelFail, g_SL.ReadExcelDefaultPage(szNone, "DefaultValues", Nothing, Nothing, szError))
        Assert.Equal(ErrorCode.WriteFileFail, g_SL.AddSheet(szNone, "LS_Series", {"MacAddress"}, szError))
    End Sub
End Class
