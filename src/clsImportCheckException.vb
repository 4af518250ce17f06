''' <summary>
''' インポート時のエラーチェックの際に使用する例外クラス.
''' </summary>
''' <remarks></remarks>
Public Class clsImportCheckException
    Inherits Exception
    ''' <summary>
    ''' Accepts only a message, which the inherited Message property returns.
    ''' </summary>
    Public Sub New(ByVal p_str_message As String)
        ' ベースクラスコンストラクタを呼び出してメッセージを設定
        MyBase.New(p_str_message)
    End Sub
End Class
