''' <summary>
''' RCM出力情報に関する項目を管理するためのクラス.
''' </summary>
''' <remarks></remarks>
Public Class clsRCMOutputColumnInfo

    Private _ITEM_NAME As String
    ''' <summary>
    ''' Orders are kept as text. The clsRCMOutputInfo searches compare them with CStr of an integer,
    ''' so a stored "01" never matches 1.
    ''' </summary>
    Private _COLUMN_ORDER As String
    Private _SORT_PRIORITY As String

    ''' <summary>
    ''' Set only by SetSortOrder and SetColumnOrder; the constructor and SetOutputOrder leave it
    ''' unchanged.
    ''' </summary>
    Private _IS_CHANGED As Boolean = False

    ''' <summary>
    ''' Never changed after construction. clsRCMOutputInfo.Add applies CInt to it, so it must be
    ''' numeric.
    ''' </summary>
    Private _DEFAULT_COLUMN_ORDER As String
    Private _OUTPUT_ORDER As String
    Private _IS_KEY_CONTROL As Boolean = False 'アイテムの属性が整理番号に関するものであればtrueを、そうでなければfalseをもつ。
    Private _IS_HIDE_COLUMN As Boolean = False '非表示列であればtrueが設定される。
    Private _CELL_INTERIOR_COLOR As Object
    ''' <summary>
    ''' 関連するセル
    ''' </summary>
    ''' <remarks></remarks>
    Private _RELATION_CELL As New ArrayList

    ''' <summary>
    ''' 関連するセルを追加します.
    ''' </summary>
    ''' <param name="p_cls_excelCell">追加するエクセルセル</param>
    ''' <remarks></remarks>
    Public Sub AddRelationalCell(ByVal p_cls_excelCell As clsExcelCell)
        _RELATION_CELL.Add(p_cls_excelCell)
    End Sub

    ''' <summary>
    ''' 関連するセルの数を返します.
    ''' </summary>
    ''' <returns>関連セル数</returns>
    ''' <remarks></remarks>
    Public Function RelationalCellCount() As Integer
        Return _RELATION_CELL.Count
    End Function

    ''' <summary>
    ''' 関連するセルを返します.
    ''' </summary>
    ''' <param name="p_int_itemNumber">返すセルの指定.(0から開始)</param>
    ''' <returns>指定されたアイテム</returns>
    ''' <remarks></remarks>
    Public Function RelationalCell(ByVal p_int_itemNumber As Integer) As clsExcelCell
        ' The index is zero-based, and an index out of range throws ArgumentOutOfRangeException.
        Return DirectCast(_RELATION_CELL(p_int_itemNumber), clsExcelCell)
    End Function

    ''' <summary>
    ''' クラスの新しいインスタンスを初期化します.
    ''' </summary>
    ''' <param name="p_str_itemName">項目名称</param>
    ''' <param name="p_str_columnOrder">列順序</param>
    ''' <param name="p_str_sortPriority">ソート優先度</param>
    ''' <param name="p_str_outputOrder">初期の出力順序</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_str_defaultOutputOrder As String,
                   ByVal p_str_itemName As String,
                   ByVal p_str_columnOrder As String,
                   ByVal p_str_sortPriority As String,
                   ByVal p_str_outputOrder As String)
        '' 変数に値を渡す.
        _DEFAULT_COLUMN_ORDER = p_str_defaultOutputOrder
        ' The first argument is stored as the default column order, and the last one as the output
        ' order.
        _ITEM_NAME = p_str_itemName
        _COLUMN_ORDER = p_str_columnOrder

        ' A non-numeric priority is stored as Nothing. Duplicate checks and sort-number searches
        ' then skip this column.
        If IsOnlyNumber(p_str_sortPriority) Then
            _SORT_PRIORITY = p_str_sortPriority
        Else
            '優先度が数値以外の場合数値化されていないソート優先度に設定
            '設定する
            _SORT_PRIORITY = Nothing
        End If
        _OUTPUT_ORDER = p_str_outputOrder
    End Sub

    ''' <summary>
    ''' 非表示設定列であるか否かを返す.
    ''' </summary>
    ''' <returns>非表示設定列であるか否(ture: 表示しない, false:表示する)</returns>
    ''' <remarks></remarks>
    Public Function IsHideColumn() As Boolean
        Return _IS_HIDE_COLUMN
    End Function

    ''' <summary>
    ''' 非表示設定列であるか否かを設定する.
    ''' </summary>
    Public Sub SetIsHideColumn(ByVal p_bl_isHideColumn As Boolean)
        _IS_HIDE_COLUMN = p_bl_isHideColumn
    End Sub

    ''' <summary>
    ''' キーコントロールであるか否かを設定する.
    ''' </summary>
    ''' <param name="p_bl_isKeyControl">キーコントロールであるか否か</param>
    ''' <remarks></remarks>
    Public Sub SetIsKeycontrol(ByVal p_bl_isKeyControl As Boolean)
        _IS_KEY_CONTROL = p_bl_isKeyControl
    End Sub

    ''' <summary>
    ''' キーコントロールであるか否かを返す.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsKeyControl() As Boolean
        Return _IS_KEY_CONTROL
    End Function

    ''' <summary>
    ''' 項目の名称を返す.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetItemName() As String
        Return _ITEM_NAME
    End Function

    ''' <summary>
    ''' 列順序を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetColumnOrder() As String
        Return _COLUMN_ORDER
    End Function

    ''' <summary>
    ''' 初期状態の列順序を返す.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDefaultColumnOrder() As String
        Return _DEFAULT_COLUMN_ORDER
    End Function

    ''' <summary>
    ''' ソート優先度を返す.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSortOrder() As String
        Return _SORT_PRIORITY

    End Function

    ''' <summary>
    ''' 出力順序を返す.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOutputOrder() As String
        Return _OUTPUT_ORDER
    End Function

    ''' <summary>
    ''' 出力順序を設定する.
    ''' </summary>
    ''' <param name="p_str_outputOrder"></param>
    ''' <remarks></remarks>
    Public Sub SetOutputOrder(ByVal p_str_outputOrder As String)
        _OUTPUT_ORDER = p_str_outputOrder
    End Sub

    ''' <summary>
    ''' ソート順序を設定する.
    ''' </summary>
    ''' <param name="p_str_sortOrder">設定するソート順序</param>
    ''' <remarks></remarks>
    Public Sub SetSortOrder(ByVal p_str_sortOrder As String)
        ' Same numeric rule as the constructor. The change flag is set even when the result is
        ' Nothing or equals the old value.
        If IsOnlyNumber(p_str_sortOrder) Then
            _SORT_PRIORITY = p_str_sortOrder
        Else
            _SORT_PRIORITY = Nothing
            '優先度が数値以外の場合数値化されていないソート優先度に設定
            '設定する
        End If

        '値が変更されたことを設定する.
        _IS_CHANGED = True
    End Sub

    ''' <summary>
    ''' 列順序を設定する.
    ''' </summary>
    ''' <param name="p_str_columnOrder">設定する列順序</param>
    ''' <remarks></remarks>
    Public Sub SetColumnOrder(ByVal p_str_columnOrder As String)
        ' Unlike the sort order, no numeric check is made here; the search by column number
        ' compares the value as text.
        _COLUMN_ORDER = p_str_columnOrder
        '値が変更されたことを設定する.
        _IS_CHANGED = True
    End Sub

    ''' <summary>
    ''' 項目に変更が加えられているか否かを返す.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsChanged() As Boolean
        Return _IS_CHANGED
    End Function

    ''' <summary>
    ''' セルの背景色を返す.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCellInteriorColor() As Object
        Return _CELL_INTERIOR_COLOR
    End Function

    ''' <summary>
    ''' セルの背景色を設定する.
    ''' </summary>
    ''' <param name="p_obj_color">設定するセルの背景色</param>
    ''' <remarks></remarks>
    Public Sub SetCellInteriorColor(ByVal p_obj_color As Object)
        _CELL_INTERIOR_COLOR = p_obj_color
    End Sub
End Class
