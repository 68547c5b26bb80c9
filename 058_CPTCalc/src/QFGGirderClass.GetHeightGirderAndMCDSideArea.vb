' Picks one girder out of a set by comparing heights, and measures the side area where MCD
' elements meet a girder's walls, either from 2D outline graphics or from Revit solids. The height
' helpers call GetGriderHeight for each candidate, so the down height decides first and the up
' height only breaks ties. The graphic version of GetMCDSideArea uses instance state (m_doc,
' m_app, CurGraphy) and builds a depth from rectangle area over overlap length. It multiplies that
' depth by the overlap height with the girder, then adds edge length times overlap height for
' column-type pieces found on the girder's side lines. The solid version sums planar MCD faces
' tested against an intersection solid, and GetSideFaceCheckContent records a face collection as a
' 3D check item on a CalcResult.
Imports CptLib
Imports Autodesk.Revit.DB
Imports GraphicsMathLib
Imports ElevationLib
Imports CadLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' VB Collection is 1-based, so Item(1) seeds the search and an empty collection fails at once.
    ''' The strict &gt; in the loop keeps the earliest of several girders that share the largest
    ''' down height. Heights are re-read from GetGriderHeight on every pass rather than cached.
    ''' </summary>
    Private Function GetMaxHeightGirder(ByVal colGirder As Collection) As Element
        Dim tempGirder As Element = colGirder.Item(1)
        Dim curHeight As Integer = 0
        Dim curUHeight As Integer = 0
        GetGriderHeight(m_doc, colGirder.Item(1), curHeight, curUHeight, m_app)

        For i = 2 To colGirder.Count
            Dim tempDHeight As Integer = 0
            Dim tempUHeight As Integer = 0
            GetGriderHeight(m_doc, colGirder.Item(i), tempDHeight, tempUHeight, m_app)
            If tempDHeight > curHeight Then
                tempGirder = colGirder.Item(i)
                curHeight = tempDHeight
                curUHeight = tempUHeight
            End If
        Next

        ' Gathers every other girder whose down height ties the current pick; the Id test leaves
        ' the pick itself out, so an empty result means the pick is the only one at that height.
        Dim colEqualHeightGirder As Collection
        colEqualHeightGirder = New Collection
        For Each curEl As Element In colGirder
            If curEl.Id <> tempGirder.Id Then
                Dim tempDHeight As Integer = 0
                Dim tempUHeight As Integer = 0
                GetGriderHeight(m_doc, curEl, tempDHeight, tempUHeight, m_app)
                If tempDHeight = curHeight Then
                    colEqualHeightGirder.Add(curEl)
                End If
            End If
        Next

        If colEqualHeightGirder.Count = 0 Then
            Return tempGirder
        Else
            For Each curGirder As Element In colEqualHeightGirder
                Dim tempDHeight As Integer = 0
                Dim tempUHeight As Integer = 0
                GetGriderHeight(m_doc, curGirder, tempDHeight, tempUHeight, m_app)
                ' curUHeight follows the current pick in this loop, so the tied girder with the
                ' greatest up height wins.
                If tempUHeight > curUHeight Then
                    tempGirder = curGirder
                    curUHeight = tempUHeight
                End If
            Next
            Return tempGirder
        End If

    End Function

    ''' <summary>
    ''' Unlike the tie search in GetMaxHeightGirder, nothing is excluded here, so any girder in
    ''' endGirder whose down height equals curGirderHeight is returned, including the one the height
    ''' came from; empty input gives an empty collection.
    ''' </summary>
    Private Function GetEqualHeightGirder(ByVal curGirderHeight As Integer, ByVal endGirder As Collection) As Collection
        Dim colEqualHeightGirder As Collection = New Collection
        For Each curEl As Element In endGirder
            Dim tempDHeight As Integer = 0
            Dim tempUHeight As Integer = 0
            GetGriderHeight(m_doc, curEl, tempDHeight, tempUHeight, m_app)
            If tempDHeight = curGirderHeight Then
                colEqualHeightGirder.Add(curEl)
            End If
        Next
        Return colEqualHeightGirder
    End Function
    ''' <summary>
    '''  获取明柱柱墙侧面面积
    ''' </summary>
    ''' <param name="curGirder"></param>
    ''' <param name="colCrossMCD"></param>
    ''' <param name="poleAreaGraphyParam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMCDSideArea(ByVal curGirder As Element, ByVal colCrossMCD As Collection, ByVal poleAreaGraphyParam As Collection) As Double
        Dim sideArea As Double = 0
        ' Nothing or an empty MCD collection returns 0 before any wall lines are built.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Return sideArea
        '不平行于中心线的柱墙侧面墙线
        Dim noParallelCenterLineGs() As GraphicsBlock = GetWallSideNotParallelMidLine(curGirder, False)
        '平行于中心线的柱墙侧面墙线
        Dim parallelCenterLineGs() As GraphicsBlock = GetWallSideParallelMidLine(curGirder, False)
        ' At least two non-parallel side lines are needed; the first one later supplies the length
        ' used for the mid rectangle.
        If noParallelCenterLineGs Is Nothing OrElse noParallelCenterLineGs.Length <= 1 Then Return sideArea

        '如果有孔洞，则排除一部分墙线
        Dim exWallGraphy As New Collection
        ' A non-parallel side line is dropped when it overlaps any object in poleAreaGraphyParam;
        ' with no such objects every line is kept.
        If poleAreaGraphyParam IsNot Nothing AndAlso poleAreaGraphyParam.Count <> 0 Then
            For Each curG As GraphicsBlock In noParallelCenterLineGs
                Dim isIn As Boolean = False
                For Each overObj As OverObjClass In poleAreaGraphyParam
                    If OverlayClass.IsOverGraphy(curG, overObj.obj) Then
                        isIn = True
                        Exit For
                    End If
                Next
                If isIn = False Then
                    exWallGraphy.Add(curG)
                End If
            Next
        Else
            For Each curG As GraphicsBlock In noParallelCenterLineGs
                exWallGraphy.Add(curG)
            Next
        End If

        If exWallGraphy.Count = 0 Then Return sideArea

        Dim gUpHeight As Double = 0
        Dim gDownHeight As Double = 0
        ' The girder's absolute down and up heights are what each MCD's height range is compared
        ' with, here and again for the sorted edge pieces below.
        GetQFAbsoluteUDHeight(m_doc, m_app, curGirder, gDownHeight, gUpHeight)
        '遍历所有明柱
        For Each curMCD As Element In colCrossMCD
            '明柱分类	CPT_Column	CPT_Group-Building Column-FB	CPT_Group-Entrance Steps-FB	CPT_Group-Steps-FB	CPT_Group-Stoop-FB
            Dim mcdClassName As String = GetComponentClassName(curMCD, m_doc)
            ' Only these three class names contribute; any other MCD adds nothing.
            If mcdClassName = CptLibClass.T_Column Or mcdClassName = CptLibClass.T_BuildingColumn Or mcdClassName = CptLibClass.T_Steps Then
                Dim hostWallPly As Integer = 0
                Dim mcdHostWall As Element = Nothing
                If TypeOf curMCD Is FamilyInstance Then
                    mcdHostWall = CType(curMCD, FamilyInstance).Host
                ElseIf TypeOf curMCD Is Opening Then
                    mcdHostWall = CType(curMCD, Opening).Host
                End If
                ' Wall thickness comes from the host, so an MCD without a host, or one that is
                ' neither a FamilyInstance nor an Opening, is skipped.
                If mcdHostWall IsNot Nothing Then
                    hostWallPly = GetWallPlyByType(m_doc, mcdHostWall)
                    '先确定：标高相交
                    Dim mcdUpHeight As Double = Nothing
                    Dim mcdDownHeight As Double = Nothing
                    GetMCDRealUDHeight(m_doc, curMCD, mcdUpHeight, mcdDownHeight)
                    Dim crossHeight As Double = 0
                    ' IsCross fills crossHeight, which is the height later multiplied into the
                    ' rectangle-based area; MCDs for which it returns False are skipped.
                    If IsCross(gUpHeight, gDownHeight, mcdUpHeight, mcdDownHeight, crossHeight) Then
                        Dim dw As GraphicsBlock = Nothing
                        If TypeOf curMCD Is Opening Then
                            dw = BaseGraphy.ConstructHoleLocation(m_doc, curMCD)
                        Else
                            dw = BaseGraphy.ConstructDoorWindowLocation(m_doc, curMCD)
                        End If
                        '再确定：MCD与杆件平行
                        If dw Is Nothing OrElse LayerObjectClass.IsParallelObj(CurGraphy, dw) = False Then Continue For

                        '分段计算 
                        Dim mcdLen As Double = 0
                        mcdLen = noParallelCenterLineGs(0).CalcLen()
                        '在MCD处作一面向墙内的矩形
                        Dim dw_rec As GraphicsBlock = BaseGraphy.GetAreaObj(dw, CInt(hostWallPly / 2))
                        If dw_rec Is Nothing Then Continue For
                        '取墙长的一半，作中垂线与Area相交
                        Dim centerLineMidP As GraphicsBlock = BaseGraphy.GetAreaObj(CurGraphy, CInt(mcdLen / 2))
                        Dim allInterRecs() As GraphicsBlock = Nothing
                        Dim inter2NoParaLines() As GraphicsBlock = Nothing
                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, centerLineMidP, dw_rec, allInterRecs)
                        Dim tempLen As Double = 0
                        Dim tempArea As Double = 0
                        '计算矩形面积
                        If parallelCenterLineGs IsNot Nothing Then
                            ' tempLen takes the overlap length from the first parallel line whose
                            ' overlap with dw_rec yields segments; the tempLen = 0 guard stops
                            ' later lines from adding more. When a line's lookup returns Nothing,
                            ' the girder graphic itself is tried instead.
                            For Each curPG As GraphicsBlock In parallelCenterLineGs
                                Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curPG, dw_rec, inter2NoParaLines)
                                If inter2NoParaLines Is Nothing Then Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, dw_rec, inter2NoParaLines)
                                If inter2NoParaLines IsNot Nothing AndAlso tempLen = 0 Then
                                    For Each curNPG As GraphicsBlock In inter2NoParaLines
                                        tempLen = tempLen + curNPG.CalcLen()
                                    Next
                                End If
                            Next
                        End If
                        If allInterRecs IsNot Nothing Then
                            For Each curG As GraphicsBlock In allInterRecs
                                tempArea = tempArea + curG.CalcArea()
                            Next
                        End If
                        ' Area over length gives a depth; for example tempArea 2000 and tempLen
                        ' 100 give 20, and crossHeight 3000 then adds 60000.
                        If tempLen > 0 AndAlso tempArea > 0 AndAlso crossHeight > 0 Then
                            '判断边长与dw相同是windows
                            If Math.Abs(tempLen - dw.CalcLen()) < 0.01 Then
                                sideArea = sideArea + tempArea / tempLen * crossHeight * 2
                            Else
                                sideArea = sideArea + tempArea / tempLen * crossHeight
                            End If
                        End If
                        '在杆件附近遍历柱子和墙的边缘面积和高度值，如果相交，则累加
                        Dim tempAreaParams As Collection = New Collection
                        '杆件附近立墙、立柱、地下室外墙域边
                        If poleAreaGraphyParam IsNot Nothing AndAlso poleAreaGraphyParam.Count <> 0 Then
                            ' The pole objects are copied with priority 1 so they can be ordered
                            ' together with this MCD's own edge pieces, which get priority 2.
                            For Each curOverObj As OverObjClass In poleAreaGraphyParam
                                Dim overObj As New OverObjClass
                                With overObj
                                    .obj = curOverObj.obj
                                    .upHeight = curOverObj.upHeight
                                    .downHeight = curOverObj.downHeight
                                    .id = curOverObj.id
                                    .priority = 1
                                End With
                                Call tempAreaParams.Add(overObj)
                            Next
                        End If
                        '柱域边
                        For Each curEx As GraphicsBlock In exWallGraphy
                            Dim inter2() As GraphicsBlock = Nothing
                            Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curEx, dw_rec, inter2)
                            If inter2 IsNot Nothing Then
                                '添加域边面积和高度
                                For Each curG3 As GraphicsBlock In inter2
                                    Dim overObj As New OverObjClass
                                    With overObj
                                        .obj = curG3
                                        .upHeight = mcdUpHeight
                                        .downHeight = mcdDownHeight
                                        .id = curMCD.Id.IntegerValue
                                        .priority = 2
                                    End With
                                    Call tempAreaParams.Add(overObj)
                                Next
                            End If
                        Next
                        '对域边按高度排序
                        Dim orderOverAreaObjs As Collection = OrderAreaGraphysByElevation1(tempAreaParams)

                        For Each curAreaG In exWallGraphy
                            If orderOverAreaObjs Is Nothing Then Continue For
                            For Each curOverAreaObjs As Collection In orderOverAreaObjs
                                If curOverAreaObjs.Count = 0 Then Continue For
                                Dim unionObjs As Collection = Nothing
                                GetOrderObjParamWithoutRepeat(curAreaG, curOverAreaObjs, unionObjs)
                                If unionObjs Is Nothing OrElse unionObjs.Count <= 0 Then Continue For
                                For Each curOverAreaObj As OverObjClass In unionObjs
                                    ' An id of 0 cannot be resolved to an element and is skipped.
                                    If curOverAreaObj.id = 0 Then Continue For
                                    Dim tempEl As Element = m_doc.GetElement(New ElementId(curOverAreaObj.id))
                                    Dim tempMCDClassName As String = GetComponentClassName(tempEl, m_doc)
                                    Dim tempPly As Integer = 0
                                    ' Here the overlap height lands in an Integer, and edge length
                                    ' times that height is added on top of the rectangle-based
                                    ' value, but only for pieces whose element has one of the
                                    ' three MCD class names.
                                    If IsCross(gUpHeight, gDownHeight, curOverAreaObj.upHeight, curOverAreaObj.downHeight, tempPly) Then
                                        If tempMCDClassName = CptLibClass.T_Column Or tempMCDClassName = CptLibClass.T_BuildingColumn Or tempMCDClassName = CptLibClass.T_Steps Then
                                            sideArea = sideArea + curOverAreaObj.obj.CalcLen() * tempPly
                                        End If
                                    End If
                                Next
                            Next

                        Next

                    End If
                End If
            End If
        Next

        ' The total over all qualifying MCDs; 0 when none pass the host, height, parallel and
        ' rectangle checks.
        Return sideArea

    End Function

    ''' <summary>
    ''' 获取明柱柱墙侧面面积
    ''' </summary>
    ''' <param name="solid"></param>
    ''' <param name="colCrossMCD"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMCDSideArea(ByVal solid As Autodesk.Revit.DB.Solid, ByVal colCrossMCD As Collection) As Double
        ' Solid-based variant: no wall lines are used, only each MCD's solid compared against the
        ' given solid.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Return 0
        Dim sideArea As Double = 0
        For Each curMcd As Element In colCrossMCD
            Dim mcdIsInWholeWall As Boolean = False
            ' An MCD for which GetMCDSolid returns Nothing adds nothing.
            Dim mcdSolid As Solid = GetMCDSolid(curMcd, mcdIsInWholeWall)
            If mcdSolid Is Nothing Then Continue For
            Dim interSolid As Solid = Intersect.GetIntersectSolid(solid, mcdSolid)
            ' Without an intersection, the whole input solid becomes the reference for the face
            ' test.
            If interSolid Is Nothing Then interSolid = solid
            ' Only planar faces of the MCD solid are considered, and the summed Face.Area values
            ' are in Revit internal units.
            Dim planarFs = From curFace In mcdSolid.Faces.OfType(Of PlanarFace)()
                           Where IsTrulyPlanarParallelFace(curFace, interSolid)
                           Select curFace.Area
            sideArea = sideArea + planarFs.Sum()
        Next
        Return sideArea
    End Function

    ''' <summary>
    ''' 获取墙侧面检查项
    ''' </summary>
    ''' <param name="isAddDT"></param>
    ''' <param name="dtFaces"></param>
    Public Sub GetSideFaceCheckContent(ByVal isAddDT As Boolean, ByVal dtFaces As Collection, ByRef calcResult As CalcResult)
        ' Nothing is created or added when isAddDT is False.
        If isAddDT = False Then Exit Sub
        If isAddDT = True Then
            ' The collection is created only once, so repeated calls append further check items to
            ' the same list.
            If calcResult.col3DCheckAddContent Is Nothing Then
                calcResult.col3DCheckAddContent = New Collection
            End If
            Dim colAddContent As New Collection
            Dim checkObj As New CheckContent
            checkObj.name = "墙空腔内侧体系"
            ' The caller's dtFaces collection is stored as is, so later changes to it show in the
            ' check item.
            checkObj.obj = dtFaces
            calcResult.col3DCheckAddContent.Add(checkObj)
        End If
    End Sub
End Class
