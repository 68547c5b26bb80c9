' Provides an interactive tool for picking pole and wall objects on the current paper and, on
' right click, recalculating a height value for each pick from an underlying object on one of four
' other layer kinds. SetInitState limits selection to six pole and wall layers, LeftClick collects
' picks, and RightClick processes them. For each pick, Getjcfnofid finds the underlying object by
' overlap within the pick's bounding rectangle. EditParam or EditParam1 then derives the height
' and inserts new property and item records, and the returned item id is written back as the
' status of the pick and its companion text objects. Any key press or leaving the tool resets the
' selection state.
Imports Func
Imports Func.LayParamClass
Imports Func.LayerObjectClass
Imports Func.DBOperationClass
Imports Func.UpDownHeightClass
Imports CadLib
Imports CadLib.CadOperation
Imports CadLib.CadEditControl
Imports CadLib.CadNewObject
Imports Func.CommFunction
Imports Func.PaperClass
Imports Func.ComponentMath

Public Class ZQsjdClass
    Inherits BaseComponet
    ''' <summary>
    ''' Holds four layer numbers for the support layer kinds, rebuilt from the type-3 paper on every
    ''' SetInitState call.
    ''' </summary>
    Dim jcfnos() As Integer
    Dim stepcount As Integer = 0
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Entering the tool applies the same selection setup that RightClick restores after it
    ''' finishes processing.
    ''' </summary>
    Public Overrides Sub Init()
        SetInitState()
    End Sub

    Public Overrides Sub Leave()

        Me.ClearState()
        Cadobj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Any key, whatever its code, resets the base state; RightClick calls this with 0 when nothing
    ''' is selected.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        Me.ResetState()
        Cadobj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Dispatches on the base layer code of fno: code 201 is handled as a line-shaped object and
    ''' 101 as an area-shaped object, and both are searched on the type-3 paper of the current
    ''' layer. For any other code no branch returns, so the Boolean function yields its default
    ''' False and the caller skips that object.
    ''' </summary>
    Private Function Getjcfnofid(ByVal fno As Integer, ByVal fid As Integer, ByRef refno As Integer, ByRef refid As Integer) As Boolean
        Dim No As Integer = GetFNO(fno)

        If No = 201 Then
            Dim lineobj As GraphicsBlock = Cadobj.GetObjValue(fno, fid)
            Dim mylayerid As Integer = Getlayerfrom(Cadobj.CurPaper)
            Dim wfpid As Integer = PaperClass.GetPaperId(3, mylayerid)
            Return (GetjcfnofidbyLineObj(lineobj, wfpid, refno, refid))
        ElseIf No = 101 Then
            Dim areaobj As GraphicsBlock = Cadobj.GetObjValue(fno, fid)
            Dim mylayerid As Integer = Getlayerfrom(Cadobj.CurPaper)
            Dim wfpid As Integer = PaperClass.GetPaperId(3, mylayerid)
            Return GetjcfnofidByAreaObj(areaobj, wfpid, refno, refid)
        End If
    End Function

    ''' <summary>
    ''' Scans four support layers in a fixed order (MTCNO, CTCNO, JCLCNO1, TJCNO) for objects inside
    ''' the line's bounding rectangle. It keeps the candidate whose overlap with the line is longer
    ''' than half the line and whose up height is lowest across all four layers. The result depends
    ''' only on refno ending nonzero, so callers must pass 0 in, as RightClick does.
    ''' </summary>
    Private Function GetjcfnofidbyLineObj(ByVal LineObj As GraphicsBlock, _
                                    ByVal paperId As Integer, _
                                    ByRef refno As Integer, _
                                    ByRef refid As Integer) As Boolean

        Dim mbr As New MBRVar
        GetMbrValue(LineObj, mbr)

        ' Starting at Integer.MaxValue lets the first qualifying candidate always win; later ones
        ' must be strictly lower, so on a tie the earlier layer or object is kept.
        Dim tmpHt As Integer = Integer.MaxValue

        Dim len = LineObj.CalcLen()
        Dim layno = 0
        layno = GetRealCNO(paperId, LayMTJClass.MTCNO)

        Dim refArr() As Integer = Nothing
        ' The bounding-rectangle query only narrows the candidates; the overlap measurement below
        ' decides whether each one qualifies.
        Cadobj.GetLayerObj(layno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, refArr, True)
        If refArr IsNot Nothing Then
            For i = 0 To refArr.Length - 1

                Dim obj As GraphicsBlock = Cadobj.GetObjValue(layno, refArr(i))
                Dim overarr As GraphicsBlock() = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, LineObj, obj, overarr)
                If overarr Is Nothing Then
                    Continue For
                End If
                Dim overlen As Double = 0
                For k = 0 To (overarr.Length - 1)
                    overlen = overlen + overarr(k).CalcLen
                Next
                ' The summed overlap must exceed half the line length: for a line of length 10
                ' with overlap pieces 3 and 2.5, the sum 5.5 qualifies, while exactly 5 would not.
                If overlen > len / 2 Then
                    Dim ht As Integer = UpDownHeightClass.GetJCCPTUpHeight(Cadobj, layno, refArr(i))
                    If (tmpHt > ht) Then
                        tmpHt = ht
                        refno = layno
                        refid = refArr(i)

                    End If
                End If

            Next
        End If


        layno = GetRealCNO(paperId, DJCTClass.CTCNO)
        refArr = Nothing
        Cadobj.GetLayerObj(layno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, refArr, True)
        If refArr IsNot Nothing Then
            For i = 0 To refArr.Length - 1

                Dim obj As GraphicsBlock = Cadobj.GetObjValue(layno, refArr(i))
                Dim overarr As GraphicsBlock() = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, LineObj, obj, overarr)
                If overarr Is Nothing Then
                    Continue For
                End If
                Dim overlen As Double = 0
                For k = 0 To (overarr.Length - 1)
                    overlen = overlen + overarr(k).CalcLen
                Next
                If overlen > len / 2 Then
                    Dim ht As Integer = UpDownHeightClass.GetJCCPTUpHeight(Cadobj, layno, refArr(i))
                    If (tmpHt > ht) Then
                        tmpHt = ht
                        refno = layno
                        refid = refArr(i)

                    End If
                End If

            Next
        End If

        layno = GetRealCNO(paperId, DrawJCLClass.JCLCNO1)
        refArr = Nothing
        Cadobj.GetLayerObj(layno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, refArr, True)
        If refArr IsNot Nothing Then
            For i = 0 To refArr.Length - 1

                Dim obj As GraphicsBlock = Cadobj.GetObjValue(layno, refArr(i))
                Dim overarr As GraphicsBlock() = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, LineObj, obj, overarr)
                If overarr Is Nothing Then
                    Continue For
                End If
                Dim overlen As Double = 0
                For k = 0 To (overarr.Length - 1)
                    overlen = overlen + overarr(k).CalcLen
                Next
                If overlen > len / 2 Then
                    Dim ht As Integer = UpDownHeightClass.GetJCCPTUpHeight(Cadobj, layno, refArr(i))
                    If (tmpHt > ht) Then

                        tmpHt = ht
                        refno = layno
                        refid = refArr(i)
                    End If
                End If

            Next
        End If


        layno = GetRealCNO(paperId, BaseClass.TJCNO)
        refArr = Nothing
        Cadobj.GetLayerObj(layno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, refArr, True)
        If refArr IsNot Nothing Then
            For i = 0 To refArr.Length - 1
                Dim obj As GraphicsBlock = Nothing
                ' Objects on this layer kind are stored as three parts, so GetTTJAreaObj rebuilds
                ' them into one outline before overlap is measured, instead of using the raw
                ' object as the three earlier layers do.
                obj = GetTTJAreaObj(layno, refArr(i))
                Dim overarr As GraphicsBlock() = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, LineObj, obj, overarr)
                If overarr Is Nothing Then
                    Continue For
                End If
                Dim overlen As Double = 0
                For k = 0 To (overarr.Length - 1)
                    overlen = overlen + overarr(k).CalcLen
                Next
                If overlen > len / 2 Then

                    Dim ht As Integer = UpDownHeightClass.GetJCCPTUpHeight(Cadobj, layno, refArr(i))
                    If (tmpHt > ht) Then
                        tmpHt = ht
                        refno = layno
                        refid = refArr(i)
                    End If
                End If

            Next
        End If


        If refno = 0 Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Builds a closed outline from three objects that share fid on consecutive layers wfno, wfno+1
    ''' and wfno+2. Returns Nothing if any part is missing or has an empty endpoint. It also returns
    ''' Nothing when the middle part is neither a polyline nor an arc, because no branch returns
    ''' then.
    ''' </summary>
    Public Function GetTTJAreaObj(ByVal wfno As Integer, ByVal fid As Integer) As GraphicsBlock
        Dim obj As GraphicsBlock

        obj = Cadobj.GetObjValue(wfno, fid)
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        If obj Is Nothing Then
            Return Nothing
        End If
        obj.GetBegEndPoint(pt1, pt2)
        If IsPtDblNothing(pt1) Or IsPtDblNothing(pt2) Then
            Return Nothing
        End If
        Dim obj1 As GraphicsBlock
        obj1 = Cadobj.GetObjValue(wfno + 1, fid)
        If obj1 Is Nothing Then
            Return Nothing
        End If
        Dim pt3 As New PointDouble
        Dim pt4 As New PointDouble
        obj1.GetBegEndPoint(pt3, pt4)
        If IsPtDblNothing(pt3) Or IsPtDblNothing(pt4) Then
            Return Nothing
        End If
        Dim obj2 As GraphicsBlock
        obj2 = Cadobj.GetObjValue(wfno + 2, fid)
        If obj2 Is Nothing Then
            Return Nothing
        End If
        Dim pt5 As New PointDouble
        Dim pt6 As New PointDouble
        obj2.GetBegEndPoint(pt5, pt6)
        If IsPtDblNothing(pt5) Or IsPtDblNothing(pt6) Then
            Return Nothing
        End If
        Dim outloop As GraphicsBlock
        If TypeOf obj1 Is PolyLineBlock Then
            ' The seven entries close a ring that runs from the middle part's start to its end,
            ' then to the end of the first part, the end of the third part, the start of the third
            ' part, the start of the first part, and back. With the middle part at pt3->pt4 and
            ' side parts pt1->pt2 and pt5->pt6, the ring is pt3,pt4,pt2,pt6,pt5,pt1,pt3.
            Dim polybuf(6) As PointDouble
            polybuf(0) = pt3
            polybuf(1) = pt4
            polybuf(2) = pt2
            polybuf(3) = pt6
            polybuf(4) = pt5
            polybuf(5) = pt1
            polybuf(6) = polybuf(0)
            outloop = LayerObjectClass.ConstructGraphy(polybuf)
            Return outloop
        ElseIf TypeOf obj1 Is ArcBlock Then
            ' For a curved middle part, the middle and third parts are kept as arcs and joined by
            ' four straight connectors: pt3-pt1 and pt1-pt5 on the start side, and pt4-pt2 and
            ' pt2-pt6 on the end side.
            Dim childLines(3) As PolyLineBlock
            Dim childArcs(1) As ArcBlock
            childLines(0) = LayerObjectClass.ConstructGraphy(pt3, pt1)
            childLines(1) = LayerObjectClass.ConstructGraphy(pt1, pt5)
            childLines(2) = LayerObjectClass.ConstructGraphy(pt4, pt2)
            childLines(3) = LayerObjectClass.ConstructGraphy(pt2, pt6)
            childArcs(0) = obj1
            childArcs(1) = obj2
            outloop = LayerObjectClass.ConstructGraphy(childLines, childArcs)
            Return outloop
        End If
    End Function
    ''' <summary>
    ''' Runs the same four-layer, lowest-up-height search as the line version, with two differences.
    ''' On the first three layers, a candidate qualifies when its overlap area is at least half the
    ''' object's area. On the last layer, the raw object qualifies through IsLineOverAreaGraphy,
    ''' with no rebuilt outline.
    ''' </summary>
    Private Function GetjcfnofidByAreaObj(ByVal AreaObj As GraphicsBlock, _
                                    ByVal paperid As Integer, _
                                    ByRef refno As Integer, _
                                    ByRef refid As Integer) As Boolean

        Dim mbr As New MBRVar
        GetMbrValue(AreaObj, mbr)

        Dim tmpHt As Integer = Integer.MaxValue
        Dim areavar As Double = AreaObj.CalcArea
        Dim layno As Integer = 0
        layno = GetRealCNO(paperid, LayMTJClass.MTCNO)
        Dim refArr() As Integer = Nothing
        Cadobj.GetLayerObj(layno, mbr.XMin, mbr.YMin, _
                   mbr.XMax, mbr.YMax, refArr, True)
        If refArr IsNot Nothing Then
            For i = 0 To refArr.Length - 1
                Dim obj As GraphicsBlock = Cadobj.GetObjValue(layno, refArr(i))
                Dim overarr As UnionBlock() = Nothing
                OverlayClass.GetOverGraphy(CadObj, AreaObj, obj, overarr)
                If overarr Is Nothing Then
                    Continue For
                End If
                Dim overarea As Double = 0
                For k = 0 To (overarr.Length - 1)
                    overarea = overarea + overarr(k).CalcArea
                Next
                ' This threshold is inclusive: an object of area 20 with an overlap of 10
                ' qualifies, unlike the strict length test used for lines.
                If overarea >= areavar / 2 Then
                    Dim ht As Integer = UpDownHeightClass.GetJCCPTUpHeight(Cadobj, layno, refArr(i))
                    If tmpHt > ht Then
                        tmpHt = ht
                        refno = layno
                        refid = refArr(i)

                    End If
                End If
            Next
        End If

        layno = GetRealCNO(paperid, DJCTClass.CTCNO)
        refArr = Nothing
        Cadobj.GetLayerObj(layno, mbr.XMin, mbr.YMin, _
                   mbr.XMax, mbr.YMax, refArr, True)
        If refArr IsNot Nothing Then
            For i = 0 To refArr.Length - 1
                Dim obj As GraphicsBlock = Cadobj.GetObjValue(layno, refArr(i))
                Dim overarr As UnionBlock() = Nothing
                OverlayClass.GetOverGraphy(CadObj, AreaObj, obj, overarr)
                If overarr Is Nothing Then
                    Continue For
                End If
                Dim overarea As Double = 0
                For k = 0 To (overarr.Length - 1)
                    overarea = overarea + overarr(k).CalcArea
                Next
                If overarea >= areavar / 2 Then
                    Dim ht As Integer = UpDownHeightClass.GetJCCPTUpHeight(Cadobj, layno, refArr(i))
                    If tmpHt > ht Then
                        tmpHt = ht
                        refno = layno
                        refid = refArr(i)

                    End If
                End If
            Next
        End If


        layno = GetRealCNO(paperid, DrawJCLClass.JCLCNO1)
        refArr = Nothing
        Cadobj.GetLayerObj(layno, mbr.XMin, mbr.YMin, _
                   mbr.XMax, mbr.YMax, refArr, True)
        If refArr IsNot Nothing Then
            For i = 0 To refArr.Length - 1
                Dim obj As GraphicsBlock = Cadobj.GetObjValue(layno, refArr(i))

                Dim overarr As UnionBlock() = Nothing
                OverlayClass.GetOverGraphy(CadObj, AreaObj, obj, overarr)
                If overarr Is Nothing Then
                    Continue For
                End If
                Dim overarea As Double = 0
                For k = 0 To (overarr.Length - 1)
                    overarea = overarea + overarr(k).CalcArea
                Next
                If overarea >= areavar / 2 Then
                    Dim ht As Integer = UpDownHeightClass.GetJCCPTUpHeight(Cadobj, layno, refArr(i))
                    If tmpHt > ht Then
                        tmpHt = ht
                        refno = layno
                        refid = refArr(i)
                    End If
                End If
            Next
        End If


        layno = GetRealCNO(paperid, BaseClass.TJCNO)
        refArr = Nothing
        Cadobj.GetLayerObj(layno, mbr.XMin, mbr.YMin, _
                   mbr.XMax, mbr.YMax, refArr, True)
        If refArr IsNot Nothing Then
            For i = 0 To refArr.Length - 1
                Dim obj As GraphicsBlock = Cadobj.GetObjValue(layno, refArr(i))
                If OverlayClass.IsLineOverAreaGraphy(obj, AreaObj) Then
                    Dim ht As Integer = UpDownHeightClass.GetJCCPTUpHeight(Cadobj, layno, refArr(i))
                    If tmpHt > ht Then
                        tmpHt = ht
                        refno = layno
                        refid = refArr(i)
                    End If
                End If
            Next
        End If


        If refno = 0 Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' With nothing selected, this behaves like a key press. Otherwise it filters the selection
    ''' into parallel fno and fid arrays and processes each entry. An entry whose support lookup or
    ''' EditParam fails is skipped without stopping the loop, and the selection setup is rebuilt at
    ''' the end.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Cadobj.SelectFno Is Nothing Then
            Me.KeyPress(0)
        Else
            Dim fnoarr() As Integer = Nothing
            Dim fidArr() As Integer = Nothing
            Filterfnofids(Cadobj.SelectFno, Cadobj.SelectFid, fnoarr, fidArr)


            If fnoarr Is Nothing Then
                Exit Sub
            End If
            ' NewStep is called once, before the loop, so every edit made below follows that
            ' single step.
            Cadobj.NewStep()
            For i As Integer = 0 To fidArr.Length - 1
                Dim layid As Integer = GetPaperIdByFno(fnoarr(i))
                Dim No As Integer = GetFNO(fnoarr(i))
                ' Both pole codes map through Swalefno to the main ZCNO layer, so the edit works
                ' whichever of the two layers was picked.
                If No = PoleClass.ZCNO Or No = PoleClass.ZFCNO Then
                    Dim sfno As Integer = Swalefno(fnoarr(i), PoleClass.ZCNO)
                    Dim rec As New GraphyRec
                    Dim polegraphy As GraphicsBlock = Cadobj.GetObjValue(sfno, fidArr(i), rec)
                    If polegraphy Is Nothing Then
                        Continue For
                    End If
                    Dim jcfno As Integer = 0
                    Dim jcfid As Integer = 0
                    If Not Getjcfnofid(sfno, fidArr(i), jcfno, jcfid) Then
                        Continue For
                    Else
                        Dim newstat As Integer
                        ' EditParam returns the id of a newly inserted item record, or 0 on
                        ' failure. A nonzero id becomes the object's status, which links the
                        ' object to its new height record.
                        newstat = EditParam(jcfno, jcfid, sfno, fidArr(i))
                        If newstat = 0 Then
                            Continue For
                        End If
                        rec.status = newstat
                        Cadobj.EditObject(sfno, rec.fid, polegraphy, rec)
                        ' The text object with the same fid on the next layer receives the same
                        ' record and is recolored with the record type's pen code plus 1.
                        Dim txtGraphy As GraphicsBlock = Cadobj.GetObjValue(sfno + 1, rec.fid)
                        If txtGraphy IsNot Nothing Then
                            Cadobj.EditObject(sfno + 1, rec.fid, txtGraphy, rec)
                            Cadobj.SetGraphyColor(sfno + 1, rec.fid, GetLayPenCode(rec.type) + 1)
                        End If
                    End If
                ElseIf No = WallClass.QCNO _
                    Or No = WallClass.QCNO1 _
                    Or No = WallClass.QCNO2 _
                    Or No = WallClass.QFCNO Then
                    ' All four wall codes map to the main QCNO layer. The wall's companion objects
                    ' on the three following layers each receive the same record, and only the
                    ' last one is recolored.
                    Dim sfno As Integer = Swalefno(fnoarr(i), WallClass.QCNO)
                    Dim rec As New GraphyRec
                    Dim wallagraphy As GraphicsBlock = Cadobj.GetObjValue(sfno, fidArr(i), rec)
                    If wallagraphy Is Nothing Then
                        Continue For
                    End If
                    Dim jcfno As Integer = 0
                    Dim jcfid As Integer = 0
                    If Not Getjcfnofid(sfno, fidArr(i), jcfno, jcfid) Then
                        Continue For
                    Else
                        Dim newstat As Integer
                        newstat = EditParam(jcfno, jcfid, sfno, fidArr(i))
                        If newstat = 0 Then
                            Continue For
                        End If
                        rec.status = newstat
                        Cadobj.EditObject(sfno, rec.fid, wallagraphy, rec)
                        Dim txtGraphy As GraphicsBlock = Cadobj.GetObjValue(sfno + 1, rec.fid)

                        If txtGraphy IsNot Nothing Then
                            Cadobj.EditObject(sfno + 1, rec.fid, txtGraphy, rec)
                        End If
                        txtGraphy = Cadobj.GetObjValue(sfno + 2, rec.fid)

                        If txtGraphy IsNot Nothing Then
                            Cadobj.EditObject(sfno + 2, rec.fid, txtGraphy, rec)
                        End If
                        txtGraphy = Cadobj.GetObjValue(sfno + 3, rec.fid)
                        If txtGraphy IsNot Nothing Then
                            Cadobj.EditObject(sfno + 3, rec.fid, txtGraphy, rec)
                            Cadobj.SetGraphyColor(sfno + 3, rec.fid, GetLayPenCode(rec.type) + 1)
                        End If

                    End If

                End If

            Next
            SetInitState()
        End If
    End Sub
    ''' <summary>
    ''' Adds picked objects to the selection without clearing it, so several poles and walls can be
    ''' collected before one right click processes them together.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Cadobj.GetSelectedObj()
        If Cadobj.SelectFno Is Nothing Then
            Exit Sub
        End If
        If Cadobj.SelectFno.Length = 0 Then
            Exit Sub
        Else
            AddSelectObj(Cadobj.SelectFno, Cadobj.SelectFid, False)

        End If
    End Sub
    ''' <summary>
    ''' Handles supports on the MTCNO layer. It reads the support's board parameters through
    ''' GetTipBaordParam and derives a height from the selected object's position against that
    ''' board. It then subtracts the floor value times 1000 and stores the result in new property
    ''' and item records, returning the new item id, or 0 when a lookup fails.
    ''' </summary>
    Private Function EditParam1(ByVal mtjfno As Integer, ByVal mtjfid As Integer, ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim mylayerid As Integer = Getlayerfrom(Cadobj.CurPaper)
        Dim pt1, pt2 As New PointDouble
        Dim angle As Double = 0
        Dim height As Double = 0
        If Not GetTipBaordParam(mtjfno, mtjfid, pt1, pt2, angle, height) Then
            Return 0
        End If

        Dim rec1 As New GraphyRec
        Dim graphy As GraphicsBlock = Cadobj.GetObjValue(fno, fid, rec1)
        Dim itemID As Integer = 0
        Dim itempoleID As Integer = 0
        Dim itemwallID As Integer = 0
        Dim itemtxtID As Integer = 0
        If Not Getlay_cpt_itemIds(rec1.status, itemID, itempoleID, itemwallID, itemtxtID) Then
            Return 0
        End If

        ' A nonzero pole id routes the object through its single insertion point; otherwise its
        ' two end points are used and their heights are averaged.
        If itempoleID <> 0 Then
            Dim poleinsertpt As New PointDouble
            If Not GetLay_pole_param(itempoleID, poleinsertpt.X, poleinsertpt.Y, 0, 0) Then
                Return 0
            End If
            Dim dz As String
            dz = GetCPTHeightByTipboard(poleinsertpt, pt1, pt2, angle, height)
            ' The floor value is scaled by 1000 before it is subtracted: a board height of 3500
            ' and a floor value of 1.2 give 3500 - 1200 = 2300.
            Dim downht As Single = PaperClass.GetfloorLDMBG(g_db, mylayerid) * 1000
            dz = CStr(CSng(dz) - downht)

            Dim nextpropid As Integer
            Dim property1 As String = ""
            Dim proppara As String = ""
            Dim proppara1 As String = ""
            Dim address As Integer = 0
            ' In the pole case, failing to read the existing property aborts with 0; the wall
            ' branch below ignores the result of the same call.
            If Not Getlay_cpt_property(itemID, New PointDouble, property1, New PointDouble, Nothing, Nothing, proppara1, address) Then
                Return 0
            End If
            proppara1 = dz
            ' When address is 1, the label text is replaced by the inserted-property parameter of
            ' the record's type, looked up by the floor-top label, and that text is used for both
            ' label fields.
            If address = 1 Then
                property1 = GetInsProperPapram(rec1.type, "楼层 顶标高(mm)")
                proppara = property1
            End If
            nextpropid = GetLay_cpt_propertyNextId()
            ' The pole variant stores zero coordinates, while the wall branch below stores both
            ' end points.
            Insertlay_cpt_property1(nextpropid, 0, property1, proppara, dz, proppara1, 0, 0, 0, 0)
            Dim nextitemId As Integer = GetLay_cpt_itemNextId()
            Insertlay_cpt_item(nextitemId, nextpropid, itempoleID, itemwallID, itemtxtID)
            Return nextitemId
        Else
            Dim inspt, inpt As New PointDouble
            graphy.GetBegEndPoint(inspt, inpt)
            Dim dz1, dz2, dz As String
            dz1 = ""
            dz2 = ""
            dz1 = CStr(GetCPTHeightByTipboard(inspt, pt1, pt2, angle, height))
            dz2 = CStr(GetCPTHeightByTipboard(inpt, pt1, pt2, angle, height))
            Dim downht As Single = PaperClass.GetfloorLDMBG(g_db, mylayerid) * 1000
            ' Wall height is the mean of the two end heights less the floor offset: ends at 3000
            ' and 3400 with an offset of 1200 give 3200 - 1200 = 2000.
            dz = CStr((CSng(dz1) + CSng(dz2)) / 2 - downht)

            Dim nextpropid As Integer
            Dim property1 As String = ""
            Dim proppara As String = ""
            Dim proppara1 As String = ""
            Dim address As Integer = 0
            Getlay_cpt_property(itemID, inspt, property1, inpt, proppara, Nothing, proppara1, address)
            proppara1 = dz
            If address = 1 Then
                property1 = GetInsProperPapram(rec1.type, "楼层 顶标高(mm)")
                proppara = property1
            End If
            nextpropid = GetLay_cpt_propertyNextId()
            Insertlay_cpt_property(nextpropid, 0, property1, proppara, dz, proppara1, _
                               inspt.X, inspt.Y, inpt.X, inpt.Y)
            Dim nextitemId As Integer = GetLay_cpt_itemNextId()
            ' The new item keeps the pole, wall and text ids of the old item and points only at
            ' the new property record; this method does not remove the earlier item or property.
            Insertlay_cpt_item(nextitemId, nextpropid, itempoleID, itemwallID, itemtxtID)

            Return nextitemId
        End If

    End Function
    ''' <summary>
    ''' For supports that are not on MTCNO, the height is the support's up height less the floor
    ''' value times 1000, rounded by CInt: 3500 - 1200.4 = 2299.6 becomes 2300. The old item's label
    ''' fields are copied when present, and then new property and item records are inserted.
    ''' </summary>
    Private Function EditParam(ByVal jcfno As Integer, ByVal jcfid As Integer, ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim No As Integer = GetFNO(jcfno)
        If No = LayMTJClass.MTCNO Then
            Return EditParam1(jcfno, jcfid, fno, fid)
        End If
        Dim mylayerid As Integer = Getlayerfrom(Cadobj.CurPaper)
        Dim upht As Integer = 0
        Upht = GetJCCPTUpHeight(Cadobj, jcfno, jcfid)
        Dim downht As Single = PaperClass.GetfloorLDMBG(g_db, mylayerid) * 1000
        Dim dz As Integer = CInt(upht - downht)
        Dim rec1 As New GraphyRec
        Cadobj.GetRecByfid(fno, fid, rec1)
        Dim itemID As Integer = 0
        Dim itempoleID As Integer = 0
        Dim itemwallID As Integer = 0
        Dim itemtxtID As Integer = 0
        ' A status that does not resolve to item ids aborts with 0, so RightClick leaves that
        ' object unchanged.
        If Not Getlay_cpt_itemIds(rec1.status, itemID, itempoleID, itemwallID, itemtxtID) Then
            Return 0
        End If

        Dim property1 As String = ""
        Dim proppara As String = ""
        Dim dzstr As String = ""
        Dim proppara1 As String = ""
        Dim address As Integer = 0
        Dim propertypt, proppertypt1 As PointDouble
        propertypt = New PointDouble
        proppertypt1 = New PointDouble
        Dim nextId As Integer
        ' With itemID 0, the label fields stay empty and the points stay at the origin, yet
        ' a record is still inserted with the computed height.
        If itemID <> 0 Then

            If Not Getlay_cpt_property(itemID, propertypt, property1, proppertypt1, proppara, dzstr, proppara1, address) Then
                Return 0
            End If
            dzstr = CStr(dz)
            proppara1 = dzstr
            If address = 1 Then
                property1 = GetInsProperPapram(rec1.type, "楼层 顶标高(mm)")
                proppara = property1
            End If

            address = 0

        End If
        ' The height text is set again after the If block so the path with itemID 0 also carries
        ' it.
        dzstr = CStr(dz)
        proppara1 = dzstr
        Dim nextpropid As Integer = GetLay_cpt_propertyNextId()
        Insertlay_cpt_property(nextpropid, 0, property1, proppara, dzstr, proppara1, propertypt.X, propertypt.Y, proppertypt1.X, proppertypt1.Y)
        nextId = GetLay_cpt_itemNextId()
        Insertlay_cpt_item(nextId, nextpropid, itempoleID, itemwallID, itemtxtID)
        Return nextId
    End Function
    ''' <summary>
    ''' Reads the support's item ids from its record status. With no wall id, angle is 0, pt1 and
    ''' pt2 stay as passed, and height comes from the stored datum text, or from the floor height of
    ''' the support's paper when that text is not numeric. With a wall id, GetLay_cpt_tipboard_param
    ''' fills all outputs. Returns False only when a lookup fails.
    ''' </summary>
    Private Function GetTipBaordParam(ByVal fno As Integer, ByVal fid As Integer, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, _
                                             ByRef angle As Double, ByRef height As Double) As Boolean

        Dim rec As New GraphyRec
        Cadobj.GetRecByfid(fno, fid, rec)

        Dim itemID As Integer = 0
        Dim itempoleID As Integer = 0
        Dim itemwallID As Integer = 0
        Dim itemtxtID As Integer = 0
        If Not Getlay_cpt_itemIds(rec.status, itemID, itempoleID, itemwallID, itemtxtID) Then
            Return False
        End If

        If itemwallID = 0 Then
            angle = 0
            Dim datumproperty2 As String
            datumproperty2 = ""
            Dim ppropertypara1, ppropertypara2 As String
            ppropertypara1 = ""
            ppropertypara2 = ""
            Dim address As Integer = 0
            Getlay_cpt_property(itemID, New PointDouble, datumproperty2, New PointDouble, datumproperty2, ppropertypara1, ppropertypara2, address)
            If address = 1 Then
                datumproperty2 = GetInsProperPapram(rec.type, "基础顶绝对标高(mm)")
                ppropertypara2 = GetInsProperPapram(rec.type, "支撑点底标高(mm)")
            End If

            If Not IsNumeric(datumproperty2) Then
                Dim wfid As Integer = CInt(fno / 10000)
                Dim layid As Integer = Getlayerfrom(GetPaperIdByFno(fno))
                height = GetFloorHeight(layid)
            Else
                ' CInt rounds numeric text such as "1234.6" to 1235 before it is stored in the
                ' Double.
                height = CInt(datumproperty2)
            End If
            Return True

        End If
        If Not GetLay_cpt_tipboard_param(itemwallID, pt1.X, pt1.Y, pt2.X, pt2.Y, angle, height) Then
            Return False

        End If
        Return True

    End Function
    ''' <summary>
    ''' Rebuilds the selection setup: it sets the tip text, the normal tool over six selectable
    ''' layers and the digit cursor, fills jcfnos, and clears any selection.
    ''' </summary>
    Private Sub SetInitState()
        Cadobj.SetTipInfo(TipType.LeftControl, "请选择柱,墙", "")

        ' ReDim gives six entries, indexed 0 to 5: the two pole codes resolved on the type-1
        ' paper, then the four wall codes on the type-3 paper, all for the current layer.
        ReDim CNOArry(5)
        Dim layid As Integer = Getlayerfrom(Cadobj.CurPaper)
        Dim paperId As Integer = PaperClass.GetPaperId(1, layid)

        CNOArry(0) = GetRealCNO(paperId, PoleClass.ZCNO)
        CNOArry(1) = GetRealCNO(paperId, PoleClass.ZFCNO)

        ' After this reassignment, both the wall layers and jcfnos resolve against the type-3
        ' paper, the same paper that Getjcfnofid searches for supports.
        paperId = PaperClass.GetPaperId(3, layid)
        CNOArry(2) = GetRealCNO(paperId, WallClass.QCNO)
        CNOArry(3) = GetRealCNO(paperId, WallClass.QCNO1)
        CNOArry(4) = GetRealCNO(paperId, WallClass.QCNO2)
        CNOArry(5) = GetRealCNO(paperId, WallClass.QFCNO)

        Cadobj.SetTool(ToolInfo.Normal, CNOArry, True)

        Cadobj.SetCursor(CursorType.Digit)

        ReDim jcfnos(3)

        jcfnos(0) = GetRealCNO(paperId, LayMTJClass.MTCNO)
        jcfnos(1) = GetRealCNO(paperId, DJCTClass.CTCNO)
        jcfnos(2) = GetRealCNO(paperId, BaseClass.TJCNO)
        jcfnos(3) = GetRealCNO(paperId, DrawJCLClass.JCLCNO)
        Cadobj.ClearSelected(True)
    End Sub
End Class
