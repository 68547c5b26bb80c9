' Builds rebar geometry and calculation records for Revit elements on top of the calculation base
' class. Point lists become Revit lines, which are resized through base-class routines that work
' on CxCurve copies. The results are then queued as model lines, created as Rebar elements, or
' passed with their expression strings to MyBase.CalcCxRebar or to a SteelModuleDb record. Run
' InitData or InitCreate first: the plane and rebar helpers need m_doc, and the other-steel, hook
' and record methods need ParamMgr. The merge routines splice node offsets onto a bar polyline and
' extend the jsj and gszj strings. Millimetre values are divided by 304.8 to get Revit's internal
' feet.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CXSolidClass
Imports Func
Imports RebarEngine
Imports RebarEngine.Calculate
Imports RebarFunc
Imports RebarFunc.DB
Imports RegexLib
Imports RevitLib
Imports RevitTranCxSolid
Imports SqlDbOperating

'''<summary>
''' 配筋二维钢筋图形生成基类
''' </summary>
''' <remarks></remarks>
Public MustInherit Class BaseGraphy
    Inherits CptCalBase
    Public pillarSolids As Autodesk.Revit.DB.Solid() = Nothing
    ''' <summary>
    ''' Document used by the plane helpers and by Rebar.CreateFromCurves. It is set by both InitData
    ''' and InitCreate.
    ''' </summary>
    Public m_doc As Document = Nothing
    Public m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
    Public curEle As Element
    Public CElem As CInstance
    Public eleFloor As Element = Nothing
    ''' <summary>
    ''' Taken from ParamMgr by InitData.
    ''' </summary>
    Public ListAllLevels As List(Of Element) = Nothing
    ''' <summary>
    ''' Only copied between instances in InitData(BaseGraphy).
    ''' </summary>
    Public kzdj As String = Nothing

#Region "基本属性设置"

    '构件参数管理器
    Public Property ParamMgr As CalParamManager

#End Region

    '添加模型线3
    Protected Sub AddModelLine(listCurve As List(Of Curve), normal As XYZ, zj As Double, lb As String)
        ' If no normal is given, it comes from the curves' own plane, with the upward default for
        ' a single curve. It can still end up Nothing when no plane can be built.
        If normal Is Nothing Then
            normal = GetLayerNormal(listCurve)
        End If

        ' Lengths are adjusted with isLeft False before the model line is stored, so the queued
        ' line already carries the resized ends.
        Dim curves = AdjustCurvesSkinLength1(listCurve, False, lb, zj)


        Dim modelCurve As New ModelLineClass(curves.ToArray, normal)
        ' Nothing is drawn here. The model line is only added to the shared RebarCreateClass
        ' collection, to be consumed elsewhere.
        RebarCreateClass.Const_Model_Curve.Add(modelCurve)
    End Sub

    '添加模型线2
    Protected Sub AddModelLine(listXyz As List(Of XYZ), normal As XYZ, reinInfo As ReinInfoAnalyClass)

        ' Consecutive points become n−1 segments. Two equal neighbouring points would make
        ' Line.CreateBound throw, and fewer than two points give an empty list.
        Dim listCurve As New List(Of Curve)
        For i = 0 To listXyz.Count - 2
            listCurve.Add(Line.CreateBound(listXyz(i), listXyz(i + 1)))
        Next
        AddModelLine(listCurve, normal, reinInfo.zj, reinInfo.lb)

    End Sub

    '初始化
    Public Sub InitData(pCalParam As CalParamManager)
        Me.ParamMgr = pCalParam
        Me.ListAllLevels = pCalParam.ListAllLevels
        ' The document comes from the shared module, not from pCalParam.
        Me.m_doc = RebarFunc.PubModule.m_doc
        m_app = m_doc.Application
    End Sub

    Public Sub InitData(ByVal curObj As BaseGraphy)
        ' Runs the ParamMgr overload first, so levels and document are set before the rest of the
        ' context is taken from curObj.
        InitData(curObj.ParamMgr)
        kzdj = curObj.kzdj
        curEle = curObj.curEle
        CElem = curObj.CElem
        ClassName = curObj.ClassName
        eleFloor = curObj.eleFloor
        DrawGJZSGraph = curObj.DrawGJZSGraph
        SaveFamilyCol = curObj.SaveFamilyCol
        SaveInstanceCol = curObj.SaveInstanceCol
        SaveColGJ = curObj.SaveColGJ
        ArrangeInfosPL = curObj.ArrangeInfosPL
        CBase = curObj.CBase
    End Sub

    ''' <summary>
    ''' Lighter setup that leaves ParamMgr untouched. Methods that read ParamMgr still need
    ''' InitData.
    ''' </summary>
    Public Sub InitCreate(ByVal doc As Document, ByVal elem As Element, className As String)
        Me.m_doc = doc
        Me.m_app = doc.Application
        Me.ClassName = className
        Me.curEle = elem
    End Sub

    ''' <summary>
    ''' 计算合并的节点(不可扣减) 直接在node的子元素中返回结果
    ''' </summary>
    ''' <param name="begNode"></param>
    ''' <param name="endNode"></param>
    ''' <remarks></remarks>
    Protected Sub CalculateTheMergeNode2(reinInfo As ReinInfoAnalyClass, begNode As RvtNodeExpressClass, endNode As RvtNodeExpressClass, listJSS As List(Of String), ListGSZJ As List(Of String), ByRef listXyz As List(Of XYZ), ByRef jsj As String, ByRef gszj As String)

        ' listpt must hold at least two points, because the first and last segments give the bar
        ' direction. Each offset of a node adds one point: before the start for begNode, after the
        ' end for endNode.
        Dim listpt = GraphicOperation.CombineThreedCurve(listXyz)
        If begNode IsNot Nothing Then
            For i = 0 To begNode.pOffsetData.OffsetData.Count - 1
                Dim offsetData = begNode.pOffsetData.OffsetData(i)
                ' normal is the unit direction of this offset leg, and len is its length in feet.
                Dim normal = offsetData.vert.Normalize
                Dim len = offsetData.len
                ' dir is recomputed on each pass, because the previous pass inserted a new first
                ' point.
                Dim dir = (listpt(1) - listpt(0)).Normalize
                Dim tptPt = listpt(0) + normal * len
                Dim splitPt As XYZ = Nothing
                '1000-20201027需求增加判断 梯筋不需要计算搭接
                If dir.IsAlmostEqualTo(-normal) Then
                    Dim angCalPt = tptPt
                    splitPt = angCalPt
                Else
                    '计算搭接切割点
                    Dim ptdir = (listpt(0) - tptPt).Normalize
                    ' The angle between the leg and the bar, in degrees, selects the lap length.
                    ' Example: bar from (0,0,0) to (10,0,0) and leg (0,0,1) with len 1. This gives
                    ' ptdir (0,0,-1), so the angle is 90°.
                    Dim ang = CxMath.RadianToAngle(ptdir.AngleTo(dir))
                    Dim scarfskin = GetScarfskinResize(reinInfo.lb, reinInfo.zj, ang)
                    Dim scarfskinDb As Double = scarfskin / 304.8
                    ' For the first leg the lap is added to the first length entry and the point
                    ' stays put. Later legs instead move the current start point forward along dir
                    ' by the lap.
                    If i = 0 Then
                        '第一段则修改箍筋的净长
                        listJSS(0) = Math.Round((listJSS(0) + scarfskin))
                    Else
                        listpt(0) += dir * scarfskinDb
                    End If
                    ' The leg end is pulled back by the lap. In the 90° example with lap S mm, the
                    ' point is (0,0,1−S/304.8).
                    splitPt = listpt(0) + normal * (len - scarfskinDb)
                End If
                ' Inserting at index 0 makes the new point the start for the next offset.
                listpt.Insert(0, splitPt)
            Next
            ' The node's own expressions go in front, so list order matches the point order.
            listJSS.Insert(0, begNode.jsj)
            ListGSZJ.Insert(0, begNode.gszj)

        End If
        If endNode IsNot Nothing Then
            For i = 0 To endNode.pOffsetData.OffsetData.Count - 1
                Dim offsetData = endNode.pOffsetData.OffsetData(i)
                ' Mirrors the start side, using the last segment and appending points at the end.
                Dim normal = offsetData.vert
                Dim len = offsetData.len
                Dim dir = (listpt(listpt.Count - 1) - listpt(listpt.Count - 2)).Normalize
                Dim tptPt = listpt(listpt.Count - 1) + normal * len
                '1000-20201027需求增加判断 梯筋不需要计算搭接
                Dim splitPt As XYZ = Nothing
                ' At the end side, a leg in line with the bar has the same direction as dir, not
                ' the opposite one.
                If dir.IsAlmostEqualTo(normal) Then
                    Dim angCalPt = tptPt
                    splitPt = angCalPt
                Else
                    Dim ptdir = (listpt(listpt.Count - 1) - tptPt).Normalize
                    ' Measured against -dir, so the angle is taken on the same side as at the
                    ' start.
                    Dim ang = CxMath.RadianToAngle(ptdir.AngleTo(-dir))
                    Dim scarfskin = GetScarfskinResize(reinInfo.lb, reinInfo.zj, ang)
                    Dim scarfskinDb As Double = scarfskin / 304.8
                    If i = 0 Then
                        '第一段则修改箍筋的净长
                        listJSS(listJSS.Count - 1) = Math.Round((listJSS(listJSS.Count - 1) + scarfskin))
                    Else
                        listpt(listpt.Count - 1) += -dir * scarfskinDb
                    End If
                    splitPt = listpt(listpt.Count - 1) + normal * (len - scarfskinDb)
                End If
                listpt.Add(splitPt)
            Next
            listJSS.Add(endNode.jsj)
            ListGSZJ.Add(endNode.gszj)
        End If
        listXyz = GraphicOperation.CombineThreedCurve(listpt)
        '根据需求110-增加以下修改
        jsj = ""
        For Each jssStr In listJSS
            jsj = jsj + jssStr + ""
        Next
        gszj = ""
        For Each gszjStr In ListGSZJ
            gszj = gszj + gszjStr + ""
        Next
        jsj = jsj.TrimEnd("+")
        gszj = gszj.TrimEnd("+")
    End Sub

    ''' <summary>
    ''' 计算合并的节点(不可扣减) 直接在node的子元素中返回结果
    ''' </summary>
    ''' <param name="begNode"></param>
    ''' <param name="endNode"></param>
    ''' <remarks></remarks>
    Protected Sub CalculateTheMergeNode(reinInfo As ReinInfoAnalyClass, begNode As RvtNodeExpressClass, endNode As RvtNodeExpressClass, ByRef listXyz As List(Of XYZ), ByRef jsj As String, ByRef gszj As String)
        ' Same lap geometry as CalculateTheMergeNode2, with two differences. The node expressions
        ' are joined straight onto jsj and gszj. Every leg, including the first, moves the end
        ' point by the lap instead of changing a length entry.
        Dim listpt = GraphicOperation.CombineThreedCurve(listXyz)
        If begNode IsNot Nothing Then
            ' Start-node text goes before the existing expression, and end-node text after it.
            jsj = begNode.jsj + "" + jsj
            gszj = begNode.gszj + "" + gszj
            For i = 0 To begNode.pOffsetData.OffsetData.Count - 1
                Dim offsetData = begNode.pOffsetData.OffsetData(i)
                Dim normal = offsetData.vert.Normalize
                Dim len = offsetData.len
                Dim dir = (listpt(1) - listpt(0)).Normalize
                Dim tptPt = listpt(0) + normal * len
                Dim splitPt As XYZ = Nothing
                '1000-20201027需求增加判断 梯筋不需要计算搭接
                If dir.IsAlmostEqualTo(-normal) Then
                    Dim angCalPt = tptPt
                    splitPt = angCalPt
                Else
                    '计算搭接切割点
                    Dim ptdir = (listpt(0) - tptPt).Normalize
                    Dim ang = CxMath.RadianToAngle(ptdir.AngleTo(dir))
                    Dim scarfskin = GetScarfskinResize(reinInfo.lb, reinInfo.zj, ang)
                    Dim scarfskinDb As Double = scarfskin / 304.8
                    ' The bar end is shifted along dir by the lap, and the leg is shortened by the
                    ' same amount.
                    listpt(0) += dir * scarfskinDb
                    splitPt = listpt(0) + normal * (len - scarfskinDb)
                End If
                listpt.Insert(0, splitPt)

            Next
        End If
        If endNode IsNot Nothing Then
            jsj = jsj + "" + endNode.jsj
            gszj = gszj + "" + endNode.gszj
            For i = 0 To endNode.pOffsetData.OffsetData.Count - 1
                Dim offsetData = endNode.pOffsetData.OffsetData(i)
                Dim normal = offsetData.vert
                Dim len = offsetData.len
                Dim dir = (listpt(listpt.Count - 1) - listpt(listpt.Count - 2)).Normalize
                Dim tptPt = listpt(listpt.Count - 1) + normal * len
                '1000-20201027需求增加判断 梯筋不需要计算搭接
                Dim splitPt As XYZ = Nothing
                If dir.IsAlmostEqualTo(normal) Then
                    Dim angCalPt = tptPt
                    splitPt = angCalPt
                Else
                    Dim ptdir = (listpt(listpt.Count - 1) - tptPt).Normalize
                    Dim ang = CxMath.RadianToAngle(ptdir.AngleTo(-dir))
                    Dim scarfskin = GetScarfskinResize(reinInfo.lb, reinInfo.zj, ang)
                    Dim scarfskinDb As Double = scarfskin / 304.8
                    listpt(listpt.Count - 1) += -dir * scarfskinDb
                    splitPt = listpt(listpt.Count - 1) + normal * (len - scarfskinDb)
                End If
                listpt.Add(splitPt)
            Next
        End If
        listXyz = GraphicOperation.CombineThreedCurve(listpt)
    End Sub

    ''' <summary>
    ''' 计算合并的节点(可扣减) 只有其他钢筋才是可扣减的
    ''' </summary>
    ''' <param name="begNode"></param>
    ''' <param name="endNode"></param>
    ''' <remarks></remarks>
    Protected Sub CalculateTheMergeNode(begNode As NodeCalcClass, endNode As NodeCalcClass, ByRef listXyz As List(Of XYZ), ByRef jsj As String, ByRef gszj As String)

        ' Node points are spliced in as they are, with no lap. Only the collinear joints are
        ' removed.
        listXyz = GraphicOperation.CombineThreedCurve(listXyz)
        Dim listpt As New List(Of XYZ)
        If begNode IsNot Nothing Then
            jsj = begNode.jsj + "" + jsj
            gszj = begNode.gszj + "" + gszj
            For Each pt In begNode.arrXyz
                listpt.Add(pt)
            Next
        End If
        '去除共线的点
        For i = 0 To listXyz.Count - 1
            ' Compares the node's last point-to-bar-start vector with the first bar segment. If
            ' the angle is 0, 180 or NaN, the bar start is skipped so that no straight-through
            ' joint remains. This needs at least two bar points.
            If i = 0 AndAlso listpt.Count > 0 Then
                Dim vec1 = listXyz(i) - listpt(listpt.Count - 1)
                Dim vec2 = listXyz(i + 1) - listXyz(i)
                Dim ang = ThreeDCalcClass.Get3DTwoLineAngle(vec1, vec2)
                ' Example: node points (-5,0,0),(-1,0,0) and bar (0,0,0),(10,0,0). The angle is 0,
                ' so (0,0,0) is dropped and the result is (-5,0,0),(-1,0,0),(10,0,0).
                If (ang = 0 OrElse ang = 180) OrElse Double.IsNaN(ang) Then
                    Continue For
                End If
            End If
            listpt.Add(listXyz(i))
        Next
        If endNode IsNot Nothing Then
            jsj = jsj + "" + endNode.jsj
            gszj = gszj + "" + endNode.gszj
            For i = 0 To endNode.arrXyz.Count - 1
                Dim pt = endNode.arrXyz(i)
                ' Only the end node's first point is checked. If it is collinear with the last
                ' segment, it replaces the last point instead of being added after it.
                If i = 0 Then
                    Dim vec1 = listpt(listpt.Count - 1) - listpt(listpt.Count - 2)
                    Dim vec2 = pt - listpt(listpt.Count - 1)
                    Dim ang = ThreeDCalcClass.Get3DTwoLineAngle(vec1, vec2)
                    If (ang = 0 OrElse ang = 180) OrElse Double.IsNaN(ang) Then
                        listpt(listpt.Count - 1) = pt
                        Continue For
                    End If
                End If
                listpt.Add(pt)
            Next
        End If
        listXyz = listpt
    End Sub

    ''' <summary>
    ''' 给表达式添加
    ''' </summary>
    ''' <param name="jssResult"></param>
    ''' <param name="tempGszj"></param>
    ''' <param name="jsj"></param>
    ''' <param name="gszj"></param>
    ''' <remarks></remarks>
    Protected Sub AddExpress(jssResult As JssResult, tempGszj As String, ByRef jsj As String, ByRef gszj As String)
        ' A result of zero or less leaves both strings unchanged.
        If jssResult.Value > 0 Then
            jsj = jsj + "" + jssResult.Express
            gszj = gszj + "" + tempGszj
        End If
    End Sub

    Protected Function BoolIsAddHook(lb As String, isAddHook As Boolean) As Boolean
        Dim ret As Boolean = False
        ' True only when hooks are requested and lb is exactly "E", compared case-sensitively.
        ' Because of AndAlso, lb is not read when isAddHook is False.
        If isAddHook AndAlso lb.Equals("E") Then
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' 计算其他钢筋
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="levelEle"></param>
    ''' <remarks></remarks>
    Public Sub CalcOtherSteelResult(elem As Element, levelEle As Element, kzdj As String, tqd As String, djjtmjbfl As String, djType As String)
        ' The lookup key joins the element's type id and the level id. OtherRibCalcDic must
        ' already have an entry under that key, or the method does nothing.
        Dim key = elem.GetTypeId.ToString + "" + levelEle.Id.ToString
        Dim listOtherSteelData As List(Of OtherSteelData) = Nothing
        ParamMgr.CustomPrjParam.OtherRibCalcDic.TryGetValue(key, listOtherSteelData)
        If listOtherSteelData Is Nothing OrElse listOtherSteelData.Count = 0 Then Exit Sub
        Dim calClassName = listOtherSteelData(0).ClassName
        Dim GangJinNaiHuoXing = RevitDBOClass.GetPropertyValue(elem, "耐火性能", m_doc)
        ' The class name of the first entry, checked together with the element's property value,
        ' decides for the whole list whether any other steel is calculated.
        If RebarProperUtility.JudgeClassType(calClassName, GangJinNaiHuoXing) = False Then Exit Sub
        Dim judgeGJNHXX As String = GangJinNaiHuoXing
        ' judgeGJNHXX takes djType as it was passed in, before the blank fallback below fills
        ' djType.
        If GangJinNaiHuoXing = "Default" Then judgeGJNHXX = djType
        If String.IsNullOrWhiteSpace(djType) Then
            djType = RebarProperUtility.GetTypeNameDJ(GangJinNaiHuoXing)

        End If

        For Each c In listOtherSteelData
            Dim gjxx = c.Jh
            Dim zj = c.Dgcd
            Dim Gs As Integer = c.Gs
            Dim klx As String = c.Jss
            Dim gszj = c.Gszj
            Dim SJKZIndexJSS = c.Th
            ' The count is prefixed to c.Gjxx so the regex parser sees the full notation. Two
            ' values are then read from the parsed collection.
            Dim gjxxGs = Gs & c.Gjxx
            Dim WQTZCalStr = c.Wqtzjss
            Dim JSSJPArseResult As Collection = RegexClass.JXCJRebarParam(gjxxGs)
            Dim groupSpace As Double = JSSJPArseResult("")
            Dim TDJsEle As String = JSSJPArseResult("")
            Dim CxRebar = New CxRebarDataClass(Gs, SJKZIndexJSS, False, "", "")
            ' Each entry is passed on to the base calculation with the shared CBase context.
            MyBase.CalcCxRebar(CBase, CxRebar, GangJinNaiHuoXing, djType, judgeGJNHXX, c.Jh, c.Gjxx, groupSpace, TDJsEle, c.Jh, c.Jss, c.Gszj, "", 0, 0, 0, 0, "")
        Next
    End Sub

    Protected Function AdjustCurvesSkinLength1(listCurve As List(Of Curve), isLeft As Boolean, LB As String, ZJ As Double) As List(Of Curve)
        ' Round trip: Revit curves to CxCurve, resized by the base class, then back to Revit
        ' curves in the same order.
        Dim cxCurves As List(Of CxCurve) = TransformCxAndRvt.RvtCurveToCxCurves(listCurve)
        cxCurves = MyBase.AdjustCurvesSkinLength(cxCurves, isLeft, LB, ZJ)
        Return TransformCxAndRvt.CxListCurveToRvtListCurve(cxCurves)
    End Function

    Protected Function GetRVTResize(LB As String, ZJ As Double, curve As Curve, preCurve As Curve, nextCurve As Curve) As Double
        ' Returns 0 unless at least one of the three curves is a Line. A Nothing curve counts as
        ' not a Line here.
        If Not TypeOf curve Is Line AndAlso Not TypeOf preCurve Is Line AndAlso Not TypeOf nextCurve Is Line Then
            Return 0
        Else
            Dim cxCur As CxCurve = Nothing
            ' Only non-null curves are converted, so missing neighbours reach GetResize as
            ' Nothing.
            If curve IsNot Nothing Then cxCur = TransformCxAndRvt.RvtCurveToCxCurve(curve)
            Dim cxPre As CxCurve = Nothing
            If preCurve IsNot Nothing Then cxPre = TransformCxAndRvt.RvtCurveToCxCurve(preCurve)
            Dim cxNext As CxCurve = Nothing
            If nextCurve IsNot Nothing Then cxNext = TransformCxAndRvt.RvtCurveToCxCurve(nextCurve)
            Return MyBase.GetResize(LB, ZJ, cxCur, cxPre, cxNext)
        End If
    End Function

    Public Sub CalcNewRebar(gjxx As String, gjName As String, extensionName As String, zj As Double, lb As String, hzType As String, delMark As String, djTypeName As String, listXyz As List(Of XYZ), jsj As String, gszj As String, barType As RebarBarType, gs As Integer, gsJss As String, space As Double, normal As XYZ, isAddHook As Boolean, beg_hook As String, end_hook As String, rebarStyle As RebarStyle, sHooko As RebarHookOrientation, eHooko As RebarHookOrientation, Optional isTowardsUp As Boolean = True, Optional listCurve As List(Of Curve) = Nothing, Optional isResizeSkin As Boolean = True)
        Dim cxStyle As CxRebarStyle
        Dim cxCurves As List(Of CxCurve)
        Dim cxNormal As CxXYZ
        Dim cxRebar As CxRebarDataClass
        ' Only point-built curves are skin-adjusted. A listCurve supplied by the caller is used as
        ' it is.
        If listCurve Is Nothing Then
            listCurve = New List(Of Curve)
            For i = 0 To listXyz.Count - 2
                Dim tmpCurve As Curve = Line.CreateBound(listXyz(i), listXyz(i + 1))
                listCurve.Add(tmpCurve)
            Next
            If isResizeSkin Then listCurve = AdjustCurvesSkinLength1(listCurve, False, lb, zj)
        End If
        cxStyle = CxRebarStyle.Standard
        ' Only StirrupTie keeps its style. Every other Revit style becomes Standard.
        If rebarStyle = RebarStyle.StirrupTie Then cxStyle = CxRebarStyle.StirrupTie
        cxCurves = Nothing
        If listCurve IsNot Nothing Then cxCurves = RvtCurvesToCxCurves(listCurve)
        cxNormal = Nothing
        If normal IsNot Nothing Then cxNormal = TransformCxAndRvt.RvtXYZToCxXYZ(normal)
        cxRebar = New CxRebarDataClass(cxStyle, cxCurves, cxNormal, gs, space, isAddHook, beg_hook, end_hook, CxHookOrient.Left, CxHookOrient.Left)
        ' CBase must be a CalParentBase, because its Id and Name are read through DirectCast.
        MyBase.CalcCxRebar(CBase, cxRebar, ClassName, DirectCast(CBase, CalParentBase).Id, DirectCast(CBase, CalParentBase).Name, gjName, extensionName, gjxx, zj, lb, hzType, djTypeName, jsj, gszj, gsJss, 0, 0, 0)
    End Sub

    Public Shared Sub RefreshRebarDataOfHandCalc(doc As Document, listEle As List(Of Element), mCalParamMgr As CalParamManager)
        Dim ids As String = ""
        Dim sql As String
        Dim ds As DataSet
        ' Each element contributes its own id and any numeric ids from the listed property. Tokens
        ' that are empty or not numeric, such as those from ",,", are dropped.
        For Each ele In listEle
            Dim idStr = ele.Id.ToString
            Dim relIds = RevitDBOClass.GetPropertyValue(ele, "", doc)
            If relIds IsNot Nothing AndAlso relIds <> "" Then
                Dim listId = relIds.Split(","c).ToList
                For Each idItem In listId
                    If idItem <> "" AndAlso idItem IsNot Nothing AndAlso IsNumeric(idItem) Then
                        idStr = idStr + "" + idItem
                    End If
                Next
            End If
            ' The first id string starts the list, and later ones are added after a separator.
            If ids.Length = 0 Then
                ids = idStr
            Else
                ids = ids + "" + idStr
            End If
        Next
        sql = "" + ids + ""
        ds = Nothing
        SqlPublicModule.g_db.QueryInterfacePara(sql, ds, "")
        ' The method stops if the query returns no table or no rows.
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each row As DataRow In ds.Tables(0).Rows
            Dim steelModule As New SteelModuleDb(row)
            ' A row is skipped when no calculation object can be created for its Fid. Otherwise
            ' the record is initialised, recalculated and written back.
            Dim calObj As CalBase = RebarEngine.PubModule.CalDoc.CreateCalBase(steelModule.Fid)
            If calObj Is Nothing Then
            Else
                steelModule.InitCalcModule(calObj, calObj.Kzdj, calObj.Tqd, calObj.JTBFL, RebarEngine.PubModule.CalDoc.PrjMgr)
                steelModule.ReCalcModeValue()
                GjResultUtility.updateRebarToDB(steelModule)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps a Nothing input as Nothing, so callers can tell "no curves" apart from an empty list.
    ''' </summary>
    Private Function RvtCurvesToCxCurves(listCurve As List(Of Curve)) As List(Of CxCurve)
        If listCurve Is Nothing Then
            Return Nothing
        Else
            Dim listCx As New List(Of CxCurve)
            For Each c In listCurve
                Dim cxCur = TransformCxAndRvt.RvtCurveToCxCurve(c)
                listCx.Add(cxCur)
            Next
            Return listCx
        End If
    End Function

    Public Sub SetNewSteelModule(ele As Element, gjmc As String, gjxx As String, zj As Double, lb As String, thid As Integer, jsj As String, gszj As String, gs As Integer, gsjss As String, jtgs As Integer, wqtzjss As String, rebar As Rebar, eleFloor As Element, hzType As String, delMark As String, djTypeName As String, location As String, rebarIdStr As String)
        Dim steelModule As New SteelModuleDb()
        ' The Rebar id is used when a rebar is given. A non-blank rebarIdStr still overrides the
        ' id string below.
        If rebar IsNot Nothing Then
            steelModule.Id = rebar.Id.IntegerValue
            steelModule.RebarIdStr = rebar.Id.ToString
        End If
        If Not String.IsNullOrWhiteSpace(rebarIdStr) Then steelModule.RebarIdStr = rebarIdStr
        steelModule.Th = gjmc
        steelModule.Gh = gjxx
        steelModule.Zj = CStr(zj)
        steelModule.Lb = lb
        steelModule.ThId = thid
        steelModule.Gs = gs
        steelModule.Jsj = jsj
        steelModule.Gszj = gszj
        ' Wqtzjss is stored only when the project settings enable it, and Gsjss only when it is
        ' non-empty.
        If ParamMgr.CustomPrjParam.IsCalcWqtzz() Then steelModule.Wqtzjss = wqtzjss
        If gsjss IsNot Nothing AndAlso gsjss.Length > 0 Then steelModule.Gsjss = gsjss
        steelModule.Jtgs = jtgs
        steelModule.Zhujie = ele.Name.Replace("", "")
        steelModule.Fid = ele.Id.IntegerValue
        ' eleFloor must be set, since its id selects the floor name.
        steelModule.Type = RebarEngine.PubModule.CalDoc.LevelMgr.GetFloorName(eleFloor.Id.IntegerValue)
        steelModule.Name = hzType
        steelModule.DelMark = DefineCatalogueOfBatchArrange.GetNeedArrangeComponentNameParent(GetEffectiveDeleteMarkName())
        steelModule.DjTypeName = djTypeName
        steelModule.Location = location
        ' The record must be initialised with CElem's values before ReCalcModeValue. Only then is
        ' it added to the result manager.
        steelModule.InitCalcModule(CBase, CElem.Kzdj, CElem.Tqd, CElem.JTBFL, ParamMgr.CustomPrjParam)
        steelModule.ReCalcModeValue()
        RebarEngine.PubModule.CalDoc.CalResultMgr.AddGjmodeRebar(steelModule)
    End Sub

    Protected Function GetEffectiveDeleteMarkName() As String
        Dim markName As String = ClassName
        ' Falls back to CElem's class name when ClassName is blank. This requires CElem to be a
        ' CElement.
        If String.IsNullOrWhiteSpace(ClassName) OrElse ClassName = "" Then markName = DirectCast(CElem, CElement).ClassName
        Return markName
    End Function

    Public Function GetRebarHookType(hooktype As String) As RebarHookType
        ' A blank name returns Nothing, which Rebar.CreateFromCurves treats as no hook.
        If String.IsNullOrWhiteSpace(hooktype) Then
            Return Nothing
        Else
            Return ParamMgr.RvtRebarParam.GetRebarHookType(hooktype)
        End If
    End Function

    Public Function CreateReBarByCurve(host As Element, barType As RebarBarType, listCurve As IList(Of Curve), normal As XYZ, Optional rebarStyle As RebarStyle = RebarStyle.Standard, Optional startHook As RebarHookType = Nothing, Optional endHook As RebarHookType = Nothing, Optional sHooko As RebarHookOrientation = RebarHookOrientation.Left, Optional eHooko As RebarHookOrientation = RebarHookOrientation.Left, Optional useExistingShapeIfPossible As Boolean = True, Optional createNewShape As Boolean = True) As Rebar
        ' A normal reported as unset is replaced by the curves' plane normal, with the upward
        ' default.
        If ThreeDCalcClass.IsXYZDblNothing(normal) Then normal = GetLayerNormal(listCurve, True)
        Dim newRebar As Rebar = Rebar.CreateFromCurves(m_doc, rebarStyle, barType, startHook, endHook, host, normal, listCurve, sHooko, eHooko, useExistingShapeIfPossible, createNewShape)
        ' Orientation is set again on both ends, index 0 for the start and 1 for the end, after
        ' creation.
        newRebar.SetHookOrientation(0, sHooko)
        newRebar.SetHookOrientation(1, eHooko)
        Return newRebar
    End Function

    Public Function GetLayerNormal(listXyz As List(Of XYZ)) As XYZ
        ' Fewer than three points give a single line, which does not define a plane, so Nothing is
        ' returned.
        If listXyz Is Nothing OrElse listXyz.Count < 3 Then
            Return Nothing
        Else
            Dim listCurve As New List(Of Curve)
            For i = 0 To listXyz.Count - 2
                listCurve.Add(Line.CreateBound(listXyz(i), listXyz(i + 1)))
            Next
            Dim curveArr As New CurveArray
            For Each c In listCurve
                curveArr.Append(c)
            Next
            ' The plane comes from the version helper. If it gives no plane, Nothing is returned.
            Dim layerPlane = RevitVersionClass.NewPlane(m_doc, curveArr)
            If layerPlane Is Nothing Then
                Return Nothing
            Else
                Dim normal = layerPlane.Normal
                Return normal
            End If
        End If
    End Function

    Public Function GetLayerNormal(xyzArr As XYZ()) As XYZ
        Dim normal As XYZ
        If xyzArr Is Nothing OrElse xyzArr.Length < 3 Then
            normal = Nothing
        Else
            ' Same as the list overload, but an exception from line creation or plane building
            ' also yields Nothing.
            Try
                Dim listCurve As New List(Of Curve)
                For i = 0 To xyzArr.Length - 2
                    listCurve.Add(Line.CreateBound(xyzArr(i), xyzArr(i + 1)))
                Next
                Dim curveArr As New CurveArray
                For Each c In listCurve
                    curveArr.Append(c)
                Next
                Dim layerPlane = RevitVersionClass.NewPlane(m_doc, curveArr)
                If layerPlane Is Nothing Then
                    normal = Nothing
                Else
                    normal = layerPlane.Normal
                End If
            Catch ex As Exception
                normal = Nothing
            End Try
        End If
        Return normal
    End Function

    Public Function GetLayerNormal(temp_gj As IList(Of Curve), Optional isTowardsUp As Boolean = True) As XYZ
        ' A single curve cannot define a plane, so a helper line is added from a point one unit
        ' above the start (below when isTowardsUp is False). Example: the line (0,0,0)-(10,0,0)
        ' with the helper from (0,0,1) gives a plane through X and Z, so the normal lies along Y.
        ' An empty list throws here.
        If temp_gj.Count < 2 Then
            Dim upDir As New XYZ(0, 0, 1)
            If Not isTowardsUp Then upDir = New XYZ(0, 0, -1)
            Dim begPt = temp_gj(0).GetEndPoint(0)
            Dim endPt = temp_gj(0).GetEndPoint(1)
            Dim extPt = ThreeDCalcClass.GetExpendPt(begPt, upDir, 1)
            Dim listCurve As New List(Of Curve)
            listCurve.Add(Line.CreateBound(extPt, begPt))
            listCurve.Add(Line.CreateBound(begPt, endPt))
            ' The recursive call gets two curves and so goes to the plane branch.
            Return GetLayerNormal(listCurve, isTowardsUp)
        Else
            Dim curveArr As New CurveArray
            For Each c In temp_gj
                curveArr.Append(c)
            Next
            Dim layerPlane = RevitVersionClass.NewPlane(m_doc, curveArr)
            If layerPlane Is Nothing Then
                Return Nothing
            Else
                Dim normal = layerPlane.Normal
                Return normal
            End If
        End If
    End Function

    Public Sub GetRebarPro(rebar As Rebar, gjType As String, host As Element)
        If rebar Is Nothing Then Exit Sub
        RevitDBOClass.AddProperty(rebar, RevitDBOClass.GetEntity("", m_doc, Nothing, ""))
        ' A Nothing gjType also compares equal to "" in Visual Basic, so it takes the literal
        ' branch.
        If gjType = "" Then
            RevitDBOClass.SetPropertyValue(rebar, "耐火性能", "", m_doc)
        Else
            RevitDBOClass.SetPropertyValue(rebar, "耐火性能", gjType, m_doc)
        End If
    End Sub

    Public Function ValueIsNotNull(Value As String) As Boolean
        ' False for Nothing, empty and whitespace-only strings.
        If String.IsNullOrWhiteSpace(Value) Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function GetValueByName(name As String) As String
        Return CBase.GetProItemValueByName(name)
    End Function

    Public Function GetCalcSetValueByName(name As String) As String
        Return CBase.GetCalcSetValueByName(name)
    End Function

    Public Function GetNodeSetValueByName(name As String) As String
        Return CBase.GetNodeSetValueByName(name)
    End Function

    Public Function GetValueByName(ColValues As Collection, name As String) As String
        ' Returns an empty string for an empty collection or a missing key. Visual Basic
        ' Collection keys are matched case-insensitively.
        If ColValues Is Nothing OrElse ColValues.Count = 0 Then
            Return ""
        ElseIf Not ColValues.Contains(name) Then
            Return ""
        Else
            Return CStr(ColValues(name))
        End If
    End Function

    Public Function GetSoildCurveIntersetct(soild As Autodesk.Revit.DB.Solid, curve As Curve, Optional isIn As Boolean = True) As List(Of Curve)
        Return RebarGeometry.GetSoildCurveIntersetct(soild, curve, isIn)
    End Function

    Private Function JudgePlaneCurves(oneC As Curve, twoC As Curve, ByRef xyzlist As List(Of XYZ)) As Boolean
        ' Only two Lines can pass. Nothing, arcs and near-parallel pairs all return False without
        ' touching xyzlist.
        If oneC Is Nothing Or twoC Is Nothing Then
            Return False
        Else
            xyzlist = New List(Of XYZ)
            ' Clones are made unbound, so the caller's bounded curves keep their ends.
            Dim oneCurve = oneC.Clone
            Dim oneDir As XYZ = Nothing
            If TypeOf oneCurve Is Line Then oneDir = DirectCast(oneCurve, Line).Direction
            Dim twoCurve = twoC.Clone
            Dim twoDir As XYZ = Nothing
            If TypeOf twoCurve Is Line Then twoDir = DirectCast(twoCurve, Line).Direction
            If oneDir Is Nothing Or twoDir Is Nothing Then
                Return False
            Else
                Dim ang = oneDir.AngleTo(twoDir)
                ' Directions within the tolerance of 0 or π are treated as parallel and have no
                ' single intersection.
                If Math.Abs(ang) < 0.005555555555555556 Or Math.Abs(Math.Abs(ang) - Math.PI) < 0.005555555555555556 Then
                    Return False
                Else
                    oneCurve.MakeUnbound()
                    twoCurve.MakeUnbound()
                    Dim resultArr As IntersectionResultArray = Nothing
                    oneCurve.Intersect(twoCurve, resultArr)
                    If resultArr IsNot Nothing Then
                        For Each res As IntersectionResult In resultArr
                            xyzlist.Add(res.XYZPoint)
                        Next
                        ' Reports True whenever Intersect fills the result array. The points found
                        ' on the infinite lines are returned in xyzlist.
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        End If
    End Function

    Private Function CycleJudgeArrOneTimeCurveSamePlaneList(ArrOneTimeCurveList As List(Of IList(Of Curve)), Num As Integer) As List(Of IList(Of Curve))
        ' Merges neighbouring curve groups in place, starting at Num, when they lie in one plane.
        ' It then recurses from the same index, so a merged group can absorb further neighbours.
        If ArrOneTimeCurveList.Count > 1 And Num <= ArrOneTimeCurveList.Count - 2 Then
            For idx = Num To ArrOneTimeCurveList.Count - 2
                ' The For bound was fixed before the recursive removals shrank the list, so this
                ' check stops indexes that no longer exist.
                If idx > ArrOneTimeCurveList.Count - 2 Then
                    Exit For
                End If
                Dim curCurves = ArrOneTimeCurveList(idx).ToList
                Dim nextCurves = ArrOneTimeCurveList(idx + 1).ToList
                If curCurves.Count > 1 Then
                    Dim curPlane = RebarGeometry.NewPlane(curCurves)
                    If nextCurves.Count > 0 Then
                        ' And binds tighter than Or, so this reads as (both Lines) or (both Arcs).
                        If TypeOf nextCurves(0) Is Line And TypeOf curCurves(curCurves.Count - 1) Is Line Or TypeOf nextCurves(0) Is Arc And TypeOf curCurves(curCurves.Count - 1) Is Arc Then
                            ' A single next curve cannot define a plane alone. It is paired with
                            ' the current group's last curve, after checking that the two lines
                            ' intersect.
                            If nextCurves.Count = 1 Then
                                Dim firstCurve = nextCurves(0)
                                Dim lastCurve = curCurves(curCurves.Count - 1)
                                Dim interPts As List(Of XYZ) = Nothing
                                If Not JudgePlaneCurves(firstCurve, lastCurve, interPts) Then
                                    Continue For
                                End If
                                nextCurves.Add(curCurves(curCurves.Count - 1))
                                nextCurves.Reverse()
                            End If
                            Dim nextPlane = RebarGeometry.NewPlane(nextCurves)
                            ' Normals count as equal through IsAlmostEqualTo or when each
                            ' component differs by less than 0.0001.
                            If curPlane IsNot Nothing And nextPlane IsNot Nothing AndAlso (curPlane.Normal.IsAlmostEqualTo(nextPlane.Normal) OrElse Math.Abs(curPlane.Normal.X - nextPlane.Normal.X) < 0.0001 AndAlso Math.Abs(curPlane.Normal.Y - nextPlane.Normal.Y) < 0.0001 AndAlso Math.Abs(curPlane.Normal.Z - nextPlane.Normal.Z) < 0.0001) Then
                                ' The original next group is merged, not the local copy that
                                ' received the borrowed curve.
                                curCurves.AddRange(ArrOneTimeCurveList(idx + 1).ToList)
                                ArrOneTimeCurveList(idx) = curCurves
                                ArrOneTimeCurveList.RemoveAt(idx + 1)
                                CycleJudgeArrOneTimeCurveSamePlaneList(ArrOneTimeCurveList, idx)
                            End If
                        End If
                    End If
                ElseIf curCurves.Count = 1 Then
                    If nextCurves.Count > 0 Then
                        If TypeOf nextCurves(0) Is Line And TypeOf curCurves(0) Is Line Or TypeOf nextCurves(0) Is Arc And TypeOf curCurves(0) Is Arc Then
                            If nextCurves.Count = 1 Then
                                If TypeOf nextCurves(0) Is Line And TypeOf curCurves(0) Is Line Then
                                    Dim curLine = DirectCast(curCurves(0), Line)
                                    Dim nextLine = DirectCast(nextCurves(0), Line)
                                    Dim unboundCurve = curLine.Clone
                                    unboundCurve.MakeUnbound()
                                    Dim curBeg = curLine.GetEndPoint(0)
                                    Dim curEnd = curLine.GetEndPoint(1)
                                    Dim nextBeg = nextLine.GetEndPoint(0)
                                    Dim nextEnd = nextLine.GetEndPoint(1)
                                    Dim begDist = unboundCurve.Distance(nextBeg)
                                    Dim endDist = unboundCurve.Distance(nextEnd)
                                    Dim ang = curLine.Direction.AngleTo(nextLine.Direction)
                                    ' Nearly parallel lines whose next line lies close to the
                                    ' current line's infinite extension are joined into one line.
                                    ' The span runs from curBeg to nextEnd, or from nextBeg to
                                    ' curEnd when the first pair coincides.
                                    If Math.Abs(ang) < 0.016666666666666666 Or Math.Abs(Math.Abs(ang) - Math.PI) < 0.016666666666666666 Then
                                        If begDist < GraphicsMathLib.Unit.CovertToYC(5) And endDist < GraphicsMathLib.Unit.CovertToYC(25) Then
                                            If curBeg.DistanceTo(nextEnd) > 0 Then
                                                curCurves(0) = Line.CreateBound(curBeg, nextEnd)
                                            ElseIf nextBeg.DistanceTo(curEnd) > 0 Then
                                                curCurves(0) = Line.CreateBound(nextBeg, curEnd)
                                            End If
                                            ArrOneTimeCurveList(idx) = curCurves
                                            ArrOneTimeCurveList.RemoveAt(idx + 1)
                                            CycleJudgeArrOneTimeCurveSamePlaneList(ArrOneTimeCurveList, idx)
                                        End If
                                    ElseIf begDist >= GraphicsMathLib.Unit.CovertToYC(5) And endDist >= GraphicsMathLib.Unit.CovertToYC(25) Then
                                        curCurves.AddRange(nextCurves)
                                        ArrOneTimeCurveList(idx) = curCurves
                                        ArrOneTimeCurveList.RemoveAt(idx + 1)
                                        CycleJudgeArrOneTimeCurveSamePlaneList(ArrOneTimeCurveList, idx)
                                    End If
                                End If
                            Else
                                ' The current line and the next group's first curve must
                                ' intersect. The plane through them must then match the next
                                ' group's plane before the groups merge.
                                Dim tmpCurves = curCurves.ToList
                                Dim firstCurve = tmpCurves(0)
                                Dim secondCurve = nextCurves(0)
                                Dim interPts As List(Of XYZ) = Nothing
                                If Not JudgePlaneCurves(firstCurve, secondCurve, interPts) Then
                                    Continue For
                                End If
                                tmpCurves.Add(nextCurves(0))
                                Dim tmpPlane = RebarGeometry.NewPlane(tmpCurves)
                                Dim nextPlane = RebarGeometry.NewPlane(nextCurves)
                                If tmpPlane IsNot Nothing And nextPlane IsNot Nothing AndAlso (tmpPlane.Normal.IsAlmostEqualTo(nextPlane.Normal) OrElse Math.Abs(tmpPlane.Normal.X - nextPlane.Normal.X) < 0.0001 AndAlso Math.Abs(tmpPlane.Normal.Y - nextPlane.Normal.Y) < 0.0001 AndAlso Math.Abs(tmpPlane.Normal.Z - nextPlane.Normal.Z) < 0.0001) Then
                                    curCurves.AddRange(nextCurves)
                                    ArrOneTimeCurveList(idx) = curCurves
                                    ArrOneTimeCurveList.RemoveAt(idx + 1)
                                    CycleJudgeArrOneTimeCurveSamePlaneList(ArrOneTimeCurveList, idx)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return ArrOneTimeCurveList
    End Function

    Private Function JudgeSideLine(i As Integer, CureleLineObj As Collection, begPt As CadLib.PointDouble, endPt As CadLib.PointDouble, ByRef ObjStr As String, ByRef col As Collection, FirstJudge As Boolean) As Boolean
        ' The key joins the begin and end coordinates rounded to three decimals, so repeated
        ' queries for the same segment hit the cache in col.
        ObjStr = GraphicsMathLib.ComponentMath.CTDbl(begPt.X, 3).ToString & GraphicsMathLib.ComponentMath.CTDbl(begPt.Y, 3).ToString & GraphicsMathLib.ComponentMath.CTDbl(endPt.X, 3).ToString & GraphicsMathLib.ComponentMath.CTDbl(endPt.Y, 3).ToString
        If col.Contains(ObjStr) Then
            Return CBool(col(ObjStr))
        Else
            Dim preBlock As CadLib.GraphicsBlock = Nothing
            ' Neighbours are taken from the 1-based collection with wrap-around: item 1's previous
            ' is the last item, and the last item's next is item 1.
            If i - 1 < 1 Then
                preBlock = CureleLineObj(CureleLineObj.Count)
            Else
                preBlock = CureleLineObj(i - 1)
            End If
            Dim preBeg As CadLib.PointDouble = Nothing
            Dim preEnd As CadLib.PointDouble = Nothing
            preBlock.GetBegEndPoint(preBeg, preEnd)
            Dim preAngle = RebarGeometry.GetLineAngle(begPt, endPt, preBeg, preEnd)
            Dim preObjStr As String = ""
            Dim nextBlock As CadLib.GraphicsBlock = Nothing
            If i + 1 > CureleLineObj.Count Then
                nextBlock = CureleLineObj(1)
            Else
                nextBlock = CureleLineObj(i + 1)
            End If
            Dim nextBeg As CadLib.PointDouble = Nothing
            Dim nextEnd As CadLib.PointDouble = Nothing
            nextBlock.GetBegEndPoint(nextBeg, nextEnd)
            Dim nextAngle = RebarGeometry.GetLineAngle(begPt, endPt, nextBeg, nextEnd)
            Dim nextObjStr As String = ""
            ' When the segment meets both neighbours at nearly the same angle, only the top-level
            ' call checks the neighbours further. It stores False if both also pass, and True
            ' otherwise. Nested calls return True without storing it.
            If Math.Abs(preAngle - nextAngle) < 1 Then
                If FirstJudge Then
                    If JudgeSideLine(CInt(IIf(i - 1 < 1, CureleLineObj.Count, i - 1)), CureleLineObj, preBeg, preEnd, preObjStr, col, False) And JudgeSideLine(CInt(IIf(i + 1 > CureleLineObj.Count, 1, i + 1)), CureleLineObj, nextBeg, nextEnd, nextObjStr, col, False) Then
                        col.Add(False, ObjStr)
                        Return False
                    Else
                        col.Add(True, ObjStr)
                        Return True
                    End If
                Else
                    Return True
                End If
            Else
                ' A mismatch in angle returns False without caching.
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' 补正弧长
    ''' </summary>
    ''' <param name="djResult"></param>
    ''' <param name="listCurve"></param>
    ''' <remarks></remarks>
    Protected Sub CircleCurvesAddAnchorLen(djResult As JssResult, listCurve As List(Of Curve))
        ' The last curve must be an Arc, since DirectCast throws otherwise. The radius is
        ' converted to millimetres to match djResult.Value.
        Dim arc1 = listCurve(listCurve.Count - 1)
        Dim circleCenter = DirectCast(arc1, Arc).Center
        Dim radius = DirectCast(arc1, Arc).Radius * 304.8
        Dim endPt = arc1.GetEndPoint(1)
        ' Arc length to degrees. Example: radius 152.4 mm gives a circumference of about 957.6 mm,
        ' so a value of 479 gives about 180°.
        Dim tempDgcd As Double = djResult.Value / (2 * Math.PI * radius) * 360
        If tempDgcd > 360 Then
            ' Sweeps above 360 wrap, so 400 becomes 40. Anything below 2 is raised to 2, so the
            ' new arc never collapses.
            tempDgcd = tempDgcd Mod 360
        End If
        If tempDgcd < 2 Then tempDgcd = 2
        Dim circleCenterCx = TransformCx2DAndRvt.RvtXYZToPointDouble(circleCenter)
        Dim endPtCx = TransformCx2DAndRvt.RvtXYZToPointDouble(endPt)
        Dim angle = GraphicsMathLib.ComponentMath.GetLineAngle(endPtCx, circleCenterCx)
        ' The mid and end points are placed at half and full sweep from the end point's angle
        ' about the centre, in the 2D millimetre space. They are then lifted back to the end
        ' point's height.
        Dim addPtCx1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(circleCenterCx, angle + tempDgcd / 2, radius)
        Dim addPtCx2 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(circleCenterCx, angle + tempDgcd, radius)
        Dim addCenterPt1 As XYZ = TransformCx2DAndRvt.PointDoubleToXYZ(addPtCx1, endPt.Z * 304.8)
        Dim addCenterPt2 As XYZ = TransformCx2DAndRvt.PointDoubleToXYZ(addPtCx2, endPt.Z * 304.8)
        ' Arc.Create takes the two ends and then a point on the arc, so the new arc starts where
        ' the last one ends.
        listCurve.Add(Arc.Create(endPt, addCenterPt2, addCenterPt1))
    End Sub
End Class
