' Works out girder parameters for the current board element (curEle, whose plan projection is held
' in CurGraphy), plus two helpers: one reads integer properties from elements, the other measures
' how much of a line is covered by crossing components. CalcGriderParam and CalcGriderParam1 share
' a pipeline. Girders are first filtered by absolute elevation against the board, then by plan
' overlap with CurGraphy. Each surviving girder line is split into pieces, which
' GetCalcGirderType1 (or GetCalcGirderType) sorts into single "Special" pieces and paired
' "OneLine" pieces. Each piece, and each piece that the HaveWallUnder tests return, is then added
' to one of the numbered griderParam lists by the GetGriderParam overloads. The classifier nulls
' entries of the piece array it receives, so callers copy that array first.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CommonLib
Imports CommonLib.Compare
Imports CommonLib.EExcept
Imports ComponentProper
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitCXConversion
Imports RevitLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 获取线与相交构件正交投影重叠部分的长度和正交投影
    ''' 已有正交投影的情况下，只累计与已有投影不重叠的部分
    ''' </summary>
    Private Sub GetCrossLength(ByVal tjxUpheight As Double,
                               ByVal tjxDownheight As Double,
                               ByVal tjxLineGraphy As GraphicsBlock,
                               ByVal colCrossComponent As Collection,
                               ByRef lineGraphys() As GraphicsBlock,
                               ByRef len As Double,
                               ByRef col3DCheckId As Collection)
        ' Collects the pieces found during this call. They are appended to lineGraphys only after
        ' every component is processed, so overlap is subtracted only against the projection
        ' passed in, not between components handled in the same call.
        Dim lineGraphones() As GraphicsBlock = Nothing
        ' With a Nothing or empty collection the method returns without touching len, lineGraphys
        ' or col3DCheckId.
        If Not colCrossComponent Is Nothing AndAlso colCrossComponent.Count > 0 Then
            Dim curComp As Element
            Dim entUp As Double
            Dim entDown As Double
            Dim curGraphy As GraphicsBlock = Nothing
            Dim overGraphys() As GraphicsBlock = Nothing
            For Each curComp In colCrossComponent
                ' Fills entUp and entDown with the component's top and bottom elevation, reused on
                ' every loop pass.
                MemoryProperDataClass.GetComponentElevation(m_doc, curComp, entUp, entDown)
                ' Each Double height is narrowed to Integer with round-half-to-even before the
                ' range test, e.g. 1200.5 becomes 1200 and 1201.5 becomes 1202, so differences
                ' below one unit are lost.
                Dim t1 As Integer = tjxUpheight
                Dim t2 As Integer = tjxDownheight
                Dim t3 As Integer = entUp
                Dim t4 As Integer = entDown
                Dim res As Integer = 0
                '超出范围，不满足条件，不获取重叠部分的正交投影
                If IsCross(t1, t2, t3, t4, res) = False Then Continue For
                ' Walls get their footprint from GetWallGraphy; every other component type uses
                ' its area projection from MemoryProperDataClass.
                If TypeOf curComp Is Wall Then
                    curGraphy = GetWallGraphy(curComp)
                Else
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curComp, curGraphy)
                End If
                ' A component without a footprint contributes no length and is not recorded in
                ' col3DCheckId.
                If curGraphy Is Nothing Then Continue For
                ' overGraphys receives the parts of tjxLineGraphy that lie over this component's
                ' footprint.
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, tjxLineGraphy, curGraphy, overGraphys)
                If overGraphys Is Nothing Then Continue For
                ' With no earlier projection, every overlap piece is counted at its full length.
                If lineGraphys Is Nothing Then
                    For Each swe In overGraphys
                        len += swe.CalcLen
                        ' col3DCheckId is keyed by the element id text. The Contains test stops
                        ' Collection.Add from throwing on a duplicate key when one component
                        ' yields several pieces.
                        If Not col3DCheckId.Contains(curComp.Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(curComp.Id.IntegerValue, curComp.Id.IntegerValue.ToString)
                        End If
                        ' Grows the array by one: Nothing becomes length 1, and length n gets
                        ' upper bound n and so length n+1. The new piece then goes into the last
                        ' slot.
                        If lineGraphones Is Nothing Then
                            ReDim Preserve lineGraphones(0)
                        Else
                            ReDim Preserve lineGraphones(lineGraphones.Length)
                        End If
                        lineGraphones(lineGraphones.Length - 1) = swe
                    Next
                Else
                    ' An earlier projection exists, so only the parts of each overlap piece not
                    ' already covered by lineGraphys are counted.
                    Dim notOverPart() As GraphicsBlock = Nothing
                    For Each swe In overGraphys
                        ' notOverPart receives the parts of swe outside every block in
                        ' lineGraphys. Only these parts add to len and to the collected pieces.
                        GetNotOverPart(swe, lineGraphys, notOverPart)
                        If Not notOverPart Is Nothing Then
                            For Each swj In notOverPart
                                len += swj.CalcLen
                                If Not col3DCheckId.Contains(curComp.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(curComp.Id.IntegerValue, curComp.Id.IntegerValue.ToString)
                                End If
                                If lineGraphones Is Nothing Then
                                    ReDim Preserve lineGraphones(0)
                                Else
                                    ReDim Preserve lineGraphones(lineGraphones.Length)
                                End If
                                lineGraphones(lineGraphones.Length - 1) = swj
                            Next
                        End If
                    Next
                End If
            Next
            ' Merges this call's pieces into the caller's projection so that a later call treats
            ' them as already covered.
            If Not lineGraphones Is Nothing Then
                For Each swe In lineGraphones
                    If lineGraphys Is Nothing Then
                        ReDim Preserve lineGraphys(0)
                    Else
                        ReDim Preserve lineGraphys(lineGraphys.Length)
                    End If
                    lineGraphys(lineGraphys.Length - 1) = swe
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取指定构件中心点高度
    ''' </summary>
    Public Function GetZQHeight(ByVal dlzm As Element) As Double
        ' Reads the centre-height property of the given element as text.
        Dim str As String = RevitDBOClass.GetProperValue(dlzm, m_doc, PubProperty.GirderProperty.ZqCenterHeight)
        If Not str Is Nothing AndAlso str.Length > 0 AndAlso IsNumeric(str) Then
            ' CInt rounds half to even, so "12.5" gives 12 and "13.5" gives 14. The Double result
            ' never has a fractional part; missing, empty or non-numeric text gives 0.
            Return CInt(str)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' 包文标准属性：获取桩桥梁截面上高
    ''' </summary>
    Public Function GetZQTJXHeight(ByVal dlzm As Element) As Double
        ' Same conversion as GetZQHeight, applied to the ZQTJXHeight property of the given
        ' element.
        Dim str As String = RevitDBOClass.GetProperValue(dlzm, m_doc, PubProperty.GirderProperty.ZQTJXHeight)
        If Not str Is Nothing AndAlso str.Length > 0 AndAlso IsNumeric(str) Then
            ' Missing, empty or non-numeric text returns 0.
            Return CInt(str)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Reads the ColWeir pfid property from the curEle field rather than from an argument. Missing,
    ''' empty or non-numeric text gives 0, and numeric text is rounded half to even by CInt.
    ''' </summary>
    Private Function GetIntWallpfid() As Integer
        Dim str As String = RevitDBOClass.GetProperValue(curEle, m_doc, PubProperty.ColWeir.pfid)
        If Not str Is Nothing AndAlso str.Length > 0 Then
            If IsNumeric(str) Then
                Return CInt(str)
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Fills six result lists for girders that cross the current board. Special pieces go to lists
    ''' 3, 1 and 5 (main, first wall test, second wall test). OneLine pieces go to 4, 2 and 6 in the
    ''' same order. The lists are passed ByRef and only appended to through GetGriderParam1.
    ''' </summary>
    Private Sub CalcGriderParam1(ByVal colCrossWall As Collection,
                            ByVal colCrossGirder As Collection,
                            ByVal colCrossPole As Collection,
                            ByVal boardElem As Element,
                        ByRef griderParam1 As List(Of griderParam1), ByRef griderParam2 As List(Of griderParam1),
                        ByRef griderParam3 As List(Of griderParam1), ByRef griderParam4 As List(Of griderParam1),
                        ByRef griderParam5 As List(Of griderParam1), ByRef griderParam6 As List(Of griderParam1)
                        )
        Dim garea As GraphicsBlock = Nothing
        Dim grider As GraphicsBlock = Nothing
        If colCrossGirder Is Nothing = False AndAlso colCrossGirder.Count > 0 Then
            Dim boardHeightUp As Integer = 0
            Dim boardHeightDown As Integer = 0
            ' Board elevations come from curEle, not from boardElem, and are Integers, so the
            ' comparisons below use whole units.
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, boardHeightUp, boardHeightDown)
            Dim girderHeightUp As Integer = 0
            Dim girderHeightDown As Integer = 0
            For Each curGirder As Element In colCrossGirder
                girderHeightUp = 0
                girderHeightDown = 0
                ' This call takes the bottom height before the top height, the reverse of the
                ' board call above.
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curGirder, girderHeightDown, girderHeightUp)
                Dim res As Integer = 0
                ' A girder passes only if its elevation range crosses the board's and its bottom
                ' is below the board bottom plus 2. With a board bottom of 1000, a girder bottom
                ' of 1001 passes (1002 > 1001) but 1002 fails.
                If IsCross(boardHeightUp, boardHeightDown, girderHeightUp, girderHeightDown, res) AndAlso
                  ((boardHeightDown + 2) > girderHeightDown) Then
                    grider = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curGirder) '梁的正交投影
                    If grider Is Nothing Then Continue For
                    ' Girder lines no longer than PRECISION are treated as degenerate and skipped.
                    If grider.CalcLen <= PRECISION Then Continue For
                    Dim girderHeight As Integer = 0
                    Dim girderwidth As Integer = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, curGirder, girderwidth, girderHeight, m_app)
                    ' Integer assignment rounds half to even: a height of 500 gives 250, 505 gives
                    ' 252 and 507 gives 254. girderHeight holds this half height from here on.
                    girderHeight = girderHeight / 2 '梁的高度（一元）
                    ' garea starts as the plan area of the whole girder. In the Special loop below
                    ' it is overwritten with each piece's area.
                    garea = ConstructGirderAreaObj(curGirder)
                    '判断梁区域是否和板正交投影相交
                    If OverlayClass.IsOverGraphy1(CurGraphy, garea) Then
                        Dim fvolumnUnderGrider() As GraphicsBlock = Nothing
                        Dim fvolumnUpGrider() As GraphicsBlock = Nothing
                        OverlayClass.FGLineObj1Graphy(GraphicsMathLib.PubModule.CadObj, grider, CurGraphy, fvolumnUnderGrider, fvolumnUpGrider)
                        Dim calgirders() As GraphicsBlock = Nothing
                        Dim len As Integer = 0
                        Dim colCalcGirders As Collection = Nothing
                        ' calgirders receives the pieces of the girder line that apply to this
                        ' board.
                        GetCalccGirder1(CurGraphy, garea, grider, calgirders, len)
                        Dim calgirdersnew() As GraphicsBlock = Nothing
                        ' Copies the pieces before classification because GetCalcGirderType1 sets
                        ' paired entries of calgirders to Nothing. The copy is a new array, so the
                        ' OneLine calls below still see every piece.
                        If calgirders Is Nothing = False Then
                            For Each swe In calgirders
                                If calgirdersnew Is Nothing Then
                                    ReDim Preserve calgirdersnew(0)
                                Else
                                    ReDim Preserve calgirdersnew(calgirdersnew.Length)
                                End If
                                calgirdersnew(calgirdersnew.Length - 1) = swe
                            Next
                        End If
                        ' colCalcGirders stays Nothing when calgirders is Nothing, which the next
                        ' test catches.
                        GetCalcGirderType1(calgirders, colCalcGirders)
                        If colCalcGirders Is Nothing = False AndAlso colCalcGirders.Count <> 0 Then
                            '(方法名，柱的正交投影，梁的正交投影，墙的正交投影 )
                            Dim colCross_Pole As Collection = Nothing
                            Dim colCross_Girder As Collection = Nothing
                            Dim colCross_Wall As Collection = Nothing
                            ' These are the caller's collections, not copies.
                            colCross_Pole = colCrossPole
                            colCross_Girder = colCrossGirder
                            colCross_Wall = colCrossWall
                            Dim colsGirder As Collection = Nothing '同一类的梁的集合
                            ' The special and one-line tests are separate Ifs, so a girder with
                            ' both kinds of piece fills both sets of lists.
                            If colCalcGirders.Contains(PubProperty.GirderProperty.TP_GirderType.Special) Then '该梁为特殊体类
                                colsGirder = CType(colCalcGirders.Item(PubProperty.GirderProperty.TP_GirderType.Special), Collection)
                                Dim firstSpecialBeamGraphy As GraphicsBlock = Nothing
                                For kcg As Integer = 1 To colsGirder.Count '整体框架--面梁
                                    Dim tpLen As Integer = girderHeight '板下度
                                    ' This is evaluated before firstSpecialBeamGraphy is assigned.
                                    ' The first pass therefore gets Nothing, and later passes get
                                    ' the previous piece and the garea set on the previous pass;
                                    ' moving the line changes the results.
                                    Dim tpOverGirderLen As Integer = GetTPOverGirderWidth(garea, CurGraphy, firstSpecialBeamGraphy) '板下投影与梁宽投影的重叠区域
                                    firstSpecialBeamGraphy = colsGirder.Item(kcg)

                                    ' Replaces garea with this piece's area widened by the half
                                    ' height, and the wall tests below use that value.
                                    garea = GetAreaObj(firstSpecialBeamGraphy, tpLen)
                                    ' Adds the piece itself to griderParam3.
                                    GetGriderParam1(colCross_Pole, colCross_Girder, boardElem, curGirder, garea, firstSpecialBeamGraphy, tpOverGirderLen, griderParam3)
                                    Dim gareaWallChange() As GraphicsBlock = Nothing
                                    ' When the first wall test returns False and yields split
                                    ' pieces, each piece is added to griderParam1.
                                    If (HaveWallUnder1(colCross_Wall, curGirder, garea, firstSpecialBeamGraphy, firstSpecialBeamGraphy, girderHeight, gareaWallChange) = False) Then
                                        If gareaWallChange Is Nothing = False Then
                                            For k As Integer = 0 To gareaWallChange.Length - 1
                                                If gareaWallChange Is Nothing = False Then
                                                    GetGriderParam1(colCross_Pole, colCross_Girder, boardElem, curGirder, garea, gareaWallChange(k), tpOverGirderLen, griderParam1)
                                                End If
                                            Next
                                        End If
                                    End If
                                    ' Cleared so that pieces left by the first wall test are not
                                    ' reprocessed if the second test fills nothing.
                                    gareaWallChange = Nothing
                                    ' The second wall test also receives the whole girder line
                                    ' grider. Its split pieces go to griderParam5.
                                    If HaveWallUnder2(colCross_Wall, curGirder, garea, grider, firstSpecialBeamGraphy, girderHeight, gareaWallChange) = False Then
                                        If gareaWallChange Is Nothing = False Then
                                            For k As Integer = 0 To gareaWallChange.Length - 1
                                                If gareaWallChange Is Nothing = False Then
                                                    GetGriderParam1(colCross_Pole, colCross_Girder, boardElem, curGirder, garea, gareaWallChange(k), tpOverGirderLen, griderParam5)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                            If colCalcGirders.Contains(PubProperty.GirderProperty.TP_GirderType.OneLine) Then   '该梁为单线类
                                colsGirder = CType(colCalcGirders.Item(PubProperty.GirderProperty.TP_GirderType.OneLine), Collection)
                                Dim oneLineBeamGraphy As GraphicsBlock = Nothing
                                For kcg As Integer = 1 To colsGirder.Count '整体框架--梁，必须使用下面map梁集合
                                    ' Twice the rounded half height, i.e. about the full height:
                                    ' 500 gives 500, but 505 gives 252 and then 504.
                                    Dim tpOverGirderLen As Integer = girderHeight * 2

                                    oneLineBeamGraphy = CType(colsGirder.Item(kcg), GraphicsBlock)
                                    ' Each OneLine piece gets its own area widened by the half
                                    ' height. The girder-wide garea is not reused here.
                                    garea = GetAreaObj(oneLineBeamGraphy, girderHeight)
                                    ' This overload also receives calgirdersnew, the full piece
                                    ' list that still holds the partners nulled during
                                    ' classification. Its results go to griderParam4.
                                    GetGriderParam1(colCross_Pole, colCross_Girder, boardElem, calgirdersnew, curGirder, garea, oneLineBeamGraphy, tpOverGirderLen, griderParam4)

                                    Dim gareaWallChange() As GraphicsBlock = Nothing
                                    ' Pieces split by the first wall test go to griderParam2.
                                    If HaveWallUnder1(colCross_Wall, curGirder, garea, oneLineBeamGraphy, oneLineBeamGraphy, girderHeight, gareaWallChange) = False Then
                                        If gareaWallChange Is Nothing = False Then
                                            For k As Integer = 0 To gareaWallChange.Length - 1
                                                GetGriderParam1(colCross_Pole, colCross_Girder, boardElem, calgirdersnew, curGirder, garea,
                                                               gareaWallChange(k), tpOverGirderLen, griderParam2)
                                            Next
                                        End If
                                    End If
                                    gareaWallChange = Nothing

                                    ' Pieces split by the second wall test go to griderParam6.
                                    If HaveWallUnder2(colCross_Wall, curGirder, garea, grider, oneLineBeamGraphy, girderHeight, gareaWallChange) = False Then
                                        If gareaWallChange Is Nothing = False Then
                                            For k As Integer = 0 To gareaWallChange.Length - 1
                                                GetGriderParam1(colCross_Pole, colCross_Girder, boardElem, calgirdersnew, curGirder, garea, gareaWallChange(k), tpOverGirderLen, griderParam6)
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 图元
    ''' </summary>
    Private Sub GetCalcGirderType1(ByVal Calgirders() As GraphicsBlock, ByRef CalCol As Collection)
        ' Given Nothing, CalCol is left as passed (Nothing at both call sites here).
        If Calgirders Is Nothing Then Exit Sub
        CalCol = New Collection
        ' A lone piece is always Special.
        If Calgirders.Length = 1 Then
            Dim setCol As Collection = Nothing
            If CalCol.Contains(PubProperty.GirderProperty.TP_GirderType.Special) = False Then
                setCol = New Collection
                CalCol.Add(setCol, PubProperty.GirderProperty.TP_GirderType.Special)
            End If
            CType(CalCol.Item(PubProperty.GirderProperty.TP_GirderType.Special), Collection).Add(Calgirders(0))
            Exit Sub
        End If
        ' Tries to pair each remaining piece with a later piece. Only the earlier piece of a pair
        ' is stored, under OneLine, so each OneLine entry stands for two lines.
        For k0 As Integer = 0 To Calgirders.Length - 1
            If Calgirders(k0) Is Nothing = False Then
                ' k1 is declared outside the inner For so its value after the loop shows whether a
                ' partner was found.
                Dim k1 As Integer = 0
                For k1 = (k0 + 1) To Calgirders.Length - 1
                    If Calgirders(k1) Is Nothing = False Then
                        Dim pg0s As PointDouble = Nothing
                        Dim pg0e As PointDouble = Nothing
                        ' The start point of piece k0 is the reference that the later piece is
                        ' moved toward by the measured distance.
                        Calgirders(k0).GetBegEndPoint(pg0s, pg0e)
                        Dim dist As Double = GetTwoObjDist(Calgirders(k0), Calgirders(k1))
                        Dim moveObj As GraphicsBlock = LayerObjectClass.GetMoveObj(Calgirders(k1), dist, pg0s)
                        ' The two pieces pair when their lengths differ by less than 1.0 and the
                        ' moved copy overlaps more than half of piece k0. For lengths 10 and 10.5,
                        ' the overlap must exceed 5.
                        If System.Math.Abs(Calgirders(k0).CalcLen - Calgirders(k1).CalcLen) < 1.0 AndAlso
                           LayerObjectClass.GetCrossPartLen(moveObj, Calgirders(k0)) > (Calgirders(k0).CalcLen / 2) Then
                            Dim setCol As Collection = Nothing
                            If CalCol.Contains(PubProperty.GirderProperty.TP_GirderType.OneLine) = False Then
                                setCol = New Collection
                                CalCol.Add(setCol, PubProperty.GirderProperty.TP_GirderType.OneLine)
                            End If
                            CType(CalCol.Item(PubProperty.GirderProperty.TP_GirderType.OneLine), Collection).Add(Calgirders(k0))
                            ' Nulling the partner stops it from being paired again or classified
                            ' on its own. This writes into the caller's array.
                            Calgirders(k1) = Nothing
                            Exit For
                        End If
                    End If
                Next
                ' After a full pass with no match, k1 equals Length. For the last element the
                ' inner loop never runs but still sets k1 to Length, so an unpaired piece always
                ' lands in Special.
                If k1 >= Calgirders.Length Then
                    Dim setCol As Collection = Nothing
                    If CalCol.Contains(PubProperty.GirderProperty.TP_GirderType.Special) = False Then
                        setCol = New Collection
                        CalCol.Add(setCol, PubProperty.GirderProperty.TP_GirderType.Special)
                    End If
                    CType(CalCol.Item(PubProperty.GirderProperty.TP_GirderType.Special), Collection).Add(Calgirders(k0))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 获取与板不相交，与整个平台线相交
    ''' </summary>
    ''' <param name="colCrossWall">其他构建的正交投影集合</param>
    ''' <param name="colCrossGirder">梁的的正交投影集合</param>
    '''  <param name="boardElem">板</param>
    ''' <param name="griderParam1">最后结果</param>
    Private Sub CalcGriderParam(ByVal colCrossWall As Collection,
                            ByVal colCrossGirder As Collection,
                            ByVal colCrossPole As Collection,
                            ByVal boardElem As Element,
                        ByRef griderParam1 As List(Of griderParam1), ByRef griderParam2 As List(Of griderParam1),
                        ByRef griderParam3 As List(Of griderParam1), ByRef griderParam4 As List(Of griderParam1),
                        ByRef griderParam5 As List(Of griderParam1), ByRef griderParam6 As List(Of griderParam1),
                        ByRef griderParam7 As List(Of griderParam1), ByRef griderParam8 As List(Of griderParam1)
                        )
        ' Same flow as CalcGriderParam1 but fills eight lists. A third wall test, which acts when
        ' it returns True, adds lists 7 (Special) and 8 (OneLine). Here garea stays the
        ' whole-girder area and each piece's area is kept separately in garea1.
        Dim garea As GraphicsBlock = Nothing
        Dim grider As GraphicsBlock = Nothing
        If colCrossGirder Is Nothing = False AndAlso colCrossGirder.Count <> 0 Then
            '获取板回头平台最上和最下高度（二元平台）
            Dim boardHeightUp As Integer = 0 '平台上高度
            Dim boardHeightDown As Integer = 0 '平台下高度
            ' The board's top and bottom come from curEle as whole units.
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, boardHeightUp, boardHeightDown)
            Dim girderHeightUp As Integer = 0 '梁上绝对标高
            Dim girderHeightDown As Integer = 0 '梁下绝对标高
            For Each curGirder As Element In colCrossGirder
                girderHeightUp = 0
                girderHeightDown = 0
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curGirder, girderHeightDown, girderHeightUp)
                Dim res As Integer = 0
                If IsCross(boardHeightUp, boardHeightDown, girderHeightUp, girderHeightDown, res) AndAlso
                  ((boardHeightDown + 2) > girderHeightDown) Then
                    grider = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curGirder) '梁的正交投影

                    ' Height is kept as Double and halved only when girderHeightint is computed
                    ' below. It is fetched before the null checks, so skipped girders still cost
                    ' this call.
                    Dim girderHeight As Double = 0
                    Dim girderwidth As Double = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, curGirder, girderwidth, girderHeight, m_app)
                    If grider Is Nothing Then Continue For
                    If grider.CalcLen <= PRECISION Then Continue For
                    garea = ConstructGirderAreaObj(curGirder)
                    '判断梁区域是否和板正交投影相交
                    If OverlayClass.IsOverGraphy(garea, CurGraphy) Then
                        Dim calgirders() As GraphicsBlock = Nothing
                        ' Unlike GetCalccGirder1, this variant returns no length.
                        GetCalccGirder(CurGraphy, garea, grider, calgirders)
                        Dim calgirdersnew() As GraphicsBlock = Nothing
                        If calgirders Is Nothing = False Then
                            For Each swe In calgirders
                                If IsNothing(calgirdersnew) Then
                                    ReDim Preserve calgirdersnew(0)
                                Else
                                    ReDim Preserve calgirdersnew(calgirdersnew.Length)
                                End If
                                calgirdersnew(calgirdersnew.Length - 1) = swe
                            Next
                        End If
                        ' Girders that yield no pieces are skipped before classification.
                        If Not IsNothing(calgirders) Then
                            Dim colCalcGirders As Collection = Nothing
                            GetCalcGirderType(calgirders, colCalcGirders)
                            If Not IsNothing(colCalcGirders) AndAlso colCalcGirders.Count <> 0 Then
                                ' CInt rounds half to even: a height of 505 gives 252.5 and then
                                ' 252, and 507 gives 254.
                                Dim girderHeightint = CInt(girderHeight / 2)
                                '方法名，柱的正交投影，梁的正交投影，墙的正交投影 )
                                Dim colCross_Pole As Collection = Nothing
                                Dim colCross_Girder As Collection = Nothing
                                Dim colCross_Wall As Collection = Nothing
                                colCross_Pole = colCrossPole
                                colCross_Girder = colCrossGirder
                                colCross_Wall = colCrossWall
                                ' garea1 holds the current piece's area, while garea stays the
                                ' girder area passed to both GetGriderParam and the wall tests.
                                Dim garea1 As GraphicsBlock = Nothing
                                If colCalcGirders.Contains(PubProperty.GirderProperty.TP_GirderType.Special) Then '该梁为特殊体类
                                    Dim setCols As Collection = CType(colCalcGirders.Item(PubProperty.GirderProperty.TP_GirderType.Special), Collection)
                                    Dim swGetCalcgirder As GraphicsBlock = Nothing
                                    ' For Special pieces the flag is True and setWallCols is
                                    ' created once per girder. Every Special piece of one girder
                                    ' therefore receives the same collection.
                                    Dim fvLineClass As Boolean = True     '面圈线判断
                                    Dim setWallCols As Collection = Nothing
                                    For kcg As Integer = 1 To setCols.Count '整体框架--面梁
                                        swGetCalcgirder = CType(setCols.Item(kcg), GraphicsBlock)
                                        garea1 = GetAreaObj(swGetCalcgirder, girderHeightint)

                                        ' Adds each Special piece to griderParam3, passing both
                                        ' the piece area and the girder area.
                                        GetGriderParam(colCross_Pole, colCross_Girder, boardElem, curGirder, garea1, swGetCalcgirder, garea, griderParam3, setWallCols, fvLineClass)
                                        '获取梁下存在其他建模构件，如：墙壁、柱子
                                        Dim gareaWallChange() As GraphicsBlock = Nothing
                                        ' Pieces split by the first wall test go to griderParam1,
                                        ' and Nothing entries are skipped.
                                        If HaveWallUnder(colCross_Wall, curGirder, garea, swGetCalcgirder, swGetCalcgirder, girderHeightint, gareaWallChange) = False Then
                                            If Not IsNothing(gareaWallChange) AndAlso gareaWallChange.Length > 0 Then
                                                If IsNothing(gareaWallChange) = False Then
                                                    For k As Integer = 0 To gareaWallChange.Length - 1
                                                        If Not IsNothing(gareaWallChange(k)) Then
                                                            GetGriderParam(colCross_Pole, colCross_Girder, boardElem,
                                                                           curGirder, garea1, gareaWallChange(k), garea,
                                                                           griderParam1, setWallCols, fvLineClass)
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        End If
                                        gareaWallChange = Nothing
                                        ' Pieces split by the second wall test go to griderParam5.
                                        If (HaveWallUnder2(colCross_Wall, curGirder, garea, grider, swGetCalcgirder, girderHeightint, gareaWallChange) = False) Then
                                            If Not IsNothing(gareaWallChange) AndAlso gareaWallChange.Length > 0 Then
                                                For k As Integer = 0 To gareaWallChange.Length - 1
                                                    If IsNothing(gareaWallChange) = False AndAlso IsNothing(gareaWallChange(k)) = False Then
                                                        GetGriderParam(colCross_Pole, colCross_Girder, boardElem, curGirder, garea1, gareaWallChange(k), garea, griderParam5, setWallCols, fvLineClass)
                                                    End If
                                                Next
                                            End If
                                        End If
                                        gareaWallChange = Nothing
                                        ' The third wall test acts when it returns True, the
                                        ' opposite of the first two, and its pieces go to
                                        ' griderParam7.
                                        If HaveWallUnder3(colCross_Wall, curGirder, garea, grider, swGetCalcgirder, girderHeightint, gareaWallChange) = True Then
                                            If Not IsNothing(gareaWallChange) AndAlso gareaWallChange.Length > 0 Then
                                                For k As Integer = 0 To gareaWallChange.Length - 1
                                                    If IsNothing(gareaWallChange) = False AndAlso IsNothing(gareaWallChange(k)) = False Then
                                                        GetGriderParam(colCross_Pole, colCross_Girder, boardElem, curGirder, garea1, gareaWallChange(k), garea, griderParam7, setWallCols, fvLineClass)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                                If colCalcGirders.Contains(PubProperty.GirderProperty.TP_GirderType.OneLine) Then  '该梁为单线类
                                    Dim setCols As Collection = CType(colCalcGirders.Item(PubProperty.GirderProperty.TP_GirderType.OneLine), Collection)

                                    Dim swGetCalcgirder As GraphicsBlock = Nothing
                                    For kcg As Integer = 1 To setCols.Count '整体框架--梁，必须使用下面map梁集合

                                        swGetCalcgirder = CType(setCols.Item(kcg), GraphicsBlock)
                                        garea1 = GetAreaObj(swGetCalcgirder, girderHeightint)
                                        ' OneLine pieces get a fresh setWallCols on each pass and
                                        ' the flag False. Nothing is carried from one piece to the
                                        ' next.
                                        Dim setWallCols As Collection = Nothing

                                        ' This overload also receives calgirdersnew, the full
                                        ' piece list including nulled partners. Results go to
                                        ' griderParam4.
                                        GetGriderParam(colCross_Pole, colCross_Girder, boardElem, calgirdersnew, curGirder, garea1, swGetCalcgirder, garea, griderParam4, setWallCols, False)

                                        '获取梁下存在其他建模构件，如：墙壁、柱子，然后打断梁
                                        Dim gareaWallChange() As GraphicsBlock = Nothing
                                        ' Pieces split by the first wall test go to griderParam2.
                                        If HaveWallUnder(colCross_Wall, curGirder, garea, swGetCalcgirder, swGetCalcgirder, girderHeightint, gareaWallChange) = False Then
                                            If Not IsNothing(gareaWallChange) AndAlso gareaWallChange.Length > 0 Then
                                                If IsNothing(gareaWallChange) = False Then
                                                    For k As Integer = 0 To gareaWallChange.Length - 1
                                                        If Not IsNothing(gareaWallChange(k)) Then
                                                            GetGriderParam(colCross_Pole, colCross_Girder, boardElem, calgirdersnew, curGirder, garea1,
                                                                           gareaWallChange(k), garea, griderParam2, setWallCols, False)
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        End If
                                        gareaWallChange = Nothing
                                        ' Pieces split by the second wall test go to griderParam6.
                                        If (HaveWallUnder2(colCross_Wall, curGirder, garea, grider, swGetCalcgirder, girderHeightint, gareaWallChange) = False) Then
                                            If Not IsNothing(gareaWallChange) AndAlso gareaWallChange.Length > 0 Then
                                                For k As Integer = 0 To gareaWallChange.Length - 1
                                                    If IsNothing(gareaWallChange) = False AndAlso IsNothing(gareaWallChange(k)) = False Then
                                                        GetGriderParam(colCross_Pole, colCross_Girder, boardElem, calgirdersnew, curGirder, garea1, gareaWallChange(k), garea, griderParam6, setWallCols, False)
                                                    End If
                                                Next
                                            End If
                                        End If
                                        gareaWallChange = Nothing
                                        ' When the third wall test returns True, its pieces go to
                                        ' griderParam8.
                                        If HaveWallUnder3(colCross_Wall, curGirder, garea, grider, swGetCalcgirder, girderHeightint, gareaWallChange) = True Then
                                            If Not IsNothing(gareaWallChange) AndAlso gareaWallChange.Length > 0 Then
                                                For k As Integer = 0 To gareaWallChange.Length - 1
                                                    If IsNothing(gareaWallChange) = False AndAlso IsNothing(gareaWallChange(k)) = False Then
                                                        GetGriderParam(colCross_Pole, colCross_Girder, boardElem, calgirdersnew, curGirder, garea1, gareaWallChange(k), garea, griderParam8, setWallCols, False)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub
End Class
