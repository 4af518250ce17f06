''' <summary>
''' ＲＣＭ構成情報で不正な値が設定されていたときにスローされる例外.
''' </summary>
''' <remarks></remarks>
Public Class clsRcmInvalidSettingException
    Inherits Exception
    ''' <summary>
    ''' GetMaxColumnCount throws this with the same resource text it logs as an error.
    ''' </summary>
    Public Sub New(ByVal p_str_message As String)
        ' ベースクラスコンストラクタを呼び出してメッセージを設定
        MyBase.New(p_str_message)
    End Sub
End Class
