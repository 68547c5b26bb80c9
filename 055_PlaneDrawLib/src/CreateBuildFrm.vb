' Collects which drawing-name views to generate for one plan kind and sends every Revit change
' through a single ExternalEvent. Load reads the drawing names from the project settings and
' builds a two-level tree: each root is a drawing name and its children are component-type names.
' Each control handler writes an operation code into m_Handler.excute, plus the view name and a
' value, then raises m_ExEvent. EventWork is the generation path: for each name in CreateList it
' finds or creates a ViewPlan, sets scale and view range, hides everything, unhides the element
' groups for the plan kind, applies colours and optionally places the view on a sheet. Load must
' run before any other handler, because it creates m_Handler and m_ExEvent. CreateList and
' DrawingList are shared between EventWork and Btn_ok_Click.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Runtime.InteropServices

Imports DevExpress.Utils

Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Imports System.Text.RegularExpressions

Imports RevitLibIxreVik
Imports DataStructureLib
Imports GraphicsMathLib



Public Class CreateBuildFrm
    ''' <summary>
    ''' Document the form queries directly. BeamAddDj, GetBanJ, SetViewRange and CreateViewSheet use
    ''' this field rather than a parameter, so it must be set before the form is shown.
    ''' </summary>
    Public doc As Document
    Public uidoc As UIDocument
    ''' <summary>
    ''' The one handler object shared by every UI event. Its fields are overwritten before each
    ''' Raise, and Revit reads them later, when it runs the handler, not when Raise is called.
    ''' </summary>
    Public m_Handler As LogoEventHandler
    Public m_ExEvent As ExternalEvent
    ''' <summary>
    ''' Plan-kind string compared against the viewname members. It picks the settings key, the child
    ''' component list, the view family type, the view range rule and the element groups that are
    ''' unhidden.
    ''' </summary>
    Public whichView As String
    Public viewname As ViewName = New ViewName
    Public ViewBoxClass As New RebarFunc.BoxRelate
    ''' <summary>
    ''' Set by WriteIn to the first root node it appends. If it is still Nothing after loading, no
    ''' drawing names were defined and the form closes itself.
    ''' </summary>
    Public selecttnode As TreeListNode
    Dim dicConfig As Dictionary(Of DrawingElementType, ElementViewSetting) = New Dictionary(Of DrawingElementType, ElementViewSetting)()

    Public vc As PreviewControl
    Private _currentValue As Integer = 0

    ''' <summary>
    ''' Both lists are handed to the room-tagging and architecture-view helpers during building-plan
    ''' generation.
    ''' </summary>
    Public roomtagList As List(Of ElementId) = New List(Of ElementId)
    Public WDHtagList As List(Of ElementId) = New List(Of ElementId)

    ''' <summary>
    ''' Names of the views EventWork has created or reused while the form is open. Btn_ok_Click
    ''' subtracts the checked roots from it to decide which views to delete.
    ''' </summary>
    Public DrawingList As New List(Of String)

    ''' <summary>
    ''' Drawing names EventWork will generate on its next run. Btn_ok_Click replaces it with the
    ''' checked roots, and EventWork clears it after a full run.
    ''' </summary>
    Public CreateList As New List(Of String)


    Public isCreate As Boolean = True

    Public isCover As Boolean = True

    ''' <summary>
    ''' When True, closing the form raises operation 7. It is cleared when loading aborts and when
    ''' OK is pressed, so those paths close without that operation.
    ''' </summary>
    Public isNeedDeL As Boolean = True

    ''' <summary>
    ''' Progress budget for one drawing, reset to 100 per name. EventWork adds a tenth of it and
    ''' UpdateViewPlanSetting adds sixths of it.
    ''' </summary>
    Private valuePerTime As Integer

    ''' <summary>
    ''' Win32 calls used to hand focus back to the Revit main window before an external event is
    ''' raised.
    ''' </summary>
    Public Declare Function GetActiveWindow Lib "user32.dll" Alias "GetActiveWindow" () As IntPtr
    Public Declare Function SetActiveWindow Lib "user32.dll" Alias "SetActiveWindow" (ByVal hwnd As IntPtr) As IntPtr

    ''' <summary>
    ''' Exposed as Double but stored in an Integer, so each assignment rounds to the nearest
    ''' integer. For example, 10 + 100/6 = 26.67 is stored as 27.
    ''' </summary>
    Property CurrentValue As Double
        Get
            Return _currentValue
        End Get
        Set(ByVal value As Double)
            _currentValue = value
        End Set
    End Property

    ''' <summary>
    ''' Must run first: it creates the handler and the ExternalEvent, and it gives the handler this
    ''' form as dataClass so generation can read the form's controls.
    ''' </summary>
    Private Sub CreateBuildFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_Handler = New LogoEventHandler()
        m_Handler.uidoc = uidoc
        m_Handler.whichView = whichView
        m_Handler.dataClass = Me
        m_Handler.uidoc = uidoc
        Me.m_ExEvent = ExternalEvent.Create(m_Handler)

        ' Both combo boxes share one validator that forces the text back to a positive integer.
        AddHandler ScaleCob.TextChanged, AddressOf ScaleCob_TextChanged
        AddHandler ScaleV.TextChanged, AddressOf ScaleCob_TextChanged

        Dim drawNameStteingDic As New Dictionary(Of String, List(Of DrawNameClass))

        ' Each branch reads the drawing names stored under its own settings key, for example "门窗图"
        ' for building plans, into drawNameStteingDic. WriteIn then turns them into tree nodes,
        ' and the non-building branches hide the building-only controls.
        If whichView = viewname.Building Then
            PlanDrawPublicClass.GetDrawStteing(doc, "门窗图", drawNameStteingDic)
            Me.PicStyle.SelectedIndex = 1
            Me.ScaleCob.SelectedIndex = 0
            WriteIn(drawNameStteingDic, whichView)
            Me.Text = "建筑平面"
        ElseIf whichView = viewname.Ban Then
            PlanDrawPublicClass.GetDrawStteing(doc, "板图", drawNameStteingDic)
            Me.PicStyle.SelectedIndex = 1
            HideOther()
            WriteIn(drawNameStteingDic, whichView)
            Me.Text = "结构板平面"
        ElseIf whichView = viewname.Beam Then
            PlanDrawPublicClass.GetDrawStteing(doc, "梁图", drawNameStteingDic)
            Me.PicStyle.SelectedIndex = 1
            HideOther()
            WriteIn(drawNameStteingDic, whichView)
            Me.Text = "结构梁平面"
        ElseIf whichView = viewname.ColWall Then
            PlanDrawPublicClass.GetDrawStteing(doc, "柱墙图", drawNameStteingDic)
            Me.PicStyle.SelectedIndex = 1
            HideOther(whichView)
            WriteIn(drawNameStteingDic, whichView)
            Me.Text = "墙柱平面"
        ElseIf whichView = viewname.Foundation Then
            PlanDrawPublicClass.GetDrawStteing(doc, "独立基础图", drawNameStteingDic)
            WriteIn(drawNameStteingDic, whichView)
            Me.ScaleCob.SelectedIndex = 0
            Me.PicStyle.SelectedIndex = 0
            HideOther(whichView)
            Me.Text = "基础平面"
        ElseIf whichView = viewname.FoundationBeam Then
            PlanDrawPublicClass.GetDrawStteing(doc, "基础梁图", drawNameStteingDic)
            Me.ScaleCob.SelectedIndex = 0
            WriteIn(drawNameStteingDic, whichView)
            Me.PicStyle.SelectedIndex = 1
            HideOther()
            Me.Text = "地基梁平面"
        ElseIf whichView = viewname.BottomBan Then
            PlanDrawPublicClass.GetDrawStteing(doc, "底板图", drawNameStteingDic)
            Me.ScaleCob.SelectedIndex = 0
            WriteIn(drawNameStteingDic, whichView)
            Me.PicStyle.SelectedIndex = 0
            HideOther()
            Me.Text = "基础底板平面"
        End If
        ' Every drawing and every component type starts checked, so a direct OK generates all
        ' drawings with nothing hidden.
        Me.DrawingS.CheckAll()

        ' Applied after every branch, so ScaleCob always ends at index 0. Because m_Handler
        ' already exists, the resulting SelectedIndexChanged handlers may raise events, but only
        ' when the tree has a focused node.
        Me.ScaleCob.SelectedIndex = 0
        Me.RoomTagCom.SelectedIndex = 2
        Me.ScaleV.SelectedIndex = 7

        ' An empty settings dictionary leaves selecttnode unset. Clearing isNeedDeL first stops
        ' the closing handler from raising operation 7 for a form that never generated anything.
        If selecttnode Is Nothing Then
            isNeedDeL = False
            MsgBox("请先进行图名定义", MsgBoxStyle.Information, "提示")
            Me.Close()
        Else
            ' Starts with the preview pane collapsed and the form at its narrow width, which
            ' PreviewBtn_Click later toggles to 1195.
            SplitContainer2.Panel1Collapsed = True
            Me.Width = 282
        End If

    End Sub

    ''' <summary>
    ''' Hides the scale, door/window and room-tag controls, which only building plans use, and moves
    ''' Panel4 150 px right of PicStyle. Foundation plans also show Panel5 200 px further right.
    ''' Column-wall plans reuse the DoorWin check box with a different caption, and its change still
    ''' raises operation 3 with the checked state as text.
    ''' </summary>
    Private Sub HideOther(Optional isFoun As String = "")
        Me.Label2.Visible = False
        Me.Label4.Visible = False
        Me.ScaleCob.Visible = False
        Me.DoorWin.Visible = False
        Me.RoomTagCom.Visible = False
        Me.Panel4.Location = New System.Drawing.Point(Me.PicStyle.Location.X + 150, Me.PicStyle.Location.Y)
        If isFoun = viewname.Foundation Then
            Me.Panel5.Visible = True
            Me.Panel5.Location = New System.Drawing.Point(Me.Panel4.Location.X + 200, Me.Panel4.Location.Y)
        End If
        If isFoun = viewname.ColWall Then
            Me.DoorWin.Visible = True
            Me.DoorWin.Text = "显示牵引线"
            Me.DoorWin.Location = New System.Drawing.Point(Me.ScaleCob.Location.X + 150, Me.Panel4.Location.Y)
        End If
    End Sub

    ''' <summary>
    ''' Flattens every DrawName from every settings key, in dictionary order, into one list of root
    ''' nodes. Each root gets the same child list for the plan kind. For example, two beam drawing
    ''' names give two roots with 7 children each. Duplicate names are not merged and produce
    ''' duplicate roots.
    ''' </summary>
    Private Sub WriteIn(ByRef drawNameStteingDic As Dictionary(Of String, List(Of DrawNameClass)), whichView As String)
        If drawNameStteingDic.Keys.Count = 0 Then Return
        Dim writeInList As New List(Of String)

        Dim childNames() As String = {}

        ' The child texts are component-type names. AfterCheckNode and EventWork pass them on to
        ' look up the elements to hide, so they must match the names those lookups accept. An
        ' unmatched plan kind leaves childNames empty and the roots childless.
        Select Case whichView
            Case viewname.Building
                childNames = {"框架柱", "构造柱", "砌体柱", "楼梯", "砌体墙", "砼墙", "栏板", "栏杆", "幕墙", "间壁墙", "门", "窗", "洞", "飘窗", "房间", "空调板", "雨篷", "坡道", "散水", "腰线", "台阶", "挑檐天沟"}
            Case viewname.Ban
                childNames = {"框架柱", "墙柱", "框架梁", "次梁", "独立梁", "连梁", "现浇板", "砼墙", "板面筋", "板底筋", "板温度筋", "单挑板负筋", "双挑板负筋", "跨板面筋", "板分布筋", "板马凳筋", "板拉筋", "板放射筋", "柱上板带", "跨中板带"}
            Case viewname.ColWall
                childNames = {"框架柱", "墙柱", "连梁", "砼墙"}
            Case viewname.Beam
                childNames = {"框架柱", "墙柱", "框架梁", "次梁", "独立梁", "连梁", "砼墙"}
            Case viewname.Foundation
                childNames = {"预制桩", "冲(钻)孔灌注桩", "沉管灌注桩", "人工挖孔灌注桩", "独立基础(桩承台)", "柱墩", "框架柱", "墙柱", "砼墙"}
            Case viewname.FoundationBeam
                childNames = {"独立基础(桩承台)", "条形基础(桩承台)", "基础梁", "底板后浇带", "筏板基础", "柱墩", "框架柱", "墙柱"}
            Case viewname.BottomBan
                childNames = {"预制桩", "冲(钻)孔灌注桩", "沉管灌注桩", "人工挖孔灌注桩", "独立基础(桩承台)", "条形基础(桩承台)", "基础梁", "底板后浇带", "集水井", "筏板基础", "柱墩", "框架柱", "墙柱", "砼墙", "地沟", "筏板面筋", "筏板底筋", "中间层筋", "双挑筏板负筋", "单挑筏板负筋", "跨板受力筋", "筏板马凳筋", "筏板拉筋", "筏板放射筋"}
        End Select

        For Each keyName As String In drawNameStteingDic.Keys
            Dim list1 As List(Of DrawNameClass) = drawNameStteingDic(keyName)
            For Each item As DrawNameClass In list1
                writeInList.Add(item.DrawName)
            Next
        Next

        For i = 0 To writeInList.Count - 1
            Dim getnode As TreeListNode = DrawingS.AppendNode(New Object() {writeInList(i)}, -1)
            If i = 0 Then selecttnode = getnode
            For z = 0 To childNames.Count - 1
                DrawingS.AppendNode(New Object() {childNames(z)}, getnode)
            Next

        Next

    End Sub


    ''' <summary>
    ''' Raises operation 7 (unless disabled) before disposing the hosted WPF preview control.
    ''' </summary>
    Private Sub CreateBuildFrm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        CloseClick()
        vc = ElementHost1.Child
        If Not vc Is Nothing Then
            vc.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' The Tag string records the pane state: "in" means collapsed. Expanding the pane widens the
    ''' form and requests operation 5 for the root name of the focused node, so the preview shows
    ''' that drawing.
    ''' </summary>
    Private Sub PreviewBtn_Click(sender As Object, e As EventArgs) Handles PreviewBtn.Click
        If PreviewBtn.Tag = "in" Then
            Me.PreviewBtn.Text = "预览>>"
            Me.PreviewBtn.Tag = "out"
            SplitContainer2.Panel1Collapsed = False
            Me.Width = 1195
            SplitContainer2.SplitterDistance = 913
            Dim tList As DevExpress.XtraTreeList.Nodes.TreeListNode = DrawingS.FocusedNode
            Dim getViewName As String = ""
            If tList.Level = 0 Then
                getViewName = tList.GetDisplayText(0)
            Else
                getViewName = tList.ParentNode.GetDisplayText(0)
            End If
            ' The window lookup is wrapped so that a failure to refocus Revit does not stop the
            ' preview request.
            Try
                Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
                SetActiveWindow(hwnd)
            Catch ex As Exception
            End Try


            m_Handler.excute = 5
            m_Handler.GetView = getViewName
            m_ExEvent.Raise()
        Else
            Me.PreviewBtn.Text = "<<预览"
            Me.PreviewBtn.Tag = "in"
            SplitContainer2.Panel1Collapsed = True
            Me.Width = 282
        End If
    End Sub
    ''' <summary>
    ''' Only child nodes act. Unchecking a component type hides it in the plan view named by its
    ''' parent, and checking it shows it again, through operation 6 with ishide. Before the view
    ''' exists, getNeedview leaves needview Nothing and nothing is raised; the check state is
    ''' applied later during generation.
    ''' </summary>
    Private Sub DrawingS_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles DrawingS.AfterCheckNode
        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        Dim typeName As String
        Dim needview As ViewPlan = Nothing

        If e.Node.Level = 1 And e.Node.Checked = False Then
            typeName = e.Node.GetDisplayText(0)
            Dim getStrView As String = e.Node.ParentNode.GetDisplayText(0)
            getNeedview(getStrView, needview, doc)
            If needview Is Nothing Then Return

            m_Handler.typeName = typeName
            m_Handler.needview = needview
            m_Handler.ishide = True
            m_Handler.excute = 6
            m_ExEvent.Raise()
        ElseIf e.Node.Level = 1 And e.Node.Checked = True Then
            typeName = e.Node.GetDisplayText(0)
            Dim getStrView As String = e.Node.ParentNode.GetDisplayText(0)
            getNeedview(getStrView, needview, doc)
            If needview Is Nothing Then Return

            m_Handler.typeName = typeName
            m_Handler.needview = needview
            m_Handler.ishide = False
            m_Handler.excute = 6
            m_ExEvent.Raise()
        End If
    End Sub

    ''' <summary>
    ''' Takes the first plan view with that name, '~' read as '～'. If none matches, needview keeps
    ''' the value the caller passed.
    ''' </summary>
    Public Shared Sub getNeedview(ByVal getStr As String, ByRef needview As ViewPlan, doc As Document)
        getStr = getStr.Replace("~", "～")
        ' Scans every plan view in the document on each call and stops at the first exact,
        ' case-sensitive name match.
        Dim views1 As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).ToElements()
        For Each item In views1

            If item.Name = getStr Then

                needview = item

                Exit For

            End If

        Next
    End Sub


    ''' <summary>
    ''' Runs in the Revit API context, with dataClass being this form. getView is one drawing name
    ''' to add to the queue, or Nothing. Every name in CreateList is generated in turn, and the
    ''' transactions are committed step by step so that helpers that open their own transactions are
    ''' never nested inside one.
    ''' </summary>
    Public Sub EventWork(uidoc As UIDocument, getView As String, doc As Document, ByVal whichView As String, dataClass As CreateBuildFrm)

        Dim collector = New FilteredElementCollector(doc)
        Dim gridElements = collector.OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid))
        Dim gridsid As IEnumerable(Of ElementId) = gridElements.[Select](Function(e) e.Id)
        ' Without any grid in the project nothing is generated, and CreateList is left as it was.
        If gridsid Is Nothing OrElse gridsid.Count = 0 Then
            MsgBox("未在项目中检索到轴网数据，请先补全轴网")
        Else
            Dim floorList As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(doc)
            Dim round2Beam As ElementType = Nothing
            Dim round1Beam As ElementType = Nothing
            Dim round2Dimen As DimensionType = Nothing
            Dim round1Dimen As DimensionType = Nothing
            Dim listdimen As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).ToElements()
            Dim listelementtype As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements()

            ' Dimension types and element types are matched by exact name. The loops do not stop
            ' early, so if several share a name, the last one wins.
            For Each tp In listdimen
                If tp.Name = "CX-轴网尺寸标记" Then
                    round2Dimen = tp
                ElseIf tp.Name = "对角线_1.4mm_RomanD" Then
                    round1Dimen = tp
                End If
            Next

            For Each tp As ElementType In listelementtype
                If tp.Name = "对角线 1.5mm" Then
                    round2Beam = tp
                ElseIf tp.Name = "对角线 1.4mm" Then
                    round1Beam = tp
                End If
            Next
            ' Called before this method opens any transaction.
            DrawNameLogoClass.CreateDimen(round2Dimen, listdimen, round2Beam, "CX-轴网尺寸标记", "对角线 1.5mm", 1.5, doc)

            ' One Transaction object is reused for three separate Start/Commit rounds below.
            Dim tran = New Transaction(doc, "everything")
            ' A single requested name is queued only if it is not queued already and was not
            ' produced earlier. For example, previewing an already generated drawing with an empty
            ' queue runs no loop and only resets the progress and the queue.
            If Not CreateList.Contains(getView) Then
                If Not dataClass.DrawingList.Contains(getView) Then
                    If getView IsNot Nothing Then
                        CreateList.Add(getView)
                    End If
                End If
            End If


            For Each key In CreateList

                Dim Drawingtype = whichView
                Dim Drawingname = key

                Dim drawingLevel As FloorDefinition = Nothing

                ' Each drawing gets a fresh budget of 100, and progress restarts at 0.
                valuePerTime = 100
                CurrentValue = 0
                Dim procesText As String = "正在生成" + key
                Pro.SetProgress(procesText, Pro.GetCurProgress + PublishModule.Val)

                ' Building plans sort the floors by their "楼层编号" value, which must parse as an
                ' integer on every floor or the sort throws. They then take the first floor whose
                ' "门窗图" value equals the drawing name. Other kinds use the plan-kind string itself
                ' as the parameter name to match.
                If Drawingtype = "建筑平面图" Then
                    drawingLevel = floorList.OrderBy(Function(f) Integer.Parse(RevitDBOClass.GetPropertyValue(doc.GetElement(f.mElementId), "楼层编号", doc))).FirstOrDefault(Function(fl) RevitDBOClass.GetPropertyValue(doc.GetElement(fl.mElementId), "门窗图", doc).Equals(Drawingname))

                Else
                    drawingLevel = floorList.FirstOrDefault(Function(fl) RevitDBOClass.GetPropertyValue(doc.GetElement(fl.mElementId), Drawingtype, doc).Equals(Drawingname))
                End If

                ' A drawing name without a matching floor stops the whole run. Later names are not
                ' generated, and CreateList is not cleared.
                If drawingLevel Is Nothing Then
                    MsgBox("请先进行工程设置。")
                    Return
                End If

                Dim curFloor As Level = doc.GetElement(drawingLevel.mElementId)
                Dim scale As Integer = 0
                ' An empty ScaleV means 1:100. Otherwise the text must parse as an integer, which
                ' ScaleCob_TextChanged enforces.
                If Me.ScaleV.Text = "" Then
                    scale = 100
                Else
                    scale = Integer.Parse(Me.ScaleV.Text)
                End If

                ' Adds a tenth of the budget, going from 0 to 10, and shows a value one tenth
                ' further ahead, 20.
                CurrentValue += valuePerTime / 10
                Pro.SetProgressCPT("初始化图纸：" & Drawingname, CurrentValue + valuePerTime / 10)

                Dim planView As ViewPlan
                ' The overwrite check box decides whether an existing view gets its scale and
                ' range reset. The active view is switched here because Revit refuses to change it
                ' while a transaction is open.
                planView = CreateDrawingViewPlan(Drawingtype, Drawingname, scale, curFloor, dataClass.iSCoverB.Checked, doc)
                uidoc.ActiveView = planView

                If Not DrawingList.Contains(planView.Name) Then
                    DrawingList.Add(planView.Name)
                End If

                If Not planView Is Nothing Then


                    Dim dicGrid As Dictionary(Of String, List(Of Grid)) = New Dictionary(Of String, List(Of Grid))
                    tran.Start()
                    ' Only when overwriting and no single name was passed: dimensions in this view
                    ' whose name is one of these three are deleted before the view is rebuilt.
                    If dataClass.iSCoverB.Checked And getView Is Nothing Then
                        Dim dimList As List(Of Element) = New FilteredElementCollector(doc, planView.Id).OfClass(GetType(Dimension)).ToElements()
                        For Each tem As Element In dimList
                            If tem.Name = "CX-轴网尺寸标记" OrElse tem.Name = "对角线_1.4mm_RomanD" OrElse tem.Name = "柱偏心距" Then
                                doc.Delete(tem.Id)
                            End If
                        Next
                    End If

                    Dim listGridOut As Dictionary(Of String, Dimension)
                    listGridOut = Nothing
                    ' Sets the "文字字体" text-font parameter of the grid dimension type. Changing the
                    ' type needs the open transaction.
                    round2Dimen.GetParameters("文字字体")(0).[Set]("RomanS")
                    tran.Commit()

                    ' Runs between transactions, with none of this method's transactions open,
                    ' like the first CreateDimen call.
                    DrawNameLogoClass.CreateDimen(round1Dimen, listdimen, round1Beam, "对角线_1.4mm_RomanD", "对角线 1.4mm", 1.4, doc)
                    tran.Start()

                    ' SetValueString parses "2" in the project's display units, not in internal
                    ' feet.
                    round1Dimen.GetParameters("尺寸界线延伸")(0).SetValueString("2")

                    round1Dimen.GetParameters("文字字体")(0).[Set]("RomanD")
                    tran.Commit()

                    ' UpdateViewPlanSetting opens its own transaction, so tran has to be committed
                    ' before it runs and restarted after it.
                    UpdateViewPlanSetting(Drawingtype, planView, doc, dicGrid, round1Dimen, dataClass, listGridOut)
                    tran.Start()

                    ' Hides one category, given by its raw BuiltInCategory value, in the generated
                    ' view.
                    RevitVersionClass.SetCategoryHidden(planView, doc.Settings.Categories.Item(CType(-2000535, BuiltInCategory)), True)

                    ' Runs after UpdateViewPlanSetting has unhidden the element groups, so
                    ' component types the user left unchecked under this drawing's root end up
                    ' hidden. This overrides the default groups.
                    For Each node As TreeListNode In DrawingS.Nodes
                        If node.GetDisplayText(0).ToString() <> Drawingname Then Continue For

                        For Each nd As TreeListNode In node.Nodes
                            If nd.Checked Then Continue For
                            Dim str As String = nd.GetDisplayText(0).ToString()
                            Dim hideIdList As New List(Of ElementId)
                            LogoEventHandler.GetELeIdList(str, hideIdList, doc, dataClass, planView, whichView)

                            If hideIdList.Count = 0 Then Continue For

                            planView.HideElements(hideIdList)

                        Next

                    Next

                    SetColorStyle(planView)

                    tran.Commit()

                    ' Sheet placement opens its own transaction, so it follows the commit.
                    If (dataClass.iSCreateB.Checked = True) Then
                        CreateViewSheet(planView, dataClass.iSCoverB.Checked)
                    End If
                End If

                ' The previous preview control is disposed before a new one is created for the
                ' generated view, so only one control stays alive.
                If Not ElementHost1.Child Is Nothing Then
                    CType(ElementHost1.Child, PreviewControl).Dispose()
                    ElementHost1.Child = New PreviewControl(doc, planView.Id)
                Else
                    ElementHost1.Child = New PreviewControl(doc, planView.Id)
                End If


                Pro.SetProgress("正在更新" + key + ")的生成结果", 100)

            Next
            ' Clearing the queue keeps the next Raise from regenerating the same drawings.
            CurrentValue = 100
            CreateList.Clear()
        End If


    End Sub
    ''' <summary>
    ''' Returns the plan view named after the drawing, creating it if it is missing. Must be called
    ''' with no transaction open, because each path opens its own.
    ''' </summary>
    Private Function CreateDrawingViewPlan(drawingType As String, drawingName As String,
     scale As Integer, floorLevel As Level, isCover As Boolean, doc As Document) As ViewPlan
        Dim drawingViewName As String = drawingName
        ' Revit rejects '~' in element names, so it becomes the full-width '～'. getNeedview
        ' applies the same replacement before comparing names.
        If drawingViewName.Contains("~") Then
            drawingViewName = drawingViewName.Replace("~", "～")
        End If
        Dim drawingView As ViewPlan = Nothing
        ' Matches on the exact, already-converted name, so a reused view is found by the same rule
        ' as a new view is named.
        Dim existView As Element = (New FilteredElementCollector(doc).OfClass(GetType(ViewPlan))).FirstOrDefault(Function(v) CType(v, ViewPlan).Name.Equals(drawingViewName))
        If existView Is Nothing Then

            ' A new view is created, given its family type, named and given its range in one
            ' transaction. For beam and foundation-beam plans, slab rebar groups are also copied
            ' from other views of the same level.
            Using trans As Transaction = New Transaction(doc)
                trans.Start("create drawing view")

                Dim structViewTypes = (New FilteredElementCollector(doc)).OfClass(GetType(ViewFamilyType)).Where(Function(t) CType(t, ViewFamilyType).ViewFamily = ViewFamily.StructuralPlan)
                Dim floorViewTypes = (New FilteredElementCollector(doc)).OfClass(GetType(ViewFamilyType)).Where(Function(t) CType(t, ViewFamilyType).ViewFamily = ViewFamily.FloorPlan)
                Dim familyType As ViewFamilyType = Nothing
                ' Must run inside the transaction, because it may duplicate a view family type.
                GetViewFamilyType(drawingType, structViewTypes, floorViewTypes, familyType)

                drawingView = ViewPlan.Create(doc, familyType.Id, floorLevel.Id)
                If drawingType.Equals(viewname.Beam) OrElse drawingType.Equals(viewname.FoundationBeam) Then
                    Dim needBeamNameList As List(Of String) = New List(Of String)() From {
                        "框架梁",
                        "次梁",
                        "独立梁",
                        "连梁"
                    }
                    Dim beamList = New List(Of ElementId)
                    beamList.AddRange(MethodPublicClass.GetNeed(needBeamNameList, drawingView, False))
                    BeamAddDj(floorLevel, drawingView, beamList)
                End If
                If Not drawingView Is Nothing Then
                    drawingView.Name = drawingViewName
                    SetViewRange(drawingView, scale, drawingType, floorLevel)

                End If

                trans.Commit()

            End Using
        Else

            ' A reused view first loses its stair paths in a separate transaction. Building plans
            ' redraw them during UpdateViewPlanSetting.
            DelStairsPath(doc, existView)

            drawingView = existView

        End If

        ' With overwrite checked, scale and view range are re-applied. For a view created just
        ' above, this applies the same settings a second time.
        If isCover Then
            Using trans As Transaction = New Transaction(doc)
                trans.Start("create drawing view")
                SetViewRange(drawingView, scale, drawingType, floorLevel)
                trans.Commit()
            End Using
        End If


        Return drawingView
    End Function
    ''' <summary>
    ''' Writes the scale into the first "视图比例" parameter. Foundation, foundation-beam and
    ''' bottom-slab plans and building plans delegate the range to sectioning with fixed arguments.
    ''' All other kinds cut at one storey height above the level.
    ''' </summary>
    Private Sub SetViewRange(ByRef drawingView As ViewPlan, scale As Integer, drawingType As String, floorLevel As Level)
        drawingView.GetParameters("视图比例")(0).[Set](scale)

        If drawingType = viewname.Foundation OrElse drawingType = viewname.FoundationBeam OrElse drawingType = viewname.BottomBan Then
            PlanDrawPublicClass.sectioning(doc, drawingView, 1200, -3000, True)
        ElseIf drawingType = viewname.Building Then
            PlanDrawPublicClass.sectioning(doc, drawingView, 1200, 0, False)
        Else
            Dim viewRange = drawingView.GetViewRange()
            Dim nextLevel As Level = RevitFloorClass.GetNextFloorLevel(doc, floorLevel, Nothing)

            Dim singleFloor As Double

            ' With no next level, or when the lookup returns the same level, the storey height
            ' defaults to 9.84251968503937 ft, which is 3000 mm in Revit's internal feet.
            If nextLevel Is Nothing OrElse floorLevel.Id.ToString() = nextLevel.Id.ToString() Then
                singleFloor = 9.84251968503937
            Else
                ' Storey height in feet. For example, levels at 0 and 3600 mm give 11.81 ft, so a
                ' beam plan cuts and clips at 11.81 ft with the bottom and depth at 0.
                singleFloor = nextLevel.Elevation - floorLevel.Elevation
            End If
            If drawingType.Equals(viewname.Ban) Then
                ' 0.00328 ft is 1 mm. For a 3000 mm storey, the cut and the top clip are both
                ' 3001 mm above the level.
                viewRange.SetOffset(PlanViewPlane.CutPlane, singleFloor + 0.0032808398950131233)
                viewRange.SetOffset(PlanViewPlane.TopClipPlane, singleFloor + 0.0032808398950131233)
            Else
                viewRange.SetOffset(PlanViewPlane.CutPlane, singleFloor)
                viewRange.SetOffset(PlanViewPlane.TopClipPlane, singleFloor)
            End If


            ' Bottom and depth both sit at the level. Revit requires top ≥ cut ≥ bottom ≥ depth,
            ' which holds here as long as the storey height is not negative.
            viewRange.SetOffset(PlanViewPlane.BottomClipPlane, 0)
            viewRange.SetOffset(PlanViewPlane.ViewDepthPlane, 0)
            drawingView.SetViewRange(viewRange)
        End If


    End Sub
    ''' <summary>
    ''' Deletes every stair path owned by the view in its own transaction. Any failure rolls back
    ''' and is swallowed, so the paths simply stay. It must not be called inside an open
    ''' transaction.
    ''' </summary>
    Private Sub DelStairsPath(doc As Document, viewElement As Element)
        Dim collector = New FilteredElementCollector(doc, viewElement.Id).OfClass(GetType(Architecture.StairsPath))
        Dim elids = collector.Select(Function(e) e.Id).ToList()

        Dim trans As Transaction = New Transaction(doc, "eventhing")
        Try
            trans.Start()
            doc.Delete(elids)
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
        End Try

    End Sub
    ''' <summary>
    ''' Structural plans use a structural view family type named after the plan-kind string, and
    ''' building plans use a floor-plan type named "建筑平面图". A missing type is created by duplicating
    ''' the first type of that family, which throws if the document has none.
    ''' </summary>
    Private Sub GetViewFamilyType(drawingType As String, structViewTypes As IEnumerable(Of Element), floorViewTypes As IEnumerable(Of Element), ByRef familyType As ViewFamilyType)
        If Not drawingType.Equals(viewname.Building) Then

            familyType = structViewTypes.FirstOrDefault(Function(t) t.Name.Equals(drawingType))
            If familyType Is Nothing Then
                familyType = CType(CType(structViewTypes.First(), ViewFamilyType).Duplicate(drawingType), ViewFamilyType)
            End If

        Else

            familyType = floorViewTypes.FirstOrDefault(Function(t) t.Name.Equals("建筑平面图"))
            If familyType Is Nothing Then
                familyType = CType(CType(floorViewTypes.First(), ViewFamilyType).Duplicate("建筑平面图"), ViewFamilyType)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies "板底筋" groups into the new view from every plan view on a level with the same name. A
    ''' group is taken only if its "描述" value is the integer id of one of the beams in listBeamAll.
    ''' listID keeps a group that appears in several views from being copied more than once.
    ''' </summary>
    Private Sub BeamAddDj(floorLevel As Level, drawingView As ViewPlan, listBeamAll As List(Of ElementId))
        Dim listID As New List(Of ElementId)
        Dim listview As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).ToList()
        For Each view1 As ViewPlan In listview
            If view1.GenLevel Is Nothing OrElse view1.GenLevel.Name <> floorLevel.Name() Then
                Continue For
            End If


            Dim listdj As IList(Of Element) = GetRevitElementClass.GetElementByClassName(doc, "板底筋", view1)

            Dim geterum As New List(Of ElementId)

            For n = 0 To listdj.Count - 1 Step 1
                Dim dj As Element = listdj(n)
                If TypeOf (dj) Is Autodesk.Revit.DB.Group Then
                    Dim group1 As Autodesk.Revit.DB.Group = dj
                    If listID.Contains(group1.Id) Then
                        Continue For
                    End If

                    ' An empty description skips the group. Any other value must convert to an
                    ' integer, or CType throws and the whole creation transaction fails.
                    Dim strr As String = RevitDBOClass.GetPropertyValue(dj, "描述", doc)
                    If strr = "" Then
                        Continue For
                    End If
                    If Not listBeamAll.Contains(New ElementId(CType(strr, Integer))) Then
                        Continue For
                    End If
                    listID.Add(group1.Id)
                    geterum.Add(group1.Id)
                End If

            Next

            ' The transform maps the source view's coordinates onto the new view, so the copies
            ' keep their plan positions.
            Dim songding As Transform = ElementTransformUtils.GetTransformFromViewToView(view1, drawingView)


            If geterum.Count < 1 Then
                Continue For
            End If
            ElementTransformUtils.CopyElements(view1, geterum, drawingView, songding, Nothing)

        Next

    End Sub


    ''' <summary>
    ''' Shows all model categories, hides every hideable non-grid element, then unhides the groups
    ''' that this plan kind needs. step_ splits the progress budget into sixths. Any exception rolls
    ''' back everything done here and shows the message with the stack trace.
    ''' </summary>
    Private Sub UpdateViewPlanSetting(drawingType As String, drawingViewPlan As ViewPlan, doc As Document, sideGridList As Dictionary(Of String, List(Of Grid)), dimensionTypeGrid As DimensionType, dataClass As CreateBuildFrm, listGridout As Dictionary(Of String, Dimension))
        Dim step_ = 6
        Dim tran = New Transaction(doc, "Update viewplan setting")

        Try

            ' Registered on tran before Start, so that it applies to the whole update.
            RevitDevHelper.FailureProcessor.NoShowErrorOrWarning(tran, doc)
            tran.Start("update viewplan setting")

            CurrentValue += valuePerTime / step_
            Pro.SetProgressCPT("构件显隐", CurrentValue)

            SetCategorysVisible(drawingViewPlan, True, doc)

            Dim hideElementCollector = New FilteredElementCollector(doc, drawingViewPlan.Id)
            ' Grids are left out of the mass hide, so the grid lines stay visible. Everything else
            ' that CanBeHidden allows starts hidden.
            Dim hideElementList = hideElementCollector.WhereElementIsNotElementType().Where(Function(e) Not TypeOf (e) Is Grid AndAlso e.CanBeHidden(drawingViewPlan)).[Select](Function(el) el.Id).ToList()

            If hideElementList.Count > 0 Then
                drawingViewPlan.HideElements(hideElementList)
            End If

            Dim colwallHide As List(Of ElementId) = RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "框架柱", drawingViewPlan.GenLevel)

            '墙柱  砼内墙(剪力墙)  砼外墙
            Dim colHide1 As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "墙柱", drawingViewPlan.GenLevel)
            Dim colHide2 As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砼内墙", drawingViewPlan.GenLevel)
            Dim colHide3 As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砼外墙", drawingViewPlan.GenLevel)

            Dim gridsCollector = New FilteredElementCollector(doc)
            Dim gridElements = gridsCollector.OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid))
            Dim gridsid As IEnumerable(Of ElementId) = gridElements.[Select](Function(e) e.Id)

            Dim dimensionElementIdList As ICollection(Of ElementId) = New FilteredElementCollector(doc, drawingViewPlan.Id).OfCategory(BuiltInCategory.OST_Dimensions).OfClass(GetType(Dimension)).ToElementIds()

            Dim elidList As New List(Of ElementId)

            ' Columns, wall columns, inner and outer concrete walls on this level, all grids and
            ' this view's dimensions are unhidden for every plan kind.
            elidList.AddRange(colwallHide)
            elidList.AddRange(colHide1)
            elidList.AddRange(colHide2)
            elidList.AddRange(colHide3)
            elidList.AddRange(gridsid)
            elidList.AddRange(dimensionElementIdList)

            Dim list1 = New List(Of String) From {
                "框架梁",
                "次梁",
                "独立梁",
                "连梁"
            }
            Dim listBeamAll As New List(Of ElementId)
            ' Beams are unhidden only in beam and slab plans. The same list later feeds beam
            ' annotation.
            If drawingType.Equals(viewname.Beam) OrElse drawingType.Equals(viewname.Ban) Then
                listBeamAll.AddRange(MethodPublicClass.GetNeed(list1, drawingViewPlan, False))
                If listBeamAll.Count > 0 Then
                    drawingViewPlan.UnhideElements(listBeamAll)
                End If

            End If


            If elidList.Count > 0 Then
                drawingViewPlan.UnhideElements(elidList)
            End If

            ' A drawing title is placed only when the title family symbol exists, at the position
            ' returned for the title.
            Dim drawingTitleTypeElement As FamilySymbol = DrawNameLogoClass.GetTitltFamilySymbol(doc)
            If Not drawingTitleTypeElement Is Nothing Then
                Dim originPosition As XYZ = DrawNameLogoClass.GetTitlePosition(doc)
                DrawNameLogoClass.CreateDrawingTitle(doc, drawingViewPlan, drawingTitleTypeElement, originPosition, drawingViewPlan.Name, False)
            End If
            CurrentValue += valuePerTime / step_

            If drawingType.Equals(viewname.ColWall) Then


                Dim liCon As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "连梁", drawingViewPlan.GenLevel)

                If liCon.Count > 0 Then
                    drawingViewPlan.UnhideElements(liCon)

                End If
                Pro.SetProgressCPT("柱墙处理", CurrentValue)
                Dim listcolwall As New List(Of Element)

                Dim liststr As New List(Of String) From {
                    "框架柱",
                    "墙柱"
                }

                ' Collects all elements of these two component types, not only those in this view.
                ' Any element with an empty "类型标记" gets the text of its "类型名称" before the column
                ' and wall tags are created.
                PlotSettingFrm.GetElement(liststr, listcolwall, doc)

                For Each jbc In listcolwall
                    If jbc.GetParameters("类型标记")(0).AsString() = "" Then
                        jbc.GetParameters("类型标记")(0).[Set](jbc.GetParameters("类型名称")(0).AsString())
                    End If
                Next


                DrawNameLogoClass.ColWallTag(uidoc, doc, doc.Application, drawingViewPlan)
                CurrentValue += valuePerTime / step_
            ElseIf drawingType.Equals(viewname.Beam) Then
                Pro.SetProgressCPT("梁处理", CurrentValue)
                If listBeamAll.Count > 0 Then
                    PlanDrawPublicClass.GetBeamData(doc, doc.Application, drawingViewPlan, listBeamAll)
                End If
                CurrentValue += valuePerTime / step_
            End If

            ' For building plans, masonry walls get the wall-transparency setting and are unhidden
            ' together with rooms, the listed component types and stairs. Room tagging, the
            ' category hide and the architecture annotations run only when at least one such
            ' element was found.
            If drawingType.Equals(viewname.Building) Then
                Pro.SetProgressCPT("门窗处理", CurrentValue)

                CurrentValue += valuePerTime / step_
                Dim listID1 As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砌体外墙", drawingViewPlan.GenLevel)
                Dim listID2 As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砌体内墙", drawingViewPlan.GenLevel)

                Dim listclassname As List(Of String) = New List(Of String) From {
                    "门",
                    "窗",
                    "洞",
                    "框架柱",
                    "墙柱",
                    "房间",
                    "散水",
                    "台阶",
                    "坡道",
                    "腰线",
                    "构造柱",
                    "砌体柱",
                    "楼梯",
                    "栏板",
                    "栏杆",
                    "幕墙",
                    "间壁墙",
                    "飘窗",
                    "挑檐天沟",
                    "雨篷",
                    "空调板"
                }

                Dim roomsList As List(Of Architecture.Room) = MethodPublicClass.GetRooms(doc, drawingViewPlan.GenLevel)

                Dim listroom As New List(Of ElementId)
                For Each room In roomsList
                    listroom.Add(room.Id)
                Next

                Dim wallList As New List(Of ElementId)
                wallList.AddRange(listID2)
                wallList.AddRange(listID1)
                MethodPublicClass.SetWallTrans(wallList, drawingViewPlan)
                Dim listAllWl As New List(Of ElementId)

                listAllWl.AddRange(listroom)
                listAllWl.AddRange(MethodPublicClass.GetNeed(listclassname, drawingViewPlan, False))
                listAllWl.AddRange(wallList)

                drawingViewPlan.DisplayStyle = DisplayStyle.HLR
                Dim listSair As New List(Of ElementId)

                If Not drawingViewPlan.GenLevel Is Nothing Then
                    listSair.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "楼梯", drawingViewPlan.GenLevel))
                    ' Floors below this level are sorted with the highest first, so the stairs of
                    ' the floor directly underneath are shown as well. For example, a view at 7.2
                    ' m with floors at 0 and 3.6 m adds the 3.6 m stairs.
                    Dim maybeList = RevitDBOClass.GetRevitFloor(doc).Where(Function(x) CType(doc.GetElement(x.mElementId), Level).Elevation < drawingViewPlan.GenLevel.Elevation).OrderByDescending(Function(x) x.mElevation).ToList()
                    If Not maybeList Is Nothing AndAlso maybeList.Count > 0 Then
                        Dim downLevel As Level = doc.GetElement(maybeList.First().mElementId)
                        listSair.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "楼梯", downLevel))
                    End If
                End If

                listAllWl.AddRange(listSair)
                ' Stair paths are generated for the collected stairs, and the ids it returns are
                ' unhidden with the rest.
                listAllWl.AddRange(MethodPublicClass.DrawStairsPath(doc, listSair, drawingViewPlan))

                If listAllWl.Count > 0 Then
                    drawingViewPlan.UnhideElements(listAllWl)

                    PlanDrawPublicClass.TagRoom(listroom, drawingViewPlan, doc, roomtagList, dataClass.RoomTagCom.SelectedItem.ToString())

                    Dim cate = doc.Settings.Categories
                    Dim hideCategory As Category = cate.Item(CType(-2000162, BuiltInCategory))
                    RevitVersionClass.SetVisibility(drawingViewPlan, hideCategory, False)
                    PlanDrawPublicClass.ArchitectureView(doc, doc.Application, drawingViewPlan, WDHtagList, sideGridList, dimensionTypeGrid, listGridout)
                End If
            Else
                ' Slab plans unhide the slab elements, the slab rebar families found around the
                ' next level up, and every generic model named "CX_开洞符号" in the project.
                If drawingType.Equals(viewname.Ban) Then
                    Pro.SetProgressCPT("板处理", CurrentValue)

                    CurrentValue += valuePerTime / step_
                    Dim nsrtr_array() As String = New String() {
                        "板面筋",
                        "板底筋",
                        "板温度筋",
                        "单挑板负筋",
                        "双挑板负筋",
                        "跨板面筋",
                        "板分布筋",
                        "板马凳筋",
                        "板拉筋",
                        "板放射筋",
                        "柱上板带",
                        "跨中板带"
                    }
                    Dim listBan As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "现浇板", drawingViewPlan.GenLevel).ToList()
                    If listBan.Count > 0 Then
                        drawingViewPlan.UnhideElements(listBan)
                    End If

                    Dim gejinJ As List(Of ElementId) = GetBanJ(drawingViewPlan, nsrtr_array, False)
                    If gejinJ IsNot Nothing AndAlso gejinJ.Count > 0 Then
                        drawingViewPlan.UnhideElements(gejinJ)
                    End If

                    Dim listElementCollector = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_GenericModel).WhereElementIsNotElementType()
                    Dim existElementList = listElementCollector.Where(Function(e) e.Name = "CX_开洞符号").[Select](Function(x) x.Id).ToList()
                    If existElementList.Count > 0 Then
                        drawingViewPlan.UnhideElements(existElementList)
                    End If

                    Dim shanJname As New List(Of String) From {
                        "砼内墙",
                        "砼外墙"
                    }
                    Dim shanListId As New List(Of ElementId)

                    shanListId.AddRange(MethodPublicClass.GetNeed(shanJname, drawingViewPlan, False))

                ElseIf drawingType.Equals(viewname.Foundation) Then
                    Pro.SetProgressCPT("独立基础处理", CurrentValue)
                    CurrentValue += valuePerTime / step_

                    Dim dulijName As New List(Of String) From {
                        "柱墩",
                        "独立基础(桩承台)",
                        "预制桩",
                        "冲(钻)孔灌注桩",
                        "沉管灌注桩",
                        "人工挖孔灌注桩"
                    }
                    Dim shanJName As New List(Of String) From {
                        "框架柱",
                        "墙柱",
                        "砼内墙",
                        "砼外墙"
                    }

                    Dim shanIdList As New List(Of ElementId)
                    shanIdList.AddRange(MethodPublicClass.GetNeed(shanJName, drawingViewPlan, True))
                    Dim idList As New List(Of ElementId)

                    idList.AddRange(MethodPublicClass.GetNeed(dulijName, drawingViewPlan, True))
                    drawingViewPlan.DetailLevel = ViewDetailLevel.Medium
                    drawingViewPlan.DisplayStyle = DisplayStyle.Wireframe
                    If shanIdList.Count > 0 Then
                        drawingViewPlan.UnhideElements(shanIdList)
                    End If
                    If idList.Count > 0 Then
                        drawingViewPlan.UnhideElements(idList)
                        PlanDrawPublicClass.FoundationTag(doc, drawingViewPlan, idList, gridsid, dimensionTypeGrid, dataClass.ComboBox1.SelectedIndex)
                    End If
                ElseIf drawingType.Equals(viewname.FoundationBeam) Then
                    Pro.SetProgressCPT("基础梁处理", CurrentValue)
                    CurrentValue += valuePerTime / step_
                    Dim dulijName As New List(Of String) From {
                        "柱墩",
                        "独立基础(桩承台)",
                        "条形基础(桩承台)",
                        "底板后浇带",
                        "筏板基础",
                        "基础梁"
                    }
                    Dim shanJName As New List(Of String) From {
                        "框架柱",
                        "墙柱"
                    }
                    Dim shanIdList As New List(Of ElementId)
                    shanIdList.AddRange(MethodPublicClass.GetNeed(shanJName, drawingViewPlan, True))
                    Dim idList As New List(Of ElementId)
                    idList.AddRange(MethodPublicClass.GetNeed(dulijName, drawingViewPlan, True))
                    ' The concrete walls unhidden earlier for every plan kind are hidden again
                    ' here, so foundation-beam plans end up without them.
                    If colHide2.Count > 0 Then
                        drawingViewPlan.HideElements(colHide2)
                    End If
                    If colHide3.Count > 0 Then
                        drawingViewPlan.HideElements(colHide3)
                    End If
                    Dim listbeam = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "基础梁", drawingViewPlan.GenLevel)
                    drawingViewPlan.DetailLevel = ViewDetailLevel.Medium
                    drawingViewPlan.DisplayStyle = DisplayStyle.HLR
                    If shanIdList.Count > 0 Then
                        drawingViewPlan.UnhideElements(shanIdList)
                    End If
                    ' Foundation-beam annotation runs only when foundation items were found, using
                    ' the 基础梁 elements on this level.
                    If idList.Count > 0 Then
                        drawingViewPlan.UnhideElements(idList)
                        PlanDrawPublicClass.GetBeamData(doc, doc.Application, drawingViewPlan, listbeam)
                    End If
                ElseIf drawingType.Equals(viewname.BottomBan) Then
                    Pro.SetProgressCPT("底板处理", CurrentValue)
                    CurrentValue += valuePerTime / step_

                    Dim dulijName As New List(Of String) From {
                        "柱墩",
                        "独立基础(桩承台)",
                        "条形基础(桩承台)",
                        "底板后浇带",
                        "基础梁",
                        "预制桩",
                        "冲(钻)孔灌注桩",
                        "沉管灌注桩",
                        "人工挖孔灌注桩",
                        "筏板基础",
                        "集水井",
                        "地沟"
                    }
                    Dim nsrtr_array() As String = New String() {
                        "筏板面筋",
                        "筏板底筋",
                        "中间层筋",
                        "双挑筏板负筋",
                        "单挑筏板负筋",
                        "跨板受力筋",
                        "筏板马凳筋",
                        "筏板拉筋",
                        "筏板放射筋"
                    }
                    Dim shanJname As New List(Of String) From {
                        "框架柱",
                        "墙柱",
                        "砼内墙",
                        "砼外墙"
                    }
                    Dim shanJ As New List(Of ElementId)

                    Dim jixuangbd As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, "筏板封边筋").ToList()
                    Dim gtgj As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, "通用工具").ToList()

                    shanJ.AddRange(MethodPublicClass.GetNeed(shanJname, drawingViewPlan, True))
                    Dim listNeed As New List(Of ElementId)
                    listNeed.AddRange(MethodPublicClass.GetNeed(dulijName, drawingViewPlan, True))
                    drawingViewPlan.DetailLevel = ViewDetailLevel.Medium

                    If shanJ.Count > 0 Then
                        drawingViewPlan.UnhideElements(shanJ)
                    End If
                    If listNeed.Count > 0 Then
                        drawingViewPlan.UnhideElements(listNeed)
                    End If
                    Dim zhanBan As List(Of ElementId) = GetBanJ(drawingViewPlan, nsrtr_array, True)
                    If zhanBan.Count > 0 Then
                        drawingViewPlan.UnhideElements(zhanBan)
                    End If

                End If

            End If

            tran.Commit()
        Catch ex As Exception

            tran.RollBack()
            MsgBox(ex.Message + ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Finds FamilyInstances in the generic-model category or the second category id, within 6 ft
    ''' below and above a level's elevation and unbounded in X and Y, whose "构件类型" value is in the
    ''' given array. Slab plans search at the next level up, and raft plans (isFb True) at the
    ''' view's own level. The result is Nothing when that level is missing. For example, a level at
    ''' 9.84 ft searches from 3.84 to 15.84 ft.
    ''' </summary>
    Public Function GetBanJ(ByVal drawingViewPlan As View, arrStrStrongFloor As String(), Optional isFb As Boolean = False)
        Dim tempFilter As New LogicalOrFilter(
                New ElementCategoryFilter(BuiltInCategory.OST_GenericModel),
                New ElementCategoryFilter(CType(-2001354, BuiltInCategory)))

        Dim upLevel As Level
        If isFb = True Then
            upLevel = drawingViewPlan.GenLevel
        Else
            upLevel = RevitFloorClass.GetNextFloorLevel(doc, drawingViewPlan.GenLevel, Nothing)
        End If

        Dim listDoor As List(Of ElementId) = Nothing
        If upLevel IsNot Nothing Then
            Dim downPoint As XYZ = New XYZ(Double.MinValue, Double.MinValue, upLevel.Elevation - 6)
            Dim upPoint As XYZ = New XYZ(Double.MaxValue, Double.MaxValue, upLevel.Elevation + 6)

            Dim boxOutline As Outline = New Outline(downPoint, upPoint)
            Dim boxFilter As ElementFilter = New BoundingBoxIntersectsFilter(boxOutline)


            Dim cl = New FilteredElementCollector(doc) _
                .WherePasses(boxFilter) _
                .WherePasses(tempFilter) _
                .OfClass(GetType(FamilyInstance)) _
                .Where(Function(e) arrStrStrongFloor.Contains(RevitDBOClass.GetPropertyValue(e, "构件类型", doc)))
            listDoor = cl?.Select(Function(i) i.Id).ToList()
        End If

        Return listDoor
    End Function

    ''' <summary>
    ''' The colour settings come from a stored profile if LoadSqlData returns any. Otherwise the
    ''' defaults from SetInfo are merged with the XML data. A non-empty result must contain the key
    ''' held in settingName after the call, or the lookup throws. Must run inside an open
    ''' transaction, because SetElement changes the view.
    ''' </summary>
    Public Sub SetColorStyle(drawingViewPlan As View)

        Dim picNameList As New List(Of PlotSettingFrm.PicNameClass)

        Dim clw As New CompSet
        Dim dicPic As New Dictionary(Of String, List(Of PlotSettingFrm.PicNameClass))
        Dim listName As List(Of String) = clw.SetInfo()
        clw.LoadXmlData(dicPic)


        'listname为默认的效果，源模型，picnamelist为自己选择的构建效果
        Dim listClass As List(Of PlotSettingFrm.PicNameClass) = clw.SetData(listName, dicPic)

        Dim settingName As String = ""

        Dim dicSet As Dictionary(Of String, List(Of PlotSettingFrm.PicNameClass)) = clw.LoadSqlData(settingName)
        If dicSet.Count > 0 Then
            picNameList = dicSet(settingName)
        Else
            picNameList = listClass
        End If

        MethodPublicClass.SetElement(drawingViewPlan, picNameList)

    End Sub

    ''' <summary>
    ''' Turns on every model category that the view allows to be controlled, and leaves annotation
    ''' categories untouched. doc must be passed: its default of Nothing is dereferenced at the
    ''' start of the loop.
    ''' </summary>
    Private Sub SetCategorysVisible(targetView As View, Optional visible As Boolean = True, Optional doc As Document = Nothing)
        For Each ob As Object In doc.Settings.Categories
            Dim cat As Category = ob
            If cat.CategoryType = CategoryType.Model Then
                If cat.AllowsVisibilityControl(targetView) Then
                    If Not cat.Visible(targetView) Then
                        cat.Visible(targetView) = True
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Puts the view on the sheet named like the view, using the "A1 公制" title block. The family is
    ''' loaded if that type is missing, and reloaded once if it has no types. Every Return inside
    ''' the Using disposes the uncommitted transaction, which rolls back the sheet work done so far,
    ''' including a family load.
    ''' </summary>
    Private Sub CreateViewSheet(targetView As View, isCover As Boolean)
        Dim collector = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_TitleBlocks).OfClass(GetType(FamilySymbol))
        Dim titleBlock As Element = collector.FirstOrDefault(Function(f) f.Name.Equals("A1 公制"))

        Using trans As Transaction = New Transaction(doc)

            trans.Start("create viewsheet")

            If titleBlock Is Nothing Then
                Dim faymil As Family = CreateDetailElement.GetFamily(doc, "A1 公制")

                Dim symbos As List(Of Element) = RevitVersionClass.GetFamilySymbols(faymil)
                If symbos.Count = 0 Then
                    doc.Delete(faymil.Id)
                    faymil = CreateDetailElement.GetFamily(doc, "A1 公制")
                    symbos = RevitVersionClass.GetFamilySymbols(faymil)
                End If
                titleBlock = symbos(0)
            End If

            ' Falls back to any title block type in the project. With none at all, no sheet is
            ' made.
            If titleBlock Is Nothing Then
                titleBlock = collector.FirstOrDefault()

                If titleBlock Is Nothing Then
                    Return
                End If
            End If

            Dim sheetElement As Element = (New FilteredElementCollector(doc).OfClass(GetType(ViewSheet))).FirstOrDefault(Function(s) s.Name.Equals(targetView.Name))

            If sheetElement Is Nothing Then
                sheetElement = ViewSheet.Create(doc, titleBlock.Id)

            Else
                ' An existing sheet is reused only when overwriting, after its viewports are
                ' deleted. Otherwise the existing sheet is left as it is.
                If isCover Then
                    Dim attachedViews As ICollection(Of ElementId) = CType(sheetElement, ViewSheet).GetAllViewports()
                    For Each viewId As ElementId In attachedViews
                        doc.Delete(viewId)
                    Next
                Else
                    Return
                End If
            End If

            If Not sheetElement Is Nothing Then
                sheetElement.Name = targetView.Name
                Dim attacTName As String = CreateSheet.GetMajorName(targetView, doc)
                ' The discipline name is mapped to the same number prefix Getsheet uses. A sheet
                ' number that already contains that prefix is kept, and any other number is
                ' replaced by the next free one.
                If attacTName = "结构" Then
                    attacTName = "结施"
                End If
                If attacTName = "建筑" Then
                    attacTName = "建施"
                End If
                If attacTName = "无" Then
                    attacTName = "Cx"
                End If
                If Not CType(sheetElement, ViewSheet).SheetNumber.Contains(attacTName) Then
                    CType(sheetElement, ViewSheet).SheetNumber = Getsheet(1, CreateSheet.GetMajorName(targetView, doc), doc)
                End If

                ' Regenerate is needed so that the title block on the new sheet has a bounding
                ' box. The viewport is centred on it, shifted left by a fixed 0.189 ft.
                If Viewport.CanAddViewToSheet(doc, sheetElement.Id, targetView.Id) Then

                    doc.Regenerate()
                    Dim titleBlockInstance As Element = New FilteredElementCollector(doc, sheetElement.Id).OfCategory(BuiltInCategory.OST_TitleBlocks).WhereElementIsNotElementType().FirstOrDefault()
                    Dim titleBlockBoundingBox = titleBlockInstance.BoundingBox(sheetElement)
                    Dim titleBlockCenter = (titleBlockBoundingBox.Max + titleBlockBoundingBox.Min) / 2
                    Dim newViewport As Element = Viewport.Create(doc, sheetElement.Id, targetView.Id, New XYZ(titleBlockCenter.X - 0.18864829396325458, titleBlockCenter.Y, titleBlockCenter.Z))
                    Dim vieportType As Element = (New FilteredElementCollector(doc).OfClass(GetType(ElementType))).FirstOrDefault(Function(t) CType(t, ElementType).FamilyName.Equals("视口") AndAlso t.Name.Equals("无标题"))
                    If Not vieportType Is Nothing Then
                        newViewport.ChangeTypeId(vieportType.Id)
                    End If
                End If
            End If

            trans.Commit()

        End Using
    End Sub

    ''' <summary>
    ''' Builds the next sheet number for a discipline. Every number of the form prefix-integer is
    ''' grouped by prefix, and index is added to the largest integer under the matching prefix. For
    ''' example, 结施-01, 结施-03 and 结施-x give 3 + 1, formatted by NeedZero. With no such sheets, the
    ''' count starts at 1. An unknown discipline returns an empty string.
    ''' </summary>
    Public Shared Function Getsheet(ByVal index As Integer, major As String, doc As Document) As String
        Dim getStr As String = ""
        Dim viewsheets1 As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(ViewSheet)).ToElements()
        Dim listStr As New List(Of String)
        For Each item In viewsheets1
            Dim sheet As ViewSheet = item
            listStr.Add(sheet.SheetNumber)
        Next

        Dim xxx As New Dictionary(Of String, List(Of Integer))

        For Each itm In listStr

            If Not itm.Contains("-") Then
                Continue For
            End If
            ' Only the first two parts count, so "A-1-2" is recorded as prefix A, number 1. A
            ' non-numeric second part is skipped.
            Dim strList As List(Of String) = itm.Split("-").ToList()
            If xxx.ContainsKey(strList(0)) Then
                If Not IsNumeric(strList(1)) Then
                    Continue For
                End If
                xxx(strList(0)).Add(CInt(strList(1)))
            Else
                If Not IsNumeric(strList(1)) Then
                    Continue For
                End If
                xxx.Add(strList(0), New List(Of Integer))
                xxx(strList(0)).Add(CInt(strList(1)))
            End If
        Next

        Select Case major
            Case "建筑"
                If xxx.ContainsKey("建施") Then
                    Dim maxIndex As Integer = 0
                    For Each numb In xxx("建施")
                        If numb > maxIndex Then maxIndex = numb
                    Next
                    Dim xx As Integer = maxIndex + index
                    getStr = "建施-" & CreateSheet.NeedZero(xx)
                Else
                    Dim xx As Integer = 1
                    getStr = "建施-" & CreateSheet.NeedZero(xx)
                End If
            Case "结构"
                If xxx.ContainsKey("结施") Then
                    Dim maxIndex As Integer = 0
                    For Each numb In xxx("结施")
                        If numb > maxIndex Then maxIndex = numb
                    Next
                    Dim xx As Integer = maxIndex + index
                    getStr = "结施-" & CreateSheet.NeedZero(xx)
                Else
                    Dim xx As Integer = 1
                    getStr = "结施-" & CreateSheet.NeedZero(xx)
                End If
            Case "无"
                If xxx.ContainsKey("Cx") Then
                    Dim maxIndex As Integer = 0
                    For Each numb In xxx("Cx")
                        If numb > maxIndex Then maxIndex = numb
                    Next
                    Dim xx As Integer = maxIndex + index
                    getStr = "Cx-" & CreateSheet.NeedZero(xx)
                Else
                    Dim xx As Integer = 1
                    getStr = "Cx-" & CreateSheet.NeedZero(xx)
                End If
        End Select
        Return getStr
    End Function


    ''' <summary>
    ''' Operation 0 sends the selected display style for the root of the focused node. Nothing is
    ''' raised before the handler exists or when no node is focused.
    ''' </summary>
    Private Sub PicStyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PicStyle.SelectedIndexChanged
        Dim gett As String = PicStyle.Text

        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        If m_Handler Is Nothing Then Return
        m_Handler.excute = 0
        Dim treeList = DrawingS.FocusedNode
        If treeList Is Nothing Then Return
        If treeList.Level = 0 Then
            m_Handler.GetView = treeList.GetDisplayText(0)
        Else
            m_Handler.GetView = treeList.ParentNode.GetDisplayText(0)
        End If

        m_Handler.typeName = gett
        Try
            m_ExEvent.Raise()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Operation 2 sends the chosen room-tag option for the focused drawing.
    ''' </summary>
    Private Sub RoomTagCom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RoomTagCom.SelectedIndexChanged
        Dim gett As String = Me.RoomTagCom.SelectedItem.ToString()

        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        If m_Handler Is Nothing Then Return
        m_Handler.excute = 2
        Dim treeList = DrawingS.FocusedNode
        If treeList Is Nothing Then Return
        If treeList.Level = 0 Then
            m_Handler.GetView = treeList.GetDisplayText(0)
        Else
            m_Handler.GetView = treeList.ParentNode.GetDisplayText(0)
        End If

        m_Handler.typeName = gett
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Operation 3 sends the check state as the text "True" or "False". Here the focused node is
    ''' used without a null check.
    ''' </summary>
    Private Sub DoorWin_CheckedChanged(sender As Object, e As EventArgs) Handles DoorWin.CheckedChanged
        Dim gett As String = Me.DoorWin.Checked.ToString()

        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        If m_Handler Is Nothing Then Return
        m_Handler.excute = 3
        Dim treeList = DrawingS.FocusedNode
        If treeList.Level = 0 Then
            m_Handler.GetView = treeList.GetDisplayText(0)
        Else
            m_Handler.GetView = treeList.ParentNode.GetDisplayText(0)
        End If

        m_Handler.typeName = gett
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' Operation 4 sends the chosen scale text for the focused drawing.
    ''' </summary>
    Private Sub ScaleV_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ScaleV.SelectedIndexChanged
        Dim gett As String = Me.ScaleV.Text

        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        If m_Handler Is Nothing Then Return
        m_Handler.excute = 4
        Dim treeList = DrawingS.FocusedNode
        If treeList Is Nothing Then Return
        If treeList.Level = 0 Then
            m_Handler.GetView = treeList.GetDisplayText(0)
        Else
            m_Handler.GetView = treeList.ParentNode.GetDisplayText(0)
        End If

        m_Handler.typeName = gett
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' Focus changes only request a preview (operation 5) while the preview pane is open. whichView
    ''' is refreshed on the handler first.
    ''' </summary>
    Private Sub DrawingS_AfterFocusNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles DrawingS.AfterFocusNode
        If PreviewBtn.Tag = "in" Then

            Return

        End If
        Dim getViewName As String = ""

        If e.Node.Level = 0 Then
            getViewName = e.Node.GetDisplayText(0)
        Else
            getViewName = e.Node.ParentNode.GetDisplayText(0)
        End If

        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        m_Handler.excute = 5
        m_Handler.GetView = getViewName
        m_Handler.whichView = whichView
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' Operation 7 is raised on close unless loading aborted or OK was pressed.
    ''' </summary>
    Private Sub CloseClick()
        If Not isNeedDeL Then Return
        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        m_Handler.excute = 7
        m_ExEvent.Raise()
    End Sub
    Public listSeletcNode As New List(Of String)
    ''' <summary>
    ''' Collects the checked root names. Checked child nodes are ignored, and listSeletcNode is not
    ''' emptied first, so names from earlier clicks remain.
    ''' </summary>
    Private Sub Btn_ok_Click(sender As Object, e As EventArgs) Handles Btn_ok.Click

        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        For Each tre In DrawingS.GetAllCheckedNodes()
            If tre.Level = 1 Then
                Continue For
            End If
            listSeletcNode.Add(tre.GetDisplayText(0))
        Next
        If listSeletcNode.Count = 0 Then
            MsgBox("未勾选视图", MsgBoxStyle.Information, "提示")
            Return
        End If
        isNeedDeL = False

        ' CreateList now refers to the same list object, so EventWork clearing it also empties
        ' listSeletcNode.
        CreateList = listSeletcNode

        ' Because CreateList equals the selection, this is DrawingList minus the checked names.
        ' For example, produced {A, B} and checked {B, C} gives {A} to delete.
        Dim delList = DrawingList.Union(CreateList).Except(listSeletcNode).ToList()

        m_Handler.excute = 8
        m_Handler.isDel = delList
        m_ExEvent.Raise()

    End Sub


    ''' <summary>
    ''' Accepts only positive integers without a leading zero. Anything else, including empty text,
    ''' resets ScaleCob to 2100 and ScaleV to 100. The reset re-fires this handler with a valid
    ''' value, so it does not loop.
    ''' </summary>
    Private Sub ScaleCob_TextChanged(sender As Object, e As EventArgs)
        Dim tmp As System.Windows.Forms.ComboBox = CType(sender, System.Windows.Forms.ComboBox)

        If Not Regex.Match(tmp.Text, "^[1-9]\d*$").Success Then
            If tmp.Name = "ScaleCob" Then
                tmp.Text = 2100
            Else
                tmp.Text = 100
            End If
            MsgBox("请输入正整数", MsgBoxStyle.Information, "提示")
            Return
        End If
    End Sub

    ''' <summary>
    ''' Operation 9 tells the handler to re-apply the foundation tag style chosen in ComboBox1 to
    ''' the focused drawing.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

        If m_Handler Is Nothing Then Return
        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)

        m_Handler.excute = 9


        Dim treeList = DrawingS.FocusedNode
        If treeList.Level = 0 Then
            m_Handler.GetView = treeList.GetDisplayText(0)
        Else
            m_Handler.GetView = treeList.ParentNode.GetDisplayText(0)
        End If

        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Despite its name, this handles SelectedIndexChanged: operation 1 sends the ScaleCob text for
    ''' the focused drawing.
    ''' </summary>
    Private Sub ScaleCob_LostFocus(sender As Object, e As EventArgs) Handles ScaleCob.SelectedIndexChanged
        If DrawingS.FocusedNode Is Nothing Then Return

        Dim gett As String = Me.ScaleCob.Text

        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        If m_Handler Is Nothing Then Return
        m_Handler.excute = 1
        Dim treeList = DrawingS.FocusedNode
        If treeList.Level = 0 Then
            m_Handler.GetView = treeList.GetDisplayText(0)
        Else
            m_Handler.GetView = treeList.ParentNode.GetDisplayText(0)
        End If

        m_Handler.typeName = gett
        Try
            m_ExEvent.Raise()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Checks only the root drawing nodes. Component-type children keep their current state.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles QXBtn.Click
        For Each item As TreeListNode In DrawingS.GetNodeList()
            If item.Level <> 0 Then
                Continue For
            Else
                item.Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecks only the root drawing nodes, leaving the children as they are.
    ''' </summary>
    Private Sub QbxBtn_Click(sender As Object, e As EventArgs) Handles QbxBtn.Click
        For Each item As TreeListNode In DrawingS.GetNodeList()
            If item.Level <> 0 Then
                Continue For
            Else
                item.Checked = False
            End If
        Next
    End Sub
End Class
