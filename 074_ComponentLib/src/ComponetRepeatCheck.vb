' Finds doors on one floor that overlap another door and reports each one as a CheckText. Check
' first resolves the floor's axis and decoration papers and sets the shared MFno and MFFno layer
' numbers. Only after that does it scan the door layer, because GetRepeatComFids and IsHaveOther
' both read those fields. IsHaveOther compares straight doors only with straight doors and arc
' doors only with arc doors. It stops at the first overlap it finds, so each door adds at most one
' message.
Imports CadLib.Lib
Imports Func.LayerObjectClass
Public Class ComponetRepeatCheck
    Inherits BaseCheck

    ''' <summary>
    ''' Both layer numbers are valid only after Check has run for the current floor.
    ''' </summary>
    Public MFno As Integer  ' 门编号
    Public MFFno As Integer  '门附属信息

    Public Sub Check(ByVal floorNum As Integer, ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then Exit Sub
        Dim lpno As Integer '轴网图层编号
        Dim cpno As Integer '建筑构件图层编号
        '获取层的轴网和装饰构件图层编号
        lpno = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("轴网"), floorNum)
        cpno = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("装饰"), floorNum)

        '获取各图层的实体图层编号
        Axisobj.Init(CadObj, lpno)
        ' GetRealCNO maps the decoration paper and a component class number to the layer that
        ' actually holds the objects.
        MFno = GetRealCNO(cpno, DoorClass.MCNO)  '获取“门”编号
        MFFno = GetRealCNO(cpno, DoorClass.MFCNO)  '获取“门”附属信息编号
        ' This call must follow the two assignments above, because the scan reads MFno and MFFno.
        GetRepeatComFids(checkTexts)
    End Sub

    Sub GetRepeatComFids(ByRef CheckTexts As Collection)

        If CheckTexts Is Nothing Then Exit Sub
        If CadObj Is Nothing Then Exit Sub

        '检查门窗重叠
        Dim n As Integer  'Length-1
        Dim fids() As Integer = Nothing '门编号
        Dim bIs As Boolean
        ' fids receives every object id on the door layer; if it is null or empty, nothing is
        ' reported.
        CadObj.GetAllObjs(MFno, fids)
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        For n = 0 To fids.Length - 1
            bIs = False
            bIs = IsHaveOther(fids(n))
            If bIs = True Then
                Dim objvalue As CadLib.GraphicsBlock = Nothing
                objvalue = CadObj.GetObjValue(MFno, fids(n))
                Dim cht As New CheckText
                Dim rec As New CadLib.GraphyRec
                ' Reads the record with the same fid from the door-attachment layer, and the
                ' door's type name comes from that record.
                CadObj.GetRecByfid(MFFno, fids(n), rec)
                cht.str = Axisobj.GetDoorAxesNum(objvalue, 0) & "名称：" & GetNameByType(rec.type) & "门重叠"
                ' fid and fno let the tree node key point back at this door.
                cht.fid = fids(n)
                cht.fno = MFno
                CheckTexts.Add(cht)
            End If
        Next
    End Sub

    ' 检查门窗重叠
    Function IsHaveOther(ByVal fid As Integer) As Boolean

        '判断是否和别的门重叠
        If CadObj Is Nothing Then Return False
        ' The search rectangle comes from this door's extent, and the candidates found inside it
        ' are then tested exactly.
        Dim objvalue As CadLib.GraphicsBlock
        Dim MBRVar As New CadLib.MBRVar
        objvalue = CadObj.GetObjValue(MFno, fid)

        ' A polyline door is treated as the segment between its first two points.
        If TypeOf (objvalue) Is CadLib.PolyLineBlock Then '直线型
            Dim ps(1) As CadLib.PointDouble
            ps = CType(objvalue, CadLib.PolyLineBlock).ps
            GetMbrValue(ps, MBRVar)
            LineMBR(MBRVar)
            Dim ResultFids() As Integer = Nothing
            ' The rectangle query always returns this door as well, so a result of one or fewer
            ' ids means there is no other door to compare.
            CadObj.GetLayerObj(MFno, MBRVar.XMin, MBRVar.YMin, MBRVar.XMax, MBRVar.YMax, ResultFids, True)
            If ResultFids Is Nothing Then Return False
            If ResultFids.Length <= 1 Then Return False

            Dim objTemp As CadLib.GraphicsBlock

            Dim j As Integer

            For j = 0 To ResultFids.Length - 1
                If ResultFids(j) <> fid Then
                    objTemp = CadObj.GetObjValue(MFno, ResultFids(j))
                    If objTemp Is Nothing Then Continue For
                    ' Doors of the other shape are skipped, so a straight door and an arc door are
                    ' never reported as overlapping.
                    If Not TypeOf (objTemp) Is CadLib.PolyLineBlock Then Continue For
                    If Func.ComponentMath.IsLineAtLine(ps(0), ps(1), CType(objTemp, CadLib.PolyLineBlock).ps(0), CType(objTemp, CadLib.PolyLineBlock).ps(1)) = True Then
                        Return True
                    End If
                End If
            Next
        Else                          '弧形
            Dim arcObj As New CadLib.ArcBlock
            Dim Wallfids() As CadLib.GraphicsBlock = Nothing
            arcObj = objvalue

            ' Angles are passed as 360 minus the end angle and 360 minus the start angle; StartAng
            ' 30 and EndAng 120 become the range 240 to 330.
            GetMbrValue(Func.ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), Func.ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 360 - CType(arcObj, CadLib.ArcBlock).EndAng, 360 - CType(arcObj, CadLib.ArcBlock).StartAng, MBRVar)
            Dim ResultFids() As Integer = Nothing
            CadObj.GetLayerObj(MFno, MBRVar.XMin, MBRVar.YMin, MBRVar.XMax, MBRVar.YMax, ResultFids, True)
            If ResultFids Is Nothing Then Return False
            If ResultFids.Length <= 1 Then Return False
            Dim objTemp As CadLib.GraphicsBlock
            Dim j As Integer
            For j = 0 To ResultFids.Length - 1
                If ResultFids(j) <> fid Then
                    objTemp = CadObj.GetObjValue(MFno, ResultFids(j))
                    If objTemp Is Nothing Then Continue For
                    If Not TypeOf (objTemp) Is CadLib.ArcBlock Then Continue For
                    ' Both arcs are described by the centre and radius taken from their bounding
                    ' box and by the same mirrored angles, and are then compared.
                    If Func.ComponentMath.IsArcAtArc(Func.ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), Func.ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 360 - CType(arcObj, CadLib.ArcBlock).EndAng, 360 - CType(arcObj, CadLib.ArcBlock).StartAng, Func.ComponentMath.GetOriginPtByMbr(objTemp.DblMbr), Func.ComponentMath.GetRadiusByMbr(objTemp.DblMbr), 360 - CType(objTemp, CadLib.ArcBlock).EndAng, 360 - CType(objTemp, CadLib.ArcBlock).StartAng) = True Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function
End Class
