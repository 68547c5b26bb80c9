' Works out, for one room decoration face, how much of it is taken by crossing wall components and
' by crossing doors. Each result comes back as a raw sum and as a "+"-joined formula string in
' metre units. Both methods walk the same collection of elements that cross the decoration
' boundary and skip any element whose id is already in the shared QM3DCheckIdClass.colMCD. They
' keep only one masonry class name, test vertical overlap against curEle's height range, then
' intersect the element's plan footprint with the boundary. Every element that contributes is
' added to colMCD, so later calls sharing that object will not count it again, and the call order
' decides which method claims an element.
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Math
Imports CommonLib.CommonClass


Imports Grid = Autodesk.Revit.DB.Grid
Imports Group = Autodesk.Revit.DB.Group
Imports RevitView = Autodesk.Revit.DB.View
Imports Line = Autodesk.Revit.DB.Line
Imports Plane = Autodesk.Revit.DB.Plane
Imports Point = Autodesk.Revit.DB.Point
Imports CadLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports RevitLib
Imports Entities = Autodesk.Revit.DB.Architecture.RoomTag
Imports Transform = Autodesk.Revit.DB.Transform
Imports Arc = Autodesk.Revit.DB.Arc
Imports ElevationLib
Imports SpaceArray = Autodesk.Revit.DB.CurveArray
Imports CommonLib



Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算踢脚，散水，内墙装饰带面积
    ''' </summary>
    ''' <param name="colCrossMCD">和装饰面边界相交的模型构件集合</param>
    ''' <param name="crossObj">装饰面边界</param>
    ''' <param name="decorate">装饰面</param>
    ''' <param name="wall">墙</param>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Function CalcMLCArea(ByVal colCrossMCD As Collection, ByVal crossObj As GraphicsBlock, ByVal decorate As Element, ByVal wall As Element, ByRef mlcAreaFormula As String, ByRef mlcSideAreaFormula As String, ByRef QM3DCheckIdClass As QM3DCheckIdClass, Optional ByVal isWQM As Boolean = False) As Double
        ' Both ByRef formulas are cleared first, so a caller never sees text from an earlier call,
        ' even when the method returns early.
        mlcSideAreaFormula = ""
        mlcAreaFormula = ""
        ' A missing or empty collection gives 0 with both formulas empty.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Return 0

        Dim wallWidth As Double = CType(wall, Wall).Width

        Dim wallWallHeight As Integer = 0
        Dim wallUDHeight As Integer = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, wallWallHeight, wallUDHeight)

        ' The comparison is textual, so only the exact string "300.00" in the decoration's 底标高
        ' property makes it contribute nothing; "300" would not match.
        If RevitDBOClass.GetProperValue(decorate, curEle.Document, "底标高") = "300.00" Then
            Return 0
        End If

        ' The decoration's side face is mapped into the 2D XOZ frame, and decorateGraphy becomes
        ' the reference outline that every component section is overlapped against; later
        ' projections must reuse the same axes, layer and elevation to land in this frame.
        Dim decorateFace As Face = CalcGeometry3D.GetWallSideFace(decorate)
        Dim decorateZAxis As Line = Nothing
        Dim decorateXAxis As Line = Nothing
        Dim sLayer As Double = 0
        Dim floorElevation As Double = 0

        Dim sTransform3DTo2DPlane As String = "XOZ" '坐标系 0--XOY 1--XOZ 2--YOZ
        CalcGeometry3D.GetRelativeCoordinate(decorateFace, decorateZAxis, decorateXAxis, floorElevation, sLayer, sTransform3DTo2DPlane)

        Dim decorateGraphy As GraphicsBlock = _
            CalcGeometry3D.Transform3DTo2DGraphy(decorateFace, decorateZAxis, decorateXAxis, sTransform3DTo2DPlane, sLayer, floorElevation)

        Dim cnt As Integer = colCrossMCD.Count
        Dim areaSum As Double = 0
        For iMcd As Integer = 1 To cnt
            ' Collection is 1-based, hence the loop from 1 to Count.
            Dim mcd As Element = CType(colCrossMCD.Item(iMcd), Element)

            '楼板墙包含地面--在F3,F4,F5,F7 已经计算过了，为了不重复计算，在面积框线内，不再重复录入
            If QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString) Then
                Continue For
            End If

            Dim host As Element = Nothing
            If TypeOf mcd Is FamilyInstance Then
                '构件为族
                host = CType(mcd, FamilyInstance).Host
            ElseIf TypeOf mcd Is Opening Then
                host = CType(mcd, Opening).Host
            End If
            ' Only hosted family instances, hosted openings, or walls themselves go on; other
            ' free-standing elements are ignored.
            If host Is Nothing AndAlso Not TypeOf (mcd) Is Wall Then Continue For

            ' Only components whose masonry class name is 墙 are counted here; doors are handled by
            ' CalcDoorArea.
            If MemoryProperDataClass.GetComponentClassName(mcd, m_doc, "圬工类型") = "墙" Then
                Dim thickness As Double = 0
                '默认厚度
                Dim strThickness = RevitDBOClass.GetProperValue(mcd.Document.GetElement(mcd.GetTypeId), mcd.Document, "厚度")
                ' A missing or non-numeric 厚度 type parameter leaves thickness at 0, so the side
                ' formula still gets a term, but with "*0".
                If strThickness IsNot Nothing AndAlso IsNumeric(strThickness) Then
                    thickness = CType(strThickness, Double)
                End If

                Dim mcdZ As Integer = 0
                Dim mcdUDHeight As Integer = 0
                Dim mcdHeight As Integer = 0
                MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcd, mcdUDHeight, mcdHeight)

                '踢脚只计算一层的

                If isWQM Then
                    Dim wallTopZ As Integer = 0
                    Dim wallTopUDHeight As Integer = 0
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallTopZ, wallTopUDHeight)
                    ' With isWQM, the component must also overlap the vertical range of the wall
                    ' argument, in addition to curEle's range checked next.
                    If Not BaseGraphy.IsCross(wallTopZ, wallTopUDHeight, mcdUDHeight, mcdHeight) Then Continue For
                End If

                If BaseGraphy.IsCross(wallWallHeight, wallUDHeight, mcdUDHeight, mcdHeight, mcdZ) Then

                    ' The plan footprint is built differently for walls, openings, and door/window
                    ' family instances, then cut by the decoration boundary; no intersection means
                    ' the component is skipped.
                    Dim mcdLocationGraphy As GraphicsBlock = Nothing
                    If TypeOf (mcd) Is Wall Then
                        mcdLocationGraphy = Graphics2D.GetLocationGraphy(m_doc, m_app, mcd)

                    ElseIf TypeOf (mcd) Is Opening Then
                        mcdLocationGraphy = BaseGraphy.ConstructHoleLocation(m_doc, mcd)
                    Else
                        '门窗
                        mcdLocationGraphy = BaseGraphy.ConstructDoorWindowLocation(m_doc, mcd)
                    End If
                    Dim crossGraphy As GraphicsBlock = LayerObjectClass.GetCrossPartObj(mcdLocationGraphy, crossObj)
                    If crossGraphy IsNot Nothing Then
                        '求截面轮廓线
                        Dim mcdLineArcs As Collection = Nothing
                        ' Openings take their section from the wall width; every other component
                        ' takes its line/arc section from its geometry, which is then filtered
                        ' against the wall.
                        If TypeOf mcd Is Opening Then
                            If TypeOf wall Is Wall Then
                                mcdLineArcs = CalcGeometry3D.GetOpeningBoundary(mcd, CType(wall, Wall).Width)
                            Else
                                mcdLineArcs = CalcGeometry3D.GetAppointLineArc(m_app, mcd, True)
                            End If
                        Else
                            mcdLineArcs = CalcGeometry3D.GetAppointLineArc(m_app, mcd, True)
                        End If
                        CalcGeometry3D.FilterLineArc(mcdLineArcs, wall)

                        '求构件与墙相交的截面封闭框线
                        Dim mcdCloseCurve As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(mcdLineArcs)

                        Dim facelst As CurveArrArray = New CurveArrArray

                        ' When no section curves were found and the component is a curtain wall,
                        ' each curtain cell's curve loops become sections; a cell whose loops
                        ' throw is skipped without stopping the others.
                        If mcdLineArcs Is Nothing OrElse mcdLineArcs.Count = 0 Then
                            '幕墙情形，墙体洞口不是构件
                            If TypeOf mcd Is Wall AndAlso CType(Me.m_doc.GetElement(mcd.GetTypeId()), WallType).Kind = WallKind.Curtain Then
                                Dim keyCurtainCells As List(Of CurtainCell) = CType(CType(mcd, Wall).CurtainGrid.GetCurtainCells(), List(Of CurtainCell))
                                If (keyCurtainCells IsNot Nothing AndAlso keyCurtainCells.Count > 0) Then
                                    For Each mcdCurtainCell As CurtainCell In keyCurtainCells
                                        Try
                                            For Each facecurvearr As CurveArray In mcdCurtainCell.CurveLoops
                                                facelst.Append(facecurvearr)
                                            Next
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                    Next
                                End If
                            End If

                        ElseIf mcdCloseCurve IsNot Nothing AndAlso mcdCloseCurve.Count > 0 Then
                            ' The closed section curves are joined into a single loop.
                            Dim curA As CurveArray = New CurveArray()
                            For Each closeCurve As Curve In mcdCloseCurve
                                curA.Append(closeCurve)
                            Next
                            facelst.Append(curA)
                        End If

                        Dim gs() As GraphicsBlock = Nothing
                        Dim gn() As GraphicsBlock = Nothing

                        ' For a straight decoration, each loop may lie off the face plane, so it
                        ' is moved onto the face before projection.
                        If TypeOf CType(decorate.Location, LocationCurve).Curve Is Line Then
                            Dim areaSum1 As Double = 0
                            Dim lenSum1 As Double = 0
                            For Each lineArr As CurveArray In facelst
                                ' Only the first loop point's distance is measured, so the whole
                                ' loop is assumed parallel to the face; the normal at UV (0.5,
                                ' 0.5) is scaled by that distance.
                                Dim hplanedis As Double = CalcPointToFaceDistance(lineArr.Item(0).GetEndPoint(0), decorateFace)
                                Dim normaldir As XYZ = decorateFace.ComputeNormal(New UV(0.5, 0.5)) * hplanedis
                                Dim hstpno As XYZ = normaldir.Negate
                                ' The side of the face the loop lies on is unknown, so both
                                ' +normal and −normal copies are built. The +normal copy is used
                                ' if it lands within PRECISION of the face, otherwise the −normal
                                ' copy. Example: a loop 120 in front with the normal pointing away
                                ' gives +240 and 0, so the second copy is chosen.
                                Dim htrans3d As Transform = Transform.CreateTranslation(normaldir)
                                Dim htrans3dNo As Transform = Transform.CreateTranslation(hstpno)
                                Dim linarr1 As CurveArray = New CurveArray
                                Dim linarr2 As CurveArray = New CurveArray
                                For Each vcur As Curve In lineArr
                                    linarr1.Append(vcur.CreateTransformed(htrans3d))
                                    linarr2.Append(vcur.CreateTransformed(htrans3dNo))
                                Next
                                Dim hGra As GraphicsBlock = Nothing
                                If CalcPointToFaceDistance(linarr1.Item(0).GetEndPoint(0), decorateFace) < PRECISION Then
                                    hGra = CalcGeometry3D.Transform3DTo2DGraphy(linarr1, decorateZAxis, decorateXAxis, sTransform3DTo2DPlane, sLayer, floorElevation)
                                Else
                                    hGra = CalcGeometry3D.Transform3DTo2DGraphy(linarr2, decorateZAxis, decorateXAxis, sTransform3DTo2DPlane, sLayer, floorElevation)
                                End If
                                If hGra IsNot Nothing Then
                                    ' The overlap with the decoration outline adds to the covered
                                    ' area; the outline parts of the section lying outside the
                                    ' decoration add up as side lengths.
                                    OverlayClass.GetOverGraphy(CadObj, decorateGraphy, hGra, gs)
                                    If gs IsNot Nothing Then
                                        For Each o As GraphicsBlock In gs
                                            areaSum1 += o.CalcArea
                                        Next
                                    End If
                                    OverlayClass.GetNotOverObj1Line(CadObj, hGra, decorateGraphy, gn)
                                    If gn IsNot Nothing Then
                                        For Each ogra As GraphicsBlock In gn
                                            lenSum1 += ogra.CalcLen
                                        Next
                                    End If
                                End If
                            Next
                            '计算面积
                            If areaSum1 > 0 Then
                                ' Each contributing component adds one term, in square metres when
                                ' the graphics are in millimetres; e.g. 1500000 becomes CTDbl(1.5)
                                ' followed by "+". The id is recorded only once some area or
                                ' length was found.
                                mlcAreaFormula &= CTDbl(areaSum1 / 1000 / 1000) & "+"
                                areaSum += areaSum1
                                If Not QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString) Then
                                    QM3DCheckIdClass.colMCD.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                End If
                            End If
                            '计算 长度x厚度 
                            If lenSum1 > 0 Then
                                ' The side term is length times thickness in metres; e.g. a length
                                ' of 2400 and a thickness of 200 give CTDbl(2.4) "*" CTDbl(0.2)
                                ' "+".
                                mlcSideAreaFormula = mlcSideAreaFormula & CTDbl(lenSum1 / 1000) & "*" & CTDbl(thickness / 1000) & "+"
                                If Not QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString) Then
                                    QM3DCheckIdClass.colMCD.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                End If
                            End If

                        Else

                            ' For a curved decoration, all loops are projected directly, without
                            ' the plane shift used for straight ones.
                            Dim tGraphy As List(Of GraphicsBlock) = _
                                CalcGeometry3D.Transform3DTo2DGraphy(facelst, decorateZAxis, decorateXAxis, sTransform3DTo2DPlane, sLayer, floorElevation)

                            'Note:如果墙与装饰面没有截面的话，不需要考虑构件
                            If tGraphy IsNot Nothing AndAlso tGraphy.Count <> 0 Then

                                '面积
                                Dim areaSum1 As Double = 0
                                Dim lenSum1 As Double = 0

                                ' Same overlap/non-overlap accumulation as the straight case, one
                                ' projected block at a time; null blocks are skipped.
                                For Each tblock As GraphicsBlock In tGraphy

                                    '求交获取重叠区域
                                    If tblock IsNot Nothing Then
                                        OverlayClass.GetOverGraphy(CadObj, decorateGraphy, tblock, gs)
                                    Else
                                        Continue For
                                    End If

                                    If gs IsNot Nothing Then '有相交的区域
                                        For Each o As GraphicsBlock In gs
                                            areaSum1 += o.CalcArea
                                        Next
                                    End If

                                    '封闭的截面Graphy
                                    OverlayClass.GetNotOverObj1Line(CadObj, tblock, decorateGraphy, gn)
                                    If gn IsNot Nothing Then
                                        For Each ogra As GraphicsBlock In gn
                                            lenSum1 += ogra.CalcLen
                                        Next
                                    End If

                                Next

                                '计算面积
                                If areaSum1 > 0 Then
                                    mlcAreaFormula &= CTDbl(areaSum1 / 1000 / 1000) & "+"
                                    areaSum += areaSum1
                                    If Not QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString) Then
                                        QM3DCheckIdClass.colMCD.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                    End If
                                End If

                                '计算 长度x厚度 
                                If lenSum1 > 0 Then
                                    mlcSideAreaFormula = mlcSideAreaFormula & CTDbl(lenSum1 / 1000) & "*" & CTDbl(thickness / 1000) & "+"
                                    If Not QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString) Then
                                        QM3DCheckIdClass.colMCD.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                    End If
                                End If

                            End If

                        End If
                    End If
                End If

            End If
        Next

        ' Strips the trailing "+" left by the last term.
        If mlcAreaFormula.Length > 0 Then
            mlcAreaFormula = mlcAreaFormula.Substring(0, mlcAreaFormula.Length - 1)
        Else
            mlcAreaFormula = String.Empty
        End If

        If mlcSideAreaFormula.Length > 0 Then
            mlcSideAreaFormula = mlcSideAreaFormula.Substring(0, mlcSideAreaFormula.Length - 1)
        Else
            mlcSideAreaFormula = String.Empty
        End If

        ' Returns the raw sum in the units of CalcArea, not the divided formula value.
        Return areaSum
    End Function

    ''' <summary>
    ''' 计算门所占的面积
    ''' </summary>
    ''' <param name="colCrossMCD">和装饰面边界相交的模型构件集合</param>
    ''' <param name="crossObj">装饰面边界</param>
    ''' <param name="doorWidth">门宽，赋值，由计算门宽，求门宽和，可以按照墙计算内墙面积</param>
    ''' <param name="wall">墙</param>
    ''' <param name="doorParam">门洞和墙相交的厚度，周长，门高，间距，面积，所在高度</param>
    ''' <param name="doorAreaFormula">门洞面积公式</param>
    ''' <returns>门洞面积</returns>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Function CalcDoorArea(ByVal colCrossMCD As Collection, ByVal crossObj As GraphicsBlock, _
                                  ByRef doorWidth As Double, ByVal wall As Element, ByRef doorParam As Collection, _
                                  ByRef doorAreaFormula As String, ByRef doorWidths As Double(), ByRef doorHeights As Double(), ByRef QM3DCheckIdClass As QM3DCheckIdClass, Optional ByVal isWQM As Boolean = False) As Double

        ' Only the formula is reset. doorWidth and the two arrays keep their incoming values and
        ' are added to, so a caller can accumulate over several calls. doorParam is created before
        ' the empty check, so the caller always gets a collection back.
        doorAreaFormula = ""

        '返回面积
        Dim areaSum As Integer = 0
        ' Held as an Integer, so each width-times-height product is converted to a whole number
        ' when added.
        If doorParam Is Nothing Then
            doorParam = New Collection
        End If

        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Return 0

        ' Revit stores lengths in feet; multiplying by 304.8 gives millimetres, the unit used for
        ' the distance test and the thickness entry.
        Dim wallWidth As Double = CType(wall, Wall).Width * 304.8
        Dim wallLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(Me.m_doc, Me.m_app, wall)

        Dim doorLen As Double = 0 '门洞周长
        Dim doorHight As Integer = 0 '门高

        ' Never changed, so every door's spacing entry is 0.
        Dim doorJianJuHeight As Integer = 0 '间距

        Dim z As Integer = 0
        Dim UDHeight As Integer = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, z, UDHeight)

        Dim cnt As Integer = colCrossMCD.Count

        For iMcd As Integer = 1 To cnt
            Dim mcd As Element = CType(colCrossMCD.Item(iMcd), Element)

            '楼板墙包含地面--在F3,F4,F5,F7 已经计算过了，为了不重复计算，在面积框线内，不再重复录入
            If QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString) Then
                Continue For
            End If

            Dim host As Element = Nothing
            If TypeOf mcd Is FamilyInstance Then
                '族
                host = CType(mcd, FamilyInstance).Host
            ElseIf TypeOf mcd Is Opening Then
                host = CType(mcd, Opening).Host
            End If
            If host Is Nothing AndAlso Not TypeOf (mcd) Is Wall Then Continue For

            Dim mcdtype As String = MemoryProperDataClass.GetComponentClassName(mcd, m_doc, "圬工类型")

            ' Only components whose masonry class name is 门 are considered.
            If mcdtype = "门" Then

                Dim mcdHeight As Integer = 0
                Dim mcdUDHeight As Integer = 0
                MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcd, mcdUDHeight, mcdHeight)

                Dim mcdDoorHight As Integer = 0

                If isWQM Then
                    Dim wallTopZ As Integer = 0
                    Dim wallTopUDHeight As Integer = 0
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallTopZ, wallTopUDHeight)
                    ' With isWQM, the door must also overlap the wall argument's vertical range.
                    If Not BaseGraphy.IsCross(wallTopZ, wallTopUDHeight, mcdUDHeight, mcdHeight) Then Continue For
                End If

                ' The last argument receives the height used for area and formula; the type's 高度
                ' read below only goes into doorParam.
                If BaseGraphy.IsCross(z, UDHeight, mcdUDHeight, mcdHeight, mcdDoorHight) Then
                    doorHight = 0
                    ' A missing or non-numeric 高度 leaves doorHight at 0; a numeric one is
                    ' converted to Integer.
                    Dim strHeight As String = RevitDBOClass.GetProperValue(mcd.Document.GetElement(mcd.GetTypeId), mcd.Document, "高度")
                    If strHeight IsNot Nothing AndAlso IsNumeric(strHeight) Then
                        doorHight = CType(strHeight, Integer)
                    End If
                    Dim mcdGraphy As GraphicsBlock = Nothing
                    If TypeOf mcd Is Wall Then
                        mcdGraphy = Graphics2D.GetLocationGraphy(m_doc, m_app, mcd)
                    ElseIf TypeOf mcd Is Opening Then
                        mcdGraphy = BaseGraphy.ConstructHoleLocation(m_doc, mcd)
                    Else
                        mcdGraphy = BaseGraphy.ConstructDoorWindowLocation(m_doc, mcd)
                    End If

                    If mcdGraphy IsNot Nothing Then
                        ' A door whose footprint is more than half the wall width from the wall
                        ' line belongs to another wall and is skipped.
                        If wallLineGraphy IsNot Nothing AndAlso BaseGraphy.GetTowObjDist(mcdGraphy, wallLineGraphy) > wallWidth / 2 Then
                            Continue For
                        End If

                        Dim crossGraphy As GraphicsBlock = Nothing
                        '求交，获取和墙体相交的部分
                        crossGraphy = LayerObjectClass.GetCrossPartObj(mcdGraphy, crossObj)

                        ' A door counts only when its footprint crosses the boundary with positive
                        ' length; that length is its width, added to doorWidth and times the
                        ' height to the area.
                        If crossGraphy IsNot Nothing AndAlso crossGraphy.CalcLen > 0 Then
                            Dim holeHeight As Double = 0
                            '宽度
                            doorWidth += crossGraphy.CalcLen

                            '面积
                            areaSum += crossGraphy.CalcLen * mcdDoorHight

                            ' The two arrays grow together by one slot per door, so index i of
                            ' each describes the same door.
                            If doorWidths Is Nothing Then
                                ReDim doorWidths(0)
                                ReDim doorHeights(0)
                            Else
                                ReDim Preserve doorWidths(doorWidths.Length)
                                ReDim Preserve doorHeights(doorHeights.Length)
                            End If

                            doorWidths(doorWidths.Length - 1) = crossGraphy.CalcLen
                            doorHeights(doorHeights.Length - 1) = mcdDoorHight

                            ' The formula term is width times height in metres; e.g. 900 and 2100
                            ' give CTDbl(0.9) "*" CTDbl(2.1) "+".
                            doorAreaFormula &= CTDbl(crossGraphy.CalcLen / 1000) & "*" & CTDbl(mcdDoorHight / 1000) & "+"

                            '门洞 周长 和面积 
                            holeHeight = mcdDoorHight * 2
                            ' The perimeter counts both jambs when the whole footprint lies on the
                            ' boundary, otherwise one. Example: width 900, height 2100 gives 900 +
                            ' 4200 = 5100 when fully crossed, and 900 + 2100 = 3000 when only
                            ' partly crossed.
                            If mcdGraphy.CalcLen <> crossGraphy.CalcLen Then
                                holeHeight = mcdDoorHight
                            End If
                            ' Each door then appends seven entries to doorParam in this order:
                            ' wall width, perimeter, type height, spacing, area, overlap height,
                            ' and element id; readers must step through the collection in groups
                            ' of seven.
                            doorLen = crossGraphy.CalcLen + holeHeight

                            '厚度
                            doorParam.Add(wallWidth)

                            '门洞周长
                            doorParam.Add(doorLen)

                            '门高
                            doorParam.Add(doorHight)

                            '间距
                            doorParam.Add(doorJianJuHeight)

                            '构件面积 门洞面积 要扣除
                            Dim mcdArea As Double = crossGraphy.CalcLen
                            ' Inside this branch the class name is always 门, so the area entry
                            ' written is 0.
                            If mcdtype = "门" Then
                                mcdArea = 0
                            End If

                            doorParam.Add(mcdArea)

                            '高度
                            doorParam.Add(mcdDoorHight)

                            doorParam.Add(CType(mcd, Element).Id.IntegerValue)
                            ' Recording the id stops CalcMLCArea or later calls sharing this
                            ' object from counting the door again.
                            If Not QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString) Then
                                QM3DCheckIdClass.colMCD.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                            End If


                        End If
                    End If
                End If
            End If
        Next

        ' Strips the trailing "+" after the last door term.
        If doorAreaFormula.Length > 0 Then
            doorAreaFormula = doorAreaFormula.Substring(0, doorAreaFormula.Length - 1)
        Else
            doorAreaFormula = String.Empty
        End If

        ' Width times height in the graphics' units, returned as a Double.
        Return areaSum
    End Function

End Class
