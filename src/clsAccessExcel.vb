' Reads and writes Excel workbooks through the ACE OLE DB provider, treating a sheet as a table
' whose first row holds the column headers. The one exception is the default-page reader, which
' opens with HDR=NO and searches for its own header row. Configuration columns carry headers of
' the form "Cfg/Field": the header reader splits them into parallel config and field arrays, and
' the parameter readers rejoin them into bracketed column names filtered by a key column. The
' whole-page reader returns rows as a dictionary keyed 0, 1, 2…, which the whole-page writer takes
' back, merges with new name/value pairs and inserts into a freshly created table. Each method
' opens and closes its own connection and reports its outcome as an ErrorCode.
Imports System.IO
Imports System.Globalization
Imports System.Data.SqlClient
Imports System.Data.OleDb
Public Class clsAccessExcel
    Private myForm As frmMain

    ''' <summary>
    ''' This is to provide the MainForm object to this class.
    ''' </summary>
    ''' <param name="MainFrom"></param>
    ''' <remarks></remarks>
    Sub New(ByVal MainFrom As frmMain)
        myForm = MainFrom
    End Sub

    ''' <summary>
    ''' This is to get number of Paramerters exist.
    ''' </summary>
    ''' <param name="szMasterFilePath">MasterFilePath</param>
    ''' <param name="szFieldName">Field Name</param>
    ''' <param name="szMacKey">Key with input MacAddress</param>
    ''' <param name="iNumOfParams">Return value for Number of Parameters exist</param>
    ''' <returns>ErrorCode</returns>
    ''' <remarks></remarks>
    Public Function GetNumOfParamsExist(ByVal szMasterFilePath As String, ByVal szFieldName As String, _
                                        ByVal szMacKey As String, ByRef iNumOfParams As Integer) As ErrorCode
        Dim OleDbConn As OleDbConnection
        Dim OleDbCmd As New OleDbCommand
        Dim szSqlCmd As String
        Dim bResult As Boolean = False

        ' HDR=YES makes the first sheet row the column names, so [szFieldName] refers to header
        ' text. IMEX=1 asks the provider to read mixed-type columns as text.
        OleDbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szMasterFilePath & _
                                        ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1""")
        ' Open runs before the Try, so a missing or locked file raises an exception to the caller
        ' instead of returning ReadExcelFail.
        OleDbConn.Open()
        OleDbCmd.Connection = OleDbConn

        Try
            ' Counts rows whose key column equals the bound value. OLE DB binds "?" by position,
            ' so the name "@MacKey" is only a label. A key found on two rows yields 2. A key found
            ' nowhere yields 0 and still returns Ok.
            szSqlCmd = "SELECT COUNT ([" & szFieldName & "]) FROM [" & g_szSpreadsheetName & "] where [" & szFieldName & "] = ?"
            OleDbCmd.CommandText = szSqlCmd
            OleDbCmd.Parameters.Clear()
            OleDbCmd.Parameters.AddWithValue("@MacKey", szMacKey)
            ' ExecuteScalar returns the single COUNT value from the first row and column.
            iNumOfParams = Convert.ToInt32(OleDbCmd.ExecuteScalar)
            bResult = True
        Catch ex As Exception
            'If fail, try one more time by comparing the key as a number
            Try
                szSqlCmd = "SELECT COUNT ([" & szFieldName & "]) FROM [" & g_szSpreadsheetName & "] where [" & szFieldName & "] = ?"
                OleDbCmd.CommandText = szSqlCmd
                OleDbCmd.Parameters.Clear()
                OleDbCmd.Parameters.AddWithValue("@MacKey", Convert.ToDouble(szMacKey, CultureInfo.InvariantCulture))
                iNumOfParams = Convert.ToInt32(OleDbCmd.ExecuteScalar)
                bResult = True
            Catch ex2 As Exception
                bResult = False
            End Try
        End Try
        OleDbConn.Close()
        ' Ok means one of the two attempts ran. It does not mean the key was found; iNumOfParams
        ' carries that.
        If bResult = True Then
            Return ErrorCode.Ok
        Else
            Return ErrorCode.ReadExcelFail
        End If
    End Function

    ''' <summary>
    ''' This is to get all the field names from column headers.
    ''' </summary>
    ''' <param name="szMasterFilePath">MasterfilePath</param>
    ''' <param name="aszCfgName">returned config name</param>
    ''' <param name="aszFieldName">returned field name</param>
    ''' <param name="bHaveMacColumn">have MacAddress column</param>
    ''' <returns>ErrorCode</returns>
    ''' <remarks></remarks>
    Public Function GetCfgAndFieldNameFromExcelHeader(ByVal szMasterFilePath As String, _
                                                      ByRef aszCfgName() As String, _
                                                      ByRef aszFieldName() As String, _
                                                      ByRef bHaveMacColumn As Boolean) As ErrorCode
        Dim szConnectionDataBaseString As String
        Dim szHeaderTemp As String
        Dim szHeaderSplit() As String
        Dim iCount As Integer = 0
        Dim OleDbConn As New OleDbConnection
        Dim dtSchema As DataTable

        szConnectionDataBaseString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szMasterFilePath _
            & ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=0"""
        bHaveMacColumn = False
        Try
            ' Load data table with all the column names from the Excel sheet.
            OleDbConn.ConnectionString = szConnectionDataBaseString

            OleDbConn.Open()

            ' The restriction array is catalog, schema, table, column. Filling only the table slot
            ' with the sheet name returns one schema row per column of that sheet.
            dtSchema = OleDbConn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, g_szSpreadsheetName, Nothing})

            For idx As Integer = 0 To dtSchema.Rows.Count - 1
                szHeaderTemp = Trim(dtSchema.Rows(idx)("COLUMN_NAME").ToString())

                ' A position greater than 0 requires text before the slash, so a header such as
                ' "/X" is ignored. "EC/Label" gives config "EC" and field "Label". "A/B/C" gives
                ' config "A" and field "B"; the remainder is not kept.
                If szHeaderTemp.IndexOf("/") > 0 Then
                    szHeaderSplit = szHeaderTemp.Split("/"c)
                    ' Both arrays grow together by one slot per matching header, so index i pairs
                    ' aszCfgName(i) with aszFieldName(i). If no header matches, the caller's
                    ' arrays are left as they were passed in.
                    ReDim Preserve aszCfgName(iCount)
                    ReDim Preserve aszFieldName(iCount)
                    aszCfgName(iCount) = szHeaderSplit(0)
                    aszFieldName(iCount) = szHeaderSplit(1)
                    iCount = iCount + 1
                ElseIf szHeaderTemp.ToLower() = "macaddress" Then
                    bHaveMacColumn = True
                End If
            Next idx

            OleDbConn.Close()

        Catch ex As Exception
            ' Shows the provider's error text to the user before the failure code is returned.
            MsgBox(ex.Message)
            If OleDbConn.State <> ConnectionState.Closed Then
                OleDbConn.Close()
            End If
            Return ErrorCode.ReadExcelFail
        End Try

    End Function

    ''' <summary>
    ''' This is to Read One of Column ValueName from the Excel Column.
    ''' </summary>
    ''' <param name="szMasterFilePath">MasterfilePath</param>
    ''' <param name="szCfgName">Configuration Name</param>
    ''' <param name="szFieldName">Field Name</param>
    ''' <param name="szFieldNameKey">Field Name which is classified as key.</param>
    ''' <param name="szMacKey">Key value, classify szFieldNameKey.</param>
    ''' <param name="szFieldParams">Returned value.</param>
    ''' <returns>ErrorCode</returns>
    ''' <remarks></remarks>
    Public Function ReadExcelCfgOneParam(ByVal szMasterFilePath As String, ByVal szCfgName As String, _
                                       ByVal szFieldName As String, ByVal szFieldNameKey As String, _
                                       ByVal szMacKey As String, _
                                       ByRef szFieldParams As String, ByRef szError As String) As ErrorCode
        Dim OleDbConn As OleDbConnection
        Dim OleDbCmd As New OleDbCommand
        Dim szSqlCmd As String
        Dim OleReader As OleDbDataReader
        Dim bResult As Boolean = False
        Dim szFieldValueQuery As String = ""

        OleDbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szMasterFilePath & _
                                        ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1""")
        OleDbConn.Open()
        OleDbCmd.Connection = OleDbConn

        ' Rebuilds the "Cfg/Field" header that GetCfgAndFieldNameFromExcelHeader split apart. The
        ' trailing space keeps "from" separate when the SELECT is concatenated below.
        szFieldValueQuery = "[" & szCfgName & "/" & szFieldName & "] "

        Try
            szSqlCmd = "Select " & szFieldValueQuery & "from [" & g_szSpreadsheetName & "] where [" & szFieldNameKey & "] = ?"
            OleDbCmd.CommandText = szSqlCmd
            OleDbCmd.Parameters.Clear()
            OleDbCmd.Parameters.AddWithValue("@MacKey", szMacKey)
            OleReader = OleDbCmd.ExecuteReader
            ' Every matching row is read, and each overwrites szFieldParams, so the last matching
            ' row wins. With no match, szFieldParams keeps whatever value the caller passed in.
            While OleReader.Read()
                If OleReader.IsDBNull(0) Then
                    szFieldParams = ""
                Else
                    ' Assigning the Object cell to a String relies on Visual Basic's implicit
                    ' conversion. With IMEX=1, cells normally arrive as text.
                    szFieldParams = OleReader(0)
                End If
            End While
            bResult = True
        Catch ex As Exception
            Try
                ' Same query, retried with the key bound as a Double for key columns the provider
                ' typed as numeric.
                szSqlCmd = "Select " & szFieldValueQuery & "from [" & g_szSpreadsheetName & "] where [" & szFieldNameKey & "] = ?"
                OleDbCmd.CommandText = szSqlCmd
                OleDbCmd.Parameters.Clear()
                OleDbCmd.Parameters.AddWithValue("@MacKey", Convert.ToDouble(szMacKey, CultureInfo.InvariantCulture))
                OleReader = OleDbCmd.ExecuteReader
                While OleReader.Read()
                    If OleReader.IsDBNull(0) Then
                        szFieldParams = ""
                    Else
                        szFieldParams = OleReader(0)
                    End If
                End While
                bResult = True
            Catch ex2 As Exception
                ' Only the second failure is reported. The first exception is discarded, and
                ' szError is not touched on success.
                szError = ex2.ToString
                bResult = False
            End Try
        End Try
        ' The close is guarded because either path may leave the connection open.
        If OleDbConn.State <> ConnectionState.Closed Then
            OleDbConn.Close()
        End If
        If bResult = True Then
            Return ErrorCode.Ok
        Else
            Return ErrorCode.ReadExcelFail
        End If
    End Function

    ''' <summary>
    ''' This is to Read Column ValueNames, FieldNames and Values from Excel column,
    ''' Then select field name with a certain key.
    ''' </summary>
    ''' <param name="szMasterFilePath">MasterfilePath</param>
    ''' <param name="aszCfgName">Configuration Name Array</param>
    ''' <param name="aszFieldName">Field Name Array</param>
    ''' <param name="szFieldNameKey">Field Name which is classified as key.</param>
    ''' <param name="szMacKey">Key value, classify szFieldNameKey.</param>
    ''' <param name="aszFieldParams">Return value array.</param>
    ''' <returns>ErrorCode</returns>
    ''' <remarks></remarks>
    Public Function ReadExcelCfgParams(ByVal szMasterFilePath As String, _
                                       ByVal aszCfgName() As String, ByVal aszFieldName() As String, _
                                       ByVal szFieldNameKey As String, _
                                       ByVal szMacKey As String, _
                                       ByRef aszFieldParams() As String, ByRef szError As String) As ErrorCode
        Dim OleDbConn As OleDbConnection
        Dim OleDbCmd As New OleDbCommand
        Dim szSqlCmd As String
        Dim OleReader As OleDbDataReader
        Dim szFieldValuesFromDBTemp As String
        Dim bResult As Boolean = False
        Dim szFieldValueQuery As String = ""

        OleDbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szMasterFilePath & _
                                      ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1""")
        OleDbConn.Open()
        OleDbCmd.Connection = OleDbConn

        ' Builds a comma-separated column list from the parallel arrays. For example, cfg
        ' {"EC","EC"} and field {"A","B"} give "[EC/A], [EC/B] ". aszFieldName must have at least
        ' as many entries as aszCfgName. An empty aszCfgName leaves the list empty, so both SELECT
        ' attempts fail and ReadExcelFail is returned.
        For idx As Integer = 0 To aszCfgName.Length - 1
            If idx < aszCfgName.Length - 1 Then
                szFieldValueQuery = szFieldValueQuery & "[" & aszCfgName(idx) & "/" & aszFieldName(idx) & "], "
            Else
                szFieldValueQuery = szFieldValueQuery & "[" & aszCfgName(idx) & "/" & aszFieldName(idx) & "] "
            End If
        Next

        Try
            ' Only this one parallel the order with aszFieldNames()
            szSqlCmd = "Select " & szFieldValueQuery & "from [" & g_szSpreadsheetName & "] where [" & szFieldNameKey & "] = ?"
            OleDbCmd.CommandText = szSqlCmd
            OleDbCmd.Parameters.Clear()
            OleDbCmd.Parameters.AddWithValue("@MacKey", szMacKey)
            OleReader = OleDbCmd.ExecuteReader
            While OleReader.Read()
                ' Columns come back in the order they were listed, so aszFieldParams(i) belongs to
                ' aszCfgName(i)/aszFieldName(i). When several rows match the key, later rows
                ' overwrite earlier ones slot by slot.
                For idx As Integer = 0 To OleReader.FieldCount - 1 Step 1
                    ReDim Preserve aszFieldParams(idx)
                    If OleReader.IsDBNull(idx) Then
                        aszFieldParams(idx) = ""
                    Else
                        ' Non-null cells are converted to String and trimmed, and null cells
                        ' become "", so the output array has no Nothing entries within its length.
                        szFieldValuesFromDBTemp = OleReader(idx)
                        aszFieldParams(idx) = szFieldValuesFromDBTemp.Trim()
                    End If
                Next
            End While
            bResult = True
        Catch ex As Exception
            Try
                szSqlCmd = "Select " & szFieldValueQuery & "from [" & g_szSpreadsheetName & "] where [" & szFieldNameKey & "] = ?"
                OleDbCmd.CommandText = szSqlCmd
                OleDbCmd.Parameters.Clear()
                OleDbCmd.Parameters.AddWithValue("@MacKey", Convert.ToDouble(szMacKey, CultureInfo.InvariantCulture))
                OleReader = OleDbCmd.ExecuteReader
                While OleReader.Read()
                    ' Same per-column copy as the first attempt, after the key has been rebound as
                    ' a number.
                    For idx As Integer = 0 To OleReader.FieldCount - 1 Step 1
                        ReDim Preserve aszFieldParams(idx)
                        If OleReader.IsDBNull(idx) Then
                            aszFieldParams(idx) = ""
                        Else
                            szFieldValuesFromDBTemp = OleReader(idx)
                            aszFieldParams(idx) = szFieldValuesFromDBTemp.Trim()
                        End If
                    Next
                End While
                bResult = True
            Catch ex2 As Exception
                szError = ex2.ToString
                bResult = False
            End Try
        End Try
        If OleDbConn.State <> ConnectionState.Closed Then
            OleDbConn.Close()
        End If
        If bResult = True Then
            Return ErrorCode.Ok
        Else
            Return ErrorCode.ReadExcelFail
        End If
    End Function

    ''' <summary>
    ''' This is to read One Column into an Array.
    ''' </summary>
    ''' <param name="szMasterFilePath">MasterFilePath</param>
    ''' <param name="szSheetName">Sheet Name</param>
    ''' <param name="szFieldName">Field Name</param>
    ''' <param name="aszParams">Returned values</param>
    ''' <returns>ErrorCode</returns>
    ''' <remarks></remarks>
    Public Function ReadExcelColumn(ByVal szMasterFilePath As String, ByVal szSheetName As String, _
                                    ByVal szFieldName As String, ByRef aszParams() As String) As ErrorCode
        Dim OleDbConn As OleDbConnection
        Dim OleDbCmd As New OleDbCommand
        Dim szSqlCmd As String
        Dim OleReader As OleDbDataReader
        Dim szReaderValues As String
        Dim iCount As Integer = 0

        OleDbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szMasterFilePath & _
                                        ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1""")
        Try
            OleDbConn.Open()

            OleDbCmd.Connection = OleDbConn

            ' Uses the caller's sheet name instead of g_szSpreadsheetName. The name must already
            ' include any "$" suffix the provider expects.
            szSqlCmd = "Select [" & szFieldName & "] from [" & szSheetName & "]"
            OleDbCmd.CommandText = szSqlCmd
            OleReader = OleDbCmd.ExecuteReader
            While OleReader.Read()
                ' Null cells are skipped instead of stored, so output indices do not line up with
                ' sheet rows. Rows "A", null, "B " give {"A", "B"}. A column with no values leaves
                ' aszParams as passed in and still returns Ok.
                If OleReader.IsDBNull(0) = False Then
                    szReaderValues = OleReader(0)
                    ReDim Preserve aszParams(iCount)
                    aszParams(iCount) = szReaderValues.Trim()
                    iCount = iCount + 1
                End If
            End While
            OleDbConn.Close()

            Return ErrorCode.Ok
        Catch ex As Exception
            If OleDbConn.State <> ConnectionState.Closed Then
                OleDbConn.Close()
            End If
            Return ErrorCode.ReadExcelFail
        End Try
    End Function

    ''' <summary>
    ''' This is to read MultiColumn into an Array
    ''' </summary>
    ''' <param name="szMasterFilePath">MasterfilePath</param>
    ''' <param name="szMultiFieldName">FieldName</param>
    ''' <param name="aszParams">Returned values Array</param>
    ''' <returns>ErrorCode</returns>
    ''' <remarks></remarks>
    Public Function ReadExcelMultiColumn(ByVal szMasterFilePath As String, ByVal szMultiFieldName As String, ByRef aszParams() As String) As ErrorCode
        Dim iCount As Integer = 0
        Dim idx As Integer
        Dim aszColumns() As String
        Dim szQueryColumns As String = ""
        Dim szFinalValue As String = ""

        'Separate all columns into one array
        aszColumns = szMultiFieldName.Split(";"c)
        'We need to put the column in Query after Select "...", in the form of [IF01_DID], [IF01_SLC]
        For idx = 0 To aszColumns.Length - 1
            If idx = aszColumns.Length - 1 Then
                szQueryColumns = szQueryColumns & "[" & aszColumns(idx) & "]"
            Else
                szQueryColumns = szQueryColumns & "[" & aszColumns(idx) & "], "
            End If
        Next

        Using connection As New OleDbConnection( _
                    "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szMasterFilePath & ";Extended Properties=""Excel 12.0;HDR=YES""")
            Try
                connection.Open()
                Using command As New OleDbCommand( _
                            String.Format("SELECT  " & szQueryColumns & " FROM [" & g_szSpreadsheetName & "]"), connection)
                    Using readerForOleDb As OleDbDataReader = _
                                command.ExecuteReader()
                        While readerForOleDb.Read()
                            'Initial the value to "", to assure nodata situation.
                            szFinalValue = ""
                            For idx = 0 To aszColumns.Length - 1
                                ' Each column is looked up by name with GetOrdinal, so the string
                                ' must match the header exactly as the provider reports it.
                                If readerForOleDb.IsDBNull(readerForOleDb.GetOrdinal(aszColumns(idx))) = False Then
                                    ' Every column contributes a ";" separator, with an empty slot
                                    ' for nulls, so positions stay aligned. Columns DID="100" and
                                    ' SLC=null build "100;;", which the trim below turns into
                                    ' "100;".
                                    szFinalValue = szFinalValue & readerForOleDb(readerForOleDb.GetOrdinal(aszColumns(idx))) & ";"
                                Else
                                    szFinalValue = szFinalValue & ";"
                                End If
                            Next
                            'Get rid of last Char ";"
                            If szFinalValue.Length > 0 And szFinalValue.Substring(szFinalValue.Length - 1, 1) = ";" Then
                                szFinalValue = szFinalValue.Substring(0, szFinalValue.Length - 1)
                            End If


                            ' One entry is stored per sheet row, even an all-empty one, so
                            ' aszParams(i) corresponds to data row i. This differs from
                            ' ReadExcelColumn, which skips nulls.
                            ReDim Preserve aszParams(iCount)
                            aszParams(iCount) = szFinalValue
                            iCount = iCount + 1
                        End While
                    End Using
                End Using
                connection.Close()
                Return ErrorCode.Ok
            Catch ex As Exception
                If connection.State <> ConnectionState.Closed Then
                    connection.Close()
                End If
                Return ErrorCode.ReadExcelFail
            End Try
        End Using
    End Function


    ''' <summary>
    ''' This is to read the whole page in configuration Sheet1 of SystemConfig.xlsx
    ''' </summary>
    ''' <param name="szFilePath">File Name</param>
    ''' <param name="szSpreadSheetName">Spreadsheet Name</param>
    ''' <param name="dictExcelUserSettingsIndexToRow">return value with Dictionary of key pairs</param>
    ''' <returns>Errorcode</returns>
    ''' <remarks></remarks>
    Public Function ReadExcelCfgParamWholePage(ByVal szFilePath As String, ByVal szSpreadSheetName As String, _
                                               ByRef dictExcelUserSettingsIndexToRow As Dictionary(Of Integer, Dictionary(Of String, String))) As ErrorCode
        Dim OleDbConn As OleDbConnection
        Dim OleDbCmd As New OleDbCommand
        Dim szSqlCmd As String
        Dim OleReader As OleDbDataReader
        Dim iIndex As Integer
        Dim iRowIndex As Integer = 0
        Dim dictAllParameterNameToValueSheet1 As New Dictionary(Of Integer, Dictionary(Of String, String))
        Dim alListParameterName As New ArrayList

        OleDbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szFilePath & _
                                        ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1""")
        Try
            OleDbConn.Open()

            OleDbCmd.Connection = OleDbConn

            ' Reads every column of the given sheet; the caller supplies the sheet name, including
            ' any "$".
            szSqlCmd = "Select * from [" & szSpreadSheetName & "]"
            OleDbCmd.CommandText = szSqlCmd
            OleReader = OleDbCmd.ExecuteReader

            ' Collect the column names.
            For iIndex = 0 To OleReader.FieldCount - 1 Step 1
                ' Header names are captured once from the reader's schema so that every row
                ' dictionary uses the same keys.
                alListParameterName.Add(OleReader.GetName(iIndex))
            Next

            ' Map the key of parameter names with their values
            While OleReader.Read()
                ' A new dictionary is created per row, so each row's entry is independent of the
                ' others.
                Dim dictParamValuePair As New Dictionary(Of String, String)
                ' save all the values into a dictionary
                For iIndex = 0 To OleReader.FieldCount - 1 Step 1
                    If OleReader.IsDBNull(iIndex) = False Then
                        ' Null cells are stored as "" so that every row dictionary holds every
                        ' column name. The row index keys run 0, 1, 2… without gaps, which is the
                        ' layout WriteExcelCfgParamWholePage expects.
                        dictParamValuePair.Add(alListParameterName.Item(iIndex), OleReader(iIndex))
                    Else
                        dictParamValuePair.Add(alListParameterName.Item(iIndex), "")
                    End If
                Next

                ' Save dictionary of value pair into
                dictAllParameterNameToValueSheet1.Add(iRowIndex, dictParamValuePair)
                iRowIndex = iRowIndex + 1
            End While
            OleDbConn.Close()

            ' The output is replaced only when the whole sheet was read. On failure, the caller's
            ' dictionary is left unchanged.
            dictExcelUserSettingsIndexToRow = dictAllParameterNameToValueSheet1

            Return ErrorCode.Ok
        Catch ex As Exception
            MsgBox(ex.ToString)
            If OleDbConn.State <> ConnectionState.Closed Then
                OleDbConn.Close()
            End If
            Return ErrorCode.ReadExcelFail
        End Try
    End Function


    ''' <summary>
    ''' This is to write data to the whole page of Sheet1 on SystemConfig.xlsx
    ''' </summary>
    ''' <param name="szFilePath">File path for SystemConfig.xlsx</param>
    ''' <param name="szSpreadSheetName">Sheet "Sheet1"</param>
    ''' <param name="aszWebCfgToFieldName">array of the webcfg name for FieldValue pair
    ''' Example: ["EC/BusyLampField_5_Label","EC/BusyLampField_6_Label"]</param>
    ''' <param name="aszWebParams">array of the Fieldvalue value pair
    ''' Example: ["5B-welcome","WelcomeToMinet"]</param>
    ''' <param name="dictExcelUserSettingsIndexToRow">Dictionary of the excel index and the excel row</param>
    ''' <returns>Errorcode</returns>
    ''' <remarks></remarks>
    Public Function WriteExcelCfgParamWholePage(ByVal szFilePath As String, ByVal szSpreadSheetName As String, _
                                         ByVal aszWebCfgToFieldName() As String, _
                                         ByVal aszWebParams() As String, _
                                         ByVal dictExcelUserSettingsIndexToRow As Dictionary(Of Integer, Dictionary(Of String, String))) As ErrorCode

        Dim dictParameterNameToValue As New Dictionary(Of String, String) ' Parameter, Value
        Dim dictUserSetting As New Dictionary(Of String, String) ' Parameter, Value
        Dim dictParameterNameValueList As New Dictionary(Of Integer, Dictionary(Of String, String)) ' Row, dictionary of aszWebCfgToFieldName, Value

        Dim OleDbConn As OleDbConnection
        Dim oleCommand As New OleDbCommand
        Dim myObject As New Object
        Dim szParameterName As String
        Dim szParameterValue As String
        Dim szParameterList As String = ""
        Dim iRow, iColumn, iIndexParameter As Integer

        ' Create dictionary of Parameter, Value
        For iIndexParameter = 0 To aszWebCfgToFieldName.Length - 1 Step 1
            If dictParameterNameToValue.ContainsKey(aszWebCfgToFieldName(iIndexParameter)) = False Then
                dictParameterNameToValue.Add(aszWebCfgToFieldName(iIndexParameter), aszWebParams(iIndexParameter))
            End If
        Next

        ' Create dictionary of Row, dictionary of aszWebCfgToFieldName, Value
        For iRow = 0 To dictExcelUserSettingsIndexToRow.Count - 1 Step 1
            Dim dictParamValuePair As New Dictionary(Of String, String)
            dictUserSetting = dictExcelUserSettingsIndexToRow.Item(iRow)
            ' Insertion of all the extra parameter MacAddress
            If dictUserSetting.ContainsKey("MacAddress") Then
                dictParamValuePair.Add("MacAddress", dictUserSetting.Item("MacAddress"))
            End If
            ' Insertion of all the parameters need to be change
            For Each szParameterNameUserSetting As String In dictUserSetting.Keys
                ' dictParameterNameToValue is shared across rows and updated in place. For a name
                ' that is already a column of the sheet, the row's own value replaces the supplied
                ' one. The supplied values therefore survive only for names that are not yet sheet
                ' columns, and those apply to every row.
                If szParameterNameUserSetting <> "MacAddress" Then
                    If dictParameterNameToValue.ContainsKey(szParameterNameUserSetting) = True Then
                        dictParameterNameToValue.Remove(szParameterNameUserSetting)
                    End If
                    dictParameterNameToValue.Add(szParameterNameUserSetting, dictUserSetting.Item(szParameterNameUserSetting))
                End If
            Next
            ' Insertion of all the extra parameters
            For Each szParameterName In dictParameterNameToValue.Keys
                ' Each row gets MacAddress, then every name currently in the shared dictionary. As
                ' a result, all rows carry the same set of names.
                dictParamValuePair.Add(szParameterName, dictParameterNameToValue.Item(szParameterName))
            Next
            dictParameterNameValueList.Add(iRow, dictParamValuePair)
        Next

        ' Mode=ReadWrite and the absence of IMEX let the provider accept CREATE TABLE and INSERT
        ' on the workbook.
        OleDbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szFilePath & ";Mode=ReadWrite;Extended Properties='Excel 8.0;HDR=YES';")

        Try
            OleDbConn.Open()
            oleCommand.Connection = OleDbConn

            For iRow = 0 To dictParameterNameValueList.Count - 1
                Dim dictParameterNameValueRow As New Dictionary(Of String, String)
                Dim alParameterNameElement As New ArrayList
                Dim alParameterValueElement As New ArrayList
                dictParameterNameValueRow = dictParameterNameValueList.Item(iRow)

                ' add both alParameterNameElement and alParameterValueElement
                myObject = dictParameterNameValueRow.Keys
                For Each szParameterName In myObject
                    ' set for alParameterNameElement
                    If iRow = 0 Then
                        alParameterNameElement.Add(szParameterName)
                    End If

                    ' set for alParameterValueElement
                    alParameterValueElement.Add(dictParameterNameValueRow(szParameterName))
                Next

                szParameterList = ""
                ' Insert field name
                If iRow = 0 Then
                    For iColumn = 0 To alParameterNameElement.Count - 1
                        If iColumn = alParameterNameElement.Count - 1 Then
                            szParameterList = szParameterList & "[" & alParameterNameElement(iColumn) & "] char(255)"
                        Else
                            szParameterList = szParameterList & "[" & alParameterNameElement(iColumn) & "] char(255), "
                        End If
                    Next
                    ' The "$" is stripped for CREATE TABLE, so "Sheet1$" becomes "create table
                    ' Sheet1 (...)". Every column is declared char(255), and the later INSERT goes
                    ' to [Sheet1$]. If the input has no rows, this never runs, nothing is written,
                    ' and Ok is returned.
                    oleCommand.CommandText = "create table " & szSpreadSheetName.Replace("$", "") & " (" & szParameterList & ")"
                    oleCommand.ExecuteNonQuery()
                End If

                ' build the line into a string szParameterList
                szParameterList = ""
                oleCommand.Parameters.Clear()
                For iColumn = 0 To alParameterValueElement.Count - 1
                    szParameterValue = alParameterValueElement(iColumn)
                    ' A value wrapped in double quotes has them removed, so "\"abc\"" becomes
                    ' "abc". A lone quote character has length 1 and is left alone.
                    If szParameterValue = "" Then
                        szParameterValue = ""
                    ElseIf szParameterValue.Length > 1 AndAlso szParameterValue.Substring(0, 1) = Chr(34) AndAlso _
                        szParameterValue.Substring(szParameterValue.Length - 1, 1) = Chr(34) Then
                        szParameterValue = szParameterValue.Substring(1, szParameterValue.Length - 2)
                    End If

                    If iColumn = alParameterValueElement.Count - 1 Then
                        szParameterList = szParameterList & "?"
                    Else
                        szParameterList = szParameterList & "?, "
                    End If
                    ' Values are bound by position in the order of the row dictionary's keys. This
                    ' relies on each row enumerating its keys in the same order as row 0, whose
                    ' names formed the table.
                    oleCommand.Parameters.AddWithValue("@p" & iColumn.ToString(), szParameterValue)
                Next

                oleCommand.CommandText = "Insert into [" & szSpreadSheetName & "] values (" & szParameterList & ")"
                ' One INSERT runs per row, reusing the same command with its parameter list
                ' rebuilt each time.
                oleCommand.ExecuteNonQuery()
            Next
            OleDbConn.Close()

            Return ErrorCode.Ok
        Catch ex As Exception
            MsgBox(ex.ToString)
            If OleDbConn.State <> ConnectionState.Closed Then
                OleDbConn.Close()
            End If
            Return ErrorCode.WriteFileFail
        End Try
    End Function

    ''' <summary>
    ''' This is to read the whole page in Sheet2 for DefaultSetting.xlsx
    ''' </summary>
    ''' <param name="szFilePath">File Name including path</param>
    ''' <param name="szSpreadSheetName">Spreadsheet Name</param>
    ''' <param name="aszFieldName">return value with FieldName Array </param>
    ''' <param name="aszParams">return value with Value Array associated with FieldName</param>
    ''' <returns>Errorcode</returns>
    ''' <remarks></remarks>
    Public Function ReadExcelDefaultPage(ByVal szFilePath As String, ByVal szSpreadSheetName As String, _
                                         ByRef aszFieldName() As String, ByRef aszParams() As String) As ErrorCode
        Dim OleDbConn As New OleDbConnection
        Dim szConnectionDataBaseString As String
        Dim oleAdapter As OleDbDataAdapter
        Dim myDataSet As New DataSet
        Dim szSqlCommand As String
        Dim iColumn, iRow As Integer
        Dim iParamCount As Integer = 0
        Dim bParameterExist As Boolean = False
        Dim iRowSelected As Integer
        Dim iColumnFieldName, iColumnParamValues As Integer
        Dim eResult As ErrorCode

        ' HDR=NO makes the provider name the columns itself, so the header text "Parameter" and
        ' "Default value" arrives as ordinary cell data.
        szConnectionDataBaseString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szFilePath & ";Extended Properties=""Excel 8.0;HDR=NO;IMEX=1"""

        OleDbConn.ConnectionString = szConnectionDataBaseString
        ' Open is outside the Try, so an unreadable file raises an exception instead of returning
        ' ReadExcelFail.
        OleDbConn.Open()
        szSqlCommand = "Select * from [" & szSpreadSheetName & "]"

        ' Try to retrieve data using Oledbadapter
        Try
            oleAdapter = New OleDbDataAdapter(szSqlCommand, OleDbConn)
            oleAdapter.Fill(myDataSet, "TemplateTable")
        Catch ex As Exception
            OleDbConn.Close()
            Return ErrorCode.ReadExcelFail
        End Try

        ' Scans every cell for a "Parameter" cell immediately followed on its right by a "Default
        ' value" cell. The scan does not stop at a match, so the last such pair in the sheet
        ' decides. A pair found at row 3, column 1 makes data start at row 4, with names in column
        ' 1 and values in column 2.
        For iRow = 0 To myDataSet.Tables("TemplateTable").Rows.Count - 1
            For iColumn = 0 To myDataSet.Tables("TemplateTable").Columns.Count - 1
                If IsDBNull(myDataSet.Tables("TemplateTable").Rows(iRow).Item(iColumn)) = False AndAlso _
                    Trim(myDataSet.Tables("TemplateTable").Rows(iRow).Item(iColumn)).ToString() = "Parameter" AndAlso _
                    iColumn + 1 < myDataSet.Tables("TemplateTable").Columns.Count AndAlso _
                    IsDBNull(myDataSet.Tables("TemplateTable").Rows(iRow).Item(iColumn + 1)) = False AndAlso _
                    Trim(myDataSet.Tables("TemplateTable").Rows(iRow).Item(iColumn + 1)).ToString() = "Default value" Then
                    iRowSelected = iRow + 1
                    iColumnFieldName = iColumn
                    iColumnParamValues = iColumn + 1
                    bParameterExist = True
                End If
            Next
        Next

        ' Fetch the value Column align with FieldName column if one of them has not been empty.
        If bParameterExist = True Then
            For iRow = iRowSelected To myDataSet.Tables("TemplateTable").Rows.Count - 1
                ' Only rows whose name cell contains "/" are collected, so blank lines and notes
                ' below the header are skipped.
                If IsDBNull(myDataSet.Tables("TemplateTable").Rows(iRow).Item(iColumnFieldName)) = False AndAlso _
                    InStr(Trim(myDataSet.Tables("TemplateTable").Rows(iRow).Item(iColumnFieldName)), "/") > 0 Then
                    ReDim Preserve aszFieldName(iParamCount)
                    ReDim Preserve aszParams(iParamCount)
                    aszFieldName(iParamCount) = Trim(myDataSet.Tables("TemplateTable").Rows(iRow).Item(iColumnFieldName))
                    ' "." in a name becomes "_C46_", so "EC/a.b" is stored as "EC/a_C46_b".
                    aszFieldName(iParamCount) = aszFieldName(iParamCount).Replace(".", "_C46_")
                    ' A null value cell leaves that aszParams slot as Nothing, while the name slot
                    ' is filled.
                    If IsDBNull(myDataSet.Tables("TemplateTable").Rows(iRow).Item(iColumnParamValues)) = False Then
                        aszParams(iParamCount) = Trim(myDataSet.Tables("TemplateTable").Rows(iRow).Item(iColumnParamValues))
                    End If
                    iParamCount = iParamCount + 1
                End If
            Next
            eResult = ErrorCode.Ok
        Else
            ' Without the header pair, nothing is collected and the caller's arrays are untouched.
            eResult = ErrorCode.ReadExcelFail
        End If

        myDataSet.Clear()
        OleDbConn.Close()
        Return eResult
    End Function

    ''' <summary>
    ''' This is to write data to Excel File.
    ''' </summary>
    ''' <param name="szFilePath">File Path</param>
    ''' <param name="szSpreadSheetName">SheetName</param>
    ''' <param name="aszFieldName">FieldName</param>
    ''' <param name="aszParams">Params</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WriteExcelAll(ByVal szFilePath As String, ByVal szSpreadSheetName As String, _
                                         ByVal aszFieldName() As String, _
                                         ByVal aszParams() As String) As ErrorCode
        Dim OleDbConn As OleDbConnection
        Dim oleCommand As New OleDbCommand
        Dim szParameterList As String
        Dim idx As Integer

        OleDbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szFilePath & ";Mode=ReadWrite;Extended Properties='Excel 8.0;HDR=Yes'")
        Try
            OleDbConn.Open()
            oleCommand.Connection = OleDbConn

            For idx = 0 To aszFieldName.Length - 1
                szParameterList = "?, ?"
                ' "$" is appended here, so callers pass the bare sheet name, unlike
                ' WriteExcelCfgParamWholePage, which receives it with "$". Each pair becomes one
                ' two-column row, so the sheet must have exactly two columns.
                oleCommand.CommandText = "Insert into [" & szSpreadSheetName & "$] values (" & szParameterList & ")"
                oleCommand.Parameters.Clear()
                ' Nothing entries, such as those left by ReadExcelDefaultPage for empty values,
                ' are written as "". aszParams must be at least as long as aszFieldName.
                oleCommand.Parameters.AddWithValue("@FieldName", If(aszFieldName(idx), ""))
                oleCommand.Parameters.AddWithValue("@Param", If(aszParams(idx), ""))
                oleCommand.ExecuteNonQuery()
            Next
            OleDbConn.Close()
            Return ErrorCode.Ok
        Catch ex As Exception
            MsgBox(ex.ToString)
            If OleDbConn.State <> ConnectionState.Closed Then
                OleDbConn.Close()
            End If
            Return ErrorCode.WriteFileFail
        End Try
    End Function

    ''' <summary>
    ''' This is to Create Excel File.
    ''' </summary>
    ''' <param name="szFilePath">File Path</param>
    ''' <param name="szSpreadSheetName">SheetName</param>
    ''' <param name="szValues">Values</param>
    ''' <returns>Errorcode</returns>
    ''' <remarks></remarks>
    Public Function CreateExcelSheet(ByVal szFilePath As String, ByVal szSpreadSheetName As String, ByVal szValues As String) As ErrorCode
        Dim OleDbConn As OleDbConnection
        Dim oleCommand As New OleDbCommand

        OleDbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & szFilePath & ";Mode=ReadWrite;Extended Properties='Excel 8.0;HDR=Yes'")
        Try
            OleDbConn.Open()
            oleCommand.Connection = OleDbConn
            ' szValues is the column definition list, such as "[Name] char(255), [Value]
            ' char(255)". The sheet name goes in unbracketed, so it should contain no spaces or
            ' "$".
            oleCommand.CommandText = "create table " & szSpreadSheetName & " (" & szValues & ")"
            oleCommand.ExecuteNonQuery()
            OleDbConn.Close()
            Return ErrorCode.Ok
        Catch ex As Exception
            MsgBox(ex.ToString)
            If OleDbConn.State <> ConnectionState.Closed Then
                OleDbConn.Close()
            End If
            Return ErrorCode.WriteFileFail
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote for use inside a single-quoted SQL literal, so "O'Neil" becomes
    ''' "O''Neil".
    ''' </summary>
    Private Function CSpec(ByVal szValue As String) As String
        Return szValue.Replace("'", "''")
    End Function
End Class
