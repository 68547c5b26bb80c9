' Copies one source component's drawn profile rebar data (profiles, ranges, rebar properties,
' point rebars, stirrup rows and their xdata) onto a list of target components. ApplyToStructes
' controls the flow: it asks before overwriting targets that already have profiles, deletes their
' old rows, and then copies profiles for each target. Point positions are carried from the source
' outline to the target outline by moving, rotating or mirroring them (GetAfterRotePoint,
' GetNewPt, RotePoint). A per-target dictionary maps old range ids to new ones and must be filled
' before the rebar properties are copied. Every parameterized statement clears the shared
' g_db.SqlParameters first. At the end, a Revit command is queued that writes the source strength
' into the targets.
Imports BaseControlLib
Imports RaldaZa.MxBase
Imports GraphicsMathLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.SameGraphyClass
Imports MxDrawXLib
Imports RebarEngine
Imports RebarEngine.Calculate
Imports RebarEngine.CxTool
Imports RebarEngine.CxToolDBClass
Imports RebarFunc
Imports SqlDbOperating
Imports CadLib
Imports GraphicsMathLib.ComponentMath
Imports RaldaZa.MxBase.MxMath.PolylineUtil
Imports RaldaZa.MxBase.MxMath.GeometryMath
Imports Autodesk.Revit.UI

Public Class ApplyToComponent
    ''' <summary>
    ''' returnBool is set to False only when the user declines to overwrite, and to True once the
    ''' copy goes ahead. If the source has no profile, the method returns without setting it.
    ''' nameNow is the source and must be a CalParentBase, because the cast on the next lines throws
    ''' otherwise.
    ''' </summary>
    Shared Sub ApplyToStructes(m_Tdoc As CxToolDocument, listEid As List(Of Integer), nameNow As CalBase, ByRef returnBool As Boolean, ByRef failList As List(Of Integer), m_doc As Autodesk.Revit.DB.Document, text As String)
        ' Maps each source range id to the range id created for the current target. It is cleared
        ' for each target, filled by InsertCxTool_PX and read by InsertCxTool_Steel_Propterty.
        Dim copyData As New Dictionary(Of Integer, Integer)
        Dim sameNameComponent = 0
        Dim sameNameNum As New List(Of Integer)
        Dim parentId = CType(nameNow, CalParentBase).Id
        Dim profileDT = GetProfileInfo(parentId)
        Dim bhc As Integer
        If profileDT Is Nothing Then
            MessageBox.Show("当前构件没有剖面!")
            Return
        End If
        ' Collects the targets that already have CxTool_PX rows. Only these are counted for the
        ' overwrite prompt and cleared later.
        For Each componentId In listEid
            Dim profileInfoDT = GetProfileInfo(componentId)


            If profileInfoDT IsNot Nothing Then
                sameNameNum.Add(componentId)
                sameNameComponent += 1
            End If

        Next
        If sameNameComponent > 0 Then

            ' The prompt's return value is used directly as a Boolean. Yes continues the copy; No
            ' returns before anything is deleted or written.
            Dim result = BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("目标构件中存在构件已经绘制钢筋信息， 是否覆盖？覆盖[是]， 取消[否] ", "提示", text, MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            If result Then
                returnBool = True

            Else
                returnBool = False
                Return
            End If
        Else

            returnBool = True
        End If
        Progress.MarqueeTimeProgress.Start()
        Progress.MarqueeTimeProgress.SetTipInfo("正在应用同名称构件....")
        ' GetProfileInfo cannot return Nothing here, because only targets with profile rows were
        ' added to sameNameNum. Each old profile is removed together with its dependent rows
        ' before new ids are allocated.
        For Each eid In sameNameNum
            Dim oldProfileDT = GetProfileInfo(eid)
            For i = 0 To oldProfileDT.Rows.Count - 1
                DelectAllInfo(oldProfileDT.Rows(i)("id"))
            Next
        Next
        ' bhc is read once from the source and written to every target, together with the source's
        ' kzdj and hjlb values.
        bhc = ProfileReinEditForm.GetBHC(nameNow)
        For Each eid In listEid
            copyData.Clear()
            Dim calbase = PubModule.CalDoc.CreateCalBase(eid)

            SqlRebarData.UpdateLay_cpt_item_rebar_propertyValue(CType(calbase, CalParentBase).Id, "bhc", bhc)
            SqlRebarData.UpdateLay_cpt_item_rebar_propertyValue(CType(calbase, CalParentBase).Id, "kzdj", nameNow.Kzdj)
            SqlRebarData.UpdateLay_cpt_item_rebar_propertyValue(CType(calbase, CalParentBase).Id, "hjlb", nameNow.Hjlb)
            SqlRebarData.UpdateLay_cpt_item_rebar_property_calcSet(nameNow.JTBFL, eid, "公共设置_ZJDJJTMJBFL".ToLower)

            ' This call must come first. It creates the target profile rows that the later steps
            ' find by name through UseNameGetPmInfo, and it fills copyData for the range
            ' remapping.
            InsertCxTool_PX(profileDT, eid, m_Tdoc, nameNow, calbase, copyData)

            For Each deGraph As DataRow In profileDT.Rows
                Dim isNeedCopy As Boolean = False
                ' Profiles with isOverLook = 3 still get a profile row from InsertCxTool_PX, but
                ' none of their rebar rows are copied.
                If deGraph("isOverLook") = 3 Then
                    Continue For
                End If
                Dim baseRebarInfos As DataSet
                baseRebarInfos = InsertCxTool_Steel_Propterty(deGraph, eid, copyData)
                ' Nothing means an insert failed and a message has already been shown. The point
                ' and stirrup rows of this profile are skipped, and the remaining profiles still
                ' run.
                If baseRebarInfos Is Nothing Then
                    Continue For
                End If

                ' angle starts at 0 for each profile. InsertCxTool_cjinfo fills it and isNeedCopy
                ' by reference.
                Dim angle As Double
                InsertCxTool_cjinfo(baseRebarInfos, deGraph, eid, angle, isNeedCopy, nameNow, calbase, m_doc, m_Tdoc)
                InsertCxTool_gjinfo(baseRebarInfos, deGraph, eid)
            Next

        Next
        Progress.MarqueeTimeProgress.close()
        ' The strength update runs later as a Revit command. The argument array order (strength,
        ' then target ids) must match how DoCopyTQD reads it.
        RevitLib.RevitCommandManager.SendCommand(AddressOf DoCopyTQD, New Object() {nameNow.Tqd, listEid})

    End Sub

    ''' <summary>
    ''' Sets "强度随工程" to "否" and writes the strength text into "强度" for every target element, all
    ''' inside one transaction.
    ''' </summary>
    Public Shared Sub DoCopyTQD(app As UIApplication, args As Object())
        Dim tqd As String = CStr(args(0))
        Dim eids As List(Of Integer) = CType(args(1), List(Of Integer))
        If eids Is Nothing Then Return
        Dim doc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document
        Dim tran As New Autodesk.Revit.DB.Transaction(doc, "UpdateParameters")
        tran.Start()
        ' An exception ends the loop, rolls back the changes already made to earlier elements and
        ' shows a message. Otherwise Finally commits.
        Try
            For Each ele In eids
                Dim eledoc As Autodesk.Revit.DB.Element = doc.GetElement(New Autodesk.Revit.DB.ElementId(ele))
                RevitLib.RevitDBOClass.SetPropertyValue(eledoc, "强度随工程", "否", doc)
                RevitLib.RevitDBOClass.SetPropertyValue(eledoc, "强度", tqd, doc)
            Next
        Catch ex As Exception
            tran.RollBack()
            MessageBox.Show("修改强度失败！" & ex.Message)
        Finally
            ' After a rollback the status is no longer Started, so only a run without exceptions
            ' is committed.
            If tran.GetStatus() = Autodesk.Revit.DB.TransactionStatus.Started Then tran.Commit()
        End Try

    End Sub
    ''' <summary>
    ''' For each source rebar row, finds the target rebar with the same gjmc under the same-named
    ''' target profile. Its gjinfo rows are copied after Pid is repointed to that rebar and PxId to
    ''' the target profile. A matching target rebar must exist, because Rows(0) is read without a
    ''' check.
    ''' </summary>
    Private Shared Sub InsertCxTool_gjinfo(baseRebarInfos As DataSet, deGraph As DataRow, eid As Integer)

        Dim getpmInfo = UseNameGetPmInfo(deGraph("name"), eid)
        For Each row As DataRow In baseRebarInfos.Tables(0).Rows

            ' Single quotes in gjmc are doubled so the name fits inside the SQL string literal.
            Dim sql = String.Format("select * from CxTool_Steel_Propterty where pid = {0} And gjmc = '{1}'", getpmInfo.Tables(0).Rows(0)("id"), Convert.ToString(row("gjmc")).Replace("'", "''"))
            Dim dsUseName As New DataSet
            g_db.QueryInterfacePara(sql, dsUseName, "")
            Dim baseGjinfo = Load_CxTool_gjinfo_pId(CType(row("id"), Integer))

            If baseGjinfo.Count = 0 Then
            Else
                For Each tGjinfo In baseGjinfo

                    tGjinfo.Pid = dsUseName.Tables(0).Rows(0)("id")
                    tGjinfo.PxId = getpmInfo.Tables(0).Rows(0)("id")
                    Insert_CxTool_gjinfo(tGjinfo)
                Next
            End If

        Next
    End Sub
    ''' <summary>
    ''' Builds the element geometry for pCalBase, loads the cut view described by the profile row
    ''' and attaches its rebars. It then fills in plane or section geometry. A plane view is sliced
    ''' halfway between its levels; for example, 0 and 3000 give 1500. On failure it records the
    ''' error on the view and returns Nothing.
    ''' </summary>
    Private Shared Function CreatePmView(m_doc As Autodesk.Revit.DB.Document, pCalBase As CalBase, deGraph As DataRow) As CxView
        Dim pCxToolElemet = New CxToolElement(pCalBase)
        Dim isSucess = CreateCxToolElement(m_doc, CType(pCxToolElemet.CBase, CalParentBase).CusElement.Elem, pCxToolElemet)
        ' The bounding graphic is set only when the element geometry was created.
        If isSucess Then pCxToolElemet.MbrObjGrapghy = GetObjsMbrGraphy(pCxToolElemet.lineObjfs.ToArray())
        Dim cutView = GetCuttingPlane(deGraph)
        Dim cxTool_steelProterty As List(Of CxToolRebar) = Load_CxTool_Steel_Propterty(cutView.Id)
        cutView.InitListRebar(cxTool_steelProterty)
        If TypeOf cutView Is PlaneView Then
            Dim pxView As PlaneView = CType(cutView, PlaneView)
            pxView.Box = pCxToolElemet.Box
            Dim avgValue = (pxView.BottonLevel + pxView.TopLevel) / 2
            Dim errorInfo As String = Nothing

            ' GetPlaneViewData returns Nothing when it fails and passes the reason back through
            ' errorInfo, which is kept on the view.
            Dim viewPoint As CutViewData = GetPlaneViewData(pCxToolElemet.Elem, avgValue, errorInfo)
            If viewPoint Is Nothing Then
                cutView.InitViewErrorInfo = errorInfo
                Return Nothing
            End If
            pxView.ListLineObjpm = viewPoint.ListLineObjpm
            pxView.CxPlane = viewPoint.CxPlane
            pxView.DicFaceOutline = viewPoint.DicFaceOutline
        ElseIf TypeOf cutView Is CutView Then
            Dim pxView As CutView = CType(cutView, CutView)

            Dim errorInfo As String = Nothing
            ' A section view is cut along the stored line from Pt1 to Pt2. Its transform, Z and
            ' plane are copied from the result.
            Dim viewPoint As CutViewData = GetCutViewData(pCxToolElemet.Elem, pxView.Pt1, pxView.Pt2, errorInfo)
            If viewPoint Is Nothing Then
                cutView.InitViewErrorInfo = errorInfo
                Return Nothing
            End If
            pxView.ListLineObjpm = viewPoint.ListLineObjpm
            pxView.Z = viewPoint.Z
            pxView.TsRvt = viewPoint.TsRvt
            pxView.CxPlane = viewPoint.CxPlane
            pxView.DicFaceOutline = viewPoint.DicFaceOutline
            pxView.TransForm = viewPoint.TransForm

        End If
        Return cutView
    End Function

    ''' <summary>
    ''' Copies the point rebar (cjinfo) rows of each source rebar to the target rebar with the same
    ''' gjmc. When the target outline is rotated or mirrored relative to the source, each point is
    ''' re-anchored through GetNewPt. angle and isMirror are passed back to the caller.
    ''' </summary>
    Private Shared Sub InsertCxTool_cjinfo(baseRebarInfos As DataSet, deGraph As DataRow, eid As Integer, ByRef angle As Double, ByRef isMirror As Boolean, nameNow As CalBase, applyCalBase As CalBase, m_doc As Autodesk.Revit.DB.Document, m_Tdoc As CxToolDocument)
        Dim sfsm As New ProfileReinEditForm.copyData
        Dim copyData As New Dictionary(Of Integer, ProfileReinEditForm.copyData)
        Dim orginId = 1
        Dim selel As New SelectionRebarCopy

        Dim midPoint As New PointDouble
        Dim getpmInfo = UseNameGetPmInfo(deGraph("name"), eid)

        '获取选择构件的CxView
        Dim baseCxview = CreatePmView(m_doc, nameNow, deGraph)
        '获取粘贴构件的CxView
        Dim destCxview = CreatePmView(m_doc, applyCalBase, getpmInfo.Tables(0).Rows(0))
        If baseCxview Is Nothing OrElse destCxview Is Nothing Then
            Return
        End If
        ' Source and target outlines become MxDraw polylines. Their bounding-box centers act as
        ' the anchor points for moving points between the two.
        Dim BaseMxXCad = TransGraphyObjToMxPolyline(baseCxview.lineObjpm)
        Dim destMxcad = TransGraphyObjToMxPolyline(destCxview.lineObjpm)
        Dim bsaeBox As New RaldaZa.MxBase.MxBox(BaseMxXCad.GetBoundingBox2)
        Dim basePointInsert = bsaeBox.GetCenterPt
        Dim copyBox As New RaldaZa.MxBase.MxBox(destMxcad.GetBoundingBox2)
        Dim copyPointInsert = copyBox.GetCenterPt

        ' Compares the two closed outlines and writes the detected angle and mirror flag into the
        ' ByRef variables.
        MxMath.PolylineUtil.IsSameClosedPolyline(BaseMxXCad, destMxcad, copyPointInsert, angle, isMirror)
        Dim afb As CadLib.GraphicsBlock = Nothing
        '圆形不存在对称关系        
        '但是选择一个圆形构件， 镜像会影响其他构件，整体镜像， 现在圆形的是不需要镜像的
        If nameNow.FamilyTypeName IsNot Nothing AndAlso nameNow.FamilyTypeName.Contains("混凝土-圆形") Then
            isMirror = False
            angle = 0

        End If
        ' When the two views have different numbers of section outlines, no point rows are copied
        ' for this profile. The outlines are paired by index below, so the counts must match.
        If Not baseCxview.ListLineObjpm.Count = destCxview.ListLineObjpm.Count Then
            Return
        End If
        ' Each pair of outlines is compared. A nonzero angle or an inversion found here overrides
        ' the result of IsSameClosedPolyline, and the last pair that reports one wins. When a pair
        ' is inverted, the target is mirrored and compared again. If that comparison also fails,
        ' orginId becomes 0 and the mirrored copy is used.
        For i As Integer = 0 To baseCxview.ListLineObjpm.Count - 1
            Dim angleNew As Double = 0
            Dim isInverte = False
            afb = GetRotateAreaGraphy(baseCxview.ListLineObjpm(i), destCxview.ListLineObjpm(i), angleNew, midPoint, isInverte)        '对比原图是否有旋转角度
            If Not afb Is Nothing Then
                If isInverte Then
                    Dim baseObjCopy As CadLib.GraphicsBlock = Nothing
                    GetJXObj(destCxview.ListLineObjpm(i), 0, baseObjCopy)
                    afb = GetRotateAreaGraphy(baseCxview.ListLineObjpm(i), baseObjCopy, angleNew, midPoint, False)
                    If afb Is Nothing Then
                        orginId = 0
                        afb = baseObjCopy
                    Else
                        orginId = 1
                    End If

                    '基于原始构件复制方向一致(orignId=1) ，否则 orignId = 0
                End If
            End If


            If angleNew <> 0 Then
                angle = angleNew
            End If
            If isInverte = True Then
                isMirror = isInverte
            End If

        Next
        ' A mirror takes priority over rotation, so angle is dropped. afb only holds the result of
        ' the last pair, and when it is Nothing without a mirror, angle is also zeroed.
        If isMirror Then
            angle = 0
        End If
        If afb Is Nothing And isMirror = False Then
            angle = 0
        End If
        For Each deGraphRebar As DataRow In baseRebarInfos.Tables(0).Rows
            Dim sql2 = String.Format("select * from CxTool_Steel_Propterty where pid = {0} and gjmc = '{1}'", getpmInfo.Tables(0).Rows(0)("id"), Convert.ToString(deGraphRebar("gjmc")).Replace("'", "''"))
            Dim destRebarName As New DataSet
            g_db.QueryInterfacePara(sql2, destRebarName, "")
            ' Source points are selected by both the source rebar id and the source profile id.
            Dim sqlDate = String.Format("select * from CxTool_cjinfo where pid = {0} and pxid = {1}", deGraphRebar("id"), deGraph("id"))
            Dim dsDate = New DataSet
            g_db.QueryInterfacePara(sqlDate, dsDate, "")

            For Each deDateRow As DataRow In dsDate.Tables(0).Rows
                ' The row is changed only in memory, to point at the target rebar and target
                ' profile, before it is turned into a new record and inserted.
                deDateRow("pid") = destRebarName.Tables(0).Rows(0)("id")
                deDateRow("pxid") = getpmInfo.Tables(0).Rows(0)("id")
                Dim tbigjinfo = CreateCxToolCjinfo(deDateRow)
                ' Points are re-anchored only for a mirror or a nonzero angle. Otherwise their
                ' edge references are copied unchanged.
                If isMirror Or (angle <> 0) Then


                    tbigjinfo = GetNewPt(orginId, m_Tdoc, tbigjinfo, baseCxview, destCxview, basePointInsert, copyPointInsert, angle, isMirror, BaseMxXCad, destMxcad)
                End If
                Insert_CxTool_cjinfo(tbigjinfo)
                ' Category 3 xdata follows the point rebar from its old id to the new id.
                GetCxTool_xdataAndInsert(3, CInt(deDateRow("id")), CInt(tbigjinfo.id))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Inserts a copy of each rebar property row of the source profile under the same-named target
    ''' profile, with a new id and a remapped rangeView. It returns the source rows, which later
    ''' steps pair with target rows by gjmc. A failed insert returns Nothing, and rows inserted
    ''' before it stay in place.
    ''' </summary>
    Private Shared Function InsertCxTool_Steel_Propterty(deGraph As DataRow, eid As Integer, copyData As Dictionary(Of Integer, Integer)) As DataSet
        Dim sqlGetDataGraph = "Select * from CxTool_Steel_Propterty where pid = " & deGraph("id")
        Dim dsSq1 As New DataSet
        g_db.QueryInterfacePara(sqlGetDataGraph, dsSq1, "")
        For Each row As DataRow In dsSq1.Tables(0).Rows
            Dim id = Get_CxTool_Steel_Propterty_MaxId()
            Dim drawRange As String = Nothing
            Dim drawRangeList As New List(Of String)
            Dim baseRange = CStr(row("rangeView"))
            ' For isOverLook = 0, rangeView lists range ids that are each mapped through copyData.
            ' For example, "12,13" with {12→40, 13→41} becomes "40,41". Only the first two ids are
            ' kept, and an id missing from copyData throws in First. isOverLook = 1 keeps the text
            ' as it is; every other case falls back to "最大范围".
            If baseRange <> "最大范围" And deGraph("isOverLook") = 0 Then
                Dim arrRange = baseRange.Split(",")  '前后
                For Each z As String In arrRange
                    Dim newRange = copyData.Where(Function(x) x.Key = CDbl(z)).First.Value
                    drawRangeList.Add(newRange)
                Next
                drawRange = drawRangeList(0) & "," & drawRangeList(1)
            ElseIf baseRange <> "最大范围" And deGraph("isOverLook") = 1 Then
                drawRange = baseRange
            Else
                drawRange = "最大范围"
            End If
            Dim getInsertInfo = UseNameGetPmInfo(deGraph("name"), eid)
            ' The insert has no column list, so the 22 parameters below must follow the table's
            ' column order exactly.
            Dim sqlInsert = "insert into CxTool_Steel_Propterty values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(getInsertInfo.Tables(0).Rows(0)("id"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("gjmc"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("gjxx"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("gjlx"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("bzfs"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("qbjl"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("djfs"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("jsjd"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("sHook"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("eHook"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("colorId"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("showGraphy"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(drawRange, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("qdyscd"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("zdyscd"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("qdysfx"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("zdysfx"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("qdwzcd"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("zdwzcd"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("qdwzfx"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(row("zdwzfx"), Nothing, Nothing, Nothing)
            Dim succeed = g_db.ExecSQLPara(sqlInsert, True, "添加失败", CommandType.Text)
            If succeed = False Then
                MessageBox.Show("应用钢筋信息失败！")
                Return Nothing
            End If
            ' Category 2 xdata follows the rebar row from its old id to the new id.
            GetCxTool_xdataAndInsert(2, row("id"), id)

        Next
        Return dsSq1

    End Function
    ''' <summary>
    ''' Creates a target profile row for every source profile row. Plan views (name contains "俯视图"
    ''' or isOverLook = 1) keep their single point x1,y1 unchanged. Every other row falls into the
    ''' second branch: both cut-line endpoints are carried from the source's largest outline to the
    ''' target's, and the profile's ranges are copied.
    ''' </summary>
    Private Shared Sub InsertCxTool_PX(deGraphDT As DataTable, eid As Integer, m_Tdoc As CxToolDocument, nameNow As CalBase, applyCalBase As CalBase, ByRef copyData As Dictionary(Of Integer, Integer))
        For Each deGraph As DataRow In deGraphDT.Rows
            Dim id = Get_CxTool_PX_NextID()

            Dim name = CStr(deGraph("name"))
            Dim isOverLook = deGraph("isOverLook")
            If name.Contains("俯视图") Or isOverLook = 1 Then
                Add_CxTool_PX(id, eid, name, CInt(isOverLook), CDbl(deGraph("x1")), CDbl(deGraph("y1")))
            ElseIf name.Contains("剖面") Or isOverLook <> 1 Then
                Dim allGraphyBase = GetAllGraphs(m_Tdoc, CType(nameNow, CalParentBase).Id)
                Dim allGraphyNewView = GetAllGraphs(m_Tdoc, eid)
                Dim pt1 = GetPoint(CDbl(deGraph("x1")), CDbl(deGraph("y1")))
                Dim pt2 = GetPoint(CDbl(deGraph("x2")), CDbl(deGraph("y2")))
                Dim pt3 = GetAfterRotePoint(allGraphyBase, allGraphyNewView, nameNow, applyCalBase, pt1)
                Dim pt4 = GetAfterRotePoint(allGraphyBase, allGraphyNewView, nameNow, applyCalBase, pt2)
                Add_CxTool_PX(id, eid, pt3.X, pt3.Y, pt4.X, pt4.Y, name, CInt(isOverLook))
                CopyRangeview(CInt(deGraph("id")), id, copyData, allGraphyBase, allGraphyNewView, nameNow, applyCalBase)

            End If
            ' Category 1 xdata follows the profile from its old id to the new id.
            GetCxTool_xdataAndInsert(1, deGraph("id"), id)

        Next

    End Sub
    ''' <summary>
    ''' Inserts a copy of each range row of the source profile under nextProfileId, with both
    ''' endpoints moved onto the target outline, and records the old rangeId → new id mapping. A
    ''' rangeId that appears twice for one target makes Dictionary.Add throw.
    ''' </summary>
    Private Shared Sub CopyRangeview(profileId As Integer, nextProfileId As Integer, ByRef copyData As Dictionary(Of Integer, Integer), unionObj As CadLib.GraphicsBlock, unionObj2 As CadLib.GraphicsBlock, nameNow As CalBase, applyCalBase As CalBase)
        Dim pmRangeView = Get_CxTool_PX_RangeForPXId(profileId)
        If pmRangeView Is Nothing Then Return
        For Each row2 As DataRow In pmRangeView.Rows
            Dim nextRangeId = Get_CxTool_PX_Range_NextId

            Dim pt1 = GetPoint(CDbl(row2("x1")), CDbl(row2("y1")))
            Dim pt2 = GetPoint(CDbl(row2("x2")), CDbl(row2("y2")))
            Dim pt3 = GetAfterRotePoint(unionObj, unionObj2, nameNow, applyCalBase, pt1)
            Dim pt4 = GetAfterRotePoint(unionObj, unionObj2, nameNow, applyCalBase, pt2)
            Insert_CxTool_PX_Range(nextRangeId, nextProfileId, CStr(row2("name")), pt3.X, pt3.Y, pt4.X, pt4.Y)
            copyData.Add(row2("rangeId"), nextRangeId)


        Next

    End Sub
    ''' <summary>
    ''' Builds the CxTool element for id, skips empty line objects and returns the graphic that
    ''' GetMaxAreaGraphy selects from the rest.
    ''' </summary>
    Private Shared Function GetAllGraphs(m_Tdoc As CxToolDocument, id As Integer) As GraphicsBlock
        Dim cxTool = m_Tdoc.CreateCxToolElement(id)
        Dim baseColl = New Collection
        For Each item In cxTool.lineObjfs
            If item Is Nothing Then
                Continue For
            End If
            baseColl.Add(item)
        Next
        Return GetMaxAreaGraphy(Nothing, baseColl)
    End Function
    ''' <summary>
    ''' Builds an MxDraw point at z = 0 and converts it to a CadLib PointDouble.
    ''' </summary>
    Private Shared Function GetPoint(x As Double, y As Double) As PointDouble
        Dim TKMxPT = MxGraphic.GraphicConstruct.ConstructPoint(x, y, 0)
        Dim CadLibPT = TransMxPointToPointDouble(TKMxPT)
        Return CadLibPT
    End Function

    ''' <summary>
    ''' Carries one point from the source outline to the target outline. It finds the rotation and
    ''' mirror between the outlines much as InsertCxTool_cjinfo does, then calls RotePoint around
    ''' the target's center. If an outline cannot be converted to a polyline, the component's bottom
    ''' graphic is used instead.
    ''' </summary>
    Private Shared Function GetAfterRotePoint(baseObj As GraphicsBlock, copyObj As GraphicsBlock, nameNow As CalBase, applyCalBase As CalBase, point As PointDouble) As PointDouble
        Dim pfPmForm = New ProfileReinEditForm()
        Dim orignId = 1
        Dim angle = 0.0
        Dim zoom = 0.0
        Dim isMirror = False
        '获取选择构件的CxView
        Dim baseMxCad = TransGraphyObjToMxPolyline(baseObj)
        If baseMxCad Is Nothing Then
            baseMxCad = TransGraphyObjToMxPolyline(nameNow.GetBottomGraph)
        End If
        '获取粘贴构件的CxView
        Dim copyMxCad = TransGraphyObjToMxPolyline(copyObj)
        If copyMxCad Is Nothing Then
            copyMxCad = TransGraphyObjToMxPolyline(applyCalBase.GetBottomGraph)
        End If

        Dim bsaeBox As New RaldaZa.MxBase.MxBox(baseMxCad.GetBoundingBox2)
        Dim copyBox As New RaldaZa.MxBase.MxBox(copyMxCad.GetBoundingBox2)
        Dim basePt = bsaeBox.GetCenterPt
        Dim copyPt = copyBox.GetCenterPt
        Dim tmpbox = New RaldaZa.MxBase.MxBox(baseMxCad.GetBoundingBox2)
        Dim tmpbox2 = New RaldaZa.MxBase.MxBox(copyMxCad.GetBoundingBox2)
        Dim tmpptb = tmpbox.GetCenterPt
        Dim tmpptc = tmpbox2.GetCenterPt
        Dim destPt As MxDrawPoint = New MxDrawPointClass
        ' The target center is both passed to IsSameClosedPolyline and used as the pivot and
        ' insertion point in RotePoint.
        destPt = tmpptc


        MxMath.PolylineUtil.IsSameClosedPolyline(baseMxCad, copyMxCad, destPt, angle, isMirror)
        '圆形不存在对称关系        
        '但是选择一个圆形构件， 镜像会影响其他构件，整体镜像， 现在圆形的是不需要镜像的
        If nameNow.FamilyTypeName IsNot Nothing AndAlso nameNow.FamilyTypeName.Contains("混凝土-圆形") Then
            isMirror = False
            angle = 0

        End If

        If isMirror Then
            angle = 0
        End If
        ' zoom receives the angle reported by GetRotateAreaGraphy. When it is nonzero it replaces
        ' angle, even after a mirror has zeroed angle.
        Dim afb As CadLib.GraphicsBlock = GetRotateAreaGraphy(baseObj, copyObj, zoom, CType(Nothing, CadLib.PointDouble), isMirror)
        Dim baseObjCopy As CadLib.GraphicsBlock = Nothing
        If Not afb Is Nothing Then
            If isMirror Then
                GetJXObj(copyObj, 0, baseObjCopy)
                afb = GetRotateAreaGraphy(baseObj, baseObjCopy, zoom, CType(Nothing, CadLib.PointDouble), False)
                If afb Is Nothing Then
                    afb = baseObjCopy
                    orignId = 0
                Else
                    orignId = 1
                End If

                '基于原始构件复制方向一致(orignId=1) ，否则 orignId = 0
            End If
        End If
        If afb Is Nothing And isMirror = False Then
            angle = 0
        End If
        If Not zoom = 0 Then
            angle = zoom
        End If
        Return RotePoint(orignId, point, basePt, copyPt, destPt, angle, isMirror, baseMxCad, copyMxCad)

    End Function
    ''' <summary>
    ''' Converts each graphic to a polyline and displays them together through ShowGraphyTest.
    ''' </summary>
    Private Shared Sub ShowTest(objs As GraphicsBlock())

        Dim list = New List(Of MxDrawPolyline)
        For Each item In objs
            Dim MxLine = TransfromCxAndMxCad.TransGraphyObjToMxPolyline(item)
            list.Add(MxLine)
        Next
        ShowGraphyTest.ShowObjs(list.ToArray)
    End Sub
    ''' <summary>
    ''' id is a profile id. The profile is removed together with its rebar properties and with the
    ''' point and stirrup rows whose pxid matches it.
    ''' </summary>
    Private Shared Sub DelectAllInfo(id As Integer)
        ' CxTool_xdata rows are found through this profile's rebar rows, so they must be deleted
        ' before Delete_CxTool_Steel_Propterty removes those rows. Afterwards the subquery would
        ' match nothing. The profile's own xdata (category 1) goes with them.
        Dim sqlDeletexData = "delete from CxTool_xdata where (categoryId = 2 and objectId In (Select id from CxTool_Steel_Propterty where pid = ?)) or (categoryId = 1 and objectId = ?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sqlDeletexData, True, "删除失败", CommandType.Text)
        Delete_CxTool_PX(id)
        Delete_CxTool_Steel_Propterty(id)
        Dim sqlDeletecjinfo = "delete from CxTool_cjinfo where pxid =" & id
        g_db.ExecSQLPara(sqlDeletecjinfo, True, "删除失败", CommandType.Text)
        Dim sqlDeletegjinfo = "delete from CxTool_gjinfo where pxid =" & id
        g_db.ExecSQLPara(sqlDeletegjinfo, True, "删除失败", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Returns Nothing when the query yields no table or no rows, so callers test for Nothing
    ''' rather than for an empty table.
    ''' </summary>
    Public Shared Function GetProfileInfo(eid As Integer) As DataTable
        Dim sqlGetData = String.Format("select * from CxTool_PX where eid = {0}", eid)
        Dim ds As New DataSet
        g_db.QueryInterfacePara(sqlGetData, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count <> 0 Then
            If ds.Tables(0).Rows.Count = 0 Then
                Return Nothing
            End If
        Else
            Return Nothing
        End If
        Return ds.Tables(0)

    End Function
    ''' <summary>
    ''' Always returns a DataSet, possibly with no rows; callers read Rows(0) directly. A Nothing
    ''' name is treated as an empty string, and single quotes are doubled.
    ''' </summary>
    Public Shared Function UseNameGetPmInfo(name As String, eid As Integer) As DataSet
        Dim ds As New DataSet
        Dim safeName As String = If(name, String.Empty).Replace("'", "''")
        Dim sql As String = $"select * from CxTool_PX where name = '{safeName}' and eid = {eid}"
        g_db.QueryInterfacePara(sql, ds, "")
        Return ds
    End Function
    ''' <summary>
    ''' Copies every xdata row of a category from objId to nextId. This file uses category 1 for
    ''' profiles, 2 for rebar properties and 3 for point rebars.
    ''' </summary>
    Private Shared Sub GetCxTool_xdataAndInsert(tableId As Integer, objId As Integer, nextId As Integer)
        Dim sqlSelectXData = String.Format("select * from CxTool_xdata where categoryId = {0} and objectid = {1}", tableId, objId)
        Dim ds As New DataSet
        g_db.QueryInterfacePara(sqlSelectXData, ds, "")
        If ds.Tables(0).Rows.Count = 0 Then
            Return
        End If
        For Each row As DataRow In ds.Tables(0).Rows
            Insert_CxTool_xdata(tableId, nextId, CStr(row("name")), CStr(row("value")), CStr(row("remark")))
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds the source point from its edge references (linexh/dfb, linexh1/dfb1, ratio) on the
    ''' source section, then moves it with RotePoint from the source center to the target center. It
    ''' then finds the nearest edges of the target section using a circle of radius R around the new
    ''' point. The edge indexes and offsets are written back into pt, and the same object is
    ''' returned. The bhc value of the current symbol's component is used for both sections.
    ''' </summary>
    Public Shared Function GetNewPt(result As Integer, m_Tdoc As CxToolDocument, pt As CxToolPointRebar, baseCutPlane As CxView, copyCutPlane As CxView, baseObjCenterPt As MxDrawPoint, destObjCenterPt As MxDrawPoint,
                                     angle As Double, isMirror As Boolean, baseObj As MxDrawPolyline, destObj As MxDrawPolyline) As CxToolPointRebar
        Dim cbase = m_Tdoc.pSymbol.CBase

        cbase = PubModule.CalDoc.CreateCalBase(CType(cbase, CalParentBase).Id)
        Dim bHc = ProfileReinEditForm.GetBHC(cbase)
        Dim baseprofileData = ProfileObjectData.Create(baseCutPlane.ListLineObjpm, bHc)
        cbase = PubModule.CalDoc.CreateCalBase(CType(cbase, CalParentBase).Id)
        Dim baseDqFidObjArray As DqFidObjArray
        Dim copyDqFidObjArray As DqFidObjArray
        Dim R As Double = 10
        Dim BaseInsertedFid = 0, BaseVInsertedFid = 0
        Dim copyProfileData = ProfileObjectData.Create(copyCutPlane.ListLineObjpm, bHc)
        baseDqFidObjArray = baseprofileData.GetDqFidObjArray(Nothing, Nothing)
        copyDqFidObjArray = copyProfileData.GetDqFidObjArray(Nothing, Nothing)
        Dim basePointDouble = baseDqFidObjArray.CreateCJPointDouble(pt.cjCaption.linexh, pt.cjCaption.dfb, pt.cjCaption.linexh1, pt.cjCaption.dfb1, pt.cjCaption.ratio)
        Dim destPt = RotePoint(result, basePointDouble, baseObjCenterPt, destObjCenterPt, destObjCenterPt, angle, isMirror, baseObj, destObj)
        copyDqFidObjArray.GetzjfidAnddfb(LayerObjectClass.ConstructGraphy(destPt, R), BaseInsertedFid, pt.cjCaption.dfb, BaseVInsertedFid, pt.cjCaption.dfb1)
        Dim LineXH = copyDqFidObjArray.GetXhByFid(BaseInsertedFid).ToString
        Dim LineXH1 = copyDqFidObjArray.GetXhByFid(BaseVInsertedFid).ToString
        pt.cjCaption.linexh = LineXH
        pt.cjCaption.linexh1 = LineXH1
        Return pt
    End Function
    ''' <summary>
    ''' Shifts defaultPoint by the distance between the two bounding-rectangle origins, along the
    ''' angle of the line that joins them.
    ''' </summary>
    Private Shared Function GetNewPoint(rotateObj As GraphicsBlock, baseObj As GraphicsBlock, defaultPoint As PointDouble) As PointDouble
        Dim rotateOrginPt = GetOriginPtByMbr(rotateObj.DblMbr)
        Dim baseOrginPt = GetOriginPtByMbr(baseObj.DblMbr)
        Dim angle As Double = GetLineAngle(rotateOrginPt, baseOrginPt)
        Dim disTance1 = CalcDistance(rotateOrginPt, baseOrginPt)
        Dim NewPoint As PointDouble = GetExtendPt(defaultPoint, angle, disTance1)
        Return NewPoint
    End Function
    '设置旋转的点
    Public Shared Function RotePoint(result As Integer, orignPoint As PointDouble, mid1 As MxDrawPoint, mid2 As MxDrawPoint, insertP As MxDrawPoint, angle As Double,
                                     isMirror As Boolean, basePoly As MxDrawPolyline, basePoly2 As MxDrawPolyline) As PointDouble
        Dim pfpmForm = New ProfileReinEditForm
        Dim x = orignPoint.X + (insertP.x - mid1.x)
        Dim y = orignPoint.Y + (insertP.y - mid1.y)

        Dim bbInsertPt As MxDrawPoint = New MxDrawPointClass
        bbInsertPt.x = x
        bbInsertPt.y = y

        If Math.Abs(angle - 0) > 0.5 Then
            angle = Math.Round(angle, 5)
            '不能按照原生产品的思路， 因为MxCAD的角度和天正的角度是相反的
            angle = Math.Abs(360 - angle)
            bbInsertPt = MxMath.GeometryMath.RotatePoint(insertP, bbInsertPt, angle)

        End If
        If isMirror And result = 1 Then
            Dim vecPtMirror = GetExtendPoint(insertP, Math.PI / 2, 1000)
            bbInsertPt = pfpmForm.GetMirrorPt(bbInsertPt, vecPtMirror, insertP)

        End If
        If isMirror And result = 0 Then
            Dim vecPtMirror = GetExtendPoint(insertP, 0, 1000)
            bbInsertPt = pfpmForm.GetMirrorPt(bbInsertPt, vecPtMirror, insertP)
        End If
        ' An angle of exactly 0.05 is not changed by the rotation branch. It still triggers a
        ' reflection across the axis in direction π/2 through insertP.
        If angle = 0.05 Then
            Dim vecPtMirror = GetExtendPoint(insertP, Math.PI / 2, 1000)
            bbInsertPt = pfpmForm.GetMirrorPt(bbInsertPt, vecPtMirror, insertP)
        End If

        Return TransMxPointToPointDouble(bbInsertPt)
    End Function
End Class
