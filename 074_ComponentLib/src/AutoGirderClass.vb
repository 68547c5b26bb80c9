' Lays lintels automatically over the door and window openings that sit in masonry walls of the
' current drawing. Init makes the three girder layers visible and shows the settings dialog. On OK
' it runs AutoDrawGirder inside a progress display. AutoDrawGirder collects the wall fids whose
' instance type is a masonry wall type, pairs each opening with the wall that contains it, and
' passes the pairs to DrawCrossGirder. DrawCrossGirder picks a girder type for each opening from
' the rows in values, makes sure matching instance and property rows exist in the database, and
' appends a straight or an arc girder. values and IsNeedLay are shared across the whole run, and
' every SQL call first clears the shared g_db parameter list.
Imports CADImport
Imports CadLib

''' <summary>
''' The overrides make any key or right click reset the command state and leaving clear it, so all
''' laying work happens inside Init.
''' </summary>
Public Class AutoGirderClass
    Inherits QFGGirderClass
    Private wallFids() As Integer = Nothing
    Private mcdFids() As Integer = Nothing
    Private allmcdFids() As GWFID = Nothing
    ''' <summary>
    ''' Each element is a Collection read by position: items 1 and 2 are the lower and upper length
    ''' bounds, where a single space means that bound is open; item 3 must not be a single space for
    ''' SelectYNgirder to accept the row; item 4 is the public component id used as the girder type.
    ''' </summary>
    Public values As New ArrayList
    ''' <summary>
    ''' 0 means the user has not yet been asked about openings past the beam bottom, 1 means lay
    ''' them anyway and 2 means skip them; once given, the answer holds for the rest of the run.
    ''' </summary>
    Private IsNeedLay As Integer = 0
    ''' <summary>
    ''' Ended and restarted around the question box in DrawCrossGirder, and ended by the Finally
    ''' block in Init.
    ''' </summary>
    Private prg As New Func.MarqueeProgressClass

    Public Overrides Sub KeyPress(ByVal key As Integer)

        ' Every key code ends in ResetState, and RightClick routes here with 0.
        Call ResetState()

    End Sub
    Public Overrides Sub Init()
        ' Without a current row there is no component to lay, so the run stops before any layer is
        ' touched.
        If IsCurRow() = False Then
            MsgBox("请先增加构件")
            Exit Sub
        End If

        Me.InitLayer("圈,反,过梁")

        ' The three girder layers are switched visible together so that newly appended girders can
        ' be seen.
        ReDim CNOArry(2)
        CNOArry(0) = Me.RealQFGLCNO
        CNOArry(1) = Me.RealQFGLCNO1
        CNOArry(2) = Me.RealQFGLFCNO

        Func.LayerVisibleClass.SetLayerVisible(Me.CadObj, CNOArry, True)
        Dim frm As New AutoGriderForm
        frm.AGClass = Me
        ' Cancelling the dialog resets state through KeyPress and lays nothing.
        If frm.ShowDialog() <> Windows.Forms.DialogResult.OK Then KeyPress(0) : Exit Sub
        Try
            prg.StartProgress("正在布置过梁...")
            ' A new CAD step is opened once, before the first girder of the run is appended.
            CadObj.NewStep()
            Call AutoDrawGirder()
        Finally
            ' Runs even if AutoDrawGirder throws, so the progress display is not left open.
            prg.EndProgress()
        End Try
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        Call KeyPress(0)

    End Sub

    Public Overrides Sub Leave()
        Call ClearState()
        ' The repaint follows ClearState, so the view is redrawn from the cleared state.
        CadObj.Repaint(1)
    End Sub


    ''' <summary>
    ''' Collects the fids of objects on the QFCNO wall layer whose record type is one of the masonry
    ''' wall instance ids from GetIns_cpt_item. wFids is left as passed in when there are no such
    ''' types, no objects or no matches.
    ''' </summary>
    Public Sub GetLay_cpt_item(ByRef wFids() As Integer)

        Dim types() As Integer = Nothing

        Call GetIns_cpt_item(types)
        If types Is Nothing Then Exit Sub
        Dim temfids() As Integer = Nothing

        Call CadObj.GetAllObjs(Me.GetRealCNO(WallClass.QFCNO), temfids)
        If temfids Is Nothing Then Exit Sub
        If temfids.Length < 1 Then Exit Sub
        Dim temWallfids() As Integer = Nothing
        For i As Integer = 0 To temfids.Length - 1
            Dim rec As New CadLib.GraphyRec
            CadObj.GetRecByfid(Me.GetRealCNO(WallClass.QFCNO), temfids(i), rec)
            ' The inner loop does not stop at a match, so an id listed twice in types would add
            ' the same fid twice.
            For j As Integer = 0 To types.Length - 1
                If rec.type = types(j) Then
                    If temWallfids Is Nothing Then
                        ReDim temWallfids(0)
                    Else
                        ' Growing by one slot per hit keeps the array exactly as long as the
                        ' number of matches.
                        ReDim Preserve temWallfids(temWallfids.Length)
                    End If
                    temWallfids(temWallfids.Length - 1) = temfids(i)
                End If
            Next
        Next
        If temWallfids Is Nothing Then Exit Sub
        ReDim wFids(temWallfids.Length - 1)
        ' The assignment replaces the array just sized by ReDim with temWallfids itself.
        wFids = temWallfids
    End Sub

  
    ''' <summary>
    ''' Reads every object on the door/window layer MCNO once, then lets GetAreafid append a (dfid,
    ''' wfid) pair for each opening inside each wall. strMcdFids only grows, so an opening inside
    ''' two walls yields two pairs and DrawCrossGirder visits it twice.
    ''' </summary>
    Public Sub GetMCDFids(ByVal temWallFids() As Integer, ByRef strMcdFids() As GWFID)
        If temWallFids Is Nothing Then Exit Sub
        Dim temMcdFids() As Integer = Nothing
        Call CadObj.GetAllObjs(Me.GetRealCNO(DoorClass.MCNO), temMcdFids)
        If temMcdFids Is Nothing Then Exit Sub


        ''''''查找包含墙的面积
        For i As Integer = 0 To temWallFids.Length - 1
            Call GetAreafid(temWallFids(i), temMcdFids, strMcdFids)
        Next
    End Sub

    '''''''''开始布置过梁

    Public Sub DrawCrossGirder(ByVal temMcdFids() As GWFID, ByVal cptType() As Integer)
        If temMcdFids Is Nothing Then Exit Sub

        Dim FloorHeight As Integer

        ' The floor height of the current paper's floor is computed once and passed to IsRight for
        ' every opening.
        FloorHeight = Func.PaperClass.GetFloorHeight(Func.PaperClass.Getlayerfrom(CadObj.CurPaper))
        For i As Integer = 0 To temMcdFids.Length - 1
            Dim mlen As Integer = 0
            ' Rejects the opening unless floor height, window height, opening length and height
            ' are valid and some enabled row of values covers mlen. mlen comes back as the opening
            ' length.
            Dim isright As Boolean = Me.SelectYNgirder(Me.GetRealCNO(DoorClass.MCNO), temMcdFids(i).dfid, mlen)

            If isright = True Then
                Dim PraINstype As Integer = -1
                ' Picks the first row whose range holds mlen and reads item 4 as the girder type.
                ' Here the lower bound is exclusive and the upper bound inclusive: with rows (600,
                ' 1200) and (1200, ' '), mlen 1200 takes the first row and 1201 the second. A row
                ' with both bounds blank matches any length.
                For j As Integer = 0 To values.Count - 1

                    If CStr(CType(values(j), Collection)(1)) <> " " AndAlso CStr(CType(values(j), Collection)(2)) <> " " Then
                        If mlen > CInt(CType(values(j), Collection)(1)) AndAlso mlen <= CInt(CType(values(j), Collection)(2)) Then
                            PraINstype = CInt(CType(values(j), Collection)(4))
                            Exit For
                        End If
                    ElseIf CStr(CType(values(j), Collection)(1)) <> " " AndAlso CStr(CType(values(j), Collection)(2)) = " " Then
                        If mlen > CInt(CType(values(j), Collection)(1)) Then
                            PraINstype = CInt(CType(values(j), Collection)(4))
                            Exit For
                        End If
                    ElseIf CStr(CType(values(j), Collection)(1)) = " " AndAlso CStr(CType(values(j), Collection)(2)) <> " " Then
                        If mlen <= CInt(CType(values(j), Collection)(2)) Then
                            PraINstype = CInt(CType(values(j), Collection)(4))
                            Exit For
                        End If
                    Else
                        PraINstype = CInt(CType(values(j), Collection)(4))
                        Exit For
                    End If
                Next

                ' No row matched, so this opening gets no girder.
                If PraINstype = -1 Then Continue For

                Dim temgraphy As CadLib.GraphicsBlock
                temgraphy = CadObj.GetObjValue(Me.GetRealCNO(DoorClass.MCNO), temMcdFids(i).dfid)

                If temgraphy Is Nothing Then Continue For

                Dim pencode As Integer
                pencode = Func.DBOperationClass.GetLayPenCode("过梁")

                ' If IsCoincide reports a match on RealQFGLCNO for the pen code of the 过梁 layer,
                ' the opening is skipped and no second girder is added there.
                Dim iscd As Boolean = IsCoincide(temgraphy, Me.RealQFGLCNO, pencode)
                If iscd = True Then
                    Continue For
                End If

                ' IsRight returns 2 to skip the opening and 1 for the case the question box calls
                ' passing the beam bottom; any other value lets the girder be laid.
                Dim flag As Integer = Me.IsRight(Me.GetRealCNO(DoorClass.MCNO), temMcdFids(i).dfid, PraINstype, FloorHeight)

                If flag = 2 Then
                    Continue For
                ElseIf IsNeedLay = 0 Then
                    If flag = 1 Then
                        ' The progress display is closed while the question box is shown and
                        ' started again after a Yes.
                        prg.EndProgress()
                        If MsgBox("超过梁底，是否还需要布置", vbYesNo, "过梁判断") = MsgBoxResult.Yes Then
                            IsNeedLay = 1
                        Else
                            IsNeedLay = 2
                            Continue For
                        End If
                        prg.StartProgress("正在布置过梁...")
                    End If
                ElseIf IsNeedLay = 2 AndAlso flag = 1 Then
                    Continue For
                End If


                ' The public type gets one instance row per paper. Only when none exists yet are
                ' the instance and then its property rows inserted, in that order, because
                ' InsertIns_cpt_item_property takes the newest instance id.
                If IsRepeatIns_cpt_item(PraINstype) = True Then
                Else
                    Call InsertIns_cpt_item(PraINstype)
                    Call InsertIns_cpt_item_property()
                End If

                ' Maps the public id to this paper's instance id, which becomes the girder's type;
                ' -1 skips the opening.
                Dim newtype As Integer = GetNewType(PraINstype)
                If newtype = -1 Then Continue For

                ''''''单边搁置长度
                Dim len As Integer = 0
                ' Bearing length per side; a missing or non-numeric value leaves len at 0.
                Dim temlen As String = Func.DBOperationClass.GetInsProperPapram(newtype, "单边搁置长度")
                If IsNumeric(temlen) Then
                    len = CInt(temlen)
                End If

                If TypeOf temgraphy Is CadLib.PolyLineBlock Then

                    Dim wallfid As Integer = -1
                    Dim wallno As Integer
                    '''''''''查找门包含墙的ID
                    Call GetDoortoWallFid(temMcdFids(i).dfid, wallno, wallfid)
                    ' With no containing wall, or a wall thickness of 0 below, there is no girder
                    ' width, so the opening is skipped.
                    If wallfid = -1 Then Continue For

                    ''获取墙的厚度
                    Dim ply As Integer = GetWallPlyByFid(wallno, wallfid)
                    If ply = 0 Then Continue For

                    Dim graphy As New CadLib.PolyLineBlock

                    ' Reloads the opening as a concrete PolyLineBlock so its vertices ps can be
                    ' read.
                    Call CadObj.GetObjValue(graphy, Me.GetRealCNO(DoorClass.MCNO), temMcdFids(i).dfid)

                    Dim tem1(1) As CadLib.PointDouble

                    ' Only the first two vertices are used. Each is passed to GetExtendPt together
                    ' with the other vertex and the bearing length len, giving the girder's end
                    ' points.
                    tem1(0) = Func.ComponentMath.GetExtendPt(graphy.ps(0), graphy.ps(1), len)
                    tem1(1) = Func.ComponentMath.GetExtendPt(graphy.ps(1), graphy.ps(0), len)

                    Dim temPs1() As CadLib.PointDouble = Nothing
                    Dim temPs2() As CadLib.PointDouble = Nothing

                    ' Half the wall thickness goes to GetGirderPs. CInt rounds halves to even, so
                    ' ply 245 gives 122 and ply 115 gives 58.
                    Call Func.GraphySizeClass.GetGirderPs(tem1(0), tem1(1), CInt(ply / 2), temPs1, temPs2)
                    Call ApendQFGGirder(temPs1, temPs2, newtype)
                ElseIf TypeOf temgraphy Is CadLib.ArcBlock Then
                    ''''''''弧形门的情况
                    Dim graphy As New CadLib.ArcBlock

                    Call CadObj.GetObjValue(graphy, Me.GetRealCNO(DoorClass.MCNO), temMcdFids(i).dfid)
                    Dim wallfid As Integer = -1
                    Dim wallno As Integer
                    '''''''''查找门包含墙的ID
                    Call GetDoortoWallFid(temMcdFids(i).dfid, wallno, wallfid)
                    If wallfid = -1 Then Continue For

                    ''获取墙的厚度
                    Dim ply As Integer = GetWallPlyByFid(wallno, wallfid)
                    If ply = 0 Then Continue For

                    ' Turns the bearing length into an angle on the opening's radius; that angle
                    ' is added at both ends of the arc.
                    Dim anlge As Double = GetArcAngleByLength(Func.ComponentMath.GetRadiusByMbr(graphy.DblMbr), len)


                    ' Each angle is mirrored as 360 minus its value, which swaps start and end:
                    ' StartAng 30, EndAng 90 and anlge 5 give a girder arc from 265 to 335
                    ' degrees.
                    Call ApendArcQFGGirder(Func.ComponentMath.GetOriginPtByMbr(graphy.DblMbr), Func.ComponentMath.GetRadiusByMbr(graphy.DblMbr), 360 - graphy.EndAng - anlge, 360 - graphy.StartAng + anlge, CInt(ply / 2), newtype)

                End If
            End If
        Next

        ' One repaint after all openings rather than one per girder.
        Call CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Order matters: walls first, then opening/wall pairs, then drawing. temMcdfids stays Nothing
    ''' when nothing is found, and DrawCrossGirder then returns at once.
    ''' </summary>
    Public Sub AutoDrawGirder()
        Dim temMcdfids() As GWFID = Nothing
        Dim temWallfids() As Integer = Nothing

        Call GetLay_cpt_item(temWallfids)
        Call GetMCDFids(temWallfids, temMcdfids)

        ' With an empty values list this declares a zero-length array (upper bound -1), and the
        ' loop below does not run.
        Dim temPraType(values.Count - 1) As Integer

        For i As Integer = 0 To values.Count - 1
            temPraType(i) = CInt(CType(values(i), Collection)(4))
        Next

        Call DrawCrossGirder(temMcdfids, temPraType)

    End Sub

    ''' <summary>
    ''' Returns the instance ids on the current paper whose public class is one of the three masonry
    ''' wall class names (exterior, interior and partition wall). cptTypes stays Nothing when none
    ''' exist, which makes GetLay_cpt_item stop.
    ''' </summary>
    Private Sub GetIns_cpt_item(ByRef cptTypes() As Integer)
        cptTypes = Nothing

        Dim sqlstr As String = Nothing
        sqlstr = "select a.id from ins_cpt_item a ,pub_cpt_item b ,pub_cpt_class c where (c.typename='砌体外墙' or c.typename='砌体内墙' or c.typename='间壁墙') and c.id=b.pid and b.id=a.pub_id and a.pid=?"


        g_db.SqlParameters.Clear()
        ' The single ? placeholder is bound to the current paper id.
        g_db.SqlParameters.Add(CadObj.CurPaper)
        Dim ds As DataSet = Nothing

        Call g_db.QueryInterfacePara(sqlstr, ds, "")

        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        ReDim cptTypes(ds.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            cptTypes(i) = ds.Tables(0).Rows(i).Item("id")
        Next
    End Sub


    Private Sub GetAreafid(ByVal wallfid As Integer, ByVal temMcdFids() As Integer, ByRef strmcdFids() As GWFID)

        Dim IsPolyLine As Boolean
        Dim temAreafids() As Integer = Nothing
        If temMcdFids Is Nothing Then Exit Sub
        Dim wgraphy As CadLib.GraphicsBlock
        ' The wall's shape is fetched from the QCNO layer using the fid found on QFCNO. A wall
        ' that is neither a polyline nor an arc adds nothing.
        wgraphy = CadObj.GetObjValue(Me.GetRealCNO(WallClass.QCNO), wallfid)

        Dim warcgraphy As CadLib.ArcBlock
        Dim wpolygraphy As CadLib.PolyLineBlock
        warcgraphy = Nothing
        wpolygraphy = Nothing

        ' A polyline wall is tested only against polyline openings and an arc wall only against
        ' arc openings, each through WallContainDoor.
        If TypeOf wgraphy Is CadLib.PolyLineBlock Then
            wpolygraphy = wgraphy
            IsPolyLine = True
        ElseIf TypeOf wgraphy Is CadLib.ArcBlock Then
            warcgraphy = wgraphy
            IsPolyLine = False
        Else
            Exit Sub
        End If


        '''''''查找符合条件的area
        For i As Integer = 0 To temMcdFids.Length - 1

            Dim temgraphy As CadLib.GraphicsBlock
            temgraphy = CadObj.GetObjValue(Me.GetRealCNO(DoorClass.MCNO), temMcdFids(i))

            If IsPolyLine = True Then
                If TypeOf temgraphy Is CadLib.PolyLineBlock Then
                    Dim polygraphy As CadLib.PolyLineBlock = temgraphy
                    If Func.LayerObjectClass.WallContainDoor(wpolygraphy, polygraphy) = True Then
                        If temAreafids Is Nothing Then
                            ReDim temAreafids(0)
                        Else
                            ReDim Preserve temAreafids(temAreafids.Length)
                        End If
                        temAreafids(temAreafids.Length - 1) = temMcdFids(i)
                    End If
                End If
            Else
                If TypeOf temgraphy Is CadLib.ArcBlock Then
                    Dim arcgraphy As CadLib.ArcBlock = temgraphy
                    If Func.LayerObjectClass.WallContainDoor(warcgraphy, arcgraphy) = True Then
                        If temAreafids Is Nothing Then
                            ReDim temAreafids(0)
                        Else
                            ReDim Preserve temAreafids(temAreafids.Length)
                        End If
                        temAreafids(temAreafids.Length - 1) = temMcdFids(i)
                    End If
                End If
            End If
        Next
        If temAreafids Is Nothing Then Exit Sub

        ' Appends rather than replaces, so strmcdFids accumulates pairs across all walls passed in
        ' by GetMCDFids.
        For j As Integer = 0 To temAreafids.Length - 1

            If strmcdFids Is Nothing Then
                ReDim strmcdFids(0)
            Else
                ReDim Preserve strmcdFids(strmcdFids.Length)
            End If

            strmcdFids(strmcdFids.Length - 1).dfid = temAreafids(j)
            strmcdFids(strmcdFids.Length - 1).wfid = wallfid
        Next
    End Sub
    ''' <summary>
    ''' Gets the opening's instance id from its record type, loads the parameter values of its
    ''' public item, and reads length and height from fixed row positions chosen by graphytype. mlen
    ''' and mhight stay unchanged if the object or the query fails, and become 0 for an unknown
    ''' graphytype, which SelectYNgirder treats as invalid.
    ''' </summary>
    Private Sub GetMCDlh(ByVal fno As Integer, ByVal fid As Integer, ByRef mlen As Integer, ByRef mhight As Integer)
        Dim InscptId As Integer = 3
        Dim cptgraphy As CadLib.GraphicsBlock = Nothing
        Dim CptGraphyRec As New CadLib.GraphyRec
        cptgraphy = CadObj.GetObjValue(fno, fid, CptGraphyRec)
        If cptgraphy Is Nothing Or CptGraphyRec Is Nothing Then Exit Sub
        InscptId = CptGraphyRec.type


        ''''获取门的宽度和高度

        Dim ds2 As DataSet = Nothing
        Dim sqlstr2 As String = Nothing
        sqlstr2 = "select a.value,b.graphytype from pub_cpt_item_param a,pub_cpt_item b,ins_cpt_item c where a.pid=b.id and c.pub_id=a.pid and c.id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(InscptId)
        If g_db.QueryInterfacePara(sqlstr2, ds2, "查询公共实例出错！") = False Then Exit Sub
        If ds2.Tables(0).Rows.Count = 0 Then Exit Sub

        ' Row positions are taken as returned by the query, so each graphytype depends on its
        ' parameters coming back in a fixed order.
        Select Case CInt(ds2.Tables(0).Rows(0).Item("graphytype"))
            Case 23, 25, 28
                ''23单开门、25子母门、28排水沟
                mlen = ds2.Tables(0).Rows(0).Item("value")
                mhight = ds2.Tables(0).Rows(1).Item("value")

            Case 24, 27
                ''24单扇窗 27单开窗
                mlen = ds2.Tables(0).Rows(0).Item("value")
                ' For these windows the height is row 1 plus half of row 0: a length of 1200 with
                ' row 1 at 900 gives 900 + 600 = 1500.
                mhight = CInt(ds2.Tables(0).Rows(1).Item("value")) + CInt(CInt(ds2.Tables(0).Rows(0).Item("value")) / 2)

            Case 26, 29
                mlen = ds2.Tables(0).Rows(0).Item("value")
                mhight = ds2.Tables(0).Rows(0).Item("value")
            Case 84
                mlen = ds2.Tables(0).Rows(0).Item("value")
                ' Height is row 1 plus row 3, so 900 and 300 give 1200.
                mhight = CInt(ds2.Tables(0).Rows(1).Item("value")) + CInt(ds2.Tables(0).Rows(3).Item("value"))

            Case 46, 47, 58, 59
                mlen = ds2.Tables(0).Rows(0).Item("value")
                mhight = ds2.Tables(0).Rows(6).Item("value")
            Case 60
                mlen = ds2.Tables(0).Rows(1).Item("value")
                mhight = ds2.Tables(0).Rows(5).Item("value")
            Case 61, 62
                mlen = ds2.Tables(0).Rows(1).Item("value")
                mhight = ds2.Tables(0).Rows(6).Item("value")
            Case 63
                mlen = ds2.Tables(0).Rows(1).Item("value")
                mhight = ds2.Tables(0).Rows(7).Item("value")
            Case Else
                mlen = 0
                mhight = 0
        End Select


    End Sub

    Private Function GetGlenHight(ByVal id As Integer) As Integer

        Dim ds As DataSet = Nothing
        Dim sqlstr As String = Nothing

        sqlstr = "select value from pub_cpt_graphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)

        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共实例出错！") = False Then Return 0

        If ds.Tables(0).Rows.Count = 0 Then Return 0

        Dim len As Integer = ds.Tables(0).Rows(0).Item("value")

        Return len
    End Function
    ''' <summary>
    ''' Reads the first value of the opening's instance properties as its height. Returns 0 when the
    ''' object, the query or the rows are missing.
    ''' </summary>
    Private Function GetWinHight(ByVal fno As Integer, ByVal fid As Integer) As Integer

        Dim InscptId As Integer
        Dim cptgraphy As CadLib.GraphicsBlock = Nothing
        Dim CptGraphyRec As New CadLib.GraphyRec
        cptgraphy = CadObj.GetObjValue(fno, fid, CptGraphyRec)
        If cptgraphy Is Nothing Or CptGraphyRec Is Nothing Then Return 0

        InscptId = CptGraphyRec.type
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = Nothing

        sqlstr = "select * from ins_cpt_item_property where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(InscptId)

        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共实例出错！") = False Then Return 0

        If ds.Tables(0).Rows.Count = 0 Then Return 0

        Dim hight As Integer = ds.Tables(0).Rows(0).Item("value")

        Return hight
    End Function
    ''' <summary>
    ''' Floor height of the floor the current paper belongs to; SelectYNgirder requires it to be
    ''' positive.
    ''' </summary>
    Private Function GetFoorHight() As Integer
        Dim layer As Integer = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim FloorHeight As Integer = Func.PaperClass.GetFloorHeight(layer)
        Return FloorHeight
    End Function
    Private Sub ApendCrossArcGirder(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, _
                               ByVal StartAngle As Double, ByVal EndAngle As Double, _
                               ByVal Ply As Integer, ByVal type As Integer, ByVal fno As Integer, ByVal fid As Integer)

        Dim cptId As Integer = Func.LayParamClass.GetLay_cpt_itemNextId
        Dim proId, paraId As Integer

        Dim balore As New CadLib.GraphyRec


        ''插入红线部分
        balore.fid = ProjFid.NextVal
        balore.type = type
        balore.status = cptId
        balore.caption = Func.DBOperationClass.GetNameByType(type)


        Dim penCode As Integer = Func.DBOperationClass.GetLayPenCode(type)
        AddArc(Me.RealQFGLCNO, balore, Me.CadObj, OriginPt, Radius, StartAngle, EndAngle, penCode)

        ''插入地址范围

        Dim Pls(1) As CadLib.PolyLineBlock
        Dim temps() As CadLib.PointDouble = Nothing
        Dim temps1() As CadLib.PointDouble = Nothing
        Func.ComponentMath.GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, temps)
        Func.ComponentMath.GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, temps1)
        Pls(0) = LineObj(temps(0), temps1(0))
        Pls(1) = LineObj(temps(1), temps1(1))
        Dim Acs(1) As CadLib.ArcBlock
        Acs(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        Acs(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)
        AddUnion(Me.RealQFGLCNO1, balore, Me.CadObj, Pls, Acs, penCode, penCode)

        Dim TextObj As New CadLib.TextObjectBlock
        TextObj.TextStr = balore.caption

        TextObj.TextSize = Me.FontSize

        CalcArcLabPos(TextObj, OriginPt, Radius, StartAngle, EndAngle, Me.FontSize, 200 + Ply)
        Me.CadObj.AppendObject(Me.RealQFGLFCNO, TextObj, balore)

        AddArcFont(Me.RealQFGLFCNO, balore, Me.CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, penCode)


        proId = Func.LayParamClass.GetLay_cpt_propertyNextId
        paraId = Func.LayParamClass.GetLay_ParamNextId
        Func.LayParamClass.Insertlay_cpt_item(cptId, proId, 0, 0, paraId)

        Func.LayParamClass.Insertlay_cpt_property(proId, 1)

    End Sub

    Private Sub ApendCrossGirder(ByVal ps1() As CadLib.PointDouble, ByVal ps2() As CadLib.PointDouble, _
                               ByVal type As Integer, ByVal fno As Integer, ByVal fid As Integer)


        Dim cptId As Integer = Func.LayParamClass.GetLay_cpt_itemNextId
        Dim proId, paraId As Integer

        Dim balore As New CadLib.GraphyRec
        balore.fid = ProjFid.NextVal
        balore.type = type
        balore.status = cptId

        Dim temtxt As String = Func.DBOperationClass.GetNameByType(balore.type)

        balore.caption = temtxt

        '''插入扣减地址范围
        AddLines(Me.RealQFGLCNO, balore, Me.CadObj, ps1)


        proId = Func.LayParamClass.GetLay_cpt_propertyNextId
        paraId = Func.LayParamClass.GetLay_ParamNextId
        Func.LayParamClass.Insertlay_cpt_item(cptId, proId, 0, 0, paraId)
        Func.LayParamClass.Insertlay_cpt_property(proId, 1)
        ''插入内侧
        AddLines(Me.RealQFGLCNO1, balore, Me.CadObj, ps2)
        If ps2(0).Y > ps2(3).Y Then
            If ps2(0).X > ps2(1).X Then
                AddFont(Me.RealQFGLFCNO, balore, Me.CadObj, ps2(0), ps2(1), 0)
            Else
                AddFont(Me.RealQFGLFCNO, balore, Me.CadObj, ps2(1), ps2(0), 0)
            End If
        Else
            If ps2(2).X > ps2(3).X Then
                AddFont(Me.RealQFGLFCNO, balore, Me.CadObj, ps2(2), ps2(3), 0)
            Else
                AddFont(Me.RealQFGLFCNO, balore, Me.CadObj, ps2(3), ps2(2), 0)
            End If
        End If


        ''修改图元颜色
        CadObj.SetGraphyColor(Me.RealQFGLCNO, balore.fid, 5)
        CadObj.SetGraphyColor(Me.RealQFGLCNO1, balore.fid, 5)
        CadObj.SetGraphyColor(Me.RealQFGLFCNO, balore.fid, 5)
        CadObj.SetGraphyPattern(Me.RealQFGLCNO1, balore.fid, 3)
    End Sub

    ''' <summary>
    ''' Checks in order: a positive floor height, a window height for anything not drawn with pen
    ''' code 1, a positive length and height from GetMCDlh, and then an enabled row of values
    ''' covering mlen. Returns False as soon as a check fails; mlen stays filled once GetMCDlh has
    ''' run.
    ''' </summary>
    Private Function SelectYNgirder(ByVal fno As Integer, ByVal fid As Integer, ByRef mlen As Integer) As Boolean


        Dim temheight As Integer = 0

        Dim doorPenCode As Integer = 1

        '''''判断层高是否有效
        Dim FloorHeight As Integer = Me.GetFoorHight
        If FloorHeight <= 0 Then Return False

        '''''''''判断窗户高度是否有效
        Dim mgraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        ' And does not short-circuit, so GetWinHight queries the database for doors too; for them
        ' its result has no effect.
        If mgraphy.PenCode <> doorPenCode And Me.GetWinHight(fno, fid) <= 0 Then Return False

        '''' 判断长度是否有效
        Call GetMCDlh(fno, fid, mlen, temheight)
        If mlen <= 0 Or temheight <= 0 Then
            Return False
        End If

        ''''查找长度范围
        For i As Integer = 0 To values.Count - 1
            If CStr(CType(values(i), Collection)(1)) <> " " AndAlso CStr(CType(values(i), Collection)(2)) <> " " Then
                If mlen >= CInt(CType(values(i), Collection)(1)) AndAlso mlen <= CInt(CType(values(i), Collection)(2)) Then
                    If CStr(CType(values(i), Collection)(3)) <> " " Then
                        Return True
                    End If
                End If
            ElseIf CStr(CType(values(i), Collection)(1)) <> " " AndAlso CStr(CType(values(i), Collection)(2)) = " " Then
                If mlen >= CInt(CType(values(i), Collection)(1)) Then
                    If CStr(CType(values(i), Collection)(3)) <> " " Then
                        Return True
                    End If
                End If

            ElseIf CStr(CType(values(i), Collection)(1)) = " " AndAlso CStr(CType(values(i), Collection)(2)) <> " " Then
                If mlen <= CInt(CType(values(i), Collection)(2)) Then
                    If CStr(CType(values(i), Collection)(3)) <> " " Then
                        Return True
                    End If
                End If
            Else
                If CStr(CType(values(i), Collection)(3)) <> " " Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Looks the opening up on the 建筑平面图 paper of the current floor, then queries the walls on that
    ''' paper's QCNO layer inside the opening's bounding box and takes the first one WallContainDoor
    ''' accepts. wfno is set whenever the opening exists; wfid keeps the caller's value (-1 in
    ''' DrawCrossGirder) when no wall qualifies.
    ''' </summary>
    Private Sub GetDoortoWallFid(ByVal dfid As Integer, ByRef wfno As Integer, ByRef wfid As Integer)

        Dim graphy As CadLib.GraphicsBlock = CadObj.GetObjValue(GetRealCNO(Func.PaperClass.GetPaperId("建筑平面图", Func.PaperClass.Getlayerfrom(CadObj.CurPaper)), DoorClass.MCNO), dfid)
        If graphy Is Nothing Then Exit Sub

        Dim carletValue As New CadLib.MBRVar
        Call Func.LayerObjectClass.GetMbrValue(graphy, carletValue)

        Dim temWallfids() As Integer = Nothing
        wfno = GetRealCNO(Func.PaperClass.GetPaperId("建筑平面图", Func.PaperClass.Getlayerfrom(CadObj.CurPaper)), WallClass.QCNO)

        CadObj.GetLayerObj(wfno, carletValue.XMin, carletValue.YMin, carletValue.XMax, carletValue.YMax, temWallfids, True)
        If temWallfids Is Nothing Then Exit Sub

        For i As Integer = 0 To temWallfids.Length - 1

            Dim graphy2 As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno, temWallfids(i))
            If graphy2 Is Nothing Then Continue For

            If Func.LayerObjectClass.WallContainDoor(graphy2, graphy) Then
                wfid = temWallfids(i)
                Exit Sub
            End If

        Next

    End Sub
    ''''是否重复布置
    Private Function IsRepeatIns_cpt_item(ByVal id As Integer) As Boolean

        ' True when an instance on the current paper already points at public id id. A failed
        ' query also returns True, so DrawCrossGirder then inserts nothing.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = Nothing

        sqlstr = "select  pub_id from ins_cpt_item where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CadObj.CurPaper)

        If g_db.QueryInterfacePara(sqlstr, ds, "查询构件实例表出错！") = False Then Return True

        If ds.Tables(0).Rows.Count = 0 Then Return False

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            If id = CInt(ds.Tables(0).Rows(i).Item("pub_id")) Then
                Return True
            End If

        Next

        If ds Is Nothing = False Then
            ds.Dispose()
            ds = Nothing
        End If
        Return False
    End Function
    ''''插入实例


    Private Sub InsertIns_cpt_item(ByVal pubid As Integer)

        '''''插入构件实例表
        Dim sqlstr As String = Nothing
        Dim id, orderid As Integer
        ' With no column list, the four placeholders follow the table's column order: new id,
        ' current paper, public id, order id.
        sqlstr = "insert into ins_cpt_item values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        id = Func.DBOperationClass.GetNextins_cpt_item
        ' The order id is counted within the public item's class on this paper.
        orderid = Me.GetNextins_cpt_itemOrderid(CadObj.CurPaper, pubid)
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(CadObj.CurPaper)
        g_db.SqlParameters.Add(pubid)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sqlstr, True, "插入构件实例失败！")
    End Sub
    ''' <summary>
    ''' Finds the class (pid) of the public item, then returns one more than the highest order id
    ''' among instances of that class on paper pid. An unknown public item, or no instances yet,
    ''' gives 1; existing order ids 1 to 3 give 4.
    ''' </summary>
    Private Function GetNextins_cpt_itemOrderid(ByVal pid As Integer, ByVal pubid As Integer) As Integer

        Dim typeId As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = Nothing
        sqlstr = "select pid from pub_cpt_item where id =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        g_db.QueryInterfacePara(sqlstr, ds, "查询实例构件表出错!")
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        typeId = ds.Tables(0).Rows(0).Item(0)

        sqlstr = "select max(a.orderid) from ins_cpt_item a ,pub_cpt_item b  where a.pid = ? and a.pub_id = b.id and b.pid = ? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(typeId)

        ' ds is reused for the second query.
        g_db.QueryInterfacePara(sqlstr, ds, "查询实例构件表出错!")
        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) = True Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1

    End Function

    ''' <summary>
    ''' Copies each public property row of class 16 with ispublic 0 into ins_cpt_item_property for
    ''' the newest instance. It takes max(id) of ins_cpt_item as that instance, so it must run right
    ''' after InsertIns_cpt_item; each copied row gets a fresh id from
    ''' GetNextIns_cpt_item_propertyid.
    ''' </summary>
    Private Sub InsertIns_cpt_item_property()
        Dim ds As DataSet = Nothing
        Dim curid As Integer = 0
        Dim ds1 As DataSet = Nothing
        Dim sqlstr As String = Nothing
        sqlstr = "select max(id)  from ins_cpt_item"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstr, ds, "查询构件实例公共数据表不成功！") = False Then Exit Sub
        curid = ds.Tables(0).Rows(0).Item(0)

        Getpub_cpt_propertyReCord(ds1, 0)

        If ds1 Is Nothing Then
            Exit Sub
        End If

        sqlstr = "insert into ins_cpt_item_property values(?,?,?,?)"

        Dim rowCount As Integer = 0
        For i As Integer = 0 To ds1.Tables(0).Rows.Count - 1

            rowCount = Func.DBOperationClass.GetNextIns_cpt_item_propertyid
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(curid)
            g_db.SqlParameters.Add(rowCount)
            ' Name and value are copied unchanged from the public property row.
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(i).Item("name"))
            g_db.SqlParameters.Add(ds1.Tables(0).Rows(i).Item("value"))
            g_db.ExecSQLPara(sqlstr, True, "错误")

        Next

        If ds1 Is Nothing = False Then
            ds1.Dispose()
            ds1 = Nothing
        End If

    End Sub
    ''''得到公共属性表的记录
    Private Sub Getpub_cpt_propertyReCord(ByRef ds As DataSet, ByVal ispublic As Integer)

        ' Class id 16 is fixed here, the same class GetNewType filters on.
        Dim sqlstr As String = Nothing

        sqlstr = "select * from pub_cpt_property where pid=? and ispublic=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(16)
        g_db.SqlParameters.Add(ispublic)
        g_db.QueryInterfacePara(sqlstr, ds, "得公共构件属性记录不成功！")

    End Sub
    ''' <summary>
    ''' Returns the instance id on the current paper for public item id. Only public items in class
    ''' 16 that have at least one parameter row qualify, through the join with pub_cpt_item_param.
    ''' The first row by the public item's Orderid wins, and no row gives -1.
    ''' </summary>
    Private Function GetNewType(ByVal id As Integer) As Integer
        Dim ds As DataSet = Nothing

        Dim sqlStr As String = "select b.id from pub_cpt_item a,ins_cpt_item b,pub_cpt_item_param c where a.id=b.pub_id and a.id=c.pid and a.pid=16 and a.id=? and b.pid=? order by a.Orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(CadObj.CurPaper)
        g_db.QueryInterfacePara(sqlStr, ds, "得公共构件属性记录不成功！")

        If ds.Tables(0).Rows.Count = 0 Then
            Return -1
        End If
        Return CInt(ds.Tables(0).Rows(0).Item("id"))

    End Function

End Class
