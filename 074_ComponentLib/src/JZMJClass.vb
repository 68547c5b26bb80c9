' Creates and edits building-area objects. Each one is stored as an area graphic on RealJZMJCNO
' plus a text label on RealJZMJFCNO under the same fid. Init reads the mode from the shared style
' field that JZMJDialog sets. In mode 1 it asks to wipe the existing areas, traces the largest
' closed regions over the wall layer and adds one area per region. In mode 2 it creates a
' DrawAreaModleClass helper; the mouse, key and text handlers forward to it, and each right click
' that completes a boundary becomes areas through DrawJZMJ. ChangeNameCPT and CopyObj always move
' a graphic together with its label.
Imports CadLib
Imports Func
Public Class JZMJClass
    Inherits SporadicClass
    ''' <summary>
    ''' Shared by all instances and written by the dialog's radio buttons (1 create, 2 draw). A
    ''' value of 0 makes Init run neither branch.
    ''' </summary>
    Public Shared style As Integer = 0  '默认0
    ''' <summary>
    ''' Base layer codes; the constructor resolves them into the per-instance RealJZMJCNO and
    ''' RealJZMJFCNO that the rest of the class uses.
    ''' </summary>
    Public Shared JZMJCNO As Integer = 703  '建筑面积
    Public Shared JZMJFCNO As Integer = 704  '建筑面积
    Public RealJZMJCNO As Integer
    Public RealJZMJFCNO As Integer

    Public Sub New()  '初始化构件
        RealJZMJCNO = GetRealCNO(JZMJCNO)
        RealJZMJFCNO = GetRealCNO(JZMJFCNO)
    End Sub

    ''' <summary>
    ''' Returns True only after the user confirms with OK, and by then every object on the area
    ''' layer has been removed through Delete. Cancel leaves the drawing untouched and returns
    ''' False.
    ''' </summary>
    Private Function IsContinu() As Boolean
        If MsgBox("将删除原有建筑面积是否继续", MsgBoxStyle.OkCancel, "是否删除建筑面积") = MsgBoxResult.Ok Then
            Dim Fids() As Integer = Nothing
            CadObj.GetAllObjs(RealJZMJCNO, Fids)
            ' When the area layer holds nothing, GetAllObjs can leave Fids as Nothing, so the loop
            ' is guarded.
            If Not Fids Is Nothing Then
                For i = 0 To Fids.Length - 1
                    Delete(RealJZMJCNO, Fids(i))
                Next
            End If
            Return True
        Else
            Return False
        End If

    End Function
   
    ''' <summary>
    ''' The order matters: a current row must exist, then the dialog sets style, then the layers are
    ''' prepared and shown, and only then does the mode branch run.
    ''' </summary>
    Public Overrides Sub Init()  '初始化构件
     
        If Not IsCurRow() Then
            MsgBox("请先增构件")
            ' KeyPress(0) resets state, first offering the key to a draw helper left over from an
            ' earlier run, if there is one.
            KeyPress(0)
            Exit Sub
        End If
        If JZMJDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If

        InitLayer("建筑面积")  '非常关键一句话
        ReDim CNOArry(1)
        CNOArry(0) = RealJZMJCNO
        CNOArry(1) = RealJZMJFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

        If style = 1 Then   '生成建筑面积
            If Not IsContinu() Then
                KeyPress(0)
                Exit Sub
            End If
            ' Walls are made visible and repainted before the closed-region search, which works
            ' over the wall layer.
            SetWallVisible()
            CadObj.Repaint(1)
            Dim MpObj As New MarqueeProgressClass
            MpObj.StartProgress("正在生成建筑面积...")
            ' Finally stops the progress indicator even if CreateJZMJ throws; KeyPress(27) ends
            ' the command once generation finishes.
            Try
                CreateJZMJ()
                KeyPress(27)
            Finally
                MpObj.EndProgress()
            End Try
            MpObj.EndProgress()
        ElseIf style = 2 Then  '绘制建筑面积
            ' A fresh helper is made on each Init and kept in DrawAreaObj so later mouse, key and
            ' text events reach the same drawing session.
            DrawAreaObj = New DrawAreaModleClass
            DrawAreaObj.subInit(CadObj, False)
            CadObj.Repaint(1)
        End If


    End Sub

    ''' <summary>
    ''' Removes the fid from layer fno and from the layer right after it. There is no Return
    ''' statement, so callers get the default False.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim deleteLayer As Integer
        Dim curUid As Integer
        deleteLayer = fno
        curUid = fid
        CadObj.DeleteObject(deleteLayer, curUid)
        CadObj.DeleteObject(deleteLayer + 1, curUid)
    End Function
    Private DrawAreaObj As DrawAreaModleClass
   
    ''' <summary>
    ''' Text input is only meaningful while drawing, so other modes ignore it.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If style = 2 Then
            DrawAreaObj.subTextEnter(Value1, Value2)
        End If
    End Sub

    ''' <summary>
    ''' In create mode a right click just ends the command. In draw mode, subRightClick returning
    ''' False abandons the current boundary and ends the command.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            KeyPress(27)
        Else '当style=2;'绘制建筑面积
            If Not DrawAreaObj.subRightClick(X, Y, ret) Then
                DrawAreaObj.ClearParam()
                KeyPress(27)
                Exit Sub
            End If
            ' CreateArea fills one boundary collection per closed region. All of them are added
            ' after a single NewStep, and the helper is then cleared and re-initialised so the
            ' next boundary can be drawn at once.
            Dim newAreaObjs() As Collection = Nothing
            DrawAreaObj.CreateArea(newAreaObjs)
            If Not newAreaObjs Is Nothing Then
                CadObj.NewStep()
                For i = 0 To newAreaObjs.Length - 1   '一个墙段一个墙段的处理
                    DrawJZMJ(newAreaObjs(i))
                Next
            End If
            DrawAreaObj.ClearParam()
            DrawAreaObj.InitParam()
            CadObj.Repaint(1)
        End If

    End Sub
    ''' <summary>
    ''' While a draw helper exists it sees the key first, and state is reset only when the helper
    ''' does not consume it.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If DrawAreaObj Is Nothing Then
            ResetState()
        Else
            If Not DrawAreaObj.subKeyPress(key) Then
                ResetState()
                
            End If
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
      
        If style = 2 Then
            DrawAreaObj.subLeftClick(X, Y, ret)
        End If
       
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not DrawAreaObj Is Nothing Then
            DrawAreaObj.subMouseMove(p)
        End If
    End Sub
 
    ''' <summary>
    ''' GetMaxCloseArea returns two parallel arrays, so Closes(i) is always paired with
    ''' CloseFrom(i). With no regions the selection is cleared and no step is opened; otherwise
    ''' every region is added under one NewStep.
    ''' </summary>
    Private Sub CreateJZMJ()
        Dim CloseObj As New CloseClass
        Dim Closes(), CloseFrom() As Collection
        CloseObj.CalParam(CadObj, GetRealCNO(WallClass.QCNO))
        CloseObj.GetMaxCloseArea(CadObj, Closes, CloseFrom) '提取最大封闭区间
        If Closes Is Nothing OrElse Closes.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If
        CadObj.NewStep()
        For i = 0 To Closes.Length - 1
            Dim closeinfos As Collection = Nothing
            CloseObj.TransformIntOutClose(CadObj, Closes(i), CloseFrom(i), closeinfos, False)
            ApendJZMJ(closeinfos, GetCurType())
        Next
        CloseObj = Nothing
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' The Collection is 1-based and reading starts at item 2, so the first item is skipped. Each
    ''' later item is a UserPoint whose fno/fid name a boundary piece. Polylines go to LineObjs and
    ''' everything else to ArcObjs, each array growing by one per item. For example, items 2–4 being
    ''' polyline, arc, polyline give two lines and one arc.
    ''' </summary>
    Public Sub DrawJZMJ(ByVal BoardPS As Collection)
        Dim LineObjs() As PolyLineBlock = Nothing
        Dim ArcObjs() As ArcBlock = Nothing
        Dim CurObj As GraphicsBlock = Nothing
        For i = 2 To BoardPS.Count
            CurObj = CadObj.GetObjValue(DirectCast(BoardPS.Item(i), UserPoint).fno, DirectCast(BoardPS.Item(i), UserPoint).fid)
            If TypeOf (CurObj) Is PolyLineBlock Then
                If LineObjs Is Nothing Then
                    ReDim LineObjs(0)
                    LineObjs(LineObjs.Length - 1) = CurObj
                Else
                    ReDim Preserve LineObjs(LineObjs.Length)
                    LineObjs(LineObjs.Length - 1) = CurObj
                End If
            Else  '弧形
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = CurObj
            End If
        Next
        Dim temppt As PointDouble = GetLabLoction(LineObjs, ArcObjs)
        ApendDrawJZMJ(LineObjs, ArcObjs, temppt, GetCurType)
    End Sub
    ''' <summary>
    ''' Builds one record with a new fid and passes it to both AddUnion and AddFont, so the graphic
    ''' and its label share that fid. The label sits at the point GetLabLoction computes from the
    ''' same pieces.
    ''' </summary>
    Private Sub ApendDrawJZMJ(ByVal lineObjs() As PolyLineBlock, _
                          ByVal ArcObjs() As ArcBlock, _
                             ByVal temppt As PointDouble, ByVal type As Integer)

        Dim param As Integer = ApendLayParam()
        Dim jzmjGRec As New GraphyRec
        jzmjGRec.fid = ProjFid.NextVal()
        jzmjGRec.type = type
        jzmjGRec.status = param
        jzmjGRec.caption = GetNameByType(jzmjGRec.type)
        '建筑面积
        Dim tempcolor As Integer = GetLayPenCode(jzmjGRec.type)
        AddUnion(RealJZMJCNO, jzmjGRec, CadObj, lineObjs, ArcObjs, tempcolor, 0)
        Dim tempcaption As PointDouble = GetLabLoction(lineObjs, ArcObjs)
        AddFont(RealJZMJFCNO, jzmjGRec, CadObj, tempcaption, tempcaption, tempcolor)

    End Sub
    ''' <summary>
    ''' Finds the midpoint and angle of the first segment of the wall with the same fid. It returns
    ''' the first segment of object fno/fid as pt1/pt2, casts a 1000-long ray from the wall midpoint
    ''' at the wall angle plus 90, and intersects it with pt1–pt2. The angle from that intersection
    ''' back to the wall midpoint is returned. When either object lacks points, it exits with the
    ''' ByRef values unchanged.
    ''' </summary>
    Private Sub GetLineLabAngle(ByVal fno As Integer, ByVal Fid As Integer, _
                                ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, _
                                       ByRef angle As Double)
        Dim tempObj1, tempObj2 As PointDouble
        Dim tempWallObj As New PolyLineBlock '墙的
        CadObj.GetObjValue(tempWallObj, GetRealCNO(WallClass.QCNO), Fid)

        If Not tempWallObj Is Nothing Then
            If tempWallObj.ps Is Nothing Then Exit Sub
            tempObj1.X = (tempWallObj.ps(0).X + tempWallObj.ps(1).X) / 2
            tempObj1.Y = (tempWallObj.ps(0).Y + tempWallObj.ps(1).Y) / 2
            '获取墙的一个向外的法线方向,
            Dim angle1 As Double = GetLineAngle(tempWallObj.ps(0), tempWallObj.ps(1))
            Dim tempPt As PointDouble
            Dim tempObj As New PolyLineBlock '墙的
            CadObj.GetObjValue(tempObj, fno, Fid)
            If Not tempObj Is Nothing Then
                If tempObj.ps Is Nothing Then Exit Sub
                tempObj2.X = (tempObj.ps(0).X + tempObj.ps(1).X) / 2
                tempObj2.Y = (tempObj.ps(0).Y + tempObj.ps(1).Y) / 2
                pt1 = tempObj.ps(0)
                pt2 = tempObj.ps(1)
                tempPt = New PointDouble
                tempPt = ComponentMath.GetExtendPt(tempObj1, angle1 + 90, 1000)
                tempPt = ComponentMath.GetTowLineIntersecPt(tempPt, tempObj1, pt1, pt2)
                angle = ComponentMath.GetLineAngle(tempPt, tempObj1)
            End If
        End If
    End Sub

    Private Sub GetArcLabPs(ByVal fno As Integer, _
                            ByVal fid As Integer, _
                           ByRef pt1 As PointDouble, _
                            ByRef pt2 As PointDouble, _
                            ByRef angle As Double)
        Dim arcObj As New ArcBlock
        GetArcObj(arcObj, fno, fid)

        '标注辅助框位于中点
        Dim sweepAng As Double = (360 - arcObj.StartAng + (360 - arcObj.EndAng)) / 2
        Dim tempPt As PointDouble = ComponentMath.GetExtendPt(ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), sweepAng, _
                                                              ComponentMath.GetRadiusByMbr(arcObj.DblMbr))

        Dim outIn As Integer = 0 '外墙标识subtract
        Dim rad1 As Double = ComponentMath.GetRadiusByMbr(arcObj.DblMbr)
        Dim rad2 As Double
        GetArcObj(arcObj, LayerObjectClass.Swalefno(fno, WallClass.QCNO), fid)
        rad2 = ComponentMath.GetRadiusByMbr(arcObj.DblMbr)
        If rad1 > rad2 Then
            outIn = -1
        Else '外边
            outIn = 1
        End If
        ' pt1 and pt2 lie 200 apart horizontally and 200·cos 30° ≈ 173.2 above or below tempPt.
        ' Both are then rotated about tempPt by the radial angle minus 270.
        pt1.X = tempPt.X - 100
        pt1.Y = tempPt.Y + 200 * Math.Cos(Math.PI / 6) * outIn
        pt2.X = tempPt.X + 100
        pt2.Y = tempPt.Y + 200 * Math.Cos(Math.PI / 6) * outIn
        angle = ComponentMath.GetLineAngle(tempPt, ComponentMath.GetOriginPtByMbr(arcObj.DblMbr)) - 270
        ComponentMath.RotatePoint(pt1, angle, tempPt)
        ComponentMath.RotatePoint(pt2, angle, tempPt)
    End Sub
    ''' <summary>
    ''' Nothing or empty input counts as coincident (True), so ApendJZMJ adds nothing for it.
    ''' Otherwise a union of the CloseInfo objects is built, its MBR is searched on the area layer,
    ''' and a match needs pen code penColor or penColor + 1 (e.g. 5 accepts 5 or 6) plus
    ''' IsSameGraphy.
    ''' </summary>
    Public Function IsAreaCoincideByData(ByVal Ps As Collection, _
                                         ByVal penColor As Integer) As Boolean
        If Ps Is Nothing OrElse Ps.Count = 0 Then Return True
        Dim ExtuntUnion As New UnionBlock
        For i = 1 To Ps.Count
            ExtuntUnion.data.Add(DirectCast(Ps.Item(i), CloseInfo).Obj, Nothing, Nothing, Nothing)
        Next

        If ExtuntUnion Is Nothing Then Return False
        SetUnionDblMbr(ExtuntUnion)
        Dim dblMbrVar As New MBRVar '块对象的范围
        GetMbrValue(ExtuntUnion, dblMbrVar)
        Dim gra() As GraphicsBlock = Nothing
        GetGraphyByMBR(CadObj, dblMbrVar, RealJZMJCNO, gra)

        If gra Is Nothing Then
            Return False
        End If
        For Each g As GraphicsBlock In gra
            If g.PenCode = penColor Or g.PenCode = penColor + 1 Then
                If IsSameGraphy(g, ExtuntUnion) Then
                    Return True
                End If
            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' Regions already covered by an identical area are skipped, so no duplicate is added for them.
    ''' The union keeps the CloseInfo objects in their given order, and after AddFont both the
    ''' graphic and the label get SetGraphyColor value 1.
    ''' </summary>
    Private Sub ApendJZMJ(ByVal cloobjs As Collection, ByVal type As Integer)
        '建筑面积
        Dim tempcolor As Integer = GetLayPenCode(type)
        If IsAreaCoincideByData(cloobjs, tempcolor) Then
            Exit Sub
        End If
        Dim jzmjGRec As New GraphyRec
        Dim param As Integer = ApendLayParam()
        jzmjGRec.fid = ProjFid.NextVal()
        jzmjGRec.type = type
        jzmjGRec.status = param
        jzmjGRec.caption = GetNameByType(jzmjGRec.type)
        Dim tempcl As New Collection
        For i = 1 To cloobjs.Count
            tempcl.Add(DirectCast(cloobjs.Item(i), CloseInfo).Obj)
        Next
        '第一种抛线的计算面积的方式 ，不抛抛线
        Dim union As UnionBlock = AddUnion(RealJZMJCNO, jzmjGRec, CadObj, tempcl)

        Dim tempcaption As PointDouble = GetLabLoction(union)

        AddFont(RealJZMJFCNO, jzmjGRec, CadObj, tempcaption, tempcaption, 0)
        CadObj.SetGraphyColor(RealJZMJCNO, jzmjGRec.fid, 1)
        CadObj.SetGraphyColor(RealJZMJFCNO, jzmjGRec.fid, 1)
    End Sub

    ''' <summary>
    ''' Each selected area is re-appended, graphic and label, under a new fid with the new type, its
    ''' caption and status taken from the old object. The old pair is then deleted. The first fid
    ''' with no graphic ends the whole method, so remaining fids and the repaint are skipped.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim oldbreakfno As Integer = 0
        For z = 0 To fids.Length - 1
            oldbreakfno = fids(z)
            Dim tempflag As GraphicsBlock = CadObj.GetObjValue(RealJZMJCNO, oldbreakfno)
            If tempflag Is Nothing Then Exit Sub

            Dim param As Integer = LayParamClass.EditLayParam(CadObj, RealJZMJCNO, oldbreakfno)
            Dim jzmjGRec As New GraphyRec
            jzmjGRec.fid = ProjFid.NextVal()
            jzmjGRec.status = param
            jzmjGRec.type = type
            jzmjGRec.caption = GetNameByType(type)
            CadObj.AppendObject(RealJZMJCNO, tempflag, jzmjGRec)

            tempflag = CadObj.GetObjValue(RealJZMJFCNO, oldbreakfno)
            CadObj.AppendObject(RealJZMJFCNO, tempflag, jzmjGRec)
            Me.Delete(RealJZMJCNO, oldbreakfno)
        Next
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' The CadObj parameter shadows the class field throughout, so every call here goes to the
    ''' passed core.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim tempcno(1) As Integer
        tempcno(0) = CadObj.GetRealFno(mPaperId, JZMJCNO)
        tempcno(1) = CadObj.GetRealFno(mPaperId, JZMJFCNO)
        Dim PenColor As Integer = GetLayPenCode(comptype)   '所有关联对象也要删除
        ' The target paper's area and label layers are first cleared for this component type's pen
        ' colour.
        LayerObjectClass.ClearLayer(tempcno, PenColor, CadObj)

        InitLayer("建筑面积", mPaperId)
        Dim sfTypes() As Integer = Nothing
        Dim sfFids() As Integer = Nothing
        ' CopyCom returns sfFids and sfTypes as parallel arrays. For each copied fid, the source
        ' area objects whose field 2 equals it are copied with a new fid, the source label's
        ' caption and a status from EditLayParam(..., 0, 0), and the graphic and the layer + 1
        ' label are each appended.
        CopyCom(yPaperId, mPaperId, comptype, sfFids, sfTypes)
        Dim yLayer As Integer = 0
        Dim mLayer As Integer = 0
        yLayer = CadObj.GetRealFno(yPaperId, JZMJCNO)
        mLayer = CadObj.GetRealFno(mPaperId, JZMJCNO)
        If sfFids Is Nothing Then Exit Sub
        For i = 0 To sfFids.Length - 1
            Dim tempFids() As Integer = Nothing
            CadObj.GetFidsByField(yLayer, tempFids, 2, sfFids(i))
            If tempFids Is Nothing OrElse tempFids.Length = 0 Then Continue For
            Dim jzmjStyleNo As Integer = sfTypes(i)

            Dim newGraphy As New GraphyRec
            newGraphy.type = jzmjStyleNo
            For j = 0 To tempFids.Length - 1
                Dim fid1 As Integer = tempFids(j)
                Dim newFid1 As Integer = ProjFid.NextVal()

                Dim tempGraphy As New GraphyRec
                CadObj.GetRecByfid(yLayer + 1, fid1, tempGraphy)
                Dim param As Integer = LayParamClass.EditLayParam(CadObj, yLayer, fid1, 0, 0)
                newGraphy.status = param
                newGraphy.fid = newFid1
                newGraphy.caption = tempGraphy.caption

                Dim loca As CadLib.GraphicsBlock = CadObj.GetObjValue(yLayer, fid1)
                CadObj.AppendObject(mLayer, loca, newGraphy)
                loca = CadObj.GetObjValue(yLayer + 1, fid1)
                CadObj.AppendObject(mLayer + 1, loca, newGraphy)
            Next

        Next

    End Sub

    
End Class
