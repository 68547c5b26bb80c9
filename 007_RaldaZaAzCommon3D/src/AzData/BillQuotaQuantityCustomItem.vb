' Collects bill items, each holding child quota items, and writes them out as formatted
' spreadsheet rows or as XML in two layouts: one appended under a caller's element, and one built
' as a standalone document filtered by save options. AddQuantity brings bill entries in and keeps
' the counters for total bills, bills without linked bill data and per-code usage. UpdateBillCode
' rebuilds those counters from the stored item list. RefreshQuotaPrice pushes quota unit prices
' into the project document, which WriteToLORVEVIAData then consults to skip quotas that are
' already priced. Clear resets the base state and every counter together.
Imports System.Xml
Imports RaldaZa.NetExtension.DataEx
Imports DevExpress.Spreadsheet

Namespace AzData
    Partial Public Class BillQuotaQuantityCustomItem
        Inherits BillQuotaQuantityItem

#Region "成员变量"

        '总清单数量
        Dim billItemCount As Integer = 0
        '空清单数
        Dim emptyBillCount As Integer

        ''' <summary>
        ''' Keyed by the item code of each entry's linked bill data. AddQuantity increments a usage
        ''' count here, while UpdateBillCode stores the largest three-digit code suffix found for
        ''' that key.
        ''' </summary>
        Private ReadOnly dicBillCodeCounter As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' List scanned by UpdateBillCode; Clear empties it together with the counters so the two
        ''' never disagree after a reset.
        ''' </summary>
        Private ReadOnly _item As New List(Of BillQuotaQuantityData)

#End Region

        Public Sub New(kindProjData As KindProjectBase)
            MyBase.New(kindProjData)
        End Sub

        ''' <summary>
        ''' The base class is reset first, then the local counters, so a reused instance starts
        ''' numbering from zero.
        ''' </summary>
        Public Overrides Sub Clear()
            MyBase.Clear()
            billItemCount = 0
            emptyBillCount = 0
            _item.Clear()
            dicBillCodeCounter.Clear()
        End Sub

#Region "导出数据"

        ''' <summary>
        ''' 导出设置数量
        ''' </summary>
        ''' <param name="WorkSheet"></param>
        ''' <param name="exportExcelArg"></param>
        Friend Sub WriteToExcel(workSheet As DevExpress.Spreadsheet.Worksheet, exportExcelArg As RaldaZa.AzBase3D.EventArg.ExportExcelArgs)
            Dim itemNumData As BillQuotaQuantityData = Nothing
            Dim quantityData As BillQuotaQuantityData = Nothing
            ' Data starts at zero-based row 1, so row 0 is never written by this method.
            Dim row As Integer = 1
            Dim billIndex As Integer = 1
            Dim quotaIndex As Integer = 1

            '设置格式
            For Each itemNumData In ChildDatas

                ' Writes one bill row in columns A to F; its list number is the plain bill index,
                ' such as 2.
                With workSheet.Cells
                    '列表序号
                    .Item(row, 0).Value = billIndex.ToString
                    '清单编号
                    .Item(row, 1).Value = itemNumData.ItemCode
                    '清单名称
                    .Item(row, 2).Value = itemNumData.ItemName
                    '项目特征
                    .Item(row, 3).Value = itemNumData.ItemWorkCharacter
                    '单位
                    .Item(row, 4).Value = itemNumData.ItemUnit
                    '数量
                    .Item(row, 5).Value = itemNumData.ItemQuantity

                    ' Rows lower than 107 are set to 100; taller rows keep their height.
                    Dim rowData = workSheet.Rows(row)
                    If rowData.Height < 107 Then
                        rowData.RowHeight = 100
                    End If

                    ' Column 3 holds the work character text and is left-aligned; every other
                    ' column is centered. All six cells get the border color supplied by the
                    ' export arguments.
                    For k = 0 To 5
                        If k = 3 Then
                            '设置部分单元格文字的对齐方式
                            .Item(row, k).Alignment.Vertical = SpreadsheetVerticalAlignment.Center
                            .Item(row, k).Alignment.Horizontal = SpreadsheetHorizontalAlignment.Left
                        Else
                            '设置部分单元格文字的对齐方式
                            .Item(row, k).Alignment.Vertical = SpreadsheetVerticalAlignment.Center
                            .Item(row, k).Alignment.Horizontal = SpreadsheetHorizontalAlignment.Center
                        End If
                        Dim borders = .Item(row, k).Borders
                        borders.TopBorder.Color = exportExcelArg.BorderColor
                        borders.BottomBorder.Color = exportExcelArg.BorderColor
                        borders.LeftBorder.Color = exportExcelArg.BorderColor
                        borders.RightBorder.Color = exportExcelArg.BorderColor
                    Next

                    If exportExcelArg.InputTagColor AndAlso (Not itemNumData.TagColor.IsEmpty) Then
                        ' Cells uses zero-based rows but A1 references are one-based, so the range
                        ' is built with row + 1. For example, row 1 fills "A2:F2". Bill rows
                        ' without a tag color keep their existing fill.
                        workSheet.Range("A" & row + 1 & ":F" & row + 1).FillColor = itemNumData.TagColor
                    End If
                End With

                '数据在Excel中向下移动1行
                row += 1
                'quotaIndex模块内序号设置从1开始
                quotaIndex = 1
                ' Each quota row goes directly below its bill and is numbered bill.quota. For
                ' example, the third quota under the second bill shows "2.3".
                For Each quantityData In itemNumData.ChildDatas

                    With workSheet.Cells
                        '列表序号
                        .Item(row, 0).Value = billIndex & "." & quotaIndex
                        '清单编号
                        .Item(row, 1).Value = quantityData.ItemCode
                        '清单名称
                        .Item(row, 2).Value = quantityData.ItemName
                        '项目特征
                        .Item(row, 3).Value = quantityData.ItemWorkCharacter
                        .Item(row, 4).Value = quantityData.ItemUnit
                        '数量
                        .Item(row, 5).Value = quantityData.ItemQuantity

                        For k = 0 To 5
                            If k = 3 Then
                                '设置部分单元格文字的对齐方式
                                .Item(row, k).Alignment.Vertical = SpreadsheetVerticalAlignment.Center
                                .Item(row, k).Alignment.Horizontal = SpreadsheetHorizontalAlignment.Left
                            Else
                                '设置部分单元格文字的对齐方式
                                .Item(row, k).Alignment.Vertical = SpreadsheetVerticalAlignment.Center
                                .Item(row, k).Alignment.Horizontal = SpreadsheetHorizontalAlignment.Center
                            End If

                            '改变单元格格式（暂时有一点问题）
                            Dim borders = .Item(row, k).Borders
                            ' Quota rows use a fixed border color instead of the one from the
                            ' export arguments.
                            borders.TopBorder.Color = Color.FromArgb(51, 153, 105)
                            borders.BottomBorder.Color = Color.FromArgb(51, 153, 105)
                            borders.LeftBorder.Color = Color.FromArgb(51, 153, 105)
                            borders.RightBorder.Color = Color.FromArgb(51, 153, 105)
                        Next

                        '改变行高
                        Dim rowData = workSheet.Rows(row)
                        If rowData.Height < 107 Then
                            rowData.Height = 100
                        End If

                        If exportExcelArg.InputTagColor AndAlso (Not quantityData.TagColor.IsEmpty) Then
                            workSheet.Range("A" & row + 1 & ":F" & row + 1).FillColor = quantityData.TagColor
                        Else
                            ' Unlike bill rows, quota rows without a tag color are explicitly
                            ' filled white, which overwrites any earlier fill on that row.
                            workSheet.Range("A" & row + 1 & ":F" & row + 1).FillColor = Color.White
                        End If
                    End With

                    '数据在Excel中向下移动1行
                    row += 1
                    ' The quota number restarts at 1 for each bill, and the bill number rises only
                    ' after all of that bill's quotas are written.
                    quotaIndex += 1
                Next

                '最外面的序号加一
                billIndex += 1
            Next

        End Sub

        ''' <summary>
        ''' 导出数量调整文件（LORVEVIA）
        ''' </summary>
        ''' <param name="nodeXml"></param>
        Friend Sub WriteToLORVEVIA(nodeXml As XmlElement)
            Dim itemNumData As BillQuotaQuantityData = Nothing
            Dim quantityData As BillQuotaQuantityData = Nothing
            Dim itemNumAndQuotaQuantity As New Dictionary(Of Integer, List(Of Integer))
            Dim billCodeAndQuotaQuantity As New Dictionary(Of Integer, BillQuotaQuantityData)

            '工程量需要存在的节点
            Dim qdxmNode As XmlElement = nodeXml.OwnerDocument.CreateElement("qdxm")

            For Each itemNumData In ChildDatas

                ' One qd element per bill, with code, name, unit and quantity attributes plus
                ' fixed v and lb values; its work character goes into a qdtz child marked to use
                ' text.
                Dim qdNode As XmlElement = nodeXml.OwnerDocument.CreateElement("qd")
                qdNode.SetAttribute("v", "13")
                qdNode.SetAttribute("bh", itemNumData.ItemCode)
                qdNode.SetAttribute("mc", itemNumData.ItemName)
                qdNode.SetAttribute("dw", itemNumData.ItemUnit)
                qdNode.SetAttribute("dorletor", itemNumData.ItemQuantity.ToString)
                qdNode.SetAttribute("lb", "合价")

                Dim qdtzNode As XmlElement = nodeXml.OwnerDocument.CreateElement("qdtz")
                qdtzNode.SetAttribute("isusetexttz", "true")
                qdtzNode.SetAttribute("texttz", itemNumData.ItemWorkCharacter)
                qdNode.AppendChild(qdtzNode)

                Dim deXmNode As XmlElement = nodeXml.OwnerDocument.CreateElement("dexm")

                ' Every quota is written here with no filtering, unlike the standalone export
                ' below.
                For Each quantityData In itemNumData.ChildDatas

                    Dim deNode As XmlElement = nodeXml.OwnerDocument.CreateElement("de")
                    deNode.SetAttribute("bh", quantityData.ItemCode)
                    deNode.SetAttribute("mc", quantityData.ItemName)
                    deNode.SetAttribute("dw", quantityData.ItemUnit)
                    deNode.SetAttribute("dorletor", quantityData.ItemQuantity.ToString)
                    deNode.SetAttribute("lb", "合价")

                    deXmNode.AppendChild(deNode)
                Next

                qdNode.AppendChild(deXmNode)

                qdxmNode.AppendChild(qdNode)
            Next

            ' Exactly one qdxm block is appended per call, even when ChildDatas is empty, so
            ' calling twice produces two blocks.
            nodeXml.AppendChild(qdxmNode)
        End Sub

        ''' <summary>
        ''' Builds a standalone document rooted at XmList with one QdXm per bill and DeXm children
        ''' per quota. It returns Nothing when no DeXm element was written, even if some QdXm
        ''' elements were.
        ''' </summary>
        Private Function WriteToLORVEVIAData(isSaveNullBill As Boolean, isSaveNullQuota As Boolean, isNumControl As Boolean, isfullChanged As Boolean) As XmlDocument
            Dim lorveviaDoc = New XmlDocument()
            ' Stays True until the first quota element is appended, and decides whether a document
            ' is returned at all.
            Dim isSaveEmpty As Boolean = True
            Dim lorveviaDoc_Myn As XmlDeclaration = lorveviaDoc.CreateXmlDeclaration("1.0", "utf-8", "yes")
            lorveviaDoc.AppendChild(lorveviaDoc_Myn)


            Dim itemNumData As BillQuotaQuantityData = Nothing
            Dim quantityData As BillQuotaQuantityData = Nothing

            Dim qdxmRoot As XmlElement = lorveviaDoc.CreateElement("XmList")
            '清单
            For Each itemNumData In ChildDatas
                ' Bills with an empty name are dropped unless isSaveNullBill is set. Bills with no
                ' quotas at all are dropped unless isSaveNullQuota is set.
                If (String.IsNullOrEmpty(itemNumData.ItemName) AndAlso isSaveNullBill = False) Then
                    Continue For
                End If

                If (itemNumData.ChildDatas.Count = 0 AndAlso isSaveNullQuota = False) Then
                    Continue For
                End If

                Dim qdxmNode As XmlElement = lorveviaDoc.CreateElement("QdXm")
                qdxmNode.SetAttribute("ModelID", itemNumData.ID.ToString)
                qdxmNode.SetAttribute("BH", itemNumData.ItemCode)
                qdxmNode.SetAttribute("MC", itemNumData.ItemName)
                qdxmNode.SetAttribute("DW", itemNumData.ItemUnit)
                ' With isNumControl set, every bill and quota quantity is written as "1" instead
                ' of the stored quantity.
                If isNumControl = True Then
                    qdxmNode.SetAttribute("SL", "1")
                Else
                    qdxmNode.SetAttribute("SL", itemNumData.ItemQuantity.ToString)
                End If
                qdxmNode.SetAttribute("XMTZ", itemNumData.ItemWorkCharacter)

                '定额
                For Each quantityData In itemNumData.ChildDatas


                    '增加可以更新所有定额的算法
                    If isfullChanged = False AndAlso KindProjData.SingleProject.ProjectDocument.IsExistQuotaPrice(quantityData.ItemCode) Then
                        ' Unless isfullChanged is set, a quota whose code already has a price in
                        ' the project document is left out, so only unpriced quotas are exported.
                        Continue For
                    End If

                    ' The same isSaveNullQuota flag also decides whether quotas with an empty name
                    ' are kept.
                    If (String.IsNullOrEmpty(quantityData.ItemName) AndAlso isSaveNullQuota = False) Then
                        Continue For
                    End If

                    Dim deNode As XmlElement = lorveviaDoc.CreateElement("DeXm")
                    deNode.SetAttribute("ModelID", quantityData.ID.ToString)
                    deNode.SetAttribute("BH", quantityData.ItemCode)
                    deNode.SetAttribute("MC", quantityData.ItemName)
                    deNode.SetAttribute("DW", quantityData.ItemUnit)
                    If isNumControl = True Then
                        deNode.SetAttribute("SL", "1")
                    Else
                        deNode.SetAttribute("SL", quantityData.ItemQuantity.ToString)
                    End If
                    deNode.SetAttribute("XMTZ", quantityData.ItemWorkCharacter)
                    qdxmNode.AppendChild(deNode)
                    isSaveEmpty = False
                Next

                qdxmRoot.AppendChild(qdxmNode)
            Next

            lorveviaDoc.AppendChild(qdxmRoot)

            If isSaveEmpty Then
                Return Nothing
            End If

            Return lorveviaDoc
        End Function

#End Region

        ''' <summary>
        ''' 增加数量
        ''' </summary>
        ''' <param name="sumQuantity"></param>
        Private Sub AddQuantity(sumQuantity As SumQuantityData)
            ' The new entry is built from the summed quantity. Its linked BillOrQuotaData, when
            ' present, supplies the code used for counting.
            Dim itemNumData As New BillQuotaQuantityData(Me, sumQuantity, True)

            '统计编号数量
            If itemNumData.BillOrQuotaData Is Nothing Then
                ' Entries without linked bill data count as empty bills. The others add one to the
                ' count for their linked code, so three entries linked to one code leave that code
                ' at 3.
                emptyBillCount += 1
            Else
                If dicBillCodeCounter.ContainsKey(itemNumData.BillOrQuotaData.ItemCode) Then
                    dicBillCodeCounter(itemNumData.BillOrQuotaData.ItemCode) += 1
                Else
                    dicBillCodeCounter.Add(itemNumData.BillOrQuotaData.ItemCode, 1)
                End If
            End If

            billItemCount += 1

            ' The entry is counted before it is handed to the base class through AddChildData.
            AddChildData(itemNumData)
        End Sub

        ''' <summary>
        ''' 刷新单价数据
        ''' </summary>
        Private Sub RefreshQuotaPrice()
            ' A Nothing result means no price document is available, and the project prices stay
            ' untouched.
            Dim quotaItemPriceDoc As XmlDocument = GetLORVEVIACmdItemPrice()

            If quotaItemPriceDoc Is Nothing Then
                Return
            End If

            Dim deXmNodes As XmlNodeList = quotaItemPriceDoc.SelectNodes("//DeXm")
            For Each deNode As XmlElement In deXmNodes
                Dim deBH = deNode.GetAttribute("BH")
                ' The DJ attribute string is converted implicitly to Double, so a value that is
                ' not numeric makes this conversion throw.
                Dim deDJ As Double = deNode.GetAttribute("DJ")
                KindProjData.SingleProject.ProjectDocument.AddQuotaItemPrice(deBH, deDJ)
            Next

            Dim filePath As String = String.Format("{0}\LORVEVIAQuotaItemPrice.xml", Application.StartupPath)
            ' The price file in the application start folder is deleted only after every price has
            ' been applied. If the loop throws, the file remains.
            System.IO.File.Delete(filePath)
        End Sub

        ''' <summary>
        ''' Recomputes the counters from _item and ignores entries that are not bill items. Here the
        ''' counters hold the highest numeric suffix seen, not a count of entries.
        ''' </summary>
        Private Sub UpdateBillCode()
            Dim curCodeBill As Integer
            Dim curCodeCounter As Integer

            billItemCount = 0
            emptyBillCount = 0
            dicBillCodeCounter.Clear()
            For Each itemNumData As BillQuotaQuantityData In _item
                If Not itemNumData.IsBillItem Then
                    Continue For
                End If

                '获取末尾的3位作为序号
                billItemCount += 1
                ' A code of three or more characters whose last three characters parse as an
                ' integer supplies the number. For example, "030101001002" yields 2. Shorter or
                ' non-numeric codes still count toward billItemCount but change no other counter.
                If itemNumData.ItemCode.Length >= 3 AndAlso Integer.TryParse(itemNumData.ItemCode.Substring(itemNumData.ItemCode.Length - 3), curCodeCounter) Then
                    If itemNumData.BillOrQuotaData Is Nothing Then
                        ' For bills without linked data, emptyBillCount keeps the largest suffix,
                        ' so suffixes 1, 4 and 2 leave it at 4.
                        emptyBillCount = Math.Max(emptyBillCount, curCodeCounter)
                    Else
                        If dicBillCodeCounter.TryGetValue(itemNumData.BillOrQuotaData.ItemCode, curCodeBill) Then
                            ' For linked bills, the entry for the linked code keeps its largest
                            ' suffix; a first sighting adds the key with that suffix.
                            dicBillCodeCounter(itemNumData.BillOrQuotaData.ItemCode) = Math.Max(curCodeBill, curCodeCounter)
                        Else
                            dicBillCodeCounter.Add(itemNumData.BillOrQuotaData.ItemCode, curCodeCounter)
                        End If
                    End If
                End If
            Next
        End Sub

    End Class
End Namespace
