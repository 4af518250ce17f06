''' <summary>
''' RCM出力情報を管理するクラス.
''' </summary>
''' <remarks></remarks>
Public Class clsRCMOutputInfo

    ''' <summary>
    ''' Keyed by each column's item name; Hashtable enumeration order is unspecified, so the
    ''' searches and duplicate checks visit columns in no particular order.
    ''' </summary>
    Private _RCM_OUTPUT_COLUMN_INFO As Hashtable

    ''' <summary>
    ''' RCMグループ名
    ''' </summary>
    ''' <remarks></remarks>
    Private _GROUP_NAME As String

    ''' <summary>
    ''' シート間列構成情報に設定されている列の数. 
    ''' </summary>
    ''' <remarks></remarks>
    Private _COLUMN_COUNT As Integer = 0

    ''' <summary>
    ''' 同データ非表示範囲.
    ''' </summary>
    ''' <remarks></remarks>
    Private _SAME_DATA_HIDE_RANGE As String

    ''' <summary>
    ''' RCM設定.
    ''' </summary>
    ''' <remarks></remarks>
    Private _RCM_CONFIG As clsRcmConfig

    ''' <summary>
    ''' 先頭列番号
    ''' </summary>
    ''' <remarks></remarks>
    Private _START_COLUMN As Integer = 0

    ''' <summary>
    ''' 最終列番号
    ''' </summary>
    ''' <remarks></remarks>
    Private _END_COLUMN As Integer = 0

    ''' <summary>
    ''' データ先頭行
    ''' </summary>
    ''' <remarks></remarks>
    Private _DATA_START_ROW_POSITION As Integer = 0

    ''' <summary>
    ''' データのキー項目
    ''' </summary>
    ''' <remarks></remarks>
    Private _KEY_NAME As String

    ''' <summary>
    ''' シート名
    ''' </summary>
    ''' <remarks></remarks>
    Private _SHEET_NAME As String

    ''' <summary>
    ''' 指定されたグループ名に値を個体化する.
    ''' </summary>
    ''' <param name="p_str_group">グループ名文字列</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_str_group As String)
        ' Only the group name and the empty table are set; the sheet name, key name, config and
        ' hide range stay Nothing and the numeric fields 0 until their setters run, and
        ' SetRCMConfig must be called before GetMaxColumnCount or HasChangeColorSetting.
        _GROUP_NAME = p_str_group
        _RCM_OUTPUT_COLUMN_INFO = New Hashtable
    End Sub

    ''' <summary>
    ''' シート名を返す.
    ''' </summary>
    ''' <returns>シート名</returns>
    ''' <remarks></remarks>
    Public Function GetSheetName() As String
        Return _SHEET_NAME
    End Function

    ''' <summary>
    ''' シート名
    ''' </summary>
    ''' <param name="p_str_sheetname">シート名</param>
    ''' <remarks></remarks>
    Public Sub SetSheetName(ByVal p_str_sheetname As String)
        _SHEET_NAME = p_str_sheetname
    End Sub

    ''' <summary>
    ''' データ先頭行
    ''' </summary>
    ''' <returns>データの先頭行の行数(0開始行)</returns>
    ''' <remarks></remarks>
    Public Function GetDataStartRowPosition() As Integer
        Return _DATA_START_ROW_POSITION
    End Function

    ''' <summary>
    ''' データ先頭行
    ''' </summary>
    ''' <param name="p_int_dataStartRowPosition">データの先頭行(0開始)</param>
    ''' <remarks></remarks>
    Public Sub SetDataStartRowPosition(ByVal p_int_dataStartRowPosition As Integer)
        _DATA_START_ROW_POSITION = p_int_dataStartRowPosition
    End Sub

    ''' <summary>
    ''' データのキー項目を参照する.
    ''' </summary>
    ''' <returns>データのキーとなっている項目名</returns>
    ''' <remarks></remarks>
    Public Function GetKeyName() As String
        Return _KEY_NAME
    End Function

    ''' <summary>
    ''' キー項目を設定する.
    ''' </summary>
    ''' <param name="p_str_keyName">キーとなる項目名</param>
    ''' <remarks></remarks>
    Public Sub SetKeyName(ByVal p_str_keyName As String)
        _KEY_NAME = p_str_keyName
    End Sub

    ''' <summary>
    ''' RCM設定したセットする.
    ''' </summary>
    ''' <param name="p_cls_rcmConfig">RCMの設定</param>
    ''' <remarks></remarks>
    Public Sub SetRCMConfig(ByRef p_cls_rcmConfig As clsRcmConfig)
        ' Only the reference is stored, so later changes to that clsRcmConfig object are seen
        ' here.
        _RCM_CONFIG = p_cls_rcmConfig
    End Sub

    ''' <summary>
    ''' 同データ非表示範囲を取得する.
    ''' </summary>
    ''' <param name="p_str_cellValue">設定"0:326"の形式</param>
    ''' <remarks></remarks>
    Public Sub SetSameDataHideRange(ByVal p_str_cellValue As String)
        ' Stored as given; it is parsed only when GetMaxColumnCount runs.
        _SAME_DATA_HIDE_RANGE = p_str_cellValue
    End Sub

    ''' <summary>
    ''' 先頭列番号
    ''' </summary>
    ''' <returns>先頭列の列番号(1開始)</returns>
    ''' <remarks></remarks>
    Public Function GetStartColumn() As Integer
        ' Smallest default column order passed to Add, 0 while no column has been added.
        Return _START_COLUMN
    End Function

    ''' <summary>
    ''' 最終列番号
    ''' </summary>
    ''' <returns>最終列の列番号(1開始)</returns>
    ''' <remarks></remarks>
    Public Function GetEndColumn() As Integer
        ' Largest default column order passed to Add, 0 while no column has been added.
        Return _END_COLUMN
    End Function
    ''' <summary>
    ''' 最大列数を返します.
    ''' </summary>
    ''' <returns>最大列数</returns>
    ''' <remarks></remarks>
    Public Function GetMaxColumnCount() As Integer
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        Dim l_int_rcmColumnCount As Integer = GetColumnCount()
        Dim l_int_returnMaxcolumnCount As Integer
        Dim l_int_delimiterPosition As Integer
        Dim l_int_maxColumnCount As Integer
        Dim l_str_delimiter As String

        Dim l_str_sameDataHideRange As String

        If _SAME_DATA_HIDE_RANGE Is Nothing Then
            ' With a non-empty delimiter setting, an empty range passes through the parse below to
            ' the 256 fallback.
            _SAME_DATA_HIDE_RANGE = ""
        End If

        l_str_sameDataHideRange = _SAME_DATA_HIDE_RANGE

        l_str_delimiter = _RCM_CONFIG.GetSettingInfo("frmRCMCustomize_samedataDisplayRangeDelimiter")
        ' Only the first delimiter counts; without one IndexOf gives -1 and the Substring below
        ' keeps the whole text, so 326 alone reads as a limit of 326.
        l_int_delimiterPosition = l_str_sameDataHideRange.IndexOf(l_str_delimiter)

        '同一データ非表示範囲における:を取り除く.
        Dim l_str_returnMaxcolumnCount As String
        ' For 0:326 with delimiter : the position is 1 and the text after it is 326; whatever
        ' precedes the delimiter is not used here.
        l_str_returnMaxcolumnCount = l_str_sameDataHideRange.Substring(l_int_delimiterPosition + 1)

        'パースする.
        If l_str_returnMaxcolumnCount Is Nothing Then
            l_int_maxColumnCount = 256
        ElseIf l_str_returnMaxcolumnCount.Equals(String.Empty) Then
            ' An empty limit means 256 columns.
            l_int_maxColumnCount = 256
        ElseIf IsOnlyNumber(l_str_returnMaxcolumnCount) Then
            l_int_maxColumnCount = CInt(l_str_returnMaxcolumnCount)
        Else
            ' Text that IsOnlyNumber rejects is logged as an error and then thrown with the same
            ' resource message.
            clsLogger.getInstance().WritLog(GetMessage("frmRCMCustomize_unexpectedSameDataHideSetting", Nothing), clsLogger.logMode._error)
            Throw New clsRcmInvalidSettingException(GetMessage("frmRCMCustomize_unexpectedSameDataHideSetting", Nothing))
        End If

        '今回出力される最大列数がシートで設定されている値に達しているか
        If l_int_rcmColumnCount > l_int_maxColumnCount Then
            l_int_returnMaxcolumnCount = l_int_maxColumnCount
        Else
            l_int_returnMaxcolumnCount = l_int_rcmColumnCount
        End If

        '最大列数にスタート列分の値を加算する
        l_int_returnMaxcolumnCount = l_int_returnMaxcolumnCount + GetStartColumn() - 1
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return l_int_returnMaxcolumnCount
    End Function

    ''' <summary>
    ''' シート間列構成情報に設定されている列の数を設定します.
    ''' </summary>
    ''' <param name="p_int_colCount">設定する列数</param>
    ''' <remarks></remarks>
    Public Sub SetColumnCount(ByVal p_int_colCount As Integer)
        ' GetMaxColumnCount uses this value, not the number of columns added to the table.
        _COLUMN_COUNT = p_int_colCount
    End Sub

    ''' <summary>
    ''' シート間列構成情報に設定されている列の数を返します.
    ''' </summary>
    ''' <returns>列数</returns>
    ''' <remarks></remarks>
    Public Function GetColumnCount() As Integer
        Return _COLUMN_COUNT
    End Function

    ''' <summary>
    ''' グループ名を返す.
    ''' </summary>
    ''' <returns>グループ名</returns>
    ''' <remarks></remarks>
    Public Function GetGroupName() As String
        Return _GROUP_NAME
    End Function

    ''' <summary>
    ''' RCM出力列情報項目を追加する.
    ''' </summary>
    ''' <param name="p_cls_rcmOutPutColumn">追加するRCM出力列追加列</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal p_cls_rcmOutPutColumn As clsRCMOutputColumnInfo)
        ' Hashtable.Add throws ArgumentException on a repeated item name before the bounds change;
        ' the CInt conversions run after the insert, so a non-numeric default order leaves the
        ' column in the table and then throws.
        _RCM_OUTPUT_COLUMN_INFO.Add(p_cls_rcmOutPutColumn.GetItemName(), p_cls_rcmOutPutColumn)

        '// 追加された列に応じて開始列、最終列を更新する
        If _START_COLUMN = 0 Or _START_COLUMN > CInt(p_cls_rcmOutPutColumn.GetDefaultColumnOrder()) Then
            _START_COLUMN = CInt(p_cls_rcmOutPutColumn.GetDefaultColumnOrder())
        End If
        If _END_COLUMN = 0 Or _END_COLUMN < CInt(p_cls_rcmOutPutColumn.GetDefaultColumnOrder()) Then
            _END_COLUMN = CInt(p_cls_rcmOutPutColumn.GetDefaultColumnOrder())
        End If
    End Sub

    ''' <summary>
    ''' 出力列情報を返す.
    ''' </summary>
    ''' <param name="p_str_name">項目名称</param>
    ''' <returns>指定された項目名に一致する情報が存在する場合,その情報. 存在しない場合, nothing</returns>
    ''' <remarks></remarks>
    Public Function Item(ByVal p_str_name As String) As clsRCMOutputColumnInfo
        Dim l_rcmOutputColumnInfo As clsRCMOutputColumnInfo = Nothing
        ' Lookup is case-sensitive with the default Hashtable comparer, and a missing name yields
        ' Nothing.
        If _RCM_OUTPUT_COLUMN_INFO.Contains(p_str_name) Then
            l_rcmOutputColumnInfo = CType(_RCM_OUTPUT_COLUMN_INFO.Item(p_str_name), clsRCMOutputColumnInfo)
        End If
        Item = l_rcmOutputColumnInfo
    End Function

    ''' <summary>
    ''' 指定されたソート番号に一致するRCM出力列情報が存在した場合その情報を返す. 存在しなかった場合, nothingを返す.
    ''' </summary>
    ''' <param name="p_int_sortNumber">ソート番号</param>
    ''' <returns>該当情報,存在しない場合nothing</returns>
    ''' <remarks></remarks>
    Public Function SearchBySortNumber(ByVal p_int_sortNumber As Integer) As clsRCMOutputColumnInfo
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        Dim l_rcmOutputColumnInfo As clsRCMOutputColumnInfo
        Dim l_rcmOutputColumnInfoTmp As clsRCMOutputColumnInfo
        l_rcmOutputColumnInfo = Nothing


        Dim l_h_enum As IDictionaryEnumerator
        l_h_enum = _RCM_OUTPUT_COLUMN_INFO.GetEnumerator()
        Do While l_h_enum.MoveNext
            l_rcmOutputColumnInfoTmp = CType(l_h_enum.Value, clsRCMOutputColumnInfo)
            ' Matches by exact text: CStr(5) is 5, so a stored 05 or 5 with spaces never matches,
            ' a sort priority stored as Nothing is never found, and the first match in enumeration
            ' order wins.
            If CStr(p_int_sortNumber).Equals(l_rcmOutputColumnInfoTmp.GetSortOrder()) Then
                l_rcmOutputColumnInfo = l_rcmOutputColumnInfoTmp
                Exit Do
            End If
        Loop
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return l_rcmOutputColumnInfo

    End Function

    ''' <summary>
    ''' 指定された列番号に一致するRCM出力列情報が存在するか否かを返します.
    ''' </summary>
    ''' <param name="p_int_columnNumber">検索する列番号</param>
    ''' <returns>該当存在した場合, そのアイテム. 存在しない場合, nothing</returns>
    ''' <remarks></remarks>
    Public Function SearchByColumnNumber(ByVal p_int_columnNumber As Integer) As clsRCMOutputColumnInfo
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        Dim l_rcmOutputColumnInfo As clsRCMOutputColumnInfo
        Dim l_rcmOutputColumnInfoTmp As clsRCMOutputColumnInfo
        l_rcmOutputColumnInfo = Nothing


        Dim l_h_enum As IDictionaryEnumerator
        l_h_enum = _RCM_OUTPUT_COLUMN_INFO.GetEnumerator()
        Do While l_h_enum.MoveNext
            l_rcmOutputColumnInfoTmp = CType(l_h_enum.Value, clsRCMOutputColumnInfo)
            ' Compares the current column order, not the default one, by exact text; with
            ' duplicates the column returned depends on enumeration order.
            If CStr(p_int_columnNumber).Equals(l_rcmOutputColumnInfoTmp.GetColumnOrder()) Then
                l_rcmOutputColumnInfo = l_rcmOutputColumnInfoTmp
                Exit Do
            End If
        Loop
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return l_rcmOutputColumnInfo
    End Function

    ''' <summary>
    ''' 指定された出力列番号に一致するRCM出力列番号が存在するか否かを返します.
    ''' </summary>
    ''' <param name="p_int_columnNumber">検索する列番号</param>
    ''' <returns>該当存在した場合, そのアイテム;存在しない場合, nothing</returns>
    ''' <remarks></remarks>
    Public Function SearchByOutputNumber(ByVal p_int_columnNumber As Integer) As clsRCMOutputColumnInfo
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        Dim l_rcmOutputColumnInfo As clsRCMOutputColumnInfo
        Dim l_rcmOutputColumnInfoTmp As clsRCMOutputColumnInfo
        l_rcmOutputColumnInfo = Nothing


        Dim l_h_enum As IDictionaryEnumerator
        l_h_enum = _RCM_OUTPUT_COLUMN_INFO.GetEnumerator()
        Do While l_h_enum.MoveNext
            l_rcmOutputColumnInfoTmp = CType(l_h_enum.Value, clsRCMOutputColumnInfo)
            ' Compares GetOutputOrder text in the same way and returns Nothing when no column
            ' matches.
            If CStr(p_int_columnNumber).Equals(l_rcmOutputColumnInfoTmp.GetOutputOrder()) Then
                l_rcmOutputColumnInfo = l_rcmOutputColumnInfoTmp
                Exit Do
            End If
        Loop
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return l_rcmOutputColumnInfo
    End Function

    ''' <summary>
    ''' 列設定情報のIEnumeratorインターフェースを返します.
    ''' </summary>
    ''' <returns>列設定情報のIEnumerator.</returns>
    ''' <remarks></remarks>
    Public Function GetEnumerator() As IDictionaryEnumerator
        ' Enumerates the live table, so calling Add while this enumerator is in use makes its next
        ' MoveNext throw InvalidOperationException.
        Return _RCM_OUTPUT_COLUMN_INFO.GetEnumerator()
    End Function

    ''' <summary>
    ''' Selects the value zGetDuplicateInfos groups columns by.
    ''' </summary>
    Public Enum check
        columnOrder
        sortOrder
    End Enum

    ''' <summary>
    ''' 列順序で列を検索し重複している情報を返します. 
    ''' </summary>
    ''' <returns>列順序で重複している情報</returns>
    ''' <remarks></remarks>
    Public Function GetColumnOrderDuplicateInfos() As ArrayList
        ' The columnOrder mode groups by GetOutputOrder, not GetColumnOrder.
        Return zGetDuplicateInfos(check.columnOrder)
    End Function

    ''' <summary>
    ''' ソート順序で列を検索し重複している情報を返します.
    ''' </summary>
    ''' <returns>ソート順序で重複している情報</returns>
    ''' <remarks></remarks>
    Public Function GetSortNumberDuplicateInfos() As ArrayList
        ' Sort priorities that were not numeric are stored as Nothing and so never count as
        ' duplicates.
        Return zGetDuplicateInfos(check.sortOrder)
    End Function

    ''' <summary>
    ''' 引数で指定した要素で列を検索し重複している情報を返します.
    ''' </summary>
    ''' <returns>重複している情報</returns>
    ''' <remarks></remarks>
    Private Function zGetDuplicateInfos(ByVal p_check As check) As ArrayList
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)

        ' l_ht_checkItem holds the first column seen for each value, and l_ht_addedItem records
        ' values whose first column is already in the result.
        Dim l_a_list As New ArrayList
        Dim l_ht_checkItem As New Hashtable
        Dim l_ht_addedItem As New Hashtable
        Dim l_ht_enumerator As IDictionaryEnumerator
        Dim l_rcm_info As clsRCMOutputColumnInfo
        Dim l_added As Boolean = False

        Dim l_str_dictionaryKey As String

        l_ht_enumerator = Me.GetEnumerator
        Do While l_ht_enumerator.MoveNext()
            l_rcm_info = CType(l_ht_enumerator.Value, clsRCMOutputColumnInfo)

            'チェックする列は引数によって変わります
            If p_check = check.columnOrder Then
                l_str_dictionaryKey = l_rcm_info.GetOutputOrder()
            ElseIf p_check = check.sortOrder Then
                l_str_dictionaryKey = l_rcm_info.GetSortOrder()
            End If

            ' Nothing and empty values are skipped, so columns without an order are never
            ' reported.
            If Not l_str_dictionaryKey Is Nothing AndAlso _
                Not l_str_dictionaryKey.Equals(String.Empty) Then
                ' With A, B and D sharing 1 and C holding 2, visited in the order A, B, C, D, the
                ' result is A, B, D: the first holder is added when the second appears, later
                ' holders as they are met.
                If l_ht_checkItem.Contains(l_str_dictionaryKey) Then
                    If Not l_ht_addedItem.Contains(l_str_dictionaryKey) Then
                        l_a_list.Add(l_ht_checkItem.Item(l_str_dictionaryKey))
                        l_ht_addedItem.Add(l_str_dictionaryKey, l_ht_checkItem.Item(l_str_dictionaryKey))
                    End If

                    l_a_list.Add(l_rcm_info)
                Else
                    l_ht_checkItem.Add(l_str_dictionaryKey, l_rcm_info)
                End If
            End If
        Loop

        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        ' An empty list means no duplicates; entries of different values may interleave in
        ' enumeration order.
        Return l_a_list

    End Function


    ''' <summary>
    ''' 黄色以外のセル色情報が設定されているか否か.
    ''' </summary>
    ''' <returns>黄色以外のセル色情報が設定されているか否(設定されている場合True,設定されていない場合False)</returns>
    ''' <remarks></remarks>
    Public Function HasChangeColorSetting() As Boolean
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)

        Dim l_bl_result As Boolean = False
        Dim l_str_groupName As String

        ' A missing setting comes back as String.Empty, which matches only an empty group name.
        l_str_groupName = _RCM_CONFIG.GetSettingInfo("frmRCMCustomize_sheetCangeColorsetting")

        ' Exact, case-sensitive comparison against this object's group name.
        If l_str_groupName.Equals(GetGroupName()) Then
            l_bl_result = True
        End If

        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return l_bl_result
    End Function
End Class
