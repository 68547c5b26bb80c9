' Works out, for one wall, the plan area of the stair landings that overlap it both in plan and in
' height, and adds up the area of mGZZMYC components along the way. GetLevelAreaGraphy gathers
' candidate areas from the crossing landings, the doors, windows and openings, the mGZZMYC and
' girder-board parameters, and the entries already in poleWallGirderAreaParam.
' GetWallOverStairsLanding1 then groups these candidates by elevation and clears overlaps within
' each group through GetOverObjWithoutRepeat. It multiplies each remaining area by its vertical
' crossing count with the wall. The caller's collections are changed in place:
' poleWallGirderAreaParam gains entries, while col3DCheckId and GZZMYCVol keep growing across
' calls.
Imports Autodesk.Revit.DB.Architecture

Imports CADLib

Imports GraphicsMathLib
Imports CptLib
Imports CptLib.Global
Imports Autodesk.Revit.DB
Imports GraphicsMathLib.CurveLinesRelation
Imports GraphicsMathLib.LayerObjectClass
Imports ElevationLib
Imports Graphics2DLib


Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' 获取墙上关联的楼梯平台扣减的BAOWEN,ELE
    ''' </summary>
    ''' <param name="wall"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWallOverStairsLanding1(ByVal wall As Element, ByVal curPly As Double, ByVal isUltra As Boolean, ByVal colCrossStairsLanding As Collection, ByVal colCrossMCD As Collection,
                                              ByVal colGZZMYCParam As Collection, ByRef PoleObjs() As GraphicsBlock,
                                              ByVal poleWallGirderAreaParam As Collection, ByVal GirderBoardAreaParam As Collection, ByRef GZZMYCVol As Double,
                                              ByRef col3DCheckId As Collection) As Double
        ' When the wall has no plan outline, the method returns 0 and leaves every ByRef argument
        ' untouched.
        Dim areaGraphy As GraphicsBlock = GetWallGraphy(wall, CurGraphy, curPly)
        If areaGraphy Is Nothing Then Return 0

        Dim WallBaoWen As Double = 0
        Dim WallEle As Double = 0
        Dim wallMidLineObj As GraphicsBlock = Nothing
        Dim wallDownHeight As Double = 0
        Dim wallUpHeight As Double = 0
        ' Both heights are filled by reference and serve twice: for the wall's own OverObjClass
        ' and for every IsCross test further down.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)
        ' In ultra mode only the part of the wall above CGCondition counts. For example, with
        ' CGCondition at 3000 a wall running from 0 to 4500 is treated as 3000 to 4500, and a wall
        ' topping out at 2800 returns 0.
        If isUltra Then
            If wallUpHeight <= wallDownHeight + CGCondition Then
                Return 0
            End If
            wallDownHeight = wallDownHeight + CGCondition
        End If
        ' Each code is added with itself as the key, so no two of these constants may share a
        ' value; otherwise Collection.Add throws on the duplicate key.
        Dim CalBaowenTypeIDCollection As Collection = New Collection
        CalBaowenTypeIDCollection.Add(mQin, mQin)
        CalBaowenTypeIDCollection.Add(mShaQiang, mShaQiang)
        CalBaowenTypeIDCollection.Add(mPaoGao, mPaoGao)
        CalBaowenTypeIDCollection.Add(mShaLiang, mShaLiang)
        CalBaowenTypeIDCollection.Add(mGouZhu, mGouZhu)
        CalBaowenTypeIDCollection.Add(mGouTiao, mGouTiao)
        CalBaowenTypeIDCollection.Add(mM3, mM3)
        CalBaowenTypeIDCollection.Add(mM5, mM5)
        CalBaowenTypeIDCollection.Add(mSanHe1, mSanHe1)
        CalBaowenTypeIDCollection.Add(mSanHe2, mSanHe2)
        CalBaowenTypeIDCollection.Add(mSanHe3, mSanHe3)
        CalBaowenTypeIDCollection.Add(mSanHe4, mSanHe4)
        CalBaowenTypeIDCollection.Add(mYi1, mYi1)
        CalBaowenTypeIDCollection.Add(mYi2, mYi2)
        CalBaowenTypeIDCollection.Add(mMiJiao1, mMiJiao1)
        CalBaowenTypeIDCollection.Add(mMiJiao2, mMiJiao2)
        CalBaowenTypeIDCollection.Add(mMiJiao3, mMiJiao3)
        CalBaowenTypeIDCollection.Add(mMiJiao4, mMiJiao4)
        CalBaowenTypeIDCollection.Add(mMiJiao5, mMiJiao5)
        CalBaowenTypeIDCollection.Add(mMiJiao6, mMiJiao6)
        CalBaowenTypeIDCollection.Add(mMiJiao7, mMiJiao7)
        CalBaowenTypeIDCollection.Add(mMiJiao8, mMiJiao8)
        ''''统计"零星修补"工程量
        Dim CalEletypeIDCollection As Collection = New Collection
        ' mGZZMYC is passed as a separate type list, apart from the BaoWen types, when overlaps
        ' are resolved.
        CalEletypeIDCollection.Add(mGZZMYC, mGZZMYC)

        ' This call also appends new entries to poleWallGirderAreaParam, so the caller's
        ' collection grows with each wall processed.
        Dim TotalColCrossObjs As Collection = GetLevelAreaGraphy(wall, curPly, areaGraphy, poleWallGirderAreaParam, GirderBoardAreaParam, colCrossStairsLanding, colCrossMCD, colGZZMYCParam)
        ' The loop below reads the result as a collection of collections, with one inner
        ' collection per elevation band, and handles each band on its own.
        Dim TotalColCrossObjsByElevation As Collection = OrderAreaGraphysByElevation(TotalColCrossObjs)
        If TotalColCrossObjsByElevation Is Nothing OrElse TotalColCrossObjsByElevation.Count <= 0 Then Return 0
        ' The wall becomes the reference object; candidate areas within a band are resolved
        ' against it using the heights adjusted above.
        Dim comAreaGraphy As New OverObjClass
        comAreaGraphy.obj = areaGraphy
        comAreaGraphy.upHeight = wallUpHeight
        comAreaGraphy.downHeight = wallDownHeight
        comAreaGraphy.id = wall.Id.IntegerValue
        Dim jd As New Judgement
        For Each collectItem As Collection In TotalColCrossObjsByElevation
            If Not collectItem.Count = 0 Then
                Dim colAreaGraphyList As New Collection
                Dim CollectItemList As Collection
                For Each CrossObj As LevelAreaGraphy In collectItem
                    Dim TempLevelAreaGraphy As New OverObjClass
                    TempLevelAreaGraphy.obj = CrossObj.areaGraphy
                    TempLevelAreaGraphy.upHeight = CrossObj.upheight
                    TempLevelAreaGraphy.downHeight = CrossObj.downheight
                    ' Candidates that carry no element get id 0, so they never match the
                    ' element-type checks further down.
                    If CrossObj.elem Is Nothing Then
                        TempLevelAreaGraphy.id = 0
                    Else
                        TempLevelAreaGraphy.id = CrossObj.elem.Id.IntegerValue
                    End If
                    colAreaGraphyList.Add(TempLevelAreaGraphy)
                Next
                ' The result list is reset before each band so that the previous band's list
                ' cannot be counted a second time if the call leaves it unset.
                CollectItemList = Nothing
                GetOverObjWithoutRepeat(comAreaGraphy, CalBaowenTypeIDCollection, CalEletypeIDCollection, colAreaGraphyList, CollectItemList)


                If Not CollectItemList Is Nothing AndAlso CollectItemList.Count > 0 Then
                    For i = 1 To CollectItemList.Count
                        Dim tempOverObj As OverObjClass = CollectItemList.Item(i)
                        If Not IsDBNull(tempOverObj.id) Then
                            Dim n As Integer = 0
                            ' n comes back from IsCross and multiplies the plan area. For example,
                            ' an area of 1.2 with n = 2 adds 2.4.
                            If IsCross(wallUpHeight, wallDownHeight, tempOverObj.upHeight, tempOverObj.downHeight, n) Then
                                '''计算相交高度
                                '''层面积×相交构件数
                                If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tempOverObj.id)), m_doc, CptConfigName.DocumentName) = mGZZMYC Then
                                    ' GZZMYCVol is added to and never reset here, so it carries
                                    ' the caller's running total across walls.
                                    GZZMYCVol += tempOverObj.obj.CalcArea() * n
                                End If

                                ' Only stair landings feed the return value; doors, openings and
                                ' other candidates only shape how overlaps are removed.
                                If TypeOf (m_doc.GetElement(New ElementId(tempOverObj.id))) Is StairsLanding Then
                                    WallEle += tempOverObj.obj.CalcArea() * n
                                End If
                                ' Ids are keyed by their string form, so each element is recorded
                                ' once, however many bands or walls it crosses.
                                If Not col3DCheckId.Contains(tempOverObj.id.ToString) Then
                                    col3DCheckId.Add(tempOverObj.id, tempOverObj.id.ToString)
                                End If
                            End If
                        End If
                    Next
                End If

            End If
        Next
        Return WallEle
    End Function
    ''' <summary>
    ''' Builds the list of LevelAreaGraphy candidates that overlap the wall's plan area and cross
    ''' its height range. Each landing and door/window candidate is also mirrored into
    ''' poleWallGirderAreaParam as an OverObjClass.
    ''' </summary>
    Private Overloads Function GetLevelAreaGraphy(ByVal wall As Element, ByVal curPly As Double, ByVal areaGraphy As GraphicsBlock, ByVal poleWallGirderAreaParam As Collection, ByVal GirderBoardAreaParam As Collection, ByVal colCrossStairsLanding As Collection, ByVal colCrossMCD As Collection, ByVal colGZZMYCParam As Collection) As Collection
        Dim ColTotalAreaGraphy As New Collection
        ' The count is taken before any appends, so the final loop can tell the entries passed in
        ' apart from those added during this call.
        Dim priorParamCount As Integer = 0
        If poleWallGirderAreaParam IsNot Nothing Then priorParamCount = poleWallGirderAreaParam.Count
        ' With no landings and no mGZZMYC parameters, an empty list comes back at once, even when
        ' doors, girder-board areas or earlier parameter entries are present.
        If colCrossStairsLanding Is Nothing OrElse colCrossStairsLanding.Count = 0 Then
            If colGZZMYCParam Is Nothing OrElse colGZZMYCParam.Count = 0 Then
                Return ColTotalAreaGraphy
            End If
        End If
        Dim upHeight As Double = 0.0
        Dim downHeight As Double = 0.0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, upHeight, downHeight)
        Dim wallMidLineObj As GraphicsBlock = GetWallMidlineObj(wall)
        Dim DisplayObj As GraphicsBlock = GetWallGraphy(wall, curPly)
        Dim WallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
        Dim width As Double = 0.0

        If WallPly = 0 Then
            width = CType(wall, Wall).Width
        End If
        ' Without a midline or a wall outline the doors and windows cannot be placed, so an empty
        ' list is returned.
        If wallMidLineObj Is Nothing OrElse DisplayObj Is Nothing Then Return ColTotalAreaGraphy
        Dim TWall As Boolean = IsTWall(wall)

        '楼梯平台
        If Not colCrossStairsLanding Is Nothing AndAlso colCrossStairsLanding.Count <> 0 Then
            For Each Leader As StairsLanding In colCrossStairsLanding
                Dim Stairs As Stairs = Leader.GetStairs
                ' The landing's elevation is taken from the bounding box of its parent stairs in
                ' that stairs' owner view, not from the landing itself.
                Dim LeaderBox As BoundingBoxXYZ = Stairs.BoundingBox(m_doc.GetElement(Stairs.OwnerViewId))
                ' Revit internal lengths are in feet; multiplying by 304.8 gives millimetres, the
                ' unit used for the wall heights.
                Dim upHeightAdd As Double = Leader.Parameter(BuiltInParameter.STAIRS_LANDING_PARAM_THICKNESS_OFFSET).AsDouble * 304.8
                Dim thicknessP As Double = Leader.Parameter(BuiltInParameter.STAIRS_LANDING_PARAM_ACTUAL_THICKNESS).AsDouble * 304.8
                ' For example, a box minimum Z of 10 ft (3048 mm) plus a 0.5 ft offset (152.4 mm)
                ' gives a top of 3200.4. A 0.4 ft thickness (121.92 mm) then puts the bottom at
                ' 3078.48.
                Dim WorUpherigit As Double = LeaderBox.Min.Z * 304.8 + upHeightAdd
                Dim WorDneherigit As Double = WorUpherigit - thicknessP
                Dim isCors As Integer = 0

                ' The landing is kept only if its height range crosses the wall's; the plan
                ' overlap test runs after that.
                If BaseGraphy.IsCross(WorUpherigit, WorDneherigit, upHeight, downHeight, isCors) Then
                    Dim LeaderObj As GraphicsBlock = StairClass.GetStairsLandingAreaGraphy(m_doc, m_app, Leader)
                    If Not LeaderObj Is Nothing Then
                        If OverlayClass.IsOverGraphy1(areaGraphy, LeaderObj) Then
                            Dim objLevelArea As New LevelAreaGraphy
                            objLevelArea.areaGraphy = LeaderObj
                            objLevelArea.upheight = WorUpherigit
                            objLevelArea.downheight = WorDneherigit
                            objLevelArea.elem = Leader
                            ColTotalAreaGraphy.Add(objLevelArea)
                            ' The same landing is mirrored into the shared parameter collection,
                            ' where it becomes visible to later calls that receive this
                            ' collection.
                            poleWallGirderAreaParam.Add(objLevelArea.ToOverObjClass)
                        End If
                    End If

                End If
            Next
        End If

        '门窗
        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count > 0 Then
            For Each DoorWindow As Element In colCrossMCD
                Dim DWLocationObj As GraphicsBlock = Nothing
                Dim DoorWindowHost As Element = Nothing
                ' Only family instances and openings can yield a host here; for any other element
                ' the host stays Nothing.
                If TypeOf DoorWindow Is FamilyInstance Then
                    DoorWindowHost = CType(DoorWindow, FamilyInstance).Host
                ElseIf TypeOf DoorWindow Is Opening Then
                    DoorWindowHost = CType(DoorWindow, Opening).Host
                End If
                ' A wall entry is let through without a host and located by its own location
                ' curve. Because it has no host, it adds nothing once the host check further down
                ' runs.
                If Not DoorWindowHost Is Nothing OrElse TypeOf DoorWindow Is Wall Then
                    If TypeOf DoorWindow Is Wall Then
                        DWLocationObj = Graphics2D.GetLocationGraphy(m_doc, m_app, DoorWindow)
                    Else
                        If TypeOf DoorWindow Is Opening Then
                            DWLocationObj = ConstructHoleLocation(m_doc, DoorWindow)
                        Else
                            DWLocationObj = ConstructDoorWindowLocation(m_doc, DoorWindow)
                        End If

                    End If


                    If DWLocationObj Is Nothing Then Continue For
                    ' A door or window counts only when its location crosses the wall's midline,
                    ' which excludes ones hosted in nearby walls.
                    If Not GetCrossPartObj(DWLocationObj, wallMidLineObj) Is Nothing Then


                        '找到门窗所在的墙体

                        Dim doorWallPly As Integer = 0
                        Dim doorHostedWall As Element = Nothing
                        If TypeOf DoorWindow Is FamilyInstance Then
                            doorHostedWall = CType(DoorWindow, FamilyInstance).Host
                        ElseIf TypeOf DoorWindow Is Opening Then
                            doorHostedWall = CType(DoorWindow, Opening).Host
                        End If
                        If Not doorHostedWall Is Nothing Then
                            doorWallPly = MemoryProperDataClass.GetWallPlyByType(m_doc, doorHostedWall)
                            Dim upHeightDW As Double = 0.0
                            Dim downHeightDW As Double = 0.0
                            MemoryProperDataClass.GetMCDRealUDHeight(m_doc, DoorWindow, upHeightDW, downHeightDW)
                            Dim isCors As Integer = 0
                            ' The door's real top and bottom must overlap the wall's unadjusted
                            ' height range, as read at the start of this method.
                            If IsCross(upHeightDW, downHeightDW, upHeight, downHeight, isCors) Then
                                ' mMiJiao8 elements are split into several line pieces, each with
                                ' its own heights, and each piece becomes its own area candidate.
                                If MemoryProperDataClass.GetComponentClassName(DoorWindow, DoorWindow.Document, CptConfigName.DocumentName) = mMiJiao8 Then
                                    Dim Pobjs As Collection = ConstructMLCLocation(m_doc, DoorWindow)
                                    For Each Pobj As LevelLineGraphy In Pobjs
                                        ' Half the host wall's thickness goes through CInt, which
                                        ' rounds halves to even: 370 gives 185, but 5 gives 2.
                                        Dim AreaObj As GraphicsBlock = GetAreaObj(Pobj.lineGraphy, CInt(doorWallPly / 2))
                                        If Not AreaObj Is Nothing Then
                                            If OverlayClass.IsOverGraphy1(areaGraphy, AreaObj) Then
                                                Dim objLevelArea As New LevelAreaGraphy
                                                objLevelArea.areaGraphy = AreaObj
                                                objLevelArea.upheight = Pobj.upheight
                                                objLevelArea.downheight = Pobj.downheight
                                                objLevelArea.elem = DoorWindow
                                                ColTotalAreaGraphy.Add(objLevelArea)
                                                poleWallGirderAreaParam.Add(objLevelArea.ToOverObjClass)
                                            End If
                                        End If
                                    Next
                                    ' This moves on to the next door or window, skipping the
                                    ' single-area path below for mMiJiao8 elements.
                                    Continue For
                                End If

                                Dim MCDAreaGraphy As GraphicsBlock = Nothing
                                If TypeOf DoorWindow Is Opening Then
                                    MCDAreaGraphy = ConstructHoleLocation(m_doc, DoorWindow)
                                Else
                                    MCDAreaGraphy = ConstructDoorWindowLocation(m_doc, DoorWindow)
                                End If


                                If Not MCDAreaGraphy Is Nothing Then
                                    ' The area is built from the same location shape as the
                                    ' midline test. It uses the door's real heights rather than
                                    ' per-piece heights.
                                    Dim AreaObj As GraphicsBlock = GetAreaObj(MCDAreaGraphy, CInt(doorWallPly / 2))
                                    If Not AreaObj Is Nothing Then
                                        If OverlayClass.IsOverGraphy1(areaGraphy, AreaObj) Then
                                            Dim objLevelArea As New LevelAreaGraphy
                                            objLevelArea.areaGraphy = AreaObj
                                            objLevelArea.upheight = upHeightDW
                                            objLevelArea.downheight = downHeightDW
                                            objLevelArea.elem = DoorWindow
                                            ColTotalAreaGraphy.Add(objLevelArea)
                                            poleWallGirderAreaParam.Add(objLevelArea.ToOverObjClass)
                                        End If
                                    End If
                                End If
                            End If

                        End If


                    End If
                End If
            Next
        End If

        '零星砌体围护
        If Not colGZZMYCParam Is Nothing AndAlso colGZZMYCParam.Count > 0 Then
            ' mGZZMYC entries arrive already built, so they are copied into both the result and
            ' the shared parameter collection without any overlap test.
            For Each aao As LevelAreaGraphy In colGZZMYCParam
                ColTotalAreaGraphy.Add(aao)
                poleWallGirderAreaParam.Add(aao.ToOverObjClass)
            Next
        End If
        ' Girder-board areas go only into the result and are not mirrored into the shared
        ' collection.
        If Not GirderBoardAreaParam Is Nothing AndAlso GirderBoardAreaParam.Count > 0 Then
            For Each aao As LevelAreaGraphy In GirderBoardAreaParam
                ColTotalAreaGraphy.Add(aao)
            Next
        End If
        ' This collection is appended to above and is not cleared. Only the entries present
        ' before this call are converted back here, since the loops above already added their own.
        If Not poleWallGirderAreaParam Is Nothing AndAlso priorParamCount > 0 Then
            ' Collection indexes start at 1. For example, with 3 entries on entry and 2 landings
            ' added, Count is 5 but only items 1 to 3 are read.
            For paramIndex As Integer = 1 To priorParamCount
                Dim aao As OverObjClass = CType(poleWallGirderAreaParam(paramIndex), OverObjClass)
                Dim AAO1 As New LevelAreaGraphy
                AAO1.areaGraphy = aao.obj
                AAO1.upheight = aao.upHeight
                AAO1.downheight = aao.downHeight
                ' The element is looked up again from the stored id, so the rebuilt candidate
                ' takes part in the caller's type checks in the same way as the others.
                AAO1.elem = m_doc.GetElement(New ElementId(aao.id))
                ColTotalAreaGraphy.Add(AAO1)
            Next
        End If
        Return ColTotalAreaGraphy
    End Function
End Class
