''' <summary>
''' 配送ファイルに関する情報を保持するクラス
''' </summary>
Public Class clsDistributionFile

    ''' <summary>ファイル名（フルパス）</summary>
    Private fileName As String

    ''' <summary>配送データに関する情報</summary>
    Private distributionInfo As clsDistributionInfo

    ''' <summary>デフォルトのIGを上書きする配送を行うか？</summary>
    Private _defaultIgs As Boolean = False

    ''' <summary>
    ''' Import mode starts as _normal and changes only through SetImportMode, so a caller that never
    ''' sets it reads _normal from GetImportMode.
    ''' </summary>
    Private _importMode As modDistributionUtil.importMode = modDistributionUtil.importMode._normal

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="p_str_fileName">ファイル名（フルパス）</param>
    Public Sub New(p_str_fileName As String, Optional ByVal p_bool_isDefaultIgs As Boolean = False)
        ' Only the path and the overwrite flag are set here; distributionInfo stays Nothing until
        ' setDistributionInfo is called.
        fileName = p_str_fileName
        _defaultIgs = p_bool_isDefaultIgs
    End Sub

    Public Sub SetImportMode(ByVal p_importMode As modDistributionUtil.importMode)
        Me._importMode = p_importMode
    End Sub
    Public Function GetImportMode() As modDistributionUtil.importMode
        Return Me._importMode
    End Function

    ''' <summary>
    ''' デフォルトのIGファイルを上書きするか？
    ''' </summary>
    Public Function IsDefaultIgs() As Boolean
        ' Nothing in this class changes this flag after construction, so it keeps the value passed
        ' to New.
        Return _defaultIgs
    End Function

    ''' <summary>
    ''' 配送情報を設定します
    ''' </summary>
    ''' <param name="p_cls_distributionInfo">設定する配送情報</param>
    Friend Sub setDistributionInfo(p_cls_distributionInfo As clsDistributionInfo)
        ' Each call replaces any earlier info; the class reference itself is stored, not a copy.
        distributionInfo = p_cls_distributionInfo
    End Sub

    ''' <summary>
    ''' ファイル名を取得します
    ''' </summary>
    ''' <returns>ファイル名</returns>
    Friend Function GetDistributionFileName() As String
        Return fileName
    End Function

    ''' <summary>
    ''' 配送情報を取得します
    ''' </summary>
    ''' <returns>配送情報</returns>
    Friend Function GetDistributionInfo() As clsDistributionInfo
        ' Returns Nothing if setDistributionInfo has not yet been called.
        Return distributionInfo
    End Function
End Class
