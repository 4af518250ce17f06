''' <summary>
''' Wraps the option-control template workbook and supplies the names of its sheets. The assessment
''' report and control assessment sheet names come from message resources the first time they are
''' requested and are kept in fields afterwards, while the config, config-item and version sheet
''' names are fixed strings. OpenOptionControlTemplate opens either the given path or the configured
''' template path through the inherited Open, and ExistVersionSheet and GetVersion then work on that
''' opened workbook.
''' </summary>
Public Class clsOptionControlTemplate
    Inherits clsExcelBook

    ''' <summary>
    ''' コンフィグ情報が記入されているシート名.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ConfigSheet As String = "ConfigSheet"

    ''' <summary>
    ''' コンフィグ情報が記入されているシートの項目行のシート名.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ConfigItem As String = "ConfigItem"

    ''' <summary>
    ''' シートバージョン
    ''' </summary>
    ''' <remarks></remarks>
    Private _VersionSheetName As String = "Version"

    ''' <summary>
    ''' バージョン番号
    ''' </summary>
    ''' <remarks></remarks>
    Private _Version As String

    ''' <summary>
    ''' テンプレートファイルのパス
    ''' </summary>
    ''' <remarks></remarks>
    Private _PATH As String

    ''' <summary>
    ''' アサスメントレポートシート名
    ''' </summary>
    ''' <remarks></remarks>
    Private _ASSESSMENT_REPORT_SHEET_NAME As String

    ''' <summary>
    ''' コントロールアサスメントシート名
    ''' </summary>
    ''' <remarks></remarks>
    Private _CONTROL_ASSESSMENT_SHEET_NAME As String

    ''' <summary>
    ''' アサスメントレポートシートシート名の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAssessmentReportSheetName() As String
        'ログ機能
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)

        ' Cached after the first non-empty lookup; an empty or Nothing resource result is looked
        ' up again on the next call.
        If isNothingOrEmpty(_ASSESSMENT_REPORT_SHEET_NAME) Then
            _ASSESSMENT_REPORT_SHEET_NAME = GetMessage("clsOptionControlTemplate_assessmentRreport", Nothing)
        End If

        'ログ機能
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return _ASSESSMENT_REPORT_SHEET_NAME
    End Function

    ''' <summary>
    ''' コントロールアサスメントシート名取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetControlAssessmentSheetName() As String
        'ログ機能
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)

        ' Same lazy caching as the assessment report name above.
        If isNothingOrEmpty(_CONTROL_ASSESSMENT_SHEET_NAME) Then
            _CONTROL_ASSESSMENT_SHEET_NAME = GetMessage("clsOptionControlTemplate_controlAssessment", Nothing)
        End If

        'ログ機能
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return _CONTROL_ASSESSMENT_SHEET_NAME
    End Function

    ''' <summary>
    ''' バージョンシート名を取得する.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVersionSheetName() As String
        Return _VersionSheetName
    End Function

    ''' <summary>
    ''' パスを取得する.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPath() As String
        Return _PATH
    End Function

    ''' <summary>
    ''' コンフィグシートシート名を返す.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConfigSheetName() As String
        Return _ConfigSheet
    End Function

    ''' <summary>
    ''' コンフィグ情報が記入されているシートの項目行のシート名.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConfigItemSheetName() As String
        Return _ConfigItem
    End Function

    ''' <summary>
    ''' コントロール管理台帳用テンプレートファイルを開く.
    ''' </summary>
    ''' <param name="p_str_path">エクセルファイルパス</param>
    ''' <remarks></remarks>
    Public Sub OpenOptionControlTemplate(Optional ByVal p_str_path As String = "",
                                         Optional ByVal p_bl_setLangSetting As Boolean = True)

        'ログ機能
        Dim l_str_path As String

        clsLogger.getInstance().WritLog(clsLogger.logMode._start)

        '/////////////////////
        'パラメータの整理
        '/////////////////////
        If p_str_path = "" Then
            l_str_path = GetOptionControlTemplatePath()
        Else
            l_str_path = p_str_path
        End If
        ' p_bl_setLangSetting is passed straight through as Open's fourth argument.
        Open(l_str_path, False, False, p_bl_setLangSetting)

        ' _PATH always receives the configured template path, even when p_str_path named another
        ' file, so GetPath reports that configured location.
        _PATH = GetOptionControlTemplatePath()
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
    End Sub

    ''' <summary>
    ''' バージョンシートが存在するか否かを返す.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ExistVersionSheet() As Boolean
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        Dim l_bl_return As Boolean

        ' Checks only for a sheet named Version in the opened workbook.
        l_bl_return = ExistSheet(_VersionSheetName)

        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return l_bl_return
    End Function

    ''' <summary>
    ''' バージョン番号を返す.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetVersion() As String
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)

        Dim l_str_return As String
        ' Both coordinates come from message resources; CInt throws InvalidCastException if a
        ' resource text is not numeric, and this happens before the _Version check.
        Dim l_int_positionX As Integer = CInt(GetMessage("clsOptionControlTemplate_versionPositionX", Nothing))
        Dim l_int_positionY As Integer = CInt(GetMessage("clsOptionControlTemplate_versionPositionY", Nothing))

        If _Version Is Nothing Then
            ' Row comes before column in GetCellStringValue; the value read is returned, and this
            ' function does not store it in _Version.
            l_str_return = GetCellStringValue(_VersionSheetName, l_int_positionY, l_int_positionX)
        End If
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return l_str_return
    End Function

End Class
