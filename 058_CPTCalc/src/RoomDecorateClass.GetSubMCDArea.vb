' Works out how much of a wall or column-wrapping element's finish area the elements in the class
' collection colMCD take away, and how much reveal area their sides add. GetSubMCDArea first fixes
' a height window from the room's levels, the class field fsHeight and an optional deduction
' element. It then projects the element's side face into a flat 2D frame so that opening outlines
' can be compared on the same plane. Each candidate is moved onto the wall line qjLineObj and its
' overlapping length is measured. That length goes either into mcdLen or, multiplied by a height,
' into windownArea with a matching text term in formula. Reveal areas go into mcdSideArea and four
' category strings, which are joined into mcdSideFormula at the end.
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports System.Windows.Forms
Imports System.Windows
Imports Autodesk.Revit.Creation
Imports System.Math
Imports System.Data.SqlClient
Imports CPTCalc.ConstructRoomEdgeClass
Imports CPTCalc.ShareClass
Imports TransNailModule.CommonClass
Imports CPTCalc.BaseDataClass


Imports DevExpress.XtraEditors
Imports ProjectDataSetDAL
Imports JPFXmlClass
Imports BaseFloorNamespace
Imports CPTCalc.CalcGeometry3D
Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Results come back through the ByRef parameters. qjHeight is overwritten when qjElem is set,
    ''' while mcdLen, windownArea, formula, mcdSideArea, mcdSideFormula and col3DCheckId are added
    ''' to rather than reset. Besides its parameters, the method reads class state: fsHeight,
    ''' colMCD, colWall, m_doc, m_app, curEle and PRECISION.
    ''' </summary>
    Private Sub GetSubMCDArea(ByVal ldmElem As Element, ByVal RoomCurEle As Element,
                           ByVal IsCalcLDM As Boolean, ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                           ByRef qjHeight As Integer,
                           ByVal FSHeightCondition As Double, ByRef mcdLen As Double,
                           ByVal DedMcmPRECISION As Double,
                           ByRef fszcLen As Double,
                           ByRef windownArea As Double,
                           ByRef formula As String,
                           ByRef mcdSideArea As Double, ByRef mcdSideFormula As String,
                           ByRef col3DCheckId As Collection, ByVal qjLineObj As CadLib.GraphicsBlock, ByVal qjElem As Element)
        '获取面积减去梁，窗台等高度。只要涉及到梁或者窗台，窗户的就不是从面积中减去高度。
        '需要单独计算窗台及窗台宽度,返回的窗户面积包含了窗台面积，而窗台面积包含窗台宽度
        If RevitLib.RevitDBOClass.GetProperValue(qjElem, curEle.Document, Chr26) <> Chr33 Then
            ' GetBoardAbsoluteUDHeight fills these from RoomCurEle. The second value,
            ' realDocHeight, is treated as the top level everywhere below. Both are Integers, so
            ' heights here are whole numbers.
            Dim wallDownHeight As Integer = 0
            Dim realDocHeight As Integer = 0
            '墙面标高
            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, RoomCurEle, wallDownHeight, realDocHeight)
            ' ldmElem's levels are read even when IsCalcLDM is False; in that case the lower value
            ' is replaced by realDocHeight a few lines down.
            Dim deduct_LDM_Height As Integer = 0
            Dim ldmUpHeight As Integer = 0
            '实际扣除的梁的底标高
            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ldmElem, deduct_LDM_Height, ldmUpHeight)

            ' Top of the finished wall: the room's upper level plus fsHeight. Example: 3000 + 20 =
            ' 3020.
            Dim wallmcdUpHeight As Integer = realDocHeight + fsHeight '墙面标高加上S1保温层厚度
            '梁底标高
            If Not IsCalcLDM Then
                ' With no deduction element the base is the room's own top, so the guard below
                ' passes only if FSHeightCondition is smaller than fsHeight.
                deduct_LDM_Height = realDocHeight
            End If
            ' Level from which deductions start. The Double sum is rounded when it is stored in
            ' the Integer, so 2400 + 0.6 becomes 2401.
            Dim lineUpHeight As Integer = deduct_LDM_Height + FSHeightCondition
            ' Nothing is deducted unless the start level lies below the finished top. With 2400
            ' against 3020 the method continues; with 3020 or more it leaves every output
            ' untouched.
            If lineUpHeight < wallmcdUpHeight Then '只有当扣除的梁的底标比墙面+保温层高，才进行减少

                Dim sideMcdLenCount As Integer = 0

                ' qjHeight is the span from the start level up to the finished top, which is
                ' wallmcdUpHeight minus lineUpHeight up to rounding: 3020 − 2400 = 620. It and
                ' sideMcdLenCount are set only when qjElem exists. Otherwise qjHeight keeps the
                ' caller's value and sideMcdLenCount stays 0.
                If qjElem IsNot Nothing Then
                    Dim qjDownHeight As Double = 0
                    Dim qjUpHeight As Double = 0
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, qjElem, qjDownHeight, qjUpHeight)
                    '包柱的高度
                    qjHeight = realDocHeight + fsHeight - deduct_LDM_Height - FSHeightCondition '墙面标高加上S1保温层厚度
                    '并获取墙的S1厚度
                    sideMcdLenCount = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, qjElem)
                End If


                ' qjElem's side face is the reference plane for both the 2D wall outline built
                ' here and the opening loop projected later.
                Dim wallFaceRef As Face = GetWallSideFace(qjElem)

                Dim origin As Line = Nothing
                Dim insertPoint As Line = Nothing
                Dim faceHvalue As Double = 0 'R面距离
                Dim facewvalue As Double = 0 'W面距离
                Dim relWallArc As String = Chr21
                ' Builds the face's local frame. origin, insertPoint, the two distances and
                ' relWallArc must reach every later Transform3DTo2DGraphy call unchanged, or
                ' projected curves would not line up with wallFaceGraphy.
                GetRelativeCoordinate(wallFaceRef, origin, insertPoint,
                                       facewvalue, faceHvalue, relWallArc)
                ' Face outline in that 2D frame. Later the parts of an opening outline that do not
                ' overlap it are measured as reveal length.
                Dim wallFaceGraphy As CadLib.GraphicsBlock = Transform3DTo2DGraphy(wallFaceRef,
                                                origin, insertPoint,
                                                relWallArc, faceHvalue,
                                                facewvalue)


                ' Four buffers of reveal terms, one per category group: sqlmcd for Chr37,
                ' sqlmcdSide for Chr39, sqlmcdUDSide for Chr36 and sqlmcdUD for Chr38. Each term
                ' ends with Chr21, and the last character is trimmed when the buffers are joined.
                Dim sqlmcd As String = String.Empty
                Dim sqlmcdSide As String = String.Empty
                Dim sqlmcdUD As String = String.Empty
                Dim sqlmcdUDSide As String = String.Empty

                ' colMCD is a 1-based VB Collection, hence the loop from 1 to Count. An empty
                ' collection goes straight to the wrap-up of formula.
                For i = 1 To colMCD.Count

                    Dim mcdEle As Element = colMCD.Item(i)

                    ' Only six category values are handled and other elements are skipped. Chr37
                    ' takes the boundary-line path below, and the other five take the host-wall
                    ' path in the Else branch.
                    Dim mcdCatID As String = RevitLib.RevitDBOClass.GetProperValue(mcdEle, m_doc, Chr26)
                    If mcdCatID = Chr39 OrElse mcdCatID = Chr36 OrElse mcdCatID = Chr38 OrElse
                        mcdCatID = Chr40 OrElse mcdCatID = Chr41 OrElse mcdCatID = Chr37 Then

                        ' fsDepth is read from the element's type, not the instance. A missing or
                        ' non-numeric value leaves it 0, which makes each side piece half the full
                        ' host width.
                        Dim fsDepth As Double = 0
                        Dim fslen As String = RevitLib.RevitDBOClass.GetProperValue(mcdEle.Document.GetElement(mcdEle.GetTypeId()), mcdEle.Document, Chr56)
                        If fslen IsNot Nothing AndAlso IsNumeric(fslen) Then
                            fsDepth = CDbl(fslen)
                        End If

                        If mcdCatID = Chr37 Then '窗台
                            ' Host comes from a FamilyInstance or an Opening; any other element
                            ' type leaves mcdHostWall Nothing.
                            Dim mcdHostWall As Wall = Nothing
                            If TypeOf mcdEle Is FamilyInstance Then
                                mcdHostWall = DirectCast(mcdEle, FamilyInstance).Host
                            ElseIf TypeOf mcdEle Is Opening Then
                                mcdHostWall = DirectCast(mcdEle, Opening).Host
                            End If

                            Dim mcdWallMidGraphy As CadLib.GraphicsBlock = GetWallMidlineObj(mcdHostWall)
                            Dim hostWallWidth As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, mcdHostWall)

                            ' Width left on each side of the element inside the host wall, used as
                            ' the reveal depth. Example: (240 − 80) / 2 = 80 for a 240 wide host
                            ' and an 80 deep element.
                            Dim fsPieceLen As Double = (hostWallWidth - fsDepth) / 2 '分离出来的宽度

                            ' Band around the host midline. Its half width is half of the host
                            ' width plus qjElem's width, plus DedMcmPRECISION. Example: (240 + 20)
                            ' / 2 + 5 = 135. qjLineObj must lie inside this band for the element
                            ' to count against this wall.
                            Dim wallCenterAreaGraphy As CadLib.GraphicsBlock = GetAreaObj(mcdWallMidGraphy, (hostWallWidth + sideMcdLenCount) / 2 + DedMcmPRECISION)
                            Dim IsoverTaiChuang As Boolean = GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(qjLineObj, wallCenterAreaGraphy)
                            If IsoverTaiChuang Then
                                ' Each boundary line carries its own lower and upper level, so one
                                ' element can contribute several strips with different heights.
                                Dim boundaryLineList As Collection = BaseGraphy.ConstructMLCLocation(m_doc, mcdEle)
                                For Each boundaryLineObj In boundaryLineList '每条元件边界线
                                    Dim levelline As LevelLineGraphy = CType(boundaryLineObj, LevelLineGraphy)
                                    ' The edge is shifted onto qjElem's midline before being
                                    ' crossed with qjLineObj. lenCount is the length of the
                                    ' overlap, and a missing or zero overlap skips the line.
                                    Dim mcdMoveLineObj As CadLib.GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, qjElem, levelline.lineGraphy)
                                    Dim mcdPartOverLineObj As CadLib.GraphicsBlock = Nothing
                                    mcdPartOverLineObj = GetCrossPartObj(mcdMoveLineObj, qjLineObj)

                                    If mcdPartOverLineObj IsNot Nothing Then
                                        Dim lenCount As Double = mcdPartOverLineObj.CalcLen()

                                        If lenCount > 0 Then
                                            lenCount = mcdPartOverLineObj.CalcLen()

                                            ' MLCHigh is the strip height, so downheight + MLCHigh
                                            ' in the cases below equals upheight.
                                            Dim MLCHigh As Double = levelline.upheight - levelline.downheight
                                            ' The strip is used only when IsCross accepts the
                                            ' finished top and start level against the strip's
                                            ' upper and lower levels. The last argument is a
                                            ' literal 0 here.
                                            If BaseGraphy.IsCross(wallmcdUpHeight, lineUpHeight, levelline.upheight, levelline.downheight, 0) Then

                                                Dim LowHigh As Integer = levelline.downheight
                                                Dim UpHigh As Integer = levelline.upheight

                                                ' Second filter: the strip's top must be above the
                                                ' midpoint of the room's two levels, and its bottom
                                                ' below qjHeight plus that midpoint. Example: levels
                                                ' 0 and 3000 give 1500, so with qjHeight 620 it
                                                ' needs upheight > 1500 and downheight < 2120.
                                                If levelline.upheight > (wallDownHeight + realDocHeight) / 2 AndAlso levelline.downheight < qjHeight + (wallDownHeight + realDocHeight) / 2 Then
                                                    ' Three cases on the strip bottom against
                                                    ' lineUpHeight decide whether the length goes to
                                                    ' mcdLen or an area goes to windownArea.
                                                    If LowHigh = lineUpHeight Then  '等于用户设定的高度

                                                        ' Strip starting exactly at the start level: if its
                                                        ' top passes qjHeight, the length is added to
                                                        ' mcdLen. Otherwise the area uses downheight +
                                                        ' MLCHigh, which is the strip's top level.
                                                        If LowHigh + MLCHigh > qjHeight Then '上边标高大于包柱脚边标高
                                                            mcdLen = mcdLen + lenCount
                                                            ' col3DCheckId is keyed by the id as text.
                                                            ' Collection.Add throws on a repeated key, so the
                                                            ' Contains check lets an element with several strips
                                                            ' be stored once.
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        Else
                                                            '上边标高小于包柱脚边标高
                                                            windownArea = windownArea + lenCount * (levelline.downheight + MLCHigh)
                                                            ' One formula term per strip: length and height,
                                                            ' each divided by 1000, joined by Chr14 and followed
                                                            ' by Chr21.
                                                            formula += CTDbl(lenCount / 1000) & Chr14 & CTDbl((levelline.downheight + MLCHigh) / 1000) & Chr21
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        End If
                                                    ElseIf LowHigh > lineUpHeight Then '大于用户设定的高度
                                                        '上边标高大于包柱脚边标高
                                                        If LowHigh + MLCHigh > qjHeight Then
                                                            ' Strip starting above the start level whose top
                                                            ' passes qjHeight: the height runs from its bottom
                                                            ' to the finished top. Example: 900 long with bottom
                                                            ' 2500 gives 900 × (3020 − 2500) = 468000 added to
                                                            ' windownArea.
                                                            windownArea = windownArea + lenCount * (realDocHeight + fsHeight - LowHigh)
                                                            formula += CTDbl(lenCount / 1000) & Chr14 & CTDbl((realDocHeight + fsHeight - LowHigh) / 1000) & Chr21
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        Else
                                                            ' Otherwise the strip's own height is used, so a 300
                                                            ' high strip of 900 adds 270000.
                                                            windownArea = windownArea + lenCount * MLCHigh
                                                            formula += CTDbl(lenCount / 1000) & Chr14 & CTDbl(MLCHigh / 1000) & Chr21
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        End If
                                                    Else
                                                        ' Strip starting below the start level: a top above
                                                        ' qjHeight adds the length to mcdLen; otherwise the
                                                        ' top level UpHigh is the height in the area term.
                                                        If UpHigh > qjHeight Then
                                                            mcdLen = mcdLen + lenCount '连门窗过梁带基层
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        Else
                                                            windownArea = windownArea + lenCount * UpHigh '连门窗过梁乘上标高
                                                            formula += CTDbl(lenCount / 1000) & Chr14 & CTDbl(UpHigh / 1000) & Chr21
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        End If
                                                    End If
                                                End If

                                            End If

                                        End If
                                    End If
                                Next

                                '----------- ------------ ----------------   计算门口扣除侧面面积 -------------- --------------- --------
                                Dim openSideCollectionLine As Collection = Nothing
                                ' Outline of the element's side, used for the reveal. An Opening
                                ' uses GetOpeningBoundary with the host width. A Nothing host
                                ' fails the TypeOf test and, like other element types, falls to
                                ' GetAppointLineArc.
                                If TypeOf mcdEle Is Opening Then '在墙上开洞：对应门口
                                    If TypeOf mcdHostWall Is Wall Then
                                        openSideCollectionLine = GetOpeningBoundary(mcdEle, DirectCast(mcdHostWall, Wall).Width)
                                    Else
                                        openSideCollectionLine = GetAppointLineArc(m_app, mcdEle, True)
                                    End If
                                Else
                                    openSideCollectionLine = GetAppointLineArc(m_app, mcdEle, True)
                                End If
                                '对门口cad线进行处理
                                FilterLineArc(openSideCollectionLine, mcdHostWall)

                                ' The filtered lines are joined into a closed curve.
                                ' openCurveArray gets one loop from it, or the cell loops of a
                                ' curtain wall when no lines were found.
                                Dim openSideColLineClose As Collection = GetDoorWindowCloseCurve(openSideCollectionLine) '获取对应的闭合线
                                Dim openCurveArray As New CurveArrArray
                                If openSideCollectionLine Is Nothing OrElse openSideCollectionLine.Count = 0 Then
                                    If TypeOf mcdEle Is Wall Then
                                        ' In the empty case only a curtain-kind wall element is
                                        ' handled; its cells' curve loops stand in for the
                                        ' outline.
                                        If DirectCast(m_doc.GetElement(mcdEle.GetTypeId), WallType).Kind = WallKind.Curtain Then '装配式的幕墙门洞
                                            Dim curtainCellList As List(Of CurtainCell) = DirectCast(DirectCast(mcdEle, Wall).CurtainGrid.GetCurtainCells, List(Of CurtainCell))
                                            If curtainCellList IsNot Nothing AndAlso curtainCellList.Count > 0 Then '说明有幕墙门洞
                                                For Each cell In curtainCellList
                                                    ' A cell that throws while its loops are read is
                                                    ' passed over, and the remaining cells still
                                                    ' contribute their loops.
                                                    Try
                                                        For Each openCurve As CurveArray In cell.CurveLoops
                                                            openCurveArray.Append(openCurve)
                                                        Next
                                                    Catch ex As Exception

                                                    End Try
                                                Next
                                            End If
                                        End If
                                    End If
                                ElseIf openSideColLineClose IsNot Nothing AndAlso openSideColLineClose.Count > 0 Then '有侧面开洞线
                                    ' The closed curves become a single CurveArray loop, so this
                                    ' case adds exactly one loop.
                                    Dim openCurveLoop As New CurveArray
                                    For Each closeCurve As Curve In openSideColLineClose
                                        openCurveLoop.Append(closeCurve)
                                    Next
                                    openCurveArray.Append(openCurveLoop)

                                End If

                                Dim distanceSum As Double = 0
                                Dim arrGraphy As CadLib.GraphicsBlock() = Nothing
                                ' Reveal length is measured only for a straight qjElem and when at
                                ' least one loop exists. Only the first loop, Item(0), is used.
                                If TypeOf DirectCast(qjElem.Location, LocationCurve).Curve Is Line AndAlso openCurveArray.Size > 0 Then
                                    Dim openCurve As CurveArray = openCurveArray.Item(0)
                                    ' The loop is moved onto the wall face. The distance from its
                                    ' first point to the face sets the offset length along the
                                    ' face normal taken at UV (0.5, 0.5).
                                    Dim posDistance As Double = CalcPointToFaceDistance(openCurve.Item(0).GetEndPoint(0), wallFaceRef)
                                    Dim posOffset As XYZ = wallFaceRef.ComputeNormal(New UV(0.5, 0.5)) * posDistance
                                    Dim negOffset As XYZ = posOffset.Negate()
                                    Dim posTrans As Transform = Transform.CreateTranslation(posOffset)
                                    Dim negTrans As Transform = Transform.CreateTranslation(negOffset)

                                    Dim posCurveArray As CurveArray = New CurveArray()
                                    Dim negCurveArray As CurveArray = New CurveArray()

                                    For Each openLoopCurve As Curve In openCurve
                                        posCurveArray.Append(openLoopCurve.CreateTransformed(posTrans))
                                        negCurveArray.Append(openLoopCurve.CreateTransformed(negTrans))
                                    Next

                                    Dim transCurveArray As CurveArray = Nothing
                                    Dim curveGraphy As CadLib.GraphicsBlock = Nothing
                                    ' Both signed copies are built because the side is not chosen
                                    ' up front. The copy whose first point ends within PRECISION
                                    ' of the face is projected; if the positive copy misses, the
                                    ' negative one is used.
                                    If CalcPointToFaceDistance(posCurveArray.Item(0).GetEndPoint(0), wallFaceRef) < PRECISION Then
                                        transCurveArray = posCurveArray
                                        curveGraphy = Transform3DTo2DGraphy(transCurveArray, origin, insertPoint,
                                                        relWallArc, faceHvalue, facewvalue)
                                    Else
                                        transCurveArray = negCurveArray
                                        curveGraphy = Transform3DTo2DGraphy(transCurveArray, origin, insertPoint,
                                                        relWallArc, faceHvalue, facewvalue)
                                    End If
                                    If curveGraphy IsNot Nothing Then
                                        ' GetNotOverObj1Line fills arrGraphy with the parts of the
                                        ' projected loop lying outside wallFaceGraphy. Their
                                        ' summed length is the reveal edge for this element.
                                        GraphicsMathLib.OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, curveGraphy, wallFaceGraphy, arrGraphy)
                                        If arrGraphy IsNot Nothing Then
                                            For Each cadGraphy As CadLib.GraphicsBlock In arrGraphy
                                                distanceSum = distanceSum + cadGraphy.CalcLen()
                                            Next

                                            ' Reveal area is length × side piece, divided by 1000
                                            ' twice. Example: 3000 and 80 add 0.24 to mcdSideArea
                                            ' and a Chr26-joined term to sqlmcd.
                                            If distanceSum > 0 Then
                                                sqlmcd = sqlmcd + CTDbl(distanceSum / 1000) & Chr26 & CTDbl(fsPieceLen / 1000) & Chr21
                                                mcdSideArea = mcdSideArea + distanceSum * fsPieceLen / 1000 / 1000
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else

                            ' Path for the other five categories: an outline from the element's
                            ' location and a host wall, then tests against qjLineObj and the
                            ' height window.
                            Dim openGraph As CadLib.GraphicsBlock = Nothing
                            Dim dwHostEle As Element = Nothing
                            Dim fsPieceLenE As Double = 0
                            Dim uplevel As Double = 0
                            Dim downlevel As Double = 0

                            If TypeOf mcdEle Is FamilyInstance Then
                                openGraph = BaseGraphy.ConstructDoorWindowLocation(m_doc, mcdEle)
                                dwHostEle = DirectCast(mcdEle, FamilyInstance).Host
                            ElseIf TypeOf mcdEle Is Opening Then
                                openGraph = BaseGraphy.ConstructHoleLocation(m_doc, mcdEle)
                                dwHostEle = DirectCast(mcdEle, Opening).Host
                            ElseIf TypeOf mcdEle Is Wall Then
                                ' A Wall element has no Host, so colWall is scanned for a wall
                                ' whose FindInserts result, with every flag set to True, contains
                                ' this element's id. The first match wins.
                                openGraph = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, mcdEle)

                                For Each ele_Wall As Wall In colWall
                                    For Each wallMcd As ElementId In DirectCast(ele_Wall, HostObject).FindInserts(True, True, True, True)
                                        If mcdEle.Id.IntegerValue = wallMcd.IntegerValue Then
                                            dwHostEle = ele_Wall
                                            ' Exit For leaves only the inner loop; the check after
                                            ' it stops the outer loop once a host is set.
                                            Exit For
                                        End If
                                    Next
                                    If dwHostEle IsNot Nothing Then Exit For
                                Next
                            End If
                            ' Without a host, or without a location outline (checked below), the
                            ' element adds nothing.
                            If dwHostEle IsNot Nothing Then '有宿主墙的情况
                                Dim dwMidLineObj As CadLib.GraphicsBlock = BaseGraphy.GetWallMidlineObj(dwHostEle)
                                Dim hostWallWidth As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, dwHostEle)
                                fsPieceLenE = (hostWallWidth - fsDepth) / 2 '分离出来的宽度
                                Dim dwCenAreaObj As CadLib.GraphicsBlock = BaseGraphy.GetAreaObj(dwMidLineObj, (hostWallWidth + sideMcdLenCount) / 2 + DedMcmPRECISION)
                                ' The host midline must be parallel to qjLineObj, and qjLineObj
                                ' must fall inside the host band, which is built as in the Chr37
                                ' branch.
                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(dwMidLineObj, qjLineObj) AndAlso GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(qjLineObj, dwCenAreaObj) AndAlso openGraph IsNot Nothing Then
                                    Dim moveLineObj As CadLib.GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, qjElem, openGraph)
                                    Dim mcdPartOverLineObj As CadLib.GraphicsBlock = Nothing
                                    mcdPartOverLineObj = GetCrossPartObj(moveLineObj, qjLineObj)

                                    ' As in the Chr37 branch, a missing or zero overlap between
                                    ' the moved outline and qjLineObj skips the element.
                                    If mcdPartOverLineObj IsNot Nothing Then
                                        Dim lenCount As Double = mcdPartOverLineObj.CalcLen()
                                        If lenCount > 0 Then
                                            Dim mcdUpHeight As Double = 0
                                            lenCount = mcdPartOverLineObj.CalcLen()
                                            ' GetMCDWH fills mcdUpHeight, which serves below as
                                            ' the element's height term. A literal 0 is passed for
                                            ' its other output.
                                            ElevationLib.MemoryProperDataClass.GetMCDWH(m_doc, mcdEle, 0, mcdUpHeight)
                                            Dim LowHigh As Integer = 0
                                            Dim UpHigh As Integer = 0

                                            ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcdEle, downlevel, uplevel)
                                            ' openOverWall starts at 0 and is handed to IsCross as
                                            ' a variable. The reveal terms below use whatever
                                            ' value it holds afterwards as the side height.
                                            Dim openOverWall As Double = 0
                                            If BaseGraphy.IsCross(wallmcdUpHeight, lineUpHeight, downlevel, uplevel, openOverWall) Then
                                                ' LowHigh receives uplevel and UpHigh receives
                                                ' downlevel; every comparison below reads them in
                                                ' this order.
                                                LowHigh = uplevel '下边标高
                                                UpHigh = downlevel    '上边标高 
                                                ' Chr39 elements: when qjHeight exceeds UpHigh, the
                                                ' reveal is one edge plus two sides, (lenCount + 2 ×
                                                ' openOverWall) × piece. Otherwise only the two
                                                ' sides count. Example: 1000, 2100 and 80 give 5200
                                                ' × 80 / 1000000 = 0.416.
                                                If mcdCatID = Chr39 Then
                                                    If qjHeight > UpHigh Then '完全在梁下用实际墙大小，包括侧壁
                                                        sqlmcdSide = sqlmcdSide & Chr42 & CTDbl(lenCount / 1000) & Chr52 & _
                                                                  CTDbl(openOverWall / 1000) & Chr53 & CTDbl(fsPieceLenE / 1000) & Chr21
                                                        mcdSideArea += (lenCount + openOverWall * 2) * fsPieceLenE / 1000 / 1000
                                                    Else
                                                        sqlmcdSide = sqlmcdSide & Chr54 & CTDbl(openOverWall / 1000) & Chr53 & CTDbl(fsPieceLenE / 1000) & Chr21
                                                        mcdSideArea += openOverWall * 2 * fsPieceLenE / 1000 / 1000
                                                    End If
                                                ElseIf mcdCatID = Chr36 Then
                                                    '此处为：包柱高度在矩形上边 和矩形下边之上 'qjHeight>UpHigh ,需计算         
                                                    '此处应该为与包柱相交的情况，相交则计算，不相交不计算
                                                    If LowHigh >= lineUpHeight Then
                                                        ' Chr36 at or above the start level, with qjHeight
                                                        ' above UpHigh: two edges and two sides count,
                                                        ' (lenCount + openOverWall) × 2 × piece. With 1000,
                                                        ' 2100 and 80 that is 0.496.
                                                        If qjHeight > UpHigh Then '完全在梁下用实际墙大小，包括侧壁
                                                            sqlmcdUDSide = sqlmcdUDSide & Chr42 & CTDbl(lenCount / 1000) & Chr63 & _
                                                                        CTDbl(openOverWall / 1000) & Chr64 & CTDbl(fsPieceLenE / 1000) & Chr21
                                                            mcdSideArea = mcdSideArea + (lenCount + openOverWall) * 2 * fsPieceLenE / 1000 / 1000
                                                        Else
                                                            sqlmcdUDSide = sqlmcdUDSide & Chr42 & CTDbl(lenCount / 1000) & Chr52 & _
                                                                          CTDbl(openOverWall / 1000) & Chr53 & CTDbl(fsPieceLenE / 1000) & Chr21
                                                            mcdSideArea = mcdSideArea + (lenCount + openOverWall * 2) * fsPieceLenE / 1000 / 1000
                                                        End If
                                                    Else '矩形下边标高小于墙面（不相交）
                                                        ' Below the start level, Chr36 uses the same two
                                                        ' formulas as Chr39 but writes them into
                                                        ' sqlmcdUDSide.
                                                        If qjHeight > UpHigh Then '完全在梁下用实际墙大小，包括侧壁
                                                            sqlmcdUDSide = sqlmcdUDSide & Chr42 & CTDbl(lenCount / 1000) & Chr52 & _
                                                                         CTDbl(openOverWall / 1000) & Chr53 & CTDbl(fsPieceLenE / 1000) & Chr21
                                                            mcdSideArea = mcdSideArea + (lenCount + openOverWall * 2) * fsPieceLenE / 1000 / 1000
                                                        Else
                                                            sqlmcdUDSide = sqlmcdUDSide & Chr54 & CTDbl(openOverWall / 1000) & Chr53 & CTDbl(fsPieceLenE / 1000) & Chr21
                                                            mcdSideArea = mcdSideArea + openOverWall * 2 * fsPieceLenE / 1000 / 1000
                                                        End If
                                                    End If
                                                ElseIf mcdCatID = Chr38 Then
                                                    '此处为：包柱高度在矩形上边 和矩形下边之上 'qjHeight>UpHigh ,需计算         
                                                    '此处应该为与包柱相交的情况，相交则计算，不相交不计算
                                                    If LowHigh >= lineUpHeight Then
                                                        ' Chr38 follows the Chr36 rules exactly but writes
                                                        ' into sqlmcdUD, which gets its own prefix in
                                                        ' mcdSideFormula.
                                                        If qjHeight > UpHigh Then '完全在梁下用实际墙大小，包括侧壁
                                                            sqlmcdUD = sqlmcdUD & Chr42 & CTDbl(lenCount / 1000) & Chr63 & _
                                                                        CTDbl(openOverWall / 1000) & Chr64 & CTDbl(fsPieceLenE / 1000) & Chr21
                                                            mcdSideArea = mcdSideArea + (lenCount + openOverWall) * 2 * fsPieceLenE / 1000 / 1000
                                                        Else
                                                            sqlmcdUD = sqlmcdUD & Chr42 & CTDbl(lenCount / 1000) & Chr52 & _
                                                                          CTDbl(openOverWall / 1000) & Chr53 & CTDbl(fsPieceLenE / 1000) & Chr21
                                                            mcdSideArea = mcdSideArea + (lenCount + openOverWall * 2) * fsPieceLenE / 1000 / 1000
                                                        End If
                                                    Else '矩形下边标高小于墙面（不相交）
                                                        If qjHeight > UpHigh Then '完全在梁下用实际墙大小，包括侧壁
                                                            sqlmcdUD = sqlmcdUD & Chr42 & CTDbl(lenCount / 1000) & Chr52 & _
                                                                         CTDbl(openOverWall / 1000) & Chr53 & CTDbl(fsPieceLenE / 1000) & Chr21
                                                            mcdSideArea = mcdSideArea + (lenCount + openOverWall * 2) * fsPieceLenE / 1000 / 1000
                                                        Else
                                                            sqlmcdUD = sqlmcdUD & Chr54 & CTDbl(openOverWall / 1000) & Chr53 & CTDbl(fsPieceLenE / 1000) & Chr21
                                                            mcdSideArea = mcdSideArea + openOverWall * 2 * fsPieceLenE / 1000 / 1000
                                                        End If
                                                    End If
                                                End If

                                                '-------------------- 求墙面面积时减窗户的窗侧面面积 --------------------

                                                If downlevel > (wallmcdUpHeight + lineUpHeight) / 2 AndAlso uplevel < qjHeight + (wallmcdUpHeight + lineUpHeight) / 2 Then '只有当矩形下边标高小于包柱的标高才计算-因为部分高度包柱的时候只需要计算包柱高度的遮挡面积
                                                    ' Reached only when downlevel is above the midpoint
                                                    ' of wallmcdUpHeight and lineUpHeight, and uplevel
                                                    ' is below qjHeight plus that midpoint. The cases
                                                    ' mirror the Chr37 strip logic, with mcdUpHeight in
                                                    ' place of the strip height.
                                                    If LowHigh = lineUpHeight Then '等于用户设定的高度

                                                        ' LowHigh equal to the start level: if LowHigh +
                                                        ' mcdUpHeight passes qjHeight, the length goes to
                                                        ' mcdLen. Otherwise windownArea grows by lenCount ×
                                                        ' (uplevel + mcdUpHeight).
                                                        If LowHigh + mcdUpHeight > qjHeight Then '这是下包柱高，上露高的情况
                                                            mcdLen = mcdLen + lenCount
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        Else
                                                            windownArea = windownArea + lenCount * (uplevel + mcdUpHeight)
                                                            formula += CTDbl(lenCount / 1000) & Chr14 & CTDbl((uplevel + mcdUpHeight) / 1000) & Chr21
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        End If
                                                    ElseIf LowHigh > lineUpHeight Then '大于用户设定的高度
                                                        '这里无法改变 只加入属性面板中所设定的梁底标高，和包柱Id属性并不比较 
                                                        '同一条线上门，窗，墙都绘制，门出现，只提取洞，墙。但不排除门，墙一样大，这是有一个出现门就可以了。不存在第一个None.
                                                        '所以不会重复计算，需另外研究列中的
                                                        If LowHigh + mcdUpHeight > qjHeight Then

                                                            ' The deducted height runs from the element's bottom
                                                            ' up to the finish top.
                                                            windownArea = windownArea + lenCount * (realDocHeight + fsHeight - LowHigh)
                                                            formula += CTDbl(lenCount / 1000) & Chr14 & CTDbl((realDocHeight + fsHeight - LowHigh) / 1000) & Chr21
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        Else
                                                            ' Otherwise mcdUpHeight alone is the height: 1200
                                                            ' long and 600 high add 720000.
                                                            windownArea = windownArea + lenCount * mcdUpHeight
                                                            formula += CTDbl(lenCount / 1000) & Chr14 & CTDbl(mcdUpHeight / 1000) & Chr21
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        End If
                                                    Else '小于用户设定的高度 且小于于包柱的高度
                                                        ' LowHigh below the start level: UpHigh above
                                                        ' qjHeight sends the length to mcdLen, otherwise
                                                        ' UpHigh is the height in the area term.
                                                        If UpHigh > qjHeight Then '由于取的高度是最大的，所以完全在梁下的全部墙都计算 
                                                            mcdLen = mcdLen + lenCount '连门窗过梁带基层
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
                                                        Else
                                                            windownArea = windownArea + lenCount * UpHigh '连门窗过梁乘上标高
                                                            formula += CTDbl(lenCount / 1000) & Chr14 & CTDbl(UpHigh / 1000) & Chr21
                                                            If Not col3DCheckId.Contains(mcdEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcdEle.Id.IntegerValue, mcdEle.Id.IntegerValue.ToString)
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
                ' formula drops its last character and is enclosed in Chr22 and Chr56. The wrap
                ' covers any text the caller passed in, and the Nothing check is there because
                ' formula comes from the caller.
                If formula IsNot Nothing AndAlso formula.Length > 0 Then
                    formula = Chr22 & formula.Substring(0, formula.Length - 1) & Chr56
                End If


                ' Non-empty buffers are appended to mcdSideFormula in a fixed order, Chr36, Chr39,
                ' Chr38 then Chr37 group, each with its own prefix, a trimmed last character and
                ' Chr56. mcdSideFormula is extended, not replaced.
                If sqlmcdUDSide.Length > 0 Then
                    mcdSideFormula = mcdSideFormula & Chr146 & sqlmcdUDSide.Substring(0, sqlmcdUDSide.Length - 1) & Chr56
                End If

                If sqlmcdSide.Length > 0 Then
                    mcdSideFormula = mcdSideFormula & Chr147 & sqlmcdSide.Substring(0, sqlmcdSide.Length - 1) & Chr56
                End If

                If sqlmcdUD.Length > 0 Then
                    mcdSideFormula = mcdSideFormula & Chr148 & sqlmcdUD.Substring(0, sqlmcdUD.Length - 1) & Chr56
                End If

                ' sqlmcd holds the reveal terms from the Chr37 loop projection and is appended
                ' last.
                If sqlmcd.Length > 0 Then
                    mcdSideFormula = mcdSideFormula & Chr149 & sqlmcd.Substring(0, sqlmcd.Length - 1) & Chr56
                End If
            End If
        End If
    End Sub



End Class
