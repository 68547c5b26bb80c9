' Turns a list of DataResluts rows into fxgc elements under the element given to AddNodes, opening
' a new fxgc each time fb_name changes from one row to the next. AddNodes sorts the rows with
' FbCSQddeReverserClass, regroups them through GetFZ and OrderArraylist, then walks the regrouped
' list once. During that walk it opens qd, de, dexm and qdtz nodes according to each row's pro,
' and sums floor-weighted quantities into the dorletor attribute that Add_xmlemel creates.
' Add_tz_node fills each qdtz with numbered tzxm entries. It builds them from the feature table
' for the bill code, from the row's TQD and remark, and from project parameters read for the row's
' fid.
Imports Func
Imports System.Xml

Public Class XmlFbCsQdDeClass
    Inherits XmlOutBaseClass

    ''' <summary>
    ''' Passed to every GetReMark and GetDeNamedqmode call in AddNodes, so what it holds feeds into
    ''' each de name and each 措施清单 name built there.
    ''' </summary>
    Public addfloorcol As New Collection
    'grouplist 生成excel2007工作簿的类为 ExcelToXml，内部调用
    'excel2007工作簿中内容，写成xml
    '分部清单转换到分部措施，分部清单定额转换到分部措施定额，excel工作簿中不同分部的数据，写到工作簿不同的工作表
    '不同分部的工作表，写到不同分部指标节点
    '用行数据生成一组xml节点
    Private Function GetFZ(ByVal list As ArrayList, ByRef sIndex As Integer, ByRef relist As ArrayList) As Boolean
        ' relist is reset before any check, so a False return leaves it Nothing. sIndex is ByRef
        ' and doubles as the For variable below, so on return it points at the first row not
        ' taken, or at list.Count when the loop ran to the end.
        relist = Nothing

        Dim temp As New DataResluts
        Dim tmpqd As DataResluts
        Dim tmpde As DataResluts
        Dim tmpfb As DataResluts
        If list Is Nothing Then
            Return False
        End If
        '索引到list最后一项情况
        If sIndex > list.Count - 1 Then
            Return False
        End If
        temp = list(sIndex)
        relist = New ArrayList
        '根据当前项情况设置开始索引查找条件
        If temp.pro = "清单" Then
            '找到本构件在清单列列中插入本清单,在定额列中在将所有子定额一同插入
            For sIndex = sIndex To list.Count - 1
                tmpqd = list(sIndex)
                ' A 清单 group is the start row plus the following consecutive rows that share its
                ' qd_no or name it as parent_no. The first row matching neither ends the group.
                ' The start row matches itself, so every True return moves sIndex forward by at
                ' least one.
                If tmpqd.qd_no = temp.qd_no Then
                    relist.Add(list(sIndex))
                ElseIf tmpqd.parent_no = temp.qd_no Then
                    relist.Add(list(sIndex))
                Else
                    Exit For
                End If

            Next
        ElseIf temp.pro = "定额" Then
            For sIndex = sIndex To list.Count - 1
                tmpde = list(sIndex)
                ' A 定额 group takes consecutive rows with the same qd_no only.
                If tmpde.qd_no <> temp.qd_no Then
                    Exit For
                End If
                relist.Add(list(sIndex))
            Next

        Else
            '措施项目

            For sIndex = sIndex To list.Count - 1
                ' Any other pro takes every remaining row, so the next call finds sIndex equal to
                ' list.Count and returns False.
                tmpfb = list(sIndex)

                relist.Add(list(sIndex))
            Next

        End If
        Return True
    End Function

    '对lst排序，找到清单与定额关系
    Private Sub OrderArraylist(ByRef list As ArrayList)
        ' An empty group is left as it is and the first item is not read.
        If list.Count = 0 Then
            Exit Sub
        End If
        Dim temp As DataResluts = list.Item(0)


        ' Only a group led by a 清单 with non-empty TQD whose countitem contains 体积 is re-sorted
        ' with LocalCompareQD; every other group keeps the order set by FbCSQddeReverserClass.
        If temp.pro = "清单" AndAlso temp.TQD <> "" Then
            If temp.countitem.Contains("体积") Then
                list.Sort(New LocalCompareQD)
            End If

        End If
    End Sub
    'grouplist 生成excel2007工作簿的类为 ExcelToXml，内部调用
    'excel2007工作簿中内容，写成xml
    '分部清单转换到分部措施，分部清单定额转换到分部措施定额，excel工作簿中不同分部的数据，写到工作簿不同的工作表
    '不同分部的工作表，写到不同分部指标节点
    '用行数据生成一组xml节点
    Overrides Sub AddNodes(ByVal grouplist As ArrayList, _
                           ByVal classtype As String, ByRef xmlelem As XmlElement)

        '分部指标xml节点
        MyBase.AddNodes(grouplist, classtype, xmlelem)
        ' The base AddNodes in XmlOutBaseClass has an empty body, so a missing or empty list adds
        ' nothing to xmlelem.
        If grouplist Is Nothing Then
            Exit Sub
        End If
        If grouplist.Count = 0 Then
            Exit Sub
        End If

        '添加数据节点
        '工程节点

        Dim xmlgcnode As XmlElement
        '措施
        Dim xmlcsnode As XmlElement

        Dim xmlqdxm As XmlElement
        Dim xmlcsqdxm As XmlElement
        Dim xmlqd As XmlElement

        '定额
        Dim xmldexm As XmlElement
        Dim xmlde As XmlElement
        '特征
        Dim xmltzxm As XmlElement

        Dim tempresult As String
        Dim dequery As String
        Dim grouproot As New FbCSQddeReverserClass
        Dim tmpgcl As Double

        ' Sorting puts rows of one division, and within it rows of one bill item, next to each
        ' other. GetFZ and the quantity merge below only compare consecutive rows, so they depend
        ' on this order.
        grouplist.Sort(grouproot)
        Dim sIndex As Integer
        Dim sFbName As String
        Dim sqdNum As String
        Dim result As DataResluts
        Dim floors As Integer
        Dim i As Integer
        sIndex = 0
        Dim grouplist1 As New ArrayList
        Dim templist As ArrayList
        ' Each call returns the next group and moves sIndex past it. Groups are appended to
        ' grouplist1 in order, and the XML walk below reads only grouplist1.
        While GetFZ(grouplist, sIndex, templist)
            '排序
            If templist Is Nothing Then
                Continue While
            End If
            If templist.Count = 0 Then
                Continue While
            End If
            OrderArraylist(templist)

            '添加到新列表
            For i = 0 To templist.Count - 1
                grouplist1.Add(templist(i))

            Next

        End While

        Dim lastResult As New Collection
        Dim tempresult1 As DataResluts
        Dim doc As XmlDocument = xmlelem.OwnerDocument
        dequery = ""
        sqdNum = ""
        '生成数据结构
        result = grouplist1.Item(0)
        xmlgcnode = doc.CreateElement("", "fxgc", "")
        xmlgcnode.SetAttribute("mc", "", result.fb_name)
        xmlelem.AppendChild(xmlgcnode)

        xmlqdxm = doc.CreateElement("", "qdxm", "")
        xmlgcnode.AppendChild(xmlqdxm)

        xmlcsnode = doc.CreateElement("", "fxcs", "")
        xmlcsnode.SetAttribute("mc", "", result.fb_name)
        xmlgcnode.AppendChild(xmlcsnode)

        xmlcsqdxm = doc.CreateElement("", "qdxm", "")
        xmlcsnode.AppendChild(xmlcsqdxm)

        ' Fresh elements give all four variables a value before the first row picks a branch,
        ' since some branches create only part of them.
        xmldexm = doc.CreateElement("", "dexm", "")
        xmlqd = doc.CreateElement("", "qd", "")
        xmlde = doc.CreateElement("", "de", "")
        xmltzxm = doc.CreateElement("", "tzxm", "")
        tmpgcl = 0
        ' The branch follows pro. 清单 opens a qd with dexm and qdtz children. 定额 opens a qd for
        ' parent_no and Parent_name with a de under it. 措施清单 opens a qd in the fxcs list. Any
        ' other pro adds only a de to the current dexm.
        If result.pro = "清单" Then
            ' dequery holds the bill code of the open qd, so later 定额 rows in the same division
            ' can reuse that qd when their parent_no matches.
            dequery = result.qd_no
            xmlqd = doc.CreateElement("", "qd", "")
            sFbName = result.qd_na
            PubJssClass.GetsgQdName(sFbName, result.TQD, result.remark)
            Add_xmlemel(xmlqd, (result.qd_no), sFbName, (result.dw), 0)
            xmlqdxm.AppendChild(xmlqd)
            xmldexm = doc.CreateElement("", "dexm", "")
            xmlqd.AppendChild(xmldexm)
            xmltzxm = doc.CreateElement("", "qdtz", "")
            xmlqd.AppendChild(xmltzxm)
            Add_tz_node(xmltzxm, result.qd_no, result)

        ElseIf result.pro = "定额" Then

            dequery = result.parent_no
            xmlqd = doc.CreateElement("", "qd", "")
            Add_xmlemel(xmlqd, (result.parent_no), result.Parent_name, "", 0)
            '添加定额项目？
            xmlqdxm.AppendChild(xmlqd)
            xmldexm = doc.CreateElement("", "dexm", "")
            xmlqd.AppendChild(xmldexm)

            xmltzxm = doc.CreateElement("", "qdtz", "")
            xmlqd.AppendChild(xmltzxm)
            Add_tz_node(xmltzxm, result.parent_no, result)
            xmlde = doc.CreateElement("", "de", "")

            sFbName = result.qd_na
            '特征

            tempresult = PubJssClass.GetReMark(result, Me.addfloorcol)
            '设置定额名称
            PubJssClass.GetDeNamedqmode(sFbName, tempresult, Me.addfloorcol)
            Add_xmlemel(xmlde, (result.qd_no), sFbName, (result.dw), 0)
            xmldexm.AppendChild(xmlde)


        ElseIf result.pro = "措施清单" Then
            dequery = result.qd_no
            xmlqd = doc.CreateElement("", "qd", "")
            sFbName = result.qd_na
            '特征
            tempresult = PubJssClass.GetReMark(result, Me.addfloorcol)
            '设置定额名称
            PubJssClass.GetDeNamedqmode(sFbName, tempresult, Me.addfloorcol)
            ' This starting dorletor does not last: 措施清单 contains 清单, so the flush writes tmpgcl
            ' over it when the node closes.
            Add_xmlemel(xmlqd, (result.qd_no), sFbName, (result.dw), result.result)
            xmlcsqdxm.AppendChild(xmlqd)
            xmldexm = doc.CreateElement("", "dexm", "")
            xmlqd.AppendChild(xmldexm)

            xmltzxm = doc.CreateElement("", "qdtz", "")
            xmlqd.AppendChild(xmltzxm)
            Add_tz_node(xmltzxm, result.qd_no, result)

        Else
            xmlde = doc.CreateElement("", "de", "")

            sFbName = result.qd_na
            '特征

            tempresult = PubJssClass.GetReMark(result, Me.addfloorcol)
            '设置定额名称
            PubJssClass.GetDeNamedqmode(sFbName, tempresult, Me.addfloorcol)
            Add_xmlemel(xmlde, (result.qd_no), sFbName, (result.dw), 0)
            xmldexm.AppendChild(xmlde)
        End If

        ' Floors spanned times result gives the row's quantity; for example floorfrom 3, floorto 5
        ' and result 2 give 3 × 2 = 6.
        floors = GetFloors(result.floorfrom, result.floorto)


        ' tmpgcl is the pending quantity of the open node: floor count times result. It is written
        ' into dorletor only when the node closes, so every path that opens a new node flushes it
        ' first.
        tmpgcl = floors * result.result
        ' With a single row the loop below does not run, so that row's total is written here.
        If grouplist1.Count = 1 Then
            If result.pro.Contains("清单") Then
                ' The pro test decides where a total goes. Contains("清单") covers both 清单 and 措施清单,
                ' which write into qd, while 定额 and 措施定额 write into de.
                xmlqd.Attributes(3).InnerXml = CTDbl(tmpgcl)
            ElseIf result.pro = "定额" Then
                xmlde.Attributes(3).InnerXml = CTDbl(tmpgcl)
            End If
        End If
        ' Each later row either starts a new division, merges into the open node, or closes the
        ' open node and opens a new one. i starts at 1 because row 0 was handled above.
        For i = 1 To grouplist1.Count - 1
            tempresult1 = grouplist1.Item(i)
            ' A new fb_name flushes the open total first, then builds a fresh fxgc/fxcs pair.
            ' Because of that, a 定额 row here gets a new parent qd without checking dequery.
            If result.fb_name <> tempresult1.fb_name Then
                If result.pro.Contains("清单") Then
                    xmlqd.Attributes(3).InnerXml = CTDbl(tmpgcl)

                ElseIf result.pro = "定额" Then
                    xmlde.Attributes(3).InnerXml = CTDbl(tmpgcl)
                ElseIf result.pro = "措施定额" Then
                    xmlde.Attributes(3).InnerXml = CTDbl(tmpgcl)
                End If
                result = tempresult1

                xmlgcnode = doc.CreateElement("", "fxgc", "")
                xmlgcnode.SetAttribute("mc", "", result.fb_name)
                xmlelem.AppendChild(xmlgcnode)

                xmlqdxm = doc.CreateElement("", "qdxm", "")
                xmlgcnode.AppendChild(xmlqdxm)

                xmlcsnode = doc.CreateElement("", "fxcs", "")
                xmlcsnode.SetAttribute("mc", "", result.fb_name)
                xmlgcnode.AppendChild(xmlcsnode)

                xmlcsqdxm = doc.CreateElement("", "qdxm", "")
                xmlcsnode.AppendChild(xmlcsqdxm)


                If result.pro = "清单" Then
                    dequery = result.qd_no
                    xmlqd = doc.CreateElement("", "qd", "")
                    sFbName = result.qd_na

                    PubJssClass.GetsgQdName(sFbName, result.TQD, result.remark)
                    Add_xmlemel(xmlqd, (result.qd_no), sFbName, (result.dw), 0)
                    xmlqdxm.AppendChild(xmlqd)
                    xmldexm = doc.CreateElement("", "dexm", "")
                    xmlqd.AppendChild(xmldexm)


                    xmltzxm = doc.CreateElement("", "qdtz", "")
                    xmlqd.AppendChild(xmltzxm)
                    Add_tz_node(xmltzxm, result.qd_no, result)

                ElseIf result.pro = "定额" Then
                    dequery = result.parent_no
                    xmlqd = doc.CreateElement("", "qd", "")
                    Add_xmlemel(xmlqd, (result.parent_no), result.Parent_name, "", 0)
                    xmlqdxm.AppendChild(xmlqd)
                    xmldexm = doc.CreateElement("", "dexm", "")
                    xmlqd.AppendChild(xmldexm)

                    xmltzxm = doc.CreateElement("", "qdtz", "")
                    xmlqd.AppendChild(xmltzxm)
                    Add_tz_node(xmltzxm, result.parent_no, result)
                    xmlde = doc.CreateElement("", "de", "")

                    sFbName = result.qd_na
                    '特征

                    tempresult = PubJssClass.GetReMark(result, Me.addfloorcol)
                    '设置定额名称
                    PubJssClass.GetDeNamedqmode(sFbName, tempresult, Me.addfloorcol)
                    Add_xmlemel(xmlde, (result.qd_no), sFbName, (result.dw), 0)
                    xmldexm.AppendChild(xmlde)
                ElseIf result.pro = "措施清单" Then
                    dequery = result.qd_no
                    xmlqd = doc.CreateElement("", "qd", "")
                    sFbName = result.qd_na
                    '特征
                    tempresult = PubJssClass.GetReMark(result, Me.addfloorcol)
                    '设置定额名称
                    PubJssClass.GetDeNamedqmode(sFbName, tempresult, Me.addfloorcol)
                    ' Like the first-row case, this starting dorletor of 1 is replaced by the
                    ' flush when the node closes.
                    Add_xmlemel(xmlqd, (result.qd_no), sFbName, (result.dw), 1)
                    xmlcsqdxm.AppendChild(xmlqd)
                    xmldexm = doc.CreateElement("", "dexm", "")
                    xmlqd.AppendChild(xmldexm)

                    xmltzxm = doc.CreateElement("", "qdtz", "")
                    xmlqd.AppendChild(xmltzxm)
                    Add_tz_node(xmltzxm, result.qd_no, result)

                Else
                    xmlde = doc.CreateElement("", "de", "")

                    sFbName = result.qd_na
                    '特征

                    tempresult = PubJssClass.GetReMark(result, Me.addfloorcol)
                    '设置定额名称
                    PubJssClass.GetDeNamedqmode(sFbName, tempresult, Me.addfloorcol)
                    Add_xmlemel(xmlde, (result.qd_no), sFbName, (result.dw), 0)
                    xmldexm.AppendChild(xmlde)
                End If


                floors = GetFloors(result.floorfrom, result.floorto)
                tmpgcl = floors * result.result
            Else
                ' Rows merge only when qd_no, remark and value all match the open row. Example:
                ' the open row spans floors 3 to 5 with result 2, so tmpgcl is 6. A merging row
                ' with floorfrom equal to floorto and result 4 adds 1 × 4, giving 10. No node is
                ' created, and the GoTo jumps to the last-row check.
                If result.qd_no = tempresult1.qd_no Then
                    If result.remark = tempresult1.remark Then
                        If result.value = tempresult1.value Then
                            result = tempresult1
                            floors = GetFloors(result.floorfrom, result.floorto)
                            tmpgcl = tmpgcl + (floors * result.result)
                            GoTo CONTINUENEWFB
                        End If
                    End If

                End If

                ' Otherwise the open node receives its total before result moves on to the new
                ' row.
                If result.pro.Contains("清单") Then
                    xmlqd.Attributes(3).InnerXml = CTDbl(tmpgcl)
                ElseIf result.pro = "定额" Then
                    xmlde.Attributes(3).InnerXml = CTDbl(tmpgcl)
                ElseIf result.pro = "措施定额" Then
                    xmlde.Attributes(3).InnerXml = CTDbl(tmpgcl)
                End If


                result = tempresult1
                If result.pro = "清单" Then
                    dequery = result.qd_no
                    xmlqd = doc.CreateElement("", "qd", "")
                    sFbName = result.qd_na
                    PubJssClass.GetsgQdName(sFbName, result.TQD, result.remark)
                    Add_xmlemel(xmlqd, (result.qd_no), sFbName, (result.dw), 0)
                    xmlqdxm.AppendChild(xmlqd)
                    xmldexm = doc.CreateElement("", "dexm", "")
                    xmlqd.AppendChild(xmldexm)

                    xmltzxm = doc.CreateElement("", "qdtz", "")
                    xmlqd.AppendChild(xmltzxm)
                    Add_tz_node(xmltzxm, result.qd_no, result)

                ElseIf result.pro = "定额" Then
                    ' A 定额 whose parent_no equals dequery joins the qd already opened for that
                    ' parent, so consecutive quota rows under one bill item share one qd and one
                    ' dexm.
                    If result.parent_no <> dequery Then
                        dequery = result.parent_no
                        xmlqd = doc.CreateElement("", "qd", "")
                        Add_xmlemel(xmlqd, (result.parent_no), result.Parent_name, "", 0)
                        xmlqdxm.AppendChild(xmlqd)
                        xmldexm = doc.CreateElement("", "dexm", "")
                        xmlqd.AppendChild(xmldexm)

                        xmltzxm = doc.CreateElement("", "qdtz", "")
                        xmlqd.AppendChild(xmltzxm)
                        Add_tz_node(xmltzxm, result.parent_no, result)

                    End If
                    xmlde = doc.CreateElement("", "de", "")
                    sFbName = result.qd_na
                    '特征

                    tempresult = PubJssClass.GetReMark(result, Me.addfloorcol)
                    '设置定额名称
                    PubJssClass.GetDeNamedqmode(sFbName, tempresult, Me.addfloorcol)
                    Add_xmlemel(xmlde, (result.qd_no), sFbName, (result.dw), 0)
                    xmldexm.AppendChild(xmlde)
                ElseIf result.pro = "措施清单" Then
                    dequery = result.qd_no
                    xmlqd = doc.CreateElement("", "qd", "")
                    sFbName = result.qd_na
                    '特征

                    tempresult = PubJssClass.GetReMark(result, Me.addfloorcol)
                    '设置定额名称
                    PubJssClass.GetDeNamedqmode(sFbName, tempresult, Me.addfloorcol)
                    Add_xmlemel(xmlqd, (result.qd_no), sFbName, (result.dw), 0)
                    xmlcsqdxm.AppendChild(xmlqd)
                    xmldexm = doc.CreateElement("", "dexm", "")
                    xmlqd.AppendChild(xmldexm)

                    xmltzxm = doc.CreateElement("", "qdtz", "")
                    xmlqd.AppendChild(xmltzxm)
                    Add_tz_node(xmltzxm, result.qd_no, result)
                Else
                    xmlde = doc.CreateElement("", "de", "")

                    sFbName = result.qd_na
                    '特征

                    tempresult = PubJssClass.GetReMark(result, Me.addfloorcol)
                    '设置定额名称
                    PubJssClass.GetDeNamedqmode(sFbName, tempresult, Me.addfloorcol)
                    Add_xmlemel(xmlde, (result.qd_no), sFbName, (result.dw), 0)
                    xmldexm.AppendChild(xmlde)
                End If


                floors = GetFloors(result.floorfrom, result.floorto)
                tmpgcl = floors * result.result
            End If
CONTINUENEWFB:
            ' The last row has no following row to trigger a flush, so its open total is written
            ' here, whether it merged or opened a node.
            If i = grouplist1.Count - 1 Then
                If result.pro.Contains("清单") Then
                    xmlqd.Attributes(3).InnerXml = CTDbl(tmpgcl)
                ElseIf result.pro = "定额" Then
                    xmlde.Attributes(3).InnerXml = CTDbl(tmpgcl)
                ElseIf result.pro = "措施定额" Then
                    xmlde.Attributes(3).InnerXml = CTDbl(tmpgcl)
                End If
            End If

        Next


    End Sub

    ''' <summary>
    ''' 调用addtznode生成工程量清单节点，添加特征项目
    ''' xmlemel清单节点 qdno 清单编码，取特征关系表中特征关系，生成xml节点
    ''' </summary>
    ''' <param name="xmlemel"></param>
    ''' <param name="qdno"></param>
    ''' <remarks></remarks>
    Private Sub Add_xmlemel(ByRef xmlemel As XmlElement, _
                            ByVal qdno As String, ByVal qdname As String, ByVal dw As String, ByVal dorletor As Double)
        ' Attribute order matters here. AddNodes writes the summed quantity through Attributes(3),
        ' so dorletor must stay the fourth attribute, after bh, mc and dw.
        xmlemel.SetAttribute("bh", "", qdno)
        xmlemel.SetAttribute("mc", "", qdname)
        xmlemel.SetAttribute("dw", "", dw)
        xmlemel.SetAttribute("dorletor", "", dorletor)
        ' lb and tzf get the same fixed values on every element, so qd and de elements differ only
        ' in bh, mc, dw and dorletor.
        xmlemel.SetAttribute("lb", "", "合价")
        xmlemel.SetAttribute("tzf", "", "")
    End Sub
    ''' <summary>
    ''' Writes one numbered tzxm per row of the feature table for qdno, taking column 0 as mc and
    ''' column 1 as nr, with DBNull read as empty text. A non-blank value replaces the content of
    ''' the row named exactly 混凝土强度等级. A missing DataSet or an empty first table adds nothing.
    ''' </summary>
    Private Sub Add_tz_node1(ByRef xmlemel As XmlElement, _
                                  ByVal qdno As String, ByVal value As String)
        Dim doc As XmlDocument = xmlemel.OwnerDocument
        Dim tds As DataSet = Nothing
        PubJssClass.GetTzDs(qdno, tds)
        If tds Is Nothing Then
            Exit Sub
        End If
        If tds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        ' bh numbering starts at 1 and goes up by one per tzxm written.
        Dim tzno As Integer = 1
        Dim tzname As String
        Dim tz As String
        Dim xmltz As XmlElement
        For i = 0 To tds.Tables(0).Rows.Count - 1
            If IsDBNull(tds.Tables(0).Rows(i)(0)) Then
                tzname = ""
            Else
                tzname = tds.Tables(0).Rows(i)(0)

            End If
            If IsDBNull(tds.Tables(0).Rows(i)(1)) Then
                tz = ""
            Else
                tz = tds.Tables(0).Rows(i)(1)

            End If
            '混凝土强度
            If tzname = "混凝土强度等级" And Not (Trim(value) = "") Then
                tz = value
            End If

            xmltz = doc.CreateElement("", "tzxm", "")
            xmlemel.AppendChild(xmltz)
            xmltz.SetAttribute("bh", "", tzno)
            xmltz.SetAttribute("mc", "", tzname)
            xmltz.SetAttribute("nr", "", tz)
            tzno = tzno + 1
        Next
    End Sub
    ''' <summary>
    ''' Fills a qdtz in two passes that share one tzno counter. The first pass writes feature-table
    ''' rows for qdno, with some contents replaced by computed values; the second writes each remark
    ''' part as a custom feature.
    ''' </summary>
    Private Sub Add_tz_node(ByRef xmlemel As XmlElement, _
                           ByVal qdno As String, ByVal result As DataResluts)

        Dim doc As XmlDocument = xmlemel.OwnerDocument
        Dim tzno As Integer = 1
        Dim ispc As Boolean

        Dim topdepth As Boolean
        Dim tempcol As New Collection
        ' tempcol receives values parsed from TQD; the 砼强度 and 混凝土种类 keys are read from it below.
        PubJssClass.GetTZValue(result.TQD, tempcol)
        ispc = False
        topdepth = False
        Dim sqldepth As String = ""
        Dim attStr As String = result.remark
        Dim atts() As String = Nothing
        If Not (attStr = "") Then
            ' Full-width commas become ASCII commas so remark splits on either kind. Example:
            ' "A，挖土深度2m" gives the parts A and 挖土深度2m, and sqldepth becomes 2m.
            attStr = attStr.Replace("，", ",")
            atts = attStr.Split(",")
            For i = 0 To atts.Length - 1
                If atts(i).Contains("挖土深度") Then
                    sqldepth = atts(i).Replace("挖土深度", "")
                    Exit For
                End If

            Next


        End If

        '读构件实体属性
        Dim prjparams As New Collection
        ' Parameters read for the row's fid supply the 土壤类别 and 挖土机械 contents.
        PubJssClass.ReadPrjParam(result.fid, prjparams)

        Dim tds As DataSet = Nothing
        GetTzDs(qdno, tds)
        Dim xmltz As XmlElement
        If Not (tds Is Nothing) AndAlso tds.Tables(0).Rows.Count <> 0 Then
            Dim rowindex As Integer = 0
            Dim tzname As String
            Dim tz As String

            Dim defaultvalue As String = ""
            For i = 0 To tds.Tables(0).Rows.Count - 1
                ' A row with a null name or content is skipped and takes no number.
                If IsDBNull(tds.Tables(0).Rows(i)(0)) Or IsDBNull(tds.Tables(0).Rows(i)(1)) Then
                    Continue For
                End If
                tzname = tds.Tables(0).Rows(i)(0)
                tz = tds.Tables(0).Rows(i)(1)
                ' Feature names are matched with Contains. A VB Collection lookup by a missing key
                ' raises an error, so a feature naming 混凝土强度等级, 混凝土种类, 土壤类别 or 挖土机械 needs the
                ' matching key in tempcol or prjparams.
                If tzname.Contains("混凝土强度等级") Then
                    tz = tempcol("砼强度").ToString
                    ispc = True
                End If
                If tzname.Contains("混凝土种类") Then
                    tz = tempcol("混凝土种类").ToString
                End If


                If tzname.Contains("土壤类别") Then
                    tz = prjparams("土壤类别").ToString
                End If
                If tzname.Contains("挖土机械") Then
                    tz = prjparams("挖土机械").ToString
                End If
                If tzname.Contains("挖土深度") Then
                    ' topdepth records that the table already carried the depth, so the remark
                    ' part holding it is not repeated as a custom feature.
                    topdepth = True
                    tz = sqldepth
                End If
                xmltz = doc.CreateElement("", "tzxm", "")
                xmlemel.AppendChild(xmltz)
                xmltz.SetAttribute("bh", "", tzno)
                xmltz.SetAttribute("mc", "", tzname)
                xmltz.SetAttribute("nr", "", tz)
                tzno = tzno + 1
            Next

        End If


        '自定义特征
        attStr = result.remark

        ' atts stays Nothing when remark is empty, and then no custom features are added.
        If Not (atts Is Nothing) Then
            Dim sindex As Integer = 0
            Dim aname As String
            For i = 0 To atts.Length - 1
                aname = atts(i)
                If aname = "" Then
                    Continue For
                End If
                If aname.Contains("挖土深度") AndAlso topdepth = True Then
                    Continue For
                End If
                xmltz = doc.CreateElement("", "tzxm", "")
                xmlemel.AppendChild(xmltz)
                xmltz.SetAttribute("bh", "", tzno)
                sindex = sindex + 1
                ' Custom names count separately from bh. With two table rows and remark "A,B", the
                ' new elements get bh 3 and 4, named 自定义特征1 and 自定义特征2.
                xmltz.SetAttribute("mc", "", "自定义特征" + sindex.ToString())
                xmltz.SetAttribute("nr", "", atts(i))
                tzno = tzno + 1

            Next
        End If

    End Sub

End Class
''' <summary>
''' 分部清单定额分组比较
''' 分部编号+清单编号
''' </summary>
''' <remarks></remarks>
Public Class FbCSQddeReverserClass
    Implements IComparer

    ''' <summary>
    ''' Orders rows by fb_orderid, is_cs, qd_orderid, trimmed remark, trimmed value_orderid,
    ''' qdde_orderid, de_orderid, floorfrom as Integer, Gj_name and ps_orderid. Each key decides
    ''' only when every earlier key ties. Returning 0 means all keys tie, and ArrayList.Sort does
    ''' not keep the input order of such rows.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim dr1 As DataResluts = x
        Dim dr2 As DataResluts = y
        '分部排序
        If dr1.fb_orderid <> dr2.fb_orderid Then
            If dr1.fb_orderid < dr2.fb_orderid Then
                Return -1
            Else

                Return 1

            End If
        End If
        '分部措施
        If dr1.is_cs <> dr2.is_cs Then
            If dr1.is_cs < dr2.is_cs Then
                Return -1
            Else

                Return 1

            End If
        End If
        '清单排序
        If dr1.qd_orderid <> dr2.qd_orderid Then
            If dr1.qd_orderid < dr2.qd_orderid Then
                Return -1
            Else

                Return 1

            End If
        End If
        '同一清单,附加清单，普通清单
        If Trim(dr1.remark) <> Trim(dr2.remark) Then
            If Trim(dr1.remark) < Trim(dr2.remark) Then
                Return -1
            Else

                Return 1

            End If
        End If

        '排序
        If Trim(dr1.value_orderid) <> Trim(dr2.value_orderid) Then
            ' Trim returns a String, so value_orderid is compared as text: "10" sorts before "9".
            If Trim(dr1.value_orderid) < Trim(dr2.value_orderid) Then
                Return -1
            Else

                Return 1

            End If
        End If


        '排序
        If dr1.qdde_orderid <> dr2.qdde_orderid Then
            If dr1.qdde_orderid < dr2.qdde_orderid Then
                Return -1
            Else

                Return 1

            End If
        End If
        '定额排序
        If dr1.de_orderid <> dr2.de_orderid Then
            If dr1.de_orderid < dr2.de_orderid Then
                Return -1
            Else

                Return 1

            End If
        End If
        ' floorfrom goes through CInt, so it is compared as a number and must be convertible to
        ' Integer.
        If CInt(dr1.floorfrom) <> CInt(dr2.floorfrom) Then
            If CInt(dr1.floorfrom) < CInt(dr2.floorfrom) Then
                Return -1
            Else

                Return 1

            End If
        End If

        '构件编号
        If dr1.Gj_name <> dr2.Gj_name Then
            If dr1.Gj_name < dr2.Gj_name Then
                Return -1
            Else

                Return 1

            End If
        End If
        '排序
        If dr1.ps_orderid <> dr2.ps_orderid Then
            If dr1.ps_orderid < dr2.ps_orderid Then
                Return -1
            Else

                Return 1

            End If
        End If
        Return 0
    End Function


End Class
