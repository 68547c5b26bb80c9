' Resolves drawing ("paper") ids, floor ranges, floor heights and floor elevations from the
' project tables through the shared g_db connection; a few methods take a DbClass argument
' instead. Every query first clears the parameter list of the connection it uses, then adds one
' value per "?" placeholder in placeholder order. Most lookups return 0, an empty array or Nothing
' when the query fails or finds no row. Floor labels are strings such as "3", "2~5" or text
' containing "基础层", and the label parsers map "基础层" to -100. GetResolveFloor and ResolveFloor scan
' each floor through paper types 1, 2 and 3 to merge consecutive floors into labelled groups, and
' ResolveFloorByFloorHeight then splits those groups wherever GetFloorHeight changes.
Imports SqlDB

''' <summary>
''' All members are Shared and the class keeps no fields, so every piece of shared state lives in
''' g_db and its SqlParameters list, which each query overwrites.
''' </summary>
Public Class PaperClass
    ''' <summary>
    ''' Returns the id of a prj_paper row of type papertype whose layerfrom..layerto range contains
    ''' floornum. If several rows match, the first row the query returns is used. The result is 0
    ''' when the query fails or nothing matches, and callers use that 0 as "no paper".
    ''' </summary>
    Public Shared Function GetPaperId(ByVal papertype As Integer, ByVal floornum As Integer) As Integer
        Dim dt As DataSet = Nothing
        Dim sql As String = "select id from prj_paper where pid=? and layerfrom<=? and layerto>=?"
        g_db.SqlParameters.Clear()
        ' The parameters bind by position: the pid value first, then floornum twice, once for the
        ' lower bound and once for the upper bound.
        g_db.SqlParameters.Add(papertype)
        g_db.SqlParameters.Add(floornum)
        g_db.SqlParameters.Add(floornum)
        If g_db.QueryInterfacePara(sql, dt, "得柱图纸id出错！") = False Then
            Return 0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Return 0
        End If
        ' Assigning to the function name sets the return value, and the id column is converted
        ' implicitly to Integer.
        GetPaperId = dt.Tables(0).Rows(0).Item("id")
        dt.Dispose()
        dt = Nothing

    End Function
    ''' <summary>
    ''' Fills Paperids with every prj_paper id in ascending order. When the query fails or finds no
    ''' rows, the array passed in is left as it was rather than reset.
    ''' </summary>
    Public Shared Sub GetAllPaperIds(ByRef Paperids() As Integer)
        Dim dt As DataSet = Nothing
        Dim sql As String = "select id from prj_paper order by id"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, dt, "查询图纸id出错！") = False Then
            Exit Sub
        End If
        If dt Is Nothing OrElse dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Exit Sub
        End If
        ' The upper bound is Count - 1, which makes the array length equal to the row count.
        ReDim Paperids(dt.Tables(0).Rows.Count - 1)
        Dim ss As Integer
        For ss = 0 To dt.Tables(0).Rows.Count - 1
            Paperids(ss) = dt.Tables(0).Rows(ss).Item("id")
        Next
        dt.Dispose()
        dt = Nothing

    End Sub
    ''' <summary>
    ''' Returns the ids of all papers whose pid is mapped to classTypeName in
    ''' prj_papertype_classname, by joining the two tables on pid. papers is set to Nothing first,
    ''' so the caller sees Nothing on failure or when there is no match.
    ''' </summary>
    Public Shared Sub GetTypePapers(ByVal classTypeName As String, ByRef papers() As Integer)
        papers = Nothing
        Dim dt As DataSet = Nothing
        Dim sql As String
        sql = "select b.id from prj_papertype_classname a,prj_paper b where a.Classtypename=? and a.pid=b.pid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(classTypeName)
        If g_db.QueryInterfacePara(sql, dt, "得类型图纸出错！") = False Then
            Exit Sub
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Exit Sub
        End If
        ReDim papers(dt.Tables(0).Rows.Count - 1)
        Dim ss As Integer
        For ss = 0 To dt.Tables(0).Rows.Count - 1
            papers(ss) = dt.Tables(0).Rows(ss).Item("id")
        Next
        dt.Dispose()
        dt = Nothing
    End Sub
    ''' <summary>
    ''' Reads the pid column of the ins_cpt_item row whose id equals the argument, and returns 0
    ''' when that row is missing or the query fails.
    ''' </summary>
    Public Shared Function GetpaperIdBytype(ByVal type As Integer) As Integer
        Dim dt As DataSet = Nothing
        Dim sql As String = "select pid from ins_cpt_item where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If g_db.QueryInterfacePara(sql, dt, "查询图纸id出错！") = False Then
            Return 0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Return 0
        End If
        GetpaperIdBytype = dt.Tables(0).Rows(0).Item("pid")
        dt.Dispose()
        dt = Nothing

    End Function
    ''' <summary>
    ''' Looks up the numeric type id for a type name in prj_paper_type, parses the first floor of
    ''' the label text, and hands both to the integer overload. For example, a name whose row has id
    ''' 2 with the label "3~5" becomes GetPaperId(2, 3).
    ''' </summary>
    Public Shared Function GetPaperId(ByVal papertype As String, ByVal txtfloornum As String) As Integer
        Dim dt As DataSet = Nothing
        Dim sql As String = "select id from prj_paper_type where name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(papertype)
        If g_db.QueryInterfacePara(sql, dt, "") = False Then
            Return 0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Dim ptid As Integer = dt.Tables(0).Rows(0).Item("id")
        ' Only the lower floor of a range label is used, because the integer overload needs one
        ' floor that the paper must cover.
        Dim floornum As Integer = Getlayerfrom(txtfloornum)
        Return GetPaperId(ptid, floornum)
    End Function
    ''' <summary>
    ''' Follows the chain from the component type name (pub_cpt_class.typename) to its pub_cpt_type
    ''' row through pid, then to prj_papertype_classname through cpttype = ClassTypename, and
    ''' returns that mapping's pid as the paper type. Returns 0 if any link in the chain is missing.
    ''' </summary>
    Public Shared Function GetPaperType(ByVal ComType As String) As Integer
        Dim dt As DataSet = Nothing
        Dim sql As String
        sql = "select a.pid from prj_papertype_classname a ,pub_cpt_class b ,pub_cpt_type c " & _
               "where b.typename=? and b.pid= c.id and c.cpttype=a.ClassTypename"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ComType)
        If g_db.QueryInterfacePara(sql, dt, "查询图纸类型出错！") = False Then
            Return 0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Return 0
        End If
        ' Column 0 is a.pid, the only column selected.
        GetPaperType = dt.Tables(0).Rows(0)(0)
        dt.Dispose()
        dt = Nothing
    End Function
    ''' <summary>
    ''' Takes the starting floor of the given paper and returns the type-0 paper that covers that
    ''' floor. Type 0 is the number the string overload below uses for "轴网".
    ''' </summary>
    Public Shared Function GetAxesPaperId(ByVal curPaperid As Integer) As Integer
        Dim floornum = Getlayerfrom(curPaperid)
        Dim aPapeid = GetPaperId(0, floornum)
        GetAxesPaperId = aPapeid
    End Function
    ''' <summary>
    ''' Maps the four fixed type names to the type numbers 0 to 3. Any other name returns 0 at once,
    ''' with no query.
    ''' </summary>
    Public Shared Function GetPaperId(ByVal Papertype As String, ByVal floorNum As Integer) As Integer
        Dim ptype As Integer = -1
        Select Case Papertype
            Case "轴网"
                ptype = 0
            Case "柱网平面图"
                ptype = 1
            Case "结构平面图"
                ptype = 2
            Case "建筑平面图"
                ptype = 3
            Case Else
                Return 0
        End Select
        Return GetPaperId(ptype, floorNum)
    End Function
    ''' <summary>
    ''' Computes a paper id from a floor and a type, with four type slots per floor. Positive floors
    ''' start at id 1: floor 1 type 0 gives 1, and floor 2 type 3 gives (2-1)*4+3+1 = 8. Floors at
    ''' or below zero count down from 0: floor -1 type 2 gives -4+2 = -2.
    ''' </summary>
    Public Shared Function AllotPaperId(ByVal papertype As Integer, ByVal floornum As Integer) As Integer
        If floornum > 0 Then
            Return (floornum - 1) * 4 + papertype + 1
        Else
            Return floornum * 4 + papertype
        End If
    End Function
    '返回一个图纸的同类型图纸。
    Public Shared Function GetmPaperByyfno(ByVal yfno As Integer, ByVal mfloorNum As Integer) As Integer
        ' VB Mod keeps the sign of the dividend, so for a negative id the remainder is -3 to 0 and
        ' adding 4 and reducing Mod 4 again gives 0 to 3. For id -2, -2 Mod 4 is -2 and the type is 2.
        Dim curpaperid As Integer
        ' GetPaperIdByFno's result is read as an id laid out like AllotPaperId, so its remainder
        ' modulo 4 recovers the type.
        If yfno < 0 Then
            curpaperid = LayerObjectClass.GetPaperIdByFno(yfno)
            Dim ptype As Integer = curpaperid Mod 4
            ptype = (ptype + 4) Mod 4
            ' The recovered type is then looked up again for the requested floor mFloorNum.
            Return GetPaperId(ptype, mfloorNum)
        Else
            ' For positive ids AllotPaperId adds 1, so subtracting 1 before Mod 4 gives the type
            ' back. For example, id 8 becomes 7, and 7 Mod 4 = 3.
            Dim prevPaperid As Integer = LayerObjectClass.GetPaperIdByFno(yfno) - 1
            Dim ptype = prevPaperid Mod 4
            Return GetPaperId(ptype, mfloorNum)
        End If
    End Function
    ''' <summary>
    ''' Array-returning counterpart of ResolveFloor. It walks from GetMinLay to GetMaxLay, skips
    ''' floor 0, and closes a group whenever the paper covering the current floor (types 1, 2 and 3
    ''' checked in turn) no longer covers the floor where the group began. Example: floors -1..3,
    ''' with a type-1 paper for -1 only and papers for 1..3, gives "基础层", "-1~0", "1~3". Unlike
    ''' ResolveFloor, this method writes "-1~0" here, because it does not treat floor 0 specially.
    ''' </summary>
    Public Shared Sub GetResolveFloor(ByRef floors() As String)
        floors = Nothing
        Dim layfrom As Integer = GetMinLay()
        Dim layto As Integer = GetMaxLay()
        ' -100 is the same value the parsers give "基础层", and here it means no group has been
        ' started yet.
        Dim lastmaxpaperLayerfrom As Integer = -100
        Dim curpaperid As Integer = 0
        Dim mlayerfrom As Integer = 0
        Dim mlayerto As Integer = 0
        For i = layfrom To layto
            If i <> 0 Then
                curpaperid = GetPaperId(1, i)
                mlayerfrom = Getlayerfrom(curpaperid)
                mlayerto = Getlayerto(curpaperid)
                ' The check is whether this floor's paper range still contains the starting floor
                ' of the open group. If it does not, a new group begins at i.
                If mlayerfrom > lastmaxpaperLayerfrom Or mlayerto < lastmaxpaperLayerfrom Then
                    If floors Is Nothing Then
                        ReDim floors(0)
                    Else
                        ' Because the upper bound passed to ReDim is the old Length, the array
                        ' grows by exactly one slot and keeps its contents.
                        ReDim Preserve floors(floors.Length)
                    End If

                    ' The label closes the previous group: "基础层" when the first floor itself
                    ' starts a group, a "基础层~" range when floors before i were never grouped, a
                    ' range when the old group spans more than one floor, and otherwise just the
                    ' single starting floor.
                    If lastmaxpaperLayerfrom = -100 Then
                        If i = layfrom Then
                            floors(floors.Length - 1) = "基础层"
                        Else
                            floors(floors.Length - 1) = "基础层~" & (i - 1)
                        End If
                    ElseIf i - 1 > lastmaxpaperLayerfrom Then
                        floors(floors.Length - 1) = lastmaxpaperLayerfrom & "~" & i - 1
                    Else
                        floors(floors.Length - 1) = lastmaxpaperLayerfrom
                    End If
                    lastmaxpaperLayerfrom = i
                    ' A break on the final floor leaves that floor as a one-floor group, which has
                    ' to be written now because the loop ends here.
                    If i = layto Then
                        If floors Is Nothing Then
                            ReDim floors(0)
                        Else
                            ReDim Preserve floors(floors.Length)
                        End If
                        floors(floors.Length - 1) = lastmaxpaperLayerfrom
                    End If
                    Continue For
                End If
                ' Type 2 is consulted only when type 1 found no break. The Continue For above
                ' prevents a second group from being added for the same floor.
                curpaperid = GetPaperId(2, i)
                mlayerfrom = Getlayerfrom(curpaperid)
                mlayerto = Getlayerto(curpaperid)
                If mlayerfrom > lastmaxpaperLayerfrom Or mlayerto < lastmaxpaperLayerfrom Then
                    If floors Is Nothing Then
                        ReDim floors(0)
                    Else
                        ReDim Preserve floors(floors.Length)
                    End If

                    If lastmaxpaperLayerfrom = -100 Then
                        If i = layfrom Then
                            floors(floors.Length - 1) = "基础层"
                        Else
                            floors(floors.Length - 1) = "基础层~" & (i - 1)
                        End If
                    ElseIf i - 1 > lastmaxpaperLayerfrom Then
                        floors(floors.Length - 1) = lastmaxpaperLayerfrom & "~" & i - 1
                    Else
                        floors(floors.Length - 1) = lastmaxpaperLayerfrom
                    End If
                    lastmaxpaperLayerfrom = i
                    If i = layto Then
                        If floors Is Nothing Then
                            ReDim floors(0)
                        Else
                            ReDim Preserve floors(floors.Length)
                        End If
                        floors(floors.Length - 1) = lastmaxpaperLayerfrom
                    End If
                    Continue For
                End If
                ' Type 3 is the last check. If it finds no break either, the open group only needs
                ' closing on the last floor.
                curpaperid = GetPaperId(3, i)
                mlayerfrom = Getlayerfrom(curpaperid)
                mlayerto = Getlayerto(curpaperid)
                If mlayerfrom > lastmaxpaperLayerfrom Or mlayerto < lastmaxpaperLayerfrom Then
                    If floors Is Nothing Then
                        ReDim floors(0)
                    Else
                        ReDim Preserve floors(floors.Length)
                    End If
                    If lastmaxpaperLayerfrom = -100 Then
                        If i = layfrom Then
                            floors(floors.Length - 1) = "基础层"
                        Else
                            floors(floors.Length - 1) = "基础层~" & (i - 1)
                        End If
                    ElseIf i - 1 > lastmaxpaperLayerfrom Then
                        floors(floors.Length - 1) = lastmaxpaperLayerfrom & "~" & i - 1
                    Else
                        floors(floors.Length - 1) = lastmaxpaperLayerfrom
                    End If
                    lastmaxpaperLayerfrom = i
                    If i = layto Then
                        If floors Is Nothing Then
                            ReDim floors(0)
                        Else
                            ReDim Preserve floors(floors.Length)
                        End If
                        floors(floors.Length - 1) = lastmaxpaperLayerfrom
                    End If
                ElseIf i = layto Then
                    If floors Is Nothing Then
                        ReDim floors(0)
                    Else
                        ReDim Preserve floors(floors.Length)
                    End If
                    If lastmaxpaperLayerfrom = -100 Then
                        floors(floors.Length - 1) = "基础层~" & i
                    Else
                        floors(floors.Length - 1) = lastmaxpaperLayerfrom & "~" & i
                    End If
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Integer overload: takes a prj_paper id and returns that row's layerfrom, or 0 when the row
    ''' is missing or the query fails. Passing 0, the "not found" id from GetPaperId, therefore
    ''' queries id 0.
    ''' </summary>
    Public Shared Function Getlayerfrom(ByVal CurPaperid As Integer) As Integer
        Dim sql As String = "select layerfrom from prj_paper where id =?"
        Dim dt As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CurPaperid)
        If g_db.QueryInterfacePara(sql, dt, "查询楼层号出错！") = False Then
            Return 0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Return 0
        End If
        ' Item(0) is layerfrom, the only column selected.
        Getlayerfrom = dt.Tables(0).Rows(0).Item(0)
        dt.Dispose()
        dt = Nothing
    End Function
    ''' <summary>
    ''' Same lookup as the Integer Getlayerfrom, but returns layerto.
    ''' </summary>
    Public Shared Function Getlayerto(ByVal CurPaperid As Integer) As Integer
        Dim sql As String = "select layerto from prj_paper where id =?"
        Dim dt As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CurPaperid)
        If g_db.QueryInterfacePara(sql, dt, "查询楼层号出错！") = False Then
            Return 0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Return 0
        End If
        Getlayerto = dt.Tables(0).Rows(0).Item(0)
        dt.Dispose()
        dt = Nothing
    End Function
    ''' <summary>
    ''' String overload: parses the first floor of a floor label. "" gives 0, a label containing ","
    ''' exits with the default 0, "3~5" gives 3, "基础层~4" gives -100, and "7" gives 7. In labels with
    ''' "(", the number is the text before the parenthesis, so "3(a)~5(b)" gives 3.
    ''' </summary>
    Public Shared Function Getlayerfrom(ByVal txtfloor As String) As Integer
        If txtfloor = "" Then
            Return 0
        End If
        If txtfloor.Contains(",") Then
            Exit Function
        End If

        Dim ch As String = ""
        If txtfloor.Contains("(") Then
            If txtfloor.Contains("~") Then
                ' When the left side of "~" contains "基础层", the range starts at the -100 floor.
                If txtfloor.Substring(0, txtfloor.IndexOf("~"c)).Contains("基础层") Then
                    Return -100
                End If
                ch = txtfloor.Substring(0, txtfloor.IndexOf("~"c))

                ' ch holds the left side of "~", and only its digits before "(" are converted.
                Return CInt(ch.Substring(0, ch.IndexOf("("c)))
            Else
                If txtfloor.Contains("基础层") Then
                    ' -100 is stored into the String variable and converted back by CInt below, so
                    ' this branch returns -100.
                    txtfloor = -100
                Else
                    txtfloor = txtfloor.Substring(0, txtfloor.IndexOf("("c))
                End If

                Return CInt(txtfloor)
            End If
        Else
            If txtfloor.Contains("~") Then
                If txtfloor.Substring(0, txtfloor.IndexOf("~"c)) = "基础层" Then
                    Return -100
                End If
                Return CInt(txtfloor.Substring(0, txtfloor.IndexOf("~"c)))
            Else
                If txtfloor = "基础层" Or txtfloor.Contains("基础层") Then
                    txtfloor = -100
                End If
                ' Any single label that is still not numeric, including leftover text, also yields
                ' -100, so callers cannot tell it apart from "基础层".
                If Not IsNumeric(txtfloor) Then
                    Return -100
                Else
                    Return CInt(txtfloor)
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Parses the last floor of a floor label, mirroring Getlayerfrom(String): "3~5" gives 5,
    ''' "基础层~2" gives 2, "4" gives 4, and "基础层" gives -100. There is no comma check and no IsNumeric
    ''' guard, so other non-numeric text makes CInt throw InvalidCastException.
    ''' </summary>
    Public Shared Function Getlayerto(ByVal txtfloor As String) As Integer
        If txtfloor = "" Then
            Return 0
        End If
        Dim ch As String = ""
        If txtfloor.Contains("(") Then
            If txtfloor.Contains("~") Then
                ' A right-hand side containing "基础层" maps to -100.
                If txtfloor.Substring(txtfloor.IndexOf("~"c) + 1).Contains("基础层") Then
                    Return -100
                End If
                ' ch is everything after "~". Its digits before "(" are the upper floor, so
                ' "3(a)~5(b)" gives 5.
                ch = txtfloor.Substring(txtfloor.IndexOf("~") + 1, txtfloor.Length - txtfloor.IndexOf("~"c) - 1)

                Return CInt(ch.Substring(0, ch.IndexOf("("c)))
            Else
                If txtfloor.Contains("基础层") Then
                    txtfloor = -100
                Else
                    txtfloor = txtfloor.Substring(0, txtfloor.IndexOf("("c))
                End If

                Return CInt(txtfloor)
            End If
        Else
            If txtfloor.Contains("~") Then
                If txtfloor.Substring(txtfloor.IndexOf("~"c) + 1) = "基础层" Then
                    Return -100
                End If
                Return CInt(txtfloor.Substring(txtfloor.IndexOf("~"c) + 1))
            Else
                If txtfloor = "基础层" Then
                    txtfloor = -100
                End If
                Return CInt(txtfloor)
            End If

        End If
    End Function
    ''' <summary>
    ''' Returns the largest floor number found in prj_floor, ignoring the plain "基础层" row. Range
    ''' labels contribute their upper end, so "3~6" counts as 6. The running maximum starts at 0, so
    ''' a project with only negative floors returns 0.
    ''' </summary>
    Public Shared Function GetMaxLay() As Integer
        Dim dt As DataSet = Nothing
        Dim sql As String
        Dim i As Integer
        Dim tmpstring As String
        GetMaxLay = 0
        dt = Nothing
        sql = "select floornum from prj_floor where floornum<>'基础层'"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, dt, "得最大层出错！") = False Then
            Return 0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Return 0
        End If
        For i = 0 To dt.Tables(0).Rows.Count - 1
            tmpstring = dt.Tables(0).Rows(i).Item(0)
            If tmpstring.Contains("~") Then
                ' The right side of "~" is the upper end of the range and is converted with CInt.
                If GetMaxLay < CInt(tmpstring.Substring(tmpstring.IndexOf("~"c) + 1)) Then GetMaxLay = CInt(tmpstring.Substring(tmpstring.IndexOf("~"c) + 1))
            Else
                If GetMaxLay < CInt(tmpstring) Then GetMaxLay = CInt(tmpstring)
            End If
        Next
        dt.Dispose()
        dt = Nothing

    End Function

    ''' <summary>
    ''' Returns the smallest floor number found in prj_floor, taking the lower end of range labels.
    ''' The running minimum starts at 1, so the result is never above 1. Rows "-2~-1", "1~5" and "6"
    ''' give -2.
    ''' </summary>
    Public Shared Function GetMinLay() As Integer
        Dim dt As DataSet = Nothing
        Dim sql As String
        Dim i As Integer
        Dim tmpstring As String
        GetMinLay = 1
        dt = Nothing
        sql = "select floornum from prj_floor where floornum<>'基础层'"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, dt, "得最大层出错！") = False Then
            Return 0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Return 0
        End If
        For i = 0 To dt.Tables(0).Rows.Count - 1
            tmpstring = dt.Tables(0).Rows(i).Item(0)
            If tmpstring.Contains("~") Then
                If GetMinLay > CInt(tmpstring.Substring(0, tmpstring.IndexOf("~"c))) Then GetMinLay = CInt(tmpstring.Substring(0, tmpstring.IndexOf("~"c)))
            Else
                If GetMinLay > CInt(tmpstring) Then GetMinLay = CInt(tmpstring)
            End If
        Next
        dt.Dispose()
        dt = Nothing

    End Function

    ''' <summary>
    ''' Turns a filter such as "3-7" into pairs of codes: each number n separated by "-" becomes n
    ''' and n+1 at slots 2i and 2i+1, giving {3,4,7,8}. Commas are removed rather than used as
    ''' separators, so "1,2-5" is read as "12-5". An empty piece leaves its two slots at 0, so
    ''' "3--7" gives {3,4,0,0,7,8}.
    ''' </summary>
    Public Shared Sub ResolveFilter(ByVal filter As String, ByRef pencodes() As Integer)
        pencodes = Nothing
        Dim pens() As String
        Dim tmpstr As String
        tmpstr = filter.Replace(",", "")
        pens = tmpstr.Split("-"c)
        Dim i As Integer
        If pens Is Nothing Then Exit Sub
        If pens.Length = 0 Then Exit Sub
        ReDim pencodes(pens.Length * 2 - 1)
        For i = 0 To pens.Length - 1
            If pens(i) = "" Then Continue For
            pencodes(i * 2) = CInt(pens(i))
            pencodes(i * 2 + 1) = CInt(pens(i)) + 1
        Next
    End Sub

    '由楼层号查层高
    Public Shared Function GetFloorHeight(ByVal floornum As Integer) As Integer
        ' Scans every prj_floor row and returns the floorheight of the first label that covers
        ' floornum. A range "a~b" matches a <= floornum <= b, with "基础层" at either end read as
        ' -100, and a single label must equal floornum. With a row "1~3" of height 3000,
        ' GetFloorHeight(2) returns 3000. The result is 0 when no row matches.
        Dim i As Integer
        Dim sql As String
        Dim dt As DataSet = Nothing
        Dim FLOORNUM1 As String
        sql = "select floorNum ,floorheight from prj_floor  "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, dt, "取层高出错！") = False Then
            Return 0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Return 0
        End If
        For i = 0 To dt.Tables(0).Rows.Count - 1
            Dim f0 As String
            Dim f1, f2 As Integer
            f0 = dt.Tables(0).Rows(i).Item("floornum")
            If (f0.Contains("~")) Then
                f1 = 0
                FLOORNUM1 = f0.Substring(0, f0.IndexOf("~"c))
                ' Both ends of the range are checked for "基础层" separately, because such a range
                ' may start at the foundation floor.
                If FLOORNUM1 = "基础层" Then
                    f1 = -100
                Else
                    f1 = CInt(FLOORNUM1)
                End If
                f2 = 0
                FLOORNUM1 = f0.Substring(f0.IndexOf("~"c) + 1)
                If FLOORNUM1 = "基础层" Then
                    f2 = -100
                Else
                    f2 = CInt(FLOORNUM1)
                End If
                If floornum >= f1 AndAlso floornum <= f2 Then
                    Return CInt(dt.Tables(0).Rows(i).Item("floorheight"))
                End If
            Else
                FLOORNUM1 = dt.Tables(0).Rows(i).Item("floornum")
                If FLOORNUM1 = "基础层" Then
                    ' The label is replaced by "-100" so that the CInt comparison below can match
                    ' floornum = -100.
                    FLOORNUM1 = "-100"
                End If
                If floornum = CInt(FLOORNUM1) Then
                    Return CInt(dt.Tables(0).Rows(i).Item("floorheight"))
                End If
            End If
        Next
        dt.Dispose()
        dt = Nothing
        Return 0
    End Function

    ''' <summary>
    ''' Returns in floorfrom and floorto the range of the first prj_cpt_TQD row of the given type
    ''' that covers floorNum. Both stay 0 when there is no such row, and ResolveFloor1 reads a 0
    ''' floorfrom as "no row".
    ''' </summary>
    Public Shared Sub GetTQDByFloorNum(ByVal type As String, ByVal floorNum As Integer, ByRef floorfrom As Integer, ByRef floorto As Integer)
        floorfrom = 0
        floorto = 0
        Dim dt As DataSet = Nothing
        Dim sql As String = "select layerfrom ,layerto  from prj_cpt_TQD where type=? and layerfrom<=? and layerto >= ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(floorNum)
        g_db.SqlParameters.Add(floorNum)
        If g_db.QueryInterfacePara(sql, dt, "") = False Then
            Exit Sub
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        floorfrom = dt.Tables(0).Rows(0).Item("layerfrom")
        floorto = dt.Tables(0).Rows(0).Item("layerto")

    End Sub

    ''' <summary>
    ''' Returns every fno linked to the paper's pid, each packed as paperid * 100000 + fno. Paper 6
    ''' with fno 123 gives 600123, and with fno -150 gives 599850. Paper ids above 21474 overflow
    ''' Integer arithmetic and raise OverflowException.
    ''' </summary>
    Public Shared Sub GetFnosByPaperId(ByVal paperid As Integer, ByRef fnos() As Integer)
        fnos = Nothing
        Dim sql As String = "select b.fno from prj_paper a ,prj_paper_fno b where a.id=? and a.pid=b.pid "
        Dim dt As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperid)
        If g_db.QueryInterfacePara(sql, dt, "得图纸fnos出错！") = False Then
            Exit Sub
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Exit Sub
        End If
        ReDim fnos(dt.Tables(0).Rows.Count - 1)
        Dim ss As Integer
        For ss = 0 To dt.Tables(0).Rows.Count - 1
            fnos(ss) = paperid * 100000 + CInt(dt.Tables(0).Rows(ss).Item("fno"))
        Next
        dt.Dispose()
        dt = Nothing
    End Sub
    ''' <summary>
    ''' Collects the fnos of every paper covering the floor, keeps only those with an absolute value
    ''' of 100 or more, and adds each kept fno three times: once packed with the floor's type-1
    ''' paper id, then type-2, then type-3. With kept fno 120 and papers 5, 6 and 7, it yields
    ''' 500120, 600120 and 700120.
    ''' </summary>
    Public Shared Sub GetFnosBylayerfrom(ByVal layerfrom As Integer, ByRef fnos() As Integer)
        fnos = Nothing
        Dim sql As String = "select b.fno from prj_paper a ,prj_paper_fno b where a.layerfrom<=? and a.layerto>=? and a.pid=b.pid "
        Dim dt As DataSet = Nothing
        Dim paperid As Integer
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(layerfrom)
        g_db.SqlParameters.Add(layerfrom)
        If g_db.QueryInterfacePara(sql, dt, "得图纸fnos出错！") = False Then
            Exit Sub
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Exit Sub
        End If
        ' GetPaperId replaces g_db's parameters, but dt already holds this query's rows, so the
        ' nested lookups leave them intact.
        paperid = GetPaperId(1, layerfrom)
        Dim ss As Integer
        For ss = 0 To dt.Tables(0).Rows.Count - 1
            If Math.Abs(CInt(dt.Tables(0).Rows(ss).Item("fno"))) >= 100 Then
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                ' The encoding paperid * 100000 + fno matches GetFnosByPaperId.
                fnos(fnos.Length - 1) = paperid * 100000 + CInt(dt.Tables(0).Rows(ss).Item("fno"))
            End If
        Next
        paperid = GetPaperId(2, layerfrom)
        Dim s As Integer
        For s = 0 To dt.Tables(0).Rows.Count - 1
            If Math.Abs(CInt(dt.Tables(0).Rows(s).Item("fno"))) >= 100 Then
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = paperid * 100000 + CInt(dt.Tables(0).Rows(s).Item("fno"))
            End If
        Next
        paperid = GetPaperId(3, layerfrom)
        Dim h As Integer
        For h = 0 To dt.Tables(0).Rows.Count - 1
            If Math.Abs(CInt(dt.Tables(0).Rows(h).Item("fno"))) >= 100 Then
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = paperid * 100000 + CInt(dt.Tables(0).Rows(h).Item("fno"))
            End If
        Next
        dt.Dispose()
        dt = Nothing
    End Sub
    Public Shared Function GetPaperTypeByCpt(ByVal bcpt As String) As String
        Return ""
    End Function
    ''' <summary>
    ''' Lists the ids of papers of every type whose range covers floor, querying through the dbData
    ''' connection passed in rather than g_db. Paperids is Nothing when the query fails or finds
    ''' nothing.
    ''' </summary>
    Public Shared Sub CalPaperIds(ByVal dbData As DbClass, ByVal floor As Integer, ByRef Paperids() As Integer)
        Paperids = Nothing
        Dim dt As DataSet = Nothing
        Dim sql As String
        sql = "select  id from prj_paper where layerfrom<=? and layerto>=?"
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(floor)
        dbData.SqlParameters.Add(floor)
        If dbData.QueryInterfacePara(sql, dt, "计算图纸id出错！") = False Then
            Exit Sub
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Exit Sub
        End If
        Dim ss As Integer
        Try
            ReDim Paperids(dt.Tables(0).Rows.Count - 1)
            For ss = 0 To dt.Tables(0).Rows.Count - 1
                Paperids(ss) = dt.Tables(0).Rows(ss).Item("id")
            Next
        Catch ex As Exception
            ' If an id cannot be converted, the message is shown and the method returns. The array
            ' is already sized, so it keeps the ids filled so far, and the remaining slots stay 0.
            MsgBox(ex.Message)
            dt.Dispose()
            dt = Nothing
            Exit Sub
        End Try

        dt.Dispose()
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Returns the elevation of the top of floorNum: the sum of the floor heights from floor 1 up
    ''' to floorNum, divided by 1000, plus ldm_height from the floor "1" row. With rows "1~3" = 3000
    ''' and "4" = 3600, floor 4 gives (3*3000 + 3600)/1000 = 12.6 plus ldm_height.
    ''' </summary>
    Public Shared Function GetfloorJGBG(ByVal db As SqlDB.DbClass, ByVal floorNum As Integer) As Single
        Dim pot As Integer = 0
        Dim sql As String = "select floorNum,floorheight from prj_floor"
        Dim dt As DataSet = Nothing
        Dim layfrom, layto As Integer
        Dim tmpfloor As String
        Dim lf As Integer = 0
        Dim lt As Integer = 0
        Dim f As String = ""
        db.SqlParameters.Clear()
        If db.QueryInterfacePara(sql, dt, "得楼层标高出错") = False Then
            Return 0.0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Return 0.0
        End If

        If floorNum > 0 Then
            For i = 0 To dt.Tables(0).Rows.Count - 1
                tmpfloor = dt.Tables(0).Rows(i).Item("floornum")
                layfrom = Getlayerfrom(tmpfloor)
                layto = Getlayerto(tmpfloor)
                ' Rows that end at or below floor 0 add nothing to a floor above ground.
                If (layto > 0) Then
                    If (layto <= floorNum) Then
                        ' A range starting at "基础层" (-100) or at a basement floor is counted from
                        ' floor 1 only, so below-ground floors never add to a positive elevation.
                        If (layfrom < 0) Then
                            layfrom = 1
                        End If
                        pot = pot + CInt(dt.Tables(0).Rows(i).Item("floorheight")) * (layto - layfrom + 1)
                    ElseIf (layfrom <= floorNum) Then
                        If (layfrom < 0) Then layfrom = 1
                        pot = pot + CInt(dt.Tables(0).Rows(i).Item("floorheight")) * (floorNum - layfrom + 1)
                    End If
                End If
            Next
        Else
            ' Shifting floorNum up by one makes the sum cover floorNum+1 through -1, negated.
            ' Floor -1 therefore tops out at ldm_height, and floor -2 under a "-2~-1" row of
            ' height 4000 tops out at -4.0 plus ldm_height.
            floorNum = floorNum + 1
            For i = 0 To dt.Tables(0).Rows.Count - 1
                f = dt.Tables(0).Rows(i).Item("floornum")
                lf = Getlayerfrom(f)
                lt = Getlayerto(f)
                ' Only rows that start below zero count here, and a range reaching above ground is
                ' cut off at -1.
                If lf < 0 Then
                    If lf >= floorNum Then
                        If lt > 0 Then
                            lt = -1
                        End If
                        pot = pot + (-CInt(dt.Tables(0).Rows(i).Item("floorheight"))) * (lt - lf + 1)
                    ElseIf lt >= floorNum Then
                        If lt > 0 Then lt = -1
                        pot = pot + (-CInt(dt.Tables(0).Rows(i).Item("floorheight"))) * (lt - floorNum + 1)
                    End If
                End If

            Next
        End If
        Dim ldm As Double = 0
        ' ldm_height is taken from the row labelled exactly "1" and is used as the base that all
        ' the floor heights are added to. If no such row exists, the base is 0.
        sql = "select ldm_height,floorheight from prj_floor where floornum='1'"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, dt, "")
        If dt.Tables(0).Rows.Count = 0 Then
            ldm = 0.0
        Else
            ldm = CDbl(dt.Tables(0).Rows(0).Item("ldm_height"))
        End If

        dt.Dispose()
        dt = Nothing
        ' pot holds summed heights in the floorheight column's units, and dividing by 1000 brings
        ' it to the same scale as ldm_height.
        Return CSng(ComponentMath.CTDbl(pot / 1000 + ldm))
    End Function

    ''' <summary>
    ''' Same summation as GetfloorJGBG, but returns the elevation of the bottom of floorNum. With
    ''' rows "1~3" = 3000 and "4" = 3600, floor 4 gives (12600 - 3600)/1000 = 9.0 plus ldm_height.
    ''' </summary>
    Public Shared Function GetfloorLDMBG(ByVal db As SqlDB.DbClass, ByVal floorNum As Integer) As Single
        Dim pot As Integer = 0
        Dim sql As String = "select floorNum,floorheight from prj_floor"
        Dim dt As DataSet = Nothing
        Dim layfrom, layto As Integer
        Dim tmpfloor As String
        Dim lf As Integer = 0
        Dim lt As Integer = 0
        Dim f As String = ""
        db.SqlParameters.Clear()
        If db.QueryInterfacePara(sql, dt, "得楼层标高出错") = False Then
            Return 0.0
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            dt.Dispose()
            dt = Nothing
            Return 0.0
        End If
        If floorNum > 0 Then
            For i = 0 To dt.Tables(0).Rows.Count - 1
                tmpfloor = dt.Tables(0).Rows(i).Item("floornum")
                layfrom = Getlayerfrom(tmpfloor)
                layto = Getlayerto(tmpfloor)
                If (layto > 0) Then
                    If (layto <= floorNum) Then
                        If (layfrom < 0) Then
                            layfrom = 1
                        End If
                        pot = pot + CInt(dt.Tables(0).Rows(i).Item("floorheight")) * (layto - layfrom + 1)
                    ElseIf (layfrom <= floorNum) Then
                        If (layfrom < 0) Then layfrom = 1
                        pot = pot + CInt(dt.Tables(0).Rows(i).Item("floorheight")) * (floorNum - layfrom + 1)
                    End If
                End If
            Next
            ' Removing the floor's own height turns the running top elevation into its bottom.
            pot = pot - GetFloorHeight(floorNum)
        Else

            ' floorNum is not shifted here, so the sum covers floorNum through -1. Under a "-2~-1"
            ' row of height 4000, floor -2 gives -8.0 plus ldm_height.
            For i = 0 To dt.Tables(0).Rows.Count - 1
                f = dt.Tables(0).Rows(i).Item("floornum")
                lf = Getlayerfrom(f)
                lt = Getlayerto(f)
                If lf < 0 Then
                    If lf >= floorNum Then
                        If lt > 0 Then
                            lt = -1
                        End If
                        pot = pot + (-CInt(dt.Tables(0).Rows(i).Item("floorheight"))) * (lt - lf + 1)
                    ElseIf lt >= floorNum Then
                        If lt > 0 Then lt = -1
                        pot = pot + (-CInt(dt.Tables(0).Rows(i).Item("floorheight"))) * (lt - floorNum + 1)
                    End If
                End If

            Next
        End If
        Dim ldm As Double = 0
        sql = "select ldm_height,floorheight from prj_floor where floornum='1'"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, dt, "")
        If dt.Tables(0).Rows.Count = 0 Then
            ldm = 0.0
        Else
            ldm = CDbl(dt.Tables(0).Rows(0).Item("ldm_height"))
        End If

        dt.Dispose()
        dt = Nothing
        ' The Double sum is narrowed implicitly to the Single return type.
        Return pot / 1000 + ldm

    End Function
    ''' <summary>
    ''' Builds the paper-based groups with ResolveFloor, then splits each group by floor height,
    ''' appending every piece to floorNums in order. floorNums is reset first, so results from an
    ''' earlier call are not kept.
    ''' </summary>
    Public Shared Sub ResoleveCalsFloor(ByRef floorNums() As String)
        Dim Floors As New ArrayList
        ResolveFloor(Floors)
        floorNums = Nothing
        Dim floorfrom As Integer = 0
        Dim floorto As Integer = 0
        For i = 0 To Floors.Count - 1
            ' Each group label is turned back into its first and last floor. The single label "-1"
            ' gives -1 for both.
            floorfrom = Getlayerfrom(CStr(Floors(i)))
            floorto = Getlayerto(CStr(Floors(i)))
            ResolveFloorByFloorHeight(floorfrom, floorto, floorNums)
        Next
    End Sub
    ''' <summary>
    ''' ArrayList version of the paper-based grouping. The caller must pass an existing list,
    ''' because it is cleared in place.
    ''' </summary>
    Public Shared Sub ResolveFloor(ByRef floors As ArrayList)

        floors.Clear()
        Dim layfrom As Integer = GetMinLay()
        Dim layto As Integer = GetMaxLay()
        ' Start of the open group, with -100 meaning no group has started yet.
        Dim lastmaxpaperLayerfrom As Integer = -100
        Dim curpaperid As Integer = 0
        Dim mlayerfrom As Integer = 0
        Dim mlayerto As Integer = 0

        For i = layfrom To layto
            If i <> 0 Then
                curpaperid = GetPaperId(1, i)
                mlayerfrom = Getlayerfrom(curpaperid)
                mlayerto = Getlayerto(curpaperid)
                ' Only this type-1 check adjusts for the skipped floor 0. The type-2 and type-3
                ' checks below write i - 1 directly.
                If mlayerfrom > lastmaxpaperLayerfrom Or mlayerto < lastmaxpaperLayerfrom Then
                    If lastmaxpaperLayerfrom = -100 Then
                        If i = layfrom Then
                            floors.Add("基础层")
                        Else
                            floors.Add("基础层~" & (i - 1))
                        End If
                    ElseIf i - 1 > lastmaxpaperLayerfrom Then
                        ' When the previous group ran up to the skipped floor 0, its label ends at
                        ' -1: "-3~-1", or "-1" alone rather than "-1~0".
                        If i - 1 = 0 Then
                            If lastmaxpaperLayerfrom < -1 Then
                                floors.Add(lastmaxpaperLayerfrom & "~" & (i - 2))
                            Else
                                floors.Add(CStr(lastmaxpaperLayerfrom))
                            End If
                        Else
                            floors.Add(lastmaxpaperLayerfrom & "~" & (i - 1))
                        End If
                    Else
                        floors.Add(CStr(lastmaxpaperLayerfrom))
                    End If
                    ' The new group starts at the current floor.
                    lastmaxpaperLayerfrom = i
                    If i = layto Then
                        floors.Add(CStr(lastmaxpaperLayerfrom))
                    End If
                    Continue For
                End If
                ' Type 2 is reached only when the type-1 paper still covers the open group's
                ' start.
                curpaperid = GetPaperId(2, i)
                mlayerfrom = Getlayerfrom(curpaperid)
                mlayerto = Getlayerto(curpaperid)
                If mlayerfrom > lastmaxpaperLayerfrom Or mlayerto < lastmaxpaperLayerfrom Then
                    If lastmaxpaperLayerfrom = -100 Then
                        If i = layfrom Then
                            floors.Add("基础层")
                        Else
                            floors.Add("基础层~" & (i - 1))
                        End If
                    ElseIf i - 1 > lastmaxpaperLayerfrom Then
                        floors.Add(lastmaxpaperLayerfrom & "~" & (i - 1))
                    Else
                        floors.Add(CStr(lastmaxpaperLayerfrom))
                    End If
                    lastmaxpaperLayerfrom = i
                    If i = layto Then
                        floors.Add(CStr(lastmaxpaperLayerfrom))
                    End If
                    Continue For
                End If
                ' The type-3 check is last. With no break, only the top floor needs the open group
                ' closed.
                curpaperid = GetPaperId(3, i)
                mlayerfrom = Getlayerfrom(curpaperid)
                mlayerto = Getlayerto(curpaperid)
                If mlayerfrom > lastmaxpaperLayerfrom Or mlayerto < lastmaxpaperLayerfrom Then

                    If lastmaxpaperLayerfrom = -100 Then
                        If i = layfrom Then
                            floors.Add("基础层")
                        Else
                            floors.Add("基础层~" & (i - 1))
                        End If
                    ElseIf i - 1 > lastmaxpaperLayerfrom Then
                        floors.Add(lastmaxpaperLayerfrom & "~" & (i - 1))
                    Else
                        floors.Add(CStr(lastmaxpaperLayerfrom))
                    End If
                    lastmaxpaperLayerfrom = i
                    If i = layto Then
                        floors.Add(CStr(lastmaxpaperLayerfrom))
                    End If
                ElseIf i = layto Then
                    If lastmaxpaperLayerfrom = -100 Then
                        floors.Add("基础层~" & i)
                    Else
                        floors.Add(lastmaxpaperLayerfrom & "~" & i)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Re-splits each label in oldfloors using the prj_cpt_TQD ranges for "框架柱", then "砼墙", then
    ''' "梁板", instead of paper ranges. Old "1~5" with a "框架柱" row for 3..5 becomes "1~2" and "3~5".
    ''' </summary>
    Public Shared Sub ResolveFloor1(ByVal oldfloors As ArrayList, ByRef floors As ArrayList)
        floors.Clear()
        Dim layfrom As Integer = 0
        Dim layto As Integer = 0
        Dim lastmaxpaperLayerfrom As Integer = -100
        Dim curpaperid As Integer = 0
        Dim mlayerfrom As Integer = 0
        Dim mlayerto As Integer = 0
        For j = 0 To oldfloors.Count - 1
            layfrom = Getlayerfrom(CStr(oldfloors(j)))
            layto = Getlayerto(CStr(oldfloors(j)))
            ' The open group starts at the label's own first floor, so the first floor breaks only
            ' when a range excludes it.
            lastmaxpaperLayerfrom = layfrom
            ' A label starting at "基础层" is walked from the lowest real floor, while the open group
            ' stays at -100, so the first floor writes "基础层".
            If layfrom = -100 Then layfrom = GetMinLay()
            ' A plain "基础层" label gives -100 as its upper floor, which is below any floor
            ' GetMinLay returns, so it is copied through unchanged.
            If layfrom > layto Then
                floors.Add("基础层")
            Else
                ' A range ending at floor 0 is walked only up to -1, because floor 0 is skipped.
                If layto = 0 Then layto = -1
                For i = layfrom To layto
                    If i <> 0 Then
                        GetTQDByFloorNum("框架柱", i, mlayerfrom, mlayerto)
                        ' Without a TQD row, the whole old range is used instead. That range
                        ' contains the group start, so it never causes a break by itself.
                        If mlayerfrom = 0 Then
                            mlayerfrom = layfrom
                            mlayerto = layto
                        End If
                        If mlayerfrom > lastmaxpaperLayerfrom Or mlayerto < lastmaxpaperLayerfrom Then
                            If lastmaxpaperLayerfrom = -100 Then
                                If i = layfrom Then
                                    floors.Add("基础层")
                                Else
                                    floors.Add("基础层~" & (i - 1))
                                End If
                            ElseIf i - 1 > lastmaxpaperLayerfrom Then
                                floors.Add(lastmaxpaperLayerfrom & "~" & (i - 1))
                            Else
                                floors.Add(CStr(lastmaxpaperLayerfrom))
                            End If
                            lastmaxpaperLayerfrom = i
                            If i = layto Then
                                floors.Add(CStr(lastmaxpaperLayerfrom))
                            End If
                            Continue For
                        End If

                        GetTQDByFloorNum("砼墙", i, mlayerfrom, mlayerto)
                        If mlayerfrom = 0 Then
                            mlayerfrom = layfrom
                            mlayerto = layto
                        End If
                        If mlayerfrom > lastmaxpaperLayerfrom Or mlayerto < lastmaxpaperLayerfrom Then
                            If lastmaxpaperLayerfrom = -100 Then
                                If i = layfrom Then
                                    floors.Add("基础层")
                                Else
                                    floors.Add("基础层~" & (i - 1))
                                End If
                            ElseIf i - 1 > lastmaxpaperLayerfrom Then
                                floors.Add(lastmaxpaperLayerfrom & "~" & (i - 1))
                            Else
                                floors.Add(CStr(lastmaxpaperLayerfrom))
                            End If
                            lastmaxpaperLayerfrom = i
                            If i = layto Then
                                floors.Add(CStr(lastmaxpaperLayerfrom))
                            End If
                            Continue For
                        End If
                        GetTQDByFloorNum("梁板", i, mlayerfrom, mlayerto)
                        If mlayerfrom = 0 Then
                            mlayerfrom = layfrom
                            mlayerto = layto
                        End If
                        If mlayerfrom > lastmaxpaperLayerfrom Or mlayerto < lastmaxpaperLayerfrom Then

                            If lastmaxpaperLayerfrom = -100 Then
                                If i = layfrom Then
                                    floors.Add("基础层")
                                Else
                                    floors.Add("基础层~" & (i - 1))
                                End If
                            ElseIf i - 1 > lastmaxpaperLayerfrom Then
                                floors.Add(lastmaxpaperLayerfrom & "~" & (i - 1))
                            Else
                                floors.Add(CStr(lastmaxpaperLayerfrom))
                            End If
                            lastmaxpaperLayerfrom = i
                            If i = layto Then
                                floors.Add(CStr(lastmaxpaperLayerfrom))
                            End If
                        ElseIf i = layto Then
                            If lastmaxpaperLayerfrom = -100 Then
                                floors.Add("基础层~" & i)
                            Else
                                floors.Add(lastmaxpaperLayerfrom & "~" & i)
                            End If
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends labels to floorNums, splitting layerform..layerto into runs of floors that have
    ''' equal GetFloorHeight and skipping floor 0. Range 1..5 with heights 3000, 3000, 3600, 3600,
    ''' 3600 gives "1~2" and "3~5". Equal bounds produce one label: "基础层" for -100, otherwise "n~n",
    ''' such as "4~4".
    ''' </summary>
    Public Shared Sub ResolveFloorByFloorHeight(ByVal layerform As Integer, ByVal layerto As Integer, ByRef floorNums() As String)
        If (layerform = layerto) Then
            If layerform = -100 Then
                If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                floorNums(floorNums.Length - 1) = "基础层"
            Else
                If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                floorNums(floorNums.Length - 1) = layerform & "~" & layerto
            End If
            Exit Sub
        End If
        Dim cc As Integer = 0
        Dim mincfg As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim aa As Integer
        Dim bb As Integer
        Dim m As Integer
        Dim n As Integer
        Dim nn As Integer
        ' A range that starts at "基础层" needs the foundation height compared with the height of the
        ' lowest real floor.
        If (layerform = -100) Then
            mincfg = GetMinLay()
            cc = GetFloorHeight(-100)
            aa = GetFloorHeight(mincfg)
            ' When the foundation height equals the lowest floor's height, the leading run is
            ' merged into one "基础层~x" label.
            If (cc = aa) Then
                layerform = mincfg
                For i = layerform To layerto
                    If (cc = GetFloorHeight(i)) Then
                        ' If every floor up to layerto has the foundation's height, one
                        ' "基础层~layerto" label covers the whole range.
                        If i = layerto Then
                            If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                            floorNums(floorNums.Length - 1) = "基础层" & "~" & layerto
                            Exit Sub
                        End If
                    Else
                        If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                        ' The first floor with a different height ends the merged run. Scanning
                        ' then resumes from that floor.
                        floorNums(floorNums.Length - 1) = "基础层" & "~" & i - 1
                        layerform = i
                        Exit For
                    End If
                Next
                For k = layerform To layerto
                    If (k = 0) Then
                        Continue For
                    End If
                    aa = GetFloorHeight(k)
                    bb = 0
                    For j = k + 1 To layerto
                        If aa <> GetFloorHeight(j) Then
                            If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                            floorNums(floorNums.Length - 1) = k & "~" & j - 1
                            ' Setting the loop variable to j - 1 makes Next land on j, the first
                            ' floor of the next run.
                            k = j - 1
                            Exit For
                        End If
                    Next
                    ' After an uninterrupted For loop, j is layerto + 1, so the current run
                    ' reaches the end. When k is already layerto, the inner loop does not run and
                    ' a single "k~layerto" is added.
                    If j > layerto Then
                        If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                        floorNums(floorNums.Length - 1) = k & "~" & layerto
                        Exit For
                    End If
                Next
            Else
                ' When the foundation height differs from the lowest floor's, "基础层" stands alone
                ' and the runs start from the lowest floor.
                If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                floorNums(floorNums.Length - 1) = "基础层"
                layerform = mincfg
                For j = layerform To layerto
                    If (j = 0) Then
                        Continue For
                    End If
                    cc = GetFloorHeight(j)
                    bb = 0
                    For k = j + 1 To layerto
                        If cc <> GetFloorHeight(k) Then
                            If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                            floorNums(floorNums.Length - 1) = j & "~" & k - 1
                            ' Same loop-variable jump as in the merged branch: Next moves j to k,
                            ' the start of the next run.
                            j = k - 1
                            Exit For
                        End If
                    Next
                    If k > layerto Then
                        If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                        floorNums(floorNums.Length - 1) = j & "~" & layerto
                        Exit For
                    End If
                Next
            End If
        Else
            ' Ordinary range: walk m from layerform and emit one "m~n-1" label per run of equal
            ' height.
            nn = 0
            For m = layerform To layerto
                If (m = 0) Then
                    Continue For
                End If
                nn = GetFloorHeight(m)
                bb = 0
                For n = m + 1 To layerto
                    If nn <> GetFloorHeight(n) Then
                        If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                        floorNums(floorNums.Length - 1) = m & "~" & n - 1
                        ' m jumps to the last floor of the run just written, so Next resumes at
                        ' the first floor whose height differs.
                        m = n - 1
                        Exit For
                    End If
                Next
                ' n past layerto means the inner loop found no height change, so the final run
                ' extends to layerto and the walk stops.
                If n > layerto Then
                    If floorNums Is Nothing Then ReDim floorNums(0) Else ReDim Preserve floorNums(floorNums.Length)
                    floorNums(floorNums.Length - 1) = m & "~" & layerto
                    Exit For
                End If
            Next
        End If
    End Sub

End Class
