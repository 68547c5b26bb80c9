' Builds a 3D view of one floor's drawn objects by finding, per layer fno, which paper ids cover
' that floor and then having a BaseGraphy subclass draw each object through CPTView. View draws
' every known component layer and ReView redraws only the fids stored by SetReShowFids. AreaCPT3D
' draws an explicit selection of layer/fid pairs. The layer map in layerData is filled by
' GetLayerData, read by CalcByFno and ReView, and cleared by the axis pass, so that pass must run
' before the floor's layers are loaded. The shared ClassName collection decides which class names
' are drawn.
Imports Func

Public Class CPT3DViewClass
    ''' <summary>
    ''' Keys are class-name strings, because Collection.Contains looks up keys, not values. IsView
    ''' and the axis pass test membership, and a Nothing or empty collection means CalcByFno and the
    ''' axis pass draw nothing.
    ''' </summary>
    Public Shared ClassName As Collection = New Collection
    ''' <summary>
    ''' Floor being drawn, set by View and ReView before any drawing object is configured, then
    ''' copied onto each one.
    ''' </summary>
    Private curFloorNum As Integer
    ''' <summary>
    ''' Maps an fno string to a Collection of paper ids. GetLayerData rebuilds it on each call and
    ''' CaleAxesByfno empties it when done.
    ''' </summary>
    Private layerData As Collection = New Collection
    ''' <summary>
    ''' Floor used only for the axis grid, independent of the FloorNum passed to View or ReView.
    ''' </summary>
    Public Shared EditFloornum As Integer
    Private ReCnos() As Integer '要重新绘制的fno
    Private ReShowFids() As Integer '要重新绘制的fid
    ''' <summary>
    ''' Fills layerData with one entry per layer fno, keyed by the fno as a string, each holding the
    ''' paper ids whose floor range covers FloorNum. What an earlier call left is cleared first.
    ''' </summary>
    Private Sub GetLayerData(ByVal FloorNum As Integer, ByVal IsAxes As Boolean)
        layerData.Clear()
        Dim oDs As DataSet = Nothing
        Dim sSql As String = ""

        ' Keeps only papers whose layerfrom..layerto range includes FloorNum. The two placeholders
        ' take the same value, so the parameter is added twice, in order.
        sSql = "select c.fno, b.paperid from prj_paper a, prj_layer_set b, prj_layer_fno c where(a.id = b.paperid And b.layername = c.name And a.layerfrom <= ? And a.layerto >= ?) order by c.fno"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(FloorNum)
        g_db.SqlParameters.Add(FloorNum)
        ' On query failure layerData stays empty (it was already cleared), so callers draw
        ' nothing.
        If Not g_db.QueryInterfacePara(sSql, oDs, "查询楼层信息") Then Exit Sub

        For Each oRow As DataRow In oDs.Tables(0).Rows
            ' Axis mode keeps fno values up to 100 and the other mode keeps fno values from 100
            ' up, so fno 100 itself qualifies in both.
            If IsAxes Then

                If CInt(oRow("fno")) > 100 Then Continue For

                ' Skips layers whose real layer, resolved from paper id and fno, has no objects,
                ' so no empty entry is created.
                If CadObj.IsLayerEmpty(CadObj.GetRealFno(CInt(oRow("paperid")), CInt(oRow("fno")))) Then Continue For

                Dim c As Collection = New Collection

                ' The new collection is only stored the first time an fno appears; later rows for
                ' the same fno append their paper id to the stored one.
                If Not layerData.Contains(CStr(oRow("fno"))) Then
                    layerData.Add(c, CStr(oRow("fno")))
                End If
                CType(layerData(CStr(oRow("fno"))), Collection).Add(CInt(oRow("paperid")))
            Else

                If CInt(oRow("fno")) < 100 Then Continue For
                If CadObj.IsLayerEmpty(CadObj.GetRealFno(CInt(oRow("paperid")), CInt(oRow("fno")))) Then Continue For
                Dim c As Collection = New Collection

                If Not layerData.Contains(CStr(oRow("fno"))) Then
                    layerData.Add(c, CStr(oRow("fno")))
                End If
                CType(layerData(CStr(oRow("fno"))), Collection).Add(CInt(oRow("paperid")))

            End If
        Next
        oDs.Dispose()
        oDs = Nothing
    End Sub
    ''' <summary>
    ''' Returns the bottom elevation of floorNum by summing floor heights from prj_floor ranges and
    ''' adding the first floor's ldm_height scaled by 1000. For example, with rows "1-3" at 3000 and
    ''' "4-6" at 2800, floor 5 gives 3000*3 + 2800*1 = 11800 plus that base.
    ''' </summary>
    Private Function GetfloorBG(ByVal floorNum As Integer) As Single
        Dim layer_to As Integer = 0
        Dim oDs As DataSet = Nothing
        Dim i As Integer = 0
        Dim k As Integer = 0
        Dim sSql As String = ""
        Dim layer_fr As Integer
        Dim layer_t As Integer

        Dim t As String
        Dim j As Integer, b As Integer
        Dim a As Integer
        Dim c As String
        Dim h As Integer = 0

        sSql = "select floorNum,floorheight,ldm_height from prj_floor"

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sSql, oDs, "得楼层标高出错") Then
            Return 0
        End If

        For i = 0 To oDs.Tables(0).Rows.Count - 1
            ' The floor-number column is compared as text against "1". If no such row exists, the
            ' base h stays 0.
            If CStr(oDs.Tables(0).Rows(i)(0)) = CStr(1) Then
                h = CInt(CDbl(oDs.Tables(0).Rows(i)(2)) * 1000)
                Exit For
            End If
        Next

        If (oDs Is Nothing OrElse oDs.Tables(0).Rows.Count = 0) Then

            Return 0

        End If

        ' Above ground, a range lying wholly below floorNum adds all its floors, and a range that
        ' starts below floorNum adds only floors layer_fr..floorNum-1. A negative start is clamped
        ' to 1 so basement floors are not counted here.
        If (floorNum > 0) Then

            For j = 0 To oDs.Tables(0).Rows.Count - 1

                c = CStr(oDs.Tables(0).Rows(j)("floornum"))
                layer_fr = PaperClass.Getlayerfrom(c)
                layer_t = PaperClass.Getlayerto(c)
                If layer_t > 0 Then
                    If (layer_t < floorNum) Then
                        If layer_fr < 0 Then layer_fr = 1
                        layer_to = layer_to + CInt(oDs.Tables(0).Rows(j)("floorheight")) * (layer_t - layer_fr + 1)
                    ElseIf (layer_fr < floorNum) Then
                        If layer_fr < 0 Then layer_fr = 1
                        layer_to = layer_to + CInt(oDs.Tables(0).Rows(j)("floorheight")) * (floorNum - layer_fr)

                    End If
                End If

            Next

        Else

            ' Floor 0 and below: only ranges starting below ground count, and their heights are
            ' subtracted. Example: row "-3--1" at 3000 with floorNum -2 falls to the second case
            ' and adds -3000*(-1-(-2)+1) = -6000.
            For k = 0 To oDs.Tables(0).Rows.Count - 1
                t = CStr(oDs.Tables(0).Rows(k)("floornum"))
                a = PaperClass.Getlayerfrom(t)
                b = PaperClass.Getlayerto(t)

                If a < 0 Then
                    If (a >= floorNum) Then
                        ' A range that reaches above ground is cut at -1 so only its basement
                        ' floors are counted.
                        If (b > 0) Then b = -1
                        layer_to = layer_to + -CInt(oDs.Tables(0).Rows(k)("floorheight")) * (b - a + 1)

                    ElseIf (b >= floorNum) Then
                        If (b > 0) Then b = -1
                        layer_to = layer_to + -CInt(oDs.Tables(0).Rows(k)("floorheight")) * (b - floorNum + 1)


                    End If
                End If
            Next
        End If

        ' The base height from floor 1 is added in both branches.
        layer_to = layer_to + h

        oDs.Dispose()
        oDs = Nothing

        Return layer_to

    End Function


    ''' <summary>
    ''' Stores the layer fnos and fids that ReView walks; the arrays are kept by reference, so later
    ''' changes by the caller are seen.
    ''' </summary>
    Public Sub SetReShowFids(ByVal Cnos() As Integer, ByVal Fids() As Integer)
        ReCnos = Cnos
        ReShowFids = Fids
    End Sub
    ''' <summary>
    ''' After this, ReView finds ReShowFids Nothing and only re-renders the scene.
    ''' </summary>
    Public Sub ClearReShowFids(ByVal Fids() As Integer)
        ReShowFids = Nothing
        ReShowFids = Nothing
    End Sub
#Region "CPT3D视图"
    ''' <summary>
    ''' The axis pass runs first because it refills and then clears layerData; GetLayerData must
    ''' follow it. Each CalcByFno call draws one component class, and fnos absent from layerData are
    ''' skipped. No render call is made here.
    ''' </summary>
    Public Sub View(ByVal FloorNum As Integer, ByVal isFirst As Boolean)

        If isFirst Then
            CaleAxesByfno(AxesClass.MFNO, New AxesClass)
        End If

        curFloorNum = FloorNum
        GetLayerData(FloorNum, False)
        CalcByFno(PoleClass.MFno, New PoleClass)
        CalcByFno(YXClass.MFno, New YXClass)
        CalcByFno(WallClass.MFno, New WallClass)
        CalcByFno(GriderClass.MFno, New GriderClass)
        CalcByFno(QFGGirderClass.MFno, New QFGGirderClass)
        CalcByFno(BoardClass.MFno, New BoardClass)
        CalcByFno(BoardWDClass.MFno, New BoardWDClass)
        CalcByFno(StairClass.MFno, New StairClass)
        CalcByFno(BaoWenClass.MFno, New BaoWenClass)

        CalcByFno(decorateClass.MFno, New decorateClass)
        CalcByFno(DoorWindowClass.MFno, New DoorWindowClass)

        CalcByFno(TTJClass.MFno, New TTJClass)
        CalcByFno(MTJClass.MFno, New MTJClass)
        CalcByFno(DLCTClass.MFno, New DLCTClass)
        CalcByFno(JCLClass.MFno, New JCLClass)
        CalcByFno(SKFSClass.MFno, New SKFSClass)
        CalcByFno(CBFSClass.MFno, New CBFSClass)
        CalcByFno(DBFSClass.MFno, New DBFSClass)
        CalcByFno(DBHJDClass.MFno, New DBHJDClass)
        CalcByFno(JSJClass.MFno, New JSJClass)
        CalcByFno(JkkwClass.MFno, New JkkwClass)

        CalcByFno(JZMJClass.MFno, New JZMJClass)
        CalcByFno(PZCDClass.MFno, New PZCDClass)
        CalcByFno(WQJSJClass.MFno, New WQJSJClass)
        CalcByFno(LBQHJDClass.MFno, New LBQHJDClass)
        CalcByFno(KtbClass.MFno, New KtbClass)

    End Sub
    Public Sub ReView(ByVal FloorNum As Integer, ByVal isFirst As Boolean)

        If isFirst Then
            CaleAxesByfno(AxesClass.MFNO, New AxesClass)
        End If

        ' With nothing marked for redraw, the existing scene is just rendered.
        If ReShowFids Is Nothing Then
            Cad3D.Render()
            Exit Sub
        End If

        curFloorNum = FloorNum
        GetLayerData(FloorNum, False)

        Dim Arr As Integer
        Dim Fid As Integer
        Dim c As Integer
        Dim Real_fno As Integer
        Dim graObj As BaseGraphy
        Dim fids() As Integer
        Dim j As Integer
        ' For each fno in ReCnos and each paper covering the floor, the objects of the real layer
        ' are fetched and a drawing class is picked by fno. Only fids listed in ReShowFids are
        ' drawn, and the ClassName filter is not applied here.
        For Each c In ReCnos
            ' A layer number that is absent from layerData is skipped.
            If Not layerData.Contains(CStr(c)) Then Continue For
            For Each Arr In CType(layerData(CStr(c)), Collection)
                Real_fno = CadObj.GetRealFno(Arr, c)

                fids = Nothing
                CadObj.GetAllObjs(Real_fno, fids)
                If fids Is Nothing Then
                    Continue For
                End If
                graObj = Nothing

                Select Case c
                    Case PoleClass.MFno
                        graObj = New PoleClass
                    Case WallClass.MFno
                        graObj = New WallClass
                    Case GriderClass.MFno
                        graObj = New GriderClass
                    Case BoardClass.MFno
                        graObj = New BoardClass
                    Case StairClass.MFno
                        graObj = New StairClass
                    Case DoorWindowClass.MFno
                        graObj = New DoorWindowClass
                    Case QFGGirderClass.MFno
                        graObj = New QFGGirderClass
                    Case BaoWenClass.MFno
                        graObj = New BaoWenClass
                    Case decorateClass.MFno
                        graObj = New decorateClass
                    Case WQJSJClass.MFno
                        graObj = New WQJSJClass
                    Case JZMJClass.MFno
                        graObj = New JZMJClass
                    Case PZCDClass.MFno
                        graObj = New PZCDClass
                    Case TTJClass.MFno
                        graObj = New TTJClass
                    Case DLCTClass.MFno
                        graObj = New DLCTClass
                    Case MTJClass.MFno
                        graObj = New MTJClass
                    Case JCLClass.MFno
                        graObj = New JCLClass
                    Case DBFSClass.MFno
                        graObj = New DBFSClass
                    Case CBFSClass.MFno
                        graObj = New CBFSClass
                    Case SKFSClass.MFno
                        graObj = New SKFSClass
                    Case DBHJDClass.MFno
                        graObj = New DBHJDClass
                    Case JSJClass.MFno
                        graObj = New JSJClass
                    Case JkkwClass.MFno
                        graObj = New JkkwClass
                    Case LBQHJDClass.MFno
                        graObj = New LBQHJDClass
                    Case KtbClass.MFno
                        graObj = New KtbClass
                    Case YXClass.MFno
                        graObj = New YXClass
                    Case BoardWDClass.MFno
                        graObj = New BoardWDClass
                    ' An fno with no matching class is skipped.
                    Case Else
                        Continue For
                End Select
                ' Floor properties are reset for every paper; GetfloorBG queries prj_floor each
                ' time.
                graObj.floorNum = curFloorNum
                graObj.floorHeight = GetfloorBG(curFloorNum)
                graObj.curfloorHeight = PaperClass.GetFloorHeight(curFloorNum)

                Fid = 0
                ' IsReDarw scans ReShowFids linearly for each fid, so the cost is fids times
                ' ReShowFids.
                For Each j In fids
                    Fid = j
                    If Not IsReDarw(Fid) Then
                        Continue For
                    Else
                        graObj.CPTView(Real_fno, Fid)
                    End If
                Next
            Next
        Next
        Cad3D.Render()


    End Sub
    ''' <summary>
    ''' Draws every object of one component class on the current floor across all papers listed for
    ''' fno in layerData, skipping any object whose class name is not selected in ClassName.
    ''' </summary>
    Private Sub CalcByFno(ByVal fno As Integer, ByVal curObj As BaseGraphy)
        If Not layerData.Contains(CStr(fno)) Then Exit Sub

        Dim Arr As Integer
        Dim Fid As Integer
        Dim Real_fno As Integer
        Dim fids() As Integer
        Dim i As Integer
        For Each Arr In CType(layerData(CStr(fno)), Collection)
            Fid = Arr
            ' The real layer number combines the paper id with the class's fno.
            Real_fno = CadObj.GetRealFno(Fid, fno)
            fids = Nothing
            CadObj.GetAllObjs(Real_fno, fids)
            If fids Is Nothing Then
                Continue For
            Else
                ' The same drawing object is reused for all papers; its floor fields are refreshed
                ' each time, and GetfloorBG runs a query for each paper.
                curObj.floorNum = curFloorNum
                curObj.floorHeight = GetfloorBG(curFloorNum)
                curObj.curfloorHeight = PaperClass.GetFloorHeight(curFloorNum)
                i = 0

                For Each Fid In fids
                    i = Fid
                    ' fno is the class's own layer number, which IsView uses to name axis and
                    ' board-hole layers directly.
                    If Not IsView(Real_fno, i, fno) Then
                        Continue For
                    Else
                        curObj.CPTView(Real_fno, i)
                    End If

                Next
            End If


        Next
    End Sub
#End Region

#Region "轴网"
    ''' <summary>
    ''' Clears earlier axis graphics, then draws every object on each axis layer of papers that
    ''' cover EditFloornum. Nothing is drawn unless "轴网" is in ClassName.
    ''' </summary>
    Private Sub CaleAxesByfno(ByVal fno As Integer, ByVal curObj As BaseGraphy)
        Dim Arr As Integer
        Dim Fid As Integer
        Dim Real_fno As Integer
        Dim fids() As Integer
        Dim j As Integer, k As Integer

        Dim oRow As DataRow
        Dim oDs As DataSet
        Dim sSql As String = ""

        curObj.CPTClearAxisGraphicsData()
        curObj.floorNum = EditFloornum
        curObj.floorHeight = GetfloorBG(EditFloornum)
        ' Axis mode keeps only fno values up to 100.
        GetLayerData(EditFloornum, True)

        If Not layerData.Contains(CStr(fno)) Then Exit Sub

        For Each Arr In CType(layerData(CStr(fno)), Collection)
            Fid = Arr   '层号

            If ClassName Is Nothing OrElse ClassName.Count = 0 Then Exit Sub

            If ClassName.Contains("轴网") Then

                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add("轴网")
                oDs = Nothing
                ' Every prj_layer_fno row named "轴网" is drawn, so several axis layer numbers per
                ' paper are handled.
                sSql = "select * from prj_layer_fno where name=?"
                If Not g_db.QueryInterfacePara(sSql, oDs, "查询图层信息") Then
                    Exit Sub
                End If
                If oDs.Tables(0).Rows.Count = 0 Then Exit Sub

                fids = Nothing
                k = 0
                For Each oRow In oDs.Tables(0).Rows
                    ' A real layer number is the paper id times 100000 plus the fno, for example
                    ' paper 3 and fno 1 give 300001. AreaCPT3D builds layer numbers the same way.
                    Real_fno = Arr * 100000 + CInt(oRow("fno"))
                    CadObj.GetAllObjs(Real_fno, fids)
                    If fids Is Nothing Then
                        Continue For
                    Else
                        ' All axis objects are drawn without per-object class filtering.
                        For j = 0 To fids.Length - 1
                            curObj.CPTView(Real_fno, fids(j))
                        Next
                    End If
                Next
                oDs.Dispose()
                oDs = Nothing

            End If
        Next
        ' Leaves layerData empty so the next GetLayerData call starts clean.
        layerData.Clear()
    End Sub
#End Region

#Region "私有方法"
    ''' <summary>
    ''' Resolves the object's class name and reports whether it is selected in ClassName. MFno 1 and
    ''' 403 map to fixed names. Otherwise a negative record type is looked up by its absolute value
    ''' as a public id, and a non-negative type by class id.
    ''' </summary>
    Private Function IsView(ByVal fno As Integer, ByVal fid As Integer, ByVal MFno As Integer) As Boolean
        Dim recer As New CadLib.GraphyRec
        Dim curClassName As String

        CadObj.GetRecByfid(fno, fid, recer)
        curClassName = ""
        If MFno = 1 Then
            curClassName = "轴网"
        ElseIf MFno = 403 Then
            curClassName = "板洞"
        Else
            If recer.type < 0 Then
                curClassName = DBOperationClass.GetClassNameByPubid(Math.Abs(recer.type))
            Else
                curClassName = DBOperationClass.GetClassName(recer.type)
            End If
        End If

        ' A Nothing or empty selection hides every object.
        If ClassName Is Nothing OrElse ClassName.Count = 0 Then
            Return False
        End If
        If ClassName.Contains(curClassName) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' True only when Fid occurs in ReShowFids; the first match ends the scan.
    ''' </summary>
    Private Function IsReDarw(ByVal Fid As Integer) As Boolean
        Dim R As Integer = 0
        For Each R In ReShowFids
            If R = Fid Then
                Return True
            End If
        Next

        Return False
    End Function
#End Region

#Region "区域3D"
    ''' <summary>
    ''' Draws a selection given as parallel fno and fid arrays, then renders. Invalid or mismatched
    ''' input only renders the scene.
    ''' </summary>
    Public Sub AreaCPT3D(ByVal fnos() As Integer, ByVal fids() As Integer, ByVal floornum As Integer)
        Dim fnofids As Collection = New Collection

        If Not GetOnlyFno(fnos, fids, fnofids) Then
            Cad3D.Render()
            Exit Sub
        End If
        If fnofids.Count = 0 Then Exit Sub
        Dim pId As Integer = 0
        Dim Marp As MarqueeProgressClass
        Dim lrec As CadLib.GraphyRec = New CadLib.GraphyRec
        Dim sClassname As String = ""

        ' The progress marquee is ended in Finally even if drawing throws; in that case the final
        ' render is not reached.
        Marp = New MarqueeProgressClass

        Try
            Marp.StartProgress("正在生成")
            Dim sclasstypename As String
            Dim graObj As BaseGraphy
            Dim j As Integer, payarr As Integer, payfid As Integer
            Dim fno As Integer
            For j = 1 To fnofids.Count
                ' Each entry is "fno,fid", split at the comma; for example "300105,42" gives layer
                ' 300105 and fid 42.
                sClassname = CStr(fnofids(j))
                payfid = CInt(sClassname.Substring(sClassname.IndexOf(",") + 1))
                payarr = CInt(sClassname.Substring(0, sClassname.IndexOf(",")))
                CadObj.GetRecByfid(payarr, payfid, lrec)
                ' For negative record types the paper id comes from the layer number divided by
                ' 100000 and converted to Integer, so 300105 gives 3. Otherwise it is looked up
                ' from the record type.
                If lrec.type < 0 Then
                    If payarr < 0 Then
                        pId = payarr / 100000
                    Else
                        pId = payarr / 100000
                    End If
                Else
                    pId = DBOperationClass.GetPaperId(lrec.type)
                End If

                graObj = Nothing
                fno = 0
                sclasstypename = ""
                If lrec.type < 0 Then
                    sclasstypename = DBOperationClass.GetClassTypeNameBypubId(0 - lrec.type)
                Else
                    sclasstypename = DBOperationClass.GetClassTypeName(lrec.type)
                End If

                ' Maps the class type name to a component's fno and drawing class. The grouped
                ' types for boards and stairs, foundations, and miscellaneous items need the finer
                ' class name to choose one.
                Select Case sclasstypename
                    Case "轴网"
                        fno = AxesClass.MFNO
                        graObj = New AxesClass
                    Case "柱"
                        fno = PoleClass.MFno
                        graObj = New PoleClass
                    Case "墙,栏板(杆)"
                        fno = WallClass.MFno
                        graObj = New WallClass
                    Case "梁"
                        fno = GriderClass.MFno
                        graObj = New GriderClass
                    Case "板,楼梯"
                        sClassname = If(lrec.type < 0, DBOperationClass.GetClassNameByPubid(Math.Abs(lrec.type)), DBOperationClass.GetClassName(lrec.type))
                        ' A board-or-stair class named neither "平板" nor "楼梯" leaves graObj
                        ' Nothing, and that entry is skipped below.
                        If sClassname = "平板" Then
                            fno = BoardClass.MFno
                            graObj = New BoardClass
                        End If
                        If sClassname = "楼梯" Then
                            fno = StairClass.MFno
                            graObj = New StairClass
                        End If
                    Case "门窗洞"
                        fno = DoorWindowClass.MFno
                        graObj = New DoorWindowClass
                    Case "圈,反,过梁"
                        fno = QFGGirderClass.MFno
                        graObj = New QFGGirderClass
                    Case "装饰"
                        fno = decorateClass.MFno
                        graObj = New decorateClass
                    Case "基础"
                        sClassname = If(lrec.type < 0, DBOperationClass.GetClassNameByPubid(Math.Abs(lrec.type)), DBOperationClass.GetClassName(lrec.type))
                        If sClassname = "条形基础(桩承台)" Then
                            fno = TTJClass.MFno
                            graObj = New TTJClass
                        ElseIf sClassname = "独立基础(桩承台)" Then
                            fno = DLCTClass.MFno
                            graObj = New DLCTClass
                        ElseIf sClassname = "满堂基础(桩承台)" Then
                            fno = MTJClass.MFno
                            graObj = New MTJClass
                        ElseIf sClassname = "基础梁" Then
                            fno = JCLClass.MFno
                            graObj = New JCLClass
                        ElseIf sClassname = "上口防水" Then
                            fno = SKFSClass.MFno
                            graObj = New SKFSClass
                        ElseIf sClassname = "侧壁防水" Then
                            fno = CBFSClass.MFno
                            graObj = New CBFSClass
                        ElseIf sClassname = "底板防水" Then
                            fno = DBFSClass.MFno
                            graObj = New DBFSClass
                        ElseIf sClassname = "底板后浇带" Then
                            fno = DBHJDClass.MFno
                            graObj = New DBHJDClass
                        ElseIf sClassname = "集水井" Then
                            fno = JSJClass.MFno
                            graObj = New JSJClass
                        ElseIf sClassname = "基坑开挖" Then
                            fno = JkkwClass.MFno
                            graObj = New JkkwClass
                        End If
                    Case "墙体保温"
                        fno = BaoWenClass.MFno
                        graObj = New BaoWenClass
                    Case "杂项"
                        sClassname = If(lrec.type < 0, DBOperationClass.GetClassNameByPubid(Math.Abs(lrec.type)), DBOperationClass.GetClassName(lrec.type))
                        If sClassname = "外墙脚手架" Then
                            fno = WQJSJClass.MFno
                            graObj = New WQJSJClass
                        ElseIf sClassname = "建筑面积" Then
                            fno = JZMJClass.MFno
                            graObj = New JZMJClass
                        ElseIf sClassname = "平整场地" Then
                            fno = PZCDClass.MFno
                            graObj = New PZCDClass
                        ElseIf sClassname = "梁板墙后浇带" Then
                            fno = LBQHJDClass.MFno
                            graObj = New LBQHJDClass
                        ElseIf sClassname = "空调板" Then
                            fno = KtbClass.MFno
                            graObj = New KtbClass
                        ElseIf sClassname = "腰线" Then
                            fno = YXClass.MFno
                            graObj = New YXClass
                        Else
                            Continue For
                        End If
                    Case Else
                        ' An unmatched type is drawn only when its layer's fno is 403. It is drawn
                        ' as BoardWDClass on the original layer number, not a rebuilt one, and
                        ' Continue skips the shared drawing step.
                        Dim sfno As Integer = LayerObjectClass.GetFNO(payarr)
                        If sfno = 403 Then
                            fno = BoardWDClass.MFno
                            graObj = New BoardWDClass
                            If graObj Is Nothing Then
                                Continue For
                            End If
                            graObj.floorNum = floornum
                            graObj.floorHeight = GetfloorBG(floornum)
                            graObj.curfloorHeight = PaperClass.GetFloorHeight(floornum)
                            graObj.CPTView(payarr, payfid)
                        End If

                        Continue For
                End Select

                If graObj Is Nothing Then
                    Continue For
                Else
                    graObj.floorNum = floornum
                    graObj.floorHeight = GetfloorBG(floornum)
                    graObj.curfloorHeight = PaperClass.GetFloorHeight(floornum)
                    ' The layer is rebuilt from paper id and component fno, so pId 3 and fno 105
                    ' give 300105.
                    graObj.CPTView(pId * 100000 + fno, payfid)
                End If
            Next
        Finally
            Marp.EndProgress()
        End Try
        Cad3D.Render()
    End Sub

    ''' <summary>
    ''' Fills col with "fno,fid" strings keyed by the fid text and returns False for Nothing, empty
    ''' or different-length arrays. Keying on fid alone means that when two entries share a fid,
    ''' only the first one added is kept.
    ''' </summary>
    Private Function GetOnlyFno(ByVal fnos() As Integer, ByVal fids() As Integer, ByVal col As Collection) As Boolean
        Dim Cs() As Integer = Nothing
        Dim Fids2() As Integer = Nothing
        Dim i As Integer, j As Integer
        If fnos Is Nothing OrElse fnos.Length = 0 OrElse fids Is Nothing OrElse fids.Length = 0 Then Return False
        If fids.Length <> fnos.Length Then Return False
        col.Clear()
        For i = 0 To fnos.Length - 1
            ' Entries on layers whose fno is 501, 502 or 503 are held back and added after all
            ' others. For a shared fid, the entry from another layer therefore wins.
            If LayerObjectClass.GetFNO(fnos(i)) = 501 OrElse LayerObjectClass.GetFNO(fnos(i)) = 502 OrElse LayerObjectClass.GetFNO(fnos(i)) = 503 Then
                If Cs Is Nothing Then
                    ReDim Cs(0)
                Else
                    ' Each held-back entry grows both arrays by one, keeping Cs and Fids2
                    ' index-aligned.
                    ReDim Preserve Cs(Cs.Length)
                End If
                Cs(Cs.Length - 1) = fnos(i)
                If Fids2 Is Nothing Then
                    ReDim Fids2(0)
                Else
                    ReDim Preserve Fids2(Fids2.Length)
                End If
                Fids2(Fids2.Length - 1) = fids(i)
            Else
                If Not col.Contains(CStr(fids(i))) Then
                    col.Add(CStr(fnos(i)) & "," & CStr(fids(i)), CStr(fids(i)))
                End If
            End If
        Next
        If Not Cs Is Nothing AndAlso Cs.Length <> 0 Then
            For j = 0 To Cs.Length - 1
                If Not col.Contains(CStr(Fids2(j))) Then
                    col.Add(CStr(Cs(j)) & "," & CStr(Fids2(j)), CStr(Fids2(j)))
                End If
            Next
        End If
        Return True
    End Function
#End Region

End Class
