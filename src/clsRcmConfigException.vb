''' <summary>
''' RCM構成の設定ファイルで不正な設定があった場合の例外.
''' </summary>
''' <remarks></remarks>
Public Class clsRcmConfigException
    Inherits Exception
    ''' <summary>
    ''' The message given here is what the inherited Message property returns.
    ''' </summary>
    Public Sub New(ByVal p_str_message As String)
        MyBase.New(p_str_message)
    End Sub
End Class
