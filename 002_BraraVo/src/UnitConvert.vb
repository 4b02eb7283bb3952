' Converts lengths between millimeters, typographic points at 72 per inch and screen pixels at a
' fixed 96 per inch, using 25.4 mm per inch.
Imports Microsoft.VisualBasic
Imports System

''' <summary>
''' 单位转换
''' </summary>
Public Class UnitConvert

    ''' <summary>
    ''' 点换算为毫米
    ''' </summary>
    Public Shared Function PointToMM(ByVal Point As Single) As Single
        Return Point * (1 / 72) * 25.4
    End Function
    ''' <summary>
    ''' 毫米换算为点
    ''' </summary>
    Public Shared Function MMToPoint(ByVal MM As Single) As Integer
        Return CInt(MM * 72 * (1 / 25.4))
    End Function

    ''' <summary>
    ''' 象素换算为毫米
    ''' </summary>
    Public Shared Function PixelToMM(ByVal Pixel As Integer) As Single
        Return Pixel * (1 / 96) * 25.4
    End Function
    ''' <summary>
    ''' 毫米换算为象素
    ''' </summary>
    Public Shared Function MMToPixel(ByVal MM As Single) As Integer
        ' CInt rounds to the nearest integer, so 10 mm gives 37.795 and becomes 38 pixels.
        Return CInt(MM * 96 * (1 / 25.4))
    End Function

End Class
