' Runs a whole-project calculation in furniture mode as a Revit external command, opening the
' calculation form with IsFurnitureCalc set. After two lock checks it stores the application and
' document in shared fields and initialises data and conditions. It splits floors in a transaction
' group and then checks and saves the model when that is needed. Inside a second group it prepares
' a section-boxed 3D view and records, by trial deletion, the elements tied to each sketch stair
' or ramp profile. It then collects floor elements keyed by split-piece id and shows the form,
' clearing V3D when the form closes.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Windows.Interop
Imports System.Windows
Imports BaseControlLib.Progress
Imports Autodesk.Windows
Imports Autodesk.Revit.DB.Events
Imports Func
Imports LockClass
Imports RevitLib

''' <summary>
''' Manual transaction mode requires every model change below to run inside a Transaction the code
''' opens itself.
''' </summary>
<Regeneration(RegenerationOption.Manual), Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class FurnitureProjectCalc
    Implements IExternalCommand
    ''' <summary>
    ''' Returns Failed, without touching the model, when CheckDog fails or the lock result is not 1,
    ''' 2 or 4, and also when the user declines the missing-floor prompt. Otherwise it returns
    ''' Succeeded after the form closes.
    ''' </summary>
    Public Function Execute(ByVal commandData As ExternalCommandData,
                            ByRef message As String,
                            ByVal elements As ElementSet) As Result _
                            Implements IExternalCommand.Execute

        BaseGraphy.InitAreaNum()

        '先验证
        If WELSAVIOLockClass.CheckDog = False Then
            Return Result.Failed
        End If

        LogTextClass.WriteLogText(LogTextModule.GStrProjectCalcTitle)
        Dim uiApp As UIApplication = commandData.Application
        Dim App As Autodesk.Revit.ApplicationServices.Application = uiApp.Application
        Dim SingleCaclDoc As Document = uiApp.ActiveUIDocument.Document
        RevitVersionClass.GetSelectElems(uiApp.ActiveUIDocument)

        ' These shared fields are read later, for example m_doc in GetStageElement, so they are
        ' set before any helper runs.
        m_doc = SingleCaclDoc
        m_app = App
        m_commandData = commandData
        m_uiApp = uiApp

        ' 判断加密狗是试用版还是最终版 试用版弹出一个窗体
        Select Case WELSAVIOLockClass.CaclTJCheckDog()
            ' 2 and 4 mark a trial run and 1 a full run; 3 and any other value stop the command
            ' here.
            Case 2, 4
                IsStudyVersion = True
            Case 1
                IsStudyVersion = False
            Case 3
                Return Result.Failed
            Case Else
                Return Result.Failed
        End Select
        ' The trial tip is shown only while IsNotShowStudyMSG is False, and the checkbox value
        ' stored afterwards lets later runs skip it.
        If IsNotShowStudyMSG = False AndAlso IsStudyVersion Then
            Dim overtimedlg As New OverTimeTipWPF4
            overtimedlg.ShowDialog()
            IsNotShowStudyMSG = overtimedlg.cbIsShow.IsChecked.Value
        End If
        Dim InitCond As New Init
        '初始化数据        
        Call InitCond.InitData(SingleCaclDoc)
        '初始化外墙边线数据
        Call InitCond.InitOutWallLineData(SingleCaclDoc)
        ' A missing-floor result is only a warning; the user may continue, and declining ends the
        ' command before InitCondition.
        If Not Elevation.IsExistFloor(SingleCaclDoc, listProjectLevel) Then
            Dim prompt As New Prompt
            If prompt.ShowUnDiviseFloorMessage() = False Then
                Return Result.Failed
            End If
        End If
        ' 初始化条件
        InitCond.InitCondition(SingleCaclDoc)
        IsSingleComponentCalc = False
        IsSomeComponentCalc = False
        ' SplitFloor runs before the check and save, so any save below already includes the split
        ' floors. Assimilate folds the split's transactions into one undo entry named by the
        ' group.
        Using trg As New TransactionGroup(SingleCaclDoc, "分割楼地面等")
            trg.Start()
            ' 计算之前先分割楼地面
            Call UnJoinElems.SplitFloor(SingleCaclDoc)
            trg.Assimilate()
        End Using

        ' The group starts after the check and save, as a document can't be saved while a group is
        ' open. Assimilate merges the 3D view change into one undo entry.
        Using tran As New TransactionGroup(SingleCaclDoc, "保存模型")
            ' 如果模型核查后，模型有改动，需要重新转移几何图形
            ' 如果模型核查后，模型无改动，不需要重新转移几何
            ' 如果没有模型核查，需要转移几何图形
            If SingleCalcResultModule.IsModelChecked Then
                ' The check and save run when no model check has been done, or when the model
                ' changed after it; a checked, unchanged model skips both, and a failed save is
                ' ignored.
                If SingleCalcResultModule.IsProjectModelModified Then
                    '检查是否有参数为空的构件,输出警告
                    UnJoinElems.GetModelCheckProgress(SingleCaclDoc)

                    Try
                        SingleCaclDoc.Save()

                    Catch ex As Exception
                    End Try
                End If
            Else
                '检查是否有参数为空的构件,输出警告
                UnJoinElems.GetModelCheckProgress(SingleCaclDoc)
                Try
                    SingleCaclDoc.Save()
                Catch ex As Exception
                End Try
            End If

            tran.Start()
            ' 创建默认的三维视图并设置其属性
            Call GetViewParam(SingleCaclDoc)

            ' 获取草图楼梯、坡道轮廓线关联的构件
            Call GetSketchStairsProfileIDs(SingleCaclDoc)
            ' The trial deletions in both profile routines are rolled back, so they add nothing to
            ' this group.
            Call GetSketchRampsProfileIDs(SingleCaclDoc)

            tran.Assimilate()

        End Using

        Zrdp = BaseGraphy.GetProjZrdpbg()
        colProjectSettingFeature = BaseGraphy.GetProjectSettingFeature()
        ' 开始计算
        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo(LogTextModule.GstrGetRoomSeparation)
        '获取楼地面基层说明附加层等
        colStageKeyIsElemId = GetStageElement()
        ' The marquee is closed before Calc opens the modal form, so the two windows never
        ' overlap.
        MarqueeProgress.close()

        '计算
        Calc()

        ' Reset after the form closes, so a later run on a checked model skips the check and save
        ' unless something sets the flag again.
        SingleCalcResultModule.IsProjectModelModified = False
        Return Result.Succeeded

    End Function
    ''' <summary>
    ''' 计算
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Calc()

        ' ShowDialog blocks, so V3D is cleared only after the form has finished all its work.
        Dim SingleCalcform As New CalcComponent With {.IsFurnitureCalc = True}
        SingleCalcform.ShowDialog()
        'V3D恢复为主视图
        V3D = Nothing
    End Sub

    ''' <summary>
    ''' 获取楼地面基层说明附加层构件集合
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetStageElement() As Collection

        Dim tcstbglg As New Collection 'To collect Stage building column 收集楼地面构件

        Dim frm As New StageCalcFrm

        Dim tcstbglg_e As List(Of Element) = frm.GetStage(m_doc)

        ' A null or empty list from GetStage returns an empty collection rather than Nothing.
        If tcstbglg_e Is Nothing OrElse tcstbglg_e.Count = 0 Then
            Return tcstbglg
        End If

        For Each tstbg As Element In tcstbglg_e '遍历所有楼地面构件设备

            Dim tcstbglsh As List(Of Element)  'To collect Stage by selection with house 收集楼地面分割体构件设备
            tcstbglsh = frm.GetStageElement(tstbg, listProjectLevel, listProjectFloorLevel, Nothing)
            If tcstbglsh IsNot Nothing AndAlso tcstbglsh.Count <> 0 Then
                For Each stsh As Element In tcstbglsh
                    ' Each split-piece id string becomes a key mapped to its parent floor element.
                    ' Collection.Add throws on a duplicate key, so a piece found under parents A
                    ' and then B stays with A.
                    If Not tcstbglg.Contains(stsh.Id.IntegerValue.ToString()) Then
                        tcstbglg.Add(tstbg, stsh.Id.IntegerValue.ToString())
                    End If
                Next
            End If
        Next

        Return tcstbglg

    End Function

    '创建三维视图并打开剖面框
    Private Sub GetViewParam(ByVal doc As Document)

        V3D = RevitClass.Create3DView(doc, V3dName)

        Dim tran As New Autodesk.Revit.DB.Transaction(doc, "Change the value of default 3D view.")
        tran.Start()
        ' VIEWER_VOLUME_OF_INTEREST_CROP set to 1 turns on the section box in a committed
        ' transaction; vBox then holds that box.
        CType(V3D, Element).Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP).Set(1)
        tran.Commit()

        If V3D IsNot Nothing Then vBox = V3D.GetSectionBox()

    End Sub

    ''' <summary>
    ''' 获取楼梯轮廓线删除时关联的构件ID
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Private Sub GetSketchStairsProfileIDs(ByVal doc As Document)

        SketchStairsProfileIDs = New Collection
        Dim rv As List(Of Element) = GetRevitElementClass.GetElementByClassName(doc, StairsProfile)

        If rv IsNot Nothing AndAlso rv.Count <> 0 Then
            For Each el As Element In rv
                ' Railings, top rails and stairs are skipped; only elements of the category
                ' checked next are trial-deleted.
                If el Is Nothing OrElse TypeOf (el) Is TopRail OrElse TypeOf (el) Is Railing OrElse TypeOf (el) Is Stairs Then Continue For
                If el.Category IsNot Nothing AndAlso el.Category.Id.IntegerValue = -2000120 Then

                    Dim tn As New Autodesk.Revit.DB.Transaction(doc, "Get elemntIDs of Sketch Profiles")
                    tn.Start()
                    Try
                        ' Deleting then rolling back leaves the model unchanged but returns all
                        ' ids the delete would remove. They are stored under the profile's integer
                        ' id, and a failed Delete is rolled back in Catch with no entry added.
                        Dim rail As List(Of ElementId) = doc.Delete(el.Id)
                        tn.RollBack()
                        SketchStairsProfileIDs.Add(rail, el.Id.IntegerValue)
                    Catch ex As Exception
                        tn.RollBack()
                    End Try

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' 获取坡道轮廓线删除时关联的构件ID
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Private Sub GetSketchRampsProfileIDs(ByRef doc As Document)

        ' Rebuilt on each run. This works like the stairs routine but skips floors instead of
        ' stairs and tests its own category id.
        SketchRampsProfileIDs = New Collection
        Dim rv As List(Of Element) = GetRevitElementClass.GetElementByClassName(doc, RampsProfile)

        If rv IsNot Nothing AndAlso rv.Count <> 0 Then
            For Each el As Element In rv
                If el Is Nothing OrElse TypeOf (el) Is TopRail OrElse TypeOf (el) Is Railing OrElse TypeOf (el) Is Floor Then Continue For
                If el.Category IsNot Nothing AndAlso el.Category.Id.IntegerValue = -2000180 Then

                    Dim tn As New Autodesk.Revit.DB.Transaction(doc, "Get elemntIDs of Sketch Profiles")
                    tn.Start()
                    Try
                        Dim rail As List(Of ElementId) = doc.Delete(el.Id)
                        tn.RollBack()
                        SketchRampsProfileIDs.Add(rail, el.Id.IntegerValue)
                    Catch ex As Exception
                        tn.RollBack()
                    End Try

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' 模态窗口在revit中的父窗口
    ''' </summary>
    ''' <param name="win"></param>
    ''' <remarks></remarks>
    Private Sub SetWindowOwner(ByVal win As Window)

        ' WindowInteropHelper sets the Revit main window as owner of the WPF window, keeping it
        ' above Revit.
        Dim ptrWin As IntPtr = ComponentManager.ApplicationWindow

        Dim helper As New WindowInteropHelper(win)

        helper.Owner = ptrWin

    End Sub

End Class
