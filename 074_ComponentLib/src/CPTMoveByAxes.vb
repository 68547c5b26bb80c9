' Offsets the building components that lie on one side of a chosen axis grid line by a distance
' the user types. A left click on one axis line fixes the move direction, perpendicular to that
' line. The same click builds a bounding rectangle from the line out to the farthest same-type
' axis line on the same side. The later text entry supplies the distance and runs each component
' mover in turn. Every mover builds translated copies of a component's geometry, appends them
' under a new fid with a copied parameter record, re-places the label, and deletes the originals
' on all the component's companion layers.
Imports System.Runtime.InteropServices
Imports CADImport
Imports System.Windows.Forms
Imports CadLib
Imports Func
Imports Func.ComponentMath
Imports Func.LayerObjectClass
Imports Func.LayParamClass
Imports Func.DBOperationClass
Imports CPTCalc
''' <summary>
''' Works as an interactive tool through the base class hooks: Init arms axis selection, LeftClick
''' fixes axis and region, TextEnter performs the move and rearms, and KeyPress or RightClick
''' cancels; the fields below carry state from the click to the text entry, so the click must come
''' first.
''' </summary>
Public Class CPTMoveByAxes

    Inherits BaseComponet
    Private AxesObj As GraphicsBlock = Nothing
    ''' <summary>
    ''' Degrees. It is set in LeftClick to the axis angle plus 90, possibly turned by 180, and is
    ''' read by GetMoveObj and by every label move.
    ''' </summary>
    Private MoveAngle As Double = 0.0#
    ''' <summary>
    ''' Comes from TextEnter, which only checks IsNumeric, so negative or zero values pass; zero
    ''' still replaces each matching object with a copy under a new fid.
    ''' </summary>
    Private MoveDist As Double = 0.0#
    ''' <summary>
    ''' Rectangle set by GetMoveAxesLines on click; every Move routine only looks up components
    ''' inside it.
    ''' </summary>
    Private Movembr As MBRVar
    ''' <summary>
    ''' First two vertices of the clicked axis line; IsMoveObj measures every side test against the
    ''' line through them.
    ''' </summary>
    Private AxesPt1 As PointDouble
    Private AxesPt2 As PointDouble
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub Init()
        SetInitState()
    End Sub
    ''' <summary>
    ''' Any key cancels the pending offset; the fields keep their old values until the next click
    ''' overwrites them.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
        DeleteTempDrawing()
        Me.CadObj.Repaint(1)
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Me.KeyPress(0)
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Non-numeric input is ignored and the tool keeps waiting for a distance.
        If Not IsNumeric(Value1) Then Exit Sub
        MoveDist = CDbl(Value1)
        ' Called before any object is appended or deleted, so every change of this move comes
        ' after it.
        CadObj.NewStep()
        MoveCPtByMbr(Movembr)
        ' Rearms the tool so the next click selects a new axis line.
        Me.SetInitState()
        Me.CadObj.Repaint(1)
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        If (CadObj.SelectFid Is Nothing) Then
            Return
        End If
        ' Only a single axis line may drive the offset; with several selected the user is told so
        ' and the selection is cleared.
        If CadObj.SelectFid.Length > 1 Then
            MsgBox("请选择一条轴网线")
            CadObj.ClearSelected(True)
            Return

        End If
        Dim moveAxesfids() As Integer = Nothing
        ' Fills Movembr, the region TextEnter later searches for components to move.
        GetMoveAxesLines(Me.CadObj.SelectFno(0), Me.CadObj.SelectFid(0), moveAxesfids, Movembr)
        Dim obj As GraphicsBlock
        obj = Me.CadObj.GetObjValue(Me.CadObj.SelectFno(0), Me.CadObj.SelectFid(0))
        If obj Is Nothing Then
            Me.CadObj.ClearSelected(True)
            Return
        End If
        ' The axis is taken as the line through the first two vertices of the selected polyline.
        AxesPt1 = (CType(obj, PolyLineBlock)).ps(0)
        AxesPt2 = (CType(obj, PolyLineBlock)).ps(1)

        ' Example: an axis drawn left to right has angle 0, so MoveAngle becomes 90 and pt2 is a
        ' point 1000 units off the line on that side.
        MoveAngle = GetLineAngle(AxesPt1, AxesPt2)
        MoveAngle += 90
        Dim pt2 As PointDouble = GetExtendPt(AxesPt1, MoveAngle, 1000.0#)
        ' If the probe point lands on the -1 side, the direction is turned to the opposite normal,
        ' e.g. 90 becomes -90, so moves head away from the -1 side.
        If GetDirection(AxesPt1, AxesPt2, pt2) = -1 Then
            Me.MoveAngle -= 180
        Else
            Me.MoveAngle = MoveAngle
        End If

        Me.CadObj.SetTipInfo(TipType.Input, "请输入偏移距离", "")
    End Sub

    ''' <summary>
    ''' Collects the clicked axis fid plus every same-type axis beyond it on side 1, and tracks the
    ''' farthest one so mbr spans from the clicked axis to that one; the straight and arc branches
    ''' measure "farther" differently.
    ''' </summary>
    Private Sub GetMoveAxesLines(ByVal fno As Integer, ByVal fid As Integer, ByRef Refids() As Integer, ByRef mbr As MBRVar)
        Dim maxdist As Double
        Dim PVIFid As Integer
        Dim ids As Integer()
        Dim i As Integer
        Dim Obj As GraphicsBlock
        ' Refids starts with the clicked fid and grows by one slot per accepted candidate through
        ' ReDim Preserve.
        ReDim Refids(0)

        Refids(0) = fid
        PVIFid = 0
        maxdist = 0.0#
        Dim rec As New GraphyRec
        Obj = Me.CadObj.GetObjValue(fno, fid, rec)
        ' If the clicked object can't be read, mbr is left as the caller passed it.
        If Obj Is Nothing Then Return


        ids = Nothing
        ' Candidates are the fids on the same layer whose field 2 equals the clicked record's
        ' type.
        Me.CadObj.GetFidsByField(fno, ids, 2, rec.type)
        If ids Is Nothing Then
            Return
        End If
        Dim tp As GraphicsBlock = Nothing
        If TypeOf Obj Is PolyLineBlock Then
            Dim pt1, pt2 As PointDouble
            pt1 = New PointDouble
            pt2 = New PointDouble
            pt1 = (CType(Obj, PolyLineBlock)).ps(0)
            pt2 = (CType(Obj, PolyLineBlock)).ps(1)
            For i = 0 To ids.Length - 1
                If ids(i) = fid Then Continue For '同一根轴线
                tp = CadObj.GetObjValue(fno, ids(i))
                If tp Is Nothing Then Continue For
                If TypeOf tp Is PolyLineBlock Then
                    ' A straight candidate counts only if both of its first two points sit on side
                    ' 1 of the clicked line; lines on the other side or crossing it are skipped.
                    If GetDirection(pt1, pt2, (CType(tp, PolyLineBlock)).ps(0)) <> 1 OrElse GetDirection(pt1, pt2, (CType(tp, PolyLineBlock)).ps(1)) <> 1 Then
                        Continue For
                    End If
                Else
                    Continue For
                End If
                ReDim Preserve Refids(Refids.Length)
                Refids(Refids.Length - 1) = ids(i)
                Dim dist As Double
                ' Distance runs from the candidate's first point to the clicked line. Example:
                ' axes at 3000 and 6000 from the clicked one give PVIFid the 6000 one.
                dist = GetPtToLine(pt1, pt2, (CType(tp, PolyLineBlock)).ps(0))
                If dist > maxdist Then
                    maxdist = dist
                    PVIFid = ids(i)
                End If

            Next
        Else
            ' For an arc axis the radius comes from its bounding rectangle; only arcs with a
            ' larger radius count, and the largest radius gap wins.
            Dim radius As Double
            radius = GetRadiusByMbr(Obj.DblMbr)
            Dim tempR As Double
            For i = 0 To ids.Length - 1
                If ids(i) = fid Then Continue For '同一根轴线
                tp = CadObj.GetObjValue(fno, ids(i))
                If tp Is Nothing Then Continue For
                If TypeOf tp Is ArcBlock Then
                    tempR = GetRadiusByMbr(tp.DblMbr)
                    ' Example: clicked radius 5000; arcs of 4000 are skipped, while 6000 and 8000
                    ' give gaps 1000 and 3000, so the 8000 arc is farthest.
                    If tempR <= radius Then
                        Continue For
                    End If
                    ReDim Preserve Refids(Refids.Length)
                    Refids(Refids.Length - 1) = ids(i)
                    If tempR - radius > maxdist Then
                        maxdist = tempR - radius
                        PVIFid = ids(i)
                    End If

                Else
                    Continue For
                End If
            Next
        End If


        ' Ends of the clicked axis and of the farthest candidate; GetMbrValue encloses these four
        ' points.
        Dim pts(3) As PointDouble
        Obj.GetBegEndPoint(pts(0), pts(1))

        tp = CadObj.GetObjValue(fno, PVIFid)
        tp.GetBegEndPoint(pts(2), pts(3))

        GetMbrValue(pts, mbr)

    End Sub

    ''' <summary>
    ''' Each mover works on its own layers and reads the shared MoveAngle, MoveDist and axis points;
    ''' they run in the listed order.
    ''' </summary>
    Private Sub MoveCPtByMbr(ByVal mbr As MBRVar)
        ' 移动柱
        MovePole(mbr)
        ' 移动梁
        MoveGirder(mbr)
        ' 移动板
        MoveBoard(mbr)
        ' 移动墙
        MoveWall(mbr)
        '移动圈过梁
        MoveQFG(mbr)
        ' 移动门窗
        MoveDoorWindow(mbr)
        ' 移动装饰线
        MoveDeco(mbr)
    End Sub
    ''' <summary>
    ''' 移动柱
    ''' </summary>
    ''' <param name="mbr"></param>
    ''' <remarks></remarks>
    Private Sub MovePole(ByVal mbr As MBRVar)
        Dim fids() As Integer
        ' The first GetPaperId argument picks the layer group: 1 here for poles, 2 for girders and
        ' boards, 3 for walls and the rest, 0 for axes in SetInitState.
        Dim paperType As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim cNO As Integer
        Dim obj As GraphicsBlock
        Dim PaperId As Integer = PaperClass.GetPaperId(1, paperType)
        cNO = GetRealCNO(PaperId, PoleClass.ZCNO)
        fids = Nothing
        ' fids are the pole objects found inside mbr on the pole layer.
        GetObjfidsBymbr(CadObj, mbr, cNO, fids)
        If fids Is Nothing Then Return
        obj = Nothing
        Dim rec As New GraphyRec
        Dim i As Integer
        For i = 0 To fids.Length - 1
            obj = CadObj.GetObjValue(cNO, fids(i), rec)
            ' Poles not wholly on side 1 of the axis are left where they are.
            If IsMoveObj(obj) = False Then Continue For

            Dim retObj As GraphicsBlock = Nothing
            GetMoveObj(obj, retObj)
            ' The moved copy gets a fresh project fid, which is also used for its label.
            rec.fid = ProjFid.NextVal()
            ' status takes the item id returned by ApendPoleParam, 0 when any lookup there fails.
            rec.status = Me.ApendPoleParam(cNO, rec.fid)
            CadObj.AppendObject(cNO, retObj, rec)
            Dim txtObj As GraphicsBlock
            Dim pt As PointDouble
            ' The label lives on the next layer under the same fid as the shape. Its anchor is
            ' shifted by the same angle and distance, while its angle and pen code are kept.
            txtObj = CadObj.GetObjValue(cNO + 1, fids(i))
            pt.X = (CType(txtObj, TextObjectBlock)).X
            pt.Y = (CType(txtObj, TextObjectBlock)).Y
            pt = GetExtendPt(pt, Me.MoveAngle, Me.MoveDist)
            AddFont(cNO + 1, rec, Me.CadObj, pt, (CType(txtObj, TextObjectBlock)).Angle, txtObj.PenCode)
            ' Originals on both layers are deleted only after their copies are appended.
            Me.CadObj.DeleteObject(cNO, fids(i))
            Me.CadObj.DeleteObject(cNO + 1, fids(i))
        Next i

    End Sub
    ''' <summary>
    ''' Uses the record of fid to find the component item and copies its property row and pole
    ''' parameter row under new ids. It returns the new item id, or 0 if any read fails.
    ''' </summary>
    Private Function ApendPoleParam(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim cpt_item_id As Integer
        Dim cpt_property_id As Integer
        Dim pole_param_id As Integer
        Dim param_id As Integer
        Dim rec As New GraphyRec

        Me.CadObj.GetRecByfid(fno, fid, rec)

        Dim cpt_property_id_1 As Integer = 0
        Dim pole_param_id_1 As Integer = 0
        Dim cpt_outline_id_1 As Integer = 0

        ' rec.status is treated as an item id; a failed read returns before any id is allocated,
        ' so nothing is inserted.
        If Not Getlay_cpt_itemIds(rec.status, cpt_property_id_1, pole_param_id_1, 0, cpt_outline_id_1) Then Return 0
        Dim top_bottom_side As String = ""
        Dim sight_code As String = ""
        Dim sight_type As String = ""
        Dim cpt_name As String = ""
        Dim property_pt As PointDouble = New PointDouble
        Dim width_pt As PointDouble = New PointDouble
        Dim cpt_pen_code As Integer = 0
        If Not Getlay_cpt_property(cpt_property_id_1, property_pt, top_bottom_side, _
                                   width_pt, sight_code, sight_type, cpt_name, cpt_pen_code) Then Return 0
        Dim BasePoint As New PointDouble
        Dim Height As Double = 0.0#
        Dim Vertical_1 As Double = 0.0#
        If Not Getlay_pole_param(pole_param_id_1, BasePoint.X, BasePoint.Y, Height, Vertical_1) Then Return 0
        ' Four new ids are taken, one each for item, property, pole parameters and the param slot.
        cpt_item_id = GetLay_cpt_itemNextId()
        cpt_property_id = GetLay_cpt_propertyNextId()
        pole_param_id = GetLay_Pole_paramNextId()
        param_id = GetLay_ParamNextId()
        ' The new item points at the copied property and pole rows; its fourth slot is 0 and its
        ' fifth takes the freshly allocated param_id.
        Insertlay_cpt_item(cpt_item_id, _
                           cpt_property_id, pole_param_id, 0, param_id)
        Insertlay_cpt_property(cpt_property_id, cpt_pen_code, top_bottom_side, sight_code, sight_type, cpt_name, property_pt.X, property_pt.Y, width_pt.X, width_pt.Y)
        Insertlay_pole_param(pole_param_id, BasePoint.X, _
                          BasePoint.Y, Height, Vertical_1)
        Return cpt_item_id

    End Function
    ''' <summary>
    ''' 移动梁
    ''' </summary>
    ''' <param name="mbr"></param>
    ''' <remarks></remarks>
    Private Sub MoveGirder(ByVal mbr As MBRVar)
        ' Girders have three layers sharing one fid: the shape on cNO, a second part on cNO+1
        ' moved the same way, and the label on cNO+2.
        Dim fids() As Integer
        Dim paperType As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim cNO As Integer
        Dim obj As GraphicsBlock
        Dim PaperId As Integer = PaperClass.GetPaperId(2, paperType)
        cNO = GetRealCNO(PaperId, GirderClass.LCNO)
        fids = Nothing
        GetObjfidsBymbr(CadObj, mbr, cNO, fids)
        If fids Is Nothing Then Return
        obj = Nothing
        Dim rec As New GraphyRec
        Dim i As Integer
        For i = 0 To fids.Length - 1
            obj = CadObj.GetObjValue(cNO, fids(i), rec)
            If IsMoveObj(obj) = False Then Continue For

            Dim retObj As GraphicsBlock = Nothing
            GetMoveObj(obj, retObj)
            rec.fid = ProjFid.NextVal()
            rec.status = Me.ApendCPTParam(cNO, rec.fid)
            CadObj.AppendObject(cNO, retObj, rec)
            ' The second part is appended with the same rec, so it shares the new fid and status
            ' with the shape.
            obj = CadObj.GetObjValue(cNO + 1, fids(i))
            GetMoveObj(obj, retObj)
            CadObj.AppendObject(cNO + 1, retObj, rec)
            Dim txtObj As GraphicsBlock
            Dim pt As PointDouble
            txtObj = CadObj.GetObjValue(cNO + 2, fids(i))
            pt.X = (CType(txtObj, TextObjectBlock)).X
            pt.Y = (CType(txtObj, TextObjectBlock)).Y
            pt = GetExtendPt(pt, Me.MoveAngle, Me.MoveDist)
            AddFont(cNO + 2, rec, Me.CadObj, pt, (CType(txtObj, TextObjectBlock)).Angle, txtObj.PenCode)
            Me.CadObj.DeleteObject(cNO, fids(i))
            Me.CadObj.DeleteObject(cNO + 1, fids(i))
            Me.CadObj.DeleteObject(cNO + 2, fids(i))
        Next i
    End Sub
    ''' <summary>
    ''' Looks up the mapping ids for pubid and returns the first one when the graphic type is one of
    ''' the listed girder or architecture kinds. Other types, or no mapping, yield 0.
    ''' </summary>
    Public Function GetGirderWidth(ByVal pubid As Integer) As Integer
        Dim id As Integer
        Dim ids() As Integer = Nothing
        GetMapInfoById(pubid, ids)
        id = GetGraphytype(pubid)
        If ids Is Nothing Then Return 0
        Select Case id
            Case CommonModelType.StruStruGirder, _
            CommonModelType.StruHoleGirder, _
            CommonModelType.ArchitectureCPTIntWidth, _
            CommonModelType.ArchitectureCPT, _
            CommonModelType.ArchitectureCPTRoleVertical
                Return ids(0)
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Like ApendPoleParam but copies only the property row; girders, walls, doors and windows,
    ''' MoveQFG and decorations all use it.
    ''' </summary>
    Private Function ApendCPTParam(ByVal fno As Integer, ByVal fid As Integer) As Integer

        Dim cpt_item_id As Integer
        Dim cpt_property_id As Integer

        Dim param_id As Integer

        Dim rec As New GraphyRec
        Me.CadObj.GetRecByfid(fno, fid, rec)
        Dim cpt_property_id_1 As Integer = 0
        Dim cpt_outline_id_1 As Integer = 0
        ' Passing 0 for the pole and tipboard slots means only the property and outline ids are
        ' read back.
        If Not Getlay_cpt_itemIds(rec.status, cpt_property_id_1, 0, 0, cpt_outline_id_1) Then Return 0
        Dim top_bottom_side As String = ""
        Dim sight_code As String = ""
        Dim sight_type As String = ""
        Dim cpt_name As String = ""
        Dim property_pt As PointDouble = New PointDouble
        Dim width_pt As PointDouble = New PointDouble
        Dim cpt_pen_code As Integer = 0
        If Not Getlay_cpt_property(cpt_property_id_1, property_pt, _
                                     top_bottom_side, width_pt, sight_code, sight_type, cpt_name, cpt_pen_code) Then Return 0
        cpt_item_id = GetLay_cpt_itemNextId()
        cpt_property_id = GetLay_cpt_propertyNextId()

        param_id = GetLay_ParamNextId()
        Insertlay_cpt_item(cpt_item_id, _
                           cpt_property_id, 0, 0, param_id)
        Insertlay_cpt_property(cpt_property_id, cpt_pen_code, top_bottom_side, sight_code, sight_type, cpt_name, property_pt.X, property_pt.Y, width_pt.X, width_pt.Y)
        Return cpt_item_id
    End Function
    ''' <summary>
    ''' Boards use one shape layer plus a label on cNO+1, and ApendBaordParam for their records.
    ''' </summary>
    Private Sub MoveBoard(ByVal mbr As MBRVar)
        Dim fids() As Integer
        Dim paperType As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim cNO As Integer
        Dim obj As GraphicsBlock
        Dim PaperId As Integer = PaperClass.GetPaperId(2, paperType)
        cNO = GetRealCNO(PaperId, BoardClass.PBCNO)
        fids = Nothing
        GetObjfidsBymbr(CadObj, mbr, cNO, fids)
        If fids Is Nothing Then Return
        obj = Nothing
        Dim rec As New GraphyRec
        Dim i As Integer
        For i = 0 To fids.Length - 1
            obj = CadObj.GetObjValue(cNO, fids(i), rec)
            If IsMoveObj(obj) = False Then Continue For

            Dim retObj As GraphicsBlock = Nothing
            GetMoveObj(obj, retObj)
            rec.fid = ProjFid.NextVal()
            rec.status = Me.ApendBaordParam(cNO, rec.fid)
            CadObj.AppendObject(cNO, retObj, rec)
            Dim txtObj As GraphicsBlock
            Dim pt As PointDouble
            txtObj = CadObj.GetObjValue(cNO + 1, fids(i))
            pt.X = (CType(txtObj, TextObjectBlock)).X
            pt.Y = (CType(txtObj, TextObjectBlock)).Y
            pt = GetExtendPt(pt, Me.MoveAngle, Me.MoveDist)
            AddFont(cNO + 1, rec, Me.CadObj, pt, (CType(txtObj, TextObjectBlock)).Angle, txtObj.PenCode)
            Me.CadObj.DeleteObject(cNO, fids(i))
            Me.CadObj.DeleteObject(cNO + 1, fids(i))
        Next i
    End Sub
    ''' <summary>
    ''' Copies the property row and, when present, the tipboard parameter row under new ids. It
    ''' returns the new item id, or 0 if any read fails.
    ''' </summary>
    Private Function ApendBaordParam(ByVal fno As Integer, ByVal fid As Integer) As Integer

        Dim cpt_item_id As Integer
        Dim cpt_property_id As Integer
        Dim tipboard_param_id As Integer
        Dim rec As New GraphyRec

        Me.CadObj.GetRecByfid(fno, fid, rec)
        Dim cpt_property_id_1 As Integer = 0
        Dim tipboard_param_id_1 As Integer = 0
        Dim cpt_outline_id_1 As Integer = 0
        If Not Getlay_cpt_itemIds(rec.status, cpt_property_id_1, 0, tipboard_param_id_1, cpt_outline_id_1) Then Return 0
        Dim top_bottom_side As String = ""
        Dim sight_code As String = ""
        Dim sight_type As String = ""
        Dim cpt_name As String = ""
        Dim property_pt As PointDouble = New PointDouble
        Dim width_pt As PointDouble = New PointDouble
        Dim cpt_pen_code As Integer = 0
        If Not Getlay_cpt_property(cpt_property_id_1, property_pt, top_bottom_side, width_pt, sight_code, sight_type, cpt_name, cpt_pen_code) Then Return 0

        ' A board without tipboard parameters keeps 0 in that slot of the new item.
        tipboard_param_id = 0
        If tipboard_param_id_1 <> 0 Then
            Dim StartPt2 As PointDouble = New PointDouble
            Dim EndPt2 As PointDouble = New PointDouble
            Dim Height2 As Double = 0.0#
            Dim Vertical2 As Double = 0.0#
            If Not Getlay_cpt_tipboard_param(tipboard_param_id_1, StartPt2.X, StartPt2.Y, EndPt2.X, EndPt2.Y, Height2, Vertical2) Then Return 0
            tipboard_param_id = Getlay_tipBoard_paramNextId()
            ' Height is narrowed to Single when written.
            Insertlay_tipBoard_Param(tipboard_param_id, StartPt2, EndPt2, CType(Height2, Single), Vertical2)
        End If

        cpt_item_id = GetLay_cpt_itemNextId()
        cpt_property_id = GetLay_cpt_propertyNextId()

        ' Unlike the other Apend routines, the fifth slot is 0 and no param id is allocated.
        Insertlay_cpt_item(cpt_item_id, cpt_property_id, 0, tipboard_param_id, 0)
        Insertlay_cpt_property(cpt_property_id, cpt_pen_code, top_bottom_side, sight_code, sight_type, cpt_name, property_pt.X, property_pt.Y, width_pt.X, width_pt.Y)
        Return cpt_item_id
    End Function
    ''' <summary>
    ''' 移动墙
    ''' </summary>
    ''' <param name="mbr"></param>
    ''' <remarks></remarks>
    Private Sub MoveWall(ByVal mbr As MBRVar)
        ' Walls span four layers sharing one fid, cNO to cNO+3, with the label on cNO+3.
        Dim fids() As Integer
        Dim paperType As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim cNO As Integer
        Dim obj As GraphicsBlock
        Dim PaperId As Integer = PaperClass.GetPaperId(3, paperType)
        cNO = GetRealCNO(PaperId, WallClass.QCNO)
        fids = Nothing
        ' The search and the side test use the cNO+1 part, not the cNO part.
        GetObjfidsBymbr(CadObj, mbr, cNO + 1, fids)
        If fids Is Nothing Then Return
        obj = Nothing
        Dim rec As New GraphyRec
        Dim i As Integer
        For i = 0 To fids.Length - 1
            obj = CadObj.GetObjValue(cNO + 1, fids(i), rec)
            If IsMoveObj(obj) = False Then Continue For

            Dim retObj As GraphicsBlock = Nothing
            GetMoveObj(obj, retObj)
            rec.fid = ProjFid.NextVal()
            rec.status = Me.ApendCPTParam(cNO, rec.fid)
            CadObj.AppendObject(cNO, retObj, rec)
            Me.CadObj.DeleteObject(cNO + 1, fids(i))
            obj = CadObj.GetObjValue(cNO, fids(i))
            ' When a wall has no cNO part, the loop moves on and its cNO+2 and cNO+3 parts are not
            ' touched.
            If obj Is Nothing Then Continue For
            GetMoveObj(obj, retObj)
            CadObj.AppendObject(cNO, retObj, rec)
            Me.CadObj.DeleteObject(cNO, fids(i))
            obj = CadObj.GetObjValue(cNO + 2, fids(i))
            GetMoveObj(obj, retObj)
            CadObj.AppendObject(cNO + 2, retObj, rec)
            Me.CadObj.DeleteObject(cNO + 2, fids(i))
            Dim txtObj As GraphicsBlock
            Dim pt As PointDouble
            txtObj = CadObj.GetObjValue(cNO + 3, fids(i))
            pt.X = (CType(txtObj, TextObjectBlock)).X
            pt.Y = (CType(txtObj, TextObjectBlock)).Y
            pt = GetExtendPt(pt, Me.MoveAngle, Me.MoveDist)
            AddFont(cNO + 3, rec, Me.CadObj, pt, (CType(txtObj, TextObjectBlock)).Angle, txtObj.PenCode)
            Me.CadObj.DeleteObject(cNO + 3, fids(i))
        Next i

    End Sub
    ''' <summary>
    ''' 移动门窗
    ''' </summary>
    ''' <param name="mbr"></param>
    ''' <remarks></remarks>
    Private Sub MoveDoorWindow(ByVal mbr As MBRVar)
        ' Doors and windows follow the girder pattern: shape, second part and label on cNO to
        ' cNO+2.
        Dim fids() As Integer
        Dim paperType As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim cNO As Integer
        Dim obj As GraphicsBlock
        Dim PaperId As Integer = PaperClass.GetPaperId(3, paperType)
        cNO = GetRealCNO(PaperId, DoorClass.MCNO)
        fids = Nothing
        GetObjfidsBymbr(CadObj, mbr, cNO, fids)
        If fids Is Nothing Then Return
        obj = Nothing
        Dim rec As New GraphyRec
        Dim i As Integer
        For i = 0 To fids.Length - 1
            obj = CadObj.GetObjValue(cNO, fids(i), rec)
            If IsMoveObj(obj) = False Then Continue For

            Dim retObj As GraphicsBlock = Nothing
            GetMoveObj(obj, retObj)
            rec.fid = ProjFid.NextVal()
            rec.status = Me.ApendCPTParam(cNO, rec.fid)
            CadObj.AppendObject(cNO, retObj, rec)
            obj = CadObj.GetObjValue(cNO + 1, fids(i))
            GetMoveObj(obj, retObj)
            CadObj.AppendObject(cNO + 1, retObj, rec)
            Dim txtObj As GraphicsBlock
            Dim pt As PointDouble
            txtObj = CadObj.GetObjValue(cNO + 2, fids(i))
            pt.X = (CType(txtObj, TextObjectBlock)).X
            pt.Y = (CType(txtObj, TextObjectBlock)).Y
            pt = GetExtendPt(pt, Me.MoveAngle, Me.MoveDist)
            AddFont(cNO + 2, rec, Me.CadObj, pt, (CType(txtObj, TextObjectBlock)).Angle, txtObj.PenCode)
            Me.CadObj.DeleteObject(cNO, fids(i))
            Me.CadObj.DeleteObject(cNO + 1, fids(i))
            Me.CadObj.DeleteObject(cNO + 2, fids(i))
        Next i
    End Sub
    ''' <summary>
    ''' 移动圈过梁
    ''' </summary>
    ''' <param name="mbr"></param>
    ''' <remarks></remarks>
    Private Sub MoveQFG(ByVal mbr As MBRVar)
        ' Same three-layer pattern as MoveGirder, on the QFGGirderClass.QFGLCNO layers.
        Dim fids() As Integer
        Dim paperType As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim cNO As Integer
        Dim obj As GraphicsBlock
        Dim PaperId As Integer = PaperClass.GetPaperId(3, paperType)
        cNO = GetRealCNO(PaperId, QFGGirderClass.QFGLCNO)
        fids = Nothing
        GetObjfidsBymbr(CadObj, mbr, cNO, fids)
        If fids Is Nothing Then Return
        obj = Nothing
        Dim rec As New GraphyRec
        Dim i As Integer
        For i = 0 To fids.Length - 1
            obj = CadObj.GetObjValue(cNO, fids(i), rec)
            If IsMoveObj(obj) = False Then Continue For

            Dim retObj As GraphicsBlock = Nothing
            GetMoveObj(obj, retObj)
            rec.fid = ProjFid.NextVal()
            rec.status = Me.ApendCPTParam(cNO, rec.fid)
            CadObj.AppendObject(cNO, retObj, rec)
            obj = CadObj.GetObjValue(cNO + 1, fids(i))
            GetMoveObj(obj, retObj)
            CadObj.AppendObject(cNO + 1, retObj, rec)
            Dim txtObj As GraphicsBlock
            Dim pt As PointDouble
            txtObj = CadObj.GetObjValue(cNO + 2, fids(i))
            pt.X = (CType(txtObj, TextObjectBlock)).X
            pt.Y = (CType(txtObj, TextObjectBlock)).Y
            pt = GetExtendPt(pt, Me.MoveAngle, Me.MoveDist)
            AddFont(cNO + 2, rec, Me.CadObj, pt, (CType(txtObj, TextObjectBlock)).Angle, txtObj.PenCode)
            Me.CadObj.DeleteObject(cNO, fids(i))
            Me.CadObj.DeleteObject(cNO + 1, fids(i))
            Me.CadObj.DeleteObject(cNO + 2, fids(i))
        Next i
    End Sub
    ''' <summary>
    ''' 移动装饰线
    ''' </summary>
    ''' <param name="mbr"></param>
    ''' <remarks></remarks>
    Private Sub MoveDeco(ByVal mbr As MBRVar)
        ' Same three-layer pattern, except the label on cNO+2 is optional and only re-placed when
        ' found.
        Dim fids() As Integer
        Dim paperType As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim cNO As Integer
        Dim obj As GraphicsBlock
        Dim PaperId As Integer = PaperClass.GetPaperId(3, paperType)
        cNO = GetRealCNO(PaperId, DecorateClass.ZSCNO)
        fids = Nothing
        GetObjfidsBymbr(CadObj, mbr, cNO, fids)
        If fids Is Nothing Then Return
        obj = Nothing
        Dim rec As New GraphyRec
        Dim i As Integer
        For i = 0 To fids.Length - 1
            obj = CadObj.GetObjValue(cNO, fids(i), rec)
            If IsMoveObj(obj) = False Then Continue For

            Dim retObj As GraphicsBlock = Nothing
            GetMoveObj(obj, retObj)
            rec.fid = ProjFid.NextVal()
            rec.status = Me.ApendCPTParam(cNO, rec.fid)
            CadObj.AppendObject(cNO, retObj, rec)
            obj = CadObj.GetObjValue(cNO + 1, fids(i))
            GetMoveObj(obj, retObj)
            CadObj.AppendObject(cNO + 1, retObj, rec)
            Dim txtObj As GraphicsBlock
            Dim pt As PointDouble
            txtObj = CadObj.GetObjValue(cNO + 2, fids(i))
            If Not txtObj Is Nothing Then
                pt.X = (CType(txtObj, TextObjectBlock)).X
                pt.Y = (CType(txtObj, TextObjectBlock)).Y
                pt = GetExtendPt(pt, Me.MoveAngle, Me.MoveDist)
                AddFont(cNO + 2, rec, Me.CadObj, pt, (CType(txtObj, TextObjectBlock)).Angle, txtObj.PenCode)
            End If
            Me.CadObj.DeleteObject(cNO, fids(i))
            Me.CadObj.DeleteObject(cNO + 1, fids(i))
            Me.CadObj.DeleteObject(cNO + 2, fids(i))
        Next i
    End Sub


    ''' <summary>
    ''' Decides whether an object lies entirely on side 1 of the axis through AxesPt1 and AxesPt2;
    ''' anything touching the line or the other side is excluded.
    ''' </summary>
    Private Function IsMoveObj(ByVal obj As GraphicsBlock) As Boolean
        Dim isMove As Boolean
        Dim i As Integer
        If obj Is Nothing Then
            Return False
        End If
        If TypeOf obj Is PolyLineBlock Then
            ' The loop stops at the first vertex off side 1, so i only reaches the vertex count
            ' when all passed; e.g. with 4 vertices and the third failing, i stops at 2 and the
            ' result is False.
            For i = 0 To (CType(obj, PolyLineBlock)).ps.Length - 1
                If GetDirection(AxesPt1, AxesPt2, (CType(obj, PolyLineBlock)).ps(i)) <> 1 Then Exit For
            Next
            If i >= (CType(obj, PolyLineBlock)).ps.Length Then Return True
            Return False
        ElseIf TypeOf obj Is ArcBlock Then
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            obj.GetBegEndPoint(pt1, pt2)
            If GetDirection(AxesPt1, AxesPt2, pt1) = 1 AndAlso GetDirection(AxesPt1, AxesPt2, pt2) = 1 Then
                Return True
            End If
            Return False
        ElseIf TypeOf obj Is EllipseBlock Then
            ' An ellipse is judged by the center of its bounding rectangle alone.
            Dim OriPt As PointDouble = GetOriginPtByMbr(obj.DblMbr)
            If GetDirection(AxesPt1, AxesPt2, OriPt) = 1 Then Return True
            Return False
        ElseIf TypeOf obj Is UnionBlock Then
            Dim tempObj As GraphicsBlock = Nothing
            Dim k As Integer
            ' Union members are indexed from 1; polyline and arc members must pass, other member
            ' kinds aren't checked, and a union with no failing member returns True.
            For i = 1 To CType(obj, UnionBlock).data.Count
                tempObj = CType(obj, UnionBlock).data(i)
                If TypeOf tempObj Is PolyLineBlock Then
                    k = 0
                    For k = 0 To (CType(tempObj, PolyLineBlock)).ps.Length - 1
                        If GetDirection(AxesPt1, AxesPt2, (CType(tempObj, PolyLineBlock)).ps(k)) <> 1 Then Exit For
                    Next
                    If k < (CType(tempObj, PolyLineBlock)).ps.Length Then
                        Return False
                    End If
                ElseIf TypeOf tempObj Is ArcBlock Then
                    Dim pt3 As New PointDouble
                    Dim pt4 As New PointDouble
                    tempObj.GetBegEndPoint(pt3, pt4)
                    If GetDirection(AxesPt1, AxesPt2, pt3) <> 1 OrElse GetDirection(AxesPt1, AxesPt2, pt4) <> 1 Then
                        Return False
                    End If
                End If
            Next
            Return True
        Else
            ' isMove is never assigned, so other object kinds return False and are not moved.
            Return isMove
        End If
    End Function
    ''' <summary>
    ''' 获取移动后的对象
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="MoveObj"></param>
    ''' <remarks></remarks>
    Private Sub GetMoveObj(ByVal obj As GraphicsBlock, ByRef MoveObj As GraphicsBlock)
        ' Builds a copy shifted MoveDist along MoveAngle; for Nothing or unhandled kinds MoveObj
        ' keeps whatever it held before.
        If obj Is Nothing Then Return
        Dim i As Integer
        If TypeOf obj Is PolyLineBlock Then
            Dim pts((CType(obj, PolyLineBlock)).ps.Length - 1) As PointDouble
            For i = 0 To (CType(obj, PolyLineBlock)).ps.Length - 1
                pts(i) = GetExtendPt((CType(obj, PolyLineBlock)).ps(i), Me.MoveAngle, Me.MoveDist)
            Next
            MoveObj = ConstructGraphy(pts)

        ElseIf TypeOf obj Is ArcBlock Then
            Dim OriPt As PointDouble
            Dim radius As Double
            Dim StartAng As Double
            Dim EndAng As Double
            ' An arc is rebuilt from the center and radius of its bounding rectangle, with the
            ' center shifted.
            OriPt = GetOriginPtByMbr(obj.DblMbr)
            radius = GetRadiusByMbr(obj.DblMbr)
            ' Both angles become 360 minus themselves and are passed end first. Example: StartAng
            ' 30 and EndAng 120 give 240 then 330.
            EndAng = 360 - CType(obj, ArcBlock).EndAng
            StartAng = 360 - CType(obj, ArcBlock).StartAng
            OriPt = GetExtendPt(OriPt, Me.MoveAngle, Me.MoveDist)
            MoveObj = ConstructGraphy(OriPt, radius, EndAng, StartAng)
        ElseIf TypeOf obj Is EllipseBlock Then
            Dim OriPt As PointDouble
            Dim raduis As Double
            ' An ellipse is rebuilt from its bounding rectangle's center and a single radius.
            OriPt = GetOriginPtByMbr(obj.DblMbr)
            raduis = GetRadiusByMbr(obj.DblMbr)
            OriPt = GetExtendPt(OriPt, Me.MoveAngle, Me.MoveDist)
            MoveObj = ConstructGraphy(OriPt, raduis)
        ElseIf TypeOf obj Is UnionBlock Then
            Dim tempObj As GraphicsBlock = Nothing
            Dim ub As New UnionBlock
            ' Only polyline and arc members are moved into the new union; other member kinds are
            ' left out of the copy.
            For i = 1 To CType(obj, UnionBlock).data.Count
                tempObj = CType(obj, UnionBlock).data(i)
                If TypeOf tempObj Is PolyLineBlock Then
                    Dim pts((CType(tempObj, PolyLineBlock)).ps.Length - 1) As PointDouble
                    Dim k As Integer
                    For k = 0 To (CType(tempObj, PolyLineBlock)).ps.Length - 1
                        pts(k) = GetExtendPt((CType(tempObj, PolyLineBlock)).ps(k), Me.MoveAngle, Me.MoveDist)
                    Next
                    tempObj = ConstructGraphy(pts)
                    ub.data.Add(tempObj)
                ElseIf TypeOf tempObj Is ArcBlock Then
                    Dim OriPt As PointDouble
                    Dim radius As Double
                    Dim StartAng As Double
                    Dim EndAng As Double
                    OriPt = GetOriginPtByMbr(tempObj.DblMbr)
                    radius = GetRadiusByMbr(tempObj.DblMbr)
                    EndAng = 360 - CType(tempObj, ArcBlock).EndAng
                    StartAng = 360 - CType(tempObj, ArcBlock).StartAng
                    OriPt = GetExtendPt(OriPt, Me.MoveAngle, Me.MoveDist)
                    tempObj = ConstructGraphy(OriPt, radius, EndAng, StartAng)
                    ub.data.Add(tempObj)
                End If
            Next
            MoveObj = ub
        End If
    End Sub

    ''' <summary>
    ''' 设置初始状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInitState()
        ' Puts the tool back into axis-picking mode with a click prompt.
        Me.CadObj.SetTipInfo(TipType.Click, "请选择要偏移轴网线", "")
        ' 构件类型
        Dim paperType As Integer = PaperClass.Getlayerfrom(Me.CadObj.CurPaper)
        Dim PaperId As Integer = PaperClass.GetPaperId(0, paperType)
        ' CNOArry is narrowed to the axis layer alone and handed to SetTool, so picks come from
        ' the axis layer.
        ReDim Me.CNOArry(0)
        Me.CNOArry(0) = Me.GetRealCNO(PaperId, AxesClass.FNO)
        Me.CadObj.SetTool(ToolInfo.ResetRecord, Me.CNOArry, True)
        Me.CadObj.SetCursor(cursorType.OneLine)
    End Sub

End Class
