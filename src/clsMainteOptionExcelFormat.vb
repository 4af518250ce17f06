''' <summary>
''' Wraps a maintenance-option workbook that is opened at construction, and reads or writes the
''' single text cell on the ConfigSheet sheet holding the special row-colour setting. Both accessors
''' log start and end through the shared logger and pass the row coordinate before the column to the
''' inherited cell helpers.
''' </summary>
Public Class clsMainteOptionExcelFormat
    Inherits clsExcelBook

    Private _ConfigSheet As String = "ConfigSheet"

    ''' <summary>
    ''' 黄色以外の行色変更情報のX座標
    ''' </summary>
    ''' <remarks></remarks>
    Private _specialColorCellXPosition As Integer = 6 '6 : 7列目

    ''' <summary>
    ''' 黄色以外の行色変更情報のy座標
    ''' </summary>
    ''' <remarks></remarks>
    Private _specialColorCellYPosition As Integer = 2 '2 : 3行目

    Private _ConfigItem As String = "ConfigItem"
    Private _VersionSheetName As String = "Version"

    ''' <summary>
    ''' メンテナンスオプション用テンプレートを開きます.
    ''' </summary>
    ''' <param name="p_str_fileName">エクセルファイル名</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_str_fileName As String)
        ' Opening here means the accessors below need no separate open call.
        Open(p_str_fileName, False, False, True)
    End Sub

    ''' <summary>
    ''' 黄色以外の行色変更情報のデータを取得する.
    ''' </summary>
    ''' <returns>黄色以外の行色変更情報のデータ</returns>
    ''' <remarks></remarks>
    Public Function GetSpecialColorChangeData() As String
        'ログ機能
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)

        Dim l_str_value As String
        ' The inherited helpers take the row (Y) before the column (X), so the Y field comes first
        ' in the argument list.
        l_str_value = GetCellStringValue(_ConfigSheet,
                                     _specialColorCellYPosition,
                                         _specialColorCellXPosition)
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return l_str_value
    End Function

    ''' <summary>
    ''' 黄色以外の行色変更情報のデータを設定する.
    ''' </summary>
    ''' <param name="p_str_value">黄色以外の行色変更情報のデータ</param>
    ''' <returns>値が正しくセットされたか否か.
    ''' <para>true : 値がセットされた場合</para>
    ''' <para>False: 値がセットされなかった場合.</para></returns>
    ''' <remarks></remarks>
    Public Function SetSpecialColorChangeData(ByVal p_str_value As String) As Boolean
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        SetCellStringValue(_ConfigSheet,
                            _specialColorCellYPosition,
                            _specialColorCellXPosition,
                            p_str_value)
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        ' No path returns False; the result is True whenever SetCellStringValue returns normally.
        Return True
    End Function
End Class
