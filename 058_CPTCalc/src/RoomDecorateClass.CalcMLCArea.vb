' Works out how much finish-face area and side area the flexible wall panels crossing a decorated
' wall region contribute, and builds the text formulas that show each figure. The wall face is
' projected once into a 2D frame, and each panel's outline loops are projected into the same frame
' so the two can be overlaid. Panels are filtered by type, host, class name, elevation overlap and
' plan intersection before any geometry is measured. Overlap yields finish area, and open line
' segments yield a side length that is multiplied by the panel thickness. A shared id collection
' in the check-id object stops any panel from being counted twice across calls.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports CptLib
Imports RevitLib.CurveOrArcClass
Imports RevitLib.ElementClass
Imports RevitLib.RevitDBClass
Imports RevitLib.RevitDBOClass
Imports RevitLib.ShpigelFunction
Imports Graphics2DLib.Graphics2D
Imports GraphicsBlock = CadLib.GraphicsBlock
''' <summary>
''' 计算会客厅硬装内需要计算倒角的地面或幕墙
''' </summary>
''' <remarks></remarks>

Partial Public Class RoomDecorateClass
	Inherits BaoWenDecorateBase

#Region "私有程序"

    ''' <summary>
    ''' 计算墙立面面层面积
    ''' </summary>
    ''' <param name="colCrossMCD">相交的墙顺缘构件</param>
    ''' <param name="crossObj">相交区域造型</param>
    ''' <param name="mlcAreaFormula">面层面积的计算过程</param>
    ''' <param name="mlcSideArea">侧面面积</param>
    ''' <param name="mlcSideAreaFormula">侧面面积的计算公式</param>
    ''' <param name="mlcParam">侧面面积的参数记录:墙宽,倒角面板厚度,侧面长度及构件Id 
    ''' 若mlcParam(i)为墙宽,则mlcParam(i+1)为倒角面板厚度，mlcParam(i+2)为侧面长度，mlcParam(i+3)为构件Id  其中i为4的倍数加1
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcMLCArea(colCrossMCD As Collection, crossObj As GraphicsBlock, decorate As Element,
                    wall As Element, ByRef mlcAreaFormula As String,
                    ByRef mlcSideArea As Double, ByRef mlcSideAreaFormula As String,
                    ByRef mlcParam As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass,
                    curDecoUpheight As Double,
                    curDecoDownheight As Double,
                    Optional isWQM As Boolean = False) As Double
        Dim mlcArea As Double
        ' Both formula strings are reset on every call, including the early returns. mlcSideArea
        ' and mlcParam are not reset, so they add onto whatever the caller passed in.
        mlcSideAreaFormula = "" : mlcAreaFormula = ""
        '如果没有相交构件，面层面积为0
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Return 0

        ' Wall width is converted from Revit's internal feet to millimetres (1 ft = 304.8 mm). It
        ' is only recorded in mlcParam, never used in the geometry.
        Dim depth As Double = CType(wall, Wall).Width * 304.8

        ' A decoration whose "照明配置" property reads "否" contributes nothing, so the function
        ' returns before any geometry is built.
        If GetProperValue(decorate, curEle.Document, "照明配置") = "否" Then Return 0
        '意图是做个侧面面积  所以把面长乘以侧面高度
        '把2D数据的装饰构件封闭区域旋转转成一个直线
        Dim wallFace As Face = CalcGeometry3D.GetWallSideFace(decorate)
        ' These values are handed to GetRelativeCoordinate with the wall face and then passed
        ' unchanged to every Transform3DTo2DGraphy call, so the wall face and all panel loops land
        ' in one shared 2D frame.
        Dim minP As Line, maxP As Line : minP = Nothing : maxP = Nothing
        Dim vMin As Double, vMax As Double : vMin = 0.0 : vMax = 0.0
        Dim vRow As String : vRow = "V"
        CalcGeometry3D.GetRelativeCoordinate(wallFace, minP, maxP, vMax, vMin, vRow)

        '把墙表面转换为CADObj
        Dim wallSideCADObj As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(wallFace, minP, maxP, vRow, vMin, vMax)

        ' The Collection is 1-based, so the loop runs from 1 to Count.
        Dim time As Integer = colCrossMCD.Count
        For index As Integer = 1 To time
            Dim element As Element = colCrossMCD.Item(index)
            ' Panels already recorded in colMCD, by this call or an earlier one sharing the same
            ' check-id object, are skipped so their area is counted only once.
            If QM3DCheckIdClass.colMCD.Contains(element.Id.IntegerValue.ToString) Then Continue For
            '得到幕墙
            Dim hostEle As Element = Nothing
            ' The host is taken only from family instances and openings; other element types keep
            ' a Nothing host.
            If TypeOf element Is FamilyInstance Then
                hostEle = CType(element, FamilyInstance).Host
            ElseIf TypeOf element Is Opening Then
                hostEle = CType(element, Opening).Host
            End If

            ' Hostless elements pass on only if they are walls themselves.
            If hostEle Is Nothing AndAlso TypeOf element IsNot Wall Then Continue For
            ' Only elements whose component class name is "墙柔性面板" go on to be measured.
            If GetComponentClassName(element, m_doc, "照明配置") <> "墙柔性面板" Then Continue For
            '倒角面板深度可以通过装饰类型-->面板深度-->面板厚度中获取
            Dim MCDDepth As Double = 0.0                                                                    '面板深度，倒角面板厚度
            Dim MCDThickness As String = "0"                                                                '面板厚度
            MCDThickness = GetProperValue(element.Document.GetElement(element.GetTypeId), element.Document,
                                               "倒角面板厚度")       'OMS给出的是模块 面板形式 面板档次 倒角面板厚度
            ' A missing or non-numeric thickness leaves MCDDepth at 0, so any side length found
            ' still gets recorded but adds nothing to mlcSideArea.
            If MCDThickness IsNot Nothing AndAlso IsNumeric(MCDThickness) Then
                MCDDepth = MCDThickness                                                                 '因为倒角面板厚度的单位是米 所以此处无需在除以1000
            End If

            Dim FH As Integer = 0                               '饰面高度
            Dim MCDUpheight As Integer = 0                      '倒角面板上标高
            Dim MCDDownHeight As Integer = 0              '倒角面板下标高
            ' Fills the panel's upper and lower elevations, which both IsCross checks below depend
            ' on.
            GetMCDRealUDHeight(m_doc, element, MCDUpheight, MCDDownHeight)

            ' With isWQM the panel must also overlap the wall's own absolute height range before
            ' the decoration range is checked.
            If isWQM Then
                Dim FXXupheight As Integer = 0                      '放线线上标高
                Dim FXXdownHeight As Integer = 0                    '放线线下标高
                GetWallAbsoluteUDHeight(wall.Document, wall, FXXupheight, FXXdownHeight)
                If Not IsCross(FXXupheight, FXXdownHeight, MCDUpheight, MCDDownHeight) Then
                    Continue For
                End If
            End If
            If Not IsCross(curDecoUpheight, curDecoDownheight, MCDUpheight, MCDDownHeight, FH) Then Continue For


            ' The plan outline is built in a different way for walls, openings and all other
            ' elements.
            Dim MCDGraphy As GraphicsBlock = Nothing
            If TypeOf element Is Wall Then          '直接用不修改侧面造型后 实际的墙体进行取CADObj，获取侧面面积
                MCDGraphy = GetLocationGraphy(m_doc, m_app, element)
            ElseIf TypeOf element Is Opening Then
                MCDGraphy = ConstructHoleLocation(m_doc, element)
            Else
                MCDGraphy = ConstructDoorWindowLocation(m_doc, element)
            End If

            ' The intersection with crossObj only acts as a filter: panels whose outline does not
            ' meet the crossing region are skipped, and the result is not used afterwards.
            Dim crosspartobj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(MCDGraphy, crossObj)
            If crosspartobj Is Nothing Then Continue For

            '2-1-1 先求倒角面积  面积为装饰线条的封闭区域面积，长为该区域的所有圆弧长度之和，高度=倒角面板的深度，长*高=侧面面积

            Dim mcdBoundary As Collection                                                       '获取构件的倒角边界
            ' Openings hosted on a Wall get a boundary sized by that wall's width; every other
            ' case reads the element's line and arc boundary directly.
            If TypeOf (element) Is Autodesk.Revit.DB.Opening Then
                If TypeOf wall Is Wall Then
                    mcdBoundary = CalcGeometry3D.GetOpeningBoundary(element, CType(wall, Wall).Width)
                Else
                    mcdBoundary = CalcGeometry3D.GetAppointLineArc(m_app, element, True)
                End If
            Else
                mcdBoundary = CalcGeometry3D.GetAppointLineArc(m_app, element, True)
            End If
            '过滤掉起始点重叠的倒角边界
            CalcGeometry3D.FilterLineArc(mcdBoundary, wall)
            Dim mcdDoorWindowCloseCurve As Collection
            ' Built from the filtered boundary; when present it is the only loop used below for
            ' panels that have a boundary.
            mcdDoorWindowCloseCurve = CalcGeometry3D.GetDoorWindowCloseCurve(mcdBoundary)   '如果柔性面板表面有门窗线条，则生成门窗区域的边界
            '定义记录墙面构件造型的数组
            Dim mlcAreaCurveArray As New CurveArrArray
            '没有倒角边界则使用柔性面板生成的面层造型进行取整体边界，如果有门窗区域，则提取门窗区域的边界
            If mcdBoundary Is Nothing OrElse mcdBoundary.Count = 0 Then
                If TypeOf (element) Is Wall Then
                    If CType(m_doc.GetElement(element.GetTypeId), WallType).Kind = WallKind.Curtain Then
                        Dim mlcCurtainCellList As List(Of CurtainCell) = CType(element, Wall).CurtainGrid.GetCurtainCells()
                        If mlcCurtainCellList IsNot Nothing AndAlso mlcCurtainCellList.Count > 0 Then
                            For Each mlcCurtainGrid As CurtainCell In mlcCurtainCellList
                                ' A cell whose loops cannot be read is skipped silently, and the
                                ' remaining cells are still collected.
                                Try
                                    For Each curve As CurveArray In mlcCurtainGrid.CurveLoops
                                        mlcAreaCurveArray.Append(curve)
                                    Next
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                    End If
                End If
            Else
                If mcdDoorWindowCloseCurve IsNot Nothing AndAlso mcdDoorWindowCloseCurve.Count > 0 Then

                    ' All closed curves go into one CurveArray, so they are treated as a single
                    ' loop below.
                    Dim closeCurveArry As New CurveArray()
                    For Each curve As Curve In mcdDoorWindowCloseCurve
                        closeCurveArry.Append(curve)
                    Next
                    mlcAreaCurveArray.Append(closeCurveArry)
                End If
            End If

            Dim overMLCObjArr As GraphicsBlock() = Nothing, notOverMLCObjArr As GraphicsBlock() = Nothing

            '通过上面代码，记录墙面住造型的数组已经获取，并对该数组中的CURVEARRAY里面的CURVE再变换，获取侧面造型面和面层面造型面，先求出侧面的面积，在求面层面积，
            '求面层面积时，计算出侧面面积竖直方向的距离，传递到面层面造型即变成了面层造型，通过两个方向的距离来区分面层面造型，
            '向后方向为面层面造型

            If TypeOf CType(decorate.Location, LocationCurve).Curve Is Line Then


                Dim mlcAreaTranformArea As Double = 0.0, mlcSideAreaTranformArea As Double = 0.0
                For Each mlcCurveArray As CurveArray In mlcAreaCurveArray
                    ' The distance from the loop's first start point to the wall face sets how far
                    ' the loop is shifted.
                    Dim offset As Double = CalcPointToFaceDistance(mlcCurveArray.Item(0).GetEndPoint(0), wallFace)

                    ' The face normal is sampled at the centre of its UV range. Two opposite
                    ' copies of the loop are made because the sign of the distance is not known in
                    ' advance.
                    Dim sideDirectionVector As XYZ = wallFace.ComputeNormal(New UV(0.5, 0.5)) * offset                                              '法线方向乘以偏移距离
                    Dim mlcDirectionVector As XYZ = sideDirectionVector.Negate                                              '面层面方向的向量，与侧面向量相反


                    '定义变换，把构件平移到柔性面板表面（实际已经到倒角面板上了），通过移动侧面的距离，再重新计算得到一个倒角面板上的面层造型面
                    Dim CADTranformFACESide As Transform = Transform.CreateTranslation(sideDirectionVector)                                              '定义侧面变换
                    Dim CADTranformFACEMLC As Transform = Transform.CreateTranslation(mlcDirectionVector)                                              '定义面层面变换
                    Dim TranformCurveArray As New CurveArray
                    Dim mlcTranformCurveArray As New CurveArray
                    For Each curve As Curve In mlcCurveArray                 '面层与侧面的造型都已经获取出来了，而且方向相反，基于选择的墙面造型集合中的包括面层和侧面，在得到的WallSideCADObj中偏移即为所求的面层面积
                        TranformCurveArray.Append(curve.CreateTransformed(CADTranformFACESide))
                        mlcTranformCurveArray.Append(curve.CreateTransformed(CADTranformFACEMLC))
                    Next
                    Dim mlcAreaCurveCADObj As GraphicsBlock = Nothing
                    ' The copy that lands on the face is used. For example, a loop 18 units off
                    ' the face: moving it by normal*18 either lands on the face or ends 36 units
                    ' away, and in the second case the −normal copy is taken instead.
                    If CalcPointToFaceDistance(TranformCurveArray.Item(0).GetEndPoint(0), wallFace) < PRECISION Then
                        mlcAreaCurveCADObj = CalcGeometry3D.Transform3DTo2DGraphy(TranformCurveArray, minP, maxP, vRow, vMin, vMax)
                    Else
                        mlcAreaCurveCADObj = CalcGeometry3D.Transform3DTo2DGraphy(mlcTranformCurveArray, minP, maxP, vRow, vMin, vMax)
                    End If

                    If mlcAreaCurveCADObj Is Nothing Then Continue For                       '在此先把最后的面层面积给出计算
                    '封闭造型求面积
                    GraphicsMathLib.OverlayClass.GetOverGraphy(CadObj, wallSideCADObj, mlcAreaCurveCADObj, overMLCObjArr)    '得到墙面防护施工面积
                    If Not overMLCObjArr Is Nothing Then
                        For Each block As GraphicsBlock In overMLCObjArr
                            mlcAreaTranformArea = mlcAreaTranformArea + block.CalcArea
                        Next
                    End If
                    '没有封闭造型求长度
                    GraphicsMathLib.OverlayClass.GetNotOverObj1Line(CadObj, mlcAreaCurveCADObj, wallSideCADObj, notOverMLCObjArr) '得到不封闭的线段造型
                    If Not notOverMLCObjArr Is Nothing Then                              '通过上一行计算出的线计算其面积，再减掉倒角的面积，即为防护施工面积
                        For Each block As GraphicsBlock In notOverMLCObjArr
                            '因为最后的面层面积是一个面积单位，而侧面面积是一个长度单位，不能直接相加减，因此现在通过一个倒角面板厚度把长度单位变成面积单位
                            mlcSideAreaTranformArea = mlcSideAreaTranformArea + block.CalcLen
                        Next                                                                  '通过上一行计算出的线计算其面积，为侧面的面积
                    End If
                Next
                ' Formula terms are written in square metres (raw ÷1000 ÷1000), while mlcArea
                ' keeps the raw sum. For example, 2,500,000 gives the term "2.5+".
                If mlcAreaTranformArea > 0 Then
                    mlcAreaFormula = mlcAreaFormula & CTDbl(mlcAreaTranformArea / 1000 / 1000) & "+"
                    mlcArea = mlcArea + mlcAreaTranformArea
                    ' A panel is marked as done only once it has produced area or side length.
                    ' Panels that produced nothing stay unmarked and can be tried again by later
                    ' calls.
                    If QM3DCheckIdClass.colMCD.Contains(element.Id.IntegerValue.ToString) = False Then
                        QM3DCheckIdClass.colMCD.Add(element.Id.IntegerValue, element.Id.IntegerValue.ToString)
                    End If

                End If
                If mlcSideAreaTranformArea > 0 Then
                    ' Side area is length × panel thickness. For example, a length of 3000 with
                    ' MCDDepth 18 writes "3*0.018+" and adds 54000 to mlcSideArea.
                    mlcSideAreaFormula = mlcSideAreaFormula & CTDbl(mlcSideAreaTranformArea / 1000) & "*" & CTDbl(MCDDepth / 1000) & "+"
                    mlcSideArea = mlcSideArea + mlcSideAreaTranformArea * MCDDepth
                    ' Exactly four entries go in per contributing panel, in a fixed order: wall
                    ' width, panel thickness, side length, element id. Readers index the
                    ' collection in groups of four on that basis.
                    mlcParam.Add(depth)
                    mlcParam.Add(MCDDepth)
                    mlcParam.Add(mlcSideAreaTranformArea)
                    mlcParam.Add(element.Id.IntegerValue)

                    If QM3DCheckIdClass.colMCD.Contains(element.Id.IntegerValue.ToString) = False Then
                        QM3DCheckIdClass.colMCD.Add(element.Id.IntegerValue, element.Id.IntegerValue.ToString)
                    End If
                End If

            Else
                '定义变换，把构件平移到柔性面板表面（即为倒角面板表面），通过移动侧面的距离，再重新计算得到一个倒角面板上的面层造型面
                '通过两个方向的距离来区分面层面造型，向后方向为面层面造型
                '定义记录墙面构件造型的数组

                Dim mlcAreaCurveCADObj As List(Of GraphicsBlock) = Nothing
                ' For curved paths the whole loop array is projected at once and yields one 2D
                ' block per loop. With no offset step, the loops keep their original positions.
                mlcAreaCurveCADObj = CalcGeometry3D.Transform3DTo2DGraphy(mlcAreaCurveArray, minP, maxP, vRow, vMin, vMax)

                If mlcAreaCurveCADObj Is Nothing OrElse mlcAreaCurveCADObj.Count = 0 Then Continue For                       '在此先把最后的面层面积给出计算
                '通过以上代码已经获取到立法的面层面造型即mlcAreaCurveCADObj的集合
                Dim mlcAreaTranformArea As Double = 0.0, mlcSideAreaTranformArea As Double = 0.0
                ' Each projected block is overlaid against the wall face on its own, and its areas
                ' and lengths add into the same two totals.
                For Each mlcAreaCurveCADObjItem As GraphicsBlock In mlcAreaCurveCADObj                '此造型面与原始的柔性面板不在一个平面，是在倒角面板上的面层造型
                    If mlcAreaCurveCADObjItem Is Nothing Then Continue For
                    '封闭造型求面积
                    GraphicsMathLib.OverlayClass.GetOverGraphy(CadObj, wallSideCADObj, mlcAreaCurveCADObjItem, overMLCObjArr)  '得到墙面防护施工面积
                    If Not overMLCObjArr Is Nothing Then
                        For Each block As GraphicsBlock In overMLCObjArr
                            mlcAreaTranformArea = mlcAreaTranformArea + block.CalcArea
                        Next
                    End If
                    '没有封闭造型求长度
                    GraphicsMathLib.OverlayClass.GetNotOverObj1Line(CadObj, mlcAreaCurveCADObjItem, wallSideCADObj, notOverMLCObjArr) '得到不封闭的线段造型
                    If Not notOverMLCObjArr Is Nothing Then '通过上一行计算出的线计算其面积，再减掉倒角的面积，即为防护施工面积
                        For Each block As GraphicsBlock In notOverMLCObjArr
                            '因为最后的面层面积是一个面积单位，而侧面面积是一个长度单位，不能直接相加减，因此现在通过一个倒角面板厚度把长度单位变成面积单位
                            mlcSideAreaTranformArea = mlcSideAreaTranformArea + block.CalcLen
                        Next                                                   '通过上一行计算出的线计算其面积，为侧面的面积
                    End If
                Next
                '以上代码已经获取了侧面积的面积值，下行代码就是求最后所要的结果
                If mlcAreaTranformArea > 0 Then                                 '因为此面积是一个整理的值
                    ' The units and formula handling match the straight-path branch.
                    mlcAreaFormula = mlcAreaFormula & CTDbl(mlcAreaTranformArea / 1000 / 1000) & "+"
                    mlcArea = mlcArea + mlcAreaTranformArea
                    If QM3DCheckIdClass.colMCD.Contains(element.Id.IntegerValue.ToString) = False Then
                        QM3DCheckIdClass.colMCD.Add(element.Id.IntegerValue, element.Id.IntegerValue.ToString)
                    End If
                End If
                ' The side-area and mlcParam bookkeeping matches the straight-path branch, four
                ' entries per panel.
                If mlcSideAreaTranformArea > 0 Then
                    mlcSideAreaFormula = mlcSideAreaFormula & CTDbl(mlcSideAreaTranformArea / 1000) & "*" & CTDbl(MCDDepth / 1000) & "+"
                    mlcSideArea = mlcSideArea + mlcSideAreaTranformArea * MCDDepth
                    mlcParam.Add(depth)
                    mlcParam.Add(MCDDepth)
                    mlcParam.Add(mlcSideAreaTranformArea)
                    mlcParam.Add(element.Id.IntegerValue)

                    If QM3DCheckIdClass.colMCD.Contains(element.Id.IntegerValue.ToString) = False Then
                        QM3DCheckIdClass.colMCD.Add(element.Id.IntegerValue, element.Id.IntegerValue.ToString)
                    End If
                End If
            End If
        Next

        ' Removes the trailing "+" left by the last term, so "2.5+1.2+" becomes "2.5+1.2". An
        ' empty formula stays empty.
        If mlcAreaFormula.Length > 0 Then mlcAreaFormula = mlcAreaFormula.Substring(0, mlcAreaFormula.Length - 1) Else mlcAreaFormula = String.Empty
        If mlcSideAreaFormula.Length > 0 Then mlcSideAreaFormula = mlcSideAreaFormula.Substring(0, mlcSideAreaFormula.Length - 1) Else mlcSideAreaFormula = String.Empty
        ' Returns the raw summed finish area; the side area reaches the caller only through
        ' mlcSideArea.
        Return mlcArea
    End Function

#End Region

End Class
