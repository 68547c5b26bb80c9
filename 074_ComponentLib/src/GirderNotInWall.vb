' Finds, for one floor, walls on the decoration paper whose bounding rectangle contains a beam
' that is not held within the wall, and adds one CheckText per such wall. Check resolves the
' floor's axis, decoration and beam paper ids and initialises Axisobj for axis labels. It then
' converts the wall and beam layer constants into real layer numbers, which it stores in the
' public fields. GetGirderNotInWall walks every wall fid, and GirderIsInWall returns True as soon
' as one beam in that wall's rectangle fails the containment tests. The private methods read the
' fields rather than taking parameters, so they are valid only after Check has set them.
Imports Func
Imports CadLib

''' <summary>
''' 检测梁是否超过墙
''' </summary>
''' <remarks></remarks>
Public Class GirderNotInWall

    Inherits ComponentLib.NoNeedDecorate

    '梁实际图层
    Public RealQCNO As Integer
    ''' <summary>
    ''' These are rewritten on every Check call, so one instance can be reused across floors.
    ''' </summary>
    Public RealQFCNO As Integer
    Public RealLCNO As Integer
    Public RealLCNO1 As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' CadObj must be assigned before this is called. If the collection is Nothing, the method
    ''' returns without doing anything.
    ''' </summary>
    Public Sub Check(ByVal floorNum As Integer, ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then
            Exit Sub
        End If


        Dim AxisPaperIndex As Integer = PaperClass.GetPaperId(PaperClass.GetPaperType("轴网"), floorNum)
        Dim WDFPaperIndex1 As Integer = PaperClass.GetPaperId(PaperClass.GetPaperType("装饰"), floorNum)
        Dim LPaperIndex As Integer = PaperClass.GetPaperId(PaperClass.GetPaperType("梁"), floorNum)


        ' Axisobj is initialised from this floor's axis paper so that GetWallAxesNum can label
        ' each wall found later.
        Call Axisobj.Init(CadObj, AxisPaperIndex)

        ' Wall graphics come from RealQCNO, and the record whose type gives the reported name
        ' comes from RealQFCNO, using the same fid.
        RealQCNO = GetRealCNO(WDFPaperIndex1, WallClass.QCNO)
        RealQFCNO = GetRealCNO(WDFPaperIndex1, WallClass.QFCNO)
        RealLCNO = GetRealCNO(LPaperIndex, GirderClass.LCNO)
        RealLCNO1 = GetRealCNO(LPaperIndex, GirderClass.LCNO1)
        '获取不在墙中的梁
        Call GetGirderNotInWall(checkTexts)

    End Sub

    ''' <summary>
    ''' 获取不在墙中的梁
    ''' </summary>
    ''' <param name="checkTexts"></param>
    ''' <remarks></remarks>
    Private Sub GetGirderNotInWall(ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then
            Exit Sub
        End If
        If IsNothing(CadObj) Then
            Exit Sub
        End If
        Dim DoorWinBFid As Integer() = Nothing
        ' Getfids lists the wall fids on the real wall layer. If it returns Nothing or an empty
        ' array, no entries are added.
        Getfids(RealQCNO, DoorWinBFid)
        If DoorWinBFid IsNot Nothing Then
            If DoorWinBFid.Length = 0 Then
                Exit Sub
            End If

            Dim j As Integer

            For j = 0 To DoorWinBFid.Length - 1
                Dim GirderOutWallBool As Boolean = False
                ' Despite the name, True means at least one beam inside this wall's rectangle lies
                ' outside the wall.
                GirderOutWallBool = GirderIsInWall(DoorWinBFid(j))

                If GirderOutWallBool = True Then
                    Dim WallGraphy As GraphicsBlock = Nothing
                    WallGraphy = CadObj.GetObjValue(RealQCNO, DoorWinBFid(j))
                    Dim GirderRec As New GraphyRec
                    CadObj.GetRecByfid(RealQFCNO, DoorWinBFid(j), GirderRec)
                    Dim CT As New CheckText
                    '梁偏出墙
                    CT.str = Axisobj.GetWallAxesNum(WallGraphy, 0) + "名称:" + GetNameByType(GirderRec.type) + "梁偏出墙"
                    CT.fid = DoorWinBFid(j)
                    CT.fno = RealQCNO
                    checkTexts.Add(CT)
                End If

            Next
        End If


    End Sub

    ''' <summary>
    ''' 返回梁不在墙中
    ''' </summary>
    ''' <param name="fid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GirderIsInWall(ByVal fid As Integer) As Boolean

        Dim WallGraphy As GraphicsBlock = Nothing
        Dim MBR As New MBRVar
        ' GetMbrGrphy fills both the wall's bounding rectangle and its graphic, and the later
        ' intersection tests compare beams against that graphic.
        Call GetMbrGrphy(CadObj, fid, MBR, WallGraphy, RealQCNO)

        Dim RealLFids As Integer() = Nothing
        Dim RealLFids1() As Integer = Nothing
        Dim RealWFids As Integer() = Nothing
        '获取梁在给定矩形范围内的fid
        CadObj.GetLayerObj(RealLCNO, MBR.XMin, MBR.YMin, MBR.XMax, MBR.YMax, RealLFids)
        CadObj.GetLayerObj(RealLCNO1, MBR.XMin, MBR.YMin, MBR.XMax, MBR.YMax, RealLFids1)
        Call ArrayUnion(RealLFids, RealLFids1, RealWFids)
        If RealWFids Is Nothing Then
            Return False
        End If
        If RealWFids.Length = 0 Then
            Return False
        End If
        Dim WallBackLine1 As GraphicsBlock = Nothing
        Dim WallBackLine2 As GraphicsBlock = Nothing
        Dim g As Integer
        For g = 0 To RealWFids.Length - 1

            Dim GirderGraphy As GraphicsBlock = CadObj.GetObjValue(RealLCNO, RealWFids(g))

            If GirderGraphy Is Nothing Then
                Continue For
            End If
            WallBackLine1 = Nothing
            WallBackLine2 = Nothing
            ' Polyline beams get two straight side lines and other beams get two side arcs, both
            ' taken from RealLCNO1; a beam missing either side is skipped.
            If TypeOf (GirderGraphy) Is PolyLineBlock Then
                GetLineGirderTwoLine(RealWFids(g), WallBackLine1, WallBackLine2, RealLCNO1)
                If WallBackLine1 Is Nothing Then
                    Continue For
                End If
                If WallBackLine2 Is Nothing Then
                    Continue For
                End If

                ' A beam whose own graphic and both side lines all intersect the wall is treated
                ' as held by it.
                If LayerObjectClass.IsIntersection(GirderGraphy, WallGraphy) = True And LayerObjectClass.IsIntersection(WallBackLine1, WallGraphy) = True And LayerObjectClass.IsIntersection(WallBackLine2, WallGraphy) = True Then
                    Continue For
                End If

                ' Otherwise LineIsInObj decides. The first beam it rejects ends the scan with
                ' True, so any remaining beams in this wall are not examined.
                If LineIsInObj(GirderGraphy, WallBackLine1, WallBackLine2, WallGraphy) Then
                    Continue For
                Else
                    Return True
                End If
            Else

                '求的轮廓墙上两个平行于门窗的短边作为参考边界
                GetArcGirderTwoArc(RealWFids(g), WallBackLine1, WallBackLine2, RealLCNO1)
                If WallBackLine1 Is Nothing Then
                    Continue For
                End If
                If WallBackLine2 Is Nothing Then
                    Continue For
                End If

                ' The arc case uses the same three-way intersection shortcut before falling back
                ' to ArcIsInObj.
                If LayerObjectClass.IsIntersection(GirderGraphy, WallGraphy) = True And LayerObjectClass.IsIntersection(WallBackLine1, WallGraphy) = True And LayerObjectClass.IsIntersection(WallBackLine2, WallGraphy) = True Then
                    Continue For
                End If

                If ArcIsInObj(GirderGraphy, WallBackLine1, WallBackLine2, WallGraphy) Then
                    Continue For
                Else
                    Return True
                End If
            End If


        Next

        ' This is reached only when every beam in the rectangle was skipped or found to be within
        ' the wall.
        Return False
    End Function
End Class
