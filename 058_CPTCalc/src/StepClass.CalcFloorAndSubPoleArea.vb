' Computes quantity-takeoff values for Revit slabs and stairs: a slab's area and solid volume,
' each stair run's dimensions, and the areas where poles, walls and ramps overlap a stair.
' CalcFloor turns the current element's geometry into CalcResult items keyed by class name and
' passes them to the rule-based result routines. GetStairsRunParam flattens every run's values
' into one positional Collection. SubPoleArea and GetPoleWallOverArea first test absolute height
' ranges with IsCross and then overlay plan graphics, so an element must overlap in height before
' its outline is considered. Revit feet are turned into millimetres with 304.8 and cubic feet into
' cubic metres with 0.3048³, and all methods read the shared instance state curEle, curGraphy and
' m_doc.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports BaseControlLib
Imports CadLib
Imports CommonLib
Imports ComponentLib
Imports CptLib
Imports ElevationLib
Imports Graphics2DLib
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports RevitLib

'楼梯计算基类
Partial Public Class StepClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 楼板
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcFloor()
        '计算体积
        Dim Solids As List(Of Solid) = CalcGeometry3D.GetSolids(Me.curEle, False, ViewDetailLevel.Fine)
        '板体积
        Dim FloorVolume As Double = Intersect.GetUnionSolid(Solids).Volume * 0.3048 * 0.3048 * 0.3048
        '计算面积
        Dim JMCJDes As String = ""
        ' FloorVolume above is the volume of the union of all fine-detail solids, so solids that
        ' overlap are counted once; the factor converts cubic feet to cubic metres, e.g. 10 ft³
        ' gives about 0.283 m³.
        Dim JMCJValue As Double = 0
        ' CalcArea fills the area description and value by reference from curGraphy; an empty
        ' description later makes the formula be built from a prefix plus the number.
        Me.CalcArea(curGraphy, JMCJDes, JMCJValue)

        Dim TQDLevel As Integer = -1
        Dim TQDOrder As Integer = -1
        Dim TQDMaterial As String = String.Empty
        Dim TQDClassName As String = ""
        ' GetTQD fills these four values by reference; if it leaves any unset,
        ' AddTQDCharacteristic receives the -1 or empty defaults.
        GetTQD(Me.curEle, "", TQDLevel, TQDOrder, TQDMaterial, TQDClassName)
        Dim isMsMaterial As Boolean = IsMs(TQDMaterial)
        ' The class names of the current type drive the loop below; only K13.G6 (area) and K13.G4
        ' (volume) produce result items, and any other name adds nothing.
        Dim collClassName As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)

        Dim collItemResult1 As New Collection
        Dim collItemResult2 As New Collection '去除重合部分的

        Dim comName As String = ElevationLib.MemoryProperDataClass.CurType
        Dim curClassName As String = String.Empty
        Dim curCharacteristic As String = ""
        ' The characteristic string is built by appending in this order: element data, TQD data,
        ' the type's K13.G7 component code, then annotations; the same string is put on every
        ' item.
        AddCharacteristic(Me.curEle, curCharacteristic)
        AddTQDCharacteristic(TQDLevel, TQDOrder, isMsMaterial, TQDClassName, curCharacteristic)
        ' The component code is read from the element's type, not from the instance.
        Dim strComponentCode As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(Me.curEle.GetTypeId), K13.G7, m_doc)
        AddCharacteristic(K13.G7, strComponentCode, curCharacteristic)
        AddAnnotation(Me.curEle, curCharacteristic)

        For Each className As String In collClassName
            Dim tmpItem1 As New CptLib.CalcResult
            tmpItem1.characteristic = curCharacteristic
            tmpItem1.remark = GetRemark(Me.curEle, curValue.cptClass, className)
            Dim tmpItem2 As New CptLib.CalcResult
            tmpItem2.characteristic = curCharacteristic
            tmpItem2.remark = GetRemark(Me.curEle, curValue.cptClass, className)

            Dim collCheck As New Collection
            If className = K13.G6 Then
                ' In VB a String compared with Nothing is compared as "", so both tests check for
                ' an empty description; in that case the formula becomes the prefix followed by
                ' the formatted area.
                If JMCJDes = "" OrElse JMCJDes = Nothing Then
                    tmpItem1.formula = K13.E258 & CTDbl(JMCJValue)
                    tmpItem1.result = JMCJValue
                Else
                    tmpItem1.formula = JMCJDes
                    tmpItem1.result = JMCJValue
                End If

                GetDedectionsCheckContent(Me.curEle, collCheck, ElevationLib.MemoryProperDataClass.CurType, className, tmpItem1)
                ' Both collections are keyed by class name, so a class name that appears twice in
                ' collClassName would make Add throw.
                collItemResult1.Add(tmpItem1, className)
                collItemResult2.Add(tmpItem1, className)
            ElseIf className = K13.G4 Then
                tmpItem1.formula = K13.E324 & CTDbl(FloorVolume)
                tmpItem1.result = FloorVolume
                GetDedectionsCheckContent(Me.curEle, collCheck, ElevationLib.MemoryProperDataClass.CurType, className, tmpItem1)
                collItemResult1.Add(tmpItem1, className)
                collItemResult2.Add(tmpItem1, className)
            End If
        Next

        ' Runs only under isQDDERule and in this order: the first collection is evaluated in ZDYDE
        ' mode, the second in ZDYQD mode, GetQDResult combines the two, and GetEnterpriseResult
        ' uses the second.
        If isQDDERule Then
            GetItemResult(collItemResult1, Mode.ZDYDE)
            GetItemResult(collItemResult2, Mode.ZDYQD)
            GetQDResult(collItemResult1, collItemResult2)
            GetEnterpriseResult(collItemResult2)
        End If
    End Sub
    ''' <summary>
    ''' 楼梯段
    ''' </summary>
    ''' <param name="stair"></param>
    ''' <param name="colCrossWall"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetStairsRunParam(stair As Stairs, ByVal colCrossWall As Collection) As Collection
        ' Holds eight values per run in a fixed order: path length, width, total height, lower
        ' landing width, riser count, matching wall count, width again, thickness; callers read by
        ' position, so run k starts at index 8*(k-1)+1. If stair is Nothing the TypeOf test fails
        ' and an empty collection is returned.
        Dim stairsParam As New Collection
        '楼梯段 
        If TypeOf stair Is Stairs Then   '新版 098_TCH_新建楼梯
            Dim stairsRuns As List(Of ElementId) = stair.GetStairsRuns
            ' With no runs the result is Nothing rather than an empty collection, so callers must
            ' test for Nothing.
            If stairsRuns Is Nothing OrElse stairsRuns.Count = 0 Then
                stairsParam = Nothing
                Return stairsParam
            End If
            For Each ElementId As ElementId In stairsRuns
                Dim runElem As StairsRun = TryCast(m_doc.GetElement(ElementId), StairsRun)
                ' 304.8 turns feet into millimetres, e.g. 3.937 ft becomes about 1200 mm.
                Dim width As Double = runElem.ActualRunWidth * 304.8   '楼梯宽度
                ' Assigning a Double to an Integer rounds to the nearest whole millimetre, with
                ' halves going to the even number.
                Dim koujiao As Integer = RevitVersionClass.GetElemParameter(runElem, K13.G3A).AsDouble * 304.8 '楼梯入口口角
                Dim runPath As CurveLoop = runElem.GetStairsPath
                '计算台阶长度
                Dim TaijieLength As Double = 0
                Dim PAreaObj As CadLib.GraphicsBlock = Nothing
                If Not runPath Is Nothing Then
                    ' Each path curve adds its length in millimetres; only Line and Arc pieces are
                    ' also passed to GetGraphyByObjCol to build PAreaObj, which the wall test
                    ' below uses, so other curve types add only length.
                    Dim iter As CurveLoopIterator = runPath.GetCurveLoopIterator()
                    While iter.MoveNext()

                        TaijieLength += iter.Current.ApproximateLength * 304.8
                        If TypeOf iter.Current Is Line Then
                            Graphics2D.GetGraphyByObjCol(New Collection From {{CType(iter.Current, Line), Nothing, Nothing, Nothing}}, PAreaObj)
                        ElseIf TypeOf iter.Current Is Arc Then
                            Graphics2D.GetGraphyByObjCol(New Collection From {{CType(iter.Current, Arc), Nothing, Nothing, Nothing}}, PAreaObj)
                        End If
                    End While
                End If
                stairsParam.Add(TaijieLength)
                stairsParam.Add(width)
                ' Height and landing width are rounded to whole millimetres by the Integer
                ' assignment.
                Dim height As Integer = RevitVersionClass.GetElemParameter(runElem, K13.G3B).AsDouble * 304.8 '总高度
                Dim pingtai As Integer = RevitVersionClass.GetElemParameter(runElem, K13.G3C).AsDouble * 304.8 '下部平台宽度

                ' The riser count comes from the parameter's display string and is converted to
                ' Integer implicitly; a string that is not a number throws InvalidCastException.
                Dim geLuLevel As Integer = RevitVersionClass.GetElemParameter(runElem, K13.G3D).AsValueString    '梯段的梯级高数
                Dim collLeftSup As List(Of ElementId) = runElem.GetLeftSupports
                Dim collRightSup As List(Of ElementId) = runElem.GetRightSupports
                '左右穿越墙柱,在leftside和rightside寻找交点(碰撞检查)
                Dim wallWidth As Integer = 0
                ' Counts crossing shear walls whose centreline runs parallel to the run path and
                ' lies beside the run: the distance from the wall's start point to the path line
                ' must equal half the wall thickness plus half the run width, within 10 mm.
                If colCrossWall IsNot Nothing AndAlso colCrossWall.Count > 0 Then
                    For Each curElement As Element In colCrossWall
                        If TypeOf curElement Is Wall Then
                            ' Walls on a different level from the run are skipped.
                            If Not Elevation.GetElementElevationID(m_doc, curElement).IntegerValue = Elevation.GetElementElevationID(m_doc, runElem).IntegerValue Then
                                Continue For
                            End If
                            MemoryProperDataClass.GetComponentClassName(curElement, m_doc, K13.G41)
                            If IsTWall(curElement) OrElse IsQWall(curElement) Then
                                '剪力墙 
                                Dim wallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, curElement) '墙厚
                                Dim wallMidGraphy As CadLib.GraphicsBlock = GetWallMidlineObj(curElement) '墙中心线
                                Dim wallBegPt As New PointDouble
                                Dim wallEndPt As New PointDouble
                                wallMidGraphy.GetBegEndPoint(wallBegPt, wallEndPt)
                                If PAreaObj IsNot Nothing Then
                                    If LayerObjectClass.IsParallelObj(PAreaObj, wallMidGraphy) Then
                                        Dim headPt As New PointDouble
                                        Dim tailptt As New PointDouble
                                        PAreaObj.GetBegEndPoint(headPt, tailptt)
                                        Dim pt2line As Double = ComponentMath.GetPtToLine(headPt, tailptt, wallBegPt)
                                        ' Example: width 1200 and thickness 200 give an expected
                                        ' distance of 700; a measured 705 differs by 5 and counts,
                                        ' while 715 differs by 15 and does not.
                                        If Math.Abs(wallPly / 2 + width / 2 - pt2line) < 10 Then
                                            wallWidth += 1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                Dim louti As Double = 0 '楼梯厚度
                ' Thickness is taken from the run's type parameter named K13.G3E; with no match it
                ' stays 0, and with several matches the last one wins.
                For Each paramer As Parameter In m_doc.GetElement(runElem.GetTypeId).Parameters
                    If paramer.Definition.Name = K13.G3E Then
                        louti = paramer.AsDouble * 304.8
                    End If
                Next
                ' These appends must keep this order after path length and width, because
                ' consumers read the values by position.
                stairsParam.Add(height)
                stairsParam.Add(pingtai)
                stairsParam.Add(geLuLevel)
                stairsParam.Add(wallWidth)
                stairsParam.Add(width)
                stairsParam.Add(louti)
            Next
        End If
        Return stairsParam
    End Function
    ''' <summary>
    ''' 实体楼梯的面层如果有底面部分则计算底面否则计算实体区域的调用这个方法,
    ''' 线画楼梯计算在线画楼梯计算中实现,因为要计算面层和小样两部分
    ''' </summary>
    ''' <param name="colCrossPole">与参考组件相交的柱</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SubPoleArea(colCrossPole As Collection, colCrossRampWay As Collection, stepElem As Element, lowestGraphy As GraphicsBlock, ByRef rampwayArea As Double, ByRef col3DCheckId As Collection) As Double
        ' Returns 0 when there is no stair outline, or when there are neither poles nor ramps to
        ' test.
        If lowestGraphy Is Nothing Then Return 0
        If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) _
            AndAlso (colCrossRampWay Is Nothing OrElse colCrossRampWay.Count = 0) Then Return 0
        Dim refElemAbsBgHeight As Double = 0
        Dim refElemAbsEdHeight As Double = 0
        ' The stair's absolute bottom and top elevations are read once and used for every height
        ' test below.
        MemoryProperDataClass.GetComponentElevation(m_doc, stepElem, refElemAbsBgHeight, refElemAbsEdHeight)   '获取绝对碰撞高度
        '组件相交的柱碰撞检查
        Dim sum As Double = 0
        Dim absLayerGraphy As New Collection '绝对标高相交的图形
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            For Each curElement As Element In colCrossPole
                Dim poleBgHeight As Double = 0
                Dim poleEdHeight As Double = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curElement, poleBgHeight, poleEdHeight)
                Dim interHeight As Integer = 0
                ' Heights are rounded with CInt before the range test; the overlap height IsCross
                ' returns is not used here.
                Dim crossed As Boolean = IsCross(CInt(refElemAbsBgHeight), CInt(refElemAbsEdHeight), CInt(poleBgHeight), CInt(poleEdHeight), interHeight)
                If crossed Then
                    Dim jzgraphy As CadLib.GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curElement, jzgraphy)
                    If Not jzgraphy Is Nothing Then
                        ' Only poles whose plan graphic overlaps the stair's lowest outline are
                        ' kept for the overlap removal.
                        If OverlayClass.IsOverGraphy1(jzgraphy, lowestGraphy) Then
                            Dim tmpUnit As New CptLib.OverObjClass
                            tmpUnit.obj = jzgraphy
                            tmpUnit.id = curElement.Id.IntegerValue
                            ' The pole's begin height is stored as upHeight and its end height as
                            ' downHeight, the same way as for the stair and ramps below.
                            tmpUnit.upHeight = poleBgHeight
                            tmpUnit.downHeight = poleEdHeight
                            absLayerGraphy.Add(tmpUnit)
                        End If
                    End If
                End If
            Next
        End If

        If colCrossRampWay IsNot Nothing AndAlso colCrossRampWay.Count > 0 Then
            For Each rampElem As Element In colCrossRampWay
                Dim rampWayBgHeight As Double = 0
                Dim rampWayEdHeight As Double = 0
                MemoryProperDataClass.GetComponentElevation(m_doc, rampElem, rampWayBgHeight, rampWayEdHeight)

                Dim interHeight As Integer = 0
                Dim crossed As Boolean = IsCross(CInt(refElemAbsBgHeight), CInt(refElemAbsEdHeight), CInt(rampWayBgHeight), CInt(rampWayEdHeight), interHeight)
                If crossed Then
                    Dim jzgraphy As GraphicsBlock = Nothing
                    ' Ramps that are not Floor elements get their outline from RampwayClass; Floor
                    ' elements use their bottom area outline.
                    If TypeOf rampElem IsNot Floor Then
                        Dim rampClass As New RampwayClass
                        jzgraphy = rampClass.GetRampsParam(rampElem, False)
                        ' In single-component mode the UI selection is set back to the current
                        ' element after the ramp outline is built.
                        If IsSingleComponentCalc Then
                            RevitVersionClass.SetSelectElemId(m_uiApp.ActiveUIDocument, Me.curEle.Id)
                        End If
                    Else
                        jzgraphy = GetBoardBottomAreaObj(rampElem)
                    End If

                    If Not jzgraphy Is Nothing Then   '楼板下部的面积
                        If OverlayClass.IsOverGraphy1(jzgraphy, lowestGraphy) Then
                            Dim tmpUnit As New CptLib.OverObjClass
                            tmpUnit.obj = jzgraphy
                            tmpUnit.id = rampElem.Id.IntegerValue
                            tmpUnit.upHeight = rampWayBgHeight
                            tmpUnit.downHeight = rampWayEdHeight
                            absLayerGraphy.Add(tmpUnit)
                        End If
                    End If
                End If
            Next
        End If
        '获取楼梯体中心线 
        Dim sgDat As New OverObjClass
        ' The stair outline is the reference against which the collected pole and ramp graphics
        ' have their overlaps removed.
        sgDat.obj = lowestGraphy
        sgDat.id = Me.curEle.Id.IntegerValue
        sgDat.upHeight = refElemAbsBgHeight
        sgDat.downHeight = refElemAbsEdHeight
        '相交图形去重复'
        Dim collFinalObjDat As Collection = Nothing

        '按照dde输出方式
        Dim ddeOrder As New Collection
        ' Each class name is keyed by itself and passed in this order to GetOverObjWithoutRepeat.
        ddeOrder.Add(K13.B7, K13.B7)
        ddeOrder.Add(K13.B11, K13.B11)
        ddeOrder.Add(K13.B10, K13.B10)   '切削砖和实心砖
        ddeOrder.Add(K13.B22, K13.B22)
        GetOverObjWithoutRepeat(sgDat, ddeOrder, Nothing, absLayerGraphy, collFinalObjDat)
        If collFinalObjDat IsNot Nothing AndAlso collFinalObjDat.Count > 0 Then
            ' 计算柱面积 
            Dim coldatCount As Integer = collFinalObjDat.Count
            ' Areas are split by the class of each remaining element: K13.B7, K13.B11 and K13.B10
            ' go into the returned sum, K13.G15 goes into rampwayArea, and others, including
            ' K13.B22, add no area.
            For i As Integer = 1 To coldatCount
                Dim DatUnitjzdat As OverObjClass = collFinalObjDat.Item(i)
                If IsDBNull(DatUnitjzdat.id) Then
                    Continue For
                End If
                ' Entries with id 0 have no element to look up and are skipped.
                If DatUnitjzdat.id = 0 Then
                    Continue For
                End If
                Dim compClassName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(DatUnitjzdat.id)), m_doc, K13.G41)
                If compClassName = K13.B7 OrElse compClassName = K13.B11 OrElse compClassName = K13.B10 Then
                    sum += DatUnitjzdat.obj.CalcArea
                ElseIf compClassName = K13.G15 Then
                    ' rampwayArea is added to the caller's value and is never reset here.
                    rampwayArea += DatUnitjzdat.obj.CalcArea
                End If
                ' The Contains check avoids a duplicate-key error on Add; col3DCheckId must not be
                ' Nothing whenever overlaps remain.
                If Not col3DCheckId.Contains(DatUnitjzdat.id.ToString) Then
                    col3DCheckId.Add(DatUnitjzdat.id, DatUnitjzdat.id.ToString)
                End If
            Next
        End If
        Return sum
    End Function
    ''' <summary>
    '''  墙个数多于1个的情况不能合并，暂不考虑，  对于折板楼梯要完美解决计算问题需要实现布尔运算
    ''' </summary>
    ''' <param name="colCrossWall"></param>
    ''' <param name="colCrossPole"></param>
    ''' <param name="stepElem"></param>
    ''' <param name="leftSideParam"></param>
    ''' <param name="rightSideParam"></param>
    ''' <param name="poleArea"></param>
    ''' <param name="wallArea"></param>
    ''' <remarks></remarks>
    Private Sub GetPoleWallOverArea(colCrossWall As Collection, colCrossPole As Collection, stepElem As Element, leftSideParam As Collection, rightSideParam As Collection, ByRef poleArea As Double, ByRef wallArea As Double)
        ' Each side collection is a flat list of triples (graphic, height, height) read with Step
        ' 3; every crossing adds overlap length times shared height to poleArea or wallArea, which
        ' are added to and never reset, and elements are added independently of one another.
        Dim collResultObj As New Collection

        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            For Each curElement As Element In colCrossPole
                Dim jzgraphy As CadLib.GraphicsBlock = Nothing
                ' Poles without a plan graphic are skipped before their heights are read.
                MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curElement, jzgraphy)
                If jzgraphy Is Nothing Then Continue For
                Dim poleBgHeight As Double = 0
                Dim poleEdHeight As Double = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curElement, poleBgHeight, poleEdHeight)
                If Not leftSideParam Is Nothing AndAlso leftSideParam.Count > 0 Then
                    For i As Integer = 1 To leftSideParam.Count Step 3
                        Dim interHeight As Integer = 0
                        ' The pole's end height is passed before its begin height, and interHeight
                        ' receives the shared height used as the multiplier.
                        Dim crossed = IsCross(CInt(poleEdHeight), CInt(poleBgHeight), CInt(leftSideParam(i + 1)), CInt(leftSideParam(i + 2)), interHeight)
                        If Not crossed Then Continue For
                        Dim lineWallObj As CadLib.GraphicsBlock() = Nothing
                        Dim DatUnit As CadLib.GraphicsBlock = leftSideParam(i)
                        ' The left-side graphic is split into line objects; lines parallel to
                        ' curGraphy are skipped, so edges running in that direction add no pole
                        ' area.
                        Dim collAreaObj As Collection = BaseGraphy.TransAreaobjToLineObj(DatUnit)
                        If collAreaObj Is Nothing OrElse collAreaObj.Count = 0 Then Continue For
                        For Each obj As CadLib.GraphicsBlock In collAreaObj
                            If LayerObjectClass.IsParallelObj(obj, curGraphy) Then Continue For
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, obj, jzgraphy, lineWallObj)
                            If lineWallObj Is Nothing Then Continue For
                            For Each DatUnit1 As CadLib.GraphicsBlock In lineWallObj
                                ' Example: an overlapping segment of length 500 with a shared
                                ' height of 300 adds 150000 to poleArea.
                                poleArea += DatUnit1.CalcLen * interHeight
                            Next
                        Next
                    Next
                End If
                If Not rightSideParam Is Nothing AndAlso rightSideParam.Count > 0 Then

                    For i As Integer = 1 To rightSideParam.Count Step 3
                        Dim interHeight As Integer = 0
                        Dim crossed = IsCross(CInt(poleEdHeight), CInt(poleBgHeight), CInt(rightSideParam(i + 1)), CInt(rightSideParam(i + 2)), interHeight)
                        If Not crossed Then Continue For
                        Dim lineWallObj() As cadLib.GraphicsBlock = Nothing
                        ' The right-side graphic is overlaid as a whole, without splitting it into
                        ' lines and without the parallel test used on the left.
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, rightSideParam.Item(i), jzgraphy, lineWallObj)
                        If lineWallObj Is Nothing Then Continue For
                        For Each DatUnit As CadLib.GraphicsBlock In lineWallObj
                            poleArea += DatUnit.CalcLen * interHeight
                        Next
                    Next
                End If
            Next
        End If

        If colCrossWall IsNot Nothing AndAlso colCrossWall.Count > 0 Then
            For Each curElement As Element In colCrossWall
                ' Only walls that pass IsTWall or IsQWall are measured, using the footprint from
                ' ConstructWallAreaObj.
                If IsTWall(curElement) OrElse IsQWall(curElement) Then
                    Dim wallGroundGraphy As CadLib.GraphicsBlock = ConstructWallAreaObj(curElement)
                    If wallGroundGraphy Is Nothing Then Continue For
                    Dim upheight As Integer = 0
                    Dim downheight As Integer = 0
                    ' Wall heights come back as Integers, and downheight is passed first to
                    ' IsCross.
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(curElement.Document, curElement, upheight, downheight)   '获取墙绝对底标高

                    If Not leftSideParam Is Nothing AndAlso leftSideParam.Count > 0 Then
                        For i As Integer = 1 To leftSideParam.Count Step 3
                            Dim interHeight As Integer = 0
                            Dim crossed = IsCross(CInt(downheight), CInt(upheight), CInt(leftSideParam(i + 1)), CInt(leftSideParam(i + 2)), interHeight)
                            If Not crossed Then Continue For
                            Dim lineWallObj As CadLib.GraphicsBlock() = Nothing
                            Dim DatUnit As CadLib.GraphicsBlock = leftSideParam.Item(i)
                            Dim collAreaObj As Collection = BaseGraphy.TransAreaobjToLineObj(DatUnit)
                            If collAreaObj Is Nothing OrElse collAreaObj.Count = 0 Then Continue For
                            For Each obj As CadLib.GraphicsBlock In collAreaObj
                                ' Unlike the pole case, wall lines on the left side are not
                                ' filtered by the parallel test.
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, obj, wallGroundGraphy, lineWallObj)
                                If lineWallObj Is Nothing Then Continue For
                                For Each DatUnit1 As CadLib.GraphicsBlock In lineWallObj
                                    wallArea += DatUnit1.CalcLen * interHeight
                                Next
                            Next
                        Next
                    End If
                    If Not rightSideParam Is Nothing AndAlso rightSideParam.Count > 0 Then
                        For i As Integer = 1 To rightSideParam.Count Step 3
                            Dim interHeight As Integer = 0
                            Dim crossed = IsCross(CInt(downheight), CInt(upheight), CInt(rightSideParam(i + 1)), CInt(rightSideParam(i + 2)), interHeight)
                            If Not crossed Then Continue For
                            Dim lineWallObj() As cadLib.GraphicsBlock = Nothing
                            ' As for poles, the right-side graphic is overlaid whole against the
                            ' wall footprint.
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, rightSideParam.Item(i), wallGroundGraphy, lineWallObj)
                            If lineWallObj Is Nothing Then Continue For
                            For Each DatUnit As CadLib.GraphicsBlock In lineWallObj
                                wallArea += DatUnit.CalcLen * interHeight
                            Next
                        Next
                    End If
                End If
            Next
        End If
    End Sub

End Class
