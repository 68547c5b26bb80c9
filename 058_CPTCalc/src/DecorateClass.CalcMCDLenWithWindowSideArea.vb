' Measures how the openings in colMCD cut a horizontal band on one wall, and how much side area
' their edges add. The band runs from a reference level (the mean of two board heights) up to
' qjHeight. For each opening, CalcMCDLen takes its 2D outline, or its per-height slices for
' triangles, moves it onto the wall line WallObj and finds the overlap. An opening that reaches
' past the band adds its overlap length to the returned total. Any other opening adds overlap
' length times a height to windownArea and a text term to formula. Side areas are gathered into
' four string buckets and are only joined into windowsideFormula after the loop, and col3DCheckId
' collects the id of every opening that added length or window area.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports CadLib
Imports GeometryLib
Imports Graphics2DLib
Imports Graphics2DLib.DgnConstruct
Imports Graphics2DLib.Graphics2D

Imports System.Math
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports RevitLib
Imports RevitLib.BaseRevit
Imports GraphicsMathLib
Imports BaseControlLib
Imports LockClass
Imports ElevationLib

Partial Public Class DecorateClass : Inherits BaoWenDecorateBase

#Region "计算腰线、横通长踢脚线"

    ''' <summary>
    ''' Returns the summed overlap length of openings that pass above the qjHeight line. Only
    ''' windownArea is reset here; formula, windowsideArea and windowsideFormula are appended to, so
    ''' whatever the caller passes in is kept. colMCD, colWall and curEle are read from the class,
    ''' not from the arguments.
    ''' </summary>
    Private Function CalcMCDLen(jqWall As Element, WallObj As GraphicsBlock, qjHeight As Integer, DedMcmPRECISION As Double, ByRef windownArea As Double, ByRef formula As String, ByRef windowsideArea As Double,
                                    ByRef windowsideFormula As String, ByRef col3DCheckId As Collection, Optional ByVal qjElem As Element = Nothing) As Double
        Dim result As Double = 0.0
        ' With no 2D wall line there is nothing to overlap, so every ByRef output is left
        ' untouched, including windownArea.
        If WallObj Is Nothing Then Return 0
        windownArea = 0D
        '计算腰线、横通长踢脚线

        Dim curWallWidth As Integer = 0 '墙宽度
        Dim curWallHeight As Integer = 0 '墙高度
        ' These two values are later passed to BaseGraphy.IsCross beside an opening's upper and
        ' lower heights, so they act as the wall's vertical range rather than a plan width.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, jqWall, curWallWidth, curWallHeight)
        Dim qtopHeight As Integer = 0 '墙高度
        Dim qbottomHeight As Integer = 0 '墙高度
        ' The mean (qtopHeight + qbottomHeight) / 2 is the reference level; every opening height
        ' below is made relative to it. For example, 3000 and 2800 give a reference of 2900.
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, curEle, qtopHeight, qbottomHeight)
        '获取墙厚度
        Dim qjply As Double = 0
        ' Without qjElem, the wall range stays that of jqWall, qjHeight stays as passed, and qjply
        ' stays 0. The side-face reveal step further down also needs qjElem.
        If qjElem IsNot Nothing Then
            '由起点标高获取起点高度
            Dim curWHeight As Double = 0
            Dim curWBottom As Double = 0
            MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, qjElem, curWHeight, curWBottom)
            curWallWidth = curWHeight
            curWallHeight = curWBottom
            '矫正踢脚线高度
            qjHeight = curWHeight - (qtopHeight + qbottomHeight) / 2
            qjply = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, qjElem)
        End If

        '计算腰线、横通长踢脚线 侧边
        Dim qjwallSide As Face = CalcGeometry3D.GetWallSideFace(qjElem)
        ' GetRelativeCoordinate fills originPnt, lineEndPnt, constValue, offsetValue and constType
        ' from the side face. The same frame is reused for every opening's 2D conversion, so the
        ' face outline and the shifted opening outlines can be compared in one plane.
        Dim originPnt, lineEndPnt As Line
        originPnt = Nothing
        lineEndPnt = Nothing
        Dim offsetValue As Double = 0
        Dim constValue As Double = 0
        Dim constType As String = ""

        '根据面获取相对坐标
        Call CalcGeometry3D.GetRelativeCoordinate(qjwallSide, originPnt, lineEndPnt, _
                                                  constValue, offsetValue, constType)
        ' The 2D outline of qjElem's side face; shifted opening outlines are overlaid against it
        ' further down to find the length left uncovered.
        Dim qjwallSideObj As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(qjwallSide, originPnt, lineEndPnt, _
                                                                                  constType, offsetValue, constValue)
        ' Four buckets hold the side-area text terms by case, each ending in "+". They are emitted
        ' after the loop in the order 2, 1, 3, 4, each with its own prefix.
        Dim windowsideFormula1 As String = String.Empty
        Dim windowsideFormula2 As String = String.Empty
        Dim windowsideFormula3 As String = String.Empty
        Dim windowsideFormula4 As String = String.Empty
        ' colMCD is a 1-based VB Collection. Elements whose "洞口形状" value is none of the six listed
        ' shapes are skipped entirely.
        For i As Integer = 1 To colMCD.Count
            Dim tEle As Element = colMCD.Item(i)
            '获取高度
            Dim shape As String = RevitDBOClass.GetProperValue(tEle, PubModule.m_doc, "洞口形状")
            '洞口
            If shape = "矩形" OrElse shape = "M_圆形" OrElse shape = "M_圆角矩形" OrElse
                shape = "M_扇形" OrElse shape = "M_三角形" OrElse shape = "M_椭圆形" Then
                Dim tHeight As Double = 0
                ' The depth is read from the element's type, not the instance. The IsNumeric test
                ' keeps the implicit String-to-Double conversion from throwing, and a missing or
                ' non-numeric value leaves tHeight at 0.
                Dim strHeight As String = RevitDBOClass.GetProperValue(tEle.Document.GetElement(tEle.GetTypeId), tEle.Document, "编号尺寸")
                If strHeight IsNot Nothing AndAlso IsNumeric(strHeight) Then
                    tHeight = strHeight
                End If
                '计算腰线、横通长踢脚线 (只考虑墙)
                If shape = "M_三角形" Then
                    ' tWall stays Nothing when tEle is neither a FamilyInstance nor an Opening.
                    ' Host is converted implicitly to Wall.
                    Dim tWall As Wall = Nothing
                    If TypeOf tEle Is FamilyInstance Then
                        tWall = CType(tEle, FamilyInstance).Host
                    ElseIf TypeOf tEle Is Opening Then
                        tWall = CType(tEle, Opening).Host
                    End If
                    Dim tWallMidLine As GraphicsBlock = GetWallMidlineObj(tWall)
                    Dim tW As Integer = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, tWall)
                    ' Half of the wall thickness not taken by the opening's depth; it is the depth
                    ' used for every side area. For example, tW = 240 and tHeight = 80 give
                    ' wallDis = 80.
                    Dim wallDis As Double = (tW - tHeight) / 2
                    ' A band around the host wall's midline, sized from (tW + qjply) / 2 plus the
                    ' tolerance; 200, 100 and 10 give 160. Unlike the other branch, no parallel
                    ' test is made here.
                    Dim mcdObj1 As GraphicsBlock = GetAreaObj(tWallMidLine, CInt((tW + qjply) / 2 + DedMcmPRECISION))
                    If OverlayClass.IsLineOverAreaGraphy(WallObj, mcdObj1) = False Then
                        Continue For
                    End If
                    ' Each LevelLineGraphy carries a plan line plus downheight and upheight. A
                    ' triangle's width changes with height, so it is handled as several horizontal
                    ' slices, each with its own length.
                    Dim levelLines As Collection = ConstructMLCLocation(PubModule.m_doc, tEle)
                    For Each lineG As LevelLineGraphy In levelLines
                        ' The slice line is moved onto jqWall and cut by WallObj, and only the
                        ' overlapping part counts. Slices with no overlap or zero length are
                        ' skipped.
                        Dim mcdObj As GraphicsBlock = MoveMCDEdgeToMid1(PubModule.m_doc, PubModule.m_app, jqWall, lineG.lineGraphy)
                        Dim crossObj As GraphicsBlock = Nothing
                        crossObj = GetCrossPartObj(mcdObj, WallObj)
                        If crossObj Is Nothing OrElse crossObj.CalcLen <= 0 Then
                            Continue For
                        End If
                        crossObj.CalcLen()
                        Dim lheight As Double = lineG.upheight - lineG.downheight
                        Dim minHight As Integer = 0
                        Dim maxHight As Integer = 0
                        '考虑窗体高度
                        If BaseGraphy.IsCross(curWallWidth, curWallHeight, CInt(lineG.upheight), CInt(lineG.downheight), 0) Then
                            minHight = CInt(lineG.downheight - (qtopHeight + qbottomHeight) / 2)
                            maxHight = CInt(lineG.upheight - (qtopHeight + qbottomHeight) / 2)
                            ' The slice must lie partly above the reference level and start below
                            ' the qjHeight line; otherwise it adds nothing.
                            If lineG.upheight > (qtopHeight + qbottomHeight) / 2 AndAlso lineG.downheight < qjHeight + (qtopHeight + qbottomHeight) / 2 Then
                                ' A slice whose bottom is exactly at the reference level and whose
                                ' top passes qjHeight breaks the whole band, so its length goes to
                                ' the result. Otherwise the area uses downheight + lheight, which
                                ' equals upheight.
                                If minHight = 0 Then
                                    If minHight + lheight > qjHeight Then
                                        result += crossObj.CalcLen
                                        ' Collection.Add throws on a duplicate key, so the id
                                        ' string is checked first. Each element is recorded once,
                                        ' however many slices contribute.
                                        If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        windownArea += crossObj.CalcLen * (lineG.downheight + lheight)
                                        formula += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl((lineG.downheight + lheight) / 1000) & "+"
                                        If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                ElseIf minHight > 0 Then
                                    If minHight + lheight > qjHeight Then
                                        windownArea += crossObj.CalcLen * (qjHeight - minHight)
                                        formula += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl((qjHeight - minHight) / 1000) & "+"
                                        If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        windownArea += crossObj.CalcLen * lheight
                                        formula += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(lheight / 1000) & "+"
                                        If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                Else
                                    If maxHight > qjHeight Then
                                        result += crossObj.CalcLen
                                        If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        windownArea += crossObj.CalcLen * maxHight
                                        formula += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(maxHight / 1000) & "+"
                                        If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' The triangle's 3D boundary comes from GetOpeningBoundary with the host
                    ' thickness for an Opening in a Wall, and from GetAppointLineArc in any other
                    ' case. It is then filtered against tWall and chained into one closed curve.
                    Dim dLocation1 As Collection
                    If TypeOf tEle Is Opening Then
                        If TypeOf tWall Is Wall Then
                            dLocation1 = CalcGeometry3D.GetOpeningBoundary(tEle, tWall.Width)
                        Else
                            dLocation1 = CalcGeometry3D.GetAppointLineArc(PubModule.m_app, tEle, True)
                        End If
                    Else
                        dLocation1 = CalcGeometry3D.GetAppointLineArc(PubModule.m_app, tEle, True)
                    End If
                    CalcGeometry3D.FilterLineArc(dLocation1, tWall)
                    Dim dLocation As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(dLocation1)

                    '加上门窗体 墙体用外墙皮获取
                    Dim curLoop = New CurveArrArray
                    ' When no closed curve results and tEle is a curtain wall, its cells' loops
                    ' are used instead. A failing cell is skipped silently, keeping any of its
                    ' loops appended before the exception.
                    If dLocation Is Nothing OrElse dLocation.Count = 0 Then '增加幕墙面积计算
                        If TypeOf tEle Is Wall AndAlso
                                CType(PubModule.m_doc.GetElement(tEle.GetTypeId), WallType).Kind = WallKind.Curtain Then
                            Dim lstCurCells As List(Of CurtainCell) = CType(tEle, Wall).CurtainGrid.GetCurtainCells
                            If lstCurCells IsNot Nothing AndAlso lstCurCells.Count > 0 Then
                                For Each curCell As CurtainCell In lstCurCells
                                    Try
                                        For Each cCA As CurveArray In curCell.CurveLoops
                                            curLoop.Append(cCA)
                                        Next
                                    Catch ex As Exception
                                    End Try
                                Next
                            End If
                        End If
                    ElseIf dLocation IsNot Nothing AndAlso dLocation.Count > 0 Then
                        Dim cul As New CurveArray
                        For Each c As Curve In dLocation
                            cul.Append(c)
                        Next
                        curLoop.Append(cul)
                    End If

                    '面积 用于墙侧边计算
                    Dim totalEdgeLen As Double = 0.0
                    Dim tmpObj() As GraphicsBlock = Nothing
                    ' The side-face step runs only with qjElem, at least one loop, and a straight
                    ' location curve on qjElem. Only the first loop, Item(0), is used.
                    If qjElem IsNot Nothing AndAlso curLoop.Size > 0 AndAlso TypeOf (CType(qjElem.Location, LocationCurve).Curve) Is Line Then
                        Dim tmpCurLoop = curLoop.Item(0)
                        '得到点到平面的法向量(两个法向量)
                        Dim dis As Double = CalcPointToFaceDistance(tmpCurLoop.Item(0).GetEndPoint(0), qjwallSide)
                        ' The outline is translated by its distance to the face both along and
                        ' against the face normal at UV (0.5, 0.5), because the side it lies on is
                        ' not known in advance.
                        Dim face1Normal As XYZ = qjwallSide.ComputeNormal(New UV(0.5, 0.5)) * dis
                        Dim face2Normal As XYZ = face1Normal.Negate
                        Dim tranion As Transform = Transform.CreateTranslation(face1Normal)
                        Dim tranion1 As Transform = Transform.CreateTranslation(face2Normal)
                        Dim resultCadLineCurveLoops1 As New Autodesk.Revit.DB.CurveArray
                        Dim resultCadLineCurveLoops2 As New CurveArray
                        '1 构建CurveArray  到面的距离一样，可以使用同一个
                        For Each edge As Curve In tmpCurLoop
                            resultCadLineCurveLoops1.Append(edge.CreateTransformed(tranion))
                            resultCadLineCurveLoops2.Append(edge.CreateTransformed(tranion1))
                        Next
                        '2 转换构件二维坐标
                        Dim g2DObj As GraphicsBlock = Nothing
                        ' Whichever copy lands on the face is used. Only copy 1 is tested, so copy
                        ' 2 is chosen whenever copy 1 is not within PRECISION. For example, dis =
                        ' 120 with copy 1 moved away leaves ptE near 240, and copy 2 is chosen.
                        Dim ptE As Double = CalcPointToFaceDistance(resultCadLineCurveLoops1.Item(0).GetEndPoint(0), qjwallSide)
                        If ptE < PRECISION Then
                            g2DObj = CalcGeometry3D.Transform3DTo2DGraphy(resultCadLineCurveLoops1, originPnt, lineEndPnt, constType, offsetValue, constValue)
                        Else
                            g2DObj = CalcGeometry3D.Transform3DTo2DGraphy(resultCadLineCurveLoops2, originPnt, lineEndPnt, constType, offsetValue, constValue)
                        End If
                        '3 获取不交的部分   
                        If g2DObj IsNot Nothing Then
                            ' tmpObj receives the pieces of the opening outline that the overlay
                            ' reports as not overlapping the side-face outline. Their summed
                            ' length times wallDis is the side area, divided by 1000 twice, unlike
                            ' windownArea.
                            OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, g2DObj, qjwallSideObj, tmpObj)
                            If tmpObj IsNot Nothing Then
                                For Each obj As GraphicsBlock In tmpObj
                                    totalEdgeLen += obj.CalcLen
                                Next
                                If totalEdgeLen > 0 Then
                                    windowsideFormula1 += CTDbl(totalEdgeLen / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                    windowsideArea += totalEdgeLen * wallDis / 1000 / 1000
                                End If
                            End If
                        End If
                    End If
                Else '矩形 上 左 右 左 立面
                    '计算腰线、横通长踢脚线 (只考虑墙)
                    Dim oObj As GraphicsBlock = Nothing
                    Dim oHost As Element = Nothing
                    '获取门窗数据
                    If TypeOf tEle Is FamilyInstance Then
                        ' Doors and windows, openings, and embedded walls each get a 2D outline
                        ' from their own builder. For the first two, the host wall comes directly
                        ' from Host.
                        oObj = ConstructDoorWindowLocation(PubModule.m_doc, tEle) '二维门窗构件 用于获取线
                        oHost = CType(tEle, FamilyInstance).Host
                    ElseIf TypeOf tEle Is Opening Then
                        oObj = ConstructHoleLocation(PubModule.m_doc, tEle) '二维洞口构件
                        oHost = CType(tEle, Opening).Host
                    ElseIf TypeOf tEle Is Wall Then
                        oObj = GetLocationGraphy(PubModule.m_doc, PubModule.m_app, tEle) '非洞口的二维构件
                        ' An embedded wall has no Host, so the host is the first wall in colWall
                        ' whose inserts (including shadows, embedded walls and shared inserts)
                        ' contain tEle. Both loops stop at the first match.
                        For Each tWallEle As Wall In colWall
                            For Each tInsertId As ElementId In tWallEle.FindInserts(True, True, True, True)
                                If tEle.Id.IntegerValue = tInsertId.IntegerValue Then
                                    oHost = tWallEle
                                    Exit For
                                End If
                            Next
                            If oHost IsNot Nothing Then Exit For
                        Next
                    End If
                    ' Without a host the element is ignored. Here the host midline must be
                    ' parallel to WallObj as well as overlapping the band.
                    If oHost IsNot Nothing Then
                        Dim tWallMidLine As GraphicsBlock = GetWallMidlineObj(oHost)
                        Dim tW As Integer = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, oHost)
                        Dim wallDis As Double = (tW - tHeight) / 2
                        Dim mcdObj1 As GraphicsBlock = GetAreaObj(tWallMidLine, CInt((tW + qjply) / 2 + DedMcmPRECISION))
                        If LayerObjectClass.IsParallelObj(tWallMidLine, WallObj) AndAlso
                            OverlayClass.IsLineOverAreaGraphy(WallObj, mcdObj1) = True Then
                            '门窗宽度大于边线 计算面积
                            If oObj IsNot Nothing Then
                                Dim mcdObj As GraphicsBlock = MoveMCDEdgeToMid1(PubModule.m_doc, PubModule.m_app, jqWall, oObj)
                                Dim crossObj As GraphicsBlock = Nothing
                                crossObj = GetCrossPartObj(mcdObj, WallObj)
                                If crossObj IsNot Nothing AndAlso crossObj.CalcLen > 0 Then
                                    Dim dh As Double = 0
                                    Dim uh As Double = 0
                                    Dim mcdwidth As Double = 0
                                    crossObj.CalcLen()
                                    ' mcdwidth is used in place of a slice height in the
                                    ' window-area cases below; the literal 0 fills the first size
                                    ' argument.
                                    MemoryProperDataClass.GetMCDWH(PubModule.m_doc, tEle, 0, mcdwidth)
                                    Dim minHight As Integer = 0
                                    Dim maxHight As Integer = 0
                                    Dim mch As Double = 0
                                    MemoryProperDataClass.GetMCDRealUDHeight(PubModule.m_doc, tEle, uh, dh)
                                    Dim mcdH As Double = 0
                                    ' mch takes whatever mcdH holds after the IsCross call. uh and
                                    ' dh are the opening's real upper and lower heights, used like
                                    ' a slice's upheight and downheight.
                                    If BaseGraphy.IsCross(curWallWidth, curWallHeight, CInt(uh), CInt(dh), mcdH) Then
                                        mch = mcdH
                                        minHight = CInt(dh - (qtopHeight + qbottomHeight) / 2)
                                        maxHight = CInt(uh - (qtopHeight + qbottomHeight) / 2)
                                        ' Rectangle: if its top stays under qjHeight, one
                                        ' horizontal edge plus both vertical sides are counted,
                                        ' otherwise only the two sides. For example, CalcLen 1000,
                                        ' mch 1500 and wallDis 80 give (1000 + 3000) × 80 / 10^6 =
                                        ' 0.32.
                                        If shape = "矩形" Then
                                            If qjHeight > maxHight Then
                                                windowsideFormula1 += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(mch / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                                windowsideArea += (crossObj.CalcLen + mch * 2) * wallDis / 1000 / 1000
                                            Else
                                                windowsideFormula2 += CTDbl(mch / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                                windowsideArea += mch * 2 * wallDis / 1000 / 1000
                                            End If
                                        ElseIf shape = "M_圆形" Then
                                            If minHight >= 0 Then
                                                If qjHeight > maxHight Then
                                                    windowsideFormula3 += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(mch / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                                    windowsideArea += (crossObj.CalcLen + mch) * 2 * wallDis / 1000 / 1000
                                                Else
                                                    windowsideFormula1 += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(mch / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                                    windowsideArea += (crossObj.CalcLen + mch * 2) * wallDis / 1000 / 1000
                                                End If
                                            Else
                                                If qjHeight > maxHight Then
                                                    windowsideFormula1 += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(mch / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                                    windowsideArea += (crossObj.CalcLen + mch * 2) * wallDis / 1000 / 1000
                                                Else
                                                    windowsideFormula2 += CTDbl(mch / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                                    windowsideArea += mch * 2 * wallDis / 1000 / 1000
                                                End If
                                            End If
                                        ElseIf shape = "M_椭圆形" Then
                                            If minHight >= 0 Then
                                                If qjHeight > maxHight Then
                                                    windowsideFormula4 += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(mch / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                                    windowsideArea += (crossObj.CalcLen + mch) * 2 * wallDis / 1000 / 1000
                                                Else
                                                    windowsideFormula1 += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(mch / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                                    windowsideArea += (crossObj.CalcLen + mch * 2) * wallDis / 1000 / 1000
                                                End If
                                            Else
                                                If qjHeight > maxHight Then
                                                    windowsideFormula1 += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(mch / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                                    windowsideArea += (crossObj.CalcLen + mch * 2) * wallDis / 1000 / 1000
                                                Else
                                                    windowsideFormula2 += CTDbl(mch / 1000) & "*" & CTDbl(wallDis / 1000) & "+"
                                                    windowsideArea += mch * 2 * wallDis / 1000 / 1000
                                                End If
                                            End If
                                        End If
                                        '考虑窗台宽度
                                        If uh > (qtopHeight + qbottomHeight) / 2 AndAlso dh < qjHeight + (qtopHeight + qbottomHeight) / 2 Then
                                            If minHight = 0 Then
                                                If minHight + mcdwidth > qjHeight Then
                                                    result += crossObj.CalcLen
                                                    If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                                    End If
                                                Else
                                                    windownArea += crossObj.CalcLen * (dh + mcdwidth)
                                                    formula += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl((dh + mcdwidth) / 1000) & "+"
                                                    If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            ElseIf minHight > 0 Then
                                                If minHight + mcdwidth > qjHeight Then
                                                    windownArea += crossObj.CalcLen * (qjHeight - minHight)
                                                    formula += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl((qjHeight - minHight) / 1000) & "+"
                                                    If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                                    End If
                                                Else
                                                    windownArea += crossObj.CalcLen * mcdwidth
                                                    formula += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(mcdwidth / 1000) & "+"
                                                    If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                If maxHight > qjHeight Then
                                                    result += crossObj.CalcLen
                                                    If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                                    End If
                                                Else
                                                    windownArea += crossObj.CalcLen * maxHight
                                                    formula += CTDbl(crossObj.CalcLen / 1000) & "*" & CTDbl(maxHight / 1000) & "+"
                                                    If Not col3DCheckId.Contains(tEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tEle.Id.IntegerValue, tEle.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The trailing "+" of each bucket is dropped, and the bucket is wrapped in a prefix from
        ' CTStrS and a closing from CTStrE(1). The pieces are appended to the caller's
        ' windowsideFormula in the order 2, 1, 3, 4.
        If windowsideFormula2.Length > 0 Then
            windowsideFormula += CTStrS(1) & windowsideFormula2.Substring(0, windowsideFormula2.Length - 1) & CTStrE(1)
        End If
        If windowsideFormula1.Length > 0 Then
            windowsideFormula += CTStrS(6) & windowsideFormula1.Substring(0, windowsideFormula1.Length - 1) & CTStrE(1)
        End If
        If windowsideFormula3.Length > 0 Then
            windowsideFormula += CTStrS(2) & windowsideFormula3.Substring(0, windowsideFormula3.Length - 1) & CTStrE(1)
        End If
        If windowsideFormula4.Length > 0 Then
            windowsideFormula += CTStrS(7) & windowsideFormula4.Substring(0, windowsideFormula4.Length - 1) & CTStrE(1)
        End If
        ' Only the full-break lengths are returned; areas come back through windownArea and
        ' windowsideArea.
        Return result
    End Function

#End Region


End Class
