' Computes CptLib.CalcResult quantities for the wall element curEle, one per class name from
' GetClassnameCount. It takes the first related girder, moves its line onto the wall, builds a
' band area around that line and keeps the band edges nearest to and farther from the wall line.
' It then measures the wall length inside the wall's area outline. Each class name is computed
' either by rule helpers when PubModule.isQDDERule is set, or by inline formulas that subtract
' overlaps with poles, walls and girders. Results are keyed by class name in two collections,
' which QDDE mode passes to the result builders at the end.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports System.Windows.Forms.Integration
Imports System.Windows
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算墙面装饰龙骨
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcLC()
        ' IsRectangularWall both returns the flag and fills resultLen by reference.
        ' bRectangularWall gates every inline formula further down: when it is False, those
        ' branches write an empty formula and a result of 0. resultLen itself only reaches
        ' CalcLcArea1 and CalcLcAndFlArea.
        Dim resultLen As Double = 0
        Dim bRectangularWall As Boolean = IsRectangularWall(PubModule.m_doc, curEle, resultLen, 0)
        ' bone is only handed to GetStairsArea, which receives it together with the stair
        ' collection when the decoration area is accumulated.
        Dim bone As New QM3DCheckIdClass
        ' Only relationList(0) drives the girder heights, geometry and classification below. The
        ' whole list is passed on only to CalcLcAndFlArea in the 墙装饰面积 case.
        Dim relationList = GetRelationGirder(PubModule.m_doc, colGirder, curEle, CurGraphy)
        Dim relationBlock As Element = Nothing
        Dim girderClassification As String = String.Empty
        Dim furringGraphy As CadLib.GraphicsBlock = Nothing, girderGraphyByFurring As CadLib.GraphicsBlock = Nothing
        Dim QGGrapyByFurring As CadLib.GraphicsBlock = Nothing, girderAreaByFurring As CadLib.GraphicsBlock = Nothing
        ' girderHeight, FurringHeight, QGH, girderWidth and GirderUpHeight are declared outside
        ' the class-name loop. Every case reads them, and the 墙装饰面积 case rewrites them, so their
        ' values depend on the order in which class names are processed.
        Dim girderHeight As Integer = 0
        Dim FurringHeight As Integer = 0, QGH As Integer = 0
        Dim girderWidth As Integer = 0, GirderUpHeight As Integer = 0
        ' GirderXS starts at 1, so multiplying an area by it changes nothing unless a main girder
        ' supplies its own factor. For example, 1.59 × 1 stays 1.59.
        Dim GirderXS As Double = 1
        Dim judg As New Judgement
        ' With no related element, the heights stay 0, the graphics stay Nothing and GirderXS
        ' stays 1. Every girderHeight and FurringHeight term in the formulas then evaluates to
        ' zero.
        If relationList IsNot Nothing AndAlso relationList.Count > 0 Then
            relationBlock = relationList(0)
            ' GetGirderUDHeight fills GirderUpHeight and QGH by reference. Both are later passed
            ' to CalcOverLenByPole when the pole overlap length is measured.
            MemoryProperDataClass.GetGirderUDHeight(PubModule.m_doc, relationBlock, GirderUpHeight, QGH)
            ' This five-argument form of GetGriderHeight fills girderHeight and FurringHeight. The
            ' four-argument form used further down fills the Double pair girderheightList and
            ' girderWidthList.
            MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, relationBlock, girderHeight, FurringHeight, PubModule.m_app)
            girderClassification = MemoryProperDataClass.GetComponentClassName(relationBlock, PubModule.m_doc)
            ' The furring line is the related element's line moved onto the wall location. The
            ' band area is built from it with FurringHeight / 2. VB's "/" is floating division, so
            ' an odd height such as 201 passes 100.5.
            furringGraphy = GetDecorateMoveToWallLocationLine(relationBlock, curEle)
            girderAreaByFurring = BaseGraphy.GetAreaObj(furringGraphy, FurringHeight / 2)
            ' The band area has already been built before the 圈梁 branch sets FurringHeight to 0,
            ' so the band keeps the original height while later strip terms become zero. The 柱
            ' branch changes nothing.
            If judg.IsMainGirder(PubModule.m_doc, relationBlock) Then
                ' For a main girder the section factor comes from the moved furring line. The
                ' 墙装饰面积 case may later recompute it from the chosen nearest edge instead.
                GirderXS = GriderClass.GetGirderXS(furringGraphy, relationBlock)
            ElseIf girderClassification = "圈梁" Then
                FurringHeight = 0
            ElseIf girderClassification = "柱" Then
            End If
            ' Integer.MaxValue is a sentinel: the first parallel edge is always nearer than it, so
            ' that edge always becomes girderGraphyByFurring.
            Dim moveToWallGraphyLen As Double = Integer.MaxValue
            If TypeOf (girderAreaByFurring) Is CadLib.PolyLineBlock Then
                Dim areaPolyLine As CadLib.PolyLineBlock = CType(girderAreaByFurring, CadLib.PolyLineBlock)
                ' With n points, the loop runs m = 0 to n-2. It builds edges ps(m)-ps(m+1) and, on
                ' the last step, ps(n-2)-ps(0). With 5 points the edges are 0-1, 1-2, 2-3 and 3-0,
                ' and ps(4) is not used as an endpoint.
                For m = 0 To areaPolyLine.ps.Length - 2
                    Dim areaGraphy As CadLib.GraphicsBlock
                    If m < areaPolyLine.ps.Length - 2 Then
                        areaGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(areaPolyLine.ps(m), areaPolyLine.ps(m + 1))
                    Else
                        areaGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(areaPolyLine.ps(m), areaPolyLine.ps(0))
                    End If
                    ' Only edges parallel to the furring line are candidates. Their distance to
                    ' the wall line CurGraphy is taken as an absolute value, so the side of the
                    ' wall an edge lies on does not matter.
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(areaGraphy, furringGraphy) Then
                        Dim len As Double = Math.Abs(GetTwoObjDist(areaGraphy, CurGraphy))
                        ' For two parallel edges at distances 100 and 300, either order ends the
                        ' same way. The 100 edge becomes girderGraphyByFurring, and the 300 edge
                        ' becomes QGGrapyByFurring, either by being displaced from the nearest
                        ' slot or by failing the comparison.
                        If len < moveToWallGraphyLen Then
                            QGGrapyByFurring = girderGraphyByFurring
                            girderGraphyByFurring = areaGraphy
                            moveToWallGraphyLen = len
                        Else
                            ' Every parallel edge that is not nearer overwrites QGGrapyByFurring.
                            ' With more than two parallel edges, the farther edge kept is
                            ' whichever assignment ran last, so edge order matters.
                            QGGrapyByFurring = areaGraphy
                        End If
                    End If
                Next
            ElseIf TypeOf (girderAreaByFurring) Is CadLib.UnionBlock Then
                ' A union area is scanned with the same nearest/farther rule, treating each member
                ' of data as one edge instead of pairing points.
                Dim areaUnion As CadLib.UnionBlock = CType(girderAreaByFurring, CadLib.UnionBlock)
                Dim bufferVaule As New Collection
                For Each item As CadLib.GraphicsBlock In areaUnion.data
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(item, furringGraphy) Then
                        Dim len As Double = Math.Abs(GetTwoObjDist(item, CurGraphy))
                        If len < moveToWallGraphyLen Then
                            QGGrapyByFurring = girderGraphyByFurring
                            girderGraphyByFurring = item
                            moveToWallGraphyLen = len
                        Else
                            QGGrapyByFurring = item
                        End If
                    End If
                Next
            End If
        End If

        ' stairsGraphy, colKZOverLen and qLen live outside the loop. The ordinary-rule branches
        ' reassign them per class name before building their formulas.
        Dim stairsGraphy() As CadLib.GraphicsBlock = Nothing
        Dim colKZOverLen As Integer = 0
        Dim bIsGhost As Boolean = PubModule.IsUserDefineRule
        Dim qLen As Integer = 0
        Dim bIsGhost1 As Boolean = PubModule.IsUserDefineRule
        Dim AreaAddAll As Double = 0
        ' GetStairsArea accumulates AreaAddAll by reference. It is subtracted only where a rule
        ' list contains "装饰面积", through AreaAddAll1, and divided by 1000 twice like the other
        ' areas.
        GetStairsArea(curEle, Nothing, colStair, AreaAddAll, bone)
        Dim stairs() As CadLib.GraphicsBlock = Nothing
        Dim wallAreaGraphy As CadLib.GraphicsBlock = Nothing
        MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, curEle, wallAreaGraphy)
        ' GetOverObj1Graphy returns the pieces of the wall line CurGraphy that fall within the
        ' wall's area outline. These pieces define the length used by every formula below.
        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, wallAreaGraphy, stairs)
        Dim wallLen As Integer = 0
        ' The lengths of the overlap pieces are summed; pieces of 2500 and 3500 give wallLen =
        ' 6000. If the call returns an empty, non-Nothing array, wallLen stays 0.
        If stairs IsNot Nothing Then
            For Each it As CadLib.GraphicsBlock In stairs
                wallLen += it.CalcLen
            Next
        Else
            ' Without any overlap pieces, the whole wall line length is used, converted to
            ' Integer.
            wallLen = CType(CurGraphy.CalcLen, Integer)
        End If
        ' These totals are by-reference outputs of CalcLCGriderSublen. They are shared by all
        ' class names, and the ordinary-rule branches zero them before each call.
        Dim TotalWallLCLength As Double = 0
        Dim TotalFurringHeight As Double = 0
        Dim girderWidthList As Double = 0
        Dim girderheightList As Double = 0
        Dim SliceGirderList As Collection = Nothing
        Dim SliceGriderheight As Collection = Nothing, SliceGriderWidth As Integer = 0, CountGirderheight As Integer = 0
        If relationBlock IsNot Nothing Then
            Dim graphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, relationBlock)
            ' This first read fills the Double pair from relationBlock. Each ordinary-rule branch
            ' repeats the read after zeroing the pair.
            Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, relationBlock, girderheightList, girderWidthList)
        End If
        Dim colWallLCLength As New Collection
        Dim colFurringHeight As New Collection
        Dim height = GetWallHeight(PubModule.m_doc, curEle)
        ' The wall's pfid is attached to each first result in the loop.
        Dim pfid As Integer = Me.GetIntWallpfid()
        ' Each class name in colType becomes one key in the result collections. A VB Collection
        ' raises an error when Add is given a key it already holds, so a name may be added only
        ' once per collection.
        Dim colType As Collection = Me.GetClassnameCount(MemoryProperDataClass.CurType)
        ' _CalcResult receives the first result of each class name. colZdyResultLc receives the
        ' second-rule result in QDDE mode, or the same object when a single rule applies.
        Dim _CalcResult As Collection = New Collection
        Dim colZdyResultLc As Collection = New Collection
        Dim curTypeSimplified = MemoryProperDataClass.CurType
        Dim formula As String = String.Empty
        Dim characteristic As String = ""
        ' The characteristic text is built once and shared by every result. It holds the element's
        ' own entries, the type's "保温" property, the geometry kind, the height scaled by 1/1000
        ' and the annotation.
        AddCharacteristic(curEle, characteristic)
        Dim ImageSolidType As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), "保温", PubModule.m_doc)
        AddCharacteristic("保温", ImageSolidType, characteristic)

        ' Only polyline and arc wall lines add a "几何类型" entry; any other graphic kind adds none.
        If TypeOf CurGraphy Is CadLib.PolyLineBlock Then
            AddCharacteristic("几何类型", "多边形", characteristic)
        ElseIf TypeOf CurGraphy Is CadLib.ArcBlock Then
            AddCharacteristic("几何类型", "弧形", characteristic)
        End If
        ' height is divided by 1000 before formatting, for example 3000 becomes 3.
        AddCharacteristic("高度", CTDbl(height / 1000), characteristic)
        AddAnnotation(curEle, characteristic)
        For Each classname As String In colType
            ' cur is a fresh collection per class name. The pole, wall and girder measurements add
            ' their deduction details to it, and GetDedectionsCheckContent then reads it.
            Dim cur = New Collection
            ' Two results are prepared with the same characteristic and remark. The second is only
            ' filled where a rule supplies a second list.
            Dim _curCalcResult As New CptLib.CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle,
                                                   curValue.cptClass, classname)}
            Dim _curCalcResult1 As New CptLib.CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle,
                                                   curValue.cptClass, classname)}
            ' Only the first result gets pfid here.
            _curCalcResult.pfid = pfid
            ' Every case follows one pattern. In QDDE mode, GetUserDefineRule decides whether one
            ' or two rule lists apply. Otherwise the ordinary rule list names which deductions to
            ' subtract in an inline formula.
            Select Case classname
                Case "木龙骨", "轻钢龙骨"
                    If PubModule.isQDDERule Then
                        Dim fst As ArrayList = Nothing
                        Dim sec As ArrayList = Nothing
                        ' When GetUserDefineRule returns True, one computation with fst is stored
                        ' under the class name in both collections as the same object. When it
                        ' returns False, fst and sec are computed separately into the two results.
                        If GetUserDefineRule(curTypeSimplified, classname, fst, sec) Then
                            CalcLcArea1(relationBlock, girderGraphyByFurring, wallLen, height, resultLen, GirderXS,
                                        bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult, classname)
                        Else
                            CalcLcArea1(relationBlock, girderGraphyByFurring, wallLen, height, resultLen, GirderXS, bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            CalcLcArea1(relationBlock, girderGraphyByFurring, wallLen, height, resultLen, GirderXS, bRectangularWall, sec, AreaAddAll, _curCalcResult1, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult1, classname)
                        End If
                    Else
                        ' For these keel names outside QDDE mode, no formula or result is assigned
                        ' in this method. Only the deduction check content is attached before the
                        ' result is stored.
                        Call GetDedectionsCheckContent(curEle, cur, MemoryProperDataClass.CurType, classname, _curCalcResult)
                        _CalcResult.Add(_curCalcResult, classname)
                        Continue For
                    End If

                ' For this name, both rule modes end in GetXsPly, which fills col and col1 from
                ' the two results. col1 goes to _CalcResult and col to colZdyResultLc.
                Case "轻钢钥匙扣"
                    Dim col As New Collection
                    Dim col1 As New Collection
                    If PubModule.isQDDERule Then
                        Dim fst As ArrayList = Nothing
                        Dim sec As ArrayList = Nothing
                        If GetUserDefineRule(curTypeSimplified, classname, fst, sec) Then
                            CalcLcArea1(relationBlock, girderGraphyByFurring, wallLen, height, resultLen, GirderXS,
                                        bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            ' With a single rule, _curCalcResult1 is replaced by what Copy
                            ' returns. Both arguments to GetXsPly then come from the fst-based
                            ' computation.
                            _curCalcResult1 = _curCalcResult.Copy
                        Else
                            CalcLcArea1(relationBlock, girderGraphyByFurring, wallLen, height, resultLen, GirderXS, bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            CalcLcArea1(relationBlock, girderGraphyByFurring, wallLen, height, resultLen, GirderXS, bRectangularWall, sec, AreaAddAll, _curCalcResult1, classname)
                        End If
                    End If
                    ' Outside QDDE mode, the two results reaching GetXsPly carry only the
                    ' characteristic, remark and, for the first, pfid.
                    Call GetXsPly(classname, _curCalcResult, _curCalcResult1, col, col1, characteristic)
                    _CalcResult.Add(col1, classname)
                    colZdyResultLc.Add(col, classname)
                Case "外墙", "内墙"
                    If PubModule.isQDDERule Then
                        Dim bottom As ArrayList = Nothing
                        Dim up As ArrayList = Nothing
                        If GetUserDefineRule(curTypeSimplified, classname, bottom, up) Then
                            ' Wall names use CalcLcArea2, which takes the farther band edge
                            ' QGGrapyByFurring and girderHeight rather than the wall height.
                            CalcLcArea2(relationBlock, girderGraphyByFurring, QGGrapyByFurring, wallLen, girderHeight, GirderXS, bRectangularWall, bottom, AreaAddAll, _curCalcResult, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult, classname)
                        Else
                            CalcLcArea2(relationBlock, girderGraphyByFurring, QGGrapyByFurring, wallLen, girderHeight, GirderXS, bRectangularWall, bottom, AreaAddAll, _curCalcResult, classname)
                            CalcLcArea2(relationBlock, girderGraphyByFurring, QGGrapyByFurring, wallLen, girderHeight, GirderXS, bRectangularWall, up, AreaAddAll, _curCalcResult1, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult1, classname)
                        End If
                    Else '普通规则扣减
                        ' The single-argument GetUserDefineRule returns the names of deductions to
                        ' apply. Each listed name switches one member collection into the
                        ' calculation. A Nothing or empty list skips every deduction and leaves
                        ' AreaAddAll1 at 0.
                        Dim Lstlst As ArrayList = GetUserDefineRule(curTypeSimplified, classname)
                        Dim AreaAddAll1 As Double = 0
                        If Not Lstlst Is Nothing AndAlso Lstlst.Count > 0 Then
                            Dim colKZ As Collection = Nothing
                            Dim colKZ1 As Collection = Nothing
                            Dim colKZall As Collection = Nothing
                            Dim colGz As Collection = Nothing
                            Dim colPoleAll As Collection = Nothing
                            Dim colQZ As Collection = Nothing
                            Dim colQZ1 As Collection = Nothing
                            Dim colQZAll As Collection = Nothing
                            Dim girderCollCur As Collection = Nothing
                            If Lstlst.Contains("矩形柱") Then
                                colKZ = colKPole
                            End If
                            If Lstlst.Contains("异形柱") Then
                                colKZ1 = colQPole
                            End If
                            If Lstlst.Contains("梁垫") Then
                                colGz = colGPole
                            End If
                            ' The pole collections are merged in two steps, first rectangular with
                            ' special-shaped columns, then that result with 梁垫. Names missing from
                            ' the list leave their part as Nothing.
                            AddTwoCollection(colKZ, colKZ1, colKZall)
                            AddTwoCollection(colKZall, colGz, colPoleAll)
                            If Lstlst.Contains("墙") Then
                                colQZ = colTwall
                            End If
                            If Lstlst.Contains("墙_幕墙") Then
                                colQZ1 = colQwall
                            End If
                            AddTwoCollection(colQZ, colQZ1, colQZAll)
                            If Lstlst.Contains("梁") Then
                                girderCollCur = colGirder
                            End If
                            If Lstlst.Contains("装饰面积") Then
                                AreaAddAll1 = AreaAddAll
                            End If
                            ' stairsGraphy is reset so each class name starts from an empty array.
                            ' The same array is then passed to CalcOverLenByPole, CalcLCWallLen
                            ' and CalcLCGriderSublen in that order.
                            stairsGraphy = Nothing
                            ' CalcOverLenByPole returns the length of wall taken by the chosen
                            ' poles, measured against the related element with its up height and
                            ' QGH.
                            colKZOverLen = CalcOverLenByPole(colPoleAll, relationBlock, GirderUpHeight, QGH, stairsGraphy, cur)
                            qLen = 0
                            ' qLen is zeroed first because CalcLCWallLen writes the overlap length
                            ' of the chosen walls into it by reference.
                            CalcLCWallLen(colQZAll, relationBlock, qLen, stairsGraphy, cur)
                            ' These outputs are shared across class names, so they are zeroed
                            ' before CalcLCGriderSublen fills TotalWallLCLength, CountGirderheight
                            ' and the slice lists for this name.
                            TotalWallLCLength = 0
                            TotalFurringHeight = 0
                            girderWidthList = 0
                            girderheightList = 0
                            SliceGirderList = Nothing
                            SliceGriderheight = Nothing
                            SliceGriderWidth = 0
                            CountGirderheight = 0
                            If Not relationBlock Is Nothing Then
                                Call MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, relationBlock)
                                Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, relationBlock,
                                                                           girderheightList, girderWidthList)
                                Call CalcLCGriderSublen(girderCollCur, CurGraphy, relationBlock, girderWidthList,
                                                        girderheightList, 0, wallLen, 0, TotalWallLCLength,
                                                        TotalFurringHeight, stairsGraphy, SliceGirderList,
                                                        SliceGriderheight, cur, SliceGriderWidth, CountGirderheight)
                            End If
                        End If
                        ' A non-rectangular wall gets an empty formula and a zero result for this
                        ' name.
                        If bRectangularWall = False Then
                            _curCalcResult.formula = ""
                            _curCalcResult.result = 0
                        Else
                            ' The text mirrors the result term by term: net length, then height,
                            ' both faces, section factor and deducted area. The height uses CStr
                            ' while the other values use CTDbl.
                            _curCalcResult.formula = "长度(" & CTDbl(wallLen / 1000) & "-" &
                                             CTDbl(colKZOverLen / 1000) & "-" & CTDbl(qLen / 1000) & "-" &
                                             CTDbl(TotalWallLCLength / 1000) & ")×高度(" & CStr(girderHeight / 1000) &
                                             ")×双面×截面系数(" & CTDbl(GirderXS) &
                                             ")-扣减面积(" & CTDbl(AreaAddAll1 / 1000 / 1000)
                            ' Example: wallLen 6000, pole overlap 400, qLen 0, girder sublength
                            ' 300, girderHeight 300 and GirderXS 1. This gives 5300 × 300 / 10^6 =
                            ' 1.59, doubled to 3.18, minus AreaAddAll1 / 10^6.
                            _curCalcResult.result = (wallLen - colKZOverLen - qLen - TotalWallLCLength) * girderHeight /
                                            1000 / 1000 * 2 *
                                            GirderXS - AreaAddAll1 / 1000 / 1000
                        End If
                        Call GetDedectionsCheckContent(curEle, cur, MemoryProperDataClass.CurType,
                                                       classname, _curCalcResult)
                        _CalcResult.Add(_curCalcResult, classname)
                        Continue For
                    End If
                Case "龙骨有效面积", "轻钢钥匙扣_顶部装饰面积"
                    If PubModule.isQDDERule Then
                        Dim fst As ArrayList = Nothing
                        Dim sec As ArrayList = Nothing
                        If GetUserDefineRule(curTypeSimplified, classname, fst, sec) Then
                            ' CalcLcTopArea2 receives both band edges and the band area, together
                            ' with girderHeight and FurringHeight.
                            CalcLcTopArea2(relationBlock, girderGraphyByFurring, QGGrapyByFurring, girderAreaByFurring,
                                           wallLen, girderHeight, FurringHeight,
                                           GirderXS, bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult, classname)
                        Else
                            CalcLcTopArea2(relationBlock, girderGraphyByFurring, QGGrapyByFurring, girderAreaByFurring,
                                           wallLen, girderHeight, FurringHeight,
                                           GirderXS, bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            CalcLcTopArea2(relationBlock, girderGraphyByFurring, QGGrapyByFurring, girderAreaByFurring,
                                           wallLen, girderHeight, FurringHeight,
                                           GirderXS, bRectangularWall, sec, AreaAddAll, _curCalcResult1, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult1, classname)
                        End If
                    Else '普通规则扣减
                        Dim Lstlst As ArrayList = GetUserDefineRule(curTypeSimplified, classname)
                        Dim AreaAddAll1 As Double = 0
                        Dim SubLen2 As Double = 0
                        Dim SliceAreaList As Collection = Nothing
                        If Not Lstlst Is Nothing AndAlso Lstlst.Count > 0 Then
                            Dim colKZ As Collection = Nothing
                            Dim colKZ1 As Collection = Nothing
                            Dim colKZall As Collection = Nothing
                            Dim colGz As Collection = Nothing
                            Dim colPoleAll As Collection = Nothing
                            Dim colQZ As Collection = Nothing
                            Dim colQZ1 As Collection = Nothing
                            Dim colQZAll As Collection = Nothing
                            Dim girderCollCur As Collection = Nothing
                            If Lstlst.Contains("矩形柱") Then
                                colKZ = colKPole
                            End If
                            If Lstlst.Contains("异形柱") Then
                                colKZ1 = colQPole
                            End If
                            If Lstlst.Contains("梁垫") Then
                                colGz = colGPole
                            End If
                            AddTwoCollection(colKZ, colKZ1, colKZall)
                            AddTwoCollection(colKZall, colGz, colPoleAll)
                            If Lstlst.Contains("墙") Then
                                colQZ = colTwall
                            End If
                            If Lstlst.Contains("墙_幕墙") Then
                                colQZ1 = colQwall
                            End If
                            AddTwoCollection(colQZ, colQZ1, colQZAll)
                            If Lstlst.Contains("梁") Then
                                girderCollCur = colGirder
                            End If
                            If Lstlst.Contains("装饰面积") Then
                                AreaAddAll1 = AreaAddAll
                            End If
                            stairsGraphy = Nothing
                            colKZOverLen = CalcOverLenByPole(colPoleAll, relationBlock, GirderUpHeight,
                                                             QGH, stairsGraphy, cur)
                            qLen = 0
                            CalcLCWallLen(colQZAll, relationBlock, qLen, stairsGraphy, cur)
                            TotalWallLCLength = 0
                            TotalFurringHeight = 0
                            girderWidthList = 0
                            girderheightList = 0
                            SliceGirderList = Nothing
                            SliceGriderheight = Nothing
                            SliceGriderWidth = 0
                            CountGirderheight = 0
                            If Not relationBlock Is Nothing Then
                                Call MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, relationBlock)
                                Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, relationBlock,
                                                                           girderheightList, girderWidthList)
                                Call CalcLCGriderSublen(girderCollCur, CurGraphy, relationBlock, girderWidthList,
                                                        girderheightList, 0, wallLen, 0, TotalWallLCLength,
                                                        TotalFurringHeight, stairsGraphy, SliceGirderList,
                                                        SliceGriderheight, cur, SliceGriderWidth, CountGirderheight)
                            End If
                            SubLen2 = 0
                            SliceAreaList = Nothing
                            ' GetLCThreeFourCrossArea fills SubLen2 and SliceAreaList from the
                            ' chosen girders, with zeros for the other numeric arguments. Only
                            ' SliceAreaList is used afterwards, as an extra deduction.
                            Call GetLCThreeFourCrossArea(girderCollCur, CurGraphy, relationBlock, girderWidthList,
                                                         girderheightList, 0, 0, 0, 0, SubLen2, stairsGraphy,
                                                         Nothing, SliceAreaList, 0, 0)
                        End If
                        If bRectangularWall = False Then
                            _curCalcResult.formula = ""
                            _curCalcResult.result = 0
                        Else
                            _curCalcResult.formula = "长度(" & CTDbl(wallLen / 1000) & "-" &
                                             CTDbl(colKZOverLen / 1000) & "-" & CTDbl(qLen / 1000) & "-" &
                                             CTDbl(TotalWallLCLength / 1000) & ")×高度(" & CStr(girderHeight / 1000) &
                                             ")×双面+(长度(" & CTDbl(wallLen / 1000) & "-" &
                                             CTDbl(colKZOverLen / 1000) & "-" & CTDbl(qLen / 1000) & "-" &
                                             CTDbl(CountGirderheight / 1000) & ")×压顶宽度(" & CTDbl(FurringHeight / 1000) &
                                             ")×截面系数(" & CTDbl(GirderXS) &
                                             ")-扣减面积(" & CTDbl(AreaAddAll1 / 1000 / 1000)
                            ' Both faces of girderHeight are taken over the net length less the
                            ' girder sublength, plus one strip of FurringHeight over the net
                            ' length less CountGirderheight. Example: 5300 × 600 / 10^6 = 3.18,
                            ' plus 5300 × 200 / 10^6 = 1.06, giving 4.24 with GirderXS 1.
                            _curCalcResult.result = (wallLen - colKZOverLen - qLen - TotalWallLCLength) * (girderHeight * 2) /
                                      1000 / 1000 * GirderXS + (wallLen - colKZOverLen - qLen - CountGirderheight) * FurringHeight /
                                      1000 / 1000 * GirderXS - AreaAddAll1 / 1000 / 1000

                            Dim FormulaCrossSectionGirder As String = ""
                            Dim AreaAddCrossSectionGirder As Double = 0
                            If Not SliceAreaList Is Nothing Then
                                If SliceAreaList.Count > 0 Then
                                    Dim Tempheightcount As Integer = SliceAreaList.Count
                                    Dim i As Integer = 1
                                    ' SliceAreaList is read in records of five entries starting at
                                    ' index 1. Entry i is a multiplier and entry i + 1 an area.
                                    ' For a record of 2 and 45000, the text gains 0.045 with
                                    ' multiplier 2, and the deduction grows by 2 × 45000 / 10^6 =
                                    ' 0.09. The next record starts at i + 5.
                                    While i <= Tempheightcount
                                        FormulaCrossSectionGirder += Me.CTDbl(SliceAreaList(i + 1) / 1000 / 1000) & "(" & CStr(SliceAreaList(i)) & ")+"
                                        AreaAddCrossSectionGirder += SliceAreaList(i + 1) * CDbl(SliceAreaList(i)) / 1000 / 1000
                                        i = i + 5
                                    End While
                                End If
                            End If
                            ' The trailing "+" left by the loop is dropped before the parts are
                            ' wrapped in "扣减有效面积(...)". With no slices, nothing is appended.
                            If Not FormulaCrossSectionGirder Is Nothing AndAlso FormulaCrossSectionGirder.Length > 0 Then
                                FormulaCrossSectionGirder = "扣减有效面积(" + FormulaCrossSectionGirder.Substring(0, FormulaCrossSectionGirder.Length - 1) + ")"
                            End If
                            _curCalcResult.formula += FormulaCrossSectionGirder
                            ' The slice deduction is subtracted after the main result is formed,
                            ' so it also applies when AreaAddAll1 is 0.
                            _curCalcResult.result -= AreaAddCrossSectionGirder
                        End If

                        Call GetDedectionsCheckContent(curEle, cur, MemoryProperDataClass.CurType,
                                                       classname, _curCalcResult)
                        _CalcResult.Add(_curCalcResult, classname)
                        Continue For
                    End If
                Case "轻钢钥匙扣_上部装饰面积"
                    If PubModule.isQDDERule Then
                        Dim fst As ArrayList = Nothing
                        Dim sec As ArrayList = Nothing
                        If GetUserDefineRule(curTypeSimplified, classname, fst, sec) Then
                            ' CalcLcTopArea1 is given the nearer band edge and the band area but
                            ' not the farther edge QGGrapyByFurring.
                            CalcLcTopArea1(relationBlock, girderGraphyByFurring, girderAreaByFurring, wallLen, girderHeight,
                                           FurringHeight,
                                           GirderXS, bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult, classname)
                        Else
                            CalcLcTopArea1(relationBlock, girderGraphyByFurring, girderAreaByFurring, wallLen, girderHeight,
                                           FurringHeight,
                                           GirderXS, bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            CalcLcTopArea1(relationBlock, girderGraphyByFurring, girderAreaByFurring, wallLen, girderHeight,
                                           FurringHeight,
                                           GirderXS, bRectangularWall, sec, AreaAddAll, _curCalcResult1, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult1, classname)
                        End If
                    Else '普通规则扣减
                        Dim Lstlst As ArrayList = GetUserDefineRule(curTypeSimplified, classname)
                        Dim AreaAddAll1 As Double = 0
                        Dim SubLen2 As Double = 0
                        Dim SliceAreaList As Collection = Nothing
                        If Not Lstlst Is Nothing AndAlso Lstlst.Count > 0 Then
                            Dim colKZ As Collection = Nothing
                            Dim colKZ1 As Collection = Nothing
                            Dim colKZall As Collection = Nothing
                            Dim colGz As Collection = Nothing
                            Dim colPoleAll As Collection = Nothing
                            Dim colQZ As Collection = Nothing
                            Dim colQZ1 As Collection = Nothing
                            Dim colQZAll As Collection = Nothing
                            Dim girderCollCur As Collection = Nothing
                            If Lstlst.Contains("矩形柱") Then
                                colKZ = colKPole
                            End If
                            If Lstlst.Contains("异形柱") Then
                                colKZ1 = colQPole
                            End If
                            If Lstlst.Contains("梁垫") Then
                                colGz = colGPole
                            End If
                            AddTwoCollection(colKZ, colKZ1, colKZall)
                            AddTwoCollection(colKZall, colGz, colPoleAll)
                            If Lstlst.Contains("墙") Then
                                colQZ = colTwall
                            End If
                            If Lstlst.Contains("墙_幕墙") Then
                                colQZ1 = colQwall
                            End If
                            AddTwoCollection(colQZ, colQZ1, colQZAll)
                            If Lstlst.Contains("梁") Then
                                girderCollCur = colGirder
                            End If
                            If Lstlst.Contains("装饰面积") Then
                                AreaAddAll1 = AreaAddAll
                            End If
                            stairsGraphy = Nothing
                            colKZOverLen = CalcOverLenByPole(colPoleAll, relationBlock, GirderUpHeight,
                                                             QGH, stairsGraphy, cur)
                            qLen = 0
                            CalcLCWallLen(colQZAll, relationBlock, qLen, stairsGraphy, cur)
                            TotalWallLCLength = 0
                            TotalFurringHeight = 0
                            girderWidthList = 0
                            girderheightList = 0
                            SliceGirderList = Nothing
                            SliceGriderheight = Nothing
                            SliceGriderWidth = 0
                            CountGirderheight = 0
                            If Not relationBlock Is Nothing Then
                                Call MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, relationBlock)
                                Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, relationBlock,
                                                                           girderheightList, girderWidthList)
                                Call CalcLCGriderSublen(girderCollCur, CurGraphy, relationBlock, girderWidthList,
                                                        girderheightList, 0, wallLen, 0, TotalWallLCLength,
                                                        TotalFurringHeight, stairsGraphy, SliceGirderList,
                                                        SliceGriderheight, cur, SliceGriderWidth, CountGirderheight)
                            End If
                            SubLen2 = 0
                            SliceAreaList = Nothing
                            Call GetLCThreeFourCrossArea(girderCollCur, CurGraphy, relationBlock, girderWidthList,
                                                         girderheightList, 0, 0, 0, 0, SubLen2, stairsGraphy,
                                                         Nothing, SliceAreaList, 0, 0)
                        End If
                        If bRectangularWall = False Then
                            _curCalcResult.formula = ""
                            _curCalcResult.result = 0
                        Else
                            _curCalcResult.formula = "长度(" & CTDbl(wallLen / 1000) & "-" &
                                             CTDbl(colKZOverLen / 1000) & "-" & CTDbl(TotalWallLCLength / 1000) &
                                             ")×高度(" & CStr(girderHeight / 1000) &
                                             ")+(长度(" & CTDbl(wallLen / 1000) & "-" &
                                             CTDbl(colKZOverLen / 1000) & "-" & CTDbl(CountGirderheight / 1000) &
                                             ")×压顶宽度(" & CTDbl(FurringHeight / 1000) &
                                             ")×截面系数(" & CTDbl(GirderXS) &
                                             ")-扣减面积(" & CTDbl(AreaAddAll1 / 1000 / 1000)
                            ' One face of girderHeight over wallLen less pole overlap and girder
                            ' sublength, plus one FurringHeight strip over wallLen less pole
                            ' overlap and CountGirderheight. Example: 5300 × 300 / 10^6 = 1.59
                            ' plus 5300 × 200 / 10^6 = 1.06, giving 2.65 with GirderXS 1.
                            _curCalcResult.result = (wallLen - colKZOverLen - TotalWallLCLength) * girderHeight /
                                            1000 / 1000 * GirderXS + (wallLen - colKZOverLen - CountGirderheight) * FurringHeight /
                                            1000 / 1000 * GirderXS - AreaAddAll1 / 1000 / 1000
                        End If
                        Call GetDedectionsCheckContent(curEle, cur, MemoryProperDataClass.CurType,
                                                       classname, _curCalcResult)
                        _CalcResult.Add(_curCalcResult, classname)
                        Continue For
                    End If
                Case "轻钢钥匙扣_顶部底部装饰面积"
                    If PubModule.isQDDERule Then
                        Dim fst As ArrayList = Nothing
                        Dim sec As ArrayList = Nothing
                        If GetUserDefineRule(curTypeSimplified, classname, fst, sec) Then
                            ' CalcLcTopBottomArea1 takes the same inputs as CalcLcTopArea1; only
                            ' the helper differs between the two names.
                            CalcLcTopBottomArea1(relationBlock, girderGraphyByFurring, girderAreaByFurring, wallLen, girderHeight,
                                                 FurringHeight,
                                                 GirderXS, bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult, classname)
                        Else
                            CalcLcTopBottomArea1(relationBlock, girderGraphyByFurring, girderAreaByFurring, wallLen, girderHeight,
                                                 FurringHeight,
                                                 GirderXS, bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            CalcLcTopBottomArea1(relationBlock, girderGraphyByFurring, girderAreaByFurring, wallLen, girderHeight,
                                                 FurringHeight,
                                                 GirderXS, bRectangularWall, sec, AreaAddAll, _curCalcResult1, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult1, classname)
                        End If
                    Else '普通规则扣减
                        Dim Lstlst As ArrayList = GetUserDefineRule(curTypeSimplified, classname)
                        Dim AreaAddAll1 As Double = 0
                        If Not Lstlst Is Nothing AndAlso Lstlst.Count > 0 Then
                            Dim colKZ As Collection = Nothing
                            Dim colKZ1 As Collection = Nothing
                            Dim colKZall As Collection = Nothing
                            Dim colGz As Collection = Nothing
                            Dim colPoleAll As Collection = Nothing
                            Dim colQZ As Collection = Nothing
                            Dim colQZ1 As Collection = Nothing
                            Dim colQZAll As Collection = Nothing
                            Dim girderCollCur As Collection = Nothing
                            If Lstlst.Contains("矩形柱") Then
                                colKZ = colKPole
                            End If
                            If Lstlst.Contains("异形柱") Then
                                colKZ1 = colQPole
                            End If
                            If Lstlst.Contains("梁垫") Then
                                colGz = colGPole
                            End If
                            AddTwoCollection(colKZ, colKZ1, colKZall)
                            AddTwoCollection(colKZall, colGz, colPoleAll)
                            If Lstlst.Contains("墙") Then
                                colQZ = colTwall
                            End If
                            If Lstlst.Contains("墙_幕墙") Then
                                colQZ1 = colQwall
                            End If
                            AddTwoCollection(colQZ, colQZ1, colQZAll)

                            If Lstlst.Contains("梁") Then
                                girderCollCur = colGirder
                            End If
                            If Lstlst.Contains("装饰面积") Then
                                AreaAddAll1 = AreaAddAll
                            End If
                            stairsGraphy = Nothing
                            colKZOverLen = CalcOverLenByPole(colPoleAll, relationBlock, GirderUpHeight,
                                                             QGH, stairsGraphy, cur)
                            qLen = 0
                            CalcLCWallLen(colQZAll, relationBlock, qLen, stairsGraphy, cur)
                            TotalWallLCLength = 0
                            TotalFurringHeight = 0
                            girderWidthList = 0
                            girderheightList = 0
                            SliceGirderList = Nothing
                            SliceGriderheight = Nothing
                            SliceGriderWidth = 0
                            CountGirderheight = 0
                            If Not relationBlock Is Nothing Then
                                Call MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, relationBlock)
                                Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, relationBlock,
                                                                           girderheightList, girderWidthList)
                                Call CalcLCGriderSublen(girderCollCur, CurGraphy, relationBlock, girderWidthList,
                                                        girderheightList, 0, wallLen, 0, TotalWallLCLength,
                                                        TotalFurringHeight, stairsGraphy, SliceGirderList,
                                                        SliceGriderheight, cur, SliceGriderWidth, CountGirderheight)
                            End If
                        End If
                        If bRectangularWall = False Then
                            _curCalcResult.formula = ""
                            _curCalcResult.result = 0
                        Else
                            ' The "双面" label in this text sits on the strip term, matching the
                            ' doubled FurringHeight in the result, while the girderHeight term
                            ' stays single.
                            _curCalcResult.formula = "长度(" & CTDbl(wallLen / 1000) & "-" &
                                            CTDbl(colKZOverLen / 1000) & "-" & CTDbl(TotalWallLCLength / 1000) &
                                            ")×高度(" & CStr(girderHeight / 1000) &
                                            ")+(长度(" & CTDbl(wallLen / 1000) & "-" &
                                            CTDbl(colKZOverLen / 1000) & "-" & CTDbl(CountGirderheight / 1000) &
                                            ")×压顶宽度(" & CTDbl(FurringHeight / 1000) &
                                            ")×双面×截面系数(" & CTDbl(GirderXS) &
                                            ")-扣减面积(" & CTDbl(AreaAddAll1 / 1000 / 1000)
                            ' This is one face of girderHeight plus top and bottom strips,
                            ' hence FurringHeight × 2. Example: 5200 × 300 / 10^6 = 1.56, plus
                            ' (6000 − 400 − 300) × 200 / 10^6 = 1.06, giving 2.62 before
                            ' deductions.
                            _curCalcResult.result = (wallLen - colKZOverLen - TotalWallLCLength) * girderHeight /
                                           1000 / 1000 * GirderXS + (wallLen - colKZOverLen - CountGirderheight) *
                                           (FurringHeight * 2) / 1000 / 1000 *
                                           GirderXS - AreaAddAll1 / 1000 / 1000
                        End If

                        Call GetDedectionsCheckContent(curEle, cur, MemoryProperDataClass.CurType,
                                                       classname, _curCalcResult)
                        _CalcResult.Add(_curCalcResult, classname)
                        Continue For
                    End If

                Case "轻钢钥匙扣_顶部底部装饰面积_非矩形扣"
                    If PubModule.isQDDERule Then
                        Dim fst As ArrayList = Nothing
                        Dim sec As ArrayList = Nothing
                        If GetUserDefineRule(curTypeSimplified, classname, fst, sec) Then
                            ' CalcLcTopBottomArea2 is the variant given both band edges, like
                            ' CalcLcTopArea2.
                            CalcLcTopBottomArea2(relationBlock, girderGraphyByFurring, QGGrapyByFurring, girderAreaByFurring,
                                                 wallLen,
                                                 girderHeight, FurringHeight, GirderXS, bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult, classname)
                        Else
                            CalcLcTopBottomArea2(relationBlock, girderGraphyByFurring, QGGrapyByFurring, girderAreaByFurring,
                                                 wallLen,
                                                 girderHeight, FurringHeight, GirderXS, bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            CalcLcTopBottomArea2(relationBlock, girderGraphyByFurring, QGGrapyByFurring, girderAreaByFurring,
                                                 wallLen,
                                                 girderHeight, FurringHeight, GirderXS, bRectangularWall, sec, AreaAddAll, _curCalcResult1, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult1, classname)
                        End If
                    Else '普通规则扣减
                        ' These are declared with initializers inside the loop, so they start at 0
                        ' and Nothing for every class name. A VB block variable without an
                        ' initializer would keep its value between passes.
                        Dim SubLen2 As Double = 0
                        Dim SliceAreaList As Collection = Nothing
                        Dim Lstlst As ArrayList = GetUserDefineRule(curTypeSimplified, classname)
                        Dim AreaAddAll1 As Double = 0
                        If Not Lstlst Is Nothing AndAlso Lstlst.Count > 0 Then
                            Dim colKZ As Collection = Nothing
                            Dim colKZ1 As Collection = Nothing
                            Dim colKZall As Collection = Nothing
                            Dim colGz As Collection = Nothing
                            Dim colPoleAll As Collection = Nothing
                            Dim colQZ As Collection = Nothing
                            Dim colQZ1 As Collection = Nothing
                            Dim colQZAll As Collection = Nothing
                            Dim girderCollCur As Collection = Nothing
                            If Lstlst.Contains("矩形柱") Then
                                colKZ = colKPole
                            End If
                            If Lstlst.Contains("异形柱") Then
                                colKZ1 = colQPole
                            End If
                            If Lstlst.Contains("梁垫") Then
                                colGz = colGPole
                            End If
                            AddTwoCollection(colKZ, colKZ1, colKZall)
                            AddTwoCollection(colKZall, colGz, colPoleAll)
                            If Lstlst.Contains("墙") Then
                                colQZ = colTwall
                            End If
                            If Lstlst.Contains("墙_幕墙") Then
                                colQZ1 = colQwall
                            End If
                            AddTwoCollection(colQZ, colQZ1, colQZAll)

                            If Lstlst.Contains("梁") Then
                                girderCollCur = colGirder
                            End If
                            If Lstlst.Contains("装饰面积") Then
                                AreaAddAll1 = AreaAddAll
                            End If
                            stairsGraphy = Nothing
                            colKZOverLen = CalcOverLenByPole(colPoleAll, relationBlock, GirderUpHeight,
                                                             QGH, stairsGraphy, cur)
                            qLen = 0
                            CalcLCWallLen(colQZAll, relationBlock, qLen, stairsGraphy, cur)
                            TotalWallLCLength = 0
                            TotalFurringHeight = 0
                            girderWidthList = 0
                            girderheightList = 0
                            SliceGirderList = Nothing
                            SliceGriderheight = Nothing
                            SliceGriderWidth = 0
                            CountGirderheight = 0
                            If Not relationBlock Is Nothing Then
                                Call MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, relationBlock)
                                Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, relationBlock,
                                                                           girderheightList, girderWidthList)
                                Call CalcLCGriderSublen(girderCollCur, CurGraphy, relationBlock, girderWidthList,
                                                        girderheightList, 0, wallLen, 0, TotalWallLCLength,
                                                        TotalFurringHeight, stairsGraphy, SliceGirderList,
                                                        SliceGriderheight, cur, SliceGriderWidth, CountGirderheight)
                            End If
                            ' Here the cross-area call runs without zeroing SubLen2 and
                            ' SliceAreaList first; they are fresh from their declarations above.
                            Call GetLCThreeFourCrossArea(girderCollCur, CurGraphy, relationBlock, girderWidthList,
                                                         girderheightList, 0, 0, 0, 0, SubLen2, stairsGraphy,
                                                         Nothing, SliceAreaList, 0, 0)
                        End If
                        If bRectangularWall = False Then
                            _curCalcResult.formula = ""
                            _curCalcResult.result = 0
                        Else
                            _curCalcResult.formula = "长度(" & CTDbl(wallLen / 1000) & "-" &
                                                     CTDbl(colKZOverLen / 1000) & "-" & CTDbl(qLen / 1000) & "-" &
                                                     CTDbl(TotalWallLCLength / 1000) & ")×高度(" & CStr(girderHeight / 1000) &
                                                     ")×双面+(长度(" & CTDbl(wallLen / 1000) & "-" &
                                                     CTDbl(colKZOverLen / 1000) & "-" & CTDbl(qLen / 1000) & "-" &
                                                     CTDbl(CountGirderheight / 1000) & ")×压顶宽度(" &
                                                     CTDbl(FurringHeight / 1000) & ")×双面×截面系数(" &
                                                     CTDbl(GirderXS) & ")-扣减面积(" & CTDbl(AreaAddAll1 / 1000 / 1000)
                            ' Both faces of girderHeight and both FurringHeight strips, each less
                            ' qLen. Example: 5300 × 600 / 10^6 = 3.18 plus 5300 × 400 / 10^6 =
                            ' 2.12, giving 5.30 with GirderXS 1 and qLen 0.
                            _curCalcResult.result = (wallLen - colKZOverLen - qLen - TotalWallLCLength) * (girderHeight * 2) /
                                                    1000 / 1000 * GirderXS + (wallLen - colKZOverLen - qLen - CountGirderheight) *
                                                    (FurringHeight * 2) / 1000 / 1000 *
                                                    GirderXS - AreaAddAll1 / 1000 / 1000

                            Dim FormulaCrossSectionGirder As String = ""
                            Dim AreaAddCrossSectionGirder As Double = 0
                            If Not SliceAreaList Is Nothing Then
                                If SliceAreaList.Count > 0 Then
                                    Dim Tempheightcount As Integer = SliceAreaList.Count
                                    Dim i As Integer = 1
                                    ' The slice deduction reads the same five-entry records as the
                                    ' 龙骨有效面积 case, multiplier times area over 10^6.
                                    While i <= Tempheightcount
                                        FormulaCrossSectionGirder += Me.CTDbl(SliceAreaList(i + 1) / 1000 / 1000) & "(" & CStr(SliceAreaList(i)) & ")+"
                                        AreaAddCrossSectionGirder += SliceAreaList(i + 1) * CDbl(SliceAreaList(i)) / 1000 / 1000
                                        i = i + 5
                                    End While
                                End If
                            End If
                            If Not FormulaCrossSectionGirder Is Nothing AndAlso FormulaCrossSectionGirder.Length > 0 Then
                                FormulaCrossSectionGirder = "扣减有效面积(" + FormulaCrossSectionGirder.Substring(0, FormulaCrossSectionGirder.Length - 1) + ")"
                            End If
                            _curCalcResult.formula += FormulaCrossSectionGirder
                            _curCalcResult.result -= AreaAddCrossSectionGirder
                        End If

                        Call GetDedectionsCheckContent(curEle, cur, MemoryProperDataClass.CurType,
                                                       classname, _curCalcResult)
                        _CalcResult.Add(_curCalcResult, classname)
                        Continue For
                    End If
                Case "墙装饰面积"
                    If PubModule.isQDDERule Then
                        Dim fst As ArrayList = Nothing
                        Dim sec As ArrayList = Nothing
                        If GetUserDefineRule(curTypeSimplified, classname, fst, sec) Then
                            ' CalcLcAndFlArea is the only helper given the whole related list,
                            ' plus the wall height and resultLen from the rectangle check.
                            CalcLcAndFlArea(relationList, girderGraphyByFurring, wallLen, height, resultLen, GirderXS,
                                            bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult, classname)
                        Else
                            CalcLcAndFlArea(relationList, girderGraphyByFurring, wallLen, height, resultLen, GirderXS,
                                            bRectangularWall, fst, AreaAddAll, _curCalcResult, classname)
                            CalcLcAndFlArea(relationList, girderGraphyByFurring, wallLen, height, resultLen, GirderXS,
                                            bRectangularWall, sec, AreaAddAll, _curCalcResult1, classname)
                            _CalcResult.Add(_curCalcResult, classname)
                            colZdyResultLc.Add(_curCalcResult1, classname)
                        End If
                    Else '普通规则扣减
                        Dim Lstlst As ArrayList = GetUserDefineRule(curTypeSimplified, classname)
                        Dim AreaAddAll1 As Double = 0
                        If Not Lstlst Is Nothing AndAlso Lstlst.Count > 0 Then
                            Dim colKZ As Collection = Nothing
                            Dim colKZ1 As Collection = Nothing
                            Dim colKZall As Collection = Nothing
                            Dim colGz As Collection = Nothing
                            Dim colPoleAll As Collection = Nothing
                            Dim colQZ As Collection = Nothing
                            Dim colQZ1 As Collection = Nothing
                            Dim colQZAll As Collection = Nothing
                            Dim girderCollCur As Collection = Nothing
                            Dim FLList As Collection = Nothing
                            Dim isFL As Boolean = False
                            If Lstlst.Contains("矩形柱") Then
                                colKZ = colKPole
                            End If
                            If Lstlst.Contains("异形柱") Then
                                colKZ1 = colQPole
                            End If
                            If Lstlst.Contains("梁垫") Then
                                colGz = colGPole
                            End If
                            AddTwoCollection(colKZ, colKZ1, colKZall)
                            AddTwoCollection(colKZall, colGz, colPoleAll)
                            If Lstlst.Contains("墙") Then
                                colQZ = colTwall
                            End If
                            If Lstlst.Contains("墙_幕墙") Then
                                colQZ1 = colQwall
                            End If
                            AddTwoCollection(colQZ, colQZ1, colQZAll)

                            If Lstlst.Contains("梁") Then
                                girderCollCur = colGirder
                            End If
                            ' "防火墙" enables the fire-wall height lookup below and supplies colFL
                            ' to it.
                            If Lstlst.Contains("防火墙") Then
                                isFL = True
                                FLList = colFL
                            End If
                            If Lstlst.Contains("装饰面积") Then
                                AreaAddAll1 = AreaAddAll
                            End If
                            stairsGraphy = Nothing
                            colKZOverLen = CalcOverLenByPole(colPoleAll, relationBlock,
                                                             GirderUpHeight,
                                                             QGH, stairsGraphy,
                                                             cur)
                            qLen = 0
                            CalcLCWallLen(colQZAll, relationBlock, qLen, stairsGraphy,
                                          cur)
                            TotalWallLCLength = 0
                            TotalFurringHeight = 0
                            girderWidthList = 0
                            girderheightList = 0
                            SliceGirderList = Nothing
                            SliceGriderheight = Nothing
                            SliceGriderWidth = 0
                            CountGirderheight = 0
                            If Not relationBlock Is Nothing Then
                                Call MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, relationBlock)
                                Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, relationBlock,
                                                                           girderheightList, girderWidthList)
                                Call CalcLCGriderSublen(girderCollCur, CurGraphy, relationBlock, girderWidthList,
                                                        girderheightList, 0, wallLen, 0, TotalWallLCLength,
                                                        TotalFurringHeight, stairsGraphy, SliceGirderList,
                                                        SliceGriderheight, cur, SliceGriderWidth, CountGirderheight)
                            End If
                            ' These shared values are zeroed here and only refilled when a
                            ' fire-wall rule and a related element exist. Any class name processed
                            ' after this one in the same loop sees these zeroed or refilled
                            ' values, including a GirderXS recomputed for a main girder.
                            girderHeight = 0
                            girderWidth = 0
                            FurringHeight = 0
                            GirderUpHeight = 0
                            QGH = 0
                            If isFL AndAlso Not relationBlock Is Nothing Then
                                ' For a main girder, girderWidth becomes girderHeight plus
                                ' GetFLHeight. For example, 300 + 500 = 800. GirderXS is
                                ' recomputed from the nearer band edge instead of the furring
                                ' line.
                                If judg.IsMainGirder(PubModule.m_doc, relationBlock) Then
                                    GirderXS = GriderClass.GetGirderXS(girderGraphyByFurring, relationBlock)
                                    MemoryProperDataClass.GetGirderUDHeight(PubModule.m_doc, relationBlock, GirderUpHeight, QGH)
                                    MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, relationBlock, girderHeight, FurringHeight, PubModule.m_app)
                                    girderWidth += girderHeight
                                    girderWidth += GetFLHeight(relationBlock, FLList)
                                ElseIf girderClassification = "圈梁" Then
                                    ' For 圈梁, the up heights come from GetQFUDHeight. girderWidth
                                    ' takes the third output of GetGriderHeight, and the fourth
                                    ' goes into the local qfWidth, which is not read afterwards.
                                    MemoryProperDataClass.GetQFUDHeight(PubModule.m_doc, relationBlock, GirderUpHeight, QGH)
                                    Dim qfWidth As Integer = 0
                                    MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, relationBlock, girderWidth, qfWidth, PubModule.m_app)
                                    FurringHeight = 0
                                ElseIf girderClassification = "柱" Then
                                End If
                            End If
                        End If

                        If bRectangularWall = False Then
                            _curCalcResult.formula = ""
                            _curCalcResult.result = 0
                        Else
                            _curCalcResult.formula = "长度(" & CTDbl(wallLen / 1000) & "-" &
                                                     CTDbl(colKZOverLen / 1000) & "-" & CTDbl(qLen / 1000) & "-" &
                                                     CTDbl(TotalWallLCLength / 1000) & ")×高度(" & CTDbl(girderWidth / 1000) &
                                                     ")×截面系数(" & CTDbl(GirderXS) &
                                                     ")-扣减面积(" & CTDbl(AreaAddAll1 / 1000 / 1000)
                            ' Net length times girderWidth times section factor, minus the
                            ' decoration area. With girderWidth 800 and net length 5300, this is
                            ' 5300 × 800 / 10^6 = 4.24. Without a fire-wall rule, girderWidth
                            ' stays 0, so only the deductions remain, as a negative value.
                            _curCalcResult.result = (wallLen - colKZOverLen - qLen - TotalWallLCLength) * girderWidth /
                                                    1000 / 1000 * GirderXS - AreaAddAll1 / 1000 / 1000
                            If Not SliceGriderheight Is Nothing AndAlso SliceGriderheight.Count > 0 Then
                                Dim FormulaCrossSectionGirder As String = ""
                                Dim AreaAddCrossSectionGirder As Double = 0
                                Dim Tempheightcount As Integer = SliceGriderheight.Count
                                Dim i As Integer = 1
                                ' SliceGriderheight is read in five-entry records, using only
                                ' entry i + 1 as an area with no multiplier. An entry of 60000
                                ' deducts 0.06.
                                While i <= Tempheightcount
                                    FormulaCrossSectionGirder += Me.CTDbl(SliceGriderheight(i + 1) / 1000 / 1000) & ")+"
                                    AreaAddCrossSectionGirder += SliceGriderheight(i + 1) / 1000 / 1000
                                    i = i + 5
                                End While
                                If Not FormulaCrossSectionGirder Is Nothing AndAlso FormulaCrossSectionGirder.Length > 0 Then
                                    FormulaCrossSectionGirder = "扣减有效面积(" + FormulaCrossSectionGirder.Substring(0, FormulaCrossSectionGirder.Length - 1) + ")"
                                End If
                                _curCalcResult.formula += FormulaCrossSectionGirder
                                _curCalcResult.result -= AreaAddCrossSectionGirder
                            End If
                        End If

                        Call GetDedectionsCheckContent(curEle, cur, MemoryProperDataClass.CurType,
                                                       classname, _curCalcResult)
                        _CalcResult.Add(_curCalcResult, classname)
                        Continue For
                    End If
                ' Names without a case get an empty formula and zero result but are never added to
                ' either collection, so nothing is reported for them.
                Case Else
                    _curCalcResult.formula = ""
                    _curCalcResult.result = 0
            End Select
        Next
        ' In QDDE mode the two collections are turned into item results in the ZDYDE and ZDYQD
        ' modes, then combined by GetQDResult, and colZdyResultLc is finally passed to
        ' GetEnterpriseResult.
        If PubModule.isQDDERule Then
            GetItemResult(_CalcResult, Mode.ZDYDE)
            GetItemResult(colZdyResultLc, Mode.ZDYQD)
            GetQDResult(_CalcResult, colZdyResultLc)
            GetEnterpriseResult(colZdyResultLc)
        End If
    End Sub

End Class
