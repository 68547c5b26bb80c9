' Fills the anchorage and lap-length grids on this control by merging a per-table template with
' values stored in the database. The first four loaders read the template from an XML file under
' SysPath\GjConfig, and loadJbmgsz reads it from the object model returned by XmlRebarData. Each
' loader first reads its database table through a select helper. An empty result makes it write
' every template default to the database; otherwise each cell takes the single matching stored
' value or falls back to the template default. Every default is also recorded once in a keyed
' per-table collection. The finished DataTable is bound to its grid with DataTableColumnChanging
' attached, and all loaders share docConfig and overwrite the labRemak label.
Imports DevExpress.XtraEditors
Imports ProjectXmlAndImge
Imports System.Xml
Imports RebarEngine
Imports RebarEngine.Data
Imports DevExpress.XtraEditors.Repository
Imports SqlDbOperating

Partial Public Class AnchorSettingForm
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds the labE grid with one row per Params element. The bar type comes from the criterion
    ''' Name and the seismic grade from the Params Name. Each Param value goes into the column named
    ''' by its Caption, C20 through ≥C60.
    ''' </summary>
    Public Sub loadLabE()
        ' Columns 0, 1, 11 and 12 are written by index below, so adding a column before nameValue
        ' would shift those writes onto the wrong fields.
        Dim dt As New DataTable
        dt.Columns.Add("钢筋种类", GetType(String))
        dt.Columns.Add("抗震等级", GetType(String))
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
        dt.Columns.Add("nameValue", GetType(String))

        Try

            '查询数据库空值以及添加

            Dim dbTable As DataTable = selectStellLabe()
            Dim insertFlag As Boolean = False
            ' An empty table means first use. Every template default is then inserted and shown as
            ' is. Once any row exists, nothing more is inserted, and template entries with no row
            ' use their default through the lookup below. A failed query (Nothing) inserts nothing
            ' and shows the defaults.
            If dbTable IsNot Nothing AndAlso dbTable.Rows.Count = 0 Then
                insertFlag = True
            End If

            ' docConfig is shared by the loaders and is created by whichever one runs first.
            If docConfig Is Nothing Then docConfig = New docConfigLib

            Dim path As String = PubModule.CalDoc.SysPath + "\GjConfig\锚固设置labe表格.xml"
            Dim doc As XmlDocument = Me.docConfig.loadXml(path)
            ' A missing template returns before the grid is bound, so the grid keeps its previous
            ' data source and no handler is attached.
            If doc Is Nothing Then
                Return
            End If
            Dim root As XmlNodeList = doc.GetElementsByTagName("root")
            If root IsNot Nothing Then
                If root.Count > 0 Then
                    Dim rootNode As XmlElement = root.Item(0)
                    ' Every loader writes this same label, so it shows the Describe text of
                    ' whichever table was loaded last.
                    labRemak.Text = ExpressValueUtility.StringWrap(rootNode.GetAttribute("Describe"))
                End If
            End If
            Dim docRoot As XmlElement = doc.DocumentElement

            ' GetElementsByTagName searches all descendants, not just direct children, so
            ' criterion, Params and Param elements are found at any depth.
            Dim details As XmlNodeList = docRoot.GetElementsByTagName("criterion")
            Dim intNo As Integer = 2
            For index = 0 To details.Count - 1
                Dim rebarList As XmlElement = details.Item(index)
                ' Each Params element becomes one grid row, and its Param children fill that row's
                ' cells.
                Dim lapParamList As XmlNodeList = rebarList.GetElementsByTagName("Params")
                For ipms = 0 To lapParamList.Count - 1
                    Dim drbar As DataRow = dt.NewRow()

                    drbar(0) = rebarList.GetAttribute("Name")
                    ' Only the first ';'-separated part of level is kept, so "1;2" gives "1"; a
                    ' missing level attribute gives an empty string.
                    drbar(12) = rebarList.GetAttribute("level").Split(";").ToList()(0)

                    Dim lapParam As XmlElement = lapParamList.Item(ipms)
                    drbar(1) = lapParam.GetAttribute("Name")
                    drbar(11) = lapParam.GetAttribute("Classify")


                    Dim paramList As XmlNodeList = lapParam.GetElementsByTagName("Param")
                    For jj = 0 To paramList.Count - 1
                        Dim lapMsg As XmlElement = paramList.Item(jj)
                        '定义值
                        Dim value As String = Nothing
                        ' In insert mode each Param is written as it is read. If an exception
                        ' stops the loop partway, the table is no longer empty on the next load,
                        ' so the remaining entries then take their defaults through the lookup.
                        If insertFlag Then
                            '插入数据库
                            SqlRebarData.insertStellLabeSql(lapMsg.GetAttribute("Name"), lapMsg.GetAttribute("Caption"), lapMsg.GetAttribute("default"), lapParam.GetAttribute("Classify"))
                            value = lapMsg.GetAttribute("default")
                        Else
                            ' The filter is plain DataTable.Select text: Classify is compared
                            ' unquoted and the name is placed inside single quotes. A template
                            ' Name containing a quote makes Select throw, which ends the load
                            ' through the Catch below.
                            Dim selectStr As String = "Classify=" & lapParam.GetAttribute("Classify") & " and name = '" & lapMsg.GetAttribute("Name") & "'"
                            Dim selectRow As DataRow() = If(dbTable Is Nothing, New DataRow() {}, dbTable.Select(selectStr))
                            ' A stored value is taken only when exactly one row matches. No match,
                            ' or several matches, both fall back to the template default.
                            If selectRow.Length = 1 Then
                                value = selectRow(0)("value")
                            End If

                            If value Is Nothing Then
                                value = lapMsg.GetAttribute("default")
                            End If
                        End If
                        If lapMsg.GetAttribute("default").Equals(value) And "".Equals(value) Or Not "-".Equals(value) Then
                            value = value
                        End If
                        ' Caption must equal one of the C20…≥C60 column names. An unknown caption
                        ' makes the DataRow indexer throw, and the Catch stops the load.
                        drbar(lapMsg.GetAttribute("Caption")) = value
                        ' The default is stored once per Classify plus Caption; for example,
                        ' Classify "1" and Caption "C20" give the key "1C20". The Contains check
                        ' keeps repeated loads from adding the same key twice, so the first
                        ' default seen is kept.
                        Dim s As String = lapParam.GetAttribute("Classify") + lapMsg.GetAttribute("Caption")
                        If Not LabeDefalutCol.Contains(s) Then
                            LabeDefalutCol.Add(lapMsg.GetAttribute("default").ToString(), s, Nothing, Nothing)
                        End If
                    Next
                    dt.Rows.Add(drbar)
                    intNo += 1
                Next
            Next

        Catch ex As System.Exception
            ' The error is shown but execution continues, so the grid is still bound to the rows
            ' built before the failure.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "提示")
        End Try
        ' A fresh DataTable is bound on every call. The handler is attached only after all rows
        ' are filled, so building the table does not run DataTableColumnChanging; only later edits
        ' do.
        GridControlLabe.DataSource = dt
        AddHandler dt.ColumnChanging, AddressOf DataTableColumnChanging
    End Sub

    ''' <summary>
    ''' Builds the la grid with one row per Params element holding its Name and Classify. Each Param
    ''' value goes into a column derived from the Param Name. Unlike labE, the database rows are
    ''' keyed by the criterion level rather than by the Params Classify.
    ''' </summary>
    Public Sub loadLa()
        Dim dt As New DataTable
        dt.Columns.Add("钢筋种类", GetType(String))
        dt.Columns.Add("JBMGC20d≦25", GetType(String))
        dt.Columns.Add("JBMGC25d≦25", GetType(String))
        dt.Columns.Add("JBMGC25d＞25", GetType(String))
        dt.Columns.Add("JBMGC30d≦25", GetType(String))
        dt.Columns.Add("JBMGC30d＞25", GetType(String))
        dt.Columns.Add("JBMGC35d≦25", GetType(String))
        dt.Columns.Add("JBMGC35d＞25", GetType(String))
        dt.Columns.Add("JBMGC40d≦25", GetType(String))
        dt.Columns.Add("JBMGC40d＞25", GetType(String))
        dt.Columns.Add("JBMGC45d≦25", GetType(String))
        dt.Columns.Add("JBMGC45d＞25", GetType(String))
        dt.Columns.Add("JBMGC50d≦25", GetType(String))
        dt.Columns.Add("JBMGC50d＞25", GetType(String))
        dt.Columns.Add("JBMGC55d≦25", GetType(String))
        dt.Columns.Add("JBMGC55d＞25", GetType(String))
        dt.Columns.Add("JBMGC60d≦25", GetType(String))
        dt.Columns.Add("JBMGC60d＞25", GetType(String))
        dt.Columns.Add("Classify", GetType(String))


        Try

            '查询数据库空值以及添加

            Dim dbTable As DataTable = selectStellLa()
            Dim insertFlag As Boolean = False
            If dbTable IsNot Nothing AndAlso dbTable.Rows.Count = 0 Then
                insertFlag = True
            End If

            If docConfig Is Nothing Then docConfig = New docConfigLib

            Dim path As String = PubModule.CalDoc.SysPath + "\GjConfig\锚固la表格.xml"
            Dim doc As XmlDocument = Me.docConfig.loadXml(path)
            If doc Is Nothing Then
                Return
            End If
            Dim root As XmlNodeList = doc.GetElementsByTagName("root")
            If root IsNot Nothing Then
                If root.Count > 0 Then
                    Dim rootNode As XmlElement = root.Item(0)
                    labRemak.Text = ExpressValueUtility.StringWrap(rootNode.GetAttribute("Describe"))
                End If
            End If
            Dim docRoot As XmlElement = doc.DocumentElement

            Dim details As XmlNodeList = docRoot.GetElementsByTagName("criterion")
            Dim intNo As Integer = 3
            For index = 0 To details.Count - 1
                Dim rebarList As XmlElement = details.Item(index)
                Dim lapParamList As XmlNodeList = rebarList.GetElementsByTagName("Params")
                For ipms = 0 To lapParamList.Count - 1
                    Dim drbar As DataRow = dt.NewRow()
                    Dim lapParam As XmlElement = lapParamList.Item(ipms)
                    drbar("钢筋种类") = lapParam.GetAttribute("Name")
                    drbar("Classify") = lapParam.GetAttribute("Classify")

                    Dim paramList As XmlNodeList = lapParam.GetElementsByTagName("Param")
                    For jj = 0 To paramList.Count - 1
                        Dim lapMsg As XmlElement = paramList.Item(jj)
                        '定义值
                        Dim value As String = Nothing
                        If insertFlag Then
                            '插入数据库
                            SqlRebarData.insertStellLaSql(lapMsg.GetAttribute("Name"), lapMsg.GetAttribute("Caption"), lapMsg.GetAttribute("default"), rebarList.GetAttribute("level"))
                            value = lapMsg.GetAttribute("default")
                        Else
                            ' Matching also requires caption. Classify is compared against the
                            ' same criterion level used by the insert above, so the inserted rows
                            ' are found again on the next load.
                            Dim selectStr As String = "Classify=" & rebarList.GetAttribute("level") & " And name = '" & lapMsg.GetAttribute("Name") & "' and caption='" & lapMsg.GetAttribute("Caption") & "'"

                            Dim selectRow As DataRow() = If(dbTable Is Nothing, New DataRow() {}, dbTable.Select(selectStr))
                            If selectRow.Length = 1 Then
                                value = selectRow(0)("value")
                            End If

                            If value Is Nothing Then
                                value = lapMsg.GetAttribute("default")
                            End If
                        End If
                        If lapMsg.GetAttribute("default").Equals(value) And "".Equals(value) Or Not "-".Equals(value) Then
                            value = value
                        End If
                        ' Defaults here are keyed by Name alone, so when several Params share a
                        ' Param Name, only the first default seen is recorded.
                        If Not LaDefalutCol.Contains(lapMsg.GetAttribute("Name")) Then
                            LaDefalutCol.Add(lapMsg.GetAttribute("default").ToString(), lapMsg.GetAttribute("Name"), Nothing, Nothing)
                        End If

                        ' The resulting key must match one of the JBMGC… column names; otherwise
                        ' the DataRow indexer throws and the load ends with the rows added so far.
                        Dim key As String = lapMsg.GetAttribute("Name").TrimStart(lapMsg.GetAttribute("Name").Substring(0).ToString)


                        drbar(key) = value
                    Next
                    dt.Rows.Add(drbar)
                    intNo += 1
                Next
            Next

        Catch ex As System.Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "提示")
        End Try
        GridControlLa.DataSource = dt
        AddHandler dt.ColumnChanging, AddressOf DataTableColumnChanging
    End Sub

    ''' <summary>
    ''' Reads every stored la value. dt must be filled by QueryInterfacePara. If it stays Nothing,
    ''' Tables(0) throws, the message box shows the error, and the function falls through to return
    ''' Nothing, which loadLa treats as a failed query.
    ''' </summary>
    Private Function selectStellLa() As DataTable
        Try
            Dim sql As String = "select id,name,caption,value,classify from ins_cpt_item_rebar_la"

            Dim dt As DataSet = Nothing
            ' g_db is shared, so any parameters left from an earlier call are cleared before this
            ' parameterless query.
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sql, dt, "查询出错！")
            Return dt.Tables(0)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Builds the laE grid with one row per Params element carrying the criterion Name and level
    ''' plus the Params Name and Classify. Each Param value is stored and matched under the Params
    ''' Classify together with name and caption.
    ''' </summary>
    Public Sub loadLaE()
        Dim dt As New DataTable
        dt.Columns.Add("钢筋种类", GetType(String))
        dt.Columns.Add("抗震等级", GetType(String))
        dt.Columns.Add("JBMGC20d≦25", GetType(String))
        dt.Columns.Add("JBMGC25d≦25", GetType(String))
        dt.Columns.Add("JBMGC25d＞25", GetType(String))
        dt.Columns.Add("JBMGC30d≦25", GetType(String))
        dt.Columns.Add("JBMGC30d＞25", GetType(String))
        dt.Columns.Add("JBMGC35d≦25", GetType(String))
        dt.Columns.Add("JBMGC35d＞25", GetType(String))
        dt.Columns.Add("JBMGC40d≦25", GetType(String))
        dt.Columns.Add("JBMGC40d＞25", GetType(String))
        dt.Columns.Add("JBMGC45d≦25", GetType(String))
        dt.Columns.Add("JBMGC45d＞25", GetType(String))
        dt.Columns.Add("JBMGC50d≦25", GetType(String))
        dt.Columns.Add("JBMGC50d＞25", GetType(String))
        dt.Columns.Add("JBMGC55d≦25", GetType(String))
        dt.Columns.Add("JBMGC55d＞25", GetType(String))
        dt.Columns.Add("JBMGC60d≦25", GetType(String))
        dt.Columns.Add("JBMGC60d＞25", GetType(String))
        dt.Columns.Add("level", GetType(String))
        dt.Columns.Add("Classify", GetType(String))


        Try

            '查询数据库空值以及添加

            Dim dbTable As DataTable = selectStellLaE()
            Dim insertFlag As Boolean = False
            If dbTable IsNot Nothing AndAlso dbTable.Rows.Count = 0 Then
                insertFlag = True
            End If

            If docConfig Is Nothing Then docConfig = New docConfigLib

            Dim path As String = PubModule.CalDoc.SysPath + "\GjConfig\锚固设置laE表格.xml"
            Dim doc As XmlDocument = Me.docConfig.loadXml(path)
            If doc Is Nothing Then
                Return
            End If
            Dim root As XmlNodeList = doc.GetElementsByTagName("root")
            If root IsNot Nothing Then
                If root.Count > 0 Then
                    Dim rootNode As XmlElement = root.Item(0)
                    labRemak.Text = ExpressValueUtility.StringWrap(rootNode.GetAttribute("Describe"))
                End If
            End If
            Dim docRoot As XmlElement = doc.DocumentElement

            Dim details As XmlNodeList = docRoot.GetElementsByTagName("criterion")
            Dim intNo As Integer = 3

            For index = 0 To details.Count - 1
                Dim rebarList As XmlElement = details.Item(index)
                Dim lapParamList As XmlNodeList = rebarList.GetElementsByTagName("Params")
                For ipms = 0 To lapParamList.Count - 1
                    Dim lapParam As XmlElement = lapParamList.Item(ipms)
                    Dim paramList As XmlNodeList = lapParam.GetElementsByTagName("Param")

                    ' The row's identity fields are set before its cells are filled, and the row
                    ' is added only after every Param of this Params element has been handled.
                    Dim drbar As DataRow = dt.NewRow()
                    drbar("钢筋种类") = rebarList.GetAttribute("Name")
                    drbar("level") = rebarList.GetAttribute("level")
                    drbar("抗震等级") = lapParam.GetAttribute("Name")
                    drbar("Classify") = lapParam.GetAttribute("Classify")

                    For jj = 0 To paramList.Count - 1
                        Dim lapMsg As XmlElement = paramList.Item(jj)
                        '定义值
                        Dim value As String = Nothing
                        If insertFlag Then
                            '插入数据库
                            SqlRebarData.insertStellLaeSql(lapMsg.GetAttribute("Name"), lapMsg.GetAttribute("Caption"), lapMsg.GetAttribute("default"), lapParam.GetAttribute("Classify"))

                            value = lapMsg.GetAttribute("default")
                        Else
                            ' Unlike loadLa, this filter takes Classify from the Params element,
                            ' the same value used by the insert above.
                            Dim selectStr As String = "Classify=" & lapParam.GetAttribute("Classify") & " And name = '" & lapMsg.GetAttribute("Name") & "' and caption='" & lapMsg.GetAttribute("Caption") & "'"

                            Dim selectRow As DataRow() = If(dbTable Is Nothing, New DataRow() {}, dbTable.Select(selectStr))
                            If selectRow.Length = 1 Then
                                value = selectRow(0)("value")
                            End If

                            If value Is Nothing Then
                                value = lapMsg.GetAttribute("default")
                            End If
                        End If
                        If lapMsg.GetAttribute("default").Equals(value) And "".Equals(value) Or Not "-".Equals(value) Then
                            value = value
                        End If

                        ' As in loadLa, the key must name an existing JBMGC… column or the row
                        ' assignment throws.
                        Dim key As String = lapMsg.GetAttribute("Name").TrimStart(lapMsg.GetAttribute("Name").Substring(0).ToString)
                        drbar(key) = value
                        ' Defaults are keyed as Classify, comma, Name; for example, Classify "2"
                        ' with Param Name N gives "2,N". The same Name under different Classify
                        ' values therefore keeps separate defaults.
                        If Not LaeDefalutCol.Contains(lapParam.GetAttribute("Classify").ToString() + "," + lapMsg.GetAttribute("Name").ToString()) Then
                            LaeDefalutCol.Add(lapMsg.GetAttribute("default"), lapParam.GetAttribute("Classify") + "," + lapMsg.GetAttribute("Name"), Nothing, Nothing)
                        End If

                    Next
                    dt.Rows.Add(drbar)
                    intNo += 1
                Next
            Next

        Catch ex As System.Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "提示")
        End Try
        GridControlLae.DataSource = dt
        AddHandler dt.ColumnChanging, AddressOf DataTableColumnChanging
    End Sub

    ''' <summary>
    ''' Works like selectStellLa for the lae table, but returns Nothing explicitly from the Catch
    ''' after showing the error.
    ''' </summary>
    Private Function selectStellLaE() As DataTable
        Try
            Dim sql As String = "select id,name,caption,value,classify from ins_cpt_item_rebar_lae"

            Dim dt As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sql, dt, "查询出错！")
            Return dt.Tables(0)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads the ll table. On failure it shows the error and falls through, returning Nothing,
    ''' which loadLL treats as a failed query.
    ''' </summary>
    Private Function selectStellTableLL() As DataTable
        Try
            Dim sql As String = "select id,name,caption,value,classify from ins_cpt_item_rebar_ll"

            Dim dt As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sql, dt, "查询出错！")
            Return dt.Tables(0)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Builds the Ll grid. Each Params element becomes a row with its Name, bflvalue, Classify and
    ''' bfl attributes plus the criterion level. Param values are stored and looked up under the
    ''' criterion level.
    ''' </summary>
    Public Sub loadLL()

        Dim dt As New DataTable
        dt.Columns.Add("钢筋种类", GetType(String))
        dt.Columns.Add("百分率", GetType(String))
        dt.Columns.Add("JBMGC20d≦25", GetType(String))
        dt.Columns.Add("JBMGC25d≦25", GetType(String))
        dt.Columns.Add("JBMGC25d＞25", GetType(String))
        dt.Columns.Add("JBMGC30d≦25", GetType(String))
        dt.Columns.Add("JBMGC30d＞25", GetType(String))
        dt.Columns.Add("JBMGC35d≦25", GetType(String))
        dt.Columns.Add("JBMGC35d＞25", GetType(String))
        dt.Columns.Add("JBMGC40d≦25", GetType(String))
        dt.Columns.Add("JBMGC40d＞25", GetType(String))
        dt.Columns.Add("JBMGC45d≦25", GetType(String))
        dt.Columns.Add("JBMGC45d＞25", GetType(String))
        dt.Columns.Add("JBMGC50d≦25", GetType(String))
        dt.Columns.Add("JBMGC50d＞25", GetType(String))
        dt.Columns.Add("JBMGC55d≦25", GetType(String))
        dt.Columns.Add("JBMGC55d＞25", GetType(String))
        dt.Columns.Add("JBMGC60d≦25", GetType(String))
        dt.Columns.Add("JBMGC60d＞25", GetType(String))
        dt.Columns.Add("bfl", GetType(String))
        dt.Columns.Add("Classify", GetType(String))
        dt.Columns.Add("level", GetType(String))

        Try
            Dim dbTable As DataTable = selectStellTableLL()

            Dim insertFlag As Boolean = False
            If dbTable IsNot Nothing AndAlso dbTable.Rows.Count = 0 Then
                insertFlag = True
            End If

            If docConfig Is Nothing Then docConfig = New docConfigLib
            Dim path As String = PubModule.CalDoc.SysPath + "\GjConfig\搭接Ll表格.xml"
            Dim doc As XmlDocument = Me.docConfig.loadXml(path)
            If doc Is Nothing Then
                Return
            End If
            Dim root As XmlNodeList = doc.GetElementsByTagName("root")
            If root IsNot Nothing Then
                If root.Count > 0 Then
                    Dim rootNode As XmlElement = root.Item(0)
                    labRemak.Text = ExpressValueUtility.StringWrap(rootNode.GetAttribute("Describe"))
                End If
            End If
            Dim docRoot As XmlElement = doc.DocumentElement

            Dim details As XmlNodeList = docRoot.GetElementsByTagName("criterion")

            Dim intNo As Integer = 3
            For index = 0 To details.Count - 1
                Dim rebarList As XmlElement = details.Item(index)
                Dim lapParamList As XmlNodeList = rebarList.GetElementsByTagName("Params")
                For ipms = 0 To lapParamList.Count - 1
                    Dim drbar As DataRow = dt.NewRow()
                    Dim lapParam As XmlElement = lapParamList.Item(ipms)

                    ' 钢筋种类 holds the Params Name here, whereas labE and laE put the criterion Name
                    ' in that column.
                    drbar("钢筋种类") = lapParam.GetAttribute("Name")
                    drbar("百分率") = lapParam.GetAttribute("bflvalue")
                    drbar("Classify") = lapParam.GetAttribute("Classify")
                    drbar("bfl") = lapParam.GetAttribute("bfl")
                    drbar("level") = rebarList.GetAttribute("level")

                    Dim paramList As XmlNodeList = lapParam.GetElementsByTagName("Param")

                    For jj = 0 To paramList.Count - 1
                        Dim lapMsg As XmlElement = paramList.Item(jj)
                        Dim value As String = Nothing
                        If insertFlag Then
                            SqlRebarData.insertStellSql(lapMsg.GetAttribute("Name"), lapMsg.GetAttribute("Caption"), lapMsg.GetAttribute("default"), rebarList.GetAttribute("level"))
                            value = lapMsg.GetAttribute("default")

                        Else
                            ' Classify is the criterion level, matching the insert above. If two
                            ' Params of one criterion repeat the same Name and Caption, first use
                            ' inserts two identical keys, and later lookups find two rows and fall
                            ' back to the default.
                            Dim selectStr As String = "Classify=" & rebarList.GetAttribute("level") & " And name = '" & lapMsg.GetAttribute("Name") & "' and caption='" & lapMsg.GetAttribute("Caption") & "'"

                            Dim selectRow As DataRow() = If(dbTable Is Nothing, New DataRow() {}, dbTable.Select(selectStr))
                            If selectRow.Length = 1 Then
                                value = selectRow(0)("value")
                            End If

                            If value Is Nothing Then
                                value = lapMsg.GetAttribute("default")
                            End If
                        End If
                        If lapMsg.GetAttribute("default").Equals(value) And "".Equals(value) Or Not "-".Equals(value) Then
                            value = value
                        End If

                        ' Keyed by Name plus Caption with no level, so only the first default seen
                        ' for each pair across all criteria is recorded.
                        If Not LlDefalutCol.Contains(lapMsg.GetAttribute("Name") + lapMsg.GetAttribute("Caption")) Then
                            LlDefalutCol.Add(lapMsg.GetAttribute("default").ToString(), lapMsg.GetAttribute("Name") + lapMsg.GetAttribute("Caption"), Nothing, Nothing)
                        End If

                        Dim key As String = lapMsg.GetAttribute("Name").TrimStart(lapMsg.GetAttribute("Name").Substring(0).ToString)
                        drbar(key) = value

                    Next
                    dt.Rows.Add(drbar)
                    intNo += 1
                Next
            Next
        Catch ex As System.Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "提示")
        End Try
        GridControlLl.DataSource = dt
        AddHandler dt.ColumnChanging, AddressOf DataTableColumnChanging
    End Sub

    ''' <summary>
    ''' Builds the LLE grid from the object returned by XmlRebarData rather than from an XML file
    ''' read here. Each group supplies the grade and level, each entry within it becomes a row, and
    ''' each message in the entry supplies one cell.
    ''' </summary>
    Public Sub loadJbmgsz()
        Dim dt As New DataTable
        dt.Columns.Add("抗震等级", GetType(String))
        dt.Columns.Add("钢筋种类", GetType(String))
        dt.Columns.Add("百分率", GetType(String))
        dt.Columns.Add("JBMGC20d≦25", GetType(String))
        dt.Columns.Add("JBMGC25d≦25", GetType(String))
        dt.Columns.Add("JBMGC25d＞25", GetType(String))
        dt.Columns.Add("JBMGC30d≦25", GetType(String))
        dt.Columns.Add("JBMGC30d＞25", GetType(String))
        dt.Columns.Add("JBMGC35d≦25", GetType(String))
        dt.Columns.Add("JBMGC35d＞25", GetType(String))
        dt.Columns.Add("JBMGC40d≦25", GetType(String))
        dt.Columns.Add("JBMGC40d＞25", GetType(String))
        dt.Columns.Add("JBMGC45d≦25", GetType(String))
        dt.Columns.Add("JBMGC45d＞25", GetType(String))
        dt.Columns.Add("JBMGC50d≦25", GetType(String))
        dt.Columns.Add("JBMGC50d＞25", GetType(String))
        dt.Columns.Add("JBMGC55d≦25", GetType(String))
        dt.Columns.Add("JBMGC55d＞25", GetType(String))
        dt.Columns.Add("JBMGC60d≦25", GetType(String))
        dt.Columns.Add("JBMGC60d＞25", GetType(String))
        dt.Columns.Add("bfl", GetType(String))
        dt.Columns.Add("Classify", GetType(String))
        dt.Columns.Add("level", GetType(String))

        Try
            Dim dbTable As DataTable = selectStellJbmgsz()

            Dim insertFlag As Boolean = False
            ' Only an empty table switches to insert mode. A failed load (Nothing) inserts nothing
            ' and shows the defaults.
            If dbTable IsNot Nothing AndAlso dbTable.Rows.Count = 0 Then
                insertFlag = True
            End If

            ' docConfig and a template path are not used here. If this returns Nothing, reading
            ' Describe throws and the Catch ends the load before any row is built.
            Dim gjBargvalue As XmlGjBaseAnchorFileArrayCols = XmlRebarData.GetXmlGjBaseAnchorFileArrayCols()

            labRemak.Text = ExpressValueUtility.StringWrap(gjBargvalue.Describe)

            For index = 0 To gjBargvalue.mlist.Count - 1
                Dim item As XmlGjBaseAnchorFileArrayCol = gjBargvalue.mlist.Item(index)
                Dim BmxBecomMsgs As List(Of XmlGjBaseAnchorFileArray) = item.mlist
                For jIndex = 0 To BmxBecomMsgs.Count - 1
                    Dim val As XmlGjBaseAnchorFileArray = BmxBecomMsgs.Item(jIndex)
                    Dim drbar As DataRow = dt.NewRow()

                    ' In this grid the Classify column receives item.level and the level column
                    ' receives val.Classify, so code reading these columns back must follow this
                    ' mapping.
                    drbar("抗震等级") = item.Name
                    drbar("钢筋种类") = val.Name
                    drbar("百分率") = val.bflValue
                    drbar("Classify") = item.level
                    drbar("bfl") = val.bfl
                    drbar("level") = val.Classify

                    ' Each msg is used only through Name, Caption and defaults. Its defaults value
                    ' is also shown whenever the stored value is missing or ambiguous.
                    For Each msg In val.mlist
                        Dim value As String = Nothing
                        If insertFlag Then
                            ' Values are stored under item.level, the group's level, so all
                            ' entries in one group share a Classify in the database and are told
                            ' apart only by name and caption.
                            SqlRebarData.insertStellJbmgszSql(msg.Name, msg.Caption, msg.defaults, item.level)
                            value = msg.defaults
                        Else
                            Dim selectStr As String = "Classify=" & item.level & " And name = '" & msg.Name & "' and caption='" & msg.Caption & "'"

                            Dim selectRow As DataRow() = If(dbTable Is Nothing, New DataRow() {}, dbTable.Select(selectStr))
                            ' As in the other loaders, only a single matching row is used; no
                            ' match or several matches fall back to msg.defaults.
                            If selectRow.Length = 1 Then
                                value = selectRow(0)("value")
                            End If

                            If value Is Nothing Then
                                value = msg.defaults
                            End If
                        End If
                        If msg.defaults.Equals(value) And "".Equals(value) Or Not "-".Equals(value) Then
                            value = value
                        End If


                        Dim key As String = msg.Name.TrimStart(msg.Name.Substring(0).ToString)
                        drbar(key) = value
                        ' Keyed by Name, Caption and level joined with no separator, so each group
                        ' keeps its own default for the same Name and Caption.
                        If Not LleDefalutCol.Contains(msg.Name + msg.Caption + item.level) Then
                            LleDefalutCol.Add(msg.defaults, msg.Name + msg.Caption + item.level, Nothing, Nothing)
                        End If

                    Next

                    dt.Rows.Add(drbar)
                Next
            Next

        Catch ex As System.Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "提示")
        End Try
        GridControlLLE.DataSource = dt
        AddHandler dt.ColumnChanging, AddressOf DataTableColumnChanging
    End Sub

    Private Function selectStellJbmgsz() As DataTable
        ' A Nothing data set gives Nothing; the caller then inserts nothing and shows the defaults.
        Dim dtSet = SqlRebarData.Load_ins_cpt_item_rebar_jbmgsz()
        If dtSet Is Nothing Then Return Nothing
        ' A data set with no tables makes Tables(0) throw here. This function has no Try, so the
        ' exception reaches the Catch in loadJbmgsz.
        Return dtSet.Tables(0)
    End Function
End Class
