' Measures how building elements that meet a decoration element on a wall cut into it, producing
' areas, lengths and formula text. CalcMLCArea flattens the wall face and each element's boundary
' loops into one shared 2D frame. It then sums the overlap areas and the outline lengths.
' CalcTJXWindowParam instead intersects each element's location shape with crossObj and multiplies
' the resulting width by the overlapping height. Both methods filter elements by host, class name
' and vertical overlap, append numeric parameter groups to a caller's Collection, and record
' handled element ids in QM3DCheckIdClass.colMCD. CalcMLCArea also reads colMCD, so an element
' counted earlier is skipped.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Electrical

Imports System.Math

Imports System.Runtime.InteropServices

Imports ElevationLib.RevitDBDataClass

Imports RevitLib.CurveProClass

Imports Func.ProClass

Imports GraphicsMathLib.CadGraphicsClass

Imports BaseControlLib.FormControl
Imports BaseControlLib.ControlLib

Imports LockClass.SecurityClass

Imports CadLib
Imports CadLib.CadRelateDef
Imports CadLib.CadCmd

Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass

Imports RevitGeometryLib.RevitMathLib
Imports ElevationLib.RevitAppDataClass
Imports ElevationLib.RevitDBOperatingClass

Imports Graphics2DLib.Graphics2D

Imports GraphicsMathLib.MathLib

Imports CPTCalc.ParamDef
Imports CPTCalc.PubModule
Imports CPTCalc.UIFormClass
Imports CPTCalc.SecurityParamClass
Imports CPTCalc.ElementStatusClass

Imports btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9


Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    '''<summary>
    '''计算与踢脚线相交的MLC在墙上部分的面积(公式)
    '''</summary>
    '''<param name="colCrossMCD">相交构件集合</param>
    '''<param name="crossObj">踢脚线与墙的相交范围</param>
    '''<param name="decorate">踢脚线</param>
    '''<param name="wall">所在基类</param>
    '''<param name="mlcAreaFormula">踢脚线面积(公式字符串)</param>
    '''<param name="mlcSideArea">踢脚线侧面面积(平方毫米)</param>
    '''<param name="mlcSideAreaFormula">踢脚线侧面面积(公式)</param>
    '''<param name="mlcParam">踢脚线与MLC的相交情况</param>
    '''<param name="QM3DCheckIdClass">三维扣减统计对象</param>
    '''<param name="isWQM">为True时,还须与所在墙的高度范围相交</param>
    ''' <remarks></remarks>
    Private Function CalcMLCArea(ByVal colCrossMCD As Collection, ByVal crossObj As GraphicsBlock, ByVal decorate As Autodesk.Revit.DB.Element, _
                                            ByVal wall As Autodesk.Revit.DB.Element, ByRef mlcAreaFormula As String, ByRef mlcSideArea As Double, _
                                            ByRef mlcSideAreaFormula As String, ByRef mlcParam As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass, Optional ByVal isWQM As Boolean = False) As Double
        ' The formula outputs are cleared first so the early exit returns empty strings.
        ' mlcSideArea and mlcParam are not reset: they keep what the caller passed, because later
        ' steps only add to them.
        mlcSideAreaFormula = ""
        mlcAreaFormula = ""
        ' With no candidate elements the result is 0 and nothing is recorded in QM3DCheckIdClass.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            CalcMLCArea = 0
            Exit Function
        End If
        Dim mlcAreaTotal As Double

        ' Wall.Width is in Revit's internal feet, and multiplying by 304.8 gives millimetres, e.g.
        ' 0.656 ft becomes about 200 mm. The cast fails if wall is not a Wall.
        Dim mlcWidth As Double = CType(wall, Wall).Width * 304.8

        '要有代码计算踢脚线高度以及踢脚线下表面到楼层止,用作筛选点

        Dim pointInsertH As Integer = 0
        ' GetWallAbsoluteUDHeight fills these two values for curEle. They form the vertical range
        ' that each element must overlap at the IsCross test further down.
        Dim pointInsertMinH As Integer = 0
        '获取装饰条的绝对低标高和中线到装饰条边的线距
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, pointInsertMinH, pointInsertH)
        Dim wallFace As Face = CalcGeometry3D.GetWallSideFace(decorate)

        Dim pointFaceWall As Autodesk.Revit.DB.Line = Nothing  '中心线
        Dim pointFaceWallOm As Autodesk.Revit.DB.Line = Nothing  '边线
        Dim addhwall As Double = 0
        Dim ptFHwall As Double = 0
        Dim refOri9 As String = ol99ukmDA(6834)
        ' GetRelativeCoordinate fills the two reference lines and two offsets ByRef. These same
        ' values, with refOri9, go to every Transform3DTo2DGraphy call in this method, so all
        ' shapes share one 2D frame and their areas and lengths are comparable.
        CalcGeometry3D.GetRelativeCoordinate(wallFace, pointFaceWall, pointFaceWallOm, ptFHwall, addhwall, refOri9)

        ' graphywall is the wall face expressed in that frame, and every element outline is
        ' overlaid against it.
        Dim graphywall As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(wallFace, _
                        pointFaceWall, pointFaceWallOm, refOri9, addhwall, ptFHwall)

        Dim cntDwi As Integer
        For cntDwi = 1 To colCrossMCD.Count
            Dim crossMCD As Autodesk.Revit.DB.Element = colCrossMCD(cntDwi)
            ' Elements already in colMCD, whether recorded by this call or by an earlier call
            ' sharing the same QM3DCheckIdClass, are skipped so they are not counted twice.
            If QM3DCheckIdClass.colMCD.Contains(crossMCD.Id.IntegerValue.ToString) Then Continue For
            Dim MCDhost As Autodesk.Revit.DB.Element = Nothing
            If TypeOf crossMCD Is FamilyInstance Then
                MCDhost = CType(crossMCD, FamilyInstance).Host
            ElseIf TypeOf crossMCD Is Autodesk.Revit.DB.Opening Then
                MCDhost = CType(crossMCD, Autodesk.Revit.DB.Opening).Host
            End If
            ' Only hosted family instances, hosted openings and walls go on; any other element
            ' without a host is dropped.
            If MCDhost Is Nothing AndAlso Not TypeOf crossMCD Is Wall Then
                Continue For
            End If
            ' Only elements whose class name, looked up with ol99ukmDA(4326), equals
            ' ol99ukmDA(6840) are measured here.
            If ElevationLib.MemoryProperDataClass.GetComponentClassName(crossMCD, m_doc, ol99ukmDA(4326)) <> ol99ukmDA(6840) Then Continue For
            Dim curtainPanelwidth As Double = 0
            ' The value is read from the element's type. If it is missing or not numeric,
            ' curtainPanelwidth stays 0 and any side area for this element comes out 0.
            Dim strWidth As String = RevitLib.RevitDBOClass.GetProperValue(crossMCD.Document.GetElement(crossMCD.GetTypeId), crossMCD.Document, ol99ukmDA(6736))
            If strWidth IsNot Nothing AndAlso IsNumeric(strWidth) Then
                curtainPanelwidth = CDbl(strWidth)
            End If


            '要有代码计算MCD底部高度,用作筛选点
            Dim pointMCDH As Integer = 0
            Dim pointMCDMinH As Integer = 0
            '获取MCD的绝对低标高和中线到MCD边的线距
            ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, crossMCD, pointMCDMinH, pointMCDH)
            '2015-8-31修改为MCD的实际安装底部与顶部标高

            If isWQM Then
                '以所在墙的标高范围作为基准
                Dim localPointMinH As Integer = 0
                Dim localPointH As Integer = 0

                ' With isWQM set, the element must also overlap the host wall's own height range,
                ' which is tested with a zero scope argument.
                ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, localPointMinH, localPointH)

                If Not IsCross(localPointMinH, localPointH, pointMCDMinH, pointMCDH, 0) Then Continue For

            End If

            Dim crossHScopeOm As Integer = 0


            ' An element is measured only when its installed height range overlaps the range read
            ' for curEle.
            If IsCross(pointInsertMinH, pointInsertH, pointMCDMinH, pointMCDH, crossHScopeOm) Then
                Dim crossMCDObj As GraphicsBlock = Nothing

                '获取与踢脚线相交的Hole的相交情况
                If TypeOf crossMCD Is Autodesk.Revit.DB.Wall Then
                    crossMCDObj = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, crossMCD)

                ElseIf TypeOf crossMCD Is Opening Then
                    crossMCDObj = BaseGraphy.ConstructHoleLocation(m_doc, crossMCD)

                Else
                    crossMCDObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, crossMCD)
                End If

                '如果相交部分为空,则跳过
                If GetCrossPartObj(crossMCDObj, crossObj) Is Nothing Then Continue For

                Dim curveMCDLoops As Collection = Nothing
                ' An opening on a Wall gets its boundary using the wall width. Every other case
                ' reads line and arc loops from the element itself.
                If TypeOf crossMCD Is Opening Then

                    If TypeOf wall Is Autodesk.Revit.DB.Wall Then
                        curveMCDLoops = CalcGeometry3D.GetOpeningBoundary(crossMCD, CType(wall, Autodesk.Revit.DB.Wall).Width)
                    Else
                        curveMCDLoops = CalcGeometry3D.GetAppointLineArc(m_app, crossMCD, True)
                    End If

                Else
                    curveMCDLoops = CalcGeometry3D.GetAppointLineArc(m_app, crossMCD, True)
                End If

                ' FilterLineArc gets the loops together with the wall, and the emptiness test
                ' below runs after this call.
                CalcGeometry3D.FilterLineArc(curveMCDLoops, wall)

                '将所有的细化成直线片段的弧线(Hole)矫正
                Dim curveMCDCloseLoops As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(curveMCDLoops)
                Dim tmpCurveLoops As New CurveArrArray
                ' When no curves remain, only curtain walls get a fallback, which is the curve
                ' loops of each curtain cell. Other element types leave tmpCurveLoops empty and
                ' contribute nothing.
                If curveMCDLoops Is Nothing OrElse curveMCDLoops.Count = 0 Then
                    If TypeOf crossMCD Is Wall Then
                        If CType(m_doc.GetElement(crossMCD.GetTypeId), WallType).Kind = WallKind.Curtain Then
                            Dim listCCurtainCell As List(Of CurtainCell) = CType(crossMCD, Wall).CurtainGrid.GetCurtainCells
                            If listCCurtainCell IsNot Nothing AndAlso listCCurtainCell.Count > 0 Then
                                For Each cell As CurtainCell In listCCurtainCell
                                    ' An error while reading one cell's CurveLoops is swallowed,
                                    ' so that cell is skipped and the remaining cells still count.
                                    Try
                                        For Each oneCurveArray As CurveArray In cell.CurveLoops
                                            tmpCurveLoops.Append(oneCurveArray)
                                        Next
                                    Catch ex As Exception

                                    End Try

                                Next
                            End If
                        End If
                    End If


                ElseIf curveMCDCloseLoops IsNot Nothing AndAlso curveMCDCloseLoops.Count > 0 Then
                    '采用MCD的外边界生成
                    Dim tmpCurveArray As New CurveArray
                    ' The closed curves become a single loop, so only the outer boundary is
                    ' measured in this case.
                    For Each curve As Autodesk.Revit.DB.Curve In curveMCDCloseLoops
                        tmpCurveArray.Append(curve)
                    Next
                    tmpCurveLoops.Append(tmpCurveArray)
                End If

                Dim mcdObjOverGraphyScope() As UnionBlock = Nothing
                Dim mcdObjNotOverGraphyScope() As GraphicsBlock = Nothing

                ' When the decoration runs along a straight line, each loop is first moved onto
                ' the wall face and then projected on its own. Other curve types take the batch
                ' projection in the Else branch.
                If TypeOf CType(decorate.Location, LocationCurve).Curve Is Autodesk.Revit.DB.Line Then
                    Dim mcdScopeAreaTotal As Double = 0
                    Dim mcdScopeLenTotal As Double = 0
                    For Each curveLoop As CurveArray In tmpCurveLoops

                        ' This is the distance from the loop's first point to the face, and it is
                        ' used to slide the loop onto the face plane.
                        Dim dotoWall As Double = CalcPointToFaceDistance(curveLoop.Item(0).GetEndPoint(0), wallFace)
                        ' The normal is sampled at face parameter (0.5, 0.5) and scaled by the
                        ' distance. Which direction reaches the face is not known beforehand, so
                        ' shifted copies are built both ways.
                        Dim vecWall As XYZ = wallFace.ComputeNormal(New UV(0.5, 0.5)) * dotoWall
                        Dim vecWallNega As XYZ = vecWall.Negate

                        Dim tran3D As Transform = Transform.CreateTranslation(vecWall)

                        Dim tran3DNega As Transform = Transform.CreateTranslation(vecWallNega)
                        Dim tmpCurves As New CurveArray
                        Dim tmpCurves1 As New CurveArray
                        For Each curve As Autodesk.Revit.DB.Curve In curveLoop
                            tmpCurves.Append(curve.CreateTransformed(tran3D))
                            tmpCurves1.Append(curve.CreateTransformed(tran3DNega))
                        Next
                        Dim mcdObjGraphy As GraphicsBlock = Nothing
                        ' Whichever copy lands within PRECISION of the face is projected. For
                        ' example, a loop 100 mm in front of the face ends on it when moved one
                        ' way, and ends 200 mm away when moved the other way.
                        If CalcPointToFaceDistance(tmpCurves.Item(0).GetEndPoint(0), wallFace) < PRECISION Then
                            mcdObjGraphy = CalcGeometry3D.Transform3DTo2DGraphy(tmpCurves, pointFaceWall, pointFaceWallOm, refOri9, addhwall, ptFHwall)
                        Else
                            mcdObjGraphy = CalcGeometry3D.Transform3DTo2DGraphy(tmpCurves1, pointFaceWall, pointFaceWallOm, refOri9, addhwall, ptFHwall)
                        End If
                        ' A loop that cannot be projected is ignored, and the remaining loops are
                        ' still processed.
                        If mcdObjGraphy Is Nothing Then Continue For

                        ' The areas of the parts where the element outline overlaps the wall face
                        ' are summed into mcdScopeAreaTotal.
                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, graphywall, mcdObjGraphy, mcdObjOverGraphyScope)
                        If mcdObjOverGraphyScope IsNot Nothing Then
                            For Each objGraphyTmp As UnionBlock In mcdObjOverGraphyScope
                                mcdScopeAreaTotal = mcdScopeAreaTotal + objGraphyTmp.CalcArea
                            Next
                        End If

                        ' The lengths of the pieces returned by GetNotOverObj1Line are summed into
                        ' mcdScopeLenTotal. This total is later multiplied by curtainPanelwidth to
                        ' give the side area.
                        OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, mcdObjGraphy, graphywall, mcdObjNotOverGraphyScope)

                        If mcdObjNotOverGraphyScope IsNot Nothing Then
                            For Each objGraphyTmp As GraphicsBlock In mcdObjNotOverGraphyScope
                                mcdScopeLenTotal = mcdScopeLenTotal + objGraphyTmp.CalcLen
                            Next
                        End If

                    Next

                    If mcdScopeAreaTotal > 0 Then
                        ' Areas are in mm², and dividing twice by 1000 writes m² into the formula,
                        ' e.g. 2,500,000 mm² appears as 2.5 followed by ol99ukmDA(4908). The
                        ' running total itself stays in mm².
                        mlcAreaFormula = mlcAreaFormula & CTDbl(mcdScopeAreaTotal / 1000 / 1000) & ol99ukmDA(4908)
                        mlcAreaTotal = mlcAreaTotal + mcdScopeAreaTotal

                        ' colMCD is keyed by the id string. Checking first avoids the error that
                        ' Collection.Add raises on a duplicate key.
                        If Not QM3DCheckIdClass.colMCD.Contains(crossMCD.Id.IntegerValue.ToString) Then
                            QM3DCheckIdClass.colMCD.Add(crossMCD.Id.IntegerValue, crossMCD.Id.IntegerValue.ToString)
                        End If
                    End If


                    '计算墙面侧面面积
                    If mcdScopeLenTotal > 0 Then
                        ' Each term is the length in metres, then ol99ukmDA(6730), then the panel
                        ' width in metres. mlcSideArea itself grows in mm², e.g. 1200 mm × 50 mm
                        ' adds 60000.
                        mlcSideAreaFormula = mlcSideAreaFormula & CTDbl(mcdScopeLenTotal / 1000) & ol99ukmDA(6730) & CTDbl(curtainPanelwidth / 1000) & ol99ukmDA(4908)
                        mlcSideArea = mlcSideArea + mcdScopeLenTotal * curtainPanelwidth
                        '20151124 将装饰带宽度加入参数计算集合中
                        mlcParam.Add(mlcWidth)
                        mlcParam.Add(curtainPanelwidth)
                        mlcParam.Add(mcdScopeLenTotal)
                        mlcParam.Add(crossMCD.Id.IntegerValue)
                        If Not QM3DCheckIdClass.colMCD.Contains(crossMCD.Id.IntegerValue.ToString) Then
                            QM3DCheckIdClass.colMCD.Add(crossMCD.Id.IntegerValue, crossMCD.Id.IntegerValue.ToString)
                        End If
                    End If

                Else

                    ' For a decoration that does not run along a straight line, all loops are
                    ' projected in one call without first being shifted onto the face, giving one
                    ' 2D shape per loop.
                    Dim mcd2DGraphyLoops As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(tmpCurveLoops, pointFaceWall, pointFaceWallOm, refOri9, addhwall, ptFHwall)
                    If mcd2DGraphyLoops Is Nothing OrElse mcd2DGraphyLoops.Count = 0 Then
                        Continue For
                    End If
                    Dim mcdScopeAreaTotal As Double = 0
                    Dim mcdScopeLenTotal As Double = 0
                    '由于门窗及相交构件可能由多个面贴合而成,门窗相对于墙的投影可以是可相交的多个区域面
                    For Each mcd2DGraphy As GraphicsBlock In mcd2DGraphyLoops
                        ' Empty entries in the projected list are skipped.
                        If mcd2DGraphy Is Nothing Then Continue For

                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, graphywall, mcd2DGraphy, mcdObjOverGraphyScope)

                        If mcdObjOverGraphyScope IsNot Nothing Then
                            For Each objGraphyTmp As UnionBlock In mcdObjOverGraphyScope
                                mcdScopeAreaTotal = mcdScopeAreaTotal + objGraphyTmp.CalcArea
                            Next
                        End If


                        OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, mcd2DGraphy, graphywall, mcdObjNotOverGraphyScope)

                        If mcdObjNotOverGraphyScope IsNot Nothing Then
                            For Each objGraphyTmp As GraphicsBlock In mcdObjNotOverGraphyScope
                                mcdScopeLenTotal = mcdScopeLenTotal + objGraphyTmp.CalcLen
                            Next
                        End If
                    Next

                    ' The formula text and id recording follow the same rules as in the
                    ' straight-line branch.
                    If mcdScopeAreaTotal > 0 Then
                        mlcAreaFormula = mlcAreaFormula & CTDbl(mcdScopeAreaTotal / 1000 / 1000) & ol99ukmDA(4908)
                        mlcAreaTotal = mlcAreaTotal + mcdScopeAreaTotal
                        If Not QM3DCheckIdClass.colMCD.Contains(crossMCD.Id.IntegerValue.ToString) Then
                            QM3DCheckIdClass.colMCD.Add(crossMCD.Id.IntegerValue, crossMCD.Id.IntegerValue.ToString)
                        End If
                    End If


                    '计算墙面侧面面积
                    If mcdScopeLenTotal > 0 Then
                        ' The side-area term and the four-entry parameter group are the same as in
                        ' the straight-line branch.
                        mlcSideAreaFormula = mlcSideAreaFormula & CTDbl(mcdScopeLenTotal / 1000) & ol99ukmDA(6730) & CTDbl(curtainPanelwidth / 1000) & ol99ukmDA(4908)
                        mlcSideArea = mlcSideArea + mcdScopeLenTotal * curtainPanelwidth
                        '20151124 将装饰带宽度加入参数计算集合中
                        mlcParam.Add(mlcWidth)
                        mlcParam.Add(curtainPanelwidth)
                        mlcParam.Add(mcdScopeLenTotal)
                        mlcParam.Add(crossMCD.Id.IntegerValue)
                        If Not QM3DCheckIdClass.colMCD.Contains(crossMCD.Id.IntegerValue.ToString) Then
                            QM3DCheckIdClass.colMCD.Add(crossMCD.Id.IntegerValue, crossMCD.Id.IntegerValue.ToString)
                        End If
                    End If
                End If


            End If

        Next
        ' Every term in both formulas ends with ol99ukmDA(4908), and here only the final character
        ' of each string is removed.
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
        ' The returned total is in mm², whereas the formula text is written in m².
        CalcMLCArea = mlcAreaTotal
        Exit Function
    End Function
    '''<summary>
    '''计算与踢脚线相交的窗在墙上的宽度
    '''</summary>
    ''' <remarks></remarks>
    Private Function CalcTJXWindowParam(ByVal colCrossMCD As Collection, ByVal crossObj As GraphicsBlock, ByRef doorWidth As Double, ByVal wall As Autodesk.Revit.DB.Element, _
                                            ByRef windowParam As Collection, ByRef windowAreaFormula As String, ByRef windowWidths() As Double, ByRef windowsHeights() As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        ' Unlike CalcMLCArea, this method creates windowParam when it is Nothing. doorWidth,
        ' windowWidths and windowsHeights keep the caller's values and are extended.
        windowAreaFormula = ""
        Dim areaWindow As Integer = 0
        If windowParam Is Nothing Then windowParam = New Collection
        ' With no candidate elements the result is 0, and the widths, arrays and ids are left
        ' untouched.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            CalcTJXWindowParam = 0
            Exit Function
        End If

        ' This converts feet to mm. Half of this value is later used as the distance limit from
        ' the wall.
        Dim mlcWidth As Double = CType(wall, Wall).Width * 304.8
        ' This is the wall's line shape, used to drop elements that lie too far from this wall.
        Dim wallGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)

        Dim windowWidthTemp As Double = 0
        Dim structType As Integer = 0

        ' windowHeight ends up as 0, and that 0 is what each parameter group receives.
        Dim windowHeight As Integer = 100
        windowHeight = 0

        '由于门窗的标高已经包括基准点标高
        '计算实体扣减范围
        Dim tmpMCDMaxH As Integer = 0
        Dim tmpMCDMinH As Integer = 0
        ' The vertical range comes from the members lineDecoUpHeight and lineDecoDownHeight and is
        ' passed to IsCross with the upper value first.
        tmpMCDMaxH = lineDecoUpHeight
        tmpMCDMinH = lineDecoDownHeight

        '遍历所有的装饰带下部的构件
        Dim cntDwi As Integer
        ' Unlike CalcMLCArea, ids already in colMCD are not skipped here. Those elements are
        ' measured again, and only the recording of their id is guarded.
        For cntDwi = 1 To colCrossMCD.Count
            Dim crossMCD As Autodesk.Revit.DB.Element = colCrossMCD(cntDwi)
            Dim MCDhost As Autodesk.Revit.DB.Element = Nothing
            If TypeOf crossMCD Is FamilyInstance Then
                MCDhost = CType(crossMCD, FamilyInstance).Host
            ElseIf TypeOf crossMCD Is Autodesk.Revit.DB.Opening Then
                MCDhost = CType(crossMCD, Autodesk.Revit.DB.Opening).Host
            End If
            If MCDhost Is Nothing AndAlso Not TypeOf crossMCD Is Wall Then
                Continue For
            End If

            Dim componentNames As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(crossMCD, m_doc, ol99ukmDA(4326))
            ' Two class names are accepted here. The type value is converted to the integer
            ' structType.
            If componentNames = ol99ukmDA(6718) OrElse componentNames = ol99ukmDA(6724) Then
                Dim strWidth As String = RevitLib.RevitDBOClass.GetProperValue(crossMCD.Document.GetElement(crossMCD.GetTypeId), crossMCD.Document, ol99ukmDA(6736))
                If strWidth IsNot Nothing AndAlso IsNumeric(strWidth) Then
                    ' CInt rounds to the nearest whole number, so a value of "12.6" gives 13.
                    structType = CInt(strWidth)
                End If
                '要有代码计算MCD底部高度,用作筛选点
                Dim tmpH As Integer = 0
                Dim tmpMinH As Integer = 0
                '获取MCD的绝对低标高和中线到MCD边的线距
                ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, crossMCD, tmpMinH, tmpH)
                '2015-8-31修改为MCD的实际安装底部与顶部标高
                Dim longCrossHScope As Integer = 0
                ' After this call, longCrossHScope is used as the overlapping height in mm for the
                ' width and area figures.
                If IsCross(tmpMCDMaxH, tmpMCDMinH, tmpMinH, tmpH, longCrossHScope) Then
                    Dim tmpMCD As GraphicsBlock = Nothing
                    If TypeOf crossMCD Is Wall Then
                        tmpMCD = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, crossMCD)
                    ElseIf TypeOf crossMCD Is Opening Then
                        tmpMCD = BaseGraphy.ConstructHoleLocation(m_doc, crossMCD)
                    Else
                        tmpMCD = BaseGraphy.ConstructDoorWindowLocation(m_doc, crossMCD)
                    End If
                    If tmpMCD Is Nothing Then
                        Continue For
                    End If
                    If Not wallGraphy Is Nothing Then  '墙的线段如果为空,墙重叠,说明是贴墙布建的墙
                        ' For a 200 mm wall, an element whose location lies more than 100 mm from
                        ' the wall line is skipped. If wallGraphy is Nothing, no distance filter
                        ' applies.
                        If GetTowObjDist(tmpMCD, wallGraphy) > mlcWidth / 2 Then Continue For
                    End If

                    Dim tmpPoint As GraphicsBlock = Nothing

                    ' This is the part of the element's location that falls inside crossObj. Its
                    ' length is the width used below, and a missing or zero-length result skips
                    ' the element.
                    tmpPoint = GetCrossPartObj(tmpMCD, crossObj)

                    If tmpPoint Is Nothing OrElse tmpPoint.CalcLen <= 0 Then
                        Continue For
                    End If
                    doorWidth = doorWidth + tmpPoint.CalcLen
                    ' areaWindow is an Integer, so each sum is rounded when stored. For example, a
                    ' width of 900 mm and a height of 300 mm add 270000 mm².
                    areaWindow = areaWindow + tmpPoint.CalcLen * longCrossHScope
                    ' Both arrays grow by one slot for each accepted element and stay parallel, so
                    ' index i holds that element's width and height.
                    If windowWidths Is Nothing Then
                        ReDim windowWidths(0)
                        ReDim windowsHeights(0)
                    Else
                        ReDim Preserve windowWidths(windowWidths.Length)
                        ReDim Preserve windowsHeights(windowsHeights.Length)
                    End If
                    windowWidths(windowWidths.Length - 1) = tmpPoint.CalcLen
                    windowsHeights(windowsHeights.Length - 1) = longCrossHScope

                    ' Each term is the width in metres, then ol99ukmDA(6730), then the height in
                    ' metres, e.g. 0.9 and 0.3.
                    windowAreaFormula = windowAreaFormula & CTDbl(tmpPoint.CalcLen / 1000) & ol99ukmDA(6730) & CTDbl(longCrossHScope / 1000) & ol99ukmDA(4908)

                    ' This adds twice the height to the width, e.g. 900 + 2 × 300 = 1500.
                    windowWidthTemp = tmpPoint.CalcLen + 2 * longCrossHScope
                    ' Each accepted element appends seven entries in this order: wall width,
                    ' widened width, structType, windowHeight, width, height and element id.
                    windowParam.Add(mlcWidth)
                    windowParam.Add(windowWidthTemp)
                    windowParam.Add(structType)
                    windowParam.Add(windowHeight)
                    windowParam.Add(tmpPoint.CalcLen)
                    windowParam.Add(longCrossHScope)
                    windowParam.Add(crossMCD.Id.IntegerValue)

                    If Not QM3DCheckIdClass.colMCD.Contains(crossMCD.Id.IntegerValue.ToString) Then
                        QM3DCheckIdClass.colMCD.Add(crossMCD.Id.IntegerValue, crossMCD.Id.IntegerValue.ToString)
                    End If
                End If

            End If
        Next

        ' The last character, which follows the final ol99ukmDA(4908), is removed, and an empty
        ' formula stays empty.
        If windowAreaFormula.Length > 0 Then windowAreaFormula = windowAreaFormula.Substring(0, windowAreaFormula.Length - 1) Else windowAreaFormula = String.Empty

        ' The integer area in mm² is returned as a Double.
        CalcTJXWindowParam = areaWindow
        Exit Function
    End Function

End Class
