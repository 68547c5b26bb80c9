' Gathers the faces of solids that are measured against a given face, turns each one into a 2D
' area graphic with holes, and keeps the pieces whose outline overlaps a reference side graphic.
' Each kept piece is tagged with a priority and, when solids come as SolidInfo, with the solid's
' id. The GetAreaGraphyParam overloads differ only in how solids are passed: one Solid, a
' Collection, a List of SolidInfo, or a pair of subtracting and intersecting sets.
' GetAreaGraphyParam1 swaps in a different overlap test. GetModuleOverObj takes a face graphic and
' such a list, draws all outlines together, splits them into closed regions, and labels each
' region inside the face with the first sorted candidate that covers it.
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib.CadTools
Imports CPTCalc.FrmParamForBatting
Imports CptLib
Imports FuncLib.BaseOper
Imports FuncLib.ChangeDBClass
Imports FuncLib.EntryFunc
Imports FuncLib.ElemProperty
Imports FuncLib.OpeningFamilyClass
Imports GraphicsMathLib
Imports Log
Imports MTJClass

Partial Public Class BaseGraphy
    ''面/线构件的设置;2020.12.3
    Public Sub GetAreaGraphyParam(ByVal curSideGraphy As GraphicsWithHole,
                                  ByVal curFace As Face,
                                  ByVal isBottom As Boolean,
                                  ByVal colDiffSolid As Collection,
                                  ByVal colInterSolid As Collection,
                                  ByVal axisInfo As AxisInformation,
                                  ByVal priority As Integer,
                                  ByRef colAreaGraphysParam As List(Of BasicOverObjClass1))
        ' The result list is passed ByRef and is created only when it is Nothing. An existing list
        ' is appended to and never cleared, so repeated calls with one list accumulate entries
        ' from different solid sets before the list reaches GetModuleOverObj.
        If colAreaGraphysParam Is Nothing Then
            colAreaGraphysParam = New List(Of BasicOverObjClass1)
        End If

        ' Each Collection item is cast to Solid by the For Each. A Nothing collection is skipped,
        ' so a caller may pass only one of the two sets.
        If colDiffSolid IsNot Nothing Then
            For Each csolid As Solid In colDiffSolid
                ' GetNeedDedctionFace1 picks which faces of csolid are measured against curFace.
                ' Only those faces are converted; the rest of the solid plays no part in the
                ' result.
                Dim colSamePlaneFace As Collection = GetNeedDedctionFace1(curFace, csolid)
                ''获取算量数据
                If isBottom Then
                    ' Bottom faces go through the conversion that takes no axis information, while
                    ' side faces below use axisInfo. Because the overlap test compares the pieces
                    ' directly with curSideGraphy.areaObj, that reference graphic has to be in the
                    ' same 2D frame as the branch chosen by isBottom.
                    For Each cFace As Face In colSamePlaneFace
                        Dim parbotValue As GraphicsWithHole() = Nothing
                        ' The conversion returns its pieces through the ByRef array, which stays
                        ' Nothing when the face gives no graphic. One face may yield several
                        ' pieces, each with its own hole list.
                        CalcTransform.TransformFaceToAreaGraphy(cFace, parbotValue)
                        If parbotValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parbotValue
                                ' Only the outer boundaries are compared; holes ride along inside
                                ' obj but take no part in this test. A piece whose overlap with
                                ' the side graphic lies entirely within one of its holes is
                                ' therefore still kept.
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    ' Every kept piece gets the same priority argument, whatever
                                    ' solid or face it came from. This Collection overload assigns
                                    ' no id, so id keeps whatever default BasicOverObjClass1 gives
                                    ' it.
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                Else
                    For Each cFace As Face In colSamePlaneFace
                        Dim parValue As GraphicsWithHole() = Nothing
                        ' Side faces use the conversion overload that takes axisInfo; otherwise
                        ' the filtering and tagging are the same as in the bottom branch.
                        CalcTransform.TransformFaceToAreaGraphy(cFace, axisInfo, parValue)
                        If parValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If

        ' Intersecting solids are handled after the subtracting ones, with identical steps and the
        ' same priority. Their entries follow the diff entries in the list, and nothing in an
        ' entry marks which set it came from.
        If colInterSolid IsNot Nothing Then
            For Each csolid As Solid In colInterSolid
                Dim colSamePlaneFace As Collection = Nothing
                colSamePlaneFace = GetNeedDedctionFace1(curFace, csolid)
                ''获取算量数据
                If isBottom Then
                    For Each cFace As Face In colSamePlaneFace
                        Dim parbotValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, parbotValue)
                        If parbotValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parbotValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                Else
                    For Each cFace As Face In colSamePlaneFace
                        Dim parValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, axisInfo, parValue)
                        If parValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as the Collection pair version, but the solids come as SolidInfo. Each kept piece also
    ''' records the id of its source solid, so GetModuleOverObj can report which solid wins a
    ''' region.
    ''' </summary>
    Public Sub GetAreaGraphyParam(ByVal curSideGraphy As GraphicsWithHole,
                                  ByVal curFace As Face,
                                  ByVal isBottom As Boolean,
                                  ByVal colDiffSolid As List(Of SolidInfo),
                                  ByVal colInterSolid As List(Of SolidInfo),
                                  ByVal axisInfo As AxisInformation,
                                  ByVal priority As Integer,
                                  ByRef colAreaGraphysParam As List(Of BasicOverObjClass1))
        If colAreaGraphysParam Is Nothing Then
            colAreaGraphysParam = New List(Of BasicOverObjClass1)
        End If
        If colDiffSolid IsNot Nothing Then
            For Each cSolidInfo As SolidInfo In colDiffSolid
                ' The Solid is unwrapped for face extraction, while cSolidInfo stays in scope so
                ' its id can be copied onto every piece produced from it.
                Dim csolid As Solid = cSolidInfo.solid
                Dim colSamePlaneFace As Collection = GetNeedDedctionFace1(curFace, csolid)
                ''获取算量数据
                If isBottom Then
                    For Each cFace As Face In colSamePlaneFace
                        Dim parbotValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, parbotValue)
                        If parbotValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parbotValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    curOverObj1.id = cSolidInfo.id
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                Else
                    For Each cFace As Face In colSamePlaneFace
                        Dim parValue As GraphicsWithHole() = Nothing
                        ' Pieces from one face keep the order the conversion returned them in;
                        ' list order only matters later through the sort in GetModuleOverObj.
                        CalcTransform.TransformFaceToAreaGraphy(cFace, axisInfo, parValue)
                        If parValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    curOverObj1.id = cSolidInfo.id
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If

        If colInterSolid IsNot Nothing Then
            For Each cSolidInfo As SolidInfo In colInterSolid
                Dim colSamePlaneFace As Collection = Nothing
                Dim csolid As Solid = cSolidInfo.solid
                ' Faces of an intersecting solid go through the same selection as those of a
                ' subtracting solid. Each piece is labelled with the intersecting solid's own id,
                ' so the two sets can still be told apart by id.
                colSamePlaneFace = GetNeedDedctionFace1(curFace, csolid)
                ''获取算量数据
                If isBottom Then
                    For Each cFace As Face In colSamePlaneFace
                        Dim parbotValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, parbotValue)
                        If parbotValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parbotValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    curOverObj1.id = cSolidInfo.id
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                Else
                    For Each cFace As Face In colSamePlaneFace
                        Dim parValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, axisInfo, parValue)
                        If parValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    curOverObj1.id = cSolidInfo.id
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    '核心算法
    Public Sub GetAreaGraphyParam(ByVal curSideGraphy As GraphicsWithHole,
                                  ByVal curFace As Face,
                                  ByVal isBottom As Boolean,
                                  ByVal SubSolid As Solid,
                                  ByVal axisInfo As AxisInformation,
                                  ByVal priority As Integer,
                                  ByRef colAreaGraphysParam As List(Of BasicOverObjClass1))
        If colAreaGraphysParam Is Nothing Then
            colAreaGraphysParam = New List(Of BasicOverObjClass1)
        End If
        ' With a single solid, a Nothing SubSolid leaves the list empty, or unchanged if it
        ' already held entries, rather than failing.
        If SubSolid IsNot Nothing Then
            Dim colSamePlaneFace As Collection = Nothing
            colSamePlaneFace = GetNeedDedctionFace1(curFace, SubSolid)
            If isBottom Then
                For Each cFace As Face In colSamePlaneFace
                    Dim parbotValue As GraphicsWithHole() = Nothing
                    ' Here all pieces come from one solid, so every entry added by this call
                    ' shares one priority and no id is set.
                    CalcTransform.TransformFaceToAreaGraphy(cFace, parbotValue)
                    If parbotValue IsNot Nothing Then
                        For Each curParam As GraphicsWithHole In parbotValue
                            If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                Dim curOverObj1 As New BasicOverObjClass1
                                curOverObj1.obj = curParam
                                curOverObj1.priority = priority
                                colAreaGraphysParam.Add(curOverObj1)
                            End If
                        Next
                    End If
                Next
            Else
                For Each cFace As Face In colSamePlaneFace
                    Dim parValue As GraphicsWithHole() = Nothing
                    CalcTransform.TransformFaceToAreaGraphy(cFace, axisInfo, parValue)
                    If parValue IsNot Nothing Then
                        For Each curParam As GraphicsWithHole In parValue
                            If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                Dim curOverObj1 As New BasicOverObjClass1
                                curOverObj1.obj = curParam
                                curOverObj1.priority = priority
                                colAreaGraphysParam.Add(curOverObj1)
                            End If
                        Next
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single-set form of the Collection version. It runs the same per-solid steps over one set of
    ''' solids and assigns no ids.
    ''' </summary>
    Public Sub GetAreaGraphyParam(ByVal curSideGraphy As GraphicsWithHole,
                                  ByVal curFace As Face,
                                  ByVal isBottom As Boolean,
                                  ByVal colSolid As Collection,
                                  ByVal axisInfo As AxisInformation,
                                  ByVal priority As Integer,
                                  ByRef colAreaGraphysParam As List(Of BasicOverObjClass1))
        If colAreaGraphysParam Is Nothing Then
            colAreaGraphysParam = New List(Of BasicOverObjClass1)
        End If
        If colSolid IsNot Nothing Then
            ' The order of solids in colSolid fixes the order of entries within one priority,
            ' before GetModuleOverObj re-sorts the list.
            For Each csolid As Solid In colSolid
                Dim colSamePlaneFace As Collection = GetNeedDedctionFace1(curFace, csolid)
                ''获取算量数据
                If isBottom Then
                    For Each cFace As Face In colSamePlaneFace
                        Dim parbotValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, parbotValue)
                        If parbotValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parbotValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                Else
                    For Each cFace As Face In colSamePlaneFace
                        Dim parValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, axisInfo, parValue)
                        If parValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    '核心算法
    Public Sub GetAreaGraphyParam(ByVal curSideGraphy As GraphicsWithHole,
                                      ByVal curFace As Face,
                                      ByVal isBottom As Boolean,
                                      ByVal colSolid As List(Of SolidInfo),
                                      ByVal axisInfo As AxisInformation,
                                      ByVal priority As Integer,
                                      ByRef colAreaGraphysParam As List(Of BasicOverObjClass1))
        ' Single-set form of the SolidInfo version. Every entry carries both the shared priority
        ' and the id of the solid whose face produced it.
        If colAreaGraphysParam Is Nothing Then
            colAreaGraphysParam = New List(Of BasicOverObjClass1)
        End If
        If colSolid IsNot Nothing Then
            For Each cSolidInfo As SolidInfo In colSolid
                Dim csolid As Solid = cSolidInfo.solid

                ' Each solid's faces are gathered against the same curFace, so one call measures
                ' many solids against a single face.
                Dim colSamePlaneFace As Collection = GetNeedDedctionFace1(curFace, csolid)
                ''获取算量数据
                If isBottom Then
                    For Each cFace As Face In colSamePlaneFace
                        Dim parbotValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, parbotValue)
                        If parbotValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parbotValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    curOverObj1.id = cSolidInfo.id
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                Else
                    For Each cFace As Face In colSamePlaneFace
                        Dim parValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, axisInfo, parValue)
                        If parValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parValue
                                If OverlayClass.IsOverGraphy1(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    curOverObj1.id = cSolidInfo.id
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    '核心算法
    Public Sub GetAreaGraphyParam1(ByVal curSideGraphy As GraphicsWithHole,
                                      ByVal curFace As Face,
                                      ByVal isBottom As Boolean,
                                      ByVal colSolid As List(Of SolidInfo),
                                      ByVal axisInfo As AxisInformation,
                                      ByVal priority As Integer,
                                      ByRef colAreaGraphysParam As List(Of BasicOverObjClass1))
        ' Identical to the List(Of SolidInfo) overload above except that overlap is judged by
        ' OverlayClass.IsOverGraphy instead of IsOverGraphy1. Switching between the two changes
        ' only which pieces pass the filter.
        If colAreaGraphysParam Is Nothing Then
            colAreaGraphysParam = New List(Of BasicOverObjClass1)
        End If
        If colSolid IsNot Nothing Then
            For Each cSolidInfo As SolidInfo In colSolid
                Dim csolid As Solid = cSolidInfo.solid

                Dim colSamePlaneFace As Collection = GetNeedDedctionFace1(curFace, csolid)
                ''获取算量数据
                If isBottom Then
                    For Each cFace As Face In colSamePlaneFace
                        Dim parbotValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, parbotValue)
                        If parbotValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parbotValue
                                ' Both branches of this method use IsOverGraphy, so the choice of
                                ' test does not depend on isBottom.
                                If OverlayClass.IsOverGraphy(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    curOverObj1.id = cSolidInfo.id
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                Else
                    For Each cFace As Face In colSamePlaneFace
                        Dim parValue As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(cFace, axisInfo, parValue)
                        If parValue IsNot Nothing Then
                            For Each curParam As GraphicsWithHole In parValue
                                If OverlayClass.IsOverGraphy(curParam.areaObj, curSideGraphy.areaObj) = True Then
                                    Dim curOverObj1 As New BasicOverObjClass1
                                    curOverObj1.obj = curParam
                                    curOverObj1.priority = priority
                                    curOverObj1.id = cSolidInfo.id
                                    colAreaGraphysParam.Add(curOverObj1)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If
    End Sub


    ''通过curOverObj求出可见部分
    Public Sub GetModuleOverObj(ByVal curOverObj As BasicOverObjClass1,
                                ByVal ObjParam As List(Of BasicOverObjClass1),
                                ByRef reObjParam As List(Of BasicOverObjClass))
        ' An empty or Nothing candidate list returns at once and leaves reObjParam exactly as the
        ' caller passed it, even Nothing. Otherwise the list is sorted in place by
        ' CompareBasicOverObjClass1, which reorders the caller's list too; List.Sort is not
        ' stable, so entries the comparer rates equal may trade places.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Exit Sub
        End If
        ''按照优先级排序;2020.12.16
        ObjParam.Sort(New CompareBasicOverObjClass1)
        ' One GraphicsBlockDataClass receives every outline: each outer boundary with its entry's
        ' priority and each hole with priority 0. The face being resolved is drawn first, then the
        ' candidates in sorted order.
        Dim curGraphicsClass As New GraphicsBlockDataClass
        curGraphicsClass.DrawObj(curOverObj.obj.areaObj, curOverObj.priority)
        If curOverObj.obj.holeObjs IsNot Nothing AndAlso curOverObj.obj.holeObjs.Length > 0 Then
            For Each curHoleObj As CadLib.GraphicsBlock In curOverObj.obj.holeObjs
                curGraphicsClass.DrawObj(curHoleObj, 0)
            Next
        End If
        ' Candidate holes are drawn as well as candidate boundaries, so both take part in the data
        ' handed to CloseClassNew.
        For Each curInfo As BasicOverObjClass1 In ObjParam
            curGraphicsClass.DrawObj(curInfo.obj.areaObj, curInfo.priority)
            If curInfo.obj.holeObjs IsNot Nothing AndAlso curInfo.obj.holeObjs.Length > 0 Then
                For Each curHoleObj As CadLib.GraphicsBlock In curInfo.obj.holeObjs
                    curGraphicsClass.DrawObj(curHoleObj, 0)
                Next
            End If
        Next
        ' reObjParam is replaced with a fresh list only after drawing. From here on the method
        ' always leaves a list, empty if no region qualifies.
        reObjParam = New List(Of BasicOverObjClass)
        Dim curCloseClassNew As New GraphicsMathLib.CloseClassNew
        Dim curClose() As Collection = Nothing
        ' Duplicate drawn objects are removed before CloseClassNew receives the block's key list
        ' and info dictionary.
        curGraphicsClass.DelSameObj()
        ''按照优先级，同一优先级的构件，强制顺序输出
        curCloseClassNew.SetData(curGraphicsClass.Tkeylist, curGraphicsClass.BlockInfoDic)
        ' GetAllClose returns its closed loops through the ByRef array, with each element a
        ' Collection describing one loop. A Nothing result ends the method with reObjParam empty.
        curCloseClassNew.GetAllClose(curClose)
        If curClose Is Nothing Then
            Exit Sub
        End If

        For k As Integer = 0 To curClose.Length - 1
            Dim curUnionObj As CadLib.UnionBlock = Nothing
            Dim curId As Integer = 0
            ' Each loop is merged into a UnionBlock and one interior point is taken from it. Every
            ' later test uses only that point, so a region counts as inside or outside an outline
            ' according to where that single point falls.
            curCloseClassNew.UnionPsToUnion(curClose(k), curUnionObj)
            Dim curIntPt As CadLib.PointDouble =
                CType(GraphicsMathLib.LayerObjectClass.GetUnionIntPt(curUnionObj), CadLib.PointDouble)
            ' Regions whose point lies outside the face's outer boundary are dropped here. Those
            ' whose point falls inside any of the face's holes are dropped just below.
            If LayerObjectClass.IsVisible(curOverObj.obj.areaObj, curIntPt) = False Then
                Continue For
            End If
            Dim tempIsVisible As Boolean = False
            If curOverObj.obj.holeObjs IsNot Nothing AndAlso curOverObj.obj.holeObjs.Length > 0 Then
                For Each cHoleObj As CadLib.GraphicsBlock In curOverObj.obj.holeObjs
                    If LayerObjectClass.IsVisible(cHoleObj, curIntPt) = True Then
                        tempIsVisible = True
                        Exit For
                    End If
                Next
            End If
            ' At this point tempIsVisible is True only when the point sits in a hole of the face
            ' being resolved.
            If tempIsVisible = True Then
                Continue For
            End If
            ' curP = Integer.MaxValue marks "no winner yet", and curId restarts at 0 for every
            ' region. Candidates are scanned in sorted order, and the first whose boundary
            ' contains the point while none of its holes does wins and ends the scan. Example:
            ' sorted entries A (priority 1) and B (priority 2), with the point inside both and in
            ' no hole, give curP = 1 and A's id. If the point sits in a hole of A, A is passed
            ' over and B gives curP = 2.
            Dim curP As Integer = Integer.MaxValue
            ''查找最小的优先级值小的面
            Dim obj As New Object
            For Each m As BasicOverObjClass1 In ObjParam
                ' The flag is reset for each candidate; otherwise a hole hit on an earlier
                ' candidate would make every later candidate look blocked by a hole.
                tempIsVisible = False
                ' Because the scan exits on its first winner, this check can stop the loop only
                ' while curP is still Integer.MaxValue. That happens when a candidate's priority
                ' equals Integer.MaxValue, and that candidate and all after it are then never
                ' considered.
                If m.priority >= curP Then
                    Exit For
                End If
                If LayerObjectClass.IsVisible(CType(m.obj.areaObj, CadLib.GraphicsBlock), curIntPt) = True Then
                    If m.obj.holeObjs IsNot Nothing AndAlso m.obj.holeObjs.Length > 0 Then
                        For Each cHoleObj As CadLib.GraphicsBlock In m.obj.holeObjs
                            If LayerObjectClass.IsVisible(cHoleObj, curIntPt) = True Then
                                tempIsVisible = True
                                Exit For
                            End If
                        Next
                    End If
                    ' A candidate is chosen only when its boundary contains the point and no hole
                    ' of that same candidate does. Its priority and id become the region's label.
                    If tempIsVisible = False Then
                        curP = m.priority
                        curId = m.id
                        Exit For
                    End If
                End If
            Next
            ' A region covered by no candidate keeps curP at Integer.MaxValue and is left out. The
            ' output thus holds only regions of the face that some candidate covers, each with the
            ' union shape, the winner's priority and the winner's id.
            If curP < Integer.MaxValue Then
                Dim curOverObjNew As New BasicOverObjClass
                Dim curUnionGraphics As CadLib.UnionBlock = curUnionObj
                curOverObjNew.obj = curUnionGraphics
                curOverObjNew.priority = curP
                curOverObjNew.id = curId
                reObjParam.Add(curOverObjNew)
            End If
        Next
    End Sub

End Class
