' Computes the volume and the area of an MTJ element for a quantity report, and writes both a
' readable formula string and a numeric result into a CalcResult. Each method first reads arrRule,
' a list of deduction labels, to decide which of the class's shared element collections take part.
' The selected collections then go to a helper that measures the overlap, and the returned amounts
' are subtracted from a base quantity. The base is either Revit geometry converted from feet or an
' area, perimeter and thickness given in millimetres. Each method ends by passing
' colInterForComponent to GetDedectionsCheckContent.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ElevationLib
Imports ElevationLib.StringOp
Imports Func
Imports GraphicsMathLib
Imports CadLib
Imports CptLib
Imports LockClass
Imports ComponentLib
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports TJReportData
Imports BaseControlLib
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Data
Imports DevExpress.XtraTreeList.Filtering
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Nodes.Operations
Imports ComponentProper
Imports CommonLib
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Windows
Imports System.Windows.Media.Media3D

Partial Public Class MTJClass
    Inherits BasicClass

    '计算幕墙体积主函数
    Private Function CalcMTJVol(ByVal elem As Element,
                                ByVal mtjSolid As Solid,
                                ByVal area As Double, ByVal tempAreaStr As String,
                                ByVal ply As Double, ByVal xs As Double,
                                ByVal arrRule As ArrayList, ByVal mtjVolHoleArea As Double,
                                ByVal volSinkHjd As Double, ByVal volSinkHjdFormula As String,
                                ByVal addSlabEdgeVol As Double, ByVal addSlabEdgeFormula As String,
                                ByRef calcResult As CalcResult,
                                ByVal countItem As String) As Double
        ' These hold the deducted volumes that GetHJDVolume leaves behind, one per kind of
        ' intersecting element. They start at zero so that every term in the formula string and
        ' the subtraction below is a plain number, even when arrRule names no deductions.
        Dim posColZJ As Double = 0
        Dim posHoleArea As Double = 0
        Dim posColDBHJD As Double = 0

        Dim posColMTJ As Double = 0
        Dim posColKJZ As Double = 0
        Dim posColQZ As Double = 0
        Dim posColGirder As Double = 0
        Dim posColLL As Double = 0
        Dim posColTQ As Double = 0
        Dim posColXJB As Double = 0
        Dim posColDG As Double = 0

        ' These stay empty or zero unless the matching rule label is present. posItem and
        ' posAddSlabEdgeItem are appended verbatim to the formula, so each must already carry its
        ' own sign and number.
        Dim posItem As String = String.Empty
        Dim posVolSinkHjd As Double = 0
        Dim posAddSlabEdgeItem As String = String.Empty
        Dim posAddSlabEdgeVol As Double = 0

        ' Each collection stays Nothing unless arrRule names its label, so GetHJDVolume receives
        ' Nothing for every kind that is not configured.
        Dim colInterZJ As Collection = Nothing
        Dim colInterMtj As Collection = Nothing
        Dim colInterDBHJD As Collection = Nothing

        Dim colInterKJZ As Collection = Nothing
        Dim colInterQZ As Collection = Nothing
        Dim colInterGirder As Collection = Nothing
        Dim colInterLL As Collection = Nothing
        Dim colInterTQ As Collection = Nothing
        Dim colInterXJB As Collection = Nothing
        Dim colInterDG As Collection = Nothing

        ' Receives the elements that GetHJDVolume actually used for deductions. The same
        ' collection is later handed to GetDedectionsCheckContent, so both calls must share this
        ' one instance.
        Dim colInterForComponent As New Collection()
        '求规则中用到的相交构件
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("柱") Then
                colInterZJ = colZJ
            End If

            If arrRule.Contains("洞口") Then
                ' posHoleArea is in square millimetres, because the branches below divide it by
                ' 1000 twice before it is shown or subtracted.
                posHoleArea = mtjVolHoleArea
            End If

            If arrRule.Contains("地板换季洞") Then
                colInterDBHJD = colDBHJD
            End If

            If arrRule.Contains("洞口下沿高度") Then
                ' The "洞口下沿高度" rule supplies both the text and the value. volSinkHjd is added to
                ' the volume, not subtracted.
                posItem = volSinkHjdFormula
                posVolSinkHjd = volSinkHjd
            End If

            If arrRule.Contains("幕墙边扣减高度") Then
                ' Like the rule above, addSlabEdgeVol is added to the result, and its formula text
                ' is supplied ready-made by the caller.
                posAddSlabEdgeItem = addSlabEdgeFormula
                posAddSlabEdgeVol = addSlabEdgeVol
            End If

            If arrRule.Contains("洞口") Then
                ' The same "洞口" label also enabled posHoleArea above, so one rule entry drives
                ' both the area-based hole deduction and the colDG volume deduction.
                colInterDG = colDG
            End If

            If arrRule.Contains("栏杆金属防护栏") OrElse arrRule.Contains("栏杆金属防护栏") Then
                ' Only colMtj1 is used for the volume. CalcMTJArea passes both colMtj1 and
                ' colMtj2.
                colInterMtj = colMtj1
            End If

            If arrRule.Contains("空井道") Then
                colInterKJZ = colKJZ
            End If

            If arrRule.Contains("墙洞") Then
                colInterQZ = colQZ
            End If

            If arrRule.Contains("梁") Then
                colInterGirder = colGirder
            End If

            If arrRule.Contains("构造柱") Then
                colInterLL = colLL
            End If

            If arrRule.Contains("压顶") Then
                colInterTQ = colTQ
            End If

            If arrRule.Contains("檐沟壁") Then
                colInterXJB = colXJB
            End If
        End If

        ' Measures how much of mtjSolid each selected collection occupies and records the
        ' participating elements in colInterForComponent. The pos* variables are read afterwards
        ' as the volumes to deduct.
        Call GetHJDVolume(mtjSolid,
                          colInterZJ, colInterMtj, colInterDBHJD, colInterDG,
                          colInterKJZ, colInterQZ, colInterGirder, colInterLL, colInterTQ, colInterXJB,
                          posColZJ, posColMTJ, posColDBHJD, posColDG,
                          posColKJZ, posColQZ, posColGirder, posColLL, posColTQ, posColXJB,
                          colInterForComponent, countItem)

        Dim volFinal As Double
        ' A thickness within PRECISION of zero means no area times thickness product is possible,
        ' so the element's own solid volume is used as the base instead.
        If Math.Abs(ply) < PRECISION Then
            ' Revit reports volume in cubic feet, and each factor of 0.3048 converts one foot to
            ' metres. For example, 35.3147 ft³ times 0.3048³ gives about 1.0 m³.
            Dim mtjVol As Double = mtjSolid.Volume * 0.3048 * 0.3048 * 0.3048
            ' Lists every deduction, even zero ones, followed by the caller-supplied sink and
            ' slab-edge items. The text therefore matches the terms subtracted below.
            calcResult.formula = "幕墙体积" &
                CTDbl(mtjVol) & "-边墙面积" & CTDbl(posColZJ) &
                "-栏杆金属防护栏" & CTDbl(posColMTJ) &
                "-地板换季洞" & CTDbl(posColDBHJD) &
                "-空井道" & CTDbl(posColKJZ) &
                "-墙洞" & CTDbl(posColQZ) &
                "-构造柱" & CTDbl(posColLL) &
                "-压顶" & CTDbl(posColTQ) &
                "-檐沟壁" & CTDbl(posColXJB) &
                "-梁" & CTDbl(posColGirder) &
                "-洞口" & CTDbl(posColDG) &
                posItem & posAddSlabEdgeItem

            ' Base volume, plus the two added quantities, minus all ten collection deductions. The
            ' hole area is not used on this path.
            volFinal = mtjVol + posVolSinkHjd + posAddSlabEdgeVol -
                    posColZJ - posColDBHJD - posColMTJ - posColDG -
                    posColKJZ - posColQZ - posColGirder -
                    posColLL - posColTQ - posColXJB
            calcResult.result = volFinal
        ElseIf Math.Abs(xs - 1) < PRECISION Then
            calcResult.formula = "(" & tempAreaStr & "-孔洞面积" &
                        CTDbl(posHoleArea / 1000 / 1000) & ")*厚度" &
                        CTDbl(ply / 1000) & "-边墙面积" & CTDbl(posColZJ) &
                        "-栏杆金属防护栏" & CTDbl(posColMTJ) &
                        "-地板换季洞" & CTDbl(posColDBHJD) &
                        "-空井道" & CTDbl(posColKJZ) &
                        "-墙洞" & CTDbl(posColQZ) &
                        "-构造柱" & CTDbl(posColLL) &
                        "-压顶" & CTDbl(posColTQ) &
                        "-檐沟壁" & CTDbl(posColXJB) &
                        "-梁" & CTDbl(posColGirder) &
                        "-洞口" & CTDbl(posColDG) &
                        posItem & posAddSlabEdgeItem

            ' area and posHoleArea are in mm² and ply is in mm, so the result is in m³. For
            ' example, area 2,000,000 with no hole, ply 200 and xs 1 gives 2 m² × 0.2 m = 0.4 m³
            ' before the additions and deductions.
            volFinal = ((area - posHoleArea) / 1000 / 1000 * ply / 1000 * xs + posVolSinkHjd + posAddSlabEdgeVol) -
                    posColZJ - posColDBHJD - posColMTJ - posColDG -
                    posColKJZ - posColQZ - posColGirder -
                    posColLL - posColTQ - posColXJB
            calcResult.result = volFinal

        Else
            ' A factor other than one is shown as an extra multiplier in the text. The numeric
            ' expression is the same as in the previous branch.
            calcResult.formula = "(" & tempAreaStr & "-孔洞面积" &
                        CTDbl(posHoleArea / 1000 / 1000) & ")*厚度" &
                        CTDbl(ply / 1000) & "*修正系数" &
                        CTDbl(xs) & "-边墙面积" & CTDbl(posColZJ) &
                        "-栏杆金属防护栏" & CTDbl(posColMTJ) &
                        "-地板换季洞" & CTDbl(posColDBHJD) &
                        "-空井道" & CTDbl(posColKJZ) &
                        "-墙洞" & CTDbl(posColQZ) &
                        "-梁" & CTDbl(posColGirder) &
                        "-构造柱" & CTDbl(posColLL) &
                        "-压顶" & CTDbl(posColTQ) &
                        "-檐沟壁" & CTDbl(posColXJB) &
                        "-洞口" & CTDbl(posColDG) &
                        posItem & posAddSlabEdgeItem

            ' For example, area 2,000,000, posHoleArea 500,000, ply 200 and xs 1.05 gives 1.5 ×
            ' 0.2 × 1.05 = 0.315 m³ before the additions and deductions.
            volFinal = ((area - posHoleArea) / 1000 / 1000 * ply / 1000 * xs + posVolSinkHjd + posAddSlabEdgeVol) -
                    posColZJ - posColDBHJD - posColMTJ - posColDG -
                    posColKJZ - posColQZ - posColGirder -
                    posColLL - posColTQ - posColXJB
            calcResult.result = volFinal
        End If
        ' Builds the deduction check content from the elements that GetHJDVolume collected, using
        ' curEle rather than the elem parameter.
        GetDedectionsCheckContent(curEle, colInterForComponent, MemoryProperDataClass.CurType, countItem, calcResult)
        ' The returned value equals calcResult.result in every branch.
        Return volFinal
    End Function

    Private Sub CalcMTJArea(elem As Element,
                            ByVal mtjModuleFaceArr As FaceArray, ByVal perimeter As Double,
                            ByVal xs As Double, ByVal ply As Double,
                            ByVal arrRule As ArrayList,
                            ByVal calcResult As CalcResult,
                            ByVal countItem As String, ByVal mtjMBHoleCondition As String,
                            ByVal doorWindowHoleArea As Double)
        ' mtjInterElem bundles the collections chosen by the rules below, and all of them are
        ' handed to GetIndependentFoundationCoverArea in one object. Properties that no rule sets
        ' stay at their defaults.
        Dim mtjInterElem As New MTJInterElem()
        Dim colInterForComponent As New Collection()
        ' isHasSlabEdge enables the extra slab-edge pass after the main result is computed.
        Dim isHasSlabEdge As Boolean = False
        ' sflag enables adding back the hole area obtained from GetBoardHoleArea.
        Dim sflag As Boolean = False

        '求规则中用到的相交构件
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' The label checks below only fill mtjInterElem. No measurement happens until the
            ' collections are passed on.
            If arrRule.Contains("柱") Then 'MTJ
                mtjInterElem.ColInterZj = colZJ
            End If

            If arrRule.Contains("地板换季洞") Then 'MTJ
                mtjInterElem.ColInterDBHJD = colDBHJD
            End If

            If arrRule.Contains("栏杆金属防护栏") Then 'MTJ
                ' Unlike the volume method, both collections are attached here.
                mtjInterElem.ColInterMtj1 = colMtj1
                mtjInterElem.ColInterMtj2 = colMtj2
            End If

            If arrRule.Contains("混凝土板边缘") Then 'MTJ
                isHasSlabEdge = True
                ' All three slab-edge collections are attached. The later slab-edge pass clears
                ' the first one and iterates ColInterSlabEdge2.
                mtjInterElem.ColInterSlabEdge = colSlabEdge
                mtjInterElem.ColInterSlabEdge1 = colSlabEdge1
                mtjInterElem.ColInterSlabEdge2 = colSlabEdge2
            End If

            ' Either of two labels selects the same colDLJC collection.
            If arrRule.Contains("地坑") OrElse arrRule.Contains("独立集水井") Then 'MTJ
                mtjInterElem.ColInterDLJC = colDLJC
            End If

            If arrRule.Contains("柜") Then 'MTJ
                mtjInterElem.ColInterZD = colZD
            End If

            If arrRule.Contains("集水井") Then 'MTJ
                mtjInterElem.ColInterJSJ = colJSJ
            End If

            If arrRule.Contains("集尘坑") Then 'MTJ
                mtjInterElem.ColInterJCL = colJCL
            End If

            If arrRule.Contains("空井道") Then 'MTJ
                mtjInterElem.colInterKJZ = colKJZ
            End If

            If arrRule.Contains("墙洞") Then 'MTJ
                mtjInterElem.colInterQZ = colQZ
            End If

            If arrRule.Contains("梁") Then 'MTJ
                mtjInterElem.colInterGirder = colGirder
            End If

            If arrRule.Contains("构造柱") Then 'MTJ
                mtjInterElem.colInterLL = colLL
            End If

            If arrRule.Contains("压顶") Then 'MTJ
                mtjInterElem.colInterTQ = colTQ
            End If

            If arrRule.Contains("檐沟壁") Then 'MTJ
                mtjInterElem.colInterXJB = colXJB
            End If

            If arrRule.Contains("散水") OrElse arrRule.Contains("台阶") Then 'MTJ
                mtjInterElem.ColInterTXJC = colTXJC
            End If

            If arrRule.Contains("洞口") Then 'MTJ
                mtjInterElem.ColInterDG = colDG
            End If

            If arrRule.Contains("被遮挡") Then
                sflag = True
            End If

            If arrRule.Contains("栅格平开门") Then 'MTJ
                ' countItem chooses between two door collections, so the same rule label yields
                ' different deductions for different count items.
                If countItem = "扣减栅格平开门内侧面积" Then
                    mtjInterElem.ColInterZM = colZM2
                Else
                    mtjInterElem.ColInterZM = colZM1
                End If
            End If
        End If

        ' Returns one area per deduction kind, in the units used by the formulas below, and adds
        ' the elements it used to colInterForComponent.
        Dim mtjDeductionInfo As ModuleDeductionInfo = GetIndependentFoundationCoverArea(
                                                                  curEle,
                                                                  mtjModuleFaceArr,
                                                                  mtjInterElem, colInterForComponent,
                                                                  countItem)

        Dim holeArea As Double = 0
        Dim strHoleAreaFormula = ""
        Dim openingArea As Double = 0

        ' GetBoardHoleArea fills strHoleAreaFormula, which both formula branches embed directly,
        ' and returns a value that is multiplied by ply and added to the result.
        If sflag Then
            Dim resultHoleArea As Double = 0
            Call GetBoardHoleArea(m_doc, m_app, curEle, 0, CurGraphy, Nothing, strHoleAreaFormula, resultHoleArea)
            holeArea = CTDbl(resultHoleArea * ply)
        End If

        ' A near-zero thickness means the base is the actual area of the module faces rather than
        ' perimeter times thickness.
        If Math.Abs(ply) < 0.0001 Then
            Dim mtjArea As Double = 0
            For Each face As Face In mtjModuleFaceArr
                mtjArea += face.Area
            Next

            ' Face areas come in square feet. Multiplying by 0.3048² gives m², so 10.7639 ft²
            ' becomes about 1.0 m².
            mtjArea = mtjArea * 0.3048 * 0.3048

            ' Every deduction kind appears in the text, even when its area is zero, in the same
            ' set as the subtraction below.
            calcResult.formula = "幕墙面积" &
                                CTDbl(mtjArea) &
                                "-栏杆金属防护栏" & CTDbl(mtjDeductionInfo.MtjArea) &
                                strHoleAreaFormula &
                                "-边墙面积" & CTDbl(mtjDeductionInfo.ZjArea) &
                                "-地板换季洞" & CTDbl(mtjDeductionInfo.HjdArea) &
                                "-洞口" & CTDbl(mtjDeductionInfo.DGArea) &
                                "-独立地坑" & CTDbl(mtjDeductionInfo.DljcArea) &
                                "-柜" & CTDbl(mtjDeductionInfo.ZDArea) &
                                "-集水井" & CTDbl(mtjDeductionInfo.JSJArea) &
                                "-集尘坑" & CTDbl(mtjDeductionInfo.JclArea) &
                                "-散水不展开" & CTDbl(mtjDeductionInfo.TXJCArea) &
                                "-空井道" & CTDbl(mtjDeductionInfo.KJZArea) &
                                "-墙洞" & CTDbl(mtjDeductionInfo.QZArea) &
                                "-梁" & CTDbl(mtjDeductionInfo.GirderArea) &
                                "-构造柱" & CTDbl(mtjDeductionInfo.LLArea) &
                                "-压顶" & CTDbl(mtjDeductionInfo.TQArea) &
                                "-檐沟壁" & CTDbl(mtjDeductionInfo.XJBArea) &
                                "-台阶" & CTDbl(mtjDeductionInfo.DCArea) &
                                "-栅格平开门" & CTDbl(mtjDeductionInfo.ZMArea)

            ' Result is the face area plus holeArea, minus the sum of all seventeen deduction
            ' areas from mtjDeductionInfo.
            calcResult.result = mtjArea + holeArea -
                               (mtjDeductionInfo.ZjArea + mtjDeductionInfo.MtjArea +
                                mtjDeductionInfo.HjdArea + mtjDeductionInfo.DGArea +
                                mtjDeductionInfo.DljcArea + mtjDeductionInfo.ZDArea +
                                mtjDeductionInfo.JSJArea + mtjDeductionInfo.JclArea +
                                mtjDeductionInfo.TXJCArea + mtjDeductionInfo.DCArea + mtjDeductionInfo.ZMArea +
                                mtjDeductionInfo.KJZArea + mtjDeductionInfo.QZArea + mtjDeductionInfo.GirderArea +
                                mtjDeductionInfo.LLArea + mtjDeductionInfo.TQArea + mtjDeductionInfo.XJBArea)
        Else
            ' Only the text differs between these two cases. The factor is always applied in the
            ' computation.
            If Math.Abs(xs - 1) < 0.0001 Then
                calcResult.formula = "周长" & CTDbl(perimeter / 1000) &
                                     "*厚度" & CTDbl(ply / 1000)
            Else
                calcResult.formula = "周长" & CTDbl(perimeter / 1000) &
                                    "*厚度" & CTDbl(ply / 1000) & "*修正系数" & CTDbl(xs)
            End If
            ' The deduction list is appended to whichever base text was chosen above.
            calcResult.formula &= "-栏杆金属防护栏" & CTDbl(mtjDeductionInfo.MtjArea) &
                                  strHoleAreaFormula &
                                  "-边墙面积" & CTDbl(mtjDeductionInfo.ZjArea) &
                                  "-地板换季洞" & CTDbl(mtjDeductionInfo.HjdArea) &
                                  "-洞口" & CTDbl(mtjDeductionInfo.DGArea) &
                                  "-独立地坑" & CTDbl(mtjDeductionInfo.DljcArea) &
                                  "-柜" & CTDbl(mtjDeductionInfo.ZDArea) &
                                  "-集水井" & CTDbl(mtjDeductionInfo.JSJArea) &
                                  "-集尘坑" & CTDbl(mtjDeductionInfo.JclArea) &
                                  "-散水不展开" & CTDbl(mtjDeductionInfo.TXJCArea) &
                                  "-空井道" & CTDbl(mtjDeductionInfo.KJZArea) &
                                  "-墙洞" & CTDbl(mtjDeductionInfo.QZArea) &
                                  "-梁" & CTDbl(mtjDeductionInfo.GirderArea) &
                                  "-构造柱" & CTDbl(mtjDeductionInfo.LLArea) &
                                  "-压顶" & CTDbl(mtjDeductionInfo.TQArea) &
                                  "-檐沟壁" & CTDbl(mtjDeductionInfo.XJBArea) &
                                  "-台阶" & CTDbl(mtjDeductionInfo.DCArea) &
                                  "-栅格平开门" & CTDbl(mtjDeductionInfo.ZMArea) &
                                  "-洞口面积" & CTDbl(openingArea / 1000 / 1000)

            ' perimeter and ply are in mm, so dividing by 1000 twice gives m². For example,
            ' perimeter 10,000, ply 300 and xs 1 gives 3.0 m² before holeArea and the deductions.
            calcResult.result = (perimeter * ply / 1000 / 1000 * xs + holeArea) -
                               (mtjDeductionInfo.ZjArea + mtjDeductionInfo.MtjArea +
                                mtjDeductionInfo.HjdArea + mtjDeductionInfo.DGArea +
                                mtjDeductionInfo.DljcArea + mtjDeductionInfo.ZDArea +
                                mtjDeductionInfo.JSJArea + mtjDeductionInfo.JclArea +
                                mtjDeductionInfo.TXJCArea + mtjDeductionInfo.DCArea + mtjDeductionInfo.ZMArea +
                                mtjDeductionInfo.KJZArea + mtjDeductionInfo.QZArea + mtjDeductionInfo.GirderArea +
                                mtjDeductionInfo.LLArea + mtjDeductionInfo.TQArea + mtjDeductionInfo.XJBArea +
                                openingArea / 1000 / 1000 * 2)
        End If 'If Math.Abs(ply) < 0.0001 Then

        '针对幕墙与混凝土板边缘区分（CPT-8815）
        '1.判断幕墙是否有混凝土板边缘扣减项“幕墙边扣减高度”，“幕墙不扣减混凝土板边缘”
        '2.有“幕墙边扣减高度”，“幕墙不扣减混凝土板边缘”：幕墙工程量=原有墙工程量（扣减的仍然是所有配置的扣减项）+混凝土板边缘扣减工程量
        If isHasSlabEdge Then
            ' Slab-edge pass: the slab-edge area is added to the result computed above, and
            ' deductions measured against the slab-edge faces are then subtracted from it.
            Dim slabEdgeSolid As Solid = Nothing
            Dim slabEdgeFormula As String = ""
            Dim slabEdgeVolume As Double = 0
            Dim area As Double = 0
            Dim slabEdgefaceArr As FaceArray = New FaceArray()

            ' Clearing this collection keeps the slab edges from being deducted from their own
            ' faces in the calls below.
            mtjInterElem.ColInterSlabEdge = Nothing '不计算板边缘自身扣减
            ' Fills area, slabEdgefaceArr, the formula text and the volume for colSlabEdge2. Of
            ' these, only area and the face array are used afterwards.
            Call GetSlabEdgeInfo(curEle, slabEdgeSolid, area, slabEdgefaceArr, colSlabEdge2, slabEdgeFormula, slabEdgeVolume)

            '计算幕墙边缘与大放脚的相交  2022.05.30
            For Each ele As Element In mtjInterElem.ColInterSlabEdge2
                ' Finds the elements whose bounding boxes meet each slab edge, as candidates for
                ' the footing check below.
                Dim faceElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(m_doc, ele, False, False, False)
                If faceElems IsNot Nothing Then
                    For Each faceElem As Element In faceElems
                        ' Skips the MTJ element itself, so it is never added as a deduction
                        ' against its own slab edge.
                        If faceElem.Id.IntegerValue <> curEle.Id.IntegerValue Then
                            Dim ComponentName As String = MemoryProperDataClass.GetComponentClassName(faceElem, m_doc, "幕墙-1-2.基础及垫层")
                            ' Matching elements are added to ColInterMtj2, so the next
                            ' GetIndependentFoundationCoverArea call deducts them together with
                            ' the barrier elements.
                            If ComponentName = "大放脚" Then
                                mtjInterElem.ColInterMtj2.Add(faceElem)
                            End If
                        End If
                    Next
                End If
            Next

            ' Each call measures one slab edge against the shared slab-edge face array. The
            ' deductions subtracted afterwards are those in mdi after the loop ends.
            Dim mdi As New ModuleDeductionInfo
            For Each ele As Element In mtjInterElem.ColInterSlabEdge2
                mdi = GetIndependentFoundationCoverArea(ele, slabEdgefaceArr, mtjInterElem, colInterForComponent, countItem)
            Next
            '幕墙工程量=原有墙工程量（扣减的仍然是所有配置的扣减项）+混凝土板边缘扣减工程量
            calcResult.formula &= "+混凝土板边缘" & CTDbl(area)
            ' The slab-edge area is added on top of the already deducted wall quantity, as
            ' described in the comment above.
            calcResult.result += area
            calcResult.formula &= "-栏杆金属防护栏" & CTDbl(mdi.MtjArea) &
                                  "-边墙面积" & CTDbl(mdi.ZjArea) &
                                  "-地板换季洞" & CTDbl(mdi.HjdArea) &
                                  "-洞口" & CTDbl(mdi.DGArea) &
                                  "-独立地坑" & CTDbl(mdi.DljcArea) &
                                  "-柜" & CTDbl(mdi.ZDArea) &
                                  "-集水井" & CTDbl(mdi.JSJArea) &
                                  "-集尘坑" & CTDbl(mdi.JclArea) &
                                  "-散水不展开" & CTDbl(mdi.TXJCArea) &
                                  "-空井道" & CTDbl(mdi.KJZArea) &
                                  "-墙洞" & CTDbl(mdi.QZArea) &
                                  "-梁" & CTDbl(mdi.GirderArea) &
                                  "-构造柱" & CTDbl(mdi.LLArea) &
                                  "-压顶" & CTDbl(mdi.TQArea) &
                                  "-檐沟壁" & CTDbl(mdi.XJBArea) &
                                  "-台阶" & CTDbl(mdi.DCArea) &
                                  "-栅格平开门" & CTDbl(mdi.ZMArea)
            ' The slab-edge deductions are subtracted in the same grouping as the main result, so
            ' the text and the number stay consistent.
            calcResult.result -= (mdi.ZjArea + mdi.MtjArea +
                                mdi.HjdArea + mdi.DGArea +
                                mdi.DljcArea + mdi.ZDArea +
                                mdi.JSJArea + mdi.JclArea +
                                mdi.TXJCArea + mdi.DCArea + mdi.ZMArea + mdi.KJZArea +
                                mdi.QZArea + mdi.GirderArea +
                                mdi.LLArea + mdi.TQArea + mdi.XJBArea)
        End If
        ' Unlike CalcMTJVol, the check content here is built from the module face array, together
        ' with every element collected in both deduction passes.
        GetDedectionsCheckContent(mtjModuleFaceArr, colInterForComponent,
                                  MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
