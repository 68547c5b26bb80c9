' Implements the rename tool, which moves selected components to another class or type. A left
' click records the picked layers and ids, then DWcptReName fills the property panel's combos and
' grid from the first record's type. A right click reads a target type from ChangeNameDlg and
' passes it to ChangeName, which finds the component object for that class and delegates to its
' ChangeNameCPT. The shared SetToolClass selection state links the two clicks, and SetInitState
' resets both it and the selectable layers after each outcome.
Imports CadLib
Imports CADImport
Imports CPTCalc
Public Class ComChangeNameClass
    Inherits BaseComponet
    ''' <summary>
    ''' Pressing S or s sets IsSameCPT so a box selection takes only same-name components. Escape
    ''' (27) or 0 resets, and RightClick sends 0 when nothing is selected.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If Chr(key) = "s" Or Chr(key) = "S" Then
            SetToolClass.IsSameCPT = True
            Exit Sub
        End If
        If key = 27 Or key = 0 Then
            ResetState()
        End If
    End Sub
    Public Overrides Sub Init()
        SetInitState()
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim fids As Integer() = Nothing
        If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
            ' The first filtered id and the first selected layer supply the record whose type
            ' seeds the dialog.
            FilterFid(CadObj.SelectFid, fids)
            Dim grec As New CadLib.GraphyRec
            CadObj.GetObjValue(CadObj.SelectFno(0), fids(0), grec)
            ' A record of type -1 on a layer whose FNO is 202 ends the click without opening the
            ' dialog.
            If grec.type = -1 Then
                If Func.LayerObjectClass.GetFNO(CadObj.SelectFno(0)) = 202 Then
                    Exit Sub
                End If
            End If
            Using dlg As New ChangeNameDlg
            dlg.type = grec.type
            dlg.paperid = CadObj.CurPaper
            ' A cancelled dialog restores the start state and drops the selection.
            If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                SetInitState()
                CadObj.ClearSelected()
                CadObj.Repaint()
                Exit Sub
            End If
            If dlg.TreeViewChangeName.SelectedNode IsNot Nothing Then
                ' Only depth-2 nodes (root is 0) are targets. Other nodes return with the
                ' selection left in place.
                If dlg.TreeViewChangeName.SelectedNode.Level <> 2 Then Exit Sub

                Dim type As Integer = 0
                ' In "all" mode the node Name is a class id. Id 0 stays type 0, and any other id
                ' maps to a per-paper public item, which is created with its property rows when
                ' IsRepeatIns_cpt_item returns -1. Otherwise the node Name is the type itself.
                If dlg.RadioBtnAll.Checked Then
                    Dim classid As Integer = CInt(dlg.TreeViewChangeName.SelectedNode.Name)
                    If classid = 0 Then
                        type = 0
                    Else
                        Dim pubtype As Integer = g_ProperParam.IsRepeatIns_cpt_item(classid, CadObj.CurPaper)
                        If pubtype = -1 Then
                            pubtype = g_ProperParam.InsertIns_cpt_item(classid, CadObj.CurPaper)
                            g_ProperParam.InsertIns_cpt_item_property(pubtype)
                        End If
                        type = pubtype
                    End If
                Else
                    type = CInt(dlg.TreeViewChangeName.SelectedNode.Name)
                End If
                CadObj.NewStep()
                ChangeName(fids, type)
                SetInitState()
                CadObj.ClearSelected()
                CadObj.Repaint()
            End If
            End Using
        Else
            KeyPress(0)
        End If

    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' bChangeName stays True while DWcptReName fills the panel, and that method clears it at
        ' its end.
        g_ProperParam.bChangeName = True
        Dim repaintflag As Integer = 2
        ' Layers left over from an earlier pick with no current selection mean a fresh start.
        If SetToolClass.SelectFnos IsNot Nothing AndAlso CadObj.SelectFno Is Nothing Then
            SetInitState()
        End If
        CadObj.GetSelectedObj()
        If CadObj.SelectFno Is Nothing Then
            Exit Sub
        End If
        If CadObj.SelectFid Is Nothing Then
            Exit Sub
        End If
        ' The click's layers become SetToolClass.SelectFnos and the only selectable layers.
        SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)
        CadObj.SetTool(0, SetToolClass.SelectFnos)
        CadObj.SetCursor(2)
        SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)

        Dim grec As New CadLib.GraphyRec
        CadObj.GetRecByfid(CadObj.SelectFno(0), CadObj.SelectFid(0), grec)
        g_ProperParam.RaiseUserCtlEvent(grec.type)
        DWcptReName(grec.type)
        CadObj.Repaint(repaintflag)
    End Sub
    ''' <summary>
    ''' A negative type carries a public id as its magnitude, so -15 gives pub id 15. A non-negative
    ''' type is converted through GetPubId.
    ''' </summary>
    Public Sub DWcptReName(ByVal type As Integer)
        Dim typename As String = ""
        Dim reclassid As Integer = 0
        Dim classname As String = ""
        If type < 0 Then
            typename = Func.DBOperationClass.GetClassTypeNameBypubId(Math.Abs(type))
            reclassid = Math.Abs(type)
            classname = Func.DBOperationClass.GetClassNameByPubid(reclassid)
        Else
            typename = Func.DBOperationClass.GetClassTypeName(type)
            reclassid = Func.DBOperationClass.GetPubId(type)
            classname = Func.DBOperationClass.GetClassNameByPubid(reclassid)
        End If
        ' The two branches differ only in the key matched against grid column 0: the pub id when
        ' IsPub is set, the raw type otherwise. Selecting column 2 of that row makes it the
        ' current row.
        If g_ProperParam.IsPub Then
            g_ProperParam.ComboType.Text = typename
            g_ProperParam.ComboType.Enabled = False
            ''下拉框的index属性更改后会发生事件，载入对于的工程项
            LoadReNameCom(type)
            g_ProperParam.ComboClass.Text = classname
            ''选择当前构建所处的行，这样当用右键更改属性时会判定选择的构建
            For i As Integer = 0 To g_ProperParam.gridComponent.Rows.Count - 1
                If CInt(g_ProperParam.gridComponent.Rows(i).Cells(0).Value) = reclassid Then
                    g_ProperParam.gridComponent.CurrentCell = g_ProperParam.gridComponent.Rows(i).Cells(2)
                    Exit For
                End If
            Next
        Else
            g_ProperParam.ComboType.Text = typename
            g_ProperParam.ComboType.Enabled = False
            ''下拉框的index属性更改后会发生事件，载入对于的工程项
            LoadReNameCom(type)
            g_ProperParam.ComboClass.Text = classname
            ''选择当前构建所处的行，这样当用右键更改属性时会判定选择的构建
            For i As Integer = 0 To g_ProperParam.gridComponent.Rows.Count - 1
                If CInt(g_ProperParam.gridComponent.Rows(i).Cells(0).Value) = type Then
                    g_ProperParam.gridComponent.CurrentCell = g_ProperParam.gridComponent.Rows(i).Cells(2)
                    Exit For
                End If
            Next
        End If
        g_ProperParam.bChangeName = False
    End Sub
    ''' <summary>
    ''' Fills ComboClass with the classes a component may switch to. Interior and exterior wall
    ''' faces swap with each other, and ring, inverted and lintel beams form one group. Listed
    ''' single classes offer only themselves, and a non-negative type with an unlisted name leaves
    ''' the items unchanged.
    ''' </summary>
    Private Sub LoadReNameCom(ByVal type As Integer)
        If type < 0 Then
            Dim selectclassname As String = Func.DBOperationClass.GetClassNameByPubid(Math.Abs(type))
            If selectclassname = "内墙面" Or selectclassname = "外墙面" Then
                g_ProperParam.ComboClass.Items.Clear()
                g_ProperParam.ComboClass.Items.Add("内墙面")            '' 添加工程项
                g_ProperParam.ComboClass.Items.Add("外墙面")
            Else
                g_ProperParam.ComboClass.Items.Clear()
                g_ProperParam.ComboClass.Items.Add(selectclassname)            '' 添加工程项
            End If
        Else
            Dim selectname As String = Func.DBOperationClass.GetClassName(type)
            Select Case selectname
                Case "内墙面", "外墙面"
                    g_ProperParam.ComboClass.Items.Clear()
                    g_ProperParam.ComboClass.Items.Add("内墙面")            '' 添加工程项
                    g_ProperParam.ComboClass.Items.Add("外墙面")
                Case "圈梁", "反梁", "过梁"
                    g_ProperParam.ComboClass.Items.Clear()
                    g_ProperParam.ComboClass.Items.Add("圈梁")
                    g_ProperParam.ComboClass.Items.Add("反梁")            '' 添加工程项
                    g_ProperParam.ComboClass.Items.Add("过梁")            '' 添加工程项
                Case "条形基础(桩承台)", "独立基础(桩承台)", "满堂基础(桩承台)", "基础梁", "屋面", "独立柱面", "天棚", "楼地面", "房间"
                    g_ProperParam.ComboClass.Items.Clear()
                    g_ProperParam.ComboClass.Items.Add(selectname)
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Returns the third character from the end as a string, so "ab12c" gives "1". Strings shorter
    ''' than three characters give Nothing.
    ''' </summary>
    Private Function GetValueIndex(ByVal str As String) As String
        Dim ret As String = Nothing
        If str.Length < 3 Then
            Return Nothing
        End If
        ret = str(str.Length - 3)
        Return ret
    End Function

    Private Sub SetInitState()
        Dim fnos As Integer() = Nothing
        ' The selectable layers come from the current paper's layer source. Nothing is passed when
        ' that lookup finds none.
        Func.PaperClass.GetFnosBylayerfrom(Func.PaperClass.Getlayerfrom(CadObj.CurPaper), fnos)
        If fnos Is Nothing Then
            CadObj.SetTool(0, Nothing)
        Else
            CadObj.SetTool(0, fnos)
        End If
        CadObj.SetTipInfo(1, "请选择要名称更换的构件")
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        CadObj.SetCursor(2)
        ' Unlike the height tool, the selection is not cleared here.
        SetToolClass.InitParam()
    End Sub
    Public Sub ChangeName(ByVal fids As Integer(), ByVal type As Integer)
        Dim classname As String = ""
        ' Type 0 maps straight to the class name "0墙". Every other type maps through its class
        ' name.
        If type = 0 Then
            classname = "0墙"
        Else
            classname = Func.DBOperationClass.GetClassName(type)
        End If
        Dim cptobj As BaseComponet = Nothing
        Try
            GetCPTClass(g_db, classname, cptobj)
            ' An unresolved class returns at once, skipping the clear, repaint and reset below.
            If cptobj Is Nothing Then Exit Sub
            cptobj.CadObj = CadObj

            cptobj.ChangeNameCPT(fids, type)
        Catch ex As Exception
            MsgBox(ex.Message)
            cptobj = Nothing
            CadObj.ClearSelected()
            CadObj.Repaint()
        End Try
        cptobj = Nothing
        CadObj.ClearSelected()
        CadObj.Repaint()
        SetInitState()
    End Sub

End Class
