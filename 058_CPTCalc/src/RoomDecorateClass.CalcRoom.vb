' Computes the quantity results for one room element. It turns the room's boundary into a 2D area
' graph and a prism solid, then walks the item names in the room's class list, fills CalcResult
' objects and stores each one under its item name in two parallel collections, calResListDE and
' calResListQD. Apart from the first item loop, each later group of items runs only when a room
' property equals "是", and each group first gathers geometry (related walls, boards, holes, poles,
' girders) and then passes it to Calc* helpers. Wherever a DE setting equals its QD counterpart,
' the work is done once and the same objects serve both sides; otherwise it is done twice. The
' method reads and writes instance fields: curEle is overwritten while boards are chosen and is
' restored from RoomCurEle, and fields such as topFace, bottomFace, SideFases, CurGraphy and the
' heights are set here for the helpers.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Imports XYZ = Autodesk.Revit.DB.XYZ

Imports CadLib
Imports CadLib.XClass
Imports CptLib
Imports Func.PubClass
Imports CptLib.FileOpr
Imports Func.PubFunc
Imports System.Data.OleDb

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Runs as one long pass. The only early exits are the two geometry checks near the top; past
    ''' those, every later block appends to calResListDE and calResListQD, and the four result calls
    ''' at the end always run. Helpers read and write fields of this class, so the order of the
    ''' blocks matters.
    ''' </summary>
    Private Sub CalcRoom()
        Dim cls As New ComponentLib.RoomClass
        ' The cast assumes curEle holds a Room on entry. curEle is reassigned further down, so
        ' every read that needs the room must come before those blocks or go through RoomCurEle.
        Dim g As GeometryElement = CType(curEle, Architecture.Room).ClosedShell
        Dim solids() As Solid = Nothing
        Dim roomSolidBoundaryLoops As New List(Of CurveLoop)
        ' curveArrArr is the single boundary source for the rest of the method. The area graph,
        ' the face graphs used to find related walls, the prism solid and the Z used when
        ' rebuilding Revit curves all come from it.
        Dim curveArrArr As List(Of CurveArray) = GetRoomBoundaryCurves(CType(curEle, Architecture.Room))
        ' solids is filled only when the room has a closed shell; otherwise the loop below gets
        ' an empty array.
        If g IsNot Nothing Then
            CalcGeometry3D.GetSolidsFromGeometryObject(g, solids, False)
        End If
        If solids Is Nothing Then solids = New Solid() {}
        Dim roomTopFace As Face = Nothing
        ' Keeps the face with the largest area over all solids. The comparison is strict, so on a
        ' tie the face met first stays; with no solids roomTopFace stays Nothing and its curve
        ' loops are not read.
        For Each sld As Solid In solids
            For Each fc As Face In sld.Faces
                If roomTopFace Is Nothing OrElse roomTopFace.Area < fc.Area Then
                    roomTopFace = fc
                End If
            Next
        Next

        Dim roomSolidBoundaryCurveLoops As List(Of CurveLoop)
        If roomTopFace IsNot Nothing Then roomSolidBoundaryCurveLoops = roomTopFace.GetEdgesAsCurveLoops
        ' roomTopFaceCxCurveArr collects the boundary rebuilt as Revit curves, in the order the
        ' area graph lists its lines. roomTopFaceCxCurveLoop receives the same curves chained end
        ' to start by the walk below.
        Dim roomTopFaceCxCurveArr As New CurveArray
        Dim roomTopFaceCxCurveLoop As New CurveArray
        ' roomAreaObj is a field that later helpers read through areaObj and holeObjs. Returning
        ' here when it is Nothing means no result is built or reported for this room.
        roomAreaObj = CalcTransform.TransformCurveArrayToAreaGraphy(curveArrArr)
        If roomAreaObj Is Nothing Then Exit Sub

        Dim roomTopFaceObjs As New Collection
        ' The collection created on the line above is replaced by this return value.
        ' roomTopFaceObjs is the face set handed to GetRelationWall to find the walls that touch
        ' the room.
        roomTopFaceObjs = TransformFaceToAreaGraphys(curveArrArr)

        '所有边界线
        Dim lineObjs As Collection = BaseGraphy.TransAreaobjToLineObj(roomAreaObj.areaObj)
        Dim roomHeight As Double = 0
        Dim roomLowHeight As Double = 0
        ' Both heights go in at zero for the call to fill. roomHeight later drives the 墙面 side
        ' area and roomLowHeight the 地面 one.
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(Func.PubModule.doc, curEle, roomHeight, roomLowHeight)

        ' nqmHeight is the clear height in the units of the two heights: for example 3300 and 300
        ' give 3000. It sizes the prism below and is compared with 3600 in the ceiling items.
        nqmHeight = roomHeight - roomLowHeight

        ' The prism built from the boundary and nqmHeight is required. Without it there are no
        ' topFace, bottomFace or SideFases, which the first item loop and the girder checks use,
        ' so the method returns.
        Dim tmpSolid As Solid = GetTPSolid(curveArrArr, nqmHeight)
        If tmpSolid Is Nothing Then Exit Sub
        ' Fills the topFace, bottomFace and SideFases fields from tmpSolid. The 墙面 item reads
        ' topFace.Area, 地面 reads bottomFace.Area, and 踢脚抹灰 uses SideFases.
        GetBottomFace(tmpSolid, topFace, bottomFace, SideFases)


#Region "计算工程量"

        '存储CAD顶部Boundary
        For Each ln As GraphicsBlock In lineObjs
            ' Every boundary line is placed at the Z of the start of the first boundary curve, so
            ' the rebuilt curves lie in one plane even if the loops sit at different heights. A
            ' line the converter cannot turn into a curve gives Nothing and is skipped.
            Dim cx As Curve = RevitTranCxSolid.TransformCx2DAndRvt.GraphicsBlockToCxCurve(ln, curveArrArr(0).Item(0).GetEndPoint(0).Z)
            If cx Is Nothing Then Continue For

            roomTopFaceCxCurveArr.Append(cx)
        Next

        ' The next block picks where to start walking the rebuilt curves. It reads the ends of the
        ' first two curves, so it relies on at least two having been produced. The tolerance
        ' 0.0032808398950131233 is 1/304.8, which is one millimetre in Revit's foot units.
        Dim roomTopFaceCxCurveArrSize As Double = roomTopFaceCxCurveArr.Size
        Dim startOrgPt As XYZ = Nothing
        If roomTopFaceCxCurveArrSize > 0 Then
            Dim pt1 As XYZ = roomTopFaceCxCurveArr(0).Item(0)
            Dim pt2 As XYZ = roomTopFaceCxCurveArr(0).Item(1)
            Dim pt3 As XYZ = roomTopFaceCxCurveArr(1).Item(0)
            Dim pt4 As XYZ = roomTopFaceCxCurveArr(1).Item(1)


            ' If the first curve's first end touches the second curve, the walk starts at its
            ' second end, and the first curve is later appended reversed. In the opposite case,
            ' the walk starts at its first end and the curve is kept as stored. If neither end
            ' touches, startOrgPt stays Nothing and the loop below exits at once, leaving the
            ' chain empty.
            If pt1.DistanceTo(pt3) < 0.0032808398950131233 _
                OrElse pt1.DistanceTo(pt4) < 0.0032808398950131233 Then
                startOrgPt = pt2

            ElseIf pt2.DistanceTo(pt3) < 0.0032808398950131233 _
                OrElse pt2.DistanceTo(pt4) < 0.0032808398950131233 Then
                ' Example: curve0 runs from (0,0) to (10,0) and curve1 from (10,0) to (10,5). pt2
                ' touches pt3, so this branch applies and the walk starts at (0,0).
                startOrgPt = pt1
            End If
        End If

        ' This is a single forward pass that chains curves end to start. A curve whose first end
        ' meets the current end is kept; one whose second end meets it is reversed, and the
        ' current end moves to the far end. A curve that does not meet the chain on its turn is
        ' skipped and never retried. Example: after (0,0)-(10,0), the curve (10,5)-(10,0) meets at
        ' its second end, so it is reversed to (10,0)-(10,5) and the current end becomes (10,5).
        For Each rvtCurve As Curve In roomTopFaceCxCurveArr
            Dim pt1 As XYZ = rvtCurve.GetEndPoint(0)
            Dim pt2 As XYZ = rvtCurve.GetEndPoint(1)
            Dim newCx As Curve = Nothing
            If startOrgPt Is Nothing Then Exit For

            If pt1.DistanceTo(startOrgPt) < 0.0032808398950131233 Then
                startOrgPt = pt2
                newCx = rvtCurve
            ElseIf pt2.DistanceTo(startOrgPt) < 0.0032808398950131233 Then
                newCx = rvtCurve.CreateReversed
                startOrgPt = pt1

            End If
            If newCx IsNot Nothing Then roomTopFaceCxCurveLoop.Append(newCx)
        Next


        Dim rvtCurveList1 As New Collection '存储顶部Boundary的Revit图元
        Dim rvtCurveList2 As New Collection '存储底部Boundary的Revit图元

        ' CurGraphy is set to the room's area graph here. The floor, ceiling, tjx and nqm blocks
        ' read it, including the PolyLineBlock test that appends "(M)" to remarks.
        CurGraphy = roomAreaObj.areaObj
        ' The two calls differ only in the last flag. rvtCurveList1 is then passed to every floor
        ' hole-area call and rvtCurveList2 to the ceiling ones.
        GetRoomObj(PubModule.m_doc, PubModule.m_app, colRoom, roomAreaObj, rvtCurveList1, True)
        GetRoomObj(PubModule.m_doc, PubModule.m_app, colRoom, roomAreaObj, rvtCurveList2, False) '底面积
        ' RoomCurEle keeps the room because curEle is overwritten with a chosen floor or ceiling
        ' board further down. The tjx and nqm blocks copy it back into curEle before they use it.
        RoomCurEle = curEle

        Dim jsjArea As Double = 0
        Dim jsjRvtCurveList As New Collection '计算扣减面积的图元集合
        Dim jsjYLCurveList As New Collection '计算扣减长度的图元集合

        ' jsjArea and jsjYLCurveList are reused unchanged by every floor-item calculation, and
        ' jsjRvtCurveList goes to each GetLDMHoleAreaByEntity call. This call must therefore stay
        ' ahead of those blocks.
        jsjArea = CalcJSJArea(colLDMJSJ, 300000, jsjRvtCurveList, jsjYLCurveList)

#End Region

#Region "设置 定额代码、定额名称"
        Dim characteristic As String = "" '特征
        Dim curtype As String = ElevationLib.MemoryProperDataClass.CurType '得到当前构件分类
        ' clsList supplies the item names that every Select Case loop below matches. An item is
        ' computed only if its name is in this list and the block that handles it runs.
        Dim clsList As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim calResListDE As New Collection '定额
        Dim calResListQD As New Collection '清单
        ' Each dictionary maps a boundary graph to a collection of related wall data. The 0 set is
        ' built with DedMcmPRECISION and the 1 set with DedMcmPRECISIONQD; the DC and HJM variants
        ' are filled by the same GetRelationWall call as the plain one.
        Dim dictWall0 As New Dictionary(Of GraphicsBlock, Collection)
        Dim dictWall1 As New Dictionary(Of GraphicsBlock, Collection)
        Dim dictWallDC0 As New Dictionary(Of GraphicsBlock, Collection)
        Dim dictWallDC1 As New Dictionary(Of GraphicsBlock, Collection)
        Dim dictWallHJM0 As New Dictionary(Of GraphicsBlock, Collection)
        Dim dictWallHJM1 As New Dictionary(Of GraphicsBlock, Collection)

        ' Refills the lineDecoUpHeight and lineDecoDownHeight fields for curEle, which is still
        ' the room here. lineDecoDownHeight is the base added to tjxHeight and is passed to every
        ' CalcColumeSideLen call.
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(Func.PubModule.doc, curEle, lineDecoUpHeight, lineDecoDownHeight)

        ' Each flag is compared only with "是", so any other value, including an empty or missing
        ' one, turns its block off. LdmValue and FsValue gate the floor block, HttValue the
        ' ceiling block, TjxValue and QqValue the two wall-line blocks, and NqmValue the last
        ' block.
        Dim LdmValue As String = RevitLib.RevitDBOClass.GetProperValue(curEle, curEle.Document, "$是否计算地面")
        Dim HttValue As String = RevitLib.RevitDBOClass.GetProperValue(curEle, curEle.Document, "$是否计算海墁天花")
        Dim TjxValue As String = RevitLib.RevitDBOClass.GetProperValue(curEle, curEle.Document, "$是否计算台基线")  '是否计算台基线
        Dim QqValue As String = RevitLib.RevitDBOClass.GetProperValue(curEle, curEle.Document, "$是否计算群墙")
        Dim NqmValue As String = RevitLib.RevitDBOClass.GetProperValue(curEle, curEle.Document, "$是否计算内墙面") '是否计算内墙抹灰
        Dim FsValue As String = RevitLib.RevitDBOClass.GetProperValue(curEle, curEle.Document, "$是否计算封护")

        ' These fields are zeroed before GetParamHeight so that a height left from an earlier room
        ' cannot carry over if the call leaves one untouched. Three of the calls also receive the
        ' matching flag value.
        tjxHeight = 0
        qqHeight = 0
        ddHeight = 0
        dcply = 0
        fsHeight = 0
        GetParamHeight(curEle, "$台基线表面至底面高度", tjxHeight, TjxValue)
        GetParamHeight(curEle, "$群墙抹灰墙底标高", qqHeight, QqValue)
        GetParamHeight(curEle, "$墙面踢脚抹灰墙底高", ddHeight)
        GetParamHeight(curEle, "底踢脚厚度", dcply)
        GetParamHeight(curEle, "腰线凸出墙面尺寸", fsHeight, FsValue)

        ' With equal precisions, the 1 dictionaries are the very same objects as the 0 ones, not
        ' copies, so anything a helper changes through one is seen through the other. Otherwise
        ' GetRelationWall runs twice and each side gets its own.
        If DedMcmPRECISION = DedMcmPRECISIONQD Then
            dictWall0 = GetRelationWall(PubModule.m_doc, colWallLB, RoomCurEle, roomTopFaceObjs, DedMcmPRECISION, dictWallDC0, dictWallHJM0)
            dictWall1 = dictWall0
            dictWallDC1 = dictWallDC0
            dictWallHJM1 = dictWallHJM0
        Else
            dictWall0 = GetRelationWall(PubModule.m_doc, colWallLB, RoomCurEle, roomTopFaceObjs, DedMcmPRECISION, dictWallDC0, dictWallHJM0)
            dictWall1 = GetRelationWall(PubModule.m_doc, colWallLB, RoomCurEle, roomTopFaceObjs, DedMcmPRECISIONQD, dictWallDC1, dictWallHJM1)
        End If

        '第一步：将默认值增加到结果集中
        AddCharacteristic(curEle, characteristic)
        ' characteristic is filled by AddCharacteristic and AddAnnotation before any CalcResult
        ' exists. Every result created afterwards copies it in its With block, so these two calls
        ' must stay ahead of all item loops.
        AddAnnotation(curEle, characteristic)

        '第二步：根据自定义规则，计算工程量
        '生成构件映射定额，改成以内部值为准，不采用外部导入的值，防止用户不小心删掉对应关系导致无法提取到工程量，
        '而且构件和定额关系型要求特别高
        For Each vItem As String In clsList
            Dim calResCol As New Collection '内容集合
            ' Fresh DE and QD results are made for each item. When both sides share one rule, only
            ' calResDE is filled, and that same object is added to both collections.
            Dim calResDE As New CalcResult With {.characteristic = characteristic}
            Dim calResQD As New CalcResult With {.characteristic = characteristic}


            ' These three cases run for any room, whatever the property flags say.
            Select Case vItem
                Case "墙面"

                    Dim zmjstring As String = ""
                    Dim zmjstringdc As String = ""
                    Dim zmj As Double = 0
                    Dim zmjdc As Double = 0
                    Dim zmjCol As Collection = Nothing
                    Dim zmjDCcol As Collection = Nothing
                    Dim rvtCurveZMJ As New Collection '计算扣减面积的图元集合
                    Dim rvtCurveZMJDC As New Collection '计算扣减长度的图元集合

                    ' The DC copies alias the DE values: zmjDCcol and rvtCurveZMJDC become the
                    ' same collection objects as zmjCol and rvtCurveZMJ, so both sides start from
                    ' one wall-and-pole area.
                    zmj = GetRoomPoleArea(curEle, roomHeight, roomAreaObj, 0, colPole, colWallLB, Nothing, zmjstring, zmjCol, rvtCurveZMJ)
                    zmjdc = zmj
                    zmjstringdc = zmjstring
                    zmjDCcol = zmjCol
                    rvtCurveZMJDC = rvtCurveZMJ
                    '提取特殊墙面
                    Dim rvtCurveTqzm As New Collection '计算扣减面积的图元集合
                    Dim rvtCurveTqzmDc As New Collection '计算扣减面积的图元集合

                    ' GetRoomTQArea runs twice with the same inputs but fills separate
                    ' collections, so rvtCurveTqzm and rvtCurveTqzmDc each hold their own items.
                    Dim tqmj As Double = GetRoomTQArea(curEle, roomHeight, roomAreaObj, colTwall, zmjCol, rvtCurveTqzm)
                    Dim tqmjdc As Double = GetRoomTQArea(curEle, roomHeight, roomAreaObj, colTwall, zmjDCcol, rvtCurveTqzmDc)

                    Dim userFormula As ArrayList = Nothing
                    Dim userFormulaDC As ArrayList = Nothing
                    ' When GetUserDefineRule returns True, one CalcRoomArea fills calResDE, and
                    ' that object goes into both lists. Otherwise DE and QD each get their own
                    ' call, with userFormula and userFormulaDC as GetUserDefineRule left them.
                    If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) Then
                        ' topFace.Area is in square feet, Revit's internal unit, and multiplying
                        ' by 304.8 twice gives square millimetres. For example, 100 ft² becomes
                        ' 9,290,304 mm².
                        CalcRoomArea(topFace.Area * 304.8 * 304.8, _
                                 userFormula, zmj, zmjstring, rvtCurveZMJ, _
                                 tqmj, calResDE, vItem)
                        ' A VB Collection rejects a duplicate key, so each item name can be stored
                        ' only once in each result collection.
                        calResListDE.Add(calResDE, vItem)
                        calResListQD.Add(calResDE, vItem)

                    Else
                        CalcRoomArea(topFace.Area * 304.8 * 304.8, _
                               userFormula, zmj, zmjstring, rvtCurveZMJ, _
                               tqmj, calResDE, vItem)
                        ' The QD call takes the DC copies, which alias the DE collections,
                        ' together with tqmjdc from the second GetRoomTQArea call.
                        CalcRoomArea(topFace.Area * 304.8 * 304.8, _
                               userFormulaDC, zmjdc, zmjstringdc, rvtCurveZMJDC, _
                              tqmjdc, calResQD, vItem)
                        calResListDE.Add(calResDE, vItem)
                        calResListQD.Add(calResQD, vItem)

                    End If

                Case "地面"
                    Dim zmjstring As String = ""
                    Dim zmjstringdc As String = ""
                    Dim zmj As Double = 0
                    Dim zmjdc As Double = 0
                    Dim zmjCol As Collection = Nothing
                    Dim zmjDCcol As Collection = Nothing
                    Dim rvtCurveZMJ As New Collection '计算扣减面积的图元集合
                    Dim rvtCurveZMJDC As New Collection '计算扣减长度的图元集合

                    ' Same flow as 墙面, except that the wall area is taken at roomLowHeight and the
                    ' plan area comes from bottomFace instead of topFace.
                    zmj = GetRoomPoleArea(curEle, roomLowHeight, roomAreaObj, 0, colPole, colWallLB, Nothing, zmjstring, zmjCol, rvtCurveZMJ)
                    zmjdc = zmj
                    zmjstringdc = zmjstring
                    zmjDCcol = zmjCol
                    rvtCurveZMJDC = rvtCurveZMJ
                    '提取特殊墙面
                    Dim rvtCurveTqzm As New Collection '计算扣减面积的图元集合
                    Dim rvtCurveTqzmDc As New Collection '计算扣减面积的图元集合

                    Dim tqmj As Double = GetRoomTQArea(curEle, roomLowHeight, roomAreaObj, colTwall, zmjCol, rvtCurveTqzm)
                    Dim tqmjdc As Double = GetRoomTQArea(curEle, roomLowHeight, roomAreaObj, colTwall, zmjDCcol, rvtCurveTqzmDc)

                    Dim userFormula As ArrayList = Nothing
                    Dim userFormulaDC As ArrayList = Nothing
                    If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) Then
                        CalcRoomArea(bottomFace.Area * 304.8 * 304.8, _
                                 userFormula, zmj, zmjstring, rvtCurveZMJ, _
                                 tqmj, calResDE, vItem)
                        calResListDE.Add(calResDE, vItem)
                        calResListQD.Add(calResDE, vItem)

                    Else
                        CalcRoomArea(bottomFace.Area * 304.8 * 304.8, _
                               userFormula, zmj, zmjstring, rvtCurveZMJ, _
                               tqmj, calResDE, vItem)
                        CalcRoomArea(bottomFace.Area * 304.8 * 304.8, _
                               userFormulaDC, zmjdc, zmjstringdc, rvtCurveZMJDC, _
                              tqmjdc, calResQD, vItem)
                        calResListDE.Add(calResDE, vItem)
                        calResListQD.Add(calResQD, vItem)

                    End If

                Case "踢脚抹灰"
                    Dim userFormula As ArrayList = Nothing
                    Dim userFormulaDC As ArrayList = Nothing
                    Dim rvtCurveZMJ As New Collection '计算扣减面积的图元集合
                    Dim rvtCurveZMJDC As New Collection '计算扣减长度的图元集合
                    If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) Then
                        ' The skirting item works from the prism and its side faces rather than
                        ' from the plan area, so it depends on GetBottomFace having filled
                        ' SideFases.
                        CalcRoomSideArea(tmpSolid, SideFases, userFormula, rvtCurveZMJ, calResDE, vItem)
                        calResListDE.Add(calResDE, vItem)
                        calResListQD.Add(calResDE, vItem)
                    Else
                        CalcRoomSideArea(tmpSolid, SideFases, userFormula, rvtCurveZMJ, calResDE, vItem)
                        CalcRoomSideArea(tmpSolid, SideFases, userFormulaDC, rvtCurveZMJDC, calResQD, vItem)
                        calResListDE.Add(calResDE, vItem)
                        calResListQD.Add(calResQD, vItem)
                    End If

            End Select
        Next

#End Region

        ' The floor block runs when either flag is set. It first chooses one floor board, then
        ' builds hole, pole, special-wall and other deductions once or twice for DE and QD, and
        ' finally matches the floor item names.
        If LdmValue = "是" OrElse FsValue = "是" Then

            ' nqmhcsj holds the floor boards related to the room's area graph. The hole objects
            ' placed in hcsjCol come from these boards and are reused by every hole-area call in
            ' this block.
            Dim nqmhcsj As List(Of Element) = GetLDMRelationBoard(colFloor, curEle, CurGraphy)
            '获得楼地面的挖除面积
            Dim hcsjCol As Collection = Nothing
            Dim nqmHHSJHoleObj1 As Collection = Nothing
            Dim desp As String = ""
            Dim nqmhJSJarea As Double = 0
            ' nqmHHSJHoleObj1 is the board hole set that GetLDMAreaFormula and every floor item
            ' calculation below receive.
            nqmHHSJHoleObj1 = GetRoomHoleObj(PubModule.m_doc, PubModule.m_app, nqmhcsj, hcsjCol)
            Dim isHJM As Boolean = False
            Dim BgHeight As Integer = 0
            Dim BdHeight As Integer = 0
            ' BgHeight and BdHeight are read for curEle, which is still the room at this point.
            ' BdHeight is the level the boards are matched against.
            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, curEle, BgHeight, BdHeight)
            If nqmhcsj IsNot Nothing AndAlso nqmhcsj.Count > 0 Then
                ' Chooses the board whose range DsHeight..DcHeight contains BdHeight; once one
                ' does, differceHeight is 0 and the remaining boards are ignored. Failing that,
                ' the board with the smallest DsHeight - BdHeight wins, and negative differences
                ' count as smaller. Example with BdHeight 0: a board spanning -300..-100 gives
                ' -300 and is taken, then a later one spanning -50..200 contains 0 and replaces
                ' it.
                Dim differceHeight As Double = 10000
                For Each vItem As Element In nqmhcsj
                    If differceHeight <> 0 Then
                        Dim DcHeight As Integer = 0
                        Dim DsHeight As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, vItem, DcHeight, DsHeight)

                        If DcHeight >= BdHeight AndAlso DsHeight <= BdHeight Then
                            differceHeight = 0
                            ' The chosen board replaces the room in curEle, so every call below
                            ' that takes curEle works on the board.
                            curEle = vItem
                        Else
                            Dim tmpDifferce As Double = DsHeight - BdHeight
                            If tmpDifferce < differceHeight Then
                                differceHeight = tmpDifferce
                                curEle = vItem
                            End If

                        End If
                    End If
                Next
                ' isHJM becomes True whenever the list has at least one board, since the loop
                ' always picks one.
                isHJM = True
            End If
            ' The rest of the floor work runs when a board was chosen or when FsValue is "是". In
            ' the second case curEle can still be the room.
            If isHJM OrElse FsValue = "是" Then

                Dim nqmhcsjstring As String = ""
                Dim nqmhcsjstring1 As String = ""
                Dim ldmCondDE As Double = 0
                Dim ldmCondQD As Double = 0
                ' Four DE/QD condition pairs are read. ldm drives the hole and pole deductions,
                ' sbjc drives GetSBJCArea, tj drives the 地墁踢脚 deductions, and qj drives the
                ' CalcFsQjArea and CalcLdmArea1 items.
                GetConditionValue("", ldmCondDE, ldmCondQD)
                Dim sbjcCondDE As Double = 0
                Dim sbjcCondQD As Double = 0
                GetConditionValue("", sbjcCondDE, sbjcCondQD)
                Dim tjCondDE As Double = 0
                Dim tjCondQD As Double = 0
                GetConditionValue("", tjCondDE, tjCondQD)
                Dim qjCondDE As Double = 0
                Dim qjCondQD As Double = 0
                GetConditionValue("", qjCondDE, qjCondQD)
                Dim ldmArea As Double = 0
                Dim ldmLen As Double = 0
                Dim ldmWidth As Double = 0
                Dim ldmFormula As String = ""
                ' ldmLen, ldmWidth, ldmArea and ldmFormula are taken from the board holes once.
                ' They are passed unchanged to every floor item, DE and QD alike.
                GetLDMAreaFormula(nqmHHSJHoleObj1, ldmLen, ldmWidth, ldmArea, ldmFormula, 0)
                Dim holeCol1 As Collection = Nothing
                Dim holeCol2 As Collection = Nothing
                Dim nqmhcsjarea As Double = 0
                Dim nqmhcsjarea1 As Double = 0
                Dim qjCols1 As Collection = Nothing
                Dim qjCols2 As Collection = Nothing
                Dim qjRvtCol1 As New Collection
                Dim qjRvtCol2 As New Collection
                Dim qjSubCol1 As New Collection
                Dim qjSubCol2 As New Collection
                Dim lqjCols1 As Collection = Nothing
                Dim lqjCols2 As Collection = Nothing
                Dim lqjRvtCol1 As New Collection
                Dim lqjRvtCol2 As New Collection
                Dim lqjSubCol1 As New Collection
                Dim lqjSubCol2 As New Collection
                ' This test uses exact equality through Math.Abs(...) = 0 rather than the
                ' PRECISION tolerance used elsewhere. When both conditions and both precisions
                ' match, lqjCols2 is the same collection as lqjCols1. The conditions are scaled by
                ' 1000 to the unit fsHeight uses; for example, 0.3 becomes 300.
                If Math.Abs(qjCondDE - qjCondQD) = 0 AndAlso Math.Abs(DedMcmPRECISION - DedMcmPRECISIONQD) = 0 Then
                    lqjCols1 = GetLDMLQJParam(PubModule.m_doc, curEle, isHJM, RoomCurEle, dictWall0, colPole, qjCondDE * 1000, DedMcmPRECISION, lqjRvtCol1, lqjSubCol1)
                    lqjCols2 = lqjCols1
                Else
                    lqjCols1 = GetLDMLQJParam(PubModule.m_doc, curEle, isHJM, RoomCurEle, dictWall0, colPole, qjCondDE * 1000, DedMcmPRECISION, lqjRvtCol1, lqjSubCol1)
                    lqjCols2 = GetLDMLQJParam(PubModule.m_doc, curEle, isHJM, RoomCurEle, dictWall1, colPole, qjCondQD * 1000, DedMcmPRECISIONQD, lqjRvtCol2, lqjSubCol2)
                End If
                ' Zeroing qjCondDE changes the equality test on the next line and every later use
                ' of qjCondDE in this block. Example: with fsHeight 500 and both conditions 0.3,
                ' 500 > 300 sets qjCondDE to 0. The test then fails, so the else branch builds
                ' qjCols1 (500 > 0) and qjCols2 (500 > 300) separately.
                If fsHeight > qjCondDE * 1000 Then
                    qjCondDE = 0
                End If
                ' In the shared branch, qjCols are built only when fsHeight exceeds the scaled QD
                ' condition. With the two conditions equal after the reset above, that requires
                ' qjCondQD to be 0 and fsHeight to be positive; otherwise qjCols1 and qjCols2 stay
                ' Nothing.
                If Math.Abs(qjCondDE - qjCondQD) = 0 AndAlso Math.Abs(DedMcmPRECISION - DedMcmPRECISIONQD) = 0 Then
                    If fsHeight > qjCondQD * 1000 Then
                        qjCols1 = GetLDMQJParam(PubModule.m_doc, curEle, isHJM, RoomCurEle, dictWall0, colPole, 0, DedMcmPRECISION, qjRvtCol1, qjSubCol1)
                        qjCols2 = qjCols1
                    End If
                Else
                    If fsHeight > qjCondDE * 1000 Then
                        qjCols1 = GetLDMQJParam(PubModule.m_doc, curEle, isHJM, RoomCurEle, dictWall0, colPole, 0, DedMcmPRECISION, qjRvtCol1, qjSubCol1)
                    End If
                    If fsHeight > qjCondQD * 1000 Then
                        qjCols2 = GetLDMQJParam(PubModule.m_doc, curEle, isHJM, RoomCurEle, dictWall1, colPole, 0, DedMcmPRECISIONQD, qjRvtCol2, qjSubCol2)
                    End If
                End If
                ' Hole areas compare the ldm pair within PRECISION. When the pair matches, the QD
                ' area, text and hole collection are the DE ones. Conditions are scaled by
                ' 1000*1000 here; for example, 0.5 becomes 500000.
                If Math.Abs(ldmCondDE - ldmCondQD) < PRECISION Then
                    nqmhcsjarea = GetLDMHoleAreaByEntity(curEle, RoomCurEle, roomAreaObj, hcsjCol, rvtCurveList1, nqmhcsj, ldmCondDE * 1000 * 1000, jsjRvtCurveList, nqmhcsjstring, desp, nqmhJSJarea, holeCol1)
                    nqmhcsjarea1 = nqmhcsjarea
                    nqmhcsjstring1 = nqmhcsjstring
                    holeCol2 = holeCol1
                Else
                    nqmhcsjarea = GetLDMHoleAreaByEntity(curEle, RoomCurEle, roomAreaObj, hcsjCol, rvtCurveList1, nqmhcsj, ldmCondDE * 1000 * 1000, jsjRvtCurveList, nqmhcsjstring, desp, nqmhJSJarea, holeCol1)
                    ' holeCol1 and holeCol2 from these calls are the inputs for the pole-area
                    ' calls that follow, so this step must come first.
                    nqmhcsjarea1 = GetLDMHoleAreaByEntity(curEle, RoomCurEle, roomAreaObj, hcsjCol, rvtCurveList1, nqmhcsj, ldmCondQD * 1000 * 1000, jsjRvtCurveList, nqmhcsjstring1, desp, nqmhJSJarea, holeCol2)
                End If

                Dim hjmPoleDsp As String = ""
                Dim hjmPoleDsp1 As String = ""
                Dim hjmPole As Double = 0
                Dim hjmPoledc As Double = 0
                Dim hjmDWCols As Collection = Nothing
                Dim hjmDWdcCols As Collection = Nothing
                Dim rvtCurveHJMPole As New Collection '计算扣减面积的图元集合
                Dim rvtCurveHJMPoleDC As New Collection '计算扣减长度的图元集合
                ' Pole deductions follow the same share-or-split rule as the hole areas, and each
                ' side takes its own hole collection. hjmDWCols and hjmDWdcCols then feed the
                ' special-wall and GetLDMJBQAreaByEntity calls.
                If Math.Abs(ldmCondDE - ldmCondQD) < PRECISION Then
                    hjmPole = GetLDMPoleAreaByEntity(curEle, roomAreaObj, ldmCondDE * 1000 * 1000, colPole, colWallLB, holeCol1, hjmPoleDsp, hjmDWCols, rvtCurveHJMPole)
                    hjmPoledc = hjmPole
                    hjmPoleDsp1 = hjmPoleDsp
                    hjmDWdcCols = hjmDWCols
                    rvtCurveHJMPoleDC = rvtCurveHJMPole
                Else
                    hjmPole = GetLDMPoleAreaByEntity(curEle, roomAreaObj, ldmCondDE * 1000 * 1000, colPole, colWallLB, holeCol1, hjmPoleDsp, hjmDWCols, rvtCurveHJMPole)
                    hjmPoledc = GetLDMPoleAreaByEntity(curEle, roomAreaObj, ldmCondQD * 1000 * 1000, colPole, colWallLB, holeCol2, hjmPoleDsp1, hjmDWdcCols, rvtCurveHJMPoleDC)
                End If

                Dim rvtCurveHJMTQ As New Collection '计算扣减面积的图元集合
                Dim rvtCurveHJMTQDC As New Collection '计算扣减长度的图元集合
                ' These calls run for both sides every time. When the pole results were shared,
                ' hjmDWdcCols is hjmDWCols, so both calls see the same input.
                Dim hjmTQ As Double = GetLDMTQAreaByEntity(curEle, roomAreaObj, colTwall, hjmDWCols, rvtCurveHJMTQ)
                Dim hjmTQdc As Double = GetLDMTQAreaByEntity(curEle, roomAreaObj, colTwall, hjmDWdcCols, rvtCurveHJMTQDC)

                Dim rvtCurveHJMCHS As New Collection '计算扣减面积的图元集合
                Dim rvtCurveHJMCHSDc As New Collection '计算扣减长度的图元集合
                Dim hjmCHS As Double = GetLDMJBQAreaByEntity(curEle, roomAreaObj, colJBQ, hjmDWCols, rvtCurveHJMCHS)
                Dim hjmCHSdc As Double = GetLDMJBQAreaByEntity(curEle, roomAreaObj, colJBQ, hjmDWdcCols, rvtCurveHJMCHSDc)

                '获得地面暗沟工程量
                Dim polyLineBlockes As GraphicsBlock() = Nothing
                Dim dimCol As Collection = Nothing
                Dim dimRestCol As New Collection
                GetFloorGroudPoleLen(colPole, curEle, CurGraphy, polyLineBlockes, dimCol, dimRestCol)
                '计算地槽工程量
                Dim trenchArea As Double = 0
                Dim trenchCol As New Collection
                ' trenchArea, mcjArea and their collections are single values used by both DE and
                ' QD calculations. Of these deductions, only the sbjc area is computed separately
                ' for each condition.
                trenchArea = GetTrenchArea(colTrench, CurGraphy, trenchCol)
                '计算门开启扣减面积
                Dim mcjArea As Double = 0
                Dim mcjCol As New Collection
                ' The door deduction is taken against nqmhcsj, all related boards, not just the
                ' board placed in curEle.
                mcjArea = GetDoorShadowArea(colMCD, nqmhcsj, mcjCol)
                Dim sbjcArea As Double = 0
                Dim sbjcCol As New Collection
                sbjcArea = GetSBJCArea(colSBJC, sbjcCondDE * 1000 * 1000, sbjcCol)
                Dim sbjcAreadc As Double = 0
                Dim sbjcColdc As New Collection
                sbjcAreadc = GetSBJCArea(colSBJC, sbjcCondQD * 1000 * 1000, sbjcColdc)
                '同一个构件映射到不同的定额面积不一样，需要分别处理
                Dim boarAreaCol1 As Collection = Nothing
                Dim boarAreaCol2 As Collection = Nothing
                Dim nqmhcsjstring2 As String = ""
                Dim nqmhcsjstring3 As String = ""
                Dim nqmhcsjarea2 As Double = 0
                Dim nqmhcsjarea3 As Double = 0
                ' Chooses hole data for the tj condition, reusing earlier results where it can. If
                ' the tj pair is equal and matches ldmCondDE, both sides reuse the DE ldm data; if
                ' the tj pair is equal but differs from ldm, one new call serves both. If the tj
                ' pair differs, each side reuses its own ldm data when its conditions match, and
                ' otherwise makes its own call. Example: ldm 0.5/0.5 with tj 0.5/0.3 reuses
                ' holeCol1 for DE and calls again for QD.
                If Math.Abs(tjCondDE - tjCondQD) < PRECISION Then
                    If Math.Abs(ldmCondDE - tjCondDE) < PRECISION Then
                        boarAreaCol1 = holeCol1
                        nqmhcsjstring2 = nqmhcsjstring
                        nqmhcsjarea2 = nqmhcsjarea
                        boarAreaCol2 = holeCol1
                        nqmhcsjstring3 = nqmhcsjstring
                        nqmhcsjarea3 = nqmhcsjarea
                    Else
                        ' These calls pass the literals Nothing and 0 in the description and area
                        ' positions, so desp and nqmhJSJarea keep the values from the ldm calls.
                        nqmhcsjarea2 = GetLDMHoleAreaByEntity(curEle, RoomCurEle, roomAreaObj, hcsjCol, rvtCurveList1, nqmhcsj, tjCondDE * 1000 * 1000, jsjRvtCurveList, nqmhcsjstring2, Nothing, 0, boarAreaCol1)
                        boarAreaCol2 = boarAreaCol1
                        nqmhcsjstring3 = nqmhcsjstring2
                        nqmhcsjarea3 = nqmhcsjarea2
                    End If
                Else
                    If Math.Abs(ldmCondDE - tjCondDE) < PRECISION Then
                        boarAreaCol1 = holeCol1
                        nqmhcsjstring2 = nqmhcsjstring
                        nqmhcsjarea2 = nqmhcsjarea
                    Else
                        nqmhcsjarea2 = GetLDMHoleAreaByEntity(curEle, RoomCurEle, roomAreaObj, hcsjCol, rvtCurveList1, nqmhcsj, tjCondDE * 1000 * 1000, jsjRvtCurveList, nqmhcsjstring2, Nothing, 0, boarAreaCol1)
                    End If
                    If Math.Abs(ldmCondQD - tjCondQD) < PRECISION Then
                        boarAreaCol2 = holeCol2
                        nqmhcsjstring3 = nqmhcsjstring1
                        nqmhcsjarea3 = nqmhcsjarea1
                    Else
                        nqmhcsjarea3 = GetLDMHoleAreaByEntity(curEle, RoomCurEle, roomAreaObj, hcsjCol, rvtCurveList1, nqmhcsj, tjCondQD * 1000 * 1000, jsjRvtCurveList, nqmhcsjstring3, Nothing, 0, boarAreaCol2)
                    End If
                End If

                Dim nqmhcsjpoleDsp As String = ""
                Dim nqmhcsjpoleDsp1 As String = ""
                Dim nqmhcsjpoleArea1 As Double = 0
                Dim nqmhcsjpoleArea2 As Double = 0
                Dim rvtCurveNqmPole As New Collection '计算扣减面积的图元集合
                Dim rvtCurveNqmPoleDC As New Collection '计算扣减长度的图元集合
                ' Pole areas for the tj condition mirror the hole choice above and reuse the ldm
                ' pole results under the same conditions. A fresh call takes the matching
                ' boarAreaCol as its hole input.
                If Math.Abs(tjCondDE - tjCondQD) < PRECISION Then
                    If Math.Abs(ldmCondDE - tjCondDE) < PRECISION Then
                        nqmhcsjpoleArea1 = hjmPole
                        nqmhcsjpoleDsp = hjmPoleDsp
                        rvtCurveNqmPole = rvtCurveHJMPole
                        nqmhcsjpoleArea2 = hjmPole
                        nqmhcsjpoleDsp1 = hjmPoleDsp
                        rvtCurveNqmPoleDC = rvtCurveHJMPole
                    Else
                        nqmhcsjpoleArea1 = GetLDMPoleAreaByEntity(curEle, roomAreaObj, tjCondDE * 1000 * 1000, colPole, colWallLB, boarAreaCol1, nqmhcsjpoleDsp, hjmDWCols, rvtCurveNqmPole)
                        nqmhcsjpoleArea2 = nqmhcsjpoleArea1
                        nqmhcsjpoleDsp1 = nqmhcsjpoleDsp
                        rvtCurveNqmPoleDC = rvtCurveNqmPole
                    End If
                Else
                    If Math.Abs(ldmCondDE - tjCondDE) < PRECISION Then
                        nqmhcsjpoleArea1 = hjmPole
                        nqmhcsjpoleDsp = hjmPoleDsp
                        rvtCurveNqmPole = rvtCurveHJMPole
                    Else
                        nqmhcsjpoleArea1 = GetLDMPoleAreaByEntity(curEle, roomAreaObj, tjCondDE * 1000 * 1000, colPole, colWallLB, boarAreaCol1, nqmhcsjpoleDsp, hjmDWCols, rvtCurveNqmPole)
                    End If
                    If Math.Abs(ldmCondQD - tjCondQD) < PRECISION Then
                        nqmhcsjpoleArea2 = hjmPoledc
                        nqmhcsjpoleDsp1 = hjmPoleDsp1
                        rvtCurveNqmPoleDC = rvtCurveHJMPoleDC
                    Else
                        nqmhcsjpoleArea2 = GetLDMPoleAreaByEntity(curEle, roomAreaObj, tjCondQD * 1000 * 1000, colPole, colWallLB, boarAreaCol2, nqmhcsjpoleDsp1, hjmDWdcCols, rvtCurveNqmPoleDC)
                    End If
                End If

                ' This is a second pass over clsList for the floor items. Each case tests its own
                ' flags again, because the block can run when only FsValue is "是".
                For Each vItem As String In clsList

                    Dim calResCol As New Collection '内容集合
                    Dim calResDE As New CalcResult With {.characteristic = characteristic}
                    Dim calResQD As New CalcResult With {.characteristic = characteristic}
                    Select Case vItem
                        Case "地墁面层"
                            ' This item needs both LdmValue and a chosen board. To share, the rule
                            ' must exist and the ldm conditions must match within PRECISION;
                            ' otherwise DE and QD get separate calls with their own hole, pole,
                            ' sbjc and special-wall values.
                            If LdmValue = "是" AndAlso isHJM Then
                                Dim userFormula As ArrayList = Nothing
                                Dim userFormulaDC As ArrayList = Nothing
                                If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso Math.Abs(ldmCondDE - ldmCondQD) < PRECISION Then
                                    CalcLdmArea(ldmArea, ldmLen, ldmWidth, 1, userFormula, _
                                                nqmHHSJHoleObj1, nqmhcsjarea, nqmhcsjstring, nqmhJSJarea, desp, _
                                                hjmPole, hjmPoleDsp, rvtCurveHJMPole, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                                sbjcArea, sbjcCol, trenchArea, trenchCol, _
                                                hjmCHS, hjmTQ, rvtCurveHJMCHS, ldmCondDE, calResDE, vItem)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResDE, vItem)
                                Else
                                    CalcLdmArea(ldmArea, ldmLen, ldmWidth, 1, userFormula, _
                                                nqmHHSJHoleObj1, nqmhcsjarea, nqmhcsjstring, nqmhJSJarea, desp, _
                                                hjmPole, hjmPoleDsp, rvtCurveHJMPole, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                                sbjcArea, sbjcCol, trenchArea, trenchCol, _
                                                hjmCHS, hjmTQ, rvtCurveHJMCHS, ldmCondDE, calResDE, vItem)
                                    CalcLdmArea(ldmArea, ldmLen, ldmWidth, 1, userFormulaDC, _
                                                nqmHHSJHoleObj1, nqmhcsjarea1, nqmhcsjstring1, nqmhJSJarea, desp, _
                                                hjmPoledc, hjmPoleDsp1, rvtCurveHJMPoleDC, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                                sbjcAreadc, sbjcColdc, trenchArea, trenchCol, _
                                                hjmCHSdc, hjmTQdc, rvtCurveHJMCHSDc, ldmCondQD, calResQD, vItem)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResQD, vItem)
                                End If
                            End If
                        Case "地墁踢脚"
                            If LdmValue = "是" AndAlso isHJM Then
                                Dim userFormula As ArrayList = Nothing
                                Dim userFormulaDC As ArrayList = Nothing
                                ' Sharing here needs the tj conditions to be exactly equal rather
                                ' than within PRECISION. The inputs come from the tj-specific hole
                                ' and pole values chosen above.
                                If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso tjCondQD = tjCondDE Then
                                    CalcLdmKlArea(ldmArea, ldmLen, ldmWidth, 1, userFormula, _
                                                  nqmHHSJHoleObj1, nqmhcsjarea2, nqmhcsjstring2, nqmhJSJarea, desp, _
                                                  nqmhcsjpoleArea1, nqmhcsjpoleDsp, rvtCurveNqmPole, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                                  sbjcArea, sbjcCol, trenchArea, trenchCol, _
                                                  hjmCHS, hjmTQ, rvtCurveHJMCHS, tjCondDE, calResDE, vItem)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResDE, vItem)
                                Else
                                    CalcLdmKlArea(ldmArea, ldmLen, ldmWidth, 1, userFormula, _
                                                  nqmHHSJHoleObj1, nqmhcsjarea2, nqmhcsjstring2, nqmhJSJarea, desp, _
                                                  nqmhcsjpoleArea1, nqmhcsjpoleDsp, rvtCurveNqmPole, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                                  sbjcArea, sbjcCol, trenchArea, trenchCol, _
                                                  hjmCHS, hjmTQ, rvtCurveHJMCHS, tjCondDE, calResDE, vItem)
                                    CalcLdmKlArea(ldmArea, ldmLen, ldmWidth, 1, userFormulaDC, _
                                                  nqmHHSJHoleObj1, nqmhcsjarea3, nqmhcsjstring3, nqmhJSJarea, desp, _
                                                  nqmhcsjpoleArea2, nqmhcsjpoleDsp1, rvtCurveNqmPoleDC, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                                  sbjcArea, sbjcCol, trenchArea, trenchCol, _
                                                  hjmCHSdc, hjmTQdc, rvtCurveHJMCHSDc, tjCondQD, calResQD, vItem)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResQD, vItem)
                                End If
                            End If

                        Case "地墁墁底虎皮石挡土墙"
                            If LdmValue = "是" Then
                                Dim calResColQD As New Collection
                                Dim calResColDE As New Collection
                                ' Outside isQDDERule mode, the lists receive empty Collection
                                ' objects under this item name in place of CalcResult values.
                                If PubModule.isQDDERule Then
                                    Dim userFormula As ArrayList = Nothing
                                    Dim userFormulaDC As ArrayList = Nothing

                                    If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso ldmCondDE = ldmCondQD Then
                                        Dim dcVolInfo As Double = 0
                                        Dim dcDesp As String = ""
                                        ' CalcLdmDcVol fills dcVolInfo and dcDesp, and the result
                                        ' is that value times dcply/1000. Example: dcVolInfo 12.5
                                        ' and dcply 150 give 12.5 * 0.15 = 1.875. The formula is
                                        ' "*", the text, "*" and 0.15 as CTDbl renders it.
                                        CalcLdmDcVol(ldmArea, ldmLen, ldmWidth, userFormula, _
                                                  nqmHHSJHoleObj1, nqmhcsjarea, nqmhcsjstring, hjmPole, hjmPoleDsp, rvtCurveHJMPole, _
                                                  mcjArea, mcjCol, jsjArea, jsjYLCurveList, sbjcArea, sbjcCol, _
                                                  trenchArea, trenchCol, hjmCHS, rvtCurveHJMCHS, ldmCondDE, _
                                                  calResDE, dcVolInfo, dcDesp, vItem)

                                        Dim calResDE1 As New Collection
                                        calResQD.formula = "*" & dcDesp & "*" & CTDbl(dcply / 1000)
                                        calResQD.result = dcVolInfo * dcply / 1000
                                        ' calResQD, which holds the scaled value, is the object
                                        ' added to both lists in this branch.
                                        calResListDE.Add(calResQD, vItem)
                                        calResListQD.Add(calResQD, vItem)
                                    Else
                                        Dim calResDE1 As New Collection
                                        Dim dcVolInfo1 As Double = 0
                                        Dim desp1 As String = ""
                                        ' dcVolInfo1 and desp1 are reused by the second call, so
                                        ' calResQD must take its formula and result from them
                                        ' before that call overwrites them. calResDE is passed to
                                        ' both calls and then gets the values of the second.
                                        CalcLdmDcVol(ldmArea, ldmLen, ldmWidth, userFormula, _
                                                 nqmHHSJHoleObj1, nqmhcsjarea, nqmhcsjstring, hjmPole, hjmPoleDsp, rvtCurveHJMPole, _
                                                 mcjArea, mcjCol, jsjArea, jsjYLCurveList, sbjcArea, sbjcCol, _
                                                 trenchArea, trenchCol, hjmCHS, rvtCurveHJMCHS, ldmCondDE, _
                                                 calResDE, dcVolInfo1, desp1, vItem)
                                        calResQD.formula = "*" & desp1 & "*" & CTDbl(dcply / 1000)
                                        calResQD.result = dcVolInfo1 * dcply / 1000
                                        CalcLdmDcVol(ldmArea, ldmLen, ldmWidth, userFormulaDC, _
                                                  nqmHHSJHoleObj1, nqmhcsjarea1, nqmhcsjstring1, hjmPoledc, hjmPoleDsp1, rvtCurveHJMPoleDC, _
                                                  mcjArea, mcjCol, jsjArea, jsjYLCurveList, sbjcArea, sbjcCol, _
                                                  trenchArea, trenchCol, hjmCHSdc, rvtCurveHJMCHSDc, ldmCondQD, _
                                                  calResDE, dcVolInfo1, desp1, vItem)
                                        calResDE.formula = "*" & desp1 & "*" & CTDbl(dcply / 1000)
                                        calResDE.result = dcVolInfo1 * dcply / 1000
                                        calResListDE.Add(calResQD, vItem)
                                        calResListQD.Add(calResDE, vItem)
                                    End If
                                Else
                                    calResListDE.Add(calResColDE, vItem)
                                    calResListQD.Add(calResColQD, vItem)
                                End If
                            End If


                        Case "地墁台阶挂断"
                            If LdmValue = "是" Then
                                Dim calResColQD As New Collection
                                Dim calResColDE As New Collection
                                If PubModule.isQDDERule Then
                                    Dim userFormula As ArrayList = Nothing
                                    Dim userFormulaDC As ArrayList = Nothing
                                    If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso ldmCondDE = ldmCondQD Then
                                        Dim httVolInfo As Double = 0
                                        Dim httDesp As String = ""
                                        ' Same shape as the previous item, but using
                                        ' CalcLdmHttVol. The volume value and its text are scaled
                                        ' by dcply/1000, and in the shared branch both results
                                        ' receive the same formula and value.
                                        CalcLdmHttVol(ldmArea, ldmLen, ldmWidth, 1, userFormula, _
                                        nqmHHSJHoleObj1, nqmhcsjarea, nqmhcsjstring, nqmhJSJarea, desp, _
                                        hjmPole, hjmPoleDsp, rvtCurveHJMPole, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                        sbjcArea, sbjcCol, trenchArea, trenchCol, _
                                        hjmCHS, hjmTQ, rvtCurveHJMCHS, ldmCondDE, _
                                        calResDE, httVolInfo, httDesp, vItem)
                                        Dim calResDE1 As New Collection
                                        calResQD.formula = "*" & httDesp & "*" & CTDbl(dcply / 1000)
                                        calResQD.result = httVolInfo * dcply / 1000
                                        calResDE.formula = "*" & httDesp & "*" & CTDbl(dcply / 1000)
                                        calResDE.result = httVolInfo * dcply / 1000
                                        calResListDE.Add(calResQD, vItem)
                                        calResListQD.Add(calResDE, vItem)
                                    Else
                                        ' As in the previous item, the first call's values are
                                        ' copied into calResQD before the second call reuses
                                        ' httVolInfo1 and httDesp1.
                                        Dim httVolInfo1 As Double = 0
                                        Dim httDesp1 As String = ""
                                        CalcLdmHttVol(ldmArea, ldmLen, ldmWidth, 1, userFormula, _
                                        nqmHHSJHoleObj1, nqmhcsjarea, nqmhcsjstring, nqmhJSJarea, desp, _
                                        hjmPole, hjmPoleDsp, rvtCurveHJMPole, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                        sbjcArea, sbjcCol, trenchArea, trenchCol, _
                                        hjmCHS, hjmTQ, rvtCurveHJMCHS, ldmCondDE, _
                                        calResDE, httVolInfo1, httDesp1, vItem)
                                        calResQD.formula = "*" & httDesp1 & "*" & CTDbl(dcply / 1000)
                                        calResQD.result = httVolInfo1 * dcply / 1000
                                        CalcLdmHttVol(ldmArea, ldmLen, ldmWidth, 1, userFormulaDC, _
                                        nqmHHSJHoleObj1, nqmhcsjarea1, nqmhcsjstring1, nqmhJSJarea, desp, _
                                        hjmPoledc, hjmPoleDsp1, rvtCurveHJMPoleDC, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                        sbjcArea, sbjcCol, trenchArea, trenchCol, _
                                        hjmCHSdc, hjmTQdc, rvtCurveHJMCHSDc, ldmCondQD, _
                                        calResDE, httVolInfo1, httDesp1, vItem)
                                        calResDE.formula = "*" & httDesp1 & "*" & CTDbl(dcply / 1000)
                                        calResDE.result = httVolInfo1 * dcply / 1000
                                        calResListDE.Add(calResQD, vItem)
                                        calResListQD.Add(calResDE, vItem)
                                    End If
                                Else
                                    calResListDE.Add(calResColDE, vItem)
                                    calResListQD.Add(calResColQD, vItem)
                                End If
                            End If

                        Case ""
                            ' Each side is computed only when fsHeight/1000 exceeds its qj
                            ' condition. qjCondDE may be 0 after the earlier reset, which makes
                            ' its test true for any positive fsHeight. In the split branch, a side
                            ' whose test fails is still added, holding only characteristic.
                            If FsValue = "是" Then
                                Dim calResCol1 As New Collection
                                Dim calResCol2 As New Collection
                                Dim userFormula As ArrayList = Nothing
                                Dim userFormulaDC As ArrayList = Nothing
                                If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso qjCondDE = qjCondQD Then
                                    If fsHeight / 1000 > qjCondDE Then
                                        CalcFsQjArea(nqmHHSJHoleObj1, lqjCols1, qjRvtCol1, userFormula, qjCondDE, calResDE, vItem)
                                        calResListDE.Add(calResDE, vItem)
                                        calResListQD.Add(calResDE, vItem)
                                    End If
                                Else
                                    If fsHeight / 1000 > qjCondDE Then
                                        CalcFsQjArea(nqmHHSJHoleObj1, lqjCols1, qjRvtCol1, userFormula, qjCondDE, calResDE, vItem)
                                    End If
                                    If fsHeight / 1000 > qjCondQD Then
                                        CalcFsQjArea(nqmHHSJHoleObj1, lqjCols2, qjRvtCol2, userFormulaDC, qjCondQD, calResQD, vItem)
                                    End If
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResQD, vItem)
                                End If
                            End If

                        Case ""
                            If FsValue = "是" Then
                                Dim calResCol1 As New Collection
                                Dim calResCol2 As New Collection
                                Dim userFormula As ArrayList = Nothing
                                Dim userFormulaDC As ArrayList = Nothing
                                If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso qjCondDE = qjCondQD Then
                                    CalcFsQjArea(nqmHHSJHoleObj1, qjCols1, qjRvtCol1, userFormula, qjCondDE, calResDE, vItem)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResDE, vItem)
                                Else
                                    CalcFsQjArea(nqmHHSJHoleObj1, qjCols1, qjRvtCol1, userFormula, qjCondDE, calResDE, vItem)
                                    CalcFsQjArea(nqmHHSJHoleObj1, qjCols2, qjRvtCol2, userFormulaDC, qjCondQD, calResQD, vItem)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResQD, vItem)
                                End If
                            End If

                        ' Sharing needs two rules, this item's and the one named "地面垫土方", plus
                        ' matching ldm and qj conditions. Each CalcLdmArea1 call gets both rules
                        ' for its side, along with its side's lqj collection and qj condition.
                        Case "地墁防潮层"
                            If FsValue = "是" Then
                                Dim userFormula As ArrayList = Nothing
                                Dim userFormulaDC As ArrayList = Nothing
                                Dim dmUserFormula As ArrayList = Nothing
                                Dim dmUserFormulaDC As ArrayList = Nothing
                                Dim isDmRule As Boolean = GetUserDefineRule(curtype, "地面垫土方", dmUserFormula, dmUserFormulaDC)
                                If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso isDmRule AndAlso Math.Abs(ldmCondDE - ldmCondQD) < PRECISION AndAlso qjCondDE = qjCondQD Then
                                    CalcLdmArea1(lqjCols1, qjCondDE, ldmArea, ldmLen, ldmWidth, 1, userFormula, dmUserFormula, _
                                                nqmHHSJHoleObj1, nqmhcsjarea, nqmhcsjstring, nqmhJSJarea, desp, _
                                                hjmPole, hjmPoleDsp, rvtCurveHJMPole, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                                sbjcArea, sbjcCol, trenchArea, trenchCol, _
                                                hjmCHS, hjmTQ, rvtCurveHJMCHS, ldmCondDE, calResDE, vItem)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResDE, vItem)
                                Else
                                    CalcLdmArea1(lqjCols1, qjCondDE, ldmArea, ldmLen, ldmWidth, 1, userFormula, dmUserFormula, _
                                           nqmHHSJHoleObj1, nqmhcsjarea, nqmhcsjstring, nqmhJSJarea, desp, _
                                           hjmPole, hjmPoleDsp, rvtCurveHJMPole, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                           sbjcArea, sbjcCol, trenchArea, trenchCol, _
                                           hjmCHS, hjmTQ, rvtCurveHJMCHS, ldmCondDE, calResDE, vItem)

                                    CalcLdmArea1(lqjCols2, qjCondQD, ldmArea, ldmLen, ldmWidth, 1, userFormulaDC, dmUserFormulaDC, _
                                          nqmHHSJHoleObj1, nqmhcsjarea1, nqmhcsjstring1, nqmhJSJarea, desp, _
                                          hjmPoledc, hjmPoleDsp1, rvtCurveHJMPoleDC, mcjArea, mcjCol, jsjArea, jsjYLCurveList, _
                                          sbjcAreadc, sbjcColdc, trenchArea, trenchCol, _
                                          hjmCHSdc, hjmTQdc, rvtCurveHJMCHSDc, ldmCondQD, calResQD, vItem)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResQD, vItem)
                                End If
                            End If

                    End Select

                Next

            End If
        End If

        ' The ceiling block picks one board for the room and prepares plan-area text plus hole,
        ' pole and special-wall deductions for the tp condition. It then checks which girders
        ' cross the prism and fills the ceiling items.
        If HttValue = "是" Then
            ' Boards are found around RoomCurEle, but the heights read next belong to curEle,
            ' which may already be the floor board chosen in the block above.
            Dim topGirderCol As List(Of Element) = GetTPRelationBoard(colFloor, RoomCurEle, CurGraphy)
            Dim girdEle As Element = Nothing
            Dim actualBoardEle As Boolean = False

            Dim ftheight As Integer = 0
            Dim fbheight As Integer = 0
            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, curEle, ftheight, fbheight)

            If topGirderCol IsNot Nothing AndAlso topGirderCol.Count > 0 Then
                ' Takes the board whose range DsHeight..DcHeight contains ftheight; otherwise the
                ' one with the smallest ftheight - DcHeight, where negative differences count as
                ' smaller. Example with ftheight 3000: a board spanning 2600..2800 gives 200 and
                ' is taken, then one spanning 3100..3300 gives -300 and replaces it.
                Dim differceHeight As Double = 10000

                For Each vItem As Element In topGirderCol
                    If differceHeight <> 0 Then
                        Dim DcHeight As Integer = 0
                        Dim DsHeight As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, vItem, DcHeight, DsHeight)
                        If DcHeight >= ftheight AndAlso DsHeight <= ftheight Then
                            differceHeight = 0
                            curEle = vItem
                        Else
                            Dim tmpDifferce As Double = ftheight - DcHeight
                            If tmpDifferce < differceHeight Then
                                differceHeight = tmpDifferce
                                curEle = vItem
                            End If
                        End If
                    End If
                Next
                actualBoardEle = True
            End If
            If actualBoardEle Then

                Dim tpDesp As String = ""
                Dim tpJSJarea As Double = 0
                Dim nqmArea1 As Double = 0
                nqmArea1 = nqmHeight
                Dim nqmarea As Double = 0
                Dim area1 As String = ""
                Dim allLen As Double = 0
                Dim tmplen As Double = 0

                ' area1 is the plan-area text for the ceiling formulas. Without holes, a True from
                ' CalcArea writes length and width in metres as "len*width" (for example, 6000 and
                ' 4000 give 6*4); a False writes nqmarea in square metres. With holes, the graph's
                ' own area is used and nqmarea stays 0.
                If roomAreaObj.holeObjs Is Nothing OrElse roomAreaObj.holeObjs.Length = 0 Then
                    If BaseGraphy.CalcArea(CurGraphy, allLen, tmplen, nqmarea) Then
                        area1 = CTDbl(allLen / 1000) & "*" & CTDbl(tmplen / 1000)
                    Else
                        area1 = CTDbl(nqmarea / 1000 / 1000)
                    End If
                Else
                    area1 = CTDbl(CurGraphy.CalcArea / 1000 / 1000)
                End If
                Dim tpHoleObj As Collection = Nothing
                Dim girderParamsA1 As New List(Of griderParam1)
                Dim girderParamsA2 As New List(Of griderParam1)
                Dim girderParamsA3 As New List(Of griderParam1)
                Dim girderParamsA4 As New List(Of griderParam1)
                Dim girderParamsA5 As New List(Of griderParam1)
                Dim girderParamsA6 As New List(Of griderParam1)
                Dim girderParamsA7 As New List(Of griderParam1)
                Dim girderParamsA8 As New List(Of griderParam1)
                Dim girderParamsB1 As New List(Of griderParam1)
                Dim girderParamsB2 As New List(Of griderParam1)
                Dim girderParamsB3 As New List(Of griderParam1)
                Dim girderParamsB4 As New List(Of griderParam1)
                Dim girderParamsB5 As New List(Of griderParam1)
                Dim girderParamsB6 As New List(Of griderParam1)
                Dim isCalcGirder As Boolean = False
                Dim isCalcGirderB As Boolean = False
                Dim tphcsjarea1 As Double = 0
                Dim tphcsjarea As Double = 0
                Dim tpCondDE As Double = 0
                Dim tpCondQD As Double = 0
                GetConditionValue("", tpCondDE, tpCondQD)
                Dim tphcsjHoleArea As Double = 0
                Dim tphcsjHoleArea1 As Double = 0
                Dim tphcsjstring As String = ""
                Dim tphcsjstring1 As String = ""
                Dim tpHoleCol1 As Collection = Nothing
                Dim tpHoleCol2 As Collection = Nothing
                ' Ceiling holes use the tp pair and rvtCurveList2, from the GetRoomObj call with
                ' False. tpHoleObj starts as Nothing, and tpHoleCol1 and tpHoleCol2 feed the pole
                ' and special-wall calls that follow.
                If Math.Abs(tpCondDE - tpCondQD) < PRECISION Then
                    tphcsjHoleArea = GetLDMHoleAreaByEntity(curEle, RoomCurEle, roomAreaObj, tpHoleObj, rvtCurveList2, topGirderCol, tpCondDE * 1000 * 1000, jsjRvtCurveList, tphcsjstring, tpDesp, tpJSJarea, tpHoleCol1)
                    tphcsjHoleArea1 = tphcsjHoleArea
                    tphcsjstring1 = tphcsjstring
                    tpHoleCol2 = tpHoleCol1
                Else
                    tphcsjHoleArea = GetLDMHoleAreaByEntity(curEle, RoomCurEle, roomAreaObj, tpHoleObj, rvtCurveList2, topGirderCol, tpCondDE * 1000 * 1000, jsjRvtCurveList, tphcsjstring, tpDesp, tpJSJarea, tpHoleCol1)
                    tphcsjHoleArea1 = GetLDMHoleAreaByEntity(curEle, RoomCurEle, roomAreaObj, tpHoleObj, rvtCurveList2, topGirderCol, tpCondQD * 1000 * 1000, jsjRvtCurveList, tphcsjstring1, tpDesp, tpJSJarea, tpHoleCol2)
                End If
                ' Counts the girders whose solid overlaps the room prism with positive volume.
                ' isSimpleGirder turns False once a crossing girder's coefficient is more than
                ' 0.0001 above 1, or once the count passes 20; a coefficient below 1 does not
                ' clear it. Example: coefficients 1 then 1.05 clear it at the second girder.
                Dim isSimpleGirder As Boolean = True
                Dim girderNum As Double = 0
                For Each girder As Element In colGirder
                    ' The girder's solids are first merged with GetUnionSolid at fine detail, so a
                    ' single intersection test with tmpSolid covers the whole girder.
                    Dim girderSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(girder, False, ViewDetailLevel.Fine))
                    Dim interSolid As Solid = Intersect.GetIntersectSolid(tmpSolid, girderSolid)
                    If interSolid IsNot Nothing AndAlso interSolid.Volume > 0 Then
                        Dim girderXS As Double = GriderClass.GetGirderXS(ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girder), girder)
                        girderNum += 1
                        If girderXS - 1 > 0.0001 OrElse girderNum > 20 Then
                            isSimpleGirder = False
                        End If
                    End If
                Next
                Dim tpPoleDsp As String = ""
                Dim tpPoleDsp1 As String = ""
                Dim tpPoleArea As Double = 0
                Dim tpPoleArea1 As Double = 0
                Dim rvtCurveTpPole As New Collection '计算扣减面积的图元集合
                Dim rvtCurveTpPoleDC As New Collection '计算扣减长度的图元集合
                If Math.Abs(tpCondDE - tpCondQD) < PRECISION Then
                    tpPoleArea = GetLDMPoleAreaByEntity(curEle, roomAreaObj, tpCondDE * 1000 * 1000, colPole, colWallLB, tpHoleCol1, tpPoleDsp, Nothing, rvtCurveTpPole)
                    tpPoleArea1 = tpPoleArea
                    tpPoleDsp1 = tpPoleDsp
                    rvtCurveTpPoleDC = rvtCurveTpPole
                Else
                    tpPoleArea = GetLDMPoleAreaByEntity(curEle, roomAreaObj, tpCondDE * 1000 * 1000, colPole, colWallLB, tpHoleCol1, tpPoleDsp, Nothing, rvtCurveTpPole)
                    tpPoleArea1 = GetLDMPoleAreaByEntity(curEle, roomAreaObj, tpCondQD * 1000 * 1000, colPole, colWallLB, tpHoleCol2, tpPoleDsp1, Nothing, rvtCurveTpPoleDC)
                End If
                Dim rvtCurveTpTQ As New Collection
                Dim rvtCurveTpTQDC As New Collection
                Dim tpTQ As Double = GetLDMTQAreaByEntity(curEle, roomAreaObj, colTwall, tpHoleCol1, rvtCurveTpTQ)
                Dim tpTQdc As Double = GetLDMTQAreaByEntity(curEle, roomAreaObj, colTwall, tpHoleCol2, rvtCurveTpTQDC)
                ' boardXS is read for curEle, which is the chosen ceiling board here. The girder
                ' lists are built only when it is exactly 1.
                Dim boardXS As Double = 1
                boardXS = BoardClass.GetBoardXS(PubModule.m_doc, PubModule.m_app, curEle, False)
                Dim kqPoleCol As New Collection
                ' kqPoleCol joins colKPole and colQPole into one collection for the girder
                ' calculations.
                AddTwoCollection(colKPole, colQPole, kqPoleCol)

                For Each vItem As String In clsList
                    Dim calResCol As New Collection '内容集合
                    Dim calResDE As New CalcResult With {.characteristic = characteristic}
                    Dim calResQD As New CalcResult With {.characteristic = characteristic}

                    ' Handles "天花抹灰" and the second name tested on this line. That second name is
                    ' skipped when nqmHeight is 3600 or less.
                    If vItem = "天花抹灰" OrElse vItem = "" Then
                        If actualBoardEle Then
                            If Not (vItem = "" AndAlso nqmHeight <= 3600) Then
                                If boardXS = 1 Then
                                    If isSimpleGirder Then
                                        ' The A lists are computed and sorted only once per room,
                                        ' even if the loop reaches this point twice. girdEle
                                        ' starts as Nothing, so the B lists are built only if it
                                        ' has been set by the time this runs.
                                        If Not isCalcGirder Then
                                            CalcGriderParam(colWall, colAllGirder, kqPoleCol, girdEle, girderParamsA1, girderParamsA2, girderParamsA3, girderParamsA4, _
                                                            girderParamsA5, girderParamsA6, girderParamsA7, girderParamsA8)
                                            isCalcGirder = True
                                            OrderGirderParam(girderParamsA1)
                                            OrderGirderParam(girderParamsA2)
                                            OrderGirderParam(girderParamsA3)
                                            OrderGirderParam(girderParamsA4)
                                            OrderGirderParam(girderParamsA5)
                                            OrderGirderParam(girderParamsA6)
                                            OrderGirderParam(girderParamsA7)
                                            OrderGirderParam(girderParamsA8)
                                        End If
                                        If Not isCalcGirderB AndAlso girdEle IsNot Nothing Then
                                            CalcGriderParam1(colWall, colAllGirder, kqPoleCol, girdEle, girderParamsB1, girderParamsB2, girderParamsB3, _
                                                             girderParamsB4, girderParamsB5, girderParamsB6)
                                            isCalcGirderB = True
                                            OrderGirderParam(girderParamsB1)
                                            OrderGirderParam(girderParamsB2)
                                            OrderGirderParam(girderParamsB3)
                                            OrderGirderParam(girderParamsB4)
                                            OrderGirderParam(girderParamsB5)
                                            OrderGirderParam(girderParamsB6)
                                        End If
                                    End If
                                End If
                                If PubModule.isQDDERule Then
                                    Dim tpXS As Double = 1
                                    Dim userFormula As ArrayList = Nothing
                                    Dim userFormulaDC As ArrayList = Nothing
                                    ' tpXS stays 1. Sharing requires the rule plus tp conditions
                                    ' within PRECISION. The QD call takes the QD hole area, text,
                                    ' special-wall and pole values, but the same girder lists and
                                    ' plan data as DE.
                                    If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso Math.Abs(tpCondDE - tpCondQD) < PRECISION Then
                                        CalcTpArea1(nqmArea1, tmpSolid, girdEle, nqmarea, area1, tpXS, tphcsjarea, tphcsjstring, tpTQ, tpJSJarea, tpDesp, _
                                                    girderParamsA1, girderParamsA2, girderParamsA3, girderParamsA4, girderParamsA7, girderParamsA8, _
                                                    1, userFormula, tphcsjHoleArea, tpPoleArea, rvtCurveTpPole, calResDE, vItem)
                                        calResListDE.Add(calResDE, vItem)
                                        calResListQD.Add(calResDE, vItem)
                                    Else
                                        CalcTpArea1(nqmArea1, tmpSolid, girdEle, nqmarea, area1, tpXS, tphcsjarea, tphcsjstring, tpTQ, tpJSJarea, tpDesp, _
                                                    girderParamsA1, girderParamsA2, girderParamsA3, girderParamsA4, girderParamsA7, girderParamsA8, _
                                                    1, userFormula, tphcsjHoleArea, tpPoleArea, rvtCurveTpPole, calResDE, vItem)
                                        CalcTpArea1(nqmArea1, tmpSolid, girdEle, nqmarea, area1, tpXS, tphcsjarea1, tphcsjstring1, tpTQdc, tpJSJarea, tpDesp, _
                                                    girderParamsA1, girderParamsA2, girderParamsA3, girderParamsA4, girderParamsA7, girderParamsA8, _
                                                    1, userFormulaDC, tphcsjHoleArea1, tpPoleArea1, rvtCurveTpPoleDC, calResQD, vItem)
                                        calResListDE.Add(calResDE, vItem)
                                        calResListQD.Add(calResQD, vItem)
                                    End If
                                Else
                                    ' Outside isQDDERule mode, the result comes from
                                    ' GetDedectionsCheckContent and is stored in both lists.
                                    GetDedectionsCheckContent(curEle, calResCol, ElevationLib.MemoryProperDataClass.CurType, vItem, calResDE)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResDE, vItem)
                                End If
                            End If
                        End If
                    End If
                Next

            End If
        End If

        ' The 台基线 block needs the flag and at least one related-wall entry. For each room edge,
        ' tjxLen adds either the full edge length when walls are related to it, or the length of
        ' the edge's overlaps with a qualifying pole when none are.
        If TjxValue = "是" AndAlso dictWall0 IsNot Nothing AndAlso dictWall0.Count > 0 Then
            Dim tjxLen As Integer = 0
            For Each wallPair As KeyValuePair(Of GraphicsBlock, Collection) In dictWall0
                ' An edge without related walls counts only where a pole overlaps it. A pole
                ' qualifies when its parameter list, read late-bound with CallByName, is missing
                ' or empty or starts with a value shown as "是", and when it has an elevation. Once
                ' overObjs is set for this edge, no further pole is tried, so only one pole's
                ' overlaps count per edge.
                If wallPair.Value Is Nothing OrElse wallPair.Value.Count = 0 Then
                    Dim overObjs() As GraphicsBlock = Nothing
                    For Each pole As Object In colPole
                        Dim poleParams As List(Of Parameter) = CType(CallByName(pole, "", CallType.Get, ""), List(Of Parameter))
                        If poleParams Is Nothing OrElse poleParams.Count <= 0 OrElse poleParams(0).AsValueString() = "是" Then
                            If overObjs Is Nothing AndAlso Elevation.GetElementElevation(PubModule.m_doc, CType(pole, Element), PubModule.listProjectLevel) IsNot Nothing Then
                                Dim poleGraphy As GraphicsBlock = Nothing
                                ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, CType(pole, Element), poleGraphy)
                                If poleGraphy IsNot Nothing Then
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallPair.Key, poleGraphy, overObjs)
                                    If overObjs IsNot Nothing Then
                                        For Each overObj As GraphicsBlock In overObjs
                                            ' tjxLen is an Integer, so each overlap length is
                                            ' rounded to a whole number as it is added, unlike
                                            ' qqLen in the next block, which is a Double.
                                            tjxLen += overObj.CalcLen()
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    tjxLen += wallPair.Key.CalcLen()
                End If
            Next
            Dim tjxSideLen As Double = 0
            Dim tjxCount As Integer = 0
            Dim tjxCol As New Collection
            Dim tjxSubCol As New Collection
            Dim tjxSideLenDC As Double = 0
            Dim tjxNumDC As Double = 0
            Dim tjxCountDC As Integer = 0
            Dim tjxColDC As New Collection
            Dim tjxSubColDC As New Collection
            Dim tjxDsp As String = String.Empty
            Dim tjxHeightVal As Double = 0
            Dim tjxDspDC As String = String.Empty
            Dim tjxHeightValDC As Double = 0
            Dim tjxCheckId As New QM3DCheckIdClass
            Dim tjxCheckIdDC As New QM3DCheckIdClass
            Dim tjxNum As Integer = 0
            ' Restores the room as curEle, since the floor and ceiling blocks may have replaced it
            ' with a board. GetRemark and later calls in this block read curEle.
            curEle = RoomCurEle
            If dictWall0 IsNot Nothing OrElse dictWall0.Count > 0 Then
                ' Both tjx calls use tjxHeight + lineDecoDownHeight as the upper level and
                ' lineDecoDownHeight as the lower one. With equal precisions, the QD collection
                ' and check id are the DE objects, and tjxSideLenDC starts equal to tjxSideLen.
                If DedMcmPRECISION = DedMcmPRECISIONQD Then
                    GetTJXParam(CurGraphy, dictWall0, tjxCol, tjxCheckId, tjxSubCol, tjxHeight + lineDecoDownHeight, lineDecoDownHeight)
                    tjxSideLen = CalcColumeSideLen(dictWall0, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, tjxCheckId, tjxHeight + lineDecoDownHeight, lineDecoDownHeight)
                    tjxColDC = tjxCol
                    tjxCheckIdDC = tjxCheckId
                    tjxSideLenDC = tjxSideLen
                Else
                    GetTJXParam(CurGraphy, dictWall0, tjxCol, tjxCheckId, tjxSubCol, tjxHeight + lineDecoDownHeight, lineDecoDownHeight)
                    GetTJXParam(CurGraphy, dictWall1, tjxColDC, tjxCheckIdDC, tjxSubColDC, tjxHeight + lineDecoDownHeight, lineDecoDownHeight)
                    tjxSideLen = CalcColumeSideLen(dictWall0, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, tjxCheckId, tjxHeight + lineDecoDownHeight, lineDecoDownHeight)
                    tjxSideLenDC = CalcColumeSideLen(dictWall1, DedMcmPRECISIONQD, colPole, colRoom, colWall, colLineDecorate, tjxCheckIdDC, tjxHeight + lineDecoDownHeight, lineDecoDownHeight)
                End If
                tjxCount = 0
                tjxNum = 0
                ' tjxCol is read as records of 10 items. In each record, slot 2 adds to the side
                ' length and slot 3 to the count, while slots 4, 9 and 10 keep the last record's
                ' number, height and text. Example: records with side lengths 120 and 80 add 200.
                ' When tjxColDC is tjxCol, the second loop adds the same values, so both sides
                ' stay equal.
                For i As Integer = 1 To tjxCol.Count Step 10
                    tjxSideLen += CDbl(tjxCol(i + 1))
                    tjxCount += CInt(tjxCol(i + 2))
                    tjxNum = CInt(tjxCol(i + 3))
                    Dim tjxHoleCol As Collection = CType(tjxCol(i + 7), Collection)
                    tjxHeightVal = CDbl(tjxCol(i + 8))
                    tjxDsp = CStr(tjxCol(i + 9))
                Next
                For i As Integer = 1 To tjxColDC.Count Step 10
                    tjxSideLenDC += CDbl(tjxColDC(i + 1))
                    tjxCountDC += CInt(tjxColDC(i + 2))
                    tjxNumDC = CInt(tjxColDC(i + 3))
                    Dim tjxHoleColDC As Collection = CType(tjxColDC(i + 7), Collection)
                    tjxHeightValDC = CDbl(tjxColDC(i + 8))
                    tjxDspDC = CStr(tjxColDC(i + 9))
                Next
            End If
            For Each vItem As String In clsList
                Dim calResCol As New Collection '内容集合
                ' Remarks come from GetRemark for the room and item. A PolyLineBlock boundary gets
                ' "(M)" appended on both sides.
                Dim calResDE As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, vItem)}
                Dim calResQD As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, vItem)}
                Select Case vItem
                    Case "台口线"
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            calResDE.remark = calResDE.remark & "(M)"
                            calResQD.remark = calResQD.remark & "(M)"
                        End If
                        ' When isQDDERule is False, these items add nothing to either list.
                        If PubModule.isQDDERule Then '清单定额模式才计算清单工程量
                            Dim userFormula As ArrayList = Nothing
                            Dim userFormulaDC As ArrayList = Nothing
                            ' Sharing here depends only on the two precisions being equal.
                            ' CalcTjxLen takes the same tjxLen on both sides, but each side's own
                            ' count, side length and check id.
                            If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                                CalcTjxLen(tjxLen, True, userFormula, tjxCount, tjxSideLen, tjxCheckId, calResDE, vItem)
                                calResListDE.Add(calResDE, vItem)
                                calResListQD.Add(calResDE, vItem)
                            Else
                                CalcTjxLen(tjxLen, True, userFormula, tjxCount, tjxSideLen, tjxCheckId, calResDE, vItem)
                                CalcTjxLen(tjxLen, True, userFormulaDC, tjxCountDC, tjxSideLenDC, tjxCheckIdDC, calResQD, vItem)
                                calResListDE.Add(calResDE, vItem)
                                calResListQD.Add(calResQD, vItem)
                            End If
                        End If
                    Case ""
                        calResDE.formula = ""
                        calResDE.result = 0
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            calResDE.remark = calResDE.remark & "(M)"
                            calResQD.remark = calResQD.remark & "(M)"
                        End If
                        If PubModule.isQDDERule Then
                            Dim userFormula As ArrayList = Nothing
                            Dim userFormulaDC As ArrayList = Nothing
                            If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                                ' CalcTjxArea receives the record collection itself, plus the
                                ' last-record number, height and text gathered above.
                                CalcTjxArea(tjxCol, tjxLen, tjxNum, userFormula, tjxHeightVal, tjxDsp, tjxSideLen, tjxCheckId, calResDE, vItem)
                                calResListDE.Add(calResDE, vItem)
                                calResListQD.Add(calResDE, vItem)
                            Else
                                CalcTjxArea(tjxCol, tjxLen, tjxNum, userFormula, tjxHeightVal, tjxDsp, tjxSideLen, tjxCheckId, calResDE, vItem)
                                CalcTjxArea(tjxColDC, tjxLen, tjxNumDC, userFormulaDC, tjxHeightValDC, tjxDspDC, tjxSideLenDC, tjxCheckIdDC, calResQD, vItem)
                                calResListDE.Add(calResDE, vItem)
                                calResListQD.Add(calResQD, vItem)
                            End If
                        End If
                End Select
            Next
        End If

        ' Edge length is measured differently from the tjx block. An edge with related walls
        ' counts in full; an edge without them also counts in full, but only if some qualifying
        ' pole overlaps it, and otherwise Continue For drops it. Example: edges of 4000 and 3000,
        ' where the second has no walls and no overlapping pole, give qqLen 4000.
        If QqValue = "是" AndAlso dictWall0 IsNot Nothing AndAlso dictWall0.Count > 0 Then
            Dim qqLen As Double = 0
            For Each wallPair As KeyValuePair(Of GraphicsBlock, Collection) In dictWall0
                If wallPair.Value Is Nothing OrElse wallPair.Value.Count = 0 Then
                    Dim overObjs() As GraphicsBlock = Nothing
                    For Each pole As Object In colPole
                        Dim poleParams As List(Of Parameter) = CType(CallByName(pole, "", CallType.Get, ""), List(Of Parameter))
                        If poleParams Is Nothing OrElse poleParams.Count <= 0 OrElse poleParams(0).AsValueString() = "是" Then
                            If overObjs Is Nothing AndAlso Elevation.GetElementElevation(PubModule.m_doc, CType(pole, Element), PubModule.listProjectLevel) IsNot Nothing Then
                                Dim poleGraphy As GraphicsBlock = Nothing
                                ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, CType(pole, Element), poleGraphy)
                                If poleGraphy IsNot Nothing Then
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallPair.Key, poleGraphy, overObjs)
                                End If
                            End If
                        End If
                    Next
                    If overObjs Is Nothing Then Continue For
                End If
                qqLen += wallPair.Key.CalcLen()
            Next
            Dim subQQCol As Collection = Nothing
            Dim subTJXCol As Collection = Nothing
            ' subTJXCol from this call is passed to both CalcQqArea calls.
            GetSubQQ(subQQCol)
            GetSubTJX(subTJXCol)
            Dim qqCheckId As New QM3DCheckIdClass
            Dim qqCheckId1 As New QM3DCheckIdClass
            Dim qqSideLen As Double = 0
            Dim qqSideLen1 As Double = 0
            Dim qqCondDE As Double = 0
            Dim qqCondQD As Double = 0
            GetConditionValue("", qqCondDE, qqCondQD)
            ' The qq conditions are scaled by 1,000,000 before use, so 0.2 becomes 200000. Sharing
            ' needs them exactly equal, as well as equal precisions.
            qqCondDE *= 1000000.0
            qqCondQD *= 1000000.0
            ' qqHeight is passed as the upper level here, whereas the tjx block adds
            ' lineDecoDownHeight to its height.
            qqSideLen = CalcColumeSideLen(dictWall0, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, qqCheckId, qqHeight, lineDecoDownHeight)
            If DedMcmPRECISION = DedMcmPRECISIONQD Then
                qqSideLen1 = qqSideLen
            Else
                qqSideLen1 = CalcColumeSideLen(dictWall1, DedMcmPRECISIONQD, colPole, colRoom, colWall, colLineDecorate, qqCheckId1, qqHeight, lineDecoDownHeight)
            End If
            For Each vItem As String In clsList
                Dim calResCol As New Collection '内容集合
                Dim calResDE As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, vItem)}
                Dim calResQD As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, vItem)}
                Select Case vItem
                    Case ""
                        calResDE.formula = ""
                        calResDE.result = 0
                        If PubModule.isQDDERule Then
                            Dim userFormula As ArrayList = Nothing
                            Dim userFormulaDC As ArrayList = Nothing
                            If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD AndAlso qqCondDE = qqCondQD Then
                                CalcQqArea(dictWall0, qqLen, qqSideLen, userFormula, subTJXCol, DedMcmPRECISION, qqCondDE, calResDE, vItem, True)
                                calResListDE.Add(calResDE, vItem)
                                calResListQD.Add(calResDE, vItem)
                            Else
                                CalcQqArea(dictWall0, qqLen, qqSideLen, userFormula, subTJXCol, DedMcmPRECISION, qqCondDE, calResDE, vItem, True)
                                CalcQqArea(dictWall1, qqLen, qqSideLen1, userFormulaDC, subTJXCol, DedMcmPRECISIONQD, qqCondQD, calResQD, vItem, False)
                                calResListDE.Add(calResDE, vItem)
                                calResListQD.Add(calResQD, vItem)
                            End If
                        Else
                            ' Outside isQDDERule mode, this item's result goes only to the DE
                            ' list.
                            GetDedectionsCheckContent(curEle, calResCol, ElevationLib.MemoryProperDataClass.CurType, vItem, calResDE)
                            calResListDE.Add(calResDE, vItem)
                        End If
                End Select
            Next
        End If

        ' The last block builds three parallel sets from the HJM, DC and plain dictionary pairs.
        ' Each set has its own collection, unit, text, check id and side length. The block then
        ' matches the item names that GetAppliedCountItem returns.
        If NqmValue = "是" Then
            ' AndAlso binds tighter than OrElse, so this condition reads as (colPole has items)
            ' OrElse (the dictWall0 test).
            If colPole IsNot Nothing AndAlso colPole.Count > 0 OrElse (dictWall0 IsNot Nothing OrElse dictWall0.Count > 0) Then
                Dim bayWindowsLen As Double = 0
                Dim bayWindowsString As String = ""
                Dim nqmUnit As String = ""
                Dim nqmUnitDC As String = ""
                Dim nqmCol As New Collection
                Dim nqmColDC As New Collection
                Dim nqmDsp As String = ""
                Dim nqmDspDC As String = ""
                Dim nqmCheckId As New QM3DCheckIdClass
                Dim nqmCheckIdDC As New QM3DCheckIdClass
                Dim nqmString As String = ""
                Dim nqmStringDC As String = ""
                Dim nqmVal As Double = 0
                Dim nqmValueDC As Double = 0
                Dim appliedItems As Collection = GetAppliedCountItem()
                Dim nqmSideLen As Double = 0
                Dim nqmSideLenDC As Double = 0
                Dim roomLen As Integer = 0
                Dim subQQCol As Collection = Nothing
                Dim subTJXCol As Collection = Nothing
                Dim bayWindowsLen1 As Double = 0
                Dim bayWindowsString1 As String = ""
                Dim qmUnit As String = ""
                Dim qmUnitDC As String = ""
                Dim qmCol As New Collection
                Dim qmColDC As New Collection
                Dim qmDsp As String = ""
                Dim qmDspDC As String = ""
                Dim qmCheckId As New QM3DCheckIdClass
                Dim qmCheckIdDC As New QM3DCheckIdClass
                Dim qmString As String = ""
                Dim qmStringDC As String = ""
                Dim qmValue As Double = 0
                Dim qmValueDC As Double = 0
                Dim appliedItems1 As Collection = GetAppliedCountItem()
                Dim qmSideLen As Double = 0
                Dim qmSideLenDC As Double = 0
                Dim bayWindowsLen2 As Double = 0
                Dim bayWindowsString2 As String = ""
                Dim hjUnit As String = ""
                Dim hjUnitDC As String = ""
                Dim hjCol As New Collection
                Dim hjColDC As New Collection
                Dim hjDsp As String = ""
                Dim hjDspDC As String = ""
                Dim hjCheckId As New QM3DCheckIdClass
                Dim hjCheckIdDC As New QM3DCheckIdClass
                Dim hjString As String = ""
                Dim hjStringDC As String = ""
                Dim hjValue As Double = 0
                Dim hjValueDC As Double = 0
                Dim appliedItems2 As Collection = GetAppliedCountItem()
                Dim hjSideLen As Double = 0
                Dim hjSideLenDC As Double = 0
                Dim nqmNum As Double
                Dim nqmNumDC As Double
                Dim nqmCount As Double
                Dim nqmCountDC As Double
                Dim nqmArea As Double
                Dim nqmAreaDC As Double
                Dim qmNum As Double
                Dim qmNumDC As Double
                Dim qmCount As Double
                Dim qmCountDC As Double
                Dim qmArea As Double
                Dim qmAreaDC As Double
                Dim hjNum As Double
                Dim hjNumDC As Double
                Dim hjCount As Double
                Dim hjCountDC As Double
                Dim hjArea As Double
                Dim hjAreaDC As Double
                curEle = RoomCurEle
                ' CInt rounds the boundary length to a whole number before it is passed to
                ' CalcNqmToBoardBottomArea.
                roomLen = CInt(CurGraphy.CalcLen())
                GetSubQQ(subQQCol)
                GetSubTJX(subTJXCol)
                If dictWallHJM0 IsNot Nothing AndAlso dictWallHJM0.Count > 0 Then
                    ' Sharing in this block needs both precisions and both linearDecoHoleCondition
                    ' values to match. The same hjValue variable is passed to both GetNQMParam
                    ' calls.
                    If DedMcmPRECISION = DedMcmPRECISIONQD And linearDecoHoleConditionQD = linearDecoHoleCondition Then
                        GetNQMParam(dictWallHJM0, hjCol, hjUnit, hjString, hjValue, hjDsp, hjCheckId, True)
                        hjColDC = hjCol
                        hjUnitDC = hjUnit
                        hjDspDC = hjDsp
                        hjCheckIdDC = hjCheckId
                    Else
                        GetNQMParam(dictWallHJM0, hjCol, hjUnit, hjString, hjValue, hjDsp, hjCheckId, True)
                        GetNQMParam(dictWallHJM1, hjColDC, hjUnitDC, hjStringDC, hjValue, hjDspDC, hjCheckIdDC, False)
                    End If
                    ' Side lengths start as the absolute value of CalcColumeSideLen at nqmHeight,
                    ' and the loops below then add each record's slot 2.
                    hjSideLen = Math.Abs(CalcColumeSideLen(dictWallHJM0, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, hjCheckId, nqmHeight, lineDecoDownHeight))
                    If DedMcmPRECISION = DedMcmPRECISIONQD And linearDecoHoleConditionQD = linearDecoHoleCondition Then
                        hjSideLenDC = hjSideLen
                    Else
                        hjSideLenDC = Math.Abs(CalcColumeSideLen(dictWallHJM1, DedMcmPRECISIONQD, colPole, colRoom, colWall, colLineDecorate, hjCheckIdDC, nqmHeight, lineDecoDownHeight))
                    End If
                    ' SubBayWindowsHole gives the bay-window length and text for this dictionary.
                    ' The same values feed both the DE and QD calls of its item.
                    SubBayWindowsHole(dictWallHJM0, colBayWindow, bayWindowsLen2, bayWindowsString2)
                    ' Records here are 17 items long. Slot 2 adds to the side length, slot 5 to
                    ' the count and slot 13 to the area, while slot 4 keeps the last record's
                    ' number. When the QD collection is the DE one, the QD totals come from the
                    ' same records and match the DE totals.
                    For i As Integer = 1 To hjCol.Count Step 17
                        hjSideLen += CDbl(hjCol(i + 1))
                        hjNum = CInt(hjCol(i + 3))
                        hjCount += CInt(hjCol(i + 4))
                        hjArea += CDbl(hjCol(i + 12))
                    Next
                    For i As Integer = 1 To hjColDC.Count Step 17
                        hjSideLenDC += CDbl(hjColDC(i + 1))
                        hjNumDC = CInt(hjColDC(i + 3))
                        hjCountDC += CInt(hjColDC(i + 4))
                        hjAreaDC += CDbl(hjColDC(i + 12))
                    Next
                End If
                If dictWallDC0 IsNot Nothing AndAlso dictWallDC0.Count > 0 Then
                    If DedMcmPRECISION = DedMcmPRECISIONQD And linearDecoHoleConditionQD = linearDecoHoleCondition Then
                        GetNQMParam(dictWallDC0, qmCol, qmUnit, qmString, qmValue, qmDsp, qmCheckId, True)
                        qmColDC = qmCol
                        qmUnitDC = qmUnit
                        qmDspDC = qmDsp
                        qmCheckIdDC = qmCheckId
                    Else
                        GetNQMParam(dictWallDC0, qmCol, qmUnit, qmString, qmValue, qmDsp, qmCheckId, True)
                        GetNQMParam(dictWallDC1, qmColDC, qmUnitDC, qmStringDC, qmValue, qmDspDC, qmCheckIdDC, False)
                    End If
                    qmSideLen = Math.Abs(CalcColumeSideLen(dictWallDC0, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, qmCheckId, nqmHeight, lineDecoDownHeight))
                    If DedMcmPRECISION = DedMcmPRECISIONQD And linearDecoHoleConditionQD = linearDecoHoleCondition Then
                        qmSideLenDC = qmSideLen
                    Else
                        qmSideLenDC = Math.Abs(CalcColumeSideLen(dictWallDC1, DedMcmPRECISIONQD, colPole, colRoom, colWall, colLineDecorate, qmCheckIdDC, nqmHeight, lineDecoDownHeight))
                    End If
                    SubBayWindowsHole(dictWallDC0, colBayWindow, bayWindowsLen1, bayWindowsString1)
                    ' Uses the same 17-item record layout as the HJM loops, applied to the DC
                    ' dictionaries.
                    For i As Integer = 1 To qmCol.Count Step 17
                        qmSideLen += CDbl(qmCol(i + 1))
                        qmNum = CInt(qmCol(i + 3))
                        qmCount += CInt(qmCol(i + 4))
                        qmArea += CDbl(qmCol(i + 12))
                    Next
                    For i As Integer = 1 To qmColDC.Count Step 17
                        qmSideLenDC += CDbl(qmColDC(i + 1))
                        qmNumDC = CInt(qmColDC(i + 3))
                        qmCountDC += CInt(qmColDC(i + 4))
                        qmAreaDC += CDbl(qmColDC(i + 12))
                    Next
                End If
                ' The plain dictWall0/dictWall1 set is always built. The HJM and DC sets above are
                ' skipped when their DE dictionary is empty, and a skipped set leaves its totals
                ' at zero.
                If DedMcmPRECISION = DedMcmPRECISIONQD And linearDecoHoleConditionQD = linearDecoHoleCondition Then
                    GetNQMParam(dictWall0, nqmCol, nqmUnit, nqmString, nqmVal, nqmDsp, nqmCheckId, True)
                    nqmColDC = nqmCol
                    nqmUnitDC = nqmUnit
                    nqmDspDC = nqmDsp
                    nqmCheckIdDC = nqmCheckId
                Else
                    GetNQMParam(dictWall0, nqmCol, nqmUnit, nqmString, nqmVal, nqmDsp, nqmCheckId, True)
                    GetNQMParam(dictWall1, nqmColDC, nqmUnitDC, nqmStringDC, nqmVal, nqmDspDC, nqmCheckIdDC, False)
                End If
                nqmSideLen = Math.Abs(CalcColumeSideLen(dictWall0, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, nqmCheckId, nqmHeight, lineDecoDownHeight))
                If DedMcmPRECISION = DedMcmPRECISIONQD And linearDecoHoleConditionQD = linearDecoHoleCondition Then
                    nqmSideLenDC = nqmSideLen
                Else
                    nqmSideLenDC = Math.Abs(CalcColumeSideLen(dictWall1, DedMcmPRECISIONQD, colPole, colRoom, colWall, colLineDecorate, nqmCheckIdDC, nqmHeight, lineDecoDownHeight))
                End If
                SubBayWindowsHole(dictWall0, colBayWindow, bayWindowsLen, bayWindowsString)
                For i As Integer = 1 To nqmCol.Count Step 17
                    nqmSideLen += CDbl(nqmCol(i + 1))
                    nqmNum = CInt(nqmCol(i + 3))
                    nqmCount += CInt(nqmCol(i + 4))
                    nqmArea += CDbl(nqmCol(i + 12))
                Next
                For i As Integer = 1 To nqmColDC.Count Step 17
                    nqmSideLenDC += CDbl(nqmColDC(i + 1))
                    nqmNumDC = CInt(nqmColDC(i + 3))
                    nqmCountDC += CInt(nqmColDC(i + 4))
                    nqmAreaDC += CDbl(nqmColDC(i + 12))
                Next

                For Each vItem As String In clsList
                    ' Collection.Contains looks up by key, so an item passes only if
                    ' GetAppliedCountItem stored it with its name as the key.
                    If appliedItems.Contains(vItem) Then
                        Dim calResCol As New Collection '内容集合
                        Dim calResDE As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, vItem)}
                        Dim calResQD As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, vItem)}

                        Select Case vItem

                            Case "天花木龙骨"
                                ' This item is dropped for rooms whose nqmHeight is 3600 or less,
                                ' and Continue For leaves no result for it in either list.
                                If nqmHeight <= 3600 Then Continue For
                                calResDE.formula = ""
                                calResDE.result = 0
                                If TypeOf CurGraphy Is PolyLineBlock Then
                                    calResDE.remark = calResDE.remark & "(M)"
                                    calResQD.remark = calResQD.remark & "(M)"
                                End If
                                If PubModule.isQDDERule Then '需要区分定额清单
                                    Dim userFormula As ArrayList = Nothing
                                    Dim userFormulaDC As ArrayList = Nothing
                                    If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD AndAlso linearDecoHoleCondition = linearDecoHoleConditionQD Then
                                        ' Uses the plain set: nqmCol with dictWall0 for DE and
                                        ' nqmColDC with dictWall1 for QD. The bay-window values
                                        ' are shared, and the last argument is True.
                                        CalcNqmToBoardBottomArea(nqmCol, dictWall0, roomLen, nqmHeight, userFormula, subQQCol, subTJXCol, nqmSideLen, nqmNum, nqmArea, _
                                                                 nqmDsp, nqmCount, nqmUnit, bayWindowsLen, bayWindowsString, nqmCheckId, calResDE, vItem, True)
                                        calResListDE.Add(calResDE, vItem)
                                        calResListQD.Add(calResDE, vItem)
                                    Else
                                        CalcNqmToBoardBottomArea(nqmCol, dictWall0, roomLen, nqmHeight, userFormula, subQQCol, subTJXCol, nqmSideLen, nqmNum, nqmArea, _
                                                                 nqmDsp, nqmCount, nqmUnit, bayWindowsLen, bayWindowsString, nqmCheckId, calResDE, vItem, True)
                                        CalcNqmToBoardBottomArea(nqmColDC, dictWall1, roomLen, nqmHeight, userFormulaDC, subQQCol, subTJXCol, nqmSideLenDC, nqmNumDC, nqmAreaDC, _
                                                                 nqmDspDC, nqmCountDC, nqmUnitDC, bayWindowsLen, bayWindowsString, nqmCheckIdDC, calResQD, vItem, True)
                                        calResListDE.Add(calResDE, vItem)
                                        calResListQD.Add(calResQD, vItem)
                                    End If
                                Else
                                    GetDedectionsCheckContent(curEle, calResCol, ElevationLib.MemoryProperDataClass.CurType, vItem, calResDE)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResDE, vItem)
                                End If

                            Case "天花吊筋"
                                calResDE.formula = ""
                                calResDE.result = 0
                                If TypeOf CurGraphy Is PolyLineBlock Then
                                    calResDE.remark = calResDE.remark & "(M)"
                                    calResQD.remark = calResQD.remark & "(M)"
                                End If
                                If PubModule.isQDDERule Then
                                    Dim userFormula As ArrayList = Nothing
                                    Dim userFormulaDC As ArrayList = Nothing
                                    If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD AndAlso linearDecoHoleCondition = linearDecoHoleConditionQD Then
                                        ' Uses the HJM set, and unlike the other two items here,
                                        ' passes False as the last argument.
                                        CalcNqmToBoardBottomArea(hjCol, dictWallHJM0, roomLen, nqmHeight, userFormula, subQQCol, subTJXCol, hjSideLen, hjNum, hjArea, _
                                                                 hjDsp, hjCount, hjUnit, bayWindowsLen2, bayWindowsString2, hjCheckId, calResDE, vItem, False)
                                        calResListDE.Add(calResDE, vItem)
                                        calResListQD.Add(calResDE, vItem)
                                    Else
                                        CalcNqmToBoardBottomArea(hjCol, dictWallHJM0, roomLen, nqmHeight, userFormula, subQQCol, subTJXCol, hjSideLen, hjNum, hjArea, _
                                                                 hjDsp, hjCount, hjUnit, bayWindowsLen2, bayWindowsString2, hjCheckId, calResDE, vItem, False)
                                        CalcNqmToBoardBottomArea(hjColDC, dictWallHJM1, roomLen, nqmHeight, userFormulaDC, subQQCol, subTJXCol, hjSideLenDC, hjNumDC, hjAreaDC, _
                                                                 hjDspDC, hjCountDC, hjUnitDC, bayWindowsLen2, bayWindowsString2, hjCheckIdDC, calResQD, vItem, False)
                                        calResListDE.Add(calResDE, vItem)
                                        calResListQD.Add(calResQD, vItem)
                                    End If
                                Else
                                    GetDedectionsCheckContent(curEle, calResCol, ElevationLib.MemoryProperDataClass.CurType, vItem, calResDE)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResDE, vItem)
                                End If

                            Case ""
                                calResDE.formula = ""
                                calResDE.result = 0
                                If TypeOf CurGraphy Is PolyLineBlock Then
                                    calResDE.remark = calResDE.remark & "(M)"
                                    calResQD.remark = calResQD.remark & "(M)"
                                End If
                                If PubModule.isQDDERule Then
                                    Dim userFormula As ArrayList = Nothing
                                    Dim userFormulaDC As ArrayList = Nothing
                                    If GetUserDefineRule(curtype, vItem, userFormula, userFormulaDC) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD AndAlso linearDecoHoleCondition = linearDecoHoleConditionQD Then
                                        ' Uses the DC set, with its own bay-window values taken
                                        ' from dictWallDC0.
                                        CalcNqmToBoardBottomArea(qmCol, dictWallDC0, roomLen, nqmHeight, userFormula, subQQCol, subTJXCol, qmSideLen, qmNum, qmArea, _
                                                                 qmDsp, qmCount, qmUnit, bayWindowsLen1, bayWindowsString1, qmCheckId, calResDE, vItem, True)
                                        calResListDE.Add(calResDE, vItem)
                                        calResListQD.Add(calResDE, vItem)
                                    Else
                                        CalcNqmToBoardBottomArea(qmCol, dictWallDC0, roomLen, nqmHeight, userFormula, subQQCol, subTJXCol, qmSideLen, qmNum, qmArea, _
                                                                 qmDsp, qmCount, qmUnit, bayWindowsLen1, bayWindowsString1, qmCheckId, calResDE, vItem, True)
                                        CalcNqmToBoardBottomArea(qmColDC, dictWallDC1, roomLen, nqmHeight, userFormulaDC, subQQCol, subTJXCol, qmSideLenDC, qmNumDC, qmAreaDC, _
                                                                 qmDspDC, qmCountDC, qmUnitDC, bayWindowsLen1, bayWindowsString1, qmCheckIdDC, calResQD, vItem, True)
                                        calResListDE.Add(calResDE, vItem)
                                        calResListQD.Add(calResQD, vItem)
                                    End If
                                Else
                                    GetDedectionsCheckContent(curEle, calResCol, ElevationLib.MemoryProperDataClass.CurType, vItem, calResDE)
                                    calResListDE.Add(calResDE, vItem)
                                    calResListQD.Add(calResDE, vItem)
                                End If

                        End Select
                    End If
                Next
            End If
        End If

        ' Each list is first processed in its own mode; then GetQDResult receives both lists and
        ' GetEnterpriseResult the QD list. All floor, ceiling and wall-line results must already
        ' be in the lists when this runs.
        GetItemResult(calResListDE, BaseGraphy.Mode.ZDYDE)
        GetItemResult(calResListQD, BaseGraphy.Mode.ZDYQD)
        GetQDResult(calResListDE, calResListQD)
        GetEnterpriseResult(calResListQD)

    End Sub

End Class
