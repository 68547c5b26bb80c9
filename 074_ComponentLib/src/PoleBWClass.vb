' Adds insulation graphics around poles that the user picks in the CAD view. Init first checks
' that a component row is current, then switches to the insulation layer and arms a select tool
' limited to the pole layers of the current paper. LeftClick adds to the selection and RightClick
' commits it. For each picked pole, RightClick draws an outline, a leader with a small circle, and
' a text label for every straight edge. A pole that is neither a polyline nor a union gets two
' half-circle arcs instead. Leave removes temporary drawing and clears the tool state.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Math
Imports Func

Public Class PoleBWClass
    Inherits BaoWenClass
    ''' <summary>
    ''' Paper id of the pole layers, set by SetInitState; RightClick needs it to resolve the same
    ''' pole CNO that the select tool was limited to, so Init must run first.
    ''' </summary>
    Private PolePaper As Integer = 0
    Public Sub New()

    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub Init()
        ' Without a current component row the tool resets at once instead of arming selection.
        If IsCurRow() = False Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If

        ''初始化新的图层为当前图层，若不存在新建
        ''只影响一个CAD，所以不销毁重新创建
        InitLayer("墙体保温")
        SetInitState()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' A right click with nothing selected ends the tool through KeyPress, which resets state.
        If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length < 1 Then
            KeyPress(0)
            Exit Sub
        End If
        ''由构件图元拾取构件
        Dim fidArry() As Integer = Nothing
        FilterFid(CadObj.SelectFid, fidArry)
        ' If filtering leaves no usable ids, only the selection is cleared and the tool stays
        ' armed for another pick.
        If fidArry Is Nothing Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If

        ''生成实际构件的CNO
        Dim fno As Integer = GetRealCNO(PolePaper, PoleClass.ZCNO)

        CadObj.NewStep()

        ' Objects are looked up on the pole layer; ids with no object there are skipped without
        ' drawing anything.
        For i As Integer = 0 To fidArry.Length - 1
            Dim obj As CadLib.GraphicsBlock = Nothing
            obj = CadObj.GetObjValue(fno, fidArry(i))
            If obj Is Nothing Then
                Continue For
            End If
            ''画柱保温
            If TypeOf (obj) Is CadLib.PolyLineBlock Then
                ''1.直线柱保温
                Dim line As New CadLib.PolyLineBlock
                GetLineObj(line, fno, fidArry(i))
                CreateLinePoleDeco(line.ps, fno, fidArry(i), GetCurType())
            ElseIf TypeOf (obj) Is CadLib.UnionBlock Then
                ''2.异形柱保温
                CreateUnionPoleDeco(obj, fno, fidArry(i), GetCurType())
            Else
                ''3.异形部件默认当成圆柱
                CreateArcPoleDeco(ComponentMath.GetOriginPtByMbr(obj.DblMbr), ComponentMath.GetRadiusByMbr(obj.DblMbr), _
                                  CadObj.SelectFno(0), CadObj.SelectFid(0), GetCurType())
            End If

        Next

        CadObj.ClearSelected(True)
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
    End Sub

    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        ' Removes the object with this fid on fno and on the next two numbers, so one call clears
        ' all three parts of an insulation item.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        Return True
    End Function

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Walks each edge Ps(i)→Ps(i+1), so n points give n−1 edges and a single point gives none.
    ''' Each edge gets its own fid and lay parameter and adds three objects sharing one GraphyRec:
    ''' the edge line, a leader plus circle placed outward by GetLinePoleLabPs, and a label. The
    ''' whole Ps is passed as the polygon for that outward test.
    ''' </summary>
    Public Sub CreateLinePoleDeco(ByVal Ps() As CadLib.PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        If Ps Is Nothing Then Exit Sub
        For i As Integer = 0 To Ps.Length - 2
            Dim FaceLinePs(1) As CadLib.PointDouble
            FaceLinePs(0) = Ps(i)
            FaceLinePs(1) = Ps(i + 1)
            Dim layParam As Integer = LayParamClass.ApendLayParam()
            Dim graphyInfo As New CadLib.GraphyRec()
            graphyInfo.type = type
            graphyInfo.fid = ProjFid.NextVal()
            graphyInfo.status = layParam
            graphyInfo.caption = DBOperationClass.GetNameByType(graphyInfo.type)
            Dim PenCode As Integer = DBOperationClass.GetLayPenCode(graphyInfo.type)

            AddLines(RealBWCNO, graphyInfo, CadObj, FaceLinePs, PenCode, 0)

            Dim LabPs() As CadLib.PointDouble = Nothing
            Call GetLinePoleLabPs(Ps, FaceLinePs(0), FaceLinePs(1), LabPs)

            FaceLinePs(0) = LabPs(0)
            FaceLinePs(1) = LabPs(1)
            Dim FaceLineObj(0) As CadLib.PolyLineBlock
            FaceLineObj(0) = LineObj(FaceLinePs)
            Dim FaceArcObj(0) As CadLib.ArcBlock
            FaceArcObj(0) = ArcObj(LabPs(2), 50, 0, 360)
            AddUnion(RealBWLabCNO, graphyInfo, CadObj, FaceLineObj, FaceArcObj, PenCode, 0)

            FaceLinePs(0) = LabPs(0)
            Dim Angle As Double = ComponentMath.GetLineAngle(Ps(i), Ps(i + 1))
            ' The label runs 400 units from the edge midpoint along the edge direction, and its
            ' rotation comes from the direction between the circle centre and the leader end.
            FaceLinePs(1) = ComponentMath.GetExtendPt(FaceLinePs(0), Angle, 400)

            AddPosFont(RealBWFCNO, graphyInfo, CadObj, FaceLinePs(0), FaceLinePs(1), CInt(ComponentMath.GetLineAngle(LabPs(2), LabPs(1))), PenCode)
        Next
    End Sub

    ''' <summary>
    ''' Only polyline members of the union get insulation; other members are skipped. The union's
    ''' ordered outline Ps, not the single member, serves as the polygon so labels face away from
    ''' the whole pole.
    ''' </summary>
    Public Sub CreateUnionPoleDeco(ByVal unionObj As CadLib.UnionBlock, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        If unionObj Is Nothing Then Exit Sub
        Dim Ps() As CadLib.PointDouble = Nothing
        LayerObjectClass.UnionTransOrderPs(unionObj, Ps)
        ' The union's data collection is indexed from 1.
        For k As Integer = 1 To unionObj.data.Count
            Dim entity As CadLib.GraphicsBlock = unionObj.data(k)
            If TypeOf (entity) Is CadLib.PolyLineBlock Then
                ''直线柱保温
                Dim FacePs(1) As CadLib.PointDouble
                entity.GetBegEndPoint(FacePs(0), FacePs(1))
                Dim layParam As Integer = LayParamClass.ApendLayParam()
                Dim graphyInfo As New CadLib.GraphyRec()
                graphyInfo.type = type
                graphyInfo.fid = ProjFid.NextVal()
                graphyInfo.status = layParam
                graphyInfo.caption = DBOperationClass.GetNameByType(graphyInfo.type)
                Dim PenCode As Integer = DBOperationClass.GetLayPenCode(graphyInfo.type)

                AddLines(RealBWCNO, graphyInfo, CadObj, FacePs, PenCode, 0)

                Dim LabPs() As CadLib.PointDouble = Nothing
                Call GetLinePoleLabPs(Ps, FacePs(0), FacePs(1), LabPs)

                FacePs(0) = LabPs(0)
                FacePs(1) = LabPs(1)
                Dim FaceLineObj(0) As CadLib.PolyLineBlock
                FaceLineObj(0) = LineObj(FacePs)
                Dim FaceArcObj(0) As CadLib.ArcBlock
                FaceArcObj(0) = ArcObj(LabPs(2), 50, 0, 360)
                AddUnion(RealBWLabCNO, graphyInfo, CadObj, FaceLineObj, FaceArcObj, PenCode, 0)

                FacePs(0) = LabPs(0)
                Dim Angle As Double = ComponentMath.GetLineAngle(FacePs(0), FacePs(1))
                FacePs(1) = ComponentMath.GetExtendPt(FacePs(0), Angle, 400)

                AddPosFont(RealBWFCNO, graphyInfo, CadObj, FacePs(0), FacePs(1), CInt(ComponentMath.GetLineAngle(LabPs(2), LabPs(1))), PenCode)

            End If
        Next
    End Sub

    ''' <summary>
    ''' A round pole is split into two half arcs, 0–180 and 180–360, each with its own fid but the
    ''' same lay parameter. Each half is labelled on its axis at 90 or 270 degrees. For Radiu 300
    ''' the leader runs from 300 to 350, the circle of radius 50 is centred at 400, which puts its
    ''' edge on the leader end, and the text sits at 700.
    ''' </summary>
    Public Sub CreateArcPoleDeco(ByVal Ori As CadLib.PointDouble, ByVal Radiu As Double, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim layParam As Integer = LayParamClass.ApendLayParam()
        Dim graphyInfo As New CadLib.GraphyRec()

        graphyInfo.fid = ProjFid.NextVal()
        graphyInfo.type = type

        graphyInfo.caption = DBOperationClass.GetNameByType(graphyInfo.type)
        graphyInfo.status = layParam
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(graphyInfo.type)
        AddArc(RealBWCNO, graphyInfo, CadObj, Ori, Radiu, 0, 180, PenCode)

        Dim FacePs(3) As CadLib.PointDouble
        FacePs(0) = ComponentMath.GetExtendPt(Ori, 90, Radiu)
        FacePs(1) = ComponentMath.GetExtendPt(Ori, 90, Radiu + 50)
        FacePs(2) = ComponentMath.GetExtendPt(Ori, 90, Radiu + 100)
        FacePs(3) = ComponentMath.GetExtendPt(Ori, 90, Radiu + 400)

        Dim FaceLineObj(0) As CadLib.PolyLineBlock
        FaceLineObj(0) = LineObj(FacePs(0), FacePs(1))
        Dim FaceArcObj(0) As CadLib.ArcBlock
        FaceArcObj(0) = ArcObj(FacePs(2), 50, 0, 360)
        AddUnion(RealBWLabCNO, graphyInfo, CadObj, FaceLineObj, FaceArcObj, PenCode, 0)

        AddFont(RealBWFCNO, graphyInfo, CadObj, FacePs(3), FacePs(3), PenCode)


        ' The same GraphyRec is reused, so only the fid distinguishes the second half.
        graphyInfo.fid = ProjFid.NextVal()
        AddArc(RealBWCNO, graphyInfo, CadObj, Ori, Radiu, 180, 360, PenCode)

        FacePs(0) = ComponentMath.GetExtendPt(Ori, 270, Radiu)
        FacePs(1) = ComponentMath.GetExtendPt(Ori, 270, Radiu + 50)
        FacePs(2) = ComponentMath.GetExtendPt(Ori, 270, Radiu + 100)
        FacePs(3) = ComponentMath.GetExtendPt(Ori, 270, Radiu + 400)


        FaceLineObj(0) = LineObj(FacePs(0), FacePs(1))
        FaceArcObj(0) = ArcObj(FacePs(2), 50, 0, 360)
        AddUnion(RealBWLabCNO, graphyInfo, CadObj, FaceLineObj, FaceArcObj, PenCode, 0)

        AddFont(RealBWFCNO, graphyInfo, CadObj, FacePs(3), FacePs(3), PenCode)
    End Sub


    ''' <summary>
    ''' Returns three points: the edge midpoint, a leader end 50 units out and a circle centre 100
    ''' units out, all along the edge normal. A test point 10 units along angle+90 is checked
    ''' against the pole polygon; if it falls inside, the direction flips by 180 so labels always
    ''' point away from the pole.
    ''' </summary>
    Private Sub GetLinePoleLabPs(ByVal Ps() As CadLib.PointDouble, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, _
                                 ByRef LabPs() As CadLib.PointDouble)
        Dim posPt As CadLib.PointDouble
        Dim Path As New Drawing2D.GraphicsPath()
        Dim Points() As Point = Nothing
        Call ComponentMath.PsDblToPs(Ps, Points)
        Path.AddPolygon(Points)

        ' The midpoint is rounded with CInt, so for (0,0)–(201,0) it becomes (100,0) rather than
        ' (100.5,0).
        posPt.X = CInt((pt1.X + pt2.X) / 2)
        posPt.Y = CInt((pt1.Y + pt2.Y) / 2)

        ReDim LabPs(2)
        LabPs(0) = posPt

        Dim Angle As Double = ComponentMath.GetLineAngle(pt1, pt2)
        Angle = Angle + 90
        Dim TestPt As CadLib.PointDouble = ComponentMath.GetExtendPt(posPt, Angle, 10)

        ' IsVisible works on integer points, so a test point lying within about one unit of the
        ' outline can land on either side.
        If Not Path.IsVisible(ComponentMath.PointDblToPoint(TestPt)) Then
            LabPs(1) = ComponentMath.GetExtendPt(LabPs(0), Angle, 50)
            LabPs(2) = ComponentMath.GetExtendPt(LabPs(0), Angle, 100)
        Else
            LabPs(1) = ComponentMath.GetExtendPt(LabPs(0), Angle + 180, 50)
            LabPs(2) = ComponentMath.GetExtendPt(LabPs(0), Angle + 180, 100)
        End If
        ' The GraphicsPath holds unmanaged resources and is released here because it is not
        ' wrapped in Using.
        Path.Dispose()
    End Sub

    ''构件图层相关
    Private Sub SetInitState()
        ''初始化全局变量
        PolePaper = PaperClass.GetPaperId(1, PaperClass.Getlayerfrom(CadObj.CurPaper))
        ''插入工具图层
        ReDim CNOArry(1)
        ' Both pole layers of this paper are selectable, but RightClick only reads objects from
        ' the ZCNO layer.
        CNOArry(0) = GetRealCNO(PolePaper, PoleClass.ZCNO)
        CNOArry(1) = GetRealCNO(PolePaper, PoleClass.ZFCNO)
        CadObj.SetTool(CadLib.ToolInfo.CP_TOOL_SELECT, CNOArry, True)
        ''设置鼠标的提示信息
        CadObj.SetTipInfo(CadLib.TipType.INPUT_COORDPOINT, "请选择柱边线", "")
        ''设置状态栏的提示信息
        CadObj.SetStatusTip("请选择柱边线")
        ''设置鼠标的类型
        CadObj.SetCursor(CadLib.CursorType.LINEPLUS)
        ''清除选中的部件
        CadObj.ClearSelected(True)
    End Sub

End Class
