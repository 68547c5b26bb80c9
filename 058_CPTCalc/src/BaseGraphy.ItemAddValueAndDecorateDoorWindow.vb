' Collects per-unit add-on charges for a calculation item and answers type-based questions about
' door, window and decoration members. GetItemAddValue looks up a key built as
' "classname.calItem.AddName" in several floorParam collections and copies each pair it finds into
' two output collections, one for quota items and one for bill items. The three Boolean functions
' read a member's component class name from the Revit element, then map it to a setting in
' floorParam.colTQDMSXType. Each method reads only floorParam (and CurRec in GetItemAddValue), so
' those must be filled before any call.
Imports Autodesk.Revit.DB
Imports CADLib.Graphy
Imports CptLib

Partial Public Class BaseGraphy

#Region "获取项目单位清单计算项目附加增减费用"
    ''' <summary>
    ''' 获取项目单位清单计算项目附加增减费用
    ''' </summary>
    ''' <param name="classname"></param>
    ''' <param name="calItem"></param>
    ''' <param name="AddName"></param>
    ''' <param name="colAddValue"></param>
    Public Sub GetItemAddValue(ByVal classname As String, ByVal calItem As String, ByVal AddName As String, ByRef colAddValue As Collection, ByRef colAddValueQD As Collection)
        ' Both outputs are replaced on every call, so a caller gets empty collections rather than
        ' Nothing when no key matches.
        colAddValue = New Collection
        colAddValueQD = New Collection

        '单位子目增减
        If floorParam.ItemAddCol.Contains(classname & "." & calItem & "." & AddName) Then
            Dim trvcolItemAdd As Collection = floorParam.ItemAddCol(classname & "." & calItem & "." & AddName)
            If trvcolItemAdd IsNot Nothing AndAlso trvcolItemAdd.Count > 0 Then
                Dim Icount As Integer = trvcolItemAdd.Count
                Dim IAddCount As Integer

                ' Source collections hold flat pairs: the odd position is the amount and the next
                ' position is its id. An odd Count would make the index past the end fail on the
                ' last pass.
                For IAddCount = 1 To Icount Step 2
                    ' Each pair adds two entries: the amount keyed by "单位"+id, then the key string
                    ' itself as an unkeyed item. Readers can fetch the amount by key or walk the
                    ' keys in order. A repeated id raises an error because Collection keys must be
                    ' unique. For example, the pair (12.5, "A1") yields "单位A1" → 12.5 plus the
                    ' item "单位A1".
                    colAddValue.Add(trvcolItemAdd(IAddCount), "单位" & CStr(trvcolItemAdd(IAddCount + 1)))
                    colAddValue.Add("单位" & trvcolItemAdd(IAddCount + 1))
                Next
            End If
        End If

        '单位子目绑定清单
        If floorParam.ItemAddColQD.Contains(classname & "." & calItem & "." & AddName) Then
            Dim trvcolItemAdd As Collection = floorParam.ItemAddColQD(classname & "." & calItem & "." & AddName)
            If trvcolItemAdd IsNot Nothing AndAlso trvcolItemAdd.Count > 0 Then
                Dim Icount As Integer = trvcolItemAdd.Count
                Dim IAddCount As Integer

                For IAddCount = 1 To Icount Step 2
                    colAddValueQD.Add(trvcolItemAdd(IAddCount), "单位" & CStr(trvcolItemAdd(IAddCount + 1)))
                    colAddValueQD.Add("单位" & CStr(trvcolItemAdd(IAddCount + 1)))
                Next
            End If
        End If

        '单位企业增减
        If floorParam.enterpriseAddCol.Contains(classname & "." & calItem & "." & AddName) Then
            Dim trvcolItemAdd As Collection = floorParam.enterpriseAddCol(classname & "." & calItem & "." & AddName)
            If trvcolItemAdd IsNot Nothing AndAlso trvcolItemAdd.Count > 0 Then
                Dim Icount As Integer = trvcolItemAdd.Count
                Dim IAddCount As Integer

                For IAddCount = 1 To Icount Step 2
                    colAddValueQD.Add(trvcolItemAdd(IAddCount), "单位企业" & CStr(trvcolItemAdd(IAddCount + 1)))
                    colAddValueQD.Add("单位企业" & CStr(trvcolItemAdd(IAddCount + 1)))
                Next
            End If
        End If

        ' Bill-bound add-ons are taken only when the current record's type has count items. Each
        ' one is sent to quota or bill by the kind of count item it names.
        If floorParam.item.Contains(CurRec.type) Then
            Dim CountItemSet As New Collection
            Dim trvitem As Collection = floorParam.item(CStr(CurRec.type))
            Dim countItem As FloorCountItemClass
            For Each countItem In trvitem
                ' Indexes the count items by id so each pair below can be looked up. Two count
                ' items with the same id would raise an error here.
                CountItemSet.Add(countItem, countItem.countItemid)
            Next
            If floorParam.QDAddCol.Contains(classname & "." & calItem & "." & AddName) Then
                Dim colValue As Collection = floorParam.QDAddCol(classname & "." & calItem & "." & AddName)
                ' Leaving here keeps everything already added by the three blocks above, so the
                ' outputs still hold their earlier entries.
                If colValue Is Nothing Then Exit Sub
                If colValue.Count > 0 Then
                    For k As Integer = 1 To colValue.Count Step 2
                        ' Pairs whose id matches no count item of the current type are dropped
                        ' without notice.
                        If CountItemSet.Contains(colValue(k + 1)) Then '项包含存在

                            ' A count item marked "定额" puts the amount in the quota output under
                            ' "单位定额"+id. Any other value, including an empty one, puts it in the
                            ' bill output under "单位清单"+id.
                            If CType(CountItemSet(colValue(k + 1).ToString), FloorCountItemClass).qdOrDe = "定额" Then '定额
                                colAddValue.Add(colValue(k), "单位定额" & CStr(colValue(k + 1)))
                                colAddValue.Add("单位定额" & CStr(colValue(k + 1)))

                            Else
                                colAddValueQD.Add(colValue(k), "单位清单" & CStr(colValue(k + 1)))
                                colAddValueQD.Add("单位清单" & CStr(colValue(k + 1)))
                            End If

                        End If
                    Next k
                End If
            End If
        End If

    End Sub
#End Region
    ''' <summary>
    ''' 内糙
    ''' </summary>
    ''' <param name="type"></param>
    ''' <returns></returns>
    Public Function IsDecorateOrDoorWindow(ByVal type As String) As Boolean
        ' Null or empty input returns False before any comparison is made.
        If String.IsNullOrEmpty(type) Then Return False
        ' Returns True for exactly fourteen CadLib.Graphy type constants. This list differs from
        ' the Select in IsDecorateDoorWindowAmountByTypeName, which also handles TYPE_GPRLG, so an
        ' edit to one does not carry over to the other.
        If type = CadLib.Graphy.TYPE_WM _
            OrElse type = CadLib.Graphy.TYPE_DM _
        OrElse type = CadLib.Graphy.TYPE_WJ _
        OrElse type = CadLib.Graphy.TYPE_MBDJMZTL _
        OrElse type = CadLib.Graphy.TYPE_JKSB _
        OrElse type = CadLib.Graphy.TYPE_MBDJMZZBLS _
        OrElse type = CadLib.Graphy.TYPE_DKGCDB _
        OrElse type = CadLib.Graphy.TYPE_GPRBC _
        OrElse type = CadLib.Graphy.TYPE_GSJDHX30 _
        OrElse type = CadLib.Graphy.TYPE_GPRDHX _
        OrElse type = CadLib.Graphy.TYPE_GSJDHX50 _
        OrElse type = CadLib.Graphy.TYPE_GSJDHX37 _
        OrElse type = CadLib.Graphy.TYPE_GSJDHX23 _
        OrElse type = CadLib.Graphy.TYPE_GSJDHXDTBC _
        Then
            Return True
        End If
        Return False
    End Function

    Public Function IsDecorateDoorWindowAmountByTypeName(ByVal doc As Document, ByVal elem As Element) As Boolean
        ' The component class name comes from the element's own document, not from the doc
        ' argument.
        Dim type As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, ElevationLib.ProperDataType.GJCT)
        Dim mark As String = ""
        ' Each type reads its own "<prefix>.NBMS" setting. The prefix does not always match the
        ' constant's name: TYPE_WM uses "M" and TYPE_DM uses "D".
        Select Case type
            Case CadLib.Graphy.TYPE_WM '门
                If Me.floorParam.colTQDMSXType.Contains("M.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("M.NBMS")
                End If
            Case CadLib.Graphy.TYPE_DM '碟
                If Me.floorParam.colTQDMSXType.Contains("D.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("D.NBMS")
                End If
            Case CadLib.Graphy.TYPE_WJ '卷
                If Me.floorParam.colTQDMSXType.Contains("WJ.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("WJ.NBMS")
                End If
            Case CadLib.Graphy.TYPE_MBDJMZZBLS 'MBDJMZZBLS
                If Me.floorParam.colTQDMSXType.Contains("MBDJMZZBLS.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("MBDJMZZBLS.NBMS")
                End If
            Case CadLib.Graphy.TYPE_MBDJMZTL 'MBDJMZTL
                If Me.floorParam.colTQDMSXType.Contains("MBDJMZTL.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("MBDJMZTL.NBMS")
                End If
            Case CadLib.Graphy.TYPE_JKSB 'JKSB.NBMS
                If Me.floorParam.colTQDMSXType.Contains("JKSB.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("JKSB.NBMS")
                End If
            Case CadLib.Graphy.TYPE_DKGCDB 'DKGCDB.NBMS
                If Me.floorParam.colTQDMSXType.Contains("DKGCDB.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("DKGCDB.NBMS")
                End If
            Case CadLib.Graphy.TYPE_GPRBC '排水口排水管
                If Me.floorParam.colTQDMSXType.Contains("GPRBC.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("GPRBC.NBMS")
                End If
            Case CadLib.Graphy.TYPE_GPRDHX '排水口地漏等
                If Me.floorParam.colTQDMSXType.Contains("GPRDHX.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("GPRDHX.NBMS")
                End If
            Case CadLib.Graphy.TYPE_GSJDHX50
                If Me.floorParam.colTQDMSXType.Contains("GSJDHX50.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("GSJDHX50.NBMS")
                End If
            Case CadLib.Graphy.TYPE_GSJDHX37
                If Me.floorParam.colTQDMSXType.Contains("GSJDHX37.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("GSJDHX37.NBMS")
                End If
            Case CadLib.Graphy.TYPE_GSJDHX30
                If Me.floorParam.colTQDMSXType.Contains("GSJDHX30.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("GSJDHX30.NBMS")
                End If
            Case CadLib.Graphy.TYPE_GSJDHX23
                If Me.floorParam.colTQDMSXType.Contains("GSJDHX23.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("GSJDHX23.NBMS")
                End If
            Case CadLib.Graphy.TYPE_GSJDHXDTBC
                If Me.floorParam.colTQDMSXType.Contains("GSJDHXDTBC.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("GSJDHXDTBC.NBMS")
                End If
            Case CadLib.Graphy.TYPE_GPRLG
                If Me.floorParam.colTQDMSXType.Contains("GPRLG.NBMS") Then
                    mark = Me.floorParam.colTQDMSXType("GPRLG.NBMS")
                End If
        End Select
        '如果是“底面地漏入口内梳”，是要按墙面个数计算；
        '如果是排水口的立管用墙面考虑
        '如果排水口的连接管都要按个数计算模板

        If mark Is Nothing OrElse mark.Length = 0 OrElse mark = "False" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 是否主材模板按尺寸分类
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Function IsMajorComponentMouldAmountByBraceHeight(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim type As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, ElevationLib.ProperDataType.GJCT)
        Dim mark As String = ""
        Select Case type
            ' Several types share one setting here: the three panel types all read "CFB.ZBMB", and
            ' the ZY group reads "ZY.ZBMB".
            Case CadLib.Graphy.TYPE_CFB, CadLib.Graphy.TYPE_BFB, CadLib.Graphy.TYPE_DFB '橱窗板
                If Me.floorParam.colTQDMSXType.Contains("CFB.ZBMB") Then
                    mark = Me.floorParam.colTQDMSXType("CFB.ZBMB")
                End If
            Case CadLib.Graphy.TYPE_ZY, CadLib.Graphy.TYPE_WDBS, CadLib.Graphy.TYPE_GDXX, CadLib.Graphy.TYPE_BSSZZ
                If Me.floorParam.colTQDMSXType.Contains("ZY.ZBMB") Then
                    mark = Me.floorParam.colTQDMSXType("ZY.ZBMB")
                End If
            Case CadLib.Graphy.TYPE_WJZB
                If Me.floorParam.colTQDMSXType.Contains("WJ.ZBMB") Then
                    mark = Me.floorParam.colTQDMSXType("WJ.ZBMB")
                End If
            ' The five types TYPE_YH30, TYPE_YH, TYPE_CQ, TYPE_HB and TYPE_HC all read the single
            ' "YH.ZBMB" setting.
            Case CadLib.Graphy.TYPE_YH30, CadLib.Graphy.TYPE_YH, CadLib.Graphy.TYPE_CQ, CadLib.Graphy.TYPE_HB, CadLib.Graphy.TYPE_HC '腰线 窗套 壁灯 壁柜
                If Me.floorParam.colTQDMSXType.Contains("YH.ZBMB") Then
                    mark = Me.floorParam.colTQDMSXType("YH.ZBMB")
                End If
        End Select
        ' The polarity is the reverse of the NBMS check above: only a setting of exactly "False"
        ' returns True. A missing, empty or any other value returns False, as does an unlisted
        ' type. For example, "CFB.ZBMB" = "False" on a TYPE_BFB member returns True, and "True"
        ' returns False.
        If mark Is Nothing OrElse mark.Length = 0 OrElse mark <> "False" Then
            Return False
        Else
            Return True
        End If
    End Function
End Class
