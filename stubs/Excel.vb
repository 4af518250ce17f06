' Stand-in for Microsoft Excel, which is not on these machines. CreateObject("Excel.Application")
' makes the Application below when this dll sits beside the program, and the members that
' clsExcelBook calls do their work on real .xlsx and .xlsm files through ClosedXML. Only those
' members are here.

''' <summary>
''' The Excel application. Range.Copy keeps its range here until Rows(i).Insert inserts it.
''' </summary>
<ProgId("Excel.Application")>
Public Class Application
    Public Property Visible As Boolean
    Public Property ScreenUpdating As Boolean = True
    Public Property DisplayAlerts As Boolean = True
    Public ReadOnly Property Workbooks As Workbooks
    Friend Property Clipboard As IXLRange

    Public Sub New()
        Workbooks = New Workbooks(Me)
    End Sub

    ''' <summary>
    ''' Closes the workbooks still open, without saving them.
    ''' </summary>
    Public Sub Quit()
        For Each l_book As Workbook In Workbooks.OpenBooks.ToArray()
            l_book.Close()
        Next
    End Sub
End Class

Public Class Workbooks
    Private ReadOnly _application As Application
    Friend ReadOnly OpenBooks As New List(Of Workbook)

    Friend Sub New(ByVal p_application As Application)
        _application = p_application
    End Sub

    Public Function Open(ByVal Filename As String) As Workbook
        Dim l_book As New Workbook(_application, Filename)
        OpenBooks.Add(l_book)
        Return l_book
    End Function
End Class

Public Class Workbook
    Friend ReadOnly Application As Application
    Friend ReadOnly Book As XLWorkbook
    Private _fullName As String

    Friend Sub New(ByVal p_application As Application, ByVal p_str_fileName As String)
        Application = p_application
        _fullName = IO.Path.GetFullPath(p_str_fileName)
        Book = New XLWorkbook(_fullName)
    End Sub

    Public ReadOnly Property FullName As String
        Get
            Return _fullName
        End Get
    End Property

    Public ReadOnly Property Worksheets As Sheets
        Get
            Return New Sheets(Me)
        End Get
    End Property

    ''' <summary>
    ''' A macro-enabled workbook keeps its VBA project in the part xl/vbaProject.bin.
    ''' </summary>
    Public ReadOnly Property HasVBProject As Boolean
        Get
            Using l_zip As IO.Compression.ZipArchive = IO.Compression.ZipFile.OpenRead(_fullName)
                Return l_zip.GetEntry("xl/vbaProject.bin") IsNot Nothing
            End Using
        End Get
    End Property

    Public Sub Save()
        Book.SaveAs(_fullName)
    End Sub

    ''' <summary>
    ''' ClosedXML writes the type that the extension names: FileFormat 51 goes with .xlsx and 52
    ''' with .xlsm, as saveAsVerUp passes them.
    ''' </summary>
    Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing)
        Book.SaveAs(Filename)
        _fullName = IO.Path.GetFullPath(Filename)
    End Sub

    ''' <summary>
    ''' Closes without saving, as Excel does with alerts off.
    ''' </summary>
    Public Sub Close()
        Book.Dispose()
        Application.Workbooks.OpenBooks.Remove(Me)
    End Sub
End Class

Public Class Sheets
    Private ReadOnly _workbook As Workbook

    Friend Sub New(ByVal p_workbook As Workbook)
        _workbook = p_workbook
    End Sub

    ''' <summary>
    ''' A sheet by name or by 1-based position; an unknown one throws COMException, as Excel does.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
        Get
            Dim l_sheet As IXLWorksheet = Nothing
            If TypeOf Index Is String Then
                _workbook.Book.TryGetWorksheet(CStr(Index), l_sheet)
            ElseIf CInt(Index) >= 1 AndAlso CInt(Index) <= _workbook.Book.Worksheets.Count Then
                l_sheet = _workbook.Book.Worksheet(CInt(Index))
            End If
            If l_sheet Is Nothing Then
                Throw New COMException("Subscript out of range", &H8002000B)
            End If
            Return New Worksheet(_workbook.Application, l_sheet)
        End Get
    End Property
End Class

Public Class Worksheet
    Private ReadOnly _application As Application
    Friend ReadOnly Sheet As IXLWorksheet

    Friend Sub New(ByVal p_application As Application, ByVal p_sheet As IXLWorksheet)
        _application = p_application
        Sheet = p_sheet
    End Sub

    Public Property Name As String
        Get
            Return Sheet.Name
        End Get
        Set(ByVal value As String)
            Sheet.Name = value
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return Sheet.Visibility = XLWorksheetVisibility.Visible
        End Get
        Set(ByVal value As Boolean)
            Sheet.Visibility = If(value, XLWorksheetVisibility.Visible, XLWorksheetVisibility.Hidden)
        End Set
    End Property

    Public ReadOnly Property Index As Integer
        Get
            Return Sheet.Position
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(_application, Sheet.Range(1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber))
        End Get
    End Property

    Public Function Range(ByVal Cell1 As String) As Range
        Return New Range(_application, Sheet.Range(Cell1))
    End Function

    Public ReadOnly Property Rows(ByVal RowIndex As Integer) As Range
        Get
            Return New Range(_application, Sheet.Row(RowIndex).AsRange())
        End Get
    End Property

    ''' <summary>
    ''' Copies the sheet after another one, in its workbook; a name that is taken there gets
    ''' " (2)", " (3)"... as in Excel. The copy keeps the visibility of this sheet.
    ''' </summary>
    Public Sub Copy(ByVal After As Worksheet)
        Dim l_book As XLWorkbook = After.Sheet.Workbook
        Dim l_str_name As String = Sheet.Name
        Dim l_int_copy As Integer = 1
        Do While l_book.Worksheets.Contains(l_str_name)
            l_int_copy += 1
            l_str_name = Sheet.Name & " (" & l_int_copy & ")"
        Loop
        Sheet.CopyTo(l_book, l_str_name, After.Sheet.Position + 1).Visibility = Sheet.Visibility
    End Sub

    Public Sub Delete()
        Sheet.Delete()
    End Sub

    Public Sub Protect(ByVal Password As String)
        Sheet.Protect(Password)
    End Sub

    ''' <summary>
    ''' A wrong password throws COMException, as in Excel.
    ''' </summary>
    Public Sub Unprotect(ByVal Password As String)
        Try
            Sheet.Unprotect(Password)
        Catch ex As ArgumentException
            Throw New COMException(ex.Message, &H800A03EC)
        End Try
    End Sub

    Public Sub [Select]()
        Sheet.SetTabActive()
    End Sub
End Class

Public Class Range
    Private ReadOnly _application As Application
    Private ReadOnly _range As IXLRange

    Friend Sub New(ByVal p_application As Application, ByVal p_range As IXLRange)
        _application = p_application
        _range = p_range
    End Sub

    ''' <summary>
    ''' The cell at a row and column counted from the top left of this range.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
        Get
            Return New Range(_application, _range.Cell(RowIndex, ColumnIndex).AsRange())
        End Get
    End Property

    ''' <summary>
    ''' The rectangle from the top left of Cell1 to the bottom right of Cell2.
    ''' </summary>
    Public Function Range(ByVal Cell1 As Range, ByVal Cell2 As Range) As Range
        Return New Range(_application, _range.Worksheet.Range(Cell1._range.FirstCell(), Cell2._range.LastCell()))
    End Function

    ''' <summary>
    ''' One cell gives its value; more cells give a 1-based Object(,). A 1-D array is written across
    ''' the first row, anything else into every cell. Text is stored as a number when it reads as
    ''' one and the cell is not formatted as text ("@"), as Excel does. Locked cells of a protected
    ''' sheet refuse the write with COMException.
    ''' </summary>
    Public Property Value As Object
        Get
            If _range.RowCount() = 1 AndAlso _range.ColumnCount() = 1 Then
                Return zToObject(_range.FirstCell().Value)
            End If
            Dim l_arr_values As Array = Array.CreateInstance(GetType(Object), {_range.RowCount(), _range.ColumnCount()}, {1, 1})
            For Each l_cell As IXLCell In _range.Cells()
                l_arr_values.SetValue(zToObject(l_cell.Value), l_cell.Address.RowNumber - _range.RangeAddress.FirstAddress.RowNumber + 1,
                                      l_cell.Address.ColumnNumber - _range.RangeAddress.FirstAddress.ColumnNumber + 1)
            Next
            Return l_arr_values
        End Get
        Set(ByVal value As Object)
            If _range.Worksheet.IsProtected AndAlso _range.FirstCell().Style.Protection.Locked Then
                Throw New COMException("The cell that you are trying to change is on a protected sheet.", &H800A03EC)
            End If
            Dim l_arr_values As Array = TryCast(value, Array)
            If l_arr_values IsNot Nothing AndAlso l_arr_values.Rank = 1 Then
                For i As Integer = 0 To Math.Min(l_arr_values.Length, _range.ColumnCount()) - 1
                    zSetCell(_range.Cell(1, i + 1), l_arr_values.GetValue(l_arr_values.GetLowerBound(0) + i))
                Next
            Else
                For Each l_cell As IXLCell In _range.Cells()
                    zSetCell(l_cell, value)
                Next
            End If
        End Set
    End Property

    Private Shared Function zToObject(ByVal p_value As XLCellValue) As Object
        Select Case p_value.Type
            Case XLDataType.Blank
                Return Nothing
            Case XLDataType.Text
                Return p_value.GetText()
            Case XLDataType.Boolean
                Return p_value.GetBoolean()
            Case XLDataType.DateTime
                Return p_value.GetDateTime()
            Case XLDataType.Error
                Return p_value.ToString()
            Case Else
                Return p_value.GetUnifiedNumber()
        End Select
    End Function

    Private Shared Sub zSetCell(ByVal p_cell As IXLCell, ByVal p_value As Object)
        Dim l_dbl_number As Double
        If TypeOf p_value Is String AndAlso p_cell.Style.NumberFormat.Format <> "@" AndAlso
            Double.TryParse(CStr(p_value), Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, l_dbl_number) Then
            p_value = l_dbl_number
        End If
        p_cell.Value = XLCellValue.FromObject(p_value, Globalization.CultureInfo.CurrentCulture)
    End Sub

    Public ReadOnly Property Interior As Interior
        Get
            Return New Interior(_range)
        End Get
    End Property

    Public WriteOnly Property NumberFormatLocal As String
        Set(ByVal value As String)
            _range.Style.NumberFormat.Format = value
        End Set
    End Property

    ''' <summary>
    ''' 7 left, 8 top, 9 bottom, 10 right edge of the range.
    ''' </summary>
    Public ReadOnly Property Borders(ByVal Index As Integer) As Border
        Get
            Return New Border(_range, Index)
        End Get
    End Property

    Public ReadOnly Property EntireColumn As Range
        Get
            Return New Range(_application, _range.Worksheet.Range(1, _range.RangeAddress.FirstAddress.ColumnNumber,
                                                                  XLHelper.MaxRowNumber, _range.RangeAddress.LastAddress.ColumnNumber))
        End Get
    End Property

    Public ReadOnly Property EntireRow As Range
        Get
            Return New Range(_application, _range.Worksheet.Range(_range.RangeAddress.FirstAddress.RowNumber, 1,
                                                                  _range.RangeAddress.LastAddress.RowNumber, XLHelper.MaxColumnNumber))
        End Get
    End Property

    ''' <summary>
    ''' Whether the columns of an entire-column range, or else the rows of the range, are hidden.
    ''' </summary>
    Public Property Hidden As Boolean
        Get
            If _range.RowCount() = XLHelper.MaxRowNumber Then
                Return _range.Worksheet.Column(_range.RangeAddress.FirstAddress.ColumnNumber).IsHidden
            End If
            Return _range.Worksheet.Row(_range.RangeAddress.FirstAddress.RowNumber).IsHidden
        End Get
        Set(ByVal value As Boolean)
            If _range.RowCount() = XLHelper.MaxRowNumber Then
                Dim l_columns As IXLColumns = _range.Worksheet.Columns(_range.RangeAddress.FirstAddress.ColumnNumber, _range.RangeAddress.LastAddress.ColumnNumber)
                If value Then l_columns.Hide() Else l_columns.Unhide()
            Else
                Dim l_rows As IXLRows = _range.Worksheet.Rows(_range.RangeAddress.FirstAddress.RowNumber, _range.RangeAddress.LastAddress.RowNumber)
                If value Then l_rows.Hide() Else l_rows.Unhide()
            End If
        End Set
    End Property

    Public WriteOnly Property MergeCells As Boolean
        Set(ByVal value As Boolean)
            If value Then _range.Merge() Else _range.Unmerge()
        End Set
    End Property

    Public Sub ClearContents()
        _range.Clear(XLClearOptions.Contents)
    End Sub

    Public Sub Copy()
        _application.Clipboard = _range
    End Sub

    ''' <summary>
    ''' Inserts rows above this range, shifting the rest down: as many as the copied range has,
    ''' filled with its cells, or else as many as this range has, empty.
    ''' </summary>
    Public Sub Insert(Optional ByVal Shift As Object = Nothing)
        Dim l_clip As IXLRange = _application.Clipboard
        Dim l_int_row As Integer = _range.RangeAddress.FirstAddress.RowNumber
        _range.Worksheet.Row(l_int_row).InsertRowsAbove(If(l_clip Is Nothing, _range.RowCount(), l_clip.RowCount()))
        If l_clip IsNot Nothing Then
            l_clip.CopyTo(_range.Worksheet.Cell(l_int_row, l_clip.RangeAddress.FirstAddress.ColumnNumber))
        End If
    End Sub

    Public Sub Delete()
        _range.Delete(XLShiftDeletedCells.ShiftCellsUp)
    End Sub

    Public ReadOnly Property Row As Integer
        Get
            Return _range.RangeAddress.FirstAddress.RowNumber
        End Get
    End Property

    ''' <summary>
    ''' Type 11 (xlCellTypeLastCell): the cell at the last used row and column of the sheet, A1 for
    ''' an empty sheet. No other type is done here.
    ''' </summary>
    Public Function SpecialCells(ByVal Type As Integer) As Range
        If Type <> 11 Then
            Throw New COMException("No cells were found.", &H800A03EC)
        End If
        Dim l_row As IXLRow = _range.Worksheet.LastRowUsed(XLCellsUsedOptions.All)
        Dim l_column As IXLColumn = _range.Worksheet.LastColumnUsed(XLCellsUsedOptions.All)
        Return New Range(_application, _range.Worksheet.Cell(If(l_row Is Nothing, 1, l_row.RowNumber()),
                                                            If(l_column Is Nothing, 1, l_column.ColumnNumber())).AsRange())
    End Function
End Class

Public Class Interior
    Private ReadOnly _range As IXLRange

    Friend Sub New(ByVal p_range As IXLRange)
        _range = p_range
    End Sub

    ''' <summary>
    ''' The fill colour as Excel gives it, red + green * 256 + blue * 65536; white when unfilled.
    ''' </summary>
    Public Property Color As Object
        Get
            Dim l_fill As IXLFill = _range.FirstCell().Style.Fill
            If l_fill.PatternType = XLFillPatternValues.None Then
                Return 16777215.0
            End If
            Dim l_color As Drawing.Color = l_fill.BackgroundColor.Color
            Return CDbl(l_color.R + l_color.G * 256 + l_color.B * 65536)
        End Get
        Set(ByVal value As Object)
            Dim l_int_color As Integer = CInt(value)
            _range.Style.Fill.BackgroundColor = XLColor.FromArgb(l_int_color And &HFF, (l_int_color >> 8) And &HFF, (l_int_color >> 16) And &HFF)
        End Set
    End Property
End Class

Public Class Border
    Private ReadOnly _range As IXLRange
    Private ReadOnly _index As Integer

    Friend Sub New(ByVal p_range As IXLRange, ByVal p_index As Integer)
        _range = p_range
        _index = p_index
    End Sub

    ''' <summary>
    ''' 1 (xlContinuous) draws a thin line, -4142 (xlLineStyleNone) removes it.
    ''' </summary>
    Public WriteOnly Property LineStyle As Integer
        Set(ByVal value As Integer)
            zSet(If(value = -4142, XLBorderStyleValues.None, XLBorderStyleValues.Thin), Nothing)
        End Set
    End Property

    ''' <summary>
    ''' 1 hairline, 2 thin, -4138 medium, 4 thick.
    ''' </summary>
    Public WriteOnly Property Weight As Integer
        Set(ByVal value As Integer)
            Select Case value
                Case 1
                    zSet(XLBorderStyleValues.Hair, Nothing)
                Case -4138
                    zSet(XLBorderStyleValues.Medium, Nothing)
                Case 4
                    zSet(XLBorderStyleValues.Thick, Nothing)
                Case Else
                    zSet(XLBorderStyleValues.Thin, Nothing)
            End Select
        End Set
    End Property

    Public WriteOnly Property Color As Integer
        Set(ByVal value As Integer)
            zSet(Nothing, XLColor.FromArgb(value And &HFF, (value >> 8) And &HFF, (value >> 16) And &HFF))
        End Set
    End Property

    ''' <summary>
    ''' Sets the line style or the colour of this edge; Nothing leaves it as it is.
    ''' </summary>
    Private Sub zSet(ByVal p_style As XLBorderStyleValues?, ByVal p_color As XLColor)
        Select Case _index
            Case 7
                Dim l_border As IXLBorder = _range.FirstColumn().Style.Border
                l_border.LeftBorder = If(p_style, l_border.LeftBorder)
                l_border.LeftBorderColor = If(p_color, l_border.LeftBorderColor)
            Case 8
                Dim l_border As IXLBorder = _range.FirstRow().Style.Border
                l_border.TopBorder = If(p_style, l_border.TopBorder)
                l_border.TopBorderColor = If(p_color, l_border.TopBorderColor)
            Case 9
                Dim l_border As IXLBorder = _range.LastRow().Style.Border
                l_border.BottomBorder = If(p_style, l_border.BottomBorder)
                l_border.BottomBorderColor = If(p_color, l_border.BottomBorderColor)
            Case Else
                Dim l_border As IXLBorder = _range.LastColumn().Style.Border
                l_border.RightBorder = If(p_style, l_border.RightBorder)
                l_border.RightBorderColor = If(p_color, l_border.RightBorderColor)
        End Select
    End Sub
End Class
