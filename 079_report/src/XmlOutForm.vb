' Exports building quantity results to a GB2312 XML pricing file. On load, a mode value sets up
' the checklist: four bill-based categories when it is 0, otherwise two quota-based ones, with
' every item starting checked. BtnYes asks for a target file and passes it to SaveFbCsQd or
' SaveFbCsQdByDejj according to mode. Each export builds a gczjwj/dxgc/dwgc element chain, fills
' the result collections through GetDatas, and filters them into a list with GetListByQd or
' GetListByde and AddCol. A node-builder class then appends that list under dwgc. The collections
' are filled only once per form instance (guarded by isFirst) and are cleared when the form
' closes.
Imports System.Xml
Imports Func

Public Class XmlOutForm
    ''' <summary>
    ''' 0 selects the bill-based checklist and export path; any other value selects the quota-based
    ''' one. Set in XmlOutForm_Load by PubJssClass.GetMode.
    ''' </summary>
    Private mode As Integer
    Private prjname As String
    ''' <summary>
    ''' GetDatas fills the collections only while this is True, so a second export from the same
    ''' form reuses the first fetch.
    ''' </summary>
    Private isFirst As Boolean = True
    ''' <summary>
    ''' Set only by the catch around domDoc.Save, so the success message is skipped when the file
    ''' could not be written.
    ''' </summary>
    Private saveFailed As Boolean
    Public qdkResultCol As New Microsoft.VisualBasic.Collection    '分部清单量
    Public DekResultCol As New Microsoft.VisualBasic.Collection    '分部定额量
    Public CsqdResultcol As New Microsoft.VisualBasic.Collection   '措施清单量
    Public CsdeResultCol As New Microsoft.VisualBasic.Collection   '措施定额量

    ''' <summary>
    ''' The sg* collections are passed to AddCol with the negative filter turned off, so they keep
    ''' negative results whatever CheckFs says.
    ''' </summary>
    Public sgqdkResultCol As New Microsoft.VisualBasic.Collection    '分部清单量(过滤机砌人工费过滤)
    Public sgDekResultCol As New Microsoft.VisualBasic.Collection    '分部定额量(过滤机砌人工费过滤)
    Public sgCsqdResultcol As New Microsoft.VisualBasic.Collection   '措施清单量(过滤机砌人工费过滤)
    Public sgCsdeResultCol As New Microsoft.VisualBasic.Collection   '措施定额量(过滤机砌人工费过滤)
    ''' <summary>
    ''' Filled by GetDataResluts and passed to XmlFbCsQdDeClass only on the bill-based path.
    ''' </summary>
    Public addfloorcol As New Microsoft.VisualBasic.Collection    '楼层过滤

    Private Sub BtnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYes.Click
        ' Fetches the project name, used both as the default file name and as the gcmc attribute
        ' of the root element.
        PubJssClass.GetPrj(prjname, Nothing, Nothing, Nothing)
        Dim Write As New SaveFileDialog
        With Write
            .Filter = "晨曦17计价格式文件(*.xml)|*.xml"
            .DefaultExt = "xml"
            .Title = "导出晨曦计价格式文件"
            .FileName = prjname
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            ' Reset before each attempt so a failure from an earlier export does not hide this
            ' export's success message.
            saveFailed = False
            If mode = 0 Then '按清单
                SaveFbCsQd(.FileName)
            Else    '按定额
                SaveFbCsQdByDejj(.FileName)
            End If
            If Not saveFailed Then
                MsgBox("导出成功！")
            End If
        End With
    End Sub

    ''' <summary>
    ''' 导出分部分项及措施
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <remarks></remarks>
    Private Sub SaveFbCsQd(ByVal filename As String)
        Dim pro As New MarqueeProgressClass
        pro.StartProgress("正在导出数据")
        Try
            Dim domDoc As XmlDocument = New XmlDocument
            Dim xmlnode As XmlNode = domDoc.CreateXmlDeclaration("1.0", "GB2312", "")
            domDoc.AppendChild(xmlnode)
            Dim X7 As XmlElement
            ' The root, dxgc and dwgc elements form a fixed three-level chain; all exported rows
            ' go under the innermost dwgc element X5.
            X7 = domDoc.CreateElement("", "gczjwj", "")
            X7.SetAttribute("gcmc", prjname)
            X7.SetAttribute("ver", "1.0")
            X7.SetAttribute("jjlx", "工程量清单计价")
            X7.SetAttribute("CXZYLB", "7A4C561E71496B09")
            X7.SetAttribute("bzlb", "预算")
            X7.SetAttribute("isfirstkzj", "false")
            X7.SetAttribute("dispzylb", "17房屋建筑与装饰")
            X7.SetAttribute("zylb", "建筑")
            X7.SetAttribute("gfyear", "17清单")
            domDoc.AppendChild(X7)

            Dim X6 As XmlElement
            X6 = domDoc.CreateElement("", "dxgc", "")
            ' Uses the (name, namespaceURI, value) overload with an empty namespace, so mc is
            ' stored as a plain attribute whose value is 单项工程.
            X6.SetAttribute("mc", "", "单项工程")
            X7.AppendChild(X6)

            Dim X5 As XmlElement
            X5 = domDoc.CreateElement("", "dwgc", "")
            X5.SetAttribute("mc", "", "建筑工程")
            X5.SetAttribute("zylb", "", "建筑")
            X5.SetAttribute("dispzylb", "", "17房屋建筑与装饰")
            X6.AppendChild(X5)
            ' Must run before GetListByQd, because the list is built from the collections it
            ' fills.
            GetDatas()
            Dim list As New ArrayList
            GetListByQd(CheckFs.Checked, CheckZero.Checked, list)
            Dim xmlOutClass1 As New XmlFbCsQdDeClass
            ' init is given the list before the floor collection is assigned and before AddNodes
            ' runs on the same list.
            xmlOutClass1.init(list)
            xmlOutClass1.addfloorcol = addfloorcol
            xmlOutClass1.AddNodes(list, Nothing, X5)
            ' Only the save is guarded; an exception thrown while building nodes leaves this
            ' method after the Finally has stopped the progress display.
            Try
                domDoc.Save(filename)
            Catch ex As Exception
                saveFailed = True
                MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出XML文件")
            End Try
        Finally
            pro.EndProgress()
        End Try
    End Sub

    Private Sub GetListByQd(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByRef list As ArrayList)
        ' Relies on the four-item layout that Load builds in mode 0; with any other count nothing
        ' is added and an XML file with an empty dwgc is still saved.
        If CheckListgcl.Items.Count <> 4 Then
            Exit Sub
        End If
        ' Item 1 takes precedence over item 0. If both are checked, the bill and quota collections
        ' are each added once; item 0 alone adds only the bill-only collections.
        If CheckListgcl.GetItemChecked(1) = True Then
            '---分部清单不含定额
            AddCol(qdkResultCol, nebn, zerobn, list)
            '---分部包含定额
            AddCol(DekResultCol, nebn, zerobn, list)
            AddCol(sgqdkResultCol, True, zerobn, list)
            AddCol(sgDekResultCol, True, zerobn, list)
        ElseIf CheckListgcl.GetItemChecked(0) = True Then
            AddCol(qdkResultCol, nebn, zerobn, list)
            AddCol(sgqdkResultCol, True, zerobn, list)
        End If
        If CheckListgcl.GetItemChecked(3) = True Then
            '---措施清单不含定额
            AddCol(CsqdResultcol, nebn, zerobn, list)
            '---措施包含定额
            AddCol(CsdeResultCol, nebn, zerobn, list)
            ' Unlike the other calls, this one also turns off the zero filter, so near-zero
            ' measure-bill rows are always kept.
            AddCol(sgCsqdResultcol, True, True, list)
            AddCol(sgCsdeResultCol, True, zerobn, list)
        ElseIf CheckListgcl.GetItemChecked(2) = True Then
            AddCol(CsqdResultcol, nebn, zerobn, list)
            AddCol(sgCsqdResultcol, True, True, list)
        End If
    End Sub
    ''' <summary>
    '''  导出分部分项及措施按定额
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <remarks></remarks>
    Private Sub SaveFbCsQdByDejj(ByVal filename As String)
        Dim pro As New MarqueeProgressClass
        pro.StartProgress("正在导出数据")
        Try
            Dim domDoc As XmlDocument = New XmlDocument
            Dim xmlnode As XmlNode = domDoc.CreateXmlDeclaration("1.0", "GB2312", "")
            domDoc.AppendChild(xmlnode)
            Dim X7 As XmlElement
            X7 = domDoc.CreateElement("", "gczjwj", "")
            X7.SetAttribute("gcmc", prjname)
            X7.SetAttribute("ver", "1.0")
            ' The structure matches SaveFbCsQd; only jjlx differs, and DejjXmlOutClass builds the
            ' nodes without the floor collection.
            X7.SetAttribute("jjlx", "工程量定额计价")
            X7.SetAttribute("CXZYLB", "7A4C561E71496B09")
            X7.SetAttribute("bzlb", "预算")
            X7.SetAttribute("isfirstkzj", "false")
            X7.SetAttribute("dispzylb", "17房屋建筑与装饰")
            X7.SetAttribute("zylb", "建筑")
            X7.SetAttribute("gfyear", "17清单")
            domDoc.AppendChild(X7)

            Dim X6 As XmlElement
            X6 = domDoc.CreateElement("", "dxgc", "")
            X6.SetAttribute("mc", "", "单项工程")
            X7.AppendChild(X6)

            Dim X5 As XmlElement
            X5 = domDoc.CreateElement("", "dwgc", "")
            X5.SetAttribute("mc", "", "建筑工程")
            X5.SetAttribute("zylb", "", "建筑")
            X5.SetAttribute("dispzylb", "", "17房屋建筑与装饰")
            X6.AppendChild(X5)

            Dim list As New ArrayList

            GetDatas()
            GetListByde(CheckFs.Checked, CheckZero.Checked, list)
            Dim xmlOutClass As New DejjXmlOutClass
            xmlOutClass.init(list)
            xmlOutClass.AddNodes(list, Nothing, X5)
            Try
                domDoc.Save(filename)
            Catch ex As Exception
                saveFailed = True
                MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出XML文件")
            End Try
        Finally
            pro.EndProgress()
        End Try
    End Sub

    Private Sub GetListByde(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByRef list As ArrayList)
        ' Matches the two-item layout that Load builds when mode is not 0.
        If CheckListgcl.Items.Count <> 2 Then
            Exit Sub
        End If
        If CheckListgcl.GetItemChecked(0) = True Then
            '---分部
            AddCol(DekResultCol, nebn, zerobn, list)
            AddCol(sgDekResultCol, True, zerobn, list)
        End If
        If CheckListgcl.GetItemChecked(1) = True Then
            '---措施
            AddCol(CsdeResultCol, nebn, zerobn, list)
            ' Keeps both negative and near-zero rows from this collection, regardless of the
            ' checkboxes.
            AddCol(sgCsdeResultCol, True, True, list)
        End If
    End Sub

    ''' <summary>
    ''' Builds a minimal utf-8 document with placeholder names and empty fxgc and cs sections, then
    ''' writes it straight to filename without a progress display or error handling.
    ''' </summary>
    Private Sub CeShi(ByVal filename As String)
        Dim domDoc As XmlDocument = New XmlDocument
        Dim xmlnode As XmlNode = domDoc.CreateXmlDeclaration("1.0", "utf-8", "")
        domDoc.AppendChild(xmlnode)
        Dim x5 As XmlElement
        x5 = domDoc.CreateElement("", "gczjwj", "")
        x5.SetAttribute("gcmc", "工程名称")
        x5.SetAttribute("ver", "1.0")
        x5.SetAttribute("jjlx", "工程量清单计价")
        x5.SetAttribute("bzlb", "预算")
        x5.SetAttribute("isfirstkzj", "false")
        x5.SetAttribute("dispzylb", "17建筑")
        x5.SetAttribute("zylb", "建筑")
        domDoc.AppendChild(x5)

        Dim x4 As XmlElement
        x4 = domDoc.CreateElement("", "dxgc", "")
        x4.SetAttribute("mc", "", "单项工程")
        x5.AppendChild(x4)

        Dim x3 As XmlElement
        x3 = domDoc.CreateElement("", "dwgc", "")
        x3.SetAttribute("mc", "", "建筑工程")
        x3.SetAttribute("zylb", "", "建筑")
        x3.SetAttribute("dispzylb", "", "17建筑")
        x4.AppendChild(x3)

        Dim xele As XmlElement
        xele = domDoc.CreateElement("", "fxgc", "")
        xele.SetAttribute("mc", "", "建筑工程")
        ' Attributes(0) is the mc attribute set just above, so its value becomes the literal text
        ' written here.
        xele.Attributes(0).InnerXml = "aaaaaa"
        x3.AppendChild(xele)

        xele = domDoc.CreateElement("", "cs", "")
        xele.SetAttribute("mc", "", "测试")
        x3.AppendChild(xele)


        domDoc.Save(filename)
    End Sub

    Private Sub GetDatas()
        If Not isFirst Then
            Exit Sub
        End If
        Dim GetDataClass1 As New GetDataClass
        ' All nine collections are passed in together; the mode value is passed along with them.
        GetDataClass1.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
        isFirst = False
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub XmlOutForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only the eight result collections are emptied; addfloorcol and isFirst are left as they
        ' were.
        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()
        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()
    End Sub

    Private Sub XmlOutForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PubJssClass.GetMode(mode)
        CheckListgcl.Items.Clear()
        If mode = 0 Then
            CheckListgcl.Items.Add("分部清单")
            CheckListgcl.Items.Add("分部清单包含定额")
            CheckListgcl.Items.Add("措施清单")
            CheckListgcl.Items.Add("措施清单包含定额")
        Else
            CheckListgcl.Items.Add("分部定额")
            CheckListgcl.Items.Add("措施定额")
        End If
        ' Reuses the select-all handler so every category starts checked; its sender and e
        ' arguments are not read.
        BtnAll_Click(Nothing, Nothing)
    End Sub

    Private Sub BtnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAll.Click
        If CheckListgcl.Items.Count = 0 Then Exit Sub
        For i As Integer = 0 To CheckListgcl.Items.Count - 1
            CheckListgcl.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub BtnNotAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNotAll.Click
        If CheckListgcl.Items.Count = 0 Then Exit Sub
        For i As Integer = 0 To CheckListgcl.Items.Count - 1
            CheckListgcl.SetItemChecked(i, False)
        Next
    End Sub

    Function GetFloorStr(ByVal str As String) As String
        ' -100 is the value that marks the foundation level (基础). Any other floor string is
        ' returned unchanged.
        If str = "-100" Then
            GetFloorStr = "基础"
        Else
            GetFloorStr = str
        End If
    End Function

    ''' <summary>
    ''' Counts the floors in a range. Equal bounds count as 1; for example, floors 3 to 5 give
    ''' |5-3+1| = 3.
    ''' </summary>
    Protected Function GetFloors(ByVal floorFrom As Integer, ByVal floorto As Integer) As Integer
        Dim res As Integer
        If floorFrom <> floorto Then
            ' When either bound is -100, the count runs from PaperClass.GetMinLay to floorto plus
            ' one extra level for the foundation. For example, with a minimum layer of 1 and
            ' floorto 3, the result is |3-1+2| = 4.
            If floorFrom = -100 Or floorto = -100 Then   '包括基础
                res = Math.Abs(floorto - PaperClass.GetMinLay + 2)
            Else
                res = Math.Abs(floorto - floorFrom + 1)
            End If
        Else
            res = 1
        End If
        Return res
    End Function


    ''' <summary>
    ''' Appends the rows that pass the filter to the caller's list without changing col, so rows
    ''' from several collections accumulate in order.
    ''' </summary>
    Sub AddCol(ByVal col As Microsoft.VisualBasic.Collection, ByVal nebn As Boolean, ByVal ZeroBn As Boolean, ByRef list As ArrayList)
        Dim rowData As DataResluts
        '--过滤0.0005以下数值去掉
        For Each rowData In col
            ' A row is skipped if it is negative while nebn is False, or if its magnitude is below
            ' 0.0005 while ZeroBn is False. For example, -0.0003 with nebn True and ZeroBn False
            ' is still dropped by the second test.
            If (rowData.result < 0 And Not nebn) Or (Math.Abs(rowData.result) < 0.0005 And Not ZeroBn) Then '小于0且不包含负数，等于0且不包含0的
                Continue For
            End If
            list.Add(rowData)
        Next

    End Sub

End Class
