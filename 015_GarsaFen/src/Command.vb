' Revit external commands: Revit calls each class's Execute when its command runs. The show/hide,
' CAD, floor and navigation commands only prepare and open a form or dockable pane, and leave the
' work to that UI after Execute returns. The two floor commands share one AutoFloorForm type, the
' static Decorate fields and the FuncIxreVik.PubModule.m_Handler.m_Form slot. BeamToColumn also
' refuses to run while that slot is taken. The beam and wall commands show a modal options form,
' create a temporary 3D view and change columns in a single transaction, collecting CheckResult
' items that a MisplacementForm lists at the end.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports FuncIxreVik

''' <summary>
''' Manual transaction mode means Revit opens no transaction for the command, so any command that
''' edits the document must start and commit its own, as the beam and wall commands do.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class ElemShowHideJZ
    Implements IExternalCommand

    ''' <summary>
    ''' These fields are per instance and are set at the start of Execute; nothing in this class
    ''' reads m_revit or m_app again after that.
    ''' </summary>
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '获得应用程序和文档对象
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim Elemform As New ElemListForm
        ' When GeometryClass.IsFromOpen reports True for this new form, the command ends with
        ' Succeeded without initialising or showing it.
        If GeometryClass.IsFromOpen(Elemform) Then Return Result.Succeeded
        ' View types are matched by their enum names as strings, so only these seven active view
        ' types pass; any other type, such as a schedule or drafting view, gets the CheckViewFrm
        ' notice instead.
        Dim vArray() As String = {DB.ViewType.AreaPlan.ToString, DB.ViewType.CeilingPlan.ToString, DB.ViewType.EngineeringPlan.ToString, DB.ViewType.FloorPlan.ToString, DB.ViewType.ThreeD.ToString, DB.ViewType.Section.ToString, DB.ViewType.Elevation.ToString}
        If Not vArray.Contains(m_activeDoc.ActiveView.ViewType.ToString) Then
            Dim frm = New CheckViewFrm
            ' The notice is modal, and the command still returns Succeeded, so Revit records no
            ' failure.
            frm.ShowDialog()
            Return Result.Succeeded
        End If
        ' funName is set only in this command, before Init_TJ; apart from this line the command
        ' follows the same steps as ElemShowHide.
        Elemform.funName = "家装"

        Elemform.Init_TJ(commandData.Application.ActiveUIDocument)
        ' The current process is Revit, so its main window handle is passed as the owner of the
        ' modeless form; Show returns at once, and Execute finishes while the form stays open.
        Dim revitHWn = Process.GetCurrentProcess().MainWindowHandle
        Elemform.Show(Control.FromHandle(revitHWn))
        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' 柜子显示隐藏命令
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class ElemShowHide
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '获得应用程序和文档对象
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim Elemform As New ElemListForm
        ' Same guard as the other list commands: a True result skips Init_TJ and Show entirely.
        If GeometryClass.IsFromOpen(Elemform) Then Return Result.Succeeded
        Dim vArray() As String = {DB.ViewType.AreaPlan.ToString, DB.ViewType.CeilingPlan.ToString, DB.ViewType.EngineeringPlan.ToString, DB.ViewType.FloorPlan.ToString, DB.ViewType.ThreeD.ToString, DB.ViewType.Section.ToString, DB.ViewType.Elevation.ToString}
        ' The view-type gate is the same seven-name list as in ElemShowHideJZ, and a failed check
        ' ends the command before the form is initialised.
        If Not vArray.Contains(m_activeDoc.ActiveView.ViewType.ToString) Then
            Dim frm = New CheckViewFrm
            frm.ShowDialog()
            Return Result.Succeeded
        End If
        ' Init_TJ gets the active UIDocument rather than the Document cached above.
        Elemform.Init_TJ(commandData.Application.ActiveUIDocument)
        Dim revitHWn = Process.GetCurrentProcess().MainWindowHandle
        Elemform.Show(Control.FromHandle(revitHWn))
        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' 构件显示隐藏命令
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class GJElemShowHide
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '获得应用程序和文档对象
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim Elemform As New ElemListForm
        ' A True result from IsFromOpen ends the command before the view check, so the notice form
        ' is not shown in that case.
        If GeometryClass.IsFromOpen(Elemform) Then Return Result.Succeeded
        Dim vArray() As String = {DB.ViewType.AreaPlan.ToString, DB.ViewType.CeilingPlan.ToString, DB.ViewType.EngineeringPlan.ToString, DB.ViewType.FloorPlan.ToString, DB.ViewType.ThreeD.ToString, DB.ViewType.Section.ToString, DB.ViewType.Elevation.ToString}
        If Not vArray.Contains(m_activeDoc.ActiveView.ViewType.ToString) Then
            Dim frm = New CheckViewFrm
            frm.ShowDialog()
            Return Result.Succeeded
        End If

        ' The window handle is read before Init_TJ here; neither call uses the other's result, so
        ' the order has no effect.
        Dim revitHWn = Process.GetCurrentProcess().MainWindowHandle
        Elemform.Init_TJ(commandData.Application.ActiveUIDocument)

        Elemform.Show(Control.FromHandle(revitHWn))
        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' CAD图纸显示隐藏命令
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class CADShowHide
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '获得应用程序和文档对象
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' The CAD list command has no view-type gate: it opens in any active view, and it uses
        ' Init instead of Init_TJ.
        Dim Cadform As New CADListForm
        If GeometryClass.IsFromOpen(Cadform) Then Return Result.Succeeded
        Cadform.Init(commandData.Application.ActiveUIDocument)
        Dim revitHWn = Process.GetCurrentProcess().MainWindowHandle
        Cadform.Show(Control.FromHandle(revitHWn))

        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' 导航树命令
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class NavigationTree
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim dockPane As DockablePane = Nothing

        ' GetDockablePane looks the pane up by this fixed GUID, so it must be the same id under
        ' which the pane was registered with Revit.
        Dim dockPaneID = New DockablePaneId(New Guid("{3BAFCF52-AC5C-3CF8-B3CB-D0B6D0E90239}"))

        dockPane = commandData.Application.GetDockablePane(dockPaneID)

        ' Show only makes the already registered pane visible; no form is created and the document
        ' is not touched.
        dockPane.Show()
        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' 自动生成楼板
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class AutoFloorClass
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '控件加密锁
        Dim fc = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.ACPT)
        If Not fc.Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        '获得应用程序和文档对象
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' The shared m_Form slot acts as a one-at-a-time guard: while any form is registered
        ' there, this command returns Failed without creating a new one.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If

        Dim form As New AutoFloorForm
        If GeometryClass.IsFromOpen(form) Then Return Result.Succeeded

        ' The form is registered only after the IsFromOpen check, so a form that is never shown
        ' does not take the slot.
        FuncIxreVik.PubModule.m_Handler.m_Form = form

        '获取文档信息，保存到Decorate中
        Decorate.m_revit = m_revit
        Decorate.m_app = m_app
        Decorate.m_activeDoc = m_activeDoc
        ' Only this command sets Decorate.m_uiapp; AutoBaseFloorClass leaves whatever value an
        ' earlier run stored.
        Decorate.m_uiapp = m_revit.Application

        ' The second argument is what tells the shared AutoFloorForm which floor command opened
        ' it; AutoBaseFloorClass passes Decorate.baseFloorClassid instead.
        form.Init(m_activeDoc, Decorate.floorClassid)
        Dim revitHWn = Process.GetCurrentProcess().MainWindowHandle
        form.Show(Control.FromHandle(revitHWn))
        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' 自动生构件楼板
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class AutoBaseFloorClass
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '控件加密锁
        Dim fc = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.ACPT)
        If Not fc.Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If

        '获得应用程序和文档对象
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' Same single-slot guard as AutoFloorClass, so the two floor commands cannot have forms
        ' registered at the same time.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If

        Dim form As New AutoFloorForm
        If GeometryClass.IsFromOpen(form) Then Return Result.Succeeded

        FuncIxreVik.PubModule.m_Handler.m_Form = form

        '获取文档信息，保存到Decorate中
        Decorate.m_revit = m_revit
        Decorate.m_app = m_app
        Decorate.m_activeDoc = m_activeDoc


        ' Unlike AutoFloorClass, this command does not refresh Decorate.m_uiapp before Init.
        form.Init(m_activeDoc, Decorate.baseFloorClassid)
        Dim revitHWn = Process.GetCurrentProcess().MainWindowHandle
        form.Show(Control.FromHandle(revitHWn))
        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' 自动梁布置
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class BeamToColumn
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '控件加密锁
        Dim fc = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.ACPT)
        If Not fc.Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If

        ' This command only reads the shared slot and never sets it, so it refuses to run while a
        ' floor form is registered.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If

        '获得应用程序和文档对象
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim Elemform As New BeamToColumnForm
        If GeometryClass.IsFromOpen(Elemform) Then Return Result.Succeeded
        ' The empty third argument selects the general mode; WallToColumn passes "Wall".
        Elemform.Init(m_revit, m_activeDoc, "")
        ' The options form is modal; any result other than OK ends the command before the 3D view
        ' or transaction is created, leaving the document unchanged.
        If Elemform.ShowDialog <> DialogResult.OK Then Return Result.Succeeded
        Dim doType = ""
        ' CheckBox3 takes priority over the other two. For example, CheckBox1 and CheckBox2
        ' checked with CheckBox3 clear gives "WallAndBeam". With no box checked, doType stays ""
        ' and is passed on as is.
        If Elemform.CheckBox3.Checked = True Then
            doType = "All"
        ElseIf Elemform.CheckBox2.Checked = True AndAlso Elemform.CheckBox1.Checked = True Then
            doType = "WallAndBeam"
        ElseIf Elemform.CheckBox2.Checked = True Then
            doType = "Beam"
        ElseIf Elemform.CheckBox1.Checked = True Then
            doType = "Wall"
        End If
        ' The temporary 3D view is requested before the transaction starts; if it comes back
        ' Nothing, the command ends with Succeeded and no edits.
        Dim view3D As DB.View3D = Part3DViewClass.Create3DView(m_activeDoc, "临时三维视图", True)
        If view3D Is Nothing Then
            Return Result.Succeeded
        End If
        Dim resultList As New List(Of CheckResult)
        Dim t As Transaction
        ' One transaction wraps every BeamToBeam call, so all column changes from this run are
        ' committed together.
        t = New Transaction(m_activeDoc, "Change Beam")
        t.Start()

        ' m_BtIndex 1 means the user picks the columns and 2 means every column on the chosen
        ' levels; any other value does no work and commits an empty transaction.
        If Elemform.m_BtIndex = 1 Then
            Dim sRefers As IList(Of Reference) = Nothing
            Try
                ' PickObjects throws when the user cancels the selection. The catch handles any
                ' exception: it commits the open transaction so it is not left running, then ends.
                sRefers = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New ColumnSelectFilter(), "选择柱")
            Catch ex As Exception
                t.Commit()
                Return Result.Succeeded
            End Try
            For Each obj As Reference In sRefers
                Dim el As Element = m_activeDoc.GetElement(obj.ElementId)
                ' Dividing by 304.8 turns the millimetre range into feet, Revit's internal length
                ' unit; for example, 600 becomes about 1.969.
                Dim beams As List(Of IList(Of Element)) = BeamToColumnClass.GetBeams(m_activeDoc, el, view3D, BeamToColumnForm.m_Range / 304.8, doType)
                ' BeamToBeam appends any problems to resultList, which is shown after the commit.
                BeamToColumnClass.BeamToBeam(m_activeDoc, beams, el, BeamToColumnForm.m_Range / 304.8, resultList)
            Next
        ElseIf Elemform.m_BtIndex = 2 Then
            '构建柱与梁的查找参数
            Dim beamCol As New List(Of Element)(New FilteredElementCollector(m_activeDoc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements)
            Dim colList As New List(Of Element)(New FilteredElementCollector(m_activeDoc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns).ToElements)

            beamCol.AddRange(colList)
            For Each col As Element In beamCol
                Dim isOK As Boolean = False
                For Each lev As Level In Elemform.m_selectLevels
                    ' Level ids are compared as strings; a column qualifies when its LevelId
                    ' equals any selected level, and the loop keeps running after a match.
                    If col.LevelId.ToString = lev.Id.ToString Then
                        isOK = True
                    End If
                Next

                If Not isOK Then
                    Continue For
                End If
                Dim beams As List(Of IList(Of Element)) = BeamToColumnClass.GetBeams(m_activeDoc, col, view3D, BeamToColumnForm.m_Range / 304.8, doType)
                BeamToColumnClass.BeamToBeam(m_activeDoc, beams, col, BeamToColumnForm.m_Range / 304.8, resultList)
            Next
        End If
        t.Commit()
        ' The results form opens only when at least one CheckResult was recorded, and only after
        ' the commit, so it reflects the saved state.
        If resultList.Count <> 0 Then
            Dim form2 As New MisplacementForm
            form2.InitTreeView(m_revit.Application.ActiveUIDocument, resultList)
            Dim revitHWn = Process.GetCurrentProcess().MainWindowHandle
            form2.Show(Control.FromHandle(revitHWn))
        End If

        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' 墙转梁布置
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class WallToColumn
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '控件加密锁
        Dim fc = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.ACPT)
        If Not fc.Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If

        '获得应用程序和文档对象
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim Elemform As New BeamToColumnForm
        If GeometryClass.IsFromOpen(Elemform) Then Return Result.Succeeded
        ' "Wall" mode makes the same options form serve the wall command; no check boxes are read
        ' afterwards, because doType is fixed to "Wall" below.
        Elemform.Init(m_revit, m_activeDoc, "Wall")
        If Elemform.ShowDialog <> DialogResult.OK Then Return Result.Succeeded
        Dim view3D As DB.View3D = Part3DViewClass.Create3DView(m_activeDoc, "临时三维视图", True)
        If view3D Is Nothing Then
            Return Result.Succeeded
        End If
        Dim resultList As New List(Of CheckResult)
        Dim t As Transaction
        ' The transaction is started after the options dialog and the 3D view, so cancelling
        ' either of them leaves nothing to roll back.
        t = New Transaction(m_activeDoc, "Change Wall")
        t.Start()

        If Elemform.m_BtIndex = 1 Then
            Dim sRefers As IList(Of Reference) = Nothing
            Try
                ' As in BeamToColumn, cancelling the pick commits the still-empty transaction and
                ' ends the command.
                sRefers = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New ColumnSelectFilter(), "选择柱")
            Catch ex As Exception
                t.Commit()
                Return Result.Succeeded
            End Try
            For Each obj As Reference In sRefers
                Dim el As Element = m_activeDoc.GetElement(obj.ElementId)
                ' The search always uses "Wall", whatever the options form holds.
                Dim beams As List(Of IList(Of Element)) = BeamToColumnClass.GetBeams(m_activeDoc, el, view3D, BeamToColumnForm.m_Range / 304.8, "Wall")
                ' Fewer than two groups counts as no walls around the column. For example, one
                ' group records a CheckResult for that column and skips BeamToBeam, while the loop
                ' moves on to the next column.
                If beams.Count < 2 Then
                    Dim r As New CheckResult
                    r.ElemID = el.Id.ToString
                    r.ProcessingMode = "在离柱最大范围内未找到墙，请核实族的使用和离柱最大值设置后重新布置。"
                    r.FunctionName = "梁在柱内相交"
                    r.FailReason = "柱范围内无墙"
                    resultList.Add(r)
                    Continue For
                End If

                BeamToColumnClass.BeamToBeam(m_activeDoc, beams, el, BeamToColumnForm.m_Range / 304.8, resultList)
            Next
        ElseIf Elemform.m_BtIndex = 2 Then
            '构建柱与梁的查找参数
            Dim beamCol As New List(Of Element)(New FilteredElementCollector(m_activeDoc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements)
            Dim colList As New List(Of Element)(New FilteredElementCollector(m_activeDoc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns).ToElements)
            beamCol.AddRange(colList)
            For Each col As Element In beamCol
                Dim isOK As Boolean = False
                ' Same level filter as BeamToColumn: only columns whose LevelId matches a selected
                ' level are processed.
                For Each lev As Level In Elemform.m_selectLevels
                    If col.LevelId.ToString = lev.Id.ToString Then
                        isOK = True
                    End If
                Next

                If Not isOK Then
                    Continue For
                End If
                Dim beams As List(Of IList(Of Element)) = BeamToColumnClass.GetBeams(m_activeDoc, col, view3D, BeamToColumnForm.m_Range / 304.8, "Wall")
                ' The same fewer-than-two check applies in the whole-level mode, so a column
                ' without walls nearby is reported and not passed on.
                If beams.Count < 2 Then
                    Dim r As New CheckResult
                    r.ElemID = col.Id.ToString
                    r.ProcessingMode = "在离柱最大范围内未找到墙，请核实族的使用和离柱最大值设置后重新布置。"
                    r.FunctionName = "梁在柱内相交"
                    r.FailReason = "柱范围内无墙"
                    resultList.Add(r)
                    Continue For
                End If

                BeamToColumnClass.BeamToBeam(m_activeDoc, beams, col, BeamToColumnForm.m_Range / 304.8, resultList)
            Next
        End If


        ' Every change from this run is committed together, and reported columns are simply left
        ' unchanged.
        t.Commit()
        ' The MisplacementForm is modeless and owned by Revit's main window, so the user can go
        ' through the reported columns while working in the model.
        If resultList.Count <> 0 Then
            Dim form2 As New MisplacementForm
            form2.InitTreeView(m_revit.Application.ActiveUIDocument, resultList)
            Dim revitHWn = Process.GetCurrentProcess().MainWindowHandle
            form2.Show(Control.FromHandle(revitHWn))
        End If
        Return Result.Succeeded
    End Function
End Class
