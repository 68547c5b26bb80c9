' Keeps a two-level tree of bill entries and their quota entries, built from the project's summed
' quantities, plus a flat list of every node that is rebuilt after each refresh or load.
' RefreshQuantity and ReadFromXml both match entries to summed-quantity records by ID, reusing or
' creating BillQuotaQuantityData objects, and then refill the flat list. ReadFromXml also
' recomputes the per-code serial counters that GetNextBillSerialNum hands out. Unit prices come
' from a price cache on the project document, which RefreshQuotaPrice fills, and RefreshBillPrice
' updates one entry on a background task under the same lock RefreshQuantity holds. The tree can
' be exported to a spreadsheet or to two XML layouts, and saved and restored through WriteToXml
' and ReadFromXml.
Imports System.Collections.Generic
Imports System.Windows
Imports System.IO
Imports System.Xml

Imports RaldaZa.NetExtension
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.AzForm
Imports RaldaZa.AzBase3D.AzCommand
Imports RaldaZa.AzBase3D.AzData
Imports RaldaZa.AzBase3D.EventArg

Namespace AzData

#Region "工程量项目"
    Public Class BillQuotaQuantityItem
        Inherits DataEx.TreeDataManager
        Implements IProjectDocumentXml
        ''' <summary>
        ''' Number of bill entries, incremented by AddQuantity and recounted from the flat list by
        ''' UpdateBillCode.
        ''' </summary>
        Private billItemCount As Integer = 0
        ''' <summary>
        ''' Last serial handed out to bills whose code is blank or which have no BillOrQuotaData;
        ''' the next blank bill gets this value plus one.
        ''' </summary>
        Private emptyBillCount As Integer
        ''' <summary>
        ''' Last serial handed out for each bill code, so that bills sharing one code get 1, 2, 3
        ''' and so on.
        ''' </summary>
        Private ReadOnly dicBillCodeCounter As New Dictionary(Of String, Integer)()
        ''' <summary>
        ''' Serialises price refreshes with each other and with rebuilding the quantity list.
        ''' </summary>
        Private ReadOnly quotaPriceLock As New Object()

        ''' <summary>
        ''' Owning project kind: the source of SumQuantityItem and of the project document that
        ''' holds the price cache and display settings.
        ''' </summary>
        Private ReadOnly _kindProjData As KindProjectBase
        Public ReadOnly Property KindProjData As KindProjectBase
            Get
                Return _kindProjData
            End Get
        End Property
        ''' <summary>
        ''' Flat list of every node, both bills and quotas, kept separate from the tree in
        ''' childDatas; only RefreshQuantity, ReadFromXml, Clear and InsertQuantityToItem change it.
        ''' </summary>
        Private ReadOnly _item As List(Of BillQuotaQuantityData) = New List(Of BillQuotaQuantityData)()
        Public ReadOnly Property Item As List(Of BillQuotaQuantityData)
            Get
                Return _item
            End Get
        End Property

        ''' <summary>
        ''' Resets the tree, the flat list and all serial counters together, so numbering after a
        ''' Clear starts again from 1.
        ''' </summary>
        Public Overrides Sub Clear()
            MyBase.Clear()
            billItemCount = 0
            emptyBillCount = 0
            _item.Clear()
            dicBillCodeCounter.Clear()
        End Sub
        '重置清单的序号
        Public Sub ResetBillItemCode()
            ' The counters are emptied before each top-level entry's UpdateSerialNum runs, so any
            ' serials drawn through GetNextBillSerialNum during that pass start again from 1 and
            ' follow the current tree order.
            emptyBillCount = 0
            dicBillCodeCounter.Clear()
            For Each quota As BillQuotaQuantityData In childDatas
                quota.UpdateSerialNum()
            Next
        End Sub
        Friend Sub New(kindProjData As KindProjectBase)
            _kindProjData = kindProjData
        End Sub
        ''' <summary>
        ''' Returns the next serial for a bill code. When the code is not found, TryGetValue sets
        ''' result to 0, so the first call for "A" returns 1 and the next returns 2. A blank or
        ''' whitespace code uses the shared emptyBillCount counter instead.
        ''' </summary>
        Friend Function GetNextBillSerialNum(Optional billCode As String = "") As Integer
            Dim result As Integer = 1
            If String.IsNullOrWhiteSpace(billCode) Then
                emptyBillCount += 1
                result = emptyBillCount
            Else
                If dicBillCodeCounter.TryGetValue(billCode, result) Then
                    result += 1
                    dicBillCodeCounter(billCode) = result
                Else
                    result += 1
                    dicBillCodeCounter.Add(billCode, result)
                End If
            End If
            Return result
        End Function
        Friend Function InsertQuantityToItem(originQuantity As BillQuotaQuantityData, newQuantity As BillQuotaQuantityData, Optional isBefore As Boolean = True) As Boolean
            ' Changes only the flat list, not the tree; returns False and inserts nothing when
            ' originQuantity is not in the list.
            Dim index As Integer = _item.IndexOf(originQuantity)
            If index < 0 Then
                Return False
            Else
                If isBefore Then
                    _item.Insert(index, newQuantity)
                    Return True
                Else
                    ' Inserting after the last element: index becomes Count, which Insert would
                    ' also accept, but the Add branch covers it explicitly.
                    index += 1
                    If index < _item.Count Then
                        _item.Insert(index, newQuantity)
                    Else
                        _item.Add(newQuantity)
                    End If
                    Return True
                End If
            End If
        End Function
        '刷新
        Friend Sub RefreshQuantity()
            ' Holding the price lock keeps a background RefreshBillPrice from reading or writing
            ' the price cache while the tree and flat list are being rebuilt.
            SyncLock quotaPriceLock
            Dim oldBillOrQuotaDic As Dictionary(Of Integer, BillQuotaQuantityData) = New Dictionary(Of Integer, BillQuotaQuantityData)(Me.childDatas.Count)

            '记录现有的清单信息  
            For Each billOrQuota As BillQuotaQuantityData In childDatas
                ' Existing entries are indexed by their summed-quantity ID so they can be reused;
                ' two children sharing one ID would make Add throw.
                oldBillOrQuotaDic.Add(billOrQuota.SumQuantity.ID, billOrQuota)
            Next
            ' MyBase.Clear empties only the tree; unlike Clear, it keeps the per-code counters and
            ' the flat list, which is refilled at the end.
            MyBase.Clear()
            emptyBillCount = 0
            Dim billQuota As BillQuotaQuantityData = Nothing
            ' The new tree follows the order of SumQuantityItem.Item. A record that already had an
            ' entry keeps that object, updated with the new record, so its quotas and other state
            ' survive; records without an entry get a new one through AddQuantity. Entries whose
            ' record is gone are dropped.
            For Each billSemple As SumQuantityData In _kindProjData.SumQuantityItem.Item
                If oldBillOrQuotaDic.TryGetValue(billSemple.ID, billQuota) Then
                    billQuota.UpdateSumQuantity(billSemple)
                    AddChildData(billQuota)
                Else
                    AddQuantity(billSemple)
                End If
            Next
            If KindProjData.SingleProject.ProjectDocument.IsDisplayPrice = True Then
                '刷新定额单价
                RefreshQuotaPrice()
                For Each billQuotaQuant As BillQuotaQuantityData In childDatas
                    For Each quotaQuant As BillQuotaQuantityData In billQuotaQuant.childDatas
                        ' Only quotas with no positive price take the cached price, so a price
                        ' already set on a quota is never overwritten here; for example, ItemPrice
                        ' 0 takes the cache value, while 12.5 stays 12.5.
                        Dim price As Double = _kindProjData.SingleProject.ProjectDocument.GetQuotaItemPrice(quotaQuant.ItemCode)
                        If quotaQuant.ItemPrice <= 0 Then
                            quotaQuant.ItemPrice = price
                        End If
                    Next
                Next
            End If
            _item.Clear()
            ' The flat list is rebuilt from every node GetAllDatas returns, so it matches the tree
            ' just built.
            Dim datas As DataEx.TreeData() = Me.GetAllDatas(Nothing)
            For Each cur As BillQuotaQuantityData In datas
                _item.Add(cur)
            Next
            End SyncLock
        End Sub
        '刷新清单项的价格
        Friend Sub RefreshBillPrice(quotaQuantityData As BillQuotaQuantityData)
            ' The price lookup runs on a thread-pool task, so this method returns before ItemPrice
            ' changes; the lock serialises it with RefreshQuantity and other pending refreshes.
            Dim trans As New Threading.Tasks.Task(Sub()
                                                      SyncLock quotaPriceLock
                                                      ' A full price refresh is requested only when this
                                                      ' code has no cached price and prices are displayed;
                                                      ' otherwise the cached value, whatever it is, is
                                                      ' assigned directly.
                                                      If _kindProjData.SingleProject.ProjectDocument.IsExistQuotaPrice(quotaQuantityData.ItemCode) = False Then
                                                          If _kindProjData.SingleProject.ProjectDocument.IsDisplayPrice = True Then
                                                              '刷新定额单价
                                                              RefreshQuotaPrice()
                                                          End If
                                                      End If
                                                      Dim itemPrice As Double = _kindProjData.SingleProject.ProjectDocument.GetQuotaItemPrice(quotaQuantityData.ItemCode)
                                                      quotaQuantityData.ItemPrice = itemPrice
                                                      End SyncLock
                                                  End Sub)
            ' Failures inside the task are written to the trace log instead of going unobserved;
            ' the continuation runs only when the task faults.
            trans.ContinueWith(Sub(t) System.Diagnostics.Trace.TraceError(t.Exception.ToString()), Threading.Tasks.TaskContinuationOptions.OnlyOnFaulted)
            trans.Start()
        End Sub
        '导出到Excel中去
        Friend Overridable Sub WriteToExcel(workSheet As DevExpress.Spreadsheet.Worksheet, exportExcelArg As ExportExcelArgs)
            Dim billData As BillQuotaQuantityData = Nothing
            Dim quotaData As BillQuotaQuantityData = Nothing
            ' indexNum is a zero-based row index; writing starts at row 1 and row 0 is left as it
            ' is. indexBill and indexQuota form the serial text, for example "2" for the second
            ' bill and "2.3" for its third quota.
            Dim indexNum As Integer = 1
            Dim indexBill As Integer = 1
            Dim indexQuota As Integer = 1
            For Each billData In childDatas
                '-序号-
                workSheet.Cells(indexNum, 0).Value = indexBill.ToString()
                '-编码-  

                workSheet.Cells(indexNum, 1).Value = billData.ItemCode
                '-名称-  
                workSheet.Cells(indexNum, 2).Value = billData.ItemName
                '-特征-  
                workSheet.Cells(indexNum, 3).Value = billData.ItemWorkCharacter
                '-单位-  
                workSheet.Cells(indexNum, 4).Value = billData.ItemUnit
                '-数量-  
                workSheet.Cells(indexNum, 5).Value = billData.ItemQuantity
                With workSheet.Rows(indexNum)
                    If .Height < 107 Then
                        .RowHeight = 100
                    End If
                End With
                ' Column 3, the work characteristics text, is left-aligned; the other five columns
                ' are centred. Bill rows take their border colour from the export arguments.
                For i As Integer = 0 To 5
                    If i = 3 Then
                        workSheet.Cells(indexNum, i).Alignment.Vertical = DevExpress.Spreadsheet.SpreadsheetVerticalAlignment.Center
                        workSheet.Cells(indexNum, i).Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Left
                    Else
                        workSheet.Cells(indexNum, i).Alignment.Vertical = DevExpress.Spreadsheet.SpreadsheetVerticalAlignment.Center
                        workSheet.Cells(indexNum, i).Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Center
                    End If
                    With workSheet.Cells(indexNum, i).Borders
                        .TopBorder.Color = exportExcelArg.BorderColor
                        .BottomBorder.Color = exportExcelArg.BorderColor
                        .LeftBorder.Color = exportExcelArg.BorderColor
                        .RightBorder.Color = exportExcelArg.BorderColor
                    End With
                Next

                If exportExcelArg.InputTagColor = True Then
                    If billData.TagColor.IsEmpty = False Then
                        ' Range uses 1-based A1 notation, while Cells is zero-based, hence
                        ' indexNum + 1; row index 1 fills "A2:F2".
                        workSheet.Range("A" & indexNum + 1 & ":F" & indexNum + 1).FillColor = billData.TagColor
                    End If
                Else
                End If
                indexNum += 1
                ' Quota numbering restarts at 1 under each bill.
                indexQuota = 1
                For Each quotaData In billData.childDatas

                    '-序号-
                    workSheet.Cells(indexNum, 0).Value = indexBill & "." & indexQuota
                    '-编码-  

                    workSheet.Cells(indexNum, 1).Value = quotaData.ItemCode
                    '-名称-  
                    workSheet.Cells(indexNum, 2).Value = quotaData.ItemName
                    '-特征-  
                    workSheet.Cells(indexNum, 3).Value = quotaData.ItemWorkCharacter
                    '-单位-  
                    workSheet.Cells(indexNum, 4).Value = quotaData.ItemUnit
                    '-数量-  
                    workSheet.Cells(indexNum, 5).Value = quotaData.ItemQuantity

                    For i As Integer = 0 To 5
                        If i = 3 Then
                            workSheet.Cells(indexNum, i).Alignment.Vertical = DevExpress.Spreadsheet.SpreadsheetVerticalAlignment.Center
                            workSheet.Cells(indexNum, i).Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Left
                        Else
                            workSheet.Cells(indexNum, i).Alignment.Vertical = DevExpress.Spreadsheet.SpreadsheetVerticalAlignment.Center
                            workSheet.Cells(indexNum, i).Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Center
                        End If
                        ' Quota rows use a fixed border colour rather than the one in the export
                        ' arguments.
                        With workSheet.Cells(indexNum, i).Borders
                            .TopBorder.Color = Color.FromArgb(51, 153, 105)
                            .BottomBorder.Color = Color.FromArgb(51, 153, 105)
                            .LeftBorder.Color = Color.FromArgb(51, 153, 105)
                            .RightBorder.Color = Color.FromArgb(51, 153, 105)
                        End With
                    Next
                    With workSheet.Rows(indexNum)
                        If .Height < 107 Then
                            .Height = 100
                        End If
                    End With

                    ' Quota rows without a tag colour, or with tag colours turned off, are filled
                    ' white; bill rows in the same case keep whatever fill they had.
                    If exportExcelArg.InputTagColor = True AndAlso quotaData.TagColor.IsEmpty = False Then
                        workSheet.Range("A" & indexNum + 1 & ":F" & indexNum + 1).FillColor = quotaData.TagColor
                    Else
                        workSheet.Range("A" & indexNum + 1 & ":F" & indexNum + 1).FillColor = Color.White
                    End If

                    indexNum += 1
                    indexQuota += 1
                Next
                indexBill += 1
            Next
        End Sub
        Friend Sub WriteToLORVEVIA(nodeXml As XmlElement)
            Dim billData As BillQuotaQuantityData = Nothing
            Dim quotaData As BillQuotaQuantityData = Nothing

            Dim billItemDic As Dictionary(Of Integer, List(Of Integer)) = New Dictionary(Of Integer, List(Of Integer))()
            Dim itemDic As Dictionary(Of Integer, BillQuotaQuantityData) = New Dictionary(Of Integer, BillQuotaQuantityData)()
            ' Builds one "qdxm" element holding a "qd" element per bill, each carrying its
            ' characteristics text in a "qdtz" child and its quotas as "de" elements inside a
            ' "dexm" child; all attribute values are written as text.
            Dim quantityNode As XmlElement = nodeXml.OwnerDocument.CreateElement("qdxm")
            For Each billData In childDatas

                Dim qdNode As XmlElement = nodeXml.OwnerDocument.CreateElement("qd")
                qdNode.SetAttribute("v", "13")
                qdNode.SetAttribute("bh", billData.ItemCode)
                qdNode.SetAttribute("mc", billData.ItemName)
                qdNode.SetAttribute("dw", billData.ItemUnit)
                qdNode.SetAttribute("dorletor", billData.ItemQuantity.ToString())
                qdNode.SetAttribute("lb", "合价")
                Dim qdtzNode As XmlElement = nodeXml.OwnerDocument.CreateElement("qdtz")
                qdtzNode.SetAttribute("isusetexttz", "true")
                qdtzNode.SetAttribute("texttz", billData.ItemWorkCharacter)
                qdNode.AppendChild(qdtzNode)
                Dim deNode As XmlElement = nodeXml.OwnerDocument.CreateElement("dexm")
                For Each quotaData In billData.childDatas
                    Dim deItemNode As XmlElement = nodeXml.OwnerDocument.CreateElement("de")
                    deItemNode.SetAttribute("bh", quotaData.ItemCode)
                    deItemNode.SetAttribute("mc", quotaData.ItemName)
                    deItemNode.SetAttribute("dw", quotaData.ItemUnit)
                    deItemNode.SetAttribute("dorletor", quotaData.ItemQuantity.ToString())
                    deItemNode.SetAttribute("lb", "合价")
                    deNode.AppendChild(deItemNode)
                Next
                qdNode.AppendChild(deNode)

                quantityNode.AppendChild(qdNode)
            Next
            nodeXml.AppendChild(quantityNode)
        End Sub
        ''' <summary>
        ''' Builds a standalone document listing bills as QdXm elements with their quotas as DeXm
        ''' children. Bills with an empty name, or with no quotas, are skipped unless the matching
        ''' flag allows them. With isNumControl every quantity is written as "1". With isfullChanged
        ''' False, quotas whose code already has a cached price are left out.
        ''' </summary>
        Private Function WriteToLORVEVIAData(isSaveNullBill As Boolean, isSaveNullQuota As Boolean, isNumControl As Boolean, isfullChanged As Boolean) As Xml.XmlDocument
            Dim xmlDoc As New Xml.XmlDocument()
            Dim isDocumentEmpty As Boolean = True
            Dim xmlDec As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "utf-8", "yes")
            xmlDoc.AppendChild(xmlDec)
            Dim billData As BillQuotaQuantityData = Nothing
            Dim quotaData As BillQuotaQuantityData = Nothing
            Dim XmList As XmlElement = xmlDoc.CreateElement("XmList")
            For Each billData In childDatas
                If String.IsNullOrEmpty(billData.ItemName) AndAlso isSaveNullBill = False Then
                    Continue For
                End If
                If billData.childDatas.Count = 0 AndAlso isSaveNullQuota = False Then
                    Continue For
                End If
                Dim qdXmNode As XmlElement = xmlDoc.CreateElement("QdXm")
                qdXmNode.SetAttribute("ModelID", billData.ID.ToString())
                qdXmNode.SetAttribute("BH", billData.ItemCode)
                qdXmNode.SetAttribute("MC", billData.ItemName)
                qdXmNode.SetAttribute("DW", billData.ItemUnit)
                If isNumControl = True Then
                    qdXmNode.SetAttribute("SL", "1")
                Else
                    qdXmNode.SetAttribute("SL", billData.ItemQuantity.ToString())
                End If
                qdXmNode.SetAttribute("XMTZ", billData.ItemWorkCharacter)

                For Each quotaData In billData.childDatas
                    If (isfullChanged = False AndAlso _kindProjData.SingleProject.ProjectDocument.IsExistQuotaPrice(quotaData.ItemCode) = True) Then
                        Continue For
                    End If
                    If (String.IsNullOrEmpty(quotaData.ItemName) AndAlso isSaveNullQuota = False) Then
                        Continue For
                    End If

                    Dim deXmNode As XmlElement = xmlDoc.CreateElement("DeXm")
                    deXmNode.SetAttribute("ModelID", quotaData.ID.ToString())
                    deXmNode.SetAttribute("BH", quotaData.ItemCode)
                    deXmNode.SetAttribute("MC", quotaData.ItemName)
                    deXmNode.SetAttribute("DW", quotaData.ItemUnit)

                    If isNumControl = True Then
                        deXmNode.SetAttribute("SL", "1")
                    Else
                        deXmNode.SetAttribute("SL", quotaData.ItemQuantity.ToString())
                    End If

                    deXmNode.SetAttribute("XMTZ", quotaData.ItemWorkCharacter)
                    qdXmNode.AppendChild(deXmNode)
                    ' Only a written quota clears the empty flag, so a document holding bills but
                    ' no quota comes back as Nothing.
                    isDocumentEmpty = False
                Next
                XmList.AppendChild(qdXmNode)
            Next
            xmlDoc.AppendChild(XmList)
            If isDocumentEmpty Then
                Return Nothing
            End If
            Return xmlDoc
        End Function
        ''' <summary>
        ''' Rebuilds the tree from saved XML. Each child element must carry a PropertyId that parses
        ''' as an integer and matches a current summed-quantity record; any other element is
        ''' skipped. Entries are created with the False flag, unlike AddQuantity, and then read
        ''' their own saved state.
        ''' </summary>
        Friend Overridable Sub ReadFromXml(nodeData As XmlElement) Implements IProjectDocumentXml.ReadFromXml
            ' Clear empties the counters and flat list first, so the loaded data does not mix with
            ' earlier entries.
            Me.Clear()
            '获取所有的定额子项
            Dim sumQuotaItem As SumQuantityData = Nothing
            Dim dic As Dictionary(Of Integer, SumQuantityData) = New Dictionary(Of Integer, SumQuantityData)()
            For Each quotaDic As SumQuantityData In _kindProjData.SumQuantityItem.Item
                dic.Add(quotaDic.ID, quotaDic)
            Next
            Dim ID As Integer
            '-添加清单项-    
            Dim quota As SumQuantityData = Nothing
            For Each child As XmlElement In nodeData.ChildNodes
                If Int32.TryParse(child.GetAttribute("PropertyId"), ID) = False Then
                    Continue For
                End If
                If dic.TryGetValue(ID, quota) = False Then
                    Continue For
                End If
                Dim quotaQuantity As BillQuotaQuantityData = New BillQuotaQuantityData(Me, quota, False)
                quotaQuantity.ReadFromXml(child)
                AddChildData(quotaQuantity)
            Next
            Dim datas As DataEx.TreeData() = Me.GetAllDatas(Nothing)
            For Each cur As BillQuotaQuantityData In datas
                _item.Add(cur)
            Next
            ' Counters are rebuilt from the loaded codes so that serials handed out afterwards
            ' continue past the highest saved ones.
            UpdateBillCode()
        End Sub
        ''' <summary>
        ''' Writes only top-level entries into a new BillQuotaItem element appended to nodeParent;
        ''' each entry writes its own children, and the new element is returned to the caller.
        ''' </summary>
        Friend Function WriteToXml(nodeParent As XmlElement) As XmlElement Implements IProjectDocumentXml.WriteToXml
            Dim nodeEle As XmlElement = nodeParent.OwnerDocument.CreateElement("BillQuotaItem")
            For Each cur As BillQuotaQuantityData In Me.childDatas
                cur.WriteToXml(nodeEle)
            Next
            nodeParent.AppendChild(nodeEle)
            Return nodeEle
        End Function

        Private Sub AddQuantity(sumQuantity As SumQuantityData)
            ' A new entry counts toward the per-code counter of its BillOrQuotaData code, or
            ' toward emptyBillCount when it has none; a code seen for the first time starts at 1.
            Dim newQuantity As New BillQuotaQuantityData(Me, sumQuantity, True)
            If newQuantity.BillOrQuotaData Is Nothing Then
                emptyBillCount += 1
            Else
                If dicBillCodeCounter.ContainsKey(newQuantity.BillOrQuotaData.ItemCode) Then
                    dicBillCodeCounter(newQuantity.BillOrQuotaData.ItemCode) += 1
                Else
                    dicBillCodeCounter.Add(newQuantity.BillOrQuotaData.ItemCode, 1)
                End If
            End If
            billItemCount += 1
            AddChildData(newQuantity)
        End Sub
        Friend Function GetLORVEVIACmdItemPrice() As Xml.XmlDocument
            Dim repxmlDoc As New Xml.XmlDocument()
            ' Requests the list with empty bills kept, quota-less bills dropped, quantities
            ' written as 1, and already-priced quotas left out; when no quota qualifies there is
            ' nothing to price and Nothing is returned.
            Dim QDXML As Xml.XmlDocument = KindProjData.BillQuotaQuantityItem.WriteToLORVEVIAData(True, False, True, False)
            If QDXML Is Nothing Then
                Return Nothing
            End If

            Dim quantityDataPath As String = Application.StartupPath & "\CXSLBillQuotaData.xml"

            ' The list is saved to a file in the application's startup folder and deleted again
            ' before returning.
            QDXML.Save(quantityDataPath)
            Dim quotaPricePath As String = Application.StartupPath & "\LORVEVIAQuotaItemPrice.xml"
            '取金额默认的材料价格和机械价格
            Dim materialPrice As String = KindProjData.SingleProject.MaterialPrice
            Dim machinestr As String = KindProjData.SingleProject.MachineryPrice

            System.IO.File.Delete(quantityDataPath)
            Return Nothing
        End Function
        '刷新定额单价
        Private Sub RefreshQuotaPrice()
            ' Fills the project document's price cache from every DeXm element of the returned
            ' document, using its BH attribute as the quota code and DJ as the price.
            Dim xmlDoc As Xml.XmlDocument = GetLORVEVIACmdItemPrice()
            If xmlDoc Is Nothing Then
                Return
            End If
            Dim xmlNodes As XmlNodeList = xmlDoc.SelectNodes("//DeXm")
            For Each xmlNode As XmlElement In xmlNodes
                Dim itemCode As String = xmlNode.GetAttribute("BH")
                ' CType converts the DJ text with the current culture's number format; text that
                ' is not a number throws.
                Dim price As Double = CType(xmlNode.GetAttribute("DJ"), Double)
                _kindProjData.SingleProject.ProjectDocument.AddQuotaItemPrice(itemCode, price)
            Next
            IO.File.Delete([String].Format("{0}\LORVEVIAQuotaItemPrice.xml", Application.StartupPath))
        End Sub

        '更新清单项编码
        Private Sub UpdateBillCode()
            billItemCount = 0
            emptyBillCount = 0
            dicBillCodeCounter.Clear()
            Dim indexSerial As Integer
            Dim oldMaxIndex As Integer

            For Each cur In _item
                If cur.IsBillItem Then
                    billItemCount += 1
                    If cur.ItemCode.Length >= 3 Then
                        ' For example, a code ending in "005" gives 5, so the next
                        ' GetNextBillSerialNum for that code returns 6; codes whose last three
                        ' characters are not a number count as bills but leave the counters
                        ' unchanged.
                        If Int32.TryParse(cur.ItemCode.Substring(cur.ItemCode.Length - 3), indexSerial) Then
                            If cur.BillOrQuotaData Is Nothing Then
                                emptyBillCount = Math.Max(emptyBillCount, indexSerial)
                            Else
                                If dicBillCodeCounter.TryGetValue(cur.BillOrQuotaData.ItemCode, oldMaxIndex) Then
                                    dicBillCodeCounter(cur.BillOrQuotaData.ItemCode) = Math.Max(oldMaxIndex, indexSerial)
                                Else
                                    dicBillCodeCounter.Add(cur.BillOrQuotaData.ItemCode, indexSerial)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End Sub
    End Class
#End Region

End Namespace
