' Works out how far a girder's location line should be lengthened where it meets a crossing
' girder, and returns the reshaped location. GetExtendGirderLocation runs a chain of early exits:
' missing input, rounded values rejected by IsCross, plan areas that do not overlap, parallel
' paths, or an IsLL mismatch. Each exit returns the input unchanged. Otherwise it decides for each
' end whether to extend and by how much, calling GetGirderExtendLen1 to measure from that end to
' the farthest side line of the crossing girder. Ends lying inside or on any pole object are not
' extended, and the result is rebuilt as a new line or arc.
Imports Autodesk.Revit.DB
Imports System.Math
Imports GraphicsMathLib
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports CoreFrame
Imports CadLib
Imports ProjectXmlAndImge
Imports ElevationLib
Imports ComponentLib
Imports RevitLib
Imports RevitGeometryLib
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports System.Windows.Forms.TreeListView
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports RevitLib.BDc
Imports UIFramework
Imports Func
Partial Public Class GriderClass
    Inherits BaseGraphy

    '获取延伸段
    ''' <summary>
    ''' 获取延伸段
    ''' </summary>
    ''' <param name="curLocation">待添加的线条</param>
    ''' <param name="curGirder">原始梁</param>
    ''' <param name="poleObjs">图形数组</param>
    ''' <param name="CrossGirder">连接梁</param>
    ''' <returns></returns>
    Private Function GetExtendGirderLocation(ByVal curLocation As CadLib.GraphicsBlock, _
              ByVal curGirder As Autodesk.Revit.DB.Element, _
              ByVal poleObjs() As CadLib.GraphicsBlock, _
              ByVal CrossGirder As Autodesk.Revit.DB.Element) As CadLib.GraphicsBlock
        ' Both inputs are required; with either missing, the location is handed back untouched, as
        ' it is at every early exit below.
        If Nothing Is curLocation OrElse Nothing Is CrossGirder Then
            Return curLocation
        End If
        Dim LineHeight As Double = 0
        Dim LineTop As Double = 0
        ' Values for the current girder, passed as LineTop then LineHeight and later rounded for
        ' the crossing test.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, curGirder, LineTop, LineHeight)
        Dim MBtm As Double = 0
        Dim MHeight As Double = 0
        ' MHeight is filled from the third argument position; GirderLineBtm is later filled from
        ' the same position for the crossing girder, so the comparisons below set like against
        ' like.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, curGirder, MHeight, MBtm, Nothing)
        Dim BegPt As New CadLib.PointDouble
        Dim EndPt As New CadLib.PointDouble
        ' BegPt and EndPt are the two ends, and each may be extended on its own.
        curLocation.GetBegEndPoint(BegPt, EndPt)
        ' Plan area of the current girder, used only for the overlap test with the crossing
        ' girder's area.
        Dim TrimObj As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(curGirder)
        If Nothing Is TrimObj Then
            Return curLocation
        End If
Next1:  '先找到可能连接的第一个墙体
        ' Each end keeps its own length and flag; a flag left True with length zero still goes
        ' through GetExtendPt, moving that end by zero.
        Dim kExtendLen1_Beg As Double = 0       '墙的外皮长(+)
        Dim bExtendFlag1_Beg As Boolean = True  '延伸标志
        Dim kExtendLen1_End As Double = 0       '墙的外皮长(+)
        Dim bExtendFlag1_End As Boolean = True  '延伸标志

        Dim GirderLineTop As Double = 0
        Dim GirderLineBottom As Double = 0
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, _
                        PubModule.m_app, CrossGirder, GirderLineBottom, GirderLineTop)
        ' CInt rounds to the nearest whole number with halves going to even (2.5 becomes 2, 3.5
        ' becomes 4), so IsCross only sees whole numbers.
        Dim BegHeight As Integer = CInt(LineHeight)
        Dim BegBtm As Integer = CInt(LineTop)
        Dim EndHeight As Integer = CInt(GirderLineTop)
        Dim EndBtm As Integer = CInt(GirderLineBottom)

        ' Unless IsCross accepts the rounded values of both girders with a tolerance of zero, the
        ' crossing girder is ignored.
        If Not BaseGraphy.IsCross(BegHeight, BegBtm, EndHeight, EndBtm, 0) Then
            Return curLocation
        End If

        Dim BevelObj As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(CrossGirder)
        Dim curLineObj As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, CrossGirder)
        If Nothing Is BevelObj OrElse Nothing Is curLineObj Then
            Return curLocation
        End If
      
        ' The plan areas must overlap; otherwise the girders do not meet and nothing is extended.
        If Not GraphicsMathLib.OverlayClass.IsOverGraphy(TrimObj, BevelObj) Then
            Return curLocation
        End If
        Dim MidLinePath As CadLib.GraphicsBlock = curLineObj
        Dim GirderLineHeight As Double = 0
        Dim GirderLineBtm As Double = 0
        ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, CrossGirder, GirderLineBtm, GirderLineHeight, Nothing)
        Dim CBegPt As New CadLib.PointDouble
        Dim CEndPt As New CadLib.PointDouble
        ' End points of the crossing girder's path line, used for the parallel test and for the
        ' coincident-end cases below.
        MidLinePath.GetBegEndPoint(CBegPt, CEndPt) '获取此段墙线段路径的两点
        ' A parallel crossing girder cannot cap either end.
        If GraphicsMathLib.ComponentMath.IsParallel(BegPt, EndPt, CBegPt, CEndPt) Then
            Return curLocation
        End If

        Dim Judgement As New Judgement
        ' IsLL result for the current girder, checked against the same test on the crossing
        ' girder.
        Dim BRound As Boolean = Judgement.IsLL(PubModule.m_doc, curGirder)

        '判断墙是否为外墙
        Dim bIsOutWall As Boolean = False
        ' Four cases: both IsLL leaves bIsOutWall False; only the crossing girder IsLL returns
        ' unchanged; only the current girder IsLL sets bIsOutWall True; neither leaves it False.
        If Judgement.IsLL(PubModule.m_doc, CrossGirder) Then
            If BRound Then
                GoTo Next_2
            Else
                Return curLocation
            End If
        End If
        If BRound Then
            bIsOutWall = True
        End If
Next_2:

        '图元与墙物体相交     
        If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(curLocation, BevelObj) Then

            ' First case: the begin point lies inside the crossing area but not on its outline.
            If GraphicsMathLib.LayerObjectClass.IsVisible(BevelObj, BegPt) AndAlso _
                  Not GraphicsMathLib.OverlayClass.IsOnObjPath(BevelObj, BegPt) Then
                If bExtendFlag1_Beg Then
                    '不能在外墙的内部
                    If bIsOutWall Then
                        ' The length starts at zero, so this test passes whenever GirderLineHeight
                        ' is positive; the half-height assigned next is replaced at once by the
                        ' measured distance.
                        If kExtendLen1_Beg < (GirderLineHeight / 2) Then
                            kExtendLen1_Beg = (GirderLineHeight / 2)
                            kExtendLen1_Beg = GetGirderExtendLen1(BegPt, EndPt, CrossGirder)
                        End If
                    Else
                        ' In this case an equal value also blocks extension, unlike the
                        ' coincident-end case below, where equality is settled by IsBigger.
                        If GirderLineBtm >= MHeight Then
                            bExtendFlag1_Beg = False
                        Else
                            If kExtendLen1_Beg < (GirderLineHeight / 2) Then
                                kExtendLen1_Beg = (GirderLineHeight / 2)
                                kExtendLen1_Beg = GetGirderExtendLen1(BegPt, EndPt, CrossGirder)
                            End If
                        End If
                    End If
                End If
            ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(BegPt, CBegPt) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(BegPt, CEndPt) Then
                ' Second case: the begin point coincides with either end of the crossing path
                ' line.
                If bExtendFlag1_Beg Then
                    '不能在外墙的内部
                    If bIsOutWall Then
                        If kExtendLen1_Beg < (GirderLineHeight / 2) Then
                            kExtendLen1_Beg = (GirderLineHeight / 2)
                            kExtendLen1_Beg = GetGirderExtendLen1(BegPt, EndPt, CrossGirder)
                        End If
                    Else
                        If GirderLineBtm > MHeight Then
                            bExtendFlag1_Beg = False
                        ElseIf GirderLineBtm = MHeight Then
                            ' On a tie, IsBigger(CrossGirder, curGirder, False) decides; the end
                            ' is extended only when it returns True.
                            If IsBigger(CrossGirder, curGirder, False) Then
                                If kExtendLen1_Beg < (GirderLineHeight / 2) Then
                                    kExtendLen1_Beg = (GirderLineHeight / 2)
                                    kExtendLen1_Beg = GetGirderExtendLen1(BegPt, EndPt, CrossGirder)
                                End If
                            Else
                                bExtendFlag1_Beg = False
                            End If
                        Else
                            If kExtendLen1_Beg < (GirderLineHeight / 2) Then
                                kExtendLen1_Beg = (GirderLineHeight / 2)
                                kExtendLen1_Beg = GetGirderExtendLen1(BegPt, EndPt, CrossGirder)
                            End If
                        End If
                    End If
                End If
            End If

            ' The end point goes through the same two cases, with the arguments to
            ' GetGirderExtendLen1 swapped so the distance is measured from EndPt.
            If GraphicsMathLib.LayerObjectClass.IsVisible(BevelObj, EndPt) AndAlso _
                   Not GraphicsMathLib.OverlayClass.IsOnObjPath(BevelObj, EndPt) Then
                If bExtendFlag1_End Then
                    '不能在外墙的内部
                    If bIsOutWall Then
                        If kExtendLen1_End < (GirderLineHeight / 2) Then
                            kExtendLen1_End = (GirderLineHeight / 2)
                            kExtendLen1_End = GetGirderExtendLen1(EndPt, BegPt, CrossGirder)
                        End If
                    Else
                        If GirderLineBtm >= MHeight Then
                            bExtendFlag1_End = False
                        Else
                            If kExtendLen1_End < (GirderLineHeight / 2) Then
                                kExtendLen1_End = (GirderLineHeight / 2)
                                kExtendLen1_End = GetGirderExtendLen1(EndPt, BegPt, CrossGirder)
                            End If
                        End If
                    End If
                End If
            ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(EndPt, CBegPt) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(EndPt, CEndPt) Then
                If bExtendFlag1_End Then
                    '不能在外墙的内部
                    If bIsOutWall Then
                        If kExtendLen1_End < (GirderLineHeight / 2) Then
                            kExtendLen1_End = (GirderLineHeight / 2)
                            kExtendLen1_End = GetGirderExtendLen1(EndPt, BegPt, CrossGirder)
                        End If
                    Else
                        If GirderLineBtm > MHeight Then
                            bExtendFlag1_End = False
                        ElseIf GirderLineBtm = MHeight Then
                            If IsBigger(CrossGirder, curGirder, False) Then
                                If kExtendLen1_End < (GirderLineHeight / 2) Then
                                    kExtendLen1_End = (GirderLineHeight / 2)
                                    kExtendLen1_End = GetGirderExtendLen1(EndPt, BegPt, CrossGirder)
                                End If
                            Else
                                bExtendFlag1_End = False
                            End If
                        Else
                            If kExtendLen1_End < (GirderLineHeight / 2) Then
                                kExtendLen1_End = (GirderLineHeight / 2)
                                kExtendLen1_End = GetGirderExtendLen1(EndPt, BegPt, CrossGirder)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Pole objects override everything above: an end inside or on the outline of any pole
        ' keeps its original position.
        If Not poleObjs Is Nothing Then
            For Each obj In poleObjs
                If LayerObjectClass.IsVisible(obj, BegPt) OrElse OverlayClass.IsOnObjPath(obj, BegPt) Then
                    bExtendFlag1_Beg = False
                End If
                If LayerObjectClass.IsVisible(obj, EndPt) OrElse OverlayClass.IsOnObjPath(obj, EndPt) Then
                    bExtendFlag1_End = False
                End If
            Next
        End If

        Dim tmpBeg As CadLib.PointDouble = BegPt
        Dim tmpEnd As CadLib.PointDouble = EndPt
        If bExtendFlag1_Beg Then
            ' Each end moves by its own length along the angle GetLineAngle gives for the line
            ' from that end to the other.
            Dim kAng1 As Double = ComponentMath.GetLineAngle(BegPt, EndPt)
            tmpBeg = ComponentMath.GetExtendPt(BegPt, kAng1, kExtendLen1_Beg)
        End If
        If bExtendFlag1_End Then
            Dim kAng1 As Double = ComponentMath.GetLineAngle(EndPt, BegPt)
            tmpEnd = ComponentMath.GetExtendPt(EndPt, kAng1, kExtendLen1_End)
        End If
        If TypeOf (curLocation) Is PolyLineBlock Then
            ' A polyline result is a fresh straight graphic between the two ends, moved or not.
            Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(tmpBeg, tmpEnd)
        ElseIf TypeOf (curLocation) Is ArcBlock Then
            ' For an arc the moved ends are not used; radius and centre come from the bounding
            ' rectangle DblMbr.
            Dim Radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(CType(curLocation, CadLib.GraphicsBlock).DblMbr)
            Dim CenPt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(CType(curLocation, CadLib.GraphicsBlock).DblMbr)
            ' Angles are mirrored as 360 minus each and swapped, so the sweep keeps its size;
            ' StartAng 30 and EndAng 120 give 240 and 330.
            Dim StartAng As Double = 360 - DirectCast(curLocation, CadLib.ArcBlock).EndAng
            Dim EndAng As Double = 360 - DirectCast(curLocation, CadLib.ArcBlock).StartAng
            Return GraphicsMathLib.LayerObjectClass.ConstructGraphy1(CenPt, Radius, StartAng, EndAng)
        Else
            ' Any other block type is returned as given.
            Return curLocation
        End If
    End Function
    ''' <summary>
    ''' 根据两个点位置找到墙侧平分线,过两点的直线与第一个墙中线的交点距离
    ''' </summary>
    ''' <param name="beginPt"></param>
    ''' <param name="endPt"></param>
    ''' <param name="crossGirder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGirderExtendLen1(ByVal beginPt As CadLib.PointDouble, ByVal endPt As CadLib.PointDouble, ByVal crossGirder As Autodesk.Revit.DB.Element) As Double
        ' Side lines of the crossing girder that run parallel to its mid line; with none, the
        ' length is zero.
        Dim WallSideLine() As CadLib.GraphicsBlock = GetWallSideParallelMidLine(crossGirder, False)
        If WallSideLine Is Nothing OrElse WallSideLine.Count = 0 Then Return 0
        ' A, B and C describe the line through both points as A·x + B·y + C = 0; for beginPt (0,0)
        ' and endPt (10,0) they are 0, -10 and 0.
        Dim A = endPt.Y - beginPt.Y
        Dim B = beginPt.X - endPt.X
        Dim C = (endPt.X * beginPt.Y - beginPt.X * endPt.Y)

        Dim IntersectPt As New CadLib.PointDouble
        Dim LargeLen As Double = 0.0
        For Each line In WallSideLine
            Dim lineBegPt As New CadLib.PointDouble
            Dim lineEndPt As New CadLib.PointDouble
            line.GetBegEndPoint(lineBegPt, lineEndPt)
            Dim A1 = lineEndPt.Y - lineBegPt.Y
            Dim B1 = lineBegPt.X - lineEndPt.X
            Dim C1 = lineEndPt.X * lineBegPt.Y - lineBegPt.X * lineEndPt.Y
            ' Cramer's rule solves both line equations together, with the determinant of their
            ' coefficients as denominator; a side line from (-2,0) to (-2,5) has A1 5, B1 0, C1
            ' 10, giving denominator 50 and the point (-2,0).
            Dim X As Double = (B * C1 - B1 * C) / (A * B1 - A1 * B)
            Dim Y As Double = (C * A1 - C1 * A) / (A * B1 - A1 * B)

            Dim endLen As Double = Sqrt(Abs(X - endPt.X) ^ 2 + Abs(Y - endPt.Y) ^ 2)
            ' The intersection farthest from endPt is kept; in the example, (-2,0) at distance 12
            ' beats (3,0) at distance 7, found from a side line at x = 3.
            If endLen > LargeLen Then
                Dim CrossPt As New CadLib.PointDouble
                CrossPt.X = X
                CrossPt.Y = Y
                IntersectPt = CrossPt
                LargeLen = endLen
            End If
        Next
        ' Returns the distance from beginPt to the kept point, 2 in the example, so the begin end
        ' reaches the side line lying farthest from endPt.
        Return Sqrt(Abs(IntersectPt.X - beginPt.X) ^ 2 + Abs(IntersectPt.Y - beginPt.Y) ^ 2)
    End Function
End Class
