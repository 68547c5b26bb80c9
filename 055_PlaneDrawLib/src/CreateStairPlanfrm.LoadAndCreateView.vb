' Builds the stair-plan dialog and generates stair plan callouts in Revit. On load the form reads
' the project floors, groups the model's stairs into numbered staircases and fills a tree: one
' node per staircase, a child for each floor that holds its stairs, and category leaves under each
' floor. The tree texts are also lookup keys. CreateView finds a floor node's staircase by the
' parent's text and its floor entry by the node's own text, so the names set at load must match
' what CreateView compares. CreateView uses GetLevel to find the stairs' level, creates a callout
' from that level's floor plan, then annotates and isolates elements in a second transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI

Partial Public Class CreateStairPlanfrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Progress value for the stair-plan generation. CreateView moves it 0, 10, 40, 80 and then
    ''' 100.
    ''' </summary>
    Public Property CurrentValue As Double
        Get
            Return _currentValue
        End Get
        Set(value As Double)
            ' CInt rounds to the nearest whole number and breaks ties to the even one, so 12.5 is
            ' stored as 12 and 13.5 as 14.
            _currentValue = CInt(value)
        End Set
    End Property

    Private Sub SelectLM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SplitContainer2.Panel1Collapsed = True

        ' Without floor definitions no drawing entries can be built, so the form closes straight
        ' after the message.
        Dim existingLevels As List(Of RevitLibIxreVik.FloorDefinition) = RevitLibIxreVik.RevitDBOClass.GetRevitFloor(doc)

        If existingLevels.Count = 0 Then
            MsgBox("未获取到楼层信息，请先进行工程设置！", MsgBoxStyle.Information, "提示")
            Me.Close()
            Exit Sub
        End If
        '创建各层平面'
        SetFloorDraw(existingLevels)
        uiDoc.ActiveView = CreateStairsFrm.GetViewPlane(doc)

        ' Levels are sorted by elevation here. GetLevel relies on this order when it takes the
        ' first higher elevation as the next level up.
        floorList = New FilteredElementCollector(doc) _
    .OfCategory(BuiltInCategory.OST_Levels) _
    .WhereElementIsNotElementType().ToElements().OrderBy(Function(x) DirectCast(x, Level).Elevation).ToList()

        tempDic = CreateStairsFrm.GetAllStairs(doc, floorList)
        LevelList = floorList.Select(Function(x) DirectCast(x, Level).Elevation()).ToList.OrderBy(Function(d) d).Select(Function(d) d).ToList


        ' Each group becomes one top tree node. The group's index in this list is what GetLevel
        ' and CreateView use to find it.
        StairCasesList = CreateStairsFrm.GroupingAllStairs(doc, LevelList, tempDic, False)
        If StairCasesList.Count = 0 Then
            MsgBox("未寻找到楼梯，请检查是否存在楼梯或是否已将楼梯分类！", MsgBoxStyle.Information, "提示")
            Me.Close()
            Exit Sub
        End If


        '创建树目录'
        NewUserControlProjectLorleRel.DevOperatingClass.SetTreeListAppearance(Me.DrawingS)
        Me.DrawingS.OptionsBehavior.ReadOnly = False
        Me.DrawingS.OptionsBehavior.Editable = True
        Dim listRoom As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim listItemRoom As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        For i = 1 To StairCasesList.Count
            listRoom.Add(Me.DrawingS.AppendNode(New Object() {("楼梯" & i).Replace(" ", "")}, i - 1))
            ' The staircase object gets the same text as its tree node. CreateView matches a
            ' node's parent text against this Name, so the two must stay identical.
            StairCasesList(i - 1).Name = ("楼梯" & i).Replace(" ", "")
        Next
        Dim n As Integer
        n = 0
        For Each item In listRoom
            ' A floor child is added only when GetLevel finds stairs of this staircase on that
            ' floor, so staircases show only the floors they touch. n tracks the staircase's
            ' position in StairCasesList.
            For Each inf In drawNameSettingDic("楼梯图")
                Dim RelevelId As ElementId = Nothing
                Dim StairsList = New List(Of Stairs)
                StairsList = GetLevel(inf, n, RelevelId)
                If StairsList.Count = 0 Then
                    Continue For
                End If
                ' "首层楼梯平面图" becomes "首层平面图". CreateView strips "楼梯" the same way before comparing,
                ' so both sides use the same key.
                listItemRoom.Add(Me.DrawingS.AppendNode(New Object() {inf.DrawName.Replace("楼梯", "")}, item))
            Next
            n += 1
        Next
        Me.DrawingS.ExpandAll()
        For Each node In listItemRoom
            Me.tempNode = node
            AddNode(Me.tempNode)
        Next

        Me.DrawingS.CheckAll()
        Me.Width = 264
        Me.PicStyle.SelectedIndex = 1
        '初始化外部事件点击按钮'
        Me.RoomTagCom.SelectedIndex = 2

        ' The handler keeps the UI document and this form so its code can read the dialog's
        ' settings. Raising m_ExEvent runs that code in a valid Revit API context from the
        ' modeless form.
        m_Handler = New LogoEventHandlerStairsPlan With {
            .uidoc = uiDoc,
           .dataClass = Me
       }
        m_ExEvent = ExternalEvent.Create(m_Handler)
    End Sub

    Private Sub SetFloorDraw(existingLevels As List(Of RevitLibIxreVik.FloorDefinition))

        ' Dictionary.Add throws if the key is already there, so this runs once per form instance.
        Me.drawNameSettingDic.Add("楼梯图", New List(Of DrawNameClass))

        For i = 0 To existingLevels.Count - 1
            Dim inf As New DrawNameClass
            inf.ListId.Add(existingLevels(i).mElementId)
            inf.FloorStr = existingLevels(i).Number
            Dim ss As String = ""
            ' CInt fails on a floor number that is not numeric. Positive numbers go through
            ' ReturnStr. Zero becomes "首层". A negative number keeps its digits, so "-1" gives
            ' "-1层楼梯平面图".
            If CInt(inf.FloorStr) > 0 Then
                ss = MethodPublicClass.ReturnStr(CType(inf.FloorStr, Char()), False)
            ElseIf CInt(inf.FloorStr) = 0 Then
                ss = "首层"
            Else
                ss = inf.FloorStr & "层"
            End If
            inf.DrawName = ss & "楼梯平面图"
            Me.drawNameSettingDic("楼梯图").Add(inf)
        Next
    End Sub

    ''' <summary>
    ''' Finds the stairs of staircase number index that sit on one of the entry's levels, taken from
    ''' lowest to highest. Stairs hosted on the next level up also count for a level. The first
    ''' level that yields any match wins, and its id goes to RelevelId. If nothing matches, the list
    ''' is empty and RelevelId is left unchanged.
    ''' </summary>
    Private Function GetLevel(inf As DrawNameClass, index As Integer, ByRef RelevelId As ElementId) As List(Of Stairs)
        Dim StairsList = New List(Of Stairs)
        For Each idItem In inf.ListId.OrderBy(Function(x) CType(doc.GetElement(x), Level).Elevation).ToList

            Dim StairsList2 = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "楼梯", doc.GetElement(idItem)).Where(Function(x) TypeOf (x) Is Stairs).Select(Function(x) x.Id).ToList

            ' LevelList is in ascending order, so FirstOrDefault below gives the nearest higher
            ' elevation. The matching level is found by exact elevation equality.
            Dim upperLevels = LevelList.Where(Function(d) d > CType(doc.GetElement(idItem), Level).Elevation).ToList

            If upperLevels.Count > 0 Then
                StairsList2.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "楼梯", floorList.Where(Function(x) CType(x, Level).Elevation = upperLevels.FirstOrDefault).FirstOrDefault).Where(Function(x) TypeOf (x) Is Stairs).Select(Function(x) x.Id).ToList)
            End If

            For Each item As Stairs In StairCasesList(index).Stairs
                If StairsList2.Contains(item.Id) Then
                    StairsList.Add(item)
                    RelevelId = idItem
                End If
            Next
            If StairsList.Count > 0 Then
                Exit For
            End If
        Next


        GetLevel = StairsList


    End Function


    Private Sub AddNode(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        ' The same category leaves go under every floor node. CreateStairsFrm.EleShow later reads
        ' the checked leaves to decide which elements stay visible.
        Dim inf() As String = {"框架柱", "构造柱", "砌体柱", "框架梁", "次梁", "独立梁", "连梁", "楼梯梁", "楼板", "楼梯", "砌体墙", "砼墙", "栏板", "栏杆", "幕墙", "间壁墙", "门", "窗", "洞", "飘窗", "房间", "空调板", "雨篷", "台阶", "挑檐天沟"}
        For i = 0 To inf.Count - 1
            Dim childNode = Me.DrawingS.AppendNode(New Object() {inf(i)}, node)
        Next
    End Sub

    Public Overloads Function CreateView(ByVal doc As Autodesk.Revit.DB.Document, ByVal uidoc As Autodesk.Revit.UI.UIDocument, ByVal GetView As String, ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode) As Autodesk.Revit.DB.ViewPlan
        '自己生成楼梯'
        CreateView = Nothing
        Dim view3D As Autodesk.Revit.DB.View3D = Nothing
        Me.valuePerTime = 100
        Me.CurrentValue = 0
        ' The overall bar moves by 100 split evenly across the views queued in CreateList. With 4
        ' queued views each call adds 25.
        If Me.CreateList.Count > 0 Then
            PublishModule.Val = 100 / Me.CreateList.Count
        End If
        Dim pc01 As String = "正在生成" & GetView.Replace("临时", "")
        PublishModule.Pro.SetProgress(pc01, PublishModule.Pro.GetCurProgress + PublishModule.Val)

        Dim StairsList = New List(Of Stairs)

        Dim PlanType As ViewFamilyType = Nothing
        Dim TypeFamily As ViewFamilyType = Nothing
        Dim trs As New Transaction(doc)
        ' The view family types are fetched inside their own committed transaction before the main
        ' drawing transaction starts.
        trs.Start("获取正确的视图类型")
        PlanType = GetRightView(doc, "楼层平面")
        TypeFamily = GetRightView(doc, "楼梯平面图")
        trs.Commit()
        Dim RelevelId As ElementId = Nothing
        Dim ViewInfDic = New Dictionary(Of String, List(Of ElementId))
        Dim SetList As New List(Of ElementId)
        Dim ShowEleList As List(Of String) = CreateStairsFrm.EleShow(node)
        Dim moreView As ViewPlan = Nothing
        Dim TextType As DimensionType = CreateStairsFrm.DimensionTypeSet(doc)
        Dim IndexLevel As Integer = 0

        Try
            Dim index As Integer = 0
            trs.Start("生成楼梯平面图")
            For Each item As CreateStairsFrm.Staircases In StairCasesList
                ' index must also grow for skipped staircases, because GetLevel uses it to find
                ' this staircase in StairCasesList.
                If node.ParentNode.GetValue(0) <> item.Name Then
                    index += 1
                    Continue For
                End If
                For Each ss1 In drawNameSettingDic("楼梯图")
                    If node.GetValue(0) <> ss1.DrawName.Replace("楼梯", "") Then
                        Continue For
                    End If
                    IndexLevel = index
                    Me.CurrentValue += Me.valuePerTime / 10
                    PublishModule.Pro.SetProgressCPT("正在生成楼梯平面视图", Me.CurrentValue)
                    '获取楼梯所在标高'

                    StairsList = GetLevel(ss1, index, RelevelId)
                    If StairsList.Count = 0 Then
                        Continue For
                    End If
                    '创建视图时视规范要求只创建一层平面图'
                    Dim ViewFilter1 = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan))
                    ' An existing floor plan of PlanType on the stairs' level is reused, and a new
                    ' one is created only when none exists. The callout below is drawn from that
                    ' parent view.
                    Dim ViewList As List(Of Element) = ViewFilter1.Where(Function(v) CType(v, ViewPlan).GenLevel IsNot Nothing AndAlso CType(v, ViewPlan).GenLevel.Id = RelevelId).Where(Function(v) v.GetTypeId() = PlanType.Id).ToList
                    Dim newview As ViewPlan = Nothing
                    If Not ViewList Is Nothing AndAlso ViewList.Count > 0 Then
                        newview = ViewList.First
                    Else
                        newview = ViewPlan.Create(doc, PlanType.Id, RelevelId)
                    End If
                    newview.GetParameters("裁剪视图")(0).Set(1)
                    Dim LeftDown As XYZ = Nothing
                    Dim LeftTop As XYZ = Nothing
                    GetGrid(newview, StairsList, item, RelevelId, LeftDown, LeftTop)
                    ' GetGrid fills LeftDown and LeftTop by reference. They become the corners of
                    ' the callout on the parent plan.
                    moreView = ViewSection.CreateCallout(doc, newview.Id, TypeFamily.Id, LeftDown, LeftTop)
                    moreView.Name = GetView
                    SetCategorysVisible(doc, moreView, True)
                    ViewInfDic.Add("楼梯", StairsList.Select(Function(x) x.Id).ToList)
                    If ShowEleList.Contains("楼梯") Then
                        SetList.AddRange(StairsList.Select(Function(x) x.Id).ToList)
                    End If

                    PlanDrawPublicClass.sectioning(doc, moreView, 1200, 0, False)
                    DrawingList.Add(moreView.Name)
                    ' Only the first matching floor is drawn per call. This also keeps the "楼梯"
                    ' key in ViewInfDic from being added twice.
                    Exit For
                Next
                index += 1
            Next
            trs.Commit()
        Catch ex As Exception
            trs.RollBack()
            MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
            ' On failure the first transaction is rolled back, including the callout, so the
            ' method returns Nothing below.
            moreView = Nothing
        End Try
        If moreView Is Nothing Then
            Return Nothing
        End If

        SetList.AddRange(GetViewSet(moreView, ViewInfDic, ShowEleList))
        '画图开始'
        Call ShowMsgbox(ViewInfDic, moreView)

        Me.CurrentValue += Me.valuePerTime / 10 * 3
        PublishModule.Pro.SetProgressCPT("正在隐藏构件", Me.CurrentValue)
        Try
            trs.Start("设置构件")

            '画图开始标注'
            Me.CurrentValue += Me.valuePerTime / 10 * 4
            PublishModule.Pro.SetProgressCPT("正在生成视图标注", Me.CurrentValue)
            MethodPublicClass.ViewStairsSetting(moreView)
            ' Dimensions are drawn before the dimension collector further down, so they are part
            ' of SetList and survive the isolation.
            DrawDimensioning(doc, moreView, view3D, RelevelId, TextType)
            DrawRoomTag(moreView, ShowEleList, ViewInfDic, SetList)
            DrawStairsPath(moreView, ShowEleList, StairsList, ViewInfDic, SetList)

            DrawWinDoor(moreView, ShowEleList, ViewInfDic, SetList)

            ' Results are stored under the view name. Dictionary.Add throws if a view with that
            ' name was already recorded.
            Me.ViewInfDic.Add(moreView.Name, ViewInfDic)

            SetList.AddRange(New FilteredElementCollector(doc, moreView.Id).OfCategory(BuiltInCategory.OST_Dimensions).Select(Function(e) e.Id).ToList)

            ' Isolating SetList and then making it permanent hides every other element in the
            ' callout for good, not just for the session.
            moreView.IsolateElementsTemporary(SetList)
            moreView.ConvertTemporaryHideIsolateToPermanent()
            ' A non-numeric scale text makes CInt throw. The catch then rolls back all annotation
            ' work, but the callout from the first transaction stays.
            moreView.GetParameters("视图比例")(0).Set(CInt(Me.ScaleV.Text))
            moreView.GetParameters("详细程度")(0).Set(2)
            moreView.GetParameters("裁剪区域可见")(0).Set(1)
            moreView.GetParameters("注释裁剪")(0).Set(0)
            CreateStairsFrm.ViewTag(doc, Nothing, moreView, False, 0)
            Dim bf As New CreateBuildFrm
            bf.SetColorStyle(moreView)
            DrawSpotElevation(doc, IndexLevel, moreView, RelevelId, LevelList, ViewInfDic, SetList)

            trs.Commit()
        Catch ex As Exception
            trs.RollBack()
            MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
        End Try

        ' The callout is returned and activated even if the annotation transaction failed, because
        ' it was already committed.
        uidoc.ActiveView = moreView
        Dim pc02 As String = "正在更新" & GetView.Replace("临时", "") & "的生成结果"

        PublishModule.Pro.SetProgressCPT(pc02, 100)
        Me.CurrentValue = 100
        Return moreView
    End Function

End Class
