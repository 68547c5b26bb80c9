' Handles a Revit external event that, for EnumGirderEvent.GJDJ, lays out rebar detail lines where
' pairs of intersecting beam-like elements meet, all inside one transaction. Execute picks a mode
' from the IsSelect, IsFloor and IsEdit flags. Each mode gathers host and partner elements, and
' GetGirderCurve or rebarDJ turns each pair into a distance along the host. GirderDj then builds a
' curve list stored under a "hostId,partnerId" key for NewCustomRebarClass.NewDj_ForPickPoint.
' Pair records live in each host's cambo_GJ property as ';'-separated entries of comma fields,
' which GetGirderCurve, DeleteGirderDj and UpdateDJGJ prune or rewrite.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports RebarFunc
Imports RebarFunc.PubModule
Imports RevitLib
Imports RevitLib.RevitDBOClass
Imports ElevationLib.MemoryProperDataClass
Imports RevitGeometryLib

Public Class NewDjtEventHandler
    Implements IExternalEventHandler

    Public DjGjLayout As DjGjLayout
    Public m_CommandData As ExternalCommandData = Nothing
    ''' <summary>
    ''' Execute acts only on EnumGirderEvent.GJDJ. With any other value it just refreshes doc,
    ''' ThisApp and eleIdKeyList.
    ''' </summary>
    Public m_Event As EnumGirderEvent
    ''' <summary>
    ''' Reassigned from the active document on every Execute. Many property reads and lookups here
    ''' go through RebarFunc.PubModule.m_doc instead of this field.
    ''' </summary>
    Public doc As Document = Nothing
    Public ThisApp As Autodesk.Revit.ApplicationServices.Application = Nothing
    ''' <summary>
    ''' The caller's selection. It is the work list for ChooseDj and CustomDj, the filter
    ''' GetIntersectList applies outside floor runs, and the test GetGirderDJ uses in select mode to
    ''' decide which neighbours to pair.
    ''' </summary>
    Public eleIdList As New List(Of ElementId)
    ''' <summary>
    ''' DeleteGirderDj compares this with the first member text of each matching group. An equal
    ''' text makes it return True, which stops rebarDJ from drawing that pair.
    ''' </summary>
    Public FonValue As String = Nothing
    ''' <summary>
    ''' Number of cross lines GirderDj lays per pair. kdn, which is GJGs/2 rounded half away from
    ''' zero, go before the crossing and GJGs - kdn after it. Zero gives no cross lines and a
    ''' default of 400 for the outer connector runs.
    ''' </summary>
    Public GJGs As Integer = 0
    ''' <summary>
    ''' Passed unchanged to NewCustomRebarClass.NewDj_ForPickPoint by every drawing mode.
    ''' </summary>
    Public GJzs As Integer = 0
    ''' <summary>
    ''' When True, FloorDj also collects structural columns on each level, besides walls, framing
    ''' and foundations.
    ''' </summary>
    Public iSKl As Boolean = False
    Public FNO As Integer = 0
    ''' <summary>
    ''' Ids already handled in the current run. Execute replaces it with a new list each time.
    ''' ChooseDj both checks and adds ids, CustomDj only checks, and GetGirderDJ adds every element
    ''' it walks.
    ''' </summary>
    Public eleIdKeyList As New List(Of ElementId)
    ''' <summary>
    ''' 1-based collection of level ids walked by FloorDj. Entries that do not resolve to a Level
    ''' are skipped.
    ''' </summary>
    Public levelCol As New Microsoft.VisualBasic.Collection
    Public dialog As GirderDJFrm = Nothing
    ''' <summary>
    ''' Every host that rebarDJ draws is appended once per drawn pair, so an element can appear more
    ''' than once. The list is not cleared in this class.
    ''' </summary>
    Public objList As New List(Of Element)
    ''' <summary>
    ''' Used only in GirderDj. When it is non-empty, differs from cstr_djTure and the cross-line
    ''' checks passed, it prefixes the pair's text and the connector lines are added.
    ''' </summary>
    Public djValue As String = "" '底筋值
    ''' <summary>
    ''' Parsed by RegexLib.RegexClass.GetGirderDjParam in GirderDj. The values under cstr_bj and
    ''' numkey are appended to each pair's text.
    ''' </summary>
    Public AddKJ As String = "" '附加筋
    ''' <summary>
    ''' Update-mode filter for GetGirderDJ. It maps a host id to a collection whose keys are partner
    ''' id strings.
    ''' </summary>
    Public dic As New Dictionary(Of ElementId, Microsoft.VisualBasic.Collection)
    ''' <summary>
    ''' In update runs, Execute returns early when dic is empty, rebarDJ's gate always passes, and
    ''' GetGirderDJ draws only the pairs listed in dic.
    ''' </summary>
    Public isUpdate As Boolean = False
    Public style As Integer = 0
    Public IsSelect As Boolean = False
    Public IsFloor As Boolean = False
    ''' <summary>
    ''' IsZJ and IsFG start True and are changed only by the prompt in Execute. rebarDJ reads them
    ''' to decide whether an already recorded pair is drawn again.
    ''' </summary>
    Public IsZJ As Boolean = True
    Public IsFG As Boolean = True
    Public IsEdit As Boolean = False
    ''' <summary>
    ''' Mode text that CheckRule and FloorRabrDj search for cstr_slab, cstr_hface and cstr_lface. If
    ''' it holds none of them, CheckRule rejects every pair outside edit and select runs, and
    ''' FloorRabrDj deletes the records of same-class pairs.
    ''' </summary>
    Public key As String = ""
    ''' <summary>
    ''' Counts the pairs FloorRabrDj sends to rebarDJ over the handler's lifetime. It is never
    ''' reset.
    ''' </summary>
    Private count1 As Integer = 0
    ''' <summary>
    ''' Non-Nothing only while FloorDj runs ChooseDj for one level, so ChooseDj draws into that
    ''' level's plan instead of the active view.
    ''' </summary>
    Private m_FloorView As View = Nothing
    ''' <summary>
    ''' Filled in Execute from wall-column groups. ListDJStr holds filenumber and zd joined with no
    ''' separator, and ListDJZLStr holds the filenumber alone. rebarDJ tests the host id text
    ''' followed by the partner id text against ListDJStr.
    ''' </summary>
    Public ListDJStr As List(Of String)
    Public ListDJZLStr As List(Of String)
    ''' <summary>
    ''' Groups of one fixed category, gathered at the start of each run. DeleteGirderDj searches it
    ''' for groups named after a pair's member.
    ''' </summary>
    Private ListGroup As List(Of Element)
    ''' <summary>
    ''' Edit-mode input. EditDj draws each key against its value, one pair per entry.
    ''' </summary>
    Public EditDic As Dictionary(Of Element, Element) = Nothing
    ''' <summary>
    ''' Deleted as a whole at the start of EditDj, before any new lines are generated.
    ''' </summary>
    Public Editlist As List(Of ElementId) = Nothing '编辑板筋前的底筋组
    ''' <summary>
    ''' Maps the id text from GetGriderKsCol to the crossing points already used in this run.
    ''' GetGirderCurve skips a crossing that lies closer than the host's height to any of them.
    ''' </summary>
    Public PointDic As New Dictionary(Of String, List(Of PointDouble))
    ''' <summary>
    ''' 外部事件重写函数
    ''' </summary>
    ''' <param name="app"></param>
    ''' <remarks></remarks>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' In update mode an empty dic leaves nothing to redraw, so the handler returns before
        ' reading the document.
        If isUpdate = True Then
            If dic.Count = 0 Then
                Return
            End If
        End If

        doc = app.ActiveUIDocument.Document
        ThisApp = app.ActiveUIDocument.Application.Application
        ' A fresh list per run, so ids handled in an earlier run are processed again.
        eleIdKeyList = New List(Of ElementId)
        Select Case m_Event
            Case EnumGirderEvent.GJDJ
                Dim IsZd As Boolean = False
                ' Select mode needs at least one selected element with a non-empty cstr_familyname
                ' value, and the scan stops at the first one found. Outside select mode the result
                ' is ignored.
                For i = 0 To eleIdList.Count - 1
                    Dim ele As Element = doc.GetElement(eleIdList(i))
                    Dim xml As String = GetPropertyValue(ele, cstr_familyname, RebarFunc.PubModule.m_doc)
                    If xml <> "" Then
                        IsZd = True
                        Exit For
                    End If
                Next
                If IsZd = False And IsSelect Then
                    MsgBox(cstr_notxml, MsgBoxStyle.OkOnly, cstr_tip)
                    Exit Sub
                End If

                ' Non-instance wall-column groups are indexed by filenumber, with and without zd,
                ' so rebarDJ and the prompt below can tell which hosts already have records.
                ' Example: filenumber "123" and zd "456" give "123456" and "123".
                Dim ListWallColumn As List(Of Element) = GetRevitElementClass.GetElementByClassName(RebarFunc.PubModule.m_doc, cstr_WallColumnGroup)
                ListDJStr = New List(Of String)
                ListDJZLStr = New List(Of String)
                For Each ele As Element In ListWallColumn
                    If Not TypeOf ele Is FamilyInstance Then
                        Dim id As String = GetPropertyValue(ele, cambo_filenumber, RebarFunc.PubModule.m_doc)
                        Dim zd As String = GetPropertyValue(ele, cstr_Zd, RebarFunc.PubModule.m_doc)
                        ListDJStr.Add(id & zd)
                        ListDJZLStr.Add(id)
                    End If
                Next
                ' On a fresh run, the first selected id found among existing filenumbers raises
                ' one prompt for the whole run. OK sets IsFG, No sets IsZJ, and any other answer
                ' leaves before the transaction starts. With no match, the flags keep their
                ' current values.
                If isUpdate = False Then
                    For Each selId As ElementId In eleIdList
                        If ListDJZLStr.Contains(selId.IntegerValue.ToString) Then
                            Dim fs As New DJTipForm
                            fs.ShowDialog()
                            If fs.DialogResult = System.Windows.Forms.DialogResult.OK Then
                                '全部
                                IsFG = True
                                IsZJ = False
                            ElseIf fs.DialogResult = System.Windows.Forms.DialogResult.No Then
                                '只分割
                                IsFG = False
                                IsZJ = True
                            Else
                                Exit Sub
                            End If
                            Exit For
                        End If
                    Next
                End If
                Dim reColObj As New Microsoft.VisualBasic.Collection
                Dim eleBeamIdList As New List(Of ElementId)
                ' One transaction wraps the whole mode run, so the lines and property changes of
                ' all pairs commit or roll back together.
                Dim myTrans As New Transaction(doc, cstr_dj)
                Dim flag As Boolean = False
                Dim isdel As Boolean = False
                Dim KsEleIdlist As New List(Of ElementId)
                Dim ts As New TimeProgressFormClass
                ' Refreshed every run because DeleteGirderDj deletes groups during the run.
                ' DeleteGirderDj still checks IsValidObject on each entry.
                ListGroup = New FilteredElementCollector(doc).OfClass(GetType(Group)).OfCategory(CType(-2000097, BuiltInCategory)).ToList
                ' Cleared so that the crossing-point check in GetGirderCurve compares only points
                ' from this run.
                PointDic.Clear()
                Try
                    ts.StartProgress(cstr_start)
                    myTrans.Start()

                    ' The flags are tested in this order, so IsSelect wins over IsFloor and
                    ' IsFloor wins over IsEdit. With none set, the selected ids go through
                    ' ChooseDj.
                    If IsSelect Then
                        CustomDj()
                    ElseIf IsFloor Then
                        FloorDj(levelCol, flag)
                    ElseIf IsEdit Then
                        EditDj()
                    Else
                        ChooseDj(flag, eleIdList)
                    End If
                Catch ex As Exception
                    If myTrans.GetStatus() = TransactionStatus.Started Then myTrans.RollBack()
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly, cstr_tip)
                Finally
                    ' The progress form is closed whether the run succeeded or failed.
                    ts.EndProgress()
                    ' Commit sits in Finally and runs only when no exception rolled the
                    ' transaction back, so the timing message is shown only on success.
                    If myTrans.GetStatus() = TransactionStatus.Started Then
                        If IsEdit Then
                            MsgBox(cstr_endcs & ts.EndTime, MsgBoxStyle.OkOnly, cstr_tip)
                        Else
                            MsgBox(cstr_start & "节省时间：" & ts.EndTime, MsgBoxStyle.OkOnly, cstr_tip)
                        End If
                        myTrans.Commit()
                    End If
                End Try

        End Select

    End Sub
    ''' <summary>
    ''' Returns True as soon as one wall-column group's target element has a cambo_GJ whose first
    ''' entry has exactly four comma fields, the shape UpdateDJGJ writes (group id, zd and a
    ''' two-part group number). Example: "7,8,1,2;..." gives four fields and True. Empty values are
    ''' skipped, and the filenumber goes through CInt without a numeric check.
    ''' </summary>
    Private Function IsUpdateDJGJ() As Boolean
        Dim groupIdlist As List(Of ElementId) = New FilteredElementCollector(RebarFunc.PubModule.m_doc).OfClass(GetType(Group)).ToElementIds
        Dim listDJId As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(RebarFunc.PubModule.m_doc, cstr_WallColumnGroup, groupIdlist)
        Dim needUpdate As Boolean = False
        For Each Id As ElementId In listDJId
            Dim ele As Element = RebarFunc.PubModule.m_doc.GetElement(Id)
            Dim fno As String = GetPropertyValue(ele, cambo_filenumber, RebarFunc.PubModule.m_doc)
            Dim djele As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(CInt(fno)))
            Dim gjstr As String = GetPropertyValue(djele, cambo_GJ, RebarFunc.PubModule.m_doc)
            If gjstr = "" Then
                Continue For
            End If
            ' Trailing ':' characters are trimmed before splitting, and only the first ';' entry
            ' is examined.
            Dim gjsplits() As String = gjstr.TrimEnd(":"c).Split(";"c)
            Dim gjcllist() As String = gjsplits(0).Split(","c)
            If gjcllist.Count = 4 Then
                needUpdate = True
                Exit For
            End If
        Next
        Return needUpdate
    End Function
    ''' <summary>
    ''' Rebuilds the cambo_GJ text of every element named by a wall-column group's filenumber, using
    ''' the groups themselves. It opens its own transaction on m_doc, so no other transaction may be
    ''' open when it is called.
    ''' </summary>
    Private Sub UpdateDJGJ()
        Dim groupIdlist As List(Of ElementId) = New FilteredElementCollector(RebarFunc.PubModule.m_doc).OfClass(GetType(Group)).ToElementIds
        Dim listDJId As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(RebarFunc.PubModule.m_doc, cstr_WallColumnGroup, groupIdlist)
        ' This local dic hides the class field of the same name, which stays untouched.
        Dim dic As New Dictionary(Of String, List(Of String))
        For Each Id As ElementId In listDJId
            Dim ele As Element = RebarFunc.PubModule.m_doc.GetElement(Id)
            Dim fno As String = GetPropertyValue(ele, cambo_filenumber, RebarFunc.PubModule.m_doc)
            Dim zd As String = GetPropertyValue(ele, cstr_Zd, RebarFunc.PubModule.m_doc)
            Dim djele As Element = Nothing
            Dim gorder As Element = Nothing
            ' A numeric id that no longer resolves skips the group. A non-numeric filenumber or zd
            ' is simply not looked up.
            If IsNumeric(fno) Then
                djele = RebarFunc.PubModule.m_doc.GetElement(New ElementId(CInt(fno)))
                If djele Is Nothing Then
                    Continue For
                End If
            End If
            If IsNumeric(zd) Then
                gorder = RebarFunc.PubModule.m_doc.GetElement(New ElementId(CInt(zd)))
                If gorder Is Nothing Then
                    Continue For
                End If
            End If
            '获取墙柱组号
            Dim groupids As List(Of ElementId) = CType(ele, Group).GetMemberIds
            Dim groupNumber As String = ""
            ' The group number comes from a member text of the form "a;b" and is stored as "a,b".
            ' If several texts qualify, the last one wins, and a group with none is skipped.
            For Each memberId As ElementId In groupids
                Dim ele1 As Element = RebarFunc.PubModule.m_doc.GetElement(memberId)
                If TypeOf ele1 Is TextElement Then
                    Dim text As TextElement = CType(ele1, TextElement)
                    Dim textsplit() As String = text.Text.Split(";"c)
                    If textsplit.Count = 2 Then
                        groupNumber = textsplit(0) & "," & textsplit(1)
                    End If
                End If
            Next
            If groupNumber = "" Then
                Continue For
            End If
            '生成字典key:底筋目标，value:墙柱，组号，次梁id，加腋数，尺寸
            If dic.ContainsKey(fno) Then
                dic(fno).Add(ele.Id.ToString & "," & zd & "," & groupNumber)
            Else
                Dim list As New List(Of String)
                list.Add(ele.Id.ToString & "," & zd & "," & groupNumber)
                dic.Add(fno, list)
            End If
        Next

        ' All rewrites happen in one transaction after the read pass, and each one replaces
        ' whatever cambo_GJ held.
        Dim trans As New Transaction(RebarFunc.PubModule.m_doc, cstr_dj)
        trans.Start()
        For Each item In dic
            Dim djele As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(CInt(item.Key)))
            Dim lepKey As String = "" '修改底筋组里存储墙柱字段
            For Each itemkey In item.Value
                lepKey = lepKey & itemkey & ";"
            Next
            '完成组逻辑创建完成后，更新存储的组信息
            SetPropertyValue(djele, cambo_GJ, lepKey.TrimEnd(";"c), RebarFunc.PubModule.m_doc)

        Next
        trans.Commit()
    End Sub

    ''' <summary>
    ''' 编辑板筋 读取组信息
    ''' </summary>
    Public Sub EditDj()
        ' The deletion runs first, so GetGirderCurve's pruning then drops cambo_GJ entries whose
        ' first two fields named these elements.
        doc.Delete(Editlist)

        Dim cate As Category = Nothing
        ' The line subcategory named cambo_GJ is used for the lines when it exists. Otherwise cate
        ' stays Nothing and is passed on as such.
        If doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Contains(cambo_GJ) Then
            cate = doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Item(cambo_GJ)
        End If
        If EditDic IsNot Nothing Then
            For Each item In EditDic
                Dim girderEle As Element = item.Key
                Dim otherEle As Element = item.Value
                Dim listele As New List(Of Element)
                listele.Add(otherEle)
                Dim TextDic As New Dictionary(Of String, List(Of Curve))
                Dim fonStrList As New List(Of String)
                Call GetGirderCurve(girderEle, listele, TextDic, fonStrList)

                NewCustomRebarClass.NewDj_ForPickPoint(cate, doc, TextDic, fonStrList, Nothing, GJzs)
            Next
        End If

    End Sub

    ''' <summary>
    ''' 选择生成板筋
    ''' </summary>
    ''' <param name="b"></param>
    ''' <param name="eleIdList"></param>
    Public Sub ChooseDj(ByRef b As Boolean, eleIdList As List(Of ElementId))
        Dim cate As Category = Nothing
        If doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Contains(cambo_GJ) Then
            cate = doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Item(cambo_GJ)
        End If
        ' b is set once any element has an intersecting partner. Lines go to the active view, or
        ' to the current level's plan during a floor run.
        For Each eleId As ElementId In eleIdList
            If eleIdKeyList.Contains(eleId) Then
                Continue For
            End If
            ' The id is recorded before the partner search. An id listed twice, or met again on
            ' another level in a floor run, is therefore handled once per run.
            eleIdKeyList.Add(eleId)
            Dim ele As Element = RebarFunc.PubModule.m_doc.GetElement(eleId)
            Dim elementlist As New List(Of Element)
            '获取所有相交的元素
            elementlist = GetIntersectList(ele)
            If elementlist Is Nothing OrElse elementlist.Count = 0 Then
                Continue For
            End If
            b = True
            Dim TextDic As New Dictionary(Of String, List(Of Curve))
            Dim fonStrList As New List(Of String)
            Call GetGirderCurve(ele, elementlist, TextDic, fonStrList)

            NewCustomRebarClass.NewDj_ForPickPoint(cate, doc, TextDic, fonStrList, If(m_FloorView, doc.ActiveView), GJzs)
        Next
    End Sub

    Public Sub CustomDj()
        Dim cate As Category = Nothing
        If doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Contains(cambo_GJ) Then
            cate = doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Item(cambo_GJ)
        End If
        For Each eleId As ElementId In eleIdList
            If eleIdKeyList.Contains(eleId) Then
                Continue For
            End If

            Dim ele As Element = RebarFunc.PubModule.m_doc.GetElement(eleId)
            '判断是否符合条件
            If CheckStyle(style, ele) Then
                Continue For
            End If
            Dim elementlist As New List(Of Element)
            elementlist = GetIntersectList(ele)
            If elementlist Is Nothing OrElse elementlist.Count = 0 Then
                Continue For
            End If
            Dim TextDic As New Dictionary(Of String, List(Of Curve))
            Dim fonStrList As New List(Of String)
            Call GetGirderCurve(ele, elementlist, TextDic, fonStrList)
            NewCustomRebarClass.NewDj_ForPickPoint(cate, doc, TextDic, fonStrList, Nothing, GJzs)
        Next
    End Sub

    ''' <summary>
    ''' 去除同一点生成钢筋1
    ''' </summary>
    ''' <param name="i"></param>
    ''' <param name="bn"></param>
    ''' <param name="line1"></param>
    ''' <param name="eleIdList"></param>
    ''' <param name="Pointlist"></param>
    Public Sub RemoveSamePlaceGroup(ByVal i As Integer, ByRef bn As Boolean, ByRef line1 As PolyLineBlock, ByRef eleIdList As List(Of ElementId), ByRef Pointlist As List(Of PointDouble))
        Dim plineGra As New PolyLineBlock
        Dim pt As New PointDouble
        Dim gh As Element = RebarFunc.PubModule.m_doc.GetElement(eleIdList(i))
        Dim FS As FamilySymbol = RebarFunc.PubModule.m_doc.GetElement(gh.GetTypeId)
        Dim dblWidth As Double
        Dim dblHeight As Double
        ' dblWidth comes from element i's own family type, so the distance threshold can differ
        ' from one element to the next.
        Graphics2DLib.Graphics2D.GetGirderWidthHeight(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_doc.Application, FS, dblWidth, dblHeight, 0)

        If i = 0 Then
            line1 = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, gh)
            If style = 1 Or style = 2 Then
                bn = True
            End If

        ElseIf i > 0 Then
            plineGra = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, gh)
            ' Of element i's two ends, the one closer to line1 becomes pt. On a tie, the first end
            ' is used.
            If GetMinPtToLine(plineGra.ps(0), line1.ps(0), line1.ps(1)) > GetMinPtToLine(plineGra.ps(1), line1.ps(0), line1.ps(1)) Then
                pt = plineGra.ps(1)
            Else
                pt = plineGra.ps(0)
            End If

            If Pointlist.Count > 0 Then
                For k = 0 To Pointlist.Count - 1
                    Dim dblength As Double = CalcDistance(pt, Pointlist(k))
                    ' Example: with a width of 200, a stored point 150 away sets bn, while one 250
                    ' away does not.
                    If dblength < dblWidth Then
                        bn = True
                        Exit For

                    End If

                Next
            End If


        End If
        ' Once bn is True, each later element adds its near end to Pointlist. An element that
        ' never set bn adds nothing.
        If bn = True And i > 0 Then

            Pointlist.Add(pt)
        End If

    End Sub
    ''' <summary>
    ''' 过滤相同金结构次梁
    ''' </summary>
    ''' <param name="eleIdList"></param>
    Public Sub RemoveSamePjGirder(ByRef eleIdList As List(Of ElementId))
        Dim groupStr As String = ""
        Dim eleIdList1 As New List(Of ElementId)
        For i = 0 To eleIdList.Count - 1
            ' The copy is iterated because eleIdList shrinks while ids are removed.
            eleIdList1.Add(eleIdList(i))
        Next
        For i = 0 To eleIdList1.Count - 1
            If groupStr.Contains(RebarFunc.PubModule.m_doc.GetElement(eleIdList1(i)).Id.ToString) Then
                eleIdList.Remove(eleIdList1(i))
            Else
                groupStr = groupStr & GetPropertyValue(RebarFunc.PubModule.m_doc.GetElement(eleIdList1(i)), "件数", RebarFunc.PubModule.m_doc)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs ChooseDj once per level in levelCol, on that level's walls, framing and foundations
    ''' (plus columns when iSKl is True), drawing into the level's first floor plan. eleIdKeyList is
    ''' shared across levels, so an element handled on one level is skipped on later ones.
    ''' </summary>
    Public Sub FloorDj(levelCol As Microsoft.VisualBasic.Collection, ByRef b As Boolean)

        ' Floor-plan view family types. Only the first is used, and only to create a plan for a
        ' level that has none.
        Dim vft = From elem In New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType))
                  Let type = CType(elem, ViewFamilyType)
                  Where type.ViewFamily = ViewFamily.FloorPlan
                  Select type
        '全部楼层按钮
        For i As Integer = 1 To levelCol.Count
            Dim eleList As New List(Of Element)
            Dim levelId As ElementId = levelCol(i)
            Dim levelEle As Element = RebarFunc.PubModule.m_doc.GetElement(levelId)
            If levelEle Is Nothing OrElse TypeOf levelEle IsNot Level Then
                Continue For
            End If
            Dim lv As Level = levelEle

            eleList.AddRange(GetRevitElementClass.GetElementByClassName(RebarFunc.PubModule.m_doc, cstr_wall, lv).ToList)
            eleList.AddRange(GetRevitElementClass.GetElementByClassName(RebarFunc.PubModule.m_doc, cstr_Framing, lv).ToList)
            eleList.AddRange(GetRevitElementClass.GetElementByClassName(RebarFunc.PubModule.m_doc, cstr_Structural_Foundation, lv).ToList)
            If iSKl = True Then
                eleList.AddRange(GetRevitElementClass.GetElementByClassName(RebarFunc.PubModule.m_doc, cstr_Structural_Column, lv).ToList)
            End If

            ' A missing plan is created inside the current transaction, so it is rolled back with
            ' everything else if the run fails.
            Dim viewplanlist As List(Of ViewPlan) = RevitFloorClass.GetFloorViewPs(doc, levelEle)
            Dim vp As View = Nothing
            If viewplanlist.Count = 0 Then
                vp = ViewPlan.Create(doc, vft.First.Id, levelEle.Id)
            Else
                vp = viewplanlist(0)
            End If
            Dim eles As New List(Of ElementId)
            For n As Integer = 0 To eleList.Count - 1
                eles.Add(eleList(n).Id)

            Next

            m_FloorView = vp
            ' Errors from one level are swallowed so the remaining levels still run. Changes that
            ' level made before the error stay in the transaction.
            Try
                ChooseDj(b, eles)
            Catch ex As Exception

            End Try
            m_FloorView = Nothing

        Next
    End Sub

    ''' <summary>
    ''' Adds to the caller's eleIdList the numeric ids in the first element's filenumber, skipping
    ''' blanks and ids already present. It then asks RebarGriderClass.GetKDGirderIds for the joined
    ''' girder ids and classifies them with the array overload of getGirderBeamsType. eleIdList must
    ''' not be empty, because element 0 is read without a check.
    ''' </summary>
    Public Sub GetKDGirders(eleIdList As List(Of ElementId), ByRef reColObj As Microsoft.VisualBasic.Collection, eleBeamIdList As List(Of ElementId), ByRef isdel As Boolean, Optional str As String = Nothing)
        '这里的BeamIdLis是金结构为梁，土建为次梁的Id
        Dim reColObjs As New Microsoft.VisualBasic.Collection
        Dim otherEle As Element = Nothing
        Dim Ids() As ElementId = Nothing
        Dim ele As Element = doc.GetElement(eleIdList(0))
        '将原有底筋钢筋所包含的次梁添加到底筋次梁中
        Dim djstr As String = GetPropertyValue(doc.GetElement(eleIdList(0)), cambo_filenumber, RebarFunc.PubModule.m_doc)
        '获取原有的内部次梁id
        If Not djstr Is Nothing And djstr <> "" Then
            ' Example: filenumber "12,,ab,34" with 12 already listed adds only 34.
            Dim eleIdStrList = djstr.Split(","c).ToList
            For i = 0 To eleIdStrList.Count - 1

                If eleIdStrList(i) = "" Or eleIdStrList(i) Is Nothing Or Not IsNumeric(eleIdStrList(i)) Then
                    Continue For
                End If
                Dim eleid As New ElementId(CInt(eleIdStrList(i)))
                If eleIdList.Contains(eleid) Then
                    Continue For
                End If
                eleIdList.Add(eleid)

            Next
        End If

        Call RebarGriderClass.GetKDGirderIds(RebarFunc.PubModule.m_doc, Ids, eleIdList)

        Call getGirderBeamsType(Ids, reColObj, reColObjs, True, eleBeamIdList, isdel, str)

    End Sub

    ''' <summary>
    ''' 获取所有开多洞的梁
    ''' </summary>
    ''' <param name="eleId"></param>
    ''' <returns></returns>
    Public Function GetKDGirderIds(eleId As ElementId, ByRef reIds() As ElementId, eleIdList As List(Of ElementId)) As Boolean
        reIds = Nothing
        Dim girder1 As Element = RebarFunc.PubModule.m_doc.GetElement(eleId)
        Dim strname = RebarFunc.PubModule.m_doc.GetElement(eleId).Name
        Dim levelid = RebarFunc.PubModule.m_doc.GetElement(eleId).LevelId
        Dim ids() As ElementId = Nothing
        ReDim ids(eleIdList.Count - 1)
        For i = 0 To eleIdList.Count - 1
            ids(i) = eleIdList(i)
        Next

        If ids Is Nothing Then
            Return False
        End If
        Dim line1 As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, girder1)
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        If TypeOf line1 Is PolyLineBlock Then
            line1.GetBegEndPoint(pt1, pt2)
            ' The end points of a straight girder are ordered so that pt1 has the larger X, or the
            ' larger Y when the line is vertical within 0.00001. Example: (0,0)-(5000,0) becomes
            ' pt1 = (5000,0) and pt2 = (0,0).
            If Math.Abs(pt1.X - pt2.X) > 0.00001 Then
                If pt1.X + 0.00001 < pt2.X Then
                    Dim fs As PointDouble = pt1
                    pt1 = pt2
                    pt2 = fs
                End If
            Else
                If pt1.Y + 0.00001 < pt2.Y Then
                    Dim fs As PointDouble = pt1
                    pt1 = pt2
                    pt2 = fs
                End If
            End If
        ElseIf TypeOf line1 Is ArcBlock Then
            line1.GetBegEndPoint(pt1, pt2)
        Else
            Return False
        End If
        Dim blockdataclass As New GraphicsBlockDataClass
        For i = 0 To ids.Length - 1
            Dim ele As Element = RebarFunc.PubModule.m_doc.GetElement(ids(i))
            If ele Is Nothing Then
                Continue For
            End If
            Dim gra As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, ele)
            If gra Is Nothing Then
                Continue For
            End If
            '只判断是不是平行的方法
            If LayerObjectClass.IsParallelObj(gra, line1) Then
                '获取半闭合图形
                blockdataclass.DrawObj(gra, ele.Id.IntegerValue)
            End If
        Next
        Dim closeclass As New CloseClassNew
        closeclass.SetData(blockdataclass.Tkeylist, blockdataclass.BlockInfoDic)
        Dim ptdb1 As New UserPointNew
        Dim ptdb2 As New UserPointNew
        Dim coldb1 As Microsoft.VisualBasic.Collection = Nothing
        Dim coldb2 As Microsoft.VisualBasic.Collection = Nothing
        closeclass.GetEndLinesByPt(pt1, eleId.IntegerValue, coldb1)
        closeclass.GetEndLinesByPt(pt2, eleId.IntegerValue, coldb2)
        Dim IdList As New Microsoft.VisualBasic.Collection
        ' Ids at pt1 are taken in reverse collection order and ids at pt2 in forward order. The
        ' string-keyed IdList keeps the first occurrence of each id and ignores non-positive
        ' types.
        If Not coldb1 Is Nothing Then
            For i = coldb1.Count To 1 Step -1
                Dim info As BlockInfo = blockdataclass.BlockInfoDic(CType(coldb1(i), UserPointNew).Tkey)
                If info.type > 0 Then
                    If IdList.Contains(CStr(info.type)) Then
                        Continue For
                    End If
                    IdList.Add(info.type, CStr(info.type))
                End If
            Next

        End If
        If Not coldb2 Is Nothing Then
            For i = 1 To coldb2.Count
                Dim info As BlockInfo = blockdataclass.BlockInfoDic(CType(coldb2(i), UserPointNew).Tkey)
                If info.type > 0 Then
                    If IdList.Contains(CStr(info.type)) Then
                        Continue For
                    End If
                    IdList.Add(info.type, CStr(info.type))
                End If
            Next
        End If
        closeclass = Nothing
        If IdList.Count = 0 Then
            ReDim reIds(0)
            reIds(0) = eleId
            Return False
        End If
        ' reIds is Nothing at this point, and ReDim Preserve allocates it with one slot per id
        ' found.
        ReDim Preserve reIds(IdList.Count - 1)
        For i = 1 To IdList.Count
            reIds(i - 1) = New ElementId(CInt(IdList(i)))
        Next

        Return True
    End Function


    ''' <summary>
    ''' Classifies each id in turn with the element overload and appends every result to a fresh
    ''' reColObj, in id order. With ids Nothing the call returns at once, and reColObj keeps
    ''' whatever the caller passed.
    ''' </summary>
    Public Sub getGirderBeamsType(ids() As ElementId, ByRef reColObj As Microsoft.VisualBasic.Collection, listCol As Microsoft.VisualBasic.Collection, b As Boolean, eleBeamIdList As List(Of ElementId), ByRef isdel As Boolean, str As String)
        If ids Is Nothing Then Return
        reColObj = New Microsoft.VisualBasic.Collection

        For i = 0 To ids.Length - 1
            Dim ele As Element = RebarFunc.PubModule.m_doc.GetElement(ids(i))

            '获取满足与墙柱体相交的次梁集合
            Dim reList As Microsoft.VisualBasic.Collection = Nothing
            getGirderBeamsType(ele, reList, listCol, str, eleBeamIdList, isdel, b)

            If Not reList Is Nothing Then
                For j = 1 To reList.Count
                    reColObj.Add(reList(j))
                Next
            End If

        Next

    End Sub


    ''' <summary>
    ''' 删除符合条件的元素
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="girder"></param>
    ''' <param name="beam"></param>
    Public Sub DelDjEle(m_doc As Document, girder As Element, beam As Element)
        '底筋次梁，墙柱，连梁
        Dim str As String = GetPropertyValue(girder, cambo_GJ, m_doc)
        ' For each ";" entry with a comma field equal to the beam id text, the element named by
        ' the entry's second comma field is deleted.
        If str.Contains(beam.Id.ToString) Then
            Dim gjstlist = str.Split(";"c).ToList
            For Each itme In gjstlist
                Dim cl = itme.Split(","c).ToList
                If cl.Contains(beam.Id.ToString) Then
                    ' Only an entry whose second field is a numeric id is acted on, and the
                    ' element is deleted only while it is still valid. The property text is not
                    ' rewritten here; GetGirderCurve later prunes entries that name deleted
                    ' elements.
                    If cl.Count > 1 AndAlso Not cl(1) Is Nothing AndAlso cl(1) <> "" AndAlso IsNumeric(cl(1)) Then
                        Dim eleAccessLadder As Element = m_doc.GetElement(New ElementId(CInt(cl(1))))
                        If eleAccessLadder IsNot Nothing Then
                            If eleAccessLadder.IsValidObject Then
                                m_doc.Delete(eleAccessLadder.Id)
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Finds the secondary beams touching ele that are not blocked by a covering beam, a wall on
    ''' their level or a lower main girder on their level. The unblocked list goes to
    ''' RebarGriderClass.getGirderBeamsTypeDj, which fills reColObj. A secondary beam already listed
    ''' in ele's filenumber is skipped outright. A blocked beam that is also in eleBeamIdList has
    ''' its records removed through DelDjEle, and isdel is set.
    ''' </summary>
    Public Sub getGirderBeamsType(ele As Element, ByRef reColObj As Microsoft.VisualBasic.Collection, listCol As Microsoft.VisualBasic.Collection, str As String, eleBeamIdList As List(Of ElementId), ByRef isdel As Boolean, Optional b As Boolean = False)
        ' The bounding-box minimum shifted by the box transform origin. Its Z is compared with
        ' each main girder's, so only girders whose bottom lies lower than ele's by more than
        ' 0.001 are considered.
        Dim ptsub As XYZ = ele.BoundingBox(Nothing).Min + ele.BoundingBox(Nothing).Transform.Origin
        Dim Height As Double = 0
        Dim leftelelist As New List(Of Element)
        '主次梁则获取相交的次梁和梁
        leftelelist = FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, ele, cambo_secondarybeam, 10)
        leftelelist.AddRange(FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, ele, cambo_Beam, 10))

        Dim reSubObj As New Microsoft.VisualBasic.Collection

        Dim girderB As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(doc, RebarFunc.PubModule.m_app, ele)
        Dim PbOver As GraphicsBlock = Nothing

        ' PbOver receives the span GetGirderAndPoleOver computes for ele, and its end points are
        ' read below.
        RebarPublicClass.GetGirderAndPoleOver(GraphicsMathLib.PubModule.CadObj, leftelelist, New List(Of ElementId), ele, RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, PbOver, New List(Of ElementId), girderB, New List(Of ElementId), reSubObj, False)

        If TypeOf ele Is FamilyInstance Then
            GetGriderHeight(doc, ele, 0, Height, Nothing)

        Else
            Height = GetWallPlyByType(RebarFunc.PubModule.m_doc, ele)
        End If
        Dim sp, ep As PointDouble
        sp = New PointDouble()
        ep = New PointDouble()
        PbOver.GetBegEndPoint(sp, ep)
        Dim kd As GraphicsBlock = Nothing
        Dim ptbeg As PointDouble
        Dim ptend As PointDouble
        Dim oldpt As PointDouble
        Dim r1 As Double
        If TypeOf PbOver Is PolyLineBlock Then
            ptbeg = ComponentMath.GetExtendPt(sp, ep, 2000)

            ptend = ComponentMath.GetExtendPt(ep, sp, 2000)
            kd = LayerObjectClass.ConstructGraphy(ptbeg, ptend)
        Else
            oldpt = ComponentMath.GetOriginPtByMbr(PbOver.DblMbr)
            r1 = ComponentMath.GetRadiusByMbr(PbOver.DblMbr)
            kd = LayerObjectClass.ConstructGraphy(oldpt, r1, 0, 360)
        End If

        Dim reGridObj As Element = Nothing
        Dim reColhandle As New Microsoft.VisualBasic.Collection
        Dim reIdList As New List(Of ElementId)() '用于墙柱的判断
        Dim leftGraphic As GraphicsBlock = BeamClass.ConstructGirder(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, ele, 0)

        Dim elelist As List(Of Element) = FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, ele, cambo_secondarybeam, 10)
        Dim maingridelsit As List(Of Element) = FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, ele, cambo_MainGirder, 10)
        Dim wallelist As List(Of Element) = FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, ele, cambo_wall, 10)

        Dim beamelelist As List(Of Element) = FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, ele, cambo_Beam, 10)
        Dim isEnebeam As Boolean = False
        Dim brID As String = ""
        For Each ele1 As Element In elelist
            isEnebeam = False
            Dim girderB1 As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, ele1)
            Dim eleLevel As Level = RevitFloorClass.GetElemFloorLevel(doc, ele1)

            Dim leftGraphic1 As GraphicsBlock = BeamClass.ConstructGirder(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, ele1, 0)
            Dim didNum As String
            '判断是否有包含主梁布置的次梁，如果有则用主梁去打断
            For k As Integer = 0 To beamelelist.Count - 1
                Dim leftGraphic2 = BeamClass.ConstructGirder(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, beamelelist(k), 0)
                If OverlayClass.IsLineOverAreaGraphy(leftGraphic2, leftGraphic) And OverlayClass.IsLineOverAreaGraphy(girderB1, leftGraphic2) Then
                    isEnebeam = True
                    Exit For
                End If
            Next


            ' reIdList holds only ids added in this loop, so this test matters only when elelist
            ' lists the same beam twice.
            If reIdList.Contains(ele1.Id) = False Then
                '先判断属性件数是不是包含该次梁的id,如果包含值就是根据件数来定，依旧要再判断是否满足其他条件，存在两根梁重叠的情况，所以不同的梁都要添加底筋
                didNum = GetPropertyValue(ele, cambo_filenumber, RebarFunc.PubModule.m_doc)
                If didNum.Contains(ele1.Id.ToString) Then
                    Continue For
                End If
                '判断是不是满足墙柱的次梁
                For k As Integer = 0 To wallelist.Count - 1
                    Dim leftGraphic2 As GraphicsBlock = BeamClass.ConstructGirder(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, wallelist(k), 0)
                    ' A wall counts only when it overlaps ele's outline, ele1's outline overlaps
                    ' it, and both are on the same level. The first such wall ends the search.
                    If OverlayClass.IsLineOverAreaGraphy(leftGraphic2, leftGraphic) Then
                        If OverlayClass.IsLineOverAreaGraphy(leftGraphic1, leftGraphic2) Then
                            Dim level2 As Level = RevitFloorClass.GetElemFloorLevel(doc, wallelist(k))
                            If eleLevel.Id <> level2.Id Then
                                Continue For
                            End If
                            isEnebeam = True
                            If eleBeamIdList.Contains(ele1.Id) Then
                                '删除所有该梁的其他关系
                                DelDjEle(RebarFunc.PubModule.m_doc, ele, ele1)
                                isdel = True
                            End If
                            Exit For
                        End If
                    End If
                Next
            End If

            For k As Integer = 0 To maingridelsit.Count - 1
                Dim mainG As GraphicsBlock = Graphics2DLib.Graphics2D.GetGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, maingridelsit(k))
                Dim ptsub1 = maingridelsit(k).BoundingBox(Nothing).Min + maingridelsit(k).BoundingBox(Nothing).Transform.Origin
                '过滤掉同一个梁截了好几段,因为整个梁的高度都大于次梁的高度
                If (ptsub.Z - ptsub1.Z) <= 0.001 Then Continue For
                If OverlayClass.IsLineOverAreaGraphy(mainG, leftGraphic) Then
                    If OverlayClass.IsLineOverAreaGraphy(leftGraphic1, mainG) Then

                        Dim level2 As Level = RevitFloorClass.GetElemFloorLevel(doc, maingridelsit(k))
                        If eleLevel.Id <> level2.Id Then Continue For

                        If eleBeamIdList.Contains(ele1.Id) Then
                            DelDjEle(RebarFunc.PubModule.m_doc, ele, ele1)
                            isdel = True
                        End If
                        isEnebeam = True
                        Exit For
                    End If

                End If

            Next
            ' Only unblocked beams reach reIdList, the list getGirderBeamsTypeDj receives.
            If Not isEnebeam Then
                reIdList.Add(ele1.Id)
            End If

        Next


        Call RebarGriderClass.getGirderBeamsTypeDj(doc, RebarFunc.PubModule.m_app, ele, reColObj, reIdList)
    End Sub

    ''' <summary>
    ''' 返回生成长度，点，初始半闭合图形,计算生成点
    ''' </summary>
    ''' <param name="selfele"></param>
    ''' <param name="otherlist"></param>
    ''' <param name="reListLine"></param>
    Public Sub GetGirderCurve(selfele As Element, otherlist As List(Of Element), ByRef reListLine As Dictionary(Of String, List(Of Curve)), ByRef FonStrList As List(Of String))

        Dim GJStr As String = GetPropertyValue(selfele, cambo_GJ, RebarFunc.PubModule.m_doc)
        Dim str As String = GJStr
        Dim strArray() As String = str.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        For i = 0 To strArray.Length - 1
            ' Each entry must start with two integer ids, because both are parsed without a check.
            ' An entry in which either element is gone is blanked and then dropped. Example:
            ' "10,20;30,40" with 40 deleted is written back as "10,20".
            Dim strArray1() As String = strArray(i).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            If strArray1.Length > 0 Then
                Dim eleId1 As New ElementId(Integer.Parse(strArray1(0)))
                Dim ele1 As Element = doc.GetElement(eleId1)
                Dim eleId2 As New ElementId(Integer.Parse(strArray1(1)))
                Dim ele2 As Element = doc.GetElement(eleId2)
                If ele1 Is Nothing OrElse ele2 Is Nothing Then
                    strArray(i) = String.Empty '置空该子字符串
                End If
            End If
        Next


        str = String.Join(";", strArray.Where(Function(s) Not String.IsNullOrEmpty(s)))
        ' The pruned text is written back before any drawing, even when no partner qualifies.
        SetPropertyValue(selfele, cambo_GJ, str, doc)
        Dim Height As Double = 0
        Call GetGriderHeight(doc, selfele, 0, Height, Nothing)
        Dim str1 As String = GetPropertyValue(selfele, cambo_filenumber, RebarFunc.PubModule.m_doc)
        Dim pointList As New List(Of PointDouble)

        For i = 0 To otherlist.Count - 1

            ' The filenumber is searched as plain text for the partner's id.
            If str1.Contains(otherlist(i).Id.ToString) Then
                Continue For
            End If
            If CheckRule(selfele, otherlist(i)) = False Then
                Continue For
            End If

            Dim LeftList As List(Of Element) = FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, selfele, cambo_secondarybeam, 10)
            Dim gjlist As List(Of Element) = FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, selfele, cambo_MainGirder, 10)

            Dim beamlist As List(Of Element) = FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, selfele, cambo_Beam, 10)
            Dim graB As GraphicsBlock = BeamClass.ConstructGirder(doc, RebarFunc.PubModule.m_app, otherlist(i), 0)
            ' graB is the partner's outline. If it overlaps the graphic of any secondary beam or
            ' main girder touching the host, the partner counts as covered and is skipped.
            Dim bool = False
            For Each ele As Element In LeftList
                Dim graF As GraphicsBlock = Graphics2DLib.Graphics2D.GetGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, ele)
                If OverlayClass.IsLineOverAreaGraphy(graB, graF) Then
                    bool = True
                    Exit For
                End If
            Next
            '不满足遮挡条件不生成
            For Each ele As Element In gjlist
                Dim graF As GraphicsBlock = Graphics2DLib.Graphics2D.GetGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, ele)
                If OverlayClass.IsLineOverAreaGraphy(graB, graF) Then
                    bool = True
                    Exit For
                End If
            Next
            If bool = True Then
                Continue For
            End If
            Dim strdj As String = ""
            Dim keydic As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
            RebarGriderClass.GetGriderKsCol(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, selfele, keydic)
            ' strdj ends as the id of the last entry GetGriderKsCol returns for the host, or ""
            ' when there is none. It is the PointDic key.
            For i1 As Integer = 1 To keydic.Count
                Dim Info As NewGriderInfo = keydic(i1)
                strdj = CStr(Info.Obj.eleId)
            Next

            Dim resStr As String = ""
            '距离左边高度距离
            Dim dblength As Integer = 0
            Dim pt As XYZ = Nothing
            Dim Dr1 As Curve = GeometryGraphy.GetLocationCurve(selfele)
            Dim dr2 As Curve = GeometryGraphy.GetLocationCurve(otherlist(i))
            ' Only when both location curves are straight is the crossing computed in 2D from the
            ' location graphics. Any arc goes to the Intersect branch.
            If TypeOf Dr1 Is Line And TypeOf dr2 Is Line Then
                Dim pt1 As New PointDouble
                Dim pt2 As New PointDouble
                Dim pt3 As New PointDouble
                Dim pt4 As New PointDouble
                Dim gra As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, selfele)
                gra.GetBegEndPoint(pt1, pt2)
                RebarFunc.RebarGeometry.GetLocationLeftAndRight(pt1, pt2, pt3, pt4)
                Dim gra1 As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, otherlist(i))
                Dim pt5 As New PointDouble
                Dim pt6 As New PointDouble
                gra1.GetBegEndPoint(pt5, pt6)
                Dim oldpt1 As New PointDouble
                Dim oldpt2 As New PointDouble
                Dim redius1 As Double = 0
                Dim redius2 As Double = 0
                '默认都不通过
                If TypeOf gra Is ArcBlock AndAlso TypeOf gra1 Is ArcBlock Then
                    oldpt1 = ComponentMath.GetOriginPtByMbr(gra.DblMbr)
                    oldpt2 = ComponentMath.GetOriginPtByMbr(gra1.DblMbr)
                    redius1 = ComponentMath.GetRadiusByMbr(gra.DblMbr)
                    redius2 = ComponentMath.GetRadiusByMbr(gra1.DblMbr)
                End If
                Dim ptTow As PointDouble = GetTowLineIntersecPt(pt1, pt2, pt5, pt6)
                Dim bool1 As Boolean = False

                '用字典实现同回路之内针对不同钢筋只创建一个墙柱
                If PointDic.ContainsKey(strdj) Then
                    pointList = PointDic(strdj)
                End If
                For ii As Integer = 0 To pointList.Count - 1
                    If CalcDistance(pointList(ii), ptTow) < Height Then
                        bool1 = True
                    End If
                Next
                If bool1 Then Continue For
                pointList.Add(ptTow)
                PointDic(strdj) = pointList


                ' pt3, the ordered start point from GetLocationLeftAndRight, is where the distance
                ' is measured from, and the result is rounded to an integer. pt stays Nothing in
                ' this branch.
                dblength = CInt(CalcDistance(pt3, ptTow))
            Else
                '不规则
                Dim Height1 As Double = 0
                Call GetGriderHeight(doc, selfele, 0, Height1, Nothing)

                '选择高的左边的跟长的算点
                Dim Height2 As Double = 0
                Call GetGriderHeight(doc, otherlist(i), 0, Height2, Nothing)
                Dim faceline1 As Curve = Dr1
                Dim faceline2 As Curve = dr2

                If TypeOf Dr1 Is Arc Then
                    ' Only arc curves are lengthened, by half the element's own height converted
                    ' through Unit.CovertToYC. Straight ones are intersected as they are.
                    faceline1 = GeometryOperation.ExtendCurve(Dr1, Unit.CovertToYC(Height1 / 2), 2, 0)
                End If
                If TypeOf dr2 Is Arc Then
                    faceline2 = GeometryOperation.ExtendCurve(dr2, Unit.CovertToYC(Height2 / 2), 2, 0)
                End If
                Dim result As IntersectionResultArray = Nothing
                faceline1.Intersect(faceline2, result)
                ' The last intersection point is used. When there is none, pt stays Nothing and
                ' dblength stays 0. Both pt and Dr1's start point are flattened to Z = 0 for the
                ' distance.
                If result IsNot Nothing Then
                    For Each pt4 As IntersectionResult In result
                        pt = pt4.XYZPoint
                    Next
                    dblength = CInt(Unit.CovertToMilliMeters(New XYZ(pt.X, pt.Y, 0).DistanceTo(New XYZ(Dr1.GetEndPoint(0).X, Dr1.GetEndPoint(0).Y, 0))))
                End If
            End If


            Call GirderDj(dblength, pt, selfele, otherlist(i), reListLine, resStr, Nothing)

            ' Every partner that reaches GirderDj adds one text, even when its key already existed
            ' in reListLine and no new curve list was stored.
            FonStrList.Add(resStr)
        Next
    End Sub

    ''' <summary>
    ''' 梁输出钢筋
    ''' </summary>
    ''' <param name="reCol"></param>
    ''' <param name="byCol"></param>
    ''' <param name="reList"></param>
    ''' <param name="reListLine"></param>
    Public Sub GetGirderDJ(reCol As Microsoft.VisualBasic.Collection, ByRef byCol As Microsoft.VisualBasic.Collection, ByRef reList As Dictionary(Of String, List(Of ElementId)), ByRef reListLine As Dictionary(Of String, List(Of Curve)), ByRef FonStrList As List(Of String))
        Dim reDic As New Dictionary(Of Element, List(Of Element))
        Dim LeftReColObj As Microsoft.VisualBasic.Collection = Nothing
        Dim RightReColObj As Microsoft.VisualBasic.Collection = Nothing
        Dim BeamUpCol As Microsoft.VisualBasic.Collection = Nothing
        Dim n As Integer = 0
        Dim FisrtCL As String = ""
        Dim divele As Element = Nothing
        Dim eleHeight As Double = 0
        Dim Classname As String = ""
        For i As Integer = 1 To reCol.Count
            Dim info As NewGriderInfo = CType(reCol(i), NewGriderInfo)
            If Not eleIdKeyList.Contains(info.Obj.element.Id) Then
                eleIdKeyList.Add(info.Obj.element.Id)
            End If
            If divele Is Nothing OrElse Not divele.Id.IntegerValue = info.Obj.element.Id.IntegerValue Then
                Call GetGriderHeight(doc, info.Obj.element, eleHeight, 0, Nothing)
                eleHeight = Math.Round(eleHeight, 3)
                Classname = GetPropertyValue(info.Obj.element, cstr_familyname, RebarFunc.PubModule.m_doc)
            End If
            '判断第一个次梁是连梁右侧梁
            If Classname = cstr_Beam Then
                For j As Integer = 1 To reCol.Count
                    Dim info2 As NewGriderInfo = CType(reCol(j), NewGriderInfo)
                    If GetPropertyValue(info2.Obj.element, cstr_familyname, RebarFunc.PubModule.m_doc) <> cstr_Beam Then
                        Classname = GetPropertyValue(info2.Obj.element, cstr_familyname, RebarFunc.PubModule.m_doc)
                        Exit For
                    End If
                Next
            End If

            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            Dim pt3 As New PointDouble
            Dim pt4 As New PointDouble
            If Not info.leftObj Is Nothing Then
                Dim leftInfo As NewGriderInfo = Nothing
                Dim girder As Element = Nothing
                If i > 1 Then
                    leftInfo = reCol(i - 1)
                    girder = leftInfo.Obj.element
                End If
                Dim leftH As Double = 0
                Dim neleupele As Element = Nothing
                Dim neleleftele As Element = Nothing
                info.Obj.lineObj.GetBegEndPoint(pt1, pt2)
                Call RebarGeometry.GetLocationLeftAndRight(pt1, pt2, pt3, pt4)
                ' Angles come from the ordered end points of each location. Under style 1 the
                ' element with the smaller angle is passed to rebarDJ first, under style 2 the one
                ' with the larger angle, and equal angles draw nothing. Example: host at 0 and
                ' neighbour at 90 under style 1 call rebarDJ(host, neighbour).
                Dim objAngel As Double = GetLineAngle(pt3, pt4)
                '判断第一个次梁是上次梁下次梁
                Dim d As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, info.leftObj.element)
                d.GetBegEndPoint(pt1, pt2)
                Call RebarGeometry.GetLocationLeftAndRight(pt1, pt2, pt3, pt4)
                Dim objLeftAngel As Double = GetLineAngle(pt3, pt4)

                If IsSelect Then

                    ' Update runs draw host-first only, and only for neighbours whose id string is
                    ' a key of dic's entry for the host.
                    If isUpdate = True Then
                        If dic.ContainsKey(info.Obj.element.Id) = True Then
                            Dim str As Microsoft.VisualBasic.Collection = dic(info.Obj.element.Id)
                            If str.Contains(info.leftObj.element.Id.ToString) Then
                                Call rebarDJ(info.Obj.element, info.leftObj.element, reDic, reList, reListLine, FonStrList, girder)

                            End If
                        End If
                    Else
                        If eleIdList.Contains(info.leftObj.element.Id) Then
                            If style = 0 Then
                                Call rebarDJ(info.Obj.element, info.leftObj.element, reDic, reList, reListLine, FonStrList, girder)
                                Call rebarDJ(info.leftObj.element, info.Obj.element, reDic, reList, reListLine, FonStrList, girder)
                            ElseIf style = 1 Then
                                '垂直方向
                                If objAngel < objLeftAngel Then
                                    Call rebarDJ(info.Obj.element, info.leftObj.element, reDic, reList, reListLine, FonStrList, girder)

                                ElseIf objAngel > objLeftAngel Then
                                    Call rebarDJ(info.leftObj.element, info.Obj.element, reDic, reList, reListLine, FonStrList, girder)

                                End If
                            ElseIf style = 2 Then
                                '平行方向
                                If objAngel < objLeftAngel Then
                                    Call rebarDJ(info.leftObj.element, info.Obj.element, reDic, reList, reListLine, FonStrList, girder)
                                ElseIf objAngel > objLeftAngel Then
                                    Call rebarDJ(info.Obj.element, info.leftObj.element, reDic, reList, reListLine, FonStrList, girder)
                                End If

                            End If
                        End If
                    End If

                Else
                    ' FloorRabrDj also checks each ordered pair against byCol before it draws.
                    If Not byCol.Contains(info.Obj.element.Id.ToString & "," & info.leftObj.element.Id.ToString) OrElse Not byCol.Contains(info.leftObj.element.Id.ToString & "," & info.Obj.element.Id.ToString) Then
                        Call FloorRabrDj(Classname, info, eleHeight, reDic, byCol, reList, reListLine, FonStrList, girder, False)
                    End If
                End If
            End If


            If Not info.rightObj Is Nothing Then
                Dim rightH As Double = 0
                Dim neleupele As Element = Nothing
                Dim neleRightele As Element = Nothing
                info.Obj.lineObj.GetBegEndPoint(pt1, pt2)
                Call RebarGeometry.GetLocationLeftAndRight(pt1, pt2, pt3, pt4)
                Dim objangel As Double = GetLineAngle(pt3, pt4)
                Dim g As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, info.rightObj.element)
                g.GetBegEndPoint(pt1, pt2)
                Call RebarGeometry.GetLocationLeftAndRight(pt1, pt2, pt3, pt4)
                Dim objrightangel As Double = GetLineAngle(pt3, pt4)
                Dim LeftInfo As NewGriderInfo = Nothing
                Dim LeftGirderEle As Element = Nothing
                If i > 1 Then
                    LeftInfo = reCol(i - 1)
                    LeftGirderEle = LeftInfo.Obj.element
                End If

                ' When the next item is a different element, this right neighbour is left alone if
                ' the next item has no left neighbour, or if its left neighbour is this same
                ' element. In the second case, the next item's left branch handles that pair.
                ' Skipping here also skips the FonStrList trim below.
                If i < reCol.Count Then
                    Dim Info2 As NewGriderInfo = reCol(i + 1)
                    If Not info.Obj.element.Id.IntegerValue = Info2.Obj.element.Id.IntegerValue Then
                        If info.rightObj IsNot Nothing AndAlso Info2.leftObj IsNot Nothing Then
                            If info.rightObj.element.Id.IntegerValue = Info2.leftObj.element.Id.IntegerValue Then
                                Continue For
                            End If
                        Else
                            Continue For
                        End If
                    End If

                End If

                If IsSelect Then
                    If isUpdate = True Then
                        If dic.ContainsKey(info.Obj.element.Id) = True Then
                            Dim str As Microsoft.VisualBasic.Collection = dic(info.Obj.element.Id)
                            If str.Contains(info.rightObj.element.Id.ToString) Then
                                Call rebarDJ(info.Obj.element, info.rightObj.element, reDic, reList, reListLine, FonStrList, LeftGirderEle)

                            End If
                        End If

                    Else
                        ' A right neighbour outside the selection ends this item's processing,
                        ' including the trim below.
                        If Not eleIdList.Contains(info.rightObj.element.Id) Then
                            Continue For
                        End If
                        If style = 0 Then
                            Call rebarDJ(info.rightObj.element, info.Obj.element, reDic, reList, reListLine, FonStrList, LeftGirderEle)
                            Call rebarDJ(info.Obj.element, info.rightObj.element, reDic, reList, reListLine, FonStrList, LeftGirderEle)

                        ElseIf style = 1 Then
                            '垂直方向
                            If objangel < objrightangel Then
                                Call rebarDJ(info.Obj.element, info.rightObj.element, reDic, reList, reListLine, FonStrList, LeftGirderEle)

                            ElseIf objangel > objrightangel Then
                                Call rebarDJ(info.rightObj.element, info.Obj.element, reDic, reList, reListLine, FonStrList, LeftGirderEle)

                            End If
                        ElseIf style = 2 Then
                            '平行方向
                            If objangel < objrightangel Then
                                Call rebarDJ(info.rightObj.element, info.Obj.element, reDic, reList, reListLine, FonStrList, LeftGirderEle)

                            ElseIf objangel > objrightangel Then
                                Call rebarDJ(info.Obj.element, info.rightObj.element, reDic, reList, reListLine, FonStrList, LeftGirderEle)

                            End If
                        End If

                    End If
                Else
                    If Not byCol.Contains(info.Obj.element.Id.ToString & "," & info.rightObj.element.Id.ToString) OrElse Not byCol.Contains(info.rightObj.element.Id.ToString & "," & info.Obj.element.Id.ToString) Then
                        Call FloorRabrDj(Classname, info, eleHeight, reDic, byCol, reList, reListLine, FonStrList, LeftGirderEle, True)

                    End If
                End If


            End If
            ' When texts outnumber curve lists, the second-to-last text is removed, at most once
            ' per item.
            If FonStrList.Count > reListLine.Count Then FonStrList.RemoveAt(FonStrList.Count - 2)

        Next

    End Sub

    ''' <summary>
    ''' Floor-mode pairing rule for an element and one neighbour. Secondary-beam,
    ''' secondary-beam-group and main-girder family names all count as cstr_boss. For the same
    ''' class: cstr_lface with equal heights draws both directions, cstr_hface draws the element
    ''' with the larger height first, and neither face key removes the existing records through
    ''' DeleteGirderDj. For different classes, a cstr_boss host is drawn onto the neighbour when key
    ''' holds cstr_slab.
    ''' </summary>
    Private Sub FloorRabrDj(classname As String, g As NewGriderInfo, objHeight As Double, ByRef dic As Dictionary(Of Element, List(Of Element)), ByRef col As Microsoft.VisualBasic.Collection, ByRef reList As Dictionary(Of String, List(Of ElementId)), ByRef reListLine As Dictionary(Of String, List(Of Curve)), ByRef FonStrList As List(Of String), Upele As Element, Optional isRight As Boolean = False)
        Dim ele As Element = Nothing
        Dim ele1 As Element = Nothing
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        Dim pt3 As New PointDouble
        Dim pt4 As New PointDouble
        Dim eleHeight As Double = 0
        Dim beside As Element = Nothing
        If isRight Then
            beside = g.rightObj.element
        Else
            beside = g.leftObj.element
        End If
        Call GetGriderHeight(doc, beside, eleHeight, 0, Nothing)
        ' Rounded to three decimals like objHeight in GetGirderDJ, so the equality test below
        ' compares values of the same precision.
        eleHeight = Math.Round(eleHeight, 3)
        Dim classname1 As String = GetPropertyValue(beside, cstr_familyname, RebarFunc.PubModule.m_doc)
        If classname = cstr_SecondarybeamALLGroup OrElse classname = cstr_secondarybeam OrElse classname = cstr_MainGirder Then
            classname = cstr_boss
        End If
        If classname1 = cstr_SecondarybeamALLGroup OrElse classname1 = cstr_secondarybeam OrElse classname1 = cstr_MainGirder Then
            classname1 = cstr_boss
        End If

        If classname = classname1 And (key.Contains(cstr_lface) Or key.Contains(cstr_hface)) Then
            Dim KorGjKd As String = GetPropertyValue(g.Obj.element, cstr_FamilyCategoryParaName, RebarFunc.PubModule.m_doc)
            If eleHeight = objHeight And key.Contains(cstr_lface) Then
                ele = g.Obj.element
                ele1 = beside
                ' col keys are ordered "first,second" id pairs, so each direction is drawn at most
                ' once per collection.
                If Not col.Contains(ele.Id.ToString & "," & ele1.Id.ToString) Then
                    Call rebarDJ(ele, ele1, dic, reList, reListLine, FonStrList, Upele)
                    count1 += 1
                    col.Add(ele.Id.ToString & "," & ele1.Id.ToString, ele.Id.ToString & "," & ele1.Id.ToString)
                End If

                ele = beside
                ele1 = g.Obj.element
                If Not col.Contains(ele.Id.ToString & "," & ele1.Id.ToString) Then
                    Call rebarDJ(ele, ele1, dic, reList, reListLine, FonStrList, Upele)
                    count1 += 1
                    col.Add(ele.Id.ToString & "," & ele1.Id.ToString, ele.Id.ToString & "," & ele1.Id.ToString)
                End If
            ElseIf eleHeight < objHeight And key.Contains(cstr_hface) Then
                ele = g.Obj.element
                ele1 = beside
                If Not col.Contains(ele.Id.ToString & "," & ele1.Id.ToString) Then
                    Call rebarDJ(ele, ele1, dic, reList, reListLine, FonStrList, Upele)
                    count1 += 1
                    col.Add(ele.Id.ToString & "," & ele1.Id.ToString, ele.Id.ToString & "," & ele1.Id.ToString)
                End If
            ElseIf eleHeight > objHeight And key.Contains(cstr_hface) Then
                ele = beside
                ele1 = g.Obj.element
                If Not col.Contains(ele.Id.ToString & "," & ele1.Id.ToString) Then
                    Call rebarDJ(ele, ele1, dic, reList, reListLine, FonStrList, Upele)
                    count1 += 1
                    col.Add(ele.Id.ToString & "," & ele1.Id.ToString, ele.Id.ToString & "," & ele1.Id.ToString)
                End If
            End If
        ElseIf classname = classname1 And Not (key.Contains(cstr_lface) Or key.Contains(cstr_hface)) Then
            Call DeleteGirderDj(g.Obj.element, beside)
        ElseIf classname = cstr_boss And key.Contains(cstr_slab) Then
            ele = g.Obj.element
            ele1 = beside
            If Not col.Contains(ele.Id.ToString & "," & ele1.Id.ToString) Then
                Call rebarDJ(ele, ele1, dic, reList, reListLine, FonStrList, Upele)
                count1 += 1
                col.Add(ele.Id.ToString & "," & ele1.Id.ToString, ele.Id.ToString & "," & ele1.Id.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws one ordered pair. It finds where objLeftEle crosses objEle, measured from objEle's
    ''' start, clears earlier records for the pair, calls GirderDj, and records the pair in dic and
    ''' objEle in objList. The gate lets a pair through in update runs, when IsFG is set, or when
    ''' IsZJ is set and the pair is not yet in ListDJStr. Example: with IsZJ True, IsFG False and
    ''' ListDJStr holding "123456", the pair 123 to 456 is skipped.
    ''' </summary>
    Public Sub rebarDJ(objEle As Element, objLeftEle As Element, ByRef dic As Dictionary(Of Element, List(Of Element)), ByRef reList As Dictionary(Of String, List(Of ElementId)), ByRef reListLine As Dictionary(Of String, List(Of Curve)), ByRef FonStrList As List(Of String), ele As Element)

        If (IsZJ And Not ListDJStr.Contains(objEle.Id.IntegerValue.ToString & objLeftEle.Id.IntegerValue.ToString)) Or isUpdate = True Or IsFG = True Then
            Dim FonText As String = ""
            Dim dblength As Integer = 0
            Dim Dr1 As Curve = GeometryGraphy.GetLocationCurve(objEle)
            ' The host curve is replaced by RebarGeometry.GetLeftCurve's result. In the curved
            ' case, its start point is where the distance is measured from.
            Dr1 = RebarGeometry.GetLeftCurve(Dr1)
            Dim dr2 As Curve = GeometryGraphy.GetLocationCurve(objLeftEle)
            Dim pt As XYZ = Nothing
            If TypeOf Dr1 Is Line And TypeOf dr2 Is Line Then
                Dim pt1 As New PointDouble
                Dim pt2 As New PointDouble
                Dim pt3 As New PointDouble
                Dim pt4 As New PointDouble
                Dim gra As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, objEle)
                gra.GetBegEndPoint(pt1, pt2)
                RebarFunc.RebarGeometry.GetLocationLeftAndRight(pt1, pt2, pt3, pt4)
                Dim gra1 As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, objLeftEle)
                Dim pt5 As New PointDouble
                Dim pt6 As New PointDouble
                gra1.GetBegEndPoint(pt5, pt6)
                Dim oldpt1 As New PointDouble
                Dim oldpt2 As New PointDouble
                Dim redius1 As Double = 0
                Dim redius2 As Double = 0
                '默认都不通过
                If TypeOf gra Is ArcBlock AndAlso TypeOf gra1 Is ArcBlock Then
                    oldpt1 = ComponentMath.GetOriginPtByMbr(gra.DblMbr)
                    oldpt2 = ComponentMath.GetOriginPtByMbr(gra1.DblMbr)
                    redius1 = ComponentMath.GetRadiusByMbr(gra.DblMbr)
                    redius2 = ComponentMath.GetRadiusByMbr(gra1.DblMbr)
                End If
                Dim ptTow As PointDouble = GetTowLineIntersecPt(pt1, pt2, pt5, pt6)

                dblength = CInt(CalcDistance(pt3, ptTow))
            Else
                '不规则
                Dim Height As Double = 0
                Call GetGriderHeight(doc, objLeftEle, 0, Height, Nothing)

                '选择高的左边的跟长的算点
                Dim Height2 As Double = 0
                Call GetGriderHeight(doc, objEle, 0, Height2, Nothing)
                ' Unlike in GetGirderCurve, both curves are lengthened here whatever their type,
                ' and a pair without an intersection is dropped without drawing.
                Dim faceline1 As Curve = GeometryOperation.ExtendCurve(Dr1, Unit.CovertToYC(Height2 / 2), 2, 0)
                Dim faceline2 As Curve = GeometryOperation.ExtendCurve(dr2, Unit.CovertToYC(Height / 2), 2, 0)
                Dim result As IntersectionResultArray = Nothing
                faceline1.Intersect(faceline2, result)
                If result Is Nothing OrElse result.Size = 0 Then
                    Return
                End If
                For Each pt4 As IntersectionResult In result
                    pt = pt4.XYZPoint
                Next
                dblength = CInt(Unit.CovertToMilliMeters(New XYZ(pt.X, pt.Y, 0).DistanceTo(New XYZ(Dr1.GetEndPoint(0).X, Dr1.GetEndPoint(0).Y, 0))))

            End If

            ' DeleteGirderDj runs before drawing so the pair's earlier groups are removed first. A
            ' True result, meaning a group text equals FonValue, returns without drawing.
            If DeleteGirderDj(objEle, objLeftEle) Then
                Return
            End If

            Call GirderDj(dblength, pt, objEle, objLeftEle, reListLine, FonText, ele)
            If FonText <> "" Then
                FonStrList.Add(FonText)
            End If
            objList.Add(objEle)

            If dic.ContainsKey(objEle) Then
                Dim list = dic(objEle)
                list.Add(objLeftEle)
            Else
                Dim list As New List(Of Element)
                list.Add(objLeftEle)
                dic.Add(objEle, list)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes the cambo_GJ records of ele that involve ele1, deletes their groups and writes the
    ''' remaining entries back. It returns True at once, without rewriting the property, when one of
    ''' those groups has a same-named group in ListGroup whose first member text equals FonValue.
    ''' Otherwise it returns False, and an empty property also returns False untouched.
    ''' </summary>
    Public Function DeleteGirderDj(ele As Element, ele1 As Element) As Boolean
        Dim yuanStr As String = GetPropertyValue(ele, cambo_GJ, RebarFunc.PubModule.m_doc)
        If yuanStr Is Nothing OrElse yuanStr.Length = 0 Then
            Return False
        End If
        Dim gjstlist = yuanStr.Split(";"c).ToList
        Dim boolDelete As Boolean = False
        Dim result As String = Nothing
        For i As Integer = 0 To gjstlist.Count - 1
            Dim ellist As New List(Of ElementId)
            boolDelete = False
            Dim original As String = gjstlist(i)
            Dim modified As String = original
            Dim gjstlist1 As List(Of String) = original.Split(","c).ToList
            If gjstlist1.Count = 2 AndAlso gjstlist1(0) IsNot Nothing AndAlso gjstlist1(0).Length > 0 AndAlso IsNumeric(gjstlist1(0)) Then
                Dim eleId As New ElementId(CInt(gjstlist1(0)))
                Dim Ele2 As Element = doc.GetElement(eleId)
                If Not Ele2 Is Nothing Then
                    modified = GetPropertyValue(Ele2, cambo_filenumber, RebarFunc.PubModule.m_doc) & "," & original
                End If
            End If
            ' An entry matches when one of its comma fields equals ele1's id. Each numeric field
            ' of a matched entry is then examined.
            If gjstlist1.Contains(ele1.Id.ToString) Then
                For k = 0 To gjstlist1.Count - 1
                    If gjstlist1(k) Is Nothing OrElse gjstlist1(k).Length = 0 Then
                        Continue For
                    End If
                    If Not IsNumeric(gjstlist1(k)) Then
                        Continue For
                    End If
                    Dim memberId As New ElementId(CInt(gjstlist1(k)))
                    Dim memberEle As Element = doc.GetElement(memberId)
                    ' A group member is looked up in ListGroup by comparing a fixed built-in
                    ' parameter's value string with the member's name. Only the first member of
                    ' each same-named group is read, as text.
                    If TypeOf memberEle Is Group Then

                        For Each Item As Group In ListGroup
                            If Not Item.IsValidObject Then Continue For
                            If Item.Parameter(CType(-1133503, BuiltInParameter)) Is Nothing Then
                                Continue For
                            End If
                            If Item.Parameter(CType(-1133503, BuiltInParameter)).AsValueString() <> memberEle.Name Then
                                Continue For
                            End If
                            Dim text As ElementId = Item.GetMemberIds().ToList()(0)
                            Dim ts1 As TextElement = doc.GetElement(text)
                            If ts1.Text = FonValue Then
                                Return True
                            End If
                        Next
                        ' Without a FonValue match, the group is deleted and the entry dropped. An
                        ' id that no longer resolves also drops the entry, while a matching entry
                        ' whose ids are all live non-group elements is kept. Example:
                        ' "500,77;600,88", with ele1 being 77 and 500 a group, becomes "600,88".
                        boolDelete = True

                        ellist.Add(memberEle.Id)
                        doc.Delete(ellist)
                    ElseIf memberEle Is Nothing Then
                        boolDelete = True
                    End If
                Next
            End If
            If boolDelete = False Then
                result = result & original & ";"
            End If
        Next
        If result IsNot Nothing Then
            result = result.TrimEnd(";"c)
        End If
        ' When every entry was dropped, result is Nothing, and that is what gets written.
        SetPropertyValue(ele, cambo_GJ, result, doc)
        Return False
    End Function
    ''' <summary>
    ''' 生成钢筋
    ''' </summary>
    ''' <param name="length"></param>
    ''' <param name="CenterXYZ"></param>
    ''' <param name="ele"></param>
    ''' <param name="leftEle"></param>
    ''' <param name="reListLine"></param>
    ''' <param name="FonStr"></param>
    ''' <param name="upEle"></param>
    Public Sub GirderDj(length As Integer, CenterXYZ As XYZ, ele As Element, leftEle As Element, ByRef reListLine As Dictionary(Of String, List(Of Curve)), ByRef FonStr As String, upEle As Element)
        Dim girderGra As GraphicsBlock = BeamClass.ConstructGirder(doc, RebarFunc.PubModule.m_app, ele, 0)
        Dim bool As Boolean = False
        '获取不满足条件的墙柱布置图形,用于判断中间截断
        Dim keydic As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        RebarGriderClass.GetGriderKsCol(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, ele, keydic)
        Dim otherEleId As List(Of ElementId) = New List(Of ElementId)
        ' bool is set when the partner touches a beam, other than the host, that GetGriderKsCol's
        ' entries list. In the straight branch it lets cross lines that miss the outline still be
        ' drawn.
        If keydic.Count <> 0 Then
            RebarGriderClass.GetObjEleList(keydic, otherEleId)
        End If
        '这里应该按墙柱布置，存在按次梁布置的也必须满足墙柱布置的情况
        Dim EleIntersect As List(Of Element) = FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, leftEle, cambo_Beam, 10)
        For i = 0 To EleIntersect.Count - 1
            If keydic.Count <> 0 And EleIntersect(i).Id <> ele.Id And otherEleId.Contains(EleIntersect(i).Id) Then
                bool = True
                Exit For
            End If
        Next

        Dim Height As Double = 0
        Call GetGriderHeight(doc, ele, 0, Height, Nothing)
        Dim LeftUp As Microsoft.VisualBasic.Collection = Nothing
        Dim leftDown As Microsoft.VisualBasic.Collection = Nothing
        Dim upfaces As Microsoft.VisualBasic.Collection = Nothing
        ' Arguments bind by position: LeftUp gets the end faces, leftDown the faces filed as
        ' Upfaces (the top rectangle), and upfaces those filed as Downfaces (the bottom
        ' rectangle). Secondary beams therefore use the bottom rectangle and other elements the
        ' top one.
        Call GetGirderFaces(RebarFunc.PubModule.m_doc, ele, LeftUp, leftDown, upfaces)

        ' In either rectangle, corners 0 and 3 run along one long edge and corners 1 and 2 along
        ' the other, both from the host's start end to its far end.
        Dim listup As New List(Of XYZ)
        If GetPropertyValue(ele, cstr_familyname, doc) = cstr_secondarybeam Then
            listup = CType(upfaces(1), List(Of XYZ))
        Else
            listup = CType(leftDown(1), List(Of XYZ))
        End If
        Dim girderBpoly As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, ele)
        Dim wallHeight As Double = 0
        GetGriderHeight(doc, ele, 0, wallHeight, Nothing)

        ' Example: GJGs 5 gives kdn 3, since 2.5 rounds away from zero, so three cross lines go
        ' before the crossing and two after it.
        Dim kdn As Integer = CInt(Math.Round(GJGs / 2, 0, MidpointRounding.AwayFromZero))
        Dim curveList As New List(Of Curve)
        Dim unjoinIds As New List(Of ElementId)

        '底筋长度计算以及判断是否遮挡
        If TypeOf girderBpoly Is PolyLineBlock Then
            Dim strpt1 As PointDouble = Nothing
            Dim strpt2 As PointDouble = Nothing
            strpt1 = New PointDouble(listup(0).X * 304.8, listup(0).Y * 304.8)
            strpt2 = New PointDouble(listup(3).X * 304.8, listup(3).Y * 304.8)
            Dim Angel As Integer = CInt(GetLineAngle(strpt1, strpt2))

            ' wallHeight and Height come from the same call and are equal. Worked case with length
            ' 3000, both heights 300 and GJGs 5: the first run spans 2410 to 2700 on the 1-2 edge,
            ' the middle run 2800 to 3200 on the 0-3 edge, and the third run 3350 to 3480 on the
            ' 1-2 edge.
            Dim spt1 As XYZ = RebarGeometry.GetExtenPt(listup(1), listup(2), length - wallHeight - CInt(IIf(GJGs = 0, 400, kdn * 80 + 50)))
            Dim end1 As XYZ = RebarGeometry.GetExtenPt(listup(1), listup(2), length - wallHeight)


            Dim spt2 As XYZ = RebarGeometry.GetExtenPt(listup(0), listup(3), length - 50 - Height / 2)
            Dim end2 As XYZ = RebarGeometry.GetExtenPt(listup(0), listup(3), length + 50 + Height / 2)

            Dim spt3 As XYZ = RebarGeometry.GetExtenPt(listup(1), listup(2), length + CInt(Height) + 50)

            Dim end3 As XYZ = RebarGeometry.GetExtenPt(listup(1), listup(2), length + CInt(Height) + 50 + CInt(IIf(GJGs = 0, 400, (GJGs - kdn - 1) * 80 + 50)))

            Dim detailLine As Line = Nothing
            Dim num As Integer = 0

            Dim II As Boolean = True
            Dim KL As Boolean = True

            ' Cross lines before the crossing start at spt1 and step by 80, each running at Angel
            ' + 90 for wallHeight. In the example above they sit at 2410, 2490 and 2570.
            For i = 0 To kdn - 1
                Dim jd As XYZ = RebarGeometry.GetExtenPt(spt1, end1, 80 * i)
                Dim jd1 As PointDouble = GetExtendPt(New PointDouble(jd.X * 304.8, jd.Y * 304.8), Angel + 90, wallHeight)
                Dim ex1 As New XYZ(jd1.X / 304.8, jd1.Y / 304.8, jd.Z)

                Dim sectionGra As GraphicsBlock = LayerObjectClass.ConstructGraphy(New PointDouble(jd.X * 304.8, jd.Y * 304.8), New PointDouble(ex1.X * 304.8, ex1.Y * 304.8))
                ' A cross line that misses the host outline stops the run unless bool is set.
                ' Lines already made stay in curveList, and num counts only the lines that were
                ' drawn.
                If Not LayerObjectClass.IsIntersection(sectionGra, girderGra) Then
                    If Not bool Then
                        KL = False

                        Exit For

                    End If
                End If
                num += 1
                detailLine = RevitLib.CreateDetailElement.CreateLine(jd, ex1)
                curveList.Add(detailLine)
            Next
            For i = 0 To GJGs - kdn - 1
                ' The second run is offset by 40 from spt3, giving 3390 and 3470 in the example.
                Dim jd As XYZ = RebarGeometry.GetExtenPt(spt3, end3, 80 * i + 40)
                Dim jd1 As PointDouble = GetExtendPt(New PointDouble(jd.X * 304.8, jd.Y * 304.8), Angel + 90, wallHeight)
                Dim ex1 As New XYZ(jd1.X / 304.8, jd1.Y / 304.8, jd.Z)
                detailLine = RevitLib.CreateDetailElement.CreateLine(jd, ex1)
                Dim section1 As GraphicsBlock = LayerObjectClass.ConstructGraphy(New PointDouble(jd.X * 304.8, jd.Y * 304.8), New PointDouble(ex1.X * 304.8, ex1.Y * 304.8))
                If Not LayerObjectClass.IsIntersection(section1, girderGra) Then
                    If Not bool Then
                        KL = False
                        Exit For
                    End If
                End If
                num += 1

                curveList.Add(detailLine)
            Next
            ' II never changes in this branch, so the connector path depends on KL and djValue.
            ' The path is five lines, spt1-end1-spt2-end2-spt3-end3, stepping between the two
            ' edges.
            If II AndAlso KL AndAlso djValue <> cstr_djTure AndAlso djValue IsNot Nothing AndAlso djValue.Length > 0 Then
                FonStr = djValue & ";"
                detailLine = RevitLib.CreateDetailElement.CreateLine(spt1, end1)
                curveList.Add(detailLine)
                detailLine = RevitLib.CreateDetailElement.CreateLine(end1, spt2)
                curveList.Add(detailLine)
                detailLine = RevitLib.CreateDetailElement.CreateLine(spt2, end2)
                curveList.Add(detailLine)
                detailLine = RevitLib.CreateDetailElement.CreateLine(end2, spt3)
                curveList.Add(detailLine)
                detailLine = RevitLib.CreateDetailElement.CreateLine(spt3, end3)
                curveList.Add(detailLine)
            Else
                FonStr = cstr_djFalse
            End If

            FonStr = FonStr & num.ToString

            '获取增加的钢筋---附加筋
            Dim reParameDic As Dictionary(Of String, String) = RegexLib.RegexClass.GetGirderDjParam(AddKJ)
            If reParameDic.ContainsKey(cstr_bj) Then
                FonStr = FonStr & reParameDic(cstr_bj).ToString
            End If
            If reParameDic.ContainsKey(numkey) Then
                FonStr = FonStr & reParameDic(numkey).ToString
            End If
            For i = 0 To unjoinIds.Count - 1
                Call RevitVersionClass.UnjoinGeometry(doc, doc.GetElement(unjoinIds(i)))
            Next

            ' For a group partner, the key's second part is the host's filenumber parsed as an
            ' integer, so that value must be numeric. The first curve list stored under a key is
            ' kept, and later ones for the same key are dropped.
            Dim stystr As String = leftEle.Id.ToString
            If TypeOf leftEle Is Group Then
                stystr = CInt(GetPropertyValue(ele, cambo_filenumber, RebarFunc.PubModule.m_doc)).ToString '配合group组信息修改存组号
            End If
            If Not reListLine.ContainsKey(ele.Id.ToString & "," & stystr) Then

                reListLine.Add(ele.Id.ToString & "," & stystr, curveList)

            End If

        Else
            Dim II As Boolean = True
            Dim KL As Boolean = True
            Dim upextend As New List(Of Curve)
            Dim extend As New List(Of Curve)
            ' Arc host: centerAng is the angle of CenterXYZ on the host arc, brought back below
            ' 360. Outer arcs St (before the crossing) and St3 (after it) lie at radius +
            ' wallHeight/2, between wallHeight/2 + 50 and wallHeight/2 + kdn*80 along the arc. The
            ' inner arc St1 spans wallHeight/2 either side at radius - wallHeight/2, and St2 and
            ' St4 join its ends to the outer arcs.
            Dim centerPt As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(CenterXYZ)

            Dim arcCenterPt As PointDouble = GetOriginPtByMbr(girderBpoly.DblMbr)
            Dim arcRadius As Double = GetRadiusByMbr(girderBpoly.DblMbr)
            Dim arcStatrAng As Double = CType(girderBpoly, ArcBlock).StartAng
            Dim arcEndAng As Double = CType(girderBpoly, ArcBlock).EndAng
            Dim centerAng As Double = GetArcAngleByPt(arcCenterPt, arcRadius, arcStatrAng, arcEndAng, centerPt)
            If centerAng > 360 Then centerAng = centerAng - 360
            Dim jtdAng As Double = GetArcAngleByLength(arcRadius + wallHeight / 2, wallHeight / 2 + kdn * 80)
            Dim jtdAng1 As Double = GetArcAngleByLength(arcRadius + wallHeight / 2, wallHeight / 2 + 50)
            Dim jtd As Double = GetArcAngleByLength(arcRadius - wallHeight / 2, wallHeight / 2)
            Dim St As GraphicsBlock = Nothing
            St = LayerObjectClass.ConstructGraphy(arcCenterPt, arcRadius + wallHeight / 2, centerAng - jtdAng, centerAng - jtdAng1)
            Dim se As PointDouble = New PointDouble()
            Dim se1 As PointDouble = New PointDouble()
            St.GetBegEndPoint(se, se1)
            Dim St3 As GraphicsBlock = Nothing
            St3 = LayerObjectClass.ConstructGraphy(arcCenterPt, arcRadius + wallHeight / 2, centerAng + jtdAng1, centerAng + jtdAng)
            Dim se2 As PointDouble = New PointDouble()
            Dim se21 As PointDouble = New PointDouble()
            St3.GetBegEndPoint(se2, se21)

            Dim St1 As GraphicsBlock = Nothing

            St1 = LayerObjectClass.ConstructGraphy(arcCenterPt, arcRadius - wallHeight / 2, centerAng - jtd, centerAng + jtd)
            Dim sr As PointDouble = New PointDouble()
            Dim se3 As PointDouble = New PointDouble()
            St1.GetBegEndPoint(sr, se3)
            Dim St2 As GraphicsBlock = Nothing
            St2 = LayerObjectClass.ConstructGraphy(se1, sr)
            Dim St4 As GraphicsBlock = Nothing
            St4 = LayerObjectClass.ConstructGraphy(se3, se2)

            Dim arcstr As XYZ = New XYZ(Unit.CovertToYC(arcCenterPt.X), Unit.CovertToYC(arcCenterPt.Y), 0)
            Dim arcstr1 As XYZ = New XYZ(arcCenterPt.X / 304.8, arcCenterPt.Y / 304.8, 0)
            Dim n As Integer = 0
            Dim l11 As New MBRDoubleVar
            l11.XMin = arcCenterPt.X - (arcRadius + wallHeight / 2)
            l11.XMax = arcCenterPt.X + (arcRadius + wallHeight / 2)
            l11.YMin = arcCenterPt.Y - (arcRadius + wallHeight / 2)
            l11.YMax = arcCenterPt.Y + (arcRadius + wallHeight / 2)
            ' Cross lines step by 80 along St's chord from its far end and run toward centerAng +
            ' 180 for wallHeight. The second run walks St3's chord from its far end back toward
            ' the crossing.
            For i = 0 To kdn - 1

                Dim St11 As XYZ = New XYZ(se.X / 304.8, se.Y / 304.8, 0)
                Dim St12 As XYZ = New XYZ(se1.X / 304.8, se1.Y / 304.8, 0)
                Dim pt As XYZ = RebarGeometry.GetExtenPt(St11, St12, 80 * i)
                Dim pt1 As PointDouble = GetExtendPt(New PointDouble(pt.X * 304.8, pt.Y * 304.8), centerAng + 180, wallHeight)
                Dim ext1 As New XYZ(pt1.X / 304.8, pt1.Y / 304.8, pt.Z)
                Dim Section1 As GraphicsBlock = LayerObjectClass.ConstructGraphy(New PointDouble(pt.X * 304.8, pt.Y * 304.8), New PointDouble(ext1.X * 304.8, ext1.Y * 304.8))
                If Not LayerObjectClass.IsIntersection(Section1, girderGra) Then
                    KL = False
                    Exit For
                End If
                n += 1
                Dim backToLeftOrUp1 = RevitLib.CreateDetailElement.CreateLine(pt, ext1)
                extend.Add(backToLeftOrUp1)
            Next

            For i = 0 To GJGs - kdn - 1
                Dim St11 As XYZ = New XYZ(se21.X / 304.8, se21.Y / 304.8, 0)
                Dim St12 As XYZ = New XYZ(se2.X / 304.8, se2.Y / 304.8, 0)
                Dim pt As XYZ = RebarGeometry.GetExtenPt(St11, St12, 80 * i)
                Dim pt1 As PointDouble = GetExtendPt(New PointDouble(pt.X * 304.8, pt.Y * 304.8), centerAng + 180, wallHeight)
                Dim ext1 As New XYZ(pt1.X / 304.8, pt1.Y / 304.8, pt.Z)
                Dim section1 As GraphicsBlock = LayerObjectClass.ConstructGraphy(New PointDouble(pt.X * 304.8, pt.Y * 304.8), New PointDouble(ext1.X * 304.8, ext1.Y * 304.8))
                If Not LayerObjectClass.IsIntersection(section1, girderGra) Then
                    II = False
                    Exit For

                End If
                n += 1
                Dim backToLeftOrUp1 = RevitLib.CreateDetailElement.CreateLine(pt, ext1)
                upextend.Add(backToLeftOrUp1)

            Next
            ' Unlike in the straight branch, a half with any cross line outside the host outline
            ' is left out entirely, and bool is not consulted. n still counts the lines made
            ' before the miss.
            If KL Then
                For Each liness As Curve In extend
                    curveList.Add(liness)
                Next
            End If

            If II Then
                For Each liness As Curve In upextend
                    curveList.Add(liness)
                Next
            End If

            If II AndAlso KL AndAlso djValue <> cstr_djTure AndAlso djValue IsNot Nothing AndAlso djValue.Length > 0 Then
                FonStr = djValue & ";"
                Dim backToLeftOrUp As Curve = NewCustomRebarClass.GetCurveLineOrArc_Obj(St, 0)
                Dim back As Curve = NewCustomRebarClass.GetCurveLineOrArc_Obj(St3, 0)
                Dim backtensor As Curve = NewCustomRebarClass.GetCurveLineOrArc_Obj(St1, 0)
                Dim backtensor1 As Curve = NewCustomRebarClass.GetCurveLineOrArc_Obj(St2, 0)
                Dim backtensor2 As Curve = NewCustomRebarClass.GetCurveLineOrArc_Obj(St4, 0)
                curveList.Add(backToLeftOrUp)
                curveList.Add(back)
                curveList.Add(backtensor)
                curveList.Add(backtensor1)
                curveList.Add(backtensor2)
            Else
                FonStr = cstr_djFalse
            End If

            FonStr = FonStr & n.ToString

            Dim reParameDic As Dictionary(Of String, String) = RegexLib.RegexClass.GetGirderDjParam(AddKJ)
            If reParameDic.ContainsKey(cstr_bj) Then
                FonStr = FonStr & reParameDic(cstr_bj).ToString
            End If
            If reParameDic.ContainsKey(numkey) Then
                FonStr = FonStr & reParameDic(numkey).ToString
            End If
            For i = 0 To unjoinIds.Count - 1
                Call RevitVersionClass.UnjoinGeometry(doc, doc.GetElement(unjoinIds(i)))
            Next

            ' The arc branch always keys by the partner's own id, groups included.
            If Not reListLine.ContainsKey(ele.Id.ToString & "," & leftEle.Id.ToString) Then

                reListLine.Add(ele.Id.ToString & "," & leftEle.Id.ToString, curveList)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Moves a distance len from origin along the line through other, working on coordinates scaled
    ''' by 304.8. bi is len as a fraction of the 3D distance; the XY projection gives X and Y, and
    ''' the YZ projection gives Z. If origin equals other, the distance is zero and bi is not
    ''' finite.
    ''' </summary>
    Public Function GetExtenPt(origin As XYZ, other As XYZ, len As Double) As XYZ

        Dim dis1 As Double = Func.ThreeDCalcClass.CalcDistance(origin, other)
        Dim bi As Double = len / dis1
        Dim up1 As PointDouble = New PointDouble(origin.X * 304.8, origin.Y * 304.8)
        Dim up2 As PointDouble = New PointDouble(other.X * 304.8, other.Y * 304.8)
        Dim di1 As Double = CalcDistance(up1, up2)
        Dim angle1 As Double = GetLineAngle(up2, up1)
        Dim y1 As PointDouble = GetExtendPt(up1, angle1, di1 * bi)
        up1 = New PointDouble(origin.Y * 304.8, origin.Z * 304.8)
        up2 = New PointDouble(other.Y * 304.8, other.Z * 304.8)
        di1 = CalcDistance(up1, up2)
        angle1 = GetLineAngle(up2, up1)
        Dim y2 As PointDouble = GetExtendPt(up1, angle1, di1 * bi)

        Return New XYZ(y1.X / 304.8, y1.Y / 304.8, y2.Y / 304.8)
    End Function

    ''' <summary>
    ''' Builds rectangles around a straight or arc element from its chord. LeftRightFaces gets one
    ''' vertical rectangle at each end, Upfaces the top rectangle and Downfaces the bottom one, each
    ''' as four XYZ corners. The third output of GetGriderHeight sets the depth below the start
    ''' point's Z, and the fourth sets the full width across the chord. Any other location curve
    ''' returns with LeftRightFaces empty and the other two collections untouched.
    ''' </summary>
    Private Shared Sub GetGirderFaces(doc As Document, elm As Element, ByRef LeftRightFaces As Microsoft.VisualBasic.Collection, ByRef Upfaces As Microsoft.VisualBasic.Collection, ByRef Downfaces As Microsoft.VisualBasic.Collection)
        Dim girderLen As Double = 0
        Dim girderhei As Double = 0
        GetGriderHeight(doc, elm, girderhei, girderLen, Nothing)
        LeftRightFaces = New Microsoft.VisualBasic.Collection

        Dim locCurve As Curve = GeometryGraphy.GetLocationCurve(elm)
        If TypeOf locCurve Is Line Then
            '直线梁墙柱2个面，上下面，2个面
            Dim tempPt3 As XYZ = Nothing
            Dim tempPt4 As XYZ = Nothing
            Dim pt31 As XYZ = CType(locCurve, Line).GetEndPoint(0)
            Dim pt41 As XYZ = CType(locCurve, Line).GetEndPoint(1)
            ' The ends keep their order when the start has clearly the smaller X, or otherwise the
            ' smaller Y; else they are swapped. Example: (5,0) to (0,0) is swapped, while (5,0) to
            ' (0,3) is kept.
            If pt31.X + 0.000001 < pt41.X Then
                tempPt3 = pt31
                tempPt4 = pt41
            ElseIf pt31.Y + 0.000001 < pt41.Y Then
                tempPt3 = pt31
                tempPt4 = pt41
            Else
                tempPt3 = pt41
                tempPt4 = pt31
            End If

            Dim p1 As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(tempPt3)
            Dim p2 As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(tempPt4)
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            Call RebarGeometry.GetLocationLeftAndRight(p1, p2, pt1, pt2)
            Dim dTmpAngle As Double = ComponentMath.GetLineAngle(pt1, pt2)
            ' Corner order at each end is: top on the +90 side, bottom on the +90 side, bottom on
            ' the -90 side, then top on the -90 side. Every top corner uses the start point's Z.
            Dim pt11 As PointDouble = GetExtendPt(pt1, dTmpAngle + 90, girderLen / 2)
            Dim pt12 As PointDouble = GetExtendPt(pt1, dTmpAngle - 90, girderLen / 2)
            Dim oneface As New List(Of XYZ)
            oneface.Add(New XYZ(pt11.X / 304.8, pt11.Y / 304.8, tempPt3.Z))
            oneface.Add(New XYZ(pt11.X / 304.8, pt11.Y / 304.8, tempPt3.Z - girderhei / 304.8))
            oneface.Add(New XYZ(pt12.X / 304.8, pt12.Y / 304.8, tempPt3.Z - girderhei / 304.8))
            oneface.Add(New XYZ(pt12.X / 304.8, pt12.Y / 304.8, tempPt3.Z))

            LeftRightFaces.Add(oneface)
            pt11 = GetExtendPt(pt2, dTmpAngle + 90, girderLen / 2)
            pt12 = GetExtendPt(pt2, dTmpAngle - 90, girderLen / 2)
            oneface = New List(Of XYZ)
            oneface.Add(New XYZ(pt11.X / 304.8, pt11.Y / 304.8, tempPt3.Z))
            oneface.Add(New XYZ(pt11.X / 304.8, pt11.Y / 304.8, tempPt3.Z - girderhei / 304.8))
            oneface.Add(New XYZ(pt12.X / 304.8, pt12.Y / 304.8, tempPt3.Z - girderhei / 304.8))
            oneface.Add(New XYZ(pt12.X / 304.8, pt12.Y / 304.8, tempPt3.Z))
            LeftRightFaces.Add(oneface)
        ElseIf TypeOf locCurve Is Arc Then
            Dim tempPt3 As XYZ = Nothing
            Dim tempPt4 As XYZ = Nothing
            Dim pt31 As XYZ = locCurve.GetEndPoint(0)
            Dim pt41 As XYZ = locCurve.GetEndPoint(1)
            If pt31.X + 0.000001 < pt41.X Then
                tempPt3 = pt31
                tempPt4 = pt41
            ElseIf pt31.Y + 0.000001 < pt41.Y Then
                tempPt3 = pt31
                tempPt4 = pt41
            Else
                tempPt3 = pt41
                tempPt4 = pt31
            End If

            Dim p1 As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(tempPt3)
            Dim p2 As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(tempPt4)
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            Call RebarGeometry.GetLocationLeftAndRight(p1, p2, pt1, pt2)
            Dim dTmpAngle As Double = ComponentMath.GetLineAngle(pt1, pt2)
            Dim pt11 As PointDouble = GetExtendPt(pt1, dTmpAngle + 90, girderLen / 2)
            Dim pt12 As PointDouble = GetExtendPt(pt1, dTmpAngle - 90, girderLen / 2)
            Dim oneface As New List(Of XYZ)
            oneface.Add(New XYZ(pt11.X / 304.8, pt11.Y / 304.8, tempPt3.Z))
            oneface.Add(New XYZ(pt11.X / 304.8, pt11.Y / 304.8, tempPt3.Z - girderhei / 304.8))
            oneface.Add(New XYZ(pt12.X / 304.8, pt12.Y / 304.8, tempPt3.Z - girderhei / 304.8))
            oneface.Add(New XYZ(pt12.X / 304.8, pt12.Y / 304.8, tempPt3.Z))

            LeftRightFaces.Add(oneface)
            pt11 = GetExtendPt(pt2, dTmpAngle + 90, girderLen / 2)
            pt12 = GetExtendPt(pt2, dTmpAngle - 90, girderLen / 2)
            oneface = New List(Of XYZ)
            oneface.Add(New XYZ(pt11.X / 304.8, pt11.Y / 304.8, tempPt3.Z))
            oneface.Add(New XYZ(pt11.X / 304.8, pt11.Y / 304.8, tempPt3.Z - girderhei / 304.8))
            oneface.Add(New XYZ(pt12.X / 304.8, pt12.Y / 304.8, tempPt3.Z - girderhei / 304.8))
            oneface.Add(New XYZ(pt12.X / 304.8, pt12.Y / 304.8, tempPt3.Z))
            LeftRightFaces.Add(oneface)
        Else
            Return
        End If

        Upfaces = New Microsoft.VisualBasic.Collection
        Downfaces = New Microsoft.VisualBasic.Collection
        Dim maxz As Double = 0
        Dim minz As Double = 0
        Dim left As List(Of XYZ) = LeftRightFaces(1)
        Dim right As List(Of XYZ) = LeftRightFaces(2)
        ' maxz and minz come from the first pair of consecutive corners that differ in Z. With the
        ' order above, that is the top and bottom of the +90 side.
        For i = 0 To left.Count - 2
            Dim pt1 As XYZ = left(i)
            Dim pt2 As XYZ = left(i + 1)
            If Math.Abs(pt1.Z - pt2.Z) < 0.00001 Then
                Continue For
            End If
            If pt1.Z > pt2.Z Then
                maxz = pt1.Z
                minz = pt2.Z
            Else
                maxz = pt2.Z
                minz = pt1.Z
            End If
            Exit For
        Next

        ' Of the consecutive level pairs, corners 1-2 form the bottom edge, and corners 0-3 are
        ' checked separately below for the top. Each face lists left i, left i+1, right i+1, then
        ' right i.
        For i = 0 To left.Count - 2
            Dim pt1 As XYZ = left(i)
            Dim pt2 As XYZ = left(i + 1)
            If Math.Abs(pt1.Z - pt2.Z) >= 0.00001 Then
                Continue For

            End If
            If Math.Abs(pt1.Z - maxz) < 0.00001 Then
                Dim No As New List(Of XYZ)
                No.Add(left(i))
                No.Add(left(i + 1))
                No.Add(right(i + 1))
                No.Add(right(i))
                Upfaces.Add(No)
            Else
                Dim No As New List(Of XYZ)
                No.Add(left(i))
                No.Add(left(i + 1))
                No.Add(right(i + 1))
                No.Add(right(i))
                Downfaces.Add(No)
            End If
        Next
        Dim pt11a As XYZ = left(0)
        Dim pt12a As XYZ = left(3)
        If Math.Abs(pt11a.Z - pt12a.Z) < 0.00001 Then

            If Math.Abs(pt11a.Z - maxz) < 0.00001 Then
                Dim No As New List(Of XYZ)
                No.Add(left(0))
                No.Add(left(3))
                No.Add(right(3))
                No.Add(right(0))
                Upfaces.Add(No)
            Else
                Dim No As New List(Of XYZ)
                No.Add(left(0))
                No.Add(left(3))
                No.Add(right(3))
                No.Add(right(0))
                Downfaces.Add(No)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Name this handler reports to Revit for the external event.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName

        Return cambo_djEx
    End Function

    Public Function GetIntersectList(ele As Element) As List(Of Element)
        Dim reList As New List(Of Element)
        Dim seleEleList As New List(Of Element)
        ' Returns Nothing, not an empty list, when no beam touches ele. Floor runs return every
        ' touching beam other than ele, once each. Other runs keep only selected ids other than ele.
        seleEleList = FilterElementClass.GetIntersectElements(RebarFunc.PubModule.m_doc, ele, cambo_Beam, 10)
        If seleEleList.Count = 0 Then
            Return Nothing
        Else
            If IsFloor = True Then
                Return seleEleList.Where(Function(e1) e1.Id <> ele.Id).GroupBy(Function(e1) e1.Id.IntegerValue).Select(Function(g) g.First()).ToList()
            Else
                For Each e1 In seleEleList
                    If e1.Id = ele.Id Then
                        Continue For
                    End If
                    If eleIdList.Contains(e1.Id) = True Then
                        reList.Add(e1)
                    End If
                Next
            End If
            reList.Distinct().ToList()
            Return reList
        End If
    End Function
    ''' <summary>
    ''' Returns the ids of elements in ele's bounding box, other than ele itself and groups, whose
    ''' cstr_familyname value contains cstr_KS. Nothing means the box search found nothing at all,
    ''' while an empty list means nothing matched.
    ''' </summary>
    Public Function GetIntersectKs(ele As Element) As List(Of ElementId)
        Dim reList As New List(Of ElementId)

        Dim seleEleList As New List(Of Element)
        seleEleList = RevitIntersectClass.GetElementByBox(RebarFunc.PubModule.m_doc, ele.BoundingBox(Nothing))

        If seleEleList.Count = 0 Then
            Return Nothing
        Else
            For Each e1 In seleEleList
                If e1.Id = ele.Id Then
                    Continue For
                End If
                Dim GJStr As String = GetPropertyValue(e1, cstr_familyname, RebarFunc.PubModule.m_doc)
                If GJStr.Contains(cstr_KS) = True Then
                    If TypeOf e1 Is Group Then
                        Continue For
                    End If
                    reList.Add(e1.Id)
                End If
            Next
            reList.Distinct().ToList()
            Return reList

        End If


    End Function


    ''' <summary>
    ''' Decides whether GetGirderCurve draws a host/partner pair. Edit and select runs accept every
    ''' pair. Otherwise any satisfied key rule is enough: cstr_slab accepts a secondary-beam host
    ''' with a beam partner, cstr_hface a same-family pair where the host's third GetGriderHeight
    ''' output is larger, and cstr_lface a same-family pair where the two are equal. Example: with
    ''' cstr_hface, 0.6 against 0.45 is accepted and 0.45 against 0.6 is not.
    ''' </summary>
    Public Function CheckRule(ele As Element, otherele As Element) As Boolean
        Dim bool As Boolean = False
        If IsEdit Then
            Return True
        End If
        If IsSelect Then
            Return True
        End If

        Dim classname As String = GetPropertyValue(ele, cstr_familyname, RebarFunc.PubModule.m_doc)
        Dim classname1 As String = GetPropertyValue(otherele, cstr_familyname, RebarFunc.PubModule.m_doc)

        If key.Contains(cstr_slab) Then
            If classname = cstr_secondarybeam AndAlso classname1 = cstr_Beam Then
                bool = True
            End If

        End If


        If key.Contains(cstr_hface) Then
            If classname = classname1 Then
                Dim elevation1 As Double = 0
                Dim elevation2 As Double = 0
                Call GetGriderHeight(doc, ele, elevation1, 0, Nothing)
                Call GetGriderHeight(doc, otherele, elevation2, 0, Nothing)
                If elevation1 > elevation2 Then
                    bool = True
                End If

            End If

        End If

        If key.Contains(cstr_lface) Then
            If classname = classname1 Then
                Dim elevation1 As Double = 0
                Dim elevation2 As Double = 0
                Call GetGriderHeight(doc, ele, elevation1, 0, Nothing)
                Call GetGriderHeight(doc, otherele, elevation2, 0, Nothing)
                If elevation1 = elevation2 Then
                    bool = True
                End If

            End If


        End If
        Return bool
    End Function

    ''' <summary>
    ''' Tests the host's orientation by folding its line angle as |angle - 180|. Style 1 returns
    ''' True for results from 45 to 135, style 2 for the rest, and any other style returns False.
    ''' Example: a 90-degree line gives 90, True under style 1, while 0 or 180 degrees give 180 or
    ''' 0, True under style 2.
    ''' </summary>
    Public Function CheckStyle(style As Integer, Selfele As Element) As Boolean
        Dim bool As Boolean = False
        If style = 1 Then
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            Dim gra As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, Selfele)
            gra.GetBegEndPoint(pt1, pt2)
            Dim linedresult = Math.Abs(GetLineAngle(pt1, pt2) - 180)
            bool = linedresult >= 45 AndAlso linedresult <= 135
        ElseIf style = 2 Then
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            Dim gra As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, Selfele)
            gra.GetBegEndPoint(pt1, pt2)
            Dim linedresult = Math.Abs(GetLineAngle(pt1, pt2) - 180)
            bool = linedresult < 45 OrElse linedresult > 135
        End If
        Return bool
    End Function
End Class
