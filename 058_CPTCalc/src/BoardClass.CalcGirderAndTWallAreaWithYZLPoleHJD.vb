' Collects the flat outlines of elements that overlap the current slab in plan and in height, then
' sums their overlapping areas by component class into the ByRef totals. CalcGirderAndTWallArea
' first resets the totals, then turns each input collection into OverObjClass records (outline,
' element id, upper and lower height in millimetres). Any outline that lies fully inside one of
' the slab's own hole outlines is dropped. The records go into colAllOver and, for most kinds,
' into GirderAndTWallObjParam. colAllOver is then passed to GetOverObjWithoutRepeat with the group
' name collections, and each piece it returns adds its area to at most one total, chosen by class
' name. The sub reads the members curEle, CurGraphy, CadObj, m_doc and m_app, which must be set
' before it is called.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports GraphicsMathLib
Imports Func.TypeTransfer
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports LockClass.BoardOperation
Imports CPTCalc.BaseGraphy
Imports Func.ElementOperation
Imports CPTCalc.ErrorLog
Imports Func.FloorOperation
Imports Func.CeilingOperation
Imports CPTCalc.CalcQuantitative
Imports CPTCalc.CalcGeometry2D
Imports Func.LogicDeal
Imports CptLib
Imports ElevationLib.MemoryProperDataClass

Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 计算梁板面积
    ''' </summary>
    ''' <param name="colCrossYZL"></param>
    ''' <param name="colCrossPole"></param>
    ''' <param name="colCrossHJD"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="colCrossTWall"></param>
    ''' <param name="colCrossLJY"></param>
    ''' <param name="colCrossSlabEdge"></param>
    ''' <param name="colJSJParam"></param>
    ''' <param name="colDGParam"></param>
    ''' <param name="isDedGirder"></param>
    ''' <param name="objPoleParam"></param>
    ''' <param name="xs"></param>
    ''' <param name="colEndCrossGirder"></param>
    ''' <param name="condition"></param>
    ''' <param name="yzlArea"></param>
    ''' <param name="poleArea"></param>
    ''' <param name="hjdArea"></param>
    ''' <param name="GirderArea"></param>
    ''' <param name="TWallArea"></param>
    ''' <param name="LJYArea"></param>
    ''' <param name="SlabEdgeArea"></param>
    ''' <param name="JSJArea"></param>
    ''' <param name="DGArea"></param>
    ''' <param name="GirderAndTWallObjParam"></param>
    ''' <param name="col3DCheckId"></param>
    Public Sub CalcGirderAndTWallArea(ByVal colCrossYZL As Collection,
                                   ByVal colCrossPole As Collection,
                                   ByVal colCrossHJD As Collection,
                                   ByVal colCrossGirder As Collection,
                                   ByVal colCrossTWall As Collection,
                                   ByVal colCrossLJY As Collection,
                                   ByVal colCrossSlabEdge As Collection,
                                   ByVal colJSJParam As Collection,
                                   ByVal colDGParam As Collection,
                                   ByVal isDedGirder As Boolean,
                                   ByVal objPoleParam As Collection,
                                   ByVal xs As Double,
                                   ByVal colEndCrossGirder As Collection,
                                   ByVal condition As Double,
                                   ByRef yzlArea As Double,
                                   ByRef poleArea As Double,
                                   ByRef hjdArea As Double,
                                   ByRef GirderArea As Double,
                                   ByRef TWallArea As Double,
                                   ByRef LJYArea As Double,
                                   ByRef SlabEdgeArea As Double,
                                   ByRef JSJArea As Double,
                                   ByRef DGArea As Double,
                                   ByRef GirderAndTWallObjParam As Collection,
                               ByRef col3DCheckId As Collection, ByRef yzqarea As Double, ByVal colCrossYZQ As Collection, ByRef yzbArea As Double, ByVal colCrossYZB As Collection, ByRef yzneqArea As Double, ByRef yzzArea As Double, ByVal colCrossYZZ As Collection)

        ' Every total starts at zero, so the early exits below return zeros rather than whatever
        ' the caller's variables held.
        yzlArea = 0
        poleArea = 0
        hjdArea = 0
        GirderArea = 0
        TWallArea = 0
        LJYArea = 0
        JSJArea = 0
        DGArea = 0
        SlabEdgeArea = 0
        yzqarea = 0
        yzbArea = 0
        yzneqArea = 0
        yzzArea = 0
        ' When all twelve input collections are Nothing or empty there is nothing to overlap. The
        ' sub then returns with the totals at zero and GirderAndTWallObjParam left as passed.
        ' objPoleParam and colEndCrossGirder are not part of this test.
        If (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) AndAlso
            (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso
            (colCrossLJY Is Nothing OrElse colCrossLJY.Count = 0) AndAlso
            (colJSJParam Is Nothing OrElse colJSJParam.Count = 0) AndAlso
            (colDGParam Is Nothing OrElse colDGParam.Count = 0) AndAlso
            (colCrossSlabEdge Is Nothing OrElse colCrossSlabEdge.Count = 0) AndAlso
            (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso
            (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso
            (colCrossHJD Is Nothing OrElse colCrossHJD.Count = 0) AndAlso
            (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso
            (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) AndAlso
            (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) Then Exit Sub

        ' GirderAndTWallObjParam is ByRef and is only appended to, never cleared. A Nothing
        ' argument gets a new collection so the Add calls below have a target, and the caller
        ' receives that collection.
        If GirderAndTWallObjParam Is Nothing Then
            GirderAndTWallObjParam = New Collection
        End If

        '板墙筛选群组只有七个
        Dim ColGirderGroup As New Collection '梁组
        ' Each group collection uses every string both as item and as key, so two entries that
        ' resolve to the same string would make Add throw. These collections are only read by
        ' GetOverObjWithoutRepeat. The last name added here is the one that the tally below puts
        ' into colHJD instead of a total.
        ColGirderGroup.Add(StringStore.StringTable.GetString(11712), StringStore.StringTable.GetString(11712))
        ColGirderGroup.Add(StringStore.StringTable.GetString(11722), StringStore.StringTable.GetString(11722))
        ColGirderGroup.Add(StringStore.StringTable.GetString(11732), StringStore.StringTable.GetString(11732))
        ColGirderGroup.Add(StringStore.StringTable.GetString(11744), StringStore.StringTable.GetString(11744))
        ColGirderGroup.Add(StringStore.StringTable.GetString(11688), StringStore.StringTable.GetString(11688))
        ColGirderGroup.Add(StringStore.StringTable.GetString(11756), StringStore.StringTable.GetString(11756))
        ColGirderGroup.Add(StringStore.StringTable.GetString(3796), StringStore.StringTable.GetString(3796))

        ' These four names are exactly the class names that the tally below adds to poleArea.
        Dim ColTWallGroup As New Collection '墙组
        ColTWallGroup.Add(StringStore.StringTable.GetString(6850), StringStore.StringTable.GetString(6850))
        ColTWallGroup.Add(StringStore.StringTable.GetString(3334), StringStore.StringTable.GetString(3334))

        ColTWallGroup.Add(StringStore.StringTable.GetString(6860), StringStore.StringTable.GetString(6860))

        ColTWallGroup.Add(StringStore.StringTable.GetString(6868), StringStore.StringTable.GetString(6868))

        ' This single name is the class whose pieces the tally adds to hjdArea.
        Dim ColHJDGroup As New Collection '洞口组
        ColHJDGroup.Add(StringStore.StringTable.GetString(2254), StringStore.StringTable.GetString(2254))

        ' These two names are the classes whose pieces the tally adds to TWallArea.
        Dim ColJSJJLDGroup As New Collection '架立筋组
        ColJSJJLDGroup.Add(StringStore.StringTable.GetString(4468), StringStore.StringTable.GetString(4468))
        ColJSJJLDGroup.Add(StringStore.StringTable.GetString(4478), StringStore.StringTable.GetString(4478))

        ' The tally adds pieces of the first four names here to GirderArea. The last name added
        ' has no branch of its own there, so its pieces add to no total.
        Dim ColDGJLDGroup As New Collection '吊钩组
        ColDGJLDGroup.Add(StringStore.StringTable.GetString(3206), StringStore.StringTable.GetString(3206))
        ColDGJLDGroup.Add(StringStore.StringTable.GetString(6780), StringStore.StringTable.GetString(6780))
        ColDGJLDGroup.Add(StringStore.StringTable.GetString(6788), StringStore.StringTable.GetString(6788))
        ColDGJLDGroup.Add(StringStore.StringTable.GetString(6798), StringStore.StringTable.GetString(6798))

        ColDGJLDGroup.Add(StringStore.StringTable.GetString(6806), StringStore.StringTable.GetString(6806))

        ' The slab extents come from its bounding box in its owner view. If the slab has no owner
        ' view, GetElement yields Nothing and BoundingBox gives the model extents instead.
        Dim curEleBound As BoundingBoxXYZ = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
        ' Revit heights are in feet, and multiplying by 304.8 turns them into the millimetres used
        ' by every height comparison below. For example, a top at 10 ft becomes 3048.
        Dim UpHeight As Double = curEleBound.Max.Z * 304.8
        Dim DownHeight As Double = curEleBound.Min.Z * 304.8

        '板当前图形
        Dim objOverBoardCurrent As New OverObjClass '修改 2013.11.9
        ' This record describes the slab itself and is the reference that GetOverObjWithoutRepeat
        ' compares all candidates against.
        objOverBoardCurrent.obj = CurGraphy
        objOverBoardCurrent.id = curEle.Id.IntegerValue
        objOverBoardCurrent.upHeight = UpHeight
        objOverBoardCurrent.downHeight = DownHeight

        '与板相交的所有符合条件的图形 修改于 2013.11.9
        Dim colAllOver As New Collection

        ' index numbers each accepted wall so that the quad tree and dcWallLineAndArea share keys.
        ' The girder pass later finds walls through qual by bounding rectangle, then reads their
        ' mid line and thickness from the dictionary by the same key. The outlines in arrtmp, from
        ' GetBoardHoleObjs, are the slab's holes that every candidate below is checked against.
        Dim index As Integer = 0
        Dim qual As New QuadTreeClass
        Dim dcWallLineAndArea As New Dictionary(Of Integer, WallLineAndArea)
        '修改2013.11.11  只处理板的孔洞

        Dim arrtmp As CadLib.GraphicsBlock() = GetBoardHoleObjs(m_doc, m_app, curEle) '2014.04.22修改

        '2015.12.11 添加洞口去除
        Dim isOverYd As Boolean = False

        '神仙针1
        If Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count > 0 Then
            ' Each YZZ element is reduced to the lowest bottom face of its solid. isOverYd is one
            ' flag shared by every pass in this sub. It is set when any hole in arrtmp fully
            ' contains the candidate and is reset as soon as it has been read, so each candidate
            ' is judged from False.
            For Each objYZZ As Element In colCrossYZZ
                ' A Nothing solid means the element contributes nothing. The same holds for a
                ' Nothing bottom face below.
                Dim YZZSolid = GetYZZSolid(objYZZ)
                If YZZSolid IsNot Nothing Then
                    Dim YZZBounding = YZZSolid.GetBoundingBox
                    ' The bounding box Min and Max are in the box's local coordinates, so the
                    ' transform origin Z is added before converting. For example, Max.Z 1 ft with
                    ' origin 9 ft gives CInt(10 × 304.8) = 3048, a whole number of millimetres.
                    Dim YZZUp As Integer = CInt((YZZBounding.Max.Z + YZZBounding.Transform.Origin.Z) * 304.8)
                    Dim YZZDown As Integer = CInt((YZZBounding.Min.Z + YZZBounding.Transform.Origin.Z) * 304.8)
                    ' IsCross compares the rounded spans with zero tolerance. The two extra tests
                    ' also accept an element whose top or bottom coincides with the unrounded slab
                    ' bottom, so elements that only touch the slab from below still count.
                    If IsCross(CInt(UpHeight), CInt(DownHeight), YZZUp, YZZDown, 0) OrElse Math.Abs(DownHeight - YZZUp) < 0.00001 OrElse Math.Abs(DownHeight - YZZDown) < PRECISION Then
                        Dim YZZSolidLowBottom = CalcGeometry2D.GetSolidLowBottomFace(YZZSolid)
                        If YZZSolidLowBottom IsNot Nothing Then
                            If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                For Each obj As CadLib.GraphicsBlock In arrtmp
                                    ' The loop does not stop at the first match. A single hole
                                    ' that fully contains the face is enough to drop it.
                                    If LayerObjectClass.IsFullContain(obj, YZZSolidLowBottom) Then
                                        isOverYd = True
                                    End If
                                Next
                            End If
                            ' The flag is cleared here so the next candidate does not inherit a
                            ' drop decision.
                            If isOverYd Then
                                isOverYd = False
                            Else
                                Dim objSameLevelMainYZZ As New OverObjClass
                                objSameLevelMainYZZ.obj = YZZSolidLowBottom
                                objSameLevelMainYZZ.upHeight = YZZUp
                                objSameLevelMainYZZ.downHeight = YZZDown
                                objSameLevelMainYZZ.id = objYZZ.Id.IntegerValue
                                objSameLevelMainYZZ.priority = 1
                                ' Priority 1 is set only on records from the solid-based passes:
                                ' YZZ, YZL, YZB and the two YZQ passes. Each record is added
                                ' without a key, so the same element may appear more than once.
                                GirderAndTWallObjParam.Add(objSameLevelMainYZZ, Nothing, Nothing, Nothing) '主要元素相交的统一段
                                colAllOver.Add(objSameLevelMainYZZ, Nothing, Nothing, Nothing)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '神仙针2
        If Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count > 0 Then
            ' This pass takes the same steps as the YZZ pass, but gets its solid from GetYZLSolid.
            For Each objYZL As Element In colCrossYZL
                Dim YZLSolid = GetYZLSolid(objYZL)
                If YZLSolid IsNot Nothing Then
                    Dim YZLBounding = YZLSolid.GetBoundingBox
                    ' The heights are made absolute in the same way: the local Z plus the
                    ' transform origin Z, in feet, then rounded to whole millimetres.
                    Dim YZLUp As Integer = CInt((YZLBounding.Max.Z + YZLBounding.Transform.Origin.Z) * 304.8)
                    Dim YZLDown As Integer = CInt((YZLBounding.Min.Z + YZLBounding.Transform.Origin.Z) * 304.8)
                    If IsCross(CInt(UpHeight), CInt(DownHeight), YZLUp, YZLDown, 0) OrElse Math.Abs(DownHeight - YZLUp) < 0.00001 OrElse Math.Abs(DownHeight - YZLDown) < PRECISION Then
                        Dim YZLSolidLowBottom = CalcGeometry2D.GetSolidLowBottomFace(YZLSolid)
                        If YZLSolidLowBottom IsNot Nothing Then
                            If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                For Each obj As CadLib.GraphicsBlock In arrtmp
                                    If LayerObjectClass.IsFullContain(obj, YZLSolidLowBottom) Then
                                        isOverYd = True
                                    End If
                                Next
                            End If
                            If isOverYd Then
                                isOverYd = False
                            Else
                                Dim objSameLevelMainYZL As New OverObjClass
                                objSameLevelMainYZL.obj = YZLSolidLowBottom
                                objSameLevelMainYZL.upHeight = YZLUp
                                objSameLevelMainYZL.downHeight = YZLDown
                                objSameLevelMainYZL.id = objYZL.Id.IntegerValue
                                objSameLevelMainYZL.priority = 1
                                GirderAndTWallObjParam.Add(objSameLevelMainYZL, Nothing, Nothing, Nothing) '主要元素相交的统一段
                                colAllOver.Add(objSameLevelMainYZL, Nothing, Nothing, Nothing)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '神仙针3
        If Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count > 0 Then
            ' This pass applies the same height test, bottom face and hole filtering to YZB
            ' elements, with GetYZBSolid providing the solid.
            For Each objYZB As Element In colCrossYZB
                Dim YZBSolid = GetYZBSolid(objYZB)
                If YZBSolid IsNot Nothing Then
                    Dim YZBBounding = YZBSolid.GetBoundingBox
                    Dim YZBUp As Integer = CInt((YZBBounding.Max.Z + YZBBounding.Transform.Origin.Z) * 304.8)
                    Dim YZBDown As Integer = CInt((YZBBounding.Min.Z + YZBBounding.Transform.Origin.Z) * 304.8)
                    If IsCross(CInt(UpHeight), CInt(DownHeight), YZBUp, YZBDown, 0) OrElse Math.Abs(DownHeight - YZBUp) < 0.00001 OrElse Math.Abs(DownHeight - YZBDown) < PRECISION Then
                        Dim YZBSolidLowBottom = CalcGeometry2D.GetSolidLowBottomFace(YZBSolid)
                        If YZBSolidLowBottom IsNot Nothing Then
                            If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                For Each obj As CadLib.GraphicsBlock In arrtmp
                                    If LayerObjectClass.IsFullContain(obj, YZBSolidLowBottom) Then
                                        isOverYd = True
                                    End If
                                Next
                            End If
                            If isOverYd Then
                                isOverYd = False
                            Else
                                Dim objSameLevelMainYZB As New OverObjClass
                                objSameLevelMainYZB.obj = YZBSolidLowBottom
                                objSameLevelMainYZB.upHeight = YZBUp
                                objSameLevelMainYZB.downHeight = YZBDown
                                objSameLevelMainYZB.id = objYZB.Id.IntegerValue
                                objSameLevelMainYZB.priority = 1
                                GirderAndTWallObjParam.Add(objSameLevelMainYZB, Nothing, Nothing, Nothing) '主要元素相交的统一段
                                colAllOver.Add(objSameLevelMainYZB, Nothing, Nothing, Nothing)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '神仙针4
        '预制墙墩
        If Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count > 0 Then
            ' colCrossYZQ is walked twice. This pass uses the solid from GetYZQSolid and the next
            ' uses GetYZQBWSolid, so one element can add two records with the same id.
            For Each objYZQ As Element In colCrossYZQ
                Dim YZQSolid = GetYZQSolid(objYZQ)
                If YZQSolid IsNot Nothing Then
                    Dim YZQBounding = YZQSolid.GetBoundingBox
                    Dim YZQUp As Integer = CInt((YZQBounding.Max.Z + YZQBounding.Transform.Origin.Z) * 304.8)
                    Dim YZQDown As Integer = CInt((YZQBounding.Min.Z + YZQBounding.Transform.Origin.Z) * 304.8)
                    If IsCross(CInt(UpHeight), CInt(DownHeight), YZQUp, YZQDown, 0) OrElse Math.Abs(DownHeight - YZQUp) < 0.00001 OrElse Math.Abs(DownHeight - YZQDown) < PRECISION Then
                        Dim YZQSolidLowBottom = CalcGeometry2D.GetSolidLowBottomFace(YZQSolid)
                        If YZQSolidLowBottom IsNot Nothing Then
                            If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                For Each obj As CadLib.GraphicsBlock In arrtmp
                                    If LayerObjectClass.IsFullContain(obj, YZQSolidLowBottom) Then
                                        isOverYd = True
                                    End If
                                Next
                            End If
                            If isOverYd Then
                                isOverYd = False
                            Else
                                Dim objSameLevelMainYZQ As New OverObjClass
                                objSameLevelMainYZQ.obj = YZQSolidLowBottom
                                objSameLevelMainYZQ.upHeight = YZQUp
                                objSameLevelMainYZQ.downHeight = YZQDown
                                objSameLevelMainYZQ.id = objYZQ.Id.IntegerValue
                                objSameLevelMainYZQ.priority = 1
                                GirderAndTWallObjParam.Add(objSameLevelMainYZQ, Nothing, Nothing, Nothing) '主要元素相交的统一段
                                colAllOver.Add(objSameLevelMainYZQ, Nothing, Nothing, Nothing)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '预制墙迪
        If Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count > 0 Then
            ' In this second pass over colCrossYZQ, each element that passes the height and hole
            ' checks adds a separate record built from the other solid.
            For Each objyzqbw As Element In colCrossYZQ
                Dim yzqSolid = GetYZQBWSolid(objyzqbw)
                If yzqSolid IsNot Nothing Then
                    Dim yzqBounding = yzqSolid.GetBoundingBox
                    Dim yzqUp As Integer = CInt((yzqBounding.Max.Z + yzqBounding.Transform.Origin.Z) * 304.8)
                    Dim yzqDown As Integer = CInt((yzqBounding.Min.Z + yzqBounding.Transform.Origin.Z) * 304.8)
                    If IsCross(CInt(UpHeight), CInt(DownHeight), yzqUp, yzqDown, 0) OrElse Math.Abs(DownHeight - yzqUp) < 0.00001 OrElse Math.Abs(DownHeight - yzqDown) < PRECISION Then
                        Dim yzqLowSolidFace = CalcGeometry2D.GetSolidLowBottomFace(yzqSolid)
                        If yzqLowSolidFace IsNot Nothing Then
                            If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                For Each obj As CadLib.GraphicsBlock In arrtmp
                                    If LayerObjectClass.IsFullContain(obj, yzqLowSolidFace) Then
                                        isOverYd = True
                                    End If
                                Next
                            End If
                            If isOverYd Then
                                isOverYd = False
                            Else
                                Dim toBeCalcSolidData As New OverObjClass
                                toBeCalcSolidData.obj = yzqLowSolidFace
                                toBeCalcSolidData.upHeight = yzqUp
                                toBeCalcSolidData.downHeight = yzqDown
                                toBeCalcSolidData.id = objyzqbw.Id.IntegerValue
                                toBeCalcSolidData.priority = 1

                                GirderAndTWallObjParam.Add(toBeCalcSolidData, Nothing, Nothing, Nothing) '主要元素相交的统一段
                                colAllOver.Add(toBeCalcSolidData, Nothing, Nothing, Nothing)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '柱
        If Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0 Then
            ' Poles are tested on height with IsCross only, without the touching-bottom cases that
            ' the solid-based passes accept.
            For Each objPole As Element In colCrossPole

                Dim poleUpHeight As Integer = 0
                Dim poleDownHeight As Integer = 0
                ' GetPoleAbsoluteUDHeight returns the top and bottom by reference as whole
                ' numbers. Both start at 0, so a call that sets neither leaves the pole at height
                ' 0.
                GetPoleAbsoluteUDHeight(m_doc, objPole, poleUpHeight, poleDownHeight)

                If IsCross(CInt(UpHeight), CInt(DownHeight), poleUpHeight, poleDownHeight, 0) Then
                    Dim objPoleGraphy As CadLib.GraphicsBlock = Nothing
                    ' The plan outline comes back through the last argument. When
                    ' GetComponentAreaGraphy leaves it Nothing, GetUpGraphy is tried instead.
                    GetComponentAreaGraphy(m_doc, m_app, objPole, objPoleGraphy)
                    If objPoleGraphy Is Nothing Then
                        objPoleGraphy = GetUpGraphy(m_doc, m_app, objPole)
                    End If
                    ' A pole is kept only if its outline overlaps the slab and its own area is
                    ' strictly larger than condition. The whole pole outline is stored, not just
                    ' the part inside the slab. With condition 0, only outlines of zero area are
                    ' rejected on size.
                    If (Not objPoleGraphy Is Nothing) AndAlso OverlayClass.IsOverGraphy1(CurGraphy, objPoleGraphy) AndAlso objPoleGraphy.CalcArea > condition Then

                        If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                            For Each obj As CadLib.GraphicsBlock In arrtmp
                                If LayerObjectClass.IsFullContain(obj, objPoleGraphy) Then
                                    isOverYd = True
                                End If
                            Next
                        End If

                        If isOverYd Then
                            isOverYd = False
                        Else
                            '所有对象
                            Dim objOverPole As New OverObjClass
                            objOverPole.obj = objPoleGraphy
                            objOverPole.id = objPole.Id.IntegerValue
                            objOverPole.upHeight = poleUpHeight
                            objOverPole.downHeight = poleDownHeight
                            GirderAndTWallObjParam.Add(objOverPole, Nothing, Nothing, Nothing)
                            colAllOver.Add(objOverPole, Nothing, Nothing, Nothing) '修改 2013.11.9
                        End If
                    End If
                End If
            Next
        End If

        '洞口
        If Not colCrossHJD Is Nothing AndAlso colCrossHJD.Count <> 0 Then
            ' Hole elements follow one of two routes. A DirectShape can give several outlines,
            ' each tested on its own, while any other element gives at most one outline, from
            ' GetHjdAreaGraphy.
            For Each objHJD As Element In colCrossHJD

                '过滤复数洞口与圆洞口 'ADD 2013.12.2
                If TypeOf objHJD Is DirectShape Then
                    ' Each outline from GetDirectShapeHJDAreaObj goes separately through the
                    ' overlap and slab-hole checks. Every outline that survives becomes its own
                    ' record with the element's id.
                    Dim colDirShapeObj As Collection = GetDirectShapeHJDAreaObj(objHJD)
                    For Each objDSO As CadLib.GraphicsBlock In colDirShapeObj
                        If OverlayClass.IsOverGraphy1(CurGraphy, objDSO) Then
                            Dim elLowLevel As Double = 0
                            Dim elHighLevel As Double = 0
                            ' Holes get no height test in this pass. The elevation pair is only
                            ' stored on the record and is used later by GetOverObjWithoutRepeat
                            ' and by the tally's height filter.
                            GetComponentElevation(m_doc, objHJD, elLowLevel, elHighLevel)

                            '过滤出洞口
                            If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                For Each obj As CadLib.GraphicsBlock In arrtmp
                                    If LayerObjectClass.IsFullContain(obj, objDSO) Then
                                        isOverYd = True
                                    End If
                                Next
                            End If

                            If isOverYd Then
                                isOverYd = False
                            Else
                                Dim objoverHJD As New OverObjClass
                                objoverHJD.obj = objDSO
                                objoverHJD.id = objHJD.Id.IntegerValue
                                objoverHJD.upHeight = elLowLevel
                                objoverHJD.downHeight = elHighLevel

                                GirderAndTWallObjParam.Add(objoverHJD, Nothing, Nothing, Nothing)
                                colAllOver.Add(objoverHJD, Nothing, Nothing, Nothing) '修改2013.11.11
                            End If
                        End If
                    Next
                Else
                    Dim objOverHJDArea As CadLib.GraphicsBlock = Nothing
                    ' The outline is returned through the last argument. If it stays Nothing or
                    ' does not overlap the slab, the element is skipped.
                    GetHjdAreaGraphy(m_doc, m_app, objHJD, objOverHJDArea)
                    If Not objOverHJDArea Is Nothing AndAlso OverlayClass.IsOverGraphy1(CurGraphy, objOverHJDArea) Then
                        Dim elLowLevel As Double = 0
                        Dim elHighLevel As Double = 0
                        ' A FilledRegion takes the slab's own top and bottom instead of a value
                        ' from GetComponentElevation.
                        If TypeOf objHJD Is FilledRegion Then
                            elLowLevel = UpHeight
                            elHighLevel = DownHeight
                        Else
                            GetComponentElevation(m_doc, objHJD, elLowLevel, elHighLevel)
                        End If

                        '过滤出洞口
                        If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                            For Each obj As CadLib.GraphicsBlock In arrtmp
                                If LayerObjectClass.IsFullContain(obj, objOverHJDArea) Then
                                    isOverYd = True
                                End If
                            Next
                        End If

                        If isOverYd Then
                            isOverYd = False
                        Else
                            Dim objoverHJD As New OverObjClass
                            objoverHJD.obj = objOverHJDArea
                            objoverHJD.id = objHJD.Id.IntegerValue
                            objoverHJD.upHeight = elLowLevel
                            objoverHJD.downHeight = elHighLevel

                            GirderAndTWallObjParam.Add(objoverHJD, Nothing, Nothing, Nothing)
                            colAllOver.Add(objoverHJD, Nothing, Nothing, Nothing) '修改2013.11.11
                        End If
                    End If
                End If
            Next
        End If

        '墙
        If Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count <> 0 Then '修改墻与板的相交问题
            ' Items in the wall collection take one of two routes. Real Wall elements get an
            ' outline rebuilt from an extended mid line. Any other element is treated like a pole
            ' and cut to the slab outline.
            For Each objWall As Element In colCrossTWall
                If TypeOf objWall Is Wall Then
                    Dim wallUpHeight As Integer = 0
                    Dim wallDownHeight As Integer = 0
                    GetWallAbsoluteUDHeight(m_doc, objWall, wallUpHeight, wallDownHeight)

                    ' A wall is skipped when its bottom lies above the slab bottom, or its top
                    ' lies below it, by more than 0.00001. Only walls whose span includes the slab
                    ' bottom continue. With slab bottom 3000, a wall from 0 to 3000 passes, while
                    ' one from 3100 to 6000 is skipped.
                    If wallDownHeight - DownHeight > 0.00001 OrElse DownHeight - wallUpHeight > 0.00001 Then
                        Continue For '互不相交
                    End If

                    '墙图形
                    Dim wallPartGraphy As CadLib.GraphicsBlock = GetWallGraphy(objWall)
                    '中线
                    Dim wallMidLineObj As CadLib.GraphicsBlock = GetWallMidlineObj(objWall)
                    '墙厚
                    Dim wallPly As Double = GetWallPlyByType(m_doc, objWall)
                    ' GetExtendWallLocation lengthens the mid line using the other walls in
                    ' colCrossTWall. The outline is then rebuilt as a band of half the thickness
                    ' either side of that line, replacing the one from GetWallGraphy. CInt rounds
                    ' halves to even, so a thickness of 201 gives an offset of 100.
                    wallMidLineObj = GetExtendWallLocation(wallMidLineObj, objWall, colCrossTWall) '加延长
                    wallPartGraphy = GetAreaObj(wallMidLineObj, CInt(wallPly / 2))
                    If (Not wallPartGraphy Is Nothing) AndAlso OverlayClass.IsOverGraphy1(CurGraphy, wallPartGraphy) Then
                        ' Every wall that overlaps the slab is registered in the dictionary and
                        ' the quad tree before its pieces are checked against holes. The girder
                        ' pass therefore sees the wall even if all of its pieces fall inside
                        ' holes.
                        Dim objWallPriority As New WallLineAndArea
                        objWallPriority.AreaObj = wallPartGraphy
                        objWallPriority.lineObj = wallMidLineObj
                        objWallPriority.ply = wallPly

                        dcWallLineAndArea.Add(index, objWallPriority)
                        qual.InsertObj(index, wallPartGraphy)
                        index += 1

                        Dim arrPart As CadLib.GraphicsBlock() = Nothing
                        ' GetOverGraphy returns the parts of the wall band that lie inside the
                        ' slab outline. Each part becomes its own record with the wall's id and
                        ' heights. A wall with no part moves on to the next element.
                        OverlayClass.GetOverGraphy(CadObj, CurGraphy, wallPartGraphy, arrPart)
                        If arrPart Is Nothing OrElse arrPart.Length = 0 Then Continue For

                        For Each objArrPart As CadLib.GraphicsBlock In arrPart

                            Dim objOverWall As New OverObjClass
                            If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                For Each obj As CadLib.GraphicsBlock In arrtmp
                                    If LayerObjectClass.IsFullContain(obj, objArrPart) Then
                                        isOverYd = True
                                    End If
                                Next
                            End If

                            If isOverYd Then
                                isOverYd = False
                            Else
                                objOverWall.obj = objArrPart
                                objOverWall.id = objWall.Id.IntegerValue
                                objOverWall.upHeight = wallUpHeight
                                objOverWall.downHeight = wallDownHeight

                                colAllOver.Add(objOverWall, Nothing, Nothing, Nothing) '修改 2013.11.9
                                GirderAndTWallObjParam.Add(objOverWall, Nothing, Nothing, Nothing)
                            End If
                        Next
                    End If
                Else
                    ' Non-Wall items get their heights from GetPoleAbsoluteUDHeight and their
                    ' outline as poles do. Unlike the pole pass, there is no area threshold or
                    ' overlap pre-check. Only the pieces that GetOverGraphy finds inside the slab
                    ' are stored.
                    Dim poleUpHeight As Integer = 0
                    Dim poleDownHeight As Integer = 0
                    GetPoleAbsoluteUDHeight(m_doc, objWall, poleUpHeight, poleDownHeight)

                    If IsCross(CInt(UpHeight), CInt(DownHeight), poleUpHeight, poleDownHeight, 0) Then
                        Dim objPoleGraphy As CadLib.GraphicsBlock = Nothing
                        GetComponentAreaGraphy(m_doc, m_app, objWall, objPoleGraphy)
                        If objPoleGraphy Is Nothing Then
                            objPoleGraphy = GetUpGraphy(m_doc, m_app, objWall)
                        End If
                        If Not objPoleGraphy Is Nothing Then
                            '与板相交图形
                            Dim arr As CadLib.GraphicsBlock() = Nothing
                            OverlayClass.GetOverGraphy(CadObj, CurGraphy, objPoleGraphy, arr)
                            If arr Is Nothing OrElse arr.Length = 0 Then Continue For
                            For Each objArr As CadLib.GraphicsBlock In arr
                                Dim objOverWall As New OverObjClass
                                If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                    For Each obj As CadLib.GraphicsBlock In arrtmp
                                        If LayerObjectClass.IsFullContain(obj, objArr) Then
                                            isOverYd = True
                                        End If
                                    Next
                                End If

                                If isOverYd Then
                                    isOverYd = False
                                Else
                                    objOverWall.obj = objArr
                                    objOverWall.id = objWall.Id.IntegerValue
                                    objOverWall.upHeight = poleUpHeight
                                    objOverWall.downHeight = poleDownHeight

                                    colAllOver.Add(objOverWall, Nothing, Nothing, Nothing) '修改 2013.11.9
                                    GirderAndTWallObjParam.Add(objOverWall, Nothing, Nothing, Nothing) '相交段
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If

        '梁
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
            For Each objGirder As Element In colCrossGirder

                '获取梁的绝对标高
                Dim girderUpHeight As Integer = 0
                Dim girderDownHeight As Integer = 0
                ' This call fills the bottom height before the top, the reverse of the order used
                ' by the other height getters here.
                GetQFAbsoluteUDHeight(m_doc, m_app, objGirder, girderDownHeight, girderUpHeight)
                ' The top is raised by 5 both for the height test and on every girder record
                ' stored below. A girder from 2400 to 3000 is tested and stored as 2400 to 3005.
                girderUpHeight += 5

                If IsCross(CInt(UpHeight), CInt(DownHeight), girderUpHeight, girderDownHeight, 0) Then '2016.5.7 是否相交

                    ' IsSlantedBoardSubstractGirder, given the slab, xs and the girder, decides
                    ' whether the girder is processed at all.
                    If IsSlantedBoardSubstractGirder(curEle, xs, objGirder) Then
                        '梁图形
                        Dim objGirderPartGraphy As CadLib.GraphicsBlock = Nothing
                        '当梁为一个区域完全延伸到下部的墙区域，当属于异形板，且当前区域被板遮盖过时，应当获取梁的中线
                        If Not colEndCrossGirder Is Nothing AndAlso colEndCrossGirder.Count > 0 AndAlso colEndCrossGirder.Contains(CStr(objGirder.Id.IntegerValue)) Then
                            Dim objGirderLine As CadLib.GraphicsBlock = GetMidLine(m_doc, m_app, objGirder)
                            objGirderPartGraphy = ConstructExtensionGirderAreaObj(objGirder, objGirderLine, colEndCrossGirder(CStr(objGirder.Id.IntegerValue)), Nothing)
                        Else
                            objGirderPartGraphy = ConstructGirderAreaObj(objGirder)
                        End If

                        If (Not objGirderPartGraphy Is Nothing) Then
                            Dim isCrossNearStartWall As Boolean = False
                            ' This lookup uses walls registered by the wall pass, so that pass
                            ' must run before this one. Only walls whose rectangle meets the
                            ' girder outline's MBR are fetched from qual. A hit needs both an area
                            ' overlap and IsAnGirder on the wall line, the thickness, the girder
                            ' mid line and the girder height. The first hit ends the search.
                            If dcWallLineAndArea.Count <> 0 Then
                                Dim height As Double = 0
                                Dim girderLine As CadLib.GraphicsBlock = GetMidLine(m_doc, m_app, objGirder)
                                ' The girder height comes back by reference and is rounded with
                                ' CInt before it is passed to IsAnGirder.
                                GetGriderHeight(m_doc, objGirder, Nothing, height, m_app)
                                For Each id As Integer In qual.GetIdListByMBR(objGirderPartGraphy.DblMbr)
                                    Dim objWall As WallLineAndArea = dcWallLineAndArea(id)
                                    If OverlayClass.IsOverGraphy1(objWall.AreaObj, objGirderPartGraphy) AndAlso IsAnGirder(objWall.lineObj, CInt(objWall.ply), girderLine, CInt(height)) Then
                                        isCrossNearStartWall = True
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Both branches cut the girder outline to the slab and apply the hole
                            ' check to each piece.
                            If OverlayClass.IsOverGraphy1(CurGraphy, objGirderPartGraphy) Then
                                ' With a wall hit, each piece enters colAllOver with id 0, which
                                ' the tally counts into GirderArea without any class lookup. A
                                ' second record carrying the girder id goes to the output only
                                ' when isDedGirder is set.
                                If isCrossNearStartWall Then
                                    '与板相交图形
                                    Dim objGirderArr As CadLib.GraphicsBlock() = Nothing
                                    OverlayClass.GetOverGraphy(CadObj, CurGraphy, objGirderPartGraphy, objGirderArr)
                                    ' A girder with no piece inside the slab moves straight on to
                                    ' the next girder.
                                    If objGirderArr Is Nothing OrElse objGirderArr.Length = 0 Then Continue For
                                    For Each objArr As CadLib.GraphicsBlock In objGirderArr
                                        '修改  2013.11.9 this
                                        Dim affiliatedObj As New OverObjClass 'ADD 2013.11.9
                                        If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                            For Each obj As CadLib.GraphicsBlock In arrtmp
                                                If LayerObjectClass.IsFullContain(obj, objArr) Then
                                                    isOverYd = True
                                                End If
                                            Next
                                        End If

                                        If isOverYd Then
                                            isOverYd = False
                                        Else
                                            affiliatedObj.obj = objArr
                                            affiliatedObj.id = 0
                                            affiliatedObj.upHeight = girderUpHeight
                                            affiliatedObj.downHeight = girderDownHeight

                                            colAllOver.Add(affiliatedObj, Nothing, Nothing, Nothing) '修改 2013.11.9

                                            '获取独立主要梁所包含的梁
                                            If isDedGirder Then

                                                Dim objArrPart As New OverObjClass
                                                If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                                    For Each obj As CadLib.GraphicsBlock In arrtmp
                                                        If LayerObjectClass.IsFullContain(obj, objArr) Then
                                                            isOverYd = True
                                                        End If
                                                    Next
                                                End If

                                                If isOverYd Then
                                                    isOverYd = False
                                                Else
                                                    objArrPart.obj = objArr
                                                    objArrPart.id = objGirder.Id.IntegerValue
                                                    objArrPart.upHeight = girderUpHeight
                                                    objArrPart.downHeight = girderDownHeight
                                                    GirderAndTWallObjParam.Add(objArrPart, Nothing, Nothing, Nothing)
                                                End If
                                            End If
                                        End If
                                    Next
                                Else
                                    '与板相交图形
                                    Dim objGirderArr As CadLib.GraphicsBlock() = Nothing
                                    OverlayClass.GetOverGraphy(CadObj, CurGraphy, objGirderPartGraphy, objGirderArr)
                                    ' Without a wall hit, each piece carries the girder id. The
                                    ' same record goes to colAllOver and, when isDedGirder is set,
                                    ' also to the output.
                                    If objGirderArr Is Nothing OrElse objGirderArr.Length = 0 Then Continue For
                                    For Each objArr As CadLib.GraphicsBlock In objGirderArr
                                        Dim objArrPart As New OverObjClass
                                        If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                                            For Each obj As CadLib.GraphicsBlock In arrtmp
                                                If LayerObjectClass.IsFullContain(obj, objArr) Then
                                                    isOverYd = True
                                                End If
                                            Next
                                        End If

                                        If isOverYd Then
                                            isOverYd = False
                                        Else
                                            objArrPart.obj = objArr
                                            objArrPart.id = objGirder.Id.IntegerValue
                                            objArrPart.upHeight = girderUpHeight
                                            objArrPart.downHeight = girderDownHeight

                                            colAllOver.Add(objArrPart, Nothing, Nothing, Nothing) '修改 2013.11.9

                                            If isDedGirder Then
                                                GirderAndTWallObjParam.Add(objArrPart, Nothing, Nothing, Nothing)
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

        ' JSJ and DG records arrive already built. They are passed through to both collections
        ' with no height, overlap or hole test.
        If Not colJSJParam Is Nothing AndAlso colJSJParam.Count <> 0 Then
            For Each objJSJ As OverObjClass In colJSJParam
                colAllOver.Add(objJSJ) '内存  修改 2013.11.9
                GirderAndTWallObjParam.Add(objJSJ, Nothing, Nothing, Nothing)
            Next
        End If

        If Not colDGParam Is Nothing AndAlso colDGParam.Count <> 0 Then
            For Each objDG As OverObjClass In colDGParam
                colAllOver.Add(objDG) '内存  修改 2013.11.9
                GirderAndTWallObjParam.Add(objDG, Nothing, Nothing, Nothing)
            Next
        End If

        '楼梯板  2013.12.3 建设为单独类别，不与其他构件绘制法不同，跟踪敲定获取上下标高的方法
        If Not colCrossLJY Is Nothing AndAlso colCrossLJY.Count <> 0 Then
            ' LJY heights are widened by 10 on each side, both for IsCross and on the stored
            ' record. For example, 3000 to 3200 is tested and stored as 2990 to 3210. LJY records
            ' go only to colAllOver, not to the output collection.
            For Each objLJY As Element In colCrossLJY
                Dim ljyUp As Double
                Dim ljyDown As Double
                LJYClass.GetLJYAbsoluteUDHeight(m_doc, objLJY, ljyUp, ljyDown)
                If IsCross(CInt(UpHeight), CInt(DownHeight), CInt(ljyUp + 10), CInt(ljyDown - 10), 0) Then
                    Dim ljyGraphy As CadLib.GraphicsBlock = Nothing
                    LJYClass.GetLJYAreaGraphy(m_doc, objLJY, ljyGraphy)
                    If Not ljyGraphy Is Nothing AndAlso OverlayClass.IsOverGraphy1(CurGraphy, ljyGraphy) Then

                        Dim objOverLJY As New OverObjClass
                        If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                            For Each obj As CadLib.GraphicsBlock In arrtmp
                                If LayerObjectClass.IsFullContain(obj, ljyGraphy) Then
                                    isOverYd = True
                                End If
                            Next
                        End If

                        If isOverYd Then
                            isOverYd = False
                        Else
                            objOverLJY.obj = ljyGraphy
                            objOverLJY.id = objLJY.Id.IntegerValue
                            objOverLJY.upHeight = ljyUp + 10
                            objOverLJY.downHeight = ljyDown - 10

                            colAllOver.Add(objOverLJY, Nothing, Nothing, Nothing) '修改 2013.11.9
                        End If
                    End If
                End If
            Next
        End If

        '边坡  2013.12.3 只处理单个实体 没有合并处理 方案最初 将边坡合并与板相同，均合并后直接获取位置，选择
        If Not colCrossSlabEdge Is Nothing AndAlso colCrossSlabEdge.Count <> 0 Then
            For Each objLJY As Element In colCrossSlabEdge
                Dim ljyUp As Double
                Dim ljyDown As Double
                LJYClass.GetLJYAbsoluteUDHeight(m_doc, objLJY, ljyUp, ljyDown)
                ' Slab edges use the same widened test. An edge whose bottom lies above the slab
                ' bottom is still skipped even if it overlaps: with slab bottom 3000, an edge from
                ' 3050 to 3300 is dropped. Like LJY records, these go only to colAllOver.
                If IsCross(CInt(UpHeight), CInt(DownHeight), CInt(ljyUp + 10), CInt(ljyDown - 10), 0) Then
                    If ljyDown > DownHeight Then Continue For
                    Dim ljyGraphy As CadLib.GraphicsBlock = Nothing
                    LJYClass.GetLJYAreaGraphy(m_doc, objLJY, ljyGraphy)
                    If Not ljyGraphy Is Nothing AndAlso OverlayClass.IsOverGraphy1(CurGraphy, ljyGraphy) Then

                        Dim objOverLJY As New OverObjClass
                        If (Not arrtmp Is Nothing) AndAlso arrtmp.Length > 0 Then
                            For Each obj As CadLib.GraphicsBlock In arrtmp
                                If LayerObjectClass.IsFullContain(obj, ljyGraphy) Then
                                    isOverYd = True
                                End If
                            Next
                        End If

                        If isOverYd Then
                            isOverYd = False
                        Else
                            objOverLJY.obj = ljyGraphy
                            objOverLJY.id = objLJY.Id.IntegerValue
                            objOverLJY.upHeight = ljyUp + 10
                            objOverLJY.downHeight = ljyDown - 10

                            colAllOver.Add(objOverLJY, Nothing, Nothing, Nothing) '修改 2013.11.9
                        End If
                    End If
                End If
            Next
        End If

        ' Without any candidate from the inputs there is nothing to tally. objPoleParam alone
        ' cannot keep the sub going, because it is added only after this check.
        If colAllOver.Count = 0 Then Exit Sub

        ' objPoleParam records are added to colAllOver only, never to GirderAndTWallObjParam.
        If Not objPoleParam Is Nothing AndAlso objPoleParam.Count > 0 Then '2016.1.25 柱的相交情况
            For Each objpp As OverObjClass In objPoleParam
                colAllOver.Add(objpp)
            Next
        End If

        '获取与当前板及当前高度相交图形
        Dim colIntersect As Collection = Nothing
        ' GetOverObjWithoutRepeat takes the slab record, the five group collections and all
        ' candidates, and returns through colIntersect the pieces that the tally sums. If
        ' colIntersect comes back Nothing or empty, every total stays zero.
        GetOverObjWithoutRepeat(objOverBoardCurrent, ColGirderGroup, ColHJDGroup, ColTWallGroup, ColJSJJLDGroup, ColDGJLDGroup, colAllOver, colIntersect)

        '统计
        Dim colJSJ As New Collection '架梁筋
        Dim colHJD As New Collection 'HJD洞口
        If Not colIntersect Is Nothing AndAlso colIntersect.Count > 0 Then
            Dim Count As Integer = colIntersect.Count
            For i As Integer = 1 To Count
                Dim objOverGraphyData As OverObjClass = colIntersect(i)
                ' A piece is skipped when its span does not include the slab bottom, using the
                ' same 0.00001 tolerance as the wall pass. A piece whose id is DBNull is also
                ' skipped.
                If IsDBNull(objOverGraphyData.id) OrElse objOverGraphyData.downHeight - DownHeight > 0.00001 OrElse DownHeight - objOverGraphyData.upHeight > 0.00001 Then Continue For
                '获取相交物体的类型
                If objOverGraphyData.id = 0 Then '非构件
                    ' Id 0 marks the pieces cut from girders that met a wall, so their area goes
                    ' straight into GirderArea.
                    GirderArea = GirderArea + objOverGraphyData.obj.CalcArea
                Else
                    ' The class name is looked up from the element with this id. The branches are
                    ' tested in order and only the first match adds the area. A name that matches
                    ' no branch adds nothing, but the id is still recorded below.
                    Dim constructionName As String = GetComponentClassName(m_doc.GetElement(New ElementId(objOverGraphyData.id)), m_doc,
                                    StringStore.StringTable.GetString(4326))
                    ' The four wall-group names add to poleArea, not to TWallArea.
                    If constructionName = StringStore.StringTable.GetString(6850) OrElse constructionName = StringStore.StringTable.GetString(3334) OrElse constructionName = StringStore.StringTable.GetString(6860) OrElse constructionName = StringStore.StringTable.GetString(6868) Then
                        '墙
                        poleArea = poleArea + objOverGraphyData.obj.CalcArea
                    ElseIf TypeOf (m_doc.GetElement(New ElementId(objOverGraphyData.id))) Is SlabEdge Then
                        If constructionName Is Nothing OrElse constructionName.Length = 0 Then
                            Continue For
                        End If

                        '边坡
                        SlabEdgeArea = SlabEdgeArea + objOverGraphyData.obj.CalcArea
                    ElseIf constructionName = StringStore.StringTable.GetString(6798) OrElse constructionName = StringStore.StringTable.GetString(3206) OrElse
                        constructionName = StringStore.StringTable.GetString(6780) OrElse constructionName = StringStore.StringTable.GetString(6788) Then '吊钩',吊钩 加强点 预制板吊环，预制墙吊环
                        '梁
                        GirderArea = GirderArea + objOverGraphyData.obj.CalcArea
                    ElseIf constructionName = StringStore.StringTable.GetString(4468) OrElse constructionName = StringStore.StringTable.GetString(4478) Then '架梁筋|下架梁筋
                        '墙筋
                        TWallArea = TWallArea + objOverGraphyData.obj.CalcArea
                    ElseIf constructionName = StringStore.StringTable.GetString(2254) Then '预制墙上的洞口
                        '洞口
                        hjdArea = hjdArea + objOverGraphyData.obj.CalcArea
                    ElseIf constructionName = StringStore.StringTable.GetString(11770) Then '柱吊梁
                        LJYArea = LJYArea + objOverGraphyData.obj.CalcArea
                    ElseIf constructionName = StringStore.StringTable.GetString(2164) Then '架立筋
                        JSJArea = JSJArea + objOverGraphyData.obj.CalcArea
                        ' JSJ outlines are kept so that outlines lying inside them can be taken
                        ' off JSJArea after the tally.
                        colJSJ.Add(objOverGraphyData.obj)
                    ElseIf constructionName = StringStore.StringTable.GetString(3796) Then '柱帽
                        ' Pieces of this class add to no total. They are only collected for the
                        ' subtraction at the end.
                        colHJD.Add(objOverGraphyData.obj)
                    ElseIf constructionName = StringStore.StringTable.GetString(2286) Then '吊筋
                        DGArea = DGArea + objOverGraphyData.obj.CalcArea
                    ElseIf constructionName = StringStore.StringTable.GetString(11722) Then '预制柱梁
                        yzlArea = yzlArea + objOverGraphyData.obj.CalcArea
                    ElseIf constructionName = StringStore.StringTable.GetString(11732) OrElse constructionName = StringStore.StringTable.GetString(11744) Then '预制墙墩
                        yzqarea = yzqarea + objOverGraphyData.obj.CalcArea                                           '2016.7.22
                    ElseIf constructionName = StringStore.StringTable.GetString(11756) Then '预制墙迪
                        yzneqArea = yzneqArea + objOverGraphyData.obj.CalcArea
                    ElseIf constructionName = StringStore.StringTable.GetString(11688) Then '预制神仙针
                        yzbArea = yzbArea + objOverGraphyData.obj.CalcArea
                    ElseIf constructionName = StringStore.StringTable.GetString(11712) Then '预制神仙针
                        yzzArea = yzzArea + objOverGraphyData.obj.CalcArea
                    End If
                    ' col3DCheckId gets each counted element id once, keyed by its string form. It
                    ' is never created here, so the caller must pass an existing collection.
                    If col3DCheckId.Contains(objOverGraphyData.id.ToString) = False Then
                        col3DCheckId.Add(objOverGraphyData.id, objOverGraphyData.id.ToString)
                    End If
                End If
            Next
        End If

        ' Every collected outline is compared with every JSJ outline, so an outline inside two JSJ
        ' outlines is subtracted twice. For example, JSJ pieces totalling 50 with one inside
        ' outline of area 8 leave JSJArea at 42.
        For Each objSingleHjd As CadLib.GraphicsBlock In colHJD
            For Each objJsj As CadLib.GraphicsBlock In colJSJ
                If LayerObjectClass.IsFullContain(objJsj, objSingleHjd) Then
                    JSJArea = JSJArea - objSingleHjd.CalcArea
                End If
            Next
        Next
    End Sub
End Class
