' Builds room decoration in the drawing: a room outline record with its label, then interior wall
' face, floor, ceiling and skirting records for the boundary segments, all on the paper's
' decoration layers. Each CreateRoom overload adds the room record first and takes its fid from
' ProjFid. It then passes the negated parameter value from GetRoomPoperty as the child record
' type, and the room fid as the child caption, into the CreateRoomFloor*, CreateRoomCeiling*,
' CreateRoomLabWall and CreateRoomLabTJX helpers. Label geometry flows through shared point arrays
' (RoomLablePs, FloorGroundLablePs, CeilingLablePs, IntWallLabPs). A Get*LablePs or Get*LabPs call
' must fill the array before the AddLines call that reads it.
Imports CadLib
Imports Func
Imports System.Data.OleDb
Imports CPTCalc
Imports System.Data.SqlClient
Imports SqlDB.DB

Partial Public Class DecorateClass
    Inherits BaseComponet

    ''' <summary>
    ''' Builds a room from a closed point set. midps gives the outline, reMidPs gives the boundary
    ''' segments whose walls get decoration records. tempPath is the outline as a GraphicsPath, used
    ''' by the wall and skirting helpers to place their labels.
    ''' </summary>
    Public Sub CreateRoom(ByVal midps As Collection, ByVal reMidPs As Collection, ByVal type As Integer)
        Dim recFid As Integer, uB As UnionBlock = Nothing
        Dim ups As UserPoint, tempPath As Drawing2D.GraphicsPath, tempPt As PointDouble, tempLabPt As PointDouble
        Dim tempArea As Double
        Dim tempObjCode As Integer
        Dim tempFid As Integer, myparamvalue As Integer, objParamValue As Integer
        Dim newReMidPs As UnionBlock
        Dim tempUp As UserPoint, tempObj As GraphicsBlock
        Dim i As Integer, tempObjLen As Double, objType As String, inGraphy As GraphicsBlock
        Dim objType1 As String, objCZ As String, tempGr As GraphyRec
        Dim tempStr As String
        Call LayerObjectClass.PsTransToUnion(CadObj, midps, uB) '将闭合点集转为Union
        tempPath = New Drawing2D.GraphicsPath '将闭合点集转为路径
        Call LayerObjectClass.PsTransPath(CadObj, midps, tempPath) '将闭合点集转为路径
        recFid = 0
        tempObjCode = DBOperationClass.GetLayPenCode(type)
        ' The overlap test runs before anything is added, so a rejected room leaves the drawing
        ' unchanged.
        If IsSameArea(uB, RealZSCNO, tempObjCode) Then
            MsgBox("房间装饰重合！") : Exit Sub
        End If
        myparamvalue = LayParamClass.ApendLayParam
        '原矩形添加图元
        Dim tempGr1 As New GraphyRec
        tempGr1.type = type
        ' recFid becomes the room's fid. Every child record below carries it as its caption
        ' through the roomfid argument.
        recFid = ProjFid.NextVal()
        tempGr1.fid = recFid
        tempGr1.status = myparamvalue
        tempGr1.caption = DBOperationClass.GetNameByType(tempGr1.type)
        uB.PenCode = tempObjCode
        Me.AddGraphy(uB, RealZSCNO, tempGr1)
        ' Example: with a label centre of (1000, 2000), the text point is (1400, 2000). The floor
        ' label anchor below is (1000, 1810) and the ceiling label anchor is (1000, 1660).
        tempLabPt = GetLabLoction(uB) '度量点中心点
        tempPt.X = tempLabPt.X
        tempPt.Y = tempLabPt.Y
        tempPt.X = tempPt.X + 400
        ' GetRoomLablePs fills the shared RoomLablePs array that AddLines reads on the next line,
        ' so these two calls must stay in this order.
        Call GetRoomLablePs(tempLabPt)
        Call AddLines(RealZSLabCNO, tempGr1, CadObj, RoomLablePs, tempObjCode, 0)
        Call AddFont(RealZSFCNO, tempGr1, CadObj, tempPt, tempPt, tempObjCode)
        objParamValue = 0
        tempStr = ""
        newReMidPs = Nothing
        Call LayerObjectClass.PsTransToUnion(CadObj, reMidPs, newReMidPs)
        ' Starts at index 2, so the segment for the first point of reMidPs gets no wall
        ' decoration. The skirting loop further down starts at 1.
        For i = 2 To reMidPs.Count
            ups = reMidPs.Item(i)
            inGraphy = CadObj.GetObjValue(ups.fno, ups.fid)
            tempObjLen = inGraphy.CalcLen
            ' Segments shorter than 1 unit get no wall record.
            If tempObjLen < 1 Then Continue For
            If IsLineCoincide(inGraphy) Then Continue For
            objType = ""
            ' A point with fid -1 is not tied to a drawing object, so its segment is treated as 砼墙
            ' without a lookup.
            If ups.fid = -1 Then objType = "砼墙" Else objType = GetWallType(CadObj, ups.fno, ups.fid)
            If objType = "砼墙" Then
                If IsHaveBaoWen(CadObj.CurPaper, inGraphy) Then
                    ' GetRoomPoperty returns 0 when the room type has no setting for this wall
                    ' kind, and then no record is made. The value is negated before it becomes the
                    ' child record's type, so a setting of 12 yields type -12.
                    objParamValue = GetRoomPoperty(type, "内墙面", "砼墙", "", "有保温")
                    If objParamValue <> 0 Then Call CreateRoomLabWall(tempPath, inGraphy, 0 - objParamValue, recFid, CadObj.CurPaper)
                Else
                    objParamValue = GetRoomPoperty(type, "内墙面", "砼墙", "", "无保温")
                    If objParamValue <> 0 Then Call CreateRoomLabWall(tempPath, inGraphy, 0 - objParamValue, recFid, CadObj.CurPaper)
                End If
            ElseIf objType = "砖墙" Then
                ' Only 砖墙 reads a material value from the wall and passes it on to the parameter
                ' lookup. The other wall kinds pass an empty string.
                objCZ = GetZWallCZ(CadObj, ups.fno, ups.fid)
                If IsHaveBaoWen(CadObj.CurPaper, inGraphy) Then
                    objParamValue = GetRoomPoperty(type, "内墙面", "砌筑墙", objCZ, "有保温")
                    If objParamValue <> 0 Then Call CreateRoomLabWall(tempPath, inGraphy, 0 - objParamValue, recFid, CadObj.CurPaper)
                Else
                    objParamValue = GetRoomPoperty(type, "内墙面", "砌筑墙", objCZ, "无保温")
                    If objParamValue <> 0 Then Call CreateRoomLabWall(tempPath, inGraphy, 0 - objParamValue, recFid, CadObj.CurPaper)
                End If
            ElseIf objType = "栏板" Then
                objParamValue = GetRoomPoperty(type, "内墙面", "栏板", "", "")
                If objParamValue <> 0 Then Call CreateRoomLabWall(tempPath, inGraphy, 0 - objParamValue, recFid, CadObj.CurPaper)
            End If
        Next i
        ' Floor and ceiling each need a nonzero parameter and a negative overlap check from
        ' IsAreaCoincide with their own selector value (3 for the floor, 7 for the ceiling).
        objParamValue = GetRoomPoperty(type, "楼地面")
        tempObjCode = DBOperationClass.GetLayPenCode("楼地面")
        If objParamValue <> 0 AndAlso IsAreaCoincide(reMidPs, 3) = False Then
            tempPt.X = tempLabPt.X
            tempPt.Y = tempLabPt.Y
            tempPt.Y = tempPt.Y - 190
            ' The floor and ceiling use the union built from reMidPs, not the outline union uB.
            Call CreateRoomFloorGroudObj(newReMidPs, tempPt, 0 - objParamValue, tempObjCode, recFid, CadObj.CurPaper)
        End If

        objParamValue = GetRoomPoperty(type, "天棚")
        tempObjCode = DBOperationClass.GetLayPenCode("天棚")
        If objParamValue <> 0 AndAlso IsAreaCoincide(reMidPs, 7) = False Then
            tempPt.X = tempLabPt.X
            tempPt.Y = tempLabPt.Y
            tempPt.Y = tempPt.Y - 340
            Call CreateRoomCeilingObj(newReMidPs, tempPt, 0 - objParamValue, tempObjCode, recFid, CadObj.CurPaper)
        End If
        objParamValue = GetRoomPoperty(type, "踢脚线")
        If objParamValue <> 0 Then
            For i = 1 To reMidPs.Count
                ups = reMidPs.Item(i)
                inGraphy = CadObj.GetObjValue(ups.fno, ups.fid)
                ' A record lookup happens only for segments tied to a real object (fid > 0).
                ' Records of type 0 and objects whose class is 栏杆 or 幕墙 get no skirting.
                If ups.fid > 0 Then
                    tempGr = New GraphyRec
                    CadObj.GetRecByfid(ups.fno, ups.fid, tempGr)
                    If tempGr.type = 0 Then Continue For
                    objType1 = DBOperationClass.GetClassName(tempGr.type)
                    If objType1 = "栏杆" Or objType1 = "幕墙" Then Continue For
                End If
                If IsLineCoincideTJX(inGraphy) Then Continue For
                Call CreateRoomLabTJX(tempPath, inGraphy, 0 - objParamValue, recFid, CadObj.CurPaper)
            Next
        End If
        ' Runs after every decoration record has been added, using the room fid from above.
        Call CreateIntWall(midps, type, recFid, CadObj.CurPaper) '做内墙
    End Sub


    ''' <summary>
    ''' Second form: it works from CloseInfo segments in cloObjs instead of a path. With IsCreate
    ''' set, an overlapping room is skipped without a message.
    ''' </summary>
    Public Sub CreateRoom(ByVal midps As Collection, ByVal ReMidPs As Collection, ByVal cloObjs As Collection, ByVal type As Integer, ByVal IsCreate As Boolean)
        Dim imidps As New Collection
        Dim tempLine As GraphicsBlock, j As Integer, tempFid As Integer
        Dim ups As UserPoint, uB As UnionBlock = Nothing, recFid As Integer

        Dim tempPath As New Drawing2D.GraphicsPath, tempPt As PointDouble, tempObj As GraphicsBlock, tempObjArea As Double
        Dim tempObjCode As Integer, tempObjLen As Double, myparamvalue As Integer, objParamValue As Integer
        Dim tempCO As CloseInfo, objType As String, inGraphy As GraphicsBlock, objType1 As String, objCZ As String, tempGr As GraphyRec
        Dim tempLabPt As PointDouble, tempStr As String
        recFid = 0 '默认没有房间
        '检测一下创建的时候新装饰是否会和旧装饰重合
        If IsAreaCoincide(midps, 1) Then
            If IsCreate Then Exit Sub
            MsgBox("房间装饰重合！") : Exit Sub
        End If

        '生成新的轮换，因为RoomMidPoint和cloObj的边界线方向可能是反向的
        For j = 2 To midps.Count
            ups = midps.Item(j)
            If ups.fid = -1 Then
                Call imidps.Add(LineObj(CType(midps.Item(j - 1), UserPoint).Pt, CType(midps.Item(j), UserPoint).Pt))
            Else
                tempObj = CadObj.GetObjValue(CType(midps.Item(j), UserPoint).fno, CType(midps.Item(j), UserPoint).fid)
                ' A missing object drops its segment, so imidps can hold fewer than midps.Count -
                ' 1 segments.
                If tempObj Is Nothing Then Continue For '判断是否为空
                If TypeOf tempObj Is PolyLineBlock Then
                    Call imidps.Add(LineObj(CType(midps.Item(j - 1), UserPoint).Pt, CType(midps.Item(j), UserPoint).Pt))
                Else
                    Dim cenPt As PointDouble = ComponentMath.GetOriginPtByMbr(tempObj.DblMbr)
                    Dim tempStartAngle As Double = 0, tempEndAngle As Double = 0
                    ' Start and end angles come from the two boundary points, so the rebuilt arc
                    ' spans exactly from point j-1 to point j on the object's circle.
                    Call LayerObjectClass.GetBegEndPtAngle(CType(midps.Item(j - 1), UserPoint).Pt, CType(midps.Item(j), UserPoint).Pt, CType(tempObj, ArcBlock), tempStartAngle, tempEndAngle)
                    Call imidps.Add(ArcObj(cenPt, ComponentMath.GetRadiusByMbr(tempObj.DblMbr), tempStartAngle, tempEndAngle))
                End If
            End If
        Next
        myparamvalue = LayParamClass.ApendLayParam
        '原矩形添加图元
        Dim tempGr1 As New GraphyRec
        tempGr1.type = type
        recFid = ProjFid.NextVal()
        tempGr1.fid = recFid
        tempGr1.status = myparamvalue
        tempGr1.caption = DBOperationClass.GetNameByType(tempGr1.type)
        ' Unlike the first form, the outline union is built here from the rebuilt segments rather
        ' than converted straight from midps.
        uB = AddUnion(RealZSCNO, tempGr1, CadObj, imidps)
        tempLabPt = GetLabLoction(uB) '度量点中心点
        tempPt.X = tempLabPt.X
        tempPt.Y = tempLabPt.Y
        tempPt.X = tempPt.X + 400

        Call GetRoomLablePs(tempLabPt)
        ' This AddLines and the AddFont below omit or zero the pen code. The three SetGraphyColor
        ' calls then give the room outline, its label lines and its text color 1.
        Call AddLines(RealZSLabCNO, tempGr1, CadObj, RoomLablePs)
        Call AddFont(RealZSFCNO, tempGr1, CadObj, tempPt, tempPt, 0)
        CadObj.SetGraphyColor(RealZSCNO, tempGr1.fid, 1)
        CadObj.SetGraphyColor(RealZSLabCNO, tempGr1.fid, 1)
        CadObj.SetGraphyColor(RealZSFCNO, tempGr1.fid, 1)

        '对每个装饰分段建立相关的装饰对象(墙面装饰对象没有地面和顶棚此部分对象)
        objParamValue = 0
        tempStr = ""
        For j = 1 To cloObjs.Count
            tempCO = cloObjs.Item(j)
            tempObjLen = tempCO.Obj.CalcLen
            If tempObjLen < 1 Then Continue For
            '首先判断保温墙，先给内墙面加
            If IsHaveBaoWen(CadObj.CurPaper, tempCO.Obj) Then
                objParamValue = GetRoomPoperty(type, "内墙面(保温)")
                If objParamValue <> 0 Then Call CreateRoomLabWall(tempCO.fno, tempCO.fid, tempCO.Obj, 0 - objParamValue, recFid, CadObj.CurPaper)
            Else
                objType = ""
                ' As in the first form, fid -1 means a free segment, which is treated as 砼墙.
                If tempCO.fid = -1 Then objType = "砼墙" Else objType = GetWallType(CadObj, tempCO.fno, tempCO.fid)
                If IsLineCoincide(tempCO.Obj) Then Continue For
                If objType = "砼墙" Then
                    objParamValue = GetRoomPoperty(type, "内墙面(砼)")
                    If objParamValue <> 0 Then Call CreateRoomLabWall(tempCO.fno, tempCO.fid, tempCO.Obj, 0 - objParamValue, recFid, CadObj.CurPaper)
                ElseIf objType = "砖墙" Then
                    objParamValue = GetRoomPoperty(type, "内墙面(砖)")
                    If objParamValue <> 0 Then Call CreateRoomLabWall(tempCO.fno, tempCO.fid, tempCO.Obj, 0 - objParamValue, recFid, CadObj.CurPaper)
                ElseIf objType = "栏板" Then
                    objParamValue = GetRoomPoperty(type, "内墙面(栏板)")
                    If objParamValue <> 0 Then Call CreateRoomLabWall(tempCO.fno, tempCO.fid, tempCO.Obj, 0 - objParamValue, recFid, CadObj.CurPaper)
                End If
            End If
        Next j
        objParamValue = GetRoomPoperty(type, "楼地面")
        If objParamValue <> 0 AndAlso IsAreaCoincide(ReMidPs, 3) = False Then
            tempPt.X = tempLabPt.X
            tempPt.Y = tempLabPt.Y
            tempPt.Y = tempPt.Y - 190
            ' The floor and ceiling records are built from all of cloObjs, including segments
            ' shorter than 1 that the wall loop skipped.
            Call CreateRoomFloorGround(cloObjs, tempPt, 0 - objParamValue, recFid, CadObj.CurPaper)
        End If

        objParamValue = GetRoomPoperty(type, "天棚")
        If objParamValue <> 0 AndAlso IsAreaCoincide(ReMidPs, 7) = False Then
            tempPt.X = tempLabPt.X
            tempPt.Y = tempLabPt.Y
            tempPt.Y = tempPt.Y - 340
            Call CreateRoomCeiling(cloObjs, tempPt, 0 - objParamValue, recFid, CadObj.CurPaper)
        End If
        ' Skirting uses its own pass after floor and ceiling. The parameter is read again for each
        ' segment, and a zero value adds nothing.
        For j = 1 To cloObjs.Count
            tempCO = cloObjs.Item(j)
            tempObjLen = tempCO.Obj.CalcLen
            If tempObjLen < 1 Then Continue For
            If tempCO.fid > 0 Then
                tempGr = New GraphyRec
                CadObj.GetRecByfid(tempCO.fno, tempCO.fid, tempGr)
                If tempGr.type = 0 Then Continue For
                objType1 = DBOperationClass.GetClassName(tempGr.type)
                If objType1 = "栏杆" Or objType1 = "幕墙" Then Continue For
            End If
            If IsLineCoincideTJX(tempCO.Obj) Then Continue For
            objParamValue = GetRoomPoperty(type, "踢脚线")
            If objParamValue <> 0 Then
                Call CreateRoomLabTJX(tempCO.fno, tempCO.fid, tempCO.Obj, 0 - objParamValue, recFid, CadObj.CurPaper)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True only when some object on the paper's BaoWenClass.BWCNO layer has the 砖墙内保温 or
    ''' 砼墙内保温 pen code and overlaps obj per OverlayClass.IsOverLineGraphy.
    ''' </summary>
    Public Function IsHaveBaoWen(ByVal paperid As Integer, ByVal obj As GraphicsBlock) As Boolean
        Dim tempObj As GraphicsBlock, objs() As Integer, i As Integer
        Dim mbr As New MBRVar, tempCode1 As Integer, tempCode2 As Integer

        Call LayerObjectClass.GetMbrValue(obj, mbr)
        objs = Nothing
        ' The query is limited to obj's bounding rectangle. Objects outside it are never compared,
        ' and an empty result leaves objs as Nothing.
        Call CadObj.GetLayerObj(GetRealCNO(paperid, BaoWenClass.BWCNO), mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, objs, True)
        If objs Is Nothing Then Return False
        tempCode1 = DBOperationClass.GetLayPenCode("砖墙内保温")
        tempCode2 = DBOperationClass.GetLayPenCode("砼墙内保温")
        For i = 0 To objs.Length - 1
            tempObj = CadObj.GetObjValue(GetRealCNO(paperid, BaoWenClass.BWCNO), objs(i))
            ' Pen codes are compared first, so the overlap test runs only on objects with one of
            ' the two codes.
            If tempObj.PenCode = tempCode1 Or tempObj.PenCode = tempCode2 Then
                If OverlayClass.IsOverLineGraphy(obj, tempObj) Then Return True
            End If
        Next
        Return False

    End Function
    '创建地面
    Public Sub CreateRoomFloorGround(ByVal cloObjs As Collection, ByVal LabPt As PointDouble, ByVal type As Integer, ByVal roomfid As Integer, ByVal paperid As Integer)
        ' Adds one floor union record for the room. It is made from the geometry of every
        ' CloseInfo in cloObjs, and its label goes on the layer after the decoration layer.
        Dim tempFid As Integer, myparamvalue As Integer, objParamValue As Integer, tempGr As GraphyRec
        Dim reCloObjs As Collection, tempObjCode As Integer, j As Integer, tempCO As CloseInfo, tempCNO As Integer
        Dim uB As UnionBlock

        tempCNO = GetRealCNO(paperid, ZSCNO) '房间装饰层面
        myparamvalue = LayParamClass.ApendLayParam
        '原矩形添加图元
        tempGr = New GraphyRec
        tempGr.type = type
        tempGr.fid = ProjFid.NextVal
        ' The caption holds the room fid, which ties this floor record to its room.
        tempGr.caption = roomfid
        tempGr.status = myparamvalue
        '添加Union,并返回,用于判断重复
        reCloObjs = New Collection
        For j = 1 To cloObjs.Count
            tempCO = cloObjs.Item(j)
            reCloObjs.Add(tempCO.Obj)
        Next
        ' The pen code comes from the record type, which callers pass as the negated parameter
        ' value.
        tempObjCode = DBOperationClass.GetLayPenCode(tempGr.type)
        uB = AddUnion(tempCNO, tempGr, CadObj, reCloObjs, tempObjCode, 0)

        ' FloorGroundLablePs is shared state that AddLines reads on the next line.
        Call GetFloorGroundLablePs(LabPt)
        Call AddLines(tempCNO + 1, tempGr, CadObj, FloorGroundLablePs, tempObjCode, 0)
    End Sub
    '创建天棚
    Public Sub CreateRoomCeiling(ByVal cloObjs As Collection, ByVal LabPt As PointDouble, ByVal type As Integer, ByVal roomfid As Integer, ByVal paperid As Integer)
        ' Same as CreateRoomFloorGround except for the label shape, which comes from
        ' GetCeilingLablePs and CeilingLablePs.
        Dim tempFid As Integer, myparamvalue As Integer, objParamValue As Integer, tempGr As GraphyRec
        Dim reCloObjs As Collection, tempObjCode As Integer, j As Integer, tempCO As CloseInfo, tempCNO As Integer
        Dim uB As UnionBlock

        tempCNO = GetRealCNO(paperid, ZSCNO) '房间装饰层面
        myparamvalue = LayParamClass.ApendLayParam
        '原矩形添加图元
        tempGr = New GraphyRec
        tempGr.type = type
        tempGr.fid = ProjFid.NextVal
        tempGr.caption = roomfid
        tempGr.status = myparamvalue
        '添加Union,并返回,用于判断重复
        reCloObjs = New Collection
        For j = 1 To cloObjs.Count
            tempCO = cloObjs.Item(j)
            reCloObjs.Add(tempCO.Obj)
        Next
        tempObjCode = DBOperationClass.GetLayPenCode(tempGr.type)
        uB = AddUnion(tempCNO, tempGr, CadObj, reCloObjs, tempObjCode, 0)

        Call GetCeilingLablePs(LabPt)
        Call AddLines(tempCNO + 1, tempGr, CadObj, CeilingLablePs, tempObjCode, 0)
    End Sub
    ''' <summary>
    ''' Adds one 内墙面 record for a wall segment and its label lines on the next layer up. A
    ''' PolyLineBlock uses straight-wall label points, and any other object uses arc label points.
    ''' </summary>
    Public Sub CreateRoomLabWall(ByVal fno As Integer, ByVal fid As Integer, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal roomfid As Integer, ByVal paperid As Integer)
        Dim objType As Integer, myparamvalue As Integer, objParamValue As Integer, objCNO As Integer, tempGr As GraphyRec, tempObjCode As Integer

        '原矩形添加图元
        objCNO = GetRealCNO(paperid, ZSCNO) '房间装饰层面
        myparamvalue = LayParamClass.ApendLayParam
        tempGr = New GraphyRec
        tempGr.fid = ProjFid.NextVal
        tempGr.type = type
        tempGr.status = myparamvalue
        tempGr.caption = roomfid
        tempObjCode = DBOperationClass.GetLayPenCode("内墙面")
        If TypeOf graphy Is PolyLineBlock Then
            Call GetLineWallLabPs(fid, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            ' Pen code is set on the passed object itself before it is added. GraphicsBlock is a
            ' class, so the caller's object keeps the 内墙面 code.
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        Else
            Call GetArcWallLabPs(fid, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        End If
    End Sub


    ''' <summary>
    ''' Path-based form with no room fid. Its caption is the type name, and it also adds a text
    ''' label along the label line.
    ''' </summary>
    Public Sub CreateRoomLabWall(ByVal path As System.Drawing.Drawing2D.GraphicsPath, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal paperid As Integer)
        Dim objType As Integer, myparamvalue As Integer, objParamValue As Integer, objCNO As Integer, tempGr As GraphyRec, tempObjCode As Integer
        '原矩形添加图元
        objCNO = GetRealCNO(paperid, ZSCNO) '房间装饰层面
        myparamvalue = LayParamClass.ApendLayParam
        tempGr = New GraphyRec
        tempGr.fid = ProjFid.NextVal
        tempGr.type = type
        tempGr.status = myparamvalue
        tempGr.caption = DBOperationClass.GetNameByType(type)

        tempObjCode = DBOperationClass.GetLayPenCode("内墙面")
        If TypeOf graphy Is PolyLineBlock Then
            Call GetWallLabPs(path, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        Else
            Call GetWallLabPs(path, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        End If
        '加文字标注
        Dim FontPts(1) As PointDouble, degree As Double
        ' The text runs from IntWallLabPs(1), using the point GetExtendPt returns for points 1 and
        ' 2 with 400. Its angle is taken from the midpoint of points 1 and 2 to point 0. Example:
        ' points 1 = (0, 0) and 2 = (100, 0) give a midpoint of (50, 0).
        FontPts(0) = IntWallLabPs(1)
        FontPts(1) = ComponentMath.GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400)
        degree = ComponentMath.GetLineAngle(New PointDouble() With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2, .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2}, IntWallLabPs(0))
        Call AddPosFont(RealZSFCNO, tempGr, CadObj, FontPts(0), FontPts(1), degree, tempObjCode)
    End Sub

    ''' <summary>
    ''' Path-based form used by the first CreateRoom. It adds a 内墙面 record captioned with the room
    ''' fid, and no text.
    ''' </summary>
    Public Sub CreateRoomLabWall(ByVal path As System.Drawing.Drawing2D.GraphicsPath, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal roomfid As Integer, ByVal paperid As Integer)
        Dim myparamvalue As Integer, objCNO As Integer, tempGr As GraphyRec, tempObjCode As Integer

        '原矩形添加图元
        objCNO = GetRealCNO(paperid, ZSCNO) '房间装饰层面
        myparamvalue = LayParamClass.ApendLayParam
        tempGr = New GraphyRec
        tempGr.fid = ProjFid.NextVal
        tempGr.type = type
        tempGr.status = myparamvalue
        tempGr.caption = roomfid
        tempObjCode = DBOperationClass.GetLayPenCode("内墙面")
        If TypeOf graphy Is PolyLineBlock Then
            Call GetWallLabPs(path, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        Else
            Call GetWallLabPs(path, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        End If
    End Sub

    '创建踢脚线标注
    Public Sub CreateRoomLabTJX(ByVal fno As Integer, ByVal fid As Integer, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal roomfid As Integer, ByVal paperid As Integer)
        ' Same steps as the fno/fid form of CreateRoomLabWall, but it uses the 踢脚线 pen code.
        Dim objType As Integer, myparamvalue As Integer, objParamValue As Integer, objCNO As Integer, tempGr As GraphyRec, tempObjCode As Integer

        '原矩形添加图元
        objCNO = GetRealCNO(paperid, ZSCNO) '房间装饰层面
        myparamvalue = LayParamClass.ApendLayParam
        tempGr = New GraphyRec
        tempGr.fid = ProjFid.NextVal
        tempGr.type = type
        tempGr.status = myparamvalue
        tempGr.caption = roomfid
        tempObjCode = DBOperationClass.GetLayPenCode("踢脚线")
        If TypeOf graphy Is PolyLineBlock Then
            Call GetLineWallLabPs(fid, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        Else
            Call GetArcWallLabPs(fid, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        End If
    End Sub

    '创建踢脚线标注
    Public Sub CreateRoomLabTJX(ByVal path As System.Drawing.Drawing2D.GraphicsPath, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal paperid As Integer)
        ' Skirting counterpart of the four-argument CreateRoomLabWall. It is captioned by the type
        ' name and adds a text label at the same position and angle.
        Dim objType As Integer, myparamvalue As Integer, objParamValue As Integer, objCNO As Integer, tempGr As GraphyRec, tempObjCode As Integer

        '原矩形添加图元
        objCNO = GetRealCNO(paperid, ZSCNO) '房间装饰层面
        myparamvalue = LayParamClass.ApendLayParam
        tempGr = New GraphyRec
        tempGr.fid = ProjFid.NextVal
        tempGr.type = type
        tempGr.status = myparamvalue
        tempGr.caption = DBOperationClass.GetNameByType(type)

        tempObjCode = DBOperationClass.GetLayPenCode("踢脚线")
        If TypeOf graphy Is PolyLineBlock Then
            Call GetWallLabPs(path, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        Else
            Call GetWallLabPs(path, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        End If
        '加文字标注
        Dim FontPts(1) As PointDouble, degree As Double
        FontPts(0) = IntWallLabPs(1)
        FontPts(1) = ComponentMath.GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400)
        degree = ComponentMath.GetLineAngle(New PointDouble() With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2, .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2}, IntWallLabPs(0))
        Call AddPosFont(RealZSFCNO, tempGr, CadObj, FontPts(0), FontPts(1), degree, tempObjCode)
    End Sub
    Public Sub CreateRoomLabTJX(ByVal path As System.Drawing.Drawing2D.GraphicsPath, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal roomfid As Integer, ByVal paperid As Integer)
        ' Path-based skirting form called by the first CreateRoom. It is captioned with the room
        ' fid and has no text.
        Dim objType As Integer, myparamvalue As Integer, objParamValue As Integer, objCNO As Integer, tempGr As GraphyRec, tempObjCode As Integer

        '原矩形添加图元
        objCNO = GetRealCNO(paperid, ZSCNO) '房间装饰层面
        myparamvalue = LayParamClass.ApendLayParam
        tempGr = New GraphyRec
        tempGr.fid = ProjFid.NextVal
        tempGr.type = type
        tempGr.status = myparamvalue
        tempGr.caption = roomfid
        tempObjCode = DBOperationClass.GetLayPenCode("踢脚线")
        If TypeOf graphy Is PolyLineBlock Then
            Call GetWallLabPs(path, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        Else
            Call GetWallLabPs(path, graphy)
            Call AddLines(objCNO + 1, tempGr, CadObj, IntWallLabPs, tempObjCode, 0)
            graphy.PenCode = tempObjCode : Call Me.AddGraphy(graphy, objCNO, tempGr)
        End If
    End Sub
    '获取RoomLablePs
    Public Sub GetRoomLablePs(ByVal pt As PointDouble)
        RoomLablePs(0).X = pt.X - 60
        RoomLablePs(0).Y = pt.Y - 60
        RoomLablePs(1).X = pt.X - 60
        RoomLablePs(1).Y = pt.Y + 60
        RoomLablePs(2).X = pt.X + 60
        RoomLablePs(2).Y = pt.Y + 60
        RoomLablePs(3).X = pt.X + 60
        RoomLablePs(3).Y = pt.Y - 60
        ' Entries 4 to 7 revisit corners 0, 2, 1, 3, pairing opposite corners across the square.
        RoomLablePs(4) = RoomLablePs(0) '左上,左下,右下
        RoomLablePs(5) = RoomLablePs(2) '左上,左下,右下
        RoomLablePs(6) = RoomLablePs(1) '左上,左下,右下
        RoomLablePs(7) = RoomLablePs(3) '左上,左下,右下
    End Sub


    '获取地面LablePs
    Public Sub GetFloorGroundLablePs(ByVal pt As PointDouble)
        FloorGroundLablePs(0) = pt
        FloorGroundLablePs(1).X = pt.X - 60
        ' The base corners sit 60 units left and right of pt, so each slanted side is about 120
        ' units long (sqrt(60² + 104²) ≈ 120.06), close to an equilateral triangle.
        FloorGroundLablePs(1).Y = pt.Y + CInt(120 * Math.Cos(30 * Math.PI / 180))
        FloorGroundLablePs(2).X = pt.X + 60
        FloorGroundLablePs(2).Y = pt.Y + CInt(120 * Math.Cos(30 * Math.PI / 180))
        FloorGroundLablePs(3) = pt
        FloorGroundLablePs(4).X = pt.X - 60
        FloorGroundLablePs(4).Y = pt.Y
        ' Points 4 to 7 trace a box 120 wide and 60 deep under pt. Point 8 returns to pt so the
        ' sequence ends where it began.
        FloorGroundLablePs(5).X = pt.X - 60
        FloorGroundLablePs(5).Y = pt.Y - 60
        FloorGroundLablePs(6).X = pt.X + 60
        FloorGroundLablePs(6).Y = pt.Y - 60
        FloorGroundLablePs(7).X = pt.X + 60
        FloorGroundLablePs(7).Y = pt.Y
        FloorGroundLablePs(8) = pt
    End Sub

End Class
