' Works out how much of the current girder (the curEle field) is overlapped at its bottom face and
' at its top face by neighbouring elements, and sorts those pieces into totals by component class.
' Each method reads the girder's absolute bottom and top heights and its plan outline. It then
' collects candidates from crossing boards, parallel girders and crossing LJY elements, keeping
' those whose height range contains the girder bottom (or top) and whose plan outline overlaps the
' girder's. If any candidate is found, objects from poleWallGirderParam are added and
' GetOverObjWithoutRepeat produces the final pieces. Both methods rely on the fields curEle,
' CurGraphy, m_doc and m_app, and add into the caller's ByRef totals.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports GraphicsMathLib
Imports CMSolidCX
Imports CadLib
Imports CptLib
Imports CalcModule
Imports ElevationLib
Imports CommonLib
Imports CalcLib
Imports RevitGeometryLib
Partial Public Class GriderClass

    Inherits BaseGraphy


    ''' <summary>
    ''' Returns the area of QLTClass pieces at the girder bottom. It adds CpTypeDL pieces to
    ''' boardArea and wall-class pieces to girderArea. These ByRef totals are increased and not
    ''' reset, so the caller must initialise them. Each counted piece's id is recorded once in
    ''' col3DCheckId.
    ''' </summary>
    Private Function GetGirderBottomSubArea(colCrossLJY As Collection, poleWallGirderParam As Collection,
                                            colCrossFloor As Collection, colParallelGirder As Collection,
                                            colParallelGirderParam As Collection,
                                            ByRef girderArea As Double, ByRef boardArea As Double, ByRef col3DCheckId As Collection) As Double
        ' Class-name sets for poles, walls and girders; each name serves as both item and key, so
        ' adding the same name twice would throw.
        Dim colPole As New Collection
        colPole.Add(JZTClass.CpTypeName, JZTClass.CpTypeName)

        colPole.Add(CpType1.CpKZZXZF, CpType1.CpKZZXZF)
        colPole.Add(CpType1.ZLFZ1, CpType1.ZLFZ1)
        colPole.Add(CpType1.ZLY, CpType1.ZLY)

        colPole.Add(CpType1.KZ, CpType1.KZ)

        Dim colWall As New Collection

        colWall.Add(CpType1.CpTypeQ, CpType1.CpTypeQ)
        colWall.Add(CpType1.QLJD, CpType1.QLJD)
        colWall.Add(CpType1.QLJX, CpType1.QLJX)
        colWall.Add(CpType1.QLJG, CpType1.QLJG)

        Dim colGirder As New Collection

        colGirder.Add(CpType1.CpTypeDL, CpType1.CpTypeDL)

        Dim girderSubAreaColl As New Collection

        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        ' Note the argument order: bottom height comes before top height here, the reverse of the
        ' LJY helper used below.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, downHeight, upHeight)

        Dim curOverObj As CadLib.GraphicsBlock = Nothing
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curEle, curOverObj)

        Dim curObjClass As New CptLib.OverObjClass
        curObjClass.obj = curOverObj
        curObjClass.id = curEle.Id.IntegerValue
        curObjClass.upHeight = upHeight
        curObjClass.downHeight = downHeight


        ' Each crossing board yields a bottom and top height, either read directly or computed
        ' from its bottom face at the girder's midpoint.
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each curCrossFloorEle As Element In colCrossFloor

                Dim curBoardUp As Double = 0
                Dim curOverObjUp As CadLib.GraphicsBlock = Nothing
                Dim curBoardDown As Double = 0

                ' curXS stays 1 for family instances. For other boards GetBoardXS supplies it, and
                ' a value within 0.0001 of 1 sends the board to the plain height lookup.
                Dim curXS As Double = 1

                If Not TypeOf curCrossFloorEle Is FamilyInstance Then
                    curXS = BoardClass.GetBoardXS(curCrossFloorEle.Document, m_app, curCrossFloorEle)
                End If

                If Math.Abs(curXS - 1) < 0.0001 Then  '非同类板

                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curCrossFloorEle, curBoardDown, curBoardUp)
                Else
                    ' Boards with another curXS are considered only when their solid actually
                    ' meets the girder.
                    If Not Intersect.IsSolidIntersect(curEle, curCrossFloorEle) Then Continue For

                    Dim plBoard As PlanarFace = Nothing
                    If TypeOf curCrossFloorEle Is Floor OrElse
                            TypeOf curCrossFloorEle Is Ceiling OrElse
                            TypeOf curCrossFloorEle Is FootPrintRoof OrElse
                            TypeOf curCrossFloorEle Is ExtrusionRoof Then
                        plBoard = CalcGeometry3D.GetHostObjectBottomFace(curCrossFloorEle)
                    Else
                        CalcGeometry3D.GetBottomCurveArray(curCrossFloorEle.Document, m_app, curCrossFloorEle, False, plBoard)
                    End If
                    ' Boards without a usable bottom face cannot be given a height and are
                    ' skipped.
                    If plBoard Is Nothing Then Continue For

                    '拉伸Face

                    Dim begPt As New CadLib.PointDouble
                    Dim endPt As New CadLib.PointDouble

                    CurGraphy.GetBegEndPoint(begPt, endPt)
                    Dim plyThk As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, curCrossFloorEle)
                    ' CurGraphy points are in millimetres; dividing by 304.8 gives feet, matching
                    ' the Revit face coordinates.
                    Dim curX As Double = (begPt.X + endPt.X) / 2 / 304.8
                    Dim curY As Double = (begPt.Y + endPt.Y) / 2 / 304.8

                    ' Solves the face plane for Z at (curX, curY): z = Oz - (Nx*(x-Ox) +
                    ' Ny*(y-Oy)) / Nz, then converts back to millimetres. Example: origin (0,0,10
                    ' ft), normal (0,0.6,0.8) and curY = 5 ft give 10 - 3/0.8 = 6.25 ft, i.e. 1905
                    ' mm. Nz must be nonzero.
                    curBoardDown =
                            (plBoard.Origin.Z _
                                - (plBoard.FaceNormal.X * (curX - plBoard.Origin.X) _
                                        + plBoard.FaceNormal.Y * (curY - plBoard.Origin.Y)) / plBoard.FaceNormal.Z) * 304.8

                    ' Top is the bottom plus the type thickness scaled by curXS, e.g. 1905 + 120 *
                    ' 1.5 = 2085.
                    curBoardUp = curBoardDown + plyThk * curXS

                    '删除没有接触的,不用延伸到下面的顶板去求高度，
                    '不过板的底面高度已经求得了
                End If

                ' Keeps a board only when curBoardDown < downHeight <= curBoardUp. Example: a
                ' board from 3000 to 3120 keeps a girder bottom of 3050 or 3120 but drops 3000.
                ' The next line also drops bottoms within 0.0001 above the board bottom.
                If downHeight > curBoardUp OrElse downHeight <= curBoardDown Then Continue For
                If Math.Abs(downHeight - curBoardDown) < 0.0001 Then Continue For

                ' The board's bottom outline must overlap the girder outline to become a
                ' candidate.
                curOverObjUp = GetBoardBottomAreaObj(curCrossFloorEle)

                If Not curOverObjUp Is Nothing Then
                    If OverlayClass.IsOverGraphy1(curOverObj, curOverObjUp) Then

                        Dim objClass = New CptLib.OverObjClass()

                        objClass.obj = curOverObjUp
                        objClass.id = curCrossFloorEle.Id.IntegerValue
                        objClass.upHeight = curBoardUp
                        objClass.downHeight = curBoardDown

                        ' Candidates are tagged by kind: boards 3, parallel girders 2, LJY
                        ' elements 4, and poleWallGirderParam objects 0.
                        objClass.priority = 3

                        girderSubAreaColl.Add(objClass)
                    End If
                End If


            Next

        End If

        If Not colParallelGirderParam Is Nothing AndAlso colParallelGirderParam.Count > 0 Then
            For Each curObj As OverObjClass In colParallelGirderParam
                ' A parallel girder counts when the bottom lies in (its bottom, its top]. The
                ' ElseIf takes a girder with exactly the same bottom only when its id is smaller,
                ' so of two equal-bottom girders only the higher-id one collects the other.
                If downHeight <= curObj.upHeight AndAlso downHeight > curObj.downHeight Then

                    curObj.priority = 2

                    girderSubAreaColl.Add(curObj)
                ElseIf downHeight = curObj.downHeight AndAlso curObj.id < curEle.Id.IntegerValue Then

                    curObj.priority = 2

                    girderSubAreaColl.Add(curObj)
                End If

            Next
        End If
        ' Count is used as a Boolean here, so any nonzero count enters the loop.
        If Not colCrossLJY Is Nothing AndAlso colCrossLJY.Count Then

            ' This loop variable shadows the curEle field, so inside the loop curEle is the LJY
            ' element, and its id is what gets recorded below.
            For Each curEle As Element In colCrossLJY
                '求出顶点的标高
                Dim ljyUP As Double
                Dim ljyDown As Double
                ' This helper takes the top height before the bottom height.
                LJYClass.GetLJYAbsoluteUDHeight(m_doc, curEle, ljyUP, ljyDown)
                If downHeight <= ljyUP AndAlso downHeight > ljyDown Then

                    ' The LJY range is widened by 10 on each side, both for the crossing test and
                    ' in the heights stored on the candidate.
                    If IsCross(upHeight, downHeight, ljyUP + 10, ljyDown - 10) Then

                        Dim graLJY As CadLib.GraphicsBlock = Nothing
                        LJYClass.GetLJYAreaGraphy(m_doc, curEle, graLJY)

                        If graLJY Is Nothing Then Continue For

                        If OverlayClass.IsOverGraphy1(curOverObj, graLJY) Then
                            Dim ljyObjClass As New CptLib.OverObjClass
                            ljyObjClass.obj = graLJY
                            ljyObjClass.id = curEle.Id.IntegerValue
                            ljyObjClass.upHeight = ljyUP + 10
                            ljyObjClass.downHeight = ljyDown - 10
                            ljyObjClass.priority = 4


                            girderSubAreaColl.Add(ljyObjClass)
                        End If
                    End If
                End If
            Next

        End If


        ' Returning here, before poleWallGirderParam is added, means those objects take part only
        ' when some board, parallel girder or LJY candidate exists.
        If girderSubAreaColl.Count = 0 Then Return 0
        If Not poleWallGirderParam Is Nothing AndAlso poleWallGirderParam.Count > 0 Then
            For Each curObj As OverObjClass In poleWallGirderParam
                curObj.priority = 0
                girderSubAreaColl.Add(curObj)
            Next
        End If
        Dim girderSubArea As Double = 0

        Dim girderSubAreas As Collection = Nothing

        ' Takes the girder's own object and the candidates and fills girderSubAreas, which is then
        ' walked by index from 1, as Collection indexing requires.
        GetOverObjWithoutRepeat(curObjClass, girderSubAreaColl, girderSubAreas)


        If Not girderSubAreas Is Nothing AndAlso girderSubAreas.Count > 0 Then
            Dim curCount = girderSubAreas.Count

            For i As Integer = 1 To curCount
                Dim subAreaObj As OverObjClass = girderSubAreas.Item(i)

                ' Pieces with no element id (DBNull or 0) cannot be looked up and are skipped.
                If IsDBNull(subAreaObj.id) OrElse subAreaObj.id = 0 Then Continue For

                Dim comClassName As String =
                    MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(subAreaObj.id)), m_doc)

                ' The class name of each piece's element decides which total it joins. Names
                ' matching no branch still have their id recorded.
                If comClassName = QLTClass.CpTypeName Then
                    girderSubArea += subAreaObj.obj.CalcArea

                ElseIf comClassName = CpType1.CpTypeDL Then
                    boardArea += subAreaObj.obj.CalcArea
                ElseIf comClassName = CpType1.CpTypeQ OrElse
                            comClassName = CpType1.QLJD OrElse
                            comClassName = CpType1.QLJX OrElse
                            comClassName = CpType1.QLJG Then
                    ' Wall-class pieces count only if their id is a key in colParallelGirderParam.
                    ' Otherwise Continue For also skips recording the id.
                    If colParallelGirderParam Is Nothing OrElse
                            Not colParallelGirderParam.Contains(subAreaObj.id) Then Continue For

                    girderArea += subAreaObj.obj.CalcArea
                End If
                ' The id text is the key, so each element is recorded once even when several calls
                ' share col3DCheckId.
                If Not col3DCheckId.Contains(subAreaObj.id.ToString) Then
                    col3DCheckId.Add(subAreaObj.id, subAreaObj.id.ToString)
                End If
            Next

        End If
        Return girderSubArea
    End Function

    ''' <summary>
    ''' Same flow as GetGirderBottomSubArea but tested against the girder top height. No priorities
    ''' are assigned, poleWallGirderParam objects are filtered by height, and the class-name sets
    ''' are passed to GetOverObjWithoutRepeat.
    ''' </summary>
    Private Function GetGirderTopSubArea(colCrossLJY As Collection, poleWallGirderParam As Collection,
                                         colCrossFloor As Collection, colParallelGirder As Collection,
                                         colParallelGirderParam As Collection,
                                         ByRef girderArea As Double, ByRef boardArea As Double, ByRef col3DCheckId As Collection) As Double
        Dim colPole As New Collection
        colPole.Add(JZTClass.CpTypeName, JZTClass.CpTypeName)

        colPole.Add(CpType1.CpKZZXZF, CpType1.CpKZZXZF)
        colPole.Add(CpType1.ZLFZ1, CpType1.ZLFZ1)
        colPole.Add(CpType1.ZLY, CpType1.ZLY)

        colPole.Add(CpType1.KZ, CpType1.KZ)

        Dim colWall As New Collection

        colWall.Add(CpType1.CpTypeQ, CpType1.CpTypeQ)
        colWall.Add(CpType1.QLJD, CpType1.QLJD)
        colWall.Add(CpType1.QLJX, CpType1.QLJX)
        colWall.Add(CpType1.QLJG, CpType1.QLJG)

        Dim colGirder As New Collection

        colGirder.Add(CpType1.CpTypeDL, CpType1.CpTypeDL)

        Dim girderSubAreaColl As New Collection

        Dim upHeight As Double = 0
        Dim downHeight As Double = 0

        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, downHeight, upHeight)

        Dim curOverObj As CadLib.GraphicsBlock = Nothing
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curEle, curOverObj)

        Dim curObjClass As New CptLib.OverObjClass
        curObjClass.obj = curOverObj
        curObjClass.id = curEle.Id.IntegerValue
        curObjClass.upHeight = upHeight
        curObjClass.downHeight = downHeight

        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each curCrossFloorEle As Element In colCrossFloor

                Dim curBoardUp As Double = 0
                Dim curOverObjUp As CadLib.GraphicsBlock = Nothing
                Dim curBoardDown As Double = 0

                Dim curXS As Double = 1

                If Not TypeOf curCrossFloorEle Is FamilyInstance Then
                    curXS = BoardClass.GetBoardXS(curCrossFloorEle.Document, m_app, curCrossFloorEle)
                End If

                If Math.Abs(curXS - 1) < 0.0001 Then  '表示不是同类板的板子
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curCrossFloorEle, curBoardDown, curBoardUp)
                Else
                    If Not Intersect.IsSolidIntersect(curEle, curCrossFloorEle) Then Continue For

                    Dim plBoard As PlanarFace = Nothing
                    If TypeOf curCrossFloorEle Is Floor OrElse
                            TypeOf curCrossFloorEle Is Ceiling OrElse
                            TypeOf curCrossFloorEle Is FootPrintRoof OrElse
                            TypeOf curCrossFloorEle Is ExtrusionRoof Then
                        plBoard = CalcGeometry3D.GetHostObjectBottomFace(curCrossFloorEle)
                    Else
                        CalcGeometry3D.GetBottomCurveArray(curCrossFloorEle.Document, m_app, curCrossFloorEle, False, plBoard)
                    End If
                    If plBoard Is Nothing Then Continue For

                    '拉伸Face

                    Dim begPt As New CadLib.PointDouble
                    Dim endPt As New CadLib.PointDouble

                    CurGraphy.GetBegEndPoint(begPt, endPt)
                    Dim plyThk As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, curCrossFloorEle)
                    Dim curX As Double = (begPt.X + endPt.X) / 2 / 304.8
                    Dim curY As Double = (begPt.Y + endPt.Y) / 2 / 304.8

                    curBoardDown =
                            (plBoard.Origin.Z _
                                - (plBoard.FaceNormal.X * (curX - plBoard.Origin.X) _
                                        + plBoard.FaceNormal.Y * (curY - plBoard.Origin.Y)) / plBoard.FaceNormal.Z) * 304.8

                    curBoardUp = curBoardDown + plyThk * curXS

                End If

                ' Keeps a board only when curBoardDown <= upHeight < curBoardUp, and the next line
                ' also drops a top equal to the board bottom. Example: a board from 3000 to 3120
                ' keeps a top of 3050, drops 3120 here and drops 3000 on the next line.
                If upHeight >= curBoardUp OrElse upHeight < curBoardDown Then Continue For
                If Math.Abs(upHeight - curBoardDown) < 0.0001 Then Continue For

                curOverObjUp = GetBoardBottomAreaObj(curCrossFloorEle)

                If Not curOverObjUp Is Nothing Then
                    If Not OverlayClass.IsOverGraphy1(curOverObj, curOverObjUp) Then Continue For
                    Dim objClass = New CptLib.OverObjClass()
                    objClass.obj = curOverObjUp
                    objClass.id = curCrossFloorEle.Id.IntegerValue
                    objClass.upHeight = curBoardUp
                    objClass.downHeight = curBoardDown

                    girderSubAreaColl.Add(objClass)
                End If


            Next

        End If

        If Not colParallelGirderParam Is Nothing AndAlso colParallelGirderParam.Count > 0 Then
            For Each curObj As OverObjClass In colParallelGirderParam

                ' Parallel girders count when the top lies in [their bottom, their top). Equal
                ' tops fall to the ElseIf, which takes only a girder with a smaller id.
                If upHeight < curObj.upHeight AndAlso upHeight >= curObj.downHeight Then

                    girderSubAreaColl.Add(curObj)
                ElseIf upHeight = curObj.upHeight AndAlso curObj.id < curEle.Id.IntegerValue Then '等于顶高但不接触

                    girderSubAreaColl.Add(curObj)
                End If

            Next
        End If
        If Not colCrossLJY Is Nothing AndAlso colCrossLJY.Count Then

            For Each curEle As Element In colCrossLJY
                '求出顶点的标高
                Dim ljyUP As Double
                Dim ljyDown As Double
                LJYClass.GetLJYAbsoluteUDHeight(m_doc, curEle, ljyUP, ljyDown)

                ' Here the widened crossing test comes first, and the unwidened test ljyDown <=
                ' upHeight < ljyUP is checked together with the plan overlap.
                If IsCross(upHeight, downHeight, ljyUP + 10, ljyDown - 10) Then

                    Dim graLJY As CadLib.GraphicsBlock = Nothing
                    LJYClass.GetLJYAreaGraphy(m_doc, curEle, graLJY)
                    If graLJY Is Nothing Then Continue For

                    If OverlayClass.IsOverGraphy1(curOverObj, graLJY) _
                            AndAlso upHeight < ljyUP AndAlso upHeight >= ljyDown Then
                        Dim ljyObjClass As New CptLib.OverObjClass
                        ljyObjClass.obj = graLJY
                        ljyObjClass.id = curEle.Id.IntegerValue
                        ljyObjClass.upHeight = ljyUP + 10
                        ljyObjClass.downHeight = ljyDown - 10


                        girderSubAreaColl.Add(ljyObjClass)
                    End If
                End If
            Next

        End If

        If girderSubAreaColl.Count = 0 Then Return 0
        If Not poleWallGirderParam Is Nothing AndAlso poleWallGirderParam.Count > 0 Then

            For Each curObj As OverObjClass In poleWallGirderParam
                ' Unlike the bottom method, only objects whose height range includes the top
                ' height, ends inclusive, are added.
                If upHeight > curObj.upHeight OrElse upHeight < curObj.downHeight Then Continue For

                girderSubAreaColl.Add(curObj)
            Next
        End If
        Dim girderSubArea As Double = 0

        Dim girderSubAreas As Collection = Nothing

        ' This overload also receives the pole, wall and girder class-name sets, followed by two
        ' Nothing arguments.
        GetOverObjWithoutRepeat(curObjClass, colPole, colWall, colGirder, Nothing, Nothing, girderSubAreaColl, girderSubAreas)


        If Not girderSubAreas Is Nothing AndAlso girderSubAreas.Count > 0 Then
            Dim curCount = girderSubAreas.Count

            For i As Integer = 1 To curCount
                Dim subAreaObj As OverObjClass = girderSubAreas.Item(i)

                If IsDBNull(subAreaObj.id) OrElse subAreaObj.id = 0 Then Continue For

                Dim comClassName As String =
                    MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(subAreaObj.id)), m_doc)

                If comClassName = QLTClass.CpTypeName Then
                    girderSubArea += subAreaObj.obj.CalcArea

                ElseIf comClassName = CpType1.CpTypeDL Then
                    boardArea += subAreaObj.obj.CalcArea
                ElseIf comClassName = CpType1.CpTypeQ OrElse
                            comClassName = CpType1.QLJD OrElse
                            comClassName = CpType1.QLJX OrElse
                            comClassName = CpType1.QLJG Then
                    If colParallelGirderParam Is Nothing OrElse
                            Not colParallelGirderParam.Contains(subAreaObj.id) Then Continue For

                    girderArea += subAreaObj.obj.CalcArea
                End If
                If Not col3DCheckId.Contains(subAreaObj.id.ToString) Then
                    col3DCheckId.Add(subAreaObj.id, subAreaObj.id.ToString)
                End If
            Next

        End If
        Return girderSubArea
    End Function

End Class
