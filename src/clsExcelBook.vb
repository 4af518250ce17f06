' Wraps one Excel workbook driven by late-bound COM automation. Open starts an Excel instance,
' opens the file and keeps the application, Workbooks, workbook and Worksheets objects in fields.
' Close releases every cached COM object, closes the book, quits Excel and forces garbage
' collection. Between those two calls, sheet, Cells and Range objects are fetched on demand and
' kept in hashtables keyed by sheet name or coordinates, so repeated reads and writes reuse the
' same COM objects. Every single-cell lookup also widens a per-sheet record of the rows and
' columns touched, and calls that move or delete cells drop the affected sheet's cached ranges.
Imports System.Runtime.InteropServices
Public Class clsExcelBook
    ''' <summary>
    ''' Excel application created by Open. Close quits it and releases it last, after the workbook
    ''' objects that belong to it.
    ''' </summary>
    Private _ExcelApplication As Object
    ''' <summary>
    ''' Workbooks collection of that application. CopySheetFromFile and CopyRowFromFile open their
    ''' source files through it, so those files load into the same Excel instance.
    ''' </summary>
    Private _excelBooks As Object
    ''' <summary>
    ''' The workbook opened by Open. save and saveAsVerUp write it, and Close closes it.
    ''' </summary>
    Private _excelBook As Object
    ''' <summary>
    ''' Worksheets of that workbook. zGetSheet resolves names against it, and CopySheet indexes into
    ''' it by position.
    ''' </summary>
    Private _excelSheets As Object
    ''' <summary>
    ''' Length limit used by SetRangeArray. A string longer than this is left out of the bulk array
    ''' write and written into its own cell afterwards.
    ''' </summary>
    Private _arrayMaxLength As Integer = 900
    ''' <summary>
    ''' Sheet objects keyed by sheet name. zGetSheet, CopySheet and CopySheetFromFile fill it, and
    ''' DeleteSheet and CopySheet remove the entries of deleted sheets.
    ''' </summary>
    Private _excelSheetHash As New System.Collections.Hashtable
    ''' <summary>
    ''' Cells object of each sheet keyed by sheet name, created by either zGetRange overload on its
    ''' first use for that sheet.
    ''' </summary>
    Private _excelCellsHash As New System.Collections.Hashtable
    ''' <summary>
    ''' Range objects keyed by sheet name and coordinates, for single cells and rectangles.
    ''' zClearSheetCache finds a sheet's entries by the sheet-name prefix.
    ''' </summary>
    Private _excelRangeHash As New System.Collections.Hashtable
    ''' <summary>
    ''' Per sheet name, an inner Hashtable holding the smallest and largest row and column passed to
    ''' the single-cell zGetRange. It is never cleared, not even by Close.
    ''' </summary>
    Private _AccessedDataHash As New System.Collections.Hashtable

    ''' <summary>
    ''' Keys of those inner tables. The row pair and the column pair live in the same table for a
    ''' sheet.
    ''' </summary>
    Private MIN_ROW As String = "minRow"
    Private MAX_ROW As String = "maxRow"
    Private MIN_COLUMN As String = "minColumn"
    Private MAX_COLUMN As String = "maxColumn"
    ''' <summary>
    ''' Shift direction passed to Range.Insert in PasteRow.
    ''' </summary>
    Private xlDown As Integer = -4121

    ''' <summary>
    ''' Set when Open replaced the application culture. Close resets the culture to invariant only
    ''' when this is True.
    ''' </summary>
    Private _LangSettingNeccesary As Boolean

#Region "EnumExcelFileFormat"

    ''' <summary>
    ''' Values passed as FileFormat to Workbook.SaveAs. saveAsVerUp uses OpenXMLWorkbook and
    ''' OpenXMLWorkbookMacroEnabled.
    ''' </summary>
    Public Enum ExcelFileFormat
        ''' <summary>
        ''' 標準ブック
        ''' </summary>
        ''' <remarks></remarks>
        Regular = 0
        ''' <summary>
        ''' Excelマクロ無し
        ''' </summary>
        ''' <remarks></remarks>
        OpenXMLWorkbook = 51

        ''' <summary>
        ''' Excelマクロ付
        ''' </summary>
        ''' <remarks></remarks>
        OpenXMLWorkbookMacroEnabled = 52

        ''' <summary>
        ''' Excel 2003ブック
        ''' </summary>
        ''' <remarks></remarks>
        Excel8 = 56
    End Enum

#End Region


#Region "enum Borders"
    ''' <summary>
    ''' Border indices passed to Range.Borders by SetRangeBordersBlack, one for each side of a cell.
    ''' </summary>
    Public Enum rangeBorders
        left = 7
        top = 8
        bottom = 9
        right = 10
    End Enum
#End Region

    Public Sub CopySheetFromFile(ByVal p_str_filePath As String, _
                                       ByVal p_str_sourceSheetName As String, _
                                       ByVal p_str_after As String)
        ' Opens another file through this instance's Workbooks and copies one of its sheets into
        ' this workbook after the sheet p_str_after. The copy is then cached under the source
        ' sheet's name. Each COM object has its own Try/Finally, so it is released even when a
        ' later step throws. The source workbook is closed before its wrapper is released.
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lExcelAfter As Object
        Dim lExcelCopy_obj As Object
        Dim lExcelBook_obj As Object = Nothing
        Dim lExcelSheet_obj As Object = Nothing
        Dim lExcelSheets As Object = Nothing


        Try
            lExcelBook_obj = _excelBooks.open(p_str_filePath)
            Try
                lExcelSheets = lExcelBook_obj.Worksheets
                Try
                    lExcelSheet_obj = lExcelSheets.item(p_str_sourceSheetName)

                    ' Resolved through the sheet cache, so the anchor must be a sheet of this
                    ' workbook and not of the file just opened.
                    lExcelAfter = zGetSheet(p_str_after)

                    'シート移動
                    lExcelSheet_obj.copy(after:=lExcelAfter)

                    ' The copy is looked up in this workbook's Worksheets by the source sheet's
                    ' name. Hashtable.Add below throws if that name is already a key in the sheet
                    ' cache.
                    lExcelCopy_obj = _excelSheets.item(lExcelSheet_obj.name)

                    '保持
                    _excelSheetHash.Add(lExcelSheet_obj.name, lExcelCopy_obj)
                Finally
                    ' Only source-side objects are released here. The cached copy stays alive in
                    ' _excelSheetHash until Close.
                    If lExcelSheet_obj IsNot Nothing Then
                        zComObjectRelease(lExcelSheet_obj)
                    End If
                End Try
            Finally
                If lExcelSheets IsNot Nothing Then
                    zComObjectRelease(lExcelSheets)
                End If
            End Try

        Finally
            If lExcelBook_obj IsNot Nothing Then
                Try
                    ' Close runs in the Finally, so the source workbook does not stay open in the
                    ' shared Excel instance when the copy fails.
                    lExcelBook_obj.close()
                Finally
                    If lExcelBook_obj IsNot Nothing Then
                        zComObjectRelease(lExcelBook_obj)
                    End If
                End Try

            End If
        End Try
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub

    ''' <summary>
    ''' 対象のシートを選択
    ''' </summary>
    ''' <param name="p_str_sheetName">選択対象のシート名</param>
    ''' <remarks></remarks>
    Public Sub SelectSheet(ByVal p_str_sheetName As String)
        ' zGetSheet returns Nothing for an unknown name, so the late-bound Select then throws
        ' instead of doing nothing.
        zGetSheet(p_str_sheetName).select()
    End Sub


    ''' <summary>
    ''' 点検したデータの内最大行を取得する
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccessedMaxRow(ByVal p_str_sheetName As String) As Integer
        ' Returns 0 when no row has been recorded for the sheet. Rows visited by the search
        ' functions count too, because they read cells through the same single-cell lookup.
        Dim lInt_maxRow As Integer = 0
        Dim lHash_maxRow As Hashtable
        If _AccessedDataHash.Contains(p_str_sheetName) Then
            lHash_maxRow = _AccessedDataHash(p_str_sheetName)
            If lHash_maxRow.Contains(MAX_ROW) Then
                lInt_maxRow = lHash_maxRow(MAX_ROW)
            End If
        End If
        Return lInt_maxRow
    End Function

    ''' <summary>
    ''' シート保護
    ''' </summary>
    ''' <param name="p_str_sheetName">保護したいシート</param>
    ''' <param name="p_str_pwd">パスワード</param>
    Public Sub SheetProtect(ByVal p_str_sheetName As String, ByVal p_str_pwd As String)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        ' A missing sheet yields Nothing here, and the Protect call then throws. The password is
        ' handed to Excel unchanged.
        Dim lObj_targetSheet As Object = zGetSheet(p_str_sheetName)

        lObj_targetSheet.protect(p_str_pwd)
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub

    ''' <summary>
    ''' シート解除
    ''' </summary>
    ''' <param name="p_str_sheetName">解除したいシート</param>
    ''' <param name="p_str_pwd">パスワード</param>
    Public Sub SheetUnprotect(ByVal p_str_sheetName As String, ByVal p_str_pwd As String)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lObj_targetSheet As Object = zGetSheet(p_str_sheetName)
        ' Excel raises an error for a wrong password, and that error is not caught here.
        lObj_targetSheet.unprotect(p_str_pwd)
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub

    ''' <summary>
    ''' 点検したデータの内最小行を取得する
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccessedMinRow(ByVal p_str_sheetName As String) As Integer
        ' Example: after cells in rows 4, 2 and 7 of a sheet have been read, this returns 2 and
        ' GetAccessedMaxRow returns 7.
        Dim lInt_minRow As Integer = 0
        Dim lHash_minRow As Hashtable
        If _AccessedDataHash.Contains(p_str_sheetName) Then
            lHash_minRow = _AccessedDataHash(p_str_sheetName)
            If lHash_minRow.Contains(MIN_ROW) Then
                lInt_minRow = lHash_minRow(MIN_ROW)
            End If
        End If
        Return lInt_minRow
    End Function
    ''' <summary>
    ''' 点検したデータの内最大列を取得する
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccessedMaxColumn(ByVal p_str_sheetName As String) As Integer
        ' A horizontal search that finds nothing visits every column up to 256, so afterwards this
        ' returns 256 for that sheet.
        Dim lInt_maxColumn As Integer = 0
        Dim lHash_maxColumn As Hashtable
        If _AccessedDataHash.Contains(p_str_sheetName) Then
            lHash_maxColumn = _AccessedDataHash(p_str_sheetName)
            If lHash_maxColumn.Contains(MAX_COLUMN) Then
                lInt_maxColumn = lHash_maxColumn(MAX_COLUMN)
            End If
        End If
        Return lInt_maxColumn
    End Function

    ''' <summary>
    ''' 点検したデータの内最小列を取得する
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccessedMinColumn(ByVal p_str_sheetName As String) As Integer
        ' Returns 0 until some column has been recorded for the sheet.
        Dim lInt_minColumn As Integer = 0
        Dim lHash_minColumn As Hashtable
        If _AccessedDataHash.Contains(p_str_sheetName) Then
            lHash_minColumn = _AccessedDataHash(p_str_sheetName)
            If lHash_minColumn.Contains(MIN_COLUMN) Then
                lInt_minColumn = lHash_minColumn(MIN_COLUMN)
            End If
        End If
        Return lInt_minColumn
    End Function

    ''' <summary>
    ''' エクセル開く
    ''' </summary>
    ''' <param name="p_str_excelPath">エクセルパス</param>
    ''' <remarks></remarks>
    Friend Function Open(ByVal p_str_excelPath As String, Optional ByVal p_bool_visible As Boolean = False, Optional ByVal p_bool_displayAllert As Boolean = False, Optional ByVal p_bl_langset As Boolean = True) As Boolean
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        ' With p_bl_langset True, the application culture is replaced before Excel starts, and the
        ' flag makes Close reset it later. With False, neither method touches the culture.
        If p_bl_langset Then
            'カルチャー設定取得(日本語環境が必要なため)
            Windows.Forms.Application.CurrentCulture = GetDefaultCultureInfo()
            _LangSettingNeccesary = True

        End If

        Dim lObj_excelApplication As Object
        Try
            ' CreateObject starts a new Excel process through its ProgID. Any failure is logged
            ' and rethrown as clsExcelException, with a message looked up by key.
            lObj_excelApplication = CreateObject("Excel.Application")
        Catch ex As Exception
            clsLogger.getInstance.WritLog(ex.ToString, clsLogger.logMode._error)
            Throw New clsExcelException(GetMessage("clsExcelBook_excelNotResponse", Nothing))
        End Try
        '表示を早くする
        lObj_excelApplication.ScreenUpdating = False
        ' Visible and DisplayAlerts come from the optional arguments, and both default to False.
        lObj_excelApplication.Visible = p_bool_visible
        lObj_excelApplication.DisplayAlerts = p_bool_displayAllert

        Dim lObj_excelBooks As Object = lObj_excelApplication.Workbooks
        ' A failure here propagates unchanged, before any field of the instance has been set.
        Dim lObj_excelBook As Object = lObj_excelBooks.Open(p_str_excelPath)

        ' Reading Worksheets is tried up to six times, with i running from 0 to 5. Each
        ' COMException is followed by a 100 ms sleep, and the sixth failure is rethrown. Example:
        ' three failures and then a success cost about 300 ms. A Nothing result without an
        ' exception retries at once, without sleeping.
        Dim i As Integer = 0
        Dim lObj_excelSheets As Object
        Do
            Try
                lObj_excelSheets = lObj_excelBook.Worksheets
                If lObj_excelSheets IsNot Nothing Then
                    Exit Do
                End If

            Catch e As System.Runtime.InteropServices.COMException
                Threading.Thread.Sleep(100)
                If i = 5 Then
                    Throw e
                End If
            End Try
            i += 1
        Loop While i <= 5

        ' The fields are assigned only after every step has succeeded, so a failed Open leaves the
        ' earlier field values as they were.
        _ExcelApplication = lObj_excelApplication
        _excelBooks = lObj_excelBooks
        _excelBook = lObj_excelBook
        _excelSheets = lObj_excelSheets
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return True
    End Function

    ''' <summary>
    ''' PrivteメンバーExcelApplicationの取得
    ''' </summary>
    ''' <returns>成功時:ExcelApplication</returns>
    ''' <remarks></remarks>
    Private Function zGetExcelApplication() As Object
        Return _ExcelApplication
    End Function
    ''' <summary>
    ''' PrivateメンバーExcelSheetsの取得
    ''' </summary>
    ''' <returns>成功時:ExcelSheets</returns>
    ''' <remarks></remarks>
    Private Function zGetWorkSheets() As Object
        Return _excelSheets
    End Function
    ''' <summary>
    ''' エクセル閉じる
    ''' </summary>
    ''' <returns>成功時：True</returns>
    ''' <remarks>失敗時：False</remarks>
    Friend Function Close() As Boolean
        ' Releases in dependency order: cached ranges, Cells objects and sheets first, then
        ' Worksheets, then the workbook after closing it, then Workbooks, and last the application
        ' after Quit.
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lBool_ret As Boolean = True

        ' The caches are walked in this order, so objects derived from a sheet are released before
        ' the sheet object itself.
        Dim lary_cache As New ArrayList
        lary_cache.Add(_excelRangeHash)
        lary_cache.Add(_excelCellsHash)
        lary_cache.Add(_excelSheetHash)
        For i As Integer = 0 To lary_cache.Count - 1
            Dim lHash As Hashtable = lary_cache.Item(i)
            ' lBool_ret is overwritten by each release, so it ends up holding only the result of
            ' the last release in these loops.
            For i2 As Integer = 0 To lHash.Count - 1
                Dim lEnu As System.Collections.IDictionaryEnumerator = lHash.GetEnumerator
                Do While lEnu.MoveNext
                    lBool_ret = zComObjectRelease(lEnu.Value)
                Loop
            Next
        Next
        If _excelSheets IsNot Nothing Then
            zComObjectRelease(_excelSheets)
        End If


        ' The workbook is closed inside Try, so the releases in Finally still run when Excel
        ' raises an error on close.
        Try
            'ブックの解放
            If _excelBook IsNot Nothing Then
                _excelBook.Close()
            End If
        Finally
            If _excelBook IsNot Nothing Then
                zComObjectRelease(_excelBook)


            End If
            If _excelBooks IsNot Nothing Then
                zComObjectRelease(_excelBooks)

            End If

            'Excelのアプリケーションの解放
            If _ExcelApplication IsNot Nothing Then
                Try
                    ' Alerts are switched back on just before Quit. The inner Finally releases the
                    ' application object even when Quit throws.
                    _ExcelApplication.DisplayAlerts = True
                    _ExcelApplication.Quit()
                Finally
                    zComObjectRelease(_ExcelApplication)
                    If _LangSettingNeccesary Then
                        'カルチャーインバリアント指定
                        Windows.Forms.Application.CurrentCulture = Globalization.CultureInfo.InvariantCulture
                    End If

                End Try
            End If
        End Try

        _excelSheets = Nothing
        _excelBook = Nothing
        _excelBooks = Nothing
        _ExcelApplication = Nothing

        ' Collecting twice around WaitForPendingFinalizers lets any runtime callable wrappers
        ' still held only by unreachable .NET objects be finalized, so the Excel process can end.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

        Return lBool_ret

    End Function
    ''' <summary>
    ''' 指定のオブジェクトの解放
    ''' </summary>
    ''' <param name="p_obj">オブジェクト</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function zComObjectRelease(ByRef p_obj As Object) As Boolean
        ' FinalReleaseComObject drops the wrapper's reference count to zero in one call. Through
        ' the ByRef parameter, the caller's variable or field is set to Nothing in Finally, even
        ' when the release throws. Nothing and non-COM values are skipped and count as success.
        ' False is returned only when the returned count is above zero.
        Dim ret As Integer
        Dim retVal As Boolean = True
        Try
            If p_obj IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(p_obj) Then
                ret = System.Runtime.InteropServices.Marshal.FinalReleaseComObject(p_obj)
                If ret <> 0 Then
                    ' A nonzero count also shows a message box, which blocks the calling thread
                    ' until the user closes it.
                    MessageBox.Show("解放エラー")
                End If
            End If
        Finally
            p_obj = Nothing
        End Try

        If ret > 0 Then
            retVal = False
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Releases and drops the cached Cells object and ranges of a sheet whose rows moved or which
    ''' was deleted, so that later calls get them afresh.
    ''' </summary>
    ''' <param name="p_str_sheetName">シート名</param>
    Private Sub zClearSheetCache(ByVal p_str_sheetName As String)
        ' Keys are copied into a new ArrayList first, because removing entries from a Hashtable
        ' while enumerating its Keys throws. Example: for sheet Data, the keys Data_3_2 and
        ' Data_1_1_4_5 are both released and removed.
        For Each lStr_key As String In New ArrayList(_excelRangeHash.Keys)
            If lStr_key.StartsWith(p_str_sheetName & "_") Then
                zComObjectRelease(_excelRangeHash(lStr_key))
                _excelRangeHash.Remove(lStr_key)
            End If
        Next
        ' A sheet with no cached Cells object gives Nothing here, which the release skips, and
        ' Remove of a missing key does nothing. The accessed row and column record in
        ' _AccessedDataHash is kept.
        zComObjectRelease(_excelCellsHash(p_str_sheetName))
        _excelCellsHash.Remove(p_str_sheetName)
    End Sub
#Region "相対参照Sheet取得"
    ''' <summary>
    ''' Sheetの取得
    ''' </summary>
    ''' <param name="p_str_sheetName">取得sheet名</param>
    ''' <returns>失敗時：Nothing 成功時sheetオブジェクト</returns>
    ''' <remarks></remarks>
    Private Function zGetSheet(ByVal p_str_sheetName As String) As Object
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        ' On a cache hit, the stored object is returned without asking Excel. Otherwise the name
        ' is resolved against the workbook's Worksheets and stored.
        Dim lObj_sheet As Object = zGetSheetFromPrivateHash(p_str_sheetName)
        If lObj_sheet Is Nothing Then
            Try
                lObj_sheet = _excelSheets.Item(p_str_sheetName)
                _excelSheetHash.Add(p_str_sheetName, lObj_sheet)
            Catch ex As COMException
                lObj_sheet = Nothing
            End Try
        End If

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

        Return lObj_sheet
    End Function

    ''' <summary>
    ''' シートハッシュからシートの取得
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <returns>成功時:Sheetオブジェクト 失敗時:Nothing</returns>
    ''' <remarks></remarks>
    Private Function zGetSheetFromPrivateHash(ByVal p_str_sheetName As String) As Object
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lObj_sheet As Object = Nothing
        ' Contains is checked first because indexing a Hashtable with a missing key returns
        ' Nothing rather than throwing.
        If _excelSheetHash.Contains(p_str_sheetName) Then
            Try
                lObj_sheet = _excelSheetHash.Item(p_str_sheetName)
            Catch ex As Exception
                lObj_sheet = Nothing
            End Try
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return lObj_sheet
    End Function
#End Region

#Region "シート存在確認"
    ''' <summary>
    ''' シート存在の確認
    ''' </summary>
    ''' <param name="p_str_sheetName">シート名</param>
    ''' <returns>存在する：True 存在しない：False</returns>
    ''' <remarks></remarks>
    Friend Function ExistSheet(ByVal p_str_sheetName As String) As Boolean
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lBool_retval As Boolean = False
        ' Existence is decided by zGetSheet, so a successful check also leaves the sheet object in
        ' the cache.
        If zGetSheet(p_str_sheetName) IsNot Nothing Then
            lBool_retval = True
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return lBool_retval
    End Function
#End Region

    ''' <summary>
    ''' シートが非表示かどうか？
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function IsSheetVisible(ByVal p_str_sheetName As String) As Boolean
        ' Visible is converted to Boolean by late binding. A missing sheet makes this property
        ' read throw.
        Dim lObj_sheet As Object = zGetSheet(p_str_sheetName)
        Dim lBool_retval As Boolean = lObj_sheet.Visible
        Return lBool_retval
    End Function

    ''' <summary>
    ''' シートを非表示にします
    ''' </summary>
    ''' <param name="p_str_sheetName">ターゲットシート名</param>
    ''' <remarks></remarks>
    Public Sub SheetHide(ByVal p_str_sheetName As String)
        Dim lObj_sheet As Object = zGetSheet(p_str_sheetName)
        ' Excel does not allow the last visible sheet of a workbook to be hidden and raises an
        ' error in that case, which is not caught here.
        lObj_sheet.Visible = False

    End Sub
    ''' <summary>
    ''' シートを表示にします
    ''' </summary>
    ''' <param name="p_str_sheetname">ターゲットシート名</param>
    ''' <remarks></remarks>
    Public Sub SheetShow(ByVal p_str_sheetname As String)
        Dim lObj_sheet As Object = zGetSheet(p_str_sheetname)
        lObj_sheet.Visible = True

    End Sub
#Region "セル内文字列取得"
    Friend Function GetCellStringValue(ByVal p_str_sheetname As String, ByVal p_int_row As Integer, ByVal p_int_column As Integer) As String
        ' Reads through the cached single-cell Range, so the call also records the row and column
        ' as accessed. Value is converted to String by late binding: a number comes back in its
        ' string form, and an empty cell gives Nothing.
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim lObj_cell As Object = zGetRange(p_str_sheetname, p_int_row, p_int_column)
        Dim lStr_value As String = Nothing

        If lObj_cell IsNot Nothing Then
            lStr_value = lObj_cell.Value
        End If

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

        Return lStr_value
    End Function
#End Region
#Region "セル内背景色の取得"
    Friend Function GetCellInteriorColor(ByVal p_str_sheetname As String, ByVal p_int_row As Integer, ByVal p_int_column As Integer) As Object
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim lObj_cell As Object = zGetRange(p_str_sheetname, p_int_row, p_int_column)
        Dim lObj_value As Object = Nothing

        If lObj_cell IsNot Nothing Then
            ' Interior.Color is returned boxed in Object, exactly as Excel gives it.
            lObj_value = lObj_cell.interior.color
        End If

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

        Return lObj_value
    End Function
#End Region
#Region "指定範囲の値取得"
    ''' <summary>
    ''' 指定範囲の値を取得する
    ''' </summary>
    ''' <param name="p_str_sheetname">対象シート</param>
    ''' <param name="p_int_rowFrom">開始の行番号</param>
    ''' <param name="p_int_columnFrom">開始の列番号</param>
    ''' <param name="p_int_rowTo">終了の行番号</param>
    ''' <param name="p_int_columnTo">終了の列番号</param>
    ''' <returns>指定範囲の値</returns>
    ''' <remarks></remarks>
    Friend Function GetRangeArray(ByVal p_str_sheetname As String, ByVal p_int_rowFrom As Integer, ByVal p_int_columnFrom As Integer, ByVal p_int_rowTo As Integer, ByVal p_int_columnTo As Integer) As Object(,)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        ' The rectangle comes from the range cache when the same five coordinates were requested
        ' before.
        Dim lObj_range As Object = zGetRange(p_str_sheetname, p_int_rowFrom, p_int_columnFrom, p_int_rowTo, p_int_columnTo)
        Dim lObj_array(,) As Object = Nothing
        If lObj_range IsNot Nothing Then
            ' Excel returns a 1-based two-dimensional array for a multi-cell range. A single cell
            ' gives a scalar, which is put in a 1-based 1x1 array.
            Dim lObj_value As Object = lObj_range.Value
            If TypeOf lObj_value Is Object(,) Then
                lObj_array = lObj_value
            Else
                ' Callers can therefore always read from index 1 in both dimensions, for example
                ' lObj_array(1, 1) for the top-left cell, whatever the size of the range.
                lObj_array = Array.CreateInstance(GetType(Object), New Integer() {1, 1}, New Integer() {1, 1})
                lObj_array(1, 1) = lObj_value
            End If
        End If

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

        Return lObj_array
    End Function
#End Region

#Region "指定範囲のRange取得"
    ''' <summary>
    ''' 指定範囲のRangeを取得する
    ''' </summary>
    ''' <param name="p_str_sheetname">対象シート</param>
    ''' <param name="p_int_rowFrom">開始の行番号</param>
    ''' <param name="p_int_columnFrom">開始の列番号</param>
    ''' <param name="p_int_rowTo">終了の行番号</param>
    ''' <param name="p_int_columnTo">終了の列番号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function zGetRange(ByVal p_str_sheetname As String, ByVal p_int_rowFrom As Integer, ByVal p_int_columnFrom As Integer, ByVal p_int_rowTo As Integer, ByVal p_int_columnTo As Integer) As Object
        Dim lObj_range As Object
        ' Rectangles are cached under "sheet_rowFrom_columnFrom_rowTo_columnTo"; single cells use
        ' "sheet_row_column" in the other overload. Entries stay until Close or zClearSheetCache.
        If _excelRangeHash.Contains(p_str_sheetname & "_" & p_int_rowFrom & "_" & p_int_columnFrom & "_" & p_int_rowTo & "_" & p_int_columnTo) Then
            lObj_range = _excelRangeHash.Item(p_str_sheetname & "_" & p_int_rowFrom & "_" & p_int_columnFrom & "_" & p_int_rowTo & "_" & p_int_columnTo)
        Else
            Dim lObj_cells As Object
            ' The sheet's Cells object is reused when cached. Otherwise a sheet_cells entry in the
            ' range cache is preferred over asking the sheet, and the result is stored for later
            ' calls.
            If _excelCellsHash.Contains(p_str_sheetname) Then
                lObj_cells = _excelCellsHash(p_str_sheetname)
            Else
                ' A missing sheet leaves lObj_sheet as Nothing, and reading Cells from it then
                ' throws.
                Dim lObj_sheet As Object = zGetSheet(p_str_sheetname)
                If _excelRangeHash.Contains(p_str_sheetname & "_cells") Then
                    lObj_cells = _excelRangeHash(p_str_sheetname & "_cells")
                Else
                    lObj_cells = lObj_sheet.Cells
                End If

                _excelCellsHash.Add(p_str_sheetname, lObj_cells)
            End If

            ' On a cache miss, both corner cells come from the single-cell overload, which caches
            ' them and records their rows and columns. A cache hit records nothing. Example: Data,
            ' rows 2 to 5, columns 3 to 4 builds Cells.Range from the cells at 2,3 and 5,4 and
            ' records rows 2 and 5 and columns 3 and 4.
            lObj_range = lObj_cells.range(zGetRange(p_str_sheetname, p_int_rowFrom, p_int_columnFrom), zGetRange(p_str_sheetname, p_int_rowTo, p_int_columnTo))

            _excelRangeHash.Add(p_str_sheetname & "_" & p_int_rowFrom & "_" & p_int_columnFrom & "_" & p_int_rowTo & "_" & p_int_columnTo, lObj_range)
        End If
        Return lObj_range

    End Function
#End Region

#Region "指定番号のRangeを取得する"
    ''' <summary>
    ''' 指定番号のRangeを取得する
    ''' </summary>
    ''' <param name="p_str_sheetname">対象のシート名</param>
    ''' <param name="p_int_row">対象の行番号</param>
    ''' <param name="p_int_column">対象の列番号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function zGetRange(ByVal p_str_sheetname As String, ByVal p_int_row As Integer, ByVal p_int_column As Integer) As Object
        ' Recorded before the cache check, so every call counts, including repeated reads of the
        ' same cell.
        zSetAccessedMinAndMaxRow(p_str_sheetname, p_int_row)
        zSetAccessedMinAndMaxColumn(p_str_sheetname, p_int_column)
        Dim lObj_range As Object
        If _excelRangeHash.Contains(p_str_sheetname & "_" & p_int_row & "_" & p_int_column) Then
            lObj_range = _excelRangeHash.Item(p_str_sheetname & "_" & p_int_row & "_" & p_int_column)
        Else
            Dim lObj_cells As Object
            If _excelCellsHash.Contains(p_str_sheetname) Then
                lObj_cells = _excelCellsHash.Item(p_str_sheetname)
            Else
                Dim lObj_sheet As Object = zGetSheet(p_str_sheetname)
                If _excelRangeHash.Contains(p_str_sheetname & "_cells") Then
                    lObj_cells = _excelRangeHash(p_str_sheetname & "_cells")
                Else
                    lObj_cells = lObj_sheet.Cells
                End If
                _excelCellsHash.Add(p_str_sheetname, lObj_cells)
            End If
            ' Cells(row, column) gives a one-cell Range, with row and column counted from 1.
            lObj_range = lObj_cells(p_int_row, p_int_column)

            ' Key format is sheet_row_column, for example Data_7_2 for row 7, column 2.
            ' zClearSheetCache depends on the sheet-name prefix of this key.
            _excelRangeHash.Add(p_str_sheetname & "_" & p_int_row & "_" & p_int_column, lObj_range)
        End If
        Return lObj_range
    End Function
#End Region

    ''' <summary>
    ''' アクセスした範囲の最大・最小を設定する
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <param name="p_int_row"></param>
    ''' <remarks></remarks>
    Public Sub zSetAccessedMinAndMaxRow(ByVal p_str_sheetName As String, ByVal p_int_row As Integer)
        ' Keeps the per-sheet minimum and maximum row. Example: rows 5, 2 and 9 passed in turn
        ' leave the minimum at 2 and the maximum at 9.
        Dim lHash_minAndMaxRow As New Hashtable
        If _AccessedDataHash.Contains(p_str_sheetName) Then
            lHash_minAndMaxRow = _AccessedDataHash(p_str_sheetName)
            ' If either row key is missing, no row has been recorded yet, which happens when the
            ' column method created the shared table. Both row keys are then reset to this row.
            If Not lHash_minAndMaxRow.Contains(MIN_ROW) = True Or Not lHash_minAndMaxRow.Contains(MAX_ROW) = True Then
                lHash_minAndMaxRow.Remove(MIN_ROW)
                lHash_minAndMaxRow.Remove(MAX_ROW)
                lHash_minAndMaxRow.Add(MIN_ROW, p_int_row)
                lHash_minAndMaxRow.Add(MAX_ROW, p_int_row)
            Else
                Dim lInt_exist As Integer
                ' Only a smaller row replaces the minimum and only a larger row replaces the
                ' maximum. An equal row changes nothing.
                lInt_exist = lHash_minAndMaxRow(MIN_ROW)
                If lInt_exist > p_int_row Then
                    lHash_minAndMaxRow.Remove(MIN_ROW)
                    lHash_minAndMaxRow.Add(MIN_ROW, p_int_row)
                End If
                lInt_exist = lHash_minAndMaxRow(MAX_ROW)
                If lInt_exist < p_int_row Then
                    lHash_minAndMaxRow.Remove(MAX_ROW)
                    lHash_minAndMaxRow.Add(MAX_ROW, p_int_row)
                End If
            End If
        Else
            ' First access for this sheet: a new inner table starts with this row as both bounds.
            lHash_minAndMaxRow.Add(MIN_ROW, p_int_row)
            lHash_minAndMaxRow.Add(MAX_ROW, p_int_row)
            _AccessedDataHash.Add(p_str_sheetName, lHash_minAndMaxRow)
        End If

    End Sub

    ''' <summary>
    ''' アクセスした列の最小値・最大値を設定する
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <param name="p_int_column"></param>
    ''' <remarks></remarks>
    Public Sub zSetAccessedMinAndMaxColumn(ByVal p_str_sheetName As String, ByVal p_int_column As Integer)
        Dim lHash_minAndMaxColumn As New Hashtable
        If p_int_column = Nothing Then
            MsgBox("hige")
        End If
        ' Mirror of the row method, using the column keys. The single-cell zGetRange calls the row
        ' method first, so for a new sheet the table already exists here and the column keys are
        ' filled by the missing-key branch.
        If _AccessedDataHash.Contains(p_str_sheetName) Then
            lHash_minAndMaxColumn = _AccessedDataHash(p_str_sheetName)
            If Not lHash_minAndMaxColumn.Contains(MIN_COLUMN) = True Or Not lHash_minAndMaxColumn.Contains(MAX_COLUMN) = True Then
                lHash_minAndMaxColumn.Remove(MIN_COLUMN)
                lHash_minAndMaxColumn.Remove(MAX_COLUMN)
                lHash_minAndMaxColumn.Add(MIN_COLUMN, p_int_column)
                lHash_minAndMaxColumn.Add(MAX_COLUMN, p_int_column)
            Else
                Dim lInt_exist As Integer
                lInt_exist = lHash_minAndMaxColumn(MIN_COLUMN)
                If lInt_exist > p_int_column Then
                    lHash_minAndMaxColumn.Remove(MIN_COLUMN)
                    lHash_minAndMaxColumn.Add(MIN_COLUMN, p_int_column)
                End If
                lInt_exist = lHash_minAndMaxColumn(MAX_COLUMN)
                If lInt_exist < p_int_column Then
                    lHash_minAndMaxColumn.Remove(MAX_COLUMN)
                    lHash_minAndMaxColumn.Add(MAX_COLUMN, p_int_column)
                End If
            End If
        Else
            lHash_minAndMaxColumn.Add(MIN_COLUMN, p_int_column)
            lHash_minAndMaxColumn.Add(MAX_COLUMN, p_int_column)
            _AccessedDataHash.Add(p_str_sheetName, lHash_minAndMaxColumn)
        End If

    End Sub


    ''' <summary>
    ''' セルに文字列設定
    ''' </summary>
    ''' <param name="p_str_sheetName">シート名</param>
    ''' <param name="p_int_row">行番号</param>
    ''' <param name="p_int_column">列番号</param>
    ''' <param name="p_str_value">設定値</param>
    ''' <remarks></remarks>
    Friend Sub SetCellStringValue(ByVal p_str_sheetName As String, _
                                  ByVal p_int_row As Integer, _
                                  ByVal p_int_column As Integer, _
                                  ByVal p_str_value As String)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        ' Writes through the cached single-cell Range, so the write also records the cell as
        ' accessed.
        Dim lObj_cell As Object = zGetRange(p_str_sheetName, p_int_row, p_int_column)
        lObj_cell.Value = p_str_value

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub

#Region "指定範囲に配列設定"
    ''' <summary>
    ''' 指定範囲に配列設定
    ''' </summary>
    ''' <param name="p_str_sheetname">対象のシート名</param>
    ''' <param name="p_int_rowFrom">開始の行番号</param>
    ''' <param name="p_int_columnFrom">開始の列番号</param>
    ''' <param name="p_int_columnTo">終了の列番号</param>
    ''' <param name="p_str_values">設定値</param>
    ''' <returns>成功時：True 失敗時：False</returns>
    ''' <remarks></remarks>
    Friend Function SetRangeArray(ByVal p_str_sheetname As String, _
                                  ByVal p_int_rowFrom As Integer, _
                                  ByVal p_int_columnFrom As Integer, _
                                  ByVal p_int_columnTo As Integer, _
                                  ByVal p_str_values() As String) As Boolean
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lHash_bigData As New Hashtable
        Dim retVal As Boolean = False
        ' Writes a single row: the range spans p_int_columnFrom to p_int_columnTo on row
        ' p_int_rowFrom, and the whole array is assigned to Value in one call.
        Dim lObj_range As Object = zGetRange(p_str_sheetname, p_int_rowFrom, p_int_columnFrom, p_int_rowFrom, p_int_columnTo)

        ' Strings longer than _arrayMaxLength are stored in lHash_bigData by array index and
        ' blanked in the array. Arrays are reference types, so the blanked entries are also seen
        ' in the caller's array after the call. Nothing entries are skipped.
        For i As Integer = LBound(p_str_values) To UBound(p_str_values)
            '指定のサイズを超えた場合ハッシュへ
            If Not p_str_values(i) Is Nothing Then
                If p_str_values(i).Length > _arrayMaxLength Then
                    lHash_bigData.Add(i, p_str_values(i))
                    p_str_values(i) = ""
                End If

            End If
        Next

        If lObj_range IsNot Nothing Then
            lObj_range.Value = p_str_values

            ' Each long string is then written to its own cell, at column p_int_columnFrom plus
            ' its array index. Example: with columnFrom 3 and a 1000-character string at index 2
            ' of a zero-based array, the string lands in column 5.
            Dim lenu As IDictionaryEnumerator = lHash_bigData.GetEnumerator
            Do While lenu.MoveNext
                '指定のサイズを超えた場合単品で値設定 
                SetCellStringValue(p_str_sheetname, p_int_rowFrom, p_int_columnFrom + CInt(lenu.Key), lenu.Value)
            Loop
            ' retVal stays False only when zGetRange returned Nothing.
            retVal = True
        End If

        zComObjectRelease(lObj_range)
        ' The released range is dropped from the cache, so a later call gets it afresh.
        _excelRangeHash.Remove(p_str_sheetname & "_" & p_int_rowFrom & "_" & p_int_columnFrom & "_" & p_int_rowFrom & "_" & p_int_columnTo)
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return retVal
    End Function
#End Region

    ''' <summary>
    ''' セルに文字列書式設定
    ''' </summary>
    ''' <param name="p_str_sheetName">シート名</param>
    ''' <param name="p_int_row">行番号</param>
    ''' <param name="p_int_column">列番号</param>
    ''' <remarks></remarks>
    Friend Sub SetCellFormatChar(ByVal p_str_sheetName As String, _
                                 ByVal p_int_row As Integer, _
                                 ByVal p_int_column As Integer)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim lObj_cell As Object = zGetRange(p_str_sheetName, p_int_row, p_int_column)
        ' An @ format makes Excel keep later values in this cell as text.
        lObj_cell.NumberFormatLocal = "@"

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub
    ''' <summary>
    ''' 指定のRangeに背景色を設定する
    ''' </summary>
    ''' <param name="p_str_sheet"></param>
    ''' <param name="p_int_row"></param>
    ''' <param name="p_int_column"></param>
    ''' <param name="p_obj_rgb">色コード</param>
    ''' <remarks></remarks>
    Friend Sub SetCellInteriorColor(ByVal p_str_sheet As String, _
                                    ByVal p_int_row As Integer, _
                                    ByVal p_int_column As Integer, _
                                    ByVal p_obj_rgb As Object)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lObj_range As Object = zGetRange(p_str_sheet, p_int_row, p_int_column)
        ' p_obj_rgb is passed to Interior.Color unchanged. GetCellInteriorColor reads the same
        ' property back.
        lObj_range.interior.color = p_obj_rgb

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub
    ''' <summary>
    ''' 上書き保存
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub save()
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Try
            ' Save writes to the workbook's current path, which after saveAsVerUp is the new file.
            ' Failures are logged and rethrown as clsExcelException.
            _excelBook.Save()

        Catch ex As Exception
            clsLogger.getInstance.WritLog(ex.ToString, clsLogger.logMode._error)
            Throw New clsExcelException(GetMessage("clsExcelBook_saveError", Nothing))

        End Try
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub
    ''' <summary>
    ''' 水平方向のサーチ
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <param name="p_int_startX"></param>
    ''' <param name="p_int_startY"></param>
    ''' <param name="p_str_searchString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HorizontalDirectionPointSearch(ByVal p_str_sheetName As String, _
                                                   ByVal p_int_startX As Integer, _
                                                   ByVal p_int_startY As Integer, _
                                                   ByVal p_str_searchString As String) As Point
        ' Scans one row from the start column to column 256. The trimmed cell text is compared
        ' with p_str_searchString by exact, case-sensitive equality. Start values below 1 become
        ' 1. Without a match the result is Nothing, which for the Point structure is (0, 0).
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lP_dataPos As Point
        Dim blBool_Match_Flag As Boolean
        Dim li_startCol As Integer
        Dim li_startRow As Integer
        Dim ls_cellValue As String
        ' Fixed upper bound of the scan. Each visited cell is read through GetCellStringValue, so
        ' it is cached and recorded as accessed.
        Dim llgMaxColumn As Integer = 256
        Dim i As Integer
        blBool_Match_Flag = False        '一致フラグ初期化
        li_startCol = p_int_startX
        li_startRow = p_int_startY
        If p_int_startX <= 0 Then
            li_startCol = 1
        End If
        If p_int_startY <= 0 Then
            li_startRow = 1
        End If
        For i = li_startCol To llgMaxColumn
            ls_cellValue = GetCellStringValue(p_str_sheetName, li_startRow, i)
            If ls_cellValue IsNot Nothing Then
                If (Trim(ls_cellValue).Equals(p_str_searchString)) Then
                    blBool_Match_Flag = True
                    Exit For
                End If
            End If
        Next
        '一致した場合X,Yをセット
        If (blBool_Match_Flag = True) Then
            ' i still holds the matching column, because Exit For leaves the loop variable at its
            ' current value.
            lP_dataPos = New Point(i, li_startRow)
        Else
            lP_dataPos = Nothing
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

        Return lP_dataPos
    End Function
    ''' <summary>
    ''' 縦方向のサーチ
    ''' </summary>
    ''' <param name="p_str_sheetName">シート名</param>
    ''' <param name="p_int_startX">開始のX座標</param>
    ''' <param name="p_int_startY">開始のY座標</param>
    ''' <param name="p_str_searchString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VerticalDirectionPointSearch(ByVal p_str_sheetName As String, _
                                                 ByVal p_int_startX As Integer, _
                                                 ByVal p_int_startY As Integer, _
                                                 ByVal p_str_searchString As String) As Point
        ' Scans one column from the start row to row 65536 and returns (column, row) of the first
        ' exact match. Without a match the result is (0, 0). Start values below 1 become 1.
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lP_dataPos As Point
        lP_dataPos = Nothing
        Dim llgMaxRow As Integer = 65536
        Dim blBool_Match_Flag As Boolean = False '一致フラグ
        Dim ls_cellValue As String
        Dim ls_Words As String
        ls_Words = p_str_searchString '検索文字
        Dim li_startRow As Integer
        Dim li_startColumn As Integer
        If p_int_startX < 1 Then
            li_startColumn = 1
        Else
            li_startColumn = p_int_startX
        End If
        If p_int_startY < 1 Then
            li_startRow = 1
        Else
            li_startRow = p_int_startY
        End If

        ' Unlike the horizontal search, the cell text is compared without Trim, so surrounding
        ' spaces prevent a match.
        For index As Integer = li_startRow To llgMaxRow
            ls_cellValue = GetCellStringValue(p_str_sheetName, index, li_startColumn)
            If ls_cellValue IsNot Nothing Then
                If ls_cellValue.Equals(ls_Words) Then
                    lP_dataPos = New Point(li_startColumn, index)
                    Exit For

                End If
            End If
        Next

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return lP_dataPos

    End Function

    ''' <summary>
    ''' 列選択を行う
    ''' </summary>
    ''' <param name="p_str_sheetName">サーチするシート名</param>
    ''' <param name="p_str_columnName">タイトル</param>
    ''' <param name="p_str_searchValue">サーチ文字列</param>
    ''' <param name="p_int_columnPositionY">データを求めるY座標（デフォルトは2行目）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SearchColumnDataPoint(ByVal p_str_sheetName As String, ByVal p_str_columnName As String, _
                               ByVal p_str_searchValue As String, Optional ByVal p_int_columnPositionY As Integer = 2) As Point

        ' Finds the header p_str_columnName in row p_int_columnPositionY starting from column 1.
        ' It then searches down that column for p_str_searchValue, starting at the header row
        ' itself. Example: header in C2 and value in C9 give (3, 9). A missing header gives (0,
        ' 0), which the vertical search clamps to column 1, row 1.
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim targetDataPos As New Point
        targetDataPos = HorizontalDirectionPointSearch(p_str_sheetName, 1, p_int_columnPositionY, p_str_columnName)
        targetDataPos = VerticalDirectionPointSearch(p_str_sheetName, targetDataPos.X, targetDataPos.Y, p_str_searchValue)


        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return targetDataPos
    End Function

    ''' <summary>
    ''' 選択セルの4方を囲う
    ''' </summary>
    ''' <param name="p_str_sheetname">対象のシート名</param>
    ''' <param name="p_int_row">対象の行番号</param>
    ''' <param name="p_int_column">対象の列番号</param>
    ''' <remarks></remarks>
    Public Sub SetRangeBordersBlack(ByVal p_str_sheetname As String, ByVal p_int_row As Integer, ByVal p_int_column As Integer)
        Dim lArrayList As New ArrayList
        Dim lObj_Borders As Object
        ' Sets the four edge borders of one cell in turn and releases each Border object right
        ' after use. The cell Range itself stays cached.
        Dim lObj_range As Object = zGetRange(p_str_sheetname, p_int_row, p_int_column)
        lArrayList.Add(rangeBorders.bottom)
        lArrayList.Add(rangeBorders.left)
        lArrayList.Add(rangeBorders.right)
        lArrayList.Add(rangeBorders.top)
        For index As Integer = 0 To lArrayList.Count - 1
            lObj_Borders = lObj_range.Borders(CInt(lArrayList(index)))
            With lObj_Borders
                .LineStyle = 1
                .weight = 2
                .color = 0
            End With
            zComObjectRelease(lObj_Borders)
        Next
    End Sub

    Public Sub EntireColumnHide(ByVal p_str_sheetName As String, ByVal p_int_row As Integer, ByVal p_int_column As Integer, ByVal p_bl_hide As Boolean)
        ' p_int_row only selects a cell in the column, and any row gives the same column. That
        ' cell is still cached and recorded as accessed. The EntireColumn object is released after
        ' Hidden is set.
        Dim lo_range As Object = zGetRange(p_str_sheetName, p_int_row, p_int_column)
        Dim lo_Column As Object = lo_range.EntireColumn
        lo_Column.hidden = p_bl_hide
        zComObjectRelease(lo_Column)

    End Sub

    Public Function IsEntireColumnHide(ByVal p_str_sheetName As String, ByVal p_int_row As Integer, ByVal p_int_column As Integer) As Boolean
        Dim ret As Boolean = False
        ' Reads Hidden of the whole column containing the cell, converted to Boolean by late
        ' binding.
        Dim lo_range As Object = zGetRange(p_str_sheetName, p_int_row, p_int_column)
        Dim lo_Column As Object = lo_range.EntireColumn
        ret = lo_Column.hidden
        zComObjectRelease(lo_Column)
        Return ret
    End Function

    ''' <summary>
    ''' セルの結合
    ''' </summary>
    ''' <param name="p_int_columnFrom">開始の列番号</param>
    ''' <param name="p_int_rowTo">終了の行番号</param>
    ''' <param name="p_int_columnTo">終了の列番号</param>
    ''' <param name="p_str_sheetname">結合するシート名</param>
    ''' <param name="p_int_rowFrom">開始の行番号</param>
    ''' <remarks></remarks>
    Friend Sub RangeMerge(ByVal p_str_sheetname As String, _
                          ByVal p_int_rowFrom As Integer, _
                          ByVal p_int_columnFrom As Integer, _
                          ByVal p_int_rowTo As Integer, _
                          ByVal p_int_columnTo As Integer)

        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        ' Merges the cached rectangle. When several cells hold values, Excel asks before
        ' discarding them unless DisplayAlerts is off, and Open turns it off by default.
        Dim lObj_range As Object = zGetRange(p_str_sheetname, p_int_rowFrom, p_int_columnFrom, p_int_rowTo, p_int_columnTo)
        If lObj_range IsNot Nothing Then
            lObj_range.MergeCells = True

        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub

    ''' <summary>
    ''' シートの削除
    ''' </summary>
    ''' <param name="p_str_sheetName">削除するシート名</param>
    ''' <remarks></remarks>
    Friend Sub DeleteSheet(ByVal p_str_sheetName As String)
        Dim lObj_sheet As Object = zGetSheet(p_str_sheetName)
        If lObj_sheet IsNot Nothing Then
            ' Removed from the caches after the delete. A missing sheet does nothing.
            lObj_sheet.delete()
            ' The wrapper is released first, and removing the key afterwards drops the cache's own
            ' reference to it. With DisplayAlerts on, Delete makes Excel ask for confirmation.
            zComObjectRelease(lObj_sheet)
            _excelSheetHash.Remove(p_str_sheetName)
            zClearSheetCache(p_str_sheetName)

        End If


    End Sub

    ''' <summary>
    ''' 1行削除します
    ''' </summary>
    ''' <param name="p_str_sheetName">削除するシート名</param>
    ''' <param name="p_int_row">削除行番号</param>
    ''' <remarks></remarks>
    Friend Sub DeleteRow(ByVal p_str_sheetName As String, ByVal p_int_row As Integer)

        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim lObj_sheet As Object = zGetSheet(p_str_sheetName)

        If lObj_sheet IsNot Nothing Then
            ' Rows below move up, and the cached ranges of the sheet with them, so those are
            ' dropped. A missing sheet does nothing.
            lObj_sheet.rows(p_int_row).delete()
            ' The accessed row and column record is not adjusted, so it still refers to row
            ' numbers from before the shift.
            zClearSheetCache(p_str_sheetName)
        End If

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub

#Region "シートのコピー"
    ''' <summary>
    ''' 任意のシートを指定シートのコピーとする
    ''' </summary>
    ''' <param name="p_str_sourceSheetName">コピーするシート</param>
    ''' <param name="p_str_after">コピーするシートの後ろ</param>
    ''' <param name="p_str_sheetName">コピーされるシート</param>
    ''' <remarks></remarks>
    Friend Sub CopySheet(ByVal p_str_sourceSheetName As String, _
                         ByVal p_str_after As String, _
                         ByVal p_str_sheetName As String)

        clsLogger.getInstance.WritLog(clsLogger.logMode._start)


        ' Copies the source sheet after the anchor sheet and renames the copy to p_str_sheetName,
        ' replacing any sheet that already has that name.
        Dim lObj_source As Object = zGetSheet(p_str_sourceSheetName)

        Dim lObj_after As Object = zGetSheet(p_str_after)
        ' Copy with an after argument places the new sheet directly behind the anchor, so the
        ' search for it starts at the anchor's index plus one.
        Dim lint_after As Integer = lObj_after.index
        Dim lbol_sourceVisible As Boolean = lObj_source.visible

        ' The source is made visible for the copy, and its own visibility is restored afterwards,
        ' so the new copy starts out visible whatever state the source was in.
        lObj_source.visible = True
        lObj_source.copy(after:=lObj_after)
        ' Hidden sheets from the slot after the anchor onward are skipped, and the first visible
        ' one is taken as the copy. Example: an anchor at index 3 checks item 4 first.
        While _excelSheets.item(lint_after + 1).visible = False
            lint_after += 1
        End While

        lObj_source.visible = lbol_sourceVisible
        Dim obj_new As Object = _excelSheets.item(lint_after + 1)
        obj_new.visible = True

        Dim obj_target As Object = zGetSheet(p_str_sheetName)
        Dim Bol_targetSheetVisible As Boolean = True
        ' When no sheet named p_str_sheetName exists, the new copy stays visible. When it exists,
        ' the copy takes over its visibility.
        If obj_target IsNot Nothing Then


            ' The old sheet's visibility is read before it is deleted. Its cache entries are
            ' cleared, so later lookups by this name reach the new sheet.
            Bol_targetSheetVisible = obj_target.visible
            obj_target.delete()
            _excelSheetHash.Remove(p_str_sheetName)
            zClearSheetCache(p_str_sheetName)
            obj_target = Nothing

        End If

        ' Renaming waits until the old sheet is gone, because Excel rejects a name that another
        ' sheet in the workbook already uses.
        obj_new.name = p_str_sheetName
        obj_new.visible = Bol_targetSheetVisible

        ' The new sheet is cached under its new name, which is free in the cache at this point.
        _excelSheetHash.Add(p_str_sheetName, obj_new)

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub

#End Region
    ''' <summary>
    ''' 行のコピー
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <param name="p_int_startRow"></param>
    ''' <param name="p_int_EndRow"></param>
    ''' <remarks></remarks>
    Public Sub CopyRow(ByVal p_str_sheetName As String, ByVal p_int_startRow As Integer, ByVal p_int_EndRow As Integer)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim lObj_sheet As Object = zGetSheet(p_str_sheetName)
        ' Copy without a destination puts the entire rows on the clipboard, for PasteRow.
        Dim lObj_range As Object = lObj_sheet.range("A" & p_int_startRow & ":A" & p_int_EndRow)
        Dim lObj_rows As Object = lObj_range.entirerow
        lObj_rows.copy()
        zComObjectRelease(lObj_rows)
        zComObjectRelease(lObj_range)

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub

    ''' <summary>
    ''' エクセルファイルから指定範囲をコピーする
    ''' </summary>
    ''' <param name="p_str_filePath">ファイルパス</param>
    ''' <param name="p_str_sheetName">シート名</param>
    ''' <param name="p_int_startRow">開始行</param>
    ''' <param name="p_int_EndRow">終了行</param>
    ''' <param name="p_str_targetSheet">貼り付け先シート名</param>
    ''' <param name="p_int_targetRow">貼り付け先行</param>
    ''' <remarks></remarks>
    Public Sub CopyRowFromFile(ByVal p_str_filePath As String, ByVal p_str_sheetName As String, _
                        ByVal p_int_startRow As Integer, ByVal p_int_EndRow As Integer, ByVal p_str_targetSheet As String, ByVal p_int_targetRow As Integer)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lObj_excelBook As Object = Nothing
        Dim lo_range As Object = Nothing
        Dim lo_targetSheet_Cell As Object = Nothing
        Dim lo_rows As Object = Nothing
        Dim lo_targetSheet_cell_rows As Object = Nothing
        Dim lo_sheet As Object = Nothing
        Dim lo_sheets As Object = Nothing
        ' Opens the file through this instance's Workbooks and copies rows p_int_startRow to
        ' p_int_EndRow of the named sheet. PasteRow inserts them at p_int_targetRow of
        ' p_str_targetSheet, and the inserted rows are then hidden. Each COM object is released in
        ' its own Finally, from the innermost outwards.
        Try
            lObj_excelBook = _excelBooks.open(p_str_filePath)
            Try
                lo_sheets = lObj_excelBook.Worksheets()
                Try
                    lo_sheet = lo_sheets.item(p_str_sheetName)

                    Try
                        lo_range = lo_sheet.range("A" & p_int_startRow & ":A" & p_int_EndRow)
                        Try
                            lo_rows = lo_range.entirerow
                            ' Copy puts the rows on the clipboard. The Insert in PasteRow then
                            ' places them at the target row and pushes the existing rows down.
                            lo_rows.copy()

                            PasteRow(p_str_targetSheet, p_int_targetRow)
                            Try
                                ' The hidden block has as many rows as were copied. Example:
                                ' source rows 10 to 12 pasted at row 4 give A4:A6.
                                lo_targetSheet_Cell = zGetSheet(p_str_targetSheet).range("A" & p_int_targetRow & ":A" & (p_int_targetRow + p_int_EndRow - p_int_startRow))
                                Try
                                    lo_targetSheet_cell_rows = lo_targetSheet_Cell.entirerow
                                    lo_targetSheet_cell_rows.hidden = True
                                Finally
                                    If lo_targetSheet_cell_rows IsNot Nothing Then
                                        zComObjectRelease(lo_targetSheet_cell_rows)
                                    End If
                                End Try
                            Finally
                                If lo_targetSheet_Cell IsNot Nothing Then
                                    zComObjectRelease(lo_targetSheet_Cell)
                                End If
                            End Try
                        Finally
                            If lo_rows IsNot Nothing Then
                                zComObjectRelease(lo_rows)
                            End If
                        End Try
                    Finally
                        If lo_range IsNot Nothing Then
                            zComObjectRelease(lo_range)
                        End If
                    End Try
                Finally      'シートの解放
                    If lo_sheet IsNot Nothing Then
                        zComObjectRelease(lo_sheet)
                    End If

                End Try
            Finally
                If lo_sheets IsNot Nothing Then
                    zComObjectRelease(lo_sheets)
                End If
            End Try

        Finally       'ブックの解放
            If lObj_excelBook IsNot Nothing Then
                zComObjectRelease(lObj_excelBook)
            End If

        End Try

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub


    ''' <summary>
    ''' 行の貼り付け
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <param name="p_int_pastTargetRow"></param>
    ''' <remarks></remarks>
    Public Sub PasteRow(ByVal p_str_sheetName As String, ByVal p_int_pastTargetRow As Integer)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim lObj_sheet As Object = zGetSheet(p_str_sheetName)
        ' Inserts at the given row, shifting down. When rows are on the clipboard from CopyRow or
        ' CopyRowFromFile, Excel inserts those copied rows there.
        Dim lObj_rows As Object = lObj_sheet.rows(p_int_pastTargetRow)
        lObj_rows.insert(shift:=xlDown)
        zComObjectRelease(lObj_rows)
        ' Cached ranges of the sheet moved down with their cells, so they are dropped.
        zClearSheetCache(p_str_sheetName)

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub

    ''' <summary>
    ''' 最後のデータの行を取得する
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastCellRow(ByVal p_str_sheetName As String) As Integer

        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lint_CellType As Integer = 11
        Dim lObj_range As Object
        Dim lInt_lastRow As Integer

        Dim lObj_targetSheet As Object = zGetSheet(p_str_sheetName)
        ' Takes the row of the cell that SpecialCells returns for type code 11 on the whole sheet.
        ' Only that returned range is released.
        lObj_range = lObj_targetSheet.Cells().SpecialCells(lint_CellType)
        lInt_lastRow = lObj_range.row

        zComObjectRelease(lObj_range)

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

        Return lInt_lastRow

    End Function


    ''' <summary>
    ''' 指定されたセル範囲の内容削除
    ''' </summary>
    ''' <param name="p_str_sheetName"></param>
    ''' <param name="p_int_startRow"></param>
    ''' <param name="p_int_startColumn"></param>
    ''' <param name="p_int_endRow"></param>
    ''' <param name="p_int_endColumn"></param>
    ''' <remarks></remarks>
    Public Sub ClearRangeContent(ByVal p_str_sheetName As String, ByVal p_int_startRow As Integer, ByVal p_int_startColumn As Integer, ByVal p_int_endRow As Integer, ByVal p_int_endColumn As Integer)

        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        ' The rectangle is taken from the range cache or added to it. ClearContents removes values
        ' and formulas but keeps formatting.
        Dim lObj_Range As Object = zGetRange(p_str_sheetName, p_int_startRow, p_int_startColumn, p_int_endRow, p_int_endColumn)

        lObj_Range.ClearContents()

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub

    ''' <summary>
    ''' Save As ファイル
    ''' </summary>
    ''' <param name="p_strFileFullPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function saveAsVerUp(ByVal p_strFileFullPath As String) As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim lStr_newFileFullPath As String
        Try
            ' Only the directory and base name of the given path are used, and its extension is
            ' dropped. Example: dir\book.xls becomes dir\book, then .xlsm is added when the
            ' workbook has a VBA project and .xlsx otherwise, with the matching FileFormat.
            lStr_newFileFullPath = System.IO.Path.GetDirectoryName(p_strFileFullPath) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileNameWithoutExtension(p_strFileFullPath)
            If _excelBook.HasVBProject Then
                _excelBook.Saveas(lStr_newFileFullPath & ".xlsm", FileFormat:=ExcelFileFormat.OpenXMLWorkbookMacroEnabled)
            Else
                _excelBook.Saveas(lStr_newFileFullPath & ".xlsx", FileFormat:=ExcelFileFormat.OpenXMLWorkbook)
            End If
            ' The result is the FullName Excel reports after SaveAs. From here on, the workbook
            ' refers to the new file, so later save calls write there.
            lStr_newFileFullPath = _excelBook.FullName
        Catch ex As Exception
            clsLogger.getInstance.WritLog(ex.ToString, clsLogger.logMode._error)
            ' Any SaveAs failure is logged in full and surfaced as clsExcelException, with a
            ' message looked up by key.
            Throw New clsExcelException(GetMessage("clsExcelBook_saveAsVerUpError", Nothing))

        End Try
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return lStr_newFileFullPath
    End Function


End Class
