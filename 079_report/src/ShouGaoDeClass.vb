' Turns sorted calculation results into a nested XML report of files, items, floor groups and
' per-member detail lines. AddNodes sorts the incoming list, lets GetFZ cut it into groups that
' OrderArraylist may re-sort, and then walks the flattened result once. On that walk it compares
' each entry with the previous one to decide whether a file, an item or only a floor segment ends.
' At each floor break it writes a floor KITEM and, unless the floor total repeats the last
' detailed one, calls AddLayerData, which merges neighbouring entries of the same member name and
' reshapes their formulas through ChuLiStr, AddTextKH and GetTwoLenString. A floor range
' multiplies a segment's total by its floor count, and the item's dorletor attribute holds the
' running total.
Imports Func

Partial Public Class ShouGaoDeClass
    Inherits XmlOutBaseClass
    ''' <summary>
    ''' Tag written after the floor count whenever AddLayerData wraps a merged formula in a floor
    ''' multiplier.
    ''' </summary>
    Dim ceng As String = "[层]"
    ''' <summary>
    ''' 取同分组的整理后数组
    ''' </summary>
    ''' <param name="list">小一级排序好的数组</param>
    ''' <param name="sIndex">开始循环取数据的位置</param>
    ''' <param name="relist">返回的一组数据</param>
    ''' <returns>成功</returns>
    ''' <remarks></remarks>
    Private Function GetFZ(ByVal list As ArrayList, ByRef sIndex As Integer, ByRef relist As ArrayList) As Boolean
        ' relist is cleared first, so a False return hands the caller Nothing.
        relist = Nothing
        If list Is Nothing Then Return False
        ' An index past the last entry ends the walk; this is how the loop in AddNodes stops once
        ' the whole list has been taken.
        If list.Count - 1 < sIndex Then
            Return False
        End If
        Dim oj = CType(list(sIndex), DataResluts), dj As DataResluts, dj2 As DataResluts
        relist = New ArrayList
        ' Only the first entry's pro chooses the rule. For 定额 and 措施 a group is the run of
        ' neighbours sharing qd_no and TQD with it, and any other pro takes every remaining entry
        ' as one group. For example, if entries 0 and 1 share both keys and entry 2 differs, a
        ' call from 0 returns two entries and leaves sIndex at 2.
        If oj.pro = "定额" Or oj.pro = "措施" Then
            For i As Integer = sIndex To list.Count - 1
                dj = CType(list(i), DataResluts)
                ' The walk stops at the first mismatch, so equal keys that are not adjacent land
                ' in separate groups; the sort in AddNodes is what brings them together.
                If dj.qd_no <> oj.qd_no OrElse dj.TQD <> oj.TQD Then
                    Exit For
                End If
                relist.Add(list(i))
                ' sIndex is ByRef, so after the loop it points at the first entry not taken, where
                ' the next call begins.
                sIndex += 1
            Next
        Else
            ' This branch consumes the rest of the list, so the next call finds sIndex past the
            ' end and returns False.
            For i As Integer = sIndex To list.Count - 1
                dj2 = CType(list(i), DataResluts)
                relist.Add(list(i))
                sIndex += 1
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' 最后的同层数组数排序
    ''' </summary>
    ''' <param name="list"></param>
    ''' <remarks></remarks>
    Private Sub OrderArraylist(ByRef list As ArrayList)
        ' An empty list returns here, so list(0) below is only read when an entry exists.
        If list.Count = 0 Then Return
        Dim odj = CType(list(0), DataResluts)
        ' Only the first entry's countitem decides. When it contains 体积 the whole group is
        ' reordered by LocalCompareDe; otherwise the caller's order is kept.
        If odj.countitem.Contains("体积") Then
            list.Sort(New LocalCompareDe)
        End If

    End Sub
    Public Overrides Sub AddNodes(grouplist As System.Collections.ArrayList, classtype As String, ByRef xmlelem As System.Xml.XmlElement)
        ' The base call runs before the Nothing and empty checks below, so it happens for those
        ' inputs too.
        MyBase.AddNodes(grouplist, classtype, xmlelem)
        Dim xmlc As System.Xml.XmlElement
        Dim xmlfile As System.Xml.XmlElement
        ' Every element below is created from the owner document of xmlelem, so it can be appended
        ' anywhere under it.
        Dim xmld As System.Xml.XmlDocument = xmlelem.OwnerDocument

        Dim xmli As System.Xml.XmlElement '子节点
        Dim xitem As System.Xml.XmlElement '空节点

        Dim strgcl As String = ""
        Dim strjss As String = ""
        Dim dkg As Double = -1
        ' rgcl holds the unscaled total of the last floor that got detail lines, and -1 stands for
        ' none yet in the current item.
        Dim rgcl As Double = -1

        If grouplist Is Nothing Then Return
        If grouplist.Count = 0 Then Return

        ' The grouping and the whole walk below compare only neighbouring entries, so the output
        ' depends on the order this sort produces.
        Dim lo As New XmlCsJJReverserClass
        grouplist.Sort(lo)
        Dim k = 0
        Dim fzlist As ArrayList, arrabc As New ArrayList
        ' GetFZ advances k, so each pass takes the next group. Groups are appended to arrabc in
        ' order, giving one flat list for the walk.
        While GetFZ(grouplist, k, fzlist)
            If fzlist Is Nothing Then Continue While
            If fzlist.Count = 0 Then Continue While
            OrderArraylist(fzlist)
            For i1 As Integer = 0 To fzlist.Count - 1
                arrabc.Add(fzlist(i1))
            Next
        End While

        xmli = xmld.CreateElement("", "ITEM", "")
        xitem = xmld.CreateElement("", "KONG", "")
        Dim xmlc1 As System.Xml.XmlElement = xmld.CreateElement("", "KITEM", "")
        ' arrabc(0) is read with no count check; the non-empty grouplist and the first GetFZ call
        ' are what put an entry there.
        Dim dg1 = CType(arrabc(0), DataResluts)
        ' Each file element carries classtype as its name and holds one CALCJSX for the ITEM
        ' elements; a new file starts whenever fb_name changes.
        xmlfile = xmld.CreateElement("", "file", "")
        xmlfile.SetAttribute("name", "", classtype)
        xmlelem.AppendChild(xmlfile)
        xmlc = xmld.CreateElement("", "CALCJSX", "")
        xmlfile.AppendChild(xmlc)
        '层分合计
        Dim hzcx1 = dg1.result, hzcx2 = dg1.result
        ' hzcx1 is the item total and hzcx2 the open floor segment's total, and both start from
        ' the first entry's result.
        strgcl = "" : strjss = ""
        dkg = -1D : rgcl = -1D
        xmli = xmld.CreateElement("", "ITEM", "")
        Dim sm = dg1.qd_na
        PubJssClass.GetDeNameDemode(sm, dg1)
        ' dorletor starts at 0 and is overwritten later through Attributes("dorletor"), which needs the
        ' attribute created here.
        Add_xmlemel(xmli, dg1.qd_no, sm, dg1.dw, 0D, "", "")
        xmlc.AppendChild(xmli)
        xitem = xmld.CreateElement("", "KONG", "")
        xmli.AppendChild(xitem)
        Dim strC As String
        '针对首层，处理一下
        If arrabc.Count = 1 Then

            ' With a single entry the loop below never runs, so this block writes its floor label
            ' and detail on its own. For floorfrom 2, floorto 5 and result 3.5, rCJA is 3, hzcx1
            ' becomes 3.5 + 3.5×3 = 14 and hzcx2 becomes 3.5×4 = 14.
            If dg1.floorfrom <> dg1.floorto Then
                Dim rCJA As Integer
                ' A -100 bound counts from PaperClass.GetMinLay() to floorto inclusive. For
                ' example, with GetMinLay() of -2 and floorto 3, rCJA is 6, and the multiplier
                ' applied is 7.
                If dg1.floorfrom = -100 Or dg1.floorto = -100 Then
                    rCJA = Math.Abs(dg1.floorto - PaperClass.GetMinLay()) + 1
                Else
                    rCJA = Math.Abs(dg1.floorto - dg1.floorfrom)
                End If
                hzcx1 += hzcx2 * rCJA
                strjss = ""
                hzcx2 *= rCJA + 1
                strC = GetFloorStr(dg1.floorfrom) & "-" & GetFloorStr(dg1.floorto) & "层"
            Else
                ' A single floor equal to PubJssClass.SgFloornum is labelled with
                ' PubJssClass.ShouG instead of a floor number.
                If dg1.floorfrom = PubJssClass.SgFloornum Then
                    strC = PubJssClass.ShouG
                Else
                    strC = GetFloorStr(dg1.floorfrom) & "层"
                End If
                strjss = ComponentMath.CTDbl(hzcx2)
            End If
            If strgcl = "" Then
                strgcl = (ComponentMath.CTDbl(hzcx2))
            Else
                strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
            End If
            ' Here hzcx2 already includes any floor multiplier, so it matches hzcx1.
            xmli.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(hzcx2)
            xmlc1 = xmld.CreateElement("", "KITEM", "")
            xmlc1.SetAttribute("bm", "", strC)
            xmlc1.SetAttribute("dorletor", "", "")
            xmlc1.SetAttribute("jss", "", "")
            xitem.AppendChild(xmlc1)
            ' Detail lines for the one entry, index 0 to 0, go under the KONG element.
            AddLayerData(0, 0, xitem)
        End If
        ' kk1 marks where the open floor segment began, so each AddLayerData call covers kk1 up to
        ' the entry before the break.
        Dim kk1 As Integer = 0
        Dim dg2c As DataResluts
        ' Each pass compares the next entry with dg1, the last one taken. The first branch that
        ' matches decides whether a file, an item or just a floor segment ends here.
        For k = 1 To arrabc.Count - 1
            dg2c = CType(arrabc(k), DataResluts)
            ' A different fb_name closes the floor segment and the item, then opens a new file
            ' element with fresh totals.
            If dg1.fb_name <> dg2c.fb_name Then
                If dg1.floorfrom <> dg1.floorto Then
                    Dim rCJA As Integer
                    If dg1.floorfrom = -100 Or dg1.floorto = -100 Then
                        rCJA = Math.Abs(dg1.floorto - PaperClass.GetMinLay()) + 1
                    Else
                        rCJA = Math.Abs(dg1.floorto - dg1.floorfrom)
                    End If
                    ' hzcx1 already holds one copy of the segment, so only rCJA more copies are
                    ' added; hzcx2 is then scaled to the full rCJA + 1 floors.
                    hzcx1 += hzcx2 * rCJA
                    strC = GetFloorStr(dg1.floorfrom) & "-" & GetFloorStr(dg1.floorto) & "层"
                    strjss = ComponentMath.CTDbl(hzcx2) & "×" & (rCJA + 1) & "层"
                    ' A segment total within 0.001 of rgcl is labelled as a repeat of the floor
                    ' above and gets no detail lines; otherwise it becomes the new rgcl. rgcl
                    ' takes the value before scaling, so the test compares per-floor totals.
                    If Math.Abs(hzcx2 - rgcl) > 0.001 Then
                        rgcl = hzcx2
                        hzcx2 *= rCJA + 1
                        If strgcl = "" Then
                            strgcl = (ComponentMath.CTDbl(hzcx2))
                        Else
                            strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                        End If
                        xmlc1 = xmld.CreateElement("", "KITEM", "")
                        xmlc1.SetAttribute("bm", "", strC)
                        xmlc1.SetAttribute("dorletor", "", "")
                        xmlc1.SetAttribute("jss", "", "")
                        xitem.AppendChild(xmlc1)
                        AddLayerData(kk1, k - 1, xitem)
                    Else
                        hzcx2 *= rCJA + 1
                        If strgcl = "" Then
                            strgcl = (ComponentMath.CTDbl(hzcx2))
                        Else
                            strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                        End If
                        xmlc1 = xmld.CreateElement("", "KITEM", "")
                        ' The repeat label appends (同上楼层计算式子) to the floor range, and no
                        ' AddLayerData call follows it.
                        xmlc1.SetAttribute("bm", "", strC & "(同上楼层计算式子)")
                        xmlc1.SetAttribute("dorletor", "", "")
                        xmlc1.SetAttribute("jss", "", "")
                        xitem.AppendChild(xmlc1)
                    End If
                Else
                    If strgcl = "" Then
                        strgcl = (ComponentMath.CTDbl(hzcx2))
                    Else
                        strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                    End If
                    strjss = (ComponentMath.CTDbl(hzcx2))
                    ' The first floor is always written with detail and leaves rgcl untouched, so
                    ' a later floor with the same total is not treated as a repeat of it.
                    If dg1.floorfrom = PubJssClass.SgFloornum Then
                        strC = PubJssClass.ShouG
                        xmlc1 = xmld.CreateElement("", "KITEM", "")
                        xmlc1.SetAttribute("bm", "", strC)
                        xmlc1.SetAttribute("dorletor", "", "")
                        xmlc1.SetAttribute("jss", "", "")
                        xitem.AppendChild(xmlc1)
                        AddLayerData(kk1, k - 1, xitem)
                    Else
                        strC = GetFloorStr(dg1.floorfrom) & "层"
                        If Math.Abs(hzcx2 - rgcl) > 0.001 Then
                            rgcl = hzcx2
                            xmlc1 = xmld.CreateElement("", "KITEM", "")
                            xmlc1.SetAttribute("bm", "", strC)
                            xmlc1.SetAttribute("dorletor", "", "")
                            xmlc1.SetAttribute("jss", "", "")
                            xitem.AppendChild(xmlc1)
                            AddLayerData(kk1, k - 1, xitem)
                        Else
                            xmlc1 = xmld.CreateElement("", "KITEM", "")
                            xmlc1.SetAttribute("bm", "", strC & "(同上楼层计算式子)")
                            xmlc1.SetAttribute("dorletor", "", "")
                            xmlc1.SetAttribute("jss", "", "")
                            xitem.AppendChild(xmlc1)
                        End If
                    End If
                End If
                ' The item total is written before dg1 moves on, because everything after this
                ' point resets the totals for the new file.
                xmli.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(hzcx1)
                kk1 = k
                dg1 = dg2c
                xmlfile = xmld.CreateElement("", "file", "")
                xmlfile.SetAttribute("name", "", classtype)
                xmlelem.AppendChild(xmlfile)
                xmlc = xmld.CreateElement("", "CALCJSX", "")
                xmlfile.AppendChild(xmlc)
                '层分合计
                xmli = xmld.CreateElement("", "ITEM", "")
                sm = dg1.qd_na
                PubJssClass.GetDeNameDemode(sm, dg1)
                Add_xmlemel(xmli, dg1.qd_no, sm, dg1.dw, 0D, "", "")
                xmlc.AppendChild(xmli)
                xitem = xmld.CreateElement("", "KONG", "")
                xmli.AppendChild(xitem)
                ' The new totals start from the entry that opened the file.
                hzcx1 = dg1.result : hzcx2 = dg1.result
                dkg = -1D : rgcl = -1D
                strgcl = "" : strjss = ""
            ElseIf dg1.qd_no = dg2c.qd_no AndAlso dg1.remark = dg2c.remark AndAlso dg1.value = dg2c.value Then
                If dg1.floorfrom <> dg2c.floorfrom Then
                    If dg1.floorfrom <> dg1.floorto Then
                        Dim rCJA As Integer
                        If dg1.floorfrom = -100 Or dg1.floorto = -100 Then
                            rCJA = Math.Abs(dg1.floorto - PaperClass.GetMinLay()) + 1
                        Else
                            rCJA = Math.Abs(dg1.floorto - dg1.floorfrom)
                        End If
                        hzcx1 += hzcx2 * rCJA
                        strjss = ComponentMath.CTDbl(hzcx2) & "×" & (rCJA + 1) & "层"
                        strC = GetFloorStr(dg1.floorfrom) & "-" & GetFloorStr(dg1.floorto) & "层"
                        ' This is the same repeat test used at the fb_name break, applied within
                        ' one item.
                        If Math.Abs(hzcx2 - rgcl) > 0.001 Then
                            rgcl = hzcx2
                            hzcx2 *= rCJA + 1
                            If strgcl = "" Then
                                strgcl = (ComponentMath.CTDbl(hzcx2))
                            Else
                                strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                            End If
                            xmlc1 = xmld.CreateElement("", "KITEM", "")
                            xmlc1.SetAttribute("bm", "", strC)
                            xmlc1.SetAttribute("dorletor", "", "")
                            xmlc1.SetAttribute("jss", "", "")
                            xitem.AppendChild(xmlc1)
                            AddLayerData(kk1, k - 1, xitem)
                        Else

                            hzcx2 *= rCJA + 1
                            If strgcl = "" Then
                                strgcl = (ComponentMath.CTDbl(hzcx2))
                            Else
                                strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                            End If
                            xmlc1 = xmld.CreateElement("", "KITEM", "")
                            xmlc1.SetAttribute("bm", "", strC & "(同上楼层计算式子)")
                            xmlc1.SetAttribute("dorletor", "", "")
                            xmlc1.SetAttribute("jss", "", "")
                            xitem.AppendChild(xmlc1)

                        End If
                    Else

                        If strgcl = "" Then
                            strgcl = (ComponentMath.CTDbl(hzcx2))
                        Else
                            strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                        End If
                        strjss = (ComponentMath.CTDbl(hzcx2))
                        If dg1.floorfrom = PubJssClass.SgFloornum Then
                            strC = PubJssClass.ShouG
                            xmlc1 = xmld.CreateElement("", "KITEM", "")
                            xmlc1.SetAttribute("bm", "", strC)
                            xmlc1.SetAttribute("dorletor", "", "")
                            xmlc1.SetAttribute("jss", "", "")
                            xitem.AppendChild(xmlc1)
                            AddLayerData(kk1, k - 1, xitem)
                        Else
                            strC = GetFloorStr(dg1.floorfrom) & "层"
                            If Math.Abs(hzcx2 - rgcl) > 0.001 Then
                                rgcl = hzcx2
                                xmlc1 = xmld.CreateElement("", "KITEM", "")
                                xmlc1.SetAttribute("bm", "", strC)
                                xmlc1.SetAttribute("dorletor", "", "")
                                xmlc1.SetAttribute("jss", "", "")
                                xitem.AppendChild(xmlc1)
                                AddLayerData(kk1, k - 1, xitem)
                            Else
                                xmlc1 = xmld.CreateElement("", "KITEM", "")
                                xmlc1.SetAttribute("bm", "", strC & "(同上楼层计算式子)")
                                xmlc1.SetAttribute("dorletor", "", "")
                                xmlc1.SetAttribute("jss", "", "")
                                xitem.AppendChild(xmlc1)
                            End If
                        End If
                    End If
                    dg1 = dg2c
                    kk1 = k
                    ' The next segment starts from this entry's result, and hzcx1 gains it too, so
                    ' the item total stays a running sum.
                    hzcx2 = dg1.result : hzcx1 += dg1.result
                Else
                    dg1 = dg2c
                    ' On the same floor the entry adds to both totals and kk1 stays put, so its
                    ' detail joins the open segment.
                    hzcx1 += dg1.result : hzcx2 += dg1.result

                End If
            Else
                ' Same fb_name but a different item closes the floor segment and the ITEM. The new
                ' ITEM goes into the current CALCJSX instead of a new file.
                If dg1.floorfrom <> dg1.floorto Then
                    Dim rCJA As Integer
                    If dg1.floorfrom = -100 Or dg1.floorto = -100 Then
                        rCJA = Math.Abs(dg1.floorto - PaperClass.GetMinLay()) + 1
                    Else
                        rCJA = Math.Abs(dg1.floorto - dg1.floorfrom)
                    End If
                    hzcx1 += hzcx2 * rCJA
                    strC = GetFloorStr(dg1.floorfrom) & "-" & GetFloorStr(dg1.floorto) & "层"
                    strjss = ComponentMath.CTDbl(hzcx2) & "×" & (rCJA + 1) & "层"
                    If Math.Abs(hzcx2 - rgcl) > 0.001 Then
                        rgcl = hzcx2
                        hzcx2 *= rCJA + 1
                        If strgcl = "" Then
                            strgcl = (ComponentMath.CTDbl(hzcx2))
                        Else
                            strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                        End If
                        xmlc1 = xmld.CreateElement("", "KITEM", "")
                        xmlc1.SetAttribute("bm", "", strC)
                        xmlc1.SetAttribute("dorletor", "", "")
                        xmlc1.SetAttribute("jss", "", "")
                        xitem.AppendChild(xmlc1)
                        AddLayerData(kk1, k - 1, xitem)
                    Else
                        hzcx2 *= rCJA + 1
                        If strgcl = "" Then
                            strgcl = (ComponentMath.CTDbl(hzcx2))
                        Else
                            strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                        End If
                        xmlc1 = xmld.CreateElement("", "KITEM", "")
                        xmlc1.SetAttribute("bm", "", strC & "(同上楼层计算式子)")
                        xmlc1.SetAttribute("dorletor", "", "")
                        xmlc1.SetAttribute("jss", "", "")
                        xitem.AppendChild(xmlc1)
                    End If
                Else
                    If strgcl = "" Then
                        strgcl = (ComponentMath.CTDbl(hzcx2))
                    Else
                        strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                    End If
                    strjss = (ComponentMath.CTDbl(hzcx2))
                    If dg1.floorfrom = PubJssClass.SgFloornum Then
                        strC = PubJssClass.ShouG
                        xmlc1 = xmld.CreateElement("", "KITEM", "")
                        xmlc1.SetAttribute("bm", "", strC)
                        xmlc1.SetAttribute("dorletor", "", "")
                        xmlc1.SetAttribute("jss", "", "")
                        xitem.AppendChild(xmlc1)
                        AddLayerData(kk1, k - 1, xitem)
                    Else
                        strC = GetFloorStr(dg1.floorfrom) & "层"
                        If Math.Abs(hzcx2 - rgcl) > 0.001 Then
                            rgcl = hzcx2
                            xmlc1 = xmld.CreateElement("", "KITEM", "")
                            xmlc1.SetAttribute("bm", "", strC)
                            xmlc1.SetAttribute("dorletor", "", "")
                            xmlc1.SetAttribute("jss", "", "")
                            xitem.AppendChild(xmlc1)
                            AddLayerData(kk1, k - 1, xitem)
                        Else
                            xmlc1 = xmld.CreateElement("", "KITEM", "")
                            xmlc1.SetAttribute("bm", "", strC & "(同上楼层计算式子)")
                            xmlc1.SetAttribute("dorletor", "", "")
                            xmlc1.SetAttribute("jss", "", "")
                            xitem.AppendChild(xmlc1)
                        End If
                    End If
                End If
                xmli.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(hzcx1)
                kk1 = k
                dg1 = dg2c

                ' The new ITEM is appended to xmlc, the CALCJSX of the file already open.
                xmli = xmld.CreateElement("", "ITEM", "")
                sm = dg1.qd_na
                PubJssClass.GetDeNameDemode(sm, dg1)
                Add_xmlemel(xmli, dg1.qd_no, sm, dg1.dw, 0D, "", "")
                xmlc.AppendChild(xmli)
                xitem = xmld.CreateElement("", "KONG", "")
                xmli.AppendChild(xitem)
                hzcx1 = dg1.result : hzcx2 = dg1.result

                ' rgcl resets for each item, so repeats are only detected between floors of one
                ' item.
                rgcl = -1D
                strgcl = "" : strjss = ""
            End If
            ' After the last entry nothing else triggers a close, so the open segment is closed
            ' here, with AddLayerData reaching k itself rather than k - 1.
            If k = arrabc.Count - 1 Then
                If dg1.floorfrom <> dg1.floorto Then
                    Dim rCJA As Integer
                    If dg1.floorfrom = -100 Or dg1.floorto = -100 Then
                        rCJA = Math.Abs(dg1.floorto - PaperClass.GetMinLay()) + 1
                    Else
                        rCJA = Math.Abs(dg1.floorto - dg1.floorfrom)
                    End If
                    hzcx1 += hzcx2 * rCJA
                    strC = GetFloorStr(dg1.floorfrom) & "-" & GetFloorStr(dg1.floorto) & "层"
                    strjss = ComponentMath.CTDbl(hzcx2) & "×" & (rCJA + 1) & "层"
                    If Math.Abs(hzcx2 - rgcl) > 0.001 Then
                        rgcl = hzcx2
                        hzcx2 *= rCJA + 1
                        If strgcl = "" Then
                            strgcl = (ComponentMath.CTDbl(hzcx2))
                        Else
                            strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                        End If
                        xmlc1 = xmld.CreateElement("", "KITEM", "")
                        xmlc1.SetAttribute("bm", "", strC)
                        xmlc1.SetAttribute("dorletor", "", "")
                        xmlc1.SetAttribute("jss", "", "")
                        xitem.AppendChild(xmlc1)
                        AddLayerData(kk1, k, xitem)
                    Else
                        hzcx2 *= rCJA + 1
                        If strgcl = "" Then
                            strgcl = (ComponentMath.CTDbl(hzcx2))
                        Else
                            strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                        End If
                        xmlc1 = xmld.CreateElement("", "KITEM", "")
                        xmlc1.SetAttribute("bm", "", strC & "(同上楼层计算式子)")
                        xmlc1.SetAttribute("dorletor", "", "")
                        xmlc1.SetAttribute("jss", "", "")
                        xitem.AppendChild(xmlc1)
                    End If
                Else
                    If strgcl = "" Then
                        strgcl = (ComponentMath.CTDbl(hzcx2))
                    Else
                        strgcl = strgcl & "+" & (ComponentMath.CTDbl(hzcx2))
                    End If
                    strjss = (ComponentMath.CTDbl(hzcx2))
                    If dg1.floorfrom = PubJssClass.SgFloornum Then
                        strC = PubJssClass.ShouG
                        xmlc1 = xmld.CreateElement("", "KITEM", "")
                        xmlc1.SetAttribute("bm", "", strC)
                        ' Only this floor KITEM gets its own total as dorletor; every other floor
                        ' label leaves dorletor empty.
                        xmlc1.SetAttribute("dorletor", "", ComponentMath.CTDbl(hzcx2))
                        xmlc1.SetAttribute("jss", "", "")
                        xitem.AppendChild(xmlc1)
                        AddLayerData(kk1, k, xitem)
                    Else
                        strC = GetFloorStr(dg1.floorfrom) & "层"
                        If Math.Abs(hzcx2 - rgcl) > 0.001 Then
                            rgcl = hzcx2
                            xmlc1 = xmld.CreateElement("", "KITEM", "")
                            xmlc1.SetAttribute("bm", "", strC)
                            xmlc1.SetAttribute("dorletor", "", "")
                            xmlc1.SetAttribute("jss", "", "")
                            xitem.AppendChild(xmlc1)
                            AddLayerData(kk1, k, xitem)
                        Else
                            xmlc1 = xmld.CreateElement("", "KITEM", "")
                            xmlc1.SetAttribute("bm", "", strC & "(同上楼层计算式子)")
                            xmlc1.SetAttribute("dorletor", "", "")
                            xmlc1.SetAttribute("jss", "", "")
                            xitem.AppendChild(xmlc1)
                        End If
                    End If
                End If
            End If
            ' The item's dorletor is rewritten on every pass. The value left after the final close is
            ' the item total with floor multipliers applied.
            xmli.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(hzcx1)
        Next

    End Sub
    ''' <summary>
    ''' For entries begIdx to endIdx of list, writes a header KITEM for each run of equal Gj_name,
    ''' then one KITEM per entry with its position, unit, formula and result. It neither merges
    ''' formulas nor applies a floor multiplier.
    ''' </summary>
    Private Sub AddLayerData1(ByVal begIdx As Integer, endIdx As Integer, ByRef xmlelem As System.Xml.XmlElement)
        Dim xmli As System.Xml.XmlElement '子节点
        Dim xmlc As System.Xml.XmlElement
        Dim xmldokt As System.Xml.XmlDocument = xmlelem.OwnerDocument
        Dim dg1 As DataResluts
        Dim dg2 As DataResluts
        Dim cj As Double = 0D
        Dim i As Integer
        dg1 = CType(list(begIdx), DataResluts)
        xmli = xmldokt.CreateElement("", "KITEM", "")
        xmli.SetAttribute("bm", "", dg1.Gj_name)
        xmlelem.AppendChild(xmli)
        xmlc = xmldokt.CreateElement("", "KITEM", "")
        xmlc.SetAttribute("bm", "", dg1.position)
        xmlc.SetAttribute("dw", "", dg1.dw)
        xmlc.SetAttribute("jss", "", dg1.formula)
        xmlc.SetAttribute("dorletor", "", ComponentMath.CTDbl(dg1.result))
        xmlelem.AppendChild(xmlc)
        ' cj sums the results of the current run and resets at each new Gj_name; a header's
        ' dorletor is set only when its run ends.
        cj += dg1.result
        For i = begIdx + 1 To endIdx
            dg2 = CType(list(i), DataResluts)
            If dg1.Gj_name <> dg2.Gj_name Then
                xmli.SetAttribute("dorletor", "", PubJssClass.CTDbl(cj))
                xmli = xmldokt.CreateElement("", "KITEM", "")
                xmli.SetAttribute("bm", "", dg2.Gj_name)
                xmlelem.AppendChild(xmli)
                cj = 0
            End If
            dg1 = dg2
            xmlc = xmldokt.CreateElement("", "KITEM", "")
            xmlc.SetAttribute("bm", "", dg1.position)
            xmlc.SetAttribute("dw", "", dg1.dw)
            xmlc.SetAttribute("jss", "", dg1.formula)
            xmlc.SetAttribute("dorletor", "", ComponentMath.CTDbl(dg1.result))
            xmlelem.AppendChild(xmlc)
            cj += dg1.result
        Next
        ' The last run has no following name change, so its header total is set here.
        xmli.SetAttribute("dorletor", "", PubJssClass.CTDbl(cj))
    End Sub
    ''' <summary>
    ''' Writes one KITEM per run of neighbouring entries in list, from begIdx to endIdx, that share
    ''' a Gj_name. mc is the name, jss the joined formulas, sm the joined positions and dorletor the
    ''' summed result, scaled by the floor count when that is not 1.
    ''' </summary>
    Private Sub AddLayerData(ByVal begIdx As Integer, endIdx As Integer, ByRef xmlelem As System.Xml.XmlElement)
        Dim xmli As System.Xml.XmlElement '子节点
        Dim jss1 As String
        Dim sm1 As String
        Dim xmldokt As System.Xml.XmlDocument = xmlelem.OwnerDocument
        Dim dg1 As DataResluts
        Dim dg2 As DataResluts
        Dim cj As Double = 0D
        Dim i As Integer
        dg1 = CType(list(begIdx), DataResluts)
        Dim Banjr As Integer
        ' Banjr is the floor count from GetFloors; a value of 1 leaves both the formula and the
        ' total unscaled.
        Banjr = GetFloors(dg1.floorfrom, dg1.floorto)
        xmli = xmldokt.CreateElement("", "KITEM", "")
        xmli.SetAttribute("mc", "", dg1.Gj_name)
        xmlelem.AppendChild(xmli)
        cj = PubJssClass.CTDbl(dg1.result)
        ' ChuLiStr is applied to dg1.formula before jss1 reads it, so jss1 starts from the
        ' converted text.
        ChuLiStr(dg1.formula)
        jss1 = dg1.formula
        ' A Nothing position becomes empty so the later padding and joining have a string to work
        ' on.
        sm1 = dg1.position : If sm1 Is Nothing Then sm1 = ""
        For i = begIdx + 1 To endIdx
            dg2 = CType(list(i), DataResluts)
            ' A name change closes the open KITEM with its accumulated values and starts a new one
            ' from dg2.
            If dg1.Gj_name <> dg2.Gj_name Then
                If Banjr <> 1 Then
                    ' For example, results 1.2 and 0.8 with Banjr 3 give a dorletor of 6, and the
                    ' joined formula is wrapped as (…)×3[层].
                    cj = Banjr * cj
                    jss1 = "(" & jss1 & ")×" & Banjr & ceng
                End If

                xmli.SetAttribute("dorletor", "", PubJssClass.CTDbl(cj))
                xmli.SetAttribute("jss", "", jss1)
                xmli.SetAttribute("sm", "", sm1)
                dg1 = dg2
                '计算处理方向分层高度（根据）
                If dg1.floorfrom <> dg1.floorto Then
                    If dg1.floorfrom = -100 Or dg1.floorto = -100 Then '方向顶板
                        Banjr = Math.Abs(dg1.floorto - PaperClass.GetMinLay()) + 1
                    Else
                        Banjr = Math.Abs(dg1.floorto - dg1.floorfrom)
                    End If
                Else
                    Banjr = 1
                End If
                ' The new run takes its floor count from the entry that starts it.
                Banjr = GetFloors(dg1.floorfrom, dg1.floorto)
                xmli = xmldokt.CreateElement("", "KITEM", "")
                xmli.SetAttribute("mc", "", dg1.Gj_name)
                xmlelem.AppendChild(xmli)
                cj = PubJssClass.CTDbl(dg1.result)
                ChuLiStr(dg1.formula)
                jss1 = dg1.formula
                sm1 = dg1.position
            Else
                dg1 = dg2
                ' Banjr is recomputed for each merged entry, so a run is scaled by the floor count
                ' of its last entry.
                Banjr = GetFloors(dg1.floorfrom, dg1.floorto)
                ChuLiStr(dg1.formula)
                ' Formula and position text are padded to the same width before each join, so each
                ' added part starts at the same column in both strings.
                GetTwoLenString(jss1, sm1)
                jss1 = jss1 & "+" & dg1.formula
                sm1 = sm1 & " " & dg1.position
                cj += PubJssClass.CTDbl(dg1.result)

            End If

        Next
        ' The final run is not closed inside the loop, so its scaling and attributes are written
        ' here.
        If Banjr <> 1 Then
            cj = Banjr * cj
            jss1 = "(" & jss1 & ")×" & Banjr & ceng
        End If
        xmli.SetAttribute("dorletor", "", PubJssClass.CTDbl(cj))
        xmli.SetAttribute("jss", "", jss1)
        xmli.SetAttribute("sm", "", sm1)
    End Sub

    ''' <summary>
    ''' Converts a formula to the report's bracket style. A trailing 根 marks every 根 as a unit,
    ''' square brackets already in the text become parentheses, ÷ becomes /, and AddTextKH then
    ''' brackets the text runs. For example, 3.0×2根 becomes 3.0×2【根】 and then 3.0×2[根].
    ''' </summary>
    Private Sub ChuLiStr(ByRef str As String)
        If str Is Nothing Then Return
        ' Nothing and one-character strings are returned unchanged, and AddTextKH is skipped for
        ' them.
        If str.Length <= 1 Then Return
        If str.Substring(str.Length - 1, 1) = "根" Then
            str = str.Replace("根", "【根】")
        End If
        ' Order matters here. The existing [ and ] become parentheses first, and only then do the
        ' 【】 markers become square brackets, so the markers added above keep their square form.
        str = str.Replace("[", "(")
        str = str.Replace("]", ")")
        str = str.Replace("】", "]")
        str = str.Replace("【", "[")
        str = str.Replace("÷", "/")
        AddTextKH(str)
    End Sub
    ''' <summary>
    ''' 将中文加中括号
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Private Sub AddTextKH(ByRef str As String)
        ' Builds the result in str1 in one scan. Digits, '.', parentheses, +, -, × and / are
        ' copied, a [ … ] run is copied whole, and any other run of text is wrapped in [ ]. For
        ' example, 长2.5×宽 becomes [长]2.5×[宽].
        Dim str1 As String = ""
        Dim chartext As String = ""
        Dim i As Integer
        For i = 0 To str.Length - 1
            chartext = str.Substring(i, 1)
            If chartext = "." Or chartext = "(" Or chartext = ")" Or chartext = "+" Or chartext = "-" Or chartext = "×" Or chartext = "/" Then
                str1 = str1 + chartext
            ElseIf IsNumeric(chartext) = False Then

                ' A [ is copied through its matching ], and i jumps to that position. If no ]
                ' follows, the [ is not copied and scanning resumes at the next character.
                If chartext = "[" Then
                    Dim netxt As String = chartext
                    Dim c3 As Integer
                    For c3 = i + 1 To str.Length - 1
                        If str.Substring(c3, 1) = "]" Then
                            netxt = netxt + str.Substring(c3, 1)
                            i = c3
                            str1 = str1 + netxt
                            Exit For
                        Else
                            netxt = netxt + str.Substring(c3, 1)
                        End If
                    Next
                Else
                    ' A text run ends at the next digit, operator or bracket. That character is
                    ' written after the closing ] and consumed by moving i to it.
                    Dim netxt As String = "[" + chartext
                    Dim c3 As Integer, dste As String
                    For c3 = i + 1 To str.Length - 1
                        dste = str.Substring(c3, 1)
                        If dste = "." Or dste = "(" Or dste = ")" Or dste = "[" Or dste = "]" Or dste = "+" Or dste = "-" Or dste = "×" Or dste = "/" Then
                            netxt = netxt + "]" + dste
                            i = c3
                            str1 = str1 + netxt
                            Exit For
                        Else
                            If IsNumeric(dste) = False Then
                                netxt = netxt + dste
                            Else
                                netxt = netxt + "]" + dste
                                i = c3
                                str1 = str1 + netxt
                                Exit For
                            End If
                        End If
                    Next
                    ' When no terminator is found, the For loop leaves c3 at str.Length, which
                    ' marks a run reaching the end, and the run is closed here. This also covers a
                    ' text character in the last position, where the inner loop does not run.
                    If c3 = str.Length Then
                        str1 = str1 + netxt + "]"
                        i = str.Length - 1
                    End If
                End If

            Else
                str1 = str1 + chartext
            End If
        Next
        str = str1
    End Sub
    ''' <summary>
    ''' 计算两个字符串位数
    ''' </summary>
    ''' <param name="formulaStr"></param>
    ''' <param name="msStr"></param>
    ''' <remarks></remarks>
    Private Sub GetTwoLenString(ByRef formulaStr As String, ByRef msStr As String)

        ' StrLength of Nothing is 0, so msStr may still be Nothing here; it is set to empty just
        ' below.
        Dim n1 As Integer = StrLength(formulaStr)
        Dim n2 As Integer = StrLength(msStr)
        Dim ist As Integer
        If msStr Is Nothing Then msStr = ""
        ' Width is Length plus StrLength, so a character outside ASCII counts twice. For example,
        ' formulaStr 1.2×3 gives 5 + 1 = 6 and msStr 外墙 gives 2 + 2 = 4, so ist is 2.
        ist = (formulaStr.Length + n1) - (n2 + msStr.Length)
        If ist < 0 Then
            Dim i As Integer
            ' This loop runs |ist| times, so the padded string ends as wide as the other.
            For i = 1 To Math.Abs(ist)
                formulaStr = formulaStr + " "
            Next
        ElseIf ist > 0 Then
            Dim i As Integer
            ' With ist = 2 from the example above, 外墙 gains two spaces.
            For i = 1 To ist
                msStr = msStr + " "
            Next
        End If
    End Sub
    ''' <summary>
    ''' Counts the characters that ASCIIEncoding cannot represent, because they encode as ? (byte
    ''' 63); a literal ? in the text is counted as well. The result is the extra width, not the
    ''' length.
    ''' </summary>
    Function StrLength(ByVal Str As String) As Integer
        Dim temp As System.Text.ASCIIEncoding
        temp = New System.Text.ASCIIEncoding
        Dim t() As Byte
        Dim len As Integer = 0
        Dim wildlen As Integer = 0
        If Str Is Nothing Then Return 0

        t = temp.GetBytes(Str)
        While len < t.Length
            If t(len) = 63 Then '※1 长度为2
                wildlen = wildlen + 1
            End If
            len = len + 1
        End While

        Return wildlen
    End Function
    ''' <summary>
    ''' Display width with characters above code 256 counted as 2; for example, 外墙1 gives 5.
    ''' </summary>
    Private Function LenC(ByVal str As String) As Integer
        Dim c As Integer, rlen As Integer = 0
        For c = 0 To str.Length - 1
            If AscW(str.Substring(c, 1)) > 256 Then
                rlen += 2
            Else
                rlen += 1
            End If
        Next
        Return rlen
    End Function
    Private Sub Add_xmlemel(ByRef xmlemel As System.Xml.XmlElement, ByVal qdno As String, ByVal qdname As String, ByVal dw As String, _
                            ByVal dorletor As Double, ByVal jss As String, ByVal tz As String)
        ' All six attributes are always set, even when empty, because later code reaches dorletor
        ' through Attributes("dorletor").InnerXml and needs it to exist.
        xmlemel.SetAttribute("bm", "", qdno)
        xmlemel.SetAttribute("mc", "", qdname)
        xmlemel.SetAttribute("dw", "", dw)
        xmlemel.SetAttribute("tzf", "", tz)
        xmlemel.SetAttribute("jss", "", jss)
        ' dorletor is a Double passed where SetAttribute takes text, so it is converted
        ' implicitly, and 0D is written as 0.
        xmlemel.SetAttribute("dorletor", "", dorletor)
    End Sub
End Class
