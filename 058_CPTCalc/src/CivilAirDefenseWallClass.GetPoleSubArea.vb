' Works out, for one component solid, how much of each face is covered by connected elements of
' each category, and returns those areas as deductions in a PoleModuleInfo. It also collects
' parallel girders that overlap a given girder. GetPoleSubArea intersects the solid with every
' category's elements first. It then turns each planar face into 2D regions, breaks them against
' the intersection solids using numeric priority codes, and adds the overlap areas to the matching
' field; non-planar faces use difference solids and GetNeedSubArea instead. Ids of the solids
' involved gather in col3DBaseId, which AddErrorInfo receives at the end, while col3DCheckId is
' owned by the caller and keeps growing across calls.
Imports ADWindows
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports CADLib.FileType
Imports GraphicsMathLib
Imports CPTLib
Imports Func
Imports System.Data.OleDb
Imports Graphics2DLib

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy


#Region "根据连接关系计算新参数"

    ''' <summary>
    ''' 连接关系计算部分
    ''' </summary>
    Private Function GetPoleSubArea(ByVal curSolid As Solid,
                                    ByVal listFace As List(Of Face),
                                    ByVal poleInterElem As PoleAreaInterElem,
                                    ByVal holeSolid As Solid,
                                    ByVal wallSideFace As Face,
                                    ByRef col3DCheckId As Collection,
                                    ByVal CalcItem As String) As PoleModuleInfo
        ' Every field of the result starts at zero and only ever grows by addition. If any
        ' required input below is Nothing, the method returns this empty result without calling
        ' AddErrorInfo.
        Dim moduleInfo As New PoleModuleInfo
        ' holeSolid and wallSideFace are not checked here; a Nothing wallSideFace just skips the
        ' hole step. col3DCheckId is also unchecked, yet it is used whenever an overlap is found.
        If curSolid Is Nothing OrElse
           listFace Is Nothing OrElse
            poleInterElem Is Nothing Then
            Return moduleInfo
        End If

        Dim curElemSolid = curSolid
        ' This one collection receives ids from every intersection call below and is handed to
        ' AddErrorInfo before returning. col3DUpperId is declared but nothing here fills it.
        Dim col3DBaseId As New Collection
        Dim col3DUpperId As New Collection
        'MTJ
        Dim colmtjinterbaseelem As New List(Of SolidInfo)
        Dim colmtjinterupperelem As New List(Of SolidInfo)
        Dim colmtjdiffelem As New List(Of SolidInfo)
        ' Each category gets the same treatment: GetInterAndDiffSolid fills its base and upper
        ' lists from the component solid. The matching diff list stays empty until the first
        ' non-planar face is met.
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colInterMTJ, colmtjinterbaseelem, colmtjinterupperelem, col3DBaseId, False)
        'DLJC
        Dim coldljcbaseelem As New List(Of SolidInfo)
        Dim coldljcupperelem As New List(Of SolidInfo)
        Dim coldljcdiffelem As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colinterdljc, coldljcbaseelem, coldljcupperelem, col3DBaseId, False)
        'ZD
        Dim colzdinterbaseelem As New List(Of SolidInfo)
        Dim colzdinterupperelem As New List(Of SolidInfo)
        Dim colzddiffelem As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colinterzd, colzdinterbaseelem, colzdinterupperelem, col3DBaseId, False)
        'JSJ
        Dim coljsjinterbaseelem As New List(Of SolidInfo)
        Dim coljsjinterupperelem As New List(Of SolidInfo)
        Dim coljsjdiffelem As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colinterjsj, coljsjinterbaseelem, coljsjinterupperelem, col3DBaseId, False)
        'JCL
        Dim coljclinterbaseelem As New List(Of SolidInfo)
        Dim coljclinterupperelem As New List(Of SolidInfo)
        Dim coljcldiffelem As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colinterjcl, coljclinterbaseelem, coljclinterupperelem, col3DBaseId, False)
        'TXJC
        Dim coltxjcinterbaseelem As New List(Of SolidInfo)
        Dim coltxjcinterupperelem As New List(Of SolidInfo)
        Dim coltxjcdiffelem As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colinterTxjc, coltxjcinterbaseelem, coltxjcinterupperelem, col3DBaseId, False)

        'SBJC
        Dim colsbjcinterbaseelem As New List(Of SolidInfo)
        Dim colsbjcinterupperelem As New List(Of SolidInfo)
        Dim colsbjcdiffelem As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colinterSbjc, colsbjcinterbaseelem, colsbjcinterupperelem, col3DBaseId, False)


        'ZM
        Dim colzminterbaseelem As New List(Of SolidInfo)
        Dim colzminterupperelem As New List(Of SolidInfo)
        Dim colzmdiffelem As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colinterzm, colzminterbaseelem, colzminterupperelem, col3DBaseId, False)

        'POLE
        Dim colPoleinterbaseelem As New List(Of SolidInfo)
        Dim colPoleinterupperelem As New List(Of SolidInfo)
        Dim colPolediffelem As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colInterPole, colPoleinterbaseelem, colPoleinterupperelem, col3DBaseId, False)

        'TWALL 图层
        Dim colTwallinterbaseelem As New List(Of SolidInfo)
        Dim colTwallinterupperelem As New List(Of SolidInfo)
        Dim colTwalldiffelem As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colInterTWall, colTwallinterbaseelem, colTwallinterupperelem, col3DBaseId, False)

        'hole
        Dim colHoleinterbaseelem As New List(Of SolidInfo)
        Dim colHoleinterupperelem As New List(Of SolidInfo)
        ' The hole has no diff list, so holes are only deducted on planar faces.
        GetInterAndDiffSolid(curElemSolid, holeSolid, colHoleinterbaseelem, colHoleinterupperelem, col3DBaseId, False)

        'Girder 图层
        Dim colGirderinterbaseelem As New List(Of SolidInfo)
        Dim colGirderinterupperelem As New List(Of SolidInfo)
        Dim colGirderdiffelem As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colInterGirder, colGirderinterbaseelem, colGirderinterupperelem, col3DBaseId, False)

        'RFQGirder
        Dim colRFQGirderInterbase As New Collection
        Dim colRFQGirderInterUpper As New Collection
        Dim colRFQGirderDiff As New List(Of SolidInfo)
        ' RFQ girders go through their own routine and use Collection instead of List. Only the
        ' upper collection is read later, under the girder code 11.
        GetInterSolidLFQGirder(curElemSolid, poleInterElem.colInterRFQGirder, colRFQGirderInterbase, colRFQGirderInterUpper, col3DBaseId, False)

        '板
        Dim colBoardInterBase As New List(Of SolidInfo)
        Dim colBoardInterUpper As New List(Of SolidInfo)
        Dim colBoardDiff As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colInterBoard, colBoardInterBase, colBoardInterUpper, col3DBaseId, False)

        'qwall
        Dim colQwallInterBase As New List(Of SolidInfo)
        Dim colQwallInterUpper As New List(Of SolidInfo)
        Dim colQwallInterSide As New List(Of SolidInfo)
        ' For Qwall only the upper list is used later, and no difference solid is ever built for
        ' it, so it adds area only on planar faces.
        GetInterAndDiffSolid(curElemSolid, poleInterElem.ColinterQwall, colQwallInterBase, colQwallInterUpper, col3DBaseId, False)


        'StairsLanding 平台
        Dim colStairsLandingInterBase As New List(Of SolidInfo)
        Dim colStairsLandingInterUpper As New List(Of SolidInfo)
        Dim colStairsLandingDiff As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.colInterStairsLanding, colStairsLandingInterBase, colStairsLandingInterUpper, col3DBaseId, False)

        'ljy  连接板
        Dim colLjyInterBase As New List(Of SolidInfo)
        Dim colLjyInterUpper As New List(Of SolidInfo)
        Dim colLjyDiff As New List(Of SolidInfo)
        GetInterAndDiffSolid(curElemSolid, poleInterElem.ColInterLJY, colLjyInterBase, colLjyInterUpper, col3DBaseId, False)

        'mcd 门窗洞
        Dim colmcdInterBase As New List(Of SolidInfo)
        Dim colmcdInterUpper As New List(Of SolidInfo)
        Dim colmcdDiff As New List(Of SolidInfo)
        ' Door and window openings use a dedicated intersection routine that takes no trailing
        ' flag.
        GetInterAndDiffMCDSolid(curElemSolid, poleInterElem.colInterMCD, colmcdInterBase, colmcdInterUpper, col3DBaseId)


        ' These receive the local frame that GetRelativeCoordinate builds for each planar face,
        ' and they are overwritten face by face. xRef and yRef are never changed, so axisinfo
        ' always gets 0 for both.
        Dim frontFace As Autodesk.Revit.DB.Line = Nothing
        Dim backFace As Autodesk.Revit.DB.Line = Nothing
        Dim basePt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        ' xyzRef starts as KeyStr.Global; the value it holds after GetRelativeCoordinate is what
        ' goes into axisinfo.xyzRef.
        Dim xyzRef As String = KeyStr.Global
        Dim axisinfo As New MTJClass.AxisInformation
        ' Makes sure the difference solids are built once, on the first non-planar face. Planar
        ' faces never clear the flag.
        Dim firstFace As Boolean = True
        If listFace IsNot Nothing AndAlso listFace.Count > 0 Then
            For Each curFace In listFace
                If TypeOf (curFace) Is PlanarFace Then
                    Dim bxyPlane As Boolean = False
                    ' A planar face has a single normal, so any valid parameter such as (0.5, 0.5)
                    ' works for sampling. The face counts as horizontal when Z is within PRECISION
                    ' of +1 or -1; a normal of (0, 0, -1) gives Z + 1 = 0, which qualifies.
                    If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < Me.PRECISION OrElse
                        Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        bxyPlane = True
                    End If
                    ' When no local frame can be built, the face adds nothing to any total.
                    If CalcGeometry3D.GetRelativeCoordinate(curFace, frontFace, backFace, basePt, vectorX, vectorY, xyzRef) Then
                        axisinfo.axisX = frontFace
                        axisinfo.axisY = backFace
                        axisinfo.originPt = basePt
                        axisinfo.vectorX = vectorX
                        axisinfo.vectorY = vectorY
                        axisinfo.yRef = yRef
                        axisinfo.xRef = xRef
                        axisinfo.xyzRef = xyzRef

                        Dim AreaGraphy() As GraphicsWithHole = Nothing
                        ' Horizontal faces are converted without the frame. Other faces are
                        ' flattened into the frame held in axisinfo, so their 2D areas are
                        ' measured in the face's own plane.
                        If bxyPlane = True Then '判断是否为水平面
                            CalcTransform.TransformFaceToAreaGraphy(curFace, AreaGraphy)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(curFace, axisinfo, AreaGraphy)
                        End If
                        '划分几何内容为单一实体。集合AreaGraphy中的一个元素GraphicsWithHole是一个单一实体。
                        If AreaGraphy IsNot Nothing Then
                            ' Each separate region is broken on its own. colBespokenGraphy is
                            ' declared inside the loop, so it starts as Nothing for every region.
                            For Each singleGraphy In AreaGraphy
                                '构建被打断几何内容
                                '根据连接分解的子图元生成被打断几何内容
                                Dim colBespokenGraphy As List(Of BasicOverObjClass1) = Nothing  '需要处理的打断对象
                                ' The number passed in is the category code that the Select Case
                                ' below maps back to a PoleModuleInfo field. Code 12 is never
                                ' used, and calls with only one solid list pass upper solids only.
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colmtjinterupperelem, colmtjinterbaseelem, axisinfo, 1, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, coldljcupperelem, coldljcbaseelem, axisinfo, 2, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colzdinterupperelem, colzdinterbaseelem, axisinfo, 3, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, coljsjinterupperelem, coljsjinterbaseelem, axisinfo, 4, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, coljclinterupperelem, coljclinterbaseelem, axisinfo, 5, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, coltxjcinterupperelem, coltxjcinterbaseelem, axisinfo, 6, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colsbjcinterupperelem, colsbjcinterbaseelem, axisinfo, 7, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colzminterupperelem, colzminterbaseelem, axisinfo, 8, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colPoleinterupperelem, colPoleinterbaseelem, axisinfo, 9, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colTwallinterupperelem, axisinfo, 10, colBespokenGraphy)
                                '墙的洞口
                                If wallSideFace IsNot Nothing Then
                                    ' Holes count only on faces perpendicular to the wall side
                                    ' face, meaning the absolute dot product of the normals is
                                    ' below PRECISION. For example, (1,0,0) and (0,1,0) give 0.
                                    ' Because holes reuse code 10, their area is added to
                                    ' InterTWallModule.
                                    If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).DotProduct(wallSideFace.ComputeNormal(New UV(0.5, 0.5)))) < PRECISION Then
                                        GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colHoleinterupperelem, colHoleinterbaseelem, axisinfo, 10, colBespokenGraphy)
                                    End If
                                End If

                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colGirderinterupperelem, axisinfo, 11, colBespokenGraphy)
                                ' RFQ girders share code 11 with ordinary girders, so both add up
                                ' in InterGirderModule.
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colRFQGirderInterUpper, axisinfo, 11, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colBoardInterUpper, axisinfo, 13, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colStairsLandingInterUpper, colStairsLandingInterBase, axisinfo, 14, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colLjyInterUpper, colLjyInterBase, axisinfo, 15, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colmcdInterUpper, colmcdInterBase, axisinfo, 16, colBespokenGraphy)
                                GetAreaGraphyParam(singleGraphy, curFace, bxyPlane, colQwallInterUpper, axisinfo, 17, colBespokenGraphy)
                                ' If no category produced anything to break this region with, the
                                ' region adds no area.
                                If colBespokenGraphy Is Nothing OrElse
                                    colBespokenGraphy.Count = 0 Then
                                    Continue For
                                End If
                                ' The region itself is given priority 0. There is no Case for 0 in
                                ' the Select below, so any object with that priority adds no area.
                                Dim overObj As New BasicOverObjClass1
                                overObj.Priority = 0  '最后一位
                                overObj.Obj = singleGraphy
                                Dim colbasicoverobj As List(Of BasicOverObjClass) = Nothing  '需要处理   打断对象和需要打断的对象相交的相交位置 
                                GetModuleOverObj(overObj, colBespokenGraphy, colbasicoverobj)
                                If colbasicoverobj Is Nothing OrElse
                                    colbasicoverobj.Count = 0 Then
                                    Continue For
                                End If
                                For Each OverObjeClass In colbasicoverobj
                                    ' The overlap area is divided by 1000 twice; for example,
                                    ' 2,500,000 becomes 2.5.
                                    Dim BasicObjArea As Double = OverObjeClass.Obj.CalcArea
                                    Dim AreaGrade As Double = BasicObjArea / 1000 / 1000

                                    ' A priority with no Case here, such as 0 or 12, adds no area,
                                    ' but its id is still recorded in col3DCheckId below.
                                    Select Case OverObjeClass.Priority
                                        Case 1
                                            moduleInfo.InterMTJModule += AreaGrade
                                        Case 2
                                            moduleInfo.InterDLJCModule += AreaGrade
                                        Case 3
                                            moduleInfo.InterZDModule += AreaGrade
                                        Case 4
                                            moduleInfo.InterJSJModule += AreaGrade
                                        Case 5
                                            moduleInfo.InterJCLModule += AreaGrade
                                        Case 6
                                            moduleInfo.InterTXJCModule += AreaGrade
                                        Case 7
                                            moduleInfo.InterSBJCModule += AreaGrade
                                        Case 8
                                            moduleInfo.InterZMModule += AreaGrade
                                        Case 9 '需要根据不同需求输入
                                            moduleInfo.InterPoleModule += AreaGrade
                                        Case 10
                                            moduleInfo.InterTWallModule += AreaGrade
                                        Case 11
                                            moduleInfo.InterGirderModule += AreaGrade
                                        Case 13
                                            moduleInfo.InterBoardModule += AreaGrade
                                        Case 14
                                            moduleInfo.InterStairsLandingModule += AreaGrade
                                        Case 15
                                            moduleInfo.InterLjyModule += AreaGrade
                                        Case 16
                                            moduleInfo.InterMcdModule += AreaGrade
                                        Case 17
                                            moduleInfo.InterQWallModule += AreaGrade
                                    End Select
                                    ' Collection.Add throws when the key already exists, so
                                    ' Contains is checked first. This lets the same element
                                    ' overlap several regions, faces or calls while being recorded
                                    ' only once.
                                    If col3DCheckId.Contains(OverObjeClass.id.ToString) = False Then
                                        col3DCheckId.Add(OverObjeClass.id,
                                                         OverObjeClass.id.ToString)
                                    End If
                                Next
                            Next
                        End If
                    End If
                Else
                    ' Curved and other non-planar faces cannot be flattened, so their deductions
                    ' come from difference solids measured directly on the face.
                    If firstFace Then
                        '----------------图层的差集求面积----------------
                        'mtj
                        colmtjdiffelem = GetInterSolid(poleInterElem.colInterMTJ, curElemSolid, col3DBaseId, False)
                        'dljc
                        coldljcdiffelem = GetInterSolid(poleInterElem.colinterdljc, curElemSolid, col3DBaseId, False)
                        'zd
                        colzddiffelem = GetInterSolid(poleInterElem.colinterzd, curElemSolid, col3DBaseId, False)
                        'jsj
                        coljsjdiffelem = GetInterSolid(poleInterElem.colinterjsj, curElemSolid, col3DBaseId, False)
                        'jcl
                        coljcldiffelem = GetInterSolid(poleInterElem.colinterjcl, curElemSolid, col3DBaseId, False)
                        'txjc
                        coltxjcdiffelem = GetInterSolid(poleInterElem.colinterTxjc, curElemSolid, col3DBaseId, False)

                        'sbjc
                        colsbjcdiffelem = GetInterSolid(poleInterElem.colinterSbjc, curElemSolid, col3DBaseId, False)

                        'zm
                        colzmdiffelem = GetInterSolid(poleInterElem.colinterzm, curElemSolid, col3DBaseId, False)

                        'Pole
                        colPolediffelem = GetInterSolid(poleInterElem.colInterPole, curElemSolid, col3DBaseId, False)

                        'twall
                        colTwalldiffelem = GetInterSolid(poleInterElem.colInterTWall, curElemSolid, col3DBaseId, False)

                        'Girder
                        colGirderdiffelem = GetInterSolid(poleInterElem.colInterGirder, curElemSolid, col3DBaseId, False)

                        'RFQGirder
                        colRFQGirderDiff = GetInterSolidRFQGirder(poleInterElem.colInterRFQGirder, curElemSolid, col3DBaseId, False)


                        'jcl
                        coljcldiffelem = GetInterSolid(poleInterElem.colinterjcl, curElemSolid, col3DBaseId, False)

                        'Board
                        colBoardDiff = GetInterSolid(poleInterElem.colInterBoard, curElemSolid, col3DBaseId, False)

                        'StairsLanding
                        colStairsLandingDiff = GetInterSolid(poleInterElem.colInterStairsLanding, curElemSolid, col3DBaseId, False)

                        'Ljy
                        colLjyDiff = GetInterSolid(poleInterElem.colInterLJY, curElemSolid, col3DBaseId, False)
                        'mcd
                        colmcdDiff = GetInterSolid(poleInterElem.colInterMCD, curElemSolid, col3DBaseId, False)

                        ' Difference solids depend only on the component solid and poleInterElem,
                        ' not on the face, so building them once serves every later non-planar
                        ' face.
                        firstFace = False
                    End If
                    ' GetNeedSubArea measures each category's difference solids against this face,
                    ' and the results add up over all non-planar faces. Holes and Qwall have no
                    ' line here.
                    moduleInfo.InterMTJModule += GetNeedSubArea(curFace, colmtjdiffelem, True)
                    moduleInfo.InterDLJCModule += GetNeedSubArea(curFace, coldljcdiffelem, True)
                    moduleInfo.InterZDModule += GetNeedSubArea(curFace, colzddiffelem, True)
                    moduleInfo.InterJSJModule += GetNeedSubArea(curFace, coljsjdiffelem, True)
                    moduleInfo.InterJCLModule += GetNeedSubArea(curFace, coljcldiffelem, True)
                    moduleInfo.InterTXJCModule += GetNeedSubArea(curFace, coltxjcdiffelem, True)

                    moduleInfo.InterSBJCModule += GetNeedSubArea(curFace, colsbjcdiffelem, True)

                    moduleInfo.InterZMModule += GetNeedSubArea(curFace, colzmdiffelem, True)

                    moduleInfo.InterPoleModule += GetNeedSubArea(curFace, colPolediffelem, True)

                    moduleInfo.InterTWallModule += GetNeedSubArea(curFace, colTwalldiffelem, True)

                    moduleInfo.InterGirderModule += GetNeedSubArea(curFace, colGirderdiffelem, True)
                    ' RFQ girder difference area also goes into the girder total, matching the
                    ' shared code 11 used on planar faces.
                    moduleInfo.InterGirderModule += GetNeedSubArea(curFace, colRFQGirderDiff, True)

                    'Board
                    moduleInfo.InterBoardModule += GetNeedSubArea(curFace, colBoardDiff, True)

                    'StairsLanding
                    moduleInfo.InterStairsLandingModule += GetNeedSubArea(curFace, colStairsLandingDiff, True)

                    'Ljy   联接板
                    moduleInfo.InterLjyModule += GetNeedSubArea(curFace, colLjyDiff, True)
                    'mcd   
                    moduleInfo.InterMcdModule += GetNeedSubArea(curFace, colmcdDiff, True)

                End If
            Next
        End If

        ' Runs whenever the opening guard passes, even if no face produced an area. It reports all
        ' ids gathered in col3DBaseId under CalcItem for the class member curEle.
        AddErrorInfo(curEle, col3DBaseId, CalcItem)
        Return moduleInfo
    End Function

    ''' <summary>
    ''' Fills girderinfo.colParallelGirderParam with the girders from colCrossGirder that pass three
    ''' tests in turn: they overlap in height, they are parallel in plan, and their plan areas
    ''' overlap this girder's area.
    ''' </summary>
    Private Sub GetParallelGirderParam(girderinfo As GirderCalcInfo, ByVal colCrossGirder As Collection)
        ' When colCrossGirder is Nothing, the method exits before the reset below, so
        ' colParallelGirderParam keeps whatever it held before.
        If colCrossGirder Is Nothing Then Exit Sub
        ' The collection is replaced before the lineObj check, so a girder without a line ends up
        ' with an empty collection rather than old contents.
        girderinfo.colParallelGirderParam = New Collection
        Dim upHeight As Double = girderinfo.upHeight
        Dim downHeight As Double = girderinfo.downHeight
        Dim lineObj = girderinfo.lineObj
        If lineObj Is Nothing Then Exit Sub
        Dim startPt As New PointDouble
        Dim endPt As New PointDouble
        lineObj.GetBegEndPoint(startPt, endPt)
        Dim areaObj = girderinfo.areaObj
        For Each e As Element In colCrossGirder
            Dim upHei As Double = 0
            Dim downHei As Double = 0
            ' Fills downHei and upHei with the candidate's absolute bottom and top heights, using
            ' the class members m_doc and m_app.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, e, downHei, upHei)
            Dim relationHei As Double = 0

            ' Heights are rounded to Integer before the comparison, and relationHei is passed as
            ' 0. The OrElse also accepts any girder whose top is at or above this girder's bottom
            ' and whose bottom is at or below this girder's top.
            ' For example, downHeight 3000 and upHei 3500 pass even if IsCross is False.
            If IsCross(CInt(upHeight), CInt(downHeight), CInt(upHei), CInt(downHei), CInt(relationHei)) OrElse
                (downHeight <= upHei AndAlso downHei <= upHeight) Then
                ' Candidates without a plan line are skipped before the parallel test.
                Dim lineObj1 = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, e)
                If lineObj1 Is Nothing Then Continue For
                Dim submitStartPt As New PointDouble
                Dim submitEndPt As New PointDouble
                lineObj1.GetBegEndPoint(submitStartPt, submitEndPt)
                ' Both segments are given by their end points. Only girders running parallel to
                ' this one are kept.
                If ComponentMath.IsParallel(startPt, endPt, submitStartPt, submitEndPt) = False Then Continue For
                Dim areaObj1 = BaseGraphy.ConstructGirderAreaObj(e)
                If areaObj1 Is Nothing Then Continue For
                ' Parallel girders whose plan outlines do not overlap this girder's areaObj are
                ' dropped.
                If OverlayClass.IsOverGraphy(areaObj, areaObj1) = False Then Continue For
                Dim overObj As New OverObjClass
                overObj.id = e.Id.IntegerValue
                overObj.obj = areaObj1
                ' CInt rounds to the nearest whole number, and halves go to the even number; for
                ' example, 3000.5 is stored as 3000.
                overObj.upHeight = CInt(upHei)
                overObj.downHeight = CInt(downHei)
                ' Entries are keyed by the element id as text. If colCrossGirder held the same
                ' element twice and it passed every test both times, the second Add would throw.
                girderinfo.colParallelGirderParam.Add(overObj, CStr(e.Id.IntegerValue))
            End If
        Next
    End Sub
#End Region

End Class
