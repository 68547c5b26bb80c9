' Builds the rebar value grid from an XML layout merged with values saved in the database, and
' styles the form's six banded grid views when it loads. The XML file sets the rows, one per
' Params element, and the grade column that each Param value fills. The ins_cpt_item_rebar_lab
' table supplies saved values, matched on Classify and Caption. When that table comes back empty,
' loadLab first writes the XML defaults into it and then shows them. LabDefalutCol keeps each
' cell's XML default, and the bound table reports edits through DataTableColumnChanging.
Imports ProjectXmlAndImge
Imports System.Xml
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
Imports RebarEngine
Imports SqlDbOperating
Imports BaseControlLib
Imports SqlDB

Partial Public Class AnchorSettingForm
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Applies the shared banded-grid appearance to each of the six grids; loading data is left to
    ''' loadLab.
    ''' </summary>
    Private Sub NewJbmgszDlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ControlHelper.AppearanceSetting.SetBandedGridViewAppearance(BandedGridLab)
        ControlHelper.AppearanceSetting.SetBandedGridViewAppearance(BandedGridViewLabe)
        ControlHelper.AppearanceSetting.SetBandedGridViewAppearance(BandedGridViewLa)
        ControlHelper.AppearanceSetting.SetBandedGridViewAppearance(BandedGridViewLae)
        ControlHelper.AppearanceSetting.SetBandedGridViewAppearance(BandedGridViewLl)
        ControlHelper.AppearanceSetting.SetBandedGridViewAppearance(BandedGridViewLLE)
    End Sub

    ''' <summary>
    ''' On any failure it shows the exception text and returns Nothing, which loadLab treats
    ''' differently from an empty table.
    ''' </summary>
    Private Function selectStellTableLab() As DataTable
        Try
            Dim sqlstr As String
            sqlstr = "select id,name,caption,value from ins_cpt_item_rebar_lab"
            Dim dst As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sqlstr, dst, "查询出错！")
            Return dst.Tables(0)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return Nothing
    End Function

    Public Sub loadLab()

        ' Recreated on each load, so defaults from an earlier call do not carry over.
        LabDefalutCol = New Collection
        Dim dt As New DataTable
        ' Values are stored under the XML Caption, so captions must equal these column names; a
        ' caption with no column throws and stops the load at that point.
        dt.Columns.Add("钢筋种类", GetType(String))
        dt.Columns.Add("C20", GetType(String))
        dt.Columns.Add("C25", GetType(String))
        dt.Columns.Add("C30", GetType(String))
        dt.Columns.Add("C35", GetType(String))
        dt.Columns.Add("C40", GetType(String))
        dt.Columns.Add("C45", GetType(String))
        dt.Columns.Add("C50", GetType(String))
        dt.Columns.Add("C55", GetType(String))
        dt.Columns.Add("≥C60", GetType(String))
        dt.Columns.Add("Classify", GetType(String))
        Try
            Dim selectDt As DataTable = selectStellTableLab()
            Dim mark As Boolean = False
            ' A failed query returns Nothing. Nothing is inserted then, and the XML defaults are
            ' only shown.
            If selectDt IsNot Nothing AndAlso selectDt.Rows.Count = 0 Then
                mark = True
            End If
            If docConfig Is Nothing Then
                docConfig = New docConfigLib
            End If

            Dim filePath As String = CalDoc.SysPath & "\GjConfig\基本锚固长度lab表格.xml"
            Dim xd As XmlDocument = docConfig.loadXml(filePath)
            ' Without the layout file nothing is bound and no change handler is attached.
            If xd Is Nothing Then
                Return
            End If
            Dim xn As XmlElement = xd.DocumentElement
            Dim xnl As XmlNodeList = xd.GetElementsByTagName("root")
            If xnl IsNot Nothing Then
                If xnl.Count > 0 Then
                    labRemak.Text = ExpressValueUtility.StringWrap(CType(xnl.Item(0), XmlElement).GetAttribute("Describe"))            '说明
                End If
            End If

            ' Each Params element under a criterion becomes one grid row, and its Param children
            ' fill that row's grade columns.
            Dim xmlLab As XmlNodeList = xn.GetElementsByTagName("criterion")
            Dim row As Integer = 2
            For i As Integer = 0 To xmlLab.Count - 1
                Dim xeLab As XmlElement = xmlLab.Item(i)
                Dim xmlParams As XmlNodeList = xeLab.GetElementsByTagName("Params")
                For j As Integer = 0 To xmlParams.Count - 1
                    Dim xeParam As XmlElement = xmlParams.Item(j)
                    Dim xmlParam As XmlNodeList = xeParam.GetElementsByTagName("Param")
                    '-------------------用于基本锚固长度---------
                    Dim labContent As String = xeParam.GetAttribute("Name")


                    Dim r As DataRow = dt.NewRow
                    r(0) = labContent
                    r("Classify") = xeParam.GetAttribute("Classify")
                    For K As Integer = 0 To xmlParam.Count - 1
                        Dim xeParamSon As XmlElement = xmlParam.Item(K)
                        Dim value As String = Nothing
                        If mark Then
                            ' Seeding writes one database row per XML Param, and the grid shows
                            ' the XML default.
                            SqlRebarData.insertStelabSql(xeParam.GetAttribute("Classify"), xeParamSon.GetAttribute("Caption"), xeParamSon.GetAttribute("default"))
                            value = xeParamSon.GetAttribute("default")
                        Else
                            ' For Classify A and Caption C30, this builds the filter name = 'A'
                            ' and caption='C30'.
                            Dim where As String = "name = '" + xeParam.GetAttribute("Classify") + "' and caption='" + xeParamSon.GetAttribute("Caption") + "'"
                            Dim rows() As DataRow = If(selectDt Is Nothing, New DataRow() {}, selectDt.Select(where))
                            ' A value is taken only from a single match; zero or several matches
                            ' fall back to the XML default.
                            If rows.Length = 1 Then
                                value = CStr(rows(0)("value"))
                            End If
                            If value Is Nothing Then
                                value = xeParamSon.GetAttribute("default")
                            End If

                        End If
                        If xeParamSon.GetAttribute("default").Equals(value) And "".Equals(value) Or Not "-".Equals(value) Then
                            value = value
                        End If
                        ' Keyed by row Name plus Caption; the check keeps the first default for a
                        ' repeated key, because Collection.Add would throw on a duplicate key.
                        If Not LabDefalutCol.Contains(xeParam.GetAttribute("Name") & xeParamSon.GetAttribute("Caption")) Then
                            LabDefalutCol.Add(xeParamSon.GetAttribute("default"), xeParam.GetAttribute("Name") & xeParamSon.GetAttribute("Caption"))

                        End If

                        r(xeParamSon.GetAttribute("Caption")) = value                  '数值
                    Next
                    ' Rows are added one at a time, so rows added before an exception stay in the
                    ' table.
                    dt.Rows.Add(r)


                    row += 1
                Next
            Next


        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "提示")
        End Try


        ' Binding also happens after a caught exception, so a partly filled table can be shown.
        GridControlLab.DataSource = dt
        ' The handler is attached to the table created by this call, so each load wires up its own
        ' table.
        AddHandler dt.ColumnChanging, AddressOf DataTableColumnChanging
    End Sub


    ''' <summary>
    ''' Reads the labe table the same way, with the classify column added; on failure it shows a
    ''' message and returns Nothing.
    ''' </summary>
    Private Function selectStellLabe() As DataTable
        Try
            Dim sqlstr As String
            sqlstr = "select id,name,caption,value,classify from ins_cpt_item_rebar_labe"
            Dim dst As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sqlstr, dst, "查询出错！")
            Return dst.Tables(0)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return Nothing
    End Function


End Class
