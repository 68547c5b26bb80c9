' Gathers the toggled wall edge lines on the current paper and passes them to each floor the user
' ticks. Init shows CopyDTJBdlg for the current paper and stops through ResetState unless OK is
' returned. CopyDTJB then collects the objects once and, for every checked floor, allots a paper
' id and hands that id and the collected array to the two-argument CopyDTJB overload. The
' collecting overloads share one ByRef array, which is filled in a fixed order.
Imports CadLib
Imports CadLib.CadOperation
Imports SqlDB
Imports System.Data.SqlServerCe
Imports Func.PaperClass
Imports Func.DBOperationClass
Public Class DTJBCopyClass : Inherits WallClass

    Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub Init()
        Dim pFrmBjfs As New CopyDTJBdlg
        pFrmBjfs.Paperid = CadObj.CurPaper
        If pFrmBjfs.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            ResetState()
            Exit Sub
        End If


        CopyDTJB(pFrmBjfs.TreeViewFloor)

    End Sub
   
    Private Sub CopyDTJB(ByVal TreeViewFloor As System.Windows.Forms.CheckedListBox)
        If TreeViewFloor.Items Is Nothing Then Exit Sub
        Dim mprogress As New Func.MarqueeProgressClass
        mprogress.StartProgress("正在复制...")
        Try
            Dim sourcepaperid As Integer
            Dim i As Integer
            Dim mpaperid As Integer
            sourcepaperid = CadObj.CurPaper
            Dim DTJBObjs() As CadLib.GraphicsBlock = Nothing
            GetDTJBObjs(DTJBObjs)
            ' Items are walked by index because GetItemChecked takes an index; each floor's paper
            ' id comes from the item's display text through Getlayerfrom and AllotPaperId.
            For i = 0 To TreeViewFloor.Items.Count - 1
                If TreeViewFloor.GetItemChecked(i) = True Then
                    mpaperid = Func.PaperClass.AllotPaperId(3, Func.PaperClass.Getlayerfrom(TreeViewFloor.GetItemText(TreeViewFloor.Items(i))))
                    CopyDTJB(mpaperid, DTJBObjs)
                End If
            Next
            mprogress.EndProgress()
        Catch ex As Exception
            mprogress.EndProgress()
            Exit Sub

        Finally
            mprogress.EndProgress()
        End Try

        MsgBox("楼层复制成功！", vbInformation + vbOKOnly, "算量")
    End Sub
    Private Sub GetDTJBObjs(ByRef DTJBObjs() As CadLib.GraphicsBlock)
        Dim Pencode As Integer
        ' The array starts empty so the eight calls below append in order: concrete inner,
        ' concrete outer, masonry inner and masonry outer on the QCNO1 layer, then the same four
        ' on QCNO2.
        DTJBObjs = Nothing

        Dim cno As Integer


        Pencode = GetLayPenCode("砼内墙")
        cno = GetRealCNO(WallClass.QCNO1)
        GetDTJBObjs(cno, Pencode, DTJBObjs)
        Pencode = GetLayPenCode("砼外墙")
        cno = GetRealCNO(WallClass.QCNO1)
        GetDTJBObjs(cno, Pencode, DTJBObjs)
        Pencode = GetLayPenCode("砌体内墙")
        cno = GetRealCNO(WallClass.QCNO1)
        GetDTJBObjs(cno, Pencode, DTJBObjs)
        Pencode = GetLayPenCode("砌体外墙")
        cno = GetRealCNO(WallClass.QCNO1)
        GetDTJBObjs(cno, Pencode, DTJBObjs)

        Pencode = GetLayPenCode("砼内墙")
        cno = GetRealCNO(WallClass.QCNO2)
        GetDTJBObjs(cno, Pencode, DTJBObjs)
        Pencode = GetLayPenCode("砼外墙")
        cno = GetRealCNO(WallClass.QCNO2)
        GetDTJBObjs(cno, Pencode, DTJBObjs)
        Pencode = GetLayPenCode("砌体内墙")
        cno = GetRealCNO(WallClass.QCNO2)
        GetDTJBObjs(cno, Pencode, DTJBObjs)
        Pencode = GetLayPenCode("砌体外墙")
        cno = GetRealCNO(WallClass.QCNO2)
        GetDTJBObjs(cno, Pencode, DTJBObjs)

    End Sub
    Private Sub GetDTJBObjs(ByVal fno As Integer, ByVal pencode As Integer, ByRef DTJBobjs() As CadLib.GraphicsBlock)
        Dim objfids() As Integer  ''对象ID号数组
        Dim ObjFid As Integer
        ' Matches pen code plus one, which is the value the DTJBClass click toggle gives a line
        ' that still carries an odd layer pen code, so untoggled lines are left out.
        CadObj.GetFidsByPenCode(fno, pencode + 1, objfids)
        If objfids Is Nothing = False Then
            Dim TSObj As GraphicsBlock
            For Each ObjFid In objfids
                TSObj = CadObj.GetObjValue(fno, ObjFid)
                If TSObj Is Nothing = True Then
                    Continue For

                End If
                ' The array grows by one slot per object, so the first object found creates index
                ' 0 and each later one lands at the new last index.
                If DTJBobjs Is Nothing Then
                    ReDim DTJBobjs(0)
                Else
                    ReDim Preserve DTJBobjs(DTJBobjs.Length)
                End If
                DTJBobjs(DTJBobjs.Length - 1) = TSObj
            Next
        End If
    End Sub
    Private Sub CopyDTJB(ByVal mpaperid As Integer, ByVal DTJBObjs() As CadLib.GraphicsBlock)
        If DTJBObjs Is Nothing Then Exit Sub

    End Sub


End Class
