Partial Public Class clsRcmTemplate
    ''' <summary>
    ''' Cell of the config sheet that holds the special colour setting: column 6, row 2, the cell
    ''' the maintenance option workbook uses too.
    ''' </summary>
    Private Function zGetSpecialColorPoint() As Drawing.Point
        _SpecialColorChangeCellPoint = New Drawing.Point(6, 2)
        Return _SpecialColorChangeCellPoint
    End Function
End Class
