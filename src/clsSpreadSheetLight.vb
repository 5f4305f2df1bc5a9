' Wraps SpreadsheetLight to read and write sheets laid out as one header row followed by data
' rows, plus a "default page" layout of name/value pairs in columns 1 and 2 starting at row 5.
' Most readers first call GetExcelStructureInfo to check the layout and get the header row, last
' row and column count. They then open the sheet again by path and read values by header name or
' column. Each method opens its own SLDocument from the path, so no workbook state carries over
' between calls. Writers open or create a workbook, change it and SaveAs back to the given path.
' Most failures come back as an ErrorCode plus a ByRef message rather than as exceptions.
Imports SpreadsheetLight

Public Class clsSpreadSheetLight
    Dim myForm As frmMain

    Public Sub New(MainFrom As frmMain)
        myForm = MainFrom
    End Sub

    ''' <summary>
    ''' Checks the sheet's shape and returns its row range and header width. Readers that need the
    ''' layout call this first. All three ByRef indexes are -1 on every failure path, so a caller
    ''' may only use them when the result is Ok.
    ''' </summary>
    Public Function GetExcelStructureInfo(ByVal szMasterFilePath As String, ByVal szSpreadsheetName As String, ByRef iStartRowIndex As Integer, ByRef iEndRowIndex As Integer, ByRef iEndColumnIndex As Integer, ByRef szErrorMsg As String) As ErrorCode
        Dim iColIdx As Integer
        Dim iRowIdx As Integer
        Dim iFirstColIdx As Integer
        Dim bEmptyRow As Boolean
        Try
            Dim objMasterWorkBook = New SLDocument(szMasterFilePath, szSpreadsheetName)
            Dim objStats As SLWorksheetStatistics = objMasterWorkBook.GetWorksheetStatistics()
            iColIdx = 1
            ' Outputs are reset before any check, so an early return never leaves the caller's
            ' previous values in place.
            iStartRowIndex = -1
            iEndRowIndex = -1
            iEndColumnIndex = -1
            szErrorMsg = ""
            ' A sheet with no used rows is reported as ReadExcelFail, not as a separate error
            ' code.
            If objStats.NumberOfRows = 0 Then
                szErrorMsg = "Error: empty Excel file."
                Return ErrorCode.ReadExcelFail
            End If

            ' The returned row range comes from the worksheet statistics, not from the column-1
            ' scan below. The header row callers use is therefore StartRowIndex.
            iStartRowIndex = objStats.StartRowIndex
            iEndRowIndex = objStats.EndRowIndex
            ' Finds the first row with a non-empty cell in column 1. If there is none, iRowIdx
            ' ends at EndRowIndex + 1, a row past the data. The width scan then stops at column 1,
            ' and the row check below fails on row 1.
            For iRowIdx = 1 To objStats.EndRowIndex
                If objMasterWorkBook.GetCellValueAsString(iRowIdx, 1) <> "" Then Exit For
            Next

            ' The header width is the number of consecutive non-empty cells from column 1 in that
            ' row. Example: A1..C1 filled and D1 empty leaves iColIdx = 4. If no cell is empty,
            ' iColIdx ends at EndColumnIndex + 1.
            For iColIdx = 1 To objStats.EndColumnIndex
                If objMasterWorkBook.GetCellValueAsString(iRowIdx, iColIdx) = "" Then Exit For
            Next

            bEmptyRow = True
            ' Every row from 1 to EndRowIndex must have a non-blank trimmed cell within the header
            ' width. This starts at row 1, not StartRowIndex, so a blank leading row also fails
            ' the check.
            For iRowIdx = 1 To objStats.EndRowIndex
                bEmptyRow = True
                ' The range includes column iColIdx, the first blank header column. For a 3-column
                ' header, columns 1 to 4 are checked.
                For iFirstColIdx = 1 To iColIdx
                    If objMasterWorkBook.GetCellValueAsString(iRowIdx, iFirstColIdx).Trim <> "" Then
                        bEmptyRow = False
                        Exit For
                    End If
                Next
                If bEmptyRow Then
                    szErrorMsg = "Illegal row content between row (" & iRowIdx & ") and row (" & iEndRowIndex & ") in Excel sheet (" & szSpreadsheetName & ")"
                    Try
                        iStartRowIndex = -1
                        iEndRowIndex = -1
                        iEndColumnIndex = -1
                        objMasterWorkBook.CloseWithoutSaving()
                    Catch ex As Exception
                    End Try
                    Return ErrorCode.IllegalRowContentInExcelSheet
                End If
            Next
            ' With iColIdx = 4 from the example, the width reported is 3.
            iEndColumnIndex = iColIdx - 1

            objMasterWorkBook.CloseWithoutSaving()

            Return ErrorCode.Ok

        Catch ex As Exception
            iStartRowIndex = -1
            iEndRowIndex = -1
            iEndColumnIndex = -1
            ' The code treats this HResult as the file being locked by another process and returns
            ' a distinct code; any other exception becomes ReadExcelFail.
            If ex.HResult = &H80070020 Then
                szErrorMsg = "File is opened by other process"
                Return ErrorCode.FileOpenByOtherProcess
            Else
                szErrorMsg = ex.Message
                Return ErrorCode.ReadExcelFail
            End If
        End Try
    End Function
    ''' <summary>
    ''' Counts data rows whose value in the named column equals szParams, ignoring case. The column
    ''' is found by matching szFieldName against the header row, also ignoring case. On a layout
    ''' failure the GetExcelStructureInfo code and message are returned unchanged, and iNumOfParams
    ''' is not written.
    ''' </summary>
    Public Function ParamsExistCount(ByVal szMasterFilePath As String, ByVal szSpreadsheetName As String, ByVal szFieldName As String, ByVal szParams As String, ByRef iNumOfParams As Integer, ByRef szErrorMsg As String) As ErrorCode
        Dim iColIdx As Integer
        Dim iRowIdx As Integer
        Dim iStartRowIndex As Integer
        Dim iEndRowIndex As Integer
        Dim iEndColumnIndex As Integer
        Dim bFieldNameExist As Boolean
        Dim iParamCount As Integer = 0
        Dim eErrorCode As ErrorCode
        Try
            bFieldNameExist = False
            eErrorCode = GetExcelStructureInfo(szMasterFilePath, szSpreadsheetName, iStartRowIndex, iEndRowIndex, iEndColumnIndex, szErrorMsg)
            If eErrorCode = ErrorCode.Ok Then
                Dim oExcelReader = New SLDocument(szMasterFilePath, szSpreadsheetName)
                ' After Exit For, iColIdx keeps the matched column, which the counting loop below
                ' reads. The first matching header wins when names repeat.
                For iColIdx = 1 To iEndColumnIndex
                    If oExcelReader.GetCellValueAsString(iStartRowIndex, iColIdx).ToLower = szFieldName.ToLower Then
                        bFieldNameExist = True
                        Exit For
                    End If
                Next
                If Not bFieldNameExist Then
                    szErrorMsg = "Error: column '" & szFieldName & "' not exist."
                    Return ErrorCode.ColumnInMasterFileNotExist
                End If
                ' Only rows after the header row are counted, so a header cell equal to szParams
                ' is never counted.
                For iRowIdx = iStartRowIndex + 1 To iEndRowIndex
                    If oExcelReader.GetCellValueAsString(iRowIdx, iColIdx).ToLower = szParams.ToLower Then
                        iParamCount += 1
                    End If
                Next
                iNumOfParams = iParamCount
                oExcelReader.CloseWithoutSaving()
                Return ErrorCode.Ok
            End If
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.ReadExcelFail
        End Try

        Return eErrorCode
    End Function
    Public Function CheckExcelHeaderNameExisted(ByVal szMasterFilePath As String,
                                  ByVal szSpreadsheetName As String,
                                  ByVal szTargetHeaderName As String,
                                  ByRef aszHeader() As String,
                                  ByRef bIsExist As Boolean, ByRef szErrorMsg As String) As ErrorCode

        Dim iColIdx As Integer
        Dim iRowIdx As Integer
        Dim iStartRowIndex As Integer
        Dim iEndRowIndex As Integer
        Dim iEndColumnIndex As Integer
        Dim szResult As String
        ' The buffer starts with one Nothing element. When the header width is 0, aszHeader
        ' receives that one-element array rather than an empty one.
        Dim aszRes(0) As String
        Dim iResultPtr = 0
        bIsExist = False
        Dim eErrorCode As ErrorCode
        Try
            eErrorCode =
                GetExcelStructureInfo(szMasterFilePath,
                szSpreadsheetName, iStartRowIndex, iEndRowIndex, iEndColumnIndex, szErrorMsg)
            If eErrorCode = ErrorCode.Ok Then
                Dim oExcelReader =
                    New SLDocument(szMasterFilePath, szSpreadsheetName)
                ' Every header cell, matched or not, is copied into aszHeader in column order, so
                ' aszHeader(i) is column i + 1.
                For iColIdx = 1 To iEndColumnIndex
                    szResult = oExcelReader.GetCellValueAsString(iStartRowIndex, iColIdx)
                    ReDim Preserve aszRes(iResultPtr)
                    aszRes(iResultPtr) = szResult
                    iResultPtr += 1
                    ' The test is a case-sensitive substring match. Example: target "user" matches
                    ' a header "sip_user_id". bIsExist stays True once set.
                    If szResult.IndexOf(szTargetHeaderName) > -1 Then
                        bIsExist = True
                    End If
                Next
                aszHeader = aszRes
                oExcelReader.CloseWithoutSaving()
                Return ErrorCode.Ok
            End If
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.ReadExcelFail
        End Try

        Return eErrorCode


    End Function
    ''' <summary>
    ''' Splits each "cfg/field" header into parallel cfg and field arrays and reports whether a
    ''' "macaddress" header exists, ignoring case. Other headers are skipped. When no header
    ''' contains a slash, aszCfgName and aszFieldName are left as the caller passed them.
    ''' </summary>
    Public Function GetCfgAndFieldNameFromExcelHeader(ByVal szMasterFilePath As String, ByVal szSpreadsheetName As String, ByRef aszCfgName() As String, ByRef aszFieldName() As String, ByRef bHaveMacColumn As Boolean, ByRef szErrorMsg As String) As ErrorCode
        Dim iColIdx As Integer
        Dim iRowIdx As Integer
        Dim iStartRowIndex As Integer
        Dim iEndRowIndex As Integer
        Dim iEndColumnIndex As Integer
        Dim szResult As String
        Dim aszResult() As String
        Dim iCount = 0
        bHaveMacColumn = False
        Dim eErrorCode As ErrorCode
        Try
            eErrorCode =
                GetExcelStructureInfo(szMasterFilePath,
                szSpreadsheetName, iStartRowIndex, iEndRowIndex, iEndColumnIndex, szErrorMsg)
            If eErrorCode = ErrorCode.Ok Then
                Dim oExcelReader =
                    New SLDocument(szMasterFilePath, szSpreadsheetName)
                For iColIdx = 1 To iEndColumnIndex
                    szResult = oExcelReader.GetCellValueAsString(iStartRowIndex, iColIdx)
                    ' The slash must be past position 0, so a header starting with "/" is not
                    ' split.
                    If szResult.IndexOf("/") > 0 Then
                        ' Only the parts before the first slash and between the first and second
                        ' slash are kept. Example: "SIP_account_1/user_name" gives cfg
                        ' "SIP_account_1" and field "user_name".
                        aszResult = szResult.Split("/")
                        ' Both arrays grow together, one slot per split header, so index iCount
                        ' refers to the same column in each.
                        ReDim Preserve aszCfgName(iCount)
                        ReDim Preserve aszFieldName(iCount)
                        aszCfgName(iCount) = aszResult(0)
                        aszFieldName(iCount) = aszResult(1)
                        iCount += 1
                    ElseIf szResult.ToLower = "macaddress" Then
                        bHaveMacColumn = True
                    End If
                Next
                oExcelReader.CloseWithoutSaving()
                Return ErrorCode.Ok
            End If
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.ReadExcelFail
        End Try

        Return eErrorCode


    End Function
    ''' <summary>
    ''' Reads the default-page layout that WriteExcelAll writes: field names in column 1 and values
    ''' in column 2, from row 5 to the last used row. GetExcelStructureInfo is not called, so no
    ''' header or blank-row check is applied here.
    ''' </summary>
    Public Function ReadExcelDefaultPage(ByVal szFilePath As String, ByVal szSpreadSheetName As String, ByRef aszFieldName() As String, ByRef aszParams() As String, ByRef szErrorMsg As String) As ErrorCode
        Dim iColIdx As Integer
        Dim iRowidx As Integer
        Dim iStartIdx As Integer
        Dim iEndIdx As Integer
        Dim iArrayIdx As Integer
        Try
            Dim oDefaultReader As New SLDocument(szFilePath, szSpreadSheetName)

            Dim objMasterWorkBookSheetStats As SLWorksheetStatistics = oDefaultReader.GetWorksheetStatistics

            iStartIdx = 5
            iEndIdx = objMasterWorkBookSheetStats.EndRowIndex
            ' When the sheet has no rows at or after row 5, Ok is returned and both arrays are
            ' left as the caller passed them.
            If iEndIdx < iStartIdx Then
                Return ErrorCode.Ok
            End If

            For iRowidx = iStartIdx To iEndIdx
                ' Array slot = row - 5. With EndRowIndex 7, rows 5, 6 and 7 fill slots 0 to 2 of
                ' both arrays.
                iArrayIdx = iRowidx - iStartIdx
                ReDim Preserve aszFieldName(iArrayIdx)
                ReDim Preserve aszParams(iArrayIdx)
                aszFieldName(iArrayIdx) =
                    oDefaultReader.GetCellValueAsString(iRowidx, 1)
                aszParams(iArrayIdx) =
                    oDefaultReader.GetCellValueAsString(iRowidx, 2)
            Next
            oDefaultReader.CloseWithoutSaving()
            Return ErrorCode.Ok
        Catch ex As Exception
            If ex.HResult = &H80070020 Then
                szErrorMsg = "File is opened by other process"
                Return ErrorCode.FileOpenByOtherProcess
            Else
                szErrorMsg = ex.Message
                Return ErrorCode.ReadExcelFail
            End If
        End Try
    End Function
    ''' <summary>
    ''' To read excel file value set at specific target 
    ''' </summary>
    ''' <param name="szMasterFilePath"></param>
    ''' <param name="szSpreadsheetName"></param>
    ''' <param name="szFieldNameKey"></param>
    ''' <param name="szKey"></param>
    ''' <param name="aszFieldParams"></param>
    ''' <param name="szErrorMsg"></param>
    ''' <returns></returns>
    Public Function ReadExcelCfgParams(ByVal szMasterFilePath As String, ByVal szSpreadsheetName As String, aszExcelHeader() As String, ByVal szFieldNameKey As String, ByVal szKey As String, ByRef aszFieldParams() As String, ByRef szErrorMsg As String) As ErrorCode
        ' Finds the first row, header row included, with any cell equal to szKey ignoring case, or
        ' returns ReadExcelFail when no row has it. It then returns that row's values for the
        ' columns named in aszExcelHeader. Result positions match aszExcelHeader: a header missing
        ' from the sheet leaves its index unset, and missing trailing headers make the array
        ' shorter.
        Dim iColIdx As Integer
        Dim iRowIdx As Integer
        Dim iStartRowIndex As Integer
        Dim iEndRowIndex As Integer
        Dim iEndColumnIndex As Integer
        Dim iStartIdx As Integer
        Dim iEndIdx As Integer
        Dim iArrayIdx As Integer
        Dim iExtRowIdx As Integer
        ' Maps each header text to its cell value in the matched row. Keys compare
        ' case-sensitively, so aszExcelHeader names must match the header cells exactly.
        Dim dictWebfieldToValue As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim iIdx, iHeaderIdx As Integer
        Dim eErrorCode As ErrorCode

        Try
            eErrorCode = GetExcelStructureInfo(szMasterFilePath, szSpreadsheetName, iStartRowIndex, iEndRowIndex, iEndColumnIndex, szErrorMsg)
            If eErrorCode = ErrorCode.Ok Then
                Dim oMasterWorkBook = New SLDocument(szMasterFilePath, szSpreadsheetName)
                iExtRowIdx = 0

                For iIdx = iStartRowIndex To iEndRowIndex
                    For iColIdx = 1 To iEndColumnIndex
                        If oMasterWorkBook.GetCellValueAsString(iIdx, iColIdx).ToLower = szKey.ToLower Then
                            iExtRowIdx = iIdx
                            Exit For
                        End If
                    Next
                    ' Rows are 1-based, so 0 means no match yet. The outer loop stops at the first
                    ' row that matched.
                    If iExtRowIdx > 0 Then Exit For
                Next
                If iExtRowIdx = 0 Then
                    szErrorMsg = "Error: key '" & szKey & "' not exist."
                    oMasterWorkBook.CloseWithoutSaving()
                    Return ErrorCode.ReadExcelFail
                End If

                'webfield  value of extension row
                For iColIdx = 1 To iEndColumnIndex
                    ' A repeated header text makes Add throw. The catch below turns that into
                    ' ReadExcelFail.
                    dictWebfieldToValue.Add(oMasterWorkBook.GetCellValueAsString(iStartRowIndex, iColIdx), oMasterWorkBook.GetCellValueAsString(iExtRowIdx, iColIdx))
                Next
                'read webfield header
                For iHeaderIdx = 0 To aszExcelHeader.Length - 1
                    ' ReDim Preserve sizes the array to the highest matched header index so far,
                    ' which is why slots for unmatched headers stay Nothing.
                    If dictWebfieldToValue.ContainsKey(aszExcelHeader(iHeaderIdx)) Then
                        ReDim Preserve aszFieldParams(iHeaderIdx)
                        aszFieldParams(iHeaderIdx) = dictWebfieldToValue.Item(aszExcelHeader(iHeaderIdx))
                    End If
                Next

                oMasterWorkBook.CloseWithoutSaving()
                Return ErrorCode.Ok
            End If
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.ReadExcelFail
        End Try

        Return eErrorCode
    End Function
    ''' <summary>
    ''' Returns one string per data row, with the values of the requested columns joined by ";" in
    ''' the order the names were given. Example: names "a;b" and a row with a = "1" and b = "2" give
    ''' "1;2". Column names must match header text exactly, including case.
    ''' </summary>
    Public Function ReadExcelColumn(ByVal szMasterFilePath As String, ByVal szSpreadsheetName As String, ByVal szMultiFieldName As String, ByRef aszParams() As String, ByRef szErrorMsg As String) As ErrorCode
        Dim iColIdx As Integer
        Dim iRowIdx As Integer
        Dim iStartRowIndex As Integer
        Dim iEndRowIndex As Integer
        Dim iEndColumnIndex As Integer
        Dim dictWebfieldToColNum As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
        Dim aszFields() As String
        Dim szVal As String
        Dim iMultiFieldIdx As Integer
        Dim iIdx As Integer = 0

        ' The text is split only when ";" appears past position 0; a name starting with ";" is
        ' used whole as a single column name.
        If (szMultiFieldName.IndexOf(";") > 0) Then
            aszFields = szMultiFieldName.Split(";")
        Else
            ReDim aszFields(0)
            aszFields(0) = szMultiFieldName
        End If

        Dim eErrorCode As ErrorCode
        Try
            eErrorCode = GetExcelStructureInfo(szMasterFilePath, szSpreadsheetName, iStartRowIndex, iEndRowIndex, iEndColumnIndex, szErrorMsg)

            If eErrorCode = ErrorCode.Ok Then
                Dim oMasterWorkBook = New SLDocument(szMasterFilePath, szSpreadsheetName)
                'read headers
                For iColIdx = 1 To iEndColumnIndex
                    ' A repeated header text makes Add throw, which the catch turns into
                    ' ReadExcelFail.
                    dictWebfieldToColNum.Add(oMasterWorkBook.GetCellValueAsString(iStartRowIndex, iColIdx), iColIdx)
                Next

                For iRowIdx = iStartRowIndex + 1 To iEndRowIndex
                    szVal = ""
                    For iMultiFieldIdx = 0 To aszFields.Length - 1
                        ' A requested name that is not a header makes this lookup throw, which the
                        ' catch also turns into ReadExcelFail.
                        iColIdx = dictWebfieldToColNum(aszFields(iMultiFieldIdx))
                        ' The separator is added after every value except the last, so a
                        ' single-column request produces plain values.
                        If iMultiFieldIdx = aszFields.Length - 1 Then
                            szVal += oMasterWorkBook.GetCellValueAsString(iRowIdx, iColIdx)
                        Else
                            szVal += oMasterWorkBook.GetCellValueAsString(iRowIdx, iColIdx) & ";"
                        End If
                    Next
                    ' aszParams grows by one slot per data row. With no data rows it is left as
                    ' the caller passed it.
                    ReDim Preserve aszParams(iIdx)
                    aszParams(iIdx) = szVal
                    iIdx += 1
                Next

                oMasterWorkBook.CloseWithoutSaving()
                Return ErrorCode.Ok
            End If
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.ReadExcelFail
        End Try

        Return eErrorCode
    End Function
    ''' <summary>
    ''' To create excel file with specific sheet name and adding column with array values accordingly 
    ''' </summary>
    ''' <param name="szFilePath"></param>
    ''' <param name="szSpreadSheetName"></param>
    ''' <param name="aszHeader"></param>
    ''' <param name="szErrorMsg">Return error message in Case of error</param>
    ''' <returns>create excel file with specific sheetname and header</returns>
    Public Function CreateExcelSheet(ByVal szFilePath As String, ByVal szSpreadSheetName As String, ByVal aszHeader() As String, ByRef szErrorMsg As String) As ErrorCode
        ' Builds a new workbook in memory, renames its default sheet, writes aszHeader across row
        ' 1 from column 1, and saves to szFilePath.
        Dim iColIdx As Integer
        Try
            Dim oExcelWriter As New SLDocument
            oExcelWriter.RenameWorksheet(SLDocument.DefaultFirstSheetName, szSpreadSheetName)
            For iColIdx = 1 To aszHeader.Length
                ' Cell column iColIdx takes array element iColIdx - 1, since the array is 0-based
                ' and columns are 1-based.
                oExcelWriter.SetCellValue(1, iColIdx, aszHeader(iColIdx - 1))
            Next
            oExcelWriter.SaveAs(szFilePath)
            Return ErrorCode.Ok
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.WriteFileFail
        End Try
    End Function
    ''' <summary>
    ''' To create blank excel file
    ''' </summary>
    ''' <param name="szFilePath"></param>
    ''' <param name="szSpreadSheetName"></param>
    ''' <param name="szErrorMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateBlankSheet(ByVal szFilePath As String, ByVal szSpreadSheetName As String, ByRef szErrorMsg As String) As ErrorCode
        Try
            Dim oExcelWriter As New SLDocument
            ' Renaming the library's default first sheet gives the new file exactly one sheet,
            ' named as requested.
            oExcelWriter.RenameWorksheet(SLDocument.DefaultFirstSheetName, szSpreadSheetName)
            oExcelWriter.SaveAs(szFilePath)
            Return ErrorCode.Ok
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.WriteFileFail
        End Try
    End Function
    ''' <summary>
    ''' To add blank sheet to existed excel file
    ''' </summary>
    ''' <param name="szFilePath"></param>
    ''' <param name="szSpreadSheetName"></param>
    ''' <param name="szErrorMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddBlankSheet(ByVal szFilePath As String, ByVal szSpreadSheetName As String, ByRef szErrorMsg As String) As ErrorCode
        Try
            ' Opens the existing file, adds the sheet and saves back to the same path. A sheet
            ' name the library rejects raises an exception, which is reported as WriteFileFail.
            Dim oExcelWriter As New SLDocument(szFilePath)
            oExcelWriter.AddWorksheet(szSpreadSheetName)
            oExcelWriter.SaveAs(szFilePath)
            Return ErrorCode.Ok
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.WriteFileFail
        End Try
    End Function
    ''' <summary>
    ''' To add sheet into existed excel file
    ''' </summary>
    ''' <param name="szFilePath"></param>
    ''' <param name="szSpreadSheetName"></param>
    ''' <param name="aszHeader"></param>
    ''' <param name="szErrorMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddSheet(ByVal szFilePath As String, ByVal szSpreadSheetName As String, ByVal aszHeader() As String, ByRef szErrorMsg As String) As ErrorCode
        Dim iColIdx As Integer
        Try
            Dim oExcelWriter As New SLDocument(szFilePath)
            oExcelWriter.AddWorksheet(szSpreadSheetName)
            ' The header cells are written after AddWorksheet, as in CreateExcelSheet, with array
            ' element iColIdx - 1 going to column iColIdx of row 1.
            For iColIdx = 1 To aszHeader.Length
                oExcelWriter.SetCellValue(1, iColIdx, aszHeader(iColIdx - 1))
            Next
            oExcelWriter.SaveAs(szFilePath)
            Return ErrorCode.Ok
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.WriteFileFail
        End Try
    End Function
    ''' <summary>
    ''' To make exist sheet name as default sheet
    ''' </summary>
    ''' <param name="szFilePath"></param>
    ''' <param name="szSpreadSheetName"></param>
    ''' <param name="szErrorMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectSheet(ByVal szFilePath As String, ByVal szSpreadSheetName As String, ByRef szErrorMsg As String) As ErrorCode
        Try
            Dim oExcelWriter As New SLDocument(szFilePath)
            ' The selection is made on a freshly opened copy and then saved back to the same path.
            oExcelWriter.SelectWorksheet(szSpreadSheetName)
            oExcelWriter.SaveAs(szFilePath)
            Return ErrorCode.Ok
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.WriteFileFail
        End Try
    End Function
    ''' <summary>
    ''' To write all fieldname and params into default page
    ''' </summary>
    ''' <param name="szFilePath"></param>
    ''' <param name="szSpreadSheetName"></param>
    ''' <param name="aszFieldName"></param>
    ''' <param name="aszParams"></param>
    ''' <param name="szErrorMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WriteExcelAll(ByVal szFilePath As String, ByVal szSpreadSheetName As String, ByVal aszFieldName() As String, ByVal aszParams() As String, ByRef szErrorMsg As String) As ErrorCode
        Dim iRowIdx As Integer
        Dim iFieldNameIdx As Integer
        Try
            Dim oExcelWriter As New SLDocument(szFilePath)
            ' Writes the default-page layout that ReadExcelDefaultPage reads back, into a new
            ' sheet added to the existing file.
            oExcelWriter.AddWorksheet(szSpreadSheetName)
            ' Data starts at row 5, the same start row ReadExcelDefaultPage uses. Example: three
            ' names go to rows 5, 6 and 7.
            iRowIdx = 5

            For iFieldNameIdx = 0 To aszFieldName.Length - 1
                oExcelWriter.SetCellValue(iFieldNameIdx + iRowIdx, 1, aszFieldName(iFieldNameIdx))
                ' aszParams is indexed by the name index, so it must be at least as long as
                ' aszFieldName. Otherwise the index exception is reported as WriteFileFail.
                oExcelWriter.SetCellValue(iFieldNameIdx + iRowIdx, 2, aszParams(iFieldNameIdx))
            Next

            oExcelWriter.SaveAs(szFilePath)
            Return ErrorCode.Ok
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.WriteFileFail
        End Try
    End Function
    ''' <summary>
    ''' To read excel cfg parameters into dictionary
    ''' </summary>
    ''' <param name="szFilePath"></param>
    ''' <param name="szSpreadSheetName"></param>
    ''' <param name="dictExcelUserSettingsIndexToRow"></param>
    ''' <param name="szErrorMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadExcelCfgParamWholePage(ByVal szFilePath As String, ByVal szSpreadSheetName As String, ByRef dictExcelUserSettingsIndexToRow As Dictionary(Of Integer, Dictionary(Of String, String)), ByRef szErrorMsg As String) As ErrorCode

        Dim iRowIdx As Integer, iColIdx As Integer
        Dim iStartIdx As Integer, iEndIdx As Integer, iEndColIdx As Integer
        Dim iArrayIdx As Integer = 0
        Dim arrExcelHeader As ArrayList = New ArrayList
        Dim dictIndexToRow As Dictionary(Of Integer, Dictionary(Of String, String)) = New Dictionary(Of Integer, Dictionary(Of String, String))
        Dim eErrorCode As ErrorCode
        Try

            ' Returns one dictionary per data row, mapping header text to cell text. The rows are
            ' keyed 0, 1, 2 and so on in sheet order. The ByRef dictionary is only replaced when
            ' the result is Ok.
            eErrorCode = GetExcelStructureInfo(szFilePath, szSpreadSheetName, iStartIdx, iEndIdx, iEndColIdx, szErrorMsg)
            If eErrorCode = ErrorCode.Ok Then
                Dim oExcelReader As New SLDocument(szFilePath, szSpreadSheetName)
                For iRowIdx = iStartIdx To iEndIdx
                    ' The first row of the range only fills the header list, which the later rows
                    ' use to name their columns by position.
                    If iRowIdx = iStartIdx Then
                        For iColIdx = 1 To iEndColIdx
                            arrExcelHeader.Add(oExcelReader.GetCellValueAsString(iRowIdx, iColIdx))
                        Next
                    Else
                        Dim dictStrSetting As New Dictionary(Of String, String)
                        For iColIdx = 1 To iEndColIdx
                            ' A repeated header text makes this Add throw, which the catch reports
                            ' as ReadExcelFail.
                            dictStrSetting.Add(arrExcelHeader(iColIdx - 1), oExcelReader.GetCellValueAsString(iRowIdx, iColIdx))
                        Next
                        ' Data rows are numbered from 0 regardless of sheet row. Example:
                        ' StartRowIndex 1 and EndRowIndex 3 give keys 0 and 1 for sheet rows 2 and
                        ' 3.
                        dictIndexToRow.Add(iArrayIdx, dictStrSetting)
                        iArrayIdx += 1
                    End If
                Next
                dictExcelUserSettingsIndexToRow = dictIndexToRow
                oExcelReader.CloseWithoutSaving()
                Return ErrorCode.Ok
            End If
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.ReadExcelFail
        End Try
        Return eErrorCode
    End Function
    ''' <summary>
    ''' To read params from all sheet 
    ''' </summary>
    ''' <param name="szFilePath"></param>
    ''' <param name="szKey"></param>
    ''' <param name="aszValue"></param>
    ''' <param name="szErrorMsg"></param>
    ''' <returns></returns>
    ''' <remarks>all sheet have different column headername </remarks>
    Public Function ReadExcelParamsInAllSheet(ByVal szFilePath As String, ByVal szKey As String, ByRef aszValue() As String, ByRef szErrorMsg As String) As ErrorCode
        Dim eErrorCode As ErrorCode
        Dim iStartRowIndex As Integer, iEndRowIndex As Integer, iEndColumnIndex As Integer
        Dim oExcelReader As SLDocument = Nothing

        Try

            ' The whole workbook is opened only to list and select sheets. Each sheet's data is
            ' read through GetExcelStructureInfo and ReadExcelColumn, which reopen the file by
            ' path.
            oExcelReader = New SLDocument(szFilePath)

            Dim szSheetName As String
            Dim aszCurSipAccount() As String = Nothing
            Dim arrTmp As ArrayList = New ArrayList
            Dim iRowIdx As Integer

            ' Values from every qualifying sheet are appended to one list in sheet order, so
            ' results from different sheets are not marked by sheet.
            For Each szSheetName In oExcelReader.GetSheetNames()
                oExcelReader.SelectWorksheet(szSheetName)
                eErrorCode = GetExcelStructureInfo(szFilePath, szSheetName, iStartRowIndex, iEndRowIndex, iEndColumnIndex, szErrorMsg)

                ' Sheets that fail the layout check or have no header width are skipped, and the
                ' loop goes on to the next sheet.
                If eErrorCode = ErrorCode.Ok AndAlso iEndColumnIndex > 0 Then
                    Dim szTemp As String = szKey
                    ' The generic token "extension" is replaced with the header name used on the
                    ' sheet. Sheets named after the CTM_CL_Series model value use one header name
                    ' and all other sheets use another. Replace affects every occurrence and is
                    ' case-sensitive, so szKey may be a ";" list passed on to ReadExcelColumn.
                    If szTemp.IndexOf("extension") > -1 Then
                        If szSheetName = modGlobal.ModelSeries.CTM_CL_Series.ToString Then
                            szTemp = szTemp.Replace("extension", "SIP_account_1/user_name")
                        Else
                            szTemp = szTemp.Replace("extension", "sip_account.1.user_id")
                        End If
                    End If
                    ' Same mapping for "roomnumber". Example: on a sheet not named after
                    ' CTM_CL_Series, "extension;roomnumber" becomes
                    ' "sip_account.1.user_id;sip_account.1.label".
                    If szTemp.IndexOf("roomnumber") > -1 Then
                        If szSheetName = modGlobal.ModelSeries.CTM_CL_Series.ToString Then
                            szTemp = szTemp.Replace("roomnumber", "hotel_user_setting/RoomNumber")
                        Else
                            szTemp = szTemp.Replace("roomnumber", "sip_account.1.label")
                        End If
                    End If

                    ' Reset per sheet: ReadExcelColumn leaves the array untouched when a sheet has
                    ' no data rows, so without this the previous sheet's values would be added
                    ' again.
                    aszCurSipAccount = Nothing
                    eErrorCode = ReadExcelColumn(szFilePath, szSheetName, szTemp, aszCurSipAccount, szErrorMsg)

                    If eErrorCode = ErrorCode.Ok Then
                        If Not aszCurSipAccount Is Nothing Then
                            For iRowIdx = 0 To aszCurSipAccount.Length - 1
                                arrTmp.Add(aszCurSipAccount(iRowIdx))
                            Next
                        End If
                    Else
                        ' The first failure from ReadExcelColumn stops the scan and returns its
                        ' code. The jump skips the copy into aszValue but still closes the reader.
                        GoTo END_READ_FUNC
                    End If
                End If
            Next

            ' aszValue is only written when something was collected. If nothing was, the return
            ' value is whatever was last set, such as the last sheet's layout check result.
            If arrTmp.Count > 0 Then
                For iRowIdx = 0 To arrTmp.Count - 1
                    ReDim Preserve aszValue(iRowIdx)
                    aszValue(iRowIdx) = arrTmp(iRowIdx)
                Next
                eErrorCode = ErrorCode.Ok
            End If

        Catch ex As Exception
            If ex.HResult = &H80070020 Then
                szErrorMsg = "File is opened by other process"
                eErrorCode = ErrorCode.FileOpenByOtherProcess
            Else
                szErrorMsg = ex.Message
                eErrorCode = ErrorCode.ReadExcelFail
            End If

        End Try
END_READ_FUNC:
        ' Reached from the normal path, the catch and the jump, so the workbook opened for sheet
        ' listing is closed in each case.
        If oExcelReader IsNot Nothing Then oExcelReader.CloseWithoutSaving()
        Return eErrorCode
    End Function
    ''' <summary>
    ''' To write cfg parameters into blank excel file
    ''' </summary>
    ''' <param name="szFilePath"></param>
    ''' <param name="szSpreadSheetName"></param>
    ''' <param name="aszWebCfgToFieldName"></param>
    ''' <param name="aszWebParams"></param>
    ''' <param name="dictExcelUserSettingsIndexToRow"></param>
    ''' <param name="szErrorMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WriteExcelCfgParamWholePage(ByVal szFilePath As String, ByVal szSpreadSheetName As String, ByVal aszWebCfgToFieldName() As String, ByVal aszWebParams() As String, ByVal dictExcelUserSettingsIndexToRow As Dictionary(Of Integer, Dictionary(Of String, String)), ByRef szErrorMsg As String) As ErrorCode
        ' Merges fixed web config name/value pairs with each existing user-settings row, then
        ' rewrites the sheet: a header row from the first merged row, followed by one row of
        ' values per merged row. Work before the Try is not caught, so exceptions there reach the
        ' caller instead of returning an ErrorCode.
        Dim dictExtHeaderValue As New Dictionary(Of String, String)
        Dim dictTmpWebCfgToFieldName As New Dictionary(Of String, String)
        Dim dictNewExcelUserSettingFromLowerIndex As New Dictionary(Of Integer, Dictionary(Of String, String))
        Dim loc_obj As New Object, szHeader As String, szValue As String
        Dim iRowIdx As Integer, iArrayIdx As Integer, iColIdx As Integer
        ' Seeds the shared header-to-value map from the two parallel arrays. When a name repeats,
        ' its first value is kept. aszWebParams must be at least as long as aszWebCfgToFieldName.
        For iArrayIdx = 0 To aszWebCfgToFieldName.Length - 1
            If Not dictExtHeaderValue.ContainsKey(aszWebCfgToFieldName(iArrayIdx)) Then
                dictExtHeaderValue.Add(aszWebCfgToFieldName(iArrayIdx), aszWebParams(iArrayIdx))
            End If
        Next
        ' Rows are read by index 0 to Count - 1, so the input dictionary must be keyed
        ' contiguously from 0, as ReadExcelCfgParamWholePage produces.
        For iArrayIdx = 0 To dictExcelUserSettingsIndexToRow.Count - 1
            Dim dictNewExcelUserSetting As New Dictionary(Of String, String)
            dictTmpWebCfgToFieldName = dictExcelUserSettingsIndexToRow(iArrayIdx)
            ' MacAddress is added first so it heads each merged row and is kept out of the shared
            ' map.
            If dictTmpWebCfgToFieldName.ContainsKey("MacAddress") Then dictNewExcelUserSetting.Add("MacAddress", dictTmpWebCfgToFieldName("MacAddress"))
            loc_obj = dictTmpWebCfgToFieldName.Keys
            ' Values from the row replace the shared map's entry for the same header. The map is
            ' never cleared between rows, so a header missing from a later row carries the last
            ' value written for it.
            For Each szHeader In loc_obj
                If szHeader <> "MacAddress" Then
                    If dictExtHeaderValue.ContainsKey(szHeader) Then
                        dictExtHeaderValue.Remove(szHeader)
                    End If
                    dictExtHeaderValue.Add(szHeader, dictTmpWebCfgToFieldName(szHeader))
                End If
            Next
            ' The merged row is the MacAddress entry, if any, followed by a snapshot of the shared
            ' map at this point.
            loc_obj = dictExtHeaderValue.Keys
            For Each szHeader In loc_obj
                dictNewExcelUserSetting.Add(szHeader, dictExtHeaderValue(szHeader))
            Next
            dictNewExcelUserSettingFromLowerIndex.Add(iArrayIdx, dictNewExcelUserSetting)
        Next
        Try
            Dim oExcelWriter As New SLDocument(szFilePath, szSpreadSheetName)
            Dim arrHeader As ArrayList
            Dim arrParams As ArrayList
            For iRowIdx = 0 To dictNewExcelUserSettingFromLowerIndex.Count - 1
                Dim dictStrSetting As New Dictionary(Of String, String)
                arrHeader = New ArrayList
                arrParams = New ArrayList
                dictStrSetting = dictNewExcelUserSettingFromLowerIndex(iRowIdx)
                loc_obj = dictStrSetting.Keys
                For Each szHeader In loc_obj
                    ' Only row 0 supplies header text. Later rows are written by position, so
                    ' their columns line up only when their keys come in the same order as row
                    ' 0's.
                    If iRowIdx = 0 Then arrHeader.Add(szHeader)
                    arrParams.Add(dictStrSetting(szHeader))
                Next
                If iRowIdx = 0 Then
                    For iColIdx = 0 To arrHeader.Count - 1
                        oExcelWriter.SetCellValue(iRowIdx + 1, iColIdx + 1, arrHeader(iColIdx))
                    Next
                End If
                For iColIdx = 0 To arrParams.Count - 1
                    szValue = arrParams(iColIdx)
                    ' A value that is exactly two double quotes becomes empty, and a value wrapped
                    ' in double quotes loses the outer pair. Example: "abc" in quotes is written
                    ' as abc.
                    If szValue = """""" Then
                        szValue = ""
                    ElseIf szValue.Length >= 2 AndAlso (szValue.Substring(0, 1) = """" And szValue.Substring(szValue.Length - 1, 1) = """") Then
                        szValue = szValue.Substring(1, szValue.Length - 2)
                    End If
                    ' Merged row n is written to sheet row n + 2, below the header in row 1.
                    oExcelWriter.SetCellValue(iRowIdx + 2, iColIdx + 1, szValue)
                Next
            Next
            ' The changes are saved back over the same file that was opened for this sheet.
            oExcelWriter.SaveAs(szFilePath)
            Return ErrorCode.Ok
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.WriteFileFail
        End Try
    End Function

End Class
