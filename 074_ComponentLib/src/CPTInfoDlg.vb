''' <summary>
''' Shows a grid of component items for the ids set in the public ids field before the dialog loads,
''' and lets the user step through, highlight and delete the drawing features linked to each item.
''' Loading resolves a feature number per item with Getfno, asks CadObj for the matching feature
''' ids, and keeps them in Colfids keyed by the item id. The grid's column 0 (item id) and column 5
''' (feature number), together with the "index/count" text in txtSelectCPT, drive Getfid, which
''' every navigation, selection and delete handler relies on. CadObj must be assigned before the
''' dialog is shown.
''' </summary>
Public Class CPTInfoDlg
    Public CadObj As CadLib.CadCore
    Private Colfids As New Collection
    Public ids() As Integer = Nothing
    Private Sub CPTInfoDlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFindCPTInfo(ids)
    End Sub

    Private Sub LoadFindCPTInfo(ids() As Integer)

        ' Rows are cleared first, so a null ids leaves an empty grid.
        grdCPtInfo.Rows.Clear()
        If ids Is Nothing Then
            Return
        End If
        

        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = " select b.name,c.typename,b.descript  from ins_cpt_item a ,pub_cpt_item b ,pub_cpt_class c where a.id=? and b.id=a.Pub_id and b.pid=c.id "
        
        For i As Integer = 0 To ids.Length - 1
            Dim fid As Integer = ids(i)
            Dim Fno As Integer = Getfno(fid)
            Dim fids As Integer() = Nothing
            ' The call fills fids with the features found for this item id under Fno; an item with
            ' none is skipped and gets no grid row.
            CadObj.GetFidsByField(Fno, fids, 2, fid)
            If fids Is Nothing OrElse fids.Length = 0 Then
                Continue For
            End If
            
            ' Collection keys must be unique, so the same id appearing twice in ids raises an
            ' exception here.
            Colfids.Add(fids, CStr(fid))

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(fid, Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(sql, ds, "") Then
                ' Only the first result row is used, and the column order is id, type name, name,
                ' description, feature count, Fno; other handlers read the id from cell 0 and Fno
                ' from cell 5.
                grdCPtInfo.Rows.Add(fid, CStr(ds.Tables(0).Rows(0).Item("typename")), CStr(ds.Tables(0).Rows(0).Item("name")), _
                CStr(ds.Tables(0).Rows(0).Item("descript")), CStr(fids.Length), CStr(Fno))
            End If
        Next
     
    End Sub
    Private Function Getfno(id As Integer) As Integer
        Dim ds As DataSet = Nothing
        Dim Fno, SiteID As Integer
        Dim sql As String
        ' The item's pid is kept as SiteID, and both queries bind the same id parameter.
        sql = " select pid from ins_cpt_item where id=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sql, ds, "") Then
            Return 0
        End If
        SiteID = CInt(ds.Tables(0).Rows(0).Item("pid"))
        ' Ordering by fno makes the first row the smallest feature number linked to the item's
        ' class.
        sql = "select fno from ins_cpt_item a , pub_cpt_item b ,pub_class_fno c where a.id=? and a.pub_id=b.id and b.pid=c.pid order by c.fno"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sql, ds, "") Then
            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Fno = CInt(ds.Tables(0).Rows(0).Item("fno"))
        ' Zero is returned when either query fails or the second one finds no rows; otherwise the
        ' site id and the class fno are passed to CadObj to get the real number.
        Return CadObj.GetRealFno(SiteID, Fno)

    End Function

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
        Me.CadObj.ClearSelected(True)
        Me.CadObj.Repaint(1)
    End Sub

    Private Sub BtnUp_Click(sender As Object, e As EventArgs) Handles BtnUp.Click
        '上一个
        Dim index As Integer
        Dim maxcount As Integer
        Dim Curstr As String = txtSelectCPT.Text
        If Curstr = "" Then Return
        If Curstr.Contains("/") = False Then Return
        ' The text has the form "index/count" with a 1-based index, so "3/5" steps back to "2/5",
        ' and reaching 1 disables this button.
        index = CInt(Curstr.Substring(0, Curstr.IndexOf("/"c)))
        maxcount = CInt(Curstr.Substring(Curstr.IndexOf("/"c) + 1, Curstr.Length - Curstr.IndexOf("/"c) - 1))
        index = index - 1
        txtSelectCPT.Text = CStr(index) & "/" & CStr(maxcount)
        If index <= 1 Then
            BtnUp.Enabled = False
        End If
        Btndown.Enabled = True
        '选中
       
        Dim fid As Integer = 0
        Dim fno As Integer = 0
        ' Getfid puts the grid's column 5 value into its first argument and the stored feature id
        ' into its second, which is the order LocateGraphy and AddSelectObj receive them in here.
        Getfid(fid, fno)
      
        Me.CadObj.LocateGraphy(fid, fno)
        Dim fids(0) As Integer
        fids(0) = fid
        Dim fnos(0) As Integer
        fnos(0) = fno
        AddSelectObj(fids, fnos)
        Me.CadObj.Repaint(1)
    End Sub

    Private Sub Btndown_Click(sender As Object, e As EventArgs) Handles Btndown.Click
        '下一个
        Dim index As Integer
        Dim maxcount As Integer
        Dim Curstr As String = txtSelectCPT.Text
        If Curstr = "" Then Return
        If Curstr.Contains("/") = False Then Return
        index = CInt(Curstr.Substring(0, Curstr.IndexOf("/"c)))
        maxcount = CInt(Curstr.Substring(Curstr.IndexOf("/"c) + 1, Curstr.Length - Curstr.IndexOf("/"c) - 1))
        ' Stepping "4/5" forward gives "5/5", and reaching the count disables the next button.
        index = index + 1
        txtSelectCPT.Text = CStr(index) & "/" & CStr(maxcount)
        BtnUp.Enabled = True
        If index >= maxcount Then
            Btndown.Enabled = False
        End If
        BtnUp.Enabled = True
        '选中
        Dim fid As Integer = 0
        Dim fno As Integer = 0
        Getfid(fid, fno)
  
        Me.CadObj.LocateGraphy(fid, fno)
        Dim fids(0) As Integer
        fids(0) = fid
        Dim fnos(0) As Integer
        fnos(0) = fno
        AddSelectObj(fids, fnos)
        Me.CadObj.Repaint(1)
    End Sub
    Public Sub AddSelectObj(Selectfnos() As Integer, fids() As Integer, Optional ByVal IsRePaint As Boolean = False)
        If Selectfnos Is Nothing Then Return
        If fids Is Nothing Then Return

        ' The / division yields a Double that CInt rounds, so 300005 gives site id 3.
        Dim siteid As Integer = CInt(Selectfnos(0) / 100000)
        Dim Curfno As Integer = Func.LayerObjectClass.GetFNO(Selectfnos(0))

        Dim fnos() As Integer = Nothing
        Func.DBOperationClass.Getfnosbyfno(Curfno, fnos)
        If fnos Is Nothing Then Return
        ' Every feature id is selected under each related feature number from Getfnosbyfno; one id
        ' with three related numbers makes three AppendSelected calls.
        For i As Integer = 0 To fids.Length - 1
            Dim fid As Integer = fids(i)
            For j As Integer = 0 To fnos.Length - 1
                Me.CadObj.AppendSelected(Me.CadObj.GetRealFno(siteid, fnos(j)), fid, IsRePaint)
            Next
        Next


    End Sub
    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        If grdCPtInfo.CurrentRow Is Nothing Then Return
        Dim fid As Integer = CInt(grdCPtInfo.CurrentRow.Cells(0).Value)
        Dim fno As Integer = CInt(grdCPtInfo.CurrentRow.Cells(5).Value)
        Dim Curstr As String = txtSelectCPT.Text
        If Curstr = "" Then Return
        If Curstr.Contains("/") = False Then Return
        Dim index As Integer = CInt(Curstr.Substring(0, Curstr.IndexOf("/"c)))
        ' The text index is 1-based, so "2/5" picks element 1 of the array stored for this row's
        ' item id.
        Dim curfid As Integer = CType(Colfids.Item(CStr(fid)), Integer())(index - 1)
        Delete(fno, curfid)
        Me.CadObj.Repaint(1)
    End Sub

    
    Private Sub grdCPtInfo_CurrentCellChanged(sender As Object, e As EventArgs) Handles grdCPtInfo.CurrentCellChanged
        ' A new row always restarts the counter at "1/N", where N is the number of feature ids
        ' stored for that item.
        txtSelectCPT.Text = CStr(1) & "/" & CStr(CType(Colfids.Item(CStr(grdCPtInfo.CurrentRow.Cells(0).Value)), Integer()).Length)
        ' With a single feature there is nothing to step through, so both buttons are disabled;
        ' otherwise only the next button starts enabled, and either branch highlights the first
        ' feature.
        If CType(Colfids.Item(CStr(grdCPtInfo.CurrentRow.Cells(0).Value)), Integer()).Length = 1 Then
            BtnUp.Enabled = False
            Btndown.Enabled = False
            Dim fid As Integer
            Dim fno As Integer = 0
            Getfid(fid, fno)
           
            Me.CadObj.LocateGraphy(fid, fno)
            Dim fids(0) As Integer
            fids(0) = fid
            Dim fnos(0) As Integer
            fnos(0) = fno
            AddSelectObj(fids, fnos)
            Me.CadObj.Repaint(1)
        Else
            BtnUp.Enabled = False
            Btndown.Enabled = True
            Dim fid As Integer = 0
            Dim fno As Integer = 0
            Getfid(fid, fno)
            
            Me.CadObj.LocateGraphy(fid, fno)
            Dim fids(0) As Integer
            fids(0) = fid
            Dim fnos(0) As Integer
            fnos(0) = fno
            AddSelectObj(fids, fnos)
            Me.CadObj.Repaint(1)
        End If
        
    End Sub
    Private Sub Delete(Curfno As Integer, fid As Integer)
        Dim CPTObj As BaseComponet = Nothing
        Try
            ' The layer number from GetFNO chooses the component class, which receives this
            ' dialog's CadObj before deleting the feature.
            Dim Fno As Integer = Func.LayerObjectClass.GetFNO(Curfno)
            BaseComponet.GetCPTClassByFno(Fno, CPTObj)
            CPTObj.CadObj = Me.CadObj
            CPTObj.Delete(Curfno, fid)
        Finally
            CPTObj = Nothing
        End Try
    End Sub
    Private Sub Getfid(ByRef fno As Integer, ByRef fid As Integer)
        If grdCPtInfo.CurrentRow Is Nothing Then Return
        Dim id As Integer = CInt(grdCPtInfo.CurrentRow.Cells(0).Value)
        fno = CInt(grdCPtInfo.CurrentRow.Cells(5).Value)
        Dim Curstr As String = txtSelectCPT.Text
        If Curstr = "" Then Return
        If Curstr.Contains("/") = False Then Return
        Dim index As Integer = CInt(Curstr.Substring(0, Curstr.IndexOf("/"c)))
        ' Returns early, leaving the outputs unchanged, when no row is current or the counter text
        ' lacks a "/".
        fid = CType(Colfids.Item(CStr(id)), Integer())(index - 1)

    End Sub

  
    Private Sub BtnSelect_Click(sender As Object, e As EventArgs)
        
    End Sub

End Class
