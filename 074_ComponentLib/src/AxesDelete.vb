' Deletes a whole axis grid in two clicks. A left click picks any member, reads its record type,
' and highlights every object of that type across ten layer slots of the current paper. A right
' click then asks for confirmation and deletes them all in one step. The flag field carries the
' state between the two clicks, so a right click before anything is highlighted only resets the
' tool. GetAxesFidByType builds the lookup both clicks use: a Collection keyed by real layer
' number as a string, with each item a Collection of fids on that layer.
Option Strict Off
Option Explicit On
Public Class AxesDelete
    Inherits AxesClass
    ''' <summary>
    ''' True once LeftClick has highlighted a grid and it is waiting for right-click confirmation;
    ''' cleared after delete or cancel.
    ''' </summary>
    Dim flag As Boolean = False

    Public Sub New()

    End Sub

    Public Overrides Sub Init()
        SetMoveAxesLay(True)
        CadObj.SetTool(CadLib.ToolInfo.entrytool, Nothing, True)
        CadObj.SetCursor(CadLib.CursorType.selectobj)
        ' Any layer can be picked here, since SetTool gets Nothing instead of a layer list; the
        ' hint asks for the grid to delete.
        CadObj.SetTipInfo(CadLib.TipType.Tip1, "请选择要删除的轴网", "")
    End Sub

    Public Overrides Sub TextEnter(Value1 As String, Value2 As String)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If flag Then
            ' Answering anything but Yes clears the component mode, repaints and drops flag, so
            ' the next left click starts a new pick without deleting.
            Dim res As MsgBoxResult = MsgBox("是否确定删除轴网", vbYesNo)
            If res <> vbYes Then
                ReckonObj.SetComponentMode(ComponentType.None)
                CadObj.Repaint(CadLib.RepaintType.MemBmp)
                flag = False
                Exit Sub
            End If

            ' The lookup is rebuilt from the first selected object, so the deleted set is whatever
            ' shares that object's type at confirmation time.
            Dim rec = New CadLib.GraphyRec
            CadObj.GetRecByfid(CadObj.SelectFno(0), CadObj.SelectFid(0), rec)
            Dim dic As Collection = New Collection
            GetAxesFidByType(CadObj.CurPaper, rec.type, dic)

            ' One NewStep before the loop groups every deletion into a single step.
            CadObj.NewStep()

            ' Slots 1 to 10 are mapped to real layer numbers; a layer with no entry in dic held no
            ' objects of that type and is skipped.
            For CNO As Integer = 1 To 10
                Dim tempCNO As Integer = GetRealCNO(CadObj.CurPaper, CNO)
                If dic.Contains(CStr(tempCNO)) Then
                    For Each fid As Integer In CType(dic(CStr(tempCNO)), Collection)
                        CadObj.DeleteObject(tempCNO, fid)
                    Next
                End If
            Next

            ReckonObj.SetComponentMode(ComponentType.None)
            CadObj.Repaint(CadLib.RepaintType.MemBmp)
            flag = False
        Else
            KeyPress(0)
            Exit Sub
        End If

    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        If flag = False Then
            ' A Nothing or empty selection leaves flag False, so the next left click simply tries
            ' again.
            CadObj.GetSelectedObj()
            If CadObj.SelectFno Is Nothing Then
                Exit Sub
            End If
            If CadObj.SelectFno.Length = 0 Then
                Exit Sub
            End If

            Dim rec = New CadLib.GraphyRec
            CadObj.GetRecByfid(CadObj.SelectFno(0), CadObj.SelectFid(0), rec)
            Dim dic As Collection = New Collection
            GetAxesFidByType(CadObj.CurPaper, rec.type, dic)

            For CNO As Integer = 1 To 10
                Dim tempCNO As Integer = GetRealCNO(CadObj.CurPaper, CNO)
                If dic.Contains(CStr(tempCNO)) Then
                    For Each fid As Integer In CType(dic(CStr(tempCNO)), Collection)
                        CadObj.AppendSelected(tempCNO, fid, False)
                    Next
                End If
            Next
            flag = True
            CadObj.SetTipInfo(CadLib.TipType.Tip1, "请单击右键确认删除", "")
        End If

    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    ''' <summary>
    ''' Only layers where GetFidsByType returns fids get an entry, so callers must test Contains
    ''' before indexing. A slot mapped to real layer 12 is stored under the key "12". Collection.Add
    ''' throws on a repeated key, so each slot must map to a distinct real layer.
    ''' </summary>
    Private Sub GetAxesFidByType(ByVal AxesPaper As Integer, ByVal type As Integer, ByRef fnofids As Collection)
        For CNO As Integer = 1 To 10
            Dim tempCNO As Integer = GetRealCNO(AxesPaper, CNO)
            Dim fids() As Integer = Nothing
            Me.GetFidsByType(tempCNO, CadObj, type, fids)
            If fids IsNot Nothing Then
                Dim tempcol As Collection = New Collection
                For j As Integer = 0 To fids.Length - 1
                    tempcol.Add(fids(j))
                Next
                fnofids.Add(tempcol, CStr(tempCNO))
            End If
        Next

    End Sub
End Class
