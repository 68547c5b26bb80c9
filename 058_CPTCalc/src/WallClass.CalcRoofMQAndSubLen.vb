' Two WallClass routines work on the wall held in curEle. The first turns a precomputed surface
' area into per-item quantity results. The second measures how much of a wall line is covered by
' neighbouring walls so that length can be deducted. CalcRoofMQ gets the area and its formula from
' GetRoofMQArea, builds one characteristic string from the element, its material and its outline
' shape, fills a result for each item name of the current type, and passes the collections to the
' rule routines only when isQDDERule is set. CalcSubLen intersects the cut line with each
' qualifying cross wall's outline, removes the parts that lie on pole outlines, and runs each
' remaining piece through rules on wall family, type, thickness, height and element id. Each
' deducted piece adds its length to the returned total, adds an entry to colWallAreaObj and adds
' the cross wall's id to col3DCheckId, so callers receive both the number and the geometry behind
' it.
Imports CadLib.CADOperatingClass
Imports CadLib.ControlClass
Imports CadLib.JsonGraphy

Imports CadLib.ExcelFileOperate
Imports CadLib.CADFileDataClass
Imports CadLib.CalculatingCls
Imports CadLib.DwgDataClass
Imports CadLib.ArithmeticClass
Imports CadLib.CommonClass
Imports CadLib.PlaneSquareClass
Imports CadLib.LineTool
Imports CadLib.EnumClass
Imports CadLib.DataProcess
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLib.BaseCommand
Imports RevitLib.GeometryConvertClass
Imports Microsoft.Office.Interop
Imports DataOperate
Imports System.Data.SqlClient
Imports Operate
Imports CadLib.DwgCalculateClass
Imports CadLib.MenFengClass
Imports Autodesk.Revit
Imports Autodesk.Revit.UI.Selection.ObjectType

Imports CadLib
Imports GraphicsMathLib.RevitGraphicsClass
Imports CptLib
Imports CptLib.BaseGraphy
Imports Autodesk.Revit.UI.Events
Imports System.Windows.Interop
Imports ProjectXmlAndImge
Imports BaseControlLib
Imports CptLib.DrawClass
Imports CptLib.DuplicateClass
Imports DataOperate.SqlDbClass
Imports CptLib.WCTArithMetic
Imports CptLib.CCommand
Imports CadLib.MathClass
Imports Wpf = System.Windows.Controls
Imports DevExpress.Spreadsheet

Partial Public Class WallClass


    Inherits BaoWenDecorateBase

    '连续墙检测标识


    '计算抹墙面面积
    Private Sub CalcRoofMQ()
        ' Both values are filled by GetRoofMQArea below and are reused unchanged by every item
        ' that needs the area, so the area is measured once per call and not once per item.
        Dim ZMQArea As Double = 0
        Dim ReserveZMQFormula As String = ""
        '获取截面周长面积及操作记录
        Call GetRoofMQArea(curEle, ZMQArea, ReserveZMQFormula)
        ' The item names to fill come from the current type, so the loop below produces one result
        ' per name that the type lists.
        Dim colItemName As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        ' ItemResult goes to the list and quota rule routines, and ItemResultNoPro goes to the
        ' enterprise routine; both are keyed by item name.
        Dim ItemResult As New Collection
        Dim ItemResultNoPro As New Collection
        Dim CurItemname As String = ElevationLib.MemoryProperDataClass.CurType

        Dim LinearName As String = String.Empty
        Dim curWallname As String = ""
        ' curWallname is passed to each AddCharacteristic call, then set as the characteristic of
        ' every result built in the loop, so the material and shape entries must be added before
        ' the loop starts.
        Call AddCharacteristic(curEle, curWallname)

        ' The material is read from the wall's type element, not from the wall instance, so walls
        ' sharing a type always report the same material name.
        Dim strMaterName As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), strMaterial, PubModule.m_doc)
        Call AddCharacteristic(strMaterial, strMaterName, curWallname)

        ' Only polyline and arc outlines record a shape characteristic; any other block type
        ' leaves that entry out.
        If TypeOf CurGraphy Is PolyLineBlock Then
            Call AddCharacteristic(strBzMorphology, strBZPolyline, curWallname)
        ElseIf TypeOf CurGraphy Is ArcBlock Then
            Call AddCharacteristic(strBzMorphology, strBZArc, curWallname)
        End If

        For Each itemname As String In colItemName
            Dim ItemRed As New Collection
            ' Each item gets two result objects with the same characteristic and remark; GetRemark
            ' is evaluated separately for each one.
            Dim CurCalcres As New CalcResult With {.characteristic = curWallname, .remark = GetRemark(curEle, curValue.cptClass, itemname)}
            Dim CurCalcresnoPRo As New CalcResult With {.characteristic = curWallname, .remark = GetRemark(curEle, curValue.cptClass, itemname)}
            '根据不同的项名具体计算工程量值

            Select Case itemname
                ' Only this item and strMQQDM carry a real quantity; both take the area and
                ' formula from GetRoofMQArea.
                Case strZMQ  '檐平方
                    If IsUserDefineRule Then
                        CurCalcresnoPRo.formula = ReserveZMQFormula
                        ' Dividing by 1000 twice scales the area down by one million, for example
                        ' 2,500,000 becomes 2.5. When IsUserDefineRule is off, the result keeps
                        ' whatever CalcResult starts with.
                        CurCalcresnoPRo.result = ZMQArea / 1000 / 1000
                    End If
                    ' Keying by itemname means a repeated name in colItemName would make
                    ' Collection.Add raise an error on the second add.
                    ItemResult.Add(CurCalcresnoPRo, itemname)
                    ItemResultNoPro.Add(CurCalcresnoPRo, itemname)
                ' These items are listed with a zero quantity and an empty formula, so they still
                ' appear in both result sets.
                Case strDBM, strYJC
                    If IsUserDefineRule Then
                        CurCalcresnoPRo.formula = ""
                        CurCalcresnoPRo.result = 0
                    End If

                    ItemResult.Add(CurCalcresnoPRo, itemname)
                    ItemResultNoPro.Add(CurCalcresnoPRo, itemname)
                Case strBEM, strEWGYC
                    CurCalcres.formula = ""
                    CurCalcres.result = 0
                    If IsUserDefineRule Then
                        CurCalcresnoPRo.formula = ""
                        CurCalcresnoPRo.result = 0
                    End If

                    ItemResult.Add(CurCalcresnoPRo, itemname)
                    ItemResultNoPro.Add(CurCalcresnoPRo, itemname)
                ' The only branch that puts CurCalcres, rather than CurCalcresnoPRo, into
                ' ItemResultNoPro.
                Case strGJTPFJZC
                    Dim colConformula As New Collection
                    Dim colgouchengyuliao As New Collection
                    If IsUserDefineRule Then
                        CurCalcres.formula = ""
                        CurCalcres.result = 0
                        CurCalcresnoPRo.formula = ""
                        CurCalcresnoPRo.result = 0
                    End If
                    ItemResult.Add(CurCalcresnoPRo, itemname)
                    ItemResultNoPro.Add(CurCalcres, itemname)
                Case strAQSC
                    CurCalcres.formula = "" : CurCalcres.result = 0
                    If IsUserDefineRule Then
                        CurCalcresnoPRo.formula = "" : CurCalcresnoPRo.result = 0
                    End If
                    ItemResult.Add(CurCalcresnoPRo, itemname)
                    ItemResultNoPro.Add(CurCalcresnoPRo, itemname)
                ' Uses the same area figure as strZMQ, so both items report identical values for
                ' one wall.
                Case strMQQDM
                    If IsUserDefineRule Then
                        CurCalcresnoPRo.formula = ReserveZMQFormula
                        CurCalcresnoPRo.result = ZMQArea / 1000 / 1000
                    End If
                    ItemResult.Add(CurCalcresnoPRo, itemname)
                    ItemResultNoPro.Add(CurCalcresnoPRo, itemname)

                ' Names not matched above get no entry in either collection, so the rule routines
                ' never see them.
                Case Else '无需 要计算工程量的项目名称
                    '记录规则和结果
                    CurCalcres.formula = ""
                    CurCalcres.result = 0
            End Select
        Next

        ' The calls run in this order: the two GetItemResult passes (ZDYDE, then ZDYQD) work on
        ' ItemResult, then GetQDResult, and the enterprise result is taken from the separate
        ' collection. Without isQDDERule the collections built above are not used.
        If isQDDERule Then
            GetItemResult(ItemResult, Mode.ZDYDE)
            GetItemResult(ItemResult, Mode.ZDYQD)
            GetQDResult(ItemResult, ItemResult)
            GetEnterpriseResult(ItemResultNoPro)
        End If
    End Sub

    ''' <summary>
    ''' Returns the total length, rounded to an Integer, of the pieces of cutObj covered by cross
    ''' walls that the rules below choose to deduct. col3DCheckId is used without a Nothing check,
    ''' so callers must pass an existing collection; colWallAreaObj is created here if missing.
    ''' </summary>
    Private Function CalcSubLen(ByVal colCrossWall As Collection, ByVal cutObj As GraphicsBlock, ByVal Poleobjs() As GraphicsBlock, ByRef colWallAreaObj As Collection, ByRef col3DCheckId As Collection) As Integer

        Dim sublen As Double = 0
        ' With no cross walls there is nothing to deduct, so 0 is returned and neither output
        ' collection is touched.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            Return 0
        End If

        If colWallAreaObj Is Nothing Then
            colWallAreaObj = New Collection
        End If
        Dim len As Double = 0.0
        '先计算是构件再去计算扣减，暂时只考虑了墙构件
        Dim MyBeg As New PointDouble
        ' The cut line's end points drive most of the rules below: whether a cross wall shares an
        ' end with it, or holds an end inside or on its outline.
        Dim MyEnd As New PointDouble

        cutObj.GetBegEndPoint(MyBeg, MyEnd)

        Dim BzWallGraphy As GraphicsBlock = Nothing
        '计算面积不扣减D813装饰线条面积
        Dim BzName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curEle, PubModule.m_doc, strBz)
        ' For the ItemReserve7 class the wall body is rebuilt by ConstructWallAreaObj instead of
        ' read with GetWallGraphy; the same choice is made for cross walls further down.
        If BzName = ItemReserve7 Then
            BzWallGraphy = BaseGraphy.ConstructWallAreaObj(curEle)
        Else
            BzWallGraphy = BaseGraphy.GetWallGraphy(curEle)
        End If

        '获取墙体的顶标高范围
        Dim CurWallHeight As Integer = GetWallHeight(PubModule.m_doc, curEle)
        Dim compclass As New Judgement
        ' Only Revit Wall elements are examined; other elements in colCrossWall are passed over
        ' without effect.
        For Each crosswall As Autodesk.Revit.DB.Element In colCrossWall
            If TypeOf crosswall Is Autodesk.Revit.DB.Wall Then
                Dim CrossWallName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(crosswall, PubModule.m_doc, strBz)
                ' A cross wall qualifies only if it is a T wall, a Q wall, or of class
                ' ItemReserve7 or ItemReserve8. A T wall being measured then keeps only T cross
                ' walls, and other walls of class ItemReserve5 or ItemReserve6 ignore ItemReserve7
                ' cross walls.
                If IsTWall(crosswall) OrElse IsQWall(crosswall) OrElse CrossWallName = ItemReserve7 OrElse CrossWallName = ItemReserve8 Then
                    '如果被扣减的墙体为T墙或者假柱，则继续后续过滤，否则跳过
                    If IsTWall(curEle) Then
                        If IsTWall(crosswall) = False Then
                            Continue For
                        End If
                    Else
                        If (BzName = ItemReserve5 OrElse BzName = ItemReserve6) AndAlso CrossWallName = ItemReserve7 Then
                            Continue For
                        End If
                    End If
                Else
                    Continue For
                End If

                '过滤条件：例如根据层高判断，相同高度则不做扣减
                Dim CrossWallStyleDownHeight As Integer = 0
                Dim CrossWallStyleMaxHeight As Integer = 0
                ' The cross wall's absolute bottom and top elevations are read into the two
                ' variables for the overlap test with the current wall's upheight and downHeight.
                ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc,
                                                                               crosswall,
                                                                               CrossWallStyleDownHeight,
                                                                               CrossWallStyleMaxHeight)
                '判断是否相交
                Dim mxheight As Integer = 0
                ' IsCross decides whether the two height ranges meet and writes its measure into
                ' mxheight; walls whose ranges do not meet are never deducted.
                If IsCross(upheight, downHeight, CrossWallStyleDownHeight, CrossWallStyleMaxHeight, mxheight) = False Then
                    Continue For
                End If
                ' Integer divided by 2 gives a Double here, so with CurWallHeight 3000 the limit
                ' is 1500 and mxheight 1400 skips the wall; with 3001 the limit is 1500.5, with no
                ' truncation.
                If mxheight < CurWallHeight / 2 Then
                    Continue For
                End If

                '被扣减墙体高度
                Dim CrossWallHeight As Integer = GetWallHeight(PubModule.m_doc, crosswall)
                ' The cross wall's line is used later to compare its end points with the cut line
                ' and to test whether it is parallel to it; without a line the wall is skipped.
                Dim CutWallGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, crosswall)
                If CutWallGraphy Is Nothing Then

                    Continue For
                End If

                '应Q墙受T墙影响，统一处理
                Dim CrossWallGraphy As GraphicsBlock = Nothing
                ' A Q wall measured against a T wall uses a body rebuilt around the T wall's
                ' relocated midline instead of its real outline. If GetExtendWallLocation returns
                ' Nothing, the wall is skipped.
                If IsQWall(curEle) AndAlso IsTWall(crosswall) Then
                    Dim temptcura As New Collection
                    temptcura.Add(curEle)
                    '如果T墙中线位于Q墙扣减到外部
                    Dim crosswallmidline As GraphicsBlock = BaseGraphy.GetWallMidlineObj(crosswall)
                    '包括Q墙跟T墙面砖横向层数，T墙中线往两侧偏移实际墙厚一半位置
                    crosswallmidline = GetExtendWallLocation(crosswallmidline, crosswall, curEle)
                    If crosswallmidline Is Nothing Then
                        Continue For
                    End If

                    Dim crosswallthickness = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, crosswall)
                    ' The band is offset by half the type thickness, for example 120 for a 240
                    ' thick wall, which gives a body as wide as the wall.
                    CrossWallGraphy = BaseGraphy.GetAreaObj(crosswallmidline, crosswallthickness / 2)
                Else
                    If CrossWallName = ItemReserve7 Then
                        CrossWallGraphy = BaseGraphy.ConstructWallAreaObj(crosswall)
                    Else
                        CrossWallGraphy = BaseGraphy.GetWallGraphy(crosswall)
                    End If
                End If

                If CrossWallGraphy Is Nothing Then
                    Continue For
                End If

                '斜块扣减--外扩0.1计算
                Dim oablock() As GraphicsBlock = Nothing
                ' oablock receives the pieces where the cut line and the cross wall body overlap;
                ' Nothing means no overlap, so this wall adds nothing.
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, cutObj, CrossWallGraphy, oablock)

                If oablock Is Nothing Then
                    Continue For
                End If
                ' From here on, each Continue For moves to the next overlap piece of the same
                ' cross wall, not to the next cross wall, so one wall can add several pieces.
                For Each gs As GraphicsBlock In oablock  '扣减范围，墙体与假柱一致
                    Dim ipolelen As Integer = 0, oablen As Double = 0
                    Dim begpt As New PointDouble, endpt As New PointDouble
                    Dim subbegpt As New PointDouble, subendpt As New PointDouble
                    Dim subobj As OverObjClass
                    ' Pole overlaps are removed from each piece so that a length already covered
                    ' by a pole is not deducted twice.
                    If Poleobjs IsNot Nothing Then

                        For ipolelen = 0 To Poleobjs.Length - 1
                            '检查是否完全被包含，计算扣减时考虑到互相扣减的问题
                            If GraphicsMathLib.LayerObjectClass.IsFullContain(Poleobjs(ipolelen), gs) Then
                                ' A piece lying fully inside a pole leaves the loop early. The
                                ' check after the loop then sees ipolelen below the array length
                                ' and drops the piece.
                                Exit For
                            End If
                            Dim overp As New Collection
                            If GraphicsMathLib.ComponentMath.LineArea(gs, Poleobjs(ipolelen), overp) Then
                                ' The first four items LineArea puts into overp go to
                                ' CalcDistance, and the distances from all poles are added to
                                ' oablen.
                                oablen += MathClass.CalcDistance(overp(1), overp(2), overp(3), overp(4))
                            End If
                        Next
                        ' After a full pass the VB For counter equals Poleobjs.Length, for example
                        ' 3 with three poles, so only an early exit drops the piece. An empty
                        ' array leaves the counter at 0, so nothing is dropped.
                        If ipolelen < Poleobjs.Length Then Continue For
                    End If
                    ' Example: a 600 long piece with 200 covered by poles gives len 400. When the
                    ' poles cover the whole piece or more, the piece is not deducted at all.
                    len = gs.CalcLen
                    If len - oablen > 0 Then
                        len = len - oablen
                        ' subbegpt and subendpt are the end points of the cross wall's line CutWallGraphy.
                        CutWallGraphy.GetBegEndPoint(subbegpt, subendpt)
                        '将每段扣减的坐标传给上层
                        Dim BegNew = New PointDouble
                        Dim EndNew = New PointDouble
                        gs.GetBegEndPoint(BegNew, EndNew)     '扣减范围实体的起点和终点
                        subobj = New OverObjClass
                        subobj.obj = CrossWallGraphy  '使用扣减的完整实体进行记录
                        ' Each subobj stores the whole cross wall body and its id, not the piece
                        ' itself, so callers can rebuild the deducted area from the wall.
                        subobj.id = crosswall.Id.IntegerValue
                        ' GetWallAbsoluteUDHeight above fills CrossWallStyleDownHeight with the top.
                        subobj.upHeight = CrossWallStyleDownHeight
                        subobj.downHeight = CrossWallStyleMaxHeight
                        '计算S挂墙，若为连续墙扣减构件T墙，如果各段的坐标的扣减范围，包括端点与T墙中线相交，则按中线到冲突边来进行计算
                        If GraphicsMathLib.ComponentMath.IsSamePoint(subbegpt, MyBeg) _
                           OrElse GraphicsMathLib.ComponentMath.IsSamePoint(subendpt, MyBeg) OrElse
                           GraphicsMathLib.ComponentMath.IsSamePoint(subbegpt, MyEnd) OrElse
                           GraphicsMathLib.ComponentMath.IsSamePoint(subendpt, MyEnd) Then
                            '同一种墙体
                            If compclass.IsSameTypeWall(PubModule.m_doc, curEle, crosswall) Then
                                '如果被扣减墙高于扣减墙，扣减
                                If CrossWallHeight > CurWallHeight Then
                                    ' This is reached only when the cross wall's line shares an end
                                    ' point with cutObj. For the same wall type, only a taller cross
                                    ' wall deducts here; otherwise the segment falls through to
                                    ' the rules below.
                                    sublen += len
                                    ' Every deduction follows the same three steps: add len to the
                                    ' total, record subobj, and register the cross wall id once.
                                    ' The string key makes the Contains check stop duplicate ids.
                                    colWallAreaObj.Add(subobj)

                                    If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                    End If
                                    Continue For
                                End If
                                '不同墙体
                            Else
                                ' For different wall types at a shared end, a T wall never deducts
                                ' here; any other wall deducts only a T cross wall. Other cases go
                                ' on to the rules below.
                                If IsTWall(curEle) Then
                                    Continue For
                                Else
                                    If IsTWall(crosswall) Then
                                        sublen += len
                                        colWallAreaObj.Add(subobj)

                                        If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                        End If

                                        Continue For

                                    End If

                                End If
                            End If

                        End If
                        '计算构件的挂墙起点终点不扣减，用方法计算，扩大比较范围
                        If BzName = ItemReserve2 OrElse BzName = ItemReserve7 Then
                            sublen += len
                            colWallAreaObj.Add(subobj)
                            If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                            End If
                            Continue For
                        End If
                        '求交得到的扣减长度在另一图形的路径范围内
                        If GraphicsMathLib.LayerObjectClass.IsVisible(CrossWallGraphy, MyBeg) OrElse
                            GraphicsMathLib.LayerObjectClass.IsVisible(CrossWallGraphy, MyEnd) OrElse
                            GraphicsMathLib.OverlayClass.IsOnObjPath(CrossWallGraphy, MyBeg) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(CrossWallGraphy, MyEnd) Then
                            '交点是否是两个墙的交点，暂时只考虑T墙的交点
                            If GraphicsMathLib.OverlayClass.IsOnObjPath(CrossWallGraphy, MyBeg) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(CrossWallGraphy, MyEnd) Then
                                '对面在计算中线保护层时加保护层
                                '图元路径是否相等
                                If GraphicsMathLib.OverlayClass.IsOnObjPath(BzWallGraphy, subbegpt) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(BzWallGraphy, subendpt) Then
                                    ' When a cut-line end sits on the cross wall path and the
                                    ' cross wall line touches this wall's path, IsBigger decides
                                    ' for same-type walls. For different types, a T wall never
                                    ' deducts and other walls deduct only T cross walls.
                                    If compclass.IsSameTypeWall(PubModule.m_doc, curEle, crosswall) Then
                                        If IsBigger(curEle, crosswall) Then  '同一种类型，如果底标高低于扣减墙，顶部长，则扣减一部分，顶部相等的不扣减
                                            sublen += len
                                            colWallAreaObj.Add(subobj)

                                            If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                            End If
                                            Continue For
                                        End If
                                    Else
                                        '不同墙体且为T墙
                                        If IsTWall(curEle) Then
                                            Continue For
                                        Else
                                            If IsTWall(crosswall) Then
                                                sublen += len
                                                colWallAreaObj.Add(subobj)

                                                If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                    col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                                End If
                                                Continue For
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                            ' Pieces lying on the cross wall path end this branch undeducted.
                            ' Others are judged only for T–T, Q–Q and Q–T pairs or equal class
                            ' names; in VB AndAlso binds tighter than OrElse, so each pair is one
                            ' test.
                            If Not GraphicsMathLib.OverlayClass.IsOnObjPath(CrossWallGraphy, gs) Then
                                '极端的情况为Q与T墙平齐，若Q不扣减T会多算一部分面积。

                                If IsTWall(curEle) AndAlso IsTWall(crosswall) _
                                   OrElse IsQWall(curEle) AndAlso IsQWall(crosswall) _
                                   OrElse IsQWall(curEle) AndAlso IsTWall(crosswall) _
                                   OrElse BzName = CrossWallName Then
                                    '交点是否在同一直线上
                                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(cutObj, CutWallGraphy) = False Then
                                        ' For walls meeting at an angle, the segment is deducted
                                        ' outright unless the wall body holds an end of the cross
                                        ' wall's line; in that case IsBigger decides.
                                        If GraphicsMathLib.LayerObjectClass.IsVisible(BzWallGraphy, subbegpt) OrElse GraphicsMathLib.LayerObjectClass.IsVisible(BzWallGraphy, subendpt) Then
                                            If IsBigger(curEle, crosswall) Then
                                                '顶部相等的不扣减
                                                sublen += len
                                                colWallAreaObj.Add(subobj)
                                                If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                    col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        Else
                                            sublen += len
                                            colWallAreaObj.Add(subobj)
                                            If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    Else
                                        '对齐
                                        If compclass.IsSameTypeWall(PubModule.m_doc, crosswall, curEle) Then
                                            ' For parallel walls of the same type, the thicker
                                            ' cross wall is deducted. At equal thickness the lower
                                            ' element id wins, so for walls 100 and 200 only wall
                                            ' 200's calculation deducts, which keeps the shared
                                            ' piece from being counted twice.
                                            If ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, crosswall) > ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, curEle) Then
                                                '大墙扣小墙
                                                sublen += len
                                                colWallAreaObj.Add(subobj)
                                                If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                    col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                                End If
                                            ElseIf ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, crosswall) = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, curEle) Then
                                                If crosswall.Id < curEle.Id Then
                                                    sublen += len
                                                    colWallAreaObj.Add(subobj)
                                                    If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                        col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Parallel cross walls of a different type are
                                            ' deducted outright, whatever their thickness.
                                            sublen += len
                                            colWallAreaObj.Add(subobj)
                                            If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        Else
                            '不在图元的路径上
                            If GraphicsMathLib.LayerObjectClass.IsVisible(BzWallGraphy, subbegpt) OrElse GraphicsMathLib.LayerObjectClass.IsVisible(BzWallGraphy, subendpt) Then

                                ' When a cross wall line end lies on this wall's path, nothing is
                                ' decided in this block, and the piece goes on to the family test
                                ' at the end.
                                If GraphicsMathLib.OverlayClass.IsOnObjPath(BzWallGraphy, subbegpt) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(BzWallGraphy, subendpt) Then

                                Else


                                    ' Parallel cross walls are settled inside this block and
                                    ' always end with Continue For, so they never reach the family
                                    ' test below.
                                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(cutObj, CutWallGraphy) Then
                                        If compclass.IsSameTypeWall(PubModule.m_doc, crosswall, curEle) Then
                                            If ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, crosswall) > ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, curEle) Then
                                                sublen += len
                                                colWallAreaObj.Add(subobj)
                                                If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                    col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                                End If
                                            ElseIf ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, crosswall) = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, curEle) Then

                                                '高低不同，扣减高的，高度相同的对接T墙，直墙不扣减
                                                If CrossWallStyleDownHeight > CurWallHeight Then
                                                    sublen += len
                                                    colWallAreaObj.Add(subobj)
                                                    If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                        col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                                    End If
                                                ElseIf crosswall.Id < curEle.Id Then
                                                    sublen += len
                                                    colWallAreaObj.Add(subobj)
                                                    If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                        col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            '与该墙不同墙类型，墙厚相等的情况，只取高度高的墙，暂时只考虑其中一种情况
                                            sublen += len
                                            colWallAreaObj.Add(subobj)
                                            If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                        Continue For
                                    End If

                                    '各种不同情况的直观显示
                                    If compclass.IsSameTypeWall(PubModule.m_doc, curEle, crosswall) Then
                                        '同类墙体也可能相交：T墙求交后的端点小于Q墙起算的外墙面
                                        Continue For
                                    End If
                                    If IsTWall(curEle) Then
                                        Continue For
                                    Else
                                        If IsTWall(crosswall) Then
                                            sublen += len
                                            colWallAreaObj.Add(subobj)
                                            If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                            End If
                                            Continue For
                                        End If
                                    End If
                                End If
                            End If
                            ' Pieces not settled above end here: same-family pairs or equal class
                            ' names are deducted only when IsBigger agrees, and any other pair is
                            ' deducted outright.
                            If IsTWall(curEle) AndAlso IsTWall(crosswall) OrElse IsQWall(curEle) AndAlso IsQWall(crosswall) OrElse BzName = CrossWallName Then
                                '只有Q墙的情况，T墙对接的出人可能仅相切而不相交
                                If IsBigger(curEle, crosswall) Then
                                    sublen += len
                                    colWallAreaObj.Add(subobj)
                                    If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                    End If
                                End If
                            Else
                                sublen += len
                                colWallAreaObj.Add(subobj)
                                If col3DCheckId.Contains(crosswall.Id.IntegerValue.ToString) = False Then
                                    col3DCheckId.Add(crosswall.Id.IntegerValue, crosswall.Id.IntegerValue.ToString)
                                End If
                            End If
                        End If
                    End If

                Next


            End If
        Next

        ' CInt rounds to the nearest integer, with halves going to the even value (1234.5 gives
        ' 1234, 1235.5 gives 1236), and raises an overflow error past the Integer range.
        Return CInt(sublen)
    End Function


End Class
