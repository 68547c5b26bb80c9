' Fills the price-period dropdown from tb_JiChuShuJuPriceMonth and calls LoadGCLQDDE_auto for the
' tree's selected node whenever the period changes. GetSingleName builds the field singleName from
' the title of m_doc, so m_doc must be set first. It splits the title on underscores and matches
' two of its parts against code maps read from UnitPrjCoding.xml under SysPath. Two buttons each
' show or hide the second panel of a splitter.
Imports System.Xml
Imports AutoReport.SysEnumApi
Imports Autodesk.Revit.UI
Imports DevExpress.XtraTreeList.Columns
Imports ProjectXmlAndImge
Imports RevitLib
Imports SqlDbOperating

Partial Public Class ChaKanReportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 加载价格期间的下拉列表
    ''' </summary>
    Private Sub RefreshComboxDataSource()
        '下拉框数据源
        Dim selectValue As String = ""
        ' The current selection is saved before the list is cleared, so it can be restored after
        ' the reload.
        If cboPriceMonth.Properties.Items.Count <> 0 Then
            selectValue = cboPriceMonth.SelectedItem.ToString()

        End If
        cboPriceMonth.Properties.Items.Clear()
        Dim sltPriceMonths As String = "select PriceMonth from tb_JiChuShuJuPriceMonth"
        Dim dsPriceMonth As DataSet = Nothing
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.QueryInterfacePara(sltPriceMonths, dsPriceMonth, "tb_JiChuShuJuPriceMonth")
        If dsPriceMonth Is Nothing OrElse dsPriceMonth.Tables.Count = 0 OrElse dsPriceMonth.Tables(0).Rows.Count = 0 Then
            ' An empty item keeps the list non-empty, so SelectedIndex = 0 below always has an
            ' item to select.
            cboPriceMonth.Properties.Items.Add("")
        Else
            For Each dr As DataRow In dsPriceMonth.Tables(0).Rows
                cboPriceMonth.Properties.Items.Add(dr.ItemArray(0).ToString())
            Next
        End If
        ' The previous period is reselected if it still exists; otherwise the first entry is
        ' chosen.
        If cboPriceMonth.Properties.Items.Contains(selectValue) Then
            cboPriceMonth.SelectedIndex = cboPriceMonth.Properties.Items.IndexOf(selectValue)
        Else
            cboPriceMonth.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' 价格期间切换
    ''' </summary>
    Private Sub cboPriceMonth_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPriceMonth.SelectedIndexChanged
        '如果树名称不为空进行更新
        If Me.tvFBName_auto IsNot Nothing AndAlso Me.tvFBName_auto.Nodes.Count > 0 Then
            If (Me.tvFBName_auto.SelectedNode IsNot Nothing) Then

                LoadGCLQDDE_auto(Me.tvFBName_auto.SelectedNode, Me.tvFBName_auto)

            Else
                ' With no selected node, the first root node is selected and its data loaded.
                Me.tvFBName_auto.SelectedNode = Me.tvFBName_auto.Nodes(0)

                LoadGCLQDDE_auto(Me.tvFBName_auto.Nodes(0), Me.tvFBName_auto)
            End If
        End If
    End Sub

    Private Sub GetSingleName()
        Dim projectName As String = ""
        ' The title is cut before the last "std", e.g. "A_B_C_1_2std.rvt" gives "A_B_C_1_2".
        ' Because the test is > 0, an "std" at index 0 leaves the title whole.
        If m_doc.Title.LastIndexOf("std") > 0 Then
            projectName = m_doc.Title.Substring(0, m_doc.Title.LastIndexOf("std"))
        Else
            projectName = m_doc.Title
        End If
        Dim dicIndividualCoding As New Dictionary(Of String, String)
        Dim dicProfessional As New Dictionary(Of String, String)
        GetIndividualCoding(dicIndividualCoding, dicProfessional)
        singleName = GetIndividualName(projectName, dicIndividualCoding, dicProfessional)
    End Sub
    Private Sub GetIndividualCoding(ByRef dicIndividualCoding As Dictionary(Of String, String), ByRef dicProfessional As Dictionary(Of String, String))
        Dim xmlDoc As New XmlDocument
        Dim xmlPath As String = SysPath & "\ProjectXml\UnitPrjCoding.xml"
        dicIndividualCoding = New Dictionary(Of String, String)
        dicProfessional = New Dictionary(Of String, String)
        Try
            Dim docIndividualCodingXml As New docConfigLib()
            xmlDoc = docIndividualCodingXml.loadXml(xmlPath)
            ' The 单项工程编码 entries map FileNo to FileName, and the 专业分类 entries map BH to FileName.
            ' A duplicate key makes Add throw, and the empty Catch then leaves the dictionaries
            ' only partly filled.
            Dim xmlNodeList As XmlNode = xmlDoc.SelectSingleNode("单项工程编码")
            For Each xmlNode As XmlElement In xmlNodeList.ChildNodes
                dicIndividualCoding.Add(xmlNode.GetAttribute("FileNo"), xmlNode.GetAttribute("FileName"))
            Next
            xmlNodeList = xmlDoc.SelectSingleNode("专业分类")
            For Each xmlElement As XmlElement In xmlNodeList.ChildNodes
                dicProfessional.Add(xmlElement.GetAttribute("BH"), xmlElement.GetAttribute("FileName"))
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Function GetIndividualName(projectName As String, dicIndividualCoding As Dictionary(Of String, String), dicProfessional As Dictionary(Of String, String)) As String
        '获取项目名称 中的单项和专业编号 
        Dim projectNameArry = projectName.Replace("标准项目设置", "").Split("_")
        ' The name needs at least five underscore-separated parts; otherwise it is returned
        ' unchanged.
        If projectNameArry.Length < 5 Then
            Return projectName
        End If
        Dim specialityName As String = projectNameArry(2)
        ' Parts 3 and 4 must be numeric. Part 2 is matched by substring against the FileNo keys,
        ' and part 4 is matched numerically against the BH keys.
        If Not IsNumeric(projectNameArry(3)) OrElse Not IsNumeric(projectNameArry(4)) Then
            Return projectName
        End If
        Dim singleNo As Integer = projectNameArry(3)
        Dim profNo As Integer = projectNameArry(4)
        Dim singleName As String = ""
        For Each item As KeyValuePair(Of String, String) In dicIndividualCoding
            ' The first key in dictionary order that occurs in part 2 wins.
            If specialityName.Contains(item.Key) Then
                singleName = item.Value
                Exit For
            End If
        Next
        Dim specialName As String = ""
        For Each item As KeyValuePair(Of String, String) In dicProfessional
            ' CInt throws on a non-numeric BH key, and this function does not catch it.
            If profNo = CInt(item.Key) Then
                specialName = item.Value
                Exit For
            End If
        Next

        If singleName = "" AndAlso specialName = "" Then
            Return projectName
        End If
        ' For example, singleName "X", singleNo 3 and specialName "Y" give "X_3_Y", while only a
        ' special name gives "3_Y". A part of "03" is written as 3.
        Return (If(singleName = "", "", singleName & "_")) & singleNo & (If(specialName = "", "", "_" & specialName))
    End Function

    Private Sub btnCheckCharacter_Click(sender As Object, e As EventArgs) Handles btnCheckCharacter.Click
        ' This toggles the detail panel of the first splitter; the next handler does the same for
        ' the second.
        SplitContainer_fbfxgjmx.Panel2Collapsed = Not SplitContainer_fbfxgjmx.Panel2Collapsed
    End Sub

    Private Sub btnCSCharacter_Click(sender As Object, e As EventArgs) Handles btnCSCharacter.Click
        SplitContainer_csgjmx.Panel2Collapsed = Not SplitContainer_csgjmx.Panel2Collapsed
    End Sub

End Class
