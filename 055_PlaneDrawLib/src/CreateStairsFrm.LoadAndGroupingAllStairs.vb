' Loads every Revit stair on every level, groups stairs lying near each other into staircase
' groups, and shows each group's views in a checkable tree, each view carrying a fixed set of
' category children. The load handler runs these steps in order: collect levels, gather and sort
' stairs, group them, fill the tree, then create the external event. The OK button and the
' child-node checks never change the model directly. They set fields on the shared handler (an
' excute code, view, type name, hide flag) and raise the external event, so Revit runs the work
' inside its own API context.
Imports System.Reflection.Emit
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CADIntoLibIxreVik
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList.Nodes
Imports Newtonsoft.Json.Linq
Imports NPOI
Imports PlaneDrawLib.HCClass
Imports PlaneDrawLib.SectionClass
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports UserControlProjectLorleRel

Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 属性当前值
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CurrentValue As Double
        Get
            Return _currentValue
        End Get
        Set(ByVal value As Double)
            ' CInt rounds to the nearest integer, with halves going to even, so setting 3.7 stores
            ' 4 and setting 2.5 stores 2; the getter returns only that rounded value.
            _currentValue = CInt(value)
        End Set
    End Property

    Private Sub SelectLM_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.SplitContainer2.Panel1Collapsed = True

        ' This must come before grouping, because the grouping functions measure each stair's
        ' bounding box in doc.ActiveView.
        uiDoc.ActiveView = GetViewPlane(doc)

        Me.floorList = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Levels).WhereElementIsNotElementType.ToElements.ToList
        ' GetAllStairs casts each level element to Level, so floorList must hold only levels,
        ' which the category filter above ensures.
        Dim templist As List(Of Element) = GetAllStairs(doc, floorList)

        ''2601替换楼层高度
        Dim LevelList As List(Of Double) = floorList.Select(Function(x) CType(x, Level).Elevation).ToList.OrderBy(Function(d) d).Select(Function(r) r).ToList

        ''通り芯に当たる階段情報をまとめる
        StairCasesList = GroupingAllStairs(doc, LevelList, templist)

        ' The Return skips the tree and external-event setup, so m_Handler and m_ExEvent stay
        ' unset when no stairs exist.
        If StairCasesList.Count = 0 Then

            MsgBox("未找到楼梯！", MsgBoxStyle.Information, "提示")

            Me.Close()
            Return

        End If

        NewUserControlProjectLorleRel.DevOperatingClass.SetTreeListAppearance(DrawingS)

        Dim SelectDrawings As New List(Of TreeListNode)
        Dim levelcount As Integer = StairCasesList.Count
        ' Each group adds one top-level node per DirectionDic entry; for example, group 2 with 3
        ' entries adds "楼梯剖图2 1-1", "楼梯剖图2 2-2" and "楼梯剖图2 3-3". A group with an empty
        ' DirectionDic adds no node and never gets its Name set.
        For i As Integer = 1 To levelcount
            Dim viewcount As Integer = StairCasesList(i - 1).DirectionDic.Count
            For j As Integer = 1 To viewcount
                SelectDrawings.Add(DrawingS.AppendNode(New Object() {"楼梯剖图" & i & " " & j & "-" & j}, -1))
                StairCasesList(i - 1).Name = "楼梯剖图" & i
            Next
        Next

        For Each node As TreeListNode In SelectDrawings
            ' Adding these children makes them the level-1 nodes whose check changes
            ' DrawingS_AfterCheckNode turns into hide or show requests.
            AddNode(node)
        Next

        DrawingS.CheckAll()

        Me.Width = 282

        PicStyle.SelectedIndex = 1


        '创建事件实例与外部事件
        m_Handler = New LogoEventHandlerStairsProlife
        ' Passing the form itself as dataClass lets the handler read the form's state, such as
        ' isCover and CreateList, when the event runs.
        m_Handler.uidoc = uiDoc
        m_Handler.dataClass = Me

        '创建外部事件
        m_ExEvent = Autodesk.Revit.UI.ExternalEvent.Create(m_Handler)

    End Sub

    Private Sub AddNode(ByVal node As TreeListNode)
        ' The text of each child node is sent as typeName when that node is checked or unchecked,
        ' so these 20 strings are what the handler receives.
        Dim NameList As String() = {"框架柱", "框架梁", "次梁", "独立梁", "连梁", "楼梯梁", "楼板", "楼梯", "砌体墙", "砼墙", "栏板", "栏杆", "门", "窗", "洞", "房间", "腰线", "挑檐天沟", "空调板", "雨篷"}
        Dim Count As Integer = NameList.Count - 1
        For t As Integer = 0 To Count
            Dim CHNode As TreeListNode = DrawingS.AppendNode(New Object() {NameList(t)}, node)
        Next
    End Sub

    ''' <summary>
    ''' 获取所有的楼梯
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetAllStairs(ByVal doc As Document, ByVal floorList As List(Of Element)) As List(Of Element)

        Dim templist As List(Of Element) = New List(Of Element)
        For Each floor As Level In floorList
            Dim tempstairList As List(Of Element) = CType(GetRevitElementClass.GetElementByClassName(doc, "楼梯", floor), List(Of Element))
            templist.AddRange(tempstairList)
        Next

        ' The later OrderBy becomes the main key and LINQ's OrderBy is stable, so stairs are
        ' sorted by BaseElevation with element id breaking ties; for example, two stairs at
        ' elevation 0 with ids 200 and 150 come out as 150, then 200.
        Dim finalList As List(Of Element) = templist.Where(Function(x)
                                                               Return TypeOf (x) Is Stairs
                                                           End Function).OrderBy(Function(d) d.Id.IntegerValue).OrderBy(Function(x) CType(x, Stairs).BaseElevation).ToList

        Return finalList

    End Function

    ''' <summary>
    ''' 通過楼梯來予創建用するstairCasesのstructureを創建する（階段や，路線，開始Box,終了Box,LevelList　,propertyを中心に）
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="tempDic"></param>
    ''' <returns></returns>
    Public Shared Function GroupingAllStairs(ByVal doc As Document, ByVal LevelList As List(Of Double), ByVal tempDic As List(Of Element), Optional ByVal NeedLandingAndBoard As Boolean = False) As List(Of Staircases)
        ' Grouping is first-fit and depends on input order: each stair is tested against the
        ' groups in the order they were created and joins the first group whose Box meets the
        ' stair's enlarged box. Every new group gets the same LevelList instance.
        Dim StaircasesList As List(Of Staircases) = New List(Of Staircases)
        For Each tempStair As Element In tempDic
            If TypeOf tempStair Is Stairs Then
                Dim stair As Stairs = tempStair
                Dim iscreate As Boolean = False
                For Each astaircase As Staircases In StaircasesList

                    ' 1000 / 304.8 is 1000 mm expressed in feet, Revit's internal unit; the box is
                    ' measured in the document's active view.
                    Dim expanBox As BoundingBoxXYZ = ZoomBox(stair.BoundingBox(doc.ActiveView), 1000 / 304.8)

                    If RevitClass.IsTwoBoundingBoxIntersect(astaircase.Box, expanBox) Then  '２つBoxが交わるの時、同じ楼梯とみなす

                        '新しいViewに当たる部材を追加する。
                        astaircase.AddStairs(doc, stair, NeedLandingAndBoard)
                        iscreate = True
                        Exit For

                    End If
                Next

                '既存のBooxと交わりがない場合、新しい楼梯としてまとめる
                If iscreate = False Then
                    ' No earlier group was near this stair, so it starts a new group; a stair that
                    ' matches no group always makes one.
                    Dim newStair As Staircases = New Staircases(doc, stair, NeedLandingAndBoard)
                    newStair.LevelList = LevelList
                    StaircasesList.Add(newStair)

                End If
            End If

        Next

        Return StaircasesList
    End Function

    ''' <summary>
    ''' 楼梯の始めと終わりのみを考慮する　
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="templist"></param>
    ''' <returns></returns>
    Public Shared Function GroupingAllStairs(ByVal doc As Document, ByVal templist As List(Of Element)) As List(Of Staircases)
        ' Unlike the overload above, this one filters and sorts its input itself, always passes
        ' True for landings and boards, and leaves LevelList unset.
        Dim StaircasesList As List(Of Staircases) = New List(Of Staircases)
        templist = templist.Where(Function(x)
                                      Return TypeOf (x) Is Stairs
                                  End Function).OrderBy(Function(d) d.Id.IntegerValue).OrderBy(Function(x) CType(x, Stairs).BaseElevation).ToList

        For Each tempStair As Element In templist
            If TypeOf tempStair Is Stairs Then
                Dim stair As Stairs = tempStair
                Dim iscreate As Boolean = False
                For Each astaircase As Staircases In StaircasesList

                    Dim expanBox As BoundingBoxXYZ = ZoomBox(stair.BoundingBox(doc.ActiveView), 1000 / 304.8)

                    If RevitClass.IsTwoBoundingBoxIntersect(astaircase.Box, expanBox) Then  '２つBoxが交わるの時、同じ楼梯とみなす

                        '新しいViewに当たる部材を追加する。
                        astaircase.AddStairs(doc, stair, True)
                        iscreate = True
                        Exit For

                    End If
                Next

                '既存のBooxと交わりがない場合、新しい楼梯としてまとめる
                If iscreate = False Then
                    Dim newStair As Staircases = New Staircases(doc, stair, True)
                    StaircasesList.Add(newStair)

                End If
            End If

        Next


        Return StaircasesList
    End Function

    ''' <summary>
    ''' 全ての階段を同じstaircasesクラスに含める
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="templist"></param>
    ''' <returns></returns>
    Public Shared Function GroupingAllStairsToOneBox(ByVal doc As Document, ByVal templist As List(Of Element)) As Staircases
        ' The first stair starts the only group and every later stair is appended to it whatever
        ' its position; with no stairs in the list, Nothing is returned.
        Dim StaircasesList As List(Of Staircases) = New List(Of Staircases)

        templist = templist.Where(Function(x)
                                      Return TypeOf (x) Is Stairs
                                  End Function).OrderBy(Function(d) d.Id.IntegerValue).OrderBy(Function(x) CType(x, Stairs).BaseElevation).ToList

        Dim iscreate As Boolean = False
        Dim laststairCase As Staircases = Nothing
        For Each tempStair As Element In templist

            If TypeOf tempStair Is Stairs Then
                Dim stair As Stairs = tempStair

                If iscreate = False Then

                    Dim newStair As Staircases = New Staircases(doc, stair, True)
                    StaircasesList.Add(newStair)

                    iscreate = True
                    laststairCase = newStair

                Else
                    Dim expanBox As BoundingBoxXYZ = ZoomBox(stair.BoundingBox(doc.ActiveView), 1000 / 304.8)

                    laststairCase.AddStairs(doc, stair, True)

                End If

            End If

        Next

        Return laststairCase

    End Function

    Private Sub Btn_ok_Click(sender As Object, e As EventArgs) Handles Btn_ok.Click
        Try

            Dim selectitm As List(Of String) = New List(Of String)

            ' These two flags are stored on the form before the event is raised, so the handler
            ' can read them from dataClass.
            isCover = iSCoverB.Checked
            isCreate = iSCreateB.Checked

            Dim handle = Autodesk.Windows.ComponentManager.ApplicationWindow
            SetActiveWindow(handle)

            For Each node As TreeListNode In Me.DrawingS.GetAllCheckedNodes
                If node.Level = 0 Then

                    ' Only top-level view nodes are collected, each given the "临时" suffix so it
                    ' matches drawing names in DrawingList.
                    selectitm.Add(node.GetDisplayText(0) & "临时")

                End If
            Next

            If selectitm.Count = 0 Then
                MsgBox("未勾选视图", MsgBoxStyle.Information, "提示")
                Return
            End If

            ' When not covering, each DrawingList entry lacking "临时" gets the suffix in place, and
            ' the change stays in DrawingList. The Except below then drops views that already
            ' exist; for example, "楼梯剖图1 1-1" becomes "楼梯剖图1 1-1临时" and that selection is skipped.
            If isCover = False Then
                For i As Integer = 0 To DrawingList.Count - 1
                    If DrawingList(i).Contains("临时") = False Then
                        DrawingList(i) = DrawingList(i) & "临时"
                    End If
                Next
            End If

            ' Except also removes duplicate selections.
            CreateList = selectitm.Except(DrawingList).ToList


            ' Code 5 with OkClick set asks the handler to create the drawings in CreateList; Raise
            ' only queues the request until Revit runs it.
            m_Handler.excute = 5
            m_Handler.OkClick = True
            m_ExEvent.Raise()
        Catch ex As Exception
            ' Any exception here is shown to the user, and the external event is not raised.
            MsgBox(ex.Message, , "提示")
        End Try

    End Sub


    Private Sub DrawingS_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles DrawingS.AfterCheckNode

        Dim handle = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(handle)

        ' Both branches do the same steps and differ only in ishide: unchecking a category child
        ' hides that category in the view, and checking it shows it again.
        If e.Node.Level = 1 And e.Node.Checked = False Then

            Dim typename As String = e.Node.GetDisplayText(0)
            Dim needviewname As String = e.Node.ParentNode.GetDisplayText(0)
            Dim needview As Autodesk.Revit.DB.View = Nothing
            ' The code relies on getNeedview to set needview; when the plain name finds nothing,
            ' the name with the "临时" suffix is tried next.
            getNeedview(needviewname, needview, doc)


            If needview Is Nothing Then
                needviewname = e.Node.ParentNode.GetDisplayText(0) & "临时"
                getNeedview(needviewname, needview, doc)
            End If

            ' If no view matches either name, no event is raised.
            If needview Is Nothing Then
                Return
            End If

            m_Handler.typeName = typename
            m_Handler.needview = needview
            m_Handler.ishide = True
            ' Code 6 tells the handler to apply ishide for typeName in needview.
            m_Handler.excute = 6
            m_ExEvent.Raise()

        ElseIf e.Node.Level = 1 And e.Node.Checked = True Then

            Dim typename As String = e.Node.GetDisplayText(0)
            Dim needviewname As String = e.Node.ParentNode.GetDisplayText(0)
            Dim needview As Autodesk.Revit.DB.View = Nothing
            getNeedview(needviewname, needview, doc)


            If needview Is Nothing Then
                needviewname = e.Node.ParentNode.GetDisplayText(0) & "临时"
                getNeedview(needviewname, needview, doc)
            End If

            If needview Is Nothing Then
                Return
            End If

            m_Handler.typeName = typename
            m_Handler.needview = needview
            m_Handler.ishide = False
            m_Handler.excute = 6
            m_ExEvent.Raise()
        End If


    End Sub

End Class
