' Builds axis-aligned CxBoundingBox values around the begin and end points of a GraphicsBlock,
' placed at a given height Z. Both overloads sort the two end coordinates into a minimum and
' maximum for X and Y, then pad outward. The first overload pads every side by one amount; the
' second pads the maximum corner and the minimum corner by separate amounts.
Imports CadLib
Imports CXSolidClass
Public Class CxBoxGeometry

    ''' <summary>
    ''' 根据线对象创建包围盒cxBox
    ''' </summary>
    ''' <param name="lineObj"></param>
    ''' <param name="Z"></param>
    ''' <param name="exLen"></param>
    ''' <returns></returns>
    Public Shared Function CreateCxBoundingBox(ByVal lineObj As GraphicsBlock, ByVal Z As Double, ByVal exLen As Double) As CXSolidClass.CxBoundingBox
        ' Only the two points returned by GetBegEndPoint feed the box; nothing else in the block
        ' is measured.
        Dim StarPoint As New PointDouble, EndPoint As New PointDouble
        lineObj.GetBegEndPoint(StarPoint, EndPoint)
        Dim MaxX As Double = StarPoint.X, MinX As Double = EndPoint.X
        If MinX > MaxX Then
            Dim tem = MinX
            MinX = MaxX
            MaxX = tem
        End If
        Dim MaxY As Double = StarPoint.Y, MinY As Double = EndPoint.Y
        If MinY > MaxY Then
            Dim tem = MinY
            MinY = MaxY
            MaxY = tem
        End If
        ' Example: start (5,2), end (1,4), Z 10, exLen 1 gives corners (0,1,9) and (6,5,11). Z has
        ' no extent of its own, so the box is 2*exLen thick.
        Dim XYZ1 As New CxXYZ(MaxX + exLen, MaxY + exLen, Z + exLen)
        Dim XYZ2 As New CxXYZ(MinX - exLen, MinY - exLen, Z - exLen)
        '获得对象的包围盒
        Dim cxBox As New CxBoundingBox(XYZ2, XYZ1)
        Return cxBox
    End Function
    ''' <summary>
    ''' 根据线对象创建包围盒cxBox  只是主方向X Y 坐标向外侧SET
    ''' </summary>
    ''' <param name="lineObj"></param>
    ''' <param name="Z"></param>
    ''' <param name="upExLen"></param>
    ''' <param name="downExLen"></param>
    ''' <returns></returns>
    Public Shared Function CreateCxBoundingBox(ByVal lineObj As GraphicsBlock, ByVal Z As Double, ByVal upExLen As Double, ByVal downExLen As Double) As CXSolidClass.CxBoundingBox
        Dim StarPoint As New PointDouble, EndPoint As New PointDouble
        lineObj.GetBegEndPoint(StarPoint, EndPoint)
        Dim MaxX As Double = StarPoint.X, MinX As Double = EndPoint.X
        If MinX > MaxX Then
            Dim tem = MinX
            MinX = MaxX
            MaxX = tem
        End If
        Dim MaxY As Double = StarPoint.Y, MinY As Double = EndPoint.Y
        If MinY > MaxY Then
            Dim tem = MinY
            MinY = MaxY
            MaxY = tem
        End If
        ' upExLen pushes out the maximum corner and downExLen the minimum corner on all three
        ' axes, so Z runs from Z - downExLen to Z + upExLen.
        Dim XYZ1 As New CxXYZ(MaxX + upExLen, MaxY + upExLen, Z + upExLen)
        Dim XYZ2 As New CxXYZ(MinX - downExLen, MinY - downExLen, Z - downExLen)
        '获得对象的包围盒
        Dim cxBox As New CxBoundingBox(XYZ2, XYZ1)
        Return cxBox
    End Function
End Class
