' Adds one 3D element through PubModule.Cad3D.AddIFCYX, built from the line of feature number fno
' - 1 and a cross-section outline. CPTView runs the base view and calls AddData only when
' SetCptColor returns False. AddData takes the line's endpoints and height and reads the 方向 layer
' parameter. It then gets the section from GetYXAreaObj, which builds either a custom outline or a
' mapSz rectangle and passes it through MoveObjY.
Imports CadLib
Public Class YXClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 833
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)

        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim gr As New CadLib.GraphyRec
        ' Geometry and heights are read from feature number fno - 1, while AddIFCYX still receives
        ' the original fno.
        Dim temp As GraphicsBlock = PubModule.CadObj.GetObjValue(fno - 1, fid, gr)
        If temp Is Nothing Then Exit Sub
        Dim pt1 = New CadLib.PointDouble(), pt0 = New CadLib.PointDouble()
        temp.GetBegEndPoint(pt0, pt1)


        Dim upCgr As Double
        Dim UpDown = 0
        Dim defaultHeight = 0
        Dim fIndex = 0


        Func.UpDownHeightClass.GetYXUDHeight(PubModule.CadObj, fno - 1, fid,
                                               curfloorHeight, UpDown, defaultHeight)


        upCgr = 0
        ' upCgr stays 0 unless Getlay_Param writes the 方向 value into it.
        fIndex = 0

        Func.LayParamClass.Getlay_cpt_itemIds(gr.status, 0, 0, 0, fIndex)
        Func.LayParamClass.Getlay_Param(fIndex, "方向", upCgr)
        Dim objYX As CadLib.GraphicsBlock = GetYXAreaObj(gr.type, upCgr)
        Dim ang As Double = upCgr + 90
        Dim ang2 As Double = Func.ComponentMath.GetLineAngle(pt0, pt1)
        ' When the line points along upCgr + 90 degrees, its endpoints are swapped. For example,
        ' with upCgr 0 a line at 90 degrees is passed from pt1 to pt0.
        If Func.ComponentMath.IsSameAngle1(ang2, ang) Then

            ' The start and end levels are both floorHeight + UpDown, so the element is level.
            PubModule.Cad3D.AddIFCYX(fno, fid, temp.PenCode, pt1, pt0, objYX, floorHeight + UpDown, floorHeight + UpDown)
        Else
            PubModule.Cad3D.AddIFCYX(fno, fid, temp.PenCode, pt0, pt1, objYX, floorHeight + UpDown, floorHeight + UpDown)
        End If


    End Sub
    Private Function GetYXAreaObj(ByVal type As Integer, ByVal Angle As Double) As CadLib.GraphicsBlock
        Dim objRtn As CadLib.GraphicsBlock = Nothing
        Dim gType As Integer
        Dim ssOrj As New CadLib.PointDouble
        Dim ssEnd As New CadLib.PointDouble
        gType = Func.MemoryProperDataClass.GetGraphyType(type)
        Dim pubid = Func.MemoryProperDataClass.GetPubId(type)
        Angle = Angle + 90
        If Func.ZDYAreaClass.IsZDYArea(gType) = True Then
            Dim bt As Double = 0, th As Double = 0
            Func.ZDYAreaClass.GetZDYAreaWidth(pubid, bt, th)
            ' The custom outline is shifted left by half of bt minus th, for example bt 200 and th
            ' 100 give an origin X of -50.
            ssOrj.X = -(bt - th) / 2

            Func.ZDYAreaClass.GetZDYgraphy(ssOrj, pubid, gType, 0, objRtn, 90)
        Else
            Dim mapSz() As Integer = Nothing
            Func.DBOperationClass.GetMapInfoById(pubid, mapSz)
            Dim pts(4) As CadLib.PointDouble
            ' This builds a mapSz(0) by mapSz(1) rectangle centred on ssOrj, closed by repeating
            ' the first corner as pts(4). For example 400 by 200 gives corners from (-200,-100) to
            ' (200,100) about the origin.
            pts(0).X = ssOrj.X - mapSz(0) / 2
            pts(0).Y = ssOrj.Y - mapSz(1) / 2
            pts(1).X = ssOrj.X + mapSz(0) / 2
            pts(1).Y = ssOrj.Y - mapSz(1) / 2
            pts(2).X = ssOrj.X + mapSz(0) / 2
            pts(2).Y = ssOrj.Y + mapSz(1) / 2
            pts(3).X = ssOrj.X - mapSz(0) / 2
            pts(3).Y = ssOrj.Y + mapSz(1) / 2
            pts(4) = pts(0)
            For i = 0 To pts.Length - 1
                Func.ComponentMath.RotatePoint(pts(i), 0, ssOrj)
            Next
            objRtn = Func.LayerObjectClass.ConstructGraphy(pts)
        End If
        Return MoveObjY(objRtn)
    End Function

    ''' <summary>
    ''' Finds the highest Y of the outline and passes it, with 270, to GetMoveObj, returning the
    ''' moved copy. A Nothing input returns Nothing.
    ''' </summary>
    Private Function MoveObjY(ByVal AreaObj As GraphicsBlock) As GraphicsBlock
        If AreaObj Is Nothing Then Return Nothing
        Dim newGrphy As GraphicsBlock = Nothing
        Dim maxY As Double = Double.MinValue
        If TypeOf AreaObj Is PolyLineBlock Then
            For i = 0 To CType(AreaObj, PolyLineBlock).ps.Length - 1
                If CType(AreaObj, PolyLineBlock).ps(i).Y > maxY Then
                    maxY = CType(AreaObj, PolyLineBlock).ps(i).Y
                End If
            Next
        ElseIf TypeOf AreaObj Is UnionBlock Then
            Dim pt1 As New PointDouble, pt2 As New PointDouble, temp As GraphicsBlock
            ' Union members are indexed from 1 to Count, and only each member's begin and end
            ' points count toward maxY.
            For i As Integer = 1 To CType(AreaObj, UnionBlock).data.Count
                temp = CType(AreaObj, UnionBlock).data(i)
                temp.GetBegEndPoint(pt1, pt2)
                If pt1.Y > maxY Then maxY = pt1.Y
                If pt2.Y > maxY Then maxY = pt2.Y
            Next
        End If
        ' If the outline is neither a polyline nor a union, maxY is still Double.MinValue when it
        ' reaches GetMoveObj.
        Func.LayerObjectClass.GetMoveObj(AreaObj, maxY, 270, newGrphy)
        Return newGrphy
    End Function
End Class
