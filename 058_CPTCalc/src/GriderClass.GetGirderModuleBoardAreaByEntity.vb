' Measures how much of a girder's side line is covered by neighbouring components whose height
' range overlaps the girder's, and finds the girder outline edges that run parallel to its own
' line. Both area functions follow the same path. GetQFAbsoluteUDHeight first fixes the girder's
' top and bottom. GetLevelLineGraphy then gives the pieces to add, and fills colRet with pieces to
' subtract. Each set is grouped by elevation and resolved against the girder side line by
' GetOrderObjParamWithoutRepeat. Every surviving piece that passes IsCross contributes its length
' times a board count. The shared col3DCheckId collection gathers the ids of pieces counted in the
' adding pass.
Option Explicit On
Imports Autodesk.Revit.DB
Imports CptLib
Imports Func
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports System.Math
Imports CadLib
Imports BaseControlLib
Imports ElevationLib
Imports DevExpress.XtraGrid.Scrolling
Imports Graphics2DLib
Imports RevitCXConversionLib
Imports GraphicsMathLib

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 获取搁栅模块面积(用搁栅自身模型线判断)
    ''' </summary>
    ''' <param name="girder">搁栅</param>
    ''' <param name="girderSideLineObj">主次梁实体</param>
    ''' <param name="xs">次梁宽度</param>
    ''' <param name="colCrossFloor">平台实体列表</param>
    Public Function GetGirderModuleBoardAreaByEntity(ByVal girder As Element, ByVal girderSideLineObj As GraphicsBlock, ByVal xs As Double, ByVal colCrossFloor As Collection, ByVal poleWallGirderParam As Collection, ByVal isLL As Boolean, ByRef col3DCheckId As Collection) As Double
        Dim girderStairsArea As Double = 0.0
        Dim down As Double = 0.0
        Dim up As Double = 0.0
        ' Fills up and down with the girder's absolute top and bottom heights; these stay fixed
        ' and bound every IsCross test in both passes.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, up, down)
        ' Each name is added with itself as key, so adding the same name twice would make
        ' Collection.Add throw.
        Dim checkOverObjTypeColName As New Collection
        checkOverObjTypeColName.Add(ChineseStr.m_Stairs, ChineseStr.m_Stairs, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_HDB, ChineseStr.m_HDB, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_DB, ChineseStr.m_DB, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_SCDB, ChineseStr.m_SCDB, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_YRJDB, ChineseStr.m_YRJDB, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_KLDDB, ChineseStr.m_KLDDB, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_BHCB, ChineseStr.m_BHCB, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_YBLDDB, ChineseStr.m_YBLDDB, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_ZHM, ChineseStr.m_ZHM, Nothing, Nothing)
        Dim colRet As Collection = Nothing
        ' Returns the pieces whose lengths are added, and fills colRet with the pieces whose
        ' lengths are later subtracted.
        Dim colGirderLineGraphy As Collection = GetLevelLineGraphy(girder, False, xs, girderSideLineObj, poleWallGirderParam, colCrossFloor, colRet, isLL)
        Dim colGirderLineGraphyByElevation As Collection = OrderLineGraphysByElevation(colGirderLineGraphy)
        If Not colGirderLineGraphyByElevation Is Nothing Then
            For Each LineGraphyByOneElevation As Collection In colGirderLineGraphyByElevation
                If LineGraphyByOneElevation.Count = 0 Then Continue For
                ' Flattens each piece into four consecutive entries: line, up height, down height,
                ' integer element id. GetOrderObjParamWithoutRepeat returns its result in this
                ' same four-slot layout.
                Dim colParams As Collection = New Collection
                For Each LineGraphyObj As LevelLineGraphy In LineGraphyByOneElevation
                    colParams.Add(LineGraphyObj.lineGraphy, Nothing, Nothing, Nothing)
                    colParams.Add(LineGraphyObj.upheight, Nothing, Nothing, Nothing)
                    colParams.Add(LineGraphyObj.downheight, Nothing, Nothing, Nothing)
                    colParams.Add(LineGraphyObj.elem.Id.IntegerValue, Nothing, Nothing, Nothing)
                Next
                Dim colGirderOverResult As Collection = Nothing
                GetOrderObjParamWithoutRepeat(girderSideLineObj, Nothing, checkOverObjTypeColName, colParams, colGirderOverResult)
                If Not colGirderOverResult Is Nothing AndAlso colGirderOverResult.Count > 0 Then
                    Dim resultCount As Integer = colGirderOverResult.Count
                    ' Collection indexing is 1-based, so records start at 1, 5, 9 and so on; for
                    ' example, 8 entries give i = 1 and i = 5, each covering slots i to i+3.
                    For i As Integer = 1 To resultCount Step 4
                        ' An id of 0 has no element to look up, so it is skipped before GetElement
                        ' is reached.
                        If colGirderOverResult(i + 3) = 0 Then Continue For
                        ' Only pieces whose class name, read under m_ClassName31, equals m_ZHM are
                        ' counted, even though the type list passed above is broader.
                        If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colGirderOverResult(i + 3)))), m_doc, ChineseStr.m_ClassName31) <> ChineseStr.m_ZHM Then Continue For
                        Dim countGirderStairs As Integer
                        ' Starts at 0 for each record; after IsCross has received it, its value
                        ' becomes the multiplier for the piece length.
                        countGirderStairs = 0
                        ' Passes the girder's down and up first, then the record's up and down;
                        ' pieces whose heights do not overlap add nothing.
                        If IsCross(down, up, colGirderOverResult(i + 1), colGirderOverResult(i + 2), countGirderStairs) = False Then Continue For
                        ' A record spanning more than 1000 in height replaces the count with
                        ' GetBoardPlyByType for its element. For example, up 4200 and down 3000
                        ' give 1200, so the ply value is used; up 3800 and down 3000 give 800, so
                        ' the IsCross count stays.
                        If Math.Abs(colGirderOverResult(i + 1) - colGirderOverResult(i + 2)) > 1000 Then
                            countGirderStairs = CInt(MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CInt(colGirderOverResult(i + 3))))))
                        End If

                        ' A piece with CalcLen 2500 and count 2 adds 5000.
                        girderStairsArea += (CType(colGirderOverResult(i), GraphicsBlock).CalcLen * countGirderStairs)
                        ' col3DCheckId must already exist; keying by the id string means an id
                        ' found again at another elevation is stored only once.
                        If Not col3DCheckId.Contains(colGirderOverResult(i + 3).ToString) Then
                            col3DCheckId.Add(colGirderOverResult(i + 3), colGirderOverResult(i + 3).ToString)
                        End If

                    Next
                End If
            Next
        End If

        ' Mirrors the first pass with the same filters, but subtracts each contribution and
        ' records no ids.
        Dim colGirderLineGraphyTY As Collection = OrderLineGraphysByElevation(colRet)
        If Not colGirderLineGraphyTY Is Nothing Then
            For Each LineGraphyByOneElevation As Collection In colGirderLineGraphyTY
                If LineGraphyByOneElevation.Count = 0 Then Continue For
                Dim colParams As Collection = New Collection
                For Each LineGraphyObj As LevelLineGraphy In LineGraphyByOneElevation
                    colParams.Add(LineGraphyObj.lineGraphy, Nothing, Nothing, Nothing)
                    colParams.Add(LineGraphyObj.upheight, Nothing, Nothing, Nothing)
                    colParams.Add(LineGraphyObj.downheight, Nothing, Nothing, Nothing)
                    colParams.Add(LineGraphyObj.elem.Id.IntegerValue, Nothing, Nothing, Nothing)
                Next
                Dim colGirderOverResult As Collection = Nothing
                GetOrderObjParamWithoutRepeat(girderSideLineObj, Nothing, checkOverObjTypeColName, colParams, colGirderOverResult)
                If Not colGirderOverResult Is Nothing AndAlso colGirderOverResult.Count > 0 Then
                    Dim resultCount As Integer = colGirderOverResult.Count
                    For i As Integer = 1 To resultCount Step 4
                        If colGirderOverResult(i + 3) = 0 Then Continue For
                        If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colGirderOverResult(i + 3)))), m_doc, ChineseStr.m_ClassName31) <> ChineseStr.m_ZHM Then Continue For
                        Dim countGirderStairs As Integer
                        countGirderStairs = 0
                        If IsCross(down, up, colGirderOverResult(i + 1), colGirderOverResult(i + 2), countGirderStairs) = False Then Continue For
                        If Math.Abs(colGirderOverResult(i + 1) - colGirderOverResult(i + 2)) > 1000 Then
                            countGirderStairs = CInt(MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CInt(colGirderOverResult(i + 3))))))
                        End If
                        girderStairsArea -= (CType(colGirderOverResult(i), GraphicsBlock).CalcLen * countGirderStairs)
                    Next
                End If
            Next
        End If
        ' Nothing clamps the value, so the result is the plain difference of the two passes.
        Return girderStairsArea
    End Function

    ''' <summary>
    ''' Splits the covered length of the girder side among several ByRef accumulators chosen by each
    ''' piece's priority. Those accumulators are only added to, so the caller must initialise them.
    ''' Only the priority 2 total, net of the colRet pass, is returned.
    ''' </summary>
    Public Function GetGirderSideSubModule(ByVal girder As Element, ByVal girderSideLineObj As GraphicsBlock, ByVal xs As Double, ByVal colCrossFloor As Collection, ByVal colCrossStairs As Collection, ByVal colParallelGirder As Collection, ByVal colParallelGirderParam As Collection, ByVal poleWallGirderParam As Collection, ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, ByVal colCrossYP As Collection, ByVal isLL As Boolean, ByRef girderArea As Double, ByRef stairsArea As Double, ByRef tytgArea As Double, ByRef yxArea As Double, ByRef ljyArea As Double, ByRef ypArea As Double, ByRef col3DCheckId As Collection) As Double
        Dim girderModuleArea As Double = 0.0
        Dim down As Double = 0.0
        Dim up As Double = 0.0
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, up, down)
        Dim checkOverObjTypeColName As New Collection
        checkOverObjTypeColName.Add(ChineseStr.m_YX, ChineseStr.m_YX, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_LJZ, ChineseStr.m_LJZ, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_TYTG, ChineseStr.m_TYTG, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_Girder, ChineseStr.m_Girder, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_YP, ChineseStr.m_YP, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_LJY, ChineseStr.m_LJY, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_Stairs, ChineseStr.m_Stairs, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_HDB, ChineseStr.m_HDB, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_DB, ChineseStr.m_DB, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_SCDB, ChineseStr.m_SCDB, Nothing, Nothing)
        checkOverObjTypeColName.Add(ChineseStr.m_ZHM, ChineseStr.m_ZHM, Nothing, Nothing)
        Dim colSpecialFloorName As New Collection
        colSpecialFloorName.Add(ChineseStr.m_YRJDB, ChineseStr.m_YRJDB, Nothing, Nothing)
        colSpecialFloorName.Add(ChineseStr.m_KLDDB, ChineseStr.m_KLDDB, Nothing, Nothing)
        colSpecialFloorName.Add(ChineseStr.m_BHCB, ChineseStr.m_BHCB, Nothing, Nothing)
        colSpecialFloorName.Add(ChineseStr.m_YBLDDB, ChineseStr.m_YBLDDB, Nothing, Nothing)
        Dim colCheckClassName As New Collection
        colCheckClassName.Add(ChineseStr.m_ZHM, ChineseStr.m_ZHM, Nothing, Nothing)
        Dim colRet As List(Of OverObjClass) = Nothing
        ' This list-based overload takes every parameter collection and also fills colRet with the
        ' pieces for the subtracting pass.
        Dim colGirderAreaGraphy As List(Of OverObjClass) = GetLevelLineGraphy(girder, False, xs, girderSideLineObj, colParallelGirderParam, poleWallGirderParam, colCrossFloor, colCrossStairs, colTYTGParam, colYXParam, colLJYParam, colCrossYP, colRet, isLL)
        Dim colGirderAreaGraphyByElevation As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(colGirderAreaGraphy)
        If Not colGirderAreaGraphyByElevation Is Nothing Then
            For Each AreaGraphyByOneElevation As List(Of OverObjClass) In colGirderAreaGraphyByElevation
                Dim colGirderOverResult As List(Of OverObjClass) = Nothing
                ' Resolves the pieces of one elevation group against the girder side line into
                ' colGirderOverResult.
                GetOrderObjParamWithoutRepeat(girderSideLineObj, AreaGraphyByOneElevation, colGirderOverResult)
                If Not colGirderOverResult Is Nothing AndAlso colGirderOverResult.Count > 0 Then
                    For i As Integer = 0 To colGirderOverResult.Count - 1
                        ' Zero-length pieces are skipped before any height test.
                        If colGirderOverResult(i).obj.CalcLen = 0 Then Continue For
                        Dim countBoard As Integer = 0
                        ' countBoard starts at 0 for each piece, and its value after IsCross
                        ' becomes the multiplier.
                        If IsCross(down, up, colGirderOverResult(i).upHeight, colGirderOverResult(i).downHeight, countBoard) = False Then Continue For
                        ' Priorities 2 to 8 each feed one accumulator. A piece with any other
                        ' priority adds no area, but its id is still recorded below.
                        If colGirderOverResult(i).priority = 5 Then
                            tytgArea = tytgArea + colGirderOverResult(i).obj.CalcLen * countBoard
                        ElseIf colGirderOverResult(i).priority = 7 Then
                            yxArea = yxArea + colGirderOverResult(i).obj.CalcLen * countBoard
                        ElseIf colGirderOverResult(i).priority = 4 Then
                            stairsArea = stairsArea + colGirderOverResult(i).obj.CalcLen * countBoard
                        ElseIf colGirderOverResult(i).priority = 3 Then
                            ' A priority 3 piece counts only when its id string is a key in
                            ' colParallelGirderParam. Otherwise Continue For also skips recording
                            ' its id.
                            If colParallelGirderParam Is Nothing OrElse Not colParallelGirderParam.Contains(CStr(colGirderOverResult(i).id)) Then Continue For
                            girderArea = girderArea + colGirderOverResult(i).obj.CalcLen * countBoard
                        ElseIf colGirderOverResult(i).priority = 2 Then
                            ' Only priority 2 pieces get the thickness override when their height
                            ' span exceeds 1000.
                            If Math.Abs(colGirderOverResult(i).upHeight - colGirderOverResult(i).downHeight) > 1000 Then
                                countBoard = CInt(MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(colGirderOverResult(i).id))))
                            End If
                            girderModuleArea += colGirderOverResult(i).obj.CalcLen * countBoard
                        ElseIf colGirderOverResult(i).priority = 8 Then
                            ljyArea = ljyArea + colGirderOverResult(i).obj.CalcLen * countBoard
                        ElseIf colGirderOverResult(i).priority = 6 Then
                            ypArea = ypArea + colGirderOverResult(i).obj.CalcLen * countBoard
                        End If
                        ' Runs for every piece that passed IsCross and was not skipped above,
                        ' whichever accumulator it fed.
                        If Not col3DCheckId.Contains(colGirderOverResult(i).id.ToString) Then
                            col3DCheckId.Add(colGirderOverResult(i).id, colGirderOverResult(i).id.ToString)
                        End If
                    Next
                End If
            Next
        End If

        ' The subtracting pass touches only priority 2 pieces and the returned total; the ByRef
        ' category areas are left unchanged and no ids are recorded.
        Dim colGirderAreaGraphyTY As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(colRet)
        If Not colGirderAreaGraphyTY Is Nothing Then
            For Each AreaGraphyByOneElevation As List(Of OverObjClass) In colGirderAreaGraphyTY
                Dim colGirderOverResult As List(Of OverObjClass) = Nothing
                GetOrderObjParamWithoutRepeat(girderSideLineObj, AreaGraphyByOneElevation, colGirderOverResult)
                If Not colGirderOverResult Is Nothing AndAlso colGirderOverResult.Count > 0 Then
                    For i As Integer = 0 To colGirderOverResult.Count - 1
                        ' Pieces are selected by nonzero CalcArea, while the amount subtracted
                        ' uses CalcLen.
                        If colGirderOverResult(i).obj.CalcArea <> 0 AndAlso colGirderOverResult(i).priority = 2 Then
                            Dim countBoard As Integer = 0
                            If IsCross(down, up, colGirderOverResult(i).upHeight, colGirderOverResult(i).downHeight, countBoard) Then
                                If Math.Abs(colGirderOverResult(i).upHeight - colGirderOverResult(i).downHeight) > 1000 Then
                                    countBoard = CInt(MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(colGirderOverResult(i).id))))
                                End If
                                girderModuleArea -= colGirderOverResult(i).obj.CalcLen * countBoard
                            End If
                        End If
                    Next
                End If
            Next
        End If
        ' The other areas reach the caller only through the ByRef parameters.
        Return girderModuleArea
    End Function

    ''' <summary>
    ''' 获取搁栅投影轮廓
    ''' </summary>
    Public Function GetGirderSideParallelMidLine(ByVal girder As Element) As GraphicsBlock()
        ' Returns Nothing for a null element, one with no location, or one not located by a curve.
        If girder Is Nothing OrElse girder.Location Is Nothing OrElse Not TypeOf girder.Location Is LocationCurve Then Return Nothing
        Dim girderSideLine_Current As GraphicsBlock = Nothing
        ' Only a FamilyInstance gets an outline; anything else leaves girderSideLine_Current as
        ' Nothing and returns at the next check.
        If TypeOf girder Is FamilyInstance Then
            girderSideLine_Current = ConstructGirderAreaObj(girder)
        End If
        If girderSideLine_Current Is Nothing Then Return Nothing

        Dim ret As GraphicsBlock() = Nothing

        ' This is the reference line that each outline edge is compared against for parallelism.
        Dim girderSide As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girder)
        If TypeOf girderSideLine_Current Is PolyLineBlock Then
            Dim colGirderLine As PolyLineBlock = CType(girderSideLine_Current, PolyLineBlock)
            ' Edges run from ps(i) to ps(i+1), except the last iteration, which joins ps(Length-2)
            ' back to ps(0). With 5 points this gives p0p1, p1p2, p2p3 and p3p0, and ps(4) is
            ' never read.
            For i As Integer = 0 To colGirderLine.ps.Length - 2
                Dim currentGraphyObj As GraphicsBlock
                If i < colGirderLine.ps.Length - 2 Then
                    currentGraphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(colGirderLine.ps(i), colGirderLine.ps(i + 1))
                Else
                    currentGraphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(colGirderLine.ps(i), colGirderLine.ps(0))
                End If

                ' Non-parallel edges are dropped; parallel ones are appended in outline order.
                If LayerObjectClass.IsParallelObj(currentGraphyObj, girderSide) Then
                    If ret Is Nothing Then
                        ' The array grows by one slot per match and stays Nothing if no edge
                        ' matches, so a caller gets Nothing both for a rejected element and for no
                        ' parallel edge.
                        ReDim ret(0)
                    Else
                        ReDim Preserve ret(ret.Length)
                    End If
                    ret(ret.Length - 1) = currentGraphyObj
                End If

            Next
            Return ret
        ElseIf TypeOf girderSideLine_Current Is UnionBlock Then
            Dim colGirderLine As UnionBlock = CType(girderSideLine_Current, UnionBlock)
            Dim girderSide2 As Collection = New Collection
            ' Union members are tested as they are, without building edges from points.
            For Each ggs As GraphicsBlock In colGirderLine.data
                If LayerObjectClass.IsParallelObj(ggs, girderSide) Then
                    If ret Is Nothing Then
                        ReDim ret(0)
                    Else
                        ReDim Preserve ret(ret.Length)
                    End If
                    ret(ret.Length - 1) = ggs
                End If
            Next
            Return ret
        Else
            ' Outlines of any other block kind give no result.
            Return Nothing
        End If

    End Function

End Class
