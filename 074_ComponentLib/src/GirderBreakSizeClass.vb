' Runs an interactive tool that cuts one selected beam, straight or arc, at two picked points and
' gives the middle part a new width×height section. LeftClick takes the beam and two break points,
' snaps each point onto the beam and draws a temporary tick there. It then prompts for width and
' height, which TextEnter or an Enter key in KeyPress accept. After the height, GetGirderNewType
' finds or copies a database component type for the new size, and BreakGirder redraws the outer
' pieces with the old record. The middle part is then drawn with the new type and the original is
' deleted. The steps share stepcount, breakps, tWidth/theight and CadObj.SelectFid(0), and the
' private database helpers copy pub_cpt_item rows and their detail, param and property rows.
Imports CadLib
Imports Func

Public Class GirderBreakSizeClass
    Inherits GirderClass
    ''' <summary>
    ''' Tool step: 0 waits for a beam, 1 for the first break point, 2 for the second, 3 for the
    ''' width and 4 for the height. SetInitState puts it back to 0.
    ''' </summary>
    Dim stepcount As Integer = 0
    ''' <summary>
    ''' Size the user chose for the middle part. Typed text is converted to Integer on assignment,
    ''' so a value such as "250.6" becomes 251.
    ''' </summary>
    Dim Width As Integer = 0 '宽
    Dim height As Integer = 0 '高 
    ''' <summary>
    ''' The original beam's mapped width and height as text, read at step 2. They are shown as
    ''' default prompts and used when Enter is pressed without typing. tWidth is also the width
    ''' BreakGirder gives the kept outer pieces.
    ''' </summary>
    Dim tWidth As String = ""    '宽
    Dim theight As String = ""    '高   
    ''' <summary>
    ''' Break points snapped onto the beam. Index 0 holds the first pick and index 1 the second;
    ''' both are required before step 3.
    ''' </summary>
    Dim breakps As PointDouble() = Nothing
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Prepares the temporary layer, then puts the tool into its beam-selection state.
    ''' </summary>
    Public Overrides Sub Init()
        InitLayer("临时图层")
        '开始断梁
        SetInitState()
    End Sub


    ''' <summary>
    ''' Acts only at steps 3 and 4. At any other step typed text is ignored. A non-numeric entry
    ''' shows a message and leaves the step unchanged, so the user can type again.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If stepcount = 3 Then  '宽
            If IsNumeric(Value1) = False Then
                MsgBox("输入数字")
                Exit Sub
            End If
            ' Stores the width and moves to the height prompt, showing the original height as the
            ' default.
            Me.Width = Value1
            Me.CadObj.SetTipInfo(TipType.FloatinputInf, "梁高", Me.theight)
            stepcount = 4
            CadObj.Repaint(1)
        ElseIf stepcount = 4 Then   '高
            If IsNumeric(Value1) = False Then
                MsgBox("输入数字")
                Exit Sub
            End If
            ' The height completes the input, and the rebuild below follows the same sequence as
            ' the Enter path in KeyPress.
            Me.height = Value1
            ' From here the order matters. The original's record is read for the old type and the
            ' new type found, the outer pieces are drawn from the original beam, and the middle
            ' part is added with the new type. Only then is the original deleted and the drawing
            ' saved.
            CadObj.NewStep()
            ' Database id of the type for the new size. 0 means GetGirderNewType could not find or
            ' create it, and the method then stops without changing the drawing.
            Dim NewType As Integer
            Dim newRec As New GraphyRec
            ' Besides the geometry, this fills newRec with the original's record, whose type is
            ' the base for the new size.
            Dim BaseLineObj As GraphicsBlock = CadObj.GetObjValue(RealLCNO, CadObj.SelectFid(0), newRec)
            '添加梁
            If BaseLineObj IsNot Nothing Then NewType = GetGirderNewType(newRec.type, Me.Width, Me.height)
            ' With no beam or no new type, the tool resets instead of cutting, so nothing has been
            ' drawn or deleted yet.
            If BaseLineObj Is Nothing OrElse NewType = 0 Then
                SetInitState()
                CadObj.Repaint(1)
                Exit Sub
            End If
            '更新宽和高
            BreakGirder(RealLCNO, CadObj.SelectFid(0), Me.tWidth, GirderClass.FontSize, Me.breakps)
            ' Straight beam: the middle part runs directly from the first break point to the
            ' second with the new type.
            If TypeOf BaseLineObj Is PolyLineBlock Then
                DrawGirder(Me.breakps(0), Me.breakps(1), NewType)
                Delete(RealLCNO, CadObj.SelectFid(0))
            Else
                ' Arc beam: centre and radius are derived from the bounding rectangle, and the
                ' middle arc's start and end angles come from the two break points.
                Dim girderRadius As Double = ComponentMath.GetRadiusByMbr(BaseLineObj.DblMbr)
                Dim girderOrg As PointDouble = ComponentMath.GetOriginPtByMbr(BaseLineObj.DblMbr)
                Dim startangle As Double = 0
                Dim EndAngle As Double = 0
                LayerObjectClass.GetBegEndPtAngle(breakps(0), breakps(1), BaseLineObj, startangle, EndAngle)
                Dim girderwidth As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(NewType))
                ' Assigning to Integer rounds, so a type width of 275 gives a half width of 138
                ' (137.5 rounded to even).
                girderwidth = girderwidth / 2
                ApendArcGirder(girderOrg, girderRadius, startangle, EndAngle, girderwidth, NewType)
                Delete(RealLCNO, CadObj.SelectFid(0))
            End If
            ' Clears the tool state and temporary marks before saving, so the saved drawing holds
            ' only the rebuilt pieces.
            SetInitState()
            CadObj.Repaint(1)
            CadObj.Save()
        End If
    End Sub

    ''' <summary>
    ''' A right click is handled as a key that is not Enter, so it cancels the current operation
    ''' through KeyPress.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub
    ''' <summary>
    ''' Drives steps 0 to 2: pick one beam, then two break points. Each step sets the next prompt
    ''' and tool before it advances stepcount.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If stepcount = 0 Then '设置断点
            Dim FidArry As Integer()
            Dim FnoArry As Integer()
            Dim cnoarry As Integer() = Nothing
            ' Step 0 takes the beam from the current selection rather than from the click
            ' coordinates.
            Call CadObj.GetSelectedObj()
            If CadObj.SelectFid Is Nothing = False Then
                ' FilterFid fills cnoarry for the selection. More than one entry means several
                ' beams, which is rejected and the tool restarts.
                FilterFid(CadObj.SelectFid, cnoarry)
                If cnoarry.Length > 1 Then
                    MsgBox("请选择一根梁！", MsgBoxStyle.Information, "算量")
                    Call CadObj.ClearSelected(True)
                    SetInitState()
                    Exit Sub
                End If
                ' Only the first selected object is kept and highlighted. Later steps read it
                ' again through CadObj.SelectFid(0).
                ReDim FnoArry(0)
                FnoArry(0) = CadObj.SelectFno(0)
                ReDim FidArry(0)
                FidArry(0) = CadObj.SelectFid(0)
                Call AddSelectObj(FnoArry, FidArry, True)
                CadObj.SetTipInfo(TipType.InstallInf, "指定第一个断点的位置", "")
                ' Switches to the point tool so the next click gives a position for the first
                ' break point.
                CadObj.SetTool(ToolInfo.EndPT, Nothing, True)
                CadObj.SetCursor(CursorType.CSPen)
                stepcount = 1

            Else
                ' An empty selection just resets the tool and waits for another pick.
                SetInitState()
                CadObj.Repaint(1)
                Exit Sub
            End If
        ElseIf stepcount = 1 Then
            ' The click is snapped onto the beam. For a straight beam it is the foot of the
            ' perpendicular on the line through the beam's ends. For an arc it is the point at the
            ' radius along the ray from the centre toward the click.
            Dim BreakPt As PointDouble
            Dim BaseLineObj As GraphicsBlock = CadObj.GetObjValue(RealLCNO, CadObj.SelectFid(0))
            ' If the beam cannot be read, the click is ignored and the step stays at 1.
            If BaseLineObj Is Nothing Then Exit Sub
            If TypeOf BaseLineObj Is PolyLineBlock Then
                Dim basePt1 As New PointDouble
                Dim basePt2 As New PointDouble
                BaseLineObj.GetBegEndPoint(basePt1, basePt2)
                BreakPt = ComponentMath.NormalLineInterSect(CadObj.TraceReal(0), basePt1, basePt2)
                DrawBreakBJ(BaseLineObj, BreakPt)
                CadObj.Repaint(1)
            ElseIf TypeOf BaseLineObj Is ArcBlock Then
                Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(BaseLineObj.DblMbr)
                Dim radius As Double = ComponentMath.GetRadiusByMbr(BaseLineObj.DblMbr)
                Dim tempAngle As Double = ComponentMath.GetLineAngle(CadObj.TraceReal(0), Origin)
                BreakPt = ComponentMath.GetExtendPt(Origin, tempAngle, radius)
                DrawBreakBJ(BaseLineObj, BreakPt)
                CadObj.Repaint(1)
            Else
                Exit Sub
            End If
            ' ReDim without Preserve starts a fresh one-element array, discarding points from any
            ' earlier run.
            ReDim Me.breakps(0)
            Me.breakps(Me.breakps.Length - 1) = BreakPt

            CadObj.SetTipInfo(TipType.InstallInf, "指定第二个断点的位置", "")
            CadObj.SetTool(ToolInfo.EndPT, Nothing, True)
            CadObj.SetCursor(CursorType.CSPen)
            stepcount = 2

        ElseIf stepcount = 2 Then

            ' The second point is snapped the same way as the first. The record is also read so
            ' the default size can be looked up by type.
            Dim BreakPt As PointDouble
            Dim CurGirderRec As New GraphyRec
            Dim BaseLineObj As GraphicsBlock = CadObj.GetObjValue(RealLCNO, CadObj.SelectFid(0), CurGirderRec)
            If BaseLineObj Is Nothing Then Exit Sub
            If TypeOf BaseLineObj Is PolyLineBlock Then
                Dim basePt1 As New PointDouble
                Dim basePt2 As New PointDouble
                BaseLineObj.GetBegEndPoint(basePt1, basePt2)
                BreakPt = ComponentMath.NormalLineInterSect(CadObj.TraceReal(0), basePt1, basePt2)
                DrawBreakBJ(BaseLineObj, BreakPt)
                CadObj.Repaint(1)
            ElseIf TypeOf BaseLineObj Is ArcBlock Then
                Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(BaseLineObj.DblMbr)
                Dim radius As Double = ComponentMath.GetRadiusByMbr(BaseLineObj.DblMbr)
                Dim tempAngle As Double = ComponentMath.GetLineAngle(CadObj.TraceReal(0), Origin)
                BreakPt = ComponentMath.GetExtendPt(Origin, tempAngle, radius)
                DrawBreakBJ(BaseLineObj, BreakPt)
                CadObj.Repaint(1)
            Else
                Exit Sub
            End If
            ' Preserve keeps the first point at index 0 while adding the second at index 1.
            ReDim Preserve Me.breakps(1)
            breakps(1) = BreakPt
            '判断是否获取原来的注明
            Dim MapInfo As Integer() = Nothing
            ' The mapped size for the beam's type gives width at index 0 and height at index 1.
            ' They become the default prompts for steps 3 and 4.
            Func.DBOperationClass.GetMapInfoSize(CurGirderRec.type, MapInfo)
            Me.tWidth = MapInfo(0)
            Me.theight = MapInfo(1)
            CadObj.SetTipInfo(TipType.FloatinputInf, "输入梁宽", Me.tWidth)
            stepcount = 3
        End If
    End Sub
    ''' <summary>
    ''' Draws a temporary tick through a break point as user feedback. It goes on the temporary
    ''' layer with a new fid, so it is separate from the beam's own objects.
    ''' </summary>
    Private Sub DrawBreakBJ(ByVal Obj As GraphicsBlock, ByVal BreakPt As PointDouble)
        If Obj Is Nothing Then Exit Sub
        ' Half length of the tick: it reaches 500 units to each side of the point, 1000 in all.
        Dim LineLegth As Integer = 500
        Dim Angle As Double
        Dim Pt1 As New PointDouble
        Dim pt2 As New PointDouble
        If TypeOf Obj Is PolyLineBlock Then
            Obj.GetBegEndPoint(Pt1, pt2)
            Angle = ComponentMath.GetLineAngle(Pt1, pt2)
            ' For a straight beam the tick is turned 90 degrees from the beam's direction, so it
            ' crosses the beam.
            Dim BjPt1 As PointDouble = ComponentMath.GetExtendPt(BreakPt, Angle + 90, LineLegth)
            Dim BjPt2 As PointDouble = ComponentMath.GetExtendPt(BreakPt, Angle + 90, -LineLegth)
            Dim newRec As New GraphyRec
            newRec.fid = ProjFid.NextVal
            AddLine(GetRealCNO(BaseComponet.TCNO), newRec, BjPt1, BjPt2, 0)
        Else
            Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(Obj.DblMbr)
            ' For an arc the angle is taken from the break point to the centre, and the tick is
            ' turned 90 degrees from that.
            Angle = ComponentMath.GetLineAngle(BreakPt, Origin)
            Dim BjPt1 As PointDouble = ComponentMath.GetExtendPt(BreakPt, Angle + 90, LineLegth)
            Dim BjPt2 As PointDouble = ComponentMath.GetExtendPt(BreakPt, Angle + 90, -LineLegth)


            Dim newRec As New GraphyRec
            newRec.fid = ProjFid.NextVal
            AddLine(GetRealCNO(BaseComponet.TCNO), newRec, BjPt1, BjPt2, 0)


        End If
    End Sub
    ''' <summary>
    ''' Splits the beam's geometry at the points in ps. It returns every piece except the one
    ''' running between ps(0) and ps(1), as line pieces for a polyline or arc pieces for an arc.
    ''' Both arrays are ByRef, callers pass Nothing, and pieces are added one at a time with ReDim
    ''' Preserve. The segment checks index ps(0) and ps(1), so two break points are expected.
    ''' </summary>
    Private Sub BreakObjs(ByVal fno As Integer, ByVal fid As Integer, ByVal ps As PointDouble(), ByRef Lines() As LineShape, ByRef Arcs() As ArcShape)
        '分为两部分，一部分是断点，一部分是非断点
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        Dim BaseLineObj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If BaseLineObj Is Nothing Then Exit Sub
        If TypeOf BaseLineObj Is PolyLineBlock Then
            BaseLineObj.GetBegEndPoint(pt1, pt2)
            ' The points list starts with the beam's two ends. Each break point is projected onto
            ' the beam and added only if IsBreakLine accepts it for that line.
            Dim points(1) As PointDouble
            points(0) = pt1
            points(1) = pt2
            If ps Is Nothing = False Then
                Dim NormalPt As PointDouble
                For i As Integer = 0 To ps.Length - 1
                    NormalPt = ComponentMath.NormalLineInterSect(ps(i), pt1, pt2)
                    If ComponentMath.IsBreakLine(pt1, pt2, NormalPt) Then
                        ReDim Preserve points(points.Length)
                        points(points.Length - 1) = NormalPt
                    End If
                Next
            End If
            ' Sorts the points along the beam so that neighbouring entries bound one piece.
            ComponentMath.OrderLineArc(points, New PolyLineBlock)
            '生存细短
            For i As Integer = 0 To points.Length - 2
                ' A zero-length piece is skipped. A piece whose ends are exactly the two break
                ' points, in either order, is the middle part and is skipped too. A piece that
                ' starts at a break point but ends elsewhere jumps to KK0 and is kept. Example:
                ' ends A and B with breaks P and Q sort to A, P, Q, B; A–P and Q–B are kept and
                ' P–Q is dropped.
                If ComponentMath.IsSamePoint(points(i), points(i + 1)) Then
                ElseIf ComponentMath.IsSamePoint(points(i), ps(0)) Then
                    If ComponentMath.IsSamePoint(points(i + 1), ps(1)) Then
                    Else
                        GoTo KK0
                    End If
                ElseIf ComponentMath.IsSamePoint(points(i), ps(1)) Then
                    If ComponentMath.IsSamePoint(points(i + 1), ps(0)) Then
                    Else
                        GoTo KK0
                    End If
                Else
' Shared target for the kept case and the GoTo jumps above. It appends one line piece.
KK0:
                    If Lines Is Nothing Then
                        ReDim Lines(0)
                    Else
                        ReDim Preserve Lines(Lines.Length)
                    End If
                    Lines(Lines.Length - 1).Pt1 = points(i)
                    Lines(Lines.Length - 1).pt2 = points(i + 1)
                End If
            Next
        ElseIf TypeOf BaseLineObj Is ArcBlock Then
            '生成圆弧
            Dim ArcObj As ArcBlock = BaseLineObj
            Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(BaseLineObj.DblMbr)
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(BaseLineObj.DblMbr)
            ' The arc's stored angles are mirrored with 360 minus the angle: the first end uses
            ' EndAng and the second uses StartAng. For example, StartAng 30 and EndAng 120 give
            ' Fwy 240 and tWy 330.
            Dim Fwy As Double = 360 - ArcObj.EndAng
            Dim tWy As Double = 360 - ArcObj.StartAng
            Dim arcPt1 As PointDouble = ComponentMath.GetExtendPt(Origin, Fwy, Radius)
            Dim arcPt2 As PointDouble = ComponentMath.GetExtendPt(Origin, tWy, Radius)
            ' Angles are measured from arcPt1 about the centre. The full sweep is the last
            ' boundary, and a break point is added only if its angle is smaller than that sweep.
            Dim TotalAngle As Double = ComponentMath.GetTowLinesAngle(arcPt1, arcPt2, Origin)
            Dim points(0) As Double
            points(0) = TotalAngle
            If ps Is Nothing = False Then
                Dim newAngle As Double
                For i As Integer = 0 To ps.Length - 1
                    newAngle = ComponentMath.GetTowLinesAngle(arcPt1, ps(i), Origin)
                    If TotalAngle > newAngle Then
                        ReDim Preserve points(points.Length)
                        points(points.Length - 1) = newAngle
                    End If
                Next
            End If
            ' Sorted offsets give consecutive boundaries. A piece runs from Fwy plus the previous
            ' offset, or Fwy itself for the first, to Fwy plus the current offset. With Fwy 240
            ' and offsets 30, 60 and 90, the pieces are 240–270, 270–300 and 300–330.
            OrderAngles(points)
            Dim pti1, pti2 As PointDouble
            Dim FromAngle, EndAngle As Double
            If points Is Nothing = False Then
                For i As Integer = 0 To points.Length - 1
                    FromAngle = 0
                    EndAngle = 0
                    If i = 0 Then
                        FromAngle = Fwy
                    Else
                        FromAngle = points(i - 1) + Fwy
                    End If
                    EndAngle = Fwy + points(i)
                    pti1 = ComponentMath.GetExtendPt(Origin, FromAngle, Radius)
                    pti2 = ComponentMath.GetExtendPt(Origin, EndAngle, Radius)
                    ' Same skip rule as for lines. The ends are recomputed from angles, so
                    ' matching against ps depends on IsSamePoint's tolerance.
                    If ComponentMath.IsSamePoint(pti1, pti2) Then
                    ElseIf ComponentMath.IsSamePoint(pti1, ps(0)) Then
                        If ComponentMath.IsSamePoint(pti2, ps(1)) Then
                        Else
                            GoTo KK1
                        End If
                    ElseIf ComponentMath.IsSamePoint(pti1, ps(1)) Then
                        If ComponentMath.IsSamePoint(pti2, ps(0)) Then
                        Else
                            GoTo KK1
                        End If
                    Else
' Shared target for kept arc pieces. It stores centre, radius and the piece's start and end
' angles.
KK1:
                        If Arcs Is Nothing Then
                            ReDim Arcs(0)
                        Else
                            ReDim Preserve Arcs(Arcs.Length)
                        End If
                        Arcs(Arcs.Length - 1).OriginPt = Origin
                        Arcs(Arcs.Length - 1).Radius = Radius
                        Arcs(Arcs.Length - 1).StartAngle = FromAngle
                        Arcs(Arcs.Length - 1).EndAngle = EndAngle
                    End If

                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sorts in place into ascending order by exchanging any later smaller value into position i. A
    ''' Nothing array is left as it is. For example, 90, 30, 60 becomes 30, 60, 90.
    ''' </summary>
    Private Sub OrderAngles(ByRef Angles() As Double)
        If Angles Is Nothing Then
            Exit Sub
        Else
            Dim temp As Double = 0
            For i As Integer = 0 To Angles.Length - 2
                For j As Integer = i To Angles.Length - 1
                    If Angles(i) > Angles(j) Then
                        temp = Angles(i)
                        Angles(i) = Angles(j)
                        Angles(j) = temp
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the kept outer pieces from BreakObjs as new objects with the original record. Each
    ''' piece gets objects on layer fno and the three following layer numbers: a line or arc, an
    ''' outline, and two text labels. ProperType decides how each new piece's layer parameters are
    ''' created. The original itself is not removed here.
    ''' </summary>
    Private Sub BreakGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal width As Integer, ByVal FontSize As Integer, ByVal ps As PointDouble())
        Dim lins() As LineShape = Nothing
        Dim arcs() As ArcShape = Nothing
        '1）先生成 线和弧
        BreakObjs(fno, fid, ps, lins, arcs)
        ' With no pieces there is nothing to draw, and the caller still goes on to delete the
        ' original.
        If lins Is Nothing AndAlso arcs Is Nothing Then
            Exit Sub
        End If
        ' ProperType 0 creates default layer parameters. 1 copies the original's parameters once
        ' for every piece. 2 looks them up per piece from that piece's start and end points.
        Dim ProperType As Integer = LayParamClass.GetProperType(CadObj, fno, fid)
        '分离线
        Dim linesObj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        ' Companion objects with the same fid on the next two layer numbers provide pen and
        ' pattern codes, so they are expected to exist for this fid.
        Dim ProsObj As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        Dim WordsObj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        Dim newRec As GraphyRec
        newRec = New GraphyRec
        ' newRec starts as a copy of the original's record and is reused for every piece. Only
        ' fid, status and caption change, so the type and other fields carry over.
        Call CadObj.GetRecByfid(fno, fid, newRec)
        If ProperType = 0 Then
            If lins Is Nothing = False Then
                For i As Integer = 0 To lins.Length - 1

                    ' In this branch zero-length pieces are skipped.
                    If ComponentMath.IsSamePoint(lins(i).Pt1, lins(i).pt2) = False Then
                        Dim pts() As PointDouble
                        Dim NewGirders() As PointDouble = Nothing
                        pts = Nothing
                        NewGirders = Nothing
                        ' GetGirderPs works with half the width on each side. pts gives the line
                        ' and text baseline ends, and NewGirders gives the outline.
                        GraphySizeClass.GetGirderPs(lins(i).Pt1, lins(i).pt2, width / 2, pts, NewGirders)
                        Dim kkk As Integer = Func.LayParamClass.ApendLayParam()
                        '保存一个实体数据
                        newRec.fid = ProjFid.NextVal
                        newRec.status = kkk
                        newRec.caption = DBOperationClass.GetNameByType(newRec.type)
                        AddLines(fno, newRec, CadObj, pts, linesObj.PenCode, 0)
                        AddLines(fno + 1, newRec, CadObj, NewGirders, ProsObj.PenCode, ProsObj.PatternCode)
                        AddLineFont(fno + 2, newRec, CadObj, pts(0), pts(1), width, WordsObj.PenCode)
                        ' The caption switches from the type's name, used on the first text layer,
                        ' to its description for the second text layer. The second text is placed
                        ' FontSize closer in.
                        newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                        AddLineFont(fno + 3, newRec, CadObj, pts(0), pts(1), width - FontSize, linesObj.PenCode)
                    End If
                   
                Next
            Else
                ' Arc branch. width is reset each pass from the saved full width and then halved.
                ' For example, 300 gives 150, and the outline arcs are drawn at radius minus 150
                ' and radius plus 150.
                Dim headerWidth As Integer = width
                For i As Integer = 0 To arcs.Length - 1
                    '分辨的宽度和实际宽度不一样
                    width = headerWidth / 2
                    Dim jj As Integer = Func.LayParamClass.ApendLayParam()
                    '保存一个实体数据
                    newRec.fid = ProjFid.NextVal
                    newRec.status = jj
                    newRec.caption = DBOperationClass.GetNameByType(newRec.type)
                    Call AddArc(fno, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, linesObj.PenCode)
                    Dim lineobjs(1) As PolyLineBlock
                    Dim pts1() As PointDouble = Nothing
                    Dim pts2() As PointDouble = Nothing
                    ' End points of the inner and outer arcs are joined by two short lines.
                    ' AddUnion stores them with both arcs as one closed outline.
                    ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius - width, arcs(i).StartAngle, arcs(i).EndAngle, pts1)
                    ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius + width, arcs(i).StartAngle, arcs(i).EndAngle, pts2)
                    lineobjs(0) = LineObj(pts1(0), pts2(0))
                    lineobjs(1) = LineObj(pts1(1), pts2(1))
                    Dim ArcObjs(1) As ArcBlock
                    ArcObjs(0) = ArcObj(arcs(i).OriginPt, arcs(i).Radius - width, arcs(i).StartAngle, arcs(i).EndAngle)
                    ArcObjs(1) = ArcObj(arcs(i).OriginPt, arcs(i).Radius + width, arcs(i).StartAngle, arcs(i).EndAngle)
                    AddUnion(fno + 1, newRec, CadObj, lineobjs, ArcObjs, ProsObj.PenCode, ProsObj.PatternCode)
                    ' Here the text is placed using the half width, whereas the straight-line
                    ' branch passes the full width.
                    AddArcFont(fno + 2, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, width, WordsObj.PenCode)
                    newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                    AddArcFont(fno + 3, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, width - FontSize, linesObj.PenCode)
                Next
            End If
        ElseIf ProperType = 1 Then
            Dim descriptStr As String = ""
            Dim NameStr As String = ""
            Dim LayerType As String = ""
            ' The original's parameters are read once. If they cannot be read, no piece is drawn.
            If LayParamClass.GetLayParam(Me.CadObj, fno, fid, descriptStr, NameStr, LayerType) = False Then
                Exit Sub
            End If
            If lins Is Nothing = False Then
                For i As Integer = 0 To lins.Length - 1
                    Dim pts() As PointDouble = Nothing
                    Dim NewGirders() As PointDouble = Nothing
                    GraphySizeClass.GetGirderPs(lins(i).Pt1, lins(i).pt2, width / 2, pts, NewGirders)
                    Dim kkk As Integer = Func.LayParamClass.ApendLayParam(descriptStr, NameStr, LayerType)
                    '保存一个实体数据
                    newRec.fid = ProjFid.NextVal
                    newRec.status = kkk
                    newRec.caption = DBOperationClass.GetNameByType(newRec.type)
                    AddLines(fno, newRec, CadObj, pts, linesObj.PenCode, 0)
                    AddLines(fno + 1, newRec, CadObj, NewGirders, ProsObj.PenCode, ProsObj.PatternCode)
                    AddLineFont(fno + 2, newRec, CadObj, pts(0), pts(1), width, WordsObj.PenCode)
                    newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                    AddLineFont(fno + 3, newRec, CadObj, pts(0), pts(1), width - FontSize, linesObj.PenCode)
                Next

            Else
                Dim headerWidth As Integer = width
                For i As Integer = 0 To arcs.Length - 1
                    '分辨的宽度和实际宽度不一样
                    width = headerWidth / 2
                    Dim jj As Integer = Func.LayParamClass.ApendLayParam(descriptStr, NameStr, LayerType)
                    '保存一个实体数据
                    newRec.fid = ProjFid.NextVal
                    newRec.status = jj
                    newRec.caption = DBOperationClass.GetNameByType(newRec.type)
                    Call AddArc(fno, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, linesObj.PenCode)
                    Dim lineobjs(1) As PolyLineBlock
                    Dim pts1() As PointDouble = Nothing
                    Dim pts2() As PointDouble = Nothing
                    ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius - width, arcs(i).StartAngle, arcs(i).EndAngle, pts1)
                    ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius + width, arcs(i).StartAngle, arcs(i).EndAngle, pts2)
                    lineobjs(0) = LineObj(pts1(0), pts2(0))
                    lineobjs(1) = LineObj(pts1(1), pts2(1))
                    Dim ArcObjs(1) As ArcBlock
                    ArcObjs(0) = ArcObj(arcs(i).OriginPt, arcs(i).Radius - width, arcs(i).StartAngle, arcs(i).EndAngle)
                    ArcObjs(1) = ArcObj(arcs(i).OriginPt, arcs(i).Radius + width, arcs(i).StartAngle, arcs(i).EndAngle)
                    AddUnion(fno + 1, newRec, CadObj, lineobjs, ArcObjs, ProsObj.PenCode, ProsObj.PatternCode)
                    AddArcFont(fno + 2, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, width, WordsObj.PenCode)
                    newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                    AddArcFont(fno + 3, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, width - FontSize, linesObj.PenCode)
                Next
            End If
        ElseIf ProperType = 2 Then
            '如果图形标志类型不一样怎么解决
            Dim descriptStr As String = ""
            Dim NameStr As String = ""
            Dim LayerType As String = ""
            Dim EndDescr As String = ""

            If lins Is Nothing = False Then
                For i As Integer = 0 To lins.Length - 1

                    Dim pts() As PointDouble = Nothing
                    Dim NewGirders() As PointDouble = Nothing
                    GraphySizeClass.GetGirderPs(lins(i).Pt1, lins(i).pt2, width / 2, pts, NewGirders)
                    Dim FromPt As PointDouble = lins(i).Pt1
                    Dim endPt As PointDouble = lins(i).pt2
                    ' Parameters are looked up for this piece's own end points. A piece whose
                    ' lookup fails is skipped, and the others are still drawn.
                    If LayParamClass.GetLayParam(Me.CadObj, fno, fid, FromPt, descriptStr, endPt, NameStr, LayerType, EndDescr) = False Then
                    Else
                        Dim kkk As Integer = Func.LayParamClass.ApendLayParam(descriptStr, FromPt, NameStr, endPt, LayerType, EndDescr, 0)
                        '保存一个实体数据
                        newRec.fid = ProjFid.NextVal
                        newRec.status = kkk
                        newRec.caption = DBOperationClass.GetNameByType(newRec.type)
                        AddLines(fno, newRec, CadObj, pts, linesObj.PenCode, 0)
                        AddLines(fno + 1, newRec, CadObj, NewGirders, ProsObj.PenCode, ProsObj.PatternCode)
                        AddLineFont(fno + 2, newRec, CadObj, pts(0), pts(1), width, WordsObj.PenCode)
                        newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                        AddLineFont(fno + 3, newRec, CadObj, pts(0), pts(1), width - FontSize, linesObj.PenCode)
                    End If
                Next
            Else
                Dim headerWidth As Integer = width
                For i As Integer = 0 To arcs.Length - 1
                    width = headerWidth / 2
                    '分辨的宽度和实际宽度不一样
                    Dim FromPt As PointDouble = ComponentMath.GetExtendPt(arcs(i).OriginPt, arcs(i).StartAngle, arcs(i).Radius)
                    Dim endPt As PointDouble = ComponentMath.GetExtendPt(arcs(i).OriginPt, arcs(i).EndAngle, arcs(i).Radius)
                    If LayParamClass.GetLayParam(Me.CadObj, fno, fid, FromPt, descriptStr, endPt, NameStr, LayerType, EndDescr) = False Then
                    Else
                        Dim jj As Integer = Func.LayParamClass.ApendLayParam(descriptStr, FromPt, NameStr, endPt, LayerType, EndDescr, 0)
                        '保存一个实体数据
                        newRec.fid = ProjFid.NextVal
                        newRec.status = jj
                        newRec.caption = DBOperationClass.GetNameByType(newRec.type)
                        Call AddArc(fno, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, linesObj.PenCode)
                        Dim lineobjs(1) As PolyLineBlock
                        Dim pts1() As PointDouble = Nothing
                        Dim pts2() As PointDouble = Nothing
                        ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius - width, arcs(i).StartAngle, arcs(i).EndAngle, pts1)
                        ComponentMath.GetArcTowPs(arcs(i).OriginPt, arcs(i).Radius + width, arcs(i).StartAngle, arcs(i).EndAngle, pts2)
                        lineobjs(0) = LineObj(pts1(0), pts2(0))
                        lineobjs(1) = LineObj(pts1(1), pts2(1))
                        Dim ArcObjs(1) As ArcBlock
                        ArcObjs(0) = ArcObj(arcs(i).OriginPt, arcs(i).Radius - width, arcs(i).StartAngle, arcs(i).EndAngle)
                        ArcObjs(1) = ArcObj(arcs(i).OriginPt, arcs(i).Radius + width, arcs(i).StartAngle, arcs(i).EndAngle)
                        AddUnion(fno + 1, newRec, CadObj, lineobjs, ArcObjs, ProsObj.PenCode, ProsObj.PatternCode)
                        AddArcFont(fno + 2, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, width, WordsObj.PenCode)
                        newRec.caption = Func.DBOperationClass.GetdescriptByType(newRec.type)
                        AddArcFont(fno + 3, newRec, CadObj, arcs(i).OriginPt, arcs(i).Radius, arcs(i).StartAngle, arcs(i).EndAngle, width - FontSize, linesObj.PenCode)
                    End If

                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaving the tool clears its state and repaints, so no temporary marks stay on screen.
    ''' </summary>
    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Enter at step 3 accepts the default width. Enter at step 4 accepts the default height and
    ''' runs the same rebuild as typed input. Any other key, or Enter at steps 0 to 2, removes the
    ''' temporary drawing and resets the state.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = VK_RETURN Then
            If stepcount = 3 Then  '宽
                ' The default text converts to Integer in the same way typed input does.
                Me.Width = Me.tWidth
                Me.CadObj.SetTipInfo(TipType.FloatinputInf, "梁高", Me.theight)
                stepcount = 4
                CadObj.Repaint(1)
            ElseIf stepcount = 4 Then   '高
                Me.height = Me.theight
                ' Same sequence as the typed-height path: find or create the new type, draw the
                ' outer pieces, add the middle part, delete the original, then save.
                CadObj.NewStep()
                Dim NewType As Integer
                Dim newRec As New GraphyRec
                Dim BaseLineObj As GraphicsBlock = CadObj.GetObjValue(RealLCNO, CadObj.SelectFid(0), newRec)
                '添加梁
                If BaseLineObj IsNot Nothing Then NewType = GetGirderNewType(newRec.type, Me.Width, Me.height)
                If BaseLineObj Is Nothing OrElse NewType = 0 Then
                    SetInitState()
                    CadObj.Repaint(1)
                    Exit Sub
                End If
                '更新宽和高
                BreakGirder(RealLCNO, CadObj.SelectFid(0), Me.tWidth, GirderClass.FontSize, Me.breakps)
                If TypeOf BaseLineObj Is PolyLineBlock Then
                    DrawGirder(Me.breakps(0), Me.breakps(1), NewType)
                    Delete(RealLCNO, CadObj.SelectFid(0))
                Else
                    Dim girderRadius As Double = ComponentMath.GetRadiusByMbr(BaseLineObj.DblMbr)
                    Dim girderOrg As PointDouble = ComponentMath.GetOriginPtByMbr(BaseLineObj.DblMbr)
                    Dim startangle As Double = 0
                    Dim EndAngle As Double = 0
                    LayerObjectClass.GetBegEndPtAngle(breakps(0), breakps(1), BaseLineObj, startangle, EndAngle)
                    Dim girderwidth As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(NewType))
                    girderwidth = girderwidth / 2
                    ApendArcGirder(girderOrg, girderRadius, startangle, EndAngle, girderwidth, NewType)
                    Delete(RealLCNO, CadObj.SelectFid(0))
                End If
                SetInitState()
                CadObj.Repaint(1)
                CadObj.Save()
            End If
        Else

            '清除临时点。
            '清除临时状态
            DeleteTempDrawing()
            ResetState()
        End If
    End Sub
    '重新设置初始状态
    Private Sub SetInitState()
        ' Returns the tool to beam selection and undoes everything from a partial run: selection,
        ' trace points and temporary ticks.
        CadObj.SetTipInfo(TipType.InstallInf, "请选择梁", "")

        ' Single selection is limited to the four beam layer numbers, so only beam objects can be
        ' picked at step 0.
        ReDim CNOArry(3)
        CNOArry(0) = Me.RealLCNO
        CNOArry(1) = Me.RealLCNO1
        CNOArry(2) = Me.RealLFCNO
        CNOArry(3) = Me.RealMSCNO
        CadObj.SetTool(ToolInfo.Single_select, CNOArry, True)
        CadObj.SetCursor(CursorType.CSSingleSelect)
        stepcount = 0
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        DeleteTempDrawing()
        CadObj.Repaint(1)
    End Sub


    ''' <summary>
    ''' Returns an instance id for a type with the original's name and the given width and height,
    ''' or 0 if it fails. An existing pub_cpt_item is reused only when the name, description, class
    ''' and size all match. Otherwise a copy of the original's pub item is made, with its details,
    ''' parameters, properties and an instance.
    ''' </summary>
    Private Function GetGirderNewType(ByVal type As Integer, ByVal width As Integer, ByVal heigth As Integer) As Integer
        Dim newName As String
        Dim descript As String

        newName = DBOperationClass.GetNameByType(type)
        ' The description is the size joined by "×". For example, width 300 and height 600 give
        ' "300×600".
        descript = width & "×" & heigth
        Dim pub_id As Integer = DBOperationClass.GetPubId(type)

        Dim pid As Integer

        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        sql = "select id from pub_cpt_item where name=? and descript=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(newName, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(descript, Nothing, Nothing, Nothing)
        ' If the query fails, the result is 0, and the caller aborts the cut.
        If (g_db.QueryInterfacePara(sql, ds, "") = False) Then
            Return 0
        End If
        ' No item has this name and size text, so a new pub item is copied from the original under
        ' the same name.
        If ds.Tables(0).Rows.Count = 0 Then
            '不存在
            pid = Me.CopyPub_cpt_item(pub_id, newName, descript)
            Me.Copypub_cpt_item_detail(pub_id, pid)
            Me.CopyPub_cpt_item_param(pid, width, heigth)
            Me.CopyPub_cpt_item_property(pub_id, pid)
            Return CopyIns_cpt_item(pub_id, pid)
        End If
        ' The first matching row is the candidate for reuse.
        Dim Oldpid As Integer = ds.Tables(0).Rows(0)("id")

        '对应的pubitem存在相同名称因此查看尺寸是否一致
        Dim ClassName As String
        Dim NewClassName As String
        ClassName = DBOperationClass.GetClassNameByPubid(Oldpid)
        NewClassName = DBOperationClass.GetClassName(type)
        ' A different class under the same name cannot be reused, so it falls through to a copy
        ' with a new name.
        If ClassName = NewClassName Then


            Dim mapinfo As Integer() = Nothing
            DBOperationClass.GetMapInfoById(Oldpid, mapinfo)
            ' The stored size must have exactly two entries, width and height, to be compared.
            If mapinfo Is Nothing Then
                Return 0
            End If
            If mapinfo.Length <> 2 Then
                Return 0
            End If
            ' On a size match, an instance on the current paper is reused if one exists. Otherwise
            ' one is created for that pub item.
            If mapinfo(0) = width AndAlso mapinfo(1) = heigth Then
                sql = "select id from ins_cpt_item where pid=? and pub_id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CadObj.CurPaper, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(Oldpid, Nothing, Nothing, Nothing)
                g_db.QueryInterfacePara(sql, ds, "")
                If ds.Tables(0).Rows.Count = 0 Then
                    Return CopyIns_cpt_item(pub_id, Oldpid)
                Else
                    Return ds.Tables(0).Rows(0)("id")
                End If
            Else
                ' Same name but a different stored size, so a new unique name is generated before
                ' copying.
                newName = Me.GetCopyName(pub_id)
                '存在
                pid = Me.CopyPub_cpt_item(pub_id, newName, descript)
                Me.Copypub_cpt_item_detail(pub_id, pid)
                Me.CopyPub_cpt_item_param(pid, width, heigth)
                Me.CopyPub_cpt_item_property(pub_id, pid)
                Return CopyIns_cpt_item(pub_id, pid)
            End If
        Else
            newName = Me.GetCopyName(pub_id)
            '存在
            pid = Me.CopyPub_cpt_item(pub_id, newName, descript)
            Me.Copypub_cpt_item_detail(pub_id, pid)
            Me.CopyPub_cpt_item_param(pid, width, heigth)
            Me.CopyPub_cpt_item_property(pub_id, pid)
            Return CopyIns_cpt_item(pub_id, pid)
        End If
    End Function
    ''' <summary>
    ''' Makes a name not yet used in pub_cpt_item from the item id's current name. Trailing digits
    ''' are treated as a counter after a prefix. The result is "" if any lookup fails.
    ''' </summary>
    Private Function GetCopyName(ByVal id As Integer) As String
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        sql = "select name from pub_cpt_item where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        If (g_db.QueryInterfacePara(sql, ds, "") = False) Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return ""
        End If

        '处理
        Dim PreString As String = Me.GetPre(ds.Tables(0).Rows(0)("name"))
        ' Removing the prefix leaves the trailing digits. For example, "KL2" gives prefix "KL" and
        ' remainder "2".
        Dim AftString As String = CType(ds.Tables(0).Rows(0)("name"), String).Replace(PreString, "")

        If (IsNumeric(PreString) = False) Then
            '查找以前成样的字段，后面添加一个数字
            sql = "select name from pub_cpt_item where name like ?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(PreString & "%", Nothing, Nothing, Nothing)
            If (g_db.QueryInterfacePara(sql, ds, "") = False) Then
                Return ""
            End If
            If ds.Tables(0).Rows.Count = 0 Then
                Return ""
            End If
            Dim str As String
            Dim i As Integer
            Dim k As Integer = 0
            Dim changed As Boolean
            ' Counting starts one above the current suffix, or at 1 if there is none. The loop
            ' then raises k while any existing name's remainder equals k. Example: with KL1, KL2
            ' and KL3 present, "KL2" starts at 3, is bumped to 4, and the result is "KL4".
            If (IsNumeric(AftString) = False) Then
                k = 1
            Else
                k = AftString + 1
            End If
            str = ""
            Do
                i = 0
                changed = False
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    str = CType(ds.Tables(0).Rows(i)("name"), String).Replace(PreString, "")
                    If IsNumeric(str) Then
                        If k = CInt(str) Then
                            k = k + 1
                            changed = True
                        End If
                    End If
                Next
            Loop While changed
            Return PreString & k
        Else
            ' For an all-digit name, the number is increased until no pub_cpt_item has that name.
            ' For example, "5" with "6" already present gives "7".
            Dim t As Integer
            t = CType(PreString, Integer)
            Do
                t = t + 1
                sql = "select id from pub_cpt_item where name=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CStr(t), Nothing, Nothing, Nothing)
                If (g_db.QueryInterfacePara(sql, ds, "") = False) Then
                    Return ""
                End If
            Loop While ds.Tables(0).Rows.Count > 0
            Return CStr(t)

        End If
    End Function
    '得到前缀
    Private Function GetPre(ByVal name As String) As String
        ' An all-digit name is returned whole, which makes GetCopyName use its numeric branch.
        If IsNumeric(name) Then
            Return name
        End If
        Dim j As String = ""
        ' Trailing digit characters are removed one at a time until a non-digit ends the name. For
        ' example, "KL12" gives "KL".
        For i As Integer = 0 To name.Length - 1
            j = name.Substring(name.Length - 1, 1)
            If IsNumeric(j) = True Then
                name = name.Substring(0, name.Length - 1)
            Else
                Return name
            End If

        Next
        Return ""
    End Function
    ''' <summary>
    ''' Inserts a new pub_cpt_item with the source's parent pid and graphytype, the given name and
    ''' description, the next order id under that parent and the next table id. Values are bound by
    ''' position in that order. It returns the new id, or 0 if the source row is missing.
    ''' </summary>
    Private Function CopyPub_cpt_item(ByVal id As Integer, ByVal name As String, ByVal des As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String = Nothing
        Dim graphytype As Integer
        Dim newid As Integer
        Dim OrderId As Integer
        sql = "select pid,graphytype from pub_cpt_item  where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        If (g_db.QueryInterfacePara(sql, ds, "查询构件类型表不成功！") = False) Then
            Return 0
        End If
        If (ds.Tables(0).Rows.Count = 0) Then
            Return 0
        End If
        Dim OldTypePid As Integer
        OldTypePid = ds.Tables(0).Rows(0)("pid")
        graphytype = ds.Tables(0).Rows(0)("graphytype")
        OrderId = DBOperationClass.GetNextPub_cpt_itemOrderid(OldTypePid)
        newid = 0
        newid = DBOperationClass.GetTableNextID("pub_cpt_item")
        sql = "insert into pub_cpt_item values (?,?,?,?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(OldTypePid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(newid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(des, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(graphytype, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(OrderId, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "新增出错", CommandType.Text)
        If (ds IsNot Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

        Return newid
    End Function
    '拷贝 PubitemProperty
    Private Sub CopyPub_cpt_item_property(ByVal oldpid As Integer, ByVal newPid As Integer)
        ' Copies every pub_cpt_item_property row of the old pub item to the new one with fresh
        ' ids. Name, value and Reid are kept as they are.
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        Dim id As Integer
        sql = "select * from pub_cpt_item_property where  pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oldpid, Nothing, Nothing, Nothing)
        If (g_db.QueryInterfacePara(sql, ds, "查询构件实例公共数据表不成功！") = False) Then
            Return
        End If
        If (ds.Tables(0).Rows.Count = 0) Then
            Return
        End If
        id = 0
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into pub_cpt_item_property values(?,?,?,?,?)"
            id = DBOperationClass.GetTableNextID("pub_cpt_item_property")
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newPid, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("name"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("value"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("Reid"), Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sql, True, "公共出错", CommandType.Text)
        Next

        If (ds IsNot Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    Private Sub CopyPub_cpt_item_param(ByVal pid As Integer, ByVal width As Integer, ByVal height As Integer)
        Dim sql As String = Nothing
        ' Writes two parameter rows for the new pub item: index 1 holds the width and index 2 the
        ' height.
        sql = "insert into pub_cpt_item_param values(?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(1, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(width, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)

        sql = "insert into pub_cpt_item_param values(?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(2, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(height, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
    End Sub
    Private Sub Copypub_cpt_item_detail(ByVal oldpid As Integer, ByVal newpid As Integer)
        ' Copies the old item's detail rows to the new pid with new ids, and rebuilds their parent
        ' links in row order. A "措施" row keeps its original parent_id. A "清单" row gets an empty
        ' parent and becomes the current group. Any other row is attached to the most recent "清单"
        ' row's new id, or to 0 if none has come yet.
        Dim sql As String = Nothing
        Dim ds1 As DataSet = Nothing
        Dim ds2 As DataSet = Nothing
        Dim gcbgid As Integer
        Dim qdid As Integer
        Dim parentstr As String
        sql = "select * from pub_cpt_item_detail where  pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oldpid, Nothing, Nothing, Nothing)
        If (g_db.QueryInterfacePara(sql, ds1, "")) = False Then
            Return
        End If
        If ds1.Tables(0).Rows.Count = 0 Then
            Return
        End If
        gcbgid = 0
        Dim k As Integer = 0
        For k = 0 To ds1.Tables(0).Rows.Count - 1
            qdid = DBOperationClass.GetNextDetailid()
            parentstr = Nothing
            If CType(ds1.Tables(0).Rows(k)("property"), String) = "措施" Then
                parentstr = CType(ds1.Tables(0).Rows(k)("parent_id"), String)
            ElseIf CType(ds1.Tables(0).Rows(k)("property"), String) = "清单" Then
                parentstr = ""
                gcbgid = qdid
            Else
                parentstr = CType(gcbgid, String)
            End If
            sql = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?) "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdid, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(newpid, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(parentstr, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(k)("qd_no"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(k)("qd_name"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(k)("qd_dw"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(k)("countitem"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(k)("property"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(k)("AddStr"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(k)("calcrule"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(k)("express"), Nothing, Nothing, Nothing)

            g_db.ExecSQLPara(sql, True, "", CommandType.Text)

            ' Extra rows attached to the old detail id (column 0) are copied under the new detail
            ' id, keeping their columns 2 and 3.
            sql = "select * from ins_cpt_item_detail_add a where a.pid =? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(k)(0), Nothing, Nothing, Nothing)
            If (g_db.QueryInterfacePara(sql, ds2, "") = False) Then
                Continue For
            End If
            If (ds2.Tables(0).Rows.Count = 0) Then
                Continue For
            End If
            For i As Integer = 0 To ds2.Tables(0).Rows.Count - 1
                Dim newID As Integer
                newID = DBOperationClass.GetTableNextID("ins_cpt_item_detail_add")

                sql = "insert into ins_cpt_item_detail_add values(?,?,?,?) "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(qdid, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(newID, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(ds2.Tables(0).Rows(i)(2), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(ds2.Tables(0).Rows(i)(3), Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        Next

        If (ds1 IsNot Nothing) Then
            ds1.Dispose()
            ds1 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates an instance on the current paper for the new pub item, modelled on an existing
    ''' instance row. Its name/value properties are copied in id order. It returns the new instance
    ''' id, or 0 when no source instance row or id is found.
    ''' </summary>
    Private Function CopyIns_cpt_item(ByVal oldpubId As Integer, ByVal newpubid As Integer) As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = Nothing

        sqlstr = "select id from ins_cpt_item where pub_id=? and pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oldpubId, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(CadObj.CurPaper, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sqlstr, ds, "")
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        ElseIf Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 0
        End If

        sqlstr = "insert into ins_cpt_item values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        ' The new instance gets the next instance id and the next order id for this paper and pub
        ' item.
        Dim retid As Integer = DBOperationClass.GetNextins_cpt_item()
        Dim orderid As Integer = DBOperationClass.GetNextins_cpt_itemOrderid(CadObj.CurPaper, newpubid)
        g_db.SqlParameters.Add(retid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(CadObj.CurPaper, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(newpubid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(orderid, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sqlstr, True, "插入构件实例失败！", CommandType.Text)

        Dim oldcpt_id As Integer
        ' The source instance id must be read before ds is refilled by the property query below.
        oldcpt_id = ds.Tables(0).Rows(0)(0)

        sqlstr = "select name,value from ins_cpt_item_property where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(oldcpt_id, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sqlstr, ds, "")

        sqlstr = "insert into ins_cpt_item_property values(?,?,?,?)"

        ' Each copied property gets a fresh id and is tied to the new instance retid.
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim propertyid As Integer = 0
            propertyid = DBOperationClass.GetNextIns_cpt_item_propertyid()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(retid, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(propertyid, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("name"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("value"), Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlstr, True, "错误", CommandType.Text)
        Next
        Return retid
    End Function

    Private Sub Loadcpt_item()

    End Sub

End Class
