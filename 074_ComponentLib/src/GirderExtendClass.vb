' Extends beams so that pairs of them meet inside the columns they touch, as the progress text
' describes. Init asks for a distance, calls NewStep and runs ExtendGirder under a progress
' display. ExtendGirder grows each object on the PoleClass.ZCNO layer by that distance and gathers
' the beams on RealLCNO that overlap the grown outline. GetTowObjPt then finds where each pair of
' beams meets inside that outline. For each beam, ExtendGirder keeps the meeting point that lies
' farthest along it and rebuilds the beam up to that point.
Imports System.Windows.Forms
Imports CadLib
Imports CadLib.CadOperation
Imports CadLib.CadStruct

Imports Func.ComponentMath
Imports Func.GraphySizeClass
Imports Func.IDNumber
Imports Func.[Const]
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Runs the whole extension once, from Init; the mouse, leave and text handlers do nothing, and a
''' key press only resets state.
''' </summary>
Public Class GirderExtendClass
    Inherits GirderClass

    Public Sub New()

    End Sub

    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Init()
        ' Cancelling the dialog returns before NewStep, so the drawing is left untouched.
        Dim dlg As New ExtendDlg
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ' CInt rounds decimal text to even, so "12.5" gives 12 and "13.5" gives 14, and it throws
        ' on non-numeric text before any step is opened.
        Dim extendValue As Integer = CInt(dlg.txtMaxValue.Text)


        ' Called once before the batch, so every beam edit made by ExtendGirder follows a single
        ' new step.
        CadObj.NewStep()

        Dim proc As New Func.MarqueeProgressClass
        proc.StartProgress("梁在柱内相交...")
        ' An exception from ExtendGirder is only shown in a message box; edits made before the
        ' failure stay, and the repaint still runs.
        Try
            ExtendGirder(extendValue)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            proc.EndProgress()
        End Try
        proc.EndProgress()

        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' 左键单击事件
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="ret"></param>
    ''' <remarks></remarks>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

    End Sub

    ''' <summary>
    ''' 离开
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Leave()

    End Sub

    ''' <summary>
    ''' 右键单击事件
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="ret"></param>
    ''' <remarks></remarks>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

    End Sub

    ''' <summary>
    ''' 梁线外放适量后，OK
    ''' </summary>
    ''' <param name="extendValue"></param>
    ''' <remarks></remarks>
    Private Sub ExtendGirder(ByVal extendValue As Integer)
        Dim commonPaperNo As Integer
        Dim commonLayerNo As Integer
        Dim girderInfos() As Integer
        Dim tmpObj As GraphicsBlock
        Dim extenGraphy As CadLib.GraphicsBlock = Nothing
        Dim extendPath As System.Drawing.Drawing2D.GraphicsPath = Nothing

        ' The layer and paper come from the current paper; the column layer number is derived from
        ' that paper, while beams are read from the inherited RealLCNO layer.
        commonLayerNo = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)
        commonPaperNo = Func.PaperClass.GetPaperId(1, commonLayerNo)
        Dim realCLCNO As Integer
        realCLCNO = GetRealCNO(commonPaperNo, PoleClass.ZCNO)
        girderInfos = Nothing
        ' girderInfos receives the ids of the objects on the column layer; if there are none,
        ' nothing is extended.
        CadObj.GetAllObjs(realCLCNO, girderInfos)
        If girderInfos Is Nothing Then Exit Sub
        Dim i As Integer
        For i = 0 To girderInfos.Length - 1
            tmpObj = CadObj.GetObjValue(realCLCNO, girderInfos(i))
            If tmpObj Is Nothing Then Continue For

            extenGraphy = Nothing
            ' The column outline grown by extendValue serves two purposes: it is the overlap test
            ' for beams and, as a GraphicsPath, the region where meeting points must lie.
            Func.LayerObjectClass.GetExtenGraphy(CadObj, tmpObj, extendValue, extenGraphy)

            ' Only one path is held at a time: the previous column's path is disposed before the
            ' next is built, and the last one is disposed after the loop.
            If extendPath IsNot Nothing Then extendPath.Dispose()
            extendPath = New System.Drawing.Drawing2D.GraphicsPath
            Func.LayerObjectClass.GraphyTransPath(extenGraphy, extendPath)

            Dim mbr As New MBRVar
            ' The bounding box of the grown outline limits the layer query to beams near this
            ' column.
            Func.LayerObjectClass.GetMbrValue(extenGraphy, mbr)

            Dim tmpObjLs() As Integer = Nothing
            CadObj.GetLayerObj(RealLCNO, mbr.XMin, mbr.YMin, mbr.XMax,
                             mbr.YMax, tmpObjLs, True)
            If tmpObjLs Is Nothing Then Continue For

            ' Rebuilt for each column, so each column is judged on its own. It maps a beam id (as
            ' a string) to a 1-based Collection: item 1 is the recorded distance, which starts at
            ' the beam's own length, and item 2 is the chosen point, which starts as Nothing.
            Dim girderInfos2 As New Collection
            Dim j As Integer
            ' The outer index stops one short of the end because the inner loop pairs each beam
            ' with every later one; an id set to 0 marks a beam already rejected.
            For j = 0 To tmpObjLs.Length - 2
                If tmpObjLs(j) = 0 Then Continue For
                Dim tmpObj1 As CadLib.GraphicsBlock = CadObj.GetObjValue(RealLCNO, tmpObjLs(j))
                If tmpObj1 Is Nothing Then Continue For
                ' Pen code 7 objects are dropped and zeroed so later outer passes skip them.
                If tmpObj1.PenCode = 7 Then
                    tmpObjLs(j) = 0
                    Continue For
                End If
                ' Beams that do not overlap the grown outline are dropped the same way.
                If Func.OverlayClass.IsLineOverAreaGraphy(tmpObj1, extenGraphy) = False Then
                    tmpObjLs(j) = 0
                    Continue For
                End If
                Dim begPt1 As PointDouble
                Dim endPt1 As PointDouble
                GetBegEndPt(tmpObj1, begPt1, endPt1)
                If girderInfos2.Contains(CStr(tmpObjLs(j))) = False Then
                    Dim tmpColl As New Collection
                    tmpColl.Add(tmpObj1.CalcLen)
                    tmpColl.Add(Nothing)
                    girderInfos2.Add(tmpColl, CStr(tmpObjLs(j)))
                End If
                Dim a As Integer
                For a = j + 1 To tmpObjLs.Length - 1
                    Dim tmpObj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(RealLCNO, tmpObjLs(a))
                    If tmpObj2 Is Nothing Then Continue For
                    If tmpObj2.PenCode = 7 Then
                        tmpObjLs(a) = 0
                        Continue For
                    End If
                    If Func.OverlayClass.IsLineOverAreaGraphy(tmpObj2, extenGraphy) = False Then
                        tmpObjLs(a) = 0
                        Continue For
                    End If
                    If girderInfos2.Contains(CStr(tmpObjLs(a))) = False Then
                        Dim tmpColl2 As New Collection
                        tmpColl2.Add(tmpObj2.CalcLen)
                        tmpColl2.Add(Nothing)
                        girderInfos2.Add(tmpColl2, CStr(tmpObjLs(a)))
                    End If
                    Dim faceSetting As Boolean = False
                    ' Returns the meeting point inside the grown path, or an empty point;
                    ' faceSetting comes back True for collinear lines and for every arc pair.
                    Dim itPt As PointDouble = GetTowObjPt(tmpObj1, tmpObj2, extendPath, faceSetting)
                    If IsPtDblNothing(itPt) = False Then
                        ' A straight beam keeps the point farthest from either end. For a 100-long
                        ' beam from (0,0) to (100,0), the stored value starts at 100. A point at
                        ' (110,0) is 110 from the start, so it is stored with 110. A point at
                        ' (50,0) is 50 from each end and is ignored.
                        If TypeOf tmpObj1 Is CadLib.PolyLineBlock Then
                            Dim tmpCol As Collection = girderInfos2.Item(CStr(tmpObjLs(j)))
                            Dim maxDistance As Double = tmpCol(1)
                            ' A collinear point replaces the stored point but keeps the stored
                            ' distance, and only while that distance is under the length plus 1.
                            ' With a length of 100 and 120 stored, 120 < 101 fails, so the
                            ' collinear point is dropped.
                            If faceSetting Then
                                If maxDistance < tmpObj1.CalcLen + 1 Then
                                    tmpCol.Clear()
                                    tmpCol.Add(maxDistance)
                                    tmpCol.Add(itPt)
                                End If
                            Else
                                Dim distance1 As Double = CalcDistance(begPt1, itPt)
                                Dim distance2 As Double = CalcDistance(endPt1, itPt)
                                If distance1 > maxDistance OrElse distance2 > maxDistance Then
                                    If distance1 > distance2 Then
                                        maxDistance = distance1
                                    Else
                                        maxDistance = distance2
                                    End If
                                    tmpCol.Clear()
                                    tmpCol.Add(maxDistance)
                                    tmpCol.Add(itPt)
                                End If
                            End If
                        Else
                            Dim tmpCol As Collection = girderInfos2.Item(CStr(tmpObjLs(j)))
                            Dim maxDistance As Double = tmpCol(1)
                            If faceSetting Then
                                ' A point already recorded past an end wins over an arc-to-arc point.
                                If maxDistance <= tmpObj1.CalcLen + 1 Then
                                    tmpCol.Clear()
                                    tmpCol.Add(maxDistance)
                                    tmpCol.Add(itPt)
                                End If
                            Else
                                Dim originPt1 As PointDouble = GetOriginPtByMbr(tmpObj1.DblMbr)
                                Dim r1 As Double = GetRadiusByMbr(tmpObj1.DblMbr)
                                ' With StartAng 30 and EndAng 90, beg1 is 330 and end1 is 270.
                                Dim end1 As Double = 360 - CType(tmpObj1, CadLib.ArcBlock).EndAng
                                Dim beg1 As Double = 360 - CType(tmpObj1, CadLib.ArcBlock).StartAng
                                Dim angTmp As Double = GetArcAngleByPt(originPt1, r1, end1, beg1, itPt)
                                Dim tmpDistance As Double = 0
                                ' Angles are flipped as 360 minus the stored angle, as everywhere
                                ' in this class. A meeting angle past either end of the span gives
                                ' the arc length from the opposite end. An angle inside the span
                                ' means the arc already reaches the point, so only the second beam
                                ' is updated.
                                If angTmp > beg1 Then
                                    tmpDistance = GetArcLen(originPt1, r1, end1, angTmp)
                                ElseIf angTmp < end1 Then
                                    tmpDistance = GetArcLen(originPt1, r1, angTmp, beg1)
                                End If

                                ' The arc length out to the point must beat the stored value,
                                ' which starts at the arc's own CalcLen.
                                If tmpDistance > maxDistance Then
                                    maxDistance = tmpDistance
                                    tmpCol.Clear()
                                    tmpCol.Add(maxDistance)
                                    tmpCol.Add(itPt)
                                End If
                            End If
                        End If
                        Dim begPt2 As PointDouble
                        Dim endPt2 As PointDouble
                        ' The second beam of the pair is updated with the same point by the same
                        ' rules.
                        GetBegEndPt(tmpObj2, begPt2, endPt2)
                        If TypeOf tmpObj2 Is CadLib.PolyLineBlock Then
                            Dim tmpCol As Collection = girderInfos2.Item(CStr(tmpObjLs(a)))
                            Dim maxDistance As Double = tmpCol(1)

                            ' For a straight second beam, the collinear update and the distance
                            ' test both run. A point farther than the stored distance can
                            ' therefore overwrite a collinear update made just before.
                            If faceSetting = True AndAlso maxDistance < tmpObj2.CalcLen + 1 Then
                                tmpCol.Clear()
                                tmpCol.Add(maxDistance)
                                tmpCol.Add(itPt)
                            End If

                            Dim distance1 As Double = CalcDistance(begPt2, itPt)
                            Dim distance2 As Double = CalcDistance(endPt2, itPt)
                            If distance1 > maxDistance OrElse distance2 > maxDistance Then
                                If distance1 > distance2 Then
                                    maxDistance = distance1
                                Else
                                    maxDistance = distance2
                                End If
                                tmpCol.Clear()
                                tmpCol.Add(maxDistance)
                                tmpCol.Add(itPt)
                            End If
                        Else
                            Dim tmpCol As Collection = girderInfos2.Item(CStr(tmpObjLs(a)))
                            Dim maxDistance As Double = tmpCol(1)
                            If faceSetting Then
                                If maxDistance < tmpObj2.CalcLen + 1 Then
                                    tmpCol.Clear()
                                    tmpCol.Add(maxDistance)
                                    tmpCol.Add(itPt)
                                End If
                            Else
                                Dim originPt1 As PointDouble = GetOriginPtByMbr(tmpObj2.DblMbr)
                                Dim r1 As Double = GetRadiusByMbr(tmpObj2.DblMbr)
                                Dim end1 As Double = 360 - CType(tmpObj2, CadLib.ArcBlock).EndAng
                                Dim beg1 As Double = 360 - CType(tmpObj2, CadLib.ArcBlock).StartAng
                                Dim angTmp As Double = GetArcAngleByPt(originPt1, r1, end1, beg1, itPt)
                                Dim tmpDistance As Double = 0
                                If angTmp > beg1 Then
                                    tmpDistance = GetArcLen(originPt1, r1, end1, angTmp)
                                ElseIf angTmp < end1 Then
                                    tmpDistance = GetArcLen(originPt1, r1, angTmp, beg1)
                                Else
                                    ' The arc already reaches the point, so the loop moves on to
                                    ' the next partner without touching this record.
                                    Continue For
                                End If

                                If tmpDistance > maxDistance Then
                                    maxDistance = tmpDistance
                                    tmpCol.Clear()
                                    tmpCol.Add(maxDistance)
                                    tmpCol.Add(itPt)
                                End If
                            End If
                        End If
                    End If
                Next a
            Next j
            Dim p As Integer
            ' After all pairs are checked, only beams whose record holds a point in item 2 are
            ' rebuilt.
            For p = 0 To tmpObjLs.Length - 1
                If girderInfos2.Contains(CStr(tmpObjLs(p))) = False Then Continue For
                Dim tmpColl As Collection = girderInfos2.Item(CStr(tmpObjLs(p)))
                If tmpColl(2) Is Nothing Then Continue For
                Dim r As New CadLib.GraphyRec
                ' The beam is re-read with a GraphyRec so that its type is available for the width
                ' lookup and for writing back.
                Dim tmpObj1 As CadLib.GraphicsBlock = CadObj.GetObjValue(RealLCNO, tmpObjLs(p), r)

                ' The type's width is halved and stored as an Integer, rounding to even: a width
                ' of 25 gives 12, and 27 gives 14.
                Dim girderW As Integer = GetGirderWidth(Func.DBOperationClass.GetPubId(r.type)) / 2
                Dim itPt As PointDouble = tmpColl(2)

                If TypeOf tmpObj1 Is CadLib.PolyLineBlock Then
                    Dim begPt As PointDouble
                    Dim endPt As PointDouble
                    GetBegEndPt(tmpObj1, begPt, endPt)
                    Dim l1(), l2() As CadLib.PointDouble
                    l1 = Nothing
                    l2 = Nothing


                    ' The end farther from the point is kept and the nearer end is replaced. For
                    ' beg (0,0), end (100,0) and point (110,0), beg is 110 away and end is 10, so
                    ' the new centre segment runs from (0,0) to (110,0).
                    Dim begItLen As Double = CalcDistance(begPt, itPt)
                    Dim endItLen As Double = CalcDistance(endPt, itPt)
                    Dim tmpP1 As CadLib.PointDouble
                    Dim tmpP2 As CadLib.PointDouble
                    If begItLen > endItLen Then
                        tmpP2 = begPt
                        tmpP1 = itPt
                    Else
                        tmpP2 = itPt
                        tmpP1 = endPt
                    End If


                    ' The centre segment and half width go to GetGirderPs; its two outputs go to
                    ' EditL with the beam id and type.
                    GetGirderPs(tmpP2, tmpP1, girderW, l1, l2)
                    EditL(l1, l2, RealLCNO, tmpObjLs(p), r.type)
                Else
                    Dim begPt As PointDouble
                    Dim endPt As PointDouble
                    GetBegEndPt(tmpObj1, begPt, endPt)
                    Dim originPt1 As PointDouble = GetOriginPtByMbr(tmpObj1.DblMbr)
                    Dim r1 As Double = GetRadiusByMbr(tmpObj1.DblMbr)
                    Dim end1 As Double = 360 - CType(tmpObj1, CadLib.ArcBlock).EndAng
                    Dim beg1 As Double = 360 - CType(tmpObj1, CadLib.ArcBlock).StartAng
                    Dim angTmp As Double = GetArcAngleByPt(originPt1, r1, end1, beg1, itPt)
                    ' A point past the start angle moves the start. A point before the end angle
                    ' moves the end; a point inside the span leaves both.
                    If angTmp > beg1 Then
                        end1 = end1
                        beg1 = angTmp
                    ElseIf angTmp < end1 Then
                        end1 = angTmp
                        beg1 = beg1
                    End If
                    ' The angles passed on are still in the flipped 360-minus form, together with
                    ' the half width, layer, id and type.
                    EditArcL(originPt1, r1, end1, beg1, girderW, RealLCNO, tmpObjLs(p), r.type)
                End If
            Next p
        Next i
        If extendPath IsNot Nothing Then extendPath.Dispose()

    End Sub

#Region ""


    ''' <summary>
    ''' 获得二者的交点
    ''' </summary>
    ''' <param name="Obj1"></param>
    ''' <param name="Obj2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTowObjPt(ByVal Obj1 As CadLib.GraphicsBlock, ByVal Obj2 As CadLib.GraphicsBlock, ByVal path As  _
        System.Drawing.Drawing2D.GraphicsPath, ByRef IsParallel As Boolean) As CadLib.PointDouble
        ' Candidate meeting points are gathered first and then filtered against the path.
        Dim aItPt() As CadLib.PointDouble = Nothing
        If TypeOf Obj1 Is CadLib.PolyLineBlock Then
            Dim begPt1 As CadLib.PointDouble
            Dim endPt1 As CadLib.PointDouble
            Obj1.GetBegEndPoint(begPt1, endPt1)

            If TypeOf (Obj2) Is CadLib.PolyLineBlock Then
                Dim begPt2 As CadLib.PointDouble
                Dim endPt2 As CadLib.PointDouble
                Obj2.GetBegEndPoint(begPt2, endPt2)

                ' For two straight beams, the single intersection of the lines through their end
                ' points is used.
                Dim itPt As CadLib.PointDouble = Func.ComponentMath.GetTowLineIntersecPt(begPt1, endPt1, begPt2, endPt2)  ''卧梁要获得的交点
                If Func.ComponentMath.IsPtDblNothing(itPt) Then
                    ' If collinear, the second beam's end points become candidates and IsParallel
                    ' is set. If parallel but apart, there is no meeting point.
                    If Func.ComponentMath.IsOnSameLine(begPt1, endPt1, begPt2, endPt2) Then
                        ReDim aItPt(1)
                        aItPt(0) = begPt2
                        aItPt(1) = endPt2
                        IsParallel = True
                    Else

                        Return Nothing

                    End If
                Else
                    ReDim aItPt(0)
                    aItPt(0) = itPt
                End If
            Else
                ' For a line and an arc, the arc angles are flipped the same way the caller flips
                ' them.
                Dim originPt1 As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
                Dim r1 As Double = Func.ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
                Dim end1 As Double = 360 - CType(Obj2, CadLib.ArcBlock).EndAng
                Dim beg1 As Double = 360 - CType(Obj2, CadLib.ArcBlock).StartAng
                Func.ComponentMath.GetArcLineIntersectPt(begPt1, endPt1, originPt1, r1, end1, beg1, aItPt)
            End If
        Else
            Dim originPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
            Dim r As Double = Func.ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
            Dim end1 As Double = 360 - CType(Obj1, CadLib.ArcBlock).EndAng
            Dim beg1 As Double = 360 - CType(Obj1, CadLib.ArcBlock).StartAng
            ' An arc first and a line second use the same routine, with the line's end points.
            If TypeOf (Obj2) Is CadLib.PolyLineBlock Then
                    Dim begPtTmp As CadLib.PointDouble
                    Dim endPtTmp As CadLib.PointDouble
                    Obj2.GetBegEndPoint(begPtTmp, endPtTmp)
                GetArcLineIntersectPt(begPtTmp, endPtTmp, originPt, r, end1, beg1, aItPt)
            Else
                Dim originPt2 As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
                Dim r2 As Double = Func.ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
                Dim end2 As Double = 360 - CType(Obj2, CadLib.ArcBlock).EndAng
                Dim beg2 As Double = 360 - CType(Obj2, CadLib.ArcBlock).StartAng
                ' Two arcs always set IsParallel, even when no candidate is found.
                GetTowArcIntersectPt(originPt, r, end1, beg1, originPt2, r2, end2, beg2, aItPt)
                IsParallel = True
            End If
        End If

        ' IsParallel is only ever set to True, never reset, so the caller must pass False.
        If aItPt Is Nothing Then Return Nothing


        Dim i As Integer
        ' Each candidate is converted by PointDblToPoint and tested with GraphicsPath.IsVisible.
        ' The first one inside the path wins, so for collinear beams the second beam's start is
        ' tried before its end.
        For i = 0 To aItPt.Length - 1

            If path.IsVisible(PointDblToPoint(aItPt(i))) Then
                Return aItPt(i)
            End If

        Next

        ' When no candidate lies inside the path, Nothing is returned, and callers detect this
        ' with IsPtDblNothing.
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' 移除事物
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' A key press only calls ResetState; no drawing edit is made.
        ResetState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
End Class
