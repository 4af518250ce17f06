''' <summary>
''' Opens the risk control dictionary workbook and reads its Config sheet: the data start row, the
''' number of columns, and a table mapping each control name to its column number.
''' LoadColumnDefinition fills two hashtables, one for each direction. The three lookup methods read
''' only those tables, so LoadColumnDefinition must run after openDictionary and before any lookup.
''' </summary>
Public Class clsRiskDictionary
    Inherits clsExcelBook

    Private _MESSAGE_SHEET As String = "Message"
    Private _COLUMN_COUNT As String = "ColumnCount"
    Private _START_POSITION As String = "StartPos"
    Private _SHEET_CONFIG As String = "Config"
    Private _SHEET_RISKDICTIONARY As String = "RiskDictionary"
    Private _COLUMN_CNT As Integer = 0
    Private _START_POSITION_ROW As Integer = 0
    Private _COLUMN_DEFINITION_HASH As Hashtable = New Hashtable()
    Private _REVERSE_COLUMN_DEFINITION_HASH As Hashtable = New Hashtable()

    Private _RISK_DICTIONARY_COLUMN_NUMBER As String = "RiskDictionaryColumNo"
    Private _RISK_DICTIONARY_COLUMN_NUMBER_ENG_VER As String = "RiskDictionaryColumnNo"
    Private _CONTROL_NAME As String = "ControlName"

    '-----------------------------------------------------------------------------
    '
    ' 機能：リスクコントロール記述簡易辞書をオープン
    '-----------------------------------------------------------------------------
    Public Sub openDictionary(ByVal p_str_fileName As String)
        Me.Open(p_str_fileName, False, False, True)
    End Sub

    Public Function getDataSheetName() As String
        Return Me._SHEET_RISKDICTIONARY
    End Function
    ''' <summary>
    ''' Configシートに設定されたデータ開始行数を取得する
    ''' </summary>
    ''' <returns>データ開始行</returns>
    Public Function GetStartPosition() As Integer
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        Dim intRow As Integer

        Dim point_POSITION_CONFIG As System.Drawing.Point = New Drawing.Point()
        ' When _START_POSITION_ROW is zero, the row is the value in the cell to the right of the
        ' StartPos label, found by a vertical search from (1,1). CInt throws if that cell is not
        ' numeric.
        If Me._START_POSITION_ROW = 0 Then
            point_POSITION_CONFIG = VerticalDirectionPointSearch(Me._SHEET_CONFIG, 1, 1, Me._START_POSITION)
            intRow = CInt(GetCellStringValue(Me._SHEET_CONFIG, point_POSITION_CONFIG.Y, point_POSITION_CONFIG.X + 1))
        Else
            intRow = Me._START_POSITION_ROW
        End If
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        GetStartPosition = intRow
    End Function

    ''' <summary>
    ''' Configシートに設定された列数を取得する
    ''' </summary>
    ''' <returns>列数</returns>
    Public Function GetColumnCount() As Integer
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        Dim intColumnCount As Integer
        Dim point_POSITION_CONFIG As System.Drawing.Point = New Drawing.Point()
        ' Same lookup as GetStartPosition, using the ColumnCount label and _COLUMN_CNT.
        If Me._COLUMN_CNT = 0 Then
            point_POSITION_CONFIG = VerticalDirectionPointSearch(Me._SHEET_CONFIG, 1, 1, Me._COLUMN_COUNT)
            intColumnCount = CInt(GetCellStringValue(Me._SHEET_CONFIG, point_POSITION_CONFIG.Y, point_POSITION_CONFIG.X + 1))
        Else
            intColumnCount = Me._COLUMN_CNT

        End If
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        GetColumnCount = intColumnCount
    End Function

    Public Sub LoadColumnDefinition()
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        ' Both tables are cleared first, so loading again does not hit Hashtable.Add's
        ' duplicate-key error.
        Me._COLUMN_DEFINITION_HASH.Clear()
        Me._REVERSE_COLUMN_DEFINITION_HASH.Clear()
        Dim intColumn As Integer
        Dim controlPoint As Point = HorizontalDirectionPointSearch(Me._SHEET_CONFIG, 1, 1, Me._CONTROL_NAME)
        Dim dictionaryPoint As Point = HorizontalDirectionPointSearch(Me._SHEET_CONFIG, 1, 1, Me._RISK_DICTIONARY_COLUMN_NUMBER)

        ' Japanese and Chinese editions label the column-number header differently from other
        ' editions.
        If (IsJapaneseEdition() Or IsChineseEdition()) Then
            dictionaryPoint = HorizontalDirectionPointSearch(Me._SHEET_CONFIG, 1, 1, Me._RISK_DICTIONARY_COLUMN_NUMBER)
        Else
            dictionaryPoint = HorizontalDirectionPointSearch(Me._SHEET_CONFIG, 1, 1, Me._RISK_DICTIONARY_COLUMN_NUMBER_ENG_VER)
        End If
        Dim strControlName As String

        ' Definitions sit in the rows under the header row, one row per column, so a column count
        ' of 3 reads rows 2, 3 and 4. Each name and each column number must be unique, since Add
        ' throws on a duplicate key in either table.
        For count As Integer = 2 To GetColumnCount() + 1
            strControlName = GetCellStringValue(Me._SHEET_CONFIG, count, controlPoint.X)
            intColumn = CInt(GetCellStringValue(Me._SHEET_CONFIG, count, dictionaryPoint.X))
            Me._COLUMN_DEFINITION_HASH.Add(strControlName, intColumn)
            Me._REVERSE_COLUMN_DEFINITION_HASH.Add(intColumn, strControlName)
        Next
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
    End Sub

    Public Function existControl(ByVal p_str_controlName As String) As Boolean
        Return Me._COLUMN_DEFINITION_HASH.Contains(p_str_controlName)
    End Function

    Public Function GetControlNameByColNo(ByVal p_int_columnNo As Integer) As String
        ' A column number that is not in the table gives Nothing.
        Return Me._REVERSE_COLUMN_DEFINITION_HASH(p_int_columnNo)
    End Function

    Public Function getColNoByControlName(ByVal p_str_controlName As String) As Integer
        ' A name that is not in the table gives Nothing, which converts to 0 in the Integer
        ' return.
        Return Me._COLUMN_DEFINITION_HASH(p_str_controlName)
    End Function
End Class
