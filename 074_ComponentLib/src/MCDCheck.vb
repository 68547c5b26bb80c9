''' <summary>
''' Checks every door or window opening on one floor against the wall it sits in and the beams above
''' it. Check looks up the floor's grid, decoration and beam papers and initialises the axis lookup.
''' It then stores the opening, wall and beam layer numbers in the fields and calls GetMCDWrong. For
''' each opening, GetMCDWrong works out the opening's top height from its bottom elevation and
''' type-specific size entries. It compares that top with the top of the coinciding wall found by
''' GetWallFid and with the bottom of each beam found by GetGirderFid. Each failing opening adds a
''' CheckText holding its axis position, name and message.
''' </summary>
Public Class MCDCheck
    Inherits BaseCheck
    ''' <summary>
    ''' MFno, QFno and LFno hold the floor's layer numbers for openings, walls and beams. Only Check
    ''' assigns them, and GetMCDWrong and Getfids read them directly, so they stay zero until Check
    ''' has run.
    ''' </summary>
    Dim MFno As Integer
    Dim MFFno As Integer
    Dim QFno As Integer
    Dim LFno As Integer
    Public Sub Check(ByVal floorNum As Integer, ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then
            Return
        End If
        Dim axispaperid As Integer = 0
        Dim QPaperid As Integer = 0
        Dim LPaperid As Integer = 0
        ' The opening and wall layers are both resolved against the decoration paper, and the beam
        ' layer against the beam paper.
        axispaperid = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("轴网"), floorNum)
        QPaperid = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("装饰"), floorNum)
        LPaperid = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("梁"), floorNum)


        ' Axisobj must be initialised with this floor's grid before GetMCDWrong runs, because
        ' every reported message begins with the axis position it computes.
        Axisobj.Init(CadObj, axispaperid)
        MFno = GetRealCNO(QPaperid, DoorClass.MCNO)
        QFno = GetRealCNO(QPaperid, WallClass.QCNO)
        LFno = GetRealCNO(LPaperid, GirderClass.LCNO)

        GetMCDWrong(checkTexts, QPaperid, LPaperid)
    End Sub

    Public Sub GetMCDWrong(ByRef checkTexts As Collection, ByVal QPaperid As Integer, LPaperid As Integer)
        If checkTexts Is Nothing Then
            Return
        End If
        Dim mfids() As Integer = Nothing
        Getfids(CadObj, mfids)
        Dim flags As Boolean = False
        Dim Qfid As Integer
        Dim type As Integer
        Dim rType As Integer
        Dim DownHight As Integer
        ' When the opening layer yields Nothing or an empty array, nothing is reported.
        If mfids IsNot Nothing Then
            If mfids.Length = 0 Then
                Return
            End If
            For i As Integer = 0 To mfids.Length - 1
                flags = False
                ' GetDownHight returns a string that is converted to an integer here. It yields
                ' "0" whenever the component's parameters cannot be read.
                DownHight = GetDownHight(mfids(i), MFno)
                '门窗边长度
                Dim MLengths() As Integer = Nothing
                GetTypeByFid(CadObj, mfids(i), MFno, rType)
                ' An rType of -1 means no type was resolved, and that opening is skipped without
                ' any check.
                If rType <> -1 Then
                    GetMapInfoSize(rType, MLengths)
                    type = 0
                    GetMapType(rType, type)
                    '以起始点为开始的情况
                    Dim QdownHight As Integer = 0
                    ' The type decides which size entries, added to the bottom elevation, give the
                    ' opening's top. For example, type 27 with MLengths(0) 600, MLengths(1) 2100
                    ' and DownHight 900 gives 2100 + 900 + 300 = 3300. Any type not listed leaves
                    ' QdownHight at 0.
                    If type = 25 Or type = 23 Or type = 28 Then
                        QdownHight = MLengths(1) + DownHight
                    End If
                    If type = 26 Or type = 29 Then
                        QdownHight = MLengths(0) + DownHight
                    End If
                    If type = 27 Or type = 24 Then
                        ' CInt rounds halves to even, so an MLengths(0) of 601 adds 300, not 301.
                        QdownHight = MLengths(1) + DownHight + CInt(MLengths(0) / 2)
                    End If
                    If type = 46 Then
                        QdownHight = MLengths(4) + MLengths(5) + MLengths(8) + DownHight
                    End If
                    If type = 47 Then
                        QdownHight = MLengths(6) + MLengths(7) + MLengths(10) + DownHight
                    End If

                    ' Qfid is reset for each opening because GetWallFid writes it only on a match.
                    ' A value of -1 then skips the wall comparison further down.
                    Qfid = -1
                    GetWallFid(mfids(i), MFno, QFno, Qfid)
                    Dim UpHight As String
                    UpHight = GetUpHight(Qfid, QFno)
                    Dim UUpHight As Integer
                    ' GetUpHight can return the literal marker "取层高" instead of a number. In that
                    ' case the floor height of the decoration paper is used as the wall top.
                    If UpHight = "取层高" Then
                        UUpHight = GetFloorHeightByPaperId(QPaperid)
                    Else
                        UUpHight = CInt(UpHight)
                    End If

                    '构件获取梁fids
                    Dim Lfids() As Integer = Nothing
                    ' Every beam whose box query hits the opening's bounding box is a candidate;
                    ' unlike the wall lookup, there is no line or arc match.
                    GetGirderFid(mfids(i), MFno, LFno, Lfids)
                    If Lfids IsNot Nothing Then
                        If Lfids.Length <> 0 Then
                            Dim UDownHight, UDownHight1 As Integer
                            For j As Integer = 0 To Lfids.Length - 1
                                UpHight = GetUpHight(Lfids(j), LFno)
                                If UpHight = "取层高" Then
                                    UDownHight1 = GetFloorHeightByPaperId(LPaperid)
                                Else
                                    ' The same marker is resolved with the beam paper's floor
                                    ' height; any other string is converted implicitly to an
                                    ' integer.
                                    UDownHight1 = UpHight
                                End If
                                Dim RUDownHight() As Integer = Nothing
                                ' Entry 1 of the beam's size data is subtracted from the beam's
                                ' top to get its bottom, and a beam without size data is skipped.
                                ' Example: top 3600 minus 400 gives 3200. An opening top of 3300
                                ' exceeds that by 100 and is flagged, while 3201 passes because
                                ' the excess must be more than 1.
                                GetMapInfoSize(LFno, Lfids(j), RUDownHight)
                                If RUDownHight Is Nothing Then
                                    Continue For
                                End If
                                UDownHight = UDownHight1 - RUDownHight(1)
                                If QdownHight > UDownHight And Math.Abs(QdownHight - UDownHight) > 1 Then
                                    flags = True
                                    ' One offending beam is enough, so the remaining beams are not
                                    ' examined.
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    ' The wall test has no tolerance: an opening top equal to the wall top is
                    ' already flagged.
                    If Qfid <> -1 AndAlso QdownHight >= UUpHight Then
                        flags = True
                    End If
                    If flags Then
                        Dim QGraphy As CadLib.GraphicsBlock = Nothing
                        QGraphy = CadObj.GetObjValue(MFno, mfids(i))
                        Dim Rec As New CadLib.GraphyRec
                        ' The opening's record supplies the type used to look up the name shown in
                        ' the message.
                        CadObj.GetRecByfid(MFno, mfids(i), Rec)
                        Dim ACT As New CheckText
                        ACT.str = Axisobj.GetDoorAxesNum(QGraphy, 0) & "名称:" & GetNameByType(Rec.type) & "门窗洞超过墙或梁"
                        ACT.fid = mfids(i)
                        ACT.fno = MFno
                        checkTexts.Add(ACT)
                    End If

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Finds the wall on layer wfno that lies along the opening. The opening's bounding box, passed
    ''' through LineMBR, selects the candidate walls. A polyline opening matches a polyline wall
    ''' when IsLineOnLine holds for their first two points. Any other opening is read as an arc and
    ''' matched with IsArcOnArc. wfid is written only on a match, and later matches overwrite
    ''' earlier ones, so the last match wins.
    ''' </summary>
    Public Sub GetWallFid(ByVal mfid As Integer, ByVal mfno As Integer, wfno As Integer, ByRef wfid As Integer)
        Dim m As CadLib.GraphicsBlock = CadObj.GetObjValue(mfno, mfid)
        Dim _MBR As New CadLib.MBRVar
        Dim MRsList() As CadLib.GraphicsBlock = Nothing
        Dim MWFids() As Integer = Nothing
        If TypeOf m Is CadLib.PolyLineBlock Then
            Func.LayerObjectClass.GetMbrValue(DirectCast(m, CadLib.PolyLineBlock).ps, _MBR)
            LineMBR(_MBR)
            CadObj.GetLayerObj(wfno, _MBR.XMin, _MBR.YMin, _MBR.XMax, _MBR.YMax, MWFids, True)
            If MWFids IsNot Nothing Then
                If MWFids.Length = 0 Then
                    Return
                End If
                For i As Integer = 0 To MWFids.Length - 1
                    Dim tmpGPS As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno, MWFids(i))
                    If tmpGPS Is Nothing Then
                        Continue For
                    End If
                    If TypeOf tmpGPS Is CadLib.PolyLineBlock Then
                        Dim pts(1) As CadLib.PointDouble
                        Dim pts1(1) As CadLib.PointDouble
                        pts = DirectCast(m, CadLib.PolyLineBlock).ps
                        pts1 = DirectCast(tmpGPS, CadLib.PolyLineBlock).ps
                        If Func.ComponentMath.IsLineOnLine(pts(0), pts(1), pts1(0), pts1(1)) Then
                            wfid = MWFids(i)
                        End If
                    End If
                Next
            End If
        Else
            Dim smallArc As New CadLib.ArcBlock
            CadObj.GetObjValue(DirectCast(smallArc, CadLib.GraphicsBlock), mfno, mfid)
            ' Angles are passed as 360 - EndAng and 360 - StartAng, which mirrors them and swaps
            ' start with end. Every arc helper call in these files uses the same conversion, so
            ' they must be changed together.
            Func.LayerObjectClass.GetMbrValue(Func.ComponentMath.GetOriginPtByMbr(smallArc.DblMbr), Func.ComponentMath.GetRadiusByMbr(smallArc.DblMbr), 360 - smallArc.EndAng, 360 - smallArc.StartAng, _MBR)
            CadObj.GetLayerObj(wfno, _MBR.XMin, _MBR.YMin, _MBR.XMax, _MBR.YMax, MWFids, True)
            If MWFids IsNot Nothing Then
                If MWFids.Length = 0 Then
                    Return
                End If
                For i As Integer = 0 To MWFids.Length - 1
                    Dim tmpGPS As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno, MWFids(i))
                    If tmpGPS Is Nothing Then
                        Continue For
                    End If
                    If TypeOf tmpGPS Is CadLib.ArcBlock Then
                        Dim ArcLine As New CadLib.ArcBlock
                        ArcLine = DirectCast(tmpGPS, CadLib.ArcBlock)
                        If Func.ComponentMath.IsArcOnArc(Func.ComponentMath.GetOriginPtByMbr(smallArc.DblMbr), Func.ComponentMath.GetRadiusByMbr(smallArc.DblMbr), 360 - smallArc.EndAng, 360 - smallArc.StartAng, Func.ComponentMath.GetOriginPtByMbr(ArcLine.DblMbr), Func.ComponentMath.GetRadiusByMbr(ArcLine.DblMbr), 360 - ArcLine.EndAng, 360 - ArcLine.StartAng) Then
                            wfid = MWFids(i)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects every object on layer Lfno that the box query finds for the opening's bounding box,
    ''' built the same way as in GetWallFid. Lfids is cleared first.
    ''' </summary>
    Public Sub GetGirderFid(ByVal mfid As Integer, ByVal mfno As Integer, Lfno As Integer, ByRef Lfids() As Integer)
        Lfids = Nothing
        Dim m As CadLib.GraphicsBlock = CadObj.GetObjValue(mfno, mfid)
        Dim _MBR As New CadLib.MBRVar
        Dim MRsList() As CadLib.GraphicsBlock = Nothing
        If TypeOf m Is CadLib.PolyLineBlock Then
            Func.LayerObjectClass.GetMbrValue(DirectCast(m, CadLib.PolyLineBlock).ps, _MBR)
            LineMBR(_MBR)
            CadObj.GetLayerObj(Lfno, _MBR.XMin, _MBR.YMin, _MBR.XMax, _MBR.YMax, Lfids, True)
        Else
            Dim smallArc As New CadLib.ArcBlock
            CadObj.GetObjValue(DirectCast(smallArc, CadLib.GraphicsBlock), mfno, mfid)
            Func.LayerObjectClass.GetMbrValue(Func.ComponentMath.GetOriginPtByMbr(smallArc.DblMbr), Func.ComponentMath.GetRadiusByMbr(smallArc.DblMbr), 360 - smallArc.EndAng, 360 - smallArc.StartAng, _MBR)
            CadObj.GetLayerObj(Lfno, _MBR.XMin, _MBR.YMin, _MBR.XMax, _MBR.YMax, Lfids, True)
        End If
    End Sub

    ''' <summary>
    ''' Getfids uses the CadObj it is given but reads the MFno field, so Check must already have set
    ''' MFno.
    ''' </summary>
    Public Sub Getfids(ByVal CadObj As CadLib.CadCore, ByRef fids() As Integer)
        fids = Nothing
        CadObj.GetAllObjs(MFno, fids)
    End Sub
    ''' <summary>
    ''' Finds the component's parameter item through its record's status and reads its height value;
    ''' if either lookup fails, "0" is returned. When locatFlag is 1, the value comes instead from
    ''' the named instance property for the record's type. An empty result becomes "0".
    ''' </summary>
    Public Function GetDownHight(ByVal fid As Integer, fno As Integer) As String
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        '定位标标识
        Dim locatFlag As Integer = 0
        '要定位标名称
        Dim lable As String = ""
        Dim locit As String = ""
        Dim HightValue As String = ""
        Dim Rfind1 As Integer = 0
        If Not Func.LayParamClass.Getlay_cpt_itemIds(Rec.status, Rfind1, 0, 0, 0) Then
            Return 0
        End If
        If Not Func.LayParamClass.Getlay_cpt_property(Rfind1, Nothing, lable, Nothing, locit, HightValue, Nothing, locatFlag) Then
            Return 0
        End If
        If locatFlag = 1 Then
            HightValue = Func.DBOperationClass.GetInsProperPapram(Rec.type, "楼层 底标高(mm)")
        End If
        If HightValue = "" Then
            HightValue = 0
        End If
        Return HightValue
    End Function
    ''' <summary>
    ''' Returns the lower of the two parameter values lable and Height. They are compared
    ''' numerically when both are numeric and as strings otherwise, so "3000" and "2800" give
    ''' "2800". Equal values return lable. When locatFlag is 1, both take the instance property, so
    ''' that value is returned. A failed lookup gives "0".
    ''' </summary>
    Public Function GetUpHight(ByVal fid As Integer, fno As Integer) As String
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim locatFlag As Integer = 0
        Dim lable As String = ""
        Dim Height As String = ""
        Dim Rfind1 As Integer = 0
        If Not Func.LayParamClass.Getlay_cpt_itemIds(Rec.status, Rfind1, 0, 0, 0) Then
            Return 0
        End If
        If Not Func.LayParamClass.Getlay_cpt_property(Rfind1, Nothing, lable, Nothing, Height, Nothing, Nothing, locatFlag) Then
            Return 0
        End If
        If locatFlag = 1 Then
            lable = Func.DBOperationClass.GetInsProperPapram(Rec.type, "楼层 顶标高(mm)")
            Height = lable
        End If
        If Height = lable Then
            Return lable
        End If
        If If(IsNumeric(lable) AndAlso IsNumeric(Height), CDbl(lable) > CDbl(Height), lable > Height) Then
            Return Height
        End If
        Return lable
    End Function
End Class
