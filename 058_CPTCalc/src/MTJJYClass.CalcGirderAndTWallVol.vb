' Measures how much of the current element (Curele, with footprint CurGraphy) is taken up by
' nearby K and Q poles, walls, girders, L girders and equipment, and returns those volumes split
' by component class. CalcGirderAndTWallVol first gathers plan footprints for each neighbour kind
' that pass a height check against the current element's bounding box. It clips most of them to
' CurGraphy and collects them in colOverObj, while also appending them to the caller-owned
' GirderAndTWallObjParam. Walls are gathered before girders because the wall midlines and
' thicknesses recorded in colWallAreaAndLine decide whether a girder is treated as sitting inside
' a wall. The gathered pieces then go through GetOverObjWithoutRepeatNew, and each returned piece
' adds its area times its capped height to the volume for its class.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports GraphicsMathLib
Imports CPTCalc.BaseGraphy
Imports CPTCalc.MTJCommonClass
Imports ElevationLib
Imports Autodesk.Revit.UI.Events
Imports CptLib
Imports System.Windows.Forms.Label


Partial Public Class MTJJYClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 寻找MTJ交接墙
    ''' </summary>
    ''' <param name="colCrossKPole">剪力墙交圆柱</param>
    ''' <param name="colCrossQPole">矩形柱交圆柱</param>
    ''' <param name="colCrossGirder">交梁集合</param>
    ''' <param name="colCrossLGirder">交L梁集合集合</param>
    ''' <param name="colCrossTWall">交墙集合</param>
    ''' <param name="colJSJParam">交设备集合</param>
    ''' <param name="isDedGirder">是否裁剪梁</param>
    ''' <param name="objPoleParam">柱的集合</param>
    ''' <param name="xs">斜板的高度</param>
    ''' <param name="colEndCrossGirder">主梁的集合</param>
    ''' <param name="condition">条件</param>
    Public Sub CalcGirderAndTWallVol(ByVal colCrossKPole As Collection, ByVal colCrossQPole As Collection, ByVal colCrossGirder As Collection, ByVal colCrossLGirder As Collection, ByVal colCrossTWall As Collection, ByVal colJSJParam As Collection, ByVal isDedGirder As Boolean, ByVal objPoleParam As Collection, ByVal xs As Double, ByVal colEndCrossGirder As Collection, ByVal condition As Double, ByRef kpoleVol As Double, ByRef qpoleVol As Double, ByRef GirderVol As Double, ByRef LGirderVol As Double, ByRef TWallVol As Double, ByRef JSJVol As Double, ByRef GirderAndTWallObjParam As Collection, ByRef col3DCheckId As Collection)
        ' All six outputs are reset first, so a caller gets zeros when the gate below fails or
        ' when the method exits early because nothing was gathered.
        kpoleVol = 0
        qpoleVol = 0
        GirderVol = 0
        LGirderVol = 0
        TWallVol = 0
        JSJVol = 0
        ' Gate: at least one of walls, girders, equipment, K poles or Q poles must be non-empty.
        ' colCrossLGirder is not part of this test, so L girders on their own never reach the
        ' calculation and every output stays zero.
        If (Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count > 0) Or
           (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0) Or
           (Not colJSJParam Is Nothing AndAlso colJSJParam.Count > 0) Or
           (Not colCrossKPole Is Nothing AndAlso colCrossKPole.Count <> 0) Or
           (Not colCrossQPole Is Nothing AndAlso colCrossQPole.Count <> 0) Then
            ' GirderAndTWallObjParam is created only when the caller passed Nothing; otherwise
            ' items are appended to the caller's existing collection, which may already hold
            ' entries.
            If GirderAndTWallObjParam Is Nothing Then GirderAndTWallObjParam = New Collection
            ' These are class-name groups handed to GetOverObjWithoutRepeatNew. Each name is also
            ' used as its own key, so Collection.Add throws if two constants in one group hold the
            ' same text.
            Dim colGJCompName As New Collection
            colGJCompName.Add(m_GJCOMPNAME_Kpole, m_GJCOMPNAME_Kpole)
            colGJCompName.Add(m_GJCOMPNAME_QPole, m_GJCOMPNAME_QPole)

            ' colGJCompNameStair groups the DKDW and SLQ names, and the volume pass below books
            ' these into TWallVol.
            Dim colGJCompNameStair As New Collection
            colGJCompNameStair.Add(m_GJCOMPNAME_DKDW, m_GJCOMPNAME_DKDW)
            colGJCompNameStair.Add(m_GJCOMPNAME_SLQ, m_GJCOMPNAME_SLQ)
            ' colGJCompNameIsLineKind groups the three XG names and LG, and the volume pass books
            ' these into GirderVol and LGirderVol.
            Dim colGJCompNameIsLineKind As New Collection
            colGJCompNameIsLineKind.Add(m_GJCOMPNAME_XG_RZT, m_GJCOMPNAME_XG_RZT)
            colGJCompNameIsLineKind.Add(m_GJCOMPNAME_XG_FBL, m_GJCOMPNAME_XG_FBL)
            colGJCompNameIsLineKind.Add(m_GJCOMPNAME_XG_CJT, m_GJCOMPNAME_XG_CJT)
            colGJCompNameIsLineKind.Add(m_GJCOMPNAME_LG, m_GJCOMPNAME_LG)
            ' The vertical extent of the current element comes from its bounding box in its owner
            ' view. Revit internal lengths are in feet, so multiplying by 304.8 gives millimetres:
            ' a Max.Z of 10 ft becomes 3048.
            Dim outEleRangebox As Autodesk.Revit.DB.BoundingBoxXYZ = Curele.BoundingBox(m_doc.GetElement(Curele.OwnerViewId))
            Dim outEleUpHeight As Double = outEleRangebox.Max.Z * 304.8
            Dim outEleDownHeight As Double = outEleRangebox.Min.Z * 304.8
            ' outObj describes the current element itself (footprint, id, height range) and is
            ' passed to GetOverObjWithoutRepeatNew alongside the gathered pieces.
            Dim outObj As New CptLib.OverObjClass
            outObj.obj = CurGraphy
            outObj.id = curEle.Id.IntegerValue
            outObj.upHeight = outEleUpHeight
            outObj.downHeight = outEleDownHeight
            ' Holds the area, midline and thickness of every wall whose footprint overlaps
            ' CurGraphy, so the girder loops can test whether a girder lies inside one of those
            ' walls. This is why walls must be processed before girders.
            Dim colWallAreaAndLine As Collection
            colWallAreaAndLine = New Collection

            ' 找到柱构件的扣减体
            Dim colOverObj As Collection
            ' colOverObj collects every candidate deduction piece for the final volume pass. Items
            ' usually also go into GirderAndTWallObjParam, except in the girder and objPoleParam
            ' cases noted below.
            colOverObj = New Collection
            If (Not colCrossKPole Is Nothing AndAlso colCrossKPole.Count > 0) Then
                For Each ele As Element In colCrossKPole
                    Dim eleUpHeight As Integer = 0
                    Dim eleDownHeight As Integer = 0
                    ' Pole heights arrive as Integer values and are compared with the Double
                    ' extent of the current element through IsCross. Poles that fail this check
                    ' are skipped.
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, ele, eleUpHeight, eleDownHeight)
                    If IsCross(outEleUpHeight, outEleDownHeight, eleUpHeight, eleDownHeight) Then
                        Dim eleGraphy As GraphicsBlock = Nothing
                        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ele, eleGraphy)
                        ' The area footprint from MemoryProperDataClass is preferred. GetUpGraphy
                        ' is the fallback when that yields Nothing, and a pole with neither
                        ' footprint is skipped.
                        If eleGraphy Is Nothing Then eleGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, ele)
                        If Not eleGraphy Is Nothing AndAlso OverlayClass.IsOverGraphy1(CurGraphy, eleGraphy) Then
                            ' Unlike walls and girders, a pole is stored with its whole footprint
                            ' rather than the part inside CurGraphy. It is stored in both
                            ' collections only when that area exceeds condition, so with condition
                            ' 0 any footprint with positive area qualifies.
                            If eleGraphy.CalcArea > condition Then
                                Dim tmpObj As New CptLib.OverObjClass
                                tmpObj.obj = eleGraphy
                                tmpObj.id = ele.Id.IntegerValue
                                tmpObj.upHeight = eleUpHeight
                                tmpObj.downHeight = eleDownHeight
                                GirderAndTWallObjParam.Add(tmpObj)
                                colOverObj.Add(tmpObj)
                            End If
                        End If
                    End If
                Next
            End If
            ' Q poles go through the same steps as K poles: height check, footprint with fallback,
            ' overlap with CurGraphy, area above condition, and the whole footprint stored under
            ' the pole's id.
            If (Not colCrossQPole Is Nothing AndAlso colCrossQPole.Count > 0) Then
                For Each ele As Element In colCrossQPole
                    Dim eleUpHeight As Integer = 0
                    Dim eleDownHeight As Integer = 0
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, ele, eleUpHeight, eleDownHeight)
                    If IsCross(outEleUpHeight, outEleDownHeight, eleUpHeight, eleDownHeight) Then
                        Dim eleGraphy As GraphicsBlock = Nothing
                        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ele, eleGraphy)
                        If eleGraphy Is Nothing Then eleGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, ele)
                        If Not eleGraphy Is Nothing AndAlso OverlayClass.IsOverGraphy1(CurGraphy, eleGraphy) Then
                            If eleGraphy.CalcArea > condition Then
                                Dim tmpObj As New CptLib.OverObjClass
                                tmpObj.obj = eleGraphy
                                tmpObj.id = ele.Id.IntegerValue
                                tmpObj.upHeight = eleUpHeight
                                tmpObj.downHeight = eleDownHeight
                                GirderAndTWallObjParam.Add(tmpObj)
                                colOverObj.Add(tmpObj)
                            End If
                        End If
                    End If
                Next
            End If
            ' 找到墙的扣减体,墙的特殊处理
            If (Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count > 0) Then
                For Each ele As Element In colCrossTWall
                    ' Only Revit Wall elements get the midline-based footprint. Any other element
                    ' in colCrossTWall is handled in the Else branch like a pole, but clipped to
                    ' CurGraphy and without the area threshold.
                    If TypeOf (ele) Is Wall Then
                        Dim eleUpHeight As Integer = 0
                        Dim eleDownHeight As Integer = 0
                        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, ele, eleUpHeight, eleDownHeight)
                        If IsCross(outEleUpHeight, outEleDownHeight, eleUpHeight, eleDownHeight) Then
                            ' The footprint from GetWallGraphy is overwritten below. The stored
                            ' footprint comes from GetAreaObj on the midline, after
                            ' GetExtendWallLocation has adjusted it against the other elements in
                            ' colCrossTWall, with half the type thickness as the offset (100 for a
                            ' thickness of 200).
                            Dim eleGraphy As GraphicsBlock = GetWallGraphy(ele)
                            Dim wallMidlineObj As GraphicsBlock = GetWallMidlineObj(ele)
                            Dim wallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, ele)
                            wallMidlineObj = GetExtendWallLocation(wallMidlineObj, ele, colCrossTWall)
                            eleGraphy = GetAreaObj(wallMidlineObj, wallPly / 2)
                            If Not eleGraphy Is Nothing AndAlso OverlayClass.IsOverGraphy1(CurGraphy, eleGraphy) Then
                                ' A wall is recorded for the girder checks only when its footprint
                                ' overlaps CurGraphy, so walls that miss the current element play
                                ' no part in deciding which girders lie inside walls.
                                Dim tmpWallAreaAndLine As New WallLineAndArea
                                tmpWallAreaAndLine.AreaObj = eleGraphy
                                tmpWallAreaAndLine.lineObj = wallMidlineObj
                                tmpWallAreaAndLine.ply = wallPly
                                colWallAreaAndLine.Add(tmpWallAreaAndLine)
                                '将墙的扣减体存放入block
                                Dim outCrossObjs() As GraphicsBlock = Nothing
                                ' Only the pieces of the wall footprint that GetOverGraphy returns
                                ' against CurGraphy are stored, each under the wall's id. An empty
                                ' or Nothing result adds no piece, though the wall stays in
                                ' colWallAreaAndLine.
                                OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, eleGraphy, outCrossObjs)
                                If Not (outCrossObjs Is Nothing OrElse outCrossObjs.Length = 0) Then
                                    For Each tmpCrossGraphy As GraphicsBlock In outCrossObjs
                                        Dim tmpObj As New CptLib.OverObjClass
                                        tmpObj.obj = tmpCrossGraphy
                                        tmpObj.id = ele.Id.IntegerValue
                                        tmpObj.upHeight = eleUpHeight
                                        tmpObj.downHeight = eleDownHeight
                                        colOverObj.Add(tmpObj)
                                        GirderAndTWallObjParam.Add(tmpObj)
                                    Next
                                End If
                            End If
                        End If
                    Else
                        ' Non-wall elements here use the pole height lookup and the pole footprint
                        ' with its fallback.
                        Dim eleUpHeight As Integer = 0
                        Dim eleDownHeight As Integer = 0
                        MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, ele, eleUpHeight, eleDownHeight)
                        If IsCross(outEleUpHeight, outEleDownHeight, eleUpHeight, eleDownHeight) Then
                            Dim eleGraphy As GraphicsBlock = Nothing
                            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ele, eleGraphy)
                            If eleGraphy Is Nothing Then eleGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, ele)
                            ' No IsOverGraphy1 pre-check or area threshold applies here; the
                            ' GetOverGraphy result alone decides whether anything is stored.
                            If Not eleGraphy Is Nothing Then
                                Dim outCrossObjs() As GraphicsBlock = Nothing
                                OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, eleGraphy, outCrossObjs)
                                If Not (outCrossObjs Is Nothing OrElse outCrossObjs.Length = 0) Then
                                    For Each tmpCrossGraphy As GraphicsBlock In outCrossObjs
                                        Dim tmpObj As New CptLib.OverObjClass
                                        tmpObj.obj = tmpCrossGraphy
                                        tmpObj.id = ele.Id.IntegerValue
                                        tmpObj.upHeight = eleUpHeight
                                        tmpObj.downHeight = eleDownHeight
                                        colOverObj.Add(tmpObj)
                                        GirderAndTWallObjParam.Add(tmpObj)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' 找到梁的扣减体
            If (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0) Then
                For Each ele As Element In colCrossGirder
                    Dim eleUpHeight As Integer = 0
                    Dim eleDownHeight As Integer = 0
                    ' GetQFAbsoluteUDHeight takes the bottom before the top, which is the reverse
                    ' of the pole and wall helpers, so the variables are passed in that order.
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, eleDownHeight, eleUpHeight)
                    If IsCross(outEleUpHeight, outEleDownHeight, eleUpHeight, eleDownHeight) Then
                        ' Girders that pass the height check are further filtered by
                        ' IsSlantedBoardSubstractGirder, using the current element and xs.
                        If IsSlantedBoardSubstractGirder(Curele, xs, ele) Then
                            Dim eleGraphy As GraphicsBlock = Nothing
                            Dim eleLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                            ' The girder footprint comes from ConstructExtensionGirderAreaObj,
                            ' built on the girder's line and the class-level colGirder. A Nothing
                            ' result skips the girder.
                            eleGraphy = ConstructExtensionGirderAreaObj(ele, eleLine, colGirder, Nothing)
                            If Not eleGraphy Is Nothing Then
                                Dim isAnGirder As Boolean = False
                                ' The inside-a-wall test runs only if at least one wall was
                                ' recorded above; otherwise isAnGirder stays False.
                                If colWallAreaAndLine.Count <> 0 Then
                                    Dim girderBottomHeight As Double = 0
                                    Dim girderLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                                    ' GetGriderHeight fills girderBottomHeight, which IsAnGirder
                                    ' uses together with the wall midline and thickness.
                                    MemoryProperDataClass.GetGriderHeight(m_doc, ele, 0, girderBottomHeight, m_app)
                                    For Each wallWallLindAndArea As WallLineAndArea In colWallAreaAndLine
                                        Dim isOver As Boolean = OverlayClass.IsOverGraphy1(wallWallLindAndArea.AreaObj, eleGraphy)
                                        ' A girder counts as inside a wall when its footprint
                                        ' overlaps a recorded wall area and IsAnGirder accepts the
                                        ' pair. The first match ends the search.
                                        If isOver AndAlso IsAnGirder(wallWallLindAndArea.lineObj, wallWallLindAndArea.ply, girderLineObj, girderBottomHeight) Then
                                            ' 代表为墙里面的梁 判定是否伸入梁
                                            isAnGirder = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' The overlap with CurGraphy is checked after the wall test, so
                                ' the wall search also runs for girders that then contribute
                                ' nothing.
                                If OverlayClass.IsOverGraphy1(CurGraphy, eleGraphy) Then
                                    If isAnGirder = True Then
                                        Dim outCrossObjs() As GraphicsBlock = Nothing
                                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, eleGraphy, outCrossObjs)
                                        If Not (outCrossObjs Is Nothing OrElse outCrossObjs.Length = 0) Then
                                            For Each tmpCrossGraphy As GraphicsBlock In outCrossObjs
                                                Dim tmpObj As New CptLib.OverObjClass
                                                tmpObj.obj = tmpCrossGraphy
                                                ' Pieces of a girder inside a wall get id 0 in
                                                ' colOverObj. The final pass books every id-0 piece
                                                ' straight into GirderVol, without looking up a
                                                ' class name, and never adds it to col3DCheckId.
                                                tmpObj.id = 0
                                                tmpObj.upHeight = eleUpHeight
                                                tmpObj.downHeight = eleDownHeight
                                                colOverObj.Add(tmpObj)
                                                ' When isDedGirder is set, a separate object
                                                ' carrying the girder's real id is written to
                                                ' GirderAndTWallObjParam. That collection still
                                                ' identifies the girder even though colOverObj
                                                ' carries 0.
                                                If isDedGirder Then
                                                    Dim tmpGirderObj As New CptLib.OverObjClass
                                                    tmpGirderObj.obj = tmpCrossGraphy
                                                    tmpGirderObj.id = ele.Id.IntegerValue
                                                    tmpGirderObj.upHeight = eleUpHeight
                                                    tmpGirderObj.downHeight = eleDownHeight
                                                    GirderAndTWallObjParam.Add(tmpGirderObj)
                                                End If
                                            Next
                                        End If
                                    Else
                                        ' Girders not inside a wall keep their own id, and the
                                        ' volume pass then picks the bucket from the component
                                        ' class name.
                                        Dim outCrossObjs() As GraphicsBlock = Nothing
                                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, eleGraphy, outCrossObjs)
                                        If Not (outCrossObjs Is Nothing OrElse outCrossObjs.Length = 0) Then
                                            For Each tmpCrossGraphy As GraphicsBlock In outCrossObjs
                                                Dim tmpObj As New CptLib.OverObjClass
                                                tmpObj.obj = tmpCrossGraphy
                                                tmpObj.id = ele.Id.IntegerValue
                                                tmpObj.upHeight = eleUpHeight
                                                tmpObj.downHeight = eleDownHeight
                                                colOverObj.Add(tmpObj)
                                                ' Here the same object goes to both collections, but
                                                ' only when isDedGirder is set; otherwise the pieces
                                                ' stay out of GirderAndTWallObjParam.
                                                If isDedGirder Then GirderAndTWallObjParam.Add(tmpObj)
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' 找到L梁的扣减体
            If (Not colCrossLGirder Is Nothing AndAlso colCrossLGirder.Count > 0) Then
                ' L girders repeat the girder steps: height lookup with the bottom first,
                ' IsSlantedBoardSubstractGirder, a footprint from ConstructExtensionGirderAreaObj
                ' with colGirder, and the inside-a-wall test.
                For Each ele As Element In colCrossLGirder
                    Dim eleUpHeight As Integer = 0
                    Dim eleDownHeight As Integer = 0
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, eleDownHeight, eleUpHeight)
                    If IsCross(outEleUpHeight, outEleDownHeight, eleUpHeight, eleDownHeight) Then
                        If IsSlantedBoardSubstractGirder(Curele, xs, ele) Then
                            Dim eleGraphy As GraphicsBlock = Nothing
                            Dim eleLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                            eleGraphy = ConstructExtensionGirderAreaObj(ele, eleLine, colGirder, Nothing)
                            If Not eleGraphy Is Nothing Then
                                Dim isAnGirder As Boolean = False
                                If colWallAreaAndLine.Count <> 0 Then
                                    Dim girderBottomHeight As Double = 0
                                    Dim girderLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                                    MemoryProperDataClass.GetGriderHeight(m_doc, ele, 0, girderBottomHeight, m_app)
                                    For Each wallWallLindAndArea As WallLineAndArea In colWallAreaAndLine
                                        Dim isOver As Boolean = OverlayClass.IsOverGraphy1(wallWallLindAndArea.AreaObj, eleGraphy)
                                        If isOver AndAlso IsAnGirder(wallWallLindAndArea.lineObj, wallWallLindAndArea.ply, girderLineObj, girderBottomHeight) Then
                                            ' 代表为墙里面的梁 判定是否伸入梁
                                            isAnGirder = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                If OverlayClass.IsOverGraphy1(CurGraphy, eleGraphy) Then
                                    ' Pieces of an L girder inside a wall also carry id 0, so
                                    ' their volume goes to GirderVol, not LGirderVol. Other L
                                    ' girder pieces keep their id and are booked by class name.
                                    If isAnGirder = True Then
                                        Dim outCrossObjs() As GraphicsBlock = Nothing
                                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, eleGraphy, outCrossObjs)
                                        If Not (outCrossObjs Is Nothing OrElse outCrossObjs.Length = 0) Then
                                            For Each tmpCrossGraphy As GraphicsBlock In outCrossObjs
                                                Dim tmpObj As New CptLib.OverObjClass
                                                tmpObj.obj = tmpCrossGraphy
                                                tmpObj.id = 0
                                                tmpObj.upHeight = eleUpHeight
                                                tmpObj.downHeight = eleDownHeight
                                                colOverObj.Add(tmpObj)
                                                If isDedGirder Then
                                                    Dim tmpGirderObj As New CptLib.OverObjClass
                                                    tmpGirderObj.obj = tmpCrossGraphy
                                                    tmpGirderObj.id = ele.Id.IntegerValue
                                                    tmpGirderObj.upHeight = eleUpHeight
                                                    tmpGirderObj.downHeight = eleDownHeight
                                                    GirderAndTWallObjParam.Add(tmpGirderObj)
                                                End If
                                            Next
                                        End If
                                    Else
                                        Dim outCrossObjs() As GraphicsBlock = Nothing
                                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, eleGraphy, outCrossObjs)
                                        If Not (outCrossObjs Is Nothing OrElse outCrossObjs.Length = 0) Then
                                            For Each tmpCrossGraphy As GraphicsBlock In outCrossObjs
                                                Dim tmpObj As New CptLib.OverObjClass
                                                tmpObj.obj = tmpCrossGraphy
                                                tmpObj.id = ele.Id.IntegerValue
                                                tmpObj.upHeight = eleUpHeight
                                                tmpObj.downHeight = eleDownHeight
                                                colOverObj.Add(tmpObj)
                                                If isDedGirder Then GirderAndTWallObjParam.Add(tmpObj)
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' 找到设备的扣减体
            If (Not colJSJParam Is Nothing AndAlso colJSJParam.Count > 0) Then
                ' Equipment entries arrive already as OverObjClass and are added unchanged, with
                ' no height, footprint or overlap test at this stage.
                For Each ele As CptLib.OverObjClass In colJSJParam
                    colOverObj.Add(ele)
                    GirderAndTWallObjParam.Add(ele)
                Next
            End If
            ' If nothing was gathered, every output stays zero. This check comes before
            ' objPoleParam is merged, so objPoleParam on its own never produces a volume.
            If colOverObj.Count = 0 Then Exit Sub
            ' objPoleParam entries are added only to colOverObj, not to GirderAndTWallObjParam, so
            ' they reach the volume pass but are not reported back to the caller.
            If Not objPoleParam Is Nothing AndAlso objPoleParam.Count > 0 Then
                For Each ele As CptLib.OverObjClass In objPoleParam
                    colOverObj.Add(ele)
                Next
            End If
            If Not colOverObj Is Nothing AndAlso colOverObj.Count > 0 Then
                Dim outObjClass As Collection = Nothing
                ' GetOverObjWithoutRepeatNew receives the current element, the class-name groups
                ' and all gathered pieces. Only the objects it returns in outObjClass are
                ' measured.
                GetOverObjWithoutRepeatNew(outObj, colGJCompName, colGJCompNameIsLineKind, colGJCompNameStair, Nothing, Nothing, colOverObj, outObjClass)
                If Not outObjClass Is Nothing AndAlso outObjClass.Count > 0 Then
                    For i As Integer = 1 To outObjClass.Count
                        Dim tmpOverObjClass As CptLib.OverObjClass = outObjClass.Item(i)
                        Dim eleHeight As Integer = 0
                        ' This IsCross overload also fills eleHeight, which becomes the height of
                        ' the piece; pieces that fail the check add nothing.
                        Dim isCrossed As Boolean = IsCross(outEleUpHeight, outEleDownHeight, tmpOverObjClass.upHeight, tmpOverObjClass.downHeight, eleHeight)
                        If isCrossed Then
                            ' The height is capped at Ply. For example, with Ply 250 and eleHeight
                            ' 300, a piece of area 2.0 adds 2.0 × 250 = 500 rather than 600.
                            If eleHeight > Ply Then eleHeight = Ply
                            If Not IsDBNull(tmpOverObjClass.id) Then
                                ' id 0 marks a piece of a girder or L girder that lies inside a
                                ' wall, as set in the loops above.
                                If tmpOverObjClass.id = 0 Then
                                    GirderVol += tmpOverObjClass.obj.CalcArea * eleHeight
                                Else
                                    ' For any other id, the element is fetched from the document
                                    ' and its class name decides the bucket. Names outside the
                                    ' listed ones add no volume.
                                    Dim classname As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tmpOverObjClass.id)), m_doc, m_ADSK_Component_Type)
                                    If classname = m_GJCOMPNAME_Kpole Then
                                        kpoleVol += tmpOverObjClass.obj.CalcArea * eleHeight
                                    ElseIf classname = m_GJCOMPNAME_QPole Then
                                        qpoleVol += tmpOverObjClass.obj.CalcArea * eleHeight
                                    ElseIf classname = m_GJCOMPNAME_XG_RZT Or classname = m_GJCOMPNAME_XG_FBL Or classname = m_GJCOMPNAME_XG_CJT Then
                                        GirderVol += tmpOverObjClass.obj.CalcArea * eleHeight
                                    ElseIf classname = m_GJCOMPNAME_LG Then
                                        LGirderVol += tmpOverObjClass.obj.CalcArea * eleHeight
                                    ElseIf classname = m_GJCOMPNAME_DKDW Or classname = m_GJCOMPNAME_SLQ Then
                                        TWallVol += tmpOverObjClass.obj.CalcArea * eleHeight
                                    ElseIf classname = m_GJCOMPNAME_JSJ Then
                                        JSJVol += tmpOverObjClass.obj.CalcArea * eleHeight
                                    End If
                                    ' Every non-zero id measured here is recorded once in
                                    ' col3DCheckId, keyed by its text, even when its class name
                                    ' matched no bucket. The caller must pass a non-Nothing
                                    ' collection, since none is created here.
                                    If Not col3DCheckId.Contains(tmpOverObjClass.id.ToString) Then col3DCheckId.Add(tmpOverObjClass.id, tmpOverObjClass.id.ToString)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub
End Class
