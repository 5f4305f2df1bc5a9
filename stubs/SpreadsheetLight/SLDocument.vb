' Stands in for the SpreadsheetLight library: a small replacement written for this project over
' DocumentFormat.OpenXml, with only the members that src/clsSpreadSheetLight.vb calls.
Imports System.Globalization
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' A workbook held wholly in memory. The file is read once with File.ReadAllBytes (so it is never
''' held open, and a sharing violation surfaces as that IOException) and written back only by SaveAs.
''' One worksheet is selected at a time; cell reads and writes go to it.
''' </summary>
Public Class SLDocument
    Private ReadOnly mem As New MemoryStream()
    Private doc As SpreadsheetDocument
    Private cur As Sheet
    Private rows As Dictionary(Of UInteger, Row)
    Private cells As Dictionary(Of Long, Cell)
    Private sst As List(Of String)

    Public Shared ReadOnly Property DefaultFirstSheetName As String
        Get
            Return "Sheet1"
        End Get
    End Property

    ''' <summary>A new workbook with one empty worksheet named DefaultFirstSheetName.</summary>
    Public Sub New()
        doc = SpreadsheetDocument.Create(mem, SpreadsheetDocumentType.Workbook, False)
        doc.AddWorkbookPart().Workbook = New Workbook(New Sheets())
        AddWorksheet(DefaultFirstSheetName)
    End Sub

    ''' <summary>Opens a workbook and selects its active tab, or else its first worksheet.</summary>
    Public Sub New(path As String)
        Dim bytes = File.ReadAllBytes(path)
        mem.Write(bytes, 0, bytes.Length)
        mem.Position = 0
        doc = SpreadsheetDocument.Open(mem, True, New OpenSettings With {.AutoSave = False})
        Dim tab = WorkbookEl.BookViews?.GetFirstChild(Of WorkbookView)()?.ActiveTab
        Dim all = WorkbookEl.Sheets.Elements(Of Sheet)().ToList()
        If tab IsNot Nothing AndAlso tab.Value < all.Count AndAlso IsWorksheet(all(CInt(tab.Value))) Then
            UseSheet(all(CInt(tab.Value)))
        Else
            UseSheet(Worksheets.FirstOrDefault())
        End If
    End Sub

    ''' <summary>Opens a workbook and selects the named worksheet (any case), or silently the first one.</summary>
    Public Sub New(path As String, sheetName As String)
        Me.New(path)
        If Not SelectWorksheet(sheetName) Then UseSheet(Worksheets.FirstOrDefault())
    End Sub

    Private ReadOnly Property WorkbookEl As Workbook
        Get
            Return doc.WorkbookPart.Workbook
        End Get
    End Property

    Private Function IsWorksheet(s As Sheet) As Boolean
        Return s.Id?.Value IsNot Nothing AndAlso TypeOf doc.WorkbookPart.GetPartById(s.Id.Value) Is WorksheetPart
    End Function

    Private Function Worksheets() As IEnumerable(Of Sheet)
        Return WorkbookEl.Sheets.Elements(Of Sheet)().Where(AddressOf IsWorksheet)
    End Function

    Private Function FindSheet(name As String, Optional worksheetsOnly As Boolean = True) As Sheet
        Dim src = If(worksheetsOnly, Worksheets(), WorkbookEl.Sheets.Elements(Of Sheet)())
        Return src.FirstOrDefault(Function(s) String.Equals(s.Name?.Value, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Function SheetDataOf(s As Sheet) As SheetData
        Dim ws = CType(doc.WorkbookPart.GetPartById(s.Id.Value), WorksheetPart).Worksheet
        Dim sd = ws.GetFirstChild(Of SheetData)()
        If sd Is Nothing Then sd = New SheetData() : ws.Append(sd)
        Return sd
    End Function

    ''' <summary>Makes s current and indexes its rows and cells, filling in missing r attributes.</summary>
    Private Sub UseSheet(s As Sheet)
        If s Is Nothing Then Throw New InvalidDataException("The workbook has no worksheet.")
        cur = s
        rows = New Dictionary(Of UInteger, Row)()
        cells = New Dictionary(Of Long, Cell)()
        Dim r As UInteger = 0
        For Each rw In SheetDataOf(s).Elements(Of Row)()
            r = If(rw.RowIndex?.Value, r + 1UI)
            rw.RowIndex = r
            rows(r) = rw
            Dim c = 0
            For Each cl In rw.Elements(Of Cell)()
                Dim ref = cl.CellReference?.Value
                c = If(String.IsNullOrEmpty(ref), c + 1, ColumnOf(ref))
                cl.CellReference = ColumnName(c) & r
                cells(Key(r, c)) = cl
            Next
        Next
    End Sub

    Private Shared Function Key(row As Long, col As Long) As Long
        Return row * 100000L + col
    End Function

    Private Shared Function ColumnOf(ref As String) As Integer
        Dim n = 0
        For Each ch In ref.ToUpperInvariant()
            If ch < "A"c OrElse ch > "Z"c Then Exit For
            n = n * 26 + (AscW(ch) - 64)
        Next
        Return n
    End Function

    Private Shared Function ColumnName(col As Integer) As String
        Dim s = ""
        Do While col > 0
            s = ChrW(65 + (col - 1) Mod 26) & s
            col = (col - 1) \ 26
        Loop
        Return s
    End Function

    Public Function GetSheetNames() As List(Of String)
        Return Worksheets().Select(Function(s) s.Name.Value).ToList()
    End Function

    Public Function SelectWorksheet(sheetName As String) As Boolean
        Dim s = FindSheet(sheetName)
        If s Is Nothing Then Return False
        If s IsNot cur Then UseSheet(s)
        Return True
    End Function

    Private Function ValidNewName(name As String, Optional except As Sheet = Nothing) As Boolean
        If String.IsNullOrEmpty(name) OrElse name.Length > 31 OrElse name.IndexOfAny("\/?*[]:".ToCharArray()) >= 0 _
            OrElse name.StartsWith("'") OrElse name.EndsWith("'") Then Return False
        Dim other = FindSheet(name, False)
        Return other Is Nothing OrElse other Is except
    End Function

    ''' <summary>Adds an empty worksheet at the end and selects it; False if the name is taken or invalid.</summary>
    Public Function AddWorksheet(sheetName As String) As Boolean
        If Not ValidNewName(sheetName) Then Return False
        Dim wbp = doc.WorkbookPart
        Dim wsp = wbp.AddNewPart(Of WorksheetPart)()
        wsp.Worksheet = New Worksheet(New SheetData())
        Dim sheets = WorkbookEl.Sheets
        Dim id = sheets.Elements(Of Sheet)().Select(Function(s) s.SheetId.Value).DefaultIfEmpty(0UI).Max() + 1UI
        Dim sh = New Sheet() With {.Name = sheetName, .SheetId = id, .Id = wbp.GetIdOfPart(wsp)}
        sheets.Append(sh)
        UseSheet(sh)
        Return True
    End Function

    Public Function RenameWorksheet(oldName As String, newName As String) As Boolean
        Dim s = FindSheet(oldName)
        If s Is Nothing OrElse Not ValidNewName(newName, s) Then Return False
        s.Name = newName
        Return True
    End Function

    ''' <summary>The cell's shown text: "" when missing or empty; numbers as invariant text.</summary>
    Public Function GetCellValueAsString(rowIndex As Integer, columnIndex As Integer) As String
        Dim c As Cell = Nothing
        If Not cells.TryGetValue(Key(rowIndex, columnIndex), c) Then Return ""
        Dim v = If(c.CellValue?.Text, "")
        Dim t = If(c.DataType?.Value, CellValues.Number)
        Select Case t
            Case CellValues.InlineString
                Return If(c.InlineString Is Nothing, v, PlainText(c.InlineString))
            Case CellValues.SharedString
                Dim i As Integer
                If Not Integer.TryParse(v, i) Then Return ""
                Dim ss = SharedStrings()
                Return If(i >= 0 AndAlso i < ss.Count, ss(i), "")
            Case CellValues.Boolean
                Return If(v.Trim() = "1" OrElse v.Trim().ToLowerInvariant() = "true", "TRUE", "FALSE")
            Case CellValues.Number
                Dim d As Double
                If Double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d.ToString(CultureInfo.InvariantCulture)
        End Select
        Return v
    End Function

    ''' <summary>Text of an si or is element: its t, or its runs' t joined (phonetic runs left out).</summary>
    Private Shared Function PlainText(e As OpenXmlElement) As String
        Dim t = e.GetFirstChild(Of Text)()
        If t IsNot Nothing Then Return t.Text
        Return String.Concat(e.Elements(Of Run)().Select(Function(r) r.Text?.Text))
    End Function

    Private Function SharedStrings() As List(Of String)
        If sst Is Nothing Then
            Dim tbl = doc.WorkbookPart.SharedStringTablePart?.SharedStringTable
            sst = If(tbl Is Nothing, New List(Of String)(),
                        tbl.Elements(Of SharedStringItem)().Select(Function(si) PlainText(si)).ToList())
        End If
        Return sst
    End Function

    ''' <summary>Writes a string cell (inline string); the cell's style stays. "" clears the value.</summary>
    Public Function SetCellValue(rowIndex As Integer, columnIndex As Integer, data As String) As Boolean
        If rowIndex < 1 OrElse columnIndex < 1 OrElse columnIndex > 16384 OrElse rowIndex > 1048576 Then Return False
        If data Is Nothing Then data = ""
        Dim c As Cell = Nothing
        If Not cells.TryGetValue(Key(rowIndex, columnIndex), c) Then
            If data = "" Then Return True
            c = New Cell() With {.CellReference = ColumnName(columnIndex) & rowIndex}
            Dim rw As Row = Nothing
            Dim r = CUInt(rowIndex)
            If Not rows.TryGetValue(r, rw) Then
                rw = New Row() With {.RowIndex = r}
                Dim sd = SheetDataOf(cur)
                Dim last = TryCast(sd.LastChild, Row)
                Dim nxt = If(last Is Nothing OrElse last.RowIndex.Value < r, Nothing, sd.Elements(Of Row)().FirstOrDefault(Function(x) x.RowIndex.Value > r))
                If nxt Is Nothing Then sd.Append(rw) Else sd.InsertBefore(rw, nxt)
                rows(r) = rw
            End If
            rw.Spans = Nothing
            Dim prev = TryCast(rw.LastChild, Cell)
            If prev Is Nothing OrElse ColumnOf(prev.CellReference.Value) > columnIndex Then
                prev = rw.Elements(Of Cell)().LastOrDefault(Function(x) ColumnOf(x.CellReference.Value) < columnIndex)
            End If
            If prev Is Nothing Then rw.PrependChild(c) Else rw.InsertAfter(c, prev)
            cells(Key(rowIndex, columnIndex)) = c
        End If
        If c.CellFormula IsNot Nothing Then
            c.CellFormula = Nothing
            If doc.WorkbookPart.CalculationChainPart IsNot Nothing Then doc.WorkbookPart.DeletePart(doc.WorkbookPart.CalculationChainPart)
        End If
        c.CellValue = Nothing
        c.InlineString = Nothing
        If data = "" Then
            c.DataType = Nothing
        Else
            c.DataType = CellValues.InlineString
            c.InlineString = New InlineString(New Text(data) With {.Space = SpaceProcessingModeValues.Preserve})
        End If
        Return True
    End Function

    ''' <summary>Row and column bounds over every row element, every cell element and every col range.</summary>
    Public Function GetWorksheetStatistics() As SLWorksheetStatistics
        Dim rowSet As New HashSet(Of Integer)(rows.Keys.Select(Function(k) CInt(k)))
        Dim colSet As New HashSet(Of Integer)()
        For Each k In cells.Keys
            rowSet.Add(CInt(k \ 100000L))
            colSet.Add(CInt(k Mod 100000L))
        Next
        For Each col In SheetDataOf(cur).Parent.Elements(Of Columns)().SelectMany(Function(cs) cs.Elements(Of Column)())
            If col.Min IsNot Nothing Then colSet.Add(CInt(col.Min.Value))
            If col.Max IsNot Nothing Then colSet.Add(CInt(col.Max.Value))
        Next
        Return New SLWorksheetStatistics(rowSet, colSet)
    End Function

    ''' <summary>Writes the whole workbook to path, the selected sheet becoming the active, selected tab.</summary>
    Public Sub SaveAs(path As String)
        Dim wb = WorkbookEl
        If wb.BookViews Is Nothing Then wb.BookViews = New BookViews()
        Dim view = wb.BookViews.GetFirstChild(Of WorkbookView)()
        If view Is Nothing Then view = New WorkbookView() : wb.BookViews.Append(view)
        view.ActiveTab = CUInt(wb.Sheets.Elements(Of Sheet)().ToList().IndexOf(cur))
        If view.FirstSheet IsNot Nothing AndAlso view.FirstSheet.Value > view.ActiveTab.Value Then view.FirstSheet = Nothing
        For Each s In Worksheets()
            Dim ws = CType(doc.WorkbookPart.GetPartById(s.Id.Value), WorksheetPart).Worksheet
            If s Is cur AndAlso ws.SheetViews Is Nothing Then ws.SheetViews = New SheetViews(New SheetView() With {.WorkbookViewId = 0UI})
            If ws.SheetViews IsNot Nothing Then
                For Each sv In ws.SheetViews.Elements(Of SheetView)()
                    sv.TabSelected = If(s Is cur, CType(True, BooleanValue), Nothing)
                Next
            End If
        Next
        doc.Save()
        doc.Dispose()
        doc = Nothing
        File.WriteAllBytes(path, mem.ToArray())
    End Sub

    ''' <summary>Drops the document; nothing is written.</summary>
    Public Sub CloseWithoutSaving()
        If doc IsNot Nothing Then doc.Dispose()
        doc = Nothing
    End Sub
End Class

''' <summary>Bounds of the used area of a worksheet; -1 indices and 0 rows when it has no cells.</summary>
Public Class SLWorksheetStatistics
    Public ReadOnly Property StartRowIndex As Integer
    Public ReadOnly Property EndRowIndex As Integer
    Public ReadOnly Property EndColumnIndex As Integer
    Public ReadOnly Property NumberOfRows As Integer

    Friend Sub New(rowSet As ICollection(Of Integer), colSet As ICollection(Of Integer))
        NumberOfRows = rowSet.Count
        StartRowIndex = If(rowSet.Count = 0, -1, rowSet.Min())
        EndRowIndex = If(rowSet.Count = 0, -1, rowSet.Max())
        EndColumnIndex = If(colSet.Count = 0, -1, colSet.Max())
    End Sub
End Class
