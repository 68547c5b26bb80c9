' Lets the user pick beams and foundation beams on a CAD drawing and, on right-click, rebuilds
' each picked member whose pen code is one above its layer's pen code, so the member is drawn with
' the layer's pen code. Init resolves eight layer codes into drawing-specific codes and hands them
' to SetInitState, which enables container selection on those layers. LeftClick adds picks to the
' selection, and RightClick groups the picks into two fid sets. For each member that matches,
' RightClick re-adds its four layer objects under one new fid with the corrected pen, then deletes
' the old objects. Leave and KeyPress clear or reset the tool.
Partial Public Class ChangleGirderColorClass
    Inherits BaseComponet

    ''' <summary>
    ''' Base numbers for the four beam layers (301–304) and the four foundation-beam layers
    ''' (809–812); code compares only the Real* values resolved from these.
    ''' </summary>
    Public Shared LCNO As Integer = 301
    Public Shared LCNO1 As Integer = 302
    Public Shared LFCNO As Integer = 303
    Public Shared MSCNO As Integer = 304

    Public Shared JCLCNO As Integer = 809
    Public Shared JCLCNO1 As Integer = 810
    Public Shared JCLFCNO As Integer = 811
    Public Shared JCLMSCNO As Integer = 812


    ''' <summary>
    ''' These defaults come from the one-argument GetRealCNO when the object is built; Init
    ''' overwrites all eight with paper-specific values.
    ''' </summary>
    Public RealLCNO As Integer = GetRealCNO(LCNO)
    Public RealLCNO1 As Integer = GetRealCNO(LCNO1)
    Public RealLFCNO As Integer = GetRealCNO(LFCNO)
    Public RealMSCNO As Integer = GetRealCNO(MSCNO)


    Public RealJCLCNO As Integer = GetRealCNO(JCLCNO)
    Public RealJCLCNO1 As Integer = GetRealCNO(JCLCNO1)
    Public RealJCLFCNO As Integer = GetRealCNO(JCLFCNO)
    Public RealJCLMSCNO As Integer = GetRealCNO(JCLMSCNO)


    ''' <summary>
    ''' Reports success for any input and does nothing.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Return True
    End Function

    Public Overrides Sub Init()
        Dim layerfrom As Integer = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)
        ' Beam layer codes are resolved against the paper named 结构平面图 in the current paper's layer
        ' range.
        Dim PaperId As Integer = Func.PaperClass.GetPaperId("结构平面图", layerfrom)
        '结构图
        RealLCNO = GetRealCNO(PaperId, LCNO)
        RealLCNO1 = GetRealCNO(PaperId, LCNO1)
        RealLFCNO = GetRealCNO(PaperId, LFCNO)
        RealMSCNO = GetRealCNO(PaperId, MSCNO)
        '基础梁图
        PaperId = Func.PaperClass.GetPaperId("建筑平面图", layerfrom)
        ' PaperId now refers to the 建筑平面图 paper, so the foundation-beam codes resolve against that
        ' paper instead.
        RealJCLCNO = GetRealCNO(PaperId, JCLCNO)
        RealJCLCNO1 = GetRealCNO(PaperId, JCLCNO1)
        RealJCLFCNO = GetRealCNO(PaperId, JCLFCNO)
        RealJCLMSCNO = GetRealCNO(PaperId, JCLMSCNO)

        ' SetInitState runs last because it copies the freshly resolved Real* values into CNOArry.
        SetInitState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        ' With nothing selected, the command resets and nothing is changed.
        If CadObj.SelectFno Is Nothing OrElse CadObj.SelectFid Is Nothing Then
            ResetState()
            Return
        End If
        Dim fid As Integer
        Dim fno As Integer

        ' Collections keyed by the fid string, so a member picked on several of its layers is
        ' handled once.
        Dim LiangFids As New Collection
        Dim JiChuLiangFids As New Collection
        For i As Integer = 0 To CadObj.SelectFid.Length - 1
            fid = CadObj.SelectFid(i)
            fno = CadObj.SelectFno(i)
            ' A fid goes to the beam set when its fno is one of the four beam layers; any other
            ' fno sends it to the foundation-beam set.
            If fno = RealLCNO OrElse fno = RealLCNO1 OrElse fno = RealLFCNO OrElse fno = RealMSCNO Then
                If Not LiangFids.Contains(CStr(fid)) Then
                    LiangFids.Add(fid, CStr(fid))
                End If
            Else
                If Not JiChuLiangFids.Contains(CStr(fid)) Then
                    JiChuLiangFids.Add(fid, CStr(fid))
                End If
            End If
        Next

        Dim ObjValue As CadLib.GraphicsBlock
        Dim unifid As Integer
        Dim IntPenCode As Integer
        ' One record is reused: each GetRecByfid call refills it before its fid is overwritten.
        Dim rec As New CadLib.GraphyRec

        ' VB Collection indexes start at 1.
        For i As Integer = 1 To LiangFids.Count
            fid = CInt(LiangFids(i))
            ObjValue = CadObj.GetObjValue(RealLCNO1, fid)
            CadObj.GetRecByfid(RealLCNO1, fid, rec)
            IntPenCode = Func.DBOperationClass.GetLayPenCode(rec.type)
            ' Only members drawn with the layer pen plus one are rebuilt; for example, with layer
            ' pen 5 an object at pen 6 is redrawn at 5, while one already at 5 is skipped.
            If ObjValue.PenCode = IntPenCode + 1 Then
                ' The four rebuilt layer objects share this single new fid, keeping them linked as
                ' one member.
                unifid = ProjFid.NextVal()
                ObjValue = CadObj.GetObjValue(RealLCNO, fid)
                CadObj.GetRecByfid(RealLCNO, fid, rec)
                ObjValue.PenCode = IntPenCode
                rec.fid = unifid
                AddGraphy(ObjValue, RealLCNO, rec)
                ObjValue = CadObj.GetObjValue(RealLCNO1, fid)
                CadObj.GetRecByfid(RealLCNO1, fid, rec)
                rec.fid = unifid
                ObjValue.PenCode = IntPenCode
                ' On this layer the fill pattern is also set to the layer pen code.
                ObjValue.PatternCode = IntPenCode
                AddGraphy(ObjValue, RealLCNO1, rec)

                ObjValue = CadObj.GetObjValue(RealLFCNO, fid)
                CadObj.GetRecByfid(RealLFCNO, fid, rec)
                rec.fid = unifid
                ObjValue.PenCode = IntPenCode
                AddGraphy(ObjValue, RealLFCNO, rec)

                ObjValue = CadObj.GetObjValue(RealMSCNO, fid)
                CadObj.GetRecByfid(RealMSCNO, fid, rec)
                rec.fid = unifid
                ObjValue.PenCode = IntPenCode
                AddGraphy(ObjValue, RealMSCNO, rec)

                ' Deletion uses the old fid, still held in fid, and runs only after every copy has
                ' been added.
                CadObj.DeleteObject(RealLCNO, fid)
                CadObj.DeleteObject(RealLCNO1, fid)
                CadObj.DeleteObject(RealLFCNO, fid)
                CadObj.DeleteObject(RealMSCNO, fid)
            End If
        Next
        ' Same rebuild for foundation beams, checked on the RealJCLCNO1 layer.
        For i As Integer = 1 To JiChuLiangFids.Count
            fid = CInt(JiChuLiangFids(i))
            ObjValue = CadObj.GetObjValue(RealJCLCNO1, fid)
            CadObj.GetRecByfid(RealJCLCNO1, fid, rec)
            IntPenCode = Func.DBOperationClass.GetLayPenCode(rec.type)
            If ObjValue.PenCode = IntPenCode + 1 Then
                unifid = ProjFid.NextVal()
                ObjValue = CadObj.GetObjValue(RealJCLCNO, fid)
                CadObj.GetRecByfid(RealJCLCNO, fid, rec)
                ObjValue.PenCode = IntPenCode
                rec.fid = unifid
                AddGraphy(ObjValue, RealJCLCNO, rec)
                ObjValue = CadObj.GetObjValue(RealJCLCNO1, fid)
                CadObj.GetRecByfid(RealJCLCNO1, fid, rec)
                rec.fid = unifid
                ObjValue.PenCode = IntPenCode
                ObjValue.PatternCode = IntPenCode
                AddGraphy(ObjValue, RealJCLCNO1, rec)

                ObjValue = CadObj.GetObjValue(RealJCLFCNO, fid)
                CadObj.GetRecByfid(RealJCLFCNO, fid, rec)
                rec.fid = unifid
                ObjValue.PenCode = IntPenCode
                AddGraphy(ObjValue, RealJCLFCNO, rec)

                ObjValue = CadObj.GetObjValue(RealJCLMSCNO, fid)
                CadObj.GetRecByfid(RealJCLMSCNO, fid, rec)
                rec.fid = unifid
                ObjValue.PenCode = IntPenCode
                AddGraphy(ObjValue, RealJCLMSCNO, rec)

                CadObj.DeleteObject(RealJCLCNO, fid)
                CadObj.DeleteObject(RealJCLCNO1, fid)
                CadObj.DeleteObject(RealJCLFCNO, fid)
                CadObj.DeleteObject(RealJCLMSCNO, fid)
            End If
        Next

        ' Re-arms selection and clears the picked set, so the next pick starts fresh.
        SetInitState()
        CadObj.Repaint(1)

    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        ' Left clicks only add to the selection; nothing changes until a right click.
        AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)

    End Sub

    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    ''' <summary>
    ''' Prompts the user and restricts selection to the eight resolved layer codes, in
    ''' beam-then-foundation order.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(CadLib.TipType.命令提示, "请选择梁或者基础梁", "")
        ReDim CNOArry(7)
        CNOArry(0) = RealLCNO
        CNOArry(1) = RealLCNO1
        CNOArry(2) = RealLFCNO
        CNOArry(3) = RealMSCNO
        CNOArry(4) = RealJCLCNO
        CNOArry(5) = RealJCLCNO1
        CNOArry(6) = RealJCLFCNO
        CNOArry(7) = RealJCLMSCNO
        ' Enables container selection on the layers held in CNOArry.
        CadObj.SetTool(CadLib.ToolInfo.ContainSelect, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.Select)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
    End Sub
End Class
