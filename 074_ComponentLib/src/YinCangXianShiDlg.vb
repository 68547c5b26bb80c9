' Lists the selected CAD components in a grid with their elevation or length values, lets the user
' hide the checked ones, and puts them back later. On load, each id in fids is looked up in
' fnosCol to get its drawing numbers. The first drawing supplies a record whose status and type
' decide which rows go into grdCPtInfo. Hiding saves a snapshot of each object per drawing into
' fnofidsObjs and ycfidsCol before deleting it from CadObj. HF runs from OK and on close,
' re-appending every snapshot under a newly allocated id and pointing the grid at that id.
Imports CadLib
Imports Func

Public Class YinCangXianShiDlg

    ''' <summary>
    ''' Keyed by an id as a string; each item is the Integer array of drawing numbers the object
    ''' appears in. HF adds entries under new ids and leaves the old keys in place.
    ''' </summary>
    Public fnosCol As Collection = Nothing
    ''' <summary>
    ''' Ids of the objects to list; when Nothing the grid stays empty.
    ''' </summary>
    Public fids() As Integer = Nothing
    Public CadObj As CadCore
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Restores everything hidden so far; HF returns at once if nothing was ever hidden.
        HF()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Closing raises FormClosed, whose handler runs HF, so hidden objects are restored on
        ' cancel as well.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub YinCangXianShiDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadSelectObj()
    End Sub

    Private Sub LoadSelectObj()
        If fids Is Nothing Then Return
        Dim i As Integer = 0
        For i = 0 To fids.Length - 1
            ' Entries stored as Nothing are skipped; only the first drawing number is used to read
            ' the record.
            Dim fidInfo() As Integer = Me.fnosCol(CStr(fids(i)))
            If fidInfo Is Nothing Then Continue For
            Dim rec As New GraphyRec
            Dim Obj1 = CadObj.GetObjValue(fidInfo(0), fids(i), rec)
            Dim cid As Integer = 0
            ' A failed id lookup ends the whole load with Return, so later ids in fids get no
            ' rows.
            If Not LayParamClass.Getlay_cpt_itemIds(rec.status, cid, 0, 0, 0) Then Return
            Me.Loadlay_cpt_property(fidInfo(0), fids(i), rec.caption, cid, rec.type)
        Next
    End Sub

    ''' <summary>
    ''' Grid columns are id, name, value 2, value 3, hide flag (always added as 0, unchecked) and
    ''' drawing number. Column 2 takes top-elevation values and column 3 the rest. A positive type
    ''' reads item properties; zero or negative reads public component properties.
    ''' </summary>
    Private Sub Loadlay_cpt_property(ByVal fno As Integer, ByVal fid As Integer, ByVal name As String, ByVal id As Integer, ByVal type As Integer)
        Dim hasexp As Integer = 0
        Dim vlen1 As String = ""
        Dim vlen2 As String = ""
        Dim dispvlen As String = ""
        Dim midinfo As String = ""

        If type > 0 Then
            If Not LayParamClass.Getlay_cpt_property(id, Nothing, vlen1, Nothing, vlen2, dispvlen, midinfo, hasexp) Then Return
            If hasexp = 0 Then
                Dim s As String = ""
                ' A non-numeric vlen1 is shown as is; otherwise the larger number wins. For
                ' example, 3000 and 2800 give vlen1, while 2800 and 3000 give vlen2.
                If Not IsNumeric(vlen1) Then
                    s = vlen1
                ElseIf CSng(vlen1) > CSng(vlen2) Then
                    s = vlen1
                Else
                    s = vlen2
                End If

                Me.grdCPtInfo.Rows.Add(fid, name, s, dispvlen, 0, fno)
            Else
                Dim ds As DataSet = Nothing
                Dim strsql As String = ""
                ' Elevation properties of the item whose pid equals type, in id order.
                strsql = "select name,value from  ins_cpt_item_property where pid=? and (name='楼层 顶标高(mm)' or name='楼层 底标高(mm)' or name='基础顶绝对标高(mm)' or name='基础底绝对标高(mm)' or name='底绝对标高(mm)') order by id "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(type, Nothing, Nothing, Nothing)
                If Not g_db.QueryInterfacePara(strsql, ds, "构件高度调整出错！") Then Return
                If ds.Tables(0).Rows.Count = 0 Then
                    Return
                ElseIf ds.Tables(0).Rows.Count = 1 Then
                    Dim s1 As String = ds.Tables(0).Rows(0).Item("name")
                    Dim s2 As String = ds.Tables(0).Rows(0).Item("Value")
                    If s1 = "楼层 顶标高(mm)" Or s1 = "基础顶绝对标高(mm)" Then
                        Me.grdCPtInfo.Rows.Add(fid, name, s2, "", 0, fno)
                    Else
                        Me.grdCPtInfo.Rows.Add(fid, name, "", s2, 0, fno)
                    End If
                Else
                    ' Only the first two rows are read. If the first row's name is a top elevation
                    ' it fills column 2 and the second row fills column 3; otherwise the order is
                    ' swapped.
                    Dim s1 As String = ds.Tables(0).Rows(0).Item("name")
                    Dim s12 As String = ds.Tables(0).Rows(0).Item("Value")

                    Dim s2 As String = ds.Tables(0).Rows(1).Item("name")
                    Dim s22 As String = ds.Tables(0).Rows(1).Item("Value")

                    If s1 = "楼层 顶标高(mm)" Or s1 = "基础顶绝对标高(mm)" Then
                        Me.grdCPtInfo.Rows.Add(fid, name, s12, s22, 0, fno)
                    Else
                        Me.grdCPtInfo.Rows.Add(fid, name, s22, s12, 0, fno)
                    End If
                End If
                Return

            End If
        Else
            If Not LayParamClass.Getlay_cpt_property(id, Nothing, vlen1, Nothing, vlen2, dispvlen, midinfo, hasexp) Then Return

            If hasexp = 0 Then
                Dim s As String = ""
                If Not IsNumeric(vlen1) Then
                    s = vlen1
                ElseIf CSng(vlen1) > CSng(vlen2) Then
                    s = vlen1
                Else
                    s = vlen2
                End If

                ' Two rows share this id, one holding the value as top and one as bottom. Checking
                ' both hides the same object, and DeleteGraphy skips the repeat.
                Me.grdCPtInfo.Rows.Add(fid, name, s, "", 0, fno)
                Me.grdCPtInfo.Rows.Add(fid, name, "", s, 0, fno)

            Else
                Dim ds As DataSet = Nothing
                Dim strsql As String = ""
                ' Type is used by absolute value as the public item id, and its pid links to the
                ' property rows. With no ORDER BY, which row comes first depends on the database.
                strsql = "select a.name,a.value from pub_cpt_property a ,pub_cpt_item b where b.id=? and b.pid=a.pid and  (a.name='楼层 顶标高(mm)' or a.name='楼层 底标高(mm)' or a.name='基础顶绝对标高(mm)')"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Math.Abs(type), Nothing, Nothing, Nothing)
                If Not g_db.QueryInterfacePara(strsql, ds, "") Then Return
                If ds.Tables(0).Rows.Count = 0 Then
                    Return
                ElseIf ds.Tables(0).Rows.Count = 1 Then
                    Dim s1 As String = ds.Tables(0).Rows(0).Item("name")
                    Dim s2 As String = ds.Tables(0).Rows(0).Item("Value")
                    If s1 = "楼层 顶标高(mm)" Or s1 = "基础顶绝对标高(mm)" Then
                        Me.grdCPtInfo.Rows.Add(fid, name, s2, "", 0, fno)
                    Else
                        Me.grdCPtInfo.Rows.Add(fid, name, "", s2, 0, fno)
                    End If
                Else
                    Dim s1 As String = ds.Tables(0).Rows(0).Item("name")
                    Dim s12 As String = ds.Tables(0).Rows(0).Item("Value")

                    Dim s2 As String = ds.Tables(0).Rows(1).Item("name")
                    Dim s22 As String = ds.Tables(0).Rows(1).Item("Value")

                    If s1 = "楼层 顶标高(mm)" Or s1 = "基础顶绝对标高(mm)" Then
                        Me.grdCPtInfo.Rows.Add(fid, name, s12, s22, 0, fno)
                    Else
                        Me.grdCPtInfo.Rows.Add(fid, name, s22, s12, 0, fno)
                    End If
                End If
            End If
        End If
    End Sub


    Private Sub ApendGraphy(ByVal fno As Integer, ByVal Obj As GraphicsBlock, ByVal rec As GraphyRec)
        CadObj.AppendObject(fno, Obj, rec)
    End Sub

    ''' <summary>
    ''' Saves the object in drawing fno before deleting it, so HF can re-append it. fnofidsObjs maps
    ''' id to a Collection keyed by drawing number, each holding the object at index 1 and the
    ''' record at index 2. ycfidsCol keeps the ids in the order they were first hidden.
    ''' </summary>
    Private Sub DeleteGraphy(ByVal fno As Integer, ByVal fid As Integer)
        Dim fnoinfo As Collection
        If Me.fnofidsObjs Is Nothing Then
            fnoinfo = New Collection
            Me.fnofidsObjs = New Collection
            fnofidsObjs.Add(fnoinfo, CStr(fid))
            ycfidsCol = New Collection
            ycfidsCol.Add(fid)
        ElseIf Me.fnofidsObjs.Contains(CStr(fid)) Then
            fnoinfo = Me.fnofidsObjs(CStr(fid))
        Else
            fnoinfo = New Collection
            Me.fnofidsObjs.Add(fnoinfo, CStr(fid))
            ycfidsCol.Add(fid)
        End If
        ' The object is already hidden in this drawing. Returning here keeps one snapshot and
        ' avoids a second delete when several grid rows share an id.
        If fnoinfo.Contains(CStr(fno)) Then Return

        Dim rec As New GraphyRec()
        Dim Obj1 = CadObj.GetObjValue(fno, fid, rec)
        Dim objinfo As New Collection
        objinfo.Add(Obj1)
        objinfo.Add(rec)
        fnoinfo.Add(objinfo, CStr(fno))

        CadObj.DeleteObject(fno, fid)
    End Sub

    Private Sub BtnYinCang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYinCang.Click
        If Me.grdCPtInfo.Rows.Count = 0 Then Return
        Dim i As Integer = 0
        For i = 0 To Me.grdCPtInfo.Rows.Count - 1
            ' Column 4 is the hide checkbox; every drawing number of the checked id is deleted.
            If CBool(Me.grdCPtInfo.Rows(i).Cells(4).Value) Then

                Dim fid As Integer = CInt(Me.grdCPtInfo.Rows(i).Cells(0).Value)
                Dim fidInfo() As Integer = Me.fnosCol(CStr(fid))
                Dim j As Integer = 0
                For j = 0 To fidInfo.Length - 1
                    DeleteGraphy(fidInfo(j), fid)
                Next
            End If
        Next
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Per-id snapshots of hidden objects, created lazily by DeleteGraphy. HF removes the per-id
    ''' entries, but the collection is never reset to Nothing.
    ''' </summary>
    Private fnofidsObjs As Collection = Nothing
    Private ycfidsCol As Collection = Nothing
    ''' <summary>
    ''' Restores hidden objects whenever the form closes, whatever the path.
    ''' </summary>
    Private Sub YinCangXianShiDlg_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        HF()
    End Sub

    Private Sub HF()
        If Me.fnofidsObjs Is Nothing Then Return
        Dim i As Integer
        For i = 1 To Me.ycfidsCol.Count
            Dim fid As Integer = CInt(Me.ycfidsCol(i))
            Dim fnoObjsCol As Collection = Me.fnofidsObjs(CStr(fid))
            Dim fnosCol() As Integer = Me.fnosCol(CStr(fid))

            Me.fnofidsObjs.Remove(CStr(fid))

            ' Restored objects get a new id rather than the old one. fnosCol gains the new key so
            ' later hides can find the drawing numbers.
            Dim newfid As Integer = ProjFid.NextVal()
            Me.fnosCol.Add(fnosCol, CStr(newfid))
            ' Grid rows move to the new id so a later hide targets the restored objects.
            For k As Integer = 0 To Me.grdCPtInfo.Rows.Count - 1
                If CInt(Me.grdCPtInfo.Rows(k).Cells(0).Value) = fid Then Me.grdCPtInfo.Rows(k).Cells(0).Value = newfid
            Next
            Dim j As Integer = 0
            ' The local fnosCol is this id's drawing array. Every entry was saved when the id was
            ' hidden, because hiding deletes across the whole array, so each lookup here finds its
            ' snapshot.
            For j = 0 To fnosCol.Length - 1
                Dim ObjsCol As Collection = fnoObjsCol(CStr(fnosCol(j)))
                Dim Obj As GraphicsBlock = ObjsCol(1)
                Dim rec As GraphyRec = ObjsCol(2)
                rec.fid = newfid
                ApendGraphy(fnosCol(j), Obj, rec)
            Next
        Next
        ' Emptying the list means a second HF call, such as OK followed by close, only repaints.
        ycfidsCol.Clear()
        CadObj.Repaint(1)
    End Sub
End Class
