' Sorts the elements that intersect an anti-static floor board into per-category lists, and
' measures the slab-edge solids attached to it. GetAllFloorInterElems reads each intersecting
' element's class name and files it into BoardClass list fields. Slab edges are split out first,
' by material and by whether their link parameter names this floor. GetSlabEdgeInfo turns a
' collection of such slab edges into one unioned solid, a cubic-metre volume with its summation
' formula, and bottom and side face areas in square metres. BoardInterElem, BoardVolInfo and
' BoardModuleInfo group per-category collections, volumes and module values, and BoardModuleInfo's
' + operator lets module results be summed.
Imports Autodesk.Revit.DB
Imports GraphicsMathLib
Imports ComponentLib
Imports CommonLib
Imports ReportCommonLib
Imports CptLib
Imports System.Windows.Controls
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraEditors.Filtering
Imports System.Windows.Media.Media3D
Imports System
Imports BBComponentClass
Imports Autodesk.Revit.DB.Visual
Imports ComponentProper
Imports System.Windows.Documents
Imports SqlDbOperating.SqlDbClass
Imports CadLib
Imports Autodesk.Revit.UI
Imports RevitCXConversionLib
Imports ReportCommonLib.ReportCommonClass
Imports SqlDB
Imports System.Data.OleDb
Imports RevitLib
Imports ElevationLib
Partial Public Class BoardClass
    Inherits BaseGraphy

    '防静电地板

    '----------得到所有与之相交的包括楼梯yzl ，楼板GetInterInElem---
    Private Sub GetAllFloorInterElems(ByVal doc As Document, ByVal floor As Element)

        ' Candidates come from the region around the floor; if the helper returns Nothing, no list
        ' is touched.
        Dim colElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, floor, False, False, False)
        If colElems Is Nothing Then
            Exit Sub
        End If
        For Each elem As Element In colElems
            ' The floor's own element, when returned among the candidates, goes only to
            ' colCrossBoard1 and is never classified by class name.
            If elem.Id.IntegerValue = floor.Id.IntegerValue Then
                Me.colCrossBoard1.Add(elem)
            Else
                ' Slab edges are filtered before the general switch. Only those whose STR_MAT is
                ' one of the two anti-static floor names are kept, and every kept one goes to
                ' colSlabEdge1.
                If TypeOf elem Is SlabEdge Then
                    Dim floorCLASSNAME As String = RevitDBOClass.GetProperValue(elem, doc, "STR_MAT")
                    If floorCLASSNAME Is Nothing OrElse (floorCLASSNAME <> "防静电地板" AndAlso floorCLASSNAME <> "抗静电地板") Then Continue For
                    Me.colSlabEdge1.Add(elem)
                    ' The link parameter holds a floor's integer id as text. An empty or missing
                    ' value leaves the edge only in colSlabEdge1, and CInt needs the text to be
                    ' numeric.
                    Dim val As String = RevitDBOClass.GetProperValue(elem, doc, "SLABEDGE有关联本板")
                    If val Is Nothing OrElse val.Length = 0 Then Continue For
                    ' Example: with floor id 1234, the text "1234" puts the edge in colSlabEdge2
                    ' and lets it fall through to the class-name switch below, while "987" puts it
                    ' in colSlabEdge3 and stops there.
                    If CInt(val) <> floor.Id.IntegerValue Then
                        Me.colSlabEdge3.Add(elem)
                        Continue For
                    Else
                        '暂时只有1条防静电地板
                        Me.colSlabEdge2.Add(elem)
                    End If
                End If
                ' Every other element reaching this point is classified by its component class
                ' name, including a slab edge linked to this floor. Names matching no Case are
                ' ignored, and one element may be added to several lists.
                Dim strCLASSNAME As String = MemoryProperDataClass.GetComponentClassName(elem, elem.Document, "STR_MAT")
                Select Case strCLASSNAME
                    Case "露台"  '露台跟楼板一样
                        Me.colFloor.Add(elem)
                    ' Both column labels share colPole and are then split into colKPole or
                    ' colQPole by the exact label.
                    Case "柱", "构造柱"
                        Me.colPole.Add(elem)

                        If strCLASSNAME = "柱" Then
                            Me.colKPole.Add(elem)
                        Else
                            Me.colQPole.Add(elem)
                        End If
                    Case "墙", "砖墙"
                        Me.colTwall.Add(elem)
                    ' In this method each of the four beam labels adds to the shared colGirder
                    ' plus one label-specific list, so colGirder collects all four kinds.
                    Case "砼梁"
                        Me.colLGirder.Add(elem)
                        Me.colGirder.Add(elem)
                    Case "棱角盒"
                        ' Filled regions carrying this label are skipped entirely, so only
                        ' non-FilledRegion elements enter colHJD.
                        If TypeOf elem Is FilledRegion Then Continue For '2020.01.09bug3636新建不再友梁、柱建模
                        Me.colHJD.Add(elem)
                    Case "梁"
                        Me.colGirder.Add(elem)
                        Me.colKGirder.Add(elem)
                    Case "次梁"
                        Me.colGirder.Add(elem)
                        Me.colCGirder.Add(elem)
                    Case "圈梁"
                        Me.colGirder.Add(elem)
                        Me.colDGirder.Add(elem)
                    Case "路基盒"
                        Me.colLJY.Add(elem)
                    Case "踢脚线"
                        Me.colBJY.Add(elem)

                    Case "女儿墙压顶"
                        Me.colJSJ.Add(elem)
                    Case "顶棚"
                        Me.colDG.Add(elem)
                    Case "装饰顶棚"
                        Me.colZM.Add(elem)
                    Case "吊顶"
                        Me.colXG.Add(elem)
                    Case "柔防桥"
                        ' GetRFQ is handed both target lists and decides how the element is split
                        ' between them.
                        GetRFQ(elem, Me.colRFQPole, Me.colRFQGirder)
                    Case "烟囱"
                        Me.colYZL.Add(elem)
                    Case "烟囱帽", "烟囱盖"
                        Me.colYZQ.Add(elem)
                    Case "烟道帽"
                        Me.colYZB.Add(elem)
                    Case "烟囱移位帽"
                        Me.colYZYTB.Add(elem)
                    Case "烟道"
                        Me.colYZKTB.Add(elem)
                    Case "烟井"
                        Me.colYZNEQ.Add(elem)
                    Case "共烟道"
                        Me.colYZZ.Add(elem)
                    Case "YZLT"
                        Me.colYZLT.Add(elem)
                    Case "面砖"
                        Me.colMTJ.Add(elem)
                    Case "地砼基础", "独立基础"
                        ' Two labels map to each foundation list here and on the next case, so
                        ' either spelling lands in the same list.
                        Me.colDLJC.Add(elem)
                    Case "条形基础", "条基"
                        Me.colTXJC.Add(elem)
                    Case "基础梁"
                        Me.colJCL.Add(elem)
                    Case "设备基础"
                        Me.colSBJC.Add(elem)
                        '----2020.02.10bug4117 添加坐凳
                    Case "预留坐凳"
                        Me.colZD.Add(elem)
                End Select
            End If
        Next
    End Sub

    '----------得到楼板轮廓边缘的轨迹信息（柱、墙处法线与楼板法线平行，可能有的面为圆弧面？？？）----
    '-----柱墙竖向边缘（3个面以上，可能有圆弧面---（圆柱，）---
    '-----判断的是面的法线与楼板的法线是否平行，不是则考虑圆柱---

    Private Sub GetSlabEdgeInfo(ByVal elem As Element, _
            ByRef slabSolid As Solid, _
            ByRef bottonArea As Double, ByRef listBottomFace As List(Of Face), _
            ByRef sideArea As Double, ByRef listSideFace As List(Of Face), _
            ByVal colInterSlabEdge As Collection, _
            ByRef formula As String, ByRef vol As Double)

        Dim floorSolids() As Solid
        ' With no slab edges, every ByRef output is left untouched. Otherwise vol, formula and
        ' both areas are added to, not reset, so callers must set them first. Both face lists must
        ' already exist, because faces are appended to them.
        If colInterSlabEdge Is Nothing OrElse colInterSlabEdge.Count = 0 Then Exit Sub

        Dim iSolid As Solid
        Dim volTmp As Double
        Dim iExtraSolid As Solid

        '----------得到防静电地板的外表面信息----
        Dim pbTmp As Solid
        floorSolids = Nothing
        ' The board's own fine-detail solids are unioned once and reused against every slab edge.
        pbTmp = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
        For Each slabEdge As Element In colInterSlabEdge
            iSolid = CalcGeometry3D.ExtraSolid(slabEdge)
            ' A slab edge whose solid cannot be extracted contributes nothing to the volume,
            ' formula, areas or union.
            If iSolid Is Nothing Then
                Continue For
            End If

            '---得到该开口的侧面面积和底面面积
            If floorSolids Is Nothing Then
                ' floorSolids grows by one slot for each kept solid and stays Nothing if none were
                ' kept.
                ReDim floorSolids(0)
            Else
                ReDim Preserve floorSolids(floorSolids.Length)
            End If
            floorSolids(floorSolids.Length - 1) = iSolid

            volTmp = iSolid.Volume
            ' Revit volumes are in cubic feet, and three factors of 0.3048 give cubic metres. For
            ' example, 10 ft³ × 0.028316846592 = 0.28316846592 m³.
            volTmp = CDbl((volTmp * 0.3048) * 0.3048) * 0.3048
            vol = vol + volTmp
            ' Each term is followed by "+", so two edges give "a+b+"; the trailing "+" is cut
            ' after the loop.
            formula = formula & CTDbl(volTmp) & "+"

            ' Faces of each edge are tested against the union of that edge and the board, so
            ' GetNeedDedctionFace sees the combined shape rather than the edge alone.
            iExtraSolid = Intersect.GetUnionSolid(iSolid, pbTmp)
            For Each iFace As Face In iSolid.Faces
                Dim colPerimeterCurveLists As Collection
                colPerimeterCurveLists = GetNeedDedctionFace(iFace, iExtraSolid)
                ' A face for which no perimeter curves are returned adds no area and is not
                ' listed.
                If colPerimeterCurveLists Is Nothing OrElse colPerimeterCurveLists.Count = 0 Then Continue For
                If TypeOf iFace Is PlanarFace Then
                    ' A planar face has the same normal everywhere, so the choice of sample point
                    ' does not change the result.
                    Dim vct As XYZ = iFace.ComputeNormal(New UV(0.5, 0.5))
                    '上面，如果高差变化小于0.01忽略--主要是建模造成的误差---
                    If Math.Abs(vct.Z - 1) < 0.01 Then Continue For
                    '下面
                    If Math.Abs(vct.Z + 1) < 0.01 Then
                        ' The 0.01 tolerance on Z means faces tilted less than about 8.1 degrees
                        ' from horizontal (cos 8.1° ≈ 0.99) count as top or bottom. Steeper faces
                        ' are treated as sides.
                        listBottomFace.Add(iFace)
                        ' Areas convert from square feet with 0.3048 squared, so 1 ft² becomes
                        ' 0.09290304 m².
                        bottonArea = bottonArea + (iFace.Area * 0.3048) * 0.3048
                    Else
                        listSideFace.Add(iFace)
                        '侧面
                        sideArea = sideArea + (iFace.Area * 0.3048) * 0.3048
                    End If
                Else
                    ' Curved faces get no up-or-down test and always count toward side area.
                    listSideFace.Add(iFace)
                    '曲面，只是侧面，没有上下表面
                    sideArea = sideArea + (iFace.Area * 0.3048) * 0.3048
                End If
            Next
        Next
        ' All kept edge solids are unioned into the single solid returned through slabSolid.
        slabSolid = Intersect.GetUnionSolid(floorSolids)
        If formula IsNot Nothing AndAlso formula.Length > 0 Then
            ' Only the final character is removed, which is the "+" appended after the last term.
            formula = formula.Substring(0, formula.Length - 1)
        End If
    End Sub

    ''' <summary>
    ''' Holds per-category collections of intersecting elements plus a hole solid. Each field starts
    ''' as Nothing until assigned.
    ''' </summary>
    Private Class BoardInterElem
        Public colInterYZZ As Collection '共烟道
        Public colInterYZL As Collection '烟囱
        Public colInterYZQ As Collection '烟囱帽
        Public colInterYZB As Collection '烟道帽
        Public colInterYZKTB As Collection   '烟道
        Public colInterYZYTB As Collection '  烟囱移位帽
        Public colInterYZLT As Collection ' YZLT
        Public colInterYZNEQ As Collection 'YZNEQ 烟井

        Public colInterXG As Collection '吊顶
        Public colInterZM As Collection '装饰顶棚
        Public colInterPole As Collection 'pole
        Public colInterHJD As Collection '棱角盒
        Public colInterGirder As Collection 'beam
        Public colInterTWall As Collection 'twall
        Public colInterJsj As Collection '女儿墙压顶
        Public colInterDG As Collection '顶棚
        Public colInterLJY As Collection 'LJY
        Public colInterBJY As Collection 'BJY
        Public colInterBoard As Collection
        Public colInterBoard1 As Collection
        Public colInterBoard2 As Collection
        Public colInterSlabEdge As Collection
        Public colInterSlabEdge2 As Collection '防静电地板
        Public colInterSlabEdge3 As Collection '防静电地板

        Public colInterZD As Collection '坐凳
        Public colInterMTJ As Collection '面砖
        Public colInterDLJC As Collection '地砼基础
        Public colInterTXJC As Collection '条形基础
        Public colInterSBJC As Collection '设备基础
        Public colInterJCL As Collection '基础梁
        Public holeSolid As Solid
    End Class

    ''' <summary>
    ''' Holds per-category intersecting volumes, each starting at zero until set.
    ''' </summary>
    Private Class BoardVolInfo
        Public interYZZVol As Double    '共烟道
        Public interYZLVol As Double    '烟囱
        Public interYZQVol As Double    '烟囱帽
        Public interYZNEQVol As Double ' 烟井
        Public interYZBVol As Double    '烟道帽
        Public interYZYTBVol As Double '烟囱移位帽
        Public interYZKTBVol As Double  '烟道
        Public interYZLTVol As Double 'YZLT
        '----------
        Public interXGVol As Double     '吊顶
        Public interZMVol As Double     '装饰顶棚
        Public interPoleVol As Double     'Pole
        Public interHJDVol As Double     '棱角盒
        Public interGirderVol As Double     'Beam
        Public interTWallVol As Double     'Twall
        Public interJSJVol As Double   '女儿墙压顶
        Public interDGVol As Double     '顶棚
        Public interBoardVol As Double     '楼本板体积
        Public interHoleVol As Double     '洞的体积
        Public interZDVol As Double     '坐凳
        Public interMTJVol As Double     '面砖
        Public interDLJCVol As Double     '地砼基础
        Public interTXJCVol As Double     '条形基础
        Public interSBJCVol As Double     '设备基础
        Public interJCLVol As Double     '基础梁

        Public interBJYVol As Double    '------2020.02.10bug4112  踢脚线
    End Class

    ''' <summary>
    ''' Holds per-category module values, each starting at zero, and can be combined with the +
    ''' operator below.
    ''' </summary>
    Private Class BoardModuleInfo
        Public interYZZModule As Double    '共烟道
        Public interYZLModule As Double    '烟囱
        Public interYZQModule As Double    '烟囱帽
        Public interYZNEQModule As Double  '烟井
        Public interYZBModule As Double    '烟道帽
        Public interYZYTBModule As Double  '烟囱移位帽
        Public interYZKTBModule As Double  '烟道
        Public interYZLTModule As Double  'YZLT

        '----------
        Public interXGModule As Double     '吊顶
        Public interZMModule As Double     '装饰顶棚
        Public interPoleModule As Double     'Pole
        Public interHJDModule As Double     '棱角盒
        Public interGirderModule As Double     'Beam
        Public interTWallModule As Double     'Twall
        Public interJSJModule As Double   '女儿墙压顶
        Public interDGModule As Double     '顶棚
        Public interLJYModule As Double     '路基盒

        Public interBoardModule As Double     '楼本板模数
        Public interSlabEdgeModule As Double '防静电地板模数

        Public interHoleModule As Double     '洞的模数
        Public interZDModule As Double     '坐凳
        Public interMTJModule As Double     '面砖
        Public interDLJCModule As Double     '地砼基础
        Public interTXJCModule As Double     '条形基础
        Public interSBJCModule As Double     '设备基础
        Public interJCLModule As Double     '基础梁


        '2020.02.10bug4112让包括踢脚线的列表运算
        Public Shared Operator +(x As BoardModuleInfo, y As BoardModuleInfo) As BoardModuleInfo
            ' Builds a new instance holding the field-by-field sum of every one of the 26 fields,
            ' leaving both operands unchanged. Both operands must be non-Nothing because their
            ' fields are read directly.
            Dim z As New BoardModuleInfo
            z.interZDModule = x.interZDModule + y.interZDModule
            z.interMTJModule = x.interMTJModule + y.interMTJModule
            z.interDLJCModule = x.interDLJCModule + y.interDLJCModule
            z.interTXJCModule = x.interTXJCModule + y.interTXJCModule
            z.interSBJCModule = x.interSBJCModule + y.interSBJCModule
            z.interJCLModule = x.interJCLModule + y.interJCLModule

            z.interYZZModule = x.interYZZModule + y.interYZZModule
            z.interYZLModule = x.interYZLModule + y.interYZLModule
            z.interYZQModule = x.interYZQModule + y.interYZQModule
            z.interYZNEQModule = x.interYZNEQModule + y.interYZNEQModule
            z.interYZBModule = x.interYZBModule + y.interYZBModule
            z.interYZYTBModule = x.interYZYTBModule + y.interYZYTBModule
            z.interYZKTBModule = x.interYZKTBModule + y.interYZKTBModule
            z.interYZLTModule = x.interYZLTModule + y.interYZLTModule

            z.interXGModule = x.interXGModule + y.interXGModule
            z.interZMModule = x.interZMModule + y.interZMModule
            z.interPoleModule = x.interPoleModule + y.interPoleModule
            z.interHJDModule = x.interHJDModule + y.interHJDModule
            z.interGirderModule = x.interGirderModule + y.interGirderModule
            z.interTWallModule = x.interTWallModule + y.interTWallModule
            z.interJSJModule = x.interJSJModule + y.interJSJModule
            z.interDGModule = x.interDGModule + y.interDGModule
            z.interLJYModule = x.interLJYModule + y.interLJYModule
            z.interBoardModule = x.interBoardModule + y.interBoardModule
            z.interSlabEdgeModule = x.interSlabEdgeModule + y.interSlabEdgeModule
            z.interHoleModule = x.interHoleModule + y.interHoleModule
            Return z
        End Operator

    End Class

End Class
