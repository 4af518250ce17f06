''' <summary>
''' エクセル出力の例外クラス.
''' </summary>
''' <remarks></remarks>
Public Class clsExcelException
    Inherits Exception

    Private _EXCEPTION As Exception
    ''' <summary>
    ''' Only the message reaches the base Exception; no inner exception is passed.
    ''' </summary>
    Public Sub New(ByVal p_str_message As String)
        MyBase.New(p_str_message)
    End Sub
End Class
