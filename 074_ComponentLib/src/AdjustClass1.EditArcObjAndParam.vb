' Rebuilds one arc-shaped component that is drawn as a centre arc on layer fno, two offset arcs on
' fno1 and fno2 and a text label on fno3, all sharing one fid, and keeps its parameter record in
' LayParamClass in step. EditArcObj reads the current arcs and removes their closing lines. It
' then classifies the old parameter record with IsType, copies its heights into a new record
' through the matching GetParam and ApendParam pair, and stores the new id in the graphic record's
' status before redrawing. The status field is the link: IsType and each GetParam overload that
' takes fno and fid find their parameters through it. SetWallColor colours all four layers of one
' fid according to the class name of its type.
Imports Func.DBOperationClass
Imports Func.ComponentMath
Imports CadLib
Imports Func
Imports Func.DataDbClass
Imports System.math
Partial Public Class AdjustClass1
    Inherits BaseComponet

    ''' <summary>
    ''' Redraws component fid as arcs from StartAngle to EndAngle, keeping the existing radius; cpt
    ''' is used only by DeleteArcCloseLine. DeleteArcCloseLine runs before the parameter lookups. So
    ''' if IsType returns 3, or the old heights cannot be read, the sub returns with the closing
    ''' lines already gone and no arc edited.
    ''' </summary>
    Private Sub EditArcObj(ByVal fid As Integer, ByVal cpt As PointDouble, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim arc As New ArcBlock
        Dim pt4 As PointDouble
        Dim pt5 As PointDouble
        Dim pt6 As PointDouble
        Dim pt7 As PointDouble
        Dim pt8 As PointDouble
        Dim pt9 As PointDouble

        With CadObj
            .GetObjValue(arc, fno1, fid)
        End With
        Call GetBegEndPt(arc, pt4, pt5)


        With CadObj
            .GetObjValue(arc, fno2, fid)
        End With
        Call GetBegEndPt(arc, pt6, pt7)

        With CadObj
            .GetObjValue(arc, fno, fid)
        End With
        Call GetBegEndPt(arc, pt8, pt9)

        Call DeleteArcCloseLine(pt8, pt9, pt4, pt5, pt6, pt7, cpt)

        Dim r As New GraphyRec

        CadObj.GetRecByfid(fno, fid, r)

        ' Half the component's thickness, assigned from a Double to an Integer with banker's
        ' rounding. For example, 240 gives 120, and 241 gives 120.5, which rounds to 120.
        Dim pl As Integer = GetPlyByType(r.type) / 2

        Dim gid As Integer = 0
        ' Category 0 gets a fresh default record, 1 copies the up and down heights, 2 copies
        ' per-end heights plus end points, and 3 (no readable record) aborts.
        Dim intRes As Integer = IsType(fno, fid)
        If intRes = 0 Then
            gid = ApendParam()
        ElseIf intRes = 1 Then
            Dim upheight As String = "", downheight As String = ""
            If Not GetParam(fno, fid, upheight, downheight) Then
                Return
            End If
            gid = ApendParam(upheight, downheight)
        ElseIf intRes = 2 Then
            ' In this call the locals are matched to the GetParam parameters by position, so
            ' downheight receives the second end's up height and zcdheight receives the down
            ' height. ApendParam below takes them in the same positions, so each value lands in
            ' its matching field.
            Dim upheight As String = "", downheight As String = "", zcdheight As String = ""
            Dim pts As New PointDouble, pte As New PointDouble
            ' Uses the current end points of the fno arc as pt1 and pt2, so the heights are
            ' evaluated at those points.
            arc.GetBegEndPoint(pts, pte)
            If Not GetParam(fno, fid, pts, upheight, pte, downheight, zcdheight) Then
                Return
            End If
            gid = ApendParam(upheight, pts, downheight, pte, zcdheight, "", 0)
        Else
            Exit Sub
        End If

        ' Written before the EditArc calls so that all three arcs and the label are saved with the
        ' new parameter id, replacing the old one in status.
        r.status = gid

        ' All three arcs share the centre arc's origin and angles. With radius R and pl = 120,
        ' fno1 gets R-120 and fno2 gets R+120, so the component is 240 wide.
        EditArc(fno, r, CadObj, GetOriginPtByMbr(arc.DblMbr), GetRadiusByMbr(arc.DblMbr), StartAngle, EndAngle)
        EditArc(fno1, r, CadObj, GetOriginPtByMbr(arc.DblMbr), GetRadiusByMbr(arc.DblMbr) - pl, StartAngle, EndAngle)
        EditArc(fno2, r, CadObj, GetOriginPtByMbr(arc.DblMbr), GetRadiusByMbr(arc.DblMbr) + pl, StartAngle, EndAngle)

        Dim Txtobj As TextObjectBlock

        Txtobj = New TextObjectBlock
        Txtobj.TextSize = 120
        Txtobj.TextStr = GetNameByType(r.type)
        ' The label is placed at the centre radius, offset pl + 200 (320 when pl is 120), which
        ' keeps it clear of the outer arc.
        Call CalcArcLabPos(Txtobj, GetOriginPtByMbr(arc.DblMbr), GetRadiusByMbr(arc.DblMbr), StartAngle, EndAngle, 120, pl + 200)

        CadObj.EditObject(fno3, r.fid, Txtobj, r)
    End Sub
    ''' <summary>
    ''' Creates a category-0 record: a new item id linked to new property and param ids. The
    ''' property is written with flag 1, which is the flag IsType reads back as category 0. The item
    ''' id is returned so the caller can store it in status.
    ''' </summary>
    Private Function ApendParam() As Integer
        Dim fid As Integer = LayParamClass.GetLay_cpt_itemNextId()
        Dim pcpitemId As Integer = LayParamClass.GetLay_cpt_propertyNextId()
        Dim cparamId As Integer = LayParamClass.GetLay_ParamNextId()
        LayParamClass.Insertlay_cpt_item(fid, pcpitemId, 0, 0, cparamId)
        LayParamClass.Insertlay_cpt_property(pcpitemId, 1)

        Return fid
    End Function
    ''' <summary>
    ''' Looks up the parameter item through the status of record fid on layer fno and returns its up
    ''' and down heights. It returns False if either the item or the property lookup fails, leaving
    ''' the ByRef strings as passed.
    ''' </summary>
    Private Function GetParam(ByVal fno As Integer, ByVal fid As Integer, ByRef upheight As String, ByRef downheight As String) As Boolean
        Dim cpt_itemid As Integer = 0, pcpid As Integer = 0
        Dim r As New GraphyRec
        CadObj.GetRecByfid(fno, fid, r)
        cpt_itemid = 0
        pcpid = 0
        If Not LayParamClass.Getlay_cpt_itemIds(r.status, cpt_itemid, id2:=0, id3:=pcpid, id4:=0) Then
            Return False
        End If
        If Not LayParamClass.Getlay_cpt_property(cpt_itemid, pt1:=Nothing, upHeight1:=upheight, pt2:=Nothing, upheight2:=Nothing, downheight:=downheight, zcdheight:=Nothing, isproper:=0) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same lookup as the overload above, but id is already a parameter item id instead of a
    ''' graphic record.
    ''' </summary>
    Private Function GetParam(ByVal id As Integer, ByRef upheight As String, ByRef downheight As String) As Boolean
        Dim cpt_itemid As Integer = 0, pcpid As Integer = 0

        cpt_itemid = 0
        pcpid = 0
        If Not LayParamClass.Getlay_cpt_itemIds(id, cpt_itemid, id2:=0, id3:=pcpid, id4:=0) Then
            Return False
        End If
        If Not LayParamClass.Getlay_cpt_property(cpt_itemid, pt1:=Nothing, upHeight1:=upheight, pt2:=Nothing, upheight2:=Nothing, downheight:=downheight, zcdheight:=Nothing, isproper:=0) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Creates a record with flag 0 that stores one up height for both ends and a null zcdheight.
    ''' Unlike the seven-argument ApendParam, it writes no end points.
    ''' </summary>
    Private Function ApendParam(ByVal upheight As String, ByVal downdheight As String) As Integer
        Dim cpt_itemid As Integer = LayParamClass.GetLay_cpt_itemNextId()
        Dim pcpitemId As Integer = LayParamClass.GetLay_cpt_propertyNextId()
        Dim cparamId As Integer = LayParamClass.GetLay_ParamNextId()

        LayParamClass.Insertlay_cpt_item(cpt_itemid, pcpitemId, 0, 0, cparamId)
        LayParamClass.Insertlay_cpt_property1(pcpitemId, 0, upheight1:=upheight, upheight2:=upheight, downheight:=downdheight, zcdheight:=vbNullString)
        Return cpt_itemid
    End Function
    ''' <summary>
    ''' Returns the up heights at pt1 and pt2 for object fid. The stored start and end points and
    ''' heights define a height profile. Polylines interpolate it along the straight segment, and
    ''' arcs interpolate it around the arc's bounding-box centre between the object's current end
    ''' points.
    ''' </summary>
    Private Function GetParam(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByRef upheight1 As String, ByVal pt2 As PointDouble, ByRef upheight2 As String, ByRef downheight As String) As Boolean
        Dim obj As GraphicsBlock = Nothing
        Dim cpt_itemid As Integer = 0, pcpid As Integer = 0
        Dim r As New GraphyRec
        obj = CadObj.GetObjValue(fno, fid, r)
        cpt_itemid = 0
        pcpid = 0
        If Not LayParamClass.Getlay_cpt_itemIds(r.status, cpt_itemid, id2:=0, id3:=pcpid, id4:=0) Then
            Return False
        End If
        Dim StartPoint As New PointDouble, EndPoint As New PointDouble
        Dim upheight As String = "", upheight_ As String = ""

        If Not LayParamClass.Getlay_cpt_property(cpt_itemid, StartPoint, upheight, EndPoint, upheight_, downheight, vbNullString, 0) Then
            Return False
        End If

        ' A match at either stored end point returns the stored height at that point, and only in
        ' that case is pt2's height computed. Or evaluates both tests.
        If IsSamePoint(pt1, StartPoint) Or IsSamePoint(pt1, EndPoint) Then
            upheight1 = If(IsSamePoint(pt1, EndPoint), upheight_, upheight)

            If TypeOf obj Is PolyLineBlock Then
                upheight2 = CalHeight(StartPoint, upheight, EndPoint, upheight_, pt2)
            Else

                '圆弧处理
                Dim org2 As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                Dim arcCpt1 As New PointDouble, arcCpt2 As New PointDouble
                obj.GetBegEndPoint(arcCpt1, arcCpt2)
                upheight2 = CalHeight(arcCpt1, upheight, arcCpt2, upheight_, pt2, org2)
            End If
        Else
            ' pt1 lies inside the span, so its height is interpolated and pt2 is taken to be at
            ' the stored end point's side. For example, stored heights 3.0 and 4.0 with pt1 at the
            ' middle of a polyline give 3.5 for upheight1 and 4.0 for upheight2.
            If TypeOf obj Is PolyLineBlock Then
                upheight1 = CalHeight(StartPoint, upheight, EndPoint, upheight_, pt1)
            Else
                Dim org1 As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                Dim arcCpt1 As New PointDouble, arcCpt2 As New PointDouble
                obj.GetBegEndPoint(arcCpt1, arcCpt2)
                upheight1 = CalHeight(arcCpt1, upheight, arcCpt2, upheight_, pt1, org1)
            End If
            upheight2 = upheight_
        End If
        Return True
    End Function
    ''' <summary>
    ''' Variant of the overload above, for an object already loaded and an item id already known.
    ''' Because upheight2 is ByVal, only upheight1 and downheight reach the caller.
    ''' </summary>
    Private Function GetParam(ByVal obj As GraphicsBlock, ByVal id As Integer, ByVal pt1 As PointDouble, ByRef upheight1 As String, ByVal pt2 As PointDouble, ByVal upheight2 As String, ByRef downheight As String) As Boolean
        Dim cpt_itemid As Integer = 0, pcpid As Integer = 0


        Dim StartPoint As New PointDouble, EndPoint As New PointDouble
        Dim upheight As String = "", upheight_ As String = ""
        cpt_itemid = 0
        pcpid = 0
        If Not LayParamClass.Getlay_cpt_itemIds(id, cpt_itemid, id2:=0, id3:=pcpid, id4:=0) Then
            Return False
        End If
        If Not LayParamClass.Getlay_cpt_property(cpt_itemid, StartPoint, upheight, EndPoint, upheight_, downheight, vbNullString, 0) Then
            Return False
        End If

        If IsSamePoint(pt1, StartPoint) Or IsSamePoint(pt1, EndPoint) Then
            ' The stored start height is used whichever stored end pt1 matches.
            upheight1 = upheight

            If TypeOf obj Is PolyLineBlock Then
                upheight2 = CalHeight(StartPoint, upheight, EndPoint, upheight_, pt2)
            Else
                '圆弧处理
                Dim org2 As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                Dim arcCpt1 As New PointDouble, arcCpt2 As New PointDouble
                obj.GetBegEndPoint(arcCpt1, arcCpt2)
                upheight2 = CalHeight(arcCpt1, upheight, arcCpt2, upheight_, pt2, org2)
            End If
        Else
            If TypeOf obj Is PolyLineBlock Then
                upheight1 = CalHeight(StartPoint, upheight, EndPoint, upheight_, pt1)
            Else
                Dim org1 As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                Dim arcCpt1 As New PointDouble, arcCpt2 As New PointDouble
                obj.GetBegEndPoint(arcCpt1, arcCpt2)
                upheight1 = CalHeight(arcCpt1, upheight, arcCpt2, upheight_, pt1, org1)
            End If
            upheight2 = upheight_
        End If
        Return True
    End Function
    ''' <summary>
    ''' Creates a category-2 record. The item's param id is 0, and both end points are stored as X
    ''' and Y coordinates next to their heights, so IsType later finds a non-empty start point.
    ''' </summary>
    Private Function ApendParam(ByVal upheight1 As String, ByVal pt1 As PointDouble, ByVal upheight2 As String, ByVal pt2 As PointDouble, ByVal downheight As String, ByVal zcdheight As String, ByVal Isproper As Integer) As Integer
        Dim cpt_itemid As Integer = LayParamClass.GetLay_cpt_itemNextId()
        Dim pcpitemId As Integer = LayParamClass.GetLay_cpt_propertyNextId()

        LayParamClass.Insertlay_cpt_item(cpt_itemid, pcpitemId, 0, 0, 0)
        LayParamClass.Insertlay_cpt_property(pcpitemId, Isproper, upheight1, upheight2, downheight, zcdheight, pt1.X, pt1.Y, pt2.X, pt2.Y)
        Return cpt_itemid
    End Function
    ''' <summary>
    ''' Classifies a component's parameter record. It returns 3 when the item or property lookup
    ''' fails, and 0 when the isproper flag is 1. Otherwise it returns 1 when no start point is
    ''' stored, and 2 when one is.
    ''' </summary>
    Private Function IsType(ByVal fno As Integer, ByVal fid As Integer) As Integer
        '0:墙柱 1:独立基础 2:条形基础,3:其他
        Dim cpt_itemid As Integer = 0, pcpid As Integer = 0
        Dim r As New GraphyRec
        cpt_itemid = 0
        pcpid = 0
        CadObj.GetRecByfid(fno, fid, r)
        If Not LayParamClass.Getlay_cpt_itemIds(r.status, cpt_itemid, id2:=0, id3:=pcpid, id4:=0) Then
            Return 3
        End If
        Dim iscalheight As Integer = 0
        Dim StartPoint As PointDouble = New PointDouble
        If Not LayParamClass.Getlay_cpt_property(cpt_itemid, StartPoint, upHeight1:=vbNullString, pt2:=Nothing, upheight2:=vbNullString, downheight:=vbNullString, zcdheight:=vbNullString, isproper:=iscalheight) Then
            Return 3
        End If
        If iscalheight = 1 Then '墙柱
            Return 0
        Else
            ' Records made by the two-argument ApendParam store no points and fall here; records
            ' made by the seven-argument one store points and reach 2.
            If IsPtDblNothing(StartPoint) Then '独立基础
                Return 1
            Else '条形基础
                Return 2
            End If
        End If
    End Function

    ''' <summary>
    ''' Applies one colour index to the centre, both offset layers and the label of fid. The first
    ''' matching class name decides the colour, and the first and the last listed names both map to
    ''' 1.
    ''' </summary>
    Public Sub SetWallColor(ByVal type As Integer, ByVal fid As Integer)
        Dim name As String = GetClassName(type)

        If name = "砼外墙" Then
            Call CadObj.SetGraphyColor(fno, fid, 1)
            Call CadObj.SetGraphyColor(fno1, fid, 1)
            Call CadObj.SetGraphyColor(fno2, fid, 1)
            Call CadObj.SetGraphyColor(fno3, fid, 1)
            Return
        End If

        If name = "砼内墙" Then
            Call CadObj.SetGraphyColor(fno, fid, 3)
            Call CadObj.SetGraphyColor(fno1, fid, 3)
            Call CadObj.SetGraphyColor(fno2, fid, 3)
            Call CadObj.SetGraphyColor(fno3, fid, 3)
            Return
        End If

        If name = "电梯井墙" Then
            Call CadObj.SetGraphyColor(fno, fid, 5)
            Call CadObj.SetGraphyColor(fno1, fid, 5)
            Call CadObj.SetGraphyColor(fno2, fid, 5)
            Call CadObj.SetGraphyColor(fno3, fid, 5)
            Return
        End If

        If name = "砌体外墙" Then
            Call CadObj.SetGraphyColor(fno, fid, 7)
            Call CadObj.SetGraphyColor(fno1, fid, 7)
            Call CadObj.SetGraphyColor(fno2, fid, 7)
            Call CadObj.SetGraphyColor(fno3, fid, 7)
            Return
        End If

        If name = "砌体内墙" Then
            Call CadObj.SetGraphyColor(fno, fid, 9)
            Call CadObj.SetGraphyColor(fno1, fid, 9)
            Call CadObj.SetGraphyColor(fno2, fid, 9)
            Call CadObj.SetGraphyColor(fno3, fid, 9)
            Return
        End If
        If name = "间壁墙" Then
            Call CadObj.SetGraphyColor(fno, fid, 11)
            Call CadObj.SetGraphyColor(fno1, fid, 11)
            Call CadObj.SetGraphyColor(fno2, fid, 11)
            Call CadObj.SetGraphyColor(fno3, fid, 11)
            Return
        End If

        If name = "砖基础" Then
            Call CadObj.SetGraphyColor(fno, fid, 13)
            Call CadObj.SetGraphyColor(fno1, fid, 13)
            Call CadObj.SetGraphyColor(fno2, fid, 13)
            Call CadObj.SetGraphyColor(fno3, fid, 13)
            Return
        End If
        If name = "栏板" Then
            Call CadObj.SetGraphyColor(fno, fid, 15)
            Call CadObj.SetGraphyColor(fno1, fid, 15)
            Call CadObj.SetGraphyColor(fno2, fid, 15)
            Call CadObj.SetGraphyColor(fno3, fid, 15)
            Return
        End If

        If name = "栏杆" Then
            Call CadObj.SetGraphyColor(fno, fid, 17)
            Call CadObj.SetGraphyColor(fno1, fid, 17)
            Call CadObj.SetGraphyColor(fno2, fid, 17)
            Call CadObj.SetGraphyColor(fno3, fid, 17)
            Return
        End If

        If name = "条形基础(桩承台)" Then
            Call CadObj.SetGraphyColor(fno, fid, 1)
            Call CadObj.SetGraphyColor(fno1, fid, 1)
            Call CadObj.SetGraphyColor(fno2, fid, 1)
            Call CadObj.SetGraphyColor(fno3, fid, 1)
            Return
        End If

        ' Any class name not listed above, including an empty one, gets colour 19.
        Call CadObj.SetGraphyColor(fno, fid, 19)
        Call CadObj.SetGraphyColor(fno1, fid, 19)
        Call CadObj.SetGraphyColor(fno2, fid, 19)
        Call CadObj.SetGraphyColor(fno3, fid, 19)
    End Sub '设置墙颜色

End Class
