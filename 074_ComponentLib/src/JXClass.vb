' Implements an interactive mirror command for drawing components, driven by the CAD host's click,
' key and mouse callbacks through a small state machine held in StepCount. In step 0, left clicks
' collect the selected objects into SelFnos/SelFids, and AddSelectfnofids groups them into fidfnos
' and keys. A right click then moves to step 1. The next two left clicks fix the two points of the
' mirror line; MouseMove previews the mirrored outlines between them. The final click builds the
' mirrored copies through JX and, for some objects, CreateWMQJ. SetInitState clears all of this
' shared state and must run before any new selection starts.
Imports CadLib, Func

''' <summary>
''' 手工镜像命令类
''' </summary>
Public Class JXClass
    Inherits BaseComponet

    ''' <summary>
    ''' 镜像的面域的编码
    ''' </summary>
    Public Shared SizeFno As Integer = 97
    ''' <summary>
    ''' 镜像的面域的分隔面的编码
    ''' </summary>
    Public Shared sizeFFno As Integer = 96

    ''' <summary>
    ''' Field initializers run once per instance, so these take the shared code values as they were
    ''' when the command object was created; later changes to SizeFno or sizeFFno do not reach an
    ''' existing instance.
    ''' </summary>
    Public RealSFno As Integer = GetRealCNO(SizeFno)
    Public RealSFFno As Integer = GetRealCNO(sizeFFno)

    ''' <summary>
    ''' True only between the first and the final mirror-point click; MouseMove draws the preview
    ''' only while it is set.
    ''' </summary>
    Private MouseFlag As Boolean = False
    ''' <summary>
    ''' 0 means selecting objects, 1 means waiting for the first mirror point, and 2 means waiting
    ''' for the second point that completes the mirror.
    ''' </summary>
    Private StepCount As Integer = 0

    Private jxpt1 As New CadLib.PointDouble
    Private jxpt2 As New CadLib.PointDouble
    ''' <summary>
    ''' Collection keyed by a fid converted to a string, each item being the Integer array of fnos
    ''' that hold parts of that object, as read back in LeftClick and MouseMove.
    ''' </summary>
    Private fidfnos As Collection = Nothing

    ''' <summary>
    ''' The fids in the order they are processed; each entry is expected to be a key in fidfnos,
    ''' since both are filled together by AddSelectfnofids.
    ''' </summary>
    Private keys() As Integer = Nothing

    ''' <summary>
    ''' Parallel arrays that grow by one element per selected object; entry i of SelFnos pairs with
    ''' entry i of SelFids, and only SetInitState clears them, so they accumulate over several
    ''' selection clicks.
    ''' </summary>
    Private SelFnos() As Integer = Nothing
    Private SelFids() As Integer = Nothing

    Public Overrides Sub Init()
        SetInitState()
    End Sub

    ''' <summary>
    ''' S or s switches box selection to same-name components only, as the status tip set in
    ''' SetInitState tells the user. Key 27 (Esc in ASCII) or 0 cancels; other methods call
    ''' KeyPress(0) to reuse this cancel path.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If "s"c = Chr(key) Or "S"c = Chr(key) Then
            SetToolClass.IsSameCPT = True
        ElseIf key = 27 Or key = 0 Then
            ' State is reset before the temporary preview drawing is removed.
            ResetState()
            DeleteTempDrawing()
        End If
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' A right click in the selection step confirms the selection. In any later step it cancels
        ' the command.
        If StepCount = 0 Then
            ' With nothing collected there is nothing to mirror, so the command simply restarts.
            If SelFids Is Nothing Then
                SetInitState()
                Exit Sub
            End If
            StepCount = 1
            ' Switching to the JX tool is what makes the next left clicks record trace points
            ' instead of selecting.
            CadObj.SetTool(CadLib.ToolInfo.JX, Nothing, True)
            CadObj.SetTipInfo(TipType.input_inf, "请选择第一个点", "")
        Else
            KeyPress(0)
        End If
    End Sub

    ''' <summary>
    ''' Each left click advances the state machine. In step 0 it adds to the selection, in step 1 it
    ''' accepts the first point, and in step 2 it reads both points and creates the mirrored
    ''' objects.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If StepCount = 0 Then
            ' If an earlier selection is recorded but the host currently has none selected, all
            ' gathered state is cleared before this click is handled.
            If SetToolClass.SelectFnos IsNot Nothing Then
                If CadObj.SelectFno Is Nothing Then
                    SetInitState()
                End If
            End If
            CadObj.GetSelectedObj()

            ' The first pick starts a new selection set; later picks are merged into the existing
            ' one.
            If SetToolClass.SelectFnos Is Nothing Then
                AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
                SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)
            Else
                SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)
            End If

            ' An empty pick abandons the whole command rather than keeping a partial selection.
            If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0 Then
                SetInitState()
                KeyPress(0)
                CadObj.Repaint(1)
                Exit Sub
            End If

            Dim CurYMCode As Integer
            Dim tempgp As CadLib.GraphicsBlock

            ' Pen code of the layer named 屋面; the checks below compare object pen codes against
            ' fixed offsets from it.
            CurYMCode = DBOperationClass.GetLayPenCode("屋面")

            'select yumian area
            Dim i As Integer
            For i = 0 To CadObj.SelectFid.Length - 1
                tempgp = CadObj.GetObjValue(CadObj.SelectFno(i), CadObj.SelectFid(i))
                If tempgp Is Nothing Then Continue For
                ' Objects drawn with pen code +2 or +3 are kept unless their class type is 装饰.
                ' Every other object is always kept.
                If tempgp.PenCode = CurYMCode + 2 Or tempgp.PenCode = CurYMCode + 3 Then
                    Dim infRec As New CadLib.GraphyRec
                    CadObj.GetObjValue(CadObj.SelectFno(i), CadObj.SelectFid(i), infRec)
                    Dim type As String
                    type = DBOperationClass.GetClassTypeName(infRec.type)
                    If type = "装饰" Then
                        Continue For
                    End If
                    If SelFnos Is Nothing Then
                        ReDim SelFnos(0)
                    Else
                        ' ReDim Preserve arr(arr.Length) grows the array by one slot: an array of
                        ' length 2 (indices 0..1) becomes length 3, and the new last slot receives
                        ' the pair.
                        ReDim Preserve SelFnos(SelFnos.Length)
                    End If

                    If SelFids Is Nothing Then
                        ReDim SelFids(0)
                    Else
                        ReDim Preserve SelFids(SelFids.Length)
                    End If

                    SelFnos(SelFnos.Length - 1) = CadObj.SelectFno(i)
                    SelFids(SelFids.Length - 1) = CadObj.SelectFid(i)
                Else
                    If SelFnos Is Nothing Then
                        ReDim SelFnos(0)
                    Else
                        ReDim Preserve SelFnos(SelFnos.Length)
                    End If

                    If SelFids Is Nothing Then
                        ReDim SelFids(0)
                    Else
                        ReDim Preserve SelFids(SelFids.Length)
                    End If

                    SelFnos(SelFnos.Length - 1) = CadObj.SelectFno(i)
                    SelFids(SelFids.Length - 1) = CadObj.SelectFid(i)
                End If
            Next
            ' Turns the flat fno/fid pairs into the fid-keyed fidfnos collection and the keys
            ' array that MouseMove and step 2 iterate.
            AddSelectfnofids(SelFnos, SelFids, fidfnos, keys, False)

            ' If grouping yields no objects, the command restarts instead of advancing.
            If fidfnos Is Nothing OrElse fidfnos.Count = 0 Then
                SetInitState()
                KeyPress(0)
            End If
            CadObj.Repaint(1)
        ElseIf StepCount = 1 Then
            ' The first point itself is not read here; both points are taken from the tool's trace
            ' in step 2, and MouseFlag turns on the rubber-band preview.
            CadObj.SetTipInfo(TipType.input_inf, "请选择第二个点", "")
            StepCount = 2
            MouseFlag = True
        Else
            ' TraceReal holds the clicked points in real coordinates; index 0 and 1 define the
            ' mirror line.
            jxpt1 = CadObj.TraceReal(0)
            jxpt2 = CadObj.TraceReal(1)
            CadObj.SetTool(CadLib.ToolInfo.JX_on, Nothing, True)

            Dim angle As Double
            angle = ComponentMath.GetLineAngle(jxpt1, jxpt2)
            Dim JXLineAngle As Double
            JXLineAngle = angle
            ' Folds the line direction into one half-turn, since a line and its reverse mirror
            ' alike: an angle of 200 becomes 20, while 150 is left as is.
            If JXLineAngle >= 180 Then JXLineAngle = JXLineAngle - 180 '求垂直于基线的线的角度

            Dim yxFnos() As Integer = Nothing
            Dim SumGraphy As CadLib.GraphicsBlock = Nothing
            Dim fid As Integer

            Dim fnos() As Integer

            If keys Is Nothing Then Exit Sub
            fid = 0
            ' Called once before the loop, not once per object, so every object added in this pass
            ' follows the same step.
            CadObj.NewStep()
            Dim pp As New Func.MarqueeProgressClass
            ' Finally guarantees the progress display is closed even if creating a mirrored object
            ' throws.
            Try
                pp.StartProgress("正在生成镜像图形")

                Dim key As Integer
                For Each key In keys
                    fid = key
                    ' Looks up the fnos that hold parts of this fid; fids whose entry is Nothing
                    ' are skipped.
                    fnos = fidfnos.Item(CStr(fid))
                    If fnos Is Nothing Then Continue For
                    Dim YFFind As Boolean = False
                    Dim CurYMGraphy As CadLib.GraphicsBlock = Nothing
                    Dim CurYMCode As Integer
                    CurYMCode = DBOperationClass.GetLayPenCode("屋面")
                    ' The first fno that actually returns an object supplies the graphic used for
                    ' the pen-code test below.
                    For i As Integer = 0 To fnos.Length - 1
                        CurYMGraphy = CadObj.GetObjValue(fnos(i), fid)
                        If CurYMGraphy IsNot Nothing Then Exit For
                    Next
                    If CurYMGraphy Is Nothing Then Continue For

                    Dim CurInfRec As New CadLib.GraphyRec
                    CadObj.GetObjValue(fnos(0), fid, CurInfRec)
                    Dim type As String
                    type = DBOperationClass.GetClassTypeName(CurInfRec.type)
                    ' YFFind is set only for objects of class type 装饰 whose pen code equals the 屋面
                    ' code or that code +1.
                    If type = "装饰" Then
                        If CurYMGraphy.PenCode = CurYMCode Or CurYMGraphy.PenCode = CurYMCode + 1 Then
                            YFFind = True
                        End If
                    End If

                    Dim newyfrec As New CadLib.GraphyRec
                    ' JX fills newyfrec with the record of the copy it creates, including its
                    ' newly allocated fid.
                    JX(jxpt1, jxpt2, JXLineAngle, fnos, fid, newyfrec)
                    ' Only objects whose first fno has remainder 601 after division by 100000 get
                    ' the extra copies (300601 qualifies, 300602 does not). The new fid is passed
                    ' as the status that links those copies to the mirrored object.
                    If YFFind AndAlso fnos(0) Mod 100000 = 601 Then
                        CreateWMQJ(fnos(0), fid, fnos(0), newyfrec.fid, newyfrec.type, jxpt1, jxpt2)
                    End If
                Next
            Finally
                pp.EndProgress()
            End Try
            ' After creation the command returns to a fresh selection step.
            SetInitState()
            KeyPress(0)
            CadObj.Repaint(1)
        End If
    End Sub

    ''' <summary>
    ''' Redraws the preview for every selected object as the mouse moves between the two mirror
    ''' clicks. A trace with fewer than two points draws nothing.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If MouseFlag = False Then Exit Sub
        If fidfnos Is Nothing Then Exit Sub
        If fidfnos.Count = 0 Then Exit Sub

        Dim fnos() As Integer = Nothing
        Dim pt1 As CadLib.PointDouble
        Dim pt2 As CadLib.PointDouble
        Dim linelen As Double
        Dim AreaWidth As Double
        Dim GPExist As CadLib.GraphicsBlock = Nothing

        If CadObj.TraceReal.Length < 2 Then Exit Sub
        pt1 = CadObj.TraceReal(0)
        pt2 = CadObj.TraceReal(1)

        linelen = ComponentMath.CalcDistance(CadObj.TraceReal(0), CadObj.TraceReal(1))
        ' Despite its name, AreaWidth holds the folded line angle, computed with the points in
        ' reverse order from step 2 and passed on as the angle argument.
        AreaWidth = ComponentMath.GetLineAngle(CadObj.TraceReal(1), CadObj.TraceReal(0))
        If AreaWidth >= 180 Then AreaWidth = AreaWidth - 180 '求垂直于基线的线的角度

        Dim ii As Integer
        For ii = 0 To keys.Length - 1
            fnos = fidfnos.Item(CStr(keys(ii)))
            If fnos Is Nothing Then Continue For
            DrawArea(pt1, pt2, AreaWidth, fnos, keys(ii))
        Next
    End Sub

    ''' <summary>
    ''' Previews one object by drawing each of its parts that exists on the given fnos; missing
    ''' parts are skipped.
    ''' </summary>
    Private Sub DrawArea(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal angle As Double, ByVal fnos() As Integer, ByVal fid As Integer)
        Dim i As Integer
        Dim tempgp As CadLib.GraphicsBlock = Nothing
        Dim fno As Integer = 0
        Dim tempgp2 As CadLib.GraphicsBlock = Nothing

        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            tempgp2 = CadObj.GetObjValue(fno, fid)
            If Not tempgp2 Is Nothing Then
                DrawJXObj(tempgp2, pt1, pt2, angle)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 画临时窗体的线
    ''' </summary>
    Private Sub DrawJXObj(ByVal obj As CadLib.GraphicsBlock, ByVal jxpt1 As CadLib.PointDouble, ByVal jxpt2 As CadLib.PointDouble, ByVal angle As Double)
        ' Each part is mirrored in real coordinates first and only then converted to screen
        ' coordinates with RealToSrc, so the preview matches the geometry step 2 will create.
        If obj Is Nothing Then Exit Sub
        Dim i As Integer = 0
        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim pts() As CadLib.PointDouble
            ReDim pts(CType(obj, CadLib.PolyLineBlock).ps.Length - 1)
            For i = 0 To CType(obj, CadLib.PolyLineBlock).ps.Length - 1
                pts(i) = ComponentMath.GetJXPt(jxpt1, jxpt2, CType(obj, CadLib.PolyLineBlock).ps(i))
            Next
            For i = 0 To pts.Length - 1
                pts(i) = CadObj.RealToSrc(pts(i))
            Next
            ComponentMath.DrawLines(pts, CadObj, False)
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim arccenterpt, begpoint, endpoint As CadLib.PointDouble
            arccenterpt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            begpoint = New CadLib.PointDouble
            endpoint = New CadLib.PointDouble
            CType(obj, CadLib.ArcBlock).GetBegEndPoint(begpoint, endpoint)

            arccenterpt = ComponentMath.GetJXPt(jxpt1, jxpt2, arccenterpt)
            begpoint = ComponentMath.GetJXPt(jxpt1, jxpt2, begpoint)
            endpoint = ComponentMath.GetJXPt(jxpt1, jxpt2, endpoint)

            Dim scrarccenterpt, srcbegpt, srcendpt As CadLib.PointDouble
            scrarccenterpt = CadObj.RealToSrc(arccenterpt)
            srcbegpt = CadObj.RealToSrc(begpoint)
            srcendpt = CadObj.RealToSrc(endpoint)

            Dim scrradius, beganlge, endangle As Double
            scrradius = ComponentMath.CalcDistance(scrarccenterpt, srcbegpt)
            ' Angles are taken as 360 minus the line angle, measured at screen scale from the
            ' centre.
            beganlge = 360 - ComponentMath.GetLineAngle(srcbegpt, scrarccenterpt)
            endangle = 360 - ComponentMath.GetLineAngle(srcendpt, scrarccenterpt)
            ' Keeps the sweep positive when it crosses 0: a begin of 350 and an end of 20 become
            ' 350 and 380, a 30-degree sweep.
            If endangle < beganlge Then endangle = endangle + 360
            ComponentMath.DrawArc(scrarccenterpt, scrradius, beganlge, endangle, CadObj, False)
        ElseIf TypeOf obj Is CadLib.EllipseBlock Then
            Dim centerpt, extendpt As CadLib.PointDouble
            centerpt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim radius As Double
            radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            centerpt = ComponentMath.GetJXPt(jxpt1, jxpt2, centerpt)
            extendpt = ComponentMath.GetExtendPt(centerpt, 0, radius)

            Dim srccenterpt, srcextendpt As CadLib.PointDouble
            srccenterpt = CadObj.RealToSrc(centerpt)
            srcextendpt = CadObj.RealToSrc(extendpt)

            Dim srcradius As Double
            srcradius = ComponentMath.CalcDistance(srccenterpt, srcextendpt)
            ComponentMath.DrawArc(srccenterpt, srcradius, 0, 360, CadObj, False)

        ElseIf TypeOf obj Is CadLib.UnionBlock Then
            Dim tempgp As CadLib.GraphicsBlock = Nothing
            For i = 1 To CType(obj, CadLib.UnionBlock).data.Count
                tempgp = CType(obj, CadLib.UnionBlock).data.Item(i)
                If TypeOf tempgp Is CadLib.PolyLineBlock Then
                    Dim pts() As CadLib.PointDouble
                    ReDim pts(CType(tempgp, CadLib.PolyLineBlock).ps.Length - 1)
                    Dim t As Integer
                    For t = 0 To CType(tempgp, CadLib.PolyLineBlock).ps.Length - 1
                        pts(t) = ComponentMath.GetJXPt(jxpt1, jxpt2, CType(tempgp, CadLib.PolyLineBlock).ps(t))
                    Next
                    For t = 0 To pts.Length - 1
                        pts(t) = CadObj.RealToSrc(pts(t))
                    Next
                    ComponentMath.DrawLines(pts, CadObj, False)
                ElseIf TypeOf tempgp Is CadLib.ArcBlock Then
                    Dim arccenterpt, begpoint, endpoint As CadLib.PointDouble
                    arccenterpt = ComponentMath.GetOriginPtByMbr(tempgp.DblMbr)
                    begpoint = New CadLib.PointDouble
                    endpoint = New CadLib.PointDouble
                    CType(tempgp, CadLib.ArcBlock).GetBegEndPoint(begpoint, endpoint)

                    arccenterpt = ComponentMath.GetJXPt(jxpt1, jxpt2, arccenterpt)
                    begpoint = ComponentMath.GetJXPt(jxpt1, jxpt2, begpoint)
                    endpoint = ComponentMath.GetJXPt(jxpt1, jxpt2, endpoint)

                    Dim scrarccenterpt, srcbegpt, srcendpt As CadLib.PointDouble
                    scrarccenterpt = CadObj.RealToSrc(arccenterpt)
                    srcbegpt = CadObj.RealToSrc(begpoint)
                    srcendpt = CadObj.RealToSrc(endpoint)

                    Dim scrradius, beganlge, endangle As Double
                    scrradius = ComponentMath.CalcDistance(scrarccenterpt, srcbegpt)
                    beganlge = 360 - ComponentMath.GetLineAngle(srcbegpt, scrarccenterpt)
                    endangle = 360 - ComponentMath.GetLineAngle(srcendpt, scrarccenterpt)
                    If endangle < beganlge Then endangle = endangle + 360
                    ComponentMath.DrawArc(scrarccenterpt, scrradius, beganlge, endangle, CadObj, False)
                End If
            Next
        ElseIf TypeOf obj Is CadLib.TextObjectBlock Then
            'nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the command to step 0. It builds the list of fnos selectable on the current paper
    ''' and sets the arrow tool restricted to it, or unrestricted when the list is Nothing. It then
    ''' clears every piece of selection and mirror state and resets the prompts and SetToolClass
    ''' parameters.
    ''' </summary>
    Private Sub SetInitState()
        Dim fnos() As Integer = Nothing
        Dim tlayerfrom As String
        With New Func.PaperClass
            tlayerfrom = .Getlayerfrom(CadObj.CurPaper)
            .GetFnosBylayerfrom(tlayerfrom, fnos)
        End With

        ' Both calls receive the fno list gathered from the paper's layer source just above.
        GetCADFno(fnos)
        GetAssistanCPTClassFno(CadObj.CurPaper, fnos)
        If fnos Is Nothing Then
            CadObj.SetTool(CadLib.ToolInfo.Arrow, Nothing, True)
        Else
            CadObj.SetTool(CadLib.ToolInfo.Arrow, fnos, True)
        End If
        ' Clearing these together keeps fidfnos, keys and the selection arrays consistent for the
        ' next selection.
        fidfnos = Nothing
        keys = Nothing
        SelFnos = Nothing
        SelFids = Nothing
        StepCount = 0
        MouseFlag = False
        CadObj.SetTool(CadLib.ToolInfo.Arrow, fnos, True)
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        CadObj.SetTipInfo(TipType.input_inf, "请选择构件", "")
        CadObj.SetCursor(CadLib.CursorType.arrow)
        SetToolClass.InitParam()
    End Sub

    '进行镜像处理(先判断面域，再判断墙等线段)
    Private Sub JX(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal LineAng As Double, ByVal fnos() As Integer, ByVal fid As Integer, ByRef Rec As CadLib.GraphyRec)
        ' Creates one mirrored copy of the object fid across all its fnos. The record comes from
        ' the first fno that has the object; the copy gets a fresh fid and a status from
        ' EditJXLayParam. Every part is added with that shared record, so all parts of the copy
        ' carry the same new fid.
        Dim fno As Integer = fnos(0)
        Dim i As Integer = 0

        Dim tempgp As CadLib.GraphicsBlock
        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            tempgp = CadObj.GetObjValue(fno, fid, Rec)
            If Not tempgp Is Nothing Then Exit For
        Next

        ' When the search loop finds no object on any fno it completes with i equal to
        ' fnos.Length, and nothing is created.
        If i >= fnos.Length Then Exit Sub
        Dim NewFid As Integer
        ' One fid is allocated per mirrored object, before its parts are added.
        NewFid = ProjFid.NextVal

        Dim NewStatus As Integer
        NewStatus = LayParamClass.EditJXLayParam(CadObj, fno, fid, pt1, pt2)
        Rec.status = NewStatus
        Rec.fid = NewFid

        Dim newobj As CadLib.GraphicsBlock = Nothing
        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            tempgp = CadObj.GetObjValue(fno, fid)
            If Not tempgp Is Nothing Then
                newobj = Me.GetJXObj(pt1, pt2, LineAng, tempgp)
                Dim type As String
                type = DBOperationClass.GetClassTypeName(Rec.type)
                ' For the girder and JCL layer codes, the caption of the original part is copied
                ' into Rec. Rec is shared by the remaining iterations, so later parts keep that
                ' caption.
                If LayerObjectClass.GetFNO(fno) = GirderClass.MSCNO Or LayerObjectClass.GetFNO(fno) = DrawJCLClass.JCLMSCNO Then
                    Dim InfRec As New CadLib.GraphyRec
                    CadObj.GetRecByfid(fno, fid, InfRec)
                    Rec.caption = InfRec.caption
                    AddGraphy(newobj, fno, Rec)
                Else
                    AddGraphy(newobj, fno, Rec)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 将几何信息生成为一个组合图形
    ''' </summary>
    ''' <param name="Objs">要生成的几何信息数组</param>
    ''' <returns>生成的组合图形的引用</returns>
    Private Function ConstructGraphy(ByVal Objs() As CadLib.GraphicsBlock) As CadLib.GraphicsBlock
        ' The result is a union holding only the non-Nothing entries; a Nothing or empty input
        ' gives an empty union. Its bounding rectangle is then recalculated from its contents.
        Dim result As New CadLib.UnionBlock
        Dim i As Integer
        If Not Objs Is Nothing Then
            For i = 0 To Objs.Length - 1
                If Objs(i) Is Nothing Then Continue For
                result.data.Add(Objs(i))
            Next
        End If
        LayerObjectClass.SetUnionDblMbr(result)
        Return result
    End Function

    '获取镜像对象
    Private Function GetJXObj(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal LineAng As Double, ByVal obj As CadLib.GraphicsBlock) As CadLib.GraphicsBlock
        ' Returns a new mirrored graphic for polyline, ellipse, union and arc blocks, copying pen
        ' and pattern codes. For text it moves and re-angles the given object and returns it. Any
        ' other type gives Nothing.
        If obj Is Nothing Then Return Nothing
        Dim newobj As CadLib.GraphicsBlock = Nothing
        Dim i As Integer
        Dim angle As Double
        Dim beganlge, endangle As Double
        Dim radius As Double

        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim pt() As CadLib.PointDouble
            ReDim pt(CType(obj, CadLib.PolyLineBlock).ps.Length - 1)
            For i = 0 To CType(obj, CadLib.PolyLineBlock).ps.Length - 1
                pt(i) = ComponentMath.GetJXPt(pt1, pt2, CType(obj, CadLib.PolyLineBlock).ps(i))  '求镜像坐标
            Next

            ' The polyline is rebuilt from the mirrored vertices; if construction returns Nothing,
            ' so does this function.
            newobj = LayerObjectClass.ConstructGraphy(pt)
            If newobj Is Nothing Then Return Nothing
            newobj.PatternCode = obj.PatternCode
            newobj.PenCode = obj.PenCode
        ElseIf TypeOf obj Is CadLib.EllipseBlock Then
            Dim centerpt As CadLib.PointDouble
            centerpt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)

            radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            centerpt = ComponentMath.GetJXPt(jxpt1, jxpt2, centerpt)
            newobj = LayerObjectClass.ConstructGraphy(centerpt, radius)
            If newobj Is Nothing Then Return Nothing
            newobj.PenCode = obj.PenCode
            newobj.PatternCode = obj.PatternCode
        ElseIf TypeOf obj Is CadLib.UnionBlock Then
            Dim tempgp As CadLib.GraphicsBlock = Nothing
            Dim unionData() As CadLib.GraphicsBlock = Nothing

            For i = 1 To CType(obj, CadLib.UnionBlock).data.Count
                tempgp = CType(obj, CadLib.UnionBlock).data.Item(i)

                If TypeOf tempgp Is CadLib.PolyLineBlock Then
                    Dim pt() As CadLib.PointDouble
                    ReDim pt(CType(tempgp, CadLib.PolyLineBlock).ps.Length - 1)
                    Dim deci As Integer
                    For deci = 0 To CType(tempgp, CadLib.PolyLineBlock).ps.Length - 1
                        pt(deci) = ComponentMath.GetJXPt(pt1, pt2, CType(tempgp, CadLib.PolyLineBlock).ps(deci))  '求镜像坐标
                    Next

                    ' The rebuilt part is appended even when it is Nothing, because
                    ' ConstructGraphy below skips Nothing entries.
                    tempgp = LayerObjectClass.ConstructGraphy(pt)
                    If unionData Is Nothing Then
                        ReDim unionData(0)
                    Else
                        ReDim Preserve unionData(unionData.Length)
                    End If
                    unionData(unionData.Length - 1) = tempgp
                ElseIf TypeOf tempgp Is CadLib.ArcBlock Then
                    Dim arccenterpt, begpoint, endpoint As CadLib.PointDouble
                    arccenterpt = ComponentMath.GetOriginPtByMbr(tempgp.DblMbr)
                    ' The centre is mirrored first. The radius and both angles are then measured
                    ' from the mirrored begin and end points to the mirrored centre.
                    arccenterpt = ComponentMath.GetJXPt(pt1, pt2, arccenterpt)
                    begpoint = New CadLib.PointDouble
                    endpoint = New CadLib.PointDouble
                    CType(tempgp, CadLib.ArcBlock).GetBegEndPoint(begpoint, endpoint)
                    angle = ComponentMath.GetTowLinesAngle(begpoint, endpoint, arccenterpt)
                    begpoint = ComponentMath.GetJXPt(pt1, pt2, begpoint)
                    endpoint = ComponentMath.GetJXPt(pt1, pt2, endpoint)
                    radius = ComponentMath.CalcDistance(begpoint, arccenterpt)
                    beganlge = ComponentMath.GetLineAngle(begpoint, arccenterpt)
                    endangle = ComponentMath.GetLineAngle(endpoint, arccenterpt)

                    newobj = LayerObjectClass.ConstructGraphy(arccenterpt, radius, beganlge, endangle)

                    If unionData Is Nothing Then
                        ReDim unionData(0)
                    Else
                        ReDim Preserve unionData(unionData.Length)
                    End If
                    unionData(unionData.Length - 1) = newobj
                End If
            Next

            newobj = ConstructGraphy(unionData)
            If newobj Is Nothing Then Return Nothing
            newobj.PenCode = obj.PenCode
            newobj.PatternCode = obj.PatternCode
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim arccenterpt, begpoint, endpoint As CadLib.PointDouble
            arccenterpt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            arccenterpt = ComponentMath.GetJXPt(pt1, pt2, arccenterpt)
            begpoint = New CadLib.PointDouble
            endpoint = New CadLib.PointDouble
            CType(obj, CadLib.ArcBlock).GetBegEndPoint(begpoint, endpoint)
            angle = ComponentMath.GetTowLinesAngle(begpoint, endpoint, arccenterpt)
            begpoint = ComponentMath.GetJXPt(pt1, pt2, begpoint)
            endpoint = ComponentMath.GetJXPt(pt1, pt2, endpoint)
            radius = ComponentMath.CalcDistance(begpoint, arccenterpt)
            beganlge = ComponentMath.GetLineAngle(begpoint, arccenterpt)
            endangle = ComponentMath.GetLineAngle(endpoint, arccenterpt)

            newobj = LayerObjectClass.ConstructGraphy(arccenterpt, radius, beganlge, endangle)
            If newobj Is Nothing Then Return Nothing
            newobj.PenCode = obj.PenCode
            newobj.PatternCode = obj.PatternCode
        ElseIf TypeOf obj Is CadLib.TextObjectBlock Then
            '将originpt镜像，并将angle镜像
            Dim srcpt, jxpt As CadLib.PointDouble
            Dim originangle, jxangle As Double

            srcpt = New CadLib.PointDouble
            srcpt.X = CType(obj, CadLib.TextObjectBlock).X
            srcpt.Y = CType(obj, CadLib.TextObjectBlock).Y
            originangle = CType(obj, CadLib.TextObjectBlock).Angle

            jxpt = ComponentMath.GetJXPt(pt1, pt2, srcpt)
            CType(obj, CadLib.TextObjectBlock).X = jxpt.X
            CType(obj, CadLib.TextObjectBlock).Y = jxpt.Y
            ' The remapping gives 30 → −30 and 120 → 60, while 0 and 90 stay unchanged. With a
            ' line at 30 and text at 0, the result is −60; with a line at 120 and text at 10, it
            ' is 110, which is folded to −70.
            If LineAng > 0 AndAlso LineAng < 90 Then
                LineAng = -LineAng
            ElseIf LineAng > 90 AndAlso LineAng < 180 Then
                LineAng = 180 - LineAng
            End If
            jxangle = LineAng * 2 - originangle
            ' The result is folded into the range −90..90 so the text reads upright; the Angle
            ' property then takes the value rounded to an integer.
            If jxangle > 90 Then
                jxangle = jxangle - 180
            ElseIf jxangle < -90 Then
                jxangle = jxangle + 180
            End If
            CType(obj, CadLib.TextObjectBlock).Angle = CInt(jxangle)

            newobj = obj
        Else
            Return Nothing
        End If
        Return newobj
    End Function

    ''' <summary>
    ''' 根据坐标镜像外飞墙
    ''' </summary>
    ''' <param name="yfno">外飞墙的编码</param>
    ''' <param name="yfid">外飞墙的fid</param>
    ''' <param name="mfno">新生成的墙面编码</param>
    ''' <param name="status">新生成的墙面的fid</param>
    ''' <param name="type">外飞墙的类型</param>
    ''' <param name="pt1">用于镜像的第一个参考点</param>
    ''' <param name="pt2">用于镜像的第二个参考点</param>
    Private Sub CreateWMQJ(ByVal yfno As Integer, ByVal yfid As Integer, ByVal mfno As Integer, ByVal status As Integer, ByVal type As Integer, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble)
        ' Finds the objects on layer yfno that lie within the source object's bounding rectangle
        ' and whose record status equals yfid. Each is mirrored onto mfno, and its companion on
        ' yfno + 2 is mirrored onto mfno + 2. Each pair shares one new record whose status is the
        ' given value.
        Dim yfObj As CadLib.GraphicsBlock = CadObj.GetObjValue(yfno, yfid)
        If yfObj Is Nothing Then Exit Sub
        Dim yfmbr As New CadLib.MBRVar
        LayerObjectClass.GetMbrValue(yfObj, yfmbr)
        Dim allfids() As Integer = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, yfmbr, yfno, allfids)
        ' No objects in the rectangle means nothing to copy.
        If allfids Is Nothing Then Exit Sub

        Dim rec As New CadLib.GraphyRec
        For i As Integer = 0 To allfids.Length - 1
            Dim newobj As CadLib.GraphicsBlock = CadObj.GetObjValue(yfno, allfids(i), rec)
            ' The status field is what links these objects to the source fid; objects in the
            ' rectangle that belong to other fids are skipped.
            If rec.status <> yfid Then Continue For
            Dim newrec As New CadLib.GraphyRec
            newrec.type = type
            newrec.status = status
            newrec.fid = ProjFid.NextVal
            newrec.caption = rec.caption

            Dim LineAng As Double
            LineAng = ComponentMath.GetLineAngle(pt1, pt2)
            ' Same fold into one half-turn as in LeftClick, recomputed for each linked object with
            ' the same result.
            If LineAng >= 180 Then LineAng = LineAng - 180 '求垂直于基线的线的角度

            newobj = GetJXObj(pt1, pt2, LineAng, newobj)
            CadObj.AppendObject(mfno, newobj, newrec)

            ' The companion is read from yfno + 2 with the same fid. Its caption replaces the one
            ' from the first part, and it reuses newrec, so both parts carry the same new fid.
            newobj = CadObj.GetObjValue(yfno + 2, allfids(i), rec)
            newobj = GetJXObj(pt1, pt2, LineAng, newobj)
            If newobj Is Nothing Then Continue For
            newrec.caption = rec.caption
            CadObj.AppendObject(mfno + 2, newobj, newrec)
        Next
    End Sub
End Class
