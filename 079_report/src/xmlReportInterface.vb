' Builds grouped XML output for quantity reports. DataResluts items are sorted with comparer
' classes, cut into runs of adjacent items by the GetdeFZ and GetqdFZ cursor methods, and written
' as fxgc, fxcs, dexm and de elements. ViewClass holds shared helpers that read floor and
' component filters from ChaKanForm and query the database through g_db. DejjXmlOutClass has its
' own versions of the run helpers and does the XML writing in AddNodes. The run methods advance a
' caller-held index, so they are called in a loop from index 0 until they return False, on a list
' already sorted so that related items sit side by side.
Imports System.Xml
Imports Func

''' <summary>
''' Wraps functions exported by the native SLock.Dll. DeCode and XXXX hand their text back through
''' the ByRef second argument.
''' </summary>
Friend Class WELSAVIOLock
    Public Declare Function CheckDogExist Lib "SLock.Dll" Alias "CheckDogExist" () As Integer
    Public Declare Function CheckValidRegInfo Lib "SLock.Dll" Alias "CheckValidRegInfo" (ByVal MID As Integer) As Integer
    Public Declare Function DeCode Lib "SLock.Dll" Alias "DeCode" (ByVal aText As String, ByRef bText As String) As Integer
    Public Declare Function XXXX Lib "SLock.Dll" Alias "XXXX" (ByVal aText As String, ByRef bText As String) As Integer
    ''' <summary>
    ''' Succeeds only when CheckValidRegInfo returns exactly 1 for the fixed argument 216. Any other
    ''' return value counts as failure.
    ''' </summary>
    Shared Function MyCheck() As Boolean
        Return CheckValidRegInfo(216) = 1
    End Function
End Class
''' <summary>
''' Base for report views: shared helpers for floor labels, floor counts, filter tests against
''' ChaKanForm and run-cutting of sorted DataResluts lists. DataInsert has an empty body here, so a
''' derived class must override it to fill its data.
''' </summary>
Public Class ViewClass
    Public Tree As New TreeListView
    Public list As New ArrayList
    Public addfloorcol As New Collection
    Public GridCptClass As New Collection
    '导出Xml之前，要创建DataTable
    Public Overridable Sub DataInsert(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByVal floorbn As Boolean, _
            ByVal iscombine As Boolean)

    End Sub
    ''' <summary>
    ''' 获取中文楼层
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetFloorStr(ByVal str As String) As String
        ' The code -100 maps to the label 基础, and GetFloors treats the same code specially. Every
        ' other code is returned as given, e.g. "3" stays "3".
        If str = "-100" Then
            Return "基础"
        Else
            Return str
        End If
    End Function
    ''' <summary>
    ''' 楼层份数
    ''' </summary>
    ''' <param name="floorFrom"></param>
    ''' <param name="floorto"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetFloors(ByVal floorFrom As Integer, ByVal floorto As Integer) As Integer
        ' Counts floors inclusively, and equal ends give 1. When -100 is at either end, the span
        ' is measured from PaperClass.GetMinLay() and still uses floorto: -100 to 3 with a minimum
        ' layer of 1 gives Abs(3 - 1 + 2) = 4. Otherwise floors 2 to 5 give Abs(5 - 2 + 1) = 4.
        If floorFrom = floorto Then Return 1
        If floorFrom = -100 Or floorto = -100 Then
            Return Math.Abs(floorto - PaperClass.GetMinLay() + 2)
        Else
            Return Math.Abs(floorto - floorFrom + 1)
        End If
    End Function
    ''' <summary>
    ''' 是否为选择楼层
    ''' </summary>
    ''' <param name="result"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsInFloor(ByVal result As DataResluts) As Boolean
        ' An absent or empty floor filter selects nothing, so the result is False before floorfrom
        ' is looked at.
        If ChaKanForm.floorCol Is Nothing = True OrElse _
             ChaKanForm.floorCol.Count = 0 Then
            Return False
        End If
        'true表示选中，需要删除
        If result.floorfrom Is Nothing Then Return True

        ' While the filter has entries, an item with no floorfrom counts as selected. Otherwise
        ' the filter is a 1-based Collection of floorFromTo ranges, both ends inclusive. For
        ' example, floorfrom 4 matches a range 3–6, and the first matching range ends the search.
        For i = 1 To ChaKanForm.floorCol.Count
            Dim ff As floorFromTo = CType(ChaKanForm.floorCol(i), floorFromTo)

            If result.floorfrom >= ff.layerfrom And result.floorfrom <= ff.layerto Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' 是否为要删除
    ''' </summary>
    ''' <param name="result"></param>
    ''' <returns></returns>
    Public Function IsInCptClass(ByVal result As DataResluts) As Boolean
        ' An absent or empty component-class filter selects nothing. Otherwise the item is
        ' selected when its cptclass is found in gjNameCol.
        If ChaKanForm.gjNameCol Is Nothing = True OrElse _
        ChaKanForm.gjNameCol.Count = 0 Then
            Return False
        End If
        If ChaKanForm.gjNameCol.Contains(result.cptclass) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' 获取公共构件
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGirdMS(ByVal id As Integer) As String
        ' Looks up descript in pub_cpt_item for one id through g_db. A failed query or no matching
        ' row yields an empty string; otherwise the first column of the first row is returned.
        Dim ds As DataSet = Nothing
        Dim str As String
        Dim ms As String = ""
        str = "select descript from pub_cpt_item where id =?"
        ' Parameters left over from an earlier query are cleared so that only id binds to the
        ' single ? placeholder.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(str, ds, "查询公共构件出错") = False Then Return ms
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Return ms
        ' CType to String throws if the stored descript is DBNull.
        ms = CType(ds.Tables(0).Rows(0)(0), String)
        ds.Dispose()
        ds = Nothing
        Return ms
    End Function
    ''' <summary>
    ''' 获取要打印的定额类
    ''' </summary>
    ''' <param name="list"></param>
    ''' <param name="sIndex">要打印的定额的索引</param>
    ''' <param name="relist">要打印的定额类</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetdeFZ(ByVal list As ArrayList, ByRef sIndex As Integer, ByRef relist As ArrayList) As Boolean
        ' Works as a cursor over a sorted list. Each call returns the run starting at sIndex and
        ' leaves sIndex at the first item not taken, or at list.Count at the end, so the following
        ' call returns False. relist is reset first so that a False return never hands back a
        ' previous run.
        relist = Nothing '每次先置空
        If list Is Nothing Then Return False
        If list.Count - 1 < sIndex Then Return False

        Dim sResult As DataResluts = CType(list(sIndex), DataResluts)
        Dim result As DataResluts
        relist = New ArrayList
        ' For 定额, 措施 and 措施定额, the run is the adjacent items sharing the first item's qd_no. A
        ' volume item (countitem containing 体积) stays in only while its TQD equals the first
        ' item's, and items without 体积 join regardless of TQD. countitem must be set on every item
        ' read. The first item always qualifies, so each call takes at least one item. Any other
        ' pro takes the rest of the list.
        Select Case sResult.pro
            Case "定额", "措施", "措施定额"
                ' For example, A (qd 1, 体积, TQD x), B (qd 1, no 体积) and C (qd 1, 体积, TQD y) give
                ' the run A, B and leave sIndex on C for the next call.
                For sIndex = sIndex To list.Count - 1
                    result = CType(list(sIndex), DataResluts)
                    If result.qd_no <> sResult.qd_no Then Exit For
                    '体积
                    If result.countitem.Contains("体积") AndAlso result.TQD = sResult.TQD Then
                    ElseIf result.countitem.Contains("体积") Then
                        Exit For
                    End If
                    relist.Add(list(sIndex))
                Next
            Case Else
                For sIndex = sIndex To list.Count - 1
                    Dim sResult1 As DataResluts = CType(list(sIndex), DataResluts)
                    relist.Add(list(sIndex))
                Next
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Sorts in place with LocalCompareDe only when the first item is a volume item; other runs
    ''' keep their order. The list must not be Nothing, and that item's countitem must be set.
    ''' </summary>
    Public Sub DEOrderArraylist(ByRef list As ArrayList)
        If list.Count = 0 Then Exit Sub
        Dim sResult As DataResluts = CType(list(0), DataResluts)
        If sResult.countitem.Contains("体积") Then list.Sort(New LocalCompareDe)

    End Sub
    ''' <summary>
    ''' 获取清单分组，按清单名称For导出文档
    ''' </summary>
    ''' <param name="list"></param>
    ''' <param name="sIndex">list中的传入传出参数</param>
    ''' <param name="relist">要返回的列表</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetqdFZ(ByVal list As ArrayList, ByRef sIndex As Integer, ByRef relist As ArrayList) As Boolean
        ' Same cursor contract as GetdeFZ. For 清单, the run is the first item plus following items
        ' that share its qd_no or name it as parent_no, stopping at the first item that does
        ' neither. For example, a bill with qd_no 5 followed by two items with parent_no 5 returns
        ' all three. 定额 takes adjacent items with the same qd_no, and any other pro takes the rest
        ' of the list.
        relist = Nothing '每次先置空
        If list Is Nothing Then Return False
        If list.Count - 1 < sIndex Then Return False
        Dim sResult As DataResluts = CType(list(sIndex), DataResluts)
        Dim result As DataResluts
        relist = New ArrayList
        Select Case sResult.pro
            Case "清单" '只有带工程量清单才有分组
                For sIndex = sIndex To list.Count - 1
                    result = CType(list(sIndex), DataResluts)
                    If result.qd_no = sResult.qd_no Then
                        relist.Add(list(sIndex))
                    ElseIf result.parent_no = sResult.qd_no Then
                        relist.Add(list(sIndex))
                    Else
                        Exit For
                    End If
                Next
            Case "定额" '定额的分组是自已
                For sIndex = sIndex To list.Count - 1
                    result = CType(list(sIndex), DataResluts)
                    If result.qd_no <> sResult.qd_no Then
                        Exit For
                    Else
                        relist.Add(list(sIndex))
                    End If
                Next
            Case Else
                For sIndex = sIndex To list.Count - 1
                    Dim sResult1 As DataResluts = CType(list(sIndex), DataResluts)
                    relist.Add(list(sIndex))
                Next
        End Select
        Return True
    End Function
    Public Sub QDOrderArraylist(ByRef list As ArrayList)
        ' Nothing happens for an empty list or when the first item has no countitem. Otherwise
        ' both branches sort with LocalCompareQD, so the 清单/TQD/体积 test does not change the
        ' outcome.
        If list.Count = 0 Then Exit Sub
        Dim sResult As DataResluts = CType(list(0), DataResluts)
        If sResult.countitem Is Nothing Then Exit Sub
        If sResult.pro = "清单" AndAlso sResult.TQD <> "" _
            AndAlso sResult.countitem.Contains("体积") Then
            list.Sort(New LocalCompareQD)
            Exit Sub
        Else
            list.Sort(New LocalCompareQD)
            Exit Sub
        End If
    End Sub
End Class
''' <summary>
''' Orders by qd_orderid, then trimmed remark, trimmed value, de_orderid, floorfrom, Gj_name, pfid
''' and ps_orderid. The first key that differs decides, and items equal on all keys compare as 0.
''' </summary>
Public Class GridReverserClass
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
       Implements IComparer.Compare

        ' Both arguments must be DataResluts, or CType throws.
        Dim xx As DataResluts = CType(x, DataResluts)
        Dim yy As DataResluts = CType(y, DataResluts)


        If xx.qd_orderid <> yy.qd_orderid Then
            If xx.qd_orderid < yy.qd_orderid Then
                Return -1
            Else
                Return 1
            End If
        ElseIf Trim(xx.remark) <> Trim(yy.remark) Then
            If Trim(xx.remark) < Trim(yy.remark) Then
                Return -1
            Else
                Return 1
            End If
        ElseIf Trim(xx.value) <> Trim(yy.value) Then
            If Trim(xx.value) < Trim(yy.value) Then
                Return -1
            Else
                Return 1
            End If
        ElseIf xx.de_orderid <> yy.de_orderid Then
            If xx.de_orderid < yy.de_orderid Then
                Return -1
            Else
                Return 1
            End If
        ElseIf CInt(xx.floorfrom) <> CInt(yy.floorfrom) Then
            If CInt(xx.floorfrom) < CInt(yy.floorfrom) Then
                Return -1
            Else
                Return 1
            End If
        ElseIf xx.Gj_name <> yy.Gj_name Then
            If xx.Gj_name < yy.Gj_name Then
                Return -1
            Else
                Return 1
            End If
        ElseIf xx.pfid <> yy.pfid Then
            If xx.pfid < yy.pfid Then
                Return -1
            Else
                Return 1
            End If
        ElseIf xx.ps_orderid <> yy.ps_orderid Then
            If xx.ps_orderid < yy.ps_orderid Then
                Return -1
            Else
                Return 1
            End If
        Else
            Return 0
        End If
    End Function
End Class
''' <summary>
''' Writes quota items as XML under a caller-supplied element. Its GetdeFZ and DEOrderArraylist
''' behave like the ViewClass methods of the same names.
''' </summary>
Public Class DejjXmlOutClass
    Inherits XmlOutBaseClass
    ''' <summary>
    ''' 获取要打印的定额类
    ''' </summary>
    ''' <param name="list"></param>
    ''' <param name="sIndex">要打印的定额的索引</param>
    ''' <param name="relist">要打印的定额类</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetdeFZ(ByVal list As ArrayList, ByRef sIndex As Integer, ByRef relist As ArrayList) As Boolean
        relist = Nothing '每次先置空
        If list Is Nothing Then Return False
        If list.Count - 1 < sIndex Then Return False

        Dim sResult As DataResluts = CType(list(sIndex), DataResluts)
        Dim result As DataResluts
        relist = New ArrayList
        Select Case sResult.pro
            Case "定额", "措施", "措施定额"
                For sIndex = sIndex To list.Count - 1
                    result = CType(list(sIndex), DataResluts)
                    If result.qd_no <> sResult.qd_no Then Exit For
                    '体积
                    If result.countitem.Contains("体积") AndAlso result.TQD = sResult.TQD Then
                    ElseIf result.countitem.Contains("体积") Then
                        Exit For
                    End If
                    relist.Add(list(sIndex))
                Next
            Case Else
                For sIndex = sIndex To list.Count - 1
                    Dim sResult1 As DataResluts = CType(list(sIndex), DataResluts)
                    relist.Add(list(sIndex))
                Next
        End Select
        Return True
    End Function
    Public Sub DEOrderArraylist(ByRef list As ArrayList)
        If list.Count = 0 Then Exit Sub
        Dim sResult As DataResluts = CType(list(0), DataResluts)
        If sResult.countitem.Contains("体积") Then list.Sort(New LocalCompareDe)

    End Sub
    ''' <summary>
    ''' 加载树
    ''' </summary>
    ''' <param name="grouplist">数据源arraylist</param>
    ''' <param name="classtype"></param>
    ''' <param name="xmlelem">插入点节点</param>
    ''' <remarks></remarks>
    Public Overrides Sub AddNodes(ByVal grouplist As ArrayList, ByVal classtype As String, ByRef xmlelem As XmlElement)
        ' The base call runs before the grouplist checks, so it runs even for an absent or empty
        ' list. xmlelem must belong to a document, because its OwnerDocument is read next.
        MyBase.AddNodes(grouplist, classtype, xmlelem)
        Dim xmlDoc As XmlDocument = xmlelem.OwnerDocument
        Dim xmlRow As XmlElement '1层母行
        Dim xmlfbRow As XmlElement '子行
        Dim xmlDexm As XmlElement '子行
        Dim xmlItem As XmlElement '子行
        Dim xmlde As XmlElement '子行
        If grouplist Is Nothing Then Exit Sub
        If grouplist.Count = 0 Then Exit Sub
        Dim Xmlreverser As XmlCsJJReverserClass = New XmlCsJJReverserClass

        ' Sorting first puts related items side by side, and both GetdeFZ and the writing loop
        ' below compare neighbours.
        grouplist.Sort(Xmlreverser)
        Dim i, sIndex As Integer
        Dim pplist As ArrayList
        sIndex = 0
        Dim newlist As New ArrayList
        ' GetdeFZ advances sIndex itself, so this loop walks the sorted list once. Each run is
        ' re-sorted if it holds volume items and then appended. As a result, newlist holds every
        ' item of grouplist exactly once, reordered only within runs.
        While GetdeFZ(grouplist, sIndex, pplist) 'pplist是同一相同的、是同一定额
            If pplist Is Nothing Then Continue While
            If pplist.Count = 0 Then Continue While
            DEOrderArraylist(pplist) '定额按体积排序
            For i = 0 To pplist.Count - 1
                newlist.Add(pplist(i))
            Next
        End While
        Dim sUnit As String, result As DataResluts
        Dim iFloor As Integer, dblsum As Double
        Dim result1 As DataResluts
        Dim qdname As String
        '添加顶层节点
        sUnit = ""
        ' newlist is non-empty here because grouplist had items and every run holds at least one.
        ' The first item opens the first block: an fxgc named after fb_name, holding a dexm and an
        ' fxcs of the same name with its own dexm.
        result = CType(newlist(0), DataResluts) 'Arraylist中的第一行
        xmlRow = xmlDoc.CreateElement("", "fxgc", "")
        xmlRow.SetAttribute("mc", "", result.fb_name)
        xmlelem.AppendChild(xmlRow)
        xmlDexm = xmlDoc.CreateElement("", "dexm", "")
        xmlRow.AppendChild(xmlDexm)
        xmlfbRow = xmlDoc.CreateElement("", "fxcs", "")
        xmlfbRow.SetAttribute("mc", "", result.fb_name)
        xmlRow.AppendChild(xmlfbRow)

        xmlde = xmlDoc.CreateElement("", "dexm", "")
        xmlfbRow.AppendChild(xmlde)
        dblsum = 0
        ' is_cs chooses the parent. A value of 0 goes to the dexm directly under fxgc; any other
        ' value goes to the dexm inside fxcs. The name written as mc is whatever qdname holds
        ' after GetDeNameDemode.
        If result.is_cs = 0 Then
            xmlItem = xmlDoc.CreateElement("", "de", "")
            qdname = result.qd_na
            PubJssClass.GetDeNameDemode(qdname, result)
            Add_xmlemel(xmlItem, result.qd_no, qdname, result.dw, 0)
            xmlDexm.AppendChild(xmlItem)
        Else
            xmlItem = xmlDoc.CreateElement("", "de", "")
            qdname = result.qd_na
            PubJssClass.GetDeNameDemode(qdname, result)
            Add_xmlemel(xmlItem, result.qd_no, qdname, result.dw, 0)
            xmlde.AppendChild(xmlItem)
        End If
        ' The run total starts as this item's floor count times its result.
        iFloor = GetFloors(CInt(result.floorfrom), CInt(result.floorto))
        dblsum = iFloor * result.result
        ' With a single item the loop below never runs, so the total has to be written here.
        If newlist.Count = 1 Then
            ' Attributes(3) is dorletor only because Add_xmlemel sets bh, mc, dw, dorletor in that order.
            ' Reordering those SetAttribute calls would write the total into the wrong attribute.
            xmlItem.Attributes(3).InnerXml = PubJssClass.CTDbl(dblsum)
        End If
        ' One de element is written for each run of adjacent items that share fb_name, qd_no,
        ' value and remark. The run's dorletor is the sum of floors × result. For example, floors 1–3
        ' with result 2.5 plus floor 5 with result 1 gives 3 × 2.5 + 1 × 1 = 8.5. The total is
        ' written when the next run starts, or at the last item.
        For i = 1 To newlist.Count - 1
            ' result is replaced in every branch, so each test compares an item with the one just
            ' before it, not with the first item of the run.
            result1 = CType(newlist(i), DataResluts)
            ' A change of fb_name closes the open de and opens a fresh fxgc/dexm/fxcs/dexm block,
            ' even if that fb_name appeared earlier. The block layout therefore depends on equal
            ' fb_name items being adjacent.
            If result.fb_name <> result1.fb_name Then
                xmlItem.Attributes(3).InnerXml = PubJssClass.CTDbl(dblsum)

                result = CType(result1, DataResluts)
                xmlRow = xmlDoc.CreateElement("", "fxgc", "")
                xmlRow.SetAttribute("mc", "", result.fb_name)
                xmlelem.AppendChild(xmlRow)
                xmlDexm = xmlDoc.CreateElement("", "dexm", "")
                xmlRow.AppendChild(xmlDexm)

                xmlfbRow = xmlDoc.CreateElement("", "fxcs", "")
                xmlfbRow.SetAttribute("mc", "", result.fb_name)
                xmlRow.AppendChild(xmlfbRow)

                xmlde = xmlDoc.CreateElement("", "dexm", "")
                xmlfbRow.AppendChild(xmlde)
                If result.is_cs = 0 Then
                    xmlItem = xmlDoc.CreateElement("", "de", "")
                    qdname = result.qd_na
                    PubJssClass.GetDeNameDemode(qdname, result)
                    Add_xmlemel(xmlItem, result.qd_no, qdname, result.dw, 0)
                    xmlDexm.AppendChild(xmlItem)
                Else
                    xmlItem = xmlDoc.CreateElement("", "de", "")
                    qdname = result.qd_na
                    PubJssClass.GetDeNameDemode(qdname, result)
                    Add_xmlemel(xmlItem, result.qd_no, qdname, result.dw, 0)
                    xmlde.AppendChild(xmlItem)
                End If
                iFloor = GetFloors(CInt(result.floorfrom), CInt(result.floorto))
                dblsum = iFloor * result.result

            ElseIf result.qd_no = result1.qd_no Then
                If result.value <> result1.value OrElse result.remark <> result1.remark Then
                    xmlItem.Attributes(3).InnerXml = PubJssClass.CTDbl(dblsum) '把以前的结果汇总
                    result = CType(result1, DataResluts)
                    If result.is_cs = 0 Then
                        xmlItem = xmlDoc.CreateElement("", "de", "")
                        qdname = result.qd_na
                        PubJssClass.GetDeNameDemode(qdname, result)
                        Add_xmlemel(xmlItem, result.qd_no, qdname, result.dw, 0)
                        xmlDexm.AppendChild(xmlItem)
                    Else
                        xmlItem = xmlDoc.CreateElement("", "de", "")
                        qdname = result.qd_na
                        PubJssClass.GetDeNameDemode(qdname, result)
                        Add_xmlemel(xmlItem, result.qd_no, qdname, result.dw, 0)
                        xmlde.AppendChild(xmlItem)
                    End If

                    iFloor = GetFloors(CInt(result.floorfrom), CInt(result.floorto))
                    dblsum = iFloor * result.result
                Else
                    result = CType(result1, DataResluts)
                    iFloor = GetFloors(CInt(result.floorfrom), CInt(result.floorto))
                    dblsum = dblsum + iFloor * result.result
                End If
            Else

                ' A different qd_no closes the open de and starts a new one with this item's
                ' floors × result.
                xmlItem.Attributes(3).InnerXml = PubJssClass.CTDbl(dblsum) '把以前的结果汇总
                result = CType(result1, DataResluts)
                If result.is_cs = 0 Then
                    xmlItem = xmlDoc.CreateElement("", "de", "")
                    qdname = result.qd_na
                    PubJssClass.GetDeNameDemode(qdname, result)
                    Add_xmlemel(xmlItem, result.qd_no, qdname, result.dw, 0)
                    xmlDexm.AppendChild(xmlItem)
                Else
                    xmlItem = xmlDoc.CreateElement("", "de", "")
                    qdname = result.qd_na
                    PubJssClass.GetDeNameDemode(qdname, result)
                    Add_xmlemel(xmlItem, result.qd_no, qdname, result.dw, 0)
                    xmlde.AppendChild(xmlItem)
                End If


                iFloor = GetFloors(CInt(result.floorfrom), CInt(result.floorto))
                dblsum = iFloor * result.result
            End If
            ' The last run is never followed by a change, so its total is written here, whichever
            ' branch handled the item.
            If i = newlist.Count - 1 Then
                xmlItem.Attributes(3).InnerXml = PubJssClass.CTDbl(dblsum) '把以前的结果汇总
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the attributes of one de element. lb is always 合价 and tzf is left empty. The Double
    ''' dorletor is passed to the string value parameter of SetAttribute and converted implicitly.
    ''' </summary>
    Private Sub Add_xmlemel(ByRef xmlemel As XmlElement, ByVal qdno As String, ByVal qdname As String, ByVal dw As String, _
                ByVal dorletor As Double)
        xmlemel.SetAttribute("bh", "", qdno)
        xmlemel.SetAttribute("mc", "", qdname)
        xmlemel.SetAttribute("dw", "", dw)
        ' dorletor starts at 0 and is overwritten by AddNodes once the run's total is known.
        xmlemel.SetAttribute("dorletor", "", dorletor)
        xmlemel.SetAttribute("lb", "", "合价")
        xmlemel.SetAttribute("tzf", "", "")
    End Sub
End Class
''' <summary>
''' This is the sort order that DejjXmlOutClass.AddNodes applies before cutting runs.
''' </summary>
Public Class XmlCsJJReverserClass
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
       Implements IComparer.Compare

        Dim xx As DataResluts = CType(x, DataResluts)
        Dim yy As DataResluts = CType(y, DataResluts)

        ' Keys compare in a fixed order: fb_orderid, is_cs, de_orderid, pro, volume items first,
        ' TQD, remark, floorfrom, Gj_name, ps_orderid. Items equal on all of these compare as 0.
        If xx.fb_orderid <> yy.fb_orderid Then '先按分部排序
            ' A smaller fb_orderid sorts first, and the same rule holds for every key below.
            If xx.fb_orderid < yy.fb_orderid Then
                Return -1
            Else
                Return 1
            End If
        ElseIf xx.is_cs <> yy.is_cs Then
            If xx.is_cs < yy.is_cs Then
                Return -1
            Else
                Return 1
            End If
        ElseIf xx.de_orderid <> yy.de_orderid Then '定额排序
            If xx.de_orderid < yy.de_orderid Then
                Return -1
            Else
                Return 1
            End If
        ElseIf Trim(xx.pro) <> Trim(yy.pro) Then '再按清单排序
            If Trim(xx.pro) < Trim(yy.pro) Then
                Return -1
            Else
                Return 1
            End If
        ElseIf xx.countitem.Contains("体积") <> yy.countitem.Contains("体积") Then
            If xx.countitem.Contains("体积") Then
                Return -1
            Else
                Return 1
            End If
        ElseIf xx.countitem.Contains("体积") AndAlso yy.countitem.Contains("体积") _
            AndAlso Trim(xx.TQD) <> Trim(yy.TQD) Then '有体积的定额按体积排序
            ' TQD separates items only when both are volume items, so two non-volume items with
            ' different TQD fall through to remark. For example, volume items with TQD "a" and "b"
            ' put "a" first.
            If Trim(xx.TQD) < Trim(yy.TQD) Then
                Return -1
            Else
                Return 1
            End If
        ElseIf Trim(xx.remark) <> Trim(yy.remark) Then
            If Trim(xx.remark) < Trim(yy.remark) Then
                Return -1
            Else
                Return 1
            End If

        ElseIf CInt(xx.floorfrom) <> CInt(yy.floorfrom) Then
            ' floorfrom goes through CInt, so floor 10 sorts after floor 9.
            If CInt(xx.floorfrom) < CInt(yy.floorfrom) Then
                Return -1
            Else
                Return 1
            End If
        ElseIf xx.Gj_name <> yy.Gj_name Then
            If xx.Gj_name < yy.Gj_name Then
                Return -1
            Else
                Return 1
            End If
        ElseIf xx.ps_orderid <> yy.ps_orderid Then
            If xx.ps_orderid < yy.ps_orderid Then
                Return -1
            Else
                Return 1
            End If
        Else
            Return 0
        End If
    End Function
End Class
