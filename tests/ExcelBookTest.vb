Imports System.Drawing
Imports ClosedXML.Excel

''' <summary>
''' The workbook operations that the template classes don't reach, on a copy of the RCM template.
''' </summary>
Public Class ExcelBookTest
    ''' <summary>
    ''' Each test has its own book and its own temporary copy of the RCM template, opened in the
    ''' constructor, so no test changes the file beside the program.
    ''' </summary>
    Private _book As New clsExcelBook
    Private _path As String = CopyOf("RCMTemplate.xlsx")

    Public Sub New()
        SetUpAsMain()
        _book.Open(_path)
    End Sub

    <Fact>
    Public Sub SheetsAreCopiedShownHiddenAndDeleted()
        ' The copy made under "RCM copy" is visible and holds RCM's content, with "RCM" in A1.
        _book.CopySheet("RCM", "Cover", "RCM copy")
        Assert.True(_book.IsSheetVisible("RCM copy"))
        Assert.Equal("RCM", _book.GetCellStringValue("RCM copy", 1, 1))
        _book.SheetHide("RCM copy")
        ' Copying onto a name that already exists replaces that sheet's content ("Cover" in A1)
        ' but leaves it hidden.
        _book.CopySheet("Cover", "RCM", "RCM copy")
        Assert.Equal("Cover", _book.GetCellStringValue("RCM copy", 1, 1))
        Assert.False(_book.IsSheetVisible("RCM copy"))
        _book.SheetShow("RCM copy")
        Assert.True(_book.IsSheetVisible("RCM copy"))
        _book.SheetHide("RCM")
        Assert.False(_book.IsSheetVisible("RCM"))
        ' The sheet brought in from the other workbook keeps its own name, "AssessmentReport", as
        ' the reopened book shows.
        _book.CopySheetFromFile(CopyOf("SOxOptionControl.xlsm"), "AssessmentReport", "RCM copy")
        _book.DeleteSheet("Narratives")
        _book.SelectSheet("Cover")
        ' Saving, closing and reopening with a new clsExcelBook checks that the added, deleted and
        ' selected sheets reached the file, not just memory.
        _book.save()
        _book.Close()
        _book = New clsExcelBook
        _book.Open(_path)
        Assert.True(_book.ExistSheet("RCM copy") And _book.ExistSheet("AssessmentReport"))
        Assert.False(_book.ExistSheet("Narratives"))
        Assert.Equal("AssessmentReport", _book.GetCellStringValue("AssessmentReport", 1, 1))
        _book.Close()
        ' ClosedXML reads the saved file on its own, and it shows that the sheet passed to
        ' SelectSheet became the active tab.
        Using l_saved As New XLWorkbook(_path)
            Assert.True(l_saved.Worksheet("Cover").TabActive)
        End Using
    End Sub

    <Fact>
    Public Sub RowsAndCellsAreWrittenCopiedAndCleared()
        ' A 1000-character string checks that long cell text is written and read back whole.
        Dim l_str_long As String = New String("x"c, 1000)
        ' Four values go along row 5 from column 1. GetRangeArray returns a 1-based
        ' two-dimensional array, so (1, 1) is the first cell.
        _book.SetRangeArray("RCM", 5, 1, 4, {"a", l_str_long, "c", "d"})
        Assert.Equal("a", _book.GetRangeArray("RCM", 5, 1, 5, 1)(1, 1))
        _book.CopyRowFromFile(CopyOf("ReportListTemplate.xlsx"), "Version", 1, 1, "RCM", 2)
        ' Cells read before rows are inserted or deleted are read at their new place afterwards.
        Assert.Null(_book.GetCellStringValue("RCM", 5, 1))
        ' The written row has moved from 5 to 6. Copying it to row 8 and then deleting row 3 moves
        ' both rows up one, to 5 and 7.
        _book.CopyRow("RCM", 6, 6)
        _book.PasteRow("RCM", 8)
        Assert.Equal("a", _book.GetCellStringValue("RCM", 6, 1))
        _book.DeleteRow("RCM", 3)
        Assert.Null(_book.GetCellStringValue("RCM", 6, 1))
        Assert.Equal({"Version", "1.0"}, {_book.GetCellStringValue("RCM", 2, 1), _book.GetCellStringValue("RCM", 2, 2)})
        Assert.Equal({"a", l_str_long, "d"}, {_book.GetCellStringValue("RCM", 5, 1), _book.GetCellStringValue("RCM", 5, 2), _book.GetCellStringValue("RCM", 5, 4)})
        Assert.Equal({"a", "d"}, {_book.GetCellStringValue("RCM", 7, 1), _book.GetCellStringValue("RCM", 7, 4)})
        ' The last used row is 7, the row that was pasted.
        Assert.Equal(7, _book.GetLastCellRow("RCM"))
        _book.ClearRangeContent("RCM", 5, 1, 5, 4)
        ' Clearing keeps the array's shape at rows 1 to 1 and columns 1 to 2, and each cleared
        ' cell reads as Nothing.
        Dim l_arr_cleared As Object(,) = _book.GetRangeArray("RCM", 5, 1, 5, 2)
        Assert.Equal({1, 1, 1, 2}, {l_arr_cleared.GetLowerBound(0), l_arr_cleared.GetUpperBound(0), l_arr_cleared.GetLowerBound(1), l_arr_cleared.GetUpperBound(1)})
        Assert.True(l_arr_cleared(1, 1) Is Nothing And l_arr_cleared(1, 2) Is Nothing)
        ' The accessed area starts at row 2, where the copied Version row sits, and ends at row 7,
        ' across columns 1 to 4.
        Assert.Equal({2, 7, 1, 4}, {_book.GetAccessedMinRow("RCM"), _book.GetAccessedMaxRow("RCM"), _book.GetAccessedMinColumn("RCM"), _book.GetAccessedMaxColumn("RCM")})

        ' The cell is set to text format before "007" is written, so the saved file keeps the
        ' leading zeros.
        _book.SetCellFormatChar("RCM", 9, 1)
        _book.SetCellStringValue("RCM", 9, 1, "007")
        _book.SetCellInteriorColor("RCM", 9, 2, RGB(255, 128, 0))
        _book.RangeMerge("RCM", 10, 1, 10, 3)
        _book.SetRangeBordersBlack("RCM", 11, 1)
        _book.EntireColumnHide("RCM", 1, 6, True)
        Assert.True(_book.IsEntireColumnHide("RCM", 1, 6))
        ' The colour is returned as a Double, so the RGB integer is converted before comparing.
        Assert.Equal(CDbl(RGB(255, 128, 0)), _book.GetCellInteriorColor("RCM", 9, 2))
        ' The name passed ends in .xls, yet the returned path is the original .xlsx copy, and
        ' ClosedXML reads that file.
        Dim l_str_saved As String = _book.saveAsVerUp(IO.Path.ChangeExtension(_path, ".xls"))
        _book.Close()

        Assert.Equal(_path, l_str_saved)
        Using l_saved As New XLWorkbook(l_str_saved)
            Dim l_sheet As IXLWorksheet = l_saved.Worksheet("RCM")
            Assert.Equal("007", l_sheet.Cell(9, 1).GetText())
            Assert.True(l_sheet.Range("A10:C10").IsMerged())
            Assert.Equal(XLBorderStyleValues.Thin, l_sheet.Cell(11, 1).Style.Border.BottomBorder)
            Assert.True(l_sheet.Row(2).IsHidden And Not l_sheet.Row(1).IsHidden)
        End Using
    End Sub

    <Fact>
    Public Sub SearchesFindTheCell()
        Assert.Equal(New Point(2, 1), _book.HorizontalDirectionPointSearch("ConfigSheet", 1, 1, "SpecialFlag"))
        ' When the search finds nothing from the given start, it returns Point.Empty, not an
        ' exception.
        Assert.Equal(Point.Empty, _book.HorizontalDirectionPointSearch("ConfigSheet", 3, 1, "SpecialFlag"))
        Assert.Equal(New Point(1, 3), _book.VerticalDirectionPointSearch("ConfigSheet", 1, 1, "Cover"))
        Assert.Equal(New Point(2, 5), _book.SearchColumnDataPoint("ConfigSheet", "SpecialFlag", "RC", 1))
        _book.Close()
    End Sub

    <Fact>
    Public Sub OpenAppliesTheUserCultureAndCloseTheInvariantOne()
        ' The constructor's book is closed first, because this test opens its own after changing
        ' the cultures.
        _book.Close()
        Dim l_ci_before As Globalization.CultureInfo = Windows.Forms.Application.CurrentCulture
        Try
            ' Open sets the Forms culture to the one stored by SetDefaultCultureInfo, and Close
            ' sets it to the invariant culture. Finally puts both back for later tests.
            SetDefaultCultureInfo(New Globalization.CultureInfo("ja-JP"))
            Windows.Forms.Application.CurrentCulture = Globalization.CultureInfo.InvariantCulture
            _book = New clsExcelBook
            _book.Open(_path)
            Assert.Equal("ja-JP", Windows.Forms.Application.CurrentCulture.Name)
            _book.Close()
            Assert.Equal(Globalization.CultureInfo.InvariantCulture, Windows.Forms.Application.CurrentCulture)
        Finally
            SetDefaultCultureInfo(l_ci_before)
            Windows.Forms.Application.CurrentCulture = l_ci_before
        End Try
    End Sub
End Class
