' Deletes the components selected on the current paper. Left clicks collect the selection: picking
' a CAD entity limits further picking to CAD layers, while picking a component limits it to the
' layers of the first pick. A right click then hands each selected item to the component class
' that owns its layer, which deletes it, and then resets the tool. Pressing S sets
' SetToolClass.IsSameCPT, and Esc (or key code 0) resets the selection.
Imports CADIntoLib
Imports SolvoTixLib
Imports CadLib
Imports SolvoTixLib.DeleteCPTComponent
Imports SolvoTixLib.SetToolClass
Public Class DeleteComponent
    Inherits BaseComponet

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' This command's own Delete does nothing and reports success; the real deletion is done by the
    ''' handlers that RightClick looks up.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Return True
    End Function
    Public Overrides Sub Init()
        SetInitState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' With nothing selected, a right click behaves like Esc.
        If CadObj.SelectFno Is Nothing OrElse CadObj.SelectFno.Length = 0 Then
            Me.KeyPress(0)
            Exit Sub
        End If
        CadObj.NewStep()
        Dim realfno As Integer = 0, cls As BaseComponet = Nothing
        realfno = 0
        Dim paperid As Integer = 0
        Dim fno As Integer
        Dim classfno As Integer
        For i As Integer = 0 To CadObj.SelectFno.Length - 1
            ' Each selected number is split into a layer number and a paper id. From the layer
            ' number, GetCPTClassByFno returns the class's layer number and its handler in cls;
            ' GetRealFno then finds the real layer number on that paper, which is passed to the
            ' handler.
            fno = Func.LayerObjectClass.GetFNO(CadObj.SelectFno(i))
            paperid = Func.LayerObjectClass.GetPaperIdByFno(CadObj.SelectFno(i))
            Try
                classfno = BaseComponet.GetCPTClassByFno(fno, cls)
                realfno = CadObj.GetRealFno(paperid, classfno)
                ' Both branches give the handler this CadObj before calling Delete; DXFEntity goes
                ' through a cast so that its own CadObj member is the one set.
                If TypeOf cls Is DXFEntity Then
                    CType(cls, DXFEntity).CadObj = CadObj
                    cls.Delete(realfno, CadObj.SelectFid(i))
                Else
                    cls.CadObj = CadObj
                    cls.Delete(realfno, CadObj.SelectFid(i))
                End If
            Finally
                ' cls is cleared after every item, even if a lookup throws, so each item starts
                ' without the previous handler.
                cls = Nothing
            End Try
        Next
        SetInitState()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub MouseDown(ByVal p As System.Drawing.Point)
        CadObj.GetSelectedObj()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim fno As Integer
        Dim repaintkey As Integer = 2
        ' If an earlier pick is recorded but CadObj has lost its selection, the state is reset
        ' before selecting again.
        If SelectFnos IsNot Nothing AndAlso CadObj.SelectFno Is Nothing Then
            Call SetInitState()
        End If
        CadObj.GetSelectedObj()  '将符合选择CPT的对象加入选择记录里
        If CadObj.SelectFno Is Nothing Then
            Exit Sub
        End If
        If CadObj.SelectFid Is Nothing Then
            Exit Sub
        End If

        fno = Func.LayerObjectClass.GetFNO(CadObj.SelectFno(0))
        ' Layer numbers at or above CADFNO belong to CAD entities. Picking one switches the tool
        ' to CAD layers only and adds back only the selected items on those layers, so CAD
        ' entities and components are never deleted in the same batch.
        If fno >= BaseComponet.CADFNO Then
            Dim fnos() As Integer = Nothing
            GetCADFno(fnos)
            CadObj.SetTool(ToolInfo.auto_select, fnos, True)
            CadObj.SetCursor(CursorType.Pick)
            Dim selectfno() As Integer = CadObj.SelectFno
            Dim selectfid() As Integer = CadObj.SelectFid
            For k As Integer = 0 To CadObj.SelectFno.Length - 1
                fno = Func.LayerObjectClass.GetFNO(CadObj.SelectFno(k))
                If fno >= BaseComponet.CADFNO Then
                    CadObj.AppendSelected(selectfno(k), selectfid(k), False)
                End If
            Next
            CadObj.Repaint(repaintkey)
            Exit Sub
        End If
        ' On the first component pick, its layers are recorded; later picks are limited to those
        ' layers through SelectFnos.
        If SelectFnos Is Nothing Then
            Call AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
            Call Me.SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)
        Else
            CadObj.SetTool(ToolInfo.auto_select, SelectFnos, True)
            CadObj.SetCursor(CursorType.Pick)
            Me.SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SelectFnos)
            CadObj.Repaint(repaintkey)
        End If
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)

    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        If "s"c = Chr(key) Or "S"c = Chr(key) Then
            SetToolClass.IsSameCPT = True
        ElseIf key = 27 Or key = 0 Then   'ESC
            ResetState()
        End If
    End Sub
    ''' <summary>
    ''' Looks up the pid of the current paper in prj_paper and returns True only when it is 0. A
    ''' failed query or a missing row gives False.
    ''' </summary>
    Private Function IsAxesPaper() As Boolean
        Dim ds As DataSet = Nothing
        Dim SqlString As String = "select pid from prj_paper where id=?"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(CadObj.CurPaper, Nothing, Nothing, Nothing)
        If Not PubModule.g_db.QueryInterfacePara(SqlString, ds, "是否是轴网图纸出错！") Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        If CInt(ds.Tables(0).Rows(0).Item(0)) = 0 Then
            Return True
        End If
        Return False
    End Function
    Private Sub SetInitState()
        Dim fnos() As Integer = Nothing
        Func.PaperClass.GetFnosBylayerfrom(Func.PaperClass.Getlayerfrom(CadObj.CurPaper), fnos)
        GetCADFno(fnos)
        GetAssistanCPTClassFno(CadObj.CurPaper, fnos)
        ' When no layers are collected, the auto-select tool is set with Nothing in place of a
        ' layer list.
        If fnos Is Nothing Then
            CadObj.SetTool(ToolInfo.auto_select, Nothing, True)
        Else
            CadObj.SetTool(ToolInfo.auto_select, fnos, True) '选择所有可删除的实体对象
        End If
        CadObj.SetCursor(CursorType.Pick)
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        CadObj.SetTipInfo(TipType.Alert, "请选择构件", "")
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        InitParam()
    End Sub
End Class
