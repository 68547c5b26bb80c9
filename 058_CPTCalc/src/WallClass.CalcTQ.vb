' Computes the quantity results for one wall element (curEle) and stores a pair of results for
' each indicator it handles. It first rebuilds the wall's geometry and sorts its faces into side
' faces and end faces. It then works out heights, lengths, boards, openings and intersections,
' reading and updating shared fields such as CurGraphy, zcUpHeight and zcHeight. Each indicator
' named in both charList and Count_lst is computed either once, when the two rule sets agree, or
' separately for colMemory and colMemoryQD. When isQDDERule is set, both collections are then
' passed on for result assembly.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB

Imports System.Runtime.InteropServices

Imports CPTCalc.Constant
Imports CPTCalc.WallParam
Imports ElevationLib
Imports CalcGeometry3D = RevitCXConversionLib.RevitCXConversion

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "内墙体"

    '''<summary>计算投墙</summary>
    Private Sub CalcTQ()

        ' CurGraphy is replaced by the extended location returned for curEle and colWall. Every
        ' later length (CalcPoleLen, zxlen, totalZXLen, CalcSubLen) is measured on this replaced
        ' value, so moving this call after any of them would change those lengths. The field stays
        ' replaced even if the method leaves early at the Nothing check below.
        CurGraphy = GetExtendWallLocation1(CurGraphy, curEle, colWall) '内墙长度延伸至外墙厚度 
        ' May be Nothing; in that case it is replaced further down by an entry taken from
        ' colWallfaces. It is read only by the CalcTWallFSArea calls.
        Dim extWallfaces As Face = CalcGeometry3D.GetWallExteriorSideFace(curEle)

        ' Filled only in the branches below. Rectangular walls get a new list. Non-rectangular
        ' Wall elements get the side faces from GetWallSideFaces1. Other elements get whatever
        ' GetTWallMBFaces1 or GetTWallMBFaces2 leave in it.
        Dim colWallfaces As List(Of Face) = Nothing
        ' End faces of moduleSolid, collected apart from the side faces so the area, mid-height
        ' and strip calculations can treat the two groups differently.
        Dim TWallSideFacesList As List(Of Face) = New List(Of Face)

        '计算墙的造型信息
        Dim wallSolid As Solid = GetWallSolid(curEle, CurGraphy, ply, isRectWall)
        ' Without a solid nothing can be measured, so the method returns before any result is
        ' written. No entry is then added to colMemory or colMemoryQD for this element.
        If wallSolid Is Nothing Then
            Exit Sub
        End If
        ' With False as the second argument, the returned collection is read further down only
        ' when it holds exactly two items; those give sideLen and zxmarkArea.
        Dim colObj As Collection = GetWallSideObj(curEle, False)

        '计算T墙净长
        Dim moduleSolid As Solid = GetTWallModuleSolid(curEle, colObj, isRectWall)

        ' Non-rectangular walls get their solid rebuilt from the outline size. GetOutLineWall
        ' fills l and W, and GetOutLinTWallSolid combines them with the original solid and the
        ' side objects fetched with True. The rebuilt solid replaces wallSolid for every later
        ' step, including the volume, projection and top-area calculations.
        If isRectWall = False Then
            Dim l As Double = 0
            Dim W As Double = 0
            GetOutLineWall(m_doc, curEle, l, W)

            Dim TWallobj As Collection = GetWallSideObj(curEle, True)
            wallSolid = GetOutLinTWallSolid(curEle, wallSolid, TWallobj, l, W)
        End If

        ' Filled only for non-rectangular elements that are not Wall instances and stays empty
        ' elsewhere. This matters because the 腰线长度 result sums these lines for every element that
        ' is not a Wall.
        Dim colMidLine As New List(Of Curve) '中线
        Dim colTSideLine As New List(Of Curve)

        ' Face sorting differs by wall kind. Rectangular walls sort both side and end faces from
        ' moduleSolid. Non-rectangular Wall elements take their side faces from the element and
        ' only their end faces from moduleSolid. Other elements hand the sorting to
        ' GetTWallMBFaces1 or GetTWallMBFaces2.
        If isRectWall = True Then
            ' Revit stores lengths in feet, so the volume in cubic feet is multiplied by 0.3048
            ' three times to give cubic metres; for example 10 ft³ × 0.028317 ≈ 0.283 m³. A
            ' missing solid yields 0 rather than an exception, and polygonWallVol is set only on
            ' this rectangular path.
            polygonWallVol = If(wallSolid Is Nothing, 0, wallSolid.Volume * 0.3048 * 0.3048 * 0.3048)

            Dim wallCurve As Curve = DirectCast(curEle.Location, LocationCurve).Curve
            colWallfaces = New List(Of Face)
            ' With no module solid both face lists stay empty (colWallfaces as a new empty list),
            ' so the later area steps receive no faces from this branch.
            If moduleSolid IsNot Nothing Then
                '分类面
                If TypeOf wallCurve Is Line Then
                    Dim wallLine As Line = CType(wallCurve, Line)
                    ' Horizontal normal of a straight wall: direction × Z lies in plan and is
                    ' perpendicular to the wall line. Example: a wall along X, (1,0,0) × (0,0,1) =
                    ' (0,-1,0).
                    Dim nromal As XYZ = wallLine.Direction.CrossProduct(XYZ.BasisZ).Normalize
                    ' Each planar face is tested twice, once against the wall's normal and once
                    ' against its direction. A face can pass at most one test, because a normal
                    ' cannot be parallel to two perpendicular horizontal vectors at once.
                    For Each f As Face In moduleSolid.Faces
                        If TypeOf f Is PlanarFace Then
                            ' A cross product of near-zero length means the face normal is
                            ' parallel or anti-parallel to the wall's horizontal normal, so both
                            ' long side faces pass. A planar face has one normal everywhere, so
                            ' sampling it at UV(0.5, 0.5) is enough. Example: (0,1,0) × (0,-1,0)
                            ' has length 0, so that face counts as a side face.
                            If f.ComputeNormal(New UV(0.5, 0.5)).CrossProduct(nromal).GetLength < ComponentLib.GeometryMath.Precision2 Then
                                '与墙同向的面
                                colWallfaces.Add(f)
                            End If
                            ' Same test against the wall direction itself, so only the faces at
                            ' the wall's ends pass. Top and bottom faces have normal ±Z, whose
                            ' cross product with either horizontal vector has length 1, so they
                            ' fall into neither list.
                            If f.ComputeNormal(New UV(0.5, 0.5)).CrossProduct(wallLine.Direction).GetLength < ComponentLib.GeometryMath.Precision2 Then
                                '与墙垂直的面
                                TWallSideFacesList.Add(f)
                            End If
                        End If
                    Next
                Else
                    ' Curved wall: its sides are not flat, so any non-planar face is taken as a
                    ' side face. A planar face counts as an end face when its normal is not
                    ' parallel to Z, which leaves out the flat top and bottom.
                    For Each f As Face In moduleSolid.Faces

                        If TypeOf f Is PlanarFace Then
                            If f.ComputeNormal(New UV(0.5, 0.5)).CrossProduct(XYZ.BasisZ).GetLength >= ComponentLib.GeometryMath.Precision2 Then
                                '与墙垂直的面
                                TWallSideFacesList.Add(f)
                            End If
                        Else
                            colWallfaces.Add(f)
                        End If
                    Next
                End If
            End If
        Else
            If TypeOf curEle Is Wall Then
                ' For non-rectangular Wall elements the side faces come from the element rather
                ' than from moduleSolid. Only the end-face tests below run on moduleSolid, using
                ' the same parallel tests as the rectangular branch.
                colWallfaces = CalcGeometry3D.GetWallSideFaces1(curEle)
                Dim wallCurve As Curve = DirectCast(curEle.Location, LocationCurve).Curve
                If moduleSolid IsNot Nothing Then
                    '分类面
                    If TypeOf wallCurve Is Line Then
                        Dim wallLine As Line = CType(wallCurve, Line)
                        Dim nromal As XYZ = wallLine.Direction.CrossProduct(XYZ.BasisZ).Normalize
                        For Each f As Face In moduleSolid.Faces
                            If TypeOf f Is PlanarFace Then
                                If f.ComputeNormal(New UV(0.5, 0.5)).CrossProduct(wallLine.Direction).GetLength < ComponentLib.GeometryMath.Precision2 Then
                                    '与墙垂直的面
                                    TWallSideFacesList.Add(f)
                                End If
                            End If
                        Next
                    Else
                        For Each f As Face In moduleSolid.Faces

                            If TypeOf f Is PlanarFace Then
                                If f.ComputeNormal(New UV(0.5, 0.5)).CrossProduct(XYZ.BasisZ).GetLength >= ComponentLib.GeometryMath.Precision2 Then
                                    '与墙垂直的面
                                    TWallSideFacesList.Add(f)
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                ' Elements that are not Wall instances get a normal from their mid lines.
                ' WallNurmal is reset first so that it stays Nothing when GetMidLine1 returns no
                ' lines.
                WallNurmal = Nothing
                ' Returns the mid lines and fills colTSideLine. Whether colTSideLine ends up empty
                ' decides which face-sorting routine runs below.
                colMidLine = GetMidLine1(curEle, colTSideLine)

                If colMidLine.Count > 0 Then
                    ' Only the first mid line sets the normal, even when several are returned.
                    Dim l As Curve = colMidLine(0)

                    '墙中心，取中线上的中点，Z坐标为墙最高点, 考虑倾斜墙
                    If TypeOf l Is Line Then
                        ' Straight mid line: direction × Z gives a horizontal vector perpendicular
                        ' to the line, the same construction as for rectangular walls.
                        WallNurmal = DirectCast(l, Line).Direction.CrossProduct(XYZ.BasisZ)
                    Else
                        ' Any other mid line is cast to Arc. The vector runs from the point at
                        ' normalized parameter 0.5 (the curve's midpoint) to the arc centre and is
                        ' not normalized. Example: a 5 ft arc centred at the origin with midpoint
                        ' (0,5,0) gives (0,-5,0).
                        WallNurmal = DirectCast(l, Arc).Center - l.Evaluate(0.5, True)
                    End If
                End If


                ' Non-empty side lines select GetTWallMBFaces1, which also receives them.
                ' Otherwise GetTWallMBFaces2 sorts the faces without them. Both receive the two
                ' face lists to fill.
                If colTSideLine.Count > 0 Then
                    '弧形墙 
                    GetTWallMBFaces1(curEle, moduleSolid, colTSideLine, colWallfaces, TWallSideFacesList)
                Else
                    GetTWallMBFaces2(curEle, moduleSolid, colWallfaces, TWallSideFacesList)
                End If
            End If

        End If

        '是否计算涂底与否
        Dim isTDF As Boolean = True
        ' Three switches are read from colTQDMSXType under keys combined from 内墙2 and an item
        ' name. Each starts True. A stored value equal to "否" keeps it True, any other stored
        ' value sets it False, and a missing key leaves it True. isTDF, isTL and ishj change only
        ' which remark text is appended in the indicator loop.
        If floorParam.colTQDMSXType.Contains(项目名称.Combine(项目名称.内墙2, 项目名称.涂底)) Then
            If floorParam.colTQDMSXType(项目名称.Combine(项目名称.内墙2, 项目名称.涂底)) = "否" Then
                isTDF = True
            Else
                isTDF = False
            End If
        End If

        '是否计算投料与否
        Dim isTL As Boolean = True
        If floorParam.colTQDMSXType.Contains(项目名称.Combine(项目名称.内墙2, 项目名称.投料)) Then
            If floorParam.colTQDMSXType(项目名称.Combine(项目名称.内墙2, 项目名称.投料)) = "否" Then
                isTL = True
            Else
                isTL = False
            End If
        End If

        '是否计算护角与否
        Dim ishj As Boolean = True
        If floorParam.colTQDMSXType.Contains(项目名称.Combine(项目名称.内墙2, 项目名称.护角)) Then
            If floorParam.colTQDMSXType(项目名称.Combine(项目名称.内墙2, 项目名称.护角)) = "否" Then
                ishj = True
            Else
                ishj = False
            End If
        End If

        ' Default upper heights come from the surrounding floors, girders and project levels, one
        ' per rule set (the QD variant separately).
        zcUpHeight = GetTWallZcUpHeight(curEle, colFloor, colGirder, listProjectLevel)
        zcUpHeightQD = GetTWallZcUpHeightQD(curEle, colFloor, colGirder, listProjectLevel)
        ' Non-rectangular walls override both upper heights with the mid-height of their top face.
        ' zcUpHeightQD is set equal to zcUpHeight, so zcHeight equals zcHeightQD for these walls.
        ' The equality checks between the rule sets in the indicator loop then turn only on their
        ' other values.
        If isRectWall = False Then
            Dim t As Face = CalcGeometry3D.GetTopFace(curEle, True)
            ' Sentinel start values: the first endpoint examined replaces both. After the loops,
            ' maxZc and minZc hold the highest and lowest endpoint Z over every edge loop of the
            ' top face.
            Dim maxZc As Double = Integer.MinValue
            Dim minZc As Double = Integer.MaxValue
            For Each el As EdgeArray In t.EdgeLoops
                For Each e As Edge In el
                    Dim c As Curve = e.AsCurve
                    If c.GetEndPoint(0).Z > maxZc Then
                        maxZc = c.GetEndPoint(0).Z
                    End If
                    If c.GetEndPoint(0).Z < minZc Then
                        minZc = c.GetEndPoint(0).Z
                    End If
                    If c.GetEndPoint(1).Z > maxZc Then
                        maxZc = c.GetEndPoint(1).Z
                    End If
                    If c.GetEndPoint(1).Z < minZc Then
                        minZc = c.GetEndPoint(1).Z
                    End If
                Next
            Next

            ' Midpoint of the top face's height range, converted from feet to millimetres and
            ' rounded by CInt. Example: endpoints ranging from 9 ft to 11 ft give (11 + 9) / 2 =
            ' 10 ft → 3048 mm.
            zcUpHeight = CInt((maxZc + minZc) / 2 * 304.8)
            zcUpHeightQD = zcUpHeight
        End If

        ' Mid height above the base; zcDownHeight is read as it already stands. Example:
        ' zcUpHeight 3048 and zcDownHeight 100 give zcHeight 2948. The QD value is derived the
        ' same way, and the two are compared throughout the indicator loop to decide whether one
        ' calculation can serve both collections.
        zcHeight = zcUpHeight - zcDownHeight
        zcHeightQD = zcUpHeightQD - zcDownHeight

        Dim arrPonits As CadLib.GraphicsBlock() = Nothing
        Dim poleLen As Double = 0
        Dim colPole As Collection = Nothing
        Dim colKQPoleObj As New Collection
        ' Besides the rounded pole length, the call receives arrPonits and colPole. These then go
        ' to CalcSubLen and to the board-thickness step. colKQPole and colRFQPole are read from
        ' shared state.
        Dim poleLenInt As Integer = CInt(CalcPoleLen(colKQPole, colRFQPole, CurGraphy, False, arrPonits, poleLen, , , colPole, colKQPoleObj))
        '是否由混凝土墙面阴阳角线长计算阴阳角线条数
        Dim IsYYHJXCalc As Boolean = IsUserDefineRule

        ' Centre-line length of the extended graphic, rounded by CInt (to nearest, halves to even,
        ' so 6000.5 → 6000). zxlen feeds the per-length results, and totalZXLen feeds the top-area
        ' result and the gate below.
        Dim zxlen As Integer = CInt(CurGraphy.CalcLen())
        Dim totalZXLen As Integer = zxlen

        '计算细部线的长度
        Dim subLineLen As Integer = 0
        Dim subPloyLines As New Collection
        ' Length of the detail lines of colTwall, measured against the same graphic and pole data;
        ' subPloyLines receives the lines themselves.
        subLineLen = CalcSubLen(colTwall, CurGraphy, arrPonits, colPole, subPloyLines)

        ' All remaining work, including every result written to colMemory and colMemoryQD, runs
        ' only when the centre line is at least as long as the detail lines. Example: zxlen 6000
        ' with subLineLen 6500 skips everything, and the method ends with no results; 6000 against
        ' 6000 proceeds.
        If totalZXLen >= subLineLen Then

            '模式: 1、厚度＜550; 2、550≤300; 3、厚度＞800 
            Dim moshi As Integer = 0
            Dim intObj As CadLib.GraphicsBlock = Nothing
            Dim intobj2 As CadLib.GraphicsBlock = Nothing

            Dim sideLen As Double = 0
            Dim memo As String = ""

            '计算墙的墙面周长、墙面积、门窗等信息
            Dim colYXParam As Collection = GetYXParam(curEle, wallSolid, colYX)
            Dim colLJYParam As Collection = GetLJYParam(curEle, wallSolid, colLJY)
            Dim zxmarkArea As Double = 0
            ' When the side-object collection holds exactly two items, item 1 (Collection is
            ' 1-based) supplies sideLen and item 2 supplies zxmarkArea. A polyline item on a Wall
            ' element is first replaced through GetIntOutWallObj1. Any other count leaves both
            ' values at 0.
            If colObj IsNot Nothing AndAlso colObj.Count = 2 Then
                intObj = colObj.Item(1)
                If TypeOf intObj Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Wall Then

                    intObj = GetIntOutWallObj1(DirectCast(curEle, Wall), intObj)

                End If
                sideLen = CTDbl(intObj.CalcLen())
            End If
            If colObj IsNot Nothing AndAlso colObj.Count = 2 Then
                intobj2 = colObj.Item(2)
                If TypeOf intobj2 Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                    intobj2 = GetIntOutWallObj1(DirectCast(curEle, Wall), intobj2)
                End If
                ' The length is cut to a whole number by CInt and then kept in a Double.
                zxmarkArea = CInt(intobj2.CalcLen())
            End If
            memo = SimplifyFormula(memo)

            '----------内墙门窗板面积--------------
            Dim isZC As Boolean = False
            Dim sideBanArea As Double = 0
            Dim doorwallMax As Double = 0
            Dim colLineBoard As Collection = New Collection
            Dim colVecBoard As Collection = New Collection
            Dim colLineRFBoard As Collection = New Collection
            Dim colVecRFBoard As Collection = New Collection
            Dim colLJY_Len As Collection = New Collection
            Dim colLJY_Vec As Collection = New Collection

            ' Receives the six board collections and the two colLJY collections, built from the
            ' girders, floors and colCT. The board, area and volume calculations further down
            ' receive these collections, so this call must come before them.
            GetIntersectGirderBoard(colGirder, colFloor, colCT, colLineBoard, colVecBoard, colLineRFBoard,
                                          colVecRFBoard, colLJY_Len, colLJY_Vec)

            '墙面积板面积、板周长
            Dim sidekbBanArea As Double = 0
            Dim colKBbanLen As Collection = New Collection
            Dim colKBbanVol As Collection = New Collection
            Dim doorwallTheoryMaxHeigth As Double = 0
            ' Average board thickness along the wall, returned as sideBanArea. The call also
            ' receives isZC, doorwallTheoryMaxHeigth, colKBbanLen, sidekbBanArea and colKBbanVol,
            ' which are later handed to the volume and area calculations; colPole comes from the
            ' pole step.
            sideBanArea = GetWallAverGirderBoardPlyByEntity(curEle, False, 1, isZC,
                      colLineBoard, colRFQGirder, doorwallTheoryMaxHeigth, colLineRFBoard, colPole, colKBbanLen, sidekbBanArea, colKBbanVol)


            Dim s1 As String = ""
            Dim s2 As String = ""
            Dim s3 As String = ""
            Dim s6 As String = ""
            Dim s7 As String = ""
            '门窗体积公式输出格式：门(宽＊高＊厚＋宽＊高)窗(宽＊高＊厚）
            Dim s8 As String = ""
            Dim arrDoorWidth() As Double = Nothing '门宽度
            Dim arrDoorHeigth() As Double = Nothing '门高度
            Dim arrWindowWidth() As Double = Nothing
            Dim arrWindowHeigth() As Double = Nothing
            Dim arrSideHoleWidth() As Double = Nothing '洞口宽度
            Dim arrSideHoleHeigth() As Double = Nothing '洞口高度
            Dim arrEleDoorThickness() As Double = Nothing '实体门厚度
            Dim arrEleWindowThickness() As Double = Nothing '实体窗厚度
            Dim arrSideHoleArea() As Double = Nothing '洞口面积
            Dim arrEleDoorWidth() As Double = Nothing '实体门宽度
            Dim arrEleDoorHeigth() As Double = Nothing '实体门高度
            Dim arrEleWindowWidth() As Double = Nothing

            Dim maxHeigth As Double = 0 '门窗最大高度
            Dim maxNum As Double = 0 '门窗最大数量

            Dim colArrEmbededDoorLayerCount As New Collection '把门的层数存起来

            ' Door and window deduction areas: the dw/cd pair belongs to the first rule set and
            ' the zc-prefixed pair to the second. Both pairs are produced by CalcDoorWindowArea
            ' below.
            Dim sidedwHoleArea As Double
            Dim sidecdHoleArea As Double
            Dim zcSidedwHoleArea As Double
            Dim zcSidecdHoleArea As Double

            Dim sideHoleVol As Double

            ' Receives the door, window and opening dimension arrays, the embedded-door layer
            ' counts, maxHeigth, maxNum, the formula strings s8 and s3, and the base opening
            ' volume sideHoleVol. An array left Nothing means there are no items of that kind, and
            ' the formula and threshold steps below test for that.
            CalcDoorWidthHeight(colMCD, curEle, arrDoorWidth, arrDoorHeigth, arrWindowWidth, arrWindowHeigth, arrSideHoleWidth, arrSideHoleHeigth,
                    sideHoleVol, s8, arrEleDoorThickness, arrEleWindowThickness, arrSideHoleArea, colArrEmbededDoorLayerCount,
                    arrEleDoorWidth, arrEleDoorHeigth, arrEleWindowWidth, maxHeigth, maxNum, s3)

            ' Three copies of the same base volume. mbSideHoleVol is never increased and goes to
            ' CalcTWallMBVol. sideHoleVol and zcSideHoleVol each grow separately by the openings
            ' above their own threshold.
            Dim mbSideHoleVol As Double = sideHoleVol
            Dim zcSideHoleVol As Double = sideHoleVol

            '内墙门窗8m以上定额面积

            Dim doorwinmax8m As Double = 0
            Dim doorwinmax8mQD As Double = 0
            Dim condition8 As String = 项目名称.扣减超高门窗
            ' Threshold for oversize doors and windows, one value per rule set. When the condition
            ' is not enabled, both become Integer.MaxValue. Scaled by 1000 × 1000 in Double
            ' arithmetic, that is about 2.1 × 10^15, an area no opening exceeds, so no extra
            ' opening is counted.
            If floorParam.calcCondition.Contains(项目名称.扣减超高门窗) Then
                GetConditionValue(condition8, doorwinmax8m, doorwinmax8mQD)
            Else
                doorwinmax8m = Integer.MaxValue
                doorwinmax8mQD = Integer.MaxValue
            End If

            Dim ZCdoorwinmax8m As Double = 0
            Dim ZCdoorwinmax8mQD As Double = 0
            Dim condition8Zc As String = 项目名称.主材扣超高门窗
            ' Same scheme for the main-material threshold pair. These values feed
            ' CalcDoorWindowArea, CalcSubOverheightDoorWindowArea and the mid-height calculations.
            If floorParam.calcCondition.Contains(项目名称.主材扣超高门窗) Then
                GetConditionValue(condition8Zc, ZCdoorwinmax8m, ZCdoorwinmax8mQD)
            Else
                ZCdoorwinmax8m = Integer.MaxValue
                ZCdoorwinmax8mQD = Integer.MaxValue
            End If

            ' Run once per main-material threshold so that each rule set gets its own door and
            ' window deduction areas. ZCdoorwinmax8m yields sidedwHoleArea and sidecdHoleArea;
            ' ZCdoorwinmax8mQD yields the zc-prefixed pair. The threshold is scaled by 1000 × 1000
            ' to match the width × height products.
            CalcDoorWindowArea(arrDoorWidth, arrDoorHeigth, arrWindowWidth, arrWindowHeigth, arrSideHoleWidth, arrSideHoleHeigth, _
                    arrEleDoorThickness, arrEleWindowThickness, arrSideHoleArea, arrEleDoorWidth, arrEleDoorHeigth, arrEleWindowWidth, _
                    ZCdoorwinmax8m * 1000 * 1000, sidedwHoleArea, sidecdHoleArea)

            CalcDoorWindowArea(arrDoorWidth, arrDoorHeigth, arrWindowWidth, arrWindowHeigth, arrSideHoleWidth, arrSideHoleHeigth, _
                    arrEleDoorThickness, arrEleWindowThickness, arrSideHoleArea, arrEleDoorWidth, arrEleDoorHeigth, arrEleWindowWidth, _
                    ZCdoorwinmax8mQD * 1000 * 1000, zcSidedwHoleArea, zcSidecdHoleArea)

            '门窗8m以上面积组合公式
            Dim gd As Double
            Dim zd As Double
            Dim gdQD As Double
            Dim zdQD As Double
            Dim Cj_Colldoorwin8m_6 As New Collection
            Dim Cj_ZCColldoorwin8m_6 As New Collection
            ' Oversize door and window figures for each main-material threshold. gd, zd and
            ' Cj_Colldoorwin8m_6 belong to the first rule set, and gdQD, zdQD and
            ' Cj_ZCColldoorwin8m_6 to the second. Each triple is passed only to the calculations
            ' of its own rule set.
            CalcSubOverheightDoorWindowArea(colMCD, m_doc, m_app, curEle, CGCondition, ZCdoorwinmax8m * 1000 * 1000, gd, zd, Cj_Colldoorwin8m_6)
            CalcSubOverheightDoorWindowArea(colMCD, m_doc, m_app, curEle, CGCondition, ZCdoorwinmax8mQD * 1000 * 1000, gdQD, zdQD, Cj_ZCColldoorwin8m_6)

            '--------------计算门窗洞面积--------------

            If arrDoorWidth IsNot Nothing OrElse arrEleDoorThickness IsNot Nothing Then
                ' The door formula text ends with a separator character, which the next step
                ' removes. s2 is built the same way from the window arrays; with no windows it
                ' keeps its initial empty string.
                s1 = ReturnDoorWindowFormula(arrDoorWidth, arrDoorHeigth, arrEleDoorThickness)
                '去掉最后一个 ‘，’
                s1 = s1.Substring(0, s1.Length - 1)
            Else
                s1 = ""
            End If

            If arrWindowWidth IsNot Nothing OrElse arrEleWindowThickness IsNot Nothing Then
                s2 = ReturnDoorWindowFormula(arrWindowWidth, arrWindowHeigth, arrEleWindowThickness)
                '去掉最后一个 ‘，’
                s2 = s2.Substring(0, s2.Length - 1)
            End If

            ' Adds to sideHoleVol every opening whose area exceeds the first deduction threshold,
            ' from width × height pairs and from the listed areas alike. Example: a threshold
            ' value of 8 gives a limit of 8 × 1000 × 1000 = 8,000,000. A 3000 × 3000 opening
            ' (9,000,000) is added; a 2000 × 3000 one (6,000,000) is not.
            If arrSideHoleWidth IsNot Nothing OrElse arrSideHoleArea IsNot Nothing Then
                '精过
                If arrSideHoleWidth IsNot Nothing Then
                    For h As Integer = 0 To arrSideHoleWidth.Length - 1
                        ' The width and height arrays are read with the same index, so they are
                        ' expected to have equal lengths.
                        If arrSideHoleWidth(h) * arrSideHoleHeigth(h) > doorwinmax8m * 1000 * 1000 Then
                            sideHoleVol = sideHoleVol + arrSideHoleWidth(h) * arrSideHoleHeigth(h)
                        End If
                    Next
                End If

                If arrSideHoleArea IsNot Nothing Then
                    For h As Integer = 0 To arrSideHoleArea.Length - 1
                        If arrSideHoleArea(h) > doorwinmax8m * 1000 * 1000 Then
                            sideHoleVol = sideHoleVol + arrSideHoleArea(h)
                        End If
                    Next
                End If
                ' s6 is the formula text for the same openings and threshold. Its last character
                ' is dropped only when text was returned, so an empty result stays empty.
                s6 = ReturnHoleFormula(arrSideHoleWidth, arrSideHoleHeigth, arrSideHoleArea, doorwinmax8m * 1000 * 1000)
                If s6 IsNot Nothing AndAlso s6.Length > 0 Then
                    s6 = s6.Substring(0, s6.Length - 1)
                End If
            Else
                s6 = ""
            End If

            ' Mirror of the step above for the second rule set: zcSideHoleVol and s7 use
            ' doorwinmax8mQD. With equal thresholds both runs start from the same volume and the
            ' same inputs, which is what lets some indicators compute once for both collections.
            If arrSideHoleWidth IsNot Nothing OrElse arrSideHoleArea IsNot Nothing Then

                '主材
                If arrSideHoleWidth IsNot Nothing Then
                    For h As Integer = 0 To arrSideHoleWidth.Length - 1
                        If arrSideHoleWidth(h) * arrSideHoleHeigth(h) > doorwinmax8mQD * 1000 * 1000 Then
                            zcSideHoleVol = zcSideHoleVol + arrSideHoleWidth(h) * arrSideHoleHeigth(h)
                        End If
                    Next
                End If

                If arrSideHoleArea IsNot Nothing Then
                    For h As Integer = 0 To arrSideHoleArea.Length - 1
                        If arrSideHoleArea(h) > doorwinmax8mQD * 1000 * 1000 Then
                            zcSideHoleVol = zcSideHoleVol + arrSideHoleArea(h)
                        End If
                    Next
                End If
                s7 = ReturnHoleFormula(arrSideHoleWidth, arrSideHoleHeigth, arrSideHoleArea, doorwinmax8mQD * 1000 * 1000)
                If s7 IsNot Nothing AndAlso s7.Length > 0 Then
                    s7 = s7.Substring(0, s7.Length - 1)
                End If
            Else
                s7 = ""
            End If
            '定额计算墙的厚度
            IsRegularWall(m_doc, m_app, curEle, 0)
            Dim sspl1 As Double = 0
            Dim sspl2 As Double = 0
            Dim isDefineRule As Boolean = IsUserDefineRule

            '设计定额
            Dim SubDjHoleArea As Double = 0

            '计算订单金边定额扣除洞口
            CalcDTJBDoorWindowHoleArea(colMCD, curEle, colDTJB, SubDjHoleArea)


            If (moshi = 1) Then
                Dim llyinyang1 As Double = ((sspl2 - sspl1) * (height - sideBanArea) - SubDjHoleArea) / 1000 / 1000
            ElseIf (moshi = 2) Then
                Dim llyinyang1 As Double = ((sspl2 - sspl1) * (height - sideBanArea) - SubDjHoleArea) / 1000 / 1000
            ElseIf (moshi = 3) Then
                Dim llyinyang1 As Double = ((sspl2 - sspl1) * (height - sideBanArea) - SubDjHoleArea) / 1000 / 1000
            End If

            '墙和T墙交点集合
            Dim colTWallInters As Collection = New Collection
            Dim colTWallInters1 As Collection = New Collection
            '楼层板和T墙交点集合
            Dim colTWallFloorInter As New Collection

            '墙和T墙Elements交点
            Dim colTWallInters2 As Collection = New Collection
            '墙和墙交点
            If isRectWall Then
                ' Rectangular walls collect the wall–T-wall intersections and, in a separate call,
                ' the floor intersections. colTWallInters2 then stays as the new empty collection.
                GetIntersectWall1(colTwall, colTWallInters, colTWallInters1)
                GetIntersectTWall1(curEle, colTwall, colTWallFloorInter)
            Else
                ' Non-rectangular walls compute one pair of collections and reuse it.
                ' colTWallFloorInter becomes the same Collection object as colTWallInters, and
                ' colTWallInters2 the same as colTWallInters1, so later calls see shared objects,
                ' not copies.
                GetIntersectWall2(colTwall, colTWallInters, colTWallInters1)
                colTWallFloorInter = colTWallInters
                colTWallInters2 = colTWallInters1
            End If

            Dim WireNo As Integer = -1
            Dim HorLineNo As Integer = -1
            Dim tqdtype As String = String.Empty
            Dim tqdhye As String = ""

            ' WireNo and HorLineNo start at -1 and tqdtype empty. Whatever GetTQD leaves in them
            ' decides isMsWall and the top characteristic and remark text added later.
            Call GetTQD(curEle, 单元分类.内墙3, WireNo, HorLineNo, tqdtype, tqdhye)

            Dim isMsWall As Boolean = IsMs(tqdtype)
            ' Only indicators that appear both in this list for the current type and in Count_lst
            ' are computed in the loop below.
            Dim charList As Collection = GetClassnameCount(MemoryProperDataClass.CurType) '构件指标对应列表
            Dim colMemory As Collection = New Collection
            Dim colMemoryQD As Collection = New Collection

            Dim ToClassName As String = MemoryProperDataClass.CurType
            Dim sCls As String = String.Empty

            Dim Count_lst As Collection = GetAppliedCountItem()

            '墙阳角计算方式2015
            Dim calcmethod_yj As CptLib.CalcMethod = GetMethodValue("墙阳角")
            ' Two sets of calculation methods, one per rule set (GetMethodValue and
            ' GetMethodQDValue), for the same four keys. Several indicators compare the modes of
            ' matching pairs before letting one calculation serve both collections.
            Dim calcmethod_yy As CptLib.CalcMethod = GetMethodValue("墙内角")
            Dim calcmethod_tb As CptLib.CalcMethod = GetMethodValue("投墙")
            Dim calcmethod_hj As CptLib.CalcMethod = GetMethodValue("护角")
            Dim calcmethod_yjQD As CptLib.CalcMethod = GetMethodQDValue("墙阳角")
            Dim calcmethod_yyQD As CptLib.CalcMethod = GetMethodQDValue("墙内角")
            Dim calcmethod_tbQD As CptLib.CalcMethod = GetMethodQDValue("投墙")
            Dim calcmethod_hjQD As CptLib.CalcMethod = GetMethodQDValue("护角")

            '孔洞扣除
            Dim hTable As Boolean = False
            Dim hTableVal As Double = 0
            Dim hTableQD As Boolean = False
            Dim hTableValQD As Double = 0
            ' Hole-deduction switches; each is set, with CGCondition as its value, when its
            ' method's mode is MODE_KD. hTable follows 投墙 and goes to the first mid-height area
            ' run, and hTableTZ follows the QD 投墙 and goes to the second. hTableQD and hTableQDTZ
            ' follow the two 墙内角 methods and go to the two volume runs.
            If calcmethod_tb.mode = MODE_KD Then
                hTable = True
                hTableVal = CGCondition
            End If
            If calcmethod_yy.mode = MODE_KD Then
                hTableQD = True
                hTableValQD = CGCondition
            End If
            '图纸孔洞扣除
            Dim hTableTZ As Boolean = False
            Dim hTableValTZ As Double = 0
            If calcmethod_tbQD.mode = MODE_KD Then
                hTableTZ = True
                hTableValTZ = CGCondition
            End If

            Dim hTableQDTZ As Boolean = False
            Dim hTableValQDTZ As Double = 0
            If calcmethod_yyQD.mode = MODE_KD Then
                hTableQDTZ = True
                hTableValQDTZ = CGCondition
            End If

            ' Fallback when no exterior face was found: the entry at index 1 of colWallfaces is
            ' used. List is 0-based, so that is the second face.
            If extWallfaces Is Nothing Then
                extWallfaces = colWallfaces(1)
            End If
            '墙面特征，现浇钢筋混凝土墙
            Dim wallZC As String = ""
            ' wallZC builds up characteristic text in call order: element characteristics, top
            ' characteristics from GetTQD, wall type material, thickness and height, wall form,
            ' mid height and annotation. Every result created in the loop starts with this text.
            AddCharacteristic(curEle, wallZC) '以前这里带了防火等级
            AddTQDCharacteristic(WireNo, HorLineNo, isMsWall, tqdhye, wallZC) '投墙顶特征
            ' The material is read from the wall's type element, fetched by the type id, not from
            ' the instance.
            Dim strWallMaterial As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), BuildingElementsParameters.WALLTYPE_MATERIAL, PubModule.m_doc)
            AddCharacteristic(BuildingElementsParameters.WALLTYPE_MATERIAL, strWallMaterial, wallZC)

            ' Millimetre values divided by 1000; for example ply 200 is recorded as 0.2 and height
            ' 3000 as 3.
            AddCharacteristic(项目名称.墙厚度, CTDbl(ply / 1000), wallZC)
            AddCharacteristic(项目名称.墙高度, CTDbl(height / 1000), wallZC)
            ' The form entry is written only for polyline or arc graphics; any other graphic type
            ' adds no form characteristic.
            If TypeOf CurGraphy Is CadLib.PolyLineBlock Then
                AddCharacteristic(项目名称.墙面形式, 项目名称.直形, wallZC)
            ElseIf TypeOf CurGraphy Is CadLib.ArcBlock Then
                AddCharacteristic(项目名称.墙面形式, 项目名称.弧形, wallZC)
            End If
            AddCharacteristic(项目名称.墙中高, CTDbl(zcHeight / 1000), wallZC)

            '添加墙体注释说明
            Call AddAnnotation(curEle, wallZC)


            ' Each indicator gets two results with the same characteristic and remark:
            ' planZCSideResult ends up in colMemory and planZXTBSideResult in colMemoryQD. When
            ' the user rule set and the compared settings agree, one calculation fills
            ' planZCSideResult and that object goes into both collections. Otherwise each result
            ' is calculated with its own change list. Both collections are keyed by cs, and
            ' Collection.Add raises an error on a repeated key.
            For Each cs As String In charList
                If Count_lst.Contains(cs) Then
                    Dim dictForTotal As New Collection
                    Dim planZCSideResult As New CptLib.CalcResult With {.characteristic = wallZC, .remark = GetRemark(curEle, curValue.cptClass, cs)}
                    Dim planZXTBSideResult As New CptLib.CalcResult With {.characteristic = wallZC, .remark = GetRemark(curEle, curValue.cptClass, cs)}

                    Select Case cs
                        ' Simple indicators store the value in metres in both collections after
                        ' the deduction check content is attached; for example ply 200 gives 0.2.
                        Case 标准名称.定额名称.墙面
                            planZCSideResult.formula = 项目名称.墙面面积 & "(m²)：" & CTDbl(ply / 1000)
                            planZCSideResult.result = ply / 1000
                            GetDedectionsCheckContent(curEle, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)
                            colMemory.Add(planZCSideResult, cs)
                            colMemoryQD.Add(planZCSideResult, cs)
                        ' Theoretical height in metres; for example height 2800 gives 2.8.
                        Case 标准名称.定额名称.墙面高度
                            planZCSideResult.formula = 项目名称.墙面理论高度 & "(m)：" & CTDbl(height / 1000)
                            planZCSideResult.result = height / 1000
                            GetDedectionsCheckContent(curEle, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)
                            colMemory.Add(planZCSideResult, cs)
                            colMemoryQD.Add(planZCSideResult, cs)

                        ' Wall elements use the rounded centre-line length divided by 1000. Other
                        ' elements sum their mid-line lengths in feet times 0.3048. Example: mid
                        ' lines of 10 ft and 5 ft give 15 × 0.3048 = 4.572.
                        Case 标准名称.定额名称.腰线长度
                            If TypeOf curEle Is Wall Then
                                planZCSideResult.formula = 项目名称.总面积 & "(m²):" & CTDbl(zxlen / 1000)
                                planZCSideResult.result = zxlen / 1000
                            Else
                                Dim sumlen As Double = colMidLine.Sum(Function(c) c.Length * 0.3048)
                                planZCSideResult.formula = 项目名称.总面积 & "(m²):" & CTDbl(sumlen)
                                planZCSideResult.result = sumlen
                            End If

                            GetDedectionsCheckContent(curEle, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)

                            colMemory.Add(planZCSideResult, cs)
                            colMemoryQD.Add(planZCSideResult, cs)

                        Case 标准名称.定额名称.T墙板围阳角
                            ' Remark text only. ishj appends the element name followed by 线. isTL
                            ' appends the straight or arc corner note, chosen by the graphic type.
                            If ishj Then
                                planZCSideResult.remark = planZCSideResult.remark & curEle.Name & "线"
                                planZXTBSideResult.remark = planZXTBSideResult.remark & curEle.Name & "线"
                            End If

                            If isTL Then
                                If TypeOf CurGraphy Is CadLib.PolyLineBlock Then
                                    planZCSideResult.remark = planZCSideResult.remark & "(阳角护角)"
                                    planZXTBSideResult.remark = planZXTBSideResult.remark & "(阳角护角)"
                                ElseIf TypeOf CurGraphy Is CadLib.ArcBlock Then
                                    planZCSideResult.remark = planZCSideResult.remark & "(弧形阳角护角)"
                                    planZXTBSideResult.remark = planZXTBSideResult.remark & "(弧形阳角护角)"
                                End If
                            End If

                            AddTQDRemark(WireNo, HorLineNo, isMsWall, tqdhye, planZCSideResult, planZXTBSideResult)


                            ' Without the rule mode the Select exits here, so this indicator adds
                            ' nothing to either collection. The same check ends most of the
                            ' following cases before their calculations.
                            If Not PubModule.isQDDERule Then
                                Exit Select
                            End If

                            Dim colChangeUp As ArrayList = Nothing
                            Dim colChangeDown As ArrayList = Nothing


                            ' GetUserDefineRule is the first operand, so it always runs and fills
                            ' colChangeUp and colChangeDown even when the threshold comparison
                            ' fails. Equal deduction thresholds give equal sideHoleVol and
                            ' zcSideHoleVol and identical hole inputs, so one volume calculation
                            ' can serve both collections.
                            If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) AndAlso doorwinmax8m = doorwinmax8mQD Then
                                Call CalcTWallVol(zxlen, wallSolid, colChangeUp, colTWallInters, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, doorwallTheoryMaxHeigth, sideHoleVol, s1, s6, s2, s3, s8, colArrEmbededDoorLayerCount, isZC, planZCSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)
                            Else
                                '孔洞扣除
                                Call CalcTWallVol(zxlen, wallSolid, colChangeUp, colTWallInters, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, doorwallTheoryMaxHeigth, sideHoleVol, s1, s6, s2, s3, s8, colArrEmbededDoorLayerCount, isZC, planZCSideResult, cs)
                                '图纸孔洞扣除
                                Call CalcTWallVol(zxlen, wallSolid, colChangeDown, colTWallInters, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, doorwallTheoryMaxHeigth, zcSideHoleVol, s1, s7, s2, s3, s8, colArrEmbededDoorLayerCount, isZC, planZXTBSideResult, cs)

                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZXTBSideResult, cs)
                            End If

                        Case 标准名称.定额名称.墙涂底
                            If isTDF Then
                                If TypeOf CurGraphy Is CadLib.PolyLineBlock Then
                                    planZCSideResult.remark = planZCSideResult.remark & "(阳角护角)"
                                    planZXTBSideResult.remark = planZXTBSideResult.remark & "(阳角护角)"
                                ElseIf TypeOf CurGraphy Is CadLib.ArcBlock Then
                                    planZCSideResult.remark = planZCSideResult.remark & "(弧形阳角护角)"
                                    planZXTBSideResult.remark = planZXTBSideResult.remark & "(弧形阳角护角)"
                                End If
                            End If

                            Dim cengao As Double = upheight - zcDownHeight
                            Dim doorwallcenggao As Double = Math.Max(doorwallMax, sideBanArea)
                            ' The basic-quota note is appended separately for each rule set. It is
                            ' checked against that set's own mid height when isWallAmountByHeight
                            ' is set and that mid height exceeds CGCondition.
                            If isWallAmountByHeight AndAlso zcHeight > CGCondition Then
                                planZCSideResult.remark = planZCSideResult.remark & "(墙中高小于等于" & CTDbl(zcHeight) & "，套基础定额）"
                            End If
                            If isWallAmountByHeight AndAlso zcHeightQD > CGCondition Then
                                planZXTBSideResult.remark = planZXTBSideResult.remark & "(墙中高小于等于" & CTDbl(zcHeightQD) & "，套基础定额）"
                            End If

                            If Not PubModule.isQDDERule Then
                                Exit Select
                            End If

                            Dim colChangeUp As ArrayList = Nothing
                            Dim colChangeDown As ArrayList = Nothing

                            ' Sharing requires equal mid heights and equal main-material
                            ' thresholds, since CalcTWallMBVol receives the threshold directly.
                            ' Both runs use the unincreased mbSideHoleVol.
                            If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) AndAlso zcHeight = zcHeightQD AndAlso ZCdoorwinmax8m = ZCdoorwinmax8mQD Then

                                Call CalcTWallMBVol(zxlen, wallSolid, colChangeUp, colTWallInters, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, doorwallTheoryMaxHeigth, mbSideHoleVol, s1, s3, arrSideHoleWidth, arrSideHoleHeigth, arrSideHoleArea, s2, s8, colArrEmbededDoorLayerCount, isZC, ZCdoorwinmax8m, planZCSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                            Else
                                Call CalcTWallMBVol(zxlen, wallSolid, colChangeUp, colTWallInters, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, doorwallTheoryMaxHeigth, mbSideHoleVol, s1, s3, arrSideHoleWidth, arrSideHoleHeigth, arrSideHoleArea, s2, s8, colArrEmbededDoorLayerCount, isZC, ZCdoorwinmax8m, planZCSideResult, cs)
                                Call CalcTWallMBVol(zxlen, wallSolid, colChangeDown, colTWallInters, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, doorwallTheoryMaxHeigth, mbSideHoleVol, s1, s3, arrSideHoleWidth, arrSideHoleHeigth, arrSideHoleArea, s2, s8, colArrEmbededDoorLayerCount, isZC, ZCdoorwinmax8mQD, planZXTBSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZXTBSideResult, cs)

                            End If

                        Case 标准名称.定额名称.T墙板分色面积
                            If isTDF Then
                                If TypeOf CurGraphy Is CadLib.PolyLineBlock Then
                                    planZCSideResult.remark = planZCSideResult.remark & "(阳角护角)"
                                    planZXTBSideResult.remark = planZXTBSideResult.remark & "(阳角护角)"
                                ElseIf TypeOf CurGraphy Is CadLib.ArcBlock Then
                                    planZCSideResult.remark = planZCSideResult.remark & "(弧形阳角护角)"
                                    planZXTBSideResult.remark = planZXTBSideResult.remark & "(弧形阳角护角)"
                                End If
                            End If

                            Dim cengao As Double = upheight - zcDownHeight
                            Dim doorwallcenggao As Double = Math.Max(doorwallMax, sideBanArea)

                            If isWallAmountByHeight AndAlso zcHeight > CGCondition Then
                                planZCSideResult.remark = planZCSideResult.remark & "(墙中高小于等于" & CTDbl(zcHeight) & "，套基础定额）"
                            End If
                            If isWallAmountByHeight AndAlso zcHeightQD > CGCondition Then
                                planZXTBSideResult.remark = planZXTBSideResult.remark & "(墙中高小于等于" & CTDbl(zcHeightQD) & "，套基础定额）"
                            End If

                            If Not PubModule.isQDDERule Then
                                Exit Select
                            End If


                            Dim colChangeUp As ArrayList = Nothing
                            Dim colChangeDown As ArrayList = Nothing

                            ' In the split case, one run gets the first rule set's opening values
                            ' (sideHoleVol, sidedwHoleArea, sidecdHoleArea, s6). The other gets
                            ' the zc-prefixed values and s7. Both receive the same faces, boards
                            ' and intersections.
                            If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) AndAlso zcHeight = zcHeightQD AndAlso ZCdoorwinmax8m = ZCdoorwinmax8mQD Then

                                Call CalcTWallArea(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeUp, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, sidekbBanArea, isZC, doorwallTheoryMaxHeigth, sideHoleVol, sidedwHoleArea, SubDjHoleArea, sidecdHoleArea, s1, s6, s2, s3, s8, colArrEmbededDoorLayerCount, planZCSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                            Else
                                Call CalcTWallArea(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeUp, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, sidekbBanArea, isZC, doorwallTheoryMaxHeigth, sideHoleVol, sidedwHoleArea, SubDjHoleArea, sidecdHoleArea, s1, s6, s2, s3, s8, colArrEmbededDoorLayerCount, planZCSideResult, cs)
                                Call CalcTWallArea(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeDown, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, sidekbBanArea, isZC, doorwallTheoryMaxHeigth, zcSideHoleVol, zcSidedwHoleArea, SubDjHoleArea, zcSidecdHoleArea, s1, s7, s2, s3, s8, colArrEmbededDoorLayerCount, planZXTBSideResult, cs)

                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZXTBSideResult, cs)
                            End If

                        Case 标准名称.定额名称.T墙面分色面积

                            If isTDF Then
                                If TypeOf CurGraphy Is CadLib.PolyLineBlock Then
                                    planZCSideResult.remark = planZCSideResult.remark & "(阳角护角)"
                                    planZXTBSideResult.remark = planZXTBSideResult.remark & "(阳角护角)"
                                ElseIf TypeOf CurGraphy Is CadLib.ArcBlock Then
                                    planZCSideResult.remark = planZCSideResult.remark & "(弧形阳角护角)"
                                    planZXTBSideResult.remark = planZXTBSideResult.remark & "(弧形阳角护角)"
                                End If
                            End If

                            Dim cengao As Double = upheight - zcDownHeight
                            Dim doorwallcenggao As Double = Math.Max(doorwallMax, sideBanArea)

                            If isWallAmountByHeight AndAlso zcHeight > CGCondition Then
                                planZCSideResult.remark = planZCSideResult.remark & "(墙中高小于等于" & CTDbl(zcHeight) & "，套基础定额）"
                            End If
                            If isWallAmountByHeight AndAlso zcHeightQD > CGCondition Then
                                planZXTBSideResult.remark = planZXTBSideResult.remark & "(墙中高小于等于" & CTDbl(zcHeightQD) & "，套基础定额）"
                            End If

                            If Not PubModule.isQDDERule Then
                                Exit Select
                            End If


                            Dim colChangeUp As ArrayList = Nothing
                            Dim colChangeDown As ArrayList = Nothing


                            If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) AndAlso zcHeight = zcHeightQD Then
                                ' Works on the single exterior face chosen earlier rather than on
                                ' the side-face list; sharing needs only equal mid heights.
                                Call CalcTWallFSArea(extWallfaces, moduleSolid, colChangeUp, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, sidekbBanArea, isZC, doorwallTheoryMaxHeigth, sideHoleVol, sidedwHoleArea, SubDjHoleArea, sidecdHoleArea, s1, s6, s2, s3, s8, colArrEmbededDoorLayerCount, planZCSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                            Else
                                Call CalcTWallFSArea(extWallfaces, moduleSolid, colChangeUp, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, sidekbBanArea, isZC, doorwallTheoryMaxHeigth, sideHoleVol, sidedwHoleArea, SubDjHoleArea, sidecdHoleArea, s1, s6, s2, s3, s8, colArrEmbededDoorLayerCount, planZCSideResult, cs)
                                Call CalcTWallFSArea(extWallfaces, moduleSolid, colChangeDown, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, sidekbBanArea, isZC, doorwallTheoryMaxHeigth, zcSideHoleVol, zcSidedwHoleArea, SubDjHoleArea, zcSidecdHoleArea, s1, s7, s2, s3, s8, colArrEmbededDoorLayerCount, planZXTBSideResult, cs)

                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZXTBSideResult, cs)
                            End If

                            '投影面积计算

                        Case 标准名称.定额名称.T墙投影面积

                            If Not PubModule.isQDDERule Then
                                Exit Select
                            End If


                            Dim colChangeUp As ArrayList = Nothing
                            Dim colChangeDown As ArrayList = Nothing

                            ' The projection area depends only on faces, solid, centre-line
                            ' length, intersections and the second board pair. So no further
                            ' equality check is needed before sharing.
                            If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) Then

                                Call CalcTWallProjectionArea(colWallfaces, wallSolid, zxlen, colChangeUp, colTWallInters, colTWallInters1, colLineRFBoard, colVecRFBoard, planZCSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                            Else
                                Call CalcTWallProjectionArea(colWallfaces, wallSolid, zxlen, colChangeUp, colTWallInters, colTWallInters1, colLineRFBoard, colVecRFBoard, planZCSideResult, cs)
                                Call CalcTWallProjectionArea(colWallfaces, wallSolid, zxlen, colChangeDown, colTWallInters, colTWallInters1, colLineRFBoard, colVecRFBoard, planZXTBSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZXTBSideResult, cs)
                            End If


                        Case 标准名称.定额名称.T墙弧形面积
                            ' For graphics that are not arcs no arc area is computed. The TQD text
                            ' is cleared, the deduction check content is attached, and the result
                            ' is stored in both collections before leaving the Select.
                            If Not TypeOf CurGraphy Is CadLib.ArcBlock Then
                                planZCSideResult.TQD = ""
                                GetDedectionsCheckContent(curEle, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)
                                Exit Select
                            End If
                            Dim cengao As Double = upheight - zcDownHeight
                            Dim doorwallcenggao As Double = Math.Max(doorwallMax, sideBanArea)

                            If isWallAmountByHeight AndAlso zcHeight > CGCondition Then
                                planZCSideResult.remark = planZCSideResult.remark & "(墙中高小于等于" & CTDbl(zcHeight) & "，套基础定额）"
                            End If
                            If isWallAmountByHeight AndAlso zcHeightQD > CGCondition Then
                                planZXTBSideResult.remark = planZXTBSideResult.remark & "(墙中高小于等于" & CTDbl(zcHeightQD) & "，套基础定额）"
                            End If

                            If Not PubModule.isQDDERule Then
                                Exit Select
                            End If


                            Dim colChangeUp As ArrayList = Nothing
                            Dim colChangeDown As ArrayList = Nothing

                            If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) AndAlso zcHeight = zcHeightQD Then

                                Call CalcTWallArea(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeUp, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, sidekbBanArea, isZC, doorwallTheoryMaxHeigth, sideHoleVol, sidedwHoleArea, SubDjHoleArea, sidecdHoleArea, s1, s6, s2, s3, s8, colArrEmbededDoorLayerCount, planZCSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                            Else
                                Call CalcTWallArea(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeUp, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, sidekbBanArea, isZC, doorwallTheoryMaxHeigth, sideHoleVol, sidedwHoleArea, SubDjHoleArea, sidecdHoleArea, s1, s6, s2, s3, s8, colArrEmbededDoorLayerCount, planZCSideResult, cs)
                                Call CalcTWallArea(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeDown, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, sidekbBanArea, isZC, doorwallTheoryMaxHeigth, zcSideHoleVol, zcSidedwHoleArea, SubDjHoleArea, zcSidecdHoleArea, s1, s7, s2, s3, s8, colArrEmbededDoorLayerCount, planZXTBSideResult, cs)

                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZXTBSideResult, cs)
                            End If

                        Case 标准名称.定额名称.墙底膨胀条带长
                            If Not PubModule.isQDDERule Then
                                Exit Select
                            End If


                            Dim colChangeUp As ArrayList = Nothing
                            Dim colChangeDown As ArrayList = Nothing

                            ' Besides the change list, the precision value is the only per-rule
                            ' input, so sharing requires DedMcmPRECISION to equal
                            ' DedMcmPRECISIONQD.
                            If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                                Call CalcTWallDTJB(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeUp, colTWallInters, colTWallInters1, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, SubDjHoleArea, DedMcmPRECISION, planZCSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                            Else
                                Call CalcTWallDTJB(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeUp, colTWallInters, colTWallInters1, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, SubDjHoleArea, DedMcmPRECISION, planZCSideResult, cs)
                                Call CalcTWallDTJB(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeDown, colTWallInters, colTWallInters1, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, SubDjHoleArea, DedMcmPRECISIONQD, planZXTBSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZXTBSideResult, cs)
                            End If

                            '墙中高
                        Case 标准名称.定额名称.涂料墙面中高
                            ' When the rule name lacks 墙面保温墙面 and CGCondition is 0, the result is
                            ' stored with only its deduction check content. Continue For then
                            ' moves to the next indicator, skipping everything below.
                            If Not PubModule.curCalcRuleName.Contains("墙面保温墙面") AndAlso PubModule.CGCondition = 0 Then
                                GetDedectionsCheckContent(curEle, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                                Continue For
                            End If

                            Dim zhongylGcs As Integer = 0
                            Dim zhongylIbcs As Integer = 0
                            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, zhongylGcs, zhongylIbcs)
                            Dim zhongyl As Integer = zhongylGcs - zcDownHeight
                            Dim doorwallcenggao As Double = Math.Max(doorwallMax, sideBanArea)

                            If PubModule.isQDDERule Then

                                Dim colChangeUp As ArrayList = Nothing
                                Dim colChangeDown As ArrayList = Nothing


                                ' Sharing needs every input that differs between the two
                                ' CalcTWallCGArea runs to match: mid heights, upper heights,
                                ' main-material thresholds, and the 投墙, 护角 and 阳角 modes. The
                                ' separate runs also swap in gdQD, zdQD, the zc opening areas,
                                ' Cj_ZCColldoorwin8m_6 and the TZ hole switch.
                                If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) AndAlso zcHeight = zcHeightQD AndAlso zcUpHeight = zcUpHeightQD AndAlso zcHeight = zcHeightQD AndAlso ZCdoorwinmax8m = ZCdoorwinmax8mQD AndAlso _
                                     calcmethod_tb.mode = calcmethod_tbQD.mode AndAlso calcmethod_hj.mode = calcmethod_hjQD.mode AndAlso calcmethod_yj.mode = calcmethod_yjQD.mode Then

                                    Call CalcTWallCGArea(colWallfaces, TWallSideFacesList, moduleSolid, colObj, doorwallMax, zcHeight, zcUpHeight, zcDownHeight, colChangeUp, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, isZC, doorwallTheoryMaxHeigth, sidedwHoleArea, gd, SubDjHoleArea, sidecdHoleArea, zd, colArrEmbededDoorLayerCount, Cj_Colldoorwin8m_6, hTable, hTableVal, calcmethod_tb, calcmethod_hj, calcmethod_yj, planZCSideResult, cs, wallZC)

                                    colMemory.Add(planZCSideResult, cs)
                                    colMemoryQD.Add(planZCSideResult, cs)
                                Else
                                    Call CalcTWallCGArea(colWallfaces, TWallSideFacesList, moduleSolid, colObj, doorwallMax, zcHeight, zcUpHeight, zcDownHeight, colChangeUp, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, isZC, doorwallTheoryMaxHeigth, sidedwHoleArea, gd, SubDjHoleArea, sidecdHoleArea, zd, colArrEmbededDoorLayerCount, Cj_Colldoorwin8m_6, hTable, hTableVal, calcmethod_tb, calcmethod_hj, calcmethod_yj, planZCSideResult, cs, wallZC)
                                    Call CalcTWallCGArea(colWallfaces, TWallSideFacesList, moduleSolid, colObj, doorwallMax, zcHeightQD, zcUpHeightQD, zcDownHeight, colChangeDown, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, isZC, doorwallTheoryMaxHeigth, zcSidedwHoleArea, gdQD, SubDjHoleArea, zcSidecdHoleArea, zdQD, colArrEmbededDoorLayerCount, Cj_ZCColldoorwin8m_6, hTableTZ, hTableValTZ, calcmethod_tbQD, calcmethod_hjQD, calcmethod_yjQD, planZXTBSideResult, cs, wallZC)

                                    colMemory.Add(planZCSideResult, cs)
                                    colMemoryQD.Add(planZXTBSideResult, cs)
                                End If
                            Else
                                ' Without the rule mode only the deduction check content is
                                ' attached, here taken from the side-face list.
                                GetDedectionsCheckContent(colWallfaces, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)
                            End If


                        Case 标准名称.定额名称.涂料墙面宝温硬包中高
                            ' Same early exit as for 涂料墙面中高, but without attaching deduction check
                            ' content.
                            If Not PubModule.curCalcRuleName.Contains("墙面保温墙面") AndAlso PubModule.CGCondition = 0 Then

                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                                Continue For
                            End If

                            Dim colPlanUpwall As Collection = New Collection
                            Dim colPlanDownwall As Collection = New Collection

                            '按定额容差计算
                            If Not PubModule.isQDDERule Then
                                Exit Select
                            End If

                            Dim jiaojiaoUpVal As Collection = Nothing
                            Dim jiaojiaoDownVal As Collection = Nothing
                            ' jiaojiaoUpVal and jiaojiaoDownVal are read as flat lists of pairs.
                            ' Position i holds a height in metres and i + 1 the key under which
                            ' that height's result is stored, so the loops start at 1 and step by
                            ' 2.
                            GetItemAddValue(MemoryProperDataClass.CurType, cs, 项目名称.墙中高, jiaojiaoUpVal, jiaojiaoDownVal)
                            Dim colChangeUp As ArrayList = Nothing
                            Dim colChangeDown As ArrayList = Nothing
                            If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) AndAlso zcHeight = zcHeightQD AndAlso ZCdoorwinmax8m = ZCdoorwinmax8mQD AndAlso calcmethod_tb.mode = calcmethod_tbQD.mode AndAlso _
                                   calcmethod_hj.mode = calcmethod_hjQD.mode AndAlso calcmethod_yj.mode = calcmethod_yjQD.mode Then

                                ' colTotal caches one result per height, so a height listed twice
                                ' is computed once. In this shared branch the down list can reuse
                                ' results cached by the up list.
                                Dim colTotal As New Collection

                                If jiaojiaoUpVal.Count > 0 Then
                                    For i As Integer = 1 To jiaojiaoUpVal.Count Step 2
                                        If colTotal.Contains(CStr(jiaojiaoUpVal(i))) Then
                                            planZXTBSideResult = colTotal(jiaojiaoUpVal(i)).Copy
                                            colPlanDownwall.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i + 1)))
                                        Else
                                            ' Height in metres scaled to millimetres, e.g. 3.6 →
                                            ' 3600. The module is computed only when the mid
                                            ' height exceeds it; otherwise the copy stored is of
                                            ' the result object as it stands. Example: zcHeight
                                            ' 5000 with heights 3.6 and 8 computes at 3600 and
                                            ' stores a copy of that result for 8 as well.
                                            Dim gc1 As Double = CDbl(jiaojiaoUpVal(i) * 1000)
                                            If zcHeight > gc1 Then
                                                Call CalcWallCGModule(curEle, colWallfaces, TWallSideFacesList, wallSolid, colObj, gc1, ZCdoorwinmax8m, zcHeight, colChangeUp, calcmethod_hj.mode, calcmethod_yj.mode, calcmethod_tb.mode, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, cs, planZXTBSideResult, wallZC)
                                            End If
                                            ' Results from the up list go to colPlanDownwall,
                                            ' which is added to colMemory; results from the down
                                            ' list go to colPlanUpwall, which is added to
                                            ' colMemoryQD. A copy is stored each time, while the
                                            ' same result object is reused by the next iteration.
                                            colPlanDownwall.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i + 1)))
                                            colTotal.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i)))

                                        End If
                                    Next
                                End If


                                If jiaojiaoDownVal.Count > 0 Then
                                    For i As Integer = 1 To jiaojiaoDownVal.Count Step 2
                                        If colTotal.Contains(CStr(jiaojiaoDownVal(i))) Then
                                            planZCSideResult = colTotal(jiaojiaoDownVal(i)).Copy
                                            colPlanUpwall.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i + 1)))
                                        Else
                                            Dim gc1 As Double = CDbl(jiaojiaoDownVal(i) * 1000)
                                            If zcHeightQD > gc1 Then
                                                Call CalcWallCGModule(curEle, colWallfaces, TWallSideFacesList, wallSolid, colObj, gc1, ZCdoorwinmax8mQD, zcHeightQD, colChangeDown, calcmethod_hjQD.mode, calcmethod_yjQD.mode, calcmethod_tbQD.mode, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, cs, planZCSideResult, wallZC)
                                            End If
                                            colPlanUpwall.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i + 1)))
                                            colTotal.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i)))

                                        End If
                                    Next
                                End If

                                ' Here each collection receives, under cs, a Collection of
                                ' per-height results rather than a single CalcResult.
                                colMemory.Add(colPlanDownwall, cs)
                                colMemoryQD.Add(colPlanUpwall, cs)
                            Else

                                ' The split branch keeps two caches, colTotalCg and colTotalCgXt,
                                ' so a height computed for one rule set is not reused for the
                                ' other. Each list runs with its own threshold, mid height, change
                                ' list and modes.
                                Dim colTotalCg As New Collection
                                If jiaojiaoUpVal.Count > 0 Then
                                    For i As Integer = 1 To jiaojiaoUpVal.Count Step 2
                                        If colTotalCg.Contains(CStr(jiaojiaoUpVal(i))) Then
                                            planZXTBSideResult = colTotalCg(jiaojiaoUpVal(i)).Copy
                                            colPlanDownwall.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i + 1)))
                                        Else
                                            Dim gc1 As Double = CDbl(jiaojiaoUpVal(i) * 1000)
                                            If zcHeight > gc1 Then
                                                Call CalcWallCGModule(curEle, colWallfaces, TWallSideFacesList, moduleSolid, colObj, gc1, ZCdoorwinmax8m, zcHeight, colChangeUp, calcmethod_hj.mode, calcmethod_yj.mode, calcmethod_tb.mode, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, cs, planZXTBSideResult, wallZC)
                                            End If
                                            colPlanDownwall.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i + 1)))
                                            colTotalCg.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i)))
                                        End If
                                    Next
                                End If

                                Dim colTotalCgXt As New Collection
                                If jiaojiaoDownVal.Count > 0 Then
                                    For i As Integer = 1 To jiaojiaoDownVal.Count Step 2
                                        If colTotalCgXt.Contains(CStr(jiaojiaoDownVal(i))) Then
                                            planZCSideResult = colTotalCgXt(jiaojiaoDownVal(i)).Copy
                                            colPlanUpwall.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i + 1)))
                                        Else
                                            Dim gc1 As Double = CDbl(jiaojiaoDownVal(i) * 1000)
                                            If zcHeightQD > gc1 Then
                                                Call CalcWallCGModule(curEle, colWallfaces, TWallSideFacesList, moduleSolid, colObj, gc1, ZCdoorwinmax8mQD, zcHeightQD, colChangeDown, calcmethod_hjQD.mode, calcmethod_yjQD.mode, calcmethod_tbQD.mode, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, cs, planZCSideResult, wallZC)
                                            End If
                                            colPlanUpwall.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i + 1)))
                                            colTotalCgXt.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i)))
                                        End If
                                    Next
                                End If

                                colMemory.Add(colPlanDownwall, cs)
                                colMemoryQD.Add(colPlanUpwall, cs)
                            End If

                        Case 标准名称.定额名称.墙面中高
                            If Not PubModule.curCalcRuleName.Contains("墙面保温墙面") AndAlso PubModule.CGCondition = 0 Then
                                colMemory.Add(planZCSideResult, cs)

                                colMemoryQD.Add(planZCSideResult, cs)

                                Continue For
                            End If


                            Dim colPlanUpwall As Collection = New Collection
                            Dim colPlanDownwall As Collection = New Collection

                            '按定额容差计算
                            If Not PubModule.isQDDERule Then
                                Exit Select
                            End If


                            Dim jiaojiaoUpVal As Collection = Nothing
                            Dim jiaojiaoDownVal As Collection = Nothing
                            GetItemAddValue(MemoryProperDataClass.CurType, cs, 项目名称.墙中高, jiaojiaoUpVal, jiaojiaoDownVal)
                            Dim colChangeUp As ArrayList = Nothing
                            Dim colChangeDown As ArrayList = Nothing
                            ' 墙面中高 follows the same pair-list scheme, but sharing needs only equal
                            ' mid heights. Each listed height is still cached and stored under the
                            ' key that follows it.
                            If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) AndAlso zcHeight = zcHeightQD Then

                                Dim colTotal As New Collection
                                If jiaojiaoUpVal.Count > 0 Then
                                    For i As Integer = 1 To jiaojiaoUpVal.Count Step 2
                                        If colTotal.Contains(CStr(jiaojiaoUpVal(i))) Then
                                            planZXTBSideResult = colTotal(jiaojiaoUpVal(i)).Copy
                                            colPlanDownwall.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i + 1)))
                                        Else
                                            Dim gc1 As Double = CDbl(jiaojiaoUpVal(i) * 1000)
                                            ' CalcWallCGModule1 runs whenever the mid height
                                            ' exceeds CGCondition, not the listed height. Example:
                                            ' with CGCondition 3600, zcHeight 4000 computes every
                                            ' listed height, while zcHeight 3000 computes none.
                                            ' Then every stored copy holds only the characteristic
                                            ' and remark.
                                            If zcHeight > CGCondition Then
                                                Call CalcWallCGModule1(curEle, colWallfaces, TWallSideFacesList, moduleSolid, colObj, gc1, ZCdoorwinmax8m, zcHeight, colChangeUp, calcmethod_hj.mode, calcmethod_yj.mode, calcmethod_tb.mode, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, cs, planZXTBSideResult, wallZC)
                                            End If
                                            colPlanDownwall.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i + 1)))
                                            colTotal.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i)))

                                        End If
                                    Next
                                End If


                                If jiaojiaoDownVal.Count > 0 Then
                                    For i As Integer = 1 To jiaojiaoDownVal.Count Step 2
                                        If colTotal.Contains(CStr(jiaojiaoDownVal(i))) Then
                                            planZCSideResult = colTotal(jiaojiaoDownVal(i)).Copy
                                            colPlanUpwall.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i + 1)))
                                        Else
                                            Dim gc1 As Double = CDbl(jiaojiaoDownVal(i) * 1000)
                                            If zcHeightQD > CGCondition Then
                                                Call CalcWallCGModule1(curEle, colWallfaces, TWallSideFacesList, moduleSolid, colObj, gc1, ZCdoorwinmax8mQD, zcHeightQD, colChangeDown, calcmethod_hjQD.mode, calcmethod_yjQD.mode, calcmethod_tbQD.mode, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, cs, planZCSideResult, wallZC)
                                            End If
                                            colPlanUpwall.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i + 1)))
                                            colTotal.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i)))

                                        End If
                                    Next
                                End If

                                colMemory.Add(colPlanDownwall, cs)
                                colMemoryQD.Add(colPlanUpwall, cs)
                            Else
                                Dim colTotalCg As New Collection
                                If jiaojiaoUpVal.Count > 0 Then
                                    For i As Integer = 1 To jiaojiaoUpVal.Count Step 2
                                        If colTotalCg.Contains(CStr(jiaojiaoUpVal(i))) Then
                                            planZXTBSideResult = colTotalCg(jiaojiaoUpVal(i)).Copy
                                            colPlanDownwall.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i + 1)))
                                        Else
                                            Dim gc1 As Double = CDbl(jiaojiaoUpVal(i) * 1000)
                                            If zcHeight > CGCondition Then
                                                Call CalcWallCGModule1(curEle, colWallfaces, TWallSideFacesList, moduleSolid, colObj, gc1, ZCdoorwinmax8m, zcHeight, colChangeUp, calcmethod_hj.mode, calcmethod_yj.mode, calcmethod_tb.mode, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, cs, planZXTBSideResult, wallZC)
                                            End If
                                            colPlanDownwall.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i + 1)))
                                            colTotalCg.Add(planZXTBSideResult.Copy, CStr(jiaojiaoUpVal(i)))
                                        End If
                                    Next
                                End If

                                Dim colTotalCgXt As New Collection
                                If jiaojiaoDownVal.Count > 0 Then
                                    For i As Integer = 1 To jiaojiaoDownVal.Count Step 2
                                        If colTotalCgXt.Contains(CStr(jiaojiaoDownVal(i))) Then
                                            planZCSideResult = colTotalCgXt(jiaojiaoDownVal(i)).Copy
                                            colPlanUpwall.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i + 1)))
                                        Else
                                            Dim gc1 As Double = CDbl(jiaojiaoDownVal(i) * 1000)
                                            If zcHeightQD > CGCondition Then
                                                Call CalcWallCGModule1(curEle, colWallfaces, TWallSideFacesList, moduleSolid, colObj, gc1, ZCdoorwinmax8mQD, zcHeightQD, colChangeDown, calcmethod_hjQD.mode, calcmethod_yjQD.mode, calcmethod_tbQD.mode, colTWallFloorInter, colTWallInters2, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, cs, planZCSideResult, wallZC)
                                            End If
                                            colPlanUpwall.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i + 1)))
                                            colTotalCgXt.Add(planZCSideResult.Copy, CStr(jiaojiaoDownVal(i)))
                                        End If
                                    Next
                                End If

                                colMemory.Add(colPlanDownwall, cs)
                                colMemoryQD.Add(colPlanUpwall, cs)
                            End If

                        ' 顶面 results split only on GetUserDefineRule and use totalZXLen with both
                        ' intersection collections.
                        Case 标准名称.定额名称.T墙顶面
                            If PubModule.isQDDERule Then

                                Dim colChangeUp As ArrayList = Nothing
                                Dim colChangeDown As ArrayList = Nothing

                                If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) Then

                                    Call CalcTWallTopArea(wallSolid, totalZXLen, colChangeUp, colTWallInters, colTWallInters1, planZCSideResult, cs)
                                    colMemory.Add(planZCSideResult, cs)
                                    colMemoryQD.Add(planZCSideResult, cs)

                                Else
                                    Call CalcTWallTopArea(wallSolid, totalZXLen, colChangeUp, colTWallInters, colTWallInters1, planZCSideResult, cs)
                                    Call CalcTWallTopArea(wallSolid, totalZXLen, colChangeDown, colTWallInters, colTWallInters1, planZXTBSideResult, cs)
                                    colMemory.Add(planZCSideResult, cs)
                                    colMemoryQD.Add(planZXTBSideResult, cs)
                                End If
                            Else
                                ' Without the rule mode the top face is fetched with False, unlike
                                ' the True used for the height range, and only gets deduction
                                ' check content.
                                Dim topFace As Face = CalcGeometry3D.GetTopFace(curEle, False)

                                GetDedectionsCheckContent(topFace, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)
                            End If

                        Case 标准名称.定额名称.T墙顶面膨胀条带长
                            If Not PubModule.curCalcRuleName.Contains("墙面保温墙面") AndAlso PubModule.CGCondition = 0 Then
                                GetDedectionsCheckContent(curEle, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                                Continue For
                            End If

                            Dim layer1 As Level = Nothing
                            Try
                                ' The level is first resolved by elevation. If that throws or
                                ' returns Nothing, the bounding-box lookup is used. layerheigth is
                                ' the distance to the next level in millimetres (levels at 0 ft
                                ' and 10 ft give 3048) and stays 0 when either level is missing.
                                layer1 = CType(Elevation.GetElementElevation(m_doc, curEle, listProjectLevel), Level)
                            Catch ex As Exception
                                layer1 = Elevation.GetElementElevationByBox(m_doc, curEle, listProjectLevel)
                            End Try
                            If layer1 Is Nothing Then
                                layer1 = Elevation.GetElementElevationByBox(m_doc, curEle, listProjectLevel)
                            End If

                            Dim layer2 As Level = Elevation.GetNextLevel(m_doc, layer1, listProjectLevel)
                            Dim layerheigth As Double = 0
                            If layer1 IsNot Nothing AndAlso layer2 IsNot Nothing Then layerheigth = Math.Abs((layer2.Elevation * 304.8) - (layer1.Elevation * 304.8))


                            If Not PubModule.isQDDERule Then
                                Exit Select
                            End If


                            Dim colChangeUp As ArrayList = Nothing
                            Dim colChangeDown As ArrayList = Nothing

                            ' Same sharing rule on the precision pair as the bottom strip above,
                            ' here using CalcTWallDTJBCG.
                            If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                                Call CalcTWallDTJBCG(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeUp, colTWallInters, colTWallInters1, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, SubDjHoleArea, DedMcmPRECISION, planZCSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                            Else    '图纸金边板扣除
                                Call CalcTWallDTJBCG(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeUp, colTWallInters, colTWallInters1, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, SubDjHoleArea, DedMcmPRECISION, planZCSideResult, cs)
                                Call CalcTWallDTJBCG(colWallfaces, TWallSideFacesList, moduleSolid, colObj, colChangeDown, colTWallInters, colTWallInters1, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard, colYXParam, colLJYParam, SubDjHoleArea, DedMcmPRECISIONQD, planZXTBSideResult, cs)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZXTBSideResult, cs)

                            End If

                        Case 标准名称.定额名称.涂料墙体体积中高
                            If Not PubModule.curCalcRuleName.Contains("墙面保温墙面") AndAlso PubModule.CGCondition = 0 Then
                                GetDedectionsCheckContent(curEle, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)

                                Continue For
                            End If
                            Dim cengaoDown As Integer = 0
                            Dim cengaoUp As Integer = 0
                            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, cengaoDown, cengaoUp)
                            ' cengao is the first height returned by GetWallAbsoluteUDHeight minus
                            ' zcDownHeight.
                            Dim cengao As Integer = cengaoDown - zcDownHeight


                            ' The volume runs when user rules are enabled, or when cengao minus
                            ' sideBanArea exceeds CGCondition. Example: cengao 4500, sideBanArea
                            ' 300 and CGCondition 3600 give 4200 > 3600, so it runs. With cengao
                            ' 3800 the value is 3500, so only the deduction check content is
                            ' stored.
                            If (IsUserDefineRule) OrElse cengao - sideBanArea > CGCondition Then
                                If PubModule.isQDDERule Then

                                    Dim colChangeUp As ArrayList = Nothing
                                    Dim colChangeDown As ArrayList = Nothing

                                    ' Sharing needs equal mid heights, equal deduction thresholds,
                                    ' and equal 墙内角, 护角 and 阳角 modes. The split runs pass
                                    ' zcHeightQD, zcSideHoleVol, gdQD, s7, Cj_ZCColldoorwin8m_6,
                                    ' the QDTZ hole switch, doorwinmax8mQD and the QD methods to
                                    ' the second result. Both runs use the same cengao.
                                    If GetUserDefineRule(ToClassName, cs, colChangeUp, colChangeDown) And zcHeight = zcHeightQD AndAlso doorwinmax8m = doorwinmax8mQD AndAlso calcmethod_yy.mode = calcmethod_yyQD.mode AndAlso calcmethod_hj.mode = calcmethod_hjQD.mode AndAlso calcmethod_yj.mode = calcmethod_yjQD.mode Then
                                        Call CalcTWallCGVol(zxlen, wallSolid, cengao, zcHeight, colChangeUp,
                                            colTWallInters, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard,
                                             sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, doorwallTheoryMaxHeigth,
                                             isZC, sideHoleVol, gd, s1, s6, s2, s8, colArrEmbededDoorLayerCount, Cj_Colldoorwin8m_6,
                                             hTableQD, hTableValQD, doorwinmax8m, calcmethod_yy, calcmethod_hj, calcmethod_yj, planZCSideResult, cs, wallZC)

                                        colMemory.Add(planZCSideResult, cs)
                                        colMemoryQD.Add(planZCSideResult, cs)
                                    Else

                                        Call CalcTWallCGVol(zxlen, wallSolid, cengao, zcHeight, colChangeUp,
                                            colTWallInters, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard,
                                             sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, doorwallTheoryMaxHeigth,
                                             isZC, sideHoleVol, gd, s1, s6, s2, s8, colArrEmbededDoorLayerCount, Cj_Colldoorwin8m_6,
                                             hTableQD, hTableValQD, doorwinmax8m, calcmethod_yy, calcmethod_hj, calcmethod_yj, planZCSideResult, cs, wallZC)

                                        Call CalcTWallCGVol(zxlen, wallSolid, cengao, zcHeightQD, colChangeDown,
                                            colTWallInters, colLineBoard, colVecBoard, colLineRFBoard, colVecRFBoard,
                                             sideBanArea, colKBbanLen, sidekbBanArea, colKBbanVol, doorwallTheoryMaxHeigth,
                                             isZC, zcSideHoleVol, gdQD, s1, s7, s2, s8, colArrEmbededDoorLayerCount, Cj_ZCColldoorwin8m_6,
                                             hTableQDTZ, hTableValQDTZ, doorwinmax8mQD, calcmethod_yyQD, calcmethod_hjQD, calcmethod_yjQD, planZXTBSideResult, cs, wallZC)


                                        colMemory.Add(planZCSideResult, cs)
                                        colMemoryQD.Add(planZXTBSideResult, cs)
                                    End If
                                Else
                                    GetDedectionsCheckContent(curEle, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)
                                    colMemory.Add(planZCSideResult, cs)
                                    colMemoryQD.Add(planZCSideResult, cs)
                                End If


                            Else
                                GetDedectionsCheckContent(curEle, dictForTotal, MemoryProperDataClass.CurType, cs, planZCSideResult)
                                colMemory.Add(planZCSideResult, cs)
                                colMemoryQD.Add(planZCSideResult, cs)
                            End If

                        ' Indicators without a case get their formula and result cleared, but
                        ' nothing is added to either collection.
                        Case Else
                            planZCSideResult.formula = ""
                            planZCSideResult.result = 0
                    End Select
                End If
            Next

            ' After all indicators, each collection is evaluated in its own mode (ZDYDE for
            ' colMemory, ZDYQD for colMemoryQD) and the two are combined by GetQDResult. The QD
            ' collection is then passed to GetEnterpriseResult. Without the rule mode, the
            ' collected entries are not passed on here.
            If PubModule.isQDDERule Then
                GetItemResult(colMemory, BaseGraphy.Mode.ZDYDE)
                GetItemResult(colMemoryQD, BaseGraphy.Mode.ZDYQD)

                GetQDResult(colMemory, colMemoryQD)

                GetEnterpriseResult(colMemoryQD)
            End If

        End If

    End Sub

#End Region


End Class
