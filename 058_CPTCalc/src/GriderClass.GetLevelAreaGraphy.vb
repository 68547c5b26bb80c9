' Gathers, for one girder, level areas: outlines with absolute top and bottom heights in
' millimetres, each tied to a Revit element. Elements in colCrossFloor are kept only if they pass
' a scale-factor check, overlap the girder's height band and overlap its area outline in plan.
' Entries in colTYTGParam, colParallelGirderParam and poleWallGirderAreaParam are already built
' OverObjClass items and are copied over. Hole outlines of accepted boards go to the ByRef
' collection. The method reads the fields m_doc, m_app, curEle and CurGraphy, so these must
' describe the current girder before the call.
Imports DevExpress.XtraEditors
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports CptLib
Imports System.Linq
Imports CadLib.FuncLib
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Partial Public Class GriderClass
    Inherits BaseGraphy

#Region "获取横平竖直的梁、墙的边界线"
    ''' <summary>
    ''' 获取横梁板竖墙洞口边界线
    ''' </summary>
    ''' <param name="girder"></param>
    ''' <param name="xs"></param>
    ''' <param name="areaGraphy"></param>
    ''' <param name="poleWallGirderAreaParam"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <param name="colFloorHoleLevelGraphy"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLevelAreaGraphy(girder As Element, xs As Double,
                                        areaGraphy As GraphicsBlock,
                                        poleWallGirderAreaParam As Collection,
                                        colCrossFloor As Collection,
                                        colParallelGirderParam As Collection,
                                        colTYTGParam As Collection,
                                        ByRef colFloorHoleLevelGraphy As Collection) As Collection
        Dim colLevelAreaGraphy As New Collection
        ' Returns the empty collection when colCrossFloor, colTYTGParam and colParallelGirderParam
        ' are all empty or Nothing, whatever poleWallGirderAreaParam holds, and leaves
        ' colFloorHoleLevelGraphy as the caller passed it.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colTYTGParam Is Nothing OrElse colTYTGParam.Count = 0) AndAlso (colParallelGirderParam Is Nothing OrElse colParallelGirderParam.Count = 0) Then Return colLevelAreaGraphy
        ' Past the early return the hole collection is replaced by a fresh one, so anything the
        ' caller put in it is discarded.
        colFloorHoleLevelGraphy = New Collection

        Dim GTopAbsH As Double = 0
        Dim GDownAbsH As Double = 0

        ' Fills GDownAbsH and GTopAbsH with the girder's absolute bottom and top heights, which
        ' the IsCross test below compares against.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, GDownAbsH, GTopAbsH)

        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each ele As Element In colCrossFloor
                ' Family instances keep factor 1; other elements take their board factor from
                ' BoardClass.GetBoardXS.
                Dim curDlXS As Double = 1
                If TypeOf ele Is FamilyInstance = False Then
                    curDlXS = BoardClass.GetBoardXS(ele.Document, m_app, ele, False)
                End If
                ' Example: xs 1.2 with curDlXS 1 is skipped; xs 1 accepts any board factor, and xs
                ' 1.2 with curDlXS 1.5 goes on.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(curDlXS - 1) < 0.0001 Then
                    '不相同比例的板跳过
                    Continue For
                End If
                ' Heights are whole millimetres; a Double assigned to these is rounded to the
                ' nearest integer.
                Dim Abs_TopHight As Integer = 0 '获取楼板的最高点
                Dim Abs_DownHight As Integer = 0 '获取楼板底的最低点
                ' With factor 1 the stored board heights are used; otherwise the heights are
                ' computed from the board's bottom face at the girder's midpoint.
                If Math.Abs(curDlXS - 1) < 0.0001 Then
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ele, Abs_TopHight, Abs_DownHight)
                Else
                    ' Scaled boards are only considered when their solid intersects curEle.
                    If Intersect.IsSolidIntersect(curEle, ele) = False Then
                        Continue For
                    End If
                    Dim pFace As PlanarFace = Nothing
                    If TypeOf ele Is Floor OrElse TypeOf ele Is Ceiling OrElse TypeOf ele Is FootPrintRoof OrElse TypeOf ele Is ExtrusionRoof Then
                        pFace = CalcGeometry3D.GetHostObjectBottomFace(ele)
                    Else
                        CalcGeometry3D.GetBottomCurveArray(ele.Document, m_app, ele, False, pFace)
                    End If
                    If pFace Is Nothing Then Continue For

                    Dim begP As PointDouble
                    Dim EndP As PointDouble
                    CurGraphy.GetBegEndPoint(begP, EndP)
                    Dim curPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, ele)
                    ' Midpoint of CurGraphy, converted from millimetres to feet, Revit's internal
                    ' length unit.
                    Dim midX As Double = (begP.X + EndP.X) / 2 / 304.8
                    Dim midY As Double = (begP.Y + EndP.Y) / 2 / 304.8
                    ' Solves the bottom plane n·(P−O)=0 for Z at the midpoint, then converts back
                    ' to millimetres. Example: origin Z 10 ft at X=Y=0, normal (0, 0.6, 0.8),
                    ' midpoint Y 2 ft: Z = 10 − 0.6×2/0.8 = 8.5 ft, i.e. 2590.8 mm, stored as
                    ' 2591.
                    Abs_DownHight = (pFace.Origin.Z - (pFace.FaceNormal.X * (midX - pFace.Origin.X) + pFace.FaceNormal.Y * (midY - pFace.Origin.Y)) / pFace.FaceNormal.Z) * 304.8
                    ' Thickness is scaled by the board factor, e.g. 120 mm at 1.5 puts the top 180
                    ' mm above the bottom.
                    Abs_TopHight = Abs_DownHight + curPly * curDlXS
                End If
                Dim l As Integer = CInt(GTopAbsH)
                Dim d As Integer = CInt(GDownAbsH)
                Dim xn_index As Integer = 0
                ' Boards whose height band fails BaseGraphy.IsCross against the girder's band are
                ' skipped.
                If BaseGraphy.IsCross(l, d, Abs_TopHight, Abs_DownHight, xn_index) = False Then
                    Continue For
                End If
                Dim colGraphyRevision As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(ele)
                If colGraphyRevision Is Nothing Then Continue For
                ' A board is kept only if its bottom outline overlaps the girder's area outline;
                ' only then are its holes examined.
                If OverlayClass.IsOverGraphy1(areaGraphy, colGraphyRevision) Then
                    Dim levelGraphy As New LevelAreaGraphy
                    levelGraphy.areaGraphy = colGraphyRevision
                    levelGraphy.upheight = Abs_TopHight
                    levelGraphy.downheight = Abs_DownHight
                    levelGraphy.elem = ele
                    colLevelAreaGraphy.Add(levelGraphy)
                    Dim colHoleObj As Collection = GetHoleObj(m_doc, m_app, ele)
                    If colHoleObj IsNot Nothing AndAlso colHoleObj.Count > 0 Then
                        For Each girdObj As GraphicsBlock In colHoleObj
                            ' Each hole outline that also overlaps the girder is recorded with the
                            ' board's own heights and element.
                            If OverlayClass.IsOverGraphy1(areaGraphy, girdObj) Then
                                Dim curGraphy1 As New LevelAreaGraphy
                                curGraphy1.areaGraphy = girdObj
                                curGraphy1.upheight = Abs_TopHight
                                curGraphy1.downheight = Abs_DownHight
                                curGraphy1.elem = ele
                                colFloorHoleLevelGraphy.Add(curGraphy1)
                            End If
                        Next
                    End If
                End If
            Next
        End If

        '获取梁跨板洞口边界线
        If colTYTGParam IsNot Nothing AndAlso colTYTGParam.Count > 0 Then
            ' colTYTGParam entries are taken without filtering, with the element looked up by id.
            For Each girdParam As OverObjClass In colTYTGParam
                Dim levelGraphy As New LevelAreaGraphy
                levelGraphy.areaGraphy = girdParam.obj
                levelGraphy.upheight = girdParam.upHeight
                levelGraphy.downheight = girdParam.downHeight
                levelGraphy.elem = m_doc.GetElement(New ElementId(girdParam.id))
                colLevelAreaGraphy.Add(levelGraphy)
            Next
        End If

        If colParallelGirderParam IsNot Nothing AndAlso colParallelGirderParam.Count > 0 Then
            For Each girdParam As OverObjClass In colParallelGirderParam
                ' Entries without an outline or with an id of 0 or DBNull are skipped.
                If girdParam.obj Is Nothing OrElse IsDBNull(girdParam.id) OrElse girdParam.id = 0 Then Continue For
                ' Only parallel girders whose id is lower than curEle's id are taken, so when two
                ' girders list each other, only the higher-id one records the other.
                If girdParam.id >= curEle.Id.IntegerValue Then Continue For
                Dim levelGraphy As New LevelAreaGraphy
                levelGraphy.areaGraphy = girdParam.obj
                levelGraphy.upheight = girdParam.upHeight
                levelGraphy.downheight = girdParam.downHeight
                levelGraphy.elem = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(girdParam.id))
                colLevelAreaGraphy.Add(levelGraphy)
            Next
        End If

        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            ' Pole, wall and girder entries are copied as they are, with no height or overlap
            ' check here.
            For Each girdParam As OverObjClass In poleWallGirderAreaParam
                Dim levelGraphy As New LevelAreaGraphy
                levelGraphy.areaGraphy = girdParam.obj
                levelGraphy.upheight = girdParam.upHeight
                levelGraphy.downheight = girdParam.downHeight
                levelGraphy.elem = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(girdParam.id))
                colLevelAreaGraphy.Add(levelGraphy)
            Next
        End If
        ' Entries come in this order: boards, colTYTGParam, parallel girders, then
        ' poleWallGirderAreaParam.
        Return colLevelAreaGraphy
    End Function
#End Region
End Class
