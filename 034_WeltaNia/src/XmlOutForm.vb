' Exports the current project's quantity results to an XML pricing file whose name the user picks
' in a save dialog. The confirm button chooses one of two builders by mode. Each builder writes a
' GB2312 declaration, a gczjwj root whose attributes come from the project's bill and quota names,
' and dxgc and dwgc elements, then hands dwgc to an outside writer class. Before writing, GetDatas
' fills the form's result collections once per form session. The checked list entries and the
' negative and zero checkboxes then decide which collections AddCol filters into the flat list the
' writer receives.
Imports System.Xml
Imports System.Xml.XPath
Imports AZCommInit
Imports SqlDbOperating
Imports PeltaTia
Imports SqlDB
Imports ReportCommonLib
Imports NPOI.SS.UserModel
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.DataModel
Imports RaldaZa.Az3D.Base.DataModel.MergeCells
Imports NetExtension
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.Util
Imports EntityObject.Statistic
Imports RevitLib
''' <summary>
''' The form's collections are shared state: GetDatas fills them, and GetListByQd and GetListByde
''' read them. They are Public, so code outside the form can read or clear them too.
''' </summary>
Public Class XmlOutForm
    ''' <summary>
    ''' Set in the Load handler from the shared project document manager. Every name helper below
    ''' reads BillName or QuotaName from it, so they need Load to have run first.
    ''' </summary>
    Dim _projectInfo As Project3DInfo
    '0=分步清单  1=定额
    Private mode As Integer
    ''' <summary>
    ''' Refreshed from the project name on each confirm click, then used both as the gcmc attribute
    ''' and as the default file name.
    ''' </summary>
    Dim prjname As String
    ''' <summary>
    ''' GetDatas sets this to False only after a successful fetch, so later exports in the same form
    ''' session reuse the collections instead of fetching again. If the fetch throws, it stays True
    ''' and the next export retries.
    ''' </summary>
    Private isFirst As Boolean = True '初始化数据
    '分步清单统计
    Public qdkResultCol As New Collection
    Public DekResultCol As New Collection
    Public CsqdResultcol As New Collection
    Public CsdeResultCol As New Collection
    '手工部分
    Public sgqdkResultCol As New Collection
    Public sgDekResultCol As New Collection
    Public sgCsqdResultcol As New Collection
    Public sgCsdeResultCol As New Collection
    '手工和程序合计部分
    Public unionqdkResultCol As New Collection
    Public unionDekResultCol As New Collection
    Public unionCsqdResultcol As New Collection
    Public unionCsdeResultCol As New Collection
    '自定义表格合计部分
    Public zdyUnionqdkResultCol As New Collection
    Public zdyunionDekResultCol As New Collection
    Public zdyunionCsqdResultcol As New Collection
    Public zdyunionCsdeResultCol As New Collection
    ''' <summary>
    ''' Passed into GetDatas on every export; GetNotShowClassname fills a dictionary of this shape
    ''' with type names from the database.
    ''' </summary>
    Private m_dicNotShowResultClassname As New Dictionary(Of String, String)  '存储不显示的结果种类
    ''' <summary>
    ''' Same key-equals-value layout as the class-name filter; GetNotShowType produces entries of
    ''' this form.
    ''' </summary>
    Private m_dicNotShowReusltType As New Dictionary(Of String, String)
    ''' <summary>
    ''' The dialog comes first, so cancelling writes nothing. After it, mode 0 selects the
    ''' bill-pricing builder and any other value selects the quota-pricing builder.
    ''' </summary>
    Private Sub BtnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYes.Click
        prjname = GetPrjName()
        '保存文件位置选择窗口
        Dim mysavedialog As New SaveFileDialog
        mysavedialog.Filter = "文件类型(*.xml)|*.xml"
        mysavedialog.DefaultExt = "xml"

        mysavedialog.Title = "导出计价格式文件"
        mysavedialog.FileName = prjname
        If mysavedialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        Try
            If mode = 0 Then
                SaveFbCsQd(mysavedialog.FileName, m_dicNotShowResultClassname)
            Else
                '定额计价
                SaveFbCsQdByDejj(mysavedialog.FileName, m_dicNotShowResultClassname)
            End If
        Catch ex As Exception
            ' Any exception from either builder ends here as a message box, and the completion
            ' message below is skipped. The builders' Finally blocks have already closed the
            ' progress display.
            MsgBox(ex.Message, MsgBoxStyle.Information, "导出XML文件")
            Exit Sub
        End Try

        MsgBox("导出完成！", MsgBoxStyle.Information, "算量")
    End Sub

    Private Function GetPrjName() As String
        Return _projectInfo.Name
    End Function

    ''' <summary>
    ''' 导出计价格式文件（分步清单）
    ''' </summary>
    ''' <param name="filename"></param>
    Private Sub SaveFbCsQd(ByVal filename As String, dicNotShowResultClassname As Dictionary(Of String, String))
        ' The progress display is ended in Finally, so it closes whether building and saving
        ' succeed or throw.
        Dim pLoadingProgress As New LoadingProgressClass
        pLoadingProgress.StartProgress("正在导出数据")
        Try
            Dim qdxXmlDoc As New XmlDocument()
            '创建XML的声明部分
            Dim qdxXmlNode As XmlNode = qdxXmlDoc.CreateXmlDeclaration("1.0", "GB2312", "")
            ' XmlDocument.Save to a file path writes with the encoding named in this declaration,
            ' here GB2312.
            qdxXmlDoc.AppendChild(qdxXmlNode)
            '创建gczjwj节点
            Dim gczjwjxml As XmlElement = qdxXmlDoc.CreateElement("", "gczjwj", "") '工程总价文件节点
            gczjwjxml.SetAttribute("gcmc", prjname) '工程名称
            gczjwjxml.SetAttribute("ver", "1.0")
            gczjwjxml.SetAttribute("jjlx", "工程量清单计价")  '计价类型
            gczjwjxml.SetAttribute("CXZYLB", "7A4C561E71496B09") '增量调价和计日工不调价标记
            ' bzlb, dispzylb and gfyear are all derived from the project's quota and bill names by
            ' the helper functions further down.
            Dim billtype As String = GetSLLX() '算量类型
            gczjwjxml.SetAttribute("bzlb", billtype)
            gczjwjxml.SetAttribute("isfirstkzj", "false")
            Dim quota As String = GetFWJZZS()
            gczjwjxml.SetAttribute("dispzylb", quota) '预算定额(消耗量定额)
            gczjwjxml.SetAttribute("zylb", "建筑")
            Dim billyear As String = GetStandard()
            gczjwjxml.SetAttribute("gfyear", billyear)
            qdxXmlDoc.AppendChild(gczjwjxml)
            '创建dxgc节点
            Dim dxgcxml As XmlElement = qdxXmlDoc.CreateElement("", "dxgc", "") '单项工程节点
            ' This three-argument overload takes name, namespace URI and value, so mc is created
            ' with an empty namespace.
            dxgcxml.SetAttribute("mc", "", "单项工程")
            gczjwjxml.AppendChild(dxgcxml)

            '创建单位工程节点
            Dim dwgcxml As XmlElement = qdxXmlDoc.CreateElement("", "dwgc", "") '单位工程节点
            dwgcxml.SetAttribute("mc", "", "建筑工程")
            dwgcxml.SetAttribute("zylb", "", "建筑")  '专业类别
            Dim jzzs As String = GetJZZS()
            dwgcxml.SetAttribute("dispzylb", "", jzzs)
            dxgcxml.AppendChild(dwgcxml)
            '创建子项工程节点
            GetDatas(dicNotShowResultClassname)
            ' GetDatas must run before the list is built, because the collections AddCol reads are
            ' filled only there.
            Dim listtjxx As New ArrayList
            ' The two checkbox states become AddCol's keep-negative and keep-zero flags for the
            ' program collections.
            GetListByQd(CheckFs.Checked, CheckZero.Checked, listtjxx)
            '分步清单算量输出每个字符串的处理
            Dim fbXmlClass As New XmlFbCsQdDeClass
            ' The same list goes to init and then to AddNodes, which appends the generated nodes
            ' under dwgc. The two option controls are passed through unchanged.
            fbXmlClass.init(listtjxx)
            fbXmlClass.AddNodes(listtjxx, Nothing, dwgcxml, rbtnLater.Checked, chkChange.Checked)
            ' Any failure while writing is passed on to the caller; the export data is not
            ' kept for a retry.
            qdxXmlDoc.Save(filename) '保存文档

        Finally
            pLoadingProgress.EndProgress()
        End Try

    End Sub

    ''' <summary>
    ''' 得到分步清单是否包含负数和0的数
    ''' </summary>
    ''' <param name="nebn">包含负数的布尔值</param>
    ''' <param name="zerobn">包含0的布尔值</param>
    ''' <param name="list">数组</param>
    ''' <remarks></remarks>
    Private Sub GetListByQd(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByRef list As ArrayList)
        ' Nothing is added unless the list has exactly two entries. When the second entry is
        ' checked, the first is not examined. Manual and combined collections always keep
        ' negatives and obey only the zero setting. The list order is program bill, program quota,
        ' manual bill, manual quota, combined bill, combined quota.
        If CheckListgcl.Items.Count = 2 Then
            If CheckListgcl.GetItemChecked(1) Then '包含定额
                AddCol(qdkResultCol, nebn, zerobn, list)
                AddCol(DekResultCol, nebn, zerobn, list) '关联定额集合增加
                AddCol(sgqdkResultCol, True, zerobn, list) '手工清单集合增加
                AddCol(sgDekResultCol, True, zerobn, list) '手工定额集合增加
                AddCol(unionqdkResultCol, True, zerobn, list) '程序合计清单集合增加
                AddCol(unionDekResultCol, True, zerobn, list) '程序合计定额集合增加
            ElseIf CheckListgcl.GetItemChecked(0) Then
                AddCol(qdkResultCol, nebn, zerobn, list)
                AddCol(sgqdkResultCol, True, zerobn, list) '手工清单集合增加
                AddCol(unionqdkResultCol, True, zerobn, list) '程序合计清单集合增加
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the same document skeleton as SaveFbCsQd except for the jjlx pricing-type value. The
    ''' list is built by GetListByde and written by DejjXmlOutClass.
    ''' </summary>
    Private Sub SaveFbCsQdByDejj(ByVal filename As String, dicNotShowResultClassname As Dictionary(Of String, String))
        Dim pLoadingProgress As New LoadingProgressClass
        pLoadingProgress.StartProgress("正在导出数据")
        Try
            Dim qdxXmlDoc As New XmlDocument()
            '创建XML的声明部分
            Dim qdxXmlNode As XmlNode = qdxXmlDoc.CreateXmlDeclaration("1.0", "GB2312", "")
            qdxXmlDoc.AppendChild(qdxXmlNode)
            '创建gczjwj节点
            Dim gczjwjxml As XmlElement = qdxXmlDoc.CreateElement("", "gczjwj", "") '工程总价文件节点
            gczjwjxml.SetAttribute("gcmc", prjname) '工程名称
            gczjwjxml.SetAttribute("ver", "1.0")
            gczjwjxml.SetAttribute("jjlx", "工程量定额计价")  '计价类型
            gczjwjxml.SetAttribute("CXZYLB", "7A4C561E71496B09") '增量调价和计日工不调价标记
            Dim billtype As String = GetSLLX() '算量类型
            gczjwjxml.SetAttribute("bzlb", billtype)
            gczjwjxml.SetAttribute("isfirstkzj", "false")
            Dim quota As String = GetFWJZZS()
            gczjwjxml.SetAttribute("dispzylb", quota) '预算定额(消耗量定额)
            gczjwjxml.SetAttribute("zylb", "建筑")
            Dim billyear As String = GetStandard()
            gczjwjxml.SetAttribute("gfyear", billyear)
            qdxXmlDoc.AppendChild(gczjwjxml)
            '创建dxgc节点
            Dim dxgcxml As XmlElement = qdxXmlDoc.CreateElement("", "dxgc", "") '单项工程节点
            dxgcxml.SetAttribute("mc", "", "单项工程")
            gczjwjxml.AppendChild(dxgcxml)

            '创建单位工程节点
            Dim dwgcxml As XmlElement = qdxXmlDoc.CreateElement("", "dwgc", "") '单位工程节点
            dwgcxml.SetAttribute("mc", "", "建筑工程")
            dwgcxml.SetAttribute("zylb", "", "建筑")  '专业类别
            Dim jzzs As String = GetJZZS()
            dwgcxml.SetAttribute("dispzylb", "", jzzs)
            dxgcxml.AppendChild(dwgcxml)
            '创建子项工程节点
            Dim listtjxx As New ArrayList
            ' Same ordering need as the bill export: the collections must be filled before
            ' GetListByde reads them.
            GetDatas(dicNotShowResultClassname)
            GetListByde(CheckFs.Checked, CheckZero.Checked, listtjxx)
            '定额计价算量输出每个字符串的处理
            Dim fbXmlClass As New DejjXmlOutClass
            fbXmlClass.init(listtjxx)
            fbXmlClass.AddNodes(listtjxx, Nothing, dwgcxml, rbtnLater.Checked, chkChange.Checked)
            qdxXmlDoc.Save(filename) '保存文档

        Finally
            pLoadingProgress.EndProgress()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the gfyear attribute from the bill name. Example: for a 国标 name whose first bracket
    ''' holds 2013, the inner text is numeric, so the result is 13 followed by 清单.
    ''' </summary>
    Private Function GetStandard() As String
        Dim bName As String
        bName = _projectInfo.BillName
        Dim y As String
        Dim billyear As String = ""
        '将中文括号全部替换成英文括号
        bName = bName.Replace("（", "(")
        ' Full-width brackets are normalised first so every IndexOf below only needs to look for
        ' the ASCII bracket.
        bName = bName.Replace("）", ")")
        ' A blank name skips all parsing and returns an empty string.
        If Not String.IsNullOrWhiteSpace(bName) Then
            If bName.Contains("国标") Then
                ' Takes the text between the first opening and the first closing bracket. The name
                ' must contain both, in that order, or Substring throws.
                y = bName.Substring(bName.IndexOf("(") + 1, bName.IndexOf(")") - bName.IndexOf("(") - 1)
                If IsNumeric(y) Then
                    ' Drops the first two characters, so 2013 becomes 13.
                    billyear = y.Substring(2) & "清单"
                Else
                    ' 内蒙的青单类似：（国标）内蒙古定额标准17-国标 取000内蒙古1719清单 ,国标
                    '临时处理
                    Dim qianzhui As String = ""
                    Dim houzhui As String = ""
                    ' Splits the bracket text into its non-digit and digit characters, each kept
                    ' in order. Example: ab2017 gives prefix ab and digits 2017, trimmed below to
                    ' 17, so the result is ab17 plus 清单.
                    For indexxx = 0 To y.ToCharArray.Length - 1
                        If IsNumeric(y(indexxx)) Then
                            houzhui = houzhui & y(indexxx)
                        Else
                            qianzhui = qianzhui & y(indexxx)
                        End If
                    Next
                    ' Math.Min keeps Substring in range when fewer than two digits were found,
                    ' which leaves an empty suffix.
                    houzhui = houzhui.Substring(Math.Min(2, houzhui.Length))
                    billyear = qianzhui & houzhui & "清单"

                End If
            Else
                Dim sFefzType As String = "" '分部分项
                If bName.Contains("(") Then
                    ' Takes everything up to two characters before the first bracket, so at least
                    ' two characters must precede it. Example: ABCD(2014) gives AB.
                    sFefzType = bName.Substring(0, bName.IndexOf("(") - 2)
                Else
                    ' Without brackets, the two three-character province names are matched by
                    ' name. Any other name uses its first two characters, so it must be at least
                    ' two long.
                    If bName.Contains("黑龙江") Then
                        sFefzType = "黑龙江"
                    ElseIf bName.Contains("内蒙古") Then
                        sFefzType = "内蒙古"
                    Else
                        sFefzType = bName.Substring(0, 2)
                    End If
                End If
                Dim dbfzType As String = "" '定部分
                If bName.Contains("(") Then
                    Dim qtstr As String = bName.Substring(bName.IndexOf("(") + 1, bName.IndexOf(")") - bName.IndexOf("(") - 1)
                    ' Drops the first two characters of the bracket text, so ABCD(2014) yields AB,
                    ' 14 and 清单 joined: AB14清单.
                    dbfzType = qtstr.Substring(2)
                End If
                billyear = sFefzType & dbfzType & "清单"
            End If
        End If
        Return billyear
    End Function

    ''' <summary>
    ''' Builds the root dispzylb value from province prefix, shortened standard and a fixed suffix.
    ''' Example: QuotaName ABxx(2015) gives AB, then 15 from the last bracket pair, so AB15房屋建筑与装饰.
    ''' A blank name gives just the suffix.
    ''' </summary>
    Private Function GetFWJZZS() As String
        Dim prjName As String = _projectInfo.QuotaName
        '将中文括号全部替换成英文括号
        prjName = prjName.Replace("（", "(")
        prjName = prjName.Replace("）", ")")
        Dim fwY As String = ""
        Dim fwN As String = ""
        If Not String.IsNullOrWhiteSpace(prjName) Then
            '省份
            If prjName.Contains("黑龙江") OrElse prjName.Contains("内蒙古") Then
                ' The two listed provinces have three-character names, so three characters are
                ' taken; every other name is cut to two.
                fwY = prjName.Substring(0, 3)
            Else
                fwY = prjName.Substring(0, 2)
            End If
            '定额标准
            If prjName.Contains("(") Then
                ' Uses the last bracket pair, unlike GetStandard, so only the final parenthesised
                ' part counts.
                Dim m As String = prjName.Substring(prjName.LastIndexOf("(") + 1, prjName.LastIndexOf(")") - prjName.LastIndexOf("(") - 1)
                fwN = m.Substring(2)
            End If
        End If
        Return fwY & fwN & "房屋建筑与装饰"
    End Function

    ''' <summary>
    ''' Same standard extraction as GetFWJZZS, but without the province prefix; the result feeds the
    ''' dwgc dispzylb attribute.
    ''' </summary>
    Private Function GetJZZS() As String
        Dim prjName As String = _projectInfo.QuotaName
        '将中文括号全部替换成英文括号
        prjName = prjName.Replace("（", "(")
        prjName = prjName.Replace("）", ")")
        Dim fwN As String = ""
        If Not String.IsNullOrWhiteSpace(prjName) Then
            '定额标准
            If prjName.Contains("(") Then
                Dim m As String = prjName.Substring(prjName.LastIndexOf("(") + 1, prjName.LastIndexOf(")") - prjName.LastIndexOf("(") - 1)
                fwN = m.Substring(2)
            End If
        End If
        Return fwN & "房屋建筑与装饰"
    End Function

    ''' <summary>
    ''' Any quota name containing 概算 yields 概算; every other name yields 预算.
    ''' </summary>
    Private Function GetSLLX() As String
        '获取定额类型
        Dim _type As String = _projectInfo.QuotaName
        If _type.Contains("概算") Then
            Return "概算"
        Else
            Return "预算"
        End If
    End Function

    ''' <summary>
    ''' 得到定额是否包含负数和0的数
    ''' </summary>
    ''' <param name="nebn">包含负数的布尔值</param>
    ''' <param name="zerobn">包含0的布尔值</param>
    ''' <param name="list">数组</param>
    ''' <remarks></remarks>
    Private Sub GetListByde(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByRef list As ArrayList)
        ' Also requires exactly two list entries, otherwise the list stays empty. Unlike the bill
        ' variant, each entry is tested on its own, so checking both adds the quota collections
        ' and then the measure quota collections.
        If CheckListgcl.Items.Count = 2 Then
            If CheckListgcl.GetItemChecked(0) Then
                AddCol(DekResultCol, nebn, zerobn, list)
                AddCol(sgDekResultCol, True, zerobn, list) '手工定额集合增加
                AddCol(unionDekResultCol, True, zerobn, list) '程序合计定额集合增加
            End If
            If CheckListgcl.GetItemChecked(1) Then
                AddCol(CsdeResultCol, nebn, zerobn, list)
                ' The manual and combined measure quota collections are added with both flags
                ' True, so their negative and zero results are kept whatever the checkboxes say.
                AddCol(sgCsdeResultCol, True, True, list)
                AddCol(unionCsdeResultCol, True, True, list)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes a fixed document with literal attribute values and a UTF-8 declaration, independent
    ''' of project data and the result collections. It adds one fxgc and one cs element under dwgc.
    ''' </summary>
    Private Sub CeShi(ByVal filename As String)
        '创建XML文件
        Dim qdxXmlDoc As New XmlDocument()
        '创建XML的声明部分
        Dim qdxXmlNode As XmlNode = qdxXmlDoc.CreateXmlDeclaration("1.0", "utf-8", "")
        qdxXmlDoc.AppendChild(qdxXmlNode)
        '创建gczjwj节点
        Dim gczjwjxml As XmlElement = qdxXmlDoc.CreateElement("", "gczjwj", "") '工程总价文件节点
        gczjwjxml.SetAttribute("gcmc", "工程名称")
        gczjwjxml.SetAttribute("ver", "1.0")
        gczjwjxml.SetAttribute("jjlx", "工程量清单计价")
        gczjwjxml.SetAttribute("bzlb", "预算")
        gczjwjxml.SetAttribute("isfirstkzj", "false")
        gczjwjxml.SetAttribute("dispzylb", "05建筑")
        gczjwjxml.SetAttribute("zylb", "建筑")
        qdxXmlDoc.AppendChild(gczjwjxml)

        '创建dxgc节点
        Dim dxgcxml As XmlElement = qdxXmlDoc.CreateElement("", "dxgc", "") '单项工程节点
        dxgcxml.SetAttribute("mc", "", "单项工程")
        gczjwjxml.AppendChild(dxgcxml)

        '创建单位工程节点
        Dim dwgcxml As XmlElement = qdxXmlDoc.CreateElement("", "dwgc", "") '单位工程节点
        dwgcxml.SetAttribute("mc", "", "建筑工程")
        dwgcxml.SetAttribute("zylb", "", "建筑")
        dwgcxml.SetAttribute("dispzylb", "", "05建筑")
        dxgcxml.AppendChild(dwgcxml)
        '创建子项工程节点
        Dim xmdxml As XmlElement = qdxXmlDoc.CreateElement("", "fxgc", "")
        xmdxml.SetAttribute("mc", "", "建筑工程")
        ' Attributes(0) is the mc attribute set on the line above, so this overwrites its value
        ' with the literal text.
        xmdxml.Attributes(0).InnerXml = "aaaaaa"
        dwgcxml.AppendChild(xmdxml)

        xmdxml = qdxXmlDoc.CreateElement("", "cs", "")
        xmdxml.SetAttribute("mc", "", "测试")
        dwgcxml.AppendChild(xmdxml)
        qdxXmlDoc.Save(filename)

    End Sub
    '获取所有图元
    Private Sub GetDatas(dicNotShowResultClassname As Dictionary(Of String, String))
        '防止重复获取
        If isFirst = True Then
            ' Both helper objects are built from the same shared project document manager and XML
            ' config held by CommInit.
            Dim azgetdata As AZGetDataClass = New AZGetDataClass(AZCommInit.CommInit.ProjectDocment3DManager, CommInit.AzXmlConfig3D)
            '加载预处理后的数据集合
            Dim AutoQdkresults As Dictionary(Of String, List(Of DataResluts)) = New Dictionary(Of String, List(Of DataResluts))
            Dim AutoDekresults As Dictionary(Of String, List(Of DataResluts)) = New Dictionary(Of String, List(Of DataResluts))
            Dim dAZAutoQDDEApplication As AZAutoQDDEApplication = New AZAutoQDDEApplication(CommInit.ProjectDocment3DManager, CommInit.AzXmlConfig3D)
            ' Its two dictionaries are created fresh on each first call, and this call runs before
            ' the result fetch below.
            dAZAutoQDDEApplication.ApplyQDDEByZdyResult(AutoQdkresults, AutoDekresults)
            ' Passes mode, the class-name filter and all twelve form collections, in the order
            ' bill, quota, measure bill, measure quota for the program, manual and combined
            ' groups. These are the collections GetListByQd and GetListByde later read.
            azgetdata.GetDataResluts_AutoQDDE(mode, dicNotShowResultClassname, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, unionqdkResultCol, unionDekResultCol, unionCsqdResultcol, unionCsdeResultCol)
            isFirst = False
        End If
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears the program and manual collections when the form closes; the four combined
    ''' collections are not cleared here.
    ''' </summary>
    Private Sub XmlOutForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()
        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()

    End Sub

    ''' <summary>
    ''' Loads project info first, because every name helper reads it. The two entries are added only
    ''' when mode is 0: index 0 is bill only and index 1 is bill with quota, matching the indices
    ''' GetListByQd tests. BtnAll_Click then checks every entry, so the with-quota branch is the
    ''' default.
    ''' </summary>
    Private Sub XmlOutForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _projectInfo = CommInit.ProjectDocment3DManager.ProjectInfo
        CheckListgcl.Items.Clear()

        If mode = 0 Then
            CheckListgcl.Items.Add("分部清单")
            CheckListgcl.Items.Add("分部清单包含定额")

        End If

        '全选-默认设备

        BtnAll_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Clears the dictionary, then joins component types with id above 16 to their classes. Each
    ''' distinct non-blank typename is stored as both key and value. A failed query, a missing table
    ''' or zero rows return early and leave the dictionary empty.
    ''' </summary>
    Private Sub GetNotShowClassname(ByRef dicNotShowResultClassname As Dictionary(Of String, String))
        dicNotShowResultClassname.Clear()
        Dim strSql As String = "select a.id,a.cpttype,b.typename from pub_cpt_type as a,pub_cpt_class as b  where a.id>16 and a.id=b.pid"
        Dim result As DataSet = Nothing
        ' Cleared so no parameters left on the shared g_db object from an earlier query are sent
        ' with this one, which uses none.
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, result, "") = False Then
            Return
        End If
        If result Is Nothing OrElse result.Tables.Count = 0 OrElse result.Tables(0).Rows.Count = 0 Then
            Return
        End If
        For Each row As DataRow In result.Tables(0).Rows
            If IsDBNull(row("typename")) OrElse String.IsNullOrWhiteSpace(row("typename").ToString) Then
                Continue For
            End If
            ' ContainsKey skips names the join returns more than once; adding a duplicate would
            ' make Add throw.
            If Not dicNotShowResultClassname.ContainsKey(row("typename").ToString) Then
                dicNotShowResultClassname.Add(row("typename").ToString, row("typename").ToString)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same pattern as GetNotShowClassname, but it reads cpttype directly from the type table with
    ''' the same id filter and no join.
    ''' </summary>
    Private Sub GetNotShowType(ByRef dicNotShowResultType As Dictionary(Of String, String))
        dicNotShowResultType.Clear()
        Dim strSql As String = "select id,cpttype from pub_cpt_type where id>16"
        Dim result As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, result, "") = False Then
            Return
        End If
        If result Is Nothing OrElse result.Tables.Count = 0 OrElse result.Tables(0).Rows.Count = 0 Then
            Return
        End If
        For Each row As DataRow In result.Tables(0).Rows
            If IsDBNull(row("cpttype")) OrElse String.IsNullOrWhiteSpace(row("cpttype").ToString) Then
                Continue For
            End If
            If Not dicNotShowResultType.ContainsKey(row("cpttype").ToString) Then
                dicNotShowResultType.Add(row("cpttype").ToString, row("cpttype").ToString)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns at once on an empty list and otherwise checks every entry. Load also calls it with
    ''' Nothing arguments, which it never reads.
    ''' </summary>
    Private Sub BtnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAll.Click
        If Me.CheckListgcl.Items.Count = 0 Then
            Return
        End If
        For i = 0 To Me.CheckListgcl.Items.Count - 1
            CheckListgcl.SetItemChecked(i, True)
        Next

    End Sub

    ''' <summary>
    ''' Unchecks every entry; after that, neither list builder adds anything on export.
    ''' </summary>
    Private Sub BtnNotAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNotAll.Click
        If Me.CheckListgcl.Items.Count = 0 Then
            Return
        End If
        For i = 0 To Me.CheckListgcl.Items.Count - 1
            CheckListgcl.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Maps the floor code -100 to 基础 and returns any other text unchanged.
    ''' </summary>
    Public Function GetFloorStr(ByVal str As String) As String
        If str = "-100" Then
            GetFloorStr = "基础"
        Else
            GetFloorStr = str
        End If
    End Function

    '程序 单位算量单内容
    Protected Function GetFloors(ByVal floorFrom As Integer, ByVal floorto As Integer) As Integer
        ' Counts the floors in a range; equal ends give 1. Example: 2 to 5 gives |5-2+1| = 4, but
        ' 5 to 2 gives |2-5+1| = 2, so argument order matters.
        If floorFrom = floorto Then
            GetFloors = 1
        Else
            If floorFrom = -100 Or floorto = -100 Then
                ' When either end is -100, the lowest layer reported for the current Revit
                ' document replaces floorFrom. Example: floorto 3 with a minimum of -2 gives
                ' |3-(-2)+2| = 7.
                GetFloors = Math.Abs(floorto - RevitFloorClass.GetMinLay(PubModule.m_doc) + 2)
            Else
                GetFloors = Math.Abs(floorto - floorFrom + 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Appends items of col to list in collection order. Negatives are skipped unless nebn is True,
    ''' and near-zero values unless ZeroBn is True. Every item must be a DataResluts or the cast
    ''' throws. Example: results 5, -2 and 0.0003 with both flags False keep only 5; with nebn True,
    ''' -2 is kept too.
    ''' </summary>
    Public Sub AddCol(ByVal col As Collection, ByVal nebn As Boolean, ByVal ZeroBn As Boolean, ByRef list As ArrayList)
        Dim y As DataResluts
        For Each sol In col  '添加分部清单算量内容
            '分部清单计算输出排除掉不包含负数的情况和结果为0的情况
            y = CType(sol, DataResluts)
            '基数去除掉0和负数
            If (y.result < 0 And Not nebn) Or (Math.Abs(y.result) < 0.0005 And Not ZeroBn) Then
            Else
                ' Reached only when neither exclusion applies. A magnitude below 0.0005 counts as
                ' zero, so -0.0003 is dropped when zeros are excluded even if negatives are
                ' allowed.
                list.Add(y)
            End If
        Next
    End Sub

End Class
