''' <summary>
''' Holds one spreadsheet cell's sheet name, name, background colour and X and Y coordinates, set by
''' a constructor and read back through getter functions; the colour is kept as an Object, so any
''' colour representation can be stored.
''' </summary>
Public Class clsExcelCell
    Private _SHEET_NAME As String
    Private _NAME As String

    Private _COLOR As Object

    Private _X As Integer

    Private _Y As Integer

    ''' <summary>
    ''' Sets every field as given; no argument is checked or converted.
    ''' </summary>
    Public Sub New(ByVal p_str_sheetName As String, _
                   ByVal p_str_name As String, _
                    ByVal p_obj_color As Object, _
                    ByVal p_int_x As Integer, _
                    ByVal p_int_y As Integer)
        _SHEET_NAME = p_str_sheetName
        _NAME = p_str_name
        _COLOR = p_obj_color
        _X = p_int_x
        _Y = p_int_y
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="p_str_name">セル名</param>
    ''' <param name="p_obj_color">セル背景色</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_str_name As String, _
                    ByVal p_obj_color As Object)
        ' Leaves the sheet name Nothing and both coordinates 0, so getSheetName, GetPositionX and
        ' GetPositionY return those defaults for cells built this way.
        _NAME = p_str_name
        _COLOR = p_obj_color
    End Sub

    ''' <summary>
    ''' セル名を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetName() As String
        Return _NAME
    End Function

    ''' <summary>
    ''' セル背景色を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetColor() As Object
        Return _COLOR
    End Function

    ''' <summary>
    ''' セルX座標を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPositionX() As Integer
        Return _X
    End Function

    ''' <summary>
    ''' セルY座標を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPositionY() As Integer
        Return _Y
    End Function

    Public Function getSheetName() As String
        Return _SHEET_NAME
    End Function
End Class
