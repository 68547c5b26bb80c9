''' <summary>
''' Flags columns on a floor from which a wall or beam partly sticks out. Check looks up the floor's
''' grid, column, decoration and beam papers, stores the resolved layer numbers in the public
''' fields, initialises the axis lookup, and calls GetWallGirderNotInPole. That method runs
''' WallIsNotInPole and GirderIsNotInPole for each column and adds a CheckText with axis position,
''' name and message when either flags it. Both tests collect candidates with the column's bounding
''' box, merge ids across layers, and reuse the inherited containment helpers.
''' </summary>
Public Class WallGirderNotInPole
    Inherits NoNeedDecorate
    '柱 柱承台 墙 墙中线 梁 梁中线
    Public RealZCNO As Integer
    ''' <summary>
    ''' The layers share ids: a column's record is read from RealZFCNO by its RealZCNO fid. Walls
    ''' are matched across the three wall layers, and beams across the two beam layers, by the same
    ''' fid.
    ''' </summary>
    Public RealZFCNO As Integer
    Public RealQCNO As Integer
    Public RealQCNO1 As Integer
    Public RealQCNO2 As Integer
    Public RealLCNO As Integer
    Public RealLCNO1 As Integer

    Public Sub Check(ByVal floorNum As Integer, ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then
            Return
        End If
        Dim axispaperid As Integer = 0
        Dim zpaperid As Integer = 0
        Dim QPaperid As Integer = 0
        Dim LPaperid As Integer = 0
        axispaperid = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("轴网"), floorNum)
        zpaperid = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("柱"), floorNum)
        QPaperid = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("装饰"), floorNum)
        LPaperid = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("梁"), floorNum)


        Axisobj.Init(CadObj, axispaperid)
        ' All layer numbers must be resolved before GetWallGirderNotInPole runs, since it and both
        ' tests read them from these fields.
        RealZCNO = GetRealCNO(zpaperid, PoleClass.ZCNO)
        RealZFCNO = GetRealCNO(zpaperid, PoleClass.ZFCNO)
        RealQCNO = GetRealCNO(QPaperid, WallClass.QCNO)
        RealQCNO1 = GetRealCNO(QPaperid, WallClass.QCNO1)
        RealQCNO2 = GetRealCNO(QPaperid, WallClass.QCNO2)
        RealLCNO = GetRealCNO(LPaperid, GirderClass.LCNO)
        RealLCNO1 = GetRealCNO(LPaperid, GirderClass.LCNO1)

        GetWallGirderNotInPole(checkTexts)
    End Sub

    Private Sub GetWallGirderNotInPole(ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then
            Return
        End If
        If CadObj Is Nothing Then
            Return
        End If
        Dim fids() As Integer = Nothing
        ' Columns are enumerated from RealZCNO; when that layer is empty, nothing is reported.
        Getfids(RealZCNO, fids)
        If fids IsNot Nothing Then
            If fids.Length = 0 Then
                Return
            End If
            Dim hasWall As Boolean = False
            Dim hasGirder As Boolean = False
            For i As Integer = 0 To fids.Length - 1
                hasWall = False
                hasGirder = False
                ' Both tests run for every column, even after the wall test has already flagged
                ' it.
                hasWall = WallIsNotInPole(fids(i))
                hasGirder = GirderIsNotInPole(CadObj, fids(i))
                If hasWall Or hasGirder Then
                    Dim PoleGraphy As CadLib.GraphicsBlock = Nothing
                    PoleGraphy = CadObj.GetObjValue(RealZCNO, fids(i))
                    Dim PoleRec As New CadLib.GraphyRec
                    CadObj.GetRecByfid(RealZFCNO, fids(i), PoleRec)
                    Dim ACT As New CheckText
                    ACT.str = Axisobj.GetPoleAxesNum(PoleGraphy, Nothing) & "名称:" & GetNameByType(PoleRec.type) & "墙或梁偏出柱"
                    ACT.fid = fids(i)
                    ACT.fno = RealZCNO
                    checkTexts.Add(ACT)
                End If
            Next
        End If

    End Sub

    Private Function WallIsNotInPole(ByVal fid As Integer) As Boolean

        Dim PoleGraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(RealZCNO, fid)
        If PoleGraphy Is Nothing Then
            Return False
        End If
        Dim mbr As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(PoleGraphy, mbr)

        Dim QIds() As Integer = Nothing
        Dim QIds1() As Integer = Nothing
        Dim QIds2() As Integer = Nothing
        CadObj.GetLayerObj(RealQCNO, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, QIds, True)
        CadObj.GetLayerObj(RealQCNO1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, QIds1, True)
        CadObj.GetLayerObj(RealQCNO2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, QIds2, True)
        Dim ArrayFids() As Integer = Nothing
        Dim Qfids() As Integer = Nothing
        ' The merge drops ids found on more than one wall layer, so each wall is tested once.
        ArrayMerge(QIds, QIds1, ArrayFids)
        ArrayMerge(QIds2, ArrayFids, Qfids)
        If Qfids Is Nothing Then
            Return False
        End If
        If Qfids.Length = 0 Then
            Return False
        End If

        ' A wall is tested only when all three layers hold a graphic for its fid. The first
        ' failing wall returns True for the column.
        For i As Integer = 0 To Qfids.Length - 1

            Dim wallGraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(RealQCNO, Qfids(i))
            Dim wallGraphy1 As CadLib.GraphicsBlock = CadObj.GetObjValue(RealQCNO1, Qfids(i))
            Dim wallGraphy2 As CadLib.GraphicsBlock = CadObj.GetObjValue(RealQCNO2, Qfids(i))

            If wallGraphy Is Nothing Then
                Continue For
            End If

            If wallGraphy1 Is Nothing Then
                Continue For
            End If

            If wallGraphy2 Is Nothing Then
                Continue For
            End If
            '不相交的情况
            If Func.LayerObjectClass.IsIntersection(wallGraphy, PoleGraphy) And Func.LayerObjectClass.IsIntersection(wallGraphy1, PoleGraphy) And Func.LayerObjectClass.IsIntersection(wallGraphy2, PoleGraphy) Then
                Continue For
            End If
            ' The line or arc branch is chosen from the RealQCNO graphic alone, and the other two
            ' graphics are passed on as the same kind.
            If TypeOf wallGraphy Is CadLib.PolyLineBlock Then
                Dim flag As Boolean = LineIsInObj(wallGraphy, wallGraphy1, wallGraphy2, PoleGraphy)
                If flag = False Then
                    Return True
                Else
                    Continue For
                End If
            Else
                If Not ArcIsInObj(wallGraphy, wallGraphy1, wallGraphy2, PoleGraphy) Then
                    Return True
                Else
                    Continue For
                End If
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Uses the CadObj passed in rather than the inherited field.
    ''' </summary>
    Private Function GirderIsNotInPole(ByVal CadObj As CadLib.CadCore, ByVal fid As Integer) As Boolean
        Dim PoleGraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(RealZCNO, fid)
        If PoleGraphy Is Nothing Then
            Return False
        End If
        Dim mbr As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(PoleGraphy, mbr)

        Dim LIds() As Integer = Nothing
        Dim LIds1() As Integer = Nothing
        Dim Lfids() As Integer = Nothing
        CadObj.GetLayerObj(RealLCNO, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, LIds, True)
        CadObj.GetLayerObj(RealLCNO1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, LIds1, True)
        ArrayMerge(LIds, LIds1, Lfids)
        If Lfids Is Nothing Then
            Return False
        End If
        If Lfids.Length = 0 Then
            Return False
        End If

        For i As Integer = 0 To Lfids.Length - 1
            ' The beam outline is read from RealLCNO. Its two side edges come from RealLCNO1 under
            ' the same fid, and a beam missing either edge is skipped.
            Dim Graphy As CadLib.GraphicsBlock = CadObj.GetObjValue(RealLCNO, Lfids(i))
            If Graphy Is Nothing Then
                Continue For
            End If
            Dim graphy1 As CadLib.GraphicsBlock = Nothing
            Dim graphy2 As CadLib.GraphicsBlock = Nothing
            If TypeOf ((Graphy)) Is CadLib.PolyLineBlock Then
                GetLineGirderTwoLine(Lfids(i), graphy1, graphy2, RealLCNO1)
                If graphy1 Is Nothing Then
                    Continue For
                End If
                If graphy2 Is Nothing Then
                    Continue For
                End If
                '不相交的情况
                If Func.LayerObjectClass.IsIntersection(Graphy, PoleGraphy) And Func.LayerObjectClass.IsIntersection(graphy1, PoleGraphy) And Func.LayerObjectClass.IsIntersection(graphy2, PoleGraphy) Then
                    Continue For
                End If
                Dim flag As Boolean = LineIsInObj(Graphy, graphy1, graphy2, PoleGraphy)
                If flag = False Then
                    Return True
                Else
                    Continue For
                End If
            Else
                GetArcGirderTwoArc(Lfids(i), graphy1, graphy2, RealLCNO1)
                If graphy1 Is Nothing Then
                    Continue For
                End If
                If graphy2 Is Nothing Then
                    Continue For
                End If
                '不相交的情况
                If Func.LayerObjectClass.IsIntersection(Graphy, PoleGraphy) And Func.LayerObjectClass.IsIntersection(graphy1, PoleGraphy) And Func.LayerObjectClass.IsIntersection(graphy2, PoleGraphy) Then
                    Continue For
                End If
                If Not ArcIsInObj(Graphy, graphy1, graphy2, PoleGraphy) Then
                    Return True
                Else
                    Continue For
                End If


            End If
        Next
        Return False
    End Function

End Class
