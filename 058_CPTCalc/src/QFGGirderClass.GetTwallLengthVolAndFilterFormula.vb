' Measures how the current girder meets transverse walls for quantity takeoff. GetTwallLength
' clips each wall's plan shape against the girder outline, falling back to the girder's side edges
' when the outline misses. It collects the pieces with their elevations and element ids, adds
' column pieces, removes repeats and sums the lengths of the wall pieces whose elevation range
' meets the girder's. GetTwallLength may replace the shared CurGraphy with a side edge, and that
' edge then holds for later walls, the column clipping and the repeat-removal step. GetTwallVol
' groups the same walls plus the columns by elevation, removes repeats against the girder area and
' sums the areas of wall and roof-rafter pieces. FilterFormula and FilterFormula1 turn parallel
' area and height arrays into a formula string in which near-equal terms are merged.
Imports System.Math
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CadLib.CadOpIntegratedApplication
Imports CadLib.CadOperationClass
Imports CadLib.CadPreDealClass
Imports CadLib.ConstructionDrawingClass
Imports CadLib.DatabaseCADClass
Imports CADLib.Declare
Imports CADLib.GraphicsBlock
Imports CADLib.ProDatabaseClass
Imports CptLib
Imports GraphicsMathLib
Imports ElevationLib
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ComponentLib
Partial Public Class QFGGirderClass : Inherits BaseGraphy

    ''''' <summary>
    ''''' 求横墙长度
    ''''' </summary>
    ''''' <param name="colCrossTwall"></param>
    ''''' <param name="poleAreaGraphyParam"></param>
    ''''' <param name="wallAreaGraphyParam"></param>
    ''''' <returns></returns>
    ''''' <remarks></remarks>
    Public Function GetTwallLength(ByVal colCrossTwall As Collection, ByVal poleAreaGraphyParam As Collection, _
                                   ByRef wallAreaGraphyParam As Collection, _
                                   ByRef col3DCheckId As Collection) As Double
        '先收集该梁与横墙的交集，然后再分类可以直接或六边形组合的墙，然后将墙的贴梁那条边连接起来，即墙的中线和梁的交集为墙长，
        '如果墙与梁的中线的交集的一端不是墙的主要边（长边），则去找主要边的另一个端点，并用直线连接起来，形成四边形或六边形后再和梁求交
        '现将墙分成长墙和短墙，然后短墙按照六边形处理，长墙按照四边形处理
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 OrElse CurGraphy Is Nothing Then Return 0
        ' totalLen grows only in the final pass; the per-wall loop just collects overlap pieces
        ' and the summed edge length totalWallLen.
        Dim totalLen As Double = 0
        ' The parameter is ByRef, so a caller passing Nothing gets a new collection back; walls
        ' are only appended, never cleared.
        If wallAreaGraphyParam Is Nothing Then
            wallAreaGraphyParam = New Collection
        End If

        ' Flat list in groups of four: piece geometry, top elevation, bottom elevation, element
        ' id. The final loop reads it back with Step 4, so every Add sequence must keep this
        ' order.
        Dim allWallObjs As Collection = New Collection
        Dim wallSideObjs1 As Collection = GetWallSideObj(curEle, False)
        Dim wallSideObjs2 As Collection = GetNotParallelEdges(curEle, False)  '2018-7-6用于底面边长比较长，而侧面边较短的情况
        Dim objSide1 As GraphicsBlock = Nothing
        Dim objSide2 As GraphicsBlock = Nothing
        ' Side edges are taken only when exactly two are returned; otherwise they stay Nothing and
        ' are still passed to the fallback intersections below.
        If Not wallSideObjs1 Is Nothing AndAlso wallSideObjs1.Count = 2 Then objSide1 = wallSideObjs1.Item(1)
        If Not wallSideObjs1 Is Nothing AndAlso wallSideObjs1.Count = 2 Then objSide2 = wallSideObjs1.Item(2)
        Dim objSide11 As GraphicsBlock = Nothing
        Dim objSide22 As GraphicsBlock = Nothing
        If Not wallSideObjs2 Is Nothing AndAlso wallSideObjs2.Count = 2 Then objSide11 = wallSideObjs2.Item(1)
        If Not wallSideObjs2 Is Nothing AndAlso wallSideObjs2.Count = 2 Then objSide22 = wallSideObjs2.Item(2)
        ' The girder's area outline is used to test whether the cut edges of a wall's mid strip
        ' reach into the girder.
        Dim curEleArea As GraphicsBlock = ConstructGirderAreaObj(curEle)
        ' A single running total over all walls of the edge pieces lying inside the girder area;
        ' the final loop uses it as a factor for every piece.
        Dim totalWallLen As Double = 0
        For Each eachWall As Autodesk.Revit.DB.Element In colCrossTwall
            Dim w_height_up As Double = 0
            Dim w_height_down As Double = 0
            ' Heights are filled ByRef and later passed through CInt, which rounds to the nearest
            ' integer with halves going to even.
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, eachWall, w_height_up, w_height_down)
            Dim crossOrNo As Integer = 0
            '分类墙体
            If IsCross(upHeight, downHeight, CInt(w_height_up), CInt(w_height_down), crossOrNo) Then
                '求墙体与梁的交集
                Dim objWall As GraphicsBlock = GetWallGraphy(eachWall)
                ' A wall without plan geometry is skipped and adds nothing to any output.
                If objWall Is Nothing Then Continue For
                Dim objIntersection As GraphicsBlock() = Nothing
                ' The girder outline is tried first, then side edge 1, then side edge 2. The first
                ' one that overlaps the wall replaces CurGraphy for all later work. If none
                ' overlaps, the wall is skipped.
                OverlayClass.GetOverObj1Graphy(CadObj, CurGraphy, objWall, objIntersection)  '2018-7-6需要找到墙底部与梁平行的边与梁的交集
                If objIntersection Is Nothing Then
                    OverlayClass.GetOverObj1Graphy(CadObj, objSide1, objWall, objIntersection)
                    If objIntersection Is Nothing Then
                        OverlayClass.GetOverObj1Graphy(CadObj, objSide2, objWall, objIntersection)
                        If objIntersection Is Nothing Then
                            Continue For
                        Else
                            CurGraphy = objSide2
                        End If
                    Else
                        CurGraphy = objSide1
                    End If
                End If
                '求墙中间的面，此处将墙进行旋转平移，将墙和梁方向设定，墙的宽度和梁的高度重合
                Dim wallMidlineObj As GraphicsBlock = GetWallMidlineObj(eachWall)
                Dim wallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, eachWall)
                ' Half the wall thickness, rounded by CInt, is the offset for the strip built
                ' around the midline; for example, a thickness of 200 gives 100.
                Dim wallMidAreaObj As GraphicsBlock = GetAreaObj(wallMidlineObj, CInt(wallPly / 2))
                'midObjCross中包含面边缘与中线的交集几何体，为长墙处理做好准备
                Dim midObjCross As Collection = Nothing
                midObjCross = GetNotParallelEdges1(wallMidlineObj, wallMidAreaObj)  '2018-7-12根据新情况作修改
                Dim overInterObj As GraphicsBlock() = Nothing
                ' If the edge lookup does not give exactly two edges, overInterObj stays Nothing.
                ' The wall then adds no length to totalWallLen, but its intersection is still
                ' recorded below.
                If Not midObjCross Is Nothing AndAlso midObjCross.Count = 2 Then '找到这两个端点后与面积几何体求交，存在两个交点就是长墙，否则为短墙
                    Dim mco1 As GraphicsBlock = Nothing
                    Dim mco2 As GraphicsBlock = Nothing
                    mco1 = midObjCross.Item(1)
                    mco2 = midObjCross.Item(2)
                    OverlayClass.GetOverObj1Graphy(CadObj, mco1, curEleArea, overInterObj)
                    ' Only when neither edge meets the girder area is the wall tested again with
                    ' the edges from GetNotParallelEdges2. If that lookup does not give exactly
                    ' two edges, nothing is skipped and the code goes on to recompute the
                    ' intersection.
                    If overInterObj Is Nothing Then
                        OverlayClass.GetOverObj1Graphy(CadObj, mco2, curEleArea, overInterObj)
                        If overInterObj Is Nothing Then
                            '中线与面求交有交集，为长墙，若无交集，再求面和梁的交集来判断是不是长墙
                            '有相同边不是长方体还是六边形，也沿横墙，墙与梁的交点的多段线只要判断出有截梁的边就可以判定为长墙
                            midObjCross = GetNotParallelEdges2(wallMidlineObj, wallMidAreaObj)  '找到与中线不平行的边
                            If Not midObjCross Is Nothing AndAlso midObjCross.Count = 2 Then
                                mco1 = midObjCross.Item(1)
                                mco2 = midObjCross.Item(2)
                                OverlayClass.GetOverObj1Graphy(CadObj, mco1, curEleArea, overInterObj)
                                If overInterObj Is Nothing Then
                                    OverlayClass.GetOverObj1Graphy(CadObj, mco2, curEleArea, overInterObj)
                                    If overInterObj Is Nothing Then
                                        Continue For '如果跟中线和面域都没有交集则直接跳到下一个墙
                                    End If
                                End If
                            End If
                            ' objIntersection is recomputed against the current CurGraphy. This
                            ' time the fallbacks are the non-parallel edges objSide11 and
                            ' objSide22, and the first that overlaps again replaces CurGraphy.
                            OverlayClass.GetOverObj1Graphy(CadObj, CurGraphy, objWall, objIntersection)
                            If objIntersection Is Nothing Then
                                OverlayClass.GetOverObj1Graphy(CadObj, objSide11, objWall, objIntersection)
                                If objIntersection Is Nothing Then
                                    OverlayClass.GetOverObj1Graphy(CadObj, objSide22, objWall, objIntersection)
                                    If objIntersection Is Nothing Then
                                        Continue For
                                    Else
                                        CurGraphy = objSide22
                                    End If
                                Else
                                    CurGraphy = objSide11
                                End If
                            End If
                        End If
                    End If
                End If


                ' If() substitutes an empty array when no overlap was found, so the loop runs zero
                ' times instead of failing on Nothing.
                For Each overPart As GraphicsBlock In If(overInterObj, New GraphicsBlock() {}) '表示与面积区域的交集
                    totalWallLen += overPart.CalcLen()
                Next
                ' Each piece of the wall overlap is stored with the same heights and id, while the
                ' wall itself goes into wallAreaGraphyParam once, however many pieces it has.
                If Not objIntersection Is Nothing Then
                    For Each inter As GraphicsBlock In objIntersection
                        allWallObjs.Add(inter)
                        allWallObjs.Add(w_height_up, Nothing, Nothing, Nothing)
                        allWallObjs.Add(w_height_down, Nothing, Nothing, Nothing)
                        allWallObjs.Add(eachWall.Id.IntegerValue, Nothing, Nothing, Nothing)
                    Next
                    Dim ss As New OverObjClass
                    ss.obj = objWall
                    ss.upHeight = CInt(w_height_up)
                    ss.downHeight = CInt(w_height_down)
                    ss.id = eachWall.Id.IntegerValue
                    wallAreaGraphyParam.Add(ss)
                End If
            End If
        Next

        ' When no wall overlaps the girder, columns are not considered at all.
        If allWallObjs.Count = 0 Then Return 0

        ' Column areas are clipped against CurGraphy, which may now be a side edge, and stored in
        ' the same four-entry layout so that they take part in removing repeats. Their heights are
        ' integers while wall heights are Doubles, so the read side applies CInt.
        If Not poleAreaGraphyParam Is Nothing AndAlso poleAreaGraphyParam.Count > 0 Then
            For Each eachPole As OverObjClass In poleAreaGraphyParam
                Dim multipleObjs As GraphicsBlock() = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, CurGraphy, eachPole.obj, multipleObjs)
                If Not multipleObjs Is Nothing Then
                    For Each eachObj As GraphicsBlock In multipleObjs
                        allWallObjs.Add(eachObj)
                        allWallObjs.Add(eachPole.upHeight, Nothing, Nothing, Nothing)
                        allWallObjs.Add(eachPole.downHeight, Nothing, Nothing, Nothing)
                        allWallObjs.Add(eachPole.id, Nothing, Nothing, Nothing)
                    Next
                End If
            Next
        End If
        '最后将墙的多段线跟梁求交
        Dim repeatList As Collection = New Collection  ''''''用于对与梁相交的墙去重复的传入碰撞检查的构件集中
        ' Each class name is both item and key; a VB Collection throws on a duplicate key, so
        ' these four names must differ.
        repeatList.Add(meaObjParams.sWall, meaObjParams.sWall, Nothing, Nothing)
        repeatList.Add(meaObjParams.sColumn, meaObjParams.sColumn, Nothing, Nothing)
        repeatList.Add(meaObjParams.sFoundation, meaObjParams.sFoundation, Nothing, Nothing)
        repeatList.Add(meaObjParams.sGirder, meaObjParams.sGirder, Nothing, Nothing)
        Dim orderObjLists As Collection = Nothing
        ' The result is read with Step 4 below, so it must keep the geometry, top, bottom, id
        ' layout of allWallObjs.
        GetOrderObjParamWithoutRepeat(CurGraphy, repeatList, Nothing, allWallObjs, orderObjLists)
        Dim jdg As Judgement = New Judgement
        If Not orderObjLists Is Nothing AndAlso orderObjLists.Count > 0 Then
            For i As Integer = 1 To orderObjLists.Count Step 4
                ' Entries with id 0 or no geometry are skipped, and so are elements whose class
                ' name comes back empty.
                If orderObjLists(i + 3) = 0 OrElse orderObjLists(i) Is Nothing Then Continue For
                Dim eleName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(orderObjLists(i + 3)))), m_doc, meaObjParams.sComponentClassName)
                If eleName = "" Then Continue For
                Dim crossCode As Integer = 0
                '使用构件的上下标高分别跟梁的上下标高作比较高得出是否有交点的情况，有交点返回1，没有返回0
                If IsCross(upHeight, downHeight, CInt(orderObjLists(i + 1)), CInt(orderObjLists(i + 2)), crossCode) Then
                    ' Only transverse-wall pieces add length, each as its own length times
                    ' crossCode times totalWallLen. Column and other pieces that cross in
                    ' elevation still reach col3DCheckId.
                    If jdg.IsTWall(eleName) Then
                        totalLen += CType(orderObjLists(i), GraphicsBlock).CalcLen * crossCode * totalWallLen
                    End If
                    ' col3DCheckId is used without a Nothing check, so the caller must supply it.
                    ' The id string is the key, and Contains avoids a duplicate-key error when one
                    ' element yields several pieces.
                    If Not col3DCheckId.Contains(orderObjLists(i + 3).ToString) Then
                        col3DCheckId.Add(orderObjLists(i + 3), orderObjLists(i + 3).ToString, Nothing, Nothing)
                    End If
                End If
            Next
        End If
        Return totalLen
    End Function

    ''''' <summary>
    ''''' 求横墙体积
    ''''' </summary>
    ''''' <param name="colCrossTwall"></param>
    ''''' <param name="poleAreaGraphyParam"></param>
    ''''' <param name="wallAreaGraphyParam"></param>
    ''''' <returns></returns>
    ''''' <remarks></remarks>
    Public Function GetTwallVol(ByVal colCrossTwall As Collection, ByVal poleAreaGraphyParam As Collection, _
                                ByRef wallAreaGraphyParam As Collection, _
                                ByRef col3DCheckId As Collection) As Double
        '先收集该梁与横墙的交集，然后再分类可以直接或六边形组合的墙，然后将墙的贴梁那条边连接起来，即墙的中线和梁的交集为墙长，
        '如果墙与梁的中线的交集的一端不是墙的主要边（长边），则去找主要边的另一个端点，并用直线连接起来，形成四边形或六边形后再和梁求交
        '现将墙分成长墙和短墙，然后短墙按照六边形处理，长墙按照四边形处理
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 OrElse CurGraphy Is Nothing Then Return 0
        ' totalVol is a sum of CalcArea values of the kept pieces times crossOrNo; no height
        ' factor is applied in this method.
        Dim totalVol As Double = 0
        If wallAreaGraphyParam Is Nothing Then
            wallAreaGraphyParam = New Collection
        End If
        ' The girder's area outline is the reference shape that each elevation group is compared
        ' against.
        Dim curEleArea As GraphicsBlock = ConstructGirderAreaObj(curEle)
        '第一步，把所有的横墙求个体积再汇总
        Dim overAllObjs As Collection = New Collection
        For Each eachWall As Autodesk.Revit.DB.Element In colCrossTwall
            Dim w_height_up As Double = 0
            Dim w_height_down As Double = 0
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, eachWall, w_height_up, w_height_down)
            Dim crossOrNo As Integer = 0
            ' Unlike GetTwallLength, every wall with geometry and a crossing elevation is kept
            ' here without any plan intersection test. One OverObjClass instance is shared by both
            ' collections.
            If IsCross(upHeight, downHeight, CInt(w_height_up), CInt(w_height_down), crossOrNo) Then
                Dim eachObj As GraphicsBlock = GetWallGraphy(eachWall)
                If Not eachObj Is Nothing Then
                    Dim eachOverParam As OverObjClass = New OverObjClass
                    eachOverParam.obj = eachObj
                    eachOverParam.upHeight = CInt(w_height_up)
                    eachOverParam.downHeight = CInt(w_height_down)
                    eachOverParam.id = eachWall.Id.IntegerValue
                    wallAreaGraphyParam.Add(eachOverParam)
                    overAllObjs.Add(eachOverParam)
                End If
            End If
        Next
        ' Columns are appended only when at least one wall survived the elevation test.
        If overAllObjs.Count = 0 Then Return 0
        If Not poleAreaGraphyParam Is Nothing AndAlso poleAreaGraphyParam.Count > 0 Then
            For Each eachPoleParam As OverObjClass In poleAreaGraphyParam
                overAllObjs.Add(eachPoleParam)
            Next
        End If
        Dim repeatList As Collection = New Collection  ''''''用于对与梁相交的墙去重复的传入碰撞检查的构件集中
        repeatList.Add(meaObjParams.sWall, meaObjParams.sWall, Nothing, Nothing)
        repeatList.Add(meaObjParams.sColumn, meaObjParams.sColumn, Nothing, Nothing)
        repeatList.Add(meaObjParams.sFoundation, meaObjParams.sFoundation, Nothing, Nothing)
        repeatList.Add(meaObjParams.sGirder, meaObjParams.sGirder, Nothing, Nothing)

        ' The objects are grouped by elevation; each group is a Collection of OverObjClass and is
        ' processed independently against the girder.
        Dim collection_overAreaObjs As Collection = OrderAreaGraphysByElevation1(overAllObjs)
        ' The girder is described like the other objects, with its own heights and id, so the
        ' repeat removal can compare it with them.
        Dim curOverParam As OverObjClass = New OverObjClass
        curOverParam.obj = curEleArea
        curOverParam.upHeight = upHeight
        curOverParam.downHeight = downHeight
        curOverParam.id = curEle.Id.IntegerValue
        If Not collection_overAreaObjs Is Nothing AndAlso collection_overAreaObjs.Count > 0 Then
            For Each overAreaObjs As Collection In collection_overAreaObjs '每个面积对象的集合
                Dim orderObjLists As Collection = Nothing
                GetOverObjWithoutRepeat(curOverParam, repeatList, Nothing, overAreaObjs, orderObjLists)
                If Not orderObjLists Is Nothing AndAlso orderObjLists.Count > 0 Then
                    Dim kk As Integer = orderObjLists.Count
                    For fff As Integer = 1 To kk
                        Dim temp As OverObjClass = orderObjLists(fff)
                        ' Entries with id 0 cannot be looked up as elements and are skipped.
                        If Not IsDBNull(temp.id) AndAlso temp.id <> 0 Then
                            Dim crossOrNo As Integer = 0
                            If IsCross(upHeight, downHeight, temp.upHeight, temp.downHeight, crossOrNo) Then
                                Dim eleName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(temp.id)), m_doc, meaObjParams.sComponentClassName)
                                ' Only wall and roof-rafter class names add area; columns and any
                                ' other classes in the group are ignored.
                                If eleName = meaObjParams.sWall OrElse eleName = meaObjParams.sRoofRafters Then
                                    totalVol += temp.obj.CalcArea * crossOrNo
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
        Return totalVol
    End Function
    ''' <summary>
    ''' Builds a sum of area*height terms from parallel arrays and wraps it in a fixed prefix.
    ''' Entries whose area and height both differ by less than 1 are merged into one term with a
    ''' count. Arrays are reference types, so merged entries are zeroed in the caller's arrays.
    ''' heights must be at least as long as bottomAreas.
    ''' </summary>
    Private Function FilterFormula(ByVal bottomAreas As Double(), ByVal heights As Double()) As String
        If bottomAreas Is Nothing OrElse heights Is Nothing Then Return ""
        Dim resultStr As String = String.Empty
        For i As Integer = 0 To bottomAreas.Length - 1
            ' Zero-area entries, including those zeroed by an earlier merge, are skipped, so each
            ' group is written once.
            If bottomAreas(i) = 0 Then Continue For
            ' The area is divided by 1000 twice and the height by 1000 once; for example, 2000000
            ' and 3000 become 2 and 3 before CTDbl formats them.
            Dim baseStr As String = CTDbl(bottomAreas(i) / 1000 / 1000) + "*" + CTDbl(heights(i) / 1000)
            Dim plus As Integer = 1
            For j As Integer = i + 1 To bottomAreas.Length - 1
                If j > bottomAreas.Length - 1 Then Exit For
                If bottomAreas(j) = 0 Then Continue For
                ' The tolerance is absolute in raw units and is checked only against entry i.
                ' Example: areas {2000000, 2000000, 500000} with heights {3000, 3000, 3000} merge
                ' index 1 into index 0 (plus = 2) and zero it, leaving terms for 2*3*2 and 0.5*3.
                If Math.Abs(bottomAreas(i) - bottomAreas(j)) < 1 AndAlso Math.Abs(heights(i) - heights(j)) < 1 Then
                    plus = plus + 1
                    bottomAreas(j) = 0
                    heights(j) = 0
                End If
            Next
            If plus = 1 Then
                resultStr = resultStr + baseStr + "+"
            Else
                resultStr = resultStr + baseStr + "*" + CTDbl(plus) + "+"
            End If
        Next
        ' With no nonzero areas, resultStr stays empty and is returned without a prefix. Otherwise
        ' the trailing plus is dropped before wrapping.
        If resultStr.Length > 0 AndAlso resultStr.EndsWith("+") Then
            resultStr = "3*32(" + resultStr.Substring(0, resultStr.Length - 1) + ")"
        End If
        Return resultStr
    End Function

    ''' <summary>
    ''' Performs the same merging, scaling and in-place zeroing as FilterFormula; only the prefix
    ''' wrapped around the sum differs.
    ''' </summary>
    Private Function FilterFormula1(ByVal bottomAreas As Double(), ByVal heights As Double()) As String
        If bottomAreas Is Nothing OrElse heights Is Nothing Then Return ""
        Dim resultStr As String = String.Empty
        For i As Integer = 0 To bottomAreas.Length - 1
            If bottomAreas(i) = 0 Then Continue For
            Dim baseStr As String = CTDbl(bottomAreas(i) / 1000 / 1000) + "*" + CTDbl(heights(i) / 1000)
            Dim plus As Integer = 1
            For j As Integer = i + 1 To bottomAreas.Length - 1
                If j > bottomAreas.Length - 1 Then Exit For
                If bottomAreas(j) = 0 Then Continue For
                If Math.Abs(bottomAreas(i) - bottomAreas(j)) < 1 AndAlso Math.Abs(heights(i) - heights(j)) < 1 Then
                    plus = plus + 1
                    bottomAreas(j) = 0
                    heights(j) = 0
                End If
            Next
            If plus = 1 Then
                resultStr = resultStr + baseStr + "+"
            Else
                resultStr = resultStr + baseStr + "*" + CTDbl(plus) + "+"
            End If
        Next
        If resultStr.Length > 0 AndAlso resultStr.EndsWith("+") Then
            ' The wrapping prefix is the only difference from FilterFormula's output.
            resultStr = "64(" + resultStr.Substring(0, resultStr.Length - 1) + ")"
        End If
        Return resultStr
    End Function
End Class
