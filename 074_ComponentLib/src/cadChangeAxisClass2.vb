' Assigns marker signs (zfSign objects with an origin, radius, text and optional leader points) to
' the axis lines and arcs of a drawing, then redraws the whole axis net under a new prj_axes
' record. The caller sets paperid, runs Init, hands over the input collections with SetCols and
' then calls DrawAxes. DrawAxes builds collinear marker runs and parallel line families and
' matches each run to a family. Unmatched markers pass through looser fallbacks that share
' zfLeaveCol. GetGroupLine empties zlLineCol, so each DrawAxes needs fresh collections from
' SetCols.
Imports CadLib
Imports Func
Imports SqlDB

Public Class CADChangeAxisClass2
    Inherits AxesClass
    ''' <summary>
    ''' Shared class number; Init maps it for the current paper into RealACNO through GetRealCNO.
    ''' </summary>
    Public Shared ACNO As Integer = 97

    ''' <summary>
    ''' Markers to be assigned; SetCols replaces this with the caller's collection, so DeleteSameZF
    ''' removes duplicates from the caller's own object.
    ''' </summary>
    Public zfsigncol As New Collection   '移动后的
    ''' <summary>
    ''' LineShape objects that drawAllLine redraws unchanged on layer RealOFNO, each with a new fid.
    ''' </summary>
    Public zfLinecol As New Collection
    Public zfArcCol As New Collection
    ''' <summary>
    ''' zftext items that drawAllLine re-creates through EiteZfText, copying position, angle and
    ''' size from the existing text object.
    ''' </summary>
    Public ZfTextcol As New Collection

    ''' <summary>
    ''' Markers that drawAllLine draws as bare circles, with no text and no leader.
    ''' </summary>
    Public deletezfsigncol As New Collection  '删除的

    ''' <summary>
    ''' Straight axis lines; GetGroupLine removes every item while it builds families, so this
    ''' collection is empty after DrawAxes.
    ''' </summary>
    Public zlLineCol As New Collection  '重新定线分组后的轴线
    ''' <summary>
    ''' Arcs; LeaveZFToArc appends markers to an arc's zfsign and moves that arc to the end of the
    ''' collection, and drawAllLine draws them in their final order.
    ''' </summary>
    Public zlArcCol As New Collection


    Private RealACNO As Integer
    ''' <summary>
    ''' Paper id passed to GetRealCNO and InitLayer; set it before Init.
    ''' </summary>
    Public paperid As Integer

    ''' <summary>
    ''' One Collection per text key from CreateZfGroup: item 1 is an ArrayList of leftover markers,
    ''' and items 2 onward are ArrayLists that each hold one collinear run.
    ''' </summary>
    Private zfGroupCol As New Collection
    ''' <summary>
    ''' Markers not yet placed on any axis; each fallback pass removes what it places, and
    ''' drawAllLine draws whatever remains as standalone circles, texts and leaders.
    ''' </summary>
    Private zfLeaveCol As New Collection
    ''' <summary>
    ''' Parallel families from GetGroupLine, each an ArrayList of at least two lines; the matching
    ''' passes address families by 1-based position, so the order must stay fixed during one
    ''' DrawAxes.
    ''' </summary>
    Private zlLineGroupCol As New Collection
    ''' <summary>
    ''' Lines that GetGroupLine found no parallel partner for; only LeaveZfToNoGroupLine attaches
    ''' markers to them.
    ''' </summary>
    Private noGroupLeList As New ArrayList    '没有分配桩号的轴线
    Private zlArcGroupcol As New Collection    '去掉重复后的Arc分组
    Private noGroupArcList As New ArrayList     '没有分配桩号的轴线
    Private zlGroup As New Collection   '轴线分组--用直线交叉的方法
    ''' <summary>
    ''' Separator strings that CreateZfGroup looks for in marker text; SetCols sets a single hyphen,
    ''' and while this is Nothing every marker falls into one group.
    ''' </summary>
    Private zfJgStr As String()

    ''' <summary>
    ''' Resolves each class number of the base class, plus ACNO, to the number used on paperid and
    ''' prepares the two layers the drawing uses. drawAllLine and its helpers read RealFNO and
    ''' RealOFNO, so this must run after paperid is set and before DrawAxes.
    ''' </summary>
    Public Overrides Sub Init()
        RealFNO = GetRealCNO(paperid, FNO)
        RealFNO1 = GetRealCNO(paperid, FNO1)
        RealFNO2 = GetRealCNO(paperid, FNO2)
        RealFNO3 = GetRealCNO(paperid, FNO3)
        RealFNO4 = GetRealCNO(paperid, FNO4)
        RealFFNO1 = GetRealCNO(paperid, FFNO1)
        RealFFNO2 = GetRealCNO(paperid, FFNO2)
        RealOFNO = GetRealCNO(paperid, OFNO)
        RealOFFNO = GetRealCNO(paperid, OFFNO)
        RealFNO5 = GetRealCNO(paperid, FNO5)

        RealACNO = GetRealCNO(paperid, ACNO)

        InitLayer("轴网", paperid)
        InitLayer("辅助线", paperid)

    End Sub
    ''' <summary>
    ''' Stores the caller's collections by reference, not as copies, so the later passes change the
    ''' caller's data. It also resets the separator list so that a hyphen is the only group
    ''' separator.
    ''' </summary>
    Public Sub SetCols(ByVal zfsign As Collection, ByVal zfline As Collection, ByVal zfarc As Collection, ByVal zftext As Collection, ByVal zlline As Collection, ByVal zlarc As Collection, _
                       ByVal deletezfsigncol As Collection)
        zfsigncol = zfsign
        zfLinecol = zfline
        zfArcCol = zfarc
        ZfTextcol = zftext
        zlLineCol = zlline
        zlArcCol = zlarc

        Me.deletezfsigncol = deletezfsigncol
        ReDim zfJgStr(0)
        zfJgStr(0) = "-"
    End Sub


    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)


    End Sub
    ''' <summary>
    ''' Runs the assignment in a fixed order: duplicate removal, marker grouping, line grouping,
    ''' per-run matching, and then the fallbacks OtherLineToZF, LeaveZfToNoGroupLine and
    ''' LeaveZFToArc. Each fallback takes only what is still in zfLeaveCol, so a looser rule never
    ''' claims a marker a tighter rule has already placed. The method ends with a full redraw.
    ''' </summary>
    Public Sub DrawAxes()
        ' Holds the smallest family offset seen for the current run; LeavePtsLineSame records
        ' whether any family has qualified yet, so the first qualifying family always sets this
        ' value.
        Dim minlen As Double = 0   '控制桩号到多少轴线的距离

        Dim zfPt As New PointDouble
        Dim FPt As New PointDouble
        Dim lsign As New line

        Dim LeavePtsLineSame As Boolean = False


        If zlLineCol.Count = 0 Then
            Exit Sub
        End If

        ' Removing duplicates first stops two copies of one marker from forming a false collinear
        ' run in GetGroupZF.
        DeleteSameZF()

        ' Both are cleared here because GetGroupZF and the passes only add to them, and a repeat
        ' call would otherwise mix in the previous result.
        zfGroupCol.Clear()
        zfLeaveCol.Clear()
        GetGroupZF()
        GetGroupLine()

        ' Exits only when grouping produced neither a family nor a single line, so there is
        ' nothing to attach markers to.
        If zlLineGroupCol.Count = 0 AndAlso zlArcGroupcol.Count = 0 AndAlso noGroupLeList.Count = 0 AndAlso noGroupArcList.Count = 0 Then
            Exit Sub
        End If

        For i = 1 To zfGroupCol.Count
            Dim zfgrpcol As Collection = zfGroupCol.Item(i)
            ' Item 1 is the group's leftover list; ZfLinehandle appends to it while runs are
            ' processed, so it can grow inside this loop.
            Dim nogrouplines As ArrayList = zfgrpcol.Item(1)


            ' A group with no run holds only leftovers; they skip per-family matching and go
            ' straight to zfLeaveCol.
            If zfgrpcol.Count = 1 Then
                If nogrouplines Is Nothing Then
                    Continue For
                End If
                For j = 0 To nogrouplines.Count - 1
                    zfLeaveCol.Add(nogrouplines.Item(j))
                Next

                Continue For
            End If

            Dim flag As Boolean = True
            ' Collects the family position chosen for each run of this group, so LeaveZFhandle
            ' retries the group's leftovers against those families only; one family can appear
            ' more than once.
            Dim zfIDS As Integer() = Nothing

            ' Each run is treated as the segment from its first to its last marker, which relies
            ' on the sort GetGroupZF applied to the run.
            For j As Integer = 2 To zfgrpcol.Count
                Dim zfexp As ArrayList = zfgrpcol.Item(j)
                Dim zf0 As zfSign = zfexp.Item(0)
                Dim pt0 As PointDouble = zf0.origpt
                Dim zf1 As zfSign = zfexp.Item(zfexp.Count - 1)
                Dim pt1 As PointDouble = zf1.origpt
                Dim ptx As PointDouble

                LeavePtsLineSame = False

                Dim ind As Integer
                Dim minlen1 As Double = 0

                Dim mininds As Integer
                ' A family qualifies only when its first line is perpendicular to the run within 2
                ' degrees (IsLineChLine), since the run's markers should sit in a row across the
                ' ends of parallel lines.
                For k = 1 To zlLineGroupCol.Count
                    Dim zzline As line = CType(zlLineGroupCol.Item(k), ArrayList).Item(0)
                    If IsLineChLine(pt0, pt1, zzline.linept0, zzline.linept1) = True Then

                        Dim incount As Integer = 0

                        ' Counts the family's lines whose start point projects onto the run's
                        ' segment: NormalLineInterSect gives the foot of the perpendicular from
                        ' linept0 and IsOnSect tests that it lies between pt0 and pt1.
                        For ij As Integer = 0 To CType(zlLineGroupCol.Item(k), ArrayList).Count - 1
                            Dim zl As line = CType(zlLineGroupCol.Item(k), ArrayList).Item(ij)
                            ptx = NormalLineInterSect(zl.linept0, pt0, pt1)
                            If IsOnSect(ptx, pt0, pt1) = True Then
                                incount = incount + 1
                            End If
                        Next
                        ' The run may have at most two more markers than covered lines: a run of 5
                        ' markers needs at least 3 lines projecting onto it, and a run of 3 needs
                        ' 1.
                        If incount >= zfexp.Count - 2 Then  '表明 这些桩号点与该轴线相交.符合分配条件.

                            ' Among qualifying families, the one whose nearest line endpoint lies
                            ' closest to the run's line wins; offsets of 40 and 12 pick the second
                            ' family.
                            minlen1 = LineToZFlistMInlen(zlLineGroupCol.Item(k), pt0, pt1)
                            If LeavePtsLineSame = False Then
                                minlen = minlen1
                                mininds = k
                            Else
                                If minlen1 < minlen Then
                                    minlen = minlen1
                                    mininds = k
                                End If
                            End If
                            LeavePtsLineSame = True
                        End If
                    End If
                Next
                ' No perpendicular family covered the run, so all its markers become leftovers for
                ' the global fallback passes.
                If LeavePtsLineSame = False Then
                    For ij = 0 To zfexp.Count - 1
                        zfLeaveCol.Add(zfexp.Item(ij))
                    Next
                Else

                    ' Attaches each marker of the run to the family line its leader ends on.
                    ' Markers it cannot place are appended to this group's leftover list, which is
                    ' why that list is handled only after all runs.
                    ZfLinehandle(zfexp, zlLineGroupCol.Item(mininds), nogrouplines)


                    If zfIDS Is Nothing OrElse zfIDS.Length = 0 Then
                        ReDim zfIDS(0)
                        zfIDS(0) = mininds
                    Else
                        ' Grows the array by one slot and stores the new family position in the
                        ' last slot.
                        ReDim Preserve zfIDS(zfIDS.Length)
                        zfIDS(zfIDS.Length - 1) = mininds
                    End If
                End If
            Next
            If nogrouplines.Count = 0 Then
                Continue For
            End If
            ' Leftovers get a second try only against the families already chosen for this group's
            ' runs; if no family was chosen, they all move to zfLeaveCol.
            LeaveZFhandle(nogrouplines, zfIDS)

        Next

        ' The fallbacks run from the tightest to the loosest candidate set: all families with a
        ' wider leader tolerance, then single lines, then arcs.
        OtherLineToZF()
        LeaveZfToNoGroupLine()
        LeaveZFToArc()


        CadObj.NewStep()

        ' Draws everything, including markers still in zfLeaveCol, under one new prj_axes id.
        drawAllLine()
    End Sub
    Private Sub GetGroupLine()

        Dim listxzthr As Integer = 0

        Dim grp As New ArrayList
        Dim grpcols As New Collection
        Dim seedLine As New line
        Dim otherLine As New line
        Dim i As Integer = 1

        ' Single lines are collected in this local list and replace the field at the end, so the
        ' field reflects only the latest call.
        Dim noGroupLeList As New ArrayList
        Dim comp As New myReverserClass1

        seedLine = New line

        Do While zlLineCol.Count <> 0

            seedLine = New line

            seedLine = zlLineCol.Item(1)
            zlLineCol.Remove(1)

            grp = New ArrayList
            grp.Add(seedLine)

            i = 1
            ' The index advances only when nothing was removed, because Collection.Remove shifts
            ' every later item down by one.
            Do While i <= zlLineCol.Count
                otherLine = New line
                otherLine = zlLineCol.Item(i)

                If IsParallel(seedLine.linept0, seedLine.linept1, otherLine.linept0, otherLine.linept1) = True Then
                    zlLineCol.Remove(i)
                    grp.Add(otherLine)

                Else
                    i = i + 1
                End If
            Loop

            ' A family needs at least two members and is sorted with myReverserClass1 before it is
            ' stored; a seed with no partner goes to the single-line list.
            If grp.Count > 1 Then
                grp.Sort(comp)
                grpcols.Add(grp)
            Else
                noGroupLeList.Add(grp(0))
            End If
        Loop

        zlLineGroupCol = grpcols
        Me.noGroupLeList = noGroupLeList
    End Sub

    Private Function AxisLineGroup(ByRef list0 As ArrayList, ByRef list1 As ArrayList, ByRef grouplist As ArrayList(), ByRef list2 As ArrayList()) As Boolean
        '去掉重复后的轴线组
        ' grouplist, list2    list0 <Aclist      list1<arclist
        Dim Islist0getsecondlist(list0.Count - 1) As Boolean
        For i = 0 To Islist0getsecondlist.Length - 1
            Islist0getsecondlist(i) = False
        Next
        Dim islist1gettotowlist(list1.Count - 1) As Boolean
        For i = 0 To islist1gettotowlist.Length - 1
            islist1gettotowlist(i) = False
        Next

        Dim line0 As line = Nothing, line1 As line = Nothing
        For i = 0 To list0.Count - 1
            line0 = list0.Item(i)
            For j = 0 To list1.Count - 1
                line1 = list1.Item(j)
                If IsLineLine(line0.linept0, line0.linept1, line1.linept0, line1.linept1) = True Then
                    If Islist0getsecondlist(i) = False Then
                        Islist0getsecondlist(i) = True
                    End If

                    If islist1gettotowlist(j) = False Then
                        islist1gettotowlist(j) = True
                    End If
                End If
            Next

        Next

        Dim minlist As New ArrayList
        Dim bigList As New ArrayList

        For i = 0 To list0.Count - 1
            If Islist0getsecondlist(i) = False Then
                minlist.Add(list0.Item(i))
            Else
                bigList.Add(list0.Item(i))
            End If
        Next
        If bigList.Count < 3 Then
            Return False
        End If
        list2(0) = minlist
        grouplist(0) = bigList

        minlist = New ArrayList
        bigList = New ArrayList

        For i = 0 To list1.Count - 1
            If islist1gettotowlist(i) = False Then
                minlist.Add(list1.Item(i))
            Else
                bigList.Add(list1.Item(i))
            End If
        Next
        If bigList.Count < 3 Then
            Return False
        End If
        grouplist(1) = bigList
        list2(1) = minlist

        Return True


    End Function


#Region "zf专用函数"

    '分组--zf的
    Private Sub GetGroupZF()

        '首先形成组.
        Dim zfminlen As Double = 5
        ' Filled by CreateZfGroup with one Collection of markers per text key; the loop below
        ' consumes each one by removing markers as they are placed.
        Dim zfgroup As New Collection

        CreateZfGroup(zfgroup)

        Dim zfgrp As New ArrayList
        '形成节点.

        Dim i As Integer = 1
        Dim flag As Boolean = False
        Dim id0 As Integer = 0
        Dim id1 As Integer = 0
        Dim fpt As zfSign
        Dim minlen0 As Double
        Dim minlen1 As Double
        Dim zf0 As zfSign
        Dim zf1 As zfSign

        Dim tmpzfgrp1 As ArrayList
        Dim mincomp As New myReverserClass

        Dim tmpzfcol As Collection
        Dim zf2 As zfSign
        Dim zfgexp As zfSign
        Dim minlen As Double

        Dim j, k As Integer
        Dim zfgrp0 As zfSign
        Dim j1 As Integer
        Dim BZFsign As zfSign


        ' Each key group gets its zfGroupCol entry immediately, with the leftover list as item 1,
        ' so DrawAxes can read item 1 even when no run is found.
        For i = 1 To zfgroup.Count
            tmpzfcol = zfgroup.Item(i)

            tmpzfgrp1 = New ArrayList
            Dim grplinelist As New Collection
            zfGroupCol.Add(grplinelist)

            grplinelist.Add(tmpzfgrp1)

            ' Each pass tries to start one new run from the markers left in tmpzfcol, and the loop
            ' stops when fewer than 3 remain or no three of them line up.
            Do While tmpzfcol.Count <> 0
                j = 1
                flag = False
                ' Fewer than three markers cannot seed a run, so they go to the leftover list.
                If tmpzfcol.Count < 3 Then '最后剩下3个

                    For j1 = 1 To tmpzfcol.Count
                        BZFsign = tmpzfcol.Item(j1)
                        tmpzfgrp1.Add(BZFsign)
                    Next

                    Exit Do
                End If

                ' Tries every remaining marker as the base until it and its two nearest neighbours
                ' line up: the second neighbour must lie within 5 units of the line through the
                ' base and the nearest one.
                Do While j <= tmpzfcol.Count
                    zfgrp0 = tmpzfcol.Item(j)  '基准点
                    If GetMinObj(tmpzfcol, j, id0, id1) = False Then
                        j = j + 1
                        Continue Do
                    End If

                    zf0 = tmpzfcol.Item(id0)
                    zf1 = tmpzfcol.Item(id1)

                    ' Example: base (0,0), nearest (100,0) and second (200,3) give an offset of 3,
                    ' under 5, so the three form a run. With the second at (0,100), the offset is
                    ' about 100 and the next base is tried.
                    If GetPtToLine(zfgrp0.origpt, zf0.origpt, zf1.origpt) < zfminlen Then
                        zfgrp = New ArrayList
                        zfgrp.Add(zfgrp0)
                        zfgrp.Add(zf0)
                        zfgrp.Add(zf1)


                        ' The three positions are sorted in descending order before removal,
                        ' because removing a lower 1-based position first would shift the higher
                        ' ones and delete the wrong markers.
                        Dim ids(2) As Integer  '为了删除用的
                        ids(0) = j
                        ids(1) = id0
                        ids(2) = id1
                        Dim itmp As Integer
                        For ij = 0 To ids.Length - 2
                            For ik = ij + 1 To ids.Length - 1
                                If ids(ik) > ids(ij) Then
                                    itmp = ids(ij)
                                    ids(ij) = ids(ik)
                                    ids(ik) = itmp
                                End If
                            Next
                        Next

                        For ij = 0 To ids.Length - 1
                            tmpzfcol.Remove(ids(ij))
                        Next

                        grplinelist.Add(zfgrp)
                        flag = True
                        Exit Do
                    End If
                    j = j + 1

                Loop


                ' No base formed a run, so every remaining marker becomes a leftover and this key
                ' group is finished.
                If flag = False Then
                    For j = 1 To tmpzfcol.Count
                        zf1 = tmpzfcol.Item(j)
                        tmpzfgrp1.Add(zf1)
                    Next

                    Exit Do

                End If
                '------------------

                '在剩余的点中找距离小于zfminlen的点--用距离

                k = 1

                ' Extends the run with each remaining marker within 5 units of the line through
                ' the base and its nearest neighbour; k stays put after a removal because later
                ' items shift down.
                Do While k <= tmpzfcol.Count

                    zfgexp = tmpzfcol.Item(k)
                    If GetPtToLine(zfgrp0.origpt, zf0.origpt, zfgexp.origpt) < zfminlen Then
                        zfgrp.Add(zfgexp)
                        tmpzfcol.Remove(k)
                    Else

                        k = k + 1

                    End If
                Loop

                ' DrawAxes treats the first and last item of a run as its end points, so this
                ' myReverserClass order decides that segment.
                zfgrp.Sort(mincomp)


                Dim minlen2 As Double

                ' Walks the earlier runs only: positions 2 to Count-1 skip the leftover list at 1
                ' and the new run, which was added last.
                For j = 2 To grplinelist.Count - 1
                    k = 0

                    Do While k <= CType(grplinelist.Item(j), ArrayList).Count - 1
                        zfgexp = CType(grplinelist.Item(j), ArrayList).Item(k)
                        If GetPtToLine(zfgrp0.origpt, zf0.origpt, zfgexp.origpt) < zfminlen Then
                            ' A marker of an earlier run moves to the new run when its distance to
                            ' the new run's nearest marker is shorter than the distance to its
                            ' nearest neighbour in its own run, and its own run keeps at least two.
                            GetListMinAngle1(zfgrp, zfgexp.origpt, minlen0)
                            GetListMinlen(CType(grplinelist.Item(j), ArrayList), k, minlen1)
                            If minlen0 < minlen1 AndAlso CType(grplinelist.Item(j), ArrayList).Count > 2 Then
                                zfgrp.Add(CType(grplinelist.Item(j), ArrayList).Item(k))
                                CType(grplinelist.Item(j), ArrayList).RemoveAt(k)
                                ' k is not advanced because RemoveAt moved the next marker into
                                ' position k.
                                Continue Do '20090412
                            End If
                        End If
                        k = k + 1
                    Loop
                Next

                ' Sorted again because markers taken from earlier runs were appended at the end.
                zfgrp.Sort(mincomp)

            Loop
        Next

    End Sub

    ''' <summary>
    ''' Buckets markers by a one-character key from their text. The first separator in zfJgStr that
    ''' the text contains, and that is not the whole text, marks the split, and the character before
    ''' its first occurrence is the key. Text with no separator, or with it at position 0, goes into
    ''' the " " bucket. With "-", both "A-3" and "CA-3" give "A", while "-3" and "12" give " ".
    ''' Visual Basic Collection keys ignore letter case, so "a-1" and "A-1" share a bucket.
    ''' </summary>
    Private Sub CreateZfGroup(ByRef zfgroup As Collection)

        Dim st As String = " "
        zfgroup.Clear()
        Dim zf As zfSign
        Dim iszfgetgroup As Boolean
        Dim tmpzfjgstr As String
        Dim tmpzfsignGroupCol As Collection
        For i = 1 To zfsigncol.Count
            zf = zfsigncol.Item(i)
            st = " "
            ' Without separators every marker goes into the single " " bucket, and the key search
            ' below is skipped.
            If zfJgStr Is Nothing OrElse zfJgStr.Length = 0 Then
                If zfgroup.Contains(" ") Then
                    CType(zfgroup.Item(" "), Collection).Add(zf)
                Else
                    tmpzfsignGroupCol = New Collection
                    tmpzfsignGroupCol.Add(zf)
                    zfgroup.Add(tmpzfsignGroupCol, " ")
                End If
                Continue For
            End If
            iszfgetgroup = False
            tmpzfjgstr = ""
            For j = 0 To zfJgStr.Length - 1
                ' Only the first matching separator in zfJgStr order is used, and a text equal to
                ' the separator itself is not split.
                If zf.zftext.zfstr.Contains(zfJgStr(j)) AndAlso zf.zftext.zfstr <> zfJgStr(j) Then
                    tmpzfjgstr = zfJgStr(j)
                    iszfgetgroup = True
                    Exit For

                End If
            Next


            If iszfgetgroup = True AndAlso zf.zftext.zfstr.IndexOf(tmpzfjgstr) <> 0 Then  '20090302  '不是第一个分组符
                ' Substring takes one character, starting just before the separator's first
                ' occurrence.
                st = zf.zftext.zfstr.Substring(zf.zftext.zfstr.IndexOf(tmpzfjgstr) - 1, 1)
            End If

            If zfgroup.Contains(st) Then
                CType(zfgroup.Item(st), Collection).Add(zf)
            Else
                tmpzfsignGroupCol = New Collection
                tmpzfsignGroupCol.Add(zf)
                zfgroup.Add(tmpzfsignGroupCol, st)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Finds the nearest (id0) and second-nearest (id1) other markers to the one at index in a
    ''' single linear pass, keeping the two smallest distances in minlen0 and minlen2. It returns
    ''' False when index is past the end or fewer than three markers exist. Example: distances to
    ''' the others of 50, 20, 80 and 10 end with id0 at the 10 and id1 at the 20. On equal
    ''' distances, the earlier marker stays the nearest.
    ''' </summary>
    Private Function GetMinObj(ByVal col As Collection, ByVal index As Integer, ByRef id0 As Integer, ByRef id1 As Integer) As Boolean

        If col.Count < index Then
            Return False
        End If

        If col.Count < 3 Then
            Return False

        End If


        Dim mincomp As New myReverserClass
        Dim fpt As New PointDouble
        Dim fpt1 As New PointDouble
        Dim zf0 As New zfSign
        Dim zf1 As New zfSign
        Dim zf2 As New zfSign
        Dim minlen0, minlen1, minlen2 As Double
        Dim mi As Integer

        zf0 = col.Item(index)
        fpt = zf0.origpt
        mi = 0

        For i As Integer = 1 To col.Count

            If i <> index Then

                zf1 = col.Item(i)
                fpt1 = zf1.origpt
                minlen1 = CalcDistance(fpt, fpt1)

                If mi = 0 Then
                    minlen0 = minlen1
                    id0 = i
                ElseIf mi = 1 Then
                    If minlen0 > minlen1 Then
                        id1 = id0
                        id0 = i
                        minlen2 = minlen0
                        minlen0 = minlen1
                    Else
                        id1 = i
                        minlen2 = minlen1
                    End If

                Else
                    If minlen0 > minlen1 Then
                        id1 = id0
                        id0 = i
                        minlen2 = minlen0
                        minlen0 = minlen1
                    Else
                        If minlen2 > minlen1 Then
                            id1 = i
                            minlen2 = minlen1
                        End If

                    End If
                End If
                mi = mi + 1

            End If
        Next
        ' With at least three markers and a valid index, two or more others are always counted, so
        ' this holds whenever the checks above passed.
        If mi < 2 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns in len the smallest distance from pt to any marker in list, using a linear scan that
    ''' starts from list(0); the list must not be empty. GetGroupZF compares this distance with the
    ''' gap from a marker to its own neighbours.
    ''' </summary>
    Private Sub GetListMinAngle1(ByVal list As ArrayList, ByVal pt As PointDouble, ByRef len As Double)


        Dim fpt As PointDouble = pt
        Dim zf0 As zfSign = list(0)
        Dim minlen As Double = CalcDistance(fpt, zf0.origpt)
        Dim mi As Integer = 0
        '求出最小距离的ZF
        Dim zf1 As zfSign
        For i As Integer = 1 To list.Count - 1
            fpt = pt
            zf1 = list.Item(i)
            If CalcDistance(fpt, zf1.origpt) < minlen Then
                fpt = pt
                Dim zf As zfSign = list(i)
                minlen = CalcDistance(fpt, zf.origpt)
                mi = i
            End If
        Next
        len = minlen
    End Sub

    ''' <summary>
    ''' Returns in len the distance from list(index) to its nearer neighbour in list order; the
    ''' first and last items have only one neighbour, so the list needs at least two items. Example:
    ''' gaps of 30 to the previous marker and 20 to the next give 20; on equal gaps the next one is
    ''' used.
    ''' </summary>
    Private Sub GetListMinlen(ByVal list As ArrayList, ByVal index As Integer, ByRef len As Double)
        Dim zf0 As zfSign
        Dim zf1 As zfSign
        Dim zf2 As zfSign
        If index = 0 Then
            zf0 = list(0)
            zf1 = list(1)
            len = CalcDistance(zf0.origpt, zf1.origpt)
            Exit Sub
        End If
        If index = list.Count - 1 Then
            zf0 = list(index)
            zf1 = list(index - 1)
            len = CalcDistance(zf0.origpt, zf1.origpt)
            Exit Sub
        End If

        zf0 = list(index)
        zf1 = list(index - 1)
        Dim len1 As Double = CalcDistance(zf0.origpt, zf1.origpt)
        zf0 = list(index)
        zf1 = list(index + 1)
        If len1 < CalcDistance(zf0.origpt, zf1.origpt) Then
            zf0 = list(index)
            zf1 = list(index - 1)
            len = CalcDistance(zf0.origpt, zf1.origpt)
        Else
            zf0 = list(index)
            zf1 = list(index + 1)
            len = CalcDistance(zf0.origpt, zf1.origpt)
        End If

    End Sub
#End Region

#Region ""
    ''' <summary>
    ''' Draws the full net under a new prj_axes id. The row is inserted first, and its negated id is
    ''' the type of every record drawn below. Order: grouped lines with their markers, single lines,
    ''' the LineShape and text collections as they are, deleted markers as circles, unplaced markers
    ''' with text and leader, and then arcs. Each object takes its own fid from ProjFid.NextVal.
    ''' </summary>
    Private Sub drawAllLine()
        Dim part As New GraphyRec
        Dim ObjRec As New GraphyRec
        Dim AxesType As Integer
        Dim FNo As Integer
        Dim tmpzlLine As line
        Dim DriSing As zfSign
        Dim TmpLineGroup As ArrayList
        Dim Pid As Integer

        Dim i, j, k As Integer
        Dim tmpzfline As LineShape
        Dim zf As zfSign
        Dim arc As Arcline
        Dim BeforText As zftext
        Pid = DBOperationClass.GetNextPrj_axesId()
        ' Example: a next id of 25 gives AxesType -25 for every object drawn below.
        AxesType = 0 - Pid
        Insertprj_axes(Pid, paperid, 0, 0, 0, 0)

        ' Markers attached by the matching passes are drawn here through DrawLine, not in the
        ' leftover loop further down.
        For j = 1 To zlLineGroupCol.Count
            TmpLineGroup = zlLineGroupCol.Item(j)
            For k = 0 To TmpLineGroup.Count - 1
                tmpzlLine = TmpLineGroup.Item(k)
                DrawLine(AxesType, tmpzlLine)
            Next
        Next

        For j = 0 To noGroupLeList.Count - 1
            tmpzlLine = noGroupLeList.Item(j)
            DrawLine(AxesType, tmpzlLine)
        Next


        '处理直线
        For i = 1 To zfLinecol.Count

            ObjRec = New GraphyRec
            ObjRec.type = AxesType
            ObjRec.caption = ""
            FNo = ProjFid.NextVal()
            ObjRec.fid = FNo
            tmpzfline = zfLinecol.Item(i)
            AxesLine(RealOFNO, ObjRec, CadObj, tmpzfline.Pt1, tmpzfline.pt2)

        Next
        For i = 1 To ZfTextcol.Count

            ObjRec = New GraphyRec
            ObjRec.type = AxesType
            ObjRec.caption = CType(ZfTextcol.Item(i), zftext).zfstr
            FNo = ProjFid.NextVal()
            ObjRec.fid = FNo
            EiteZfText(ObjRec, CType(ZfTextcol.Item(i), zftext).zfno, CType(ZfTextcol.Item(i), zftext).zfid, RealOFNO)

        Next

        ' These markers were left out of assignment and are drawn as circles only.
        For i = 1 To deletezfsigncol.Count
            DriSing = deletezfsigncol.Item(i)

            ObjRec = New GraphyRec
            ObjRec.type = AxesType
            ObjRec.caption = ""
            FNo = ProjFid.NextVal()
            ObjRec.fid = FNo
            AxesCircle(RealOFNO, FNo, AxesType, CadObj, DriSing.origpt, DriSing.r)

        Next


        For i = 1 To zfLeaveCol.Count
            DriSing = zfLeaveCol.Item(i)

            ObjRec = New GraphyRec
            ObjRec.type = AxesType
            ObjRec.caption = ""
            FNo = ProjFid.NextVal()
            ObjRec.fid = FNo
            AxesCircle(RealOFNO, FNo, AxesType, CadObj, DriSing.origpt, DriSing.r)


            ' A leftover marker always gets its circle; it gets its text only when zftext has a
            ' non-empty string, and its leader only when lines is set.
            If Not IsDBNull(DriSing.zftext) Then
                If Not DriSing.zftext.zfstr Is Nothing AndAlso DriSing.zftext.zfstr.Length > 0 Then
                    ObjRec = New GraphyRec
                    ObjRec.type = AxesType
                    ObjRec.caption = DriSing.zftext.zfstr
                    FNo = ProjFid.NextVal()
                    ObjRec.fid = FNo
                    EiteZfText(ObjRec, DriSing.zftext.zfno, DriSing.zftext.zfid, RealOFNO)

                End If

            End If


            If DriSing.lines Is Nothing OrElse DriSing.lines.Length = 0 Then
                Continue For
            End If

            ' n leader points give n-1 segments, each joining a point to the next; a single point
            ' draws no segment.
            For j = 0 To DriSing.lines.Length - 2
                part = New GraphyRec
                FNo = ProjFid.NextVal
                part.caption = ""
                part.type = AxesType
                part.fid = FNo


                AxesLine(RealOFNO, part, CadObj, DriSing.lines(j), DriSing.lines(j + 1))


            Next
        Next

        For i = 1 To zlArcCol.Count
            drawArc(AxesType, zlArcCol.Item(i))

        Next
    End Sub
    ''' <summary>
    ''' 根据制定graryRec的type 画一条直线
    ''' </summary>
    Private Sub DrawLine(ByVal AxesType As Integer, ByVal le As line)
        Dim part As GraphyRec
        Dim ObjRec As GraphyRec

        Dim FNo As Integer
        Dim tmpzfline1 As zfSign

        Dim DriSing1 As zfSign
        Dim i As Integer

        ObjRec = New GraphyRec
        ObjRec.type = AxesType
        ObjRec.caption = ""
        FNo = ProjFid.NextVal()
        ObjRec.fid = FNo
        ' A line with no markers is drawn plainly on RealFNO with an empty caption.
        If le.zfsign Is Nothing OrElse le.zfsign.Length = 0 Then
            AxesLine(RealFNO, ObjRec, CadObj, le.linept0, le.linept1)
            Exit Sub
        End If
        ' The line's caption is the first attached marker's text. Each marker then adds a text
        ' copy, a circle and its leader segments on RealOFNO, each with a new fid.
        ObjRec.caption = le.zfsign(0).zftext.zfstr
        AxesLine(RealFNO, ObjRec, CadObj, le.linept0, le.linept1)
        part = New GraphyRec
        For j As Integer = 0 To le.zfsign.Length - 1
            DriSing1 = le.zfsign(j)
            part = New GraphyRec


            FNo = ProjFid.NextVal
            part.caption = DriSing1.zftext.zfstr
            part.type = AxesType
            part.fid = FNo
            EiteZfText(part, DriSing1.zftext.zfno, DriSing1.zftext.zfid, RealOFNO)

            FNo = ProjFid.NextVal() '轴线地桩号还是红色的--放大
            AxesCircle(RealOFNO, FNo, AxesType, CadObj, DriSing1.origpt, DriSing1.r)
            If DriSing1.lines Is Nothing OrElse DriSing1.lines.Length = 0 Then
                Continue For
            End If
            For i = 0 To DriSing1.lines.Length - 2
                part = New GraphyRec
                FNo = ProjFid.NextVal
                part.caption = ""
                part.type = AxesType
                part.fid = FNo
                AxesLine(RealOFNO, part, CadObj, DriSing1.lines(i), DriSing1.lines(i + 1))

            Next
        Next
    End Sub

    ''' <summary>
    ''' 根据制定graryRec的type 画一Arc
    ''' </summary>
    Public Sub drawArc(ByVal AxesType As Integer, ByVal arc As ComponentLib.Arcline)
        Dim part As GraphyRec
        Dim ObjRec As New GraphyRec

        Dim FNo As Integer
        Dim DriSing1 As zfSign
        Dim i As Integer

        FNo = ProjFid.NextVal()
        ObjRec.type = AxesType
        ObjRec.caption = ""
        ObjRec.fid = FNo
        ' An arc with no markers is drawn by CADAxesArc with an empty caption.
        If arc.zfsign Is Nothing OrElse arc.zfsign.Length = 0 Then
            CADAxesArc(RealFNO, ObjRec, CadObj, arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle)
            Exit Sub
        End If

        ' As in DrawLine, the first marker's text becomes the arc's caption, and each marker adds
        ' text, circle and leader on RealOFNO.
        ObjRec.caption = arc.zfsign(0).zftext.zfstr

        CADAxesArc(RealFNO, ObjRec, CadObj, arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle)

        part = New GraphyRec
        For j As Integer = 0 To arc.zfsign.Length - 1
            DriSing1 = arc.zfsign(j)
            part = New GraphyRec


            FNo = ProjFid.NextVal
            part.caption = DriSing1.zftext.zfstr
            part.type = AxesType
            part.fid = FNo
            EiteZfText(part, DriSing1.zftext.zfno, DriSing1.zftext.zfid, RealOFNO)

            FNo = ProjFid.NextVal()
            AxesCircle(RealOFNO, FNo, AxesType, CadObj, DriSing1.origpt, DriSing1.r)

            If DriSing1.lines Is Nothing OrElse DriSing1.lines.Length = 0 Then
                Continue For
            End If
            For i = 0 To DriSing1.lines.Length - 2
                part = New GraphyRec
                FNo = ProjFid.NextVal
                part.caption = ""
                part.type = AxesType
                part.fid = FNo
                AxesLine(RealOFNO, part, CadObj, DriSing1.lines(i), DriSing1.lines(i + 1))

            Next
        Next
    End Sub

    ''' <summary>
    ''' For each marker of one run that has a leader, finds the family line its leader ends on. The
    ''' final leader segment must be parallel to the line, and the final point must lie within 10
    ''' units of it. Among such lines, the one whose nearer endpoint is closest to that point wins.
    ''' The marker is appended to that line's zfsign and removed from zlist. Unmatched markers,
    ''' including those with no leader, are appended to nozfgrp.
    ''' </summary>
    Private Sub ZfLinehandle(ByVal zlist As ArrayList, ByRef llist As ArrayList, ByRef nozfgrp As ArrayList)
        Dim zf1 As zfSign
        Dim LeaveZF As zfSign
        Dim i As Integer

        Dim i1 As Integer

        Dim chosenLine As line
        Dim axisLine As line
        Dim linept0 As PointDouble
        Dim px1 As PointDouble
        Dim px2 As PointDouble
        Dim InLen As Double
        Dim BiggestLen As Double
        Dim IsInline As Boolean = False
        Dim flag As Boolean = False
        Dim len As Double
        Dim mn As Integer = -1


        Dim mbr As New MBRVar

        i = 0
        Do While i <= zlist.Count - 1
            flag = False  '表明 已找到   

            LeaveZF = zlist.Item(i)
            ' A marker without a leader cannot be matched by direction, so it is skipped here and
            ' ends in nozfgrp.
            If LeaveZF.lines Is Nothing Then
                i = i + 1
                Continue Do
            End If
            linept0 = LeaveZF.origpt

            For i1 = 0 To llist.Count - 1
                axisLine = llist.Item(i1)


                ' The final leader segment is taken from the last two points, so lines must hold
                ' at least two points here.
                If ComponentMath.IsParallel(axisLine.linept0, axisLine.linept1, LeaveZF.lines(LeaveZF.lines.Length - 1), LeaveZF.lines(LeaveZF.lines.Length - 2)) = True Then

                    If GetPtToLine(axisLine.linept0, axisLine.linept1, LeaveZF.lines(LeaveZF.lines.Length - 1)) < 10 Then

                        ' Example: two parallel lines both within 10 units of the leader end, with
                        ' nearest endpoints 120 and 30 away, give the second line.
                        len = GetMinPtToLinePts(axisLine.linept0, axisLine.linept1, LeaveZF.lines(LeaveZF.lines.Length - 1))

                        If flag = False Then
                            BiggestLen = len
                            mn = i1
                            flag = True
                        Else
                            If len < BiggestLen Then
                                BiggestLen = len
                                mn = i1

                            End If

                        End If
                    End If
                End If
            Next

            If flag Then
                chosenLine = llist.Item(mn)

                'then   重新画zlist
                If chosenLine.zfsign Is Nothing OrElse chosenLine.zfsign.Length = 0 Then
                    ReDim chosenLine.zfsign(0)
                Else
                    ReDim Preserve chosenLine.zfsign(chosenLine.zfsign.Length)
                End If
                chosenLine.zfsign(chosenLine.zfsign.Length - 1) = LeaveZF
                ' Writing the updated line back into its slot keeps the list entry current whether
                ' line is a structure, where the local is a copy, or a class.
                llist.Item(mn) = chosenLine

                ' i is not advanced after RemoveAt, because the next marker moves into position i.
                zlist.RemoveAt(i)

                Continue Do
            End If
            '如果该桩号没有在开始的时候找到轴线，该轴线是处于零界，就根据位置关系直接插入该zf
            i = i + 1
        Loop

        For i = 0 To zlist.Count - 1
            nozfgrp.Add(zlist(i))
        Next


    End Sub

    ''' <summary>
    ''' Retries a group's leftover markers against the families listed in ids. The first pass
    ''' matches by leader, with the same 10-unit limit as ZfLinehandle but across all listed
    ''' families; the second matches by origin. Whatever is still unmatched moves to zfLeaveCol.
    ''' With no ids, all markers go to zfLeaveCol at once.
    ''' </summary>
    Private Sub LeaveZFhandle(ByVal zlist As ArrayList, ByVal ids As Integer())
        Dim chosenLine As line
        Dim axisLine As line
        Dim linept0 As PointDouble
        Dim px1 As PointDouble
        Dim px2 As PointDouble
        Dim InLen As Double
        Dim BiggestLen As Double
        Dim flag As Boolean = False
        Dim len As Double
        Dim i As Integer
        Dim min As Integer
        Dim zf1 As zfSign
        Dim LeaveZF As zfSign
        Dim i1 As Integer
        Dim inr As Integer
        Dim ij As Integer
        Dim mn As Integer = -1
        Dim inminlinept As Double

        Dim linelist As ArrayList
        Dim i2 As Integer

        i = 0

        If ids Is Nothing OrElse ids.Length = 0 Then
            Do While i <= zlist.Count - 1
                zfLeaveCol.Add(zlist.Item(i))
                i = i + 1
            Loop
            Exit Sub
        End If

        flag = False  '表明 已找到   
        Do While i <= zlist.Count - 1

            flag = False  '表明 已找到   
            LeaveZF = zlist.Item(i)
            ' Markers without a leader are left for the origin pass below.
            If LeaveZF.lines Is Nothing OrElse LeaveZF.lines Is Nothing Then
                i = i + 1
                Continue Do
            End If
            linept0 = LeaveZF.origpt

            ' ids holds 1-based positions in zlLineGroupCol; mn keeps the position within ids and
            ' ij the line within that family, and together they locate the chosen line.
            For i1 = 0 To ids.Length - 1
                linelist = zlLineGroupCol.Item(ids(i1))

                For i2 = 0 To linelist.Count - 1

                    axisLine = linelist.Item(i2)

                    If ComponentMath.IsParallel(axisLine.linept0, axisLine.linept1, LeaveZF.lines(LeaveZF.lines.Length - 1), LeaveZF.lines(LeaveZF.lines.Length - 2)) = True Then

                        If GetPtToLine(axisLine.linept0, axisLine.linept1, LeaveZF.lines(LeaveZF.lines.Length - 1)) < 10 Then

                            len = GetMinPtToLinePts(axisLine.linept0, axisLine.linept1, LeaveZF.lines(LeaveZF.lines.Length - 1))

                            If flag = False Then
                                BiggestLen = len
                                ij = i2
                                mn = i1
                                flag = True
                            Else
                                If len < BiggestLen Then
                                    BiggestLen = len
                                    ij = i2
                                    mn = i1

                                End If

                            End If
                        End If
                    End If
                Next
            Next
            If flag Then
                chosenLine = CType(zlLineGroupCol.Item(ids(mn)), ArrayList).Item(ij)

                'then   重新画zlist
                If chosenLine.zfsign Is Nothing OrElse chosenLine.zfsign.Length = 0 Then
                    ReDim chosenLine.zfsign(0)
                Else
                    ReDim Preserve chosenLine.zfsign(chosenLine.zfsign.Length)
                End If
                chosenLine.zfsign(chosenLine.zfsign.Length - 1) = LeaveZF
                CType(zlLineGroupCol.Item(ids(mn)), ArrayList).Item(ij) = chosenLine


                zlist.RemoveAt(i)
                Continue Do
            End If

            '如果该桩号没有在开始的时候找到轴线，该轴线是处于零界，就根据位置关系直接插入该zf,2008.10.07
            i = i + 1

        Loop

        '=========2011.12.01
        '方法:桩号范围在某一轴线之内，看平行距离,最小值的。
        i = 0


        Dim pf, pt, minln As Double
        Dim line16 As line


        ' This pass ignores the leader and uses the marker's origin: a line qualifies when its
        ' perpendicular distance is at most twice the marker radius, so markers without a leader
        ' are tried here too.
        Do While i <= zlist.Count - 1

            flag = False  '表明 已找到   
            LeaveZF = zlist.Item(i)

            For i1 = 0 To ids.Length - 1
                linelist = zlLineGroupCol.Item(ids(i1))
                For ij = 0 To linelist.Count - 1
                    axisLine = linelist.Item(ij)
                    If GetPtToLine(axisLine.linept0, axisLine.linept1, LeaveZF.origpt) <= LeaveZF.r * 2 Then
                        pt = GetPtToLine(axisLine.linept0, axisLine.linept1, LeaveZF.origpt)
                        inminlinept = GetMinPtToLinePts(axisLine.linept0, axisLine.linept1, LeaveZF.origpt)
                        If flag = False Then
                            inr = ij
                            mn = i1

                            pf = pt
                            minln = inminlinept
                            flag = True
                        Else
                            ' Tie rule: when the new perpendicular distance is within 2 of the
                            ' best so far, the nearer line endpoint decides; otherwise the smaller
                            ' perpendicular distance wins. Example with r=4 (limit 8): the best so
                            ' far has perpendicular 3 and endpoint 200, and the next has 4 and 50;
                            ' since |3-4|<2, the endpoint 50 wins. Each line is compared only with
                            ' the current best, so scan order can change the result.
                            If Math.Abs(pf - pt) < 2 Then
                                If minln > inminlinept Then
                                    inr = ij
                                    mn = i1

                                    pf = pt
                                    minln = inminlinept
                                End If
                            Else
                                If pf > pt Then
                                    inr = ij
                                    mn = i1
                                    pf = pt
                                    minln = inminlinept
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            If flag Then
                axisLine = CType(zlLineGroupCol.Item(ids(mn)), ArrayList).Item(inr)

                'then   重新画zlist
                If axisLine.zfsign Is Nothing OrElse axisLine.zfsign.Length = 0 Then
                    ReDim axisLine.zfsign(0)
                Else
                    ReDim Preserve axisLine.zfsign(axisLine.zfsign.Length)
                End If
                axisLine.zfsign(axisLine.zfsign.Length - 1) = LeaveZF
                CType(zlLineGroupCol.Item(ids(mn)), ArrayList).Item(inr) = axisLine
                zlist.RemoveAt(i)
                Continue Do
            End If

            '如果该桩号没有在开始的时候找到轴线，该轴线是处于零界，就根据位置关系直接插入该zf,2008.10.07
            i = i + 1
            Continue Do
        Loop


        i = 0


        ' Markers that neither pass placed join the global leftovers for OtherLineToZF and the
        ' later passes.
        Do While i <= zlist.Count - 1 '剩余的zf.
            zfLeaveCol.Add(zlist.Item(i))
            i = i + 1
        Loop


    End Sub

    ''' <summary>
    ''' Tries every family for each marker still in zfLeaveCol, not only the families picked for its
    ''' group. The leader pass allows the leader end up to 50 units from the line instead of 10. The
    ''' origin pass uses the same 2r limit and tie rule as LeaveZFhandle. Placed markers leave
    ''' zfLeaveCol.
    ''' </summary>
    Private Sub OtherLineToZF()

        Dim line16 As line

        If zfLeaveCol.Count = 0 Then
            Exit Sub
        End If
        Dim zf As zfSign

        Dim i As Integer
        Dim j As Integer
        Dim axisLine As line
        Dim line1 As line
        Dim cpts() As PointDouble
        Dim px1 As PointDouble
        Dim pt1 As PointDouble
        Dim len As Double
        Dim lensjx As Double
        Dim inminlinept As Double
        Dim dd As Double = -1
        Dim dd1 As Double = -1

        Dim bigj As Integer
        Dim flag As Boolean = False
        Dim flag1 As Boolean = False

        Dim minln As Double

        Dim linelist As ArrayList
        Dim linelist1 As ArrayList
        Dim flag0 As Boolean
        Dim flag1234 As Boolean

        Dim dintmin As Double

        Dim zfarc As Arcline
        Dim arcRadius As Double
        Dim inarc As Integer
        Dim mindistance As Double = -1

        Dim inmin As Integer
        Dim minj As Integer

        i = 1
        ' i stays on the same position after Remove, because the 1-based Collection shifts later
        ' items down.
        Do While i <= zfLeaveCol.Count  '按 -  ，符合
            flag = False  '表明 已找到   
            zf = zfLeaveCol.Item(i)
            If zf.lines Is Nothing OrElse zf.lines.Length = 0 Then
                i = i + 1
                Continue Do
            End If


            For cpti = 1 To zlLineGroupCol.Count

                linelist1 = zlLineGroupCol.Item(cpti)
                For cpt_index0 = 0 To linelist1.Count - 1

                    axisLine = linelist1.Item(cpt_index0)
                    If ComponentMath.IsParallel(axisLine.linept0, axisLine.linept1, zf.lines(zf.lines.Length - 1), zf.lines(zf.lines.Length - 2)) = True Then
                        ' Example: a leader ending 30 units from a parallel line fails the 10-unit
                        ' test of the group pass but qualifies here.
                        If GetPtToLine(axisLine.linept0, axisLine.linept1, zf.lines(zf.lines.Length - 1)) < 50 Then
                            dintmin = GetMinPtToLinePts(axisLine.linept0, axisLine.linept1, zf.lines(zf.lines.Length - 1))

                            If flag = False Then
                                dd = dintmin
                                inmin = cpti
                                minj = cpt_index0
                                flag = True
                            Else
                                If dintmin < dd Then
                                    dd = dintmin
                                    inmin = cpti
                                    minj = cpt_index0
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            If flag Then
                ' inmin is the 1-based family position and minj the 0-based index inside that
                ' family.
                axisLine = CType(zlLineGroupCol.Item(inmin), ArrayList).Item(minj)
                If axisLine.zfsign Is Nothing OrElse axisLine.zfsign.Length = 0 Then
                    ReDim axisLine.zfsign(0)
                Else
                    ReDim Preserve axisLine.zfsign(axisLine.zfsign.Length)
                End If

                axisLine.zfsign(axisLine.zfsign.Length - 1) = zf
                CType(zlLineGroupCol.Item(inmin), ArrayList).Item(minj) = axisLine
                zfLeaveCol.Remove(i)
                Continue Do
            End If

            '如果该桩号没有在开始的时候找到轴线，该轴线是处于零界，就根据位置关系直接插入该zf,2008.10.07
            i = i + 1
        Loop
        i = 1


        Do While i <= zfLeaveCol.Count  '按 -  ，符合
            flag = False  '表明 已找到   
            zf = zfLeaveCol.Item(i)


            For cpti = 1 To zlLineGroupCol.Count
                linelist = zlLineGroupCol.Item(cpti)
                For cpt_index0 = 0 To linelist.Count - 1

                    axisLine = linelist.Item(cpt_index0)
                    ' Example: a marker of radius 5 qualifies for any line up to 10 units from its
                    ' origin.
                    If GetPtToLine(axisLine.linept0, axisLine.linept1, zf.origpt) <= zf.r * 2 Then
                        dintmin = GetPtToLine(axisLine.linept0, axisLine.linept1, zf.origpt)
                        lensjx = GetMinPtToLinePts(axisLine.linept0, axisLine.linept1, zf.origpt)

                        If flag = False Then
                            dd = dintmin
                            dd1 = lensjx
                            inmin = cpti
                            minj = cpt_index0
                            flag = True
                        Else
                            If Math.Abs(dd - dintmin) < 2 Then
                                If dd1 > lensjx Then
                                    inmin = cpti
                                    minj = cpt_index0

                                    dd = dintmin
                                    dd1 = lensjx
                                End If
                            Else
                                If dd > dintmin Then
                                    inmin = cpti
                                    minj = cpt_index0
                                    dd = dintmin
                                    dd1 = lensjx
                                End If

                            End If
                        End If
                    End If
                Next
            Next
            If flag Then
                axisLine = CType(zlLineGroupCol.Item(inmin), ArrayList).Item(minj)

                'then   重新画zlist
                If axisLine.zfsign Is Nothing OrElse axisLine.zfsign.Length = 0 Then
                    ReDim axisLine.zfsign(0)
                Else
                    ReDim Preserve axisLine.zfsign(axisLine.zfsign.Length)
                End If
                axisLine.zfsign(axisLine.zfsign.Length - 1) = zf
                CType(zlLineGroupCol.Item(inmin), ArrayList).Item(minj) = axisLine
                zfLeaveCol.Remove(i)
                Continue Do
            End If

            '如果该桩号没有在开始的时候找到轴线，该轴线是处于零界，就根据位置关系直接插入该zf,2008.10.07
            i = i + 1
        Loop


    End Sub


    ''' <summary>
    ''' Runs the same two passes as OtherLineToZF over the single lines in noGroupLeList, which is
    ''' 0-based. It only sees markers that the family passes left behind.
    ''' </summary>
    Private Sub LeaveZfToNoGroupLine()
        Dim line16 As line

        If zfLeaveCol.Count = 0 Then
            Exit Sub
        End If
        Dim zf As zfSign

        Dim i As Integer
        Dim j As Integer
        Dim axisLine As line
        Dim line1 As line
        Dim cpts() As PointDouble
        Dim len As Double
        Dim lensjx As Double
        Dim inminlinept As Double
        Dim dd As Double = -1
        Dim dd1 As Double = -1

        Dim bigj As Integer
        Dim flag As Boolean = False
        Dim flag1 As Boolean = False

        Dim minln As Double

        Dim linelist As ArrayList
        Dim linelist1 As ArrayList
        Dim flag0 As Boolean
        Dim flag1234 As Boolean

        '   2009.08.16

        Dim dintmin As Double
        '=========2011.12.01
        '方法:桩号范围在某一轴线之内，看平行距离,最小值的。

        Dim zfarc As Arcline
        Dim arcRadius As Double
        Dim inarc As Integer
        Dim mindistance As Double = -1

        Dim inmin As Integer

        i = 1

        Do While i <= zfLeaveCol.Count  '按 -  ，符合
            flag = False  '表明 已找到   
            zf = zfLeaveCol.Item(i)

            If zf.lines Is Nothing OrElse zf.lines.Length = 0 Then
                i = i + 1
                Continue Do
            End If

            ' 50-unit leader tolerance and nearest endpoint as the choice, as in the family
            ' fallback.
            For cpti = 0 To noGroupLeList.Count - 1
                axisLine = noGroupLeList.Item(cpti)
                If ComponentMath.IsParallel(axisLine.linept0, axisLine.linept1, zf.lines(zf.lines.Length - 1), zf.lines(zf.lines.Length - 2)) = True Then
                    If GetPtToLine(axisLine.linept0, axisLine.linept1, zf.lines(zf.lines.Length - 1)) < 50 Then
                        dintmin = GetMinPtToLinePts(axisLine.linept0, axisLine.linept1, zf.lines(zf.lines.Length - 1))

                        If flag = False Then
                            dd = dintmin
                            inmin = cpti
                            flag = True
                        Else
                            If dintmin < dd Then
                                dd = dintmin
                                inmin = cpti
                            End If
                        End If
                    End If
                End If

            Next

            If flag Then
                axisLine = noGroupLeList.Item(inmin)
                If axisLine.zfsign Is Nothing OrElse axisLine.zfsign.Length = 0 Then
                    ReDim axisLine.zfsign(0)
                Else
                    ReDim Preserve axisLine.zfsign(axisLine.zfsign.Length)
                End If
                axisLine.zfsign(axisLine.zfsign.Length - 1) = zf
                noGroupLeList.Item(inmin) = axisLine
                zfLeaveCol.Remove(i)
                Continue Do
            End If
            '如果该桩号没有在开始的时候找到轴线，该轴线是处于零界，就根据位置关系直接插入该zf,2008.10.07
            i = i + 1
        Loop

        i = 1

        ' Unlike the first pass, markers without a leader are tried here, by origin within 2r.
        Do While i <= zfLeaveCol.Count  '按 -  ，符合
            flag = False  '表明 已找到   
            zf = zfLeaveCol.Item(i)

            For cpti = 0 To noGroupLeList.Count - 1
                axisLine = noGroupLeList.Item(cpti)
                If GetPtToLine(axisLine.linept0, axisLine.linept1, zf.origpt) <= zf.r * 2 Then
                    dintmin = GetPtToLine(axisLine.linept0, axisLine.linept1, zf.origpt)
                    lensjx = GetMinPtToLinePts(axisLine.linept0, axisLine.linept1, zf.origpt)
                    If flag = False Then
                        inmin = cpti
                        dd = dintmin
                        dd1 = lensjx
                        flag = True
                    Else
                        ' Same tie rule as in LeaveZFhandle: perpendicular distances within 2 of
                        ' each other are decided by the nearer endpoint.
                        If Math.Abs(dd - dintmin) < 2 Then
                            If dd1 > lensjx Then
                                inmin = cpti

                                dd = dintmin
                                dd1 = lensjx
                            End If
                        Else
                            If dd > dintmin Then
                                inmin = cpti

                                dd = dintmin
                                dd1 = lensjx
                            End If
                        End If
                    End If
                End If
            Next

            If flag Then
                axisLine = noGroupLeList.Item(inmin)

                If axisLine.zfsign Is Nothing OrElse axisLine.zfsign.Length = 0 Then
                    ReDim axisLine.zfsign(0)
                Else
                    ReDim Preserve axisLine.zfsign(axisLine.zfsign.Length)
                End If
                axisLine.zfsign(axisLine.zfsign.Length - 1) = zf
                noGroupLeList.Item(inmin) = axisLine
                zfLeaveCol.Remove(i)
                Continue Do
            End If
            i = i + 1
        Loop
    End Sub

    ''' <summary>
    ''' Offers remaining markers to arcs. GetArcTowPs returns the arc's two end points in cpts. The
    ''' leader end must lie within 50 units of the arc's circle (distance to centre minus radius)
    ''' and within 500 of the nearer end point, and the nearest end point wins. The second pass uses
    ''' the origin, with a band of 3r around the circle and a 100-unit end-point limit. Markers that
    ''' still fail stay in zfLeaveCol and are drawn alone.
    ''' </summary>
    Private Sub LeaveZFToArc()
        Dim line16 As line

        If zfLeaveCol.Count = 0 Then
            Exit Sub
        End If
        Dim zf As zfSign

        Dim i As Integer

        Dim len As Double
        Dim lensjx As Double
        Dim inminlinept As Double
        Dim dd As Double = -1
        Dim dd1 As Double = -1

        Dim bigj As Integer
        Dim flag As Boolean = False
        Dim flag1 As Boolean = False

        Dim minln As Double

        Dim linelist As ArrayList
        Dim linelist1 As ArrayList
        Dim flag0 As Boolean
        Dim flag1234 As Boolean

        '   2009.08.16

        Dim dintmin As Double

        Dim zfarc As Arcline
        Dim arcRadius As Double
        Dim inarc As Integer
        Dim mindistance As Double = -1
        Dim min1 As Integer

        Dim cpts() As PointDouble = Nothing

        i = 1

        Do While i <= zfLeaveCol.Count  '按 -  ，符合
            flag = False  '表明 已找到   
            zf = zfLeaveCol.Item(i)
            If zf.lines Is Nothing OrElse zf.lines.Length = 0 Then
                i = i + 1
                Continue Do
            End If

            For inarc = 1 To zlArcCol.Count
                zfarc = zlArcCol.Item(inarc)
                GetArcTowPs(zfarc.OriginPt, zfarc.Radius, zfarc.StartAngle, zfarc.EndAngle, cpts)
                len = CalcDistance(zf.lines(zf.lines.Length - 1), zfarc.OriginPt)

                ' Example: radius 1000 and a leader end 1030 from the centre give |30| < 50, which
                ' passes; end points 200 and 900 away give 200, under 500, so the arc is a
                ' candidate.
                If Math.Abs(len - zfarc.Radius) < 50 Then  '在范围之内，取最小
                    len = Math.Min(CalcDistance(zf.lines(zf.lines.Length - 1), cpts(0)), CalcDistance(zf.lines(zf.lines.Length - 1), cpts(1)))
                    If len < 500 Then
                        If flag = False Then
                            mindistance = len
                            min1 = inarc
                            flag = True
                        Else
                            If len < mindistance Then
                                mindistance = len
                                min1 = inarc
                            End If

                        End If
                    End If
                End If
            Next

            If flag Then
                zfarc = zlArcCol.Item(min1)
                If zfarc.zfsign Is Nothing OrElse zfarc.zfsign.Length = 0 Then
                    ReDim zfarc.zfsign(0)
                Else
                    ReDim Preserve zfarc.zfsign(zfarc.zfsign.Length)
                End If

                zfarc.zfsign(zfarc.zfsign.Length - 1) = zf
                ' The updated arc is removed and re-added at the end, so arcs that received
                ' markers move behind the others. The next marker's scan recomputes min1, so a
                ' stale index is never reused.
                zlArcCol.Remove(min1)
                zlArcCol.Add(zfarc)
                zfLeaveCol.Remove(i)
                Continue Do

            End If
            '如果该桩号没有在开始的时候找到轴线，该轴线是处于零界，就根据位置关系直接插入该zf,2008.10.07
            i = i + 1
        Loop

        i = 1

        Do While i <= zfLeaveCol.Count  '按 -  ，符合
            flag = False  '表明 已找到   

            zf = zfLeaveCol.Item(i)

            For inarc = 1 To zlArcCol.Count
                zfarc = zlArcCol.Item(inarc)
                GetArcTowPs(zfarc.OriginPt, zfarc.Radius, zfarc.StartAngle, zfarc.EndAngle, cpts)
                len = CalcDistance(zf.origpt, zfarc.OriginPt)

                ' Example: a marker of radius 5 must lie within 15 units of the arc's circle and,
                ' below, within 100 of an end point.
                If Math.Abs(len - zfarc.Radius) < zf.r * 3 Then  '在范围之内，取最小

                    len = Math.Min(CalcDistance(zf.origpt, cpts(0)), CalcDistance(zf.origpt, cpts(1)))
                    If len < 100 Then
                        If flag = False Then
                            mindistance = len
                            min1 = inarc
                            flag = True
                        Else
                            If len < mindistance Then
                                mindistance = len
                                min1 = inarc
                            End If
                        End If
                    End If
                End If
            Next
            If flag Then
                zfarc = zlArcCol.Item(min1)
                If zfarc.zfsign Is Nothing OrElse zfarc.zfsign.Length = 0 Then
                    ReDim zfarc.zfsign(0)
                Else
                    ReDim Preserve zfarc.zfsign(zfarc.zfsign.Length)
                End If

                zfarc.zfsign(zfarc.zfsign.Length - 1) = zf
                zlArcCol.Remove(min1)
                zlArcCol.Add(zfarc)
                ' No Continue is needed: after a removal, i stays unchanged and advances only in
                ' the Else branch.
                zfLeaveCol.Remove(i)


            Else
                i = i + 1
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Returns the smallest GetPtToLine distance from any endpoint of any line in list to the line
    ''' through pt0 and pt1. DrawAxes uses this value to pick the family closest to a marker run;
    ''' families always hold at least two lines.
    ''' </summary>
    Private Function LineToZFlistMInlen(ByVal list As ArrayList, ByVal pt0 As PointDouble, ByVal pt1 As PointDouble) As Double
        Dim tmpPtMin As Double
        Dim tmpMin As Double
        Dim i As Integer
        Dim tmp1 As Double
        Dim tmpline As line
        For i = 0 To list.Count - 1  '求出最小的偏移量
            tmpline = list.Item(i)
            tmp1 = GetPtToLine(pt0, pt1, tmpline.linept0)
            If i = 0 Then
                tmpPtMin = tmp1
            Else
                If tmp1 < tmpPtMin Then
                    tmpPtMin = tmp1
                End If
            End If
            tmp1 = GetPtToLine(pt0, pt1, tmpline.linept1)
            If tmp1 < tmpPtMin Then
                tmpPtMin = tmp1
            End If

        Next
        Return tmpPtMin
    End Function

    ''' <summary>
    ''' Removes markers that share a point (IsSamePoint) and carry the same text, keeping the first;
    ''' markers that share a point but not text are both kept. The check is pairwise, so cost grows
    ''' with the square of the count, and j holds after a removal because later items shift down.
    ''' </summary>
    Private Sub DeleteSameZF()
        If zfsigncol.Count = 0 Then
            Exit Sub
        End If

        Dim i, j As Integer

        Dim zf0 As zfSign
        Dim zf1 As zfSign

        i = 1
        Do While i <= zfsigncol.Count - 1
            zf0 = zfsigncol.Item(i)

            j = i + 1
            Do While j <= zfsigncol.Count
                zf1 = zfsigncol.Item(j)
                If IsSamePoint(zf0.origpt, zf1.origpt) = True Then

                    If zf0.zftext.zfstr = zf1.zftext.zfstr Then
                        zfsigncol.Remove(j)
                    Else
                        j = j + 1
                    End If
                Else
                    j = j + 1
                End If
            Loop
            i = i + 1
        Loop
    End Sub



    ''' <summary>
    ''' True when two directions from GetLineAngle differ by 90 or 270 degrees within 2 degrees.
    ''' Example: 10 and 98 differ by 88, within 2 of 90, so they count as perpendicular; 10 and 95
    ''' differ by 85 and do not.
    ''' </summary>
    Private Function IsLineChLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble) As Boolean

        Dim a1, a2 As Double
        Dim a As Double
        a1 = GetLineAngle(pt1, pt2)
        a2 = GetLineAngle(linept1, linept2)
        a = Math.Abs(a1 - a2)
        If Math.Abs(a - 90) < 2 Or Math.Abs(a - 270) < 2 Then
            Return True
        End If
        Return False

    End Function


    Private Function GetPtTOlineLength(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal ps As PointDouble, ByRef fxpt As PointDouble) As Double
        If CalcDistance(pt0, ps) < CalcDistance(pt1, ps) Then
            fxpt = pt0
            Return CalcDistance(pt0, ps)
        Else
            fxpt = pt1
            Return CalcDistance(pt1, ps)
        End If
    End Function

    ''' <summary>
    ''' True when two directions agree within 3 degrees, across the 0/360 wrap (difference above
    ''' 357) or when opposite (difference within 3 of 180). Examples: 2 and 181 differ by 179 and
    ''' count as parallel, and so do 1 and 359, which differ by 358.
    ''' </summary>
    Public Function IsParallel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Boolean
        Dim a1 As Double
        Dim a2 As Double
        Dim a As Double
        a1 = GetLineAngle(line1pt1, line1pt2)
        a2 = GetLineAngle(line2pt1, line2pt2)
        If Math.Abs(a1 - a2) < 3 Or Math.Abs(a1 - a2) > 357 Or Math.Abs(Math.Abs(a1 - a2) - 180) < 3 Or Math.Abs(Math.Abs(a1 - a2) - 180) > 357 Then
            Return True
        End If

        Return False

    End Function

    Private Function IsLineLine(ByVal line1pt0 As PointDouble, ByVal line1pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble) As Boolean
        Dim pt As PointDouble
        pt = GetTowLineIntersecPt(line1pt0, line1pt1, linept0, linept1)
        If IsLineLineBreak(line1pt0, line1pt1, linept0, linept1, pt) = True Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Inserts the new prj_axes row with twelve positional parameters in placeholder order; the
    ''' constants 1 and "" fill the columns this class does not set, and ExecSQLPara receives the
    ''' message to show if the insert fails.
    ''' </summary>
    Private Sub Insertprj_axes(ByVal id As Integer, ByVal pid As Integer, ByVal angle As Double, ByVal eddy As Double, ByVal ptx As Integer, ByVal pty As Integer)
        Dim sql As String = "Insert into prj_axes values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(1)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(angle)
        g_db.SqlParameters.Add(eddy)
        g_db.SqlParameters.Add(1)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(1)
        g_db.SqlParameters.Add(ptx)
        g_db.SqlParameters.Add(pty)
        g_db.ExecSQLPara(sql, True, "新增轴网出错", CommandType.Text)
    End Sub


    '求任一点到这条线上两端点的最小距离
    Private Function GetMinPtToLinePts(ByVal line0pt1 As PointDouble, ByVal line0pt2 As PointDouble, ByVal pt As PointDouble) As Double
        ' Used as the tie-breaker between candidate lines throughout the matching passes: it is
        ' the smaller of the two endpoint distances, not the perpendicular distance.
        Dim len1 As Double = CalcDistance(line0pt1, pt)
        Dim len2 As Double = CalcDistance(line0pt2, pt)
        If len1 < len2 Then
            Return len1
        Else
            Return len2
        End If
    End Function
    '线与线之间的最小距离
    Private Function GetMinlinePtsToLinePts(ByVal line0pt1 As PointDouble, ByVal line0pt2 As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Double
        Dim min As Double = CalcDistance(line0pt1, pt1)
        Dim tmp As Double
        tmp = CalcDistance(line0pt2, pt1)
        If tmp < min Then
            min = tmp
        End If
        tmp = CalcDistance(line0pt1, pt2)
        If tmp < min Then
            min = tmp
        End If
        tmp = CalcDistance(line0pt2, pt2)
        If tmp < min Then
            min = tmp
        End If
        Return min
    End Function

    ''' <summary>
    ''' Re-creates an existing text object in layer Textfno. The source is looked up by fno and fid,
    ''' and only its angle, size and position are copied into a new TextObjectBlock; callers put the
    ''' string in rec.caption. If the source is not found, nothing is drawn.
    ''' </summary>
    Private Sub EiteZfText(ByVal rec As GraphyRec, ByVal fno As Integer, ByVal fid As Integer, ByVal Textfno As Integer)
        Dim text As TextObjectBlock
        text = CadObj.GetObjValue(fno, fid)
        If text Is Nothing Then
            Exit Sub
        End If
        Dim tmp As TextObjectBlock = New TextObjectBlock
        tmp.Angle = text.Angle
        tmp.TextSize = text.TextSize
        tmp.X = text.X
        tmp.Y = text.Y
        CadObj.AppendObject(Textfno, tmp, rec)

    End Sub
#End Region


End Class
