' Connects the main form's project, edit, snap, view and drawing menus and toolbar buttons to the
' canvas object CadObj, the mode controller ReckonObj and the project database. Most drawing and
' editing commands only pass a ComponentType to ReckonObj.SetComponentMode. Many menu items just
' call the matching toolbar or status-label handler with Nothing arguments, so each command has
' one body. The manual save, Save As and both timer handlers run under Me.ThreadLock, so a timed
' save cannot overlap a save the user starts. The six snap toggles keep three things in step: the
' CadObj flag, the menu check mark and the status-label border.
Imports CadLib.CadOperation
Imports Func
Imports SqlDB
Imports CadLib.CadDrawFunction
Imports System.Data.SqlServerCe
Imports CPT3D
Imports ComponentLib
Imports CadLib.CadStruct
Imports ComponentProper
Imports CadLib
Imports DALVONO.PubProc
Imports System.Threading
Imports CadLib.CadLayerClass
Imports System.Data.OleDb
Imports ComponentLib.ComponentClass
Imports CADIntoLib
Imports CPTCalc
Imports report

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    '新建项目
    Private Sub ToolStripBtnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBtnOpen.Click
        ' Leaves any active tool mode before the project is touched, so no half-finished canvas
        ' operation survives into the new project.
        SetNoneState()
        ' Asks only when CadObj reports unsaved changes. Yes saves and No discards through
        ' CadObj.Cancel; both then go on to reset the project. Cancel returns before any parameter
        ' is written or the project is reinitialised.
        If CadObj.DataChanged Then
            Select Case MsgBox("是否保存当前项目内容?", MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Yes
                    CadObj.Save()
                Case MsgBoxResult.No
                    CadObj.Cancel()
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        ' The current paper id and the paper type are copied into Prjparam before SaveParam, so
        ' the stored project parameters reflect the view the user is leaving.
        Prjparam.paperid = CadObj.CurPaper

        ' SelectedIndex is zero-based but the stored type is one-based. The first entry (index 0)
        ' is stored as 1. With nothing selected (index -1), 0 is stored.
        Prjparam.papertype = ComboPaperType.SelectedIndex + 1
        '工程属性

        Prjclass.SaveParam()

        ' The window title is reset to the bare product caption. RefreshFormText is not used here.
        Me.Text = "Contoso三维算量"

        ' Reinitialises the project last, after the old project's parameters have been saved.
        InitProject(False)

    End Sub

    '工程属性

    Private Sub mniProjInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniProjInfo.Click
        ' The project-info menu item shares its body with the project settings toolbar button.
        ToolStripBtnSet_Click(Nothing, Nothing)
    End Sub

    '工程属性设置
    Private Sub ToolStripBtnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBtnSet.Click
        ' Ends any active tool mode before opening the modal settings dialog.
        SetNoneState()

        ' The dialog gets the live CadObj, so it works on the open drawing rather than on a copy
        ' made here.
        Dim FormProj As New FormProj()

        FormProj.CadObj = CadObj
        ' Closing the dialog with anything other than OK leaves the paper and floor lists and the
        ' canvas untouched.
        If FormProj.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub


        ' Reloads the paper and floor choices for the currently selected paper type, because the
        ' settings just confirmed can change them. The canvas is then repainted to match.
        LoadPrj_paper_floor(Me.ComboPaperType.SelectedIndex)

        CadObj.Repaint(1)

    End Sub


    Private Sub mniSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniSave.Click
        ' Takes the same lock as the timer handlers and Save As, so a menu save never runs at the
        ' same time as an automatic save or backup.
        SyncLock Me.ThreadLock
            CadObj.Save()
        End SyncLock
    End Sub


    Private Sub ToolStripBtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBtnSave.Click
        Dim MarqueeProgressClass As MarqueeProgressClass
        SyncLock Me.ThreadLock

            ' A marquee progress indicator is shown while saving. The Finally block stops it even
            ' if Save throws, so the indicator cannot stay on screen.
            MarqueeProgressClass = New MarqueeProgressClass
            MarqueeProgressClass.StartProgress("正在保存...")
            Try

                CadObj.Save()

            Finally
                MarqueeProgressClass.EndProgress()
            End Try

            MarqueeProgressClass.EndProgress()
        End SyncLock
    End Sub

    Private Sub Btncopyfloor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btncopyfloor.Click
        ' Copies objects between floors through a dialog, then rebuilds layer visibility so that
        ' only the current floor's layers show.
        Dim copyfloor As ComponentLib.CopyFloorClass
        Dim FloorIds() As Integer
        SetNoneState()
        copyfloor = New ComponentLib.CopyFloorClass()
        ' The dialog receives the canvas, the project folder and the current paper-type and floor
        ' texts, so the copy starts from the floor on screen.
        copyfloor.ShowCopyFloorDlg(CadObj, ProjectPath, Me.ComboPaperType.Text, Me.combofloor.Text)
        ' Reloads the component item list in the property panel, because the copy may have added
        ' components.
        Call CtlProper.LoadIns_cpt_item()

        Dim layerClass As New LayerClass
        ' All layers are reloaded from the database first, so layers created by the copy are known
        ' before visibility is set.
        layerClass.LoadLayerAll(dbData)
        ' Everything is hidden before the current floor's layers are shown. Without this step,
        ' layers from other floors, including freshly copied ones, would stay visible.
        Call Func.LayerVisibleClass.SetAllLayerUnVisible(dbData, CadObj)

        ' Works out the paper ids that belong to the floor named in the floor combo box. FloorIds
        ' is filled by the call and then used to make those layers visible.
        Func.PaperClass.CalPaperIds(dbData, Func.PaperClass.Getlayerfrom(Me.combofloor.Text), FloorIds)
        Func.LayerVisibleClass.SetfloorLayerVisible(dbData, CadObj, FloorIds)

        ' One repaint after all visibility changes, so the canvas is not redrawn once per layer.
        CadObj.Repaint(1)
    End Sub

    Private Sub mnifloorcopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnifloorcopy.Click
        ' The floor-copy menu item reuses the toolbar button's handler.
        Btncopyfloor_Click(Nothing, Nothing)
    End Sub


    Private Sub mniSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniSaveAs.Click

        SetNoneState()

        ' Save As runs under the same lock as the other save paths, so an automatic save cannot
        ' write while the project is being saved under a new name.
        SyncLock Me.ThreadLock

            ' A fresh ProjClass is bound to the form's open database and canvas, so the copy is
            ' made from the live project state.
            Dim saveProj As New ProjClass
            saveProj.dbData = dbData
            saveProj.CadObj = CadObj
            ' The title is refreshed only when SaveAs reports success. A cancelled or failed Save
            ' As leaves the caption naming the old project.
            If saveProj.SaveAs Then
                RefreshFormText()
            End If
        End SyncLock

    End Sub


    Private Sub mniQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniQuit.Click
        Me.Close()
    End Sub


    Private Sub ToolStripBtnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBtnUndo.Click
        SetNoneState()

    End Sub


    Private Sub ToolStripBtndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBtndo.Click
        SetNoneState()

    End Sub


    Private Sub mniUndo_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniUndo.Click
        SetNoneState()

    End Sub


    Private Sub mniReDo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniReDo.Click
        SetNoneState()

    End Sub


    Private Sub mniSelectTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniSelectTool.Click
        ' Switches to plain selection by clearing the active tool mode, and marks the select-tool
        ' menu item as checked.
        ReckonObj.SetComponentMode(ComponentType.None)
        mniSelectTool.Checked = True
    End Sub


    Private Sub mniFocusCap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniFocusCap.Click
        ' Each snap toggle flips one CadObj flag and then copies the new value into the menu check
        ' mark. The check therefore always follows the canvas state instead of being toggled on
        ' its own.
        CadObj.FocusCaptured = Not CadObj.FocusCaptured
        mniFocusCap.Checked = CadObj.FocusCaptured

        ' The matching status-bar label is pressed in when snapping is on and raised when it is
        ' off; see SetStatusButton.
        SetStatusButton(stsFocus, mniFocusCap.Checked)

    End Sub


    Private Sub mniAxisCap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniAxisCap.Click
        ' Axis snapping, toggled the same way as focus snapping: flag first, then menu check, then
        ' status label.
        CadObj.AxisCaptured = Not CadObj.AxisCaptured
        mniAxisCap.Checked = CadObj.AxisCaptured
        SetStatusButton(stsAxis, mniAxisCap.Checked)

    End Sub


    Private Sub mniLineCap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniLineCap.Click
        ' Line snapping. The flag, menu check and status label are updated in the same order as
        ' the other snap toggles.
        CadObj.LineCaptured = Not CadObj.LineCaptured
        mniLineCap.Checked = CadObj.LineCaptured
        SetStatusButton(stsLine, mniLineCap.Checked)
    End Sub


    Private Sub mniCrossCap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniCrossCap.Click
        ' Intersection snapping, handled like the other snap toggles.
        CadObj.CrossCaptured = Not CadObj.CrossCaptured
        mniCrossCap.Checked = CadObj.CrossCaptured
        SetStatusButton(stsCross, mniCrossCap.Checked)
    End Sub


    Private Sub mniMidPtCap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniMidPtCap.Click
        ' Midpoint snapping uses CadObj's MediaPtCaptured flag, even though the menu item and
        ' status label are named MidPt.
        CadObj.MediaPtCaptured = Not CadObj.MediaPtCaptured
        mniMidPtCap.Checked = CadObj.MediaPtCaptured
        SetStatusButton(stsMidPt, mniMidPtCap.Checked)
    End Sub


    Private Sub mniNorPtCap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniNorPtCap.Click
        ' Perpendicular-point snapping uses CadObj's UprightCaptured flag behind the NorPt menu
        ' item and status label.
        CadObj.UprightCaptured = Not CadObj.UprightCaptured
        mniNorPtCap.Checked = CadObj.UprightCaptured
        SetStatusButton(stsNorPt, mniNorPtCap.Checked)
    End Sub


    Private Sub stsFocus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stsFocus.Click
        ' Clicking a status-bar snap label goes through the menu handler, so the flag, check mark
        ' and border cannot drift apart.
        mniFocusCap_Click(Nothing, Nothing)
    End Sub


    Private Sub stsAxis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stsAxis.Click
        ' Routes the axis status label through the axis menu handler.
        mniAxisCap_Click(Nothing, Nothing)
    End Sub


    Private Sub stsLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stsLine.Click
        ' Routes the line status label through the line menu handler.
        mniLineCap_Click(Nothing, Nothing)
    End Sub

    Private Sub stsCross_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stsCross.Click
        ' Routes the intersection status label through the intersection menu handler.
        mniCrossCap_Click(Nothing, Nothing)
    End Sub

    Private Sub stsMidPt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stsMidPt.Click
        ' Routes the midpoint status label through the midpoint menu handler.
        mniMidPtCap_Click(Nothing, Nothing)
    End Sub

    Private Sub stsNorPt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stsNorPt.Click
        ' Routes the perpendicular-point status label through the perpendicular-point menu
        ' handler.
        mniNorPtCap_Click(Nothing, Nothing)
    End Sub

    Private Sub 自动保存备份设置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 自动保存备份设置ToolStripMenuItem.Click
        ' The auto-save and backup settings dialog gets a reference to this form through its form
        ' field before it is shown modally.
        Dim Dlg As New SetSaveTimeDlg
        Dlg.form = Me
        Dlg.ShowDialog()
    End Sub

    Private Sub TimerBF_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerBF.Tick
        Dim th As System.Threading.Thread
        ' The backup tick holds the form lock for its whole body. It saves first, so the database
        ' copy and the background copy both start from the just-saved state.
        SyncLock (Me.ThreadLock)
            CadObj.Save()
            ' Copies the database file synchronously while the form lock is still held.
            SaveClass.AutoCopySDF()


            ' Only creating and starting the AutoCopy thread happens inside CadObj.threadLock. The
            ' thread's own work runs after the lock is released and this handler has returned.
            SyncLock CadObj.threadLock
                Try
                    th = New Thread(AddressOf SaveClass.AutoCopy)
                    th.Start()
                Catch ex As Exception
                    ' A failure to create or start the thread is shown to the user instead of
                    ' ending the timer handler with an exception.
                    MsgBox(ex.Message)
                End Try
            End SyncLock

        End SyncLock
    End Sub

    Private Sub TimerSave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerSave.Tick
        ' The plain auto-save tick only saves. It shares the form lock with the manual and backup
        ' saves, so ticks and user saves run one after another.
        SyncLock (Me.ThreadLock)
            CadObj.Save()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Reads the auto-save and backup intervals from the systemInfo table in the default system
    ''' database under SysPath. It returns False when the query gives no data set or no rows; in
    ''' that case stime and bftime keep the values the caller passed in.
    ''' </summary>
    Public Function getSaveTime(ByRef stime As Integer, ByRef bftime As Integer) As Boolean
        Dim dbsdf As New SqlDB.DbClass
        Dim ds As DataSet
        Dim strsql As String
        dbsdf.DbLogin(SysPath + "\data\default\SysData.sdf", "<password>")
        ds = Nothing
        strsql = "select * from systemInfo "
        ' Clears any parameters left on the connection object, so the parameterless query does not
        ' carry stale values.
        dbsdf.SqlParameters.Clear()
        dbsdf.QueryInterfacePara(strsql, ds, "查询保存时间出错！")
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            getSaveTime = False
            Exit Function
        End If
        ' Only the first row is read, and columns are taken by position: column 0 becomes stime
        ' and column 1 becomes bftime. The column order in systemInfo therefore matters; the
        ' column names do not.
        stime = ds.Tables(0).Rows(0)(0)
        bftime = ds.Tables(0).Rows(0)(1)
        getSaveTime = True
    End Function


    Private Sub mnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub ToolStripBtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnDel.Click
        ' Enters delete mode. Deletion itself is not done here.
        ReckonObj.SetComponentMode(ComponentType.delete)
    End Sub


    Private Sub BtnZLQdq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnZLQdq.Click
        ' Each of the following toolbar buttons only switches ReckonObj to one ComponentType mode.
        ' Nothing on the canvas changes in the handler itself.
        ReckonObj.SetComponentMode(ComponentType.ComDQ)
    End Sub

    Private Sub mniZQLDQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ToolStripBtnReName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnReName.Click
        ' Enters rename mode for components.
        ReckonObj.SetComponentMode(ComponentType.ChangeName)
    End Sub
    Private Sub mnirename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToolStripBtnReName_Click(Nothing, Nothing)
    End Sub
    Private Sub ToolStripBtnComHeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnComHeight.Click
        ' Enters the component height mode.
        ReckonObj.SetComponentMode(ComponentType.ComHeight)
    End Sub

    Private Sub mniComHeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToolStripBtnComHeight_Click(Nothing, Nothing)

    End Sub

    Private Sub BtnReBoardH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReBoardH.Click
        ' Enters the board height mode; the next handler does the same for the MTJ height mode.
        ReckonObj.SetComponentMode(ComponentType.ComReBoard)
    End Sub

    Private Sub BtnReMTJH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReMTJH.Click
        ReckonObj.SetComponentMode(ComponentType.ComReMTJH)
    End Sub

    Private Sub btnzqsjd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnzqsjd.Click
        ' Each of these two buttons selects its own ComponentType; neither touches the property
        ' panel.
        ReckonObj.SetComponentMode(ComponentType.zqsjd)
    End Sub

    Private Sub ToolStripBtnZQszqd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnZQszqd.Click
        ReckonObj.SetComponentMode(ComponentType.ZQszqd)
    End Sub

    Private Sub mniReBoardH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BtnReBoardH_Click(Nothing, Nothing)
    End Sub

    '布置成品
    Private Sub BtnCPTSC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCPTSC.Click
        ' Placing finished items needs the type and class combo boxes in the property panel, so
        ' both are enabled before the mode switch. Most other mode handlers leave these boxes as
        ' they are.
        CtlProper.ComboType.Enabled = True
        CtlProper.ComboClass.Enabled = True
        ReckonObj.SetComponentMode(ComponentType.ComSizeChangeClass)
    End Sub

    '移动成品
    Private Sub ToolStripBtnMoveCPT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnMoveCPT.Click
        ' Moving finished items enables the same two combo boxes as placing them, then enters
        ' MoveCPT mode.
        CtlProper.ComboType.Enabled = True
        CtlProper.ComboClass.Enabled = True
        ReckonObj.SetComponentMode(ComponentType.MoveCPT)

    End Sub
    Private Sub btnMoveCPTByAxes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub ToolStripbtnSizeLen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripbtnSizeLen.Click
        ' Enters the size-length mode.
        ReckonObj.SetComponentMode(ComponentType.SizeLen)
    End Sub

    ''' <summary>
    ''' Unlike the other mode buttons, this one sets ComponentType.None before CPTFind. Keep the two
    ''' calls in this order.
    ''' </summary>
    Private Sub ToolStripbtnCPTfind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripbtnCPTfind.Click
        ReckonObj.SetComponentMode(ComponentType.None)
        ReckonObj.SetComponentMode(ComponentType.CPTFind)
    End Sub

    Private Sub BtnCPTcal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnSingleCPTcal.Click
        ' Single-item calculation and multi-item calculation are separate modes, SCPTCal and
        ' SomeCPTsCal, reached from two different toolbar buttons.
        ReckonObj.SetComponentMode(ComponentType.SCPTCal)
    End Sub

    Private Sub btnSomeCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripbtnSomeCalc.Click
        ReckonObj.SetComponentMode(ComponentType.SomeCPTsCal)
    End Sub

    Private Sub btnAreaCollation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripbtnAreaCollation.Click

        ' Enters the area collation mode.
        ReckonObj.SetComponentMode(ComponentType.AreaCollation)

    End Sub

    Private Sub toolbtnColorChang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbtnColorChang.Click

        ' Enters the girder colour change mode.
        ReckonObj.SetComponentMode(ComponentType.ChangGirderColor)
    End Sub

    Private Sub BtnAreaCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAreaCopy.Click
        ' The two area-copy buttons select different modes: AreaCopy here and AreaCopy1 on the
        ' toolbar button below.
        ReckonObj.SetComponentMode(ComponentType.AreaCopy)
    End Sub

    Private Sub ToolStripBtnAreaCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnAreaCopy.Click
        ReckonObj.SetComponentMode(ComponentType.AreaCopy1)
    End Sub

    Private Sub pmnEdit_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs)

        If ComponentLib.ReckonFormClass.CurComponentType = ComponentType.None Then
            mniSelectTool.Checked = True
        Else
            mniSelectTool.Checked = False
        End If

        mniFocusCap.Checked = CadObj.FocusCaptured
        mniAxisCap.Checked = CadObj.AxisCaptured

        mniLineCap.Checked = CadObj.LineCaptured
        mniCrossCap.Checked = CadObj.CrossCaptured

    End Sub

    Private Sub 工程量计算ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 工程量计算ToolStripMenuItem.Click
        ToolStripBtnCal_Click(Nothing, Nothing)
    End Sub

    '计算工程量
    Private Sub ToolStripBtnCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnCPTcal.Click
        Dim Calc As CPTCalc.Calc
        ' Calculation is refused silently when CadObj reports it is not running.
        If Not CadObj.IsRunning() Then Exit Sub
        SetNoneState()

        ' The bill-of-quantities check is optional. Answering No goes straight to the calculation.
        If MsgBox("是否检查工程的清单定额", MsgBoxStyle.YesNo, "算量") = MsgBoxResult.Yes Then
            Dim dlg As New CheckQdDeForm
            Dim MarqueeProgressClass As MarqueeProgressClass
            Dim ok As Boolean
            ' The check dialog is bound to the project database before Check runs. The dialog is
            ' shown only if the check fails.
            dlg.init(dbData, True)

            MarqueeProgressClass = New MarqueeProgressClass
            ' ok starts as True, so if Check throws, the exception leaves the handler before the
            ' dialog or calculation code is reached.
            ok = True
            Try

                MarqueeProgressClass.StartProgress("正在检查构件的清单定额是否已在清单定额库中存在")
                ok = dlg.Check()
            Finally
                ' The progress marquee is stopped in Finally, so it disappears whether Check
                ' returns or throws.
                MarqueeProgressClass.EndProgress()
            End Try
            ' When items are missing, the dialog is shown modally and owned by this form. The
            ' calculation goes ahead only if the user closes it with OK.
            If ok = False Then
                dlg.Owner = Me
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            End If
        End If
        Calc = New CPTCalc.Calc
        ' The calculator uses the canvas and PubModule.g_Projectdb, not the form's dbData
        ' connection that the check and result-clearing code use.
        Calc.Init(CadObj, PubModule.g_Projectdb)
        Calc.Calc()

    End Sub
    Private Sub 清除计算结果ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清除计算结果ToolStripMenuItem.Click
        Dim strsql As String
        ' Only an explicit Cancel aborts. OK, or closing the box any other way that does not
        ' return Cancel, continues to the delete.
        If MsgBox("是否确定清除计算结果？", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        ' The statement has no WHERE clause, so every row of ins_compute_result is removed, for
        ' all floors and components.
        strsql = "delete from ins_compute_result "
        dbData.SqlParameters.Clear()
        ' Errors are reported through the given message text by ExecSQLPara rather than thrown
        ' back to this handler.
        dbData.ExecSQLPara(strsql, True, "清除计算结果出错！", CommandType.Text)

    End Sub

    Private Sub mniViewFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniViewFunc.Click
        ' The view-function menu item reuses BtnGjControl_Click.
        BtnGjControl_Click(Nothing, Nothing)
    End Sub

    Private Sub pmnView_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles pmnView.DropDownOpening

    End Sub

    Private Sub mniViewLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniViewLayer.Click
        ' The layer toolbar button and the close button both reach BtnView_Click through this menu
        ' handler, so the layer view has a single entry point.
        BtnView_Click(Nothing, Nothing)
    End Sub

    Private Sub BtnLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBtnLayer.Click
        mniViewLayer_Click(Nothing, Nothing)
    End Sub

    Private Sub TreeLayer_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeLayer.AfterCheck
        ' Tree check changes are passed on to LayerObj with the affected node. Layer visibility is
        ' not handled in this form.
        LayerObj.TreeLayer_AfterCheck(e.Node)
    End Sub

    Private Sub mniStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniStatus.Click
        ' Toggles the status bar and mirrors its visibility into the menu check mark.
        MainStatus.Visible = Not MainStatus.Visible
        mniStatus.Checked = MainStatus.Visible

    End Sub

    Private Sub SetStatusButton(ByRef btn As ToolStripStatusLabel, ByVal checked As Boolean)
        ' A sunken border marks an active snap mode and a raised border an inactive one. This is
        ' the only visual cue on the status bar.
        If checked Then
            btn.BorderStyle = Border3DStyle.SunkenOuter
        Else
            btn.BorderStyle = Border3DStyle.RaisedInner
        End If
    End Sub

    Private Sub mniShowProper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniShowProper.Click
        Dim curcptId As Integer = 0
        ' With no current grid row, id 0 is passed on to the property view.
        If CtlProper.gridComponent.CurrentRow Is Nothing Then
            curcptId = 0
        ElseIf CtlProper.BtnProject.Checked Then
            curcptId = CtlProper.gridComponent.CurrentRow.Cells(0).Value

        Else
            ' Otherwise the first cell's value is mapped through GetPubId before use.
            curcptId = Func.DBOperationClass.GetPubId(CtlProper.gridComponent.CurrentRow.Cells(0).Value)
        End If


        ' Opens the property view for the chosen component id, passing False as the first
        ' argument.
        Me.ProperEvent(False, curcptId)

    End Sub

    Private Sub ToolStripBtnProper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBtnProper.Click
        ' The property toolbar button shares its body with the menu item.
        mniShowProper_Click(Nothing, Nothing)
    End Sub

    Private Sub mniFD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniFD.Click
        ' The two zoom menu items differ only in the flag passed to CadObj.Zoom: True here and
        ' False in the next handler.
        CadObj.Zoom(True)
    End Sub

    Private Sub minSX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles minSX.Click
        CadObj.Zoom(False)
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        ' The close button reuses the layer menu path instead of calling BtnView_Click directly.
        mniViewLayer_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Refills the property panel's class combo box with comboClass. It keeps the current class
    ''' selected if that class is still in the new list, and keeps the grid on the same row.
    ''' </summary>
    Private Sub SetFunctionCPT(ByVal combotype As String, ByVal comboClass() As String)
        Dim index As Integer = 0
        Dim rowIndex As Integer = -1
        ' A null or empty list leaves both combo boxes and the grid as they are.
        If comboClass Is Nothing OrElse comboClass.Length = 0 Then Exit Sub

        ' The search has to finish before Items.Clear, because it reads ComboClass.Text, which
        ' clearing the list can reset. For example, with comboClass {"A","B","C"} and current text
        ' "B", index becomes 1 and the current grid row is remembered.
        For i As Integer = 0 To comboClass.Length - 1
            If comboClass(i) = CtlProper.ComboClass.Text Then
                ' If the current text is not found, index stays 0, so the first new class is
                ' selected, and rowIndex stays -1, so the grid position is not restored.
                index = i
                '获取当前选择的成品的行
                If Not CtlProper.gridComponent.CurrentRow Is Nothing Then
                    ' The row is recorded only when the class matches. The old row is meaningful
                    ' only if the same class stays selected.
                    rowIndex = CtlProper.gridComponent.CurrentRow.Index
                End If

                Exit For
            End If
        Next

        CtlProper.ComboType.Text = (combotype)
        CtlProper.ComboClass.Items.Clear()

        CtlProper.ComboClass.Items.AddRange(comboClass)
        ' Setting SelectedIndex after AddRange selects the matched class, or the first one when
        ' there was no match.
        CtlProper.ComboClass.SelectedIndex = index
        If rowIndex <> -1 Then
            ' The restored current cell is column 1 of the remembered row.
            CtlProper.gridComponent.CurrentCell = CtlProper.gridComponent.Rows(rowIndex).Cells(1)
        End If

    End Sub

    Private Sub mnAxesAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAxesAdd.Click
        ' Each axis-grid command below only switches ReckonObj's mode; nothing is drawn or changed
        ' in the handler.
        ReckonObj.SetComponentMode(ComponentType.AxesDraw)
    End Sub

    Private Sub mnAxesMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAxesMove.Click
        ReckonObj.SetComponentMode(ComponentType.AxesMove)
    End Sub

    Private Sub mnAxesDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAxesDel.Click
        ' Deleting a whole axis grid and deleting a single axis line are separate modes:
        ' AxesDelete and AxesLineDel.
        ReckonObj.SetComponentMode(ComponentType.AxesDelete)
    End Sub

    Private Sub mnAxesLineAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAxesLineAdd.Click
        ReckonObj.SetComponentMode(ComponentType.AxesLineAdd)
    End Sub

    Private Sub mnAsexLineDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAsexLineDel.Click
        ReckonObj.SetComponentMode(ComponentType.AxesLineDel)
    End Sub

    Private Sub mnAxesLineMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAxesLineMove.Click
        ReckonObj.SetComponentMode(ComponentType.AxesLineMove)
    End Sub

    Private Sub mnAxesLineRotate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAxesLineRotate.Click
        ReckonObj.SetComponentMode(ComponentType.AxesLineRotate)
    End Sub

    Private Sub mnAxesLineRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAxesLineRename.Click
        ' The axis-line rename menu item enters AxesRename mode.
        ReckonObj.SetComponentMode(ComponentType.AxesRename)
    End Sub

    Private Sub mnAxesLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ReckonObj.SetComponentMode(ComponentType.AxesLock)
    End Sub


    Private Sub 轴网线延长ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 轴网线延长ToolStripMenuItem.Click
        ' Enters the axis-line extend mode.
        ReckonObj.SetComponentMode(ComponentType.AxesExtenLine)
    End Sub

    '柱绘制
    Private Sub mnDrawPole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnDrawPole.Click
        ' Column commands: draw, automatic placement, generate, rotated, offset and group offset
        ' each map to their own mode.
        ReckonObj.SetComponentMode(ComponentType.DrawZ)
    End Sub

    '自动布置构造柱
    Private Sub 自动布置构造柱ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 自动布置构造柱ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.AutoPoleSet)
    End Sub

    '生成柱
    Private Sub mnCreatePole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnCreatePole.Click
        ReckonObj.SetComponentMode(ComponentType.CreatePole)
    End Sub

    '角度生成柱
    Private Sub mnConnerSetPole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnConnerSetPole.Click
        ' Rotated column generation uses the EddySet mode.
        ReckonObj.SetComponentMode(ComponentType.EddySet)
    End Sub

    '偏移生成柱
    Private Sub mnOffSetPole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnOffSetPole.Click
        ReckonObj.SetComponentMode(ComponentType.OffSet)
    End Sub

    '成组偏移生成柱

    Private Sub mnManyOffSetPole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnManyOffSetPole.Click
        ReckonObj.SetComponentMode(ComponentType.ManyOffSet)
    End Sub

    '绘制墙
    Private Sub 绘制墙ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘制墙ToolStripMenuItem.Click
        ' Wall commands: draw, generate, offset, copy and the two arc-wall methods each select
        ' their own mode.
        ReckonObj.SetComponentMode(ComponentType.DrawWall)
    End Sub

    '生成墙
    Private Sub 生成墙ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 生成墙ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.CreateWall)
    End Sub

    '偏移生成墙
    Private Sub mnOffWall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnOffWall.Click
        ReckonObj.SetComponentMode(ComponentType.WallOff)
    End Sub


    Private Sub mnCopyWall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnCopyWall.Click
        ReckonObj.SetComponentMode(ComponentType.WallCopy)
    End Sub

    '绘制弧形墙弦加半径
    Private Sub 绘制弧形墙弦加半径ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘制弧形墙弦加半径ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.ArcWall)

    End Sub

    '绘制弧形墙三点
    Private Sub 绘制弧形墙三点ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘制弧形墙三点ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.ArcWallThree)
    End Sub

    '电梯进壁
    Private Sub 电梯进壁ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 电梯进壁ToolStripMenuItem.Click
        ' Enters the DTJB mode from the elevator menu item.
        ReckonObj.SetComponentMode(ComponentType.DTJB)

    End Sub

    '绘制梁
    Private Sub mnDrawGirder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnDrawGirder.Click
        ' Girder commands: draw, generate, offset and the two arc methods each select their own
        ' mode.
        ReckonObj.SetComponentMode(ComponentType.DrawGirder)
    End Sub

    '生成梁
    Private Sub mnCreateGirder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnCreateGirder.Click
        ReckonObj.SetComponentMode(ComponentType.CreateGirder)
    End Sub

    '偏移生梁


    Private Sub mnOffGirder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnOffGirder.Click
        ReckonObj.SetComponentMode(ComponentType.OffGirder)
    End Sub

    '弧形梁三点
    Private Sub 弧形梁三点ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 弧形梁三点ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.DrawArcGirder)
    End Sub

    '弧形梁弦加半径

    Private Sub 弧形梁弦加半径ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 弧形梁弦加半径ToolStripMenuItem.Click
        ' Chord-plus-radius arcs use DrawArcGirder1, while three-point arcs use DrawArcGirder.
        ReckonObj.SetComponentMode(ComponentType.DrawArcGirder1)
    End Sub

    '绘制自由板
    Private Sub mnAutoBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAutoBoard.Click
        ' Board commands: free board, sloped board, stairs, arc board and board edge offset.
        ReckonObj.SetComponentMode(ComponentType.StyleBoard)
    End Sub
    '设置斜板
    Private Sub 设置斜板ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 设置斜板ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.SetBoard)
    End Sub

    '布置楼梯
    Private Sub 布置楼梯ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 布置楼梯ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.Stairs)
    End Sub
    '绘制弧形板
    Private Sub 绘制弧形板ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘制弧形板ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.ArcBoard)
    End Sub
    '板边线偏移
    Private Sub 板边线偏移ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 板边线偏移ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.OffBoard)
    End Sub

    '主墙齐板顶标高

    Private Sub mnSetMCD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnSetMCD.Click
        ' Main walls and middle walls are aligned to the board top through two separate modes,
        ' LabMCD and MidLabMCD.
        ReckonObj.SetComponentMode(ComponentType.LabMCD)
    End Sub

    '中间墙齐板顶标高
    Private Sub mnMidSetMCD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnMidSetMCD.Click
        ReckonObj.SetComponentMode(ComponentType.MidLabMCD)
    End Sub

    '布置整体房间
    Private Sub mnAreaRoomDeco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAreaRoomDeco.Click
        ' Decoration commands for rooms, walls, columns, girder sides, free drawing, floors,
        ' ceilings and roofs each select their own mode.
        ReckonObj.SetComponentMode(ComponentType.RoomDeco)
    End Sub
    '布置墙装饰
    Private Sub mnLayWallDeco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnLayWallDeco.Click
        ReckonObj.SetComponentMode(ComponentType.OutWallDeco)
    End Sub
    '柱装饰
    Private Sub mnLayPoleDeco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnLayPoleDeco.Click
        ReckonObj.SetComponentMode(ComponentType.LabPoleDeco)
    End Sub


    Private Sub 梁侧装饰ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 梁侧装饰ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.GirderDeco)
    End Sub

    '绘制装饰
    Private Sub 绘制装饰ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘制装饰ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.DrawDeco)
    End Sub
    '楼地面装饰
    Private Sub 楼地面ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 楼地面ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.FloorGroundDeco)
    End Sub
    '天棚
    Private Sub 天棚ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 天棚ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.CeilingDeco)
    End Sub

    Private Sub 屋面装饰ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 屋面装饰ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.WMDeco)
    End Sub

    '屋面变斜
    Private Sub 屋面变斜ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 屋面变斜ToolStripMenuItem1.Click
        ' The roof slope item enters TipHomeHight mode; the roof upturn item below enters WMQJ.
        ReckonObj.SetComponentMode(ComponentType.TipHomeHight)
    End Sub

    '屋面起卷
    Private Sub 屋面起卷ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 屋面起卷ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.WMQJ)
    End Sub

    '生成建筑面积
    Private Sub 生成建筑面积ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 生成建筑面积ToolStripMenuItem.Click
        ' This uses the same mode as 绘制建筑面积 below. Both menu items enter ComponentType.JZMJ.
        ReckonObj.SetComponentMode(ComponentType.JZMJ)
    End Sub
    '建筑面积系数调整
    Private Sub 建筑面积系数调整ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 建筑面积系数调整ToolStripMenuItem.Click
        ' The coefficient adjustment has its own mode, JZMJXS, separate from the JZMJ mode that
        ' both building-area drawing items share.
        ReckonObj.SetComponentMode(ComponentType.JZMJXS)
    End Sub

    '布置平整场地
    Private Sub 布置平整场地ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 布置平整场地ToolStripMenuItem.Click
        ' Site levelling, area splitting, external scaffold and skirting each enter their own
        ' mode.
        ReckonObj.SetComponentMode(ComponentType.PZCD)
    End Sub
    '分割建筑面积 
    Private Sub 分割建筑面积ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 分割建筑面积ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.FGJZMJ)
    End Sub
    '绘制外脚手架
    Private Sub 绘制外脚手架ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘制外脚手架ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.WQJSJ)
    End Sub
    '踢脚线
    Private Sub 踢脚线ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 踢脚线ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.TJXDeco)
    End Sub
    '绘制建筑面积
    Private Sub 绘制建筑面积ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘制建筑面积ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.JZMJ)
    End Sub
    '外墙脚手架系数
    Private Sub 外墙脚手架系数ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 外墙脚手架系数ToolStripMenuItem.Click
        ' The scaffold coefficient mode JSJXS is separate from the scaffold drawing mode WQJSJ.
        ReckonObj.SetComponentMode(ComponentType.JSJXS)
    End Sub
    '布置通槽
    Private Sub mnDrawTJ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnDrawTJ.Click
        ' Foundation commands: trench, isolated footing with its offset and rotated variants, raft
        ' and foundation girder.
        ReckonObj.SetComponentMode(ComponentType.DrawTTJ)
    End Sub
    '布置独基承台
    Private Sub 独基承台ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 独基承台ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.DJCT)
    End Sub
    Private Sub 独基承台偏心ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 独基承台偏心ToolStripMenuItem.Click
        ' Offset isolated footings use DJCTOff, while rotated ones use DJCTEddy.
        ReckonObj.SetComponentMode(ComponentType.DJCTOff)
    End Sub
    '独基承台转角
    Private Sub 独基承台转角ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 独基承台转角ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.DJCTEddy)
    End Sub
    '布满堂基
    Private Sub 布满堂基ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 布满堂基ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.MTJ)
    End Sub
    '绘制基础梁
    Private Sub 绘制基础梁ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘制基础梁ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.JCL)
    End Sub


    '布置圈梁
    Private Sub 布置圈梁ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 布置圈梁ToolStripMenuItem.Click
        ' Ring, reverse and cross girders each have their own placement mode. Cross girders also
        ' have automatic placement and a resting mode.
        ReckonObj.SetComponentMode(ComponentType.LabLoopGirder)
    End Sub
    '布置反梁
    Private Sub 布置反梁ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 布置反梁ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.LabReverseGirder)
    End Sub


    '布置过梁
    Private Sub 布置过梁ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 布置过梁ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.LabCrossGirder)
    End Sub
    '自动布置过梁
    Private Sub 自动布置过梁ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 自动布置过梁ToolStripMenuItem.Click
        ' Automatic cross-girder placement is a mode switch like the manual one; nothing is placed
        ' in the handler.
        ReckonObj.SetComponentMode(ComponentType.AutoGirder)


    End Sub
    '过梁搁置
    Private Sub 过梁搁置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 过梁搁置ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.GirderLay)

    End Sub
    '布置窗台
    Private Sub 布置窗台ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 布置窗台ToolStripMenuItem.Click
        ' Window sill placement and sill resting are separate modes, DrawCT and CTLay.
        ReckonObj.SetComponentMode(ComponentType.DrawCT)
    End Sub
    '窗台搁置
    Private Sub 窗台搁置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 窗台搁置ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.CTLay)
    End Sub

    Private Sub ToolStripBtnFZX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnFZX.Click
        ' The auxiliary-line toolbar button enters the Assistanc mode.
        ReckonObj.SetComponentMode(ComponentType.Assistanc)
    End Sub
End Class
