' Turns a list of DataResluts quantity rows into an XML tree of sub-projects (fxgc), bill items
' (qd), quota items (de) and feature items (tzxm). AddNodes is the entry point. It sorts the rows
' and regroups them with GetFBFZ, GetQDFz and a ViewClass helper. It then walks the ordered rows,
' merging rows with the same key into one element with a summed quantity. Add_xmlemel writes each
' element's attributes, ChangeValue applies the unit divisor to quantities, GetQDNb renumbers bill
' codes through a counter collection that lives for one AddNodes call, and Add_tz_node fills
' features from the row's remark or from the database via GetTzDs. GetTz builds the same features
' as numbered text, and the Revit helpers read strength properties and an element's level.
Imports System.Xml
Imports ElteNex
Imports ReportCommonLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLib.RevitDBOClass
Public Class XmlFbCsQdDeClass : Inherits XmlOutBaseClass


    ''' <summary>
    ''' 获取相同的分部分类数组
    ''' </summary>
    ''' <param name="list"></param>
    ''' <param name="sIndex"></param>
    ''' <param name="relist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFBFZ(list As ArrayList, ByRef sIndex As Integer, ByRef relist As ArrayList) As Boolean
        ' relist is cleared first, so a False result always leaves the caller holding Nothing.
        relist = Nothing
        If list Is Nothing Then
            Return False
        ElseIf list.Count - 1 < sIndex Then
            Return False
        End If
        Dim Result = CType(list(sIndex), DataResluts)
        relist = New ArrayList
        ' sIndex itself is the loop variable, so the caller's index ends at the first row with a
        ' different fb_name, or at list.Count when the run reaches the end. Example: fb_names A,
        ' A, B starting at 0 give two rows and sIndex 2; the next call gives one row and sIndex 3;
        ' the call after that returns False.
        For sIndex = sIndex To list.Count - 1
            Dim tmp = CType(list(sIndex), DataResluts)
            If tmp.fb_name = Result.fb_name Then
                relist.Add(list(sIndex))
            Else
                Exit For
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reorders a run so that rows with the same bill key become adjacent. It only fails on a
    ''' Nothing list; an empty list gives an empty relist.
    ''' </summary>
    Public Function GetQDFz(list As ArrayList, ByRef relist As ArrayList) As Boolean
        relist = Nothing
        If list Is Nothing Then Return False
        relist = New ArrayList
        Dim dic As New Dictionary(Of String, ArrayList)
        Dim l As ArrayList = Nothing
        For Each o In list
            Dim m = CType(o, DataResluts)
            Dim tonu = ""
            ' A 清单 row (措施清单 also contains 清单) is keyed by its own qd_no, and a 定额 row (措施定额 also
            ' contains 定额) by its parent_no, so a quota row lands next to its bill. Rows of any
            ' other kind share the empty key.
            If m.pro.Contains("清单") Then
                tonu = m.qd_no
            ElseIf m.pro.Contains("定额") Then
                tonu = m.parent_no
            End If
            If dic.ContainsKey(tonu) Then
                l = dic(tonu)
            Else
                l = New ArrayList
                dic.Add(tonu, l)
            End If
            l.Add(m)
        Next
        ' Groups come out in the dictionary's enumeration order. Within each group, rows keep
        ' their input order.
        For Each tmp1 In dic
            For Each o In tmp1.Value
                Dim mm = CType(o, DataResluts)
                relist.Add(mm)
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Starting at sIndex, collects one bill block and leaves sIndex at the first row outside it. A
    ''' 清单 row takes every following row whose qd_no equals its code or whose parent_no points to
    ''' it. A 定额 row takes rows with the same qd_no. Any other kind takes everything to the end.
    ''' </summary>
    Private Function GetFZ(list As ArrayList, ByRef sIndex As Integer, ByRef relist As ArrayList) As Boolean
        relist = Nothing
        If list Is Nothing Then
            Return False
        ElseIf list.Count - 1 < sIndex Then
            Return False
        End If
        Dim Result = CType(list(sIndex), DataResluts)
        relist = New ArrayList
        ' The comparison is exact, so 措施清单 and 措施定额 rows fall to the last branch.
        If Result.pro = "清单" Then '清单
            For sIndex = sIndex To list.Count - 1
                Dim tmp = CType(list(sIndex), DataResluts)
                If tmp.qd_no = Result.qd_no Then
                    relist.Add(list(sIndex))
                ElseIf tmp.parent_no = Result.qd_no Then
                    relist.Add(list(sIndex))
                Else
                    Exit For
                End If
            Next
        ElseIf Result.pro = "定额" Then '定额
            For sIndex = sIndex To list.Count - 1
                Dim tmp = CType(list(sIndex), DataResluts)
                If tmp.qd_no = Result.qd_no Then
                    relist.Add(list(sIndex))
                Else
                    Exit For
                End If
            Next
        Else
            For sIndex = sIndex To list.Count - 1
                Dim tmp = CType(list(sIndex), DataResluts)
                relist.Add(list(sIndex))
            Next
        End If
        Return True
    End Function

    Private Sub OrderArraylist(ByRef list As ArrayList)
        If list.Count = 0 Then
            Exit Sub
        End If
        Dim dataRlt = CType(list(0), DataResluts)
        ' Sorting only happens when the first row is a 清单 with a strength (TQD) and a volume count
        ' item. An empty list returns before list(0) is read.
        If dataRlt.pro = "清单" AndAlso dataRlt.TQD <> "" AndAlso dataRlt.countitem.Contains("体积") Then
            list.Sort(New LocalCompareQD)
        End If
    End Sub


    ''' <summary>
    ''' When isbmcp is True, the last three characters of a bill code are replaced by a running
    ''' number per prefix, kept in col. Example: the first "010101003" becomes "010101001", and a
    ''' later "010101007" with the same prefix becomes "010101002". Codes shorter than three
    ''' characters, or any code when isbmcp is False, come back unchanged.
    ''' </summary>
    Private Function GetQDNb(ByRef col As Collection, qdno As String, isbmcp As Boolean) As String
        If isbmcp = False Then
            Return qdno
        End If
        Dim allqdno = qdno
        If qdno.Length < 3 Then
            Return qdno
        End If
        Dim dexu = qdno.Substring(qdno.Length - 3, 3)
        Dim qdnopre = qdno.Substring(0, qdno.Length - 3)
        ' A VB Collection item cannot be replaced in place, so the counter is removed and re-added
        ' under the same prefix key.
        If col.Contains(qdnopre) Then
            Dim no = CInt(col.Item(qdnopre))
            no = no + 1
            dexu = no.ToString
            ' The counter is zero-padded to three digits only. A count of 1000 gives a
            ' four-character suffix.
            If dexu.Length = 1 Then
                dexu = "00" + dexu
            ElseIf dexu.Length = 2 Then
                dexu = "0" + dexu
            End If
            col.Remove(qdnopre)
            col.Add(no, qdnopre)
            allqdno = qdnopre + dexu
        Else
            ' The first code seen for a prefix starts its counter at 1.
            Dim no = 0
            no = no + 1
            dexu = no.ToString
            If dexu.Length = 1 Then
                dexu = "00" + dexu
            ElseIf dexu.Length = 2 Then
                dexu = "0" + dexu
            End If
            col.Add(no, qdnopre)
            allqdno = qdnopre + dexu
        End If

        Return allqdno
    End Function

    ''' <summary>
    ''' Builds the XML under xmlelem from grouplist. It does nothing when the list is Nothing or
    ''' empty, or when regrouping yields no rows.
    ''' </summary>
    Public Overrides Sub AddNodes(grouplist As ArrayList, classtype As String, ByRef xmlelem As XmlElement, isbmcp As Boolean, isdwhs As Boolean)
        If grouplist Is Nothing OrElse grouplist.Count = 0 Then
            Return
        End If
        ' The sort brings rows with the same fb_name together. GetFBFZ relies on this, since it
        ' only collects consecutive runs.
        Dim newListSort As New GJQddeReverserClass
        grouplist.Sort(newListSort)

        Dim k = 0
        Dim orderlist As New ArrayList
        Dim i As Integer, j As Integer = 0
        Dim tmp As ViewClass = New ViewClass
        ' Each pass takes one fb_name run starting at j (j is advanced by GetFBFZ), groups it by
        ' bill key, and appends the GetRemarkFZ output to orderlist. That output order is the
        ' order in which elements are written below.
        While True
            Dim fzrt As ArrayList = Nothing
            ' This is the only normal exit: GetFBFZ returns False once j has passed the last row.
            If False = GetFBFZ(grouplist, j, fzrt) Then
                Exit While
            End If
            Dim rst As ArrayList = Nothing
            If False = GetQDFz(fzrt, rst) Then
                Exit While
            End If
            If rst Is Nothing OrElse rst.Count = 0 Then
                Continue While
            End If
            Dim resultar As ArrayList = Nothing
            tmp.GetRemarkFZ(rst, resultar)
            For i = 0 To resultar.Count - 1
                orderlist.Add(resultar(i))
            Next
        End While
        If orderlist.Count = 0 Then
            Return
        End If
        ' col holds the per-prefix counters for GetQDNb for this call only, so renumbering
        ' restarts for each AddNodes call.
        Dim col = New Collection
        Dim subelem As XmlElement = Nothing,
            subelem1 As XmlElement = Nothing,
            subelem2 As XmlElement = Nothing, subelem3 As XmlElement = Nothing,
            subitem As XmlElement = Nothing,
            subTzitem As XmlElement = Nothing,
            subqdelem As XmlElement = Nothing,
            subDeelem As XmlElement = Nothing
        Dim currQdno = "", subNewqdnoType = "", fldType As String = ""
        Dim xmlDoc = xmlelem.OwnerDocument
        ' Result is always the row whose element is still open. Its quantity total sits in
        ' sumResult until a key change or the last row writes it out.
        Dim Result = CType(orderlist(0), DataResluts)
        'fxgc
        subelem = xmlDoc.CreateElement("", "fxgc", "")
        ' Each fb_name gets one fxgc element. It holds a qdxm for 清单 and 定额 entries, and an fxcs
        ' with its own qdxm for 措施清单 entries.
        subelem.SetAttribute("mc", "", Result.fb_name)
        xmlelem.AppendChild(subelem)
        '清单
        subelem1 = xmlDoc.CreateElement("", "qdxm", "")
        subelem.AppendChild(subelem1)
        'fxcs
        subelem2 = xmlDoc.CreateElement("", "fxcs", "")
        subelem2.SetAttribute("mc", "", Result.fb_name)
        subelem.AppendChild(subelem2)
        '清单
        subitem = xmlDoc.CreateElement("", "qdxm", "")
        subelem2.AppendChild(subitem)
        '定额项目
        subelem3 = xmlDoc.CreateElement("", "dexm", "")
        ' These elements are detached placeholders. Each branch below creates and attaches its own
        ' replacements.
        subqdelem = xmlDoc.CreateElement("", "qd", "")
        subDeelem = xmlDoc.CreateElement("", "de", "")
        subTzitem = xmlDoc.CreateElement("", "tzxm", "")
        ' sumResult is the running total of floorCount times the converted quantity for the open
        ' element.
        Dim sumResult As Double = 0

        ' A 清单 row becomes a qd under fxgc/qdxm, with an empty dexm for later quota rows and a
        ' qdtz filled with its features. Its quantity is written later from sumResult.
        If Result.pro = "清单" Then
            currQdno = Result.qd_no
            subNewqdnoType = GetQDNb(col, Result.qd_no, isbmcp)
            subqdelem = xmlDoc.CreateElement("", "qd", "")
            fldType = Result.qd_na
            Add_xmlemel(subqdelem, subNewqdnoType, fldType, Result.dw, 0, isdwhs)
            subelem1.AppendChild(subqdelem)
            '定额项目
            subelem3 = xmlDoc.CreateElement("", "dexm", "")
            subqdelem.AppendChild(subelem3)

            '清单特征
            subTzitem = xmlDoc.CreateElement("", "qdtz", "")
            subqdelem.AppendChild(subTzitem)
            Add_tz_node(subTzitem, Result.qd_no, Result)
            '工程量需要计算。
        ElseIf Result.pro = "定额" Then
            ' A leading 定额 row has no bill row of its own, so a qd is built from parent_no and
            ' Parent_name with an empty unit. The de goes into that qd's dexm. GetDeNamedqmode
            ' receives fldType and remark before fldType is used as mc.
            currQdno = Result.parent_no
            subqdelem = xmlDoc.CreateElement("", "qd", "")
            Add_xmlemel(subqdelem, Result.parent_no, Result.Parent_name, "", 0, isdwhs)
            subelem1.AppendChild(subqdelem)
            subelem3 = xmlDoc.CreateElement("", "dexm", "")
            subqdelem.AppendChild(subelem3)

            '清单特征
            subTzitem = xmlDoc.CreateElement("", "qdtz", "")
            subqdelem.AppendChild(subTzitem)
            Add_tz_node(subTzitem, Result.parent_no, Result)

            subDeelem = xmlDoc.CreateElement("", "de", "")
            fldType = Result.qd_na
            PubJssClass.GetDeNamedqmode(fldType, Result.remark)
            Add_xmlemel(subDeelem, Result.qd_no, fldType, Result.dw, 0, isdwhs)
            subelem3.AppendChild(subDeelem)
            '工程量需要计算。
        ElseIf Result.pro = "措施清单" Then

            ' A 措施清单 row is placed under fxcs/qdxm instead of the plain qdxm, and its code is
            ' renumbered like a 清单 row.
            currQdno = Result.qd_no
            subqdelem = xmlDoc.CreateElement("", "qd", "")
            fldType = Result.qd_na
            Dim newQd04 = GetQDNb(col, Result.qd_no, isbmcp)
            subNewqdnoType = newQd04
            Add_xmlemel(subqdelem, newQd04, fldType, Result.dw, Result.result, isdwhs)
            subitem.AppendChild(subqdelem)
            '定额项目
            subelem3 = xmlDoc.CreateElement("", "dexm", "")
            subqdelem.AppendChild(subelem3)
            '清单特征
            subTzitem = xmlDoc.CreateElement("", "qdtz", "")
            subqdelem.AppendChild(subTzitem)
            Add_tz_node(subTzitem, Result.qd_no, Result)
            '工程量需要计算。
        End If
        '-----------------------------------------------------------------------
        Dim floorCount = GetFloors(Result.floorfrom, Result.floorto)
        Dim dorletor = Result.result
        ChangeValue(Result, isdwhs, dorletor)
        ' The quantity is unit-converted first, then multiplied by the floor count. With result
        ' 12.5, dw "10m3", isdwhs True and floorCount 3, dorletor becomes 1.25 and sumResult becomes
        ' 3.75.
        sumResult = floorCount * dorletor
        ' With a single row the loop below never runs, so that row's total must be written here or
        ' the element would keep its initial quantity.
        If orderlist.Count = 1 Then
            If Result.pro.Contains("清单") Then
                ' Add_xmlemel sets bh, mc, dw and dorletor in that order, so attribute index 3 is dorletor.
                ' This write-back depends on that order: reordering or inserting a SetAttribute
                ' before dorletor in Add_xmlemel would overwrite the wrong attribute.
                subqdelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
            ElseIf Result.pro = "定额" Then
                subDeelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
            End If
        End If
        ' The loop starts at 1 because row 0 was written above. Each later row either opens a new
        ' fxgc, opens a new element in the same fxgc, or is merged into the open element.
        For i = 1 To orderlist.Count - 1

            Dim Resultb = CType(orderlist(i), DataResluts)
            ' When fb_name changes, the open element is closed first. A row kind containing 清单
            ' gets its total on the qd, while 定额 and 措施定额 get it on the de. Result then switches
            ' to the new row.
            If Result.fb_name <> Resultb.fb_name Then
                '添加除第一个分部
                If Result.pro.Contains("清单") Then
                    subqdelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
                ElseIf Result.pro = "定额" Then
                    subDeelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
                ElseIf Result.pro = "措施定额" Then
                    subDeelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
                End If
                Result = Resultb
                subelem = xmlDoc.CreateElement("", "fxgc", "")
                subelem.SetAttribute("mc", "", Result.fb_name)
                xmlelem.AppendChild(subelem)
                '清单
                subelem1 = xmlDoc.CreateElement("", "qdxm", "")
                subelem.AppendChild(subelem1)
                'fxcs
                subelem2 = xmlDoc.CreateElement("", "fxcs", "")
                subelem2.SetAttribute("mc", "", Result.fb_name)
                subelem.AppendChild(subelem2)
                '清单
                subitem = xmlDoc.CreateElement("", "qdxm", "")
                subelem2.AppendChild(subitem)
                '-------------------------------------------------------------------------

                If Result.pro = "清单" Then
                    ' These branches repeat the first-row setup inside the new fxgc, including
                    ' renumbering through the shared col.
                    currQdno = Result.qd_no
                    subqdelem = xmlDoc.CreateElement("", "qd", "")
                    fldType = Result.qd_na
                    Dim newQd04 = GetQDNb(col, Result.qd_no, isbmcp)
                    subNewqdnoType = newQd04
                    Add_xmlemel(subqdelem, newQd04, fldType, Result.dw, 0.0, isdwhs)
                    subelem1.AppendChild(subqdelem)
                    '定额项目
                    subelem3 = xmlDoc.CreateElement("", "dexm", "")
                    subqdelem.AppendChild(subelem3)

                    '清单特征
                    subTzitem = xmlDoc.CreateElement("", "qdtz", "")
                    subqdelem.AppendChild(subTzitem)
                    Add_tz_node(subTzitem, Result.qd_no, Result)
                    '工程量需要计算。
                ElseIf Result.pro = "定额" Then
                    currQdno = Result.parent_no
                    subqdelem = xmlDoc.CreateElement("", "qd", "")
                    Add_xmlemel(subqdelem, Result.parent_no, Result.Parent_name, "", 0, isdwhs)
                    subelem1.AppendChild(subqdelem)
                    subelem3 = xmlDoc.CreateElement("", "dexm", "")
                    subqdelem.AppendChild(subelem3)


                    '清单特征
                    subTzitem = xmlDoc.CreateElement("", "qdtz", "")
                    subqdelem.AppendChild(subTzitem)
                    Add_tz_node(subTzitem, Result.parent_no, Result)

                    subDeelem = xmlDoc.CreateElement("", "de", "")
                    fldType = Result.qd_na
                    PubJssClass.GetDeNamedqmode(fldType, Result.remark)
                    Add_xmlemel(subDeelem, Result.qd_no, fldType, Result.dw, 0, isdwhs)
                    subelem3.AppendChild(subDeelem)
                    '工程量需要计算。
                ElseIf Result.pro = "措施清单" Then

                    currQdno = Result.qd_no
                    subqdelem = xmlDoc.CreateElement("", "qd", "")
                    fldType = Result.qd_na
                    Dim newQd04 = GetQDNb(col, Result.qd_no, isbmcp)
                    subNewqdnoType = newQd04
                    Add_xmlemel(subqdelem, newQd04, fldType, Result.dw, 1, isdwhs)
                    subitem.AppendChild(subqdelem)
                    '定额项目
                    subelem3 = xmlDoc.CreateElement("", "dexm", "")
                    subqdelem.AppendChild(subelem3)
                    '清单特征
                    subTzitem = xmlDoc.CreateElement("", "qdtz", "")
                    subqdelem.AppendChild(subTzitem)
                    Add_tz_node(subTzitem, Result.qd_no, Result)
                End If
                ' The total restarts with the new group's first row.
                floorCount = GetFloors(Result.floorfrom, Result.floorto)
                dorletor = Result.result
                ChangeValue(Result, isdwhs, dorletor)
                sumResult = floorCount * dorletor
                '-----------------------------------------------------------------------
            Else
                ' Within one fb_name, a new element starts when qd_no, remark or value differs
                ' from the open row. Rows equal in all three merge into the open element. Example:
                ' two such rows with floorCount 1 and quantity 2, then floorCount 2 and quantity
                ' 3, give a written total of 2 + 6 = 8.
                If Result.qd_no <> Resultb.qd_no OrElse Result.remark <> Resultb.remark OrElse Result.value <> Resultb.value Then '新建清单
                    If Result.pro.Contains("清单") Then
                        subqdelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
                    ElseIf Result.pro = "定额" Then
                        subDeelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
                    ElseIf Result.pro = "措施定额" Then
                        subDeelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
                    End If
                    ' After the previous total is written, Result moves to the new row, so the
                    ' next flush targets the elements created below.
                    Result = Resultb
                    If Result.pro = "清单" Then
                        currQdno = Result.qd_no

                        subqdelem = xmlDoc.CreateElement("", "qd", "")
                        fldType = Result.qd_na
                        Dim newQd04 = GetQDNb(col, Result.qd_no, isbmcp)
                        Add_xmlemel(subqdelem, newQd04, fldType, Result.dw, 0, isdwhs)
                        subelem1.AppendChild(subqdelem)
                        '定额项目
                        subelem3 = xmlDoc.CreateElement("", "dexm", "")
                        subqdelem.AppendChild(subelem3)

                        '清单特征
                        subTzitem = xmlDoc.CreateElement("", "qdtz", "")
                        subqdelem.AppendChild(subTzitem)
                        Add_tz_node(subTzitem, Result.qd_no, Result)
                        '工程量需要计算。
                    ElseIf Result.pro = "定额" Then
                        ' Consecutive 定额 rows with the same parent share one qd and dexm. currQdno
                        ' also holds the code of the last 清单 row, so a 定额 whose parent_no matches
                        ' it goes into that 清单's dexm. Example: 清单 Q1 followed by 定额 with parent
                        ' Q1 puts the de under Q1's qd.
                        If Result.parent_no <> currQdno Then
                            currQdno = Result.parent_no
                            subqdelem = xmlDoc.CreateElement("", "qd", "")
                            Add_xmlemel(subqdelem, Result.parent_no, Result.Parent_name, "", 0, isdwhs)
                            subelem1.AppendChild(subqdelem)
                            subelem3 = xmlDoc.CreateElement("", "dexm", "")
                            subqdelem.AppendChild(subelem3)

                            '清单特征
                            subTzitem = xmlDoc.CreateElement("", "qdtz", "")
                            subqdelem.AppendChild(subTzitem)
                            Add_tz_node(subTzitem, Result.parent_no, Result)
                        End If

                        subDeelem = xmlDoc.CreateElement("", "de", "")
                        fldType = Result.qd_na
                        PubJssClass.GetDeNamedqmode(fldType, Result.remark)
                        Add_xmlemel(subDeelem, Result.qd_no, fldType, Result.dw, 0, isdwhs)
                        subelem3.AppendChild(subDeelem)
                        '工程量需要计算。
                    ElseIf Result.pro = "措施清单" Then

                        currQdno = Result.qd_no
                        subqdelem = xmlDoc.CreateElement("", "qd", "")
                        fldType = Result.qd_na
                        Dim newQd04 = GetQDNb(col, Result.qd_no, isbmcp)
                        Add_xmlemel(subqdelem, newQd04, fldType, Result.dw, 0, isdwhs)
                        subitem.AppendChild(subqdelem)
                        '定额项目
                        subelem3 = xmlDoc.CreateElement("", "dexm", "")
                        subqdelem.AppendChild(subelem3)
                        '清单特征
                        subTzitem = xmlDoc.CreateElement("", "qdtz", "")
                        subqdelem.AppendChild(subTzitem)
                        Add_tz_node(subTzitem, Result.qd_no, Result)
                        '工程量需要计算。
                    Else
                        ' A row whose kind is none of the three handled kinds, such as 措施定额, is
                        ' added as a de to whichever dexm was created last.
                        subDeelem = xmlDoc.CreateElement("", "de", "")
                        fldType = Result.qd_na
                        PubJssClass.GetDeNamedqmode(fldType, Result.remark)
                        Add_xmlemel(subDeelem, Result.qd_no, fldType, Result.dw, 0, isdwhs)
                        subelem3.AppendChild(subDeelem)
                    End If
                    floorCount = GetFloors(Result.floorfrom, Result.floorto)
                    dorletor = Result.result
                    ChangeValue(Result, isdwhs, dorletor)
                    sumResult = floorCount * dorletor
                Else
                    ' In a merged row only the quantity is used. Its other fields do not change
                    ' the XML already written.
                    Result = Resultb
                    floorCount = GetFloors(Result.floorfrom, Result.floorto)
                    dorletor = Result.result
                    ChangeValue(Result, isdwhs, dorletor)
                    sumResult = sumResult + floorCount * dorletor
                End If
            End If
            ' The last row's pending total is written after it has been handled. Earlier elements
            ' got their totals when the key changed.
            If i = orderlist.Count - 1 Then
                If Result.pro.Contains("清单") Then
                    subqdelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
                ElseIf Result.pro = "定额" Then
                    subDeelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
                ElseIf Result.pro = "措施定额" Then
                    subDeelem.Attributes(3).InnerXml = PubJssClass.CTDbl(sumResult)
                End If

            End If
        Next

    End Sub
    ''' <summary>
    ''' dorletor must stay the fourth attribute, because AddNodes overwrites it through Attributes(3). lb
    ''' is always "合价" and tzf always empty.
    ''' </summary>
    Private Sub Add_xmlemel(ByRef xmlemel As XmlElement, qdno As String, qdname As String, dw As String, dorletor As Double, isdwhs As Boolean)
        ' The three-argument SetAttribute overload is used with an empty namespace, so all
        ' attributes are plain, unqualified names.
        xmlemel.SetAttribute("bh", "", qdno)
        xmlemel.SetAttribute("mc", "", qdname)
        xmlemel.SetAttribute("dw", "", dw)
        '单位换算，根据单位内容决定。
        If isdwhs Then

            ' The number before the first "m" in dw is the divisor. For example, "100m2" turns 250
            ' into 2.5. A unit like "m3" has an empty prefix and is left as is. A zero or
            ' non-numeric prefix also leaves dorletor unchanged.
            If Not dw Is Nothing AndAlso dw.Contains("m") Then
                Dim numstr = dw.Substring(0, dw.IndexOf("m"))
                If IsNumeric(numstr) AndAlso CDbl(numstr) <> 0 Then
                    dorletor = dorletor / CDbl(numstr)
                    xmlemel.SetAttribute("dorletor", "", dorletor.ToString)
                Else
                    xmlemel.SetAttribute("dorletor", "", dorletor.ToString)
                End If
            Else
                xmlemel.SetAttribute("dorletor", "", dorletor.ToString)
            End If
        Else
            ' Without unit conversion, the quantity is written as given.
            xmlemel.SetAttribute("dorletor", "", dorletor.ToString)
        End If

        xmlemel.SetAttribute("lb", "", "合价")
        xmlemel.SetAttribute("tzf", "", "")
    End Sub

    ''' <summary>
    ''' 将数据进行单位换算。
    ''' </summary>
    ''' <param name="dataRlt"></param>
    ''' <param name="isdwhs"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Sub ChangeValue(dataRlt As DataResluts, isdwhs As Boolean, ByRef value As Double)
        ' Uses the same divisor rule as Add_xmlemel, but only changes the value. Example: dw
        ' "1000m3" turns 2500 into 2.5, while "km" has the non-numeric prefix "k" and "t" has no
        ' "m", so both leave the value unchanged.
        If isdwhs = False Then Exit Sub
        Dim sunfunm = dataRlt.dw
        If Not sunfunm Is Nothing AndAlso sunfunm.Contains("m") Then
            Dim numstr = sunfunm.Substring(0, sunfunm.IndexOf("m"))
            If IsNumeric(numstr) AndAlso CDbl(numstr) <> 0 Then
                value = value / CDbl(numstr)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Both calls end in ReadPrjTQD reading the same properties. ReadPrjTQD reassigns qd before
    ''' adding the suffix, so the second call gives the same values instead of adding the suffix
    ''' twice.
    ''' </summary>
    Private Sub GetTQD(ele As Element, TQQType As String, ByRef tqd As String, ByRef tlx As String, ByRef qtcz As String, ByRef snsjqd As String)
        GetPrjProperTQDValue(TQQType, ele, PubModule.m_doc, tqd, tlx, qtcz, snsjqd)
        ReadPrjTQD(ele, tqd, tlx)
    End Sub
    Private Sub GetPrjProperTQDValue(typeName As String, ele As Element, doc As Document, ByRef tqd As String, ByRef tlx As String, ByRef qtcz As String, ByRef snsjqd As String)
        ReadPrjTQD(ele, tqd, tlx)
    End Sub

    Private Sub ReadPrjTQD(ele As Element, ByRef qd As String, ByRef czlx As String)
        ' The properties are read from the Revit document held in PubModule.m_doc, not from a
        ' document passed in.
        qd = GetPropertyValue(ele, "强度", PubModule.m_doc)
        czlx = GetPropertyValue(ele, "材质类型", PubModule.m_doc)
        Dim midi = GetPropertyValue(ele, "密实性", PubModule.m_doc)
        ' A 密实性 value of exactly 是 appends 密实 to the strength, e.g. C30 becomes C30密实.
        If midi = "是" Then
            qd = qd + "密实"
        End If

    End Sub

    ''' <summary>
    ''' Finds the element that gives elem its level. It tries LevelId first, then the generating
    ''' level of a group's owner view, then a level-reference parameter, and returns Nothing when
    ''' none applies.
    ''' </summary>
    Private Function GetElementElevation(doc As Document, elem As Element) As Element
        Dim btmLevelId As ElementId = elem.LevelId
        ' An IntegerValue of -1 is the invalid ElementId, meaning the element has no LevelId of
        ' its own.
        If Not btmLevelId.IntegerValue = (-1) Then
            Dim btmLevel As [Level] = doc.GetElement(btmLevelId)
            Return btmLevel
        Else
            If TypeOf elem Is Group Then
                Dim vid As ElementId = elem.OwnerViewId
                Dim view1 As View = doc.GetElement(vid)
                Dim viewlevel = view1.GenLevel
                Dim btmLevelId1 = viewlevel.Id
                Return doc.GetElement(btmLevelId1)
            End If
            ' A stair landing or run is replaced by its parent stairs, whose parameters are then
            ' searched. A Nothing parent returns Nothing.
            If (TypeOf elem Is Architecture.StairsLanding) Then
                elem = CType(elem, Architecture.StairsLanding).GetStairs
            ElseIf (TypeOf elem Is Architecture.StairsRun) Then
                elem = CType(elem, Architecture.StairsRun).GetStairs
            End If
            If elem Is Nothing Then
                Return Nothing
            End If
            Dim bo As ElementId = Nothing
            ' The first parameter with one of the three level names wins, in the order the
            ' Parameters set enumerates them.
            For Each param1 In elem.Parameters
                Dim ppl = CType(param1, Parameter)
                Dim strname = ppl.Definition.Name
                If strname = "参照标高" OrElse strname = "标高" OrElse strname = "底部标高" Then
                    bo = ppl.AsElementId
                    Return doc.GetElement(bo)
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Appends a numbered feature list to qdname, one "(n)" entry per line. Entries come from
    ''' database feature rows when bgisaz is True, then a concrete-strength fallback, then the
    ''' remark items.
    ''' </summary>
    Public Shared Sub GetTz(ByVal qd_no As String,
                                                    ByVal result As DataResluts, ByRef qdname As String,
                                                    ByRef TQD As String, ByVal remark As String, bgisaz As Boolean)
        Dim tmwa = ""
        Dim TQDValue As String = ""
        Dim TextValue As String = ""
        Dim col = New Collection
        ' col and col1 are indexed by key below, and a VB Collection throws on a missing key. The
        ' keys used must therefore be supplied by GetTZValue and ReadPrjParam.
        PubJssClass.GetTZValue(TQD, col)

        Dim wtsd As String = ""
        Dim wstsd = remark
        Dim items() As String = Nothing
        ' The remark is split on commas, with full-width commas normalized first. The item
        ' containing 挖土深度, with that word removed, becomes the excavation depth text.
        If Not wstsd = "" Then
            wstsd = wstsd.Replace("，", ",")
            items = wstsd.Split(",")
            For ii = 0 To items.Length - 1
                If items(ii).Contains("挖土深度") Then
                    wtsd = items(ii).Replace("挖土深度", "")
                    Exit For
                End If
            Next
        End If

        Dim hasWstd As Boolean = False
        Dim hasHntqd As Boolean = False
        Dim hasTz As Integer = 0

        If bgisaz Then
            Dim col1 = New Collection
            PubJssClass.ReadPrjParam(result.fid, col1)
            Dim dsSheet As DataSet = Nothing
            Dim sqlText As String = " select tz_na,tz_nr,islook from sys_qd_xmtz2 where fx_no=? order by orderid  "
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.SqlParameters.Add(qd_no, Nothing, Nothing, Nothing)
            ' On a failed query the sub returns before qdname has been touched.
            If PubModule.g_db.QueryInterfacePara(sqlText, dsSheet, "工程量清单表的清单号出错") = False Then
                Exit Sub
            End If
            ' The line break is added as soon as the query succeeds, even if no entry follows.
            qdname += vbCrLf
            For ik = 0 To dsSheet.Tables(0).Rows.Count - 1
                ' Rows with a null name or content are skipped entirely and take no number.
                If IsDBNull(dsSheet.Tables(0).Rows(ik)(0)) Or IsDBNull(dsSheet.Tables(0).Rows(ik)(1)) Then
                    Continue For
                End If
                TQDValue = dsSheet.Tables(0).Rows(ik)(0)
                TextValue = dsSheet.Tables(0).Rows(ik)(1)
                ' Content for these names comes from project values instead of the database. The
                ' concrete grade is replaced only when TQD is not blank, and setting hasHntqd then
                ' suppresses the volume fallback below.
                If TQDValue = "混凝土强度等级" And Trim(TQD) <> "" Then
                    TextValue = col("砼强度").ToString
                    hasHntqd = True
                End If
                If TQDValue = "混凝土种类" Then
                    TextValue = col("混凝土种类").ToString
                End If
                If TQDValue = "土壤类别" Then
                    TextValue = col1("土壤类别").ToString
                End If
                If TQDValue = "挖土机械" Then
                    TextValue = col1("挖土机械").ToString
                End If
                If TQDValue = "挖土深度" Then
                    hasWstd = True
                    TextValue = wtsd
                End If
                ' An entry whose final content is empty is dropped, so numbering only counts
                ' entries actually written.
                If TextValue = "" Then
                    Continue For
                End If

                ' With islook set and a non-blank name, the entry reads "(n)name:content", e.g.
                ' "(2)土壤类别:x". Otherwise only "(n)content" is written.
                If dsSheet.Tables(0).Rows(ik).Item("islook") Then
                    If CType(dsSheet.Tables(0).Rows(ik)(0), String).Trim.Length = 0 Then
                        If hasTz = 0 Then
                            hasTz += 1
                            tmwa = "(" + hasTz.ToString + ")" + TextValue
                        Else
                            hasTz += 1
                            tmwa = tmwa + vbCrLf + "(" + hasTz.ToString + ")" + TextValue
                        End If
                    Else
                        If hasTz = 0 Then
                            hasTz += 1
                            tmwa = "(" + hasTz.ToString + ")" + TQDValue + ":" + TextValue
                        Else
                            hasTz += 1
                            tmwa = tmwa + vbCrLf + "(" + hasTz.ToString + ")" + TQDValue + ":" + TextValue
                        End If
                    End If
                Else
                    If hasTz = 0 Then
                        hasTz += 1
                        tmwa = "(" + hasTz.ToString + ")" + TextValue
                    Else
                        hasTz += 1
                        tmwa = tmwa + vbCrLf + "(" + hasTz.ToString + ")" + TextValue
                    End If
                End If
            Next
            dsSheet.Dispose()
            dsSheet = Nothing
        End If


        ' If no row supplied the concrete grade and the item is counted by volume, the grade from
        ' TQD is added as its own numbered entry when it is not empty.
        Dim htqdvalue = ""
        If hasHntqd = False Then
            If result.countitem.Contains("体积") Then
                htqdvalue = col("砼强度").ToString
                If htqdvalue <> "" Then
                    If hasTz = 0 Then
                        hasTz += 1
                        tmwa = "(" + hasTz.ToString + ")" + htqdvalue
                    Else
                        hasTz += 1
                        tmwa = tmwa + vbCrLf + "(" + hasTz.ToString + ")" + htqdvalue
                    End If
                End If
            End If
        End If
        ' Each non-empty remark item becomes an entry. A depth item is skipped only when a 挖土深度
        ' row already used it. Example: remark "a，挖土深度2m" with no depth row adds "(k)a" and
        ' "(k+1)挖土深度2m".
        If items IsNot Nothing Then
            For ii = 0 To items.Length - 1
                Dim item = items(ii)
                If item = "" Then Continue For
                If item.Contains("挖土深度") Then
                    If hasWstd = True Then
                        Continue For
                    End If
                End If
                If hasTz = 0 Then
                    hasTz += 1
                    tmwa = "(" + hasTz.ToString + ")" + item
                Else
                    hasTz += 1
                    tmwa = tmwa + vbCrLf + "(" + hasTz.ToString + ")" + item
                End If
            Next
        End If
        ' qdname is only extended when at least one entry was built.
        If tmwa <> "" Then
            qdname = qdname + tmwa
        End If
    End Sub
    ''' <summary>
    ''' Appends tzxm children to a qdtz element, each with bh as a running index from 1, mc as the
    ''' feature name and nr as its content.
    ''' </summary>
    Private Sub Add_tz_node(ByRef xmlemel As XmlElement, qdno As String, result As DataResluts)
        Dim doc = xmlemel.OwnerDocument
        Dim TQDValue As String = ""
        Dim TextValue As String = ""
        Dim col = New Collection
        ' As in GetTz, the keyed lookups below require GetTZValue and ReadPrjParam to have
        ' supplied the keys used.
        PubJssClass.GetTZValue(result.TQD, col)
        Dim col1 = New Collection
        PubJssClass.ReadPrjParam(result.fid, col1)
        ' With a nonzero quantity, features come from the remark when there is one, otherwise from
        ' the database. With a zero quantity, database rows always come first and remark items are
        ' appended after them as custom features.
        If result.result <> 0 Then
            Dim subitem As XmlElement = Nothing
            TQDValue = ""
            TextValue = ""
            Dim index As Integer = 1

            Dim hasWstd As Boolean = False
            Dim hasHntqd As Boolean = False
            Dim wtsd As String = ""
            Dim wstsd = result.remark
            Dim items() As String = Nothing
            If Not wstsd = "" Then
                wstsd.Replace("，", ",")
                ' In this branch the remark is a list of features separated by ∑, each written as
                ' name∈content. Example: "A∈1∑B∈2" gives tzxm bh 1 mc A nr 1, then bh 2 mc B nr 2.
                items = wstsd.Split("∑")
                For ii = 0 To items.Length - 1
                    If items(ii).Contains("挖土深度") Then
                        wtsd = items(ii).Replace("挖土深度", "")
                        Exit For
                    End If
                Next
            End If
            If items IsNot Nothing Then
                For i = 0 To items.Length - 1
                    Dim item = items(i)
                    If item = "" OrElse item = " " Then
                        Continue For
                    End If
                    Dim items2() = item.Split("∈")
                    TQDValue = items2(0)
                    If items2.Length > 1 Then
                        TextValue = items2(1)
                    End If
                    ' Matching here uses Contains, so a name that only includes one of these
                    ' phrases is still overridden. Unlike GetTz, the concrete grade is taken from
                    ' TQD whether or not it is blank.
                    If TQDValue.Contains("混凝土强度等级") Then
                        TextValue = col("砼强度").ToString
                        hasHntqd = True
                    End If
                    If TQDValue.Contains("混凝土种类") Then
                        TextValue = col("混凝土种类").ToString
                    End If
                    If TQDValue.Contains("土壤类别") Then
                        TextValue = col1("土壤类别").ToString
                    End If
                    If TQDValue.Contains("挖土机械") Then
                        TextValue = col1("挖土机械").ToString
                    End If
                    If TQDValue.Contains("挖土深度") Then
                        hasWstd = True
                        TextValue = wtsd
                    End If

                    subitem = doc.CreateElement("", "tzxm", "")
                    xmlemel.AppendChild(subitem)
                    subitem.SetAttribute("bh", "", index)
                    subitem.SetAttribute("mc", "", TQDValue)
                    subitem.SetAttribute("nr", "", TextValue)
                    index = index + 1
                Next
            Else
                ' The database rows for the bill code come from GetTzDs. No tzxm is added when it
                ' leaves ds Nothing or returns no rows.
                Dim ds As DataSet = Nothing
                GetTzDs(qdno, ds)
                If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                    Exit Sub
                End If

                If Not wstsd = "" Then
                    wstsd.Replace("，", ",")
                    items = wstsd.Split(",")
                    For ii = 0 To items.Length - 1
                        If items(ii).Contains("挖土深度") Then
                            wtsd = items(ii).Replace("挖土深度", "")
                            Exit For
                        End If
                    Next
                End If
                Dim hasWstdFlag As Integer = 0
                Dim hasHntqdFlag As String = ""
                For iii As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    ' Rows with a null name are skipped, and a null content becomes an empty nr.
                    If IsDBNull(ds.Tables(0).Rows(iii)(0)) Then
                        Continue For
                    End If
                    TQDValue = ds.Tables(0).Rows(iii)(0)
                    TextValue = ""
                    If Not IsDBNull(ds.Tables(0).Rows(iii)(1)) Then
                        TextValue = ds.Tables(0).Rows(iii)(1)
                    End If

                    If TQDValue.Contains("混凝土强度等级") Then
                        TextValue = col("砼强度").ToString
                        hasHntqd = True
                    End If
                    If TQDValue.Contains("混凝土种类") Then
                        TextValue = col("混凝土种类").ToString
                    End If
                    If TQDValue.Contains("土壤类别") Then
                        TextValue = col1("土壤类别").ToString
                    End If
                    If TQDValue.Contains("挖土机械") Then
                        TextValue = col1("挖土机械").ToString
                    End If
                    If TQDValue.Contains("挖土深度") Then
                        hasWstd = True
                        TextValue = wtsd
                    End If
                    subitem = doc.CreateElement("", "tzxm", "")
                    xmlemel.AppendChild(subitem)
                    subitem.SetAttribute("bh", "", index)
                    subitem.SetAttribute("mc", "", TQDValue)
                    subitem.SetAttribute("nr", "", TextValue)
                    index = index + 1
                Next
            End If
        Else
            ' A zero-quantity row needs database features. Without any, the remark items are not
            ' written either, because the sub exits here.
            Dim ds As DataSet = Nothing
            GetTzDs(qdno, ds)
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            Dim subitem As XmlElement = Nothing
            TQDValue = ""
            TextValue = ""
            Dim index As Integer = 1

            Dim hasWstd As Boolean = False
            Dim hasHntqd As Boolean = False
            Dim wtsd As String = ""
            Dim wstsd = result.remark
            Dim items() As String = Nothing
            ' Here the remark uses commas, not ∑/∈ pairs, and each item is taken whole as content.
            If Not wstsd = "" Then
                wstsd = wstsd.Replace("，", ",")
                items = wstsd.Split(",")
                For ii = 0 To items.Length - 1
                    If items(ii).Contains("挖土深度") Then
                        wtsd = items(ii).Replace("挖土深度", "")
                        Exit For
                    End If
                Next
            End If
            Dim hasWstdFlag As Integer = 0
            Dim hasHntqdFlag As String = ""

            For iii As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If IsDBNull(ds.Tables(0).Rows(iii)(0)) Then
                    Continue For
                End If
                TQDValue = ds.Tables(0).Rows(iii)(0)
                TextValue = ""
                If Not IsDBNull(ds.Tables(0).Rows(iii)(1)) Then
                    TextValue = ds.Tables(0).Rows(iii)(1)
                End If
                If TQDValue.Contains("混凝土强度等级") Then
                    TextValue = col("砼强度").ToString
                    hasHntqd = True
                End If
                If TQDValue.Contains("混凝土种类") Then
                    TextValue = col("混凝土种类").ToString
                End If
                If TQDValue.Contains("土壤类别") Then
                    TextValue = col1("土壤类别").ToString
                End If
                If TQDValue.Contains("挖土机械") Then
                    TextValue = col1("挖土机械").ToString
                End If
                If TQDValue.Contains("挖土深度") Then
                    hasWstd = True
                    TextValue = wtsd
                End If
                subitem = doc.CreateElement("", "tzxm", "")
                xmlemel.AppendChild(subitem)
                subitem.SetAttribute("bh", "", index)
                subitem.SetAttribute("mc", "", TQDValue)
                subitem.SetAttribute("nr", "", TextValue)
                index = index + 1
            Next
            wstsd = result.remark
            ' Remark items are added after the database rows. A depth item is skipped when a
            ' database row already carried 挖土深度.
            If items IsNot Nothing Then
                Dim iindex = 0
                For ii = 0 To items.Length - 1
                    Dim item = items(ii)
                    If item = "" Then Continue For
                    If item.Contains("挖土深度") Then
                        If hasWstd = True Then
                            Continue For
                        End If
                    End If
                    subitem = doc.CreateElement("", "tzxm", "")
                    xmlemel.AppendChild(subitem)
                    subitem.SetAttribute("bh", "", index)
                    iindex = iindex + 1
                    ' mc numbers only the remark items actually added, while bh continues the
                    ' shared index. Example: three database rows followed by remark "a,b" give bh
                    ' 4 and 5 with mc 自定义特征1 and 自定义特征2.
                    subitem.SetAttribute("mc", "", "自定义特征" + iindex.ToString)
                    subitem.SetAttribute("nr", "", items(ii))
                    index = index + 1
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' 根据清单号，获取特征的dataset
    ''' </summary>
    ''' <param name="qd_no"></param>
    ''' <param name="ds"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetTzDs(qd_no As String, ByRef ds As DataSet)
        ' This reads a different feature table from the one GetTz queries.
        Dim sqlText As String = " select tz_na,tz_nr,islook from sys_qd_xmtz2_Az where fx_no=? order by orderid  "
        ' PubModule.g_db keeps one shared parameter list, so it is cleared before the code is
        ' added; otherwise leftover parameters would bind to the ? placeholder.
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(qd_no, Nothing, Nothing, Nothing)
        If PubModule.g_db.QueryInterfacePara(sqlText, ds, "工程量清单表的清单号出错") = False Then
            Exit Sub
        End If
    End Sub



End Class
