' Runs a whole-project quantity calculation as a Revit external command. Execute passes the lock
' checks, stores the document and application in PubModule globals, and initializes data and
' conditions through Init. Inside transaction groups it then splits floors, runs the model check
' when needed, creates the calculation 3D view and records sketch profile ids for stairs and
' ramps. Finally it maps elements to stages and opens the calculation dialog modally; later steps
' read globals that earlier steps set.
#Region "Namespaces"
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.构件偏差
Imports System.Windows.Interop
Imports BaseControlLib.Progress
Imports ElevationLib
Imports CPTCalc.ModelCheck
Imports CPTCalc.CheckStandard
Imports ComponentLib
Imports SqlDB
#End Region

<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class ProjectCalc
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        BaseGraphy.InitAreaNum()
        ' A failed check ends the command before the document globals are set.
        If LockClass.WELSAVIOLockClass.CheckDog() = False Then
            Return Autodesk.Revit.UI.Result.Failed
        End If
        FuncIxreVik.LogTextClass.WriteLogText("提量开始")

        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document

        RevitLib.RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)

        ' Later steps read these module globals rather than parameters; for example,
        ' GetStageElement is called with m_doc, so these must be set first.
        m_doc = doc
        m_app = app
        m_commandData = commandData
        m_uiApp = commandData.Application

        ' Result 1 runs the full version and 2 or 4 run as a study version; 3 or any other value
        ' fails the command.
        Dim CheckResult As Integer = LockClass.WELSAVIOLockClass.CaclTJCheckDog()
        If CheckResult = 1 Then
            IsStudyVersion = False
        ElseIf CheckResult = 2 OrElse CheckResult = 4 Then
            IsStudyVersion = True
        ElseIf CheckResult = 3 Then
            Return Autodesk.Revit.UI.Result.Failed
        Else
            Return Autodesk.Revit.UI.Result.Failed
        End If

        ' Once the user ticks the dialog's checkbox, this module-level flag stays True, so later
        ' runs in the same Revit session skip the notice.
        If isNotShowStudyMSG = False Then
            If IsStudyVersion = True Then
                Dim studyFrm As New OverTimeTipWPF4()
                studyFrm.ShowDialog()
                isNotShowStudyMSG = studyFrm.cbIsShow.IsChecked.Value
            End If
        End If

        Dim calcInit As New Init()

        '1.初始化数据
        calcInit.InitData(doc)

        '2.初始化土建构件外墙体的外边线
        calcInit.InitOutWallLineData(doc)

        '3.判断是否存在楼层
        If Elevation.IsExistFloor(doc, listProjectLevel) = False Then
            Dim promptObj As New Prompt()
            Dim isContinue As Boolean = promptObj.ShowUnDiviseFloorMessage()
            If isContinue = False Then
                Return Autodesk.Revit.UI.Result.Failed
            End If
        End If
        '4.初始化计算条件
        calcInit.InitCondition(doc)  '初始化计算条件
        IsSingleComponentCalc = False
        IsSomeComponentCalc = False
        ' Assimilate merges every transaction committed inside the group into one undo entry, so
        ' floor splitting and the setup that follows each appear as a single step in Revit's undo
        ' list.
        Using tg As New TransactionGroup(doc, "工程量计算")
            tg.Start()
            UnJoinElems.SplitFloor(doc)
            tg.Assimilate()
        End Using
        Using tg As New TransactionGroup(doc, "工程量计算")
            tg.Start()
            ' The model check runs when none has been done yet, or when one was done and the model
            ' changed since. Save failures are swallowed so the calculation still proceeds.
            If SingleCalcResultModule.IsModelChecked = True Then
                If SingleCalcResultModule.IsProjectModelModified = True Then
                    UnJoinElems.GetModelCheckProgress(doc)
                    Try
                        doc.Save()
                    Catch ex As Exception
                    End Try
                End If
            Else
                UnJoinElems.GetModelCheckProgress(doc)
                Try
                    doc.Save()
                Catch ex As Exception
                End Try
            End If
            GetViewParam(doc)

            GetSketchStairsProfileIDs(doc)
            GetSketchRampsProfileIDs(doc)
            tg.Assimilate()
        End Using

        '5.读取构建偏差文件zrdp
        Zrdp = BaseGraphy.GetProjZrdpbg()
        colProjectSettingFeature = BaseGraphy.GetProjectSettingFeature()

        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("实体生成中,请稍后...")
        colStageKeyIsElemId = GetStageElement(m_doc)
        MarqueeProgress.close()

        Calc()

        ' Reset after the dialog closes so the next run skips the model check unless the flag is
        ' set True again.
        SingleCalcResultModule.IsProjectModelModified = False
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    ''' <summary>
    ''' opencalc
    ''' </summary>
    Public Sub Calc()
        Dim CalcProjectFrm As CalcComponent = ProCalForm
        Dim form As New CalcComponent()
        ' ShowDialog blocks until the form closes, so V3D is cleared only after the calculation UI
        ' is finished.
        form.ShowDialog()

        V3D = Nothing
    End Sub

    ''' <summary>
    ''' 获取基于标高的阶段
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Private Function GetStageElement(ByVal doc As Document) As Collection
        ' Keys are element ids as strings and values are the stage element, and the first stage to
        ' list an element wins. For example, if stages A then B both list element 123, col("123")
        ' = A. A missing or empty stage list yields an empty collection.
        Dim col As New Collection()
        Dim stageFrm As New StageCalcFrm()
        Dim listStage As List(Of Element) = stageFrm.GetStage(doc)
        If listStage IsNot Nothing AndAlso listStage.Count <> 0 Then
            For Each elem As Element In listStage
                Dim col1 As List(Of Element) = stageFrm.GetStageElement(elem, listProjectLevel, listProjectFloorLevel, Nothing)
                If col1 IsNot Nothing AndAlso col1.Count <> 0 Then
                    For Each key As Element In col1
                        If Not col.Contains(key.Id.IntegerValue.ToString()) Then
                            col.Add(elem, key.Id.IntegerValue.ToString())
                        End If
                    Next
                End If
            Next
        End If

        Return col
    End Function

    Private Sub GetViewParam(ByVal doc As Document)
        ''获取当前视图的ViewCropBox尺寸和视图类型ViewTyp
        ''生成ViewCropBox时采用点的格式
        V3D = RevitLib.RevitClass.Create3DView(doc, "Calc3D")
        Using t As New Transaction(doc, "ToggleSectionBox")
            t.Start()
            If V3D IsNot Nothing Then V3D.Parameter(BuiltInParameter.VIEWER_MODEL_DISPLAY_MODE).Set(1)
            t.Commit()
        End Using
        If V3D IsNot Nothing Then
            vBox = V3D.GetSectionBox()
        End If
    End Sub

    ''' <summary>
    ''' 获取非板楼层中所有草图创建的楼梯的SketchProfileID
    ''' </summary>
    Private Sub GetSketchStairsProfileIDs(ByVal doc As Document)
        ' Rebuilt on every call and keyed by the stair element id as a string; each value is the
        ' id list Revit reports for deleting that element.
        SketchStairsProfileIDs = New Collection()
        Dim listStair As List(Of Element) = RevitLib.GetRevitElementClass.GetElementByClassName(doc, "Stairs")
        If listStair IsNot Nothing AndAlso listStair.Count <> 0 Then
            For Each item As Element In listStair
                If item Is Nothing Then
                    Continue For
                End If
                ' Stairs-class elements and railings are skipped, so only other elements in the
                ' OST_Stairs category get probed.
                If TypeOf item Is Autodesk.Revit.DB.Architecture.TopRail OrElse TypeOf item Is Autodesk.Revit.DB.Architecture.Railing OrElse TypeOf item Is Autodesk.Revit.DB.Architecture.Stairs Then
                    Continue For
                End If
                If item.Category Is Nothing Then
                    Continue For
                End If
                If item.Category.Id.IntegerValue <> CInt(BuiltInCategory.OST_Stairs) Then
                    Continue For
                End If
                ' Deleting inside a transaction that is then rolled back returns the ids of the
                ' element and everything removed with it, leaving the model unchanged. An element
                ' whose delete throws is rolled back and left out of the map.
                Dim trans As New Transaction(doc, "Temp")
                trans.Start()
                Try
                    Dim ids As List(Of ElementId) = doc.Delete(item.Id)
                    trans.RollBack()
                    SketchStairsProfileIDs.Add(ids, CStr(item.Id.IntegerValue))
                Catch ex As Exception
                    trans.RollBack()
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取所有草图创建的坡道的SketchProfileID
    ''' </summary>
    Private Sub GetSketchRampsProfileIDs(ByRef doc As Document)
        ' Uses the same delete-and-roll-back probe as for stairs, but excludes Floor instances
        ' instead of Stairs and records only OST_Ramps elements.
        SketchRampsProfileIDs = New Collection()
        Dim listRamp As List(Of Element) = RevitLib.GetRevitElementClass.GetElementByClassName(doc, "Ramps")
        If listRamp IsNot Nothing AndAlso listRamp.Count <> 0 Then
            For Each item As Element In listRamp
                If item Is Nothing Then
                    Continue For
                End If
                If TypeOf item Is Autodesk.Revit.DB.Architecture.TopRail OrElse TypeOf item Is Autodesk.Revit.DB.Architecture.Railing OrElse TypeOf item Is Floor Then
                    Continue For
                End If
                If item.Category Is Nothing Then
                    Continue For
                End If
                If item.Category.Id.IntegerValue <> CInt(BuiltInCategory.OST_Ramps) Then
                    Continue For
                End If
                Dim trans As New Transaction(doc, "Temp")
                trans.Start()
                Try
                    Dim ids As List(Of ElementId) = doc.Delete(item.Id)
                    trans.RollBack()
                    SketchRampsProfileIDs.Add(ids, CStr(item.Id.IntegerValue))
                Catch ex As Exception
                    trans.RollBack()
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' 设置代码所在模块的窗口属主为Revit主程序。XAML窗体需要
    ''' </summary>
    ''' <param name="win"></param>
    ''' <remarks></remarks>
    Private Sub SetWindowOwner(ByVal win As System.Windows.Window)
        ' Making the Revit main window the owner ties the WPF window to Revit for stacking and
        ' minimizing.
        Dim win2 As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        ''获取Revit MainForm窗口地址
        Dim wih As New WindowInteropHelper(win)
        wih.Owner = win2
    End Sub
End Class
