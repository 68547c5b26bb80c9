' Turns rebar annotations drawn on a custom tool element's views into 3D rebar curves and hands
' each bar, with its length breakdown and mark, to CalcCxRebar. Calc walks the shown views. A
' LimbCustomTool per view yields GetListCJ entries, each built into one bar around an axis from
' GetZxCurve and GetRangeView, and GetListGJ entries, which Arrangement repeats along such an
' axis. The repeating paths either re-cut the element at every step and read the matching shape
' from that new section, or close a four-sided loop for 立筋. Cut views reach model space through
' OfPoint; plan views place points at a chosen height.
Imports CadLib
Imports CxGeometryLib
Imports CXSolidClass
Imports GraphicsMathLib
Imports RebarEngine
Imports RebarEngine.Calculate
Imports RebarEngine.CxTool
Imports RebarFunc
Imports RevitTranCxSolid

''' <summary>
''' Me.GetCostomJssValue, Me.CalcCxRebar and Me.AdjustCurvesSkinLength are called but not declared
''' in this class, so they are inherited from BaseGraphy. The helpers below share the bhc field,
''' which Calc sets for each view before any of them run.
''' </summary>
Public Class NewRebarToolClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Integer copied from CBase.Bhc at the start of every view in Calc. GetZxCurve uses it as qbjl
    ''' when the rebar's qbjl text is exactly 保护层默认值. Every LimbCustomTool constructed in this class
    ''' receives it, so the helpers rely on Calc having set it first.
    ''' </summary>
    Public bhc As Integer

    ''' <summary>
    ''' Calc overwrites this with each view's LimbCustomTool.pDqFidObjArray, so after Calc returns
    ''' it holds the array from the last view processed.
    ''' </summary>
    Dim mpDqFidObjArray As MxDrawFunction.DqFidObjArray

    ''' <summary>
    ''' For each view, first builds one bar for each GetListCJ entry, then passes each GetListGJ
    ''' entry to Arrangement. The axis numbering for the first group (listlen, zsid) and the
    ''' name-to-length map for the second (by2DBar) restart with every view, so the numbers inside
    ''' marks count within one view.
    ''' </summary>
    Public Overrides Sub Calc()
        Dim tDoc As New CustomToolDocument
        ' InitAllData loads the views and their annotation data from CBase; Views is read only
        ' after this call.
        tDoc.InitAllData(CBase)

        Dim pViews = tDoc.Views.GetShowViews
        For Each pView In pViews
            Dim IsCutView As Boolean
            Dim vName As String = pView.Name
            ' The view's concrete type decides the whole later path: CutView items are mapped with
            ' OfPoint and get axes from the solid's faces, while PlaneView items use the view
            ' levels. A view of neither type keeps IsCutView False and is later converted to
            ' PlaneView.
            If TypeOf pView Is CutView Then
                IsCutView = True
                vName = DirectCast(pView, CutView).Name
            ElseIf TypeOf pView Is PlaneView Then
                IsCutView = False
                vName = DirectCast(pView, PlaneView).Name
            End If
            ' Set here, before any helper that reads bhc is called for this view.
            bhc = CBase.Bhc

            ' Parses the view's ListLineObjpm, together with the view Id and bhc, into the two
            ' annotation lists read below.
            Dim tLimbCustom As New MxDrawFunction.LimbCustomTool(pView.Id, bhc, pView.ListLineObjpm)
            mpDqFidObjArray = tLimbCustom.pDqFidObjArray

            Dim listCJ = tLimbCustom.GetListCJ()
            Dim listGJ = tLimbCustom.GetListGJ()
            '3d图的层ID
            Dim zsid As Integer = 0
            ' zsid and listlen persist over all GetListCJ entries of this view. Getzs_C raises
            ' zsid only when a rounded axis length has not been seen before, so axis lengths 1200,
            ' 1500, 1200 give marks numbered 1, 2, 2: a repeated length reuses the latest number,
            ' not the one first given to that length.
            Dim listlen As New List(Of Double)


            '处理层筋
            For Each pCj In listCJ
                ' Fresh per entry: mJssMapData is the lookup state passed to every
                ' GetCostomJssValue call for this bar, and ZxCurve, qbjl, strDjCd and dblLapValue
                ' are filled by the ByRef helpers below.
                Dim mJssMapData As New JssMapData(False)
                Dim allListCurve = New List(Of CxCurve)
                Dim listCurve_3D As New List(Of CxCurve)
                Dim ZxCurve As CxCurve = Nothing
                Dim strDjCd As String = ""
                Dim dblLapValue As Double = 0
                Dim qbjl As Double = 0
                '弯钩数据
                Dim sHook As String
                Dim eHook As String
                Dim jsj As String
                Dim gszj As String
                Dim ptXYZ As CxXYZ
                Dim qdyscd As Double
                Dim zdyscd As Double
                '钢筋坐标系方向
                Dim nomal As Double = 0
                Dim mGJxxData As CxToolRebar
                ' Cut views map the entry's 2D origin through the view transform. Plan views keep
                ' X and Y and sit midway between the levels, e.g. BottonLevel 0 and TopLevel 3000
                ' give Z 1500.
                If IsCutView Then
                    Dim CutView As CutView = pView
                    ptXYZ = Me.OfPoint(CutView, pCj.oPt)
                    ' Only the Y component of the cut plane's normal is kept; GetSoildZxCurve
                    ' later receives it rounded by CShort.
                    nomal = CutView.CxPlane.Normal.Y
                Else
                    Dim planeView As PlaneView = pView
                    ptXYZ = New CxXYZ(pCj.oPt.X, pCj.oPt.Y, (planeView.TopLevel + planeView.BottonLevel) / 2)
                End If
                mGJxxData = pCj.DbGjxx
                ' Fills ZxCurve and qbjl; ZxCurve must be set here because its endpoints are
                ' compared on the next line.
                Me.GetZxCurve(mGJxxData, pView, IsCutView, ptXYZ, ZxCurve, qbjl)
                ' A zero-length axis yields no bar, and nothing for this entry reaches numbering
                ' or CalcCxRebar.
                If ZxCurve.Starxyz = ZxCurve.Endxyz Then
                    Continue For
                End If
                ' CShort rounds to the nearest integer, so a normal Y of 0.98 becomes 1 and 0.3
                ' becomes 0. Only 1 and -1 let GetSoildZxCurve reorient the axis; any other value
                ' returns it unchanged.
                ZxCurve = Me.GetSoildZxCurve(ZxCurve, CShort(nomal))
                ' Replaces the axis with one bounded by the rebar's RangeView when that text is
                ' not 无; see GetRangeView for both view kinds.
                Me.GetRangeView(tDoc, mGJxxData, ptXYZ, ZxCurve, qbjl, IsCutView)
                ' For the literal 沿面的横平竖直 layout, AlongFaceArrange re-reads the same entry in
                ' sections through each axis end and rebuilds ZxCurve between the points found
                ' there.
                If pCj.DbGjxx.bzfx = "沿面的横平竖直" Then
                    Me.AlongFaceArrange(pCj, pView, ZxCurve, IsCutView, qbjl)
                End If
                allListCurve.Add(ZxCurve)
                sHook = pCj.DbGjxx.sHook
                eHook = pCj.DbGjxx.eHook

                jsj = ""
                gszj = ""
                ' Reads LB into strDjCd and ZJ into dblLapValue from gjxx; both are then passed
                ' wherever the other methods take lb and zj.
                AnalysisGjxx(pCj, strDjCd, dblLapValue)
                '处理搭接区
                GetExpendData(mGJxxData, allListCurve, jsj, gszj)
                '合并同一个方向的线段
                allListCurve = CxSolidMath.MergeSameCurve(allListCurve, 20)
                ' listCurve_3D is a separate list, so the slot replacement below does not alter
                ' allListCurve, which still goes to GetRebarData.
                For Each item In allListCurve
                    listCurve_3D.Add(item)
                Next
                '处理弯曲点不为空的情况
                If pCj.DbGjxx.qdwzcd = "" Then
                    pCj.DbGjxx.qdwzcd = "无"
                End If
                If pCj.DbGjxx.zdwzcd = "" Then
                    pCj.DbGjxx.zdwzcd = "无"
                End If

                '弯钩数据赋值,09/08
                If allListCurve.Count > 1 AndAlso Me.GetCostomJssValue(pCj.DbGjxx.qdwzcd, strDjCd, dblLapValue, mJssMapData).Value > 0 Then
                    listCurve_3D(1) = ZxCurve
                ElseIf allListCurve.Count > 1 AndAlso Me.GetCostomJssValue(pCj.DbGjxx.zdwzcd, strDjCd, dblLapValue, mJssMapData).Value > 0 Then
                    listCurve_3D(0) = ZxCurve
                Else
                    listCurve_3D(0) = ZxCurve
                End If
                '弯曲点的
                qdyscd = Me.GetCostomJssValue(pCj.DbGjxx.qdyscd, strDjCd, dblLapValue, mJssMapData).Value
                zdyscd = Me.GetCostomJssValue(pCj.DbGjxx.zdyscd, strDjCd, dblLapValue, mJssMapData).Value
                ' GetHookdata rewrites pCj.DbGjxx.qdwzcd and zdwzcd to their evaluated values or
                ' 无, and builds jsj and gszj from listCurve_3D.
                Me.GetHookdata(mGJxxData, sHook, eHook, pCj.DbGjxx.bzfs, dblLapValue, strDjCd, listCurve_3D, jsj, gszj, 0, qdyscd, zdyscd)
                Dim CxRebarData As CxRebarDataClass = Nothing
                ' The skin-length adjustment runs after the hook strings were built, so jsj lists
                ' lengths from before the adjustment.
                allListCurve = AdjustCurvesSkinLength(allListCurve, False, strDjCd, dblLapValue)
                ' No normal is given for these bars.
                Me.GetRebarData(mGJxxData, allListCurve, sHook, eHook, CxRebarData, Nothing)

                ' Numbering uses the axis length, not the total bar length, so two bars with equal
                ' axes share a number even when their extensions differ.
                Me.Getzs_C(ZxCurve, listlen, zsid)
                Dim RebarTableName1 = CadLib.CxDataCommandWord.CAB2_CXGJtable
                ' Mark text is the view name, rebar name and number joined by semicolons, with -R
                ' appended, e.g. V1;N2;3-R for the third distinct axis length in view V1.
                Dim mark As String = vName & ";" & pCj.DbGjxx.Name & ";" & zsid.ToString & "-R"
                ' The trailing empty strings and zeros are the same constants for every bar built
                ' in this class.
                Me.CalcCxRebar(CBase, CxRebarData, CBase.ClassName, pCj.DbGjxx.djfs, CBase.ClassName, RebarTableName1, pCj.DbGjxx.gjxx, dblLapValue, strDjCd,
                                   mark, jsj, gszj, "", 0, 0, 0, 0, "")
            Next

            ' jsid goes to Arrangement by value, so it stays 1 here; the number written into marks
            ' is the one Getzs_R assigns inside the callee.
            Dim jsid = 1
            ' Shared by every GetListGJ entry in this view: each rebar name maps to a dictionary
            ' from rounded total bar length to its sequence number, filled by Getzs_R.
            Dim by2DBar = New Dictionary(Of String, Dictionary(Of Integer, Integer))
            For Each pGj In listGJ
                Dim obj As UnionBlock = pGj.obj
                ' Entries without a drawn block have no geometry to read and produce no bar.
                If IsNothing(obj) Then Continue For

                Dim tZxCurve33 As CxCurve = Nothing
                Dim tStartPt As CxXYZ = Nothing
                Dim tEndPt As CxXYZ = Nothing
                Dim qbjl As Double = 0
                Dim jj As Double
                Dim SPJS As Integer
                If IsCutView Then
                    Dim CutView As CutView = pView
                    ' Only data(1), the first block of the union, fixes the reference points. A
                    ' polyline gives start and end from its first two vertices; an arc or ellipse
                    ' gives only a start at the centre of its bounding rectangle and leaves tEndPt
                    ' Nothing.
                    If (TypeOf obj.data(1) Is PolyLineBlock) Then
                        tStartPt = Me.OfPoint(CutView, (DirectCast(obj.data(1), PolyLineBlock)).ps(0))
                        tEndPt = Me.OfPoint(CutView, (DirectCast(obj.data(1), PolyLineBlock)).ps(1))
                    ElseIf (TypeOf obj.data(1) Is ArcBlock) Then
                        Dim origpt As PointDouble = ComponentMath.GetOriginPtByMbr(DirectCast(obj.data(1), ArcBlock).DblMbr)
                        tStartPt = Me.OfPoint(CutView, origpt)
                    ElseIf (TypeOf obj.data(1) Is EllipseBlock) Then
                        Dim origpt As PointDouble = ComponentMath.GetOriginPtByMbr(DirectCast(obj.data(1), EllipseBlock).DblMbr)
                        tStartPt = Me.OfPoint(CutView, origpt)
                    End If
                Else
                    Dim PlaneView As PlaneView = pView
                    ' Plan views place both points at the view's mid-height, as for the first
                    ' list.
                    If (TypeOf obj.data(1) Is PolyLineBlock) Then
                        Dim tlPtArray = DirectCast(obj.data(1), PolyLineBlock).ps
                        tStartPt = New CxXYZ(tlPtArray(0).X, tlPtArray(0).Y, (PlaneView.TopLevel + PlaneView.BottonLevel) / 2)
                        tEndPt = New CxXYZ(tlPtArray(1).X, tlPtArray(1).Y, (PlaneView.TopLevel + PlaneView.BottonLevel) / 2)
                    ElseIf (TypeOf obj.data(1) Is ArcBlock) Then
                        Dim origpt As PointDouble = ComponentMath.GetOriginPtByMbr(DirectCast(obj.data(1), ArcBlock).DblMbr)
                        tStartPt = New CxXYZ(origpt.X, origpt.Y, (PlaneView.TopLevel + PlaneView.BottonLevel) / 2)
                    ElseIf (TypeOf obj.data(1) Is EllipseBlock) Then
                        Dim origpt As PointDouble = ComponentMath.GetOriginPtByMbr(DirectCast(obj.data(1), EllipseBlock).DblMbr)
                        tStartPt = New CxXYZ(origpt.X, origpt.Y, (PlaneView.TopLevel + PlaneView.BottonLevel) / 2)
                    End If
                End If
                ' The axis runs through tStartPt and may then be bounded by RangeView, exactly as
                ' for the first list.
                Me.GetZxCurve(pGj.DbGjxx, pView, IsCutView, tStartPt, tZxCurve33, qbjl)
                Me.GetRangeView(tDoc, pGj.DbGjxx, tStartPt, tZxCurve33, qbjl, IsCutView)
                ' Axis length converted to Integer with rounding; it is the distance that
                ' AnalysisGjxx divides into a spacing or a count.
                Dim count As Integer = tZxCurve33.CalcDistance
                ' Normalized axis direction, later passed as the normal to GetRebarData and used
                ' by VerticalArrangement to choose which coordinate each bar keeps.
                Dim qjjzx = (tZxCurve33.Endxyz - tZxCurve33.Starxyz).Normalize()
                Dim lb = ""
                Dim zj As Double = 0
                ' Fills lb, zj, the spacing jj and the count SPJS from gjxx and the axis length;
                ' see the DbGjInfo overload for both formats.
                AnalysisGjxx(pGj, lb, zj, jj, SPJS, count)
                Me.Arrangement(pGj, pView, tStartPt, tEndPt, tZxCurve33, qbjl, SPJS, zj, lb, jj, qjjzx, IsCutView, by2DBar, jsid)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Routes one GetListGJ entry by gjlx: 复杂筋 and 异形筋 go to LevelRebarArrangement, 立筋 to
    ''' VerticalRebar, and other types produce nothing. For cut views it also builds zx2Curve, the
    ''' view's trace line Pt1 to Pt2 at Spt.Z translated by the vector from Spt to the axis start;
    ''' LevelRebarArrangement slides this line along the axis to cut each new section.
    ''' </summary>
    Private Sub Arrangement(pGj As DbGjInfo, pView As CxView, Spt As CxXYZ, Ept As CxXYZ, ByRef ZxCurve As CxCurve, qbjl As Double, gs As Integer, zj As Double, lb As String, jj As Double, Normal As CxXYZ,
                            IsCutPlane As Boolean, pDic As Dictionary(Of String, Dictionary(Of Integer, Integer)), reCount As Integer)
        Dim mJssMapData As New JssMapData(False)
        Dim qdyscd As Double = Me.GetCostomJssValue(pGj.DbGjxx.qdyscd, lb, zj, mJssMapData).Value
        Dim zdyscd As Double = Me.GetCostomJssValue(pGj.DbGjxx.zdyscd, lb, zj, mJssMapData).Value
        Dim sAngle = pGj.DbGjxx.sAngle
        Dim eAngle = pGj.DbGjxx.eAngle
        Dim bzfx = ""
        Dim djfs = ""
        Dim tDbGjxxData As CxToolRebar = pGj.DbGjxx
        Dim CxRebarData As CxRebarDataClass = Nothing
        Dim New3DBar = New List(Of List(Of CxCurve))
        Dim ZxxCurve As CutView = Nothing
        Dim zx2Curve As CxCurve = Nothing
        Dim pPlane As PlaneView = Nothing
        Dim pHight = 0.0
        Dim cHight = 0.0
        Dim Tname = ""


        If (IsCutPlane) Then
            ZxxCurve = pView
            Dim tpt1 As PointDouble = ZxxCurve.Pt1
            Dim tpt2 As PointDouble = ZxxCurve.Pt2
            Dim tSpt As New CxXYZ(tpt1.X, tpt1.Y, Spt.Z)
            Dim tEpt As New CxXYZ(tpt2.X, tpt2.Y, Spt.Z)
            Dim ZxxLine As New CxLine(tSpt, tEpt)
            zx2Curve = ZxxLine.Move(Spt, ZxCurve.Starxyz)
            Tname = ZxxCurve.Name
        Else
            ' Plan views: pHight is the view's mid-height and cHight the axis start height.
            pPlane = pView
            pHight = (pPlane.BottonLevel + pPlane.TopLevel) / 2
            cHight = ZxCurve.Starxyz.Z
            Tname = pPlane.Name
        End If

        ' Arguments are matched by position, so cHight here reaches the callee's pHight parameter
        ' and pHight reaches its cHight.
        If pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.复杂筋 OrElse pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
            Me.LevelRebarArrangement(pGj, ZxCurve, IsCutPlane, jj, zj, gs, zx2Curve, pPlane, ZxxCurve, cHight, pHight, Normal, lb, pDic, reCount)
        ElseIf pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.立筋 Then
            ' Tname is the view name used in the mark. The loop's second side runs from Spt to
            ' Ept, which only a polyline first block supplies.
            Me.VerticalRebar(pGj, ZxCurve, Spt, Ept, qbjl, zj, lb, Tname, pDic, reCount)
        End If

    End Sub

    ''' <summary>
    ''' Cuts a new section at each of gs steps along the axis, picks this entry's annotation in it,
    ''' and turns that into one bar per section. A first pass collects the section, the matched
    ''' DbGjInfo and its 3D curves in three parallel lists; a second pass adds end pieces or hook
    ''' arcs, filters short bars, builds length strings and numbers, and emits each bar.
    ''' </summary>
    Private Sub LevelRebarArrangement(pGj As DbGjInfo, ZxCurve As CxCurve, IsCutPlane As Boolean, jj As Double, zj As Double, gs As Integer, spCurve As CxCurve, pPlane As PlaneView,
                                      pCutPalne As CutView, pHight As Double, cHight As Double, Normal As CxXYZ, lb As String,
                                      pDic As Dictionary(Of String, Dictionary(Of Integer, Integer)), reCount As Integer)

        Dim new3DBar = New List(Of List(Of CxCurve))()
        Dim new2DBar = New List(Of List(Of CxCurve))()
        Dim jsrebar = New List(Of DbGjInfo)()
        Dim sHook As String = pGj.DbGjxx.sHook
        Dim eHook As String = pGj.DbGjxx.eHook

        Dim gjlap As Double = 0
        Dim mJssMapData As New JssMapData(False)
        Dim qdyscd As Double = Me.GetCostomJssValue(pGj.DbGjxx.qdyscd, lb, zj, mJssMapData).Value
        Dim zdyscd As Double = Me.GetCostomJssValue(pGj.DbGjxx.zdyscd, lb, zj, mJssMapData).Value
        Dim sAngle = pGj.DbGjxx.sAngle
        Dim eAngle = pGj.DbGjxx.eAngle
        Dim Tname As String = Nothing
        Dim allPdata = New List(Of CutViewData)()
        ' Steps run from 0 to gs - 1, so a gs of 0 or less creates nothing.
        Dim j = gs - 1
        For i = 0 To j
            Dim tCutViewData As CutViewData = Nothing
            Dim listCurve33 = New List(Of CxCurve)()
            Dim listCxLine As New List(Of CxLine)

            Dim tDCJ As Integer
            Dim rebar As DbGjInfo = Nothing
            Dim listpt = New List(Of PointDouble)()
            Dim dictpt = New Dictionary(Of PointDouble, Double)()
            Dim listCxCurve1 = New List(Of CxCurve)()
            Dim xyz As CxXYZ
            Dim zx1Curve As CxCurve
            ' Cut step positions are jj * i along the axis from its start, with the last step
            ' snapped to the axis end. With jj 1000, gs 4 and a 3200 axis the sections sit at 0,
            ' 1000, 2000 and 3200. When gs is 1 the only step is at the end.
            If IsCutPlane Then
                If i = gs - 1 Then
                    xyz = ZxCurve.Endxyz
                Else
                    xyz = ZxCurve.Starxyz.GetExtendXyz(ZxCurve.Endxyz - ZxCurve.Starxyz, jj * i)
                End If
                ' Slides the trace line from the axis start to the step point, giving the line
                ' along which this section is cut.
                zx1Curve = spCurve.Move(ZxCurve.Starxyz, xyz)
                tCutViewData = CxToolClass.GetCutViewData(CBase.CusElement.Elem, zx1Curve.Starxyz, zx1Curve.Endxyz)

                Dim flag1 As Boolean = True
                ' A section is used only when it exists, has annotation data and has the same
                ' total block count as the original view; the CutView overload returns True on
                ' equal counts, hence the Not. The loop below also requires IsSameAreaGraphy2 to
                ' accept every group paired by index.
                If tCutViewData Is Nothing OrElse tCutViewData.ListLineObjpm Is Nothing OrElse Not IsLineObjpmNum(pCutPalne, tCutViewData) Then Continue For
                For x = 0 To pCutPalne.ListLineObjpm.Count - 1
                    Dim flag11 = SameGraphyClass.IsSameAreaGraphy2(pCutPalne.ListLineObjpm(x), tCutViewData.ListLineObjpm(x))
                    If Not flag11 Then
                        flag1 = flag11
                    End If
                Next
                If Not flag1 Then Continue For
                tDCJ = pGj.id

                ' rebar is passed to the constructor together with this entry's id and is read
                ' afterwards as the annotation matched in the new section.
                Dim tMxLimbCustom As New MxDrawFunction.LimbCustomTool(pCutPalne.Id, bhc, tCutViewData.ListLineObjpm, tDCJ, rebar, Nothing, Nothing)
                ' Cut sections take their Z from the section itself, so both heights are cleared
                ' for GetListCurve and GetDrawLen.
                cHight = 0.0
                pHight = 0.0
                Tname = pCutPalne.Name
            Else
                ' Plan step heights are the axis start Z, then jj higher each step, and the axis
                ' end Z for the last. With start 100, jj 200 and gs 4 they are 100, 300, 500 and
                ' the end Z. Here i = 0 is tested first, so a gs of 1 uses the start, unlike the
                ' cut branch.
                If i = 0 Then
                    pHight = ZxCurve.Starxyz.Z
                ElseIf i = gs - 1 Then
                    pHight = ZxCurve.Endxyz.Z
                Else
                    pHight += jj
                End If
                Dim rebarname As String = Nothing
                tCutViewData = CxToolClass.GetPlaneViewData(CBase.CusElement.Elem, pHight, rebarname)
                ' The PlaneView overload returns True when the block counts differ, so this skips
                ' sections whose count differs from the view's.
                If tCutViewData Is Nothing OrElse Me.IsLineObjpmNum(pPlane, tCutViewData) Then Continue For
                tDCJ = pGj.id

                Dim tMxLimbCustom As New MxDrawFunction.LimbCustomTool(pPlane.Id, bhc, tCutViewData.ListLineObjpm, tDCJ, rebar, Nothing, Nothing)

                Tname = pPlane.Name
            End If

            ' Steps without a section or without a matched block are dropped entirely, so the
            ' later indexes count only the kept sections.
            If tCutViewData Is Nothing Then Continue For
            If rebar.obj Is Nothing Then Continue For
            '添加视口位置
            allPdata.Add(tCutViewData)
            ' Converts the matched block into ordered 3D curves and records its 2D points and
            ' point kinds for GetExpandedPoint.
            Me.GetListCurve(rebar, tCutViewData, listCurve33, listpt, dictpt, IsCutPlane, pHight)
            new3DBar.Add(listCurve33)
            ' For 异形筋 an offset outline is also built into listCxCurve1; it goes to new2DBar only
            ' when non-empty.
            If rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
                Me.GetExpandedPoint(tCutViewData, listpt, dictpt, listCxCurve1, IsCutPlane, zj, pHight)
            End If

            jsrebar.Add(rebar)
            If listCxCurve1.Count > 0 Then
                new2DBar.Add(listCxCurve1)
            End If
        Next
        ' For the literal 沿立筋方向均布 layout, the collected bars are aligned to the longest one and
        ' their open ends are trimmed against the solid.
        If pGj.DbGjxx.bzfx = "沿立筋方向均布" Then
            new3DBar = Me.VerticalArrangement(new3DBar, Normal)
        End If
        Dim isArcHook As Boolean
        Dim index As Integer = 0
        ' Second pass: index walks the three parallel lists in step with new3DBar.
        For Each listCxCurve In new3DBar
            isArcHook = False
            Dim listCurve_3D As List(Of CxCurve) = New List(Of CxCurve)()
            Dim allListCxCut As List(Of CxCurve) = New List(Of CxCurve)()
            Dim rebar As DbGjInfo = jsrebar(index)
            Dim listCxLine As New List(Of CxLine)
            Dim pCutViewData As CutViewData = allPdata(index)
            index += 1
            For i = 0 To listCxCurve.Count - 1
                Dim aCurve = listCxCurve(i)
                ' 复杂筋: the first curve gets the start pieces (mode 0), the last the end pieces
                ' (mode 1), and inner curves go through unchanged (mode -1). A single-curve bar
                ' gets both end calls, and GetDrawLen's Contains check keeps the curve from being
                ' added twice.
                If rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.复杂筋 Then
                    If i = 0 Then
                        Me.GetDrawLen(aCurve, pGj, pCutViewData, listCurve_3D, allListCxCut, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, 0, cHight)
                    End If
                    If i = listCxCurve.Count - 1 Then
                        Me.GetDrawLen(aCurve, pGj, pCutViewData, listCurve_3D, allListCxCut, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, 1, cHight)
                    End If
                    If 0 < i AndAlso i < listCxCurve.Count - 1 Then
                        Me.GetDrawLen(aCurve, pGj, pCutViewData, listCurve_3D, allListCxCut, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, -1, cHight)
                    End If
                ElseIf rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
                    ' A closed CxArc, with ends within 0.1, is replaced by two arcs on the same
                    ' circle; every other curve is copied unchanged.
                    If aCurve.Starxyz.CalcDistance(aCurve.Endxyz) < 0.1 AndAlso TypeOf aCurve Is CxArc Then
                        Dim circle = DirectCast(aCurve, CxArc)
                        Dim temJssMapData As New JssMapData(False)
                        ' gjlap is the evaluated DJCD value; it decides the branch below and is
                        ' later appended to the length strings. It is declared outside the loop,
                        ' so a later bar without a closed arc keeps the value from an earlier one.
                        Dim temResult = Me.GetCostomJssValue(rebar.DbGjxx.DJCD, lb, zj, temJssMapData)
                        gjlap = temResult.Value
                        Dim radius = circle.Radius
                        Dim origin = circle.Orig
                        ' When gjlap does not exceed zj, the start vector is rotated by 90 and by
                        ' 180 degrees about the circle's normal. p2 and p3 are those points on the
                        ' circle, p4 and p5 their opposites, and the two arcs are built from these
                        ' four points.
                        If gjlap <= zj Then
                            Dim ahk = 90 - 4 * zj * 180 / (Math.PI * radius)
                            Dim lz90 = CxTransform.RotateTranform(circle.Plane.Normal, origin, 90)
                            Dim lz180 = CxTransform.RotateTranform(circle.Plane.Normal, origin, 180)
                            Dim p1 = aCurve.Starxyz - origin
                            Dim p11 = lz90.TransformVector(p1)
                            Dim p12 = lz180.TransformVector(p1)
                            Dim p2 = origin.GetExtendXyz(p11, radius)
                            Dim p3 = origin.GetExtendXyz(p12, radius)
                            Dim p4 = origin.GetExtendXyz(origin - p2, radius)
                            Dim p5 = origin.GetExtendXyz(origin - p3, radius)
                            Dim hookArc1 = New CxArc(p2, p4, p3)
                            Dim hookArc2 = New CxArc(p4, p2, p5)
                            listCurve_3D.Add(hookArc1)
                            listCurve_3D.Add(hookArc2)
                        Else
                            ' Otherwise the angles come from arc lengths: s * 180 / (pi * r) turns
                            ' a length s into degrees. With r 100, zj 10 and gjlap 30, ahk is 90 -
                            ' 22.92 = 67.08 degrees and lz is 17.19 degrees, so p2 sits at 67.08
                            ' and p3 at 84.27 degrees from the start point.
                            Dim lz = gjlap * 180 / (Math.PI * radius)
                            Dim ahk = 90 - 4 * zj * 180 / (Math.PI * radius)
                            Dim lz90 = CxTransform.RotateTranform(circle.Plane.Normal, origin, ahk)
                            Dim lz180 = CxTransform.RotateTranform(circle.Plane.Normal, origin, ahk + lz)
                            Dim p1 = aCurve.Starxyz - origin
                            Dim p11 = lz90.TransformVector(p1)
                            Dim p12 = lz180.TransformVector(p1)
                            Dim p2 = origin.GetExtendXyz(p11, radius)
                            Dim p3 = origin.GetExtendXyz(p12, radius)
                            Dim p4 = origin.GetExtendXyz(origin - p2, radius)
                            Dim hookArc1 = New CxArc(p2, p4, p3)
                            Dim hookArc2 = New CxArc(p4, p3, p2)

                            listCurve_3D.Add(hookArc1)
                            listCurve_3D.Add(hookArc2)
                        End If
                        ' Marks that this bar has hook arcs, which exempts it from the short-bar
                        ' filter below; the flag is reset at the start of each bar.
                        isArcHook = True
                    Else
                        listCurve_3D.Add(aCurve)
                    End If
                End If
            Next
            new2DBar.Add(allListCxCut)
            ' IsShortRebar drops end curves shorter than 4 * zj and reorders the rest; a bar with
            ' nothing left is skipped and gets no number.
            If Not isArcHook Then
                If Me.IsShortRebar(zj, listCurve_3D) Then
                    Continue For
                End If
            End If

            '弯钩数据赋值.09/08
            Dim CxRebarData As CxRebarDataClass = Nothing
            Dim jsj As String = ""
            Dim gszj As String = ""
            ' 复杂筋 length strings come from allListCxCut, the pieces GetDrawLen collected before
            ' they were moved into place, and the skin-length adjustment follows. Other types use
            ' per-segment lengths from GetSPGJHookData.
            If rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.复杂筋 Then
                Me.GetHookdata(pGj.DbGjxx, sHook, eHook, pGj.DbGjxx.bzfs, zj, lb, allListCxCut, jsj, gszj,
                                          gjlap, qdyscd, zdyscd)
                listCurve_3D = Me.AdjustCurvesSkinLength(listCurve_3D, False, lb, zj)
            Else
                Me.GetSPGJHookData(zj, lb, listCurve_3D, jsj, gszj, gjlap)
            End If


            ' The normal passed in is the axis direction from Calc; GetRebarData may drop or
            ' negate it depending on the type.
            Me.GetRebarData(pGj.DbGjxx, listCurve_3D, sHook, eHook, CxRebarData, Normal)
            ' Getzs_R sets reCount from the bar's rounded total length, shared through pDic by all
            ' entries of the view.
            Me.Getzs_R(pGj, pDic, reCount, listCurve_3D)

            Dim RebarTableName = CadLib.CxDataCommandWord.CAB2_CXGJtable
            Dim mark = Tname & ";" & rebar.DbGjxx.Name & ";" & reCount.ToString & "-R"
            ' CalcCxRebar receives pGj's djfs but the gjxx of the rebar matched in the section.
            Me.CalcCxRebar(CBase, CxRebarData, CBase.ClassName, pGj.DbGjxx.djfs, CBase.ClassName, RebarTableName, rebar.DbGjxx.gjxx, zj, lb, mark, jsj, gszj, "", 0, 0, 0, 0, "")
        Next
    End Sub

    ''' <summary>
    ''' Aligns bars that were collected section by section. Every coordinate except the one picked
    ''' by normal is copied from the longest bar, then each bar's first and last pieces are checked
    ''' against the solid and trimmed where needed.
    ''' </summary>
    Private Function VerticalArrangement(ByVal allListCxCurve As List(Of List(Of CxCurve)), ByVal normal As CxXYZ) As List(Of List(Of CxCurve))
        Dim allListCxCurve2 As List(Of List(Of CxCurve)) = New List(Of List(Of CxCurve))()
        Dim maxListCxCurve As List(Of List(Of CxCurve)) = Me.GetMaxListCxCurve(allListCxCurve)
        allListCxCurve = Me.ReplaceXYZ(allListCxCurve, normal, maxListCxCurve)

        For Each listCxCurve As List(Of CxCurve) In allListCxCurve
            Dim sPt = listCxCurve(0).Starxyz
            Dim ePt = listCxCurve(listCxCurve.Count - 1).Endxyz
            ' Visibility is tested at each open end with a direction vector whose only component
            ' is the absolute X extent of that end piece; the result goes to CutListCxCurve as the
            ' in-solid flag.
            Dim sVisible = CBase.CalSolid.Solid.IsVisible(sPt, False, New CxXYZ(Math.Abs(listCxCurve(0).Endxyz.X - listCxCurve(0).Starxyz.X), 0, 0))
            Dim eVisible = CBase.CalSolid.Solid.IsVisible(ePt, False, New CxXYZ(Math.Abs(listCxCurve(listCxCurve.Count - 1).Endxyz.X - listCxCurve(listCxCurve.Count - 1).Starxyz.X), 0, 0))
            Dim cutlist = Me.CutListCxCurve(sVisible, eVisible, listCxCurve)
            allListCxCurve2.Add(cutlist)
        Next

        Return allListCxCurve2
    End Function
    ''' <summary>
    ''' Keeps every inner piece. The first piece is kept only when sPtIsInSolid is True and the last
    ''' only when ePtIsInSolid is True; otherwise they are rebuilt from the solid intersection.
    ''' </summary>
    Private Function CutListCxCurve(ByVal sPtIsInSolid As Boolean, ByVal ePtIsInSolid As Boolean, ByVal listCxCurve As List(Of CxCurve)) As List(Of CxCurve)
        Dim NewListCxCurve = New List(Of CxCurve)()
        For i = 0 To listCxCurve.Count - 1
            If (i <> 0 OrElse sPtIsInSolid) AndAlso (i <> listCxCurve.Count - 1 OrElse ePtIsInSolid) Then
                NewListCxCurve.Add(listCxCurve(i))
            Else
                ' The intersection must return at least one inside piece, because the first or
                ' last entry of InCurveList is read.
                Dim result As SolidCurveIntersectResult = CBase.CalSolid.Solid.IntersectWithCurve(listCxCurve(i))

                Dim curveList As List(Of CxCurve) = result.InCurveList
                Dim newCurve As CxCurve = Nothing

                ' Check if first curve and adjust intersection accordingly

                If i = 0 Then
                    ' The first piece is stretched to start where the first inside piece starts.
                    ' For a one-piece list this branch wins, so only the start is rebuilt even
                    ' when the end flag is False.
                    newCurve = listCxCurve(i).ExtendCurve(curveList(0).Starxyz, listCxCurve(i).Endxyz)
                ElseIf i = listCxCurve.Count - 1 Then
                    newCurve = listCxCurve(i).ExtendCurve(listCxCurve(i).Starxyz, curveList(curveList.Count - 1).Endxyz)
                End If

                NewListCxCurve.Add(newCurve)
            End If
        Next

        Return NewListCxCurve
    End Function

    ''' <summary>
    ''' Returns a one-element list holding the bar with the largest summed end-to-end length; ties
    ''' keep the earlier bar, and an empty input gives an empty list. Totals 900, 1200, 1200 select
    ''' the second bar.
    ''' </summary>
    Private Function GetMaxListCxCurve(ByVal allListCxCurve As List(Of List(Of CxCurve))) As List(Of List(Of CxCurve))
        Dim maxListCxCurve As List(Of List(Of CxCurve)) = New List(Of List(Of CxCurve))()
        Dim listLengthTotal As List(Of Double) = New List(Of Double)()

        For Each listCxCurve As List(Of CxCurve) In allListCxCurve
            Dim totalLength As Double = 0

            For Each cxCurve As CxCurve In listCxCurve
                Dim a As Double = cxCurve.Starxyz.X - cxCurve.Endxyz.X
                Dim b As Double = cxCurve.Starxyz.Y - cxCurve.Endxyz.Y
                Dim c As Double = cxCurve.Starxyz.Z - cxCurve.Endxyz.Z
                ' Chord length from the endpoints, so an arc counts as its straight span.
                Dim length As Double = Math.Sqrt(a * a + b * b + c * c)
                totalLength += length
            Next

            ' The first bar seeds the maximum; the comparison below replaces it only when a later
            ' total is strictly larger.
            If maxListCxCurve.Count = 0 Then
                maxListCxCurve.Add(listCxCurve)
                listLengthTotal.Add(totalLength)
            End If

            If listLengthTotal(0) < totalLength Then
                listLengthTotal(0) = totalLength
                maxListCxCurve(0) = listCxCurve
            End If
        Next

        Return maxListCxCurve
    End Function

    ''' <summary>
    ''' Rebuilds every curve as a straight line that keeps its own coordinate along the first
    ''' non-zero axis of normal and takes the other two from the curve at the same index in the
    ''' longest bar. No bar may have more curves than the longest, since index n is read from it.
    ''' </summary>
    Private Function ReplaceXYZ(ByVal allListCxCurve As List(Of List(Of CxCurve)), ByVal normal As CxXYZ, ByVal maxListCxCurve As List(Of List(Of CxCurve))) As List(Of List(Of CxCurve))
        Dim allListCxCurve2 As List(Of List(Of CxCurve)) = New List(Of List(Of CxCurve))()

        For Each listCxCurve As List(Of CxCurve) In allListCxCurve
            Dim n As Integer = 0
            Dim listCxCurve2 As List(Of CxCurve) = New List(Of CxCurve)()

            For Each cxCurve As CxCurve In listCxCurve
                Dim cxXYZ1 As CxXYZ = Nothing
                Dim cxXYZ2 As CxXYZ = Nothing

                ' With normal (0, 1, 0), a start (10, 250, 30) and the longest bar's start (12,
                ' 400, 35) give (12, 250, 35). A zero normal leaves both points Nothing.
                If normal.X <> 0 Then
                    cxXYZ1 = New CxXYZ(cxCurve.Starxyz.X, maxListCxCurve(0)(n).Starxyz.Y, maxListCxCurve(0)(n).Starxyz.Z)
                    cxXYZ2 = New CxXYZ(cxCurve.Endxyz.X, maxListCxCurve(0)(n).Endxyz.Y, maxListCxCurve(0)(n).Endxyz.Z)
                ElseIf normal.Y <> 0 Then
                    cxXYZ1 = New CxXYZ(maxListCxCurve(0)(n).Starxyz.X, cxCurve.Starxyz.Y, maxListCxCurve(0)(n).Starxyz.Z)
                    cxXYZ2 = New CxXYZ(maxListCxCurve(0)(n).Endxyz.X, cxCurve.Endxyz.Y, maxListCxCurve(0)(n).Endxyz.Z)
                ElseIf normal.Z <> 0 Then
                    cxXYZ1 = New CxXYZ(maxListCxCurve(0)(n).Starxyz.X, maxListCxCurve(0)(n).Starxyz.Y, cxCurve.Starxyz.Z)
                    cxXYZ2 = New CxXYZ(maxListCxCurve(0)(n).Endxyz.X, maxListCxCurve(0)(n).Endxyz.Y, cxCurve.Endxyz.Z)
                End If

                Dim cxLine As CxLine = New CxLine(cxXYZ1, cxXYZ2)
                listCxCurve2.Add(cxLine)
                n += 1
            Next

            allListCxCurve2.Add(listCxCurve2)
        Next

        Return allListCxCurve2
    End Function

    ''' <summary>
    ''' Builds a 立筋 as a closed rectangle whose one side is the axis and whose other side is the Spt
    ''' to Ept vector. The axis is first trimmed to the solid, then four lines are assembled, and
    ''' the result goes through the same hook string, skin-length, rebar-data, numbering and
    ''' CalcCxRebar steps as the other bars.
    ''' </summary>
    Private Sub VerticalRebar(ByVal pGj As DbGjInfo, ByVal ZxCurve As CxCurve, ByVal Spt As CxXYZ, ByVal Ept As CxXYZ, ByVal qbjl As Double, ByVal zj As Double, ByVal lb As String, ByVal name As String,
                              ByVal pDic As Dictionary(Of String, Dictionary(Of Integer, Integer)), ByVal reCount As Integer)
        Dim listCurve As List(Of CxCurve) = New List(Of CxCurve)()
        Dim qdwzcd As String = ""
        Dim zdwzcd As String = ""
        Dim sHook As String = pGj.DbGjxx.sHook
        Dim eHook As String = pGj.DbGjxx.eHook
        Dim CxRebarData As CxRebarDataClass = Nothing
        ' With exactly two solid hits the axis becomes the span between them shortened by qbjl at
        ' both ends, e.g. hits at 0 and 3000 with qbjl 25 give 25 to 2975; any other hit count
        ' keeps the axis.
        Dim listxyz As List(Of CxXYZ) = CBase.CalSolid.Solid.Intersect(ZxCurve, False)
        If listxyz.Count = 2 Then
            Dim d1 As CxXYZ = listxyz(0).GetExtendXyz(listxyz(1) - listxyz(0), qbjl)
            Dim d2 As CxXYZ = listxyz(1).GetExtendXyz(listxyz(0) - listxyz(1), qbjl)
            ZxCurve = New CxLine(d1, d2)
        End If

        ' With axis A to B and side vector v = Ept - Spt, the pieces are A to A+v, A+v to B+v, B+v
        ' to B and B to A, a closed loop in that order.
        Dim LoopZxCurve = New CxLine(Spt, Ept)
        Dim ZxXCurve As CxCurve = LoopZxCurve.Move(Spt, ZxCurve.Starxyz)
        Dim zxx1 = ZxXCurve
        Dim zx2Curve = ZxXCurve.Move(ZxCurve.Starxyz, ZxCurve.Endxyz)
        zx2Curve = zx2Curve.Reversed()
        Dim zx1curve = ZxCurve.Reversed()
        Dim zxy1 = ZxCurve.Move(ZxXCurve.Starxyz, ZxXCurve.Endxyz)
        listCurve.Add(zxx1)
        listCurve.Add(zxy1)
        listCurve.Add(zx2Curve)
        listCurve.Add(zx1curve)
        Dim Loop1 As CxCurveLoop = CxCurveLoop.CreateByListCurve(listCurve)
        ' No extension lengths or lap value are given. The two strings returned are named qdwzcd
        ' and zdwzcd here but hold GetHookdata's jsj and gszj.
        Me.GetHookdata(pGj.DbGjxx, sHook, eHook, pGj.DbGjxx.bzfs, zj, lb, listCurve, qdwzcd, zdwzcd, 0, 0, 0)
        ' Adjusted after the strings were built, so they report the unadjusted lengths.
        listCurve = Me.AdjustCurvesSkinLength(listCurve, False, lb, zj)
        Me.GetRebarData(pGj.DbGjxx, listCurve, sHook, eHook, CxRebarData, Nothing)
        Me.Getzs_R(pGj, pDic, reCount, listCurve)
        Dim TableName33 = CadLib.CxDataCommandWord.CAB2_CXGJtable
        Dim mark3 = name & ";" & pGj.DbGjxx.Name & ";" & reCount.ToString & "-R"
        Me.CalcCxRebar(CBase, CxRebarData, CBase.ClassName, pGj.DbGjxx.djfs, CBase.ClassName, TableName33, pGj.DbGjxx.gjxx, zj, lb, mark3, qdwzcd, zdwzcd, "", 0, 0, 0, 0, "")
    End Sub

    ''' <summary>
    ''' Orients a line by comparing the squared distances of its ends from the origin, with the side
    ''' chosen by the Y of its start. For code 1 a start with Y &gt; 0 that is no farther than the
    ''' end, or a start with Y &lt; 0 that is at least as far, causes a swap; code -1 uses the
    ''' opposite sides. Start (0, 100, 0) and end (0, 300, 0) with code 1 swap, giving start (0,
    ''' 300, 0). A start Y of 0 or any other code keeps the input.
    ''' </summary>
    Private Function GetSoildZxCurve(ByVal zxCurve As CxCurve, code As Short) As CxCurve
        Dim strVal As Double = zxCurve.Starxyz.X * zxCurve.Starxyz.X + zxCurve.Starxyz.Y * zxCurve.Starxyz.Y + zxCurve.Starxyz.Z * zxCurve.Starxyz.Z
        Dim endVal As Double = zxCurve.Endxyz.X * zxCurve.Endxyz.X + zxCurve.Endxyz.Y * zxCurve.Endxyz.Y + zxCurve.Endxyz.Z * zxCurve.Endxyz.Z
        If code = 1 Then
            If zxCurve.Starxyz.Y > 0 Then
                If strVal <= endVal Then
                    zxCurve = New CxLine(zxCurve.Endxyz, zxCurve.Starxyz)
                End If
            ElseIf zxCurve.Starxyz.Y < 0 AndAlso strVal >= endVal Then
                zxCurve = New CxLine(zxCurve.Endxyz, zxCurve.Starxyz)
            End If
        ElseIf code = -1 Then '方向
            If zxCurve.Starxyz.Y < 0 Then
                If strVal <= endVal Then
                    zxCurve = New CxLine(zxCurve.Endxyz, zxCurve.Starxyz)
                End If
            ElseIf zxCurve.Starxyz.Y > 0 AndAlso strVal >= endVal Then
                zxCurve = New CxLine(zxCurve.Endxyz, zxCurve.Starxyz)
            End If
        End If

        Return zxCurve
    End Function
    ''' <summary>
    ''' Wraps the pieces in a CxCurveLoop and extends it at both ends from four fields, each
    ''' evaluated with GetCostomJssValue using the rebar's LB and ZJ; blank fields and non-positive
    ''' values add nothing. The direction is taken once from the original loop, so angled pieces do
    ''' not change the direction used for the straight ones.
    ''' </summary>
    Private Sub GetExpendData(pCxToolRebar As CxToolRebar, ByRef listCxCurve As List(Of CxCurve), ByRef jss As String, ByRef gszj As String)
        Dim zxCurveLoop = CxCurveLoop.CreateByListCurve(listCxCurve)
        Dim zxNorVect = (zxCurveLoop.Endxyz - zxCurveLoop.Starxyz).Normalize
        Dim gjmc = pCxToolRebar.RebarInfo.LB
        Dim gjzj = pCxToolRebar.RebarInfo.ZJ
        Dim mJssMapData As New JssMapData(False)
        ' Straight start extension backwards along the axis: axis (0, 0, 0) to (0, 0, 1000) with a
        ' value of 200 gets a piece from (0, 0, -200) to (0, 0, 0).
        If Not String.IsNullOrWhiteSpace(pCxToolRebar.qdyscd) Then
            Dim sJressult As JssResult = GetCostomJssValue(pCxToolRebar.qdyscd, gjmc, gjzj, mJssMapData)
            If sJressult.Value > 0 Then
                Dim spt = zxCurveLoop.Starxyz.GetExtendXyz(-zxNorVect, sJressult.Value)
                zxCurveLoop.AppendStart(New CxLine(spt, zxCurveLoop.Starxyz))
            End If
        End If
        ' Angled start piece, added after the straight one so it becomes the outermost. Its
        ' direction is qdwzfx, read with CDbl and turned into a vector in the plane through the
        ' current start with the axis as normal.
        If Not String.IsNullOrWhiteSpace(pCxToolRebar.qdwzcd) Then
            Dim tCxPlane As New CxPlane(zxCurveLoop.Starxyz, zxNorVect)
            Dim sVect = tCxPlane.GetVectorByAngle(CDbl(pCxToolRebar.qdwzfx))
            Dim sJressult As JssResult = GetCostomJssValue(pCxToolRebar.qdwzcd, gjmc, gjzj, mJssMapData)
            If sJressult.Value > 0 Then
                Dim spt = zxCurveLoop.Starxyz.GetExtendXyz(sVect, sJressult.Value)
                zxCurveLoop.AppendStart(New CxLine(spt, zxCurveLoop.Starxyz))
            End If
        End If

        ' The end side mirrors the start: the straight extension first, then the angled piece
        ' beyond it.
        If Not String.IsNullOrWhiteSpace(pCxToolRebar.zdyscd) Then
            Dim eJressult As JssResult = GetCostomJssValue(pCxToolRebar.zdyscd, gjmc, gjzj, mJssMapData)
            If eJressult.Value > 0 Then
                Dim ept = zxCurveLoop.Endxyz.GetExtendXyz(zxNorVect, eJressult.Value)
                zxCurveLoop.Append(New CxLine(zxCurveLoop.Endxyz, ept))
            End If
        End If
        If Not String.IsNullOrWhiteSpace(pCxToolRebar.zdwzcd) Then
            Dim tCxPlane As New CxPlane(zxCurveLoop.Endxyz, zxNorVect)
            Dim sVect = tCxPlane.GetVectorByAngle(CDbl(pCxToolRebar.zdwzfx))
            Dim eJressult As JssResult = GetCostomJssValue(pCxToolRebar.zdwzcd, gjmc, gjzj, mJssMapData)
            If eJressult.Value > 0 Then
                Dim ept = zxCurveLoop.Endxyz.GetExtendXyz(sVect, eJressult.Value)
                zxCurveLoop.Append(New CxLine(zxCurveLoop.Endxyz, ept))
            End If
        End If

        ' Replaces the caller's list with the extended loop's ordered pieces.
        listCxCurve = zxCurveLoop.ToLoopList
    End Sub


    ''' <summary>
    ''' 解析钢筋线信息
    ''' </summary>
    ''' <param name="pCj"></param>
    ''' <param name="lb"></param>
    ''' <param name="zj"></param>
    Private Sub AnalysisGjxx(ByVal pCj As DbCjInfo, ByRef lb As String, ByRef zj As Double)
        ' Parses gjxx with AnalyBaseRebarInfo and copies LB and ZJ for either recognised format, 1
        ' or 2; any other result leaves lb and zj as the caller set them.
        Dim gjxxData As Collection = Nothing
        Dim findEffictInt As Integer = 0
        ReinInfoAnalyClass.AnalyBaseRebarInfo(pCj.DbGjxx.gjxx, gjxxData, findEffictInt)
        If findEffictInt = 1 Then
            lb = CStr(gjxxData("LB"))
            zj = CDbl(gjxxData("ZJ"))
        ElseIf findEffictInt = 2 Then
            lb = CStr(gjxxData("LB"))
            zj = CDbl(gjxxData("ZJ"))
        End If
    End Sub
    ''' <summary>
    ''' Counts distinct rounded axis lengths for the first list's marks. CInt rounds half to even,
    ''' so 1200.5 becomes 1200 and 1201.5 becomes 1202.
    ''' </summary>
    Private Sub Getzs_C(ByVal ZxCurve As CxCurve, ByRef Listlen As List(Of Double), ByRef CeCount As Integer)
        Dim dblLen = CInt(ZxCurve.Starxyz.CalcDistance(ZxCurve.Endxyz))
        '判断是否已添加
        If Not (Listlen.Contains(dblLen)) Then
            Listlen.Add(dblLen)
            CeCount += 1
        End If
    End Sub

    ''' <summary>
    ''' 获取实体
    ''' </summary>
    ''' <param name="pGj"></param>
    ''' <param name="CutPlane"></param>
    ''' <param name="listCurve_3D"></param>
    ''' <param name="IsCutPlane"></param>
    ''' <param name="pHight"></param>
    Private Sub GetListCurve(pGj As DbGjInfo, CutPlane As CutViewData, ByRef listCurve_3D As List(Of CxCurve),
                             ByRef listPt_2D As List(Of PointDouble), ByRef DicPt_2D As Dictionary(Of PointDouble, Double), IsCutPlane As Boolean, Optional pHight As Double = 0)
        ' Converts the blocks of pGj.obj into 3D curves and, for GetExpandedPoint, records the 2D
        ' path in listPt_2D with a kind in DicPt_2D: 0 for a line vertex, 1 for an arc midpoint, 2
        ' for a circle start, and the radius for a circle centre. Curves are appended to whatever
        ' listCurve_3D already holds, then the whole list is rebuilt through a loop and merged.
        Dim tPolyLine As GraphicsBlock
        Dim objDic = New Dictionary(Of Integer, CxCurve)()
        Dim DcjBar As UnionBlock = pGj.obj
        ' data is read from index 1 through Count, and the curves are collected in that index
        ' order below, which assumes every index produced a curve.
        Dim objlen = DcjBar.data.Count
        For index = 1 To objlen
            ' A polyline contributes only its first two vertices, as one line.
            If TypeOf DcjBar.data(index) Is PolyLineBlock Then
                tPolyLine = DcjBar.data(index)
                Dim startPtDouble As PointDouble = DirectCast(tPolyLine, PolyLineBlock).ps(0)
                Dim endPtDouble As PointDouble = DirectCast(tPolyLine, PolyLineBlock).ps(1)
                Dim sPt As CxXYZ
                Dim ePt As CxXYZ
                If IsCutPlane Then
                    sPt = OfPoint(CutPlane, startPtDouble)
                    ePt = OfPoint(CutPlane, endPtDouble)
                Else
                    sPt = New CxXYZ(startPtDouble.X, startPtDouble.Y, pHight)
                    ePt = New CxXYZ(endPtDouble.X, endPtDouble.Y, pHight)
                End If

                Dim tLine As CxCurve = New CxLine(sPt, ePt)
                objDic.Add(index, tLine)
                ' The path's first point is recorded only for the first block; later blocks add
                ' their end point, with a dictionary guard against repeats.
                If index = 1 Then
                    listPt_2D.Add(startPtDouble)
                    DicPt_2D.Add(startPtDouble, 0)
                End If
                listPt_2D.Add(endPtDouble)
                If Not DicPt_2D.Keys.Contains(endPtDouble) Then
                    DicPt_2D.Add(endPtDouble, 0)
                End If

            ElseIf TypeOf DcjBar.data(index) Is ArcBlock Then
                ' An arc maps its start, end and midpoint like line ends and gives a three-point
                ' CxArc.
                Dim arcblock As ArcBlock = DcjBar.data(index)

                Dim startPt As New PointDouble
                Dim endPt As New PointDouble
                Dim midPt = ComponentMath.GetLineArcMiddlePoint(arcblock)
                arcblock.GetBegEndPoint(startPt, endPt)
                Dim sPt As CxXYZ
                Dim ePt As CxXYZ
                Dim mPt As CxXYZ
                If IsCutPlane Then
                    sPt = OfPoint(CutPlane, startPt)
                    ePt = OfPoint(CutPlane, endPt)
                    mPt = OfPoint(CutPlane, midPt)
                Else
                    sPt = New CxXYZ(startPt.X, startPt.Y, pHight)
                    ePt = New CxXYZ(endPt.X, endPt.Y, pHight)
                    mPt = New CxXYZ(midPt.X, midPt.Y, pHight)
                End If

                Dim tArc As CxArc = New CxArc(sPt, ePt, mPt)
                objDic.Add(index, tArc)
                If index = 1 Then
                    listPt_2D.Add(startPt)
                    DicPt_2D.Add(startPt, 0)
                End If

                Dim spt2D As PointDouble
                ' The point added after the midpoint is endPt or startPt depending only on the
                ' last key visited: endPt when that key matches startPt after rounding both
                ' coordinates to integers.
                For Each item In DicPt_2D.Keys
                    If CInt(item.X) = CInt(startPt.X) AndAlso CInt(item.Y) = CInt(startPt.Y) Then
                        spt2D = endPt
                    Else
                        spt2D = startPt
                    End If
                Next

                ' Midpoints are flagged 1 so that GetExpandedPoint builds an arc there.
                listPt_2D.Add(midPt)
                If Not DicPt_2D.Keys.Contains(midPt) Then DicPt_2D.Add(midPt, 1)
                listPt_2D.Add(spt2D)
                DicPt_2D.Add(spt2D, 0)
                tPolyLine = arcblock
            ElseIf TypeOf DcjBar.data(index) Is EllipseBlock Then
                ' Ellipse blocks become full circles: the centre from the bounding rectangle, the
                ' radius from GetRadiusByMbr halved, and a start angle from the centre-to-start
                ' direction.
                Dim Ellblock As EllipseBlock = DcjBar.data(index)
                Dim origpt = ComponentMath.GetOriginPtByMbr(Ellblock.DblMbr)
                Dim radiuslen As Double = ComponentMath.GetRadiusByMbr(Ellblock.DblMbr) / 2
                Dim startpt As New PointDouble
                Dim endpt As New PointDouble
                Ellblock.GetBegEndPoint(startpt, endpt)
                Dim radius2Dstart As MxDrawXLib.MxDrawPoint = MxDrawFunction.TransfromCxAndMxCad.TransPointDoubleToMxPoint(startpt)
                Dim radius2Dorig As MxDrawXLib.MxDrawPoint = MxDrawFunction.TransfromCxAndMxCad.TransPointDoubleToMxPoint(origpt)

                Dim lineradi = RaldaZa.MxBase.MxMath.GeometryMath.GetLineRadian(radius2Dorig, radius2Dstart)
                listPt_2D.Add(origpt)
                listPt_2D.Add(startpt)
                ' The centre stores the radius and the start stores 2; GetExpandedPoint reads both
                ' to build the offset circle.
                DicPt_2D.Add(origpt, radiuslen)
                DicPt_2D.Add(startpt, 2)
                Dim origpt3d As CxXYZ
                If IsCutPlane Then
                    origpt3d = OfPoint(CutPlane, origpt)
                Else
                    origpt3d = New CxXYZ(origpt.X, origpt.Y, pHight)
                End If
                ' The circle's plane comes from casting CutPlane to CutView, on the plan path too,
                ' so CutPlane must be a CutView instance here.
                Dim tEll As CxArc = New CxArc(origpt3d, radiuslen, lineradi, lineradi + 360, DirectCast(CutPlane, CutView).CxPlane)
                objDic.Add(index, tEll)
            End If
        Next
        For index = 1 To objDic.Count
            Dim tCxCurve = objDic(index)
            listCurve_3D.Add(tCxCurve)
        Next
        ' Rebuilds the list through CxCurveLoop and MergeSameCurve with tolerance argument 20, as
        ' for the other curve lists in this class.
        Dim tCxCurveLoop = CxCurveLoop.CreateByListCurve(listCurve_3D)
        listCurve_3D = CxSolidMath.MergeSameCurve(tCxCurveLoop.ToLoopList, 20)
    End Sub

    ''' <summary>
    ''' 获取实体
    ''' </summary>
    ''' <param name="pGj"></param>
    ''' <param name="CutPlane"></param>
    ''' <param name="listCurve_3D"></param>
    ''' <param name="IsCutPlane"></param>
    ''' <param name="pHight"></param>
    Private Sub GetListCurve(pGj As DbGjInfo, CutPlane As CutViewData, ByRef listCurve_3D As List(Of CxCurve),
                           IsCutPlane As Boolean, Optional pHight As Double = 0)
        ' Same conversion without collecting the 2D path, for callers such as GetMaxPlane that
        ' only need the curves.
        Dim tPolyLine As GraphicsBlock
        Dim objDic = New Dictionary(Of Integer, CxCurve)()
        Dim DcjBar As UnionBlock = pGj.obj
        Dim objlen = DcjBar.data.Count
        For index = 1 To objlen
            If TypeOf DcjBar.data(index) Is PolyLineBlock Then
                tPolyLine = DcjBar.data(index)
                Dim startPtDouble As PointDouble = DirectCast(tPolyLine, PolyLineBlock).ps(0)
                Dim endPtDouble As PointDouble = DirectCast(tPolyLine, PolyLineBlock).ps(1)
                Dim sPt As CxXYZ
                Dim ePt As CxXYZ
                If IsCutPlane Then
                    sPt = OfPoint(CutPlane, startPtDouble)
                    ePt = OfPoint(CutPlane, endPtDouble)
                Else
                    sPt = New CxXYZ(startPtDouble.X, startPtDouble.Y, pHight)
                    ePt = New CxXYZ(endPtDouble.X, endPtDouble.Y, pHight)
                End If

                Dim tLine As CxCurve = New CxLine(sPt, ePt)
                objDic.Add(index, tLine)

            ElseIf TypeOf DcjBar.data(index) Is ArcBlock Then
                Dim arcblock As ArcBlock = DcjBar.data(index)

                Dim startPt As New PointDouble
                Dim endPt As New PointDouble
                Dim midPt = ComponentMath.GetLineArcMiddlePoint(arcblock)
                arcblock.GetBegEndPoint(startPt, endPt)
                Dim sPt As CxXYZ
                Dim ePt As CxXYZ
                Dim mPt As CxXYZ
                If IsCutPlane Then
                    sPt = OfPoint(CutPlane, startPt)
                    ePt = OfPoint(CutPlane, endPt)
                    mPt = OfPoint(CutPlane, midPt)
                Else
                    sPt = New CxXYZ(startPt.X, startPt.Y, pHight)
                    ePt = New CxXYZ(endPt.X, endPt.Y, pHight)
                    mPt = New CxXYZ(midPt.X, midPt.Y, pHight)
                End If

                Dim tArc As CxArc = New CxArc(sPt, ePt, mPt)
                objDic.Add(index, tArc)
                tPolyLine = arcblock
            ElseIf TypeOf DcjBar.data(index) Is EllipseBlock Then
                Dim Ellblock As EllipseBlock = DcjBar.data(index)
                Dim origpt = ComponentMath.GetOriginPtByMbr(Ellblock.DblMbr)
                Dim radiuslen As Double = ComponentMath.GetRadiusByMbr(Ellblock.DblMbr) / 2
                Dim startpt As New PointDouble
                Dim endpt As New PointDouble
                Ellblock.GetBegEndPoint(startpt, endpt)
                Dim radius2Dstart As MxDrawXLib.MxDrawPoint = MxDrawFunction.TransfromCxAndMxCad.TransPointDoubleToMxPoint(startpt)
                Dim radius2Dorig As MxDrawXLib.MxDrawPoint = MxDrawFunction.TransfromCxAndMxCad.TransPointDoubleToMxPoint(origpt)

                Dim lineradi = RaldaZa.MxBase.MxMath.GeometryMath.GetLineRadian(radius2Dorig, radius2Dstart)

                Dim origpt3d As CxXYZ
                If IsCutPlane Then
                    origpt3d = OfPoint(CutPlane, origpt)
                Else
                    origpt3d = New CxXYZ(origpt.X, origpt.Y, pHight)
                End If
                Dim tEll As CxArc = New CxArc(origpt3d, radiuslen, lineradi, lineradi + 360, DirectCast(CutPlane, CutView).CxPlane)
                objDic.Add(index, tEll)
            End If
        Next
        For index = 1 To objDic.Count
            Dim tCxCurve = objDic(index)
            listCurve_3D.Add(tCxCurve)
        Next
        Dim tCxCurveLoop = CxCurveLoop.CreateByListCurve(listCurve_3D)
        listCurve_3D = CxSolidMath.MergeSameCurve(tCxCurveLoop.ToLoopList, 20)
    End Sub

    ''' <summary>
    ''' Reads spacing and count from gjxx. Format 1 treats GS as the spacing and derives the count
    ''' with CalGS: distance 3000, GS 200 and jsjd 向上加1取整 give 15 + 1 = 16. Format 2 reads the count
    ''' from GS2 and spreads it evenly: distance 3000 and GS2 4 give jj 1000. A GS2 of 1 or less
    ''' leaves jj at its incoming value.
    ''' </summary>
    Private Sub AnalysisGjxx(ByVal pGj As DbGjInfo, ByRef lb As String, ByRef zj As Double, ByRef jj As Double, ByRef gs As Integer, Dictance As Integer)
        Dim gjxxData As Collection = Nothing
        Dim findEffictInt As Integer = 0
        ReinInfoAnalyClass.AnalyBaseRebarInfo(pGj.DbGjxx.gjxx, gjxxData, findEffictInt)
        If findEffictInt = 1 Then
            lb = CStr(gjxxData("LB"))
            zj = CDbl(gjxxData("ZJ"))
            Dim temGs As Integer = CInt(gjxxData("GS"))
            jj = temGs
            gs = CalGS(pGj.DbGjxx.jsjd, Dictance, jj)
        ElseIf findEffictInt = 2 Then
            lb = CStr(gjxxData("LB"))
            zj = CDbl(gjxxData("ZJ"))
            gs = CInt(gjxxData("GS2"))
            Dim va2 As Double = Dictance
            If gs > 1 Then
                jj = va2 / (gs - 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 计算根数
    ''' </summary>
    ''' <param name="jsjd"></param>
    ''' <param name="length"></param>
    ''' <param name="space"></param>
    ''' <returns></returns>
    Private Function CalGS(ByVal jsjd As String, ByVal length As Double, ByVal space As Double) As Integer
        ' Turns length / space into a count by the rounding rule named in jsjd; an unrecognised
        ' rule returns 0. Math.Round rounds half to even, so 1000 / 400 = 2.5 gives 2 for 四舍五入 and
        ' 3 for 向上取整. A space of 0 makes the ratio infinite, and CInt then overflows.
        Dim gsResult As Integer = 0
        Dim gs = length / space
        Dim a = gs.ToString.Split(".")
        Select Case jsjd
            Case "向上取整"
                gsResult = CInt(Math.Ceiling(gs))
            Case "向上加1取整"
                gsResult = CInt(Math.Ceiling(gs)) + 1
            Case "向上减1取整"
                gsResult = CInt(Math.Ceiling(gs)) - 1
            Case "四舍五入"
                gsResult = CInt(Math.Round(gs))
            Case "四舍五入加1"
                gsResult = CInt(Math.Round(gs)) + 1
            Case "四舍五入减1"
                gsResult = CInt(Math.Round(gs)) - 1
            Case "向下取整"
                gsResult = CInt(Math.Floor(gs))
            Case "向下加1取整"
                gsResult = CInt(Math.Floor(gs)) + 1
            Case "向下减1取整"
                gsResult = CInt(Math.Floor(gs)) - 1
        End Select
        Return gsResult
    End Function

    ''' <summary>
    ''' Adds one curve of a 复杂筋 to listCxCurve, with extra pieces in front for mode 0 and behind for
    ''' mode 1. Mode 0 takes listCurve_S, or just the first listCurve block, adds a lead-in of
    ''' startLen at startAngle to the first block's start, then moves all start pieces so the last
    ''' one ends at Curve_3D's start. AllCurve receives the unmoved section pieces and Curve_3D, but
    ''' not the lead-in or lead-out lines.
    ''' </summary>
    Private Sub GetDrawLen(Curve_3D As CxCurve, pGj As DbGjInfo, pCutPlane As CutViewData, ByRef listCxCurve As List(Of CxCurve), ByRef AllCurve As List(Of CxCurve),
                           startLen As Double, endLen As Double, startAngle As Double, endAngle As Double, IsCutplane As Boolean, Optional i As Integer = -1, Optional pHight As Double = 0)
        Dim StartCxCurve As List(Of CxCurve) = New List(Of CxCurve)()
        Dim EndCxCurve As List(Of CxCurve) = New List(Of CxCurve)()
        If i = 0 Then
            Dim bRebarDCJdata As List(Of GraphicsBlock) = New List(Of GraphicsBlock)()
            If IsNothing(pGj.listCurve_S) Then
                bRebarDCJdata.Add(pGj.listCurve(0))
            Else
                bRebarDCJdata = pGj.listCurve_S
            End If
            Dim listcount As Integer = bRebarDCJdata.Count - 1
            For a = 0 To listcount
                Dim cjCurve As GraphicsBlock = bRebarDCJdata(a)
                ' The lead-in runs from a point startLen away at startAngle to the first block's
                ' start, so it ends where that block begins.
                If (a = 0) Then
                    If (startLen <> 0) Then
                        Dim CxStartpt As PointDouble = Nothing
                        Dim CxEndpt As PointDouble = Nothing
                        cjCurve.GetBegEndPoint(CxStartpt, CxEndpt)
                        If IsCutplane Then
                            Dim ptStartXYZ As CxXYZ = OfPoint(pCutPlane, ComponentMath.GetExtendPt(CxStartpt, startAngle, startLen))
                            Dim ppt1 = OfPoint(pCutPlane, CxStartpt)
                            Dim dPline As CxCurve = New CxLine(ptStartXYZ, ppt1)
                            StartCxCurve.Add(dPline)
                        Else
                            Dim adjustPt = ComponentMath.GetExtendPt(CxStartpt, startAngle, startLen)
                            Dim ptstart = New CxXYZ(adjustPt.X, adjustPt.Y, pHight)
                            Dim ppt = New CxXYZ(CxStartpt.X, CxStartpt.Y, pHight)
                            Dim dPline As CxCurve = New CxLine(ptstart, ppt)
                            StartCxCurve.Add(dPline)
                        End If
                    End If
                End If
                ' Without listCurve_S only the lead-in is kept; the first listCurve block is used
                ' just for its start point.
                If (pGj.listCurve_S Is Nothing) Then
                    Continue For
                End If
                Dim midCxXyzCurve As CxCurve
                If IsCutplane Then
                    Dim lineStartpt As PointDouble = Nothing
                    Dim lineEndpt As PointDouble = Nothing
                    cjCurve.GetBegEndPoint(lineStartpt, lineEndpt)
                    midCxXyzCurve = New CxLine(OfPoint(pCutPlane, lineStartpt), OfPoint(pCutPlane, lineEndpt))
                Else
                    midCxXyzCurve = TransformCx2DAnd3D.GraphicsBlockToCxCurve(cjCurve, pHight)
                End If

                StartCxCurve.Add(midCxXyzCurve)
                AllCurve.Add(midCxXyzCurve)
            Next
            ' One shared translation, from the end of the last start piece to Curve_3D's start,
            ' keeps the pieces' layout relative to each other.
            If StartCxCurve.Count <> 0 Then
                Dim StartCurvePt = StartCxCurve(StartCxCurve.Count - 1).Endxyz()
                For Each item In StartCxCurve
                    item = item.Move(StartCurvePt, Curve_3D.Starxyz)
                    listCxCurve.Add(item)
                Next
            End If

        End If
        ' Prevents a duplicate when the same curve is passed in both mode 0 and mode 1.
        If Not (listCxCurve.Contains(Curve_3D)) Then
            listCxCurve.Add(Curve_3D)
            AllCurve.Add(Curve_3D)
        End If
        ' Mode 1 mirrors mode 0: listCurve_E or the last listCurve block, and a lead-out of endLen
        ' at endAngle from the last block's end.
        If i = 1 Then
            Dim bRebarDCJdata As List(Of GraphicsBlock) = New List(Of GraphicsBlock)()
            If IsNothing(pGj.listCurve_E) Then
                bRebarDCJdata.Add(pGj.listCurve(pGj.listCurve.Count - 1))
            Else
                bRebarDCJdata = pGj.listCurve_E
            End If

            Dim listcount As Integer = bRebarDCJdata.Count - 1
            For b = 0 To listcount
                Dim cjCurve As GraphicsBlock = bRebarDCJdata(b)
                Dim midCxXyzCurve As CxCurve = Nothing
                If (Not IsNothing(pGj.listCurve_E)) Then
                    If IsCutplane Then
                        Dim lineStartpt As PointDouble = Nothing
                        Dim lineEndpt As PointDouble = Nothing
                        cjCurve.GetBegEndPoint(lineStartpt, lineEndpt)
                        midCxXyzCurve = New CxLine(OfPoint(pCutPlane, lineStartpt), OfPoint(pCutPlane, lineEndpt))
                    Else
                        midCxXyzCurve = TransformCx2DAnd3D.GraphicsBlockToCxCurve(cjCurve, pHight)
                    End If

                    EndCxCurve.Add(midCxXyzCurve)
                    AllCurve.Add(midCxXyzCurve)
                End If

                If b = bRebarDCJdata.Count - 1 Then
                    If endLen <> 0 Then
                        Dim CxStartpt As PointDouble = Nothing
                        Dim CxEndpt As PointDouble = Nothing
                        cjCurve.GetBegEndPoint(CxStartpt, CxEndpt)

                        If IsCutplane Then
                            Dim ptEndXYZ As CxXYZ = OfPoint(pCutPlane, ComponentMath.GetExtendPt(CxEndpt, endAngle, endLen))
                            Dim ppt1 = OfPoint(pCutPlane, CxEndpt)
                            Dim dPline As CxCurve = New CxLine(ppt1, ptEndXYZ)

                            EndCxCurve.Add(dPline)
                        Else
                            Dim adjustPt = ComponentMath.GetExtendPt(CxEndpt, endAngle, endLen)
                            Dim ptEnd = New CxXYZ(adjustPt.X, adjustPt.Y, pHight)
                            Dim ppt = New CxXYZ(CxEndpt.X, CxEndpt.Y, pHight)
                            Dim dPline As CxCurve = New CxLine(ppt, ptEnd)
                            EndCxCurve.Add(dPline)
                        End If
                    End If
                End If
            Next
            ' Moves the end pieces so the first one starts at Curve_3D's end.
            If EndCxCurve.Count <> 0 Then
                Dim endCurvePt = EndCxCurve(0).Starxyz()
                For Each item In EndCxCurve
                    item = item.Move(endCurvePt, Curve_3D.Endxyz)
                    listCxCurve.Add(item)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lengthens the first curve backwards by startLen and the last forwards by endLen along their
    ''' chords, replacing them with lines. For a single curve both apply in turn: (0, 0, 0) to (100,
    ''' 0, 0) with 10 and 20 becomes (-10, 0, 0) to (120, 0, 0).
    ''' </summary>
    Private Sub GetWriteLen(startLen As Double, endLen As Double, startAngle As Double, endAngle As Double, ByRef listCxCurve As List(Of CxCurve))
        For i = 0 To listCxCurve.Count - 1
            Dim curve = listCxCurve(i)
            If i = 0 Then
                If startLen <> 0 Then
                    Dim ptStartXYZ As CxXYZ = curve.Starxyz.GetExtendXyz(curve.Starxyz - curve.Endxyz, startLen)
                    curve = New CxLine(ptStartXYZ, curve.Endxyz)
                    listCxCurve(i) = curve
                End If
            End If
            If i = listCxCurve.Count - 1 Then
                If endLen <> 0 Then
                    Dim ptEndXYz As CxXYZ = curve.Endxyz.GetExtendXyz(curve.Endxyz - curve.Starxyz, endLen)
                    curve = New CxLine(curve.Starxyz, ptEndXYz)
                    listCxCurve(i) = curve
                End If
            End If
        Next
    End Sub

    Private Function IsShortRebar(ByVal zj As Double, ByRef listCxCurve As List(Of CxCurve)) As Boolean
        ' Drops the first and then the last curve when shorter than 4 * zj, at most once per end,
        ' then reorders and merges the rest. Returns True when nothing remains, so with zj 12 a
        ' single curve 40 long is removed and the bar is reported short.
        If listCxCurve.Count = 0 OrElse listCxCurve Is Nothing Then Return True
        If listCxCurve(0).CalcDistance() < 4 * zj Then listCxCurve.Remove(listCxCurve(0))
        If listCxCurve.Count = 0 OrElse listCxCurve Is Nothing Then Return True
        If listCxCurve(listCxCurve.Count - 1).CalcDistance() < 4 * zj Then listCxCurve.Remove(listCxCurve(listCxCurve.Count - 1))
        If listCxCurve.Count = 0 OrElse listCxCurve Is Nothing Then Return True
        Dim zxCurveLoop As CxCurveLoop = CxCurveLoop.CreateByListCurve(listCxCurve)
        listCxCurve = CxSolidMath.MergeSameCurve(zxCurveLoop.ToLoopList, 20)
        Return False
    End Function
    ''' <summary>
    ''' Numbers bars per rebar name by rounded total length: totals 2400, 3000, 2400 under one name
    ''' give 1, 2, 1. A new name starts at 1, and a new total under a known name gets the current
    ''' count plus one.
    ''' </summary>
    Private Sub Getzs_R(pGj As DbGjInfo, ByRef pDic As Dictionary(Of String, Dictionary(Of Integer, Integer)),
                                                          ByRef reCount As Integer, listCxCurve As List(Of CxCurve))
        Dim zz = 0
        For Each tCurve As CxCurve In listCxCurve
            ' Rounding happens after each addition, so the total can differ from rounding the
            ' exact sum.
            zz = CInt(zz + tCurve.Starxyz.CalcDistance(tCurve.Endxyz))
        Next
        If pDic.ContainsKey(pGj.DbGjxx.Name) Then
            Dim zsdic = pDic(pGj.DbGjxx.Name)
            If zsdic.ContainsKey(zz) Then
                reCount = zsdic(zz)
            Else
                reCount = zsdic.Count + 1
                zsdic.Add(zz, reCount)
                pDic(pGj.DbGjxx.Name) = zsdic
            End If
        Else
            Dim nzsdic = New Dictionary(Of Integer, Integer)
            nzsdic.Add(zz, 1)
            pDic.Add(pGj.DbGjxx.Name, nzsdic)
            reCount = 1
        End If
    End Sub
    ''' <summary>
    ''' Maps a 2D point of a cut view to model space: the point is placed at the view's Z, converted
    ''' to a Revit XYZ, passed through the inverse of TsRvt and converted back. TsRvt must hold a
    ''' Revit Transform.
    ''' </summary>
    Public Function OfPoint(ByVal pCutView As CutView, ByVal pt As PointDouble) As CxXYZ
        Dim rvtPt As Autodesk.Revit.DB.XYZ = TransformCxAndRvt.CxXYZToRvtXYZ(New CxXYZ(pt.X, pt.Y, pCutView.Z))
        Dim tras As Autodesk.Revit.DB.Transform = DirectCast(pCutView.TsRvt, Autodesk.Revit.DB.Transform).Inverse
        Dim tPt As Autodesk.Revit.DB.XYZ = tras.OfPoint(rvtPt)

        Dim tcxpt As CxXYZ = TransformCxAndRvt.RvtXYZToCxXYZ(tPt)
        Return tcxpt
    End Function

    ''' <summary>
    ''' Same mapping for section data cut at each step, so points of a new section land in the same
    ''' model space as those of the original view.
    ''' </summary>
    Public Function OfPoint(ByVal pCutView As CutViewData, ByVal pt As PointDouble) As CxXYZ
        Dim rvtPt As Autodesk.Revit.DB.XYZ = TransformCxAndRvt.CxXYZToRvtXYZ(New CxXYZ(pt.X, pt.Y, pCutView.Z))
        Dim tras As Autodesk.Revit.DB.Transform = DirectCast(pCutView.TsRvt, Autodesk.Revit.DB.Transform).Inverse
        Dim tPt As Autodesk.Revit.DB.XYZ = tras.OfPoint(rvtPt)

        Dim tcxpt As CxXYZ = TransformCxAndRvt.RvtXYZToCxXYZ(tPt)
        Return tcxpt
    End Function
    ''' <summary>
    ''' Formats one length entry. GetHookdata passes isMGZ False and one value, so the result is
    ''' that value as text; with isMGZ True and several values it gives (a+m;a) from the first value
    ''' and mgzValue.
    ''' </summary>
    Private Function CalcJSS(list As List(Of Double), isMGZ As Boolean, Optional mgzValue As String = "") As String
        Dim result As String = ""
        If isMGZ Then
            If list.Count > 1 Then
                result = "(" & CStr(list(0)) & "+" & mgzValue & ";" & CStr(list(0)) & ")"
            Else
                result = mgzValue
            End If
        Else
            result = CStr(list(0))
        End If

        Return result
    End Function

    Private Sub VerticalArrange(pGj As DbGjInfo, pView As CxView, Spt As CxXYZ, Ept As CxXYZ, ByRef ZxCurve As CxCurve, qbjl As Double, gs As Integer, zj As Double, lb As String, jj As Double, Normal As CxXYZ,
                            IsCutPlane As Boolean, pDic As Dictionary(Of String, Dictionary(Of Integer, Integer)), reCount As Integer)
        ' Variant of the cut-view repetition that reads one representative section: it scans the
        ' steps, keeps the first and last section that pass the filter, lets GetMaxPlane choose
        ' the one with the longer bar, and builds the curves from it once. Plan views produce
        ' nothing.
        Dim mJssMapData As New JssMapData(False)
        Dim qdyscd As Double = Me.GetCostomJssValue(pGj.DbGjxx.qdyscd, lb, zj, mJssMapData).Value
        Dim zdyscd As Double = Me.GetCostomJssValue(pGj.DbGjxx.zdyscd, lb, zj, mJssMapData).Value
        Dim sAngle = pGj.DbGjxx.sAngle
        Dim eAngle = pGj.DbGjxx.eAngle
        Dim jsj = ""
        Dim gszj = ""
        Dim tDbGjxxData As CxToolRebar = pGj.DbGjxx
        Dim sHook As String = pGj.DbGjxx.sHook
        Dim eHook As String = pGj.DbGjxx.eHook
        Dim CxRebarData As CxRebarDataClass = Nothing
        Dim lapvalue As Double = 0
        Dim gjlap = False

        If IsCutPlane Then
            Dim CutView As CutView = pView
            Dim pt1 As PointDouble = CutView.Pt1
            Dim pt2 As PointDouble = CutView.Pt2
            Dim tSpt As New CxXYZ(pt1.X, pt1.Y, Spt.Z)
            Dim tEpt As New CxXYZ(pt2.X, pt2.Y, Spt.Z)
            Dim ZxxLine As New CxLine(tSpt, tEpt)
            Dim Aligysxz As CxCurve = ZxxLine.Move(Spt, ZxCurve.Starxyz)
            If pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.复杂筋 OrElse pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
                Dim listCxCurve1 = New List(Of CxCurve)()
                Dim listCurve33 = New List(Of CxCurve)()
                Dim allCurve = New List(Of CxCurve)()
                jsj = ""
                gszj = ""
                Dim nomalPt As CxXYZ
                Dim ZXSLQL1 As CutViewData = Nothing
                Dim ZXSLQL2 As CutViewData = Nothing
                Dim ZXSLQL3 As CutViewData = Nothing

                ' The step loop only records sections; the CutView overload returns True on equal
                ' block counts, so sections whose count matches the view are skipped here.
                For i = 0 To gs - 1
                    If i = gs - 1 Then
                        nomalPt = ZxCurve.Endxyz
                    Else
                        nomalPt = ZxCurve.Starxyz.GetExtendXyz(ZxCurve.Endxyz - ZxCurve.Starxyz, jj * i)
                    End If
                    Dim tCxCurve = Aligysxz.Move(ZxCurve.Starxyz, nomalPt)
                    Dim tCutViewData As CutViewData = CxToolClass.GetCutViewData(CBase.CusElement.Elem, tCxCurve.Starxyz, tCxCurve.Endxyz)
                    If tCutViewData Is Nothing Then Continue For
                    If Me.IsLineObjpmNum(CutView, tCutViewData) Then Continue For
                    If ZXSLQL1 Is Nothing Then
                        ZXSLQL1 = tCutViewData
                    End If
                    ZXSLQL2 = tCutViewData
                Next
                ' Without a usable section this entry produces no bar.
                If ZXSLQL1 Is Nothing OrElse ZXSLQL2 Is Nothing Then
                    Return
                End If
                Dim DCJ As Integer = pGj.id
                Me.GetMaxPlane(CutView, DCJ, ZXSLQL1, ZXSLQL2, ZXSLQL3, IsCutPlane)
                If ZXSLQL3 Is Nothing Then Return
                Dim rebar As DbGjInfo = Nothing
                Dim listpt = New List(Of PointDouble)()
                Dim dictpt = New Dictionary(Of PointDouble, Double)()

                Dim tMxLimbCustom As New MxDrawFunction.LimbCustomTool(CutView.Id, bhc, ZXSLQL3.ListLineObjpm, DCJ, rebar, Nothing, Nothing)
                Me.GetListCurve(rebar, ZXSLQL3, listCurve33, listpt, dictpt, IsCutPlane, 0)

                ' The same curves are processed gs times. listCxCurve1, allCurve, jsj and gszj are
                ' declared before this loop, so each pass appends to what earlier passes left.
                For i = 0 To gs - 1
                    For c = 0 To listCurve33.Count - 1
                        Dim ZxxyCurve = listCurve33(c)
                        If rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.复杂筋 Then
                            If c = 0 Then
                                Me.GetDrawLen(ZxxyCurve, pGj, ZXSLQL3, listCxCurve1, allCurve, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, 0, 0)
                            End If
                            If c = listCurve33.Count - 1 Then
                                Me.GetDrawLen(ZxxyCurve, pGj, ZXSLQL3, listCxCurve1, allCurve, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, 1, 0)
                            End If
                            If 0 < c AndAlso c < listCurve33.Count - 1 Then
                                Me.GetDrawLen(ZxxyCurve, pGj, ZXSLQL3, listCxCurve1, allCurve, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, -1, 0)
                            End If
                        ElseIf rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
                            If ZxxyCurve.Starxyz.CalcDistance(ZxxyCurve.Endxyz) < 0.1 AndAlso TypeOf ZxxyCurve Is CxArc Then
                                Dim circle = DirectCast(ZxxyCurve, CxArc)
                                Dim temJssMapData As New JssMapData(False)
                                Dim temResult = Me.GetCostomJssValue(rebar.DbGjxx.DJCD, lb, zj, temJssMapData)
                                lapvalue = temResult.Value
                                Dim radius = circle.Radius
                                Dim origin = circle.Orig
                                If lapvalue <= zj Then
                                    Dim ahk = 90 - 4 * zj * 180 / (Math.PI * radius)
                                    Dim lz90 = CxTransform.RotateTranform(circle.Plane.Normal, origin, 90)
                                    Dim lz180 = CxTransform.RotateTranform(circle.Plane.Normal, origin, 180)
                                    Dim p1 = ZxxyCurve.Starxyz - origin
                                    Dim p11 = lz90.TransformVector(p1)
                                    Dim p12 = lz180.TransformVector(p1)
                                    Dim p2 = origin.GetExtendXyz(p11, radius)
                                    Dim p3 = origin.GetExtendXyz(p12, radius)
                                    Dim p4 = origin.GetExtendXyz(origin - p2, radius)
                                    Dim p5 = origin.GetExtendXyz(origin - p3, radius)
                                    Dim hookArc1 = New CxArc(p2, p4, p3)
                                    Dim hookArc2 = New CxArc(p4, p2, p5)
                                    listCxCurve1.Add(hookArc1)
                                    listCxCurve1.Add(hookArc2)
                                Else
                                    Dim lz = lapvalue * 180 / (Math.PI * radius)
                                    Dim ahk = 90 - 4 * zj * 180 / (Math.PI * radius)
                                    Dim lz90 = CxTransform.RotateTranform(circle.Plane.Normal, origin, ahk)
                                    Dim lz180 = CxTransform.RotateTranform(circle.Plane.Normal, origin, ahk + lz)
                                    Dim p1 = ZxxyCurve.Starxyz - origin
                                    Dim p11 = lz90.TransformVector(p1)
                                    Dim p12 = lz180.TransformVector(p1)
                                    Dim p2 = origin.GetExtendXyz(p11, radius)
                                    Dim p3 = origin.GetExtendXyz(p12, radius)
                                    Dim p4 = origin.GetExtendXyz(origin - p2, radius)
                                    Dim hookArc1 = New CxArc(p2, p4, p3)
                                    Dim hookArc2 = New CxArc(p4, p3, p2)

                                    listCxCurve1.Add(hookArc1)
                                    listCxCurve1.Add(hookArc2)
                                End If
                                gjlap = True
                            Else
                                listCxCurve1.Add(ZxxyCurve)
                            End If
                        End If
                    Next

                    ' The offset outline goes into allCurve, the list GetHookdata reads below.
                    If rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
                        Me.GetExpandedPoint(ZXSLQL3, listpt, dictpt, allCurve, IsCutPlane, zj, 0)
                    End If

                    If Not gjlap Then
                        If Me.IsShortRebar(zj, listCxCurve1) Then
                            Continue For
                        End If
                    End If

                    '弯钩数据赋值,09/08'
                    Me.GetHookdata(tDbGjxxData, sHook, eHook, pGj.DbGjxx.bzfs, zj, lb, allCurve, jsj, gszj, lapvalue, qdyscd, zdyscd)
                    Me.GetRebarData(tDbGjxxData, listCxCurve1, sHook, eHook, CxRebarData, Normal)
                    Me.Getzs_R(pGj, pDic, reCount, listCxCurve1)
                    Dim RebarTableName22 = CadLib.CxDataCommandWord.CAB2_CXGJtable
                    Dim mark22 = CutView.Name & ";" & rebar.DbGjxx.Name & ";" & reCount.ToString & "-R"
                    Me.CalcCxRebar(CBase, CxRebarData, CBase.ClassName, pGj.DbGjxx.djfs, CBase.ClassName, RebarTableName22, rebar.DbGjxx.gjxx, zj, lb, mark22, jsj, gszj, "", 0, 0, 0, 0, "")
                Next
            ElseIf pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.立筋 Then
                ' 立筋 in a cut view: the same rectangle as VerticalRebar, without the skin-length
                ' adjustment.
                Dim new3DBar = New List(Of CxCurve)()
                jsj = ""
                gszj = ""
                sHook = pGj.DbGjxx.sHook
                eHook = pGj.DbGjxx.eHook
                Dim listxyz As List(Of CxXYZ) = CBase.CalSolid.Solid.Intersect(ZxCurve, False)
                If listxyz.Count = 2 Then
                    Dim d1 As CxXYZ = listxyz(0).GetExtendXyz(listxyz(1) - listxyz(0), qbjl)
                    Dim d2 As CxXYZ = listxyz(1).GetExtendXyz(listxyz(0) - listxyz(1), qbjl)
                    ZxCurve = New CxLine(d1, d2)
                End If

                Dim LoopZxCurve = New CxLine(Spt, Ept)
                Dim ZxXCurve As CxCurve = LoopZxCurve.Move(Spt, ZxCurve.Starxyz)
                Dim zxx1 = ZxXCurve
                Dim zx2Curve = ZxXCurve.Move(ZxCurve.Starxyz, ZxCurve.Endxyz)
                zx2Curve = zx2Curve.Reversed()
                Dim zx1curve = ZxCurve.Reversed()
                Dim zxy1 = ZxCurve.Move(ZxXCurve.Starxyz, ZxXCurve.Endxyz)
                new3DBar.Add(zxx1)
                new3DBar.Add(zxy1)
                new3DBar.Add(zx2Curve)
                new3DBar.Add(zx1curve)
                Dim Loop1 As CxCurveLoop = CxCurveLoop.CreateByListCurve(new3DBar)
                Me.GetHookdata(tDbGjxxData, sHook, eHook, pGj.DbGjxx.bzfs, zj, lb, new3DBar, jsj, gszj, 0, 0, 0)
                Me.GetRebarData(tDbGjxxData, new3DBar, sHook, eHook, CxRebarData, Nothing)
                Me.Getzs_R(pGj, pDic, reCount, new3DBar)
                Dim TableName33 = CadLib.CxDataCommandWord.CAB2_CXGJtable
                Dim mark3 = CutView.Name & ";" & pGj.DbGjxx.Name & ";" & reCount.ToString & "-R"
                Me.CalcCxRebar(CBase, CxRebarData, CBase.ClassName, pGj.DbGjxx.djfs, CBase.ClassName, TableName33, pGj.DbGjxx.gjxx, zj, lb, mark3, jsj, gszj, "", 0, 0, 0, 0, "")
            End If
        Else


        End If
    End Sub
    ''' <summary>
    ''' 沿面的横平竖直
    ''' </summary>
    ''' <param name="pGj"></param>
    ''' <param name="pView"></param>
    ''' <param name="ZxCurve"></param>
    ''' <param name="qbjl"></param>
    Private Sub AlongFaceArrange(pGj As DbGjInfo, pView As CxView, Spt As CxXYZ, Ept As CxXYZ, ByRef ZxCurve As CxCurve, qbjl As Double, gs As Integer, zj As Double, lb As String, jj As Double, Normal As CxXYZ,
                            IsCutPlane As Boolean, pDic As Dictionary(Of String, Dictionary(Of Integer, Integer)), reCount As Integer)
        ' Like VerticalArrange, but reads a new section at every step and emits one bar per
        ' accepted section, with fresh curve lists and strings each time; 立筋 entries get the
        ' rectangle of VerticalRebar.
        Dim mJssMapData As New JssMapData(False)
        Dim qdyscd As Double = Me.GetCostomJssValue(pGj.DbGjxx.qdyscd, lb, zj, mJssMapData).Value
        Dim zdyscd As Double = Me.GetCostomJssValue(pGj.DbGjxx.zdyscd, lb, zj, mJssMapData).Value
        Dim sAngle = pGj.DbGjxx.sAngle
        Dim eAngle = pGj.DbGjxx.eAngle
        Dim jsj = ""
        Dim gszj = ""
        Dim tDbGjxxData As CxToolRebar = pGj.DbGjxx
        Dim sHook As String = pGj.DbGjxx.sHook
        Dim eHook As String = pGj.DbGjxx.eHook
        Dim CxRebarData As CxRebarDataClass = Nothing
        Dim lapvalue As Double = 0
        Dim gjlap = False

        If IsCutPlane Then
            Dim CutView As CutView = pView
            Dim pt1 As PointDouble = CutView.Pt1
            Dim pt2 As PointDouble = CutView.Pt2
            Dim tSpt As New CxXYZ(pt1.X, pt1.Y, Spt.Z)
            Dim tEpt As New CxXYZ(pt2.X, pt2.Y, Spt.Z)
            Dim ZxxLine As New CxLine(tSpt, tEpt)
            ' The view trace line translated by the vector from Spt to the axis start; sliding it
            ' along the axis gives each section line.
            Dim Aligysxz As CxCurve = ZxxLine.Move(Spt, ZxCurve.Starxyz)
            If pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.复杂筋 OrElse pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then

                ' Cut steps follow LevelRebarArrangement: jj * i from the start, with the last
                ' step at the axis end.
                For i = 0 To gs - 1
                    Dim listCxCurve1 = New List(Of CxCurve)()
                    Dim listCurve33 = New List(Of CxCurve)()
                    Dim allCurve = New List(Of CxCurve)()
                    jsj = ""
                    gszj = ""
                    Dim nomalPt As CxXYZ
                    If i = gs - 1 Then
                        nomalPt = ZxCurve.Endxyz
                    Else
                        nomalPt = ZxCurve.Starxyz.GetExtendXyz(ZxCurve.Endxyz - ZxCurve.Starxyz, jj * i)
                    End If
                    Dim tCxCurve = Aligysxz.Move(ZxCurve.Starxyz, nomalPt)
                    Dim tCutViewData As CutViewData = CxToolClass.GetCutViewData(CBase.CusElement.Elem, tCxCurve.Starxyz, tCxCurve.Endxyz)
                    If tCutViewData Is Nothing Then Continue For

                    Dim DCJ As Integer = pGj.id
                    Dim rebar As DbGjInfo = Nothing
                    ' CutView overload: True on equal block counts, so only sections whose count
                    ' differs from the view go on.
                    If Me.IsLineObjpmNum(CutView, tCutViewData) Then Continue For
                    Dim tMxLimbCustom As New MxDrawFunction.LimbCustomTool(CutView.Id, bhc, tCutViewData.ListLineObjpm, DCJ, rebar, Nothing, Nothing)
                    Dim listpt = New List(Of PointDouble)()
                    Dim dictpt = New Dictionary(Of PointDouble, Double)()
                    ' No matching annotation in this section means no bar for this step.
                    If rebar.obj Is Nothing Then Continue For
                    Me.GetListCurve(rebar, tCutViewData, listCurve33, listpt, dictpt, IsCutPlane, 0)

                    For c = 0 To listCurve33.Count - 1
                        Dim ZxxyCurve = listCurve33(c)
                        If rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.复杂筋 Then
                            If c = 0 Then
                                Me.GetDrawLen(ZxxyCurve, pGj, tCutViewData, listCxCurve1, allCurve, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, 0, 0)
                            End If
                            If c = listCurve33.Count - 1 Then
                                Me.GetDrawLen(ZxxyCurve, pGj, tCutViewData, listCxCurve1, allCurve, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, 1, 0)
                            End If
                            If 0 < c AndAlso c < listCurve33.Count - 1 Then
                                Me.GetDrawLen(ZxxyCurve, pGj, tCutViewData, listCxCurve1, allCurve, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, -1, 0)
                            End If
                        ElseIf rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
                            If ZxxyCurve.Starxyz.CalcDistance(ZxxyCurve.Endxyz) < 0.1 AndAlso TypeOf ZxxyCurve Is CxArc Then
                                Dim circle = DirectCast(ZxxyCurve, CxArc)
                                Dim temJssMapData As New JssMapData(False)
                                Dim temResult = Me.GetCostomJssValue(rebar.DbGjxx.DJCD, lb, zj, temJssMapData)
                                lapvalue = temResult.Value
                                Dim radius = circle.Radius
                                Dim origin = circle.Orig
                                If lapvalue <= zj Then
                                    Dim ahk = 90 - 4 * zj * 180 / (Math.PI * radius)
                                    Dim lz90 = CxTransform.RotateTranform(circle.Plane.Normal, origin, 90)
                                    Dim lz180 = CxTransform.RotateTranform(circle.Plane.Normal, origin, 180)
                                    Dim p1 = ZxxyCurve.Starxyz - origin
                                    Dim p11 = lz90.TransformVector(p1)
                                    Dim p12 = lz180.TransformVector(p1)
                                    Dim p2 = origin.GetExtendXyz(p11, radius)
                                    Dim p3 = origin.GetExtendXyz(p12, radius)
                                    Dim p4 = origin.GetExtendXyz(origin - p2, radius)
                                    Dim p5 = origin.GetExtendXyz(origin - p3, radius)
                                    Dim hookArc1 = New CxArc(p2, p4, p3)
                                    Dim hookArc2 = New CxArc(p4, p2, p5)
                                    listCxCurve1.Add(hookArc1)
                                    listCxCurve1.Add(hookArc2)
                                Else
                                    Dim lz = lapvalue * 180 / (Math.PI * radius)
                                    Dim ahk = 90 - 4 * zj * 180 / (Math.PI * radius)
                                    Dim lz90 = CxTransform.RotateTranform(circle.Plane.Normal, origin, ahk)
                                    Dim lz180 = CxTransform.RotateTranform(circle.Plane.Normal, origin, ahk + lz)
                                    Dim p1 = ZxxyCurve.Starxyz - origin
                                    Dim p11 = lz90.TransformVector(p1)
                                    Dim p12 = lz180.TransformVector(p1)
                                    Dim p2 = origin.GetExtendXyz(p11, radius)
                                    Dim p3 = origin.GetExtendXyz(p12, radius)
                                    Dim p4 = origin.GetExtendXyz(origin - p2, radius)
                                    Dim hookArc1 = New CxArc(p2, p4, p3)
                                    Dim hookArc2 = New CxArc(p4, p3, p2)

                                    listCxCurve1.Add(hookArc1)
                                    listCxCurve1.Add(hookArc2)
                                End If
                                gjlap = True
                            Else
                                listCxCurve1.Add(ZxxyCurve)
                            End If
                        End If
                    Next

                    If rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
                        Me.GetExpandedPoint(tCutViewData, listpt, dictpt, allCurve, IsCutPlane, zj, 0)
                    End If

                    ' lapvalue and gjlap are set outside the step loop, so once a closed arc was
                    ' found every later step skips the short-bar filter and keeps the earlier lap
                    ' value.
                    If Not gjlap Then
                        If Me.IsShortRebar(zj, listCxCurve1) Then
                            Continue For
                        End If
                    End If

                    '弯钩数据赋值,09/08'
                    Me.GetHookdata(tDbGjxxData, sHook, eHook, pGj.DbGjxx.bzfs, zj, lb, allCurve, jsj, gszj, lapvalue, qdyscd, zdyscd)
                    Me.GetRebarData(tDbGjxxData, listCxCurve1, sHook, eHook, CxRebarData, Normal)
                    Me.Getzs_R(pGj, pDic, reCount, listCxCurve1)
                    Dim RebarTableName22 = CadLib.CxDataCommandWord.CAB2_CXGJtable
                    Dim mark22 = CutView.Name & ";" & rebar.DbGjxx.Name & ";" & reCount.ToString & "-R"
                    Me.CalcCxRebar(CBase, CxRebarData, CBase.ClassName, pGj.DbGjxx.djfs, CBase.ClassName, RebarTableName22, rebar.DbGjxx.gjxx, zj, lb, mark22, jsj, gszj, "", 0, 0, 0, 0, "")
                Next


            ElseIf pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.立筋 Then
                Dim new3DBar = New List(Of CxCurve)()
                jsj = ""
                gszj = ""
                sHook = pGj.DbGjxx.sHook
                eHook = pGj.DbGjxx.eHook
                Dim listxyz As List(Of CxXYZ) = CBase.CalSolid.Solid.Intersect(ZxCurve, False)
                If listxyz.Count = 2 Then
                    Dim d1 As CxXYZ = listxyz(0).GetExtendXyz(listxyz(1) - listxyz(0), qbjl)
                    Dim d2 As CxXYZ = listxyz(1).GetExtendXyz(listxyz(0) - listxyz(1), qbjl)
                    ZxCurve = New CxLine(d1, d2)
                End If

                Dim LoopZxCurve = New CxLine(Spt, Ept)
                Dim ZxXCurve As CxCurve = LoopZxCurve.Move(Spt, ZxCurve.Starxyz)
                Dim zxx1 = ZxXCurve
                Dim zx2Curve = ZxXCurve.Move(ZxCurve.Starxyz, ZxCurve.Endxyz)
                zx2Curve = zx2Curve.Reversed()
                Dim zx1curve = ZxCurve.Reversed()
                Dim zxy1 = ZxCurve.Move(ZxXCurve.Starxyz, ZxXCurve.Endxyz)
                new3DBar.Add(zxx1)
                new3DBar.Add(zxy1)
                new3DBar.Add(zx2Curve)
                new3DBar.Add(zx1curve)
                Dim Loop1 As CxCurveLoop = CxCurveLoop.CreateByListCurve(new3DBar)
                Me.GetHookdata(tDbGjxxData, sHook, eHook, pGj.DbGjxx.bzfs, zj, lb, new3DBar, jsj, gszj, 0, 0, 0)
                Me.GetRebarData(tDbGjxxData, new3DBar, sHook, eHook, CxRebarData, Nothing)
                Me.Getzs_R(pGj, pDic, reCount, new3DBar)
                Dim TableName33 = CadLib.CxDataCommandWord.CAB2_CXGJtable
                Dim mark3 = CutView.Name & ";" & pGj.DbGjxx.Name & ";" & reCount.ToString & "-R"
                Me.CalcCxRebar(CBase, CxRebarData, CBase.ClassName, pGj.DbGjxx.djfs, CBase.ClassName, TableName33, pGj.DbGjxx.gjxx, zj, lb, mark3, jsj, gszj, "", 0, 0, 0, 0, "")
            End If
        Else
            ' Plan views step a height instead of a section line: pHight stays at the view's
            ' mid-height for GetDrawLen while cHight walks along the axis.
            Dim PlaneView As PlaneView = pView
            Dim pHight As Double = (PlaneView.BottonLevel + PlaneView.TopLevel) / 2
            Dim cHight As Double = ZxCurve.Starxyz.Z
            If pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.复杂筋 OrElse pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
                For i = 0 To gs - 1
                    Dim listCxCurve1 = New List(Of CxCurve)()
                    Dim listCurve33 = New List(Of CxCurve)()
                    Dim allCurve = New List(Of CxCurve)()
                    jsj = ""
                    gszj = ""
                    ' Heights are the axis start Z, then plus jj, and the axis end Z for the last
                    ' step, as in LevelRebarArrangement's plan branch.
                    If i = 0 Then
                        cHight = ZxCurve.Starxyz.Z
                    ElseIf i = gs - 1 Then
                        cHight = ZxCurve.Endxyz.Z
                    Else
                        cHight += jj
                    End If
                    Dim rebarname As String = Nothing
                    Dim tCxCurve = CxToolClass.GetPlaneViewData(CBase.CusElement.Elem, cHight, rebarname)
                    If tCxCurve Is Nothing Then Continue For

                    Dim DCJ As Integer = pGj.id
                    Dim rebar As DbGjInfo = Nothing
                    ' PlaneView overload: True when counts differ, so only sections whose count
                    ' matches the view go on, the opposite of the cut branch above.
                    If Me.IsLineObjpmNum(PlaneView, tCxCurve) Then Continue For
                    Dim tMxLimbCustom As New MxDrawFunction.LimbCustomTool(PlaneView.Id, bhc, tCxCurve.ListLineObjpm, DCJ, rebar, Nothing, Nothing)
                    Dim listpt = New List(Of PointDouble)()
                    Dim dictpt = New Dictionary(Of PointDouble, Double)()
                    If rebar.obj Is Nothing Then Continue For
                    Me.GetListCurve(rebar, tCxCurve, listCurve33, listpt, dictpt, IsCutPlane, cHight)

                    For c = 0 To listCurve33.Count - 1
                        Dim ZxxyCurve = listCurve33(c)
                        If rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.复杂筋 Then
                            If c = 0 Then
                                Me.GetDrawLen(ZxxyCurve, pGj, tCxCurve, listCxCurve1, allCurve, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, 0, pHight)
                            End If
                            If c = listCurve33.Count - 1 Then
                                Me.GetDrawLen(ZxxyCurve, pGj, tCxCurve, listCxCurve1, allCurve, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, 1, pHight)
                            End If
                            If 0 < c AndAlso c < listCurve33.Count - 1 Then
                                Me.GetDrawLen(ZxxyCurve, pGj, tCxCurve, listCxCurve1, allCurve, qdyscd, zdyscd, sAngle, eAngle, IsCutPlane, -1, pHight)
                            End If
                        ElseIf rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
                            If ZxxyCurve.Starxyz.CalcDistance(ZxxyCurve.Endxyz) < 0.1 Then
                                Dim circle = DirectCast(ZxxyCurve, CxArc)
                                Dim temJssMapData As New JssMapData(False)
                                Dim temResult = Me.GetCostomJssValue(rebar.DbGjxx.DJCD, lb, zj, temJssMapData)
                                lapvalue = temResult.Value
                                Dim radius = circle.Radius
                                Dim origin = circle.Orig
                                If lapvalue <= zj Then
                                    Dim ahk = 90 - 4 * zj * 180 / (Math.PI * radius)
                                    Dim lz90 = CxTransform.RotateTranform(circle.Plane.Normal, origin, 90)
                                    Dim lz180 = CxTransform.RotateTranform(circle.Plane.Normal, origin, 180)
                                    Dim p1 = ZxxyCurve.Starxyz - origin
                                    Dim p11 = lz90.TransformVector(p1)
                                    Dim p12 = lz180.TransformVector(p1)
                                    Dim p2 = origin.GetExtendXyz(p11, radius)
                                    Dim p3 = origin.GetExtendXyz(p12, radius)
                                    Dim p4 = origin.GetExtendXyz(origin - p2, radius)
                                    Dim p5 = origin.GetExtendXyz(origin - p3, radius)
                                    Dim hookArc1 = New CxArc(p2, p4, p3)
                                    Dim hookArc2 = New CxArc(p4, p2, p5)
                                    listCxCurve1.Add(hookArc1)
                                    listCxCurve1.Add(hookArc2)
                                Else
                                    Dim lz = lapvalue * 180 / (Math.PI * radius)
                                    Dim ahk = 90 - 4 * zj * 180 / (Math.PI * radius)
                                    Dim lz90 = CxTransform.RotateTranform(circle.Plane.Normal, origin, ahk)
                                    Dim lz180 = CxTransform.RotateTranform(circle.Plane.Normal, origin, ahk + lz)
                                    Dim p1 = ZxxyCurve.Starxyz - origin
                                    Dim p11 = lz90.TransformVector(p1)
                                    Dim p12 = lz180.TransformVector(p1)
                                    Dim p2 = origin.GetExtendXyz(p11, radius)
                                    Dim p3 = origin.GetExtendXyz(p12, radius)
                                    Dim p4 = origin.GetExtendXyz(origin - p2, radius)
                                    Dim hookArc1 = New CxArc(p2, p4, p3)
                                    Dim hookArc2 = New CxArc(p4, p3, p2)

                                    listCxCurve1.Add(hookArc1)
                                    listCxCurve1.Add(hookArc2)
                                End If
                                gjlap = True
                            Else
                                listCxCurve1.Add(ZxxyCurve)
                            End If
                        End If
                    Next

                    If rebar.DbGjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
                        ' The offset outline is built at cHight, the current step height.
                        Me.GetExpandedPoint(tCxCurve, listpt, dictpt, allCurve, IsCutPlane, zj, cHight)
                    End If

                    If Not gjlap Then
                        If Me.IsShortRebar(zj, listCxCurve1) Then
                            Continue For
                        End If
                    End If

                    '弯钩数据赋值,09/08'
                    Me.GetHookdata(tDbGjxxData, sHook, eHook, pGj.DbGjxx.bzfs, zj, lb, allCurve, jsj, gszj, lapvalue, qdyscd, zdyscd)
                    Me.GetRebarData(tDbGjxxData, listCxCurve1, sHook, eHook, CxRebarData, Normal)
                    Me.Getzs_R(pGj, pDic, reCount, listCxCurve1)
                    Dim RebarTableName22 = CadLib.CxDataCommandWord.CAB2_CXGJtable
                    Dim mark22 = PlaneView.Name & ";" & rebar.DbGjxx.Name & ";" & reCount.ToString & "-R"
                    Me.CalcCxRebar(CBase, CxRebarData, CBase.ClassName, pGj.DbGjxx.djfs, CBase.ClassName, RebarTableName22, rebar.DbGjxx.gjxx, zj, lb, mark22, jsj, gszj, "", 0, 0, 0, 0, "")
                Next
            ElseIf pGj.DbGjxx.gjlx = CxTool.ECxtoolRebarType.立筋 Then
                Dim new3DBar = New List(Of CxCurve)()
                jsj = ""
                gszj = ""
                sHook = pGj.DbGjxx.sHook
                eHook = pGj.DbGjxx.eHook
                Dim listxyz As List(Of CxXYZ) = CBase.CalSolid.Solid.Intersect(ZxCurve, False)
                If listxyz.Count = 2 Then
                    Dim d1 As CxXYZ = listxyz(0).GetExtendXyz(listxyz(1) - listxyz(0), qbjl)
                    Dim d2 As CxXYZ = listxyz(1).GetExtendXyz(listxyz(0) - listxyz(1), qbjl)
                    ZxCurve = New CxLine(d1, d2)
                End If

                Dim LoopZxCurve = New CxLine(Spt, Ept)
                Dim ZxXCurve As CxCurve = LoopZxCurve.Move(Spt, ZxCurve.Starxyz)
                Dim zxx1 = ZxXCurve
                Dim zx2Curve = ZxXCurve.Move(ZxCurve.Starxyz, ZxCurve.Endxyz)
                zx2Curve = zx2Curve.Reversed()
                Dim zx1curve = ZxCurve.Reversed()
                Dim zxy1 = ZxCurve.Move(ZxXCurve.Starxyz, ZxXCurve.Endxyz)
                new3DBar.Add(zxx1)
                new3DBar.Add(zxy1)
                new3DBar.Add(zx2Curve)
                new3DBar.Add(zx1curve)
                Dim Loop1 As CxCurveLoop = CxCurveLoop.CreateByListCurve(new3DBar)
                Me.GetHookdata(tDbGjxxData, sHook, eHook, pGj.DbGjxx.bzfs, zj, lb, new3DBar, jsj, gszj, 0, 0, 0)
                Me.GetRebarData(tDbGjxxData, new3DBar, sHook, eHook, CxRebarData, Nothing)
                Me.Getzs_R(pGj, pDic, reCount, new3DBar)
                Dim TableName33 = CadLib.CxDataCommandWord.CAB2_CXGJtable
                Dim mark3 = PlaneView.Name & ";" & pGj.DbGjxx.Name & ";" & reCount.ToString & "-R"
                Me.CalcCxRebar(CBase, CxRebarData, CBase.ClassName, pGj.DbGjxx.djfs, CBase.ClassName, TableName33, pGj.DbGjxx.gjxx, zj, lb, mark3, jsj, gszj, "", 0, 0, 0, 0, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-reads one GetListCJ entry at both ends of its axis and rebuilds the axis between the
    ''' positions found there. Each end falls back to the current axis end when no section is found
    ''' or the entry's id is absent from it.
    ''' </summary>
    Private Sub AlongFaceArrange(pCj As DbCjInfo, pView As CxView, ByRef ZxCurve As CxCurve, IsCutPlane As Boolean, qbjl As Double)
        If IsCutPlane Then
            Dim tCutView As CutView = pView
            Dim oPt As CxXYZ = Me.OfPoint(tCutView, pCj.oPt)
            Dim sPt As CxXYZ = ZxCurve.Starxyz
            Dim ePt As CxXYZ = ZxCurve.Endxyz
            Dim pt1 As New CxXYZ(tCutView.Pt1.X, tCutView.Pt1.Y, oPt.Z)
            Dim pt2 As New CxXYZ(tCutView.Pt2.X, tCutView.Pt2.Y, oPt.Z)
            ' Section line through the axis start: the trace line at the entry's height shifted by
            ' the vector from oPt to that end. For oPt (0, 0, 500) and a start (0, 200, 500) the
            ' trace moves 200 along +Y.
            Dim sCutLine As New CxLine(pt1.GetExtendXyz(ZxCurve.Starxyz - oPt, oPt.CalcDistance(ZxCurve.Starxyz)), pt2.GetExtendXyz(ZxCurve.Starxyz - oPt, oPt.CalcDistance(ZxCurve.Starxyz)))
            Dim sCutViewData As CutViewData = CxToolClass.GetCutViewData(CBase.CusElement.Elem, sCutLine.Starxyz, sCutLine.Endxyz)
            If sCutViewData IsNot Nothing Then
                Dim sLimbCustom As New MxDrawFunction.LimbCustomTool(tCutView.Id, bhc, sCutViewData.ListLineObjpm)
                Dim sListCJ = sLimbCustom.GetListCJ()
                ' The entry with the matching id in the new section supplies the mapped point; if
                ' several match, the last one wins.
                For Each tCj In sListCJ
                    If tCj.id = pCj.id Then sPt = Me.OfPoint(sCutViewData, tCj.oPt)
                Next
            End If
            Dim eCutLine As New CxLine(pt1.GetExtendXyz(ZxCurve.Endxyz - oPt, oPt.CalcDistance(ZxCurve.Endxyz)), pt2.GetExtendXyz(ZxCurve.Endxyz - oPt, oPt.CalcDistance(ZxCurve.Endxyz)))
            Dim eCutViewData As CutViewData = CxToolClass.GetCutViewData(CBase.CusElement.Elem, eCutLine.Starxyz, eCutLine.Endxyz)
            If eCutViewData IsNot Nothing Then
                Dim eLimbCustom As New MxDrawFunction.LimbCustomTool(tCutView.Id, bhc, eCutViewData.ListLineObjpm)
                Dim eListCJ = eLimbCustom.GetListCJ()
                For Each tCj In eListCJ
                    If tCj.id = pCj.id Then ePt = Me.OfPoint(eCutViewData, tCj.oPt)
                Next
            End If
            ZxCurve = New CxLine(sPt, ePt)
        Else
            ' Plan views query sections at the start and end heights and keep each height, taking
            ' X and Y from the matching entry found there.
            Dim tPlaneView As PlaneView = pView
            Dim midPt As New CxXYZ(pCj.oPt.X, pCj.oPt.Y, (Math.Abs(ZxCurve.Starxyz.Z) + Math.Abs(ZxCurve.Endxyz.Z)) / 2)
            Dim sPt As CxXYZ = ZxCurve.Starxyz
            Dim ePt As CxXYZ = ZxCurve.Endxyz
            Dim rebarname As String = Nothing
            Dim sHight As Double = ZxCurve.Starxyz.Z
            Dim sPlaneData As CutViewData = CxToolClass.GetPlaneViewData(CBase.CusElement.Elem, sHight, rebarname)
            If sPlaneData IsNot Nothing Then
                Dim sLimbCustom As New MxDrawFunction.LimbCustomTool(tPlaneView.Id, bhc, sPlaneData.ListLineObjpm)
                Dim sListCJ = sLimbCustom.GetListCJ()
                For Each tCj In sListCJ
                    If tCj.id = pCj.id Then sPt = New CxXYZ(tCj.oPt.X, tCj.oPt.Y, sHight)
                Next
            End If
            Dim eHight As Double = ZxCurve.Endxyz.Z
            Dim ePlaneData As CutViewData = CxToolClass.GetPlaneViewData(CBase.CusElement.Elem, eHight, rebarname)
            If ePlaneData IsNot Nothing Then
                Dim eLimbCustom As New MxDrawFunction.LimbCustomTool(tPlaneView.Id, bhc, ePlaneData.ListLineObjpm)
                Dim eListCJ = eLimbCustom.GetListCJ()
                For Each tCj In eListCJ
                    If tCj.id = pCj.id Then ePt = New CxXYZ(tCj.oPt.X, tCj.oPt.Y, eHight)
                Next
            End If
            ZxCurve = New CxLine(sPt, ePt)
        End If
    End Sub
    ''' <summary>
    ''' 获取钢筋坐标线
    ''' </summary>
    ''' <param name="pView"></param>
    ''' <param name="ZxCurve"></param>
    ''' <param name="qbjl"></param>
    Private Sub GetZxCurve(ByVal Gjxx As CxToolRebar, ByVal pView As CxView, ByVal IsCutView As Boolean, ByVal ptXYZ As CxXYZ, ByRef ZxCurve As CxCurve, ByRef qbjl As Double)
        ' qbjl is 0 for empty text, bhc for 保护层默认值, and otherwise the text read with CDbl, which
        ' throws on non-numeric text.
        If String.IsNullOrEmpty(Gjxx.qbjl) Then
            qbjl = 0
        Else
            If Gjxx.qbjl = "保护层默认值" Then
                qbjl = bhc
            Else
                qbjl = CDbl(Gjxx.qbjl)
            End If
        End If
        ' Cut views: every vertex of every solid face is projected onto the cut plane. Vertices
        ' offset the same way as the first one count for one side, all others for the other, and
        ' each side keeps its largest projection distance and offset vector.
        If IsCutView Then
            Dim CutView As CutView = pView
            '设置钢筋两端坐标点,切割方向 
            Dim spro = 0.0
            Dim epro = 0.0
            Dim spt As CxXYZ = Nothing
            Dim ept As CxXYZ = Nothing
            Dim norVect As CxXYZ = Nothing
            Dim eNorVect As CxXYZ = Nothing

            Dim veced = 0
            For Each item In CBase.CalSolid.Solid.Faces
                For Each txyz In item.Xyzs
                    Dim mCxPlane As CxPlane = CutView.CxPlane
                    Dim ptLine As CxXYZ = mCxPlane.GetProjectPt(txyz)

                    Dim pcjdis As Double = mCxPlane.GetProjectDistance(txyz)
                    Dim tCxlinevct As CxXYZ = txyz - ptLine
                    ' The first vertex seeds the first side even when it is not the farthest;
                    ' later vertices can only raise spro.
                    If veced = 0 Then
                        spro = pcjdis
                        spt = txyz
                        norVect = tCxlinevct
                    Else
                        If tCxlinevct.IsSameVector(norVect) Then
                            If pcjdis > spro Then
                                spro = pcjdis
                                spt = txyz
                                norVect = tCxlinevct
                            End If
                        Else
                            If pcjdis > epro Then
                                epro = pcjdis
                                ept = txyz
                                eNorVect = tCxlinevct
                            End If
                        End If
                    End If


                    veced += 1
                Next
            Next
            Dim ZxCurveSpt As CxXYZ = Nothing
            Dim ZxCurveEpt As CxXYZ = Nothing
            ' Each end sits at its side's largest distance minus qbjl from ptXYZ: distances 300
            ' and 200 with qbjl 25 give ends 275 and 175 from the point on opposite sides. When no
            ' vertex falls on the second side, that end lies qbjl from ptXYZ, opposite norVect.
            If norVect Is Nothing Then
                ZxCurveSpt = ptXYZ.GetExtendXyz(eNorVect, -qbjl)
            Else
                ZxCurveSpt = ptXYZ.GetExtendXyz(norVect, spro - qbjl)
            End If
            If eNorVect Is Nothing Then
                ZxCurveEpt = ptXYZ.GetExtendXyz(norVect, -qbjl)
            Else
                ZxCurveEpt = ptXYZ.GetExtendXyz(eNorVect, epro - qbjl)
            End If
            ZxCurve = New CxLine(ZxCurveSpt, ZxCurveEpt)
            Dim IsTopCut = False
        Else
            ' Plan views: a vertical line at ptXYZ from BottonLevel + qbjl to TopLevel - qbjl,
            ' e.g. levels 0 and 3000 with qbjl 25 give 25 to 2975.
            Dim PlaneView As PlaneView = pView
            Dim SPoint = New CxXYZ(ptXYZ.X, ptXYZ.Y, PlaneView.BottonLevel + qbjl)
            Dim EPoint = New CxXYZ(ptXYZ.X, ptXYZ.Y, PlaneView.TopLevel - qbjl)
            ZxCurve = New CxLine(SPoint, EPoint)
            Dim IsTopCut = False
        End If
    End Sub

    ''' <summary>
    ''' Plan-only form of the vertical axis in GetZxCurve, taking the plane view directly.
    ''' </summary>
    Private Sub GetZxCurve1(ByVal Gjxx As CxToolRebar, ByVal pPlane As PlaneView, ByVal ptXYZ As CxXYZ, ByRef ZxCurve As CxCurve, ByRef qbjl As Double)
        If String.IsNullOrEmpty(Gjxx.qbjl) Then qbjl = 0
        If Gjxx.qbjl = "保护层默认值" Then
            qbjl = bhc
        Else
            qbjl = CDbl(Gjxx.qbjl)
        End If

        Dim SPoint = New CxXYZ(ptXYZ.X, ptXYZ.Y, pPlane.BottonLevel + qbjl)
        Dim EPoint = New CxXYZ(ptXYZ.X, ptXYZ.Y, pPlane.TopLevel - qbjl)
        ZxCurve = New CxLine(SPoint, EPoint)
        Dim IsTopCut = False
    End Sub

    Private Sub GetRangeView(tdoc As CustomToolDocument, Gjxx As CxToolRebar, ptXYZ As CxXYZ, ByRef ZxCurve As CxCurve, qbjl As Double, IsCutView As Boolean)
        ' When RangeView is not 无, its text holds two integer parts split at the first dot, so it
        ' must contain a dot. Cut views look up both parts as range ids and clip the axis to where
        ' it meets their lines; plan views use the parts directly as lower and upper heights.
        If Not Gjxx.RangeView = "无" Then
            Dim text As String = Gjxx.RangeView
            If IsCutView Then
                Dim syzt = CInt(text.Substring(0, text.IndexOf(".")))
                Dim xyzt = CInt(text.Substring(text.IndexOf(".") + 1, text.Length - (text.IndexOf(".") + 1)))
                Dim syPAssist As New CxTool.AssistView()
                ' Each id must return at least one row; only the first row's position id, name and
                ' two points are used.
                Dim dt = CxToolDBClass.Get_CxTool_PX_RangeForRangeId(syzt)
                syPAssist.Id = CInt(dt.Rows(0)("Position_ID"))
                syPAssist.Name = CStr(dt.Rows(0)("RangeView_Name"))
                Dim syspt1 As PointDouble = New PointDouble(CDbl(dt.Rows(0)("Pt1X")), CDbl(dt.Rows(0)("Pt1Y")))
                Dim syspt2 As PointDouble = New PointDouble(CDbl(dt.Rows(0)("Pt2X")), CDbl(dt.Rows(0)("Pt2Y")))
                syPAssist.Pt1 = syspt1
                syPAssist.Pt2 = syspt2
                Dim sxPAssist As New CxTool.AssistView()
                Dim sxdt = CxToolDBClass.Get_CxTool_PX_RangeForRangeId(xyzt)
                sxPAssist.Id = CInt(sxdt.Rows(0)("Position_ID"))
                sxPAssist.Name = CStr(sxdt.Rows(0)("RangeView_Name"))
                Dim sxSpt1 As PointDouble = New PointDouble(CDbl(sxdt.Rows(0)("Pt1X")), CDbl(sxdt.Rows(0)("Pt1Y")))
                Dim sxspt2 As PointDouble = New PointDouble(CDbl(sxdt.Rows(0)("Pt2X")), CDbl(sxdt.Rows(0)("Pt2Y")))
                sxPAssist.Pt1 = sxSpt1
                sxPAssist.Pt2 = sxspt2

                ' The range lines are laid at ptXYZ.Z so they share the axis height for the
                ' intersection.
                Dim SPoint1 = New CxXYZ(syPAssist.Pt1.X, syPAssist.Pt1.Y, ptXYZ.Z)
                Dim EPoint1 = New CxXYZ(syPAssist.Pt2.X, syPAssist.Pt2.Y, ptXYZ.Z)
                Dim SPoint2 = New CxXYZ(sxPAssist.Pt1.X, sxPAssist.Pt1.Y, ptXYZ.Z)
                Dim EPoint2 = New CxXYZ(sxPAssist.Pt2.X, sxPAssist.Pt2.Y, ptXYZ.Z)
                Dim syassline = New CxLine(SPoint1, EPoint1)
                Dim sxassline = New CxLine(SPoint2, EPoint2)

                Dim syasslist = ZxCurve.Intersect(syassline, False, True)
                Dim sxasslist = ZxCurve.Intersect(sxassline, False, True)
                ' Both lines must meet the axis; otherwise the axis stays as it was.
                If syasslist.Count > 0 AndAlso sxasslist.Count > 0 Then
                    Dim SPoint = syasslist(0)
                    Dim EPoint = sxasslist(0)

                    ' Hits within 0.38 of each other leave the axis unchanged; otherwise each end
                    ' moves qbjl toward the other.
                    If SPoint.IsSameXyz(EPoint, 0.38) Then
                        Return
                    Else
                        SPoint = SPoint.GetExtendXyz(EPoint - SPoint, qbjl)
                        EPoint = EPoint.GetExtendXyz(SPoint - EPoint, qbjl)
                        ZxCurve = New CxLine(SPoint, EPoint)
                    End If
                End If
            Else
                ' Text 0.3000 with qbjl 25 gives a vertical axis at ptXYZ from Z 25 to 2975.
                Dim starty As Double = CInt(text.Substring(0, text.IndexOf(".")))
                Dim endy As Double = CInt(text.Substring(text.IndexOf(".") + 1, text.Length - (text.IndexOf(".") + 1)))
                Dim SPoint = New CxXYZ(ptXYZ.X, ptXYZ.Y, starty + qbjl)
                Dim EPoint = New CxXYZ(ptXYZ.X, ptXYZ.Y, endy - qbjl)
                ZxCurve = New CxLine(SPoint, EPoint)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds jsj, the plus-joined integer lengths, and gszj, the matching 第1+第2 labels, appended
    ''' to what jsj already holds. Entries are ordered: start bend (first curve) when qdwzcd is set,
    ''' startLen when positive, the middle curves, endLen when positive, end bend (last curve) when
    ''' zdwzcd is set. Curves of 200, 1000 and 150 with both bends set and no lengths give
    ''' 200+1000+150 and 第1+第2+第3.
    ''' </summary>
    Private Sub GetHookdata(Gjxx As CxToolRebar, ByVal sHookValue As String, ByVal eHookValue As String, bzfs As String, zj As Double, lb As String, listCurve As List(Of CxCurve),
ByRef jsj As String, ByRef gszj As String, Optional ByVal GjLapValue As Double = 0, Optional startLen As Double = 0, Optional endLen As Double = 0)
        Dim starthookvalue = startLen.ToString
        Dim endhookvalue = endLen.ToString
        Dim gz As Double = 0
        Dim Count As Integer = 0
        Dim jsjcount As Integer = 0
        Dim mJssMapData As New JssMapData(False)
        Dim lendic1 = New Dictionary(Of Integer, Double)
        Dim bh = 0
        Dim hh As Integer = listCurve.Count - 1

        ' Both bend fields are overwritten on the shared rebar record with the evaluated value as
        ' text, or 无, so a later call on the same record evaluates that text instead of the
        ' original field.
        If Not Gjxx.qdwzcd = "" AndAlso Not Gjxx.qdwzcd = "无" Then
            Dim zxValue = GetCostomJssValue(Gjxx.qdwzcd, lb, zj, mJssMapData)
            Gjxx.qdwzcd = zxValue.Value.ToString
            Dim llen As Double = CInt(listCurve(0).CalcDistance())
            gz += llen
            lendic1.Add(jsjcount, llen)
            bh += 1
            jsjcount += 1
        Else
            Gjxx.qdwzcd = "无"
        End If
        If startLen > 0 Then
            lendic1.Add(jsjcount, startLen)
            jsjcount += 1
        End If
        If Not Gjxx.zdwzcd = "" AndAlso Not Gjxx.zdwzcd = "无" Then
            Dim zxValue = GetCostomJssValue(Gjxx.zdwzcd, lb, zj, mJssMapData)
            Gjxx.zdwzcd = zxValue.Value.ToString
            ' An end bend takes the last curve out of the middle range, just as bh = 1 does for a
            ' start bend.
            hh -= 1
        Else
            Gjxx.zdwzcd = "无"
        End If
        For b = bh To hh
            Dim dlpline As CxCurve = listCurve(b)
            Dim llen As Double = CInt(dlpline.CalcDistance())
            gz += llen
            lendic1.Add(jsjcount, llen)
            jsjcount += 1
        Next

        If endLen > 0 Then
            lendic1.Add(jsjcount, endLen)
            jsjcount += 1
        End If
        If Not Gjxx.zdwzcd = "" AndAlso Not Gjxx.zdwzcd = "无" Then
            Dim llen As Double = CInt(listCurve(listCurve.Count - 1).CalcDistance())
            gz += llen
            lendic1.Add(jsjcount, llen)
            jsjcount += 1
        End If
        ' The keys are the insertion counters, so sorting by key keeps the order built above.
        Dim lendic = lendic1.OrderBy(Function(pair) pair.Key).Select(Function(pair) pair)
        Dim mm = 1
        For Each item In lendic
            Dim resultvalue = item.Value
            Dim value = New List(Of Double)()
            Dim jsjstr = ""
            Dim jsjzjStr = ""
            value.Add(resultvalue)
            jsjzjStr = ("第" & mm)
            jsjstr = CalcJSS(value, False, "")
            If jsj.Length > 0 Then
                jsj = jsj & "+" & jsjstr
                gszj = gszj & "+" & jsjzjStr
            Else
                jsj = jsjstr
                gszj = jsjzjStr
            End If
            mm += 1
        Next
        ' A positive lap value is appended to jsj and tags gszj with (搭接).
        If GjLapValue > 0 Then
            gszj = gszj & "(搭接)"
            jsj = jsj & "+" & GjLapValue.ToString
        End If
    End Sub

    ''' <summary>
    ''' Builds jsj and gszj for bars that are not 复杂筋 from each curve's length plus GetResize for
    ''' its neighbours, rounded half to even, so 300.5 with a zero correction gives 300.
    ''' </summary>
    Private Sub GetSPGJHookData(zj As Double, lb As String, listCurve As List(Of CxCurve),
ByRef jsj As String, ByRef gszj As String, GjLapValue As Double)
        jsj = ""
        gszj = ""
        Dim hh As Integer = listCurve.Count - 1
        For b = 0 To hh
            Dim preCurve = If(b > 0, listCurve(b - 1), Nothing)
            Dim curCurve = listCurve(b)
            Dim nextCurve = If(b < listCurve.Count - 1, listCurve(b + 1), Nothing)

            Dim lValue As Double = Math.Round(curCurve.CalcDistance() + GetResize(lb, zj, curCurve, preCurve, nextCurve))
            jsj = jsj & CStr(lValue) & "+"
            gszj = gszj & "第" & CStr(b + 1) & "+"
        Next

        ' Removes the trailing separator left by the loop.
        jsj = jsj.TrimEnd("+"c)
        gszj = gszj.TrimEnd("+"c)

        If GjLapValue > 0 Then
            gszj = gszj & "(搭接)"
            jsj = jsj & "+" & GjLapValue.ToString
        End If

    End Sub

    ''' <summary>
    ''' Wraps the curves in a CxRebarDataClass of style 无形状筋 with both hooks, adjusting the normal
    ''' by gjlx; hook text that is blank or 不显示 becomes empty. gjlx must be one of the four handled
    ''' types, otherwise rebardata keeps its incoming value when Note is set.
    ''' </summary>
    Private Sub GetRebarData(Gjxx As CxToolRebar, listCxCurve As List(Of CxCurve), sHookValue As String, eHookValue As String,
ByRef rebardata As CxRebarDataClass, Optional Normal As CxXYZ = Nothing)

        Dim isadjust = True

        '10.30增加钩朝向

        Dim spos As CxHookOrient = CxHookOrient.垂直或垂直钩
        Dim epos As CxHookOrient = CxHookOrient.垂直或垂直钩
        If String.IsNullOrWhiteSpace(sHookValue) OrElse sHookValue.Equals("不显示") Then
            sHookValue = ""
        End If

        If String.IsNullOrWhiteSpace(eHookValue) OrElse eHookValue.Equals("不显示") Then
            eHookValue = ""
        End If
        If Gjxx.gjlx = CxTool.ECxtoolRebarType.直线筋 Then
            rebardata = New CxRebarDataClass(CxRebarStyle.无形状筋, listCxCurve,
                                                     Normal, 1, 0, isadjust, sHookValue, eHookValue, spos, epos)
        ElseIf Gjxx.gjlx = CxTool.ECxtoolRebarType.复杂筋 Then
            ' 复杂筋 keeps the normal only for a single curve.
            If listCxCurve.Count <> 1 Then
                Normal = Nothing
            End If
            rebardata = New CxRebarDataClass(CxRebarStyle.无形状筋, listCxCurve,
                                                     Normal, 1, 0, isadjust, sHookValue, eHookValue, spos, epos)
        ElseIf Gjxx.gjlx = CxTool.ECxtoolRebarType.立筋 Then
            rebardata = New CxRebarDataClass(CxRebarStyle.无形状筋, listCxCurve,
                                                     Normal, 1, 0, isadjust, sHookValue, eHookValue, spos, epos)
        ElseIf Gjxx.gjlx = CxTool.ECxtoolRebarType.异形筋 Then
            ' 异形筋 uses the reversed normal for one curve, or for several curves that include an
            ' arc, and no normal otherwise.
            If listCxCurve.Count = 1 OrElse IsLJCurve(listCxCurve) Then
                Normal = -Normal
            Else
                Normal = Nothing
            End If
            rebardata = New CxRebarDataClass(CxRebarStyle.无形状筋, listCxCurve,
                                                     Normal, 1, 0, isadjust, sHookValue, eHookValue, spos, epos)
        End If
        rebardata.Note = 1
    End Sub
    ''' <summary>
    ''' 处理立筋
    ''' </summary>
    ''' <param name="listCxCurve"></param>
    ''' <returns></returns>
    Private Function IsLJCurve(listCxCurve As List(Of CxCurve)) As Boolean
        ' True only for two or more curves with at least one CxArc among them.
        If listCxCurve.Count <= 1 Then Return False
        For Each cxCurve As CxCurve In listCxCurve
            If TypeOf cxCurve Is CxArc Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub GetSpacing(Gjxx As CxToolRebar, pView As CxView, IsCutView As Boolean, ptXYZ As CxXYZ, ZxCurve As CxCurve, qbjl As Double, ByRef jj As Double)
    End Sub

    ''' <summary>
    ''' 获取展开的点
    ''' </summary>
    ''' <param name="mCutPlane"></param>
    ''' <param name="listPt_2D"></param>
    ''' <param name="DictPt_2D"></param>
    Private Sub GetExpandedPoint(mCutPlane As CutViewData, listPt_2D As List(Of PointDouble), DictPt_2D As Dictionary(Of PointDouble, Double), ByRef AllCurve As List(Of CxCurve), IsCutPlane As Boolean, zj As Double, Optional pHight As Double = 0)
        ' Offsets the recorded 2D path by zj / 2 and rebuilds it as 3D pieces in AllCurve; a
        ' Nothing result adds nothing. For each offset point pair, the kind of the original point
        ' at i + 1 picks the piece: 0 a line, 2 a full circle, anything else an arc through offset
        ' points that consumes an extra index.
        Dim findOutPt As New MxDrawFunction.FindOutOrical
        Dim listpt As List(Of PointDouble) = findOutPt.ExtendPointReturnList(listPt_2D, zj / 2)
        If listpt Is Nothing Then Return
        Dim sPt As CxXYZ
        Dim ePT As CxXYZ
        If IsCutPlane Then
            sPt = OfPoint(mCutPlane, listPt_2D(0))
            ePT = OfPoint(mCutPlane, listPt_2D(listPt_2D.Count - 1))
        Else
            sPt = New CxXYZ(listPt_2D(0).X, listPt_2D(0).Y, pHight)
            ePT = New CxXYZ(listPt_2D(listPt_2D.Count - 1).X, listPt_2D(listPt_2D.Count - 1).Y, pHight)
        End If

        Dim movec = 3
        ' i runs from 0 to Count - movec, where movec is 3 in general and 2 when there are only
        ' two offset points or the original path closes within 0.1; five offset points on an open
        ' path give i from 0 to 2.
        If listpt.Count = 2 OrElse sPt.CalcDistance(ePT) < 0.1 Then    '解决没有偏移的情况
            movec = 2
        End If
        For i = 0 To listpt.Count - movec
            Dim sptt As CxXYZ
            Dim eptt As CxXYZ
            Dim mptt As CxXYZ
            Dim tCURVE As CxCurve
            If IsCutPlane Then
                Dim sPt2D As PointDouble = listpt(i)
                Dim ePt2D As PointDouble = listpt(i + 1)
                Dim mPt2D As PointDouble = listPt_2D(i + 1)
                If DictPt_2D(mPt2D) = 0 Then
                    sptt = OfPoint(mCutPlane, sPt2D)
                    eptt = OfPoint(mCutPlane, ePt2D)
                    tCURVE = New CxLine(sptt, eptt)
                ElseIf DictPt_2D(mPt2D) = 2 Then    '2表示是圆弧
                    Dim mj As PointDouble = listPt_2D(i)
                    ' The circle radius is the stored radius plus zj / 2, e.g. 50 with zj 12 gives
                    ' 56.
                    Dim bj = DictPt_2D(mj) + zj / 2
                    Dim origin = OfPoint(mCutPlane, listPt_2D(i))
                    Dim CxC = New CxArc(origin, bj, 0, 360, DirectCast(mCutPlane, CutView).CxPlane)
                    tCURVE = CxC
                Else
                    Dim apt As PointDouble = listpt(i + 2)
                    sptt = OfPoint(mCutPlane, sPt2D)
                    eptt = OfPoint(mCutPlane, ePt2D)
                    mptt = OfPoint(mCutPlane, apt)
                    tCURVE = New CxArc(sptt, mptt, eptt)
                    ' Skips the point the arc has already used.
                    i += 1
                End If
            Else
                Dim sPt2D As PointDouble = listpt(i)
                Dim ePt2D As PointDouble = listpt(i + 1)
                Dim mPt2D As PointDouble = listPt_2D(i + 1)
                If DictPt_2D(mPt2D) = 0 Then
                    sptt = New CxXYZ(sPt2D.X, sPt2D.Y, pHight)
                    eptt = New CxXYZ(ePt2D.X, ePt2D.Y, pHight)
                    tCURVE = New CxLine(sptt, eptt)
                ElseIf DictPt_2D(mPt2D) = 2 Then    '2表示是圆弧
                    Dim mj As PointDouble = listPt_2D(i)
                    Dim bj = DictPt_2D(mj) + zj / 2
                    Dim origin = New CxXYZ(mj.X, mj.Y, pHight)
                    ' Plan circles also take their plane from casting the section data to CutView.
                    Dim CxC = New CxArc(origin, bj, 0, 360, DirectCast(mCutPlane, CutView).CxPlane)
                    tCURVE = CxC
                Else
                    Dim apt As PointDouble = listpt(i + 2)
                    sptt = New CxXYZ(sPt2D.X, sPt2D.Y, pHight)
                    eptt = New CxXYZ(ePt2D.X, ePt2D.Y, pHight)
                    mptt = New CxXYZ(apt.X, apt.Y, pHight)
                    tCURVE = New CxArc(sptt, mptt, eptt)
                    i += 1
                End If
            End If

            AllCurve.Add(tCURVE)
        Next
    End Sub

    ''' <summary>
    ''' Totals the blocks over all groups in both views. Returns True when the section data is
    ''' missing or the totals match, and False when they differ, e.g. totals 12 and 12 give True.
    ''' </summary>
    Private Shadows Function IsLineObjpmNum(pCutPlane As CutView, mCutPlane As CutViewData) As Boolean
        If mCutPlane Is Nothing OrElse mCutPlane.ListLineObjpm Is Nothing Then
            Return True
        End If
        Dim num1 = 0, num2 As Integer = 0
        For Each lineObjPm In pCutPlane.ListLineObjpm
            num1 += DirectCast(lineObjPm, UnionBlock).data.Count
        Next
        For Each lineObjPm In mCutPlane.ListLineObjpm
            num2 += DirectCast(lineObjPm, UnionBlock).data.Count
        Next
        If Not (num1 = num2) Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Opposite sense to the CutView overload: False when the totals match and True when they
    ''' differ; the section data must not be Nothing.
    ''' </summary>
    Private Shadows Function IsLineObjpmNum(pPlane As PlaneView, mCutPlane As CutViewData) As Boolean
        Dim num1 = 0, num2 As Integer = 0
        For Each lineObjPm In pPlane.ListLineObjpm
            num1 += DirectCast(lineObjPm, UnionBlock).data.Count
        Next
        For Each lineObjPm In mCutPlane.ListLineObjpm
            num2 += DirectCast(lineObjPm, UnionBlock).data.Count
        Next
        If num1 = num2 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Finds annotation pid in both sections, converts each to curves and returns the section whose
    ''' bar is longer, with ties returning the start section. If either annotation is missing,
    ''' tCutPlane is left unchanged.
    ''' </summary>
    Private Sub GetMaxPlane(pCutPlane As CutView, pid As Integer, sCutPlane As CutViewData, eCutPlane As CutViewData,
                            ByRef tCutPlane As CutViewData, IsCutPlane As Boolean)
        Dim pLimb1 As DbGjInfo = Nothing
        Dim pLimb2 As DbGjInfo = Nothing
        Dim tMxLimbCustom1 As New MxDrawFunction.LimbCustomTool(pCutPlane.Id, bhc, sCutPlane.ListLineObjpm, pid, pLimb1, Nothing, Nothing)
        Dim tMxLimbCustom2 As New MxDrawFunction.LimbCustomTool(pCutPlane.Id, bhc, eCutPlane.ListLineObjpm, pid, pLimb2, Nothing, Nothing)

        Dim listCurve331 = New List(Of CxCurve)()
        Dim listCurve332 = New List(Of CxCurve)()
        If pLimb1.obj Is Nothing OrElse pLimb2.obj Is Nothing Then
            Return
        End If

        Me.GetListCurve(pLimb1, sCutPlane, listCurve331, IsCutPlane, 0)
        Me.GetListCurve(pLimb2, eCutPlane, listCurve332, IsCutPlane, 0)
        Dim slen = 0.0
        Dim elen = 0.0
        For Each item In listCurve331
            slen += item.CalcDistance
        Next
        For Each item In listCurve332
            elen += item.CalcDistance
        Next
        ' Each length is the sum of curve CalcDistance values after the merge inside GetListCurve.
        If slen >= elen Then
            tCutPlane = sCutPlane
        Else
            tCutPlane = eCutPlane
        End If
    End Sub
    ''' <summary>
    ''' Same choice for plan sections, using the plane view's id in the LimbCustomTool lookups.
    ''' </summary>
    Private Sub GetMaxPlane(pPlane As PlaneView, pid As Integer, sCutPlane As CutViewData, eCutPlane As CutViewData,
                            ByRef tCutPlane As CutViewData, IsCutPlane As Boolean)
        Dim pLimb1 As DbGjInfo = Nothing
        Dim pLimb2 As DbGjInfo = Nothing
        Dim tMxLimbCustom1 As New MxDrawFunction.LimbCustomTool(pPlane.Id, bhc, sCutPlane.ListLineObjpm, pid, pLimb1, Nothing, Nothing)
        Dim tMxLimbCustom2 As New MxDrawFunction.LimbCustomTool(pPlane.Id, bhc, eCutPlane.ListLineObjpm, pid, pLimb2, Nothing, Nothing)

        Dim listCurve331 = New List(Of CxCurve)()
        Dim listCurve332 = New List(Of CxCurve)()
        If pLimb1.obj Is Nothing OrElse pLimb2.obj Is Nothing Then
            Return
        End If

        Me.GetListCurve(pLimb1, sCutPlane, listCurve331, IsCutPlane, 0)
        Me.GetListCurve(pLimb2, eCutPlane, listCurve332, IsCutPlane, 0)
        Dim slen = 0.0
        Dim elen = 0.0
        For Each item In listCurve331
            slen += item.CalcDistance
        Next
        For Each item In listCurve332
            elen += item.CalcDistance
        Next
        If slen >= elen Then
            tCutPlane = sCutPlane
        Else
            tCutPlane = eCutPlane
        End If
    End Sub
End Class
