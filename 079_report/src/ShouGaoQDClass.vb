' Turns a flat list of DataResluts rows into nested XML for calculation sheets. Each fb_name
' becomes a file element with a CALCJSX child, each item becomes an ITEM, and each floor block
' becomes a KITEM under that item's KONG. AddNodes sorts the rows, cuts them into groups with
' GetFZ, reorders some groups with OrderArraylist and joins them back into one list. It then walks
' that list once, closing a floor block when floorfrom changes and closing an item when its key or
' fb_name changes. AddLayerData expands a block into component rows, using ChuLiStr, AddTextKH and
' GetTwoLenString to shape the formula and position texts, while running totals stay in locals of
' AddNodes.
Imports System.Text
Imports System.Xml
Imports Func
Partial Public Class ShouGaoQDClass
    Inherits XmlOutBaseClass
    ''' <summary>
    ''' Marker texts written into output attributes: sameQdStr follows a 定额 total that equals its 清单
    ''' total, sameFloorStr follows a floor label written in short form, and ceng follows the floor
    ''' multiplier in AddLayerData formulas.
    ''' </summary>
    Dim sameQdStr As String = "[同上清单计算式]"
    Dim sameFloorStr As String = "[同上楼层计算式]"
    Dim ceng As String = "[层]"
    ''' <summary>
    ''' Passed to PubJssClass.GetReMark and GetDeNamedqmode each time a 定额, 措施清单 or 措施定额 name is
    ''' built. Nothing in this class adds to it.
    ''' </summary>
    Public addfloorcol As Collection = New Collection
    Public Sub New()

    End Sub


    ''' <summary>
    ''' Returns the group that starts at sIndex in relist and moves sIndex past it. The caller's Do
    ''' While loop keeps calling until False comes back. Each successful call moves sIndex forward
    ''' by at least one, because the first row always matches itself.
    ''' </summary>
    Private Function GetFZ(ByVal list As ArrayList, ByRef sIndex As Integer, ByRef relist As ArrayList) As Boolean
        ' relist is cleared first so that a False return never hands back the list from an earlier
        ' call.
        relist = Nothing
        If list Is Nothing Then Return False
        ' When sIndex has reached list.Count there is no group left, and the False return ends the
        ' grouping loop in AddNodes.
        If list.Count - 1 < sIndex Then
            Return False
        End If
        ' The group's first row; its pro decides which rows are gathered with it.
        Dim temp As DataResluts = list(sIndex)
        Dim temp1 As DataResluts
        Dim temp2 As DataResluts
        Dim temp3 As DataResluts
        relist = New ArrayList
        ' A 清单 row takes every following row that shares its qd_no or names it as parent_no, and
        ' stops at the first row that does neither. For qd_no A, then rows with parent_no A, then
        ' qd_no B, the group ends just before B.
        If temp.pro = "清单" Then
            ' sIndex itself is the loop counter, so Exit For leaves it on the first row outside
            ' the group and a full run leaves it at list.Count. Either way, the next call starts
            ' there.
            For sIndex = sIndex To list.Count - 1
                temp1 = CType(list(sIndex), DataResluts)
                If temp1.qd_no = temp.qd_no Then
                    relist.Add(list(sIndex))
                Else
                    If temp1.parent_no = temp.qd_no Then
                        relist.Add(list(sIndex))
                    Else
                        Exit For
                    End If
                End If
            Next
        ElseIf temp.pro = "定额" Then
            ' A 定额 row gathers only the consecutive rows that have the same qd_no.
            For sIndex = sIndex To list.Count - 1
                temp2 = CType(list(sIndex), DataResluts)
                If temp2.qd_no <> temp.qd_no Then
                    Exit For
                Else
                    relist.Add(list(sIndex))
                End If
            Next
        Else
            ' Any other pro value takes every remaining row, so its group is always the last one.
            For sIndex = sIndex To list.Count - 1
                temp3 = CType(list(sIndex), DataResluts)
                relist.Add(list(sIndex))
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' 排序
    ''' </summary>
    ''' <param name="list"></param>
    ''' <remarks></remarks>
    Private Sub OrderArraylist(ByRef list As ArrayList)
        If list.Count = 0 Then Exit Sub
        Dim dr As DataResluts = list(0)
        ' Only a group led by a 清单 row with a non-empty TQD and a countitem containing 体积 is
        ' reordered, using LocalCompareQD. Every other group keeps the order from the sort in
        ' AddNodes, and an empty group returns at once.
        If dr.pro = "清单" Then
            If dr.TQD <> "" Then

                If dr.countitem.Contains("体积") Then
                    list.Sort(New LocalCompareQD)
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Sorts and regroups the rows, then writes one file/CALCJSX block per fb_name. For each item
    ''' it writes floor rows into KONG and sets the item's dorletor to the total over all floors.
    ''' </summary>
    Public Overrides Sub AddNodes(ByVal grouplist As ArrayList, ByVal classtype As String, ByRef xmlelem As System.Xml.XmlElement)
        ' The base class runs first, even for a Nothing or empty list, before this class adds
        ' anything.
        MyBase.AddNodes(grouplist, classtype, xmlelem)
        If grouplist Is Nothing Then Exit Sub
        If grouplist.Count = 0 Then Exit Sub
        Dim fbs As New FbCSQddeReverserClass
        ' This sort must come before grouping, because GetFZ gathers only consecutive rows.
        grouplist.Sort(fbs)
        Dim qdno As String
        Dim qdrow As XmlElement
        Dim qdname As String
        Dim qdmlrow As XmlElement

        Dim preresult As Double
        Dim dr As DataResluts
        Dim allgclstr As String
        Dim allgclstr2 As Double
        Dim chdnode As XmlNode
        Dim jssstr, pforattr1 As String

        Dim temp As DataResluts

        Dim curertrow As XmlElement
        Dim count As Integer = 0
        Dim newlist As New ArrayList
        Dim begidx As Integer

        Dim chdnodelist As XmlNodeList
        Dim shouzifstr As String
        Dim layercount As Double
        Dim qdresult As Double
        Dim layercount2 As Integer
        Dim rowindex As Integer
        Dim tempstr2 As String
        Dim orderindex As Integer

        Dim orderlist As ArrayList

        ' Rebuilds the list one group at a time, so OrderArraylist can reorder rows inside a group
        ' without moving them to another group. Groups follow on from each other, so newlist ends
        ' up with every row of grouplist.
        Do While GetFZ(grouplist, count, orderlist)
            If orderlist IsNot Nothing Then
                If orderlist.Count <> 0 Then
                    OrderArraylist(orderlist)
                    For orderindex = 0 To orderlist.Count - 1
                        newlist.Add(orderlist(orderindex))
                    Next
                End If
            End If
        Loop

        Dim xmldoc As XmlDocument = xmlelem.OwnerDocument
        qdrow = xmldoc.CreateElement("", "ITEM", "")
        Dim ndlist As XmlElement = xmldoc.CreateElement("", "DELIST", "")
        Dim nrow As XmlElement = xmldoc.CreateElement("", "ITEM", "")
        ' layerdrow is where the next KITEM rows go. A 措施清单 item gets no KONG, so for that item
        ' layerdrow keeps pointing at an element that is not attached under it.
        Dim layerdrow As XmlElement = xmldoc.CreateElement("", "KONG", "")
        Dim layerrow As XmlElement = xmldoc.CreateElement("", "KITEM", "")
        tempstr2 = ""
        qdno = ""
        ' newlist has at least one row here, because grouplist is not empty and each group holds
        ' at least its first row.
        temp = newlist(0)

        ' Each fb_name gets its own file element, named classtype, with a CALCJSX container. The
        ' first is opened here and later ones in the fb_name branch of the loop.
        curertrow = xmldoc.CreateElement("", "file", "")
        curertrow.SetAttribute("name", "", classtype)
        xmlelem.AppendChild(curertrow)
        qdmlrow = xmldoc.CreateElement("", "CALCJSX", "")
        curertrow.AppendChild(qdmlrow)

        ' Running values start from the first row. preresult is the item total over all its
        ' floors, allgclstr2 is the current floor block's quantity, allgclstr is the '+'-joined
        ' text of block totals and jssstr is the current block's formula.
        preresult = ComponentMath.CTDbl(temp.result)
        allgclstr2 = ComponentMath.CTDbl(temp.result)
        allgclstr = ""
        jssstr = ""
        ' -1 means that no fully written block exists yet (layercount) and that no 清单 total is
        ' available for comparison (qdresult).
        layercount = -1
        qdresult = -1
        ' A 清单 item carries its own KONG for floor rows. qdno tracks its code so that 定额 rows
        ' naming it as parent_no can nest under it later.
        If temp.pro = "清单" Then
            qdno = temp.qd_no
            qdrow = xmldoc.CreateElement("", "ITEM", "")
            qdname = temp.qd_na
            PubJssClass.GetsgQdName(qdname, temp.TQD, temp.remark)
            GetTz(temp.qd_no, temp.value, temp.remark, tempstr2)
            Add_xmlemel(qdrow, temp.qd_no, qdname, temp.dw, 0, "", tempstr2)

            qdmlrow.AppendChild(qdrow)
            layerdrow = xmldoc.CreateElement("", "KONG", "")
            qdrow.AppendChild(layerdrow)
        ElseIf temp.pro = "定额" Then
            qdno = temp.parent_no
            qdrow = xmldoc.CreateElement("", "ITEM", "")


            GetTz(temp.qd_no, temp.value, temp.remark, tempstr2)
            Add_xmlemel(qdrow, temp.parent_no, temp.Parent_name, "", 0, "", tempstr2)
            qdmlrow.AppendChild(qdrow)
            ndlist = xmldoc.CreateElement("", "DELIST", "")

            qdrow.AppendChild(ndlist)

            nrow = xmldoc.CreateElement("", "ITEM", "")
            qdname = temp.qd_na
            pforattr1 = PubJssClass.GetReMark(temp, addfloorcol)
            PubJssClass.GetDeNamedqmode(qdname, pforattr1, addfloorcol)
            Add_xmlemel(nrow, temp.qd_no, qdname, temp.dw, 0, "", "")
            ndlist.AppendChild(nrow)
            layerdrow = xmldoc.CreateElement("", "KONG", "")
            nrow.AppendChild(layerdrow)
        ElseIf temp.pro = "措施清单" Then
            qdno = temp.qd_no
            qdrow = xmldoc.CreateElement("", "ITEM", "")
            qdname = temp.qd_na
            pforattr1 = PubJssClass.GetReMark(temp, addfloorcol)
            GetTz(temp.qd_no, temp.value, temp.remark, tempstr2)
            PubJssClass.GetDeNamedqmode(qdname, pforattr1, addfloorcol)
            Add_xmlemel(qdrow, temp.qd_no, qdname, temp.dw, 0, "", tempstr2)
            qdmlrow.AppendChild(qdrow)
        End If
        ' With a single row the loop below never runs, so that row is finished here. Its dorletor
        ' is the multiplied block quantity, which equals preresult plus the extra floors.
        If newlist.Count = 1 Then
            If temp.floorfrom <> temp.floorto Then
                ' When either bound is -100, floors are counted from PaperClass.GetMinLay through
                ' floorto. Otherwise layercount2 is the number of floors beyond the first, and
                ' both totals grow by layercount2 + 1 copies. For floors 2 to 5 and a quantity of
                ' 10, layercount2 is 3, preresult becomes 10 + 30 = 40 and allgclstr2 becomes 10 ×
                ' 4 = 40.
                If temp.floorfrom = -100 Or temp.floorto = -100 Then

                    layercount2 = Math.Abs(temp.floorto - PaperClass.GetMinLay) + 1
                Else
                    layercount2 = Math.Abs(temp.floorto - temp.floorfrom)
                End If

                preresult = preresult + allgclstr2 * layercount2
                allgclstr2 = allgclstr2 * (layercount2 + 1)
                shouzifstr = GetFloorStr(temp.floorfrom) & "-" & GetFloorStr(temp.floorto) & "层"
            Else
                ' A single floor equal to PubJssClass.SgFloornum is labelled PubJssClass.ShouG
                ' instead of by its floor number.
                If temp.floorfrom = PubJssClass.SgFloornum Then
                    shouzifstr = PubJssClass.ShouG
                Else
                    shouzifstr = GetFloorStr(temp.floorfrom) & "层"
                End If

            End If

            If allgclstr = "" Then
                allgclstr = ComponentMath.CTDbl(allgclstr2)
            Else
                allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
            End If

            If temp.pro = "清单" Then
                ' For a single-row 清单 item, the item's dorletor is set to the block total straight
                ' away. The one KITEM then receives the row's component data.
                qdrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(allgclstr2)
                layerrow = xmldoc.CreateElement("", "KITEM", "")
                layerrow.SetAttribute("mc", "", shouzifstr)

                layerdrow.AppendChild(layerrow)
                AddLayerData(0, 0, newlist, layerdrow)
            ElseIf temp.pro = "定额" Then
                ' The 定额 case writes the total on the inner quota ITEM, because that is the
                ' element that owns the KONG.
                nrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(allgclstr2)
                layerrow = xmldoc.CreateElement("", "KITEM", "")

                layerrow.SetAttribute("mc", "", shouzifstr)
                layerdrow.AppendChild(layerrow)

                AddLayerData(0, 0, newlist, layerdrow)
            ElseIf temp.pro = "措施清单" Then
            End If

        End If
        begidx = 0
        ' Each pass compares dr with temp, the latest row of the open floor block. It then merges
        ' dr into that block, closes the block, or closes the block and the item. Only after that
        ' does it check whether dr is the last row.
        For rowindex = 1 To newlist.Count - 1
            dr = newlist(rowindex)
            ' A new fb_name closes the open block and item, then opens a new file element whose
            ' first item is dr.
            If temp.fb_name <> dr.fb_name Then
                If temp.floorfrom <> temp.floorto Then
                    If temp.floorfrom = -100 Or temp.floorto = -100 Then

                        layercount2 = Math.Abs(temp.floorto - PaperClass.GetMinLay) + 1
                    Else
                        layercount2 = Math.Abs(temp.floorto - temp.floorfrom)

                    End If

                    ' The first row's quantity is already in preresult, so only the extra floors
                    ' are added here.
                    preresult = preresult + allgclstr2 * layercount2

                    shouzifstr = GetFloorStr(temp.floorfrom) & "-" & GetFloorStr(temp.floorto) & "层"
                    ' & binds more loosely than +, so the multiplier in the text is layercount2 +
                    ' 1. A quantity of 10 over 3 extra floors gives jssstr "10×4".
                    jssstr = ComponentMath.CTDbl(allgclstr2) & "×" & layercount2 + 1

                    ' A floor block whose per-floor quantity matches the last fully written block
                    ' within 0.001 is written as one KITEM marked with sameFloorStr. That row
                    ' carries dorletor and jss directly and has no per-component rows.
                    If Math.Abs(allgclstr2 - layercount) > 0.001 Then

                        ' layercount keeps the per-floor quantity of this fully written block,
                        ' before multiplication, so the next block can be compared with it.
                        layercount = allgclstr2
                        allgclstr2 = allgclstr2 * (layercount2 + 1)
                        If allgclstr = "" Then
                            allgclstr = ComponentMath.CTDbl(allgclstr2)
                        Else
                            allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                        End If
                        layerrow = xmldoc.CreateElement("", "KITEM", "")
                        layerrow.SetAttribute("mc", "", shouzifstr)

                        layerdrow.AppendChild(layerrow)
                        ' The block covers begidx up to the row before dr, because dr already
                        ' belongs to the next item.
                        AddLayerData(begidx, rowindex - 1, newlist, layerdrow)
                    Else
                        allgclstr2 = allgclstr2 * (layercount2 + 1)
                        If allgclstr = "" Then
                            allgclstr = ComponentMath.CTDbl(allgclstr2)
                        Else
                            allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                        End If
                        layerrow = xmldoc.CreateElement("", "KITEM", "")
                        layerrow.SetAttribute("mc", "", shouzifstr & sameFloorStr)
                        layerrow.SetAttribute("dorletor", "", ComponentMath.CTDbl(allgclstr2))
                        layerrow.SetAttribute("jss", "", jssstr)
                        layerdrow.AppendChild(layerrow)

                    End If
                Else


                    ' A single-floor block is added to allgclstr without multiplication, and its
                    ' formula is just its quantity.
                    If allgclstr = "" Then
                        allgclstr = ComponentMath.CTDbl(allgclstr2)
                    Else
                        allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                    End If
                    jssstr = ComponentMath.CTDbl(allgclstr2)

                    ' SgFloornum blocks are always written in full and never update layercount.
                    ' They are therefore never shortened, and the next block is not compared with
                    ' them.
                    If temp.floorfrom = PubJssClass.SgFloornum Then
                        shouzifstr = PubJssClass.ShouG
                        layerrow = xmldoc.CreateElement("", "KITEM", "")
                        layerrow.SetAttribute("mc", "", shouzifstr)

                        layerdrow.AppendChild(layerrow)
                        AddLayerData(begidx, rowindex - 1, newlist, layerdrow)
                    Else
                        shouzifstr = GetFloorStr(temp.floorfrom) & "层"

                        ' Ordinary single floors use the same repeat check as ranges. If floors 3
                        ' and 4 each total 12, floor 3 is written with its component rows and sets
                        ' layercount to 12. Floor 4 then becomes one KITEM labelled with
                        ' sameFloorStr, carrying dorletor 12 and jss 12.
                        If Math.Abs(allgclstr2 - layercount) > 0.001 Then

                            layercount = allgclstr2
                            layerrow = xmldoc.CreateElement("", "KITEM", "")
                            layerrow.SetAttribute("mc", "", shouzifstr)

                            layerdrow.AppendChild(layerrow)
                            AddLayerData(begidx, rowindex - 1, newlist, layerdrow)
                        Else
                            layerrow = xmldoc.CreateElement("", "KITEM", "")
                            layerrow.SetAttribute("mc", "", shouzifstr & sameFloorStr)
                            layerrow.SetAttribute("dorletor", "", ComponentMath.CTDbl(allgclstr2))
                            layerrow.SetAttribute("jss", "", jssstr)
                            layerdrow.AppendChild(layerrow)

                        End If
                    End If
                End If
                ' Contains matches both 清单 and 措施清单, so either kind writes its total on qdrow.
                ' qdresult keeps that total for 定额 items that follow under the same parent.
                If temp.pro.Contains("清单") Then
                    qdrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(preresult)
                    qdresult = preresult
                ElseIf temp.pro = "定额" Then
                    ' A 定额 total within 0.001 of the last 清单 total is written as that total
                    ' followed by sameQdStr. RemoveAll then empties the item's KONG, dropping the
                    ' floor rows already written under it. While qdresult is -1, only a total
                    ' within 0.001 of -1 would match.
                    If Math.Abs(preresult - qdresult) <= 0.001 Then
                        nrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(qdresult)
                        nrow.Attributes("jss").InnerXml = PubJssClass.CTDbl(qdresult) & sameQdStr
                        layerdrow.RemoveAll()
                    Else
                        nrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(preresult)
                    End If
                ElseIf temp.pro = "措施定额" Then
                    ' A 措施定额 item also gets the joined block totals as its jss, but only when it
                    ' is closed by an fb_name change.
                    nrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(preresult)
                    nrow.Attributes("jss").InnerXml = allgclstr
                End If

                ' dr opens the next block, and begidx marks its first row for AddLayerData.
                begidx = rowindex

                temp = dr
                '如果是定额就要查询上一个工程量是多少 如果不一样要生成计算式 反之如果一样 只显示回写
                curertrow = xmldoc.CreateElement("", "file", "")
                curertrow.SetAttribute("name", "", classtype)
                xmlelem.AppendChild(curertrow)
                qdmlrow = xmldoc.CreateElement("", "CALCJSX", "")
                curertrow.AppendChild(qdmlrow)
                ' Everything restarts from dr. qdresult is reset so that no 定额 item in the new
                ' file is compared with a 清单 total from the previous file.
                preresult = temp.result
                allgclstr2 = temp.result
                qdresult = -1
                layercount = -1
                allgclstr = ""
                jssstr = ""
                If temp.pro = "清单" Then
                    qdno = temp.qd_no
                    qdrow = xmldoc.CreateElement("", "ITEM", "")
                    qdname = temp.qd_na
                    PubJssClass.GetsgQdName(qdname, temp.TQD, temp.remark)
                    GetTz(temp.qd_no, temp.value, temp.remark, tempstr2)
                    Add_xmlemel(qdrow, temp.qd_no, qdname, temp.dw, 0, "", tempstr2)

                    qdmlrow.AppendChild(qdrow)
                    layerdrow = xmldoc.CreateElement("", "KONG", "")
                    qdrow.AppendChild(layerdrow)
                ElseIf temp.pro = "定额" Then
                    qdno = temp.parent_no
                    qdrow = xmldoc.CreateElement("", "ITEM", "")

                    GetTz(temp.qd_no, temp.value, temp.remark, tempstr2)
                    Add_xmlemel(qdrow, temp.parent_no, temp.Parent_name, "", 0, "", tempstr2)
                    qdmlrow.AppendChild(qdrow)
                    ndlist = xmldoc.CreateElement("", "DELIST", "")

                    qdrow.AppendChild(ndlist)
                    nrow = xmldoc.CreateElement("", "ITEM", "")
                    qdname = temp.qd_na
                    pforattr1 = PubJssClass.GetReMark(temp, addfloorcol)
                    PubJssClass.GetDeNamedqmode(qdname, pforattr1, addfloorcol)
                    Add_xmlemel(nrow, temp.qd_no, qdname, temp.dw, 0, "", "")
                    ndlist.AppendChild(nrow)
                    layerdrow = xmldoc.CreateElement("", "KONG", "")
                    nrow.AppendChild(layerdrow)
                ElseIf temp.pro = "措施清单" Then
                    qdno = temp.qd_no
                    qdrow = xmldoc.CreateElement("", "ITEM", "")
                    qdname = temp.qd_na
                    pforattr1 = PubJssClass.GetReMark(temp, addfloorcol)
                    PubJssClass.GetDeNamedqmode(qdname, pforattr1, addfloorcol)
                    GetTz(temp.qd_no, temp.value, temp.remark, tempstr2)
                    Add_xmlemel(qdrow, temp.qd_no, qdname, temp.dw, 0, "", tempstr2)
                    qdmlrow.AppendChild(qdrow)
                End If
            Else

                ' With the same fb_name and the same qd_no, remark and value, dr belongs to the
                ' open item.
                If temp.qd_no = dr.qd_no AndAlso temp.remark = dr.remark AndAlso temp.value = dr.value Then


                    '如果套项目特征　层起始值一样就层回写一个状态  数量回写一个下面层不相同的起始值上
                    If temp.floorfrom <> dr.floorfrom Then
                        ' dr starts a new floor range within the same item, so the open block is
                        ' closed the same way as in the other branches. Only the way the next
                        ' block begins differs.
                        If temp.floorfrom <> temp.floorto Then
                            If temp.floorfrom = -100 Or temp.floorto = -100 Then

                                layercount2 = Math.Abs(temp.floorto - PaperClass.GetMinLay) + 1
                            Else
                                layercount2 = Math.Abs(temp.floorto - temp.floorfrom)
                            End If
                            preresult = preresult + allgclstr2 * layercount2
                            jssstr = ComponentMath.CTDbl(allgclstr2) & "×" & layercount2 + 1


                            shouzifstr = GetFloorStr(temp.floorfrom) & "-" & GetFloorStr(temp.floorto) & "层"
                            If Math.Abs(allgclstr2 - layercount) > 0.001 Then

                                layercount = allgclstr2
                                allgclstr2 = allgclstr2 * (layercount2 + 1)
                                If allgclstr = "" Then
                                    allgclstr = ComponentMath.CTDbl(allgclstr2)
                                Else
                                    allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                                End If
                                layerrow = xmldoc.CreateElement("", "KITEM", "")
                                layerrow.SetAttribute("mc", "", shouzifstr)

                                layerdrow.AppendChild(layerrow)
                                AddLayerData(begidx, rowindex - 1, newlist, layerdrow)
                            Else
                                allgclstr2 = allgclstr2 * (layercount2 + 1)
                                If allgclstr = "" Then
                                    allgclstr = ComponentMath.CTDbl(allgclstr2)
                                Else
                                    allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                                End If
                                layerrow = xmldoc.CreateElement("", "KITEM", "")
                                layerrow.SetAttribute("mc", "", shouzifstr & sameFloorStr)
                                layerrow.SetAttribute("dorletor", "", ComponentMath.CTDbl(allgclstr2))
                                layerrow.SetAttribute("jss", "", jssstr)
                                layerdrow.AppendChild(layerrow)

                            End If

                        Else

                            If allgclstr = "" Then
                                allgclstr = ComponentMath.CTDbl(allgclstr2)
                            Else
                                allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                            End If
                            jssstr = ComponentMath.CTDbl(allgclstr2)

                            If temp.floorfrom = PubJssClass.SgFloornum Then
                                shouzifstr = PubJssClass.ShouG
                                layerrow = xmldoc.CreateElement("", "KITEM", "")
                                layerrow.SetAttribute("mc", "", shouzifstr)

                                layerdrow.AppendChild(layerrow)
                                AddLayerData(begidx, rowindex - 1, newlist, layerdrow)
                            Else
                                shouzifstr = GetFloorStr(temp.floorfrom) & "层"

                                If Math.Abs(allgclstr2 - layercount) > 0.001 Then

                                    layercount = allgclstr2

                                    layerrow = xmldoc.CreateElement("", "KITEM", "")
                                    layerrow.SetAttribute("mc", "", shouzifstr)

                                    layerdrow.AppendChild(layerrow)
                                    AddLayerData(begidx, rowindex - 1, newlist, layerdrow)

                                Else
                                    layerrow = xmldoc.CreateElement("", "KITEM", "")
                                    layerrow.SetAttribute("mc", "", shouzifstr & sameFloorStr)
                                    layerrow.SetAttribute("dorletor", "", ComponentMath.CTDbl(allgclstr2))
                                    layerrow.SetAttribute("jss", "", jssstr)
                                    layerdrow.AppendChild(layerrow)

                                End If
                            End If
                        End If
                        ' The new block starts at dr. allgclstr2 restarts from dr's quantity,
                        ' while preresult keeps adding to the item total.
                        temp = dr
                        begidx = rowindex
                        allgclstr2 = temp.result
                        preresult = preresult + temp.result
                    Else
                        ' dr has the same floor start, so it is merged into the open block and its
                        ' quantity is added to both the block and the item. Rows of 4 and 6 on
                        ' floor 3 form one block of 10.
                        temp = dr
                        preresult = preresult + temp.result
                        allgclstr2 = allgclstr2 + temp.result
                    End If
                Else

                    ' dr is a different item in the same fb_name. The open block is closed, the
                    ' item total is written, and dr's item then opens under the same CALCJSX.
                    If temp.floorfrom <> temp.floorto Then
                        If temp.floorfrom = -100 Or temp.floorto = -100 Then

                            layercount2 = Math.Abs(temp.floorto - PaperClass.GetMinLay) + 1
                        Else
                            layercount2 = Math.Abs(temp.floorto - temp.floorfrom)
                        End If
                        preresult = preresult + allgclstr2 * layercount2


                        shouzifstr = GetFloorStr(temp.floorfrom) & "-" & GetFloorStr(temp.floorto) & "层"
                        jssstr = ComponentMath.CTDbl(allgclstr2) & "×" & layercount2 + 1
                        If Math.Abs(allgclstr2 - layercount) > 0.001 Then

                            layercount = allgclstr2
                            allgclstr2 = allgclstr2 * (layercount2 + 1)
                            If allgclstr = "" Then
                                allgclstr = ComponentMath.CTDbl(allgclstr2)
                            Else
                                allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                            End If
                            layerrow = xmldoc.CreateElement("", "KITEM", "")
                            layerrow.SetAttribute("mc", "", shouzifstr)

                            layerdrow.AppendChild(layerrow)
                            AddLayerData(begidx, rowindex - 1, newlist, layerdrow)
                        Else
                            allgclstr2 = allgclstr2 * (layercount2 + 1)
                            If allgclstr = "" Then
                                allgclstr = ComponentMath.CTDbl(allgclstr2)
                            Else
                                allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                            End If
                            layerrow = xmldoc.CreateElement("", "KITEM", "")
                            layerrow.SetAttribute("mc", "", shouzifstr & sameFloorStr)
                            layerrow.SetAttribute("dorletor", "", ComponentMath.CTDbl(allgclstr2))
                            layerrow.SetAttribute("jss", "", jssstr)
                            layerdrow.AppendChild(layerrow)

                        End If

                    Else

                        If allgclstr = "" Then
                            allgclstr = ComponentMath.CTDbl(allgclstr2)
                        Else
                            allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                        End If
                        jssstr = ComponentMath.CTDbl(allgclstr2)

                        If temp.floorfrom = PubJssClass.SgFloornum Then
                            shouzifstr = PubJssClass.ShouG
                            layerrow = xmldoc.CreateElement("", "KITEM", "")
                            layerrow.SetAttribute("mc", "", shouzifstr)

                            layerdrow.AppendChild(layerrow)
                            AddLayerData(begidx, rowindex - 1, newlist, layerdrow)
                        Else
                            shouzifstr = GetFloorStr(temp.floorfrom) & "层"

                            If Math.Abs(allgclstr2 - layercount) > 0.001 Then

                                layercount = allgclstr2

                                layerrow = xmldoc.CreateElement("", "KITEM", "")
                                layerrow.SetAttribute("mc", "", shouzifstr)
                                layerdrow.AppendChild(layerrow)
                                AddLayerData(begidx, rowindex - 1, newlist, layerdrow)

                            Else
                                layerrow = xmldoc.CreateElement("", "KITEM", "")
                                layerrow.SetAttribute("mc", "", shouzifstr & sameFloorStr)
                                layerrow.SetAttribute("dorletor", "", ComponentMath.CTDbl(allgclstr2))
                                layerrow.SetAttribute("jss", "", jssstr)
                                layerdrow.AppendChild(layerrow)

                            End If
                        End If
                    End If

                    If temp.pro.Contains("清单") Then
                        qdrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(preresult)
                        qdresult = preresult
                    ElseIf temp.pro = "定额" Then
                        ' Here qdresult may still hold the total of a 清单 item closed earlier in
                        ' this file. It is reset only when a new 清单 or a new parent ITEM opens.
                        If Math.Abs(preresult - qdresult) <= 0.001 Then


                            nrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(qdresult)
                            nrow.Attributes("jss").InnerXml = PubJssClass.CTDbl(qdresult) & sameQdStr
                            layerdrow.RemoveAll()


                        Else


                            nrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(preresult)
                            layerdrow = xmldoc.CreateElement("", "KONG", "")

                        End If
                    ElseIf temp.pro = "措施定额" Then
                        nrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(preresult)
                        layerdrow = xmldoc.CreateElement("", "KONG", "")
                    End If
                    ' The fields reset below cover only the new item. qdresult is deliberately not
                    ' reset here, so a following 定额 row can still compare against its parent.
                    begidx = rowindex
                    temp = dr
                    preresult = temp.result '二行开始的时候就用
                    allgclstr2 = temp.result
                    layercount = -1
                    allgclstr = ""
                    jssstr = ""
                    ' A new 清单 clears qdresult; it sets its own total when it closes.
                    If temp.pro = "清单" Then
                        qdno = temp.qd_no
                        qdrow = xmldoc.CreateElement("", "ITEM", "")
                        qdname = temp.qd_na
                        PubJssClass.GetsgQdName(qdname, temp.TQD, temp.remark)
                        GetTz(temp.qd_no, temp.value, temp.remark, tempstr2)
                        Add_xmlemel(qdrow, temp.qd_no, qdname, temp.dw, 0, "", tempstr2)
                        qdmlrow.AppendChild(qdrow)
                        layerdrow = xmldoc.CreateElement("", "KONG", "")
                        qdrow.AppendChild(layerdrow)
                        qdresult = -1
                    ElseIf temp.pro = "定额" Then
                        ' A 定额 row whose parent_no equals qdno stays under the current qdrow,
                        ' which may be the 清单 item just closed, so its total can be compared with
                        ' qdresult. Any other parent_no opens a new parent ITEM and disables the
                        ' comparison.
                        If temp.parent_no <> qdno Then
                            qdno = temp.parent_no
                            qdrow = xmldoc.CreateElement("", "ITEM", "")
                            GetTz(temp.qd_no, temp.value, temp.remark, tempstr2)
                            Add_xmlemel(qdrow, temp.parent_no, temp.Parent_name, "", 0, "", tempstr2)
                            qdmlrow.AppendChild(qdrow)
                            qdresult = -1
                        End If

                        ' A DELIST is created only when qdrow lacks one, so several 定额 rows under
                        ' the same parent share one DELIST. When one already exists, ndlist still
                        ' refers to it, because it was the last DELIST created.
                        Dim bjz1 As Boolean = False
                        chdnodelist = qdrow.ChildNodes
                        If chdnodelist Is Nothing Then
                            bjz1 = False
                        Else
                            If chdnodelist.Count = 0 Then
                                bjz1 = False
                            Else
                                For Each chdnode In chdnodelist
                                    If chdnode.Name = "DELIST" Then
                                        bjz1 = True
                                        Exit For
                                    End If
                                Next
                            End If

                        End If
                        If bjz1 = False Then
                            ndlist = xmldoc.CreateElement("", "DELIST", "")

                            qdrow.AppendChild(ndlist)
                        End If
                        ' Each 定额 row gets its own inner ITEM and KONG, even when the parent ITEM
                        ' and the DELIST are shared.
                        nrow = xmldoc.CreateElement("", "ITEM", "")
                        qdname = temp.qd_na
                        pforattr1 = PubJssClass.GetReMark(temp, addfloorcol)
                        PubJssClass.GetDeNamedqmode(qdname, pforattr1, addfloorcol)
                        Add_xmlemel(nrow, temp.qd_no, qdname, temp.dw, 0, "", "")
                        ndlist.AppendChild(nrow)
                        layerdrow = xmldoc.CreateElement("", "KONG", "")
                        nrow.AppendChild(layerdrow)

                    ElseIf temp.pro = "措施清单" Then
                        qdno = temp.qd_no
                        qdrow = xmldoc.CreateElement("", "ITEM", "")
                        qdname = temp.qd_na
                        pforattr1 = PubJssClass.GetReMark(temp, addfloorcol)
                        PubJssClass.GetDeNamedqmode(qdname, pforattr1, addfloorcol)
                        GetTz(temp.qd_no, temp.value, temp.remark, tempstr2)
                        ' Measure items opened here start with dorletor 1 instead of 0 until their
                        ' totals are written.
                        Add_xmlemel(qdrow, temp.qd_no, qdname, temp.dw, 1, "", tempstr2)
                        qdmlrow.AppendChild(qdrow)
                    ElseIf temp.pro = "措施定额" Then
                        ' 措施定额 rows are placed in a DELIST under the current qdrow in the same
                        ' way, but without any parent_no check.
                        Dim bjz1 As Boolean = False
                        chdnodelist = qdrow.ChildNodes
                        If chdnodelist Is Nothing Then
                            bjz1 = False
                        Else
                            If chdnodelist.Count = 0 Then
                                bjz1 = False
                            Else
                                For Each chdnode In chdnodelist
                                    If chdnode.Name = "DELIST" Then
                                        bjz1 = True
                                        Exit For
                                    End If
                                Next
                            End If

                        End If
                        If bjz1 = False Then
                            ndlist = xmldoc.CreateElement("", "DELIST", "")
                            qdrow.AppendChild(ndlist)
                        End If
                        nrow = xmldoc.CreateElement("", "ITEM", "")
                        qdname = temp.qd_na
                        pforattr1 = PubJssClass.GetReMark(temp, addfloorcol)
                        PubJssClass.GetDeNamedqmode(qdname, pforattr1, addfloorcol)
                        Add_xmlemel(nrow, temp.qd_no, qdname, temp.dw, 1, "", "")
                        ndlist.AppendChild(nrow)
                        layerdrow = xmldoc.CreateElement("", "KONG", "")
                        nrow.AppendChild(layerdrow)

                    End If
                End If
            End If

            ' The last row has no later row to close its block. Its block therefore runs through
            ' rowindex inclusive, and its item total is written here.
            If rowindex = newlist.Count - 1 Then

                If temp.floorfrom <> temp.floorto Then
                    If temp.floorfrom = -100 Or temp.floorto = -100 Then

                        layercount2 = Math.Abs(temp.floorto - PaperClass.GetMinLay) + 1
                    Else
                        layercount2 = Math.Abs(temp.floorto - temp.floorfrom)
                    End If
                    preresult = preresult + allgclstr2 * layercount2
                    shouzifstr = GetFloorStr(temp.floorfrom) & "-" & GetFloorStr(temp.floorto) & "层"
                    jssstr = ComponentMath.CTDbl(allgclstr2) & "×" & layercount2 + 1


                    ' The same repeat check applies to the final block, so a last range that
                    ' repeats the previous per-floor quantity is also written in short form.
                    If Math.Abs(allgclstr2 - layercount) > 0.001 Then

                        layercount = allgclstr2
                        allgclstr2 = allgclstr2 * (layercount2 + 1)
                        If allgclstr = "" Then
                            allgclstr = ComponentMath.CTDbl(allgclstr2)
                        Else
                            allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                        End If
                        layerrow = xmldoc.CreateElement("", "KITEM", "")
                        layerrow.SetAttribute("mc", "", shouzifstr)

                        layerdrow.AppendChild(layerrow)
                        AddLayerData(begidx, rowindex, newlist, layerdrow)
                    Else
                        allgclstr2 = allgclstr2 * (layercount2 + 1)
                        If allgclstr = "" Then
                            allgclstr = ComponentMath.CTDbl(allgclstr2)
                        Else
                            allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                        End If
                        layerrow = xmldoc.CreateElement("", "KITEM", "")
                        layerrow.SetAttribute("mc", "", shouzifstr & sameFloorStr)
                        layerrow.SetAttribute("dorletor", "", ComponentMath.CTDbl(allgclstr2))
                        layerrow.SetAttribute("jss", "", jssstr)
                        layerdrow.AppendChild(layerrow)

                    End If
                Else


                    If allgclstr = "" Then
                        allgclstr = ComponentMath.CTDbl(allgclstr2)
                    Else
                        allgclstr = allgclstr & "+" & ComponentMath.CTDbl(allgclstr2)
                    End If
                    jssstr = ComponentMath.CTDbl(allgclstr2)

                    If temp.floorfrom = PubJssClass.SgFloornum Then
                        shouzifstr = PubJssClass.ShouG
                        layerrow = xmldoc.CreateElement("", "KITEM", "")
                        layerrow.SetAttribute("mc", "", shouzifstr)

                        layerdrow.AppendChild(layerrow)
                        AddLayerData(begidx, rowindex, newlist, layerdrow)
                    Else
                        shouzifstr = GetFloorStr(temp.floorfrom) & "层"

                        If Math.Abs(allgclstr2 - layercount) > 0.001 Then

                            layercount = allgclstr2
                            layerrow = xmldoc.CreateElement("", "KITEM", "")
                            layerrow.SetAttribute("mc", "", shouzifstr)

                            layerdrow.AppendChild(layerrow)
                            AddLayerData(begidx, rowindex, newlist, layerdrow)
                        Else
                            layerrow = xmldoc.CreateElement("", "KITEM", "")
                            layerrow.SetAttribute("mc", "", shouzifstr & sameFloorStr)
                            layerrow.SetAttribute("dorletor", "", ComponentMath.CTDbl(allgclstr2))
                            layerrow.SetAttribute("jss", "", jssstr)
                            layerdrow.AppendChild(layerrow)

                        End If
                    End If
                End If
                If temp.pro.Contains("清单") Then
                    qdrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(preresult)
                    qdresult = preresult
                ElseIf temp.pro = "定额" Then
                    If Math.Abs(preresult - qdresult) <= 0.001 Then


                        ' When no 清单 came before in this file, qdresult is still -1 and the full
                        ' preresult is written instead.
                        nrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(qdresult)
                        nrow.Attributes("jss").InnerXml = PubJssClass.CTDbl(qdresult) & sameQdStr
                        layerdrow.RemoveAll()


                    Else


                        nrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(preresult)

                    End If
                ElseIf temp.pro = "措施定额" Then
                    nrow.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(preresult)
                End If

            End If
        Next

    End Sub
    ''' <summary>
    ''' 生成层数据
    ''' </summary>
    ''' <param name="begIdx"></param>
    ''' <param name="endIdx"></param>
    ''' <param name="list"></param>
    ''' <param name="xmlelem"></param>
    ''' <remarks></remarks>
    Private Sub AddLayerData(ByVal begIdx As Integer, ByVal endIdx As Integer, ByVal list As ArrayList, ByRef xmlelem As XmlElement)
        ' Writes one KITEM under xmlelem for each run of consecutive rows with the same Gj_name in
        ' list(begIdx..endIdx). Each KITEM joins the run's formulas with '+', joins its positions
        ' with a space and sums its results. The floor count is taken from the range's first row
        ' and applied to every KITEM. When endIdx equals begIdx, only the first row is written.
        Dim inputfloorcount As Integer
        Dim curtstr As String
        Dim i As Integer
        Dim curtxmlelem As XmlElement
        Dim positionstr As String
        Dim curdr As DataResluts
        Dim xjcount As Double

        Dim nextdr As DataResluts
        Dim xmldocu As XmlDocument = xmlelem.OwnerDocument
        xjcount = 0
        '第一静 记录第一个工程量总数
        curdr = list(begIdx)
        inputfloorcount = GetFloors(curdr.floorfrom, curdr.floorto)
        curtxmlelem = xmldocu.CreateElement("", "KITEM", "")
        curtxmlelem.SetAttribute("mc", "", curdr.Gj_name)
        xmlelem.AppendChild(curtxmlelem)
        xjcount = PubJssClass.CTDbl(curdr.result)
        ' ChuLiStr rewrites curdr.formula before it is copied into curtstr.
        ChuLiStr(curdr.formula)
        curtstr = curdr.formula
        positionstr = curdr.position
        If positionstr Is Nothing Then
            positionstr = ""
        End If
        For i = begIdx + 1 To endIdx

            nextdr = list(i)

            ' A new Gj_name finishes the current KITEM with its totals and opens another for
            ' nextdr.
            If curdr.Gj_name <> nextdr.Gj_name Then

                ' A run covering several floors multiplies both the total and the formula. A
                ' formula 2×3 with result 6 over 3 floors gives dorletor 18 and jss "(2×3)×3[层]".
                If inputfloorcount <> 1 Then
                    xjcount = inputfloorcount * xjcount
                    curtstr = "(" & curtstr & ")" & "×" & inputfloorcount & ceng
                End If
                ' dorletor is the run's summed result, multiplied by the floor count when that
                ' count is not 1. sm is the joined position text.
                curtxmlelem.SetAttribute("dorletor", "", PubJssClass.CTDbl(xjcount))
                curtxmlelem.SetAttribute("jss", "", curtstr)
                curtxmlelem.SetAttribute("sm", "", positionstr)

                curdr = nextdr
                curtxmlelem = xmldocu.CreateElement("", "KITEM", "")
                curtxmlelem.SetAttribute("mc", "", curdr.Gj_name)
                xmlelem.AppendChild(curtxmlelem)
                xjcount = PubJssClass.CTDbl(curdr.result)
                ChuLiStr(curdr.formula)
                curtstr = curdr.formula
                positionstr = curdr.position
                If positionstr Is Nothing Then
                    positionstr = ""
                End If

            Else '如果俩行一样,需要改变计算式和地面积,不用创建计算式 ,公式一样的情况下计算式相加为一行
                curdr = nextdr
                ChuLiStr(curdr.formula)
                ' Before the next parts are appended, the formula so far and the position text so
                ' far are padded to the same display width, so the joined parts line up in jss and
                ' sm.
                GetTwoLenString(curtstr, positionstr)
                curtstr = curtstr & "+" & curdr.formula

                positionstr = positionstr & " " & curdr.position
                xjcount = xjcount + PubJssClass.CTDbl(curdr.result)

            End If
        Next
        ' The last KITEM is finished after the loop, with the same floor multiplier.
        If inputfloorcount <> 1 Then
            xjcount = inputfloorcount * xjcount
            curtstr = "(" & curtstr & ")" & "×" & inputfloorcount & ceng
        End If
        curtxmlelem.SetAttribute("dorletor", "", PubJssClass.CTDbl(xjcount))
        curtxmlelem.SetAttribute("jss", "", curtstr)
        curtxmlelem.SetAttribute("sm", "", positionstr)
    End Sub

    ''' <summary>
    ''' Prepares a formula for display. A trailing 根 marks every 根 as a unit, square and curly
    ''' brackets become parentheses, ÷ becomes /, and AddTextKH then brackets the remaining text.
    ''' "3×2根" becomes "3×2【根】", then "3×2[根]", which AddTextKH leaves unchanged. Nothing and
    ''' one-character strings are returned as they are.
    ''' </summary>
    Private Sub ChuLiStr(ByRef str As String)
        If str Is Nothing Then Exit Sub
        If str.Length <= 1 Then Exit Sub
        '如果最后有多个根就加上【】
        If str.Substring(str.Length - 1, 1) = "根" Then
            str = str.Replace("根", "【根】")
        End If
        ' Order matters here: [ and ] become parentheses before 【 and 】 become [ and ]. As a
        ' result, only the inserted markers end up in square brackets.
        str = str.Replace("[", "(")
        str = str.Replace("]", ")")
        str = str.Replace("】", "]")
        str = str.Replace("【", "[")
        str = str.Replace("÷", "/")
        str = str.Replace("{", "(")
        str = str.Replace("}", ")")
        AddTextKH(str)
    End Sub

    ''' <summary>
    ''' Wraps each run of non-numeric text in square brackets. Digits, '.', parentheses and + - × /
    ''' pass through unchanged, and spans already inside [ ] are copied whole. "2×长3" becomes
    ''' "2×[长]3". ms is moved forward inside the loop so that characters already used by a run are
    ''' not scanned again.
    ''' </summary>
    Private Sub AddTextKH(ByRef str As String)
        Dim ch As String = ""
        Dim curch As String = ""
        Dim qzch1 As String

        Dim qzch2 As String
        Dim ms As Integer
        Dim ms2 As Integer
        Dim ms3 As Integer
        For ms = 0 To str.Length - 1

            curch = str.Substring(ms, 1)
            If curch = "." Or curch = "(" Or curch = ")" Or curch = "+" Or curch = "-" Or curch = "×" Or curch = "/" Then
                ch = ch & curch
            ElseIf IsNumeric(curch) = False Then '不是数字就判断是文字吗
                ' A [ that has a closing ] is copied through to that ], with ms moved onto it.
                If curch = "[" Then '如果是【表示已经添加过【】
                    qzch1 = curch
                    For ms2 = ms + 1 To str.Length - 1
                        If str.Substring(ms2, 1) = "]" Then
                            qzch1 = qzch1 & str.Substring(ms2, 1)
                            ms = ms2
                            ch = ch & qzch1
                            Exit For
                        End If
                        qzch1 = qzch1 & str.Substring(ms2, 1)
                    Next
                Else
                    ' A text run ends at an operator, bracket or digit. That character is appended
                    ' after the closing ], and ms is set to it so the next pass starts just after
                    ' it.
                    qzch2 = "[" & curch
                    For ms3 = ms + 1 To str.Length - 1
                        curch = str.Substring(ms3, 1)
                        If curch = "." Or curch = "(" Or curch = ")" Or curch = "[" Or curch = "]" Or curch = "+" Or curch = "-" Or curch = "×" Or curch = "/" Then
                            qzch2 = qzch2 & "]" & curch
                            ms = ms3
                            ch = ch & qzch2
                            Exit For
                        ElseIf IsNumeric(curch) = False Then
                            qzch2 = qzch2 & curch
                        Else
                            qzch2 = qzch2 & "]" & curch
                            ms = ms3
                            ch = ch & qzch2
                            Exit For
                        End If
                    Next
                    ' ms3 past the end means the run reached the end of the string, so the bracket
                    ' is closed there.
                    If ms3 > str.Length - 1 Then
                        ch = ch & qzch2 & "]"
                        ms = str.Length - 1
                    End If
                End If
            Else
                ch = ch & curch
            End If
        Next
        str = ch
    End Sub
    ''' <summary>
    ''' ASCIIEncoding encodes characters outside ASCII as byte 63 ('?'). Counting 63s therefore
    ''' gives the number of non-ASCII characters plus any literal question marks. Returns 0 for
    ''' Nothing.
    ''' </summary>
    Function StrLength(ByVal Str As String) As Integer
        If Str Is Nothing Then Return 0
        Dim Len1 As Integer
        Dim i, j As Integer
        Dim b() As Byte
        Dim OBJ As ASCIIEncoding
        OBJ = New ASCIIEncoding()
        b = OBJ.GetBytes(Str)    '将字符串 s 中的字符编码为一个字节序列。'
        j = 0 : Len1 = 0
        For i = j To b.Length - 1
            If b(i) = 63 Then Len1 += 1
        Next
        StrLength = Len1
    End Function

    ''' <summary>
    ''' Display width in which characters above code 256 count as two: "ab长" gives 4.
    ''' </summary>
    Private Function LenC(ByVal str As String) As Integer
        Dim intlen As Integer = 0
        Dim i As Integer
        For i = 0 To str.Length - 1
            If AscW(str.Substring(i, 1)) > 256 Then
                intlen = intlen + 2
            Else
                intlen = intlen + 1
            End If
        Next
        Return intlen

    End Function
    ''' <summary>
    ''' dorletor and jss are always set here, so later writes through Attributes("dorletor") and
    ''' Attributes("jss") on these elements find an existing attribute.
    ''' </summary>
    Private Sub Add_xmlemel(ByRef xmlemel As XmlElement, ByVal qdno As String, ByVal qdname As String, ByVal dw As String,
                            ByVal dorletor As Double, ByVal jss As String, ByVal tz As String)
        xmlemel.SetAttribute("bm", "", qdno)
        xmlemel.SetAttribute("mc", "", qdname)
        xmlemel.SetAttribute("dw", "", dw)

        ' tzf holds the feature text built by GetTz. Inner quota items pass an empty string for
        ' it.
        xmlemel.SetAttribute("tzf", "", tz)
        xmlemel.SetAttribute("jss", "", jss)
        xmlemel.SetAttribute("dorletor", "", dorletor)
    End Sub
    Private Sub GetTz(ByVal qdno As String, ByVal value As String, ByVal remark As String, ByRef tzstr As String)
        tzstr = ""
        Dim xmlfile As DataSet = Nothing
        PubJssClass.GetTzDs(qdno, xmlfile)
        Dim i As Integer
        Dim gj_no As String
        Dim gj_name As String

        Dim strcengstr As String

        For i = 0 To xmlfile.Tables(0).Rows.Count - 1
            If IsDBNull(xmlfile.Tables(0).Rows(i).Item(0)) Then
                gj_no = ""
            Else
                gj_no = xmlfile.Tables(0).Rows(i).Item(0)
            End If
            If IsDBNull(xmlfile.Tables(0).Rows(i).Item(1)) Then
                gj_name = ""
            Else
                gj_name = xmlfile.Tables(0).Rows(i).Item(1)
            End If
            ' For 混凝土强度等级, a non-blank value replaces the name stored in the table.
            If gj_no = "混凝土强度等级" And Not Trim(value) = "" Then
                gj_name = value
            End If

            tzstr = tzstr & gj_no & "∵∴" & gj_name & "∵∴-1/*/"
        Next
        Dim addcengstr As String = "增加层数："
        If remark.Contains(addcengstr) Then
            gj_no = "自定义特征1"
            ' Takes the marker and the one character after it, if any. A remark containing "增加层数：3"
            ' adds "增加层数：3" as 自定义特征1.
            strcengstr = remark.Substring(remark.IndexOf(addcengstr), Math.Min(addcengstr.Length + 1, remark.Length - remark.IndexOf(addcengstr)))
            gj_name = strcengstr
            tzstr = tzstr & gj_no & "∵∴" & gj_name & "∵∴-1/*/"
        End If


    End Sub

    ''' <summary>
    ''' 根据参数一字符串长度，对参数二字符串长度进行补齐
    ''' 参数二进行补齐
    ''' </summary>
    ''' <param name="formulaStr">第一个字符串,它的长度是主动长度，如fStrLen=27</param>
    ''' <param name="msStr">第二个字符串，它的长度是被动长度</param>
    ''' <remarks></remarks>
    Private Sub GetTwoLenString(ByRef formulaStr As String, ByRef msStr As String)

        ' If either string is Nothing, neither is padded.
        If formulaStr Is Nothing Or msStr Is Nothing Then Exit Sub

        Dim difNum As Integer
        Dim fStrLen As Integer
        Dim mStrLen As Integer
        Dim i As Integer
        Dim j As Integer
        fStrLen = StrLength(formulaStr)
        mStrLen = StrLength(msStr)
        ' Width is Length plus the count of non-ASCII characters, so a Chinese character counts as
        ' two. The narrower string gets as many spaces as the difference: widths 5 and 3 add 2
        ' spaces to the second string.
        difNum = formulaStr.Length + fStrLen - (mStrLen + msStr.Length)
        '第一字符串与第二字符串 
        If difNum < 0 Then '第一个空格数小于第二个空格数,第一个补齐空格
            ' Only the narrower string grows, and equal widths leave both unchanged.
            For i = 1 To Math.Abs(difNum)
                formulaStr = formulaStr & " "
            Next
        ElseIf difNum > 0 Then 'fStrLen>mStrLen,第二个补齐空格
            For j = 1 To difNum
                msStr = msStr & " "
            Next
        End If

    End Sub

End Class
