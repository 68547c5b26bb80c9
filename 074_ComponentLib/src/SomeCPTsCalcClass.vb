' Acts as a CAD tool for picking components on the current paper and showing their computation
' results. Left clicks build up a selection through CadObj and the shared SetToolClass state. A
' right click filters that selection into SelectFnos/SelectFids, then either recalculates it
' through CPTCalc or loads the stored rows from ins_compute_result. The result is a nested
' Collection that is handed to SomeCPTResultForm together with converted fnos. The tool then
' clears its fields and calls SetInitState so the next selection starts fresh. Pressing S switches
' SetToolClass to same-name selection, and Escape or key 0 resets the tool.
Imports Func
Imports SqlDB
Imports CadLib
Imports System.Data.SqlClient
Imports CPTCalc
Partial Public Class SomeCPTsCalcClass
    Inherits BaseComponet
    ''' <summary>
    ''' These are parallel arrays, so the same index pairs a fno with its fid. RightClick fills them
    ''' through Filterfnofids and SetFirstFnoFid fills them too; both are cleared after the result
    ''' form opens.
    ''' </summary>
    Dim SelectFnos As Integer() = Nothing
    Dim SelectFids As Integer() = Nothing

    ''' <summary>
    ''' Result is grouped by component class name, then by floorfrom, and the innermost collections
    ''' hold CountRecClass records. A new one is created on each right click and passed to the form.
    ''' </summary>
    Dim Result As New Collection

    ''' <summary>
    ''' firstFNO and firstFID are the reference pair that SetFirstFnoFid compares against; both
    ''' start at 0.
    ''' </summary>
    Dim firstFNO As Integer = 0
    Dim firstFID As Integer = 0

    Public Sub New()

    End Sub
    Public Overrides Sub Init()
        SetInitState()
    End Sub
    ''' <summary>
    ''' This limits the object tool to the fnos of the current paper's layer, sets the selection
    ''' cursor and tips, and clears the trace and selection. It also resets SetToolClass. It runs on
    ''' Init, after the result form opens, and when a left click leaves nothing selected.
    ''' </summary>
    Private Sub SetInitState()
        Dim layerstr As Integer() = Nothing
        Call PaperClass.GetFnosBylayerfrom(PaperClass.Getlayerfrom(CadObj.CurPaper), layerstr)
        CadObj.SetTool(ToolInfo.ObjectTool, layerstr)
        CadObj.SetCursor(CursorType.SelectCursor)
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        CadObj.SetTipInfo(TipType.Info, "请选择构件")
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        Call SetToolClass.InitParam()
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' If either output stays Nothing, nothing usable was selected, so the Else branch resets
        ' the tool through KeyPress(0).
        Call Filterfnofids(CadObj.SelectFno, CadObj.SelectFid, SelectFnos, SelectFids)
        If Not (SelectFnos Is Nothing) AndAlso Not SelectFids Is Nothing Then

            Dim pcptclac As New CPTCalc.Calc
            pcptclac.Init(CadObj, g_db)
            Result = New Collection
            Dim IsReCalc As New IsReCalcForm
            ' OK means recalculate. Any other answer loads the stored results through GetResult
            ' instead.
            If (IsReCalc.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                Dim wbprog As New MarqueeProgressClass
                ' Finally closes the progress display even when CalcSomeCPT throws. An error is
                ' reported and the form is not opened.
                Try
                    Dim pwb As New CPTCalc.CalcClass
                    wbprog.StartProgress("正在计算")
                    Call pwb.CalcSomeCPT(CadObj, SelectFnos, SelectFids, CadObj.CurPaper, Result)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Return
                Finally
                    wbprog.EndProgress()
                End Try
            Else
                Call GetResult(SelectFnos, SelectFids, Result)
            End If

            '查选
            Dim selectfnoss() As Integer = Nothing
            ' selectfnoss grows by one on each pass, so index i always exists and stays aligned
            ' with SelectFnos. A negative type holds a public id and is negated before lookup, so
            ' type -5 looks up id 5.
            For i As Integer = 0 To SelectFnos.Length - 1
                Dim pcptrect As New GraphyRec
                Call CadObj.GetRecByfid(SelectFnos(i), SelectFids(i), pcptrect)
                Dim tempcptclass As String = ""
                If pcptrect.type < 0 Then
                    tempcptclass = DBOperationClass.GetClassNameByPubid(-pcptrect.type)
                Else
                    tempcptclass = DBOperationClass.GetClassName(pcptrect.type)
                End If
                ' The class order is combined with the original fno by Swalefno. The form gets
                ' these converted fnos but the unconverted fids.
                Dim pubidorder As Integer = BaseComponet.GetCPTClass(g_db, tempcptclass, Nothing)
                If selectfnoss Is Nothing Then
                    ReDim selectfnoss(0)
                Else
                    ReDim Preserve selectfnoss(selectfnoss.Length)
                End If
                selectfnoss(i) = LayerObjectClass.Swalefno(SelectFnos(i), pubidorder)
            Next
            Dim pform As New SomeCPTResultForm
            pform.Result = Result
            pform.CadObj = CadObj
            pform.Fnos = selectfnoss
            pform.Fids = SelectFids
            ' The selection is cleared before the form is shown. The fields are then nulled so a
            ' later right click cannot reuse this selection.
            CadObj.ClearSelected(True)
            pform.Show()
            SelectFnos = Nothing
            SelectFids = Nothing
            Call SetInitState()
        Else
            Call KeyPress(0)
        End If

    End Sub
    ''' <summary>
    ''' Result is set to Nothing first. It stays Nothing when the filtered fid list is empty, and
    ''' the caller then passes Nothing to the form. Otherwise one parameterized query is run per
    ''' fid.
    ''' </summary>
    Private Sub GetResult(ByVal fnos As Integer(), ByVal fids As Integer(), ByRef Result As Collection)
        Result = Nothing

        Dim pds As DataSet

        Dim Test1 As Integer() = Nothing
        Dim Test2 As Integer() = Nothing
        Call Filterfnofids(fnos, fids, Test1, Test2)
        If Test2 Is Nothing Then
            Exit Sub
        End If

        Dim sqlresult As String

        pds = Nothing
        sqlresult = "select * from ins_compute_result where fid=?"
        Result = New Collection
        For h As Integer = 0 To Test2.Length - 1

            pds = Nothing
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Test2(h))

            ' The error text is empty. A failed query or an empty result just skips that fid.
            g_db.QueryInterfacePara(sqlresult, pds, "")

            If pds Is Nothing OrElse pds.Tables(0).Rows.Count = 0 Then
            Else
                For i As Integer = 0 To pds.Tables(0).Rows.Count - 1
                    Dim inscomprec As New CptLib.CountRecClass
                    inscomprec.pid = pds.Tables(0).Rows(i).Item("pid")
                    inscomprec.floorfrom = pds.Tables(0).Rows(i).Item("floorfrom")
                    inscomprec.floorto = pds.Tables(0).Rows(i).Item("floorto")
                    inscomprec.paperName = pds.Tables(0).Rows(i).Item("papername")
                    inscomprec.cptClass = pds.Tables(0).Rows(i).Item("cptclass")
                    inscomprec.fno = pds.Tables(0).Rows(i).Item("fno")
                    inscomprec.fid = pds.Tables(0).Rows(i).Item("fid")
                    inscomprec.name = pds.Tables(0).Rows(i).Item("name")
                    inscomprec.position = pds.Tables(0).Rows(i).Item("position")
                    inscomprec.formula = pds.Tables(0).Rows(i).Item("formula")
                    inscomprec.result = pds.Tables(0).Rows(i).Item("result")
                    inscomprec.pfid = pds.Tables(0).Rows(i).Item("pfid")
                    inscomprec.OrderId = pds.Tables(0).Rows(i).Item("OrderId")
                    ' Rows with the same cptclass share one outer entry, and rows that also share
                    ' floorfrom land in the same inner collection, in query order. Two rows of
                    ' class A with floorfrom 1 and 2 therefore give Result(A) two inner
                    ' collections.
                    If Result.Contains(inscomprec.cptClass) = False Then
                        Result.Add(New Collection, inscomprec.cptClass)
                    End If
                    Dim paperforms As Collection = Result.Item(inscomprec.cptClass)
                    If paperforms.Contains(inscomprec.floorfrom) = False Then
                        paperforms.Add(New Collection, inscomprec.floorfrom)
                    End If

                    Dim forminscom As Collection = paperforms.Item(inscomprec.floorfrom)
                    forminscom.Add(inscomprec)
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' A leftover SetToolClass selection with nothing selected in the CAD view means a new pick is
    ''' starting, so the tool is reinitialised before reading the selection.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not SetToolClass.SelectFnos Is Nothing AndAlso CadObj.SelectFno Is Nothing Then
            SetInitState()
        End If

        CadObj.GetSelectedObj()


        ' With no SetToolClass fnos yet, this click is the first pick and records them. Later
        ' clicks restrict the tool to those fnos and extend the selection from them.
        If SetToolClass.SelectFnos Is Nothing Then
            AddSelectObj(CadObj.SelectFno, CadObj.SelectFid)
            Call SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)
        Else
            CadObj.SetTool(ToolInfo.ObjectTool, SetToolClass.SelectFnos)
            CadObj.SetCursor(CursorType.SelectCursor)
            Call SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)
        End If
        ' An empty selection after the click fully resets the tool and repaints.
        If (CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0) Then
            Call SetInitState()
            Call KeyPress(0)
            CadObj.Repaint(1)
            Return
        End If

        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' This keeps only the pairs whose fno equals firstFNO. Pairs whose fid differs from firstFID
    ''' are added once each, de-duplicated by fid, and the pair matching firstFID is added only the
    ''' first time, tracked by b. With firstFNO=3 and firstFID=10, fnos {3,3,4,3} and fids
    ''' {10,11,12,11} give SelectFnos {3,3} and SelectFids {10,11}. fids must be at least as long as
    ''' fnos.
    ''' </summary>
    Private Sub SetFirstFnoFid(ByVal fnos As Integer(), ByVal fids As Integer())
        SelectFnos = Nothing
        SelectFids = Nothing

        Dim b As Boolean
        Dim bb As Boolean

        b = False
        bb = False

        If fnos Is Nothing Then
            Return
        End If

        Dim i, j As Integer
        For i = 0 To fnos.Length - 1
            If fnos(i) = firstFNO Then
                If fids(i) <> firstFID Then
                    If SelectFnos Is Nothing Then
                        ReDim SelectFnos(0)
                        ReDim SelectFids(0)
                        SelectFnos(SelectFnos.Length - 1) = fnos(i)
                        SelectFids(SelectFids.Length - 1) = fids(i)
                    Else
                        bb = False
                        For j = 0 To SelectFnos.Length - 1
                            If fids(i) = SelectFids(j) Then
                                bb = True
                                Exit For
                            End If
                        Next
                        If bb = False Then
                            ReDim Preserve SelectFnos(SelectFnos.Length)
                            ReDim Preserve SelectFids(SelectFids.Length)

                            SelectFnos(SelectFnos.Length - 1) = fnos(i)
                            SelectFids(SelectFids.Length - 1) = fids(i)
                        End If
                    End If
                Else
                    If b = False Then
                        If SelectFnos Is Nothing Then
                            ReDim SelectFnos(0)
                            ReDim SelectFids(0)
                        Else
                            ReDim Preserve SelectFnos(SelectFnos.Length)
                            ReDim Preserve SelectFids(SelectFids.Length)
                        End If
                        SelectFnos(SelectFnos.Length - 1) = fnos(i)
                        SelectFids(SelectFids.Length - 1) = fids(i)
                        b = True
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' The first fno is the start component. The CAD selection is cleared before matching, so when
    ''' nothing matches the selection stays empty.
    ''' </summary>
    Private Sub SetFirstSelectCpt(ByVal fnos As Integer(), ByVal fids As Integer())
        If fnos Is Nothing Then
            Return
        End If
        CadObj.ClearSelected(True)

        Dim tempfids As Integer() = Nothing
        Dim tempfnos As Integer() = Nothing

        Call GetStartCptFnoFid(fnos(0), fnos, fids, tempfnos, tempfids)

        If tempfids Is Nothing Or tempfnos Is Nothing Then
            Return
        End If

        CadObj.SelectFno = tempfnos
        CadObj.SelectFid = tempfids

        AddSelectObj(CadObj.SelectFno, CadObj.SelectFid)
    End Sub

    ''' <summary>
    ''' This appends to temfnos and temfids the pairs whose fno appears in SelectFnos. When the base
    ''' fno of startFno is one of the three DoorClass codes, the pair must also share the pen code
    ''' of startFno/fids(0). A pen code of 0 means pen codes are ignored. A Nothing input or a
    ''' failed object lookup returns at once, and a lookup failure can leave partial output.
    ''' </summary>
    Private Sub GetStartCptFnoFid(ByVal startFno As Integer, ByVal fnos As Integer(), ByVal fids As Integer(), ByRef temfnos As Integer(), ByRef temfids As Integer())
        If fnos Is Nothing Or fids Is Nothing Or SelectFnos Is Nothing Then
            Return
        End If
        Dim pgrap As GraphicsBlock = Nothing
        Dim pcode As Integer = 0
        If LayerObjectClass.GetFNO(startFno) = DoorClass.MFCNO Or LayerObjectClass.GetFNO(startFno) = DoorClass.MCNO1 Or LayerObjectClass.GetFNO(startFno) = DoorClass.MCNO Then
            pgrap = CadObj.GetObjValue(startFno, fids(0))
            If pgrap Is Nothing Then Return
            pcode = pgrap.PenCode
        End If
        Dim i As Integer = 0
        Dim j As Integer = 0
        If pcode <> 0 Then
            For i = 0 To fnos.Length - 1
                j = 0
                ' The loop leaves j equal to SelectFnos.Length when nothing matches. With
                ' SelectFnos {5,7}, fno 7 stops at j=1 and is kept, while fno 9 ends at j=2 and is
                ' skipped.
                For j = 0 To SelectFnos.Length - 1
                    If fnos(i) = SelectFnos(j) Then
                        Exit For
                    End If
                Next
                If j < SelectFnos.Length Then
                    pgrap = CadObj.GetObjValue(fnos(i), fids(i))
                    If pgrap Is Nothing Then Return
                    If pcode = pgrap.PenCode Then
                        If temfids Is Nothing Then
                            ReDim temfids(0)
                            ReDim temfnos(0)
                        Else
                            ReDim Preserve temfids(temfids.Length)
                            ReDim Preserve temfnos(temfnos.Length)
                        End If

                        temfids(temfids.Length - 1) = fids(i)
                        temfnos(temfnos.Length - 1) = fnos(i)
                    End If
                End If
            Next
        Else
            For i = 0 To fnos.Length - 1
                j = 0
                For j = 0 To SelectFnos.Length - 1
                    If fnos(i) = SelectFnos(j) Then
                        Exit For
                    End If
                Next
                If j < SelectFnos.Length Then
                    If temfids Is Nothing Then
                        ReDim temfids(0)
                        ReDim temfnos(0)
                    Else
                        ReDim Preserve temfids(temfids.Length)
                        ReDim Preserve temfnos(temfnos.Length)
                    End If

                    temfids(temfids.Length - 1) = fids(i)
                    temfnos(temfnos.Length - 1) = fnos(i)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' S in either case sets the same-component flag. Key 27 (Escape) and 0 reset the tool, and 0
    ''' is what RightClick and LeftClick pass to force that reset.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If "s"c = Chr(key) Or "S"c = Chr(key) Then
            SetToolClass.IsSameCPT = True
        ElseIf key = 27 Or key = 0 Then
            ResetState()
        End If
    End Sub

End Class
