' Works out the over-height finish area of a wall solid that has already been trimmed at floor and
' ceiling. The height above CGCondition is split into horizontal bands ZJCCondition high, and the
' solid and both face lists are clipped to each band. Each band's area is then found in one of two
' ways: from clipped face areas, or from side lengths times band height. Intersections with trims,
' stairs, boards and similar items are subtracted and window-side area is added. The area is
' multiplied by the band number and added to calcResult. The deduction items gathered in
' deplayInters go to a check step at the end.
Imports System.Data.SqlClient
Imports System.Math
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports Func
Imports GraphicsMathLib
Imports LockClass
Imports RevitAPITool
Imports RevitLib
Imports RevitXLib
Imports RoomClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "切割墙面后计算  对““块被切割的墙面””进行 ““涂料,真石漆,墙纸漆,防水,乳胶漆,特殊工艺（T）墙面””内空计算"

    ''' <summary>特殊-块被切割墙面,计算扣除“块”工程量</summary>
    ''' <param name="curSolid">已与地面,天面裁掉一部分的Solid</param>
    ''' <param name="CGCondition">编制期间,超过设定标高,需要进行超高处理</param>
    ''' <param name="AreaCGCondition">需要超高的面积</param>
    ''' <remarks>断开墙面,查看能计算部分面积</remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcSTWallSplitCGArea(ByVal curSolid As Solid, ByVal zcHeight As Double, ByVal zcUpHeight As Double, ByVal zcDownHeight As Double, ByVal CGCondition As Double,
                             ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedParallel3 As Boolean, ByVal isDedUnparallel As Boolean,
                             ByVal isAddEnd As Boolean, ByVal isDedWallEndGirder As Boolean, ByVal isAddWindowSide As Boolean, ByVal isSubSpecialCpt As Boolean,
                             ByVal wallInterElem As TWallInterElem, ByVal wallSideObjs As Collection, ByVal AreaCGCondition As Double, ByVal colFace As List(Of Face), ByVal colDtFace As List(Of Face),
                             ByVal CGAddFloorMethod As CptLib.CalcMethod, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        '''''计算方式一:部分.部分超高
        Dim GZCHeight As Integer = 0 '超高次数
        ' Filled by every GetTQIntersectArea call across all bands, then passed once to
        ' GetDedectionsCheckContent at the end, so it holds the deduction items of the whole wall.
        Dim deplayInters As New Collection
        ' Every band clips the faces passed in, not the result of an earlier band.
        Dim srcColFace As List(Of Face) = colFace
        Dim srcColDtFace As List(Of Face) = colDtFace
        ' Heights are in millimetres. With no over-height part, no band is computed and only the
        ' final check step runs.
        If zcHeight > CGCondition Then
            ' GZCHeight is only changed through GetAddfloor. If ZJCCondition is not positive, it
            ' stays 0 and the band loop below does not run, so calcResult keeps its earlier
            ' formula and result.
            If ZJCCondition > 0 Then
                calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, GZCHeight) &
                    " 同时计算第二、三层"
                calcResult.characteristic = characteristic & "超高次数" & GZCHeight & "遍"
            End If
            ' Each pass handles one band. Band i starts at zcDownHeight + CGCondition + (i - 1) ×
            ' ZJCCondition.
            For i = 1 To GZCHeight
                Dim downHeight As Double = zcDownHeight + CGCondition + (i - 1) * ZJCCondition
                ' The last band always ends at the top of the solid, so it may be shorter or
                ' taller than ZJCCondition. For example, take zcDownHeight 0, CGCondition 3600,
                ' ZJCCondition 1000, zcUpHeight 5800 and three bands. The bands are 3600–4600,
                ' 4600–5600 and 5600–5800.
                Dim upHeight As Double = If(i = GZCHeight, zcUpHeight, zcDownHeight + CGCondition + i * ZJCCondition)
                ' CInt rounds to the nearest whole millimetre rather than truncating. This height
                ' is used only by the length-based branch and its formula text.
                Dim cgHeight As Integer = CInt(upHeight - downHeight)

                Dim InterMCDArea As Double = 0
                ' CutWithHalfSpace keeps the part of the solid on the side the plane normal points
                ' to. A downward normal at upHeight keeps what lies below the band top. Dividing
                ' by 304.8 turns mm into Revit feet.
                Dim curPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, upHeight / 304.8))
                Dim CutSolid As Solid = BooleanOperationsUtils.CutWithHalfSpace(curSolid, curPlane)
                ' An upward normal at downHeight then keeps what lies above the band bottom.
                ' Together the two cuts leave only the slab of this band.
                Dim upPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, downHeight / 304.8))
                CutSolid = BooleanOperationsUtils.CutWithHalfSpace(CutSolid, upPlane)

                Dim newColFace As New List(Of Face)

                For Each tFace As Face In srcColFace
                    ' The total sums the pieces of every source face. Multiplying
                    ' by 0.3048 squared converts ft² to m².
                    For Each newFace As Face In GetNeedDedctionFace1(tFace, CutSolid)
                        InterMCDArea += newFace.Area * 0.3048 * 0.3048
                        newColFace.Add(newFace)
                    Next
                Next
                ' colFace is replaced by the faces clipped to this band. The next band clips
                ' the faces passed in again.
                colFace = newColFace

                Dim newcolDtFace As New List(Of Face)

                ' The end faces are clipped from the passed-in list for the same reason as
                ' colFace. Each band's end area then covers only that band.
                For Each tFace As Face In srcColDtFace
                    For Each newFace As Face In GetNeedDedctionFace1(tFace, CutSolid)
                        newcolDtFace.Add(newFace)
                    Next
                Next
                colDtFace = newcolDtFace

                Dim formula As String
                Dim cgArea As Double
                ' The length-based Else branch is taken only when the wall is rectangular and
                ' isSubSpecialCpt is set. Every other case uses the clipped face areas.
                If Not isRectWall OrElse (isRectWall AndAlso Not isSubSpecialCpt) Then
                    '计算与踢脚线和门窗洞开口的交接面积
                    Dim interModule As TWallModuleInfo = GetTQIntersectArea(CutSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, colFace,
                                                    isAddEnd, colDtFace, isDedWallEndGirder, wallInterElem, deplayInters, countItem)
                    '窗洞下口面积
                    Dim sideSingleArea As Double = 0
                    ' Window-side area is added only when asked for, and it is measured against
                    ' the band solid, so each band adds only its own share.
                    If isAddWindowSide Then
                        sideSingleArea = GetTWallMCDSideArea(CutSolid, colMCD)
                    End If
                    ' IIf evaluates both of its arguments, so the Sum runs even when isAddEnd is
                    ' False. An empty end-face list sums to 0.
                    Dim interEndArea As Double = IIf(isAddEnd, colDtFace.Sum(Function(p) p.Area) * 0.3048 * 0.3048, 0)
                    ' The end area drops to zero when it is not positive. The sealing-board
                    ' overlap is taken off once, in the total below.
                    If interEndArea <= 0 Then
                        interEndArea = 0
                    End If
                    Dim MCDEssay As String
                    Dim MCDEssayArea As Double
                    ' InterMCDArea already sums exactly the faces now held in colFace. The Else
                    ' branch gets the same total by summing the list again.
                    If colFace.Count = 2 Then
                        MCDEssay = "两面扣除墙面展开面积" & CTDbl(InterMCDArea) & "+门垛" & CTDbl(interEndArea)
                        MCDEssayArea = InterMCDArea + interEndArea
                    Else
                        Dim InterMCDArea1 As Double = colFace.Sum(Function(p) p.Area) * 0.3048 * 0.3048
                        MCDEssay = "两面扣除墙面展开面积" & CTDbl(InterMCDArea1) & "+门垛" & CTDbl(interEndArea)
                        MCDEssayArea = InterMCDArea1 + interEndArea
                    End If
                    MCDEssay &= "-与左面踢线相交" & CTDbl(interModule.interYZZModule) &
                        "-与左面扣槽线相交" & CTDbl(interModule.interYZLModule) &
                        "-与左面乳胶漆腰线相交" & CTDbl(interModule.interYZQModule) &
                        "-与左面乳胶漆其它线相交" & CTDbl(interModule.interYZNEQModule) &
                        "-与左面乳胶漆板线相交" & CTDbl(interModule.interYZBModule) &
                        "-与左面乳胶漆吊顶腰线相交" & CTDbl(interModule.interYZYTBModule) &
                        "-与左面乳胶漆吊顶扣槽线相交" & CTDbl(interModule.interYZKTBModule) &
                        "-与左吊顶乳胶漆线相交" & CTDbl(interModule.interYZLTModule) &
                        "-暗窗帘盒交" & CTDbl(interModule.interZDModule) &
                        "-与木端头相交" & CTDbl(interModule.interZMModule) &
                        "-与木装饰柱相交" & CTDbl(interModule.interPoleModule) &
                        "-与踢脚板第5项相交" & CTDbl(interModule.interJSJModule) &
                        "-与内墙裙第5项相交" & CTDbl(interModule.interJCLModule) &
                        "-与水包铜条截面相交" & CTDbl(interModule.interSBJCModule) &
                        "-与水包铜条第8项相交" & CTDbl(interModule.interTXJCModule) &
                        "-与地台线相交" & CTDbl(interModule.interMTJModule) &
                        "-与吊顶乳胶漆线相交" & CTDbl(interModule.interDLJCModule) &
                        "-与正面砖／块相交" & CTDbl(interModule.InterRFQPoleModule) &
                        "-与线盒子相交" & CTDbl(interModule.interHJDModule) &
                        "-与特殊与内墙裙第5项相交" & CTDbl(interModule.interTWallModule) &
                        "-与木龙骨第11项相交" & CTDbl(interModule.interGirderModule) &
                        "-与正面砖／块与木龙骨第11项相交" & CTDbl(interModule.InterRFQGirderModule) &
                        "-与想板第17项相交" & CTDbl(interModule.interBoardModule) &
                        "-与楼梯相交" & CTDbl(interModule.interStairsModule) & "-与楼梯平台板相交" & CTDbl(interModule.interStairsLandingModule) & "-与门窗密封板相交" & CTDbl(interModule.interMCDModule) & "-与柚线相交" & CTDbl(interModule.interYXModule) & "-与冷架檐相交" & CTDbl(interModule.interLJYModule) & "-与冷包相交" & CTDbl(interModule.interLBModule)
                    ' Each intersection listed in MCDEssay is subtracted here, so a term added to
                    ' or removed from the text must also change in this sum, or the shown formula
                    ' and the result will differ.
                    MCDEssayArea -= (interModule.interYZZModule + interModule.interYZLModule + interModule.interYZQModule +
                                    interModule.interYZNEQModule + interModule.interYZBModule + interModule.interYZYTBModule +
                                    interModule.interYZKTBModule + interModule.interYZLTModule + interModule.interZDModule +
                                    interModule.interZMModule + interModule.interJSJModule + interModule.interJCLModule + interModule.interSBJCModule +
                                    interModule.interDLJCModule + interModule.interMTJModule + interModule.interTXJCModule +
                                    interModule.interPoleModule + interModule.InterRFQPoleModule +
                                    interModule.interHJDModule + interModule.interTWallModule + interModule.interGirderModule +
                                    interModule.InterRFQGirderModule + interModule.interBoardModule + interModule.interStairsModule + interModule.interStairsLandingModule + interModule.interMCDModule + interModule.interYXModule + interModule.interLJYModule + interModule.interLBModule)
                    ' The formula text ends with the window-side term that is added to the band
                    ' area on the next line.
                    formula = MCDEssay & "+墙身扣内侧扣除" & CTDbl(sideSingleArea)
                    cgArea = MCDEssayArea + sideSingleArea
                Else
                    ' colDtFace has already been clipped to this band above. Its pieces are
                    ' clipped once more by the same band solid before being passed to
                    ' GetTQIntersectArea.
                    Dim dtFaces As List(Of Face) = colDtFace
                    Dim dtInterArea As Double = 0
                    Dim newList As New List(Of Face)
                    For Each tFace As Face In dtFaces
                        For Each newFace As Face In GetNeedDedctionFace1(tFace, CutSolid)
                            dtInterArea += newFace.Area * 0.3048 * 0.3048
                            newList.Add(newFace)
                        Next
                    Next
                    dtFaces = newList '扣除第一项踢脚板为高度开口面后与高度相交面积,
                    Dim interModule As TWallModuleInfo = GetTQIntersectArea(CutSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, colFace, isAddEnd, dtFaces, isDedWallEndGirder, wallInterElem, deplayInters, countItem)
                    Dim sideSingleArea As Double = 0
                    If isAddWindowSide Then
                        sideSingleArea = GetTWallMCDSideArea(CutSolid, colMCD)
                    End If
                    '清空踢脚板面
                    Dim sideObjUp As GraphicsBlock = wallSideObjs(1)
                    ' wallSideObjs is a VB Collection, so its indexes start at 1. Items 1 and 2
                    ' are the upper and lower side outlines. A polyline outline on a Revit wall is
                    ' swapped for the block returned by GetIntOutWallObj1 before its length is
                    ' measured.
                    If TypeOf sideObjUp Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                        sideObjUp = GetIntOutWallObj1(CType(curEle, Wall), sideObjUp)
                    End If
                    ' CalcLen gives a length that is stored as an Integer in millimetres. It is
                    ' shown in metres (÷1000) in the formula text.
                    Dim upLen As Integer = sideObjUp.CalcLen()
                    Dim sideObjDown As GraphicsBlock = wallSideObjs(2)
                    If TypeOf sideObjDown Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                        sideObjDown = GetIntOutWallObj1(CType(curEle, Wall), sideObjDown)
                    End If
                    Dim downLen As Integer = sideObjDown.CalcLen()
                    ' Each remaining end face adds one ply width to the length, so two end faces
                    ' with ply 100 add 200 mm. This is the 200 in the worked example below.
                    Dim Iplywallarea As Integer = (dtFaces.Count) * ply
                    formula = "面积输出（分项相交线部分）上侧面长" & CTDbl(upLen / 1000) & "+下侧面长" & CTDbl(downLen / 1000) & "+冲坎面积" & CTDbl(Iplywallarea / 1000) & "*墙身高" & CTDbl(cgHeight / 1000) & "+墙身扣内侧扣除" & CTDbl(sideSingleArea) & "-与左面踢线相交" & CTDbl(interModule.interYZZModule) &
                        "-与左面扣槽线相交" & CTDbl(interModule.interYZLModule) &
                        "-与左面乳胶漆腰线相交" & CTDbl(interModule.interYZQModule) &
                        "-与左面乳胶漆其它线相交" & CTDbl(interModule.interYZNEQModule) &
                        "-与左面乳胶漆板线相交" & CTDbl(interModule.interYZBModule) &
                        "-与左面乳胶漆吊顶腰线相交" & CTDbl(interModule.interYZYTBModule) &
                        "-与左面乳胶漆吊顶扣槽线相交" & CTDbl(interModule.interYZKTBModule) &
                        "-与左吊顶乳胶漆线相交" & CTDbl(interModule.interYZLTModule) &
                        "-暗窗帘盒交" & CTDbl(interModule.interZDModule) &
                        "-与踢脚板第5项相交" & CTDbl(interModule.interJSJModule) &
                        "-与内墙裙第5项相交" & CTDbl(interModule.interJCLModule) &
                        "-与水包铜条截面相交" & CTDbl(interModule.interSBJCModule) &
                        "-与水包铜条第8项相交" & CTDbl(interModule.interTXJCModule) &
                        "-与地台线相交" & CTDbl(interModule.interMTJModule) &
                        "-与吊顶乳胶漆线相交" & CTDbl(interModule.interDLJCModule) &
                        "-与木端头相交" & CTDbl(interModule.interZMModule) &
                        "-与木装饰柱相交" & CTDbl(interModule.interPoleModule) &
                        "-与正面砖／块相交" & CTDbl(interModule.InterRFQPoleModule) &
                        "-与线盒子相交" & CTDbl(interModule.interHJDModule) &
                        "-与特殊与内墙裙第5项相交" & CTDbl(interModule.interTWallModule) &
                        "-与木龙骨第11项相交" & CTDbl(interModule.interGirderModule) &
                        "-与正面砖／块与木龙骨第11项相交" & CTDbl(interModule.InterRFQGirderModule) &
                        "-与想板第17项相交" & CTDbl(interModule.interBoardModule) &
                        "-与楼梯相交" & CTDbl(interModule.interStairsModule) & "-与楼梯平台板相交" & CTDbl(interModule.interStairsLandingModule) & "-与门窗密封板相交" & CTDbl(interModule.interMCDModule) &
                        "-与柚线相交" & CTDbl(interModule.interYXModule) & "-与冷包相交" & CTDbl(interModule.interLBModule) & "-与冷架檐相交" & CTDbl(interModule.interLJYModule)
                    ' Lengths and height are in mm, so dividing by 1000 twice gives m². This uses
                    ' the height of this band. For
                    ' example, (4000 + 4000 + 200) × 1000 / 10^6 = 8.2 m² before
                    ' deductions.
                    cgArea = (upLen + downLen + Iplywallarea) * cgHeight / 1000 / 1000 -
                        (interModule.interYZZModule + interModule.interYZLModule + interModule.interYZQModule + interModule.interJSJModule + interModule.interJCLModule + interModule.interSBJCModule + interModule.interDLJCModule + interModule.interMTJModule + interModule.interTXJCModule + interModule.interYZNEQModule + interModule.interYZBModule + interModule.interYZYTBModule + interModule.interYZKTBModule + interModule.interYZLTModule + interModule.interZDModule + interModule.interZMModule + interModule.interPoleModule + interModule.InterRFQPoleModule + interModule.interHJDModule + interModule.interTWallModule + interModule.interGirderModule + interModule.InterRFQGirderModule + interModule.interBoardModule + interModule.interStairsModule + interModule.interStairsLandingModule + interModule.interMCDModule + interModule.interYXModule + interModule.interLJYModule + interModule.interLBModule) + sideSingleArea

                End If
                ' Each band's text is tagged and ends with its band number, so the joined formula
                ' shows which band each part comes from.
                formula = "【切割墙面计算-体积为0.004封闭空间】" & formula & "与第" & i
                ' Band i's area is counted i times. For example, band areas of 8.2, 8.2 and 1.64
                ' m² give 8.2 + 16.4 + 4.92 = 29.52 m².
                cgArea *= i
                ' The first band replaces any earlier formula and result in calcResult. Later
                ' bands are appended after a full-width semicolon and added to the result.
                If i = 1 Then
                    calcResult.formula = formula
                    calcResult.result = cgArea
                Else
                    calcResult.formula &= "；" & formula
                    calcResult.result += cgArea
                End If
            Next
        End If
        ' This runs even when no band was computed. In that case deplayInters is still empty.
        GetDedectionsCheckContent(curEle, deplayInters, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region
End Class
