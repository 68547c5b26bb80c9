' Drives a Revit dockable pane that shows the rebar-calculation properties of the selected
' elements. GetPickElemProperty is the entry point: it reads the selection, filters it with
' ExcludeInvalidIds, turns each id into a CalBase, checks the class name and floor data, and then
' calls init. init builds a borderless WinForms form, has LoadIns_cpt_item_rabar_property fill it
' with an InstanceProperControl grouped by element name, and hosts it in WindowsFormsHost1. InsElm
' and InsElmList keep the shown elements between calls, so a repeated selection can skip the
' rebuild.
Imports System.Linq

Imports System.Windows.Forms.Control

Imports System.Windows.Controls

Imports System.Windows.Controls.Grid
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Partial Public Class PropertyWpfForm
    Implements IDockablePaneProvider

    ''' <summary>
    ''' Current element, which LoadIns_cpt_item_rabar_property reads, so it must be set before init
    ''' runs.
    ''' </summary>
    Public InsElm As RebarEngine.Calculate.CalBase = Nothing
    ''' <summary>
    ''' Elements currently shown; GetPickElemProperty compares a new selection against their Ids to
    ''' decide whether to rebuild.
    ''' </summary>
    Public InsElmList As List(Of RebarEngine.Calculate.CalBase) = Nothing
    ''' <summary>
    ''' 此函数为IDockablePaneProvider接口的实现函数，在此窗体中添加控件
    ''' </summary>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Sub SetupDockablePane(data As DockablePaneProviderData) Implements IDockablePaneProvider.SetupDockablePane
        ' Registers this WPF window itself as the pane content and docks it as a tab behind
        ' Revit's Properties palette when it is first shown.
        data.FrameworkElement = Me
        Dim WinShowData As DockablePaneProviderData = New DockablePaneProviderData
        data.InitialState = New DockablePaneState()
        data.InitialState.DockPosition = DockPosition.Tabbed
        data.InitialState.TabBehind = DockablePanes.BuiltInDockablePanes.PropertiesPalette
    End Sub

    ''' <summary>
    ''' Keeps, in the original order, only ids that still resolve to an element in doc and that
    ''' IsGJElement accepts; an empty input gives an empty list.
    ''' </summary>
    Private Shared Function ExcludeInvalidIds(doc As Document, elemIds As List(Of ElementId)) As List(Of ElementId)
        Dim filteredIds As List(Of ElementId) = New List(Of ElementId)()

        For Each id As ElementId In elemIds
            Dim elem As Element = doc.GetElement(id)

            If elem Is Nothing Then
                Continue For
            End If

            If Not RebarFunc.FilterElementClass.IsGJElement(elem) Then
                Continue For
            End If

            filteredIds.Add(id)
        Next

        Return filteredIds
    End Function


    Public Shared Sub GetPickElemProperty(app As UIApplication, doc As Document, dialog1 As PropertyWpfForm)
        ' Looks up the pane registered under this fixed id; the work below runs only while it is
        ' visible, otherwise the hosted control is torn down.
        Dim api1 As New DockablePaneId(New System.Guid("df158f48-c2e8-4b2f-9b3d-8ff93f6846db"))
        Dim pp As DockablePane = app.GetDockablePane(api1)
        If dialog1 IsNot Nothing AndAlso pp IsNot Nothing AndAlso pp.IsShown Then
            '判断是否更新构建属性表
            If RebarFunc.RebarDbClass.IsUpdatGirderProper AndAlso dialog1.InsElm IsNot Nothing Then
                ' A pending update flag drops the current elements and is then reset, so it affects
                ' a single refresh.
                dialog1.InsElm = Nothing
                dialog1.InsElmList = Nothing
                RebarFunc.RebarDbClass.IsUpdatGirderProper = False
            End If

            Dim elemIds As List(Of ElementId) = app.ActiveUIDocument.Selection.GetElementIds.ToList
            ' An empty selection clears the panel and shows a prompt, whereas a selection whose
            ' ids are all filtered out below leaves the current display untouched.
            If elemIds.Count = 0 Then
                dialog1.WindowsFormsHost1.Child = Nothing
                dialog1.InsElm = Nothing
                dialog1.InsElmList = Nothing
                dialog1.labTxt.Text = "未选择构件！"
                Exit Sub
            End If

            elemIds = ExcludeInvalidIds(doc, elemIds)

            If elemIds.Count = 0 Then
                Exit Sub
            End If

            ' Counts selected ids already present in InsElmList and skips the rebuild if all are.
            ' Example: shown ids 10, 11, 12 with selection 11, 12 give sameCount 2 = Count, so the
            ' panel stays; selection 12, 13 gives 1, so it is rebuilt.
            Dim sameCount As Integer = 0
            If dialog1.InsElmList IsNot Nothing Then
                Dim insIds As List(Of Integer) = New List(Of Integer)
                For Each calBase As RebarEngine.Calculate.CalBase In dialog1.InsElmList
                    insIds.Add(calBase.Id)
                Next
                For Each id As ElementId In elemIds
                    If insIds.Contains(id.IntegerValue) Then
                        sameCount += 1
                    End If
                Next
                If elemIds.Count = sameCount Then
                    Exit Sub
                End If
            End If

            Dim tempElmList As List(Of RebarEngine.Calculate.CalBase) = New List(Of RebarEngine.Calculate.CalBase)
            For Each pId As ElementId In elemIds

                ' Ids for which CreateCalBase2 returns Nothing are skipped; if none remain,
                ' nothing changes.
                Dim cpt As RebarEngine.Calculate.CalBase = RebarEngine.PubModule.CalDoc.CreateCalBase2(pId.IntegerValue)
                If cpt Is Nothing Then
                    Continue For
                Else
                    tempElmList.Add(cpt)
                End If
            Next
            If tempElmList.Count = 0 Then
                Exit Sub
            End If
            ' Stored before the checks below, so the list stays set even when one of them exits
            ' early.
            dialog1.InsElmList = tempElmList
            For Each insElm As RebarEngine.Calculate.CalBase In tempElmList
                ' A negative TypeId stops the whole refresh without building the control.
                If insElm.TypeId < 0 Then
                    Exit Sub
                End If

                Try
                    ' An element with no ClassName has not been laid out by the rebar algorithm,
                    ' so the panel is cleared and the element's name is shown in the message.
                    If insElm.ClassName = "" Then
                        dialog1.WindowsFormsHost1.Child = Nothing
                        dialog1.InsElm = Nothing
                        dialog1.InsElmList = Nothing
                        dialog1.labTxt.Text = insElm.Name + "该构件属性需要根据I层钢筋算法插件进行布置后才能显示内容"
                        Exit Sub
                    Else
                        ' The class must be registered in the component-type configuration;
                        ' otherwise the panel is cleared but InsElmList keeps the new list, so
                        ' reselecting the same elements exits early at the comparison above.
                        Dim compentTypeDic As Dictionary(Of String, RebarEngine.Data.CompentTypeAttributeConfig) = RebarEngine.XmlRebarData.loadCompentTypeAttributeConfig
                        If Not compentTypeDic.ContainsKey(insElm.ClassName) Then
                            dialog1.labTxt.Text = "类型构件属性需要在计算选项中添加构件类型后才可进行查看和输入！"
                            dialog1.WindowsFormsHost1.Child = Nothing
                            dialog1.InsElm = Nothing
                            Exit Sub
                        End If
                    End If
                    dialog1.InsElm = insElm
                    '层高检查以及赋值
                    Dim floorNumCol As Collection = RevitLib.RevitDBOClass.Get_Revit_AllFloorNumber(doc)
                    '使用层高选择界面以及检查项目信息中的层高有效性
                    If floorNumCol Is Nothing OrElse floorNumCol.Count = 0 Then
                        dialog1.WindowsFormsHost1.Child = Nothing
                        MsgBox("项目信息层高定义不完整", 0, "提示！")
                        If Not NewUserControlProject.PromptWindow.FloorTips(doc, "") Then
                            dialog1.InsElmList = tempElmList
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception
                    dialog1.InsElm = insElm
                End Try
            Next
            ' Builds the panel from InsElmList; a False result leaves the hosted child unchanged.
            If Not dialog1.init() Then

            End If
        ElseIf dialog1 IsNot Nothing AndAlso pp.IsShown = False Then
            '关闭窗体时，将控件清除，避免重新建云时报错
            dialog1.WindowsFormsHost1.Child = Nothing
            dialog1.labTxt.Text = ""
            dialog1.InsElm = Nothing
            dialog1.InsElmList = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Clears cached property data for the document, then creates a 980×592 form, fills it and
    ''' embeds it. TopLevel must be False before a Form can be hosted as a child control. Returns
    ''' False without replacing the current child when loading fails.
    ''' </summary>
    Public Function init() As Boolean

        Call RebarFunc.RebarDbClass.ClearMemoryProper(RebarFunc.PubModule.m_doc)
        Dim newForm As System.Windows.Forms.Form = New System.Windows.Forms.Form
        newForm.Width = 980
        newForm.Height = 592
        newForm.Dock = System.Windows.Forms.DockStyle.Fill
        If Not LoadIns_cpt_item_rabar_property(newForm) Then
            Return False
        End If
        newForm.TopLevel = False
        newForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.WindowsFormsHost1.Child = newForm
        Return True
    End Function
    Private Function LoadIns_cpt_item_rabar_property(form As System.Windows.Forms.Form) As Boolean
        ' An empty ClassName on InsElm aborts loading.
        If InsElm.ClassName = "" Then
            Return False
        End If
        Dim resultDic As Dictionary(Of String, List(Of RebarEngine.Calculate.CalBase)) = New Dictionary(Of String, List(Of RebarEngine.Calculate.CalBase))
        Dim leftList As List(Of RebarEngine.Calculate.CalBase) = New List(Of RebarEngine.Calculate.CalBase)()
        leftList = InsElmList


        ' Groups InsElmList by Name in first-seen order; leftList shrinks as each name is
        ' consumed, so later passes scan fewer items.
        For Each pElm As RebarEngine.Calculate.CalBase In InsElmList

            Dim pName As String = pElm.Name

            If resultDic.ContainsKey(pName) Then
                Continue For
            End If

            Dim tempList As List(Of RebarEngine.Calculate.CalBase) = New List(Of RebarEngine.Calculate.CalBase)

            For Each item As RebarEngine.Calculate.CalBase In leftList
                Dim qName As String = item.Name
                If pName = qName Then
                    tempList.Add(item)
                End If
            Next

            If tempList.Count = 0 Then
                Continue For
            End If

            ' Except returns a new list, so this removal does not change InsElmList itself.
            leftList = leftList.Except(tempList).ToList


            Dim pKey As String = ""
            ' Example: three elements named KL1 and one named L2 give the keys "KL1相同类型构件（3）" and
            ' "L2".
            If tempList.Count > 1 Then
                pKey = pName & "相同类型构件（" & tempList.Count & "）"
            Else
                pKey = pName
            End If


            If Not resultDic.ContainsKey(pKey) Then
                resultDic.Add(pKey, tempList)
            Else
                resultDic(pKey).AddRange(tempList)
            End If

        Next

        ' With two or more groups, a total entry holding every element is added, e.g. "合计（4）" for
        ' the four elements above; a single group gets no total.
        If resultDic.Count > 1 Then
            resultDic.Add("合计（" + InsElmList.Count.ToString + "）", InsElmList)
        End If


        ' The control fills the form and receives the grouped dictionary, keyed by display label.
        Dim instanceProperControl As RebarUseControl.InstanceProperControl = New RebarUseControl.InstanceProperControl()
        instanceProperControl.Dock = System.Windows.Forms.DockStyle.Fill
        form.Controls.Add(instanceProperControl)
        instanceProperControl.LoadAllControl(resultDic)
        instanceProperControl.Show()

        Return True
    End Function


End Class
