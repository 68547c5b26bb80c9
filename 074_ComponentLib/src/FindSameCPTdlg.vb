' Finds objects on the floor of the current paper that match other objects, groups them, and lists
' the groups in a grid so the extra copies can be located or deleted. On load, the form collects
' the fids of each component kind from the papers of that floor into a collection keyed by kind
' number. It then uses each object not yet claimed as a base and searches its bounding window for
' matches. Boards match on overlap area and crossing heights, girders on containment and crossing
' heights, and every other kind on pen code and shape. The searches fill refids, SameCPTfids and
' SameCPTfnos. The grid and the delete button read that state, and the grid rows carry the base
' fid and the combined number back to the delete and locate handlers.
Imports Func
Imports System.Windows.Forms
Imports CadLib
Imports CadLib.CadCore

Public Class FindSameCPTdlg
    ''' <summary>
    ''' Must be assigned before the form is shown, because the Load handler and every search read
    ''' it.
    ''' </summary>
    Public CadObj As CadLib.CadCore
    ''' <summary>
    ''' fids already put into a group as copies, keyed by SameKey(fno, fid).
    ''' </summary>
    Private refids As New Collection
    ''' <summary>
    ''' Keyed by SameKey(fno, base fid). Each item is a Collection of fids that starts with the base
    ''' and continues with its copies.
    ''' </summary>
    Private SameCPTfids As New Collection '本构件内对应的相同构件的构件fid集合
    ''' <summary>
    ''' Keyed like SameCPTfids and holding the combined number the group was found under.
    ''' </summary>
    Private SameCPTfnos As New Collection '本构件内对应的相同构件fid的所在的fno
    ''' <summary>
    ''' Set in the Load handler before any grouping and read by GetBoardUpDownHeight, so the board
    ''' search depends on that order.
    ''' </summary>
    Public floorHeight As Integer = 0
    ''' <summary>
    ''' The steps run in a fixed order: floorHeight must exist before boards are grouped, and the
    ''' grid is filled only after all groups exist. Grouping is done once per opening of the form;
    ''' afterwards only deleting changes what is shown.
    ''' </summary>
    Private Sub FindSameCPTdlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim layerfrom As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        floorHeight = PaperClass.GetFloorHeight(layerfrom)
        Dim fnofids As Collection = Nothing
        ' fnofids is created inside Getfnofids and comes back ByRef, keyed by CStr of each kind
        ' number.
        Getfnofids(fnofids, layerfrom)
        ' This call is the only one that fills refids, SameCPTfids and SameCPTfnos, which every
        ' later step reads.
        CollationSameGraphy(fnofids, layerfrom)
        LoadSameGraphy()
    End Sub
    ''' <summary>
    ''' Adds one grid row per group. The cells are the base fid, three texts looked up from the base
    ''' object's type, the number of copies and the combined number. Example: a group holding base
    ''' 57 and copies 61 and 64 shows 2 in the count cell.
    ''' </summary>
    Private Sub LoadSameGraphy()
        If SameCPTfids.Count = 0 Then
            Exit Sub
        End If
        For i As Integer = 1 To SameCPTfids.Count
            Dim SameCPTfid As Collection = SameCPTfids(i)
            If SameCPTfid Is Nothing Then
                Continue For
            End If
            ' A group is created with its base and first copy together, so a group with fewer than
            ' two items has nothing to show.
            If SameCPTfid.Count < 2 Then
                Continue For
            End If
            Dim fno As Integer = SameCPTfnos.Item(i)
            Dim sGraphy As New GraphyRec
            ' The row text is read from the base, which is the first fid of the group.
            CadObj.GetRecByfid(fno, SameCPTfid.Item(1), sGraphy)

            Dim cptName As String
            Dim pubName As String
            Dim cptDes As String
            ' A negative type selects the lookups by pub id with its absolute value, so type -8
            ' looks up pub id 8. Zero or positive types use the lookups by type.
            If sGraphy.type < 0 Then
                cptName = DBOperationClass.GetClassNameByPubid(Math.Abs(sGraphy.type))
                pubName = DBOperationClass.GetPubNameByType(Math.Abs(sGraphy.type))
                cptDes = DBOperationClass.GetPubdescriptBytype(Math.Abs(sGraphy.type))
                grdCPtInfo.Rows.Add(CInt(SameCPTfid.Item(1)), cptName, pubName, cptDes, SameCPTfid.Count - 1, fno)
            Else
                Dim classname As String = DBOperationClass.GetClassName(sGraphy.type)
                Dim Name As String = DBOperationClass.GetNameByType(sGraphy.type)
                Dim descript As String = DBOperationClass.GetdescriptByType(sGraphy.type)
                grdCPtInfo.Rows.Add(CInt(SameCPTfid.Item(1)), classname, Name, descript, SameCPTfid.Count - 1, fno)
            End If
        Next
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        ' Clears the selection in CadObj and repaints it before the dialog closes.
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes every copy in the selected group but keeps the base object, then drops the row. The
    ''' group is found by rebuilding its key from the row: fno 300012 and fid 57 give "300012_57".
    ''' </summary>
    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        If grdCPtInfo.CurrentRow Is Nothing Then
            Exit Sub
        End If
        ' Cell 0 is the base fid and cell 5 is the combined number its objects were found under;
        ' the group is keyed by both.
        Dim fid As Integer = grdCPtInfo.CurrentRow.Cells(0).Value
        Dim fno As Integer = grdCPtInfo.CurrentRow.Cells(5).Value
        Dim SameCPTfidList As Collection = SameCPTfids.Item(SameKey(fno, fid))
        If SameCPTfidList Is Nothing Then
            Exit Sub
        End If
        ' NewStep is called once, before the loop, so all copies of the group are deleted after a
        ' single step is opened.
        CadObj.NewStep()
        For i As Integer = 1 To SameCPTfidList.Count
            ' The base is skipped by comparing values, so the object that the row names stays in
            ' the drawing.
            If CInt(SameCPTfidList.Item(i)) <> fid Then
                Delete(fno, CInt(SameCPTfidList.Item(i)))
            End If
        Next
        ' Only the grid row goes away. The group stays in SameCPTfids, and its copies stay in
        ' refids.
        grdCPtInfo.Rows.RemoveAt(grdCPtInfo.CurrentRow.Index)
        CadObj.Repaint(1)
    End Sub
    '删除构件
    Private Sub Delete(ByVal Curfno As Integer, ByVal fid As Integer)
        ' Picks a drawing class from the kind number decoded out of the combined number. That
        ' class then deletes the object, using the combined number and the fid.
        Dim DrawObj As BaseComponet = Nothing
        ' GetFNO turns the combined number back into the kind number that the cases test. Curfno
        ' itself is what DrawObj.Delete receives.
        Dim fno As Integer = LayerObjectClass.GetFNO(Curfno)
        Dim paperid As Integer = LayerObjectClass.GetPaperIdByFno(Curfno)
        Try

            Select Case fno
                Case BaseClass.TJCNO, BaseClass.TJCNO1, BaseClass.TJCNO2, BaseClass.TJFCNO
                    DrawObj = New DrawTTJClass
                Case DJCTClass.CTCNO, DJCTClass.CTFCNO
                    DrawObj = New DJCTClass
                Case LayMTJClass.MTCNO, LayMTJClass.MTFCNO
                    DrawObj = New LayMTJClass
                Case DrawJCLClass.JCLCNO, DrawJCLClass.JCLCNO1, DrawJCLClass.JCLFCNO
                    DrawObj = New DrawJCLClass
                Case WallClass.QCNO, WallClass.QCNO1, WallClass.QCNO2, WallClass.QFCNO
                    DrawObj = New WallClass
                Case DoorClass.MCNO, DoorClass.MCNO1, DoorClass.MFCNO
                    DrawObj = New SetMCDClass
                Case PoleClass.ZCNO, PoleClass.ZFCNO
                    DrawObj = New PoleClass
                Case GirderClass.LCNO, GirderClass.LCNO1, GirderClass.LFCNO
                    DrawObj = New GirderClass
                Case QFGGirderClass.QFGLCNO, QFGGirderClass.QFGLCNO1, QFGGirderClass.QFGLFCNO
                    DrawObj = New QFGGirderClass
                Case BoardClass.PBCNO, BoardClass.PBFCNO
                    DrawObj = New BoardClass
                Case DecorateClass.ZSCNO, DecorateClass.ZSFCNO, DecorateClass.ZSLABCNO
                    DrawObj = New DecorateClass
                Case WQJSJClass.JSJCNO, WQJSJClass.JSJFCNO
                    DrawObj = New WQJSJClass
                Case AssistanCPTClass.ACNO
                    DrawObj = New AssistanCPTClass
                Case BaoWenClass.BWCNO, BaoWenClass.BWFCNO, BaoWenClass.BWLABCNO
                    DrawObj = New BaoWenClass
                Case SKFSClass.SKFSCNO, SKFSClass.SKFSFCNO
                    DrawObj = New SKFSClass
                Case CBFSClass.CBFSCNO, CBFSClass.CBFSFCNO
                    DrawObj = New CBFSClass
                Case DBFSClass.DBFSCNO, DBFSClass.DBFSFCNO
                    DrawObj = New DBFSClass
                Case JZMJClass.JZMJCNO, JZMJClass.JZMJFCNO
                    DrawObj = New JZMJClass
                Case WQJSJClass.JSJCNO, WQJSJClass.JSJFCNO
                    DrawObj = New WQJSJClass
                Case PZCDClass.PZCDCNO, PZCDClass.PZCDFCNO
                    DrawObj = New PZCDClass
            End Select
            ' The new instance gets this form's CadObj before Delete is called on it.
            DrawObj.CadObj = CadObj
            DrawObj.Delete(Curfno, fid)
        Finally
            DrawObj = Nothing
        End Try
    End Sub
    Private Function SameKey(ByVal fno As Integer, ByVal fid As Integer) As String
        ' Joins the two numbers with an underscore, so fno 300012 and fid 57 give "300012_57". The
        ' separator keeps pairs such as (1, 23) and (12, 3) apart as "1_23" and "12_3".
        Return CStr(fno) & "_" & CStr(fid)
    End Function
    '得到位于图纸中的构件的实际构件号
    Private Function GetRealCNO(ByVal paperId As Integer, ByVal fno As Integer) As Integer
        ' Combines a paper id and a kind number into one number, so paper id 3 and kind 12 give
        ' 300012.
        Return paperId * 100000 + fno
    End Function
    '得到一层中的图纸的总对象(横跨层的图纸中只取位于这层的图形部分)
    '返回集合的Item(fno)----Integer(){总对象集合}
    Private Sub Getfnofids(ByRef fnofids As Collection, ByVal floorfrom As Integer)
        ' ZCNO objects come from paper 1 of the floor, LCNO and PBCNO from paper 2, and all other
        ' kinds from paper 3. Each kind is stored under CStr of its number, so each number may be
        ' added only once.
        fnofids = New Collection
        Dim paperId As Integer = PaperClass.GetPaperId(1, floorfrom)
        Getfnofids(paperId, PoleClass.ZCNO, fnofids)
        paperId = PaperClass.GetPaperId(2, floorfrom)
        Getfnofids(paperId, GirderClass.LCNO, fnofids)
        Getfnofids(paperId, BoardClass.PBCNO, fnofids)
        paperId = PaperClass.GetPaperId(3, floorfrom)
        Getfnofids(paperId, WallClass.QCNO, fnofids)
        Getfnofids(paperId, DoorClass.MCNO, fnofids)
        Getfnofids(paperId, BaseClass.TJCNO, fnofids)
        Getfnofids(paperId, LayMTJClass.MTCNO, fnofids)
        Getfnofids(paperId, DJCTClass.CTCNO, fnofids)
        Getfnofids(paperId, DrawJCLClass.JCLCNO, fnofids)
        Getfnofids(paperId, QFGGirderClass.QFGLCNO, fnofids)
        ' Decorations go through Getdecofnofids, which leaves out objects with pen code 15.
        Getdecofnofids(paperId, DecorateClass.ZSCNO, fnofids)
        Getfnofids(paperId, WQJSJClass.JSJCNO, fnofids)
        Getfnofids(paperId, JZMJClass.JZMJCNO, fnofids)
        Getfnofids(paperId, PZCDClass.PZCDCNO, fnofids)
        Getfnofids(paperId, BaoWenClass.BWCNO, fnofids)
    End Sub
    '得到一个图纸中的一个层对象中的所有图形对象
    Private Sub Getfnofids(ByVal paperId As Integer, ByVal hzFno As Integer, ByRef fnofids As Collection)
        Dim realCNO As Integer = GetRealCNO(paperId, hzFno)
        Dim fids() As Integer = Nothing
        ' GetAllObjs fills fids for the combined number of paper and kind.
        CadObj.GetAllObjs(realCNO, fids)
        ' A kind with no objects is left out of fnofids entirely, so callers test Contains before
        ' they read a kind.
        If fids Is Nothing OrElse fids.Length <= 0 Then
            Exit Sub
        End If
        Dim vFidS As New Collection
        For i As Integer = 0 To fids.Length - 1
            vFidS.Add(fids(i))
        Next
        If fnofids Is Nothing Then
            fnofids = New Collection
        End If
        ' Adding the same hzFno twice would throw, because the keys of a Collection must be
        ' unique.
        fnofids.Add(vFidS, CStr(hzFno))
    End Sub
    '得到一个图纸中的一个层对象中的所有装饰图形对象(笔号为15的除外)
    Private Sub Getdecofnofids(ByVal paperId As Integer, ByVal hzFno As Integer, ByRef fnofids As Collection)
        Dim realCNO As Integer = GetRealCNO(paperId, hzFno)
        Dim fids() As Integer = Nothing
        CadObj.GetAllObjs(realCNO, fids)
        If fids Is Nothing OrElse fids.Length <= 0 Then
            Exit Sub
        End If
        Dim vFidS As New Collection
        For i As Integer = 0 To fids.Length - 1
            ' An object whose value cannot be read is skipped rather than kept.
            Dim sGraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(realCNO, fids(i))
            If sGraphy Is Nothing Then
                Continue For
            End If
            If sGraphy.PenCode <> 15 Then
                vFidS.Add(fids(i))
            End If
        Next
        If fnofids Is Nothing Then
            fnofids = New Collection
        End If
        ' Unlike Getfnofids, this stores the list even when every object had pen code 15 and the
        ' list ends up empty.
        fnofids.Add(vFidS, CStr(hzFno))
    End Sub
    '相同属性的构件汇集，fnofids的Item(fno)-----Integer()(属性相同的集合)
    Private Sub CollationSameGraphy(ByVal fnofids As Collection, ByVal layerfrom As Integer)
        ' Walks each kind's fids in stored order and makes each fid not yet claimed as a copy the
        ' base of a search, so earlier objects become bases and later matches become their copies.
        ' In every block, the variable named paperId holds the combined number from GetRealCNO,
        ' and realFno holds the paper id that matches Getfnofids.
        If fnofids Is Nothing Then
            Exit Sub
        End If

        If fnofids.Contains(CStr(PoleClass.ZCNO)) Then

            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(PoleClass.ZCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(1, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, PoleClass.ZCNO)
                For j As Integer = 1 To fids.Count
                    ' A fid already recorded as a copy is not searched again, so it never becomes
                    ' the base of a group of its own.
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If

        If fnofids.Contains(CStr(GirderClass.LCNO)) Then
            ' The girder search receives the floor height as a parameter, computed here from
            ' layerfrom in the same way as the field.
            Dim girderFloorHeight As Integer = PaperClass.GetFloorHeight(layerfrom)
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(GirderClass.LCNO))

            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(2, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, GirderClass.LCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameGirderObj(paperId, fids(j), girderFloorHeight)
                Next
            End If
        End If

        ' Boards are read from paper 2, like girders, and use the overlap-and-height search.
        If fnofids.Contains(CStr(BoardClass.PBCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(BoardClass.PBCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(2, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, BoardClass.PBCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameBoardObj(paperId, fids(j))
                Next
            End If
        End If

        ' The remaining kinds all use GetSameObj, which compares pen code and shape but not
        ' height.
        If fnofids.Contains(CStr(WallClass.QCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(WallClass.QCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, WallClass.QCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(DoorClass.MCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(DoorClass.MCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, DoorClass.MCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(DecorateClass.ZSCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(DecorateClass.ZSCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, DecorateClass.ZSCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(BaoWenClass.BWCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(BaoWenClass.BWCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, BaoWenClass.BWCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(QFGGirderClass.QFGLCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(QFGGirderClass.QFGLCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, QFGGirderClass.QFGLCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(DJCTClass.CTCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(DJCTClass.CTCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, DJCTClass.CTCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(DrawJCLClass.JCLCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(DrawJCLClass.JCLCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, DrawJCLClass.JCLCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(LayMTJClass.MTCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(LayMTJClass.MTCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, LayMTJClass.MTCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(BaseClass.TJCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(BaseClass.TJCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, BaseClass.TJCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(SKFSClass.SKFSCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(SKFSClass.SKFSCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, SKFSClass.SKFSCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(CBFSClass.CBFSCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(CBFSClass.CBFSCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, CBFSClass.CBFSCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(DBFSClass.DBFSCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(DBFSClass.DBFSCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, DBFSClass.DBFSCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(JZMJClass.JZMJCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(JZMJClass.JZMJCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, JZMJClass.JZMJCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(WQJSJClass.JSJCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(WQJSJClass.JSJCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, WQJSJClass.JSJCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
        If fnofids.Contains(CStr(PZCDClass.PZCDCNO)) Then
            Dim fids As Collection = Nothing
            fids = fnofids.Item(CStr(PZCDClass.PZCDCNO))
            Dim paperId As Integer = 0
            Dim realFno As Integer = PaperClass.GetPaperId(3, layerfrom)
            If fids IsNot Nothing Then
                paperId = GetRealCNO(realFno, PZCDClass.PZCDCNO)
                For j As Integer = 1 To fids.Count
                    If refids.Contains(SameKey(paperId, fids(j))) Then
                        Continue For
                    End If
                    GetSameObj(paperId, fids(j))
                Next
            End If
        End If
    End Sub
    '判断二个构件是否交叉
    Public Function IsCross(ByVal upheight1 As Integer, ByVal downHeight1 As Integer, ByVal upheight2 As Integer, ByVal downHeight2 As Integer, ByRef CrossHeight As Integer) As Boolean

        ' Treats each pair of values as a vertical range from down to up and returns whether the
        ' two ranges overlap, putting the overlap length in CrossHeight. Example: 100..300 and
        ' 150..250 take the first branch and give 250 - 150 = 100.
        CrossHeight = 0
        If upheight1 > upheight2 Then
            ' The comparison is strict, so ranges that only touch, such as 200..300 and 100..200,
            ' are not a cross, and CrossHeight stays 0.
            If upheight2 > downHeight1 Then '根据有接触到的算交叉 
                If downHeight1 > downHeight2 Then
                    CrossHeight = upheight2 - downHeight1
                Else
                    CrossHeight = upheight2 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        ElseIf upheight1 < upheight2 Then
            If upheight1 > downHeight2 Then '根据有接触到的算交叉 
                If downHeight1 > downHeight2 Then
                    CrossHeight = upheight1 - downHeight1
                Else
                    CrossHeight = upheight1 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        Else
            ' Equal tops always count as a cross, with the overlap measured from the higher
            ' bottom: 100..300 and 200..300 give 300 - 200 = 100.
            If downHeight1 >= downHeight2 Then
                CrossHeight = upheight1 - downHeight1
            Else
                CrossHeight = upheight2 - downHeight2
            End If
            Return True
        End If
    End Function
    Private Sub GetBoardUpDownHeight(ByVal fno As Integer, ByVal fid As Integer, ByRef UpHeight As Integer, ByRef DownHeight As Integer)
        ' The top comes from UpDownHeightClass with the floorHeight field. The bottom is the top
        ' minus the thickness for the board's type, so top 3000 and thickness 120 give a bottom of
        ' 2880.
        Dim sGraphy As New GraphyRec
        CadObj.GetRecByfid(fno, fid, sGraphy)
        UpHeight = UpDownHeightClass.GetCptUpHeight(CadObj, fno, fid, floorHeight)
        Dim ply As Integer = GraphySizeClass.GetPly(sGraphy.type)
        DownHeight = UpHeight - ply
    End Sub
    '得到相同的板对象
    Public Sub GetSameBoardObj(ByVal fno As Integer, ByVal fid As Integer)
        ' Looks in the base board's bounding window for boards that overlap it by more than half
        ' the area of either board and whose height ranges cross its own. Each match is added to
        ' the base's group as a copy.
        Dim sGraphy As New CadLib.GraphyRec
        Dim cGraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, sGraphy)
        If cGraphy Is Nothing Then
            Exit Sub
        End If
        Dim UpHeight As Integer = 0
        Dim DownHeight As Integer = 0
        Call GetBoardUpDownHeight(fno, fid, UpHeight, DownHeight)
        Dim SecmbrVar As New CadLib.MBRVar
        ' The bounding rectangle of the base becomes the search window for candidates.
        LayerObjectClass.GetMbrValue(cGraphy, SecmbrVar)
        Dim fnoSec As Integer = fno
        Dim curfids() As Integer = Nothing
        CadObj.GetLayerObj(fnoSec, SecmbrVar.XMin, SecmbrVar.YMin, SecmbrVar.XMax, SecmbrVar.YMax, curfids, True)
        If curfids Is Nothing Then
            Exit Sub
        End If
        Dim cGraphy1 As CadLib.GraphicsBlock = Nothing
        For j As Integer = 0 To curfids.Length - 1

            ' The base is skipped by fid so it cannot be grouped with itself.
            If curfids(j) = fid Then
                Continue For
            End If
            If refids.Contains(SameKey(fno, curfids(j))) Then
                Continue For
            End If

            Dim sGraphy1 As New GraphyRec
            cGraphy1 = CadObj.GetObjValue(fnoSec, curfids(j), sGraphy1)
            If cGraphy1 Is Nothing Then
                Continue For
            End If
            Dim OverGraphy() As CadLib.UnionBlock = Nothing
            OverlayClass.GetOverGraphy(CadObj, cGraphy1, cGraphy, OverGraphy)
            If OverGraphy Is Nothing Then
                Continue For
            End If
            Dim AreaBoard1 As Double = 0
            ' The overlapping pieces are summed into one area.
            For k As Integer = 0 To OverGraphy.Length - 1
                AreaBoard1 += OverGraphy(k).CalcArea()
            Next

            ' A candidate is dropped only when the overlap is at most half of both areas. Example:
            ' with areas 10 and 30, an overlap of 6 passes because it is more than half of 10, but
            ' an overlap of 4 is dropped.
            If AreaBoard1 <= cGraphy1.CalcArea / 2 AndAlso AreaBoard1 <= cGraphy.CalcArea / 2 Then
                Continue For
            End If
            Dim upHeight1 As Integer = 0
            Dim DownHeight1 As Integer = 0

            ' Heights are checked after the area test, so they are read only for boards that
            ' overlap enough.
            GetBoardUpDownHeight(fno, curfids(j), upHeight1, DownHeight1)
            Dim iheight As Integer = 0
            If Not IsCross(UpHeight, DownHeight, upHeight1, DownHeight1, iheight) Then
                Continue For
            End If
            ' The group is keyed by SameKey(fno, fid), and its first item is always the base fid, which
            ' LoadSameGraphy shows and BtnDelete keeps. SameCPTfnos gets the number only once,
            ' when the group is created.
            Dim SameCPTfid As Collection = Nothing
            Dim groupKey As String = SameKey(fno, fid)
            If SameCPTfids.Contains(groupKey) Then
                SameCPTfid = SameCPTfids.Item(groupKey)
                ' Removing the group and adding it back under the same key moves it to the end of
                ' SameCPTfids. It is the same Collection object, so the copies found earlier stay
                ' in it.
                SameCPTfids.Remove(groupKey)
            Else
                SameCPTfid = New Collection
                SameCPTfid.Add(fid)
                SameCPTfnos.Add(fno, groupKey)
            End If
            SameCPTfid.Add(curfids(j))
            SameCPTfids.Add(SameCPTfid, groupKey)
            ' Recording the copy under its own key keeps it out of later searches and stops
            ' CollationSameGraphy from using it as a base.
            refids.Add(curfids(j), SameKey(fno, curfids(j)))
        Next
    End Sub
    '得到相同的梁对象
    Public Sub GetSameGirderObj(ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer)
        ' Looks in the base girder's bounding window for girders that pass the containment test
        ' with the base girder's width and whose height ranges cross the base's. Matches join the
        ' base's group in the same way as boards.
        Dim sGraphy As New CadLib.GraphyRec
        Dim cGraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, sGraphy)
        If cGraphy Is Nothing Then
            Exit Sub
        End If
        Dim girderWidth As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(sGraphy.type))
        Dim upHeight As Integer
        Dim DownHeight As Integer
        ' The base heights are read once, before the loop, and reused for every candidate.
        UpDownHeightClass.GetGirderUDHeight(CadObj, fno, fid, floorheight, upHeight, DownHeight)
        Dim SecmbrVar As New CadLib.MBRVar
        LayerObjectClass.GetMbrValue(cGraphy, SecmbrVar)
        Dim fnoSec As Integer = fno
        Dim curfids() As Integer = Nothing
        CadObj.GetLayerObj(fnoSec, SecmbrVar.XMin, SecmbrVar.YMin, SecmbrVar.XMax, SecmbrVar.YMax, curfids, True)
        If curfids Is Nothing Then
            Exit Sub
        End If
        Dim cGraphy1 As CadLib.GraphicsBlock = Nothing
        For j As Integer = 0 To curfids.Length - 1

            If curfids(j) = fid Then
                Continue For
            End If
            If refids.Contains(SameKey(fno, curfids(j))) Then
                Continue For
            End If
            Dim sGraphy1 As New GraphyRec
            cGraphy1 = CadObj.GetObjValue(fnoSec, curfids(j), sGraphy1)
            If cGraphy1 Is Nothing Then
                Continue For
            End If
            If Not OverlayClass.SrcObjContainDesObj(cGraphy, girderWidth, cGraphy1) Then
                Continue For
            End If

            Dim upHeight1 As Integer
            Dim DownHeight1 As Integer
            Dim iheight As Integer = 0

            ' Candidate heights use the same floor height as the base, so both ranges are measured
            ' on one scale.
            UpDownHeightClass.GetGirderUDHeight(CadObj, fnoSec, curfids(j), floorheight, upHeight1, DownHeight1)

            If Not IsCross(upHeight, DownHeight, upHeight1, DownHeight1, iheight) Then
                Continue For
            End If
            Dim SameCPTfid As Collection = Nothing
            Dim groupKey As String = SameKey(fno, fid)
            If SameCPTfids.Contains(groupKey) Then
                SameCPTfid = SameCPTfids.Item(groupKey)
                SameCPTfids.Remove(groupKey)
            Else
                SameCPTfid = New Collection
                SameCPTfid.Add(fid)
                SameCPTfnos.Add(fno, groupKey)
            End If
            SameCPTfid.Add(curfids(j))
            SameCPTfids.Add(SameCPTfid, groupKey)
            refids.Add(curfids(j), SameKey(fno, curfids(j)))
        Next
    End Sub
    '得到相同对象
    Public Sub GetSameObj(ByVal fno As Integer, ByVal fid As Integer)
        ' Groups the objects in the base's bounding window that have the same pen code and that
        ' IsSameGraphy reports as the same shape. No height or area test is made here.
        Dim sGraphy As New CadLib.GraphyRec
        Dim cGraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, sGraphy)
        If cGraphy Is Nothing Then
            Exit Sub
        End If
        Dim SecmbrVar As New CadLib.MBRVar
        LayerObjectClass.GetMbrValue(cGraphy, SecmbrVar)
        Dim fnoSec As Integer = fno
        Dim curfids() As Integer = Nothing
        CadObj.GetLayerObj(fnoSec, SecmbrVar.XMin, SecmbrVar.YMin, SecmbrVar.XMax, SecmbrVar.YMax, curfids, True)
        If curfids Is Nothing Then
            Exit Sub
        End If
        Dim cGraphy1 As CadLib.GraphicsBlock = Nothing
        For j As Integer = 0 To curfids.Length - 1
            If curfids(j) = fid Then
                Continue For
            End If
            If refids.Contains(SameKey(fno, curfids(j))) Then
                Continue For
            End If

            Dim sGraphy1 As New GraphyRec
            cGraphy1 = CadObj.GetObjValue(fnoSec, curfids(j), sGraphy1)
            If cGraphy1 Is Nothing Then
                Continue For
            End If
            ' Pen code is compared first, so IsSameGraphy runs only on candidates that already
            ' share it.
            If cGraphy1.PenCode = cGraphy.PenCode Then
                If Not LayerObjectClass.IsSameGraphy(cGraphy1, cGraphy) Then
                    Continue For
                End If
                Dim SameCPTfid As Collection = Nothing
                Dim groupKey As String = SameKey(fno, fid)
                If SameCPTfids.Contains(groupKey) Then
                    SameCPTfid = SameCPTfids.Item(groupKey)
                    SameCPTfids.Remove(groupKey)
                Else
                    SameCPTfid = New Collection
                    SameCPTfid.Add(fid)
                    SameCPTfnos.Add(fno, groupKey)
                End If
                SameCPTfid.Add(curfids(j))
                SameCPTfids.Add(SameCPTfid, groupKey)
                refids.Add(curfids(j), SameKey(fno, curfids(j)))
            End If
        Next
    End Sub

    Private Sub grdCPtInfo_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles grdCPtInfo.CellMouseDoubleClick
        ' Takes the fid and the combined number from cells 0 and 5 of the current row and asks
        ' CadObj to locate that base object in the drawing.
        If grdCPtInfo.CurrentRow Is Nothing Then
            Exit Sub
        End If
        Dim fid As Integer = grdCPtInfo.CurrentRow.Cells(0).Value
        Dim fno As Integer = grdCPtInfo.CurrentRow.Cells(5).Value
        CadObj.LocateGraphy(fno, fid)
    End Sub
End Class
