' Builds the grid columns for the column and beam rebar tables in a Revit document, and lets the
' user edit a row's stirrup layout. AddTableHeader adds one grid column per entry of headers,
' bound to the matching FieldNames entry, plus fixed Floor and Kind columns. It also hooks the
' button editor whose clicks run RepositoryItemButtonEdit1_ButtonClick. That handler copies the
' focused row's bar texts into the row's first property collection, lets the user pick a layout in
' LimbChooseForm, checks the layout's bar counts against the row's bars, and writes the chosen
' layout id back for each puid; for rectangular column rows it also calls ReSaveIns. Loadgrddest
' turns selected rows of grdSrcData into typed row objects appended to TableRebarDataList. Every
' method reads the table kind from ComboBoxLX.Text, so that text must be set first.
Imports Autodesk.Revit.DB

Imports RevitLibIxreVik

Imports GraphicsMathLib

Imports Autodesk.Revit.UI

Imports System.Text.RegularExpressions
Imports GraphicsMathLib.GraphicsMathClass
Imports GraphicsMathLib.SecondOrderMatrxi
Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors.Controls
Imports FuncIxreVik
Imports SqlDbOperating

Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace
    Implements IModelChangeUpdata


    ''' <summary>
    ''' The column layout depends on ComboBoxLX.Text, and only the two rebar table names get columns
    ''' here. FieldNames must have at least as many entries as headers, because both arrays are
    ''' indexed by the same counter.
    ''' </summary>
    Private Sub AddTableHeader()
        Dim icount As Integer = 0
        Select Case ComboBoxLX.Text
            Case "柱钢筋表"
                ' Each header text picks its editor and width from the chain below. A header that
                ' matches none of the cases keeps the default width and editor and still gets its
                ' caption, field and visible index.
                For icount = 0 To headers.Length - 1
                    Dim column As New DevExpress.XtraGrid.Columns.GridColumn()

                    If headers(icount) = "箍筋类型" Then
                        RepositoryItemButtonEdit1.TextEditStyle = TextEditStyles.HideTextEditor
                        ' The handler is removed before it is added, so calling AddTableHeader
                        ' more than once still leaves one subscription, and a single click opens
                        ' only one layout dialog.
                        RemoveHandler RepositoryItemButtonEdit1.ButtonClick, AddressOf RepositoryItemButtonEdit1_ButtonClick
                        AddHandler RepositoryItemButtonEdit1.ButtonClick, AddressOf RepositoryItemButtonEdit1_ButtonClick
                        column.ColumnEdit = RepositoryItemButtonEdit1
                    ElseIf headers(icount) = "标高" Then
                        column.Width = 116
                    ElseIf headers(icount) = "编号" Then
                        column.Width = 70
                    ElseIf headers(icount) = "BxH(圆柱直径)" Then
                        column.Width = 115
                    ElseIf headers(icount) = "全部纵向钢筋" Then
                        column.Width = 100
                        column.ColumnEdit = RepositoryItemComboBox1
                    ElseIf headers(icount) = "角筋" Then
                        column.ColumnEdit = RepositoryItemComboBox1
                        column.Width = 70
                    ElseIf headers(icount) = "B边一侧中部筋" Then
                        column.ColumnEdit = RepositoryItemComboBox1
                        column.Width = 110
                    ElseIf headers(icount) = "H边一侧中部筋" Then
                        column.ColumnEdit = RepositoryItemComboBox1
                        column.Width = 110
                    ElseIf headers(icount) = "箍筋类型" Then
                        column.ColumnEdit = RepositoryItemComboBox1
                        column.Width = 90
                    ElseIf headers(icount) = "箍筋配筋" Then
                        column.Width = 80
                        column.ColumnEdit = RepositoryItemComboBox1
                    End If
                    column.Caption = headers(icount)
                    column.FieldName = FieldNames(icount)

                    ' The header at position 2 asks for visible index 3, which leaves index 2 for
                    ' the "所属构件" column added after the loop.
                    If icount = 2 Then
                        column.VisibleIndex = icount + 1
                    Else
                        column.VisibleIndex = icount
                    End If
                    column.Visible = True
                    GridView1.Columns.Add(column)
                Next
                ''直接加
                ''所属楼层
                Dim c2 As New DevExpress.XtraGrid.Columns.GridColumn()
                ' This column and the "所属构件" column below are added after the header loop. Their
                ' captions and fields are fixed and do not depend on headers, and they ask for
                ' visible indexes 0 and 2.
                c2.Caption = "所属楼层"
                c2.FieldName = "Floor"
                c2.Visible = True
                c2.VisibleIndex = 0
                c2.Width = 70

                ' The Floor cell uses the second button editor with its text box hidden. No click
                ' handler is attached to it in this method.
                RepositoryItemButtonEdit2.TextEditStyle = TextEditStyles.HideTextEditor

                c2.ColumnEdit = RepositoryItemButtonEdit2
                GridView1.Columns.Add(c2)

                ''所属构件
                Dim c3 As New DevExpress.XtraGrid.Columns.GridColumn()
                c3.Caption = "所属构件"
                c3.FieldName = "Kind"
                c3.Visible = True
                c3.VisibleIndex = 2
                c3.Width = 100
                c3.ColumnEdit = RepositoryItemComboBox2
                GridView1.Columns.Add(c3)

            Case "梁钢筋表"

                For icount = 0 To headers.Length - 1
                    Dim column As New DevExpress.XtraGrid.Columns.GridColumn()

                    If headers(icount) = "箍筋类型" Then
                        RepositoryItemButtonEdit1.TextEditStyle = TextEditStyles.HideTextEditor
                        RemoveHandler RepositoryItemButtonEdit1.ButtonClick, AddressOf RepositoryItemButtonEdit1_ButtonClick
                        AddHandler RepositoryItemButtonEdit1.ButtonClick, AddressOf RepositoryItemButtonEdit1_ButtonClick
                        column.ColumnEdit = RepositoryItemButtonEdit1
                    ElseIf headers(icount) = "楼层号/标高" Then
                        column.Width = 116
                    ElseIf headers(icount) = "编号" Then
                        column.Width = 70
                    ElseIf headers(icount) = "BxH梁截面" Then
                        column.Width = 115
                    ElseIf headers(icount) = "箍筋" Then
                        column.Width = 100
                        column.ColumnEdit = RepositoryItemComboBox1
                    ElseIf headers(icount) = "拉筋" Then
                        column.ColumnEdit = RepositoryItemComboBox1
                        column.Width = 70
                    ElseIf headers(icount) = "上部通长筋" Then
                        column.ColumnEdit = RepositoryItemComboBox1
                        column.Width = 110
                    ElseIf headers(icount) = "下部通长筋" Then
                        column.ColumnEdit = RepositoryItemComboBox1
                        column.Width = 110
                    ElseIf headers(icount) = "箍筋类型" Then
                        column.ColumnEdit = RepositoryItemComboBox1
                        column.Width = 90
                    ElseIf headers(icount) = "侧面筋(总配筋值)" Then
                        column.Width = 80
                        column.ColumnEdit = RepositoryItemComboBox1
                    End If
                    column.Caption = headers(icount)
                    column.FieldName = FieldNames(icount)
                    If icount = 2 Then
                        column.VisibleIndex = icount + 1
                    Else
                        column.VisibleIndex = icount
                    End If
                    column.Visible = True
                    GridView1.Columns.Add(column)
                Next


                ''直接加
                ''所属楼层
                Dim c2 As New DevExpress.XtraGrid.Columns.GridColumn()
                c2.Caption = "所属楼层"
                c2.FieldName = "Floor"
                c2.Visible = True
                c2.VisibleIndex = 0
                c2.Width = 70

                RepositoryItemButtonEdit2.TextEditStyle = TextEditStyles.HideTextEditor

                c2.ColumnEdit = RepositoryItemButtonEdit2
                GridView1.Columns.Add(c2)

                ''所属构件
                Dim c3 As New DevExpress.XtraGrid.Columns.GridColumn()
                c3.Caption = "所属构件"
                c3.FieldName = "Kind"
                c3.Visible = True
                c3.VisibleIndex = 2
                c3.Width = 100
                c3.ColumnEdit = RepositoryItemComboBox2
                GridView1.Columns.Add(c3)
        End Select

        ''构件类型 
        AddComboBoxTypeColum()

        ' AddComboBoxTypeColum runs for every table kind, but its cases are other table names, so
        ' for the two rebar tables it adds no column.
        GridView1.RefreshData()
    End Sub
    ''' <summary>
    ''' Adds a "构件类型" column whose drop-down holds a fixed list of element kinds for the current
    ''' table name. A new repository combo box is created on each call, and the column gets no
    ''' FieldName. For any table name not listed, nothing is added.
    ''' </summary>
    Private Sub AddComboBoxTypeColum()
        Dim comboBoxSd As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Select Case ComboBoxLX.Text
            Case "门窗洞表"
                comboBoxSd = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                comboBoxSd.Items.Add("门")
                comboBoxSd.Items.Add("窗")
                comboBoxSd.Items.Add("洞")
                Dim myc = New DevExpress.XtraGrid.Columns.GridColumn()
                myc.Caption = "构件类型"
                GridView1.Columns.Add(myc)
                myc.ColumnEdit = comboBoxSd
            Case "柱表"
                comboBoxSd = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                comboBoxSd.Items.Add("框架柱")
                comboBoxSd.Items.Add("构造柱")
                comboBoxSd.Items.Add("墙柱")
                Dim myc = New DevExpress.XtraGrid.Columns.GridColumn()
                myc.Caption = "构件类型"
                GridView1.Columns.Add(myc)
                myc.ColumnEdit = comboBoxSd

            Case "梁表"
                comboBoxSd = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                comboBoxSd.Items.Add("框架梁")
                comboBoxSd.Items.Add("连梁")
                comboBoxSd.Items.Add("次梁")
                comboBoxSd.Items.Add("独立梁")
                comboBoxSd.Items.Add("基础梁")
                Dim myc = New DevExpress.XtraGrid.Columns.GridColumn()
                myc.Caption = "构件类型"
                GridView1.Columns.Add(myc)
                myc.ColumnEdit = comboBoxSd
        End Select
    End Sub
    ''' <summary>
    ''' Opens the stirrup-layout dialog for the focused row, validates the choice and stores it.
    ''' Control leaves early, with no layout saved, when the row has no puids, when the dialog is
    ''' cancelled, or when the bar counts do not match.
    ''' </summary>
    Private Sub RepositoryItemButtonEdit1_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Select Case ComboBoxLX.Text

            Case "柱钢筋表"
                ' The focused row must be a PoleRebarTableDataClass here. The cast fails for any
                ' other row type.
                Dim focusRebar = CType(GridView1.GetFocusedRow(), PoleRebarTableDataClass)
                Dim pubid = -1
                Dim puids As List(Of Integer) = CType(focusRebar, PoleRebarTableDataClass).Puids
                ' Without at least one puid there is no id to open the dialog with, so nothing
                ' happens.
                If puids Is Nothing Then Exit Sub
                If puids.Count = 0 Then Exit Sub
                pubid = puids.Item(0)
                ' proValues is the row's own collection object, so every Remove and Add below
                ' changes the row's data. Changes made before the dialog remain even if the user
                ' then cancels.
                Dim proValues As Microsoft.VisualBasic.Collection = CType(focusRebar, PoleRebarTableDataClass).ProperInfoList.Item(0)
                ' A VB Collection cannot replace an item, so each value is removed and added again
                ' under the same key. A key is only rewritten when it already exists, and the
                ' re-added item moves to the end of the collection.
                If proValues.Contains("Link1_zxgj") Then
                    proValues.Remove("Link1_zxgj")
                    proValues.Add(CType(focusRebar, PoleRebarTableDataClass).ZXSteel, "Link1_zxgj", )
                End If

                If proValues.Contains("Link1_jj") Then
                    proValues.Remove("Link1_jj")
                    proValues.Add(CType(focusRebar, PoleRebarTableDataClass).AngleSteel, "Link1_jj", )
                End If

                If proValues.Contains("Link1_bcgj") Then
                    proValues.Remove("Link1_bcgj")
                    proValues.Add(CType(focusRebar, PoleRebarTableDataClass).BCentralTendon, "Link1_bcgj", )
                End If

                If proValues.Contains("Link1_hcgj") Then
                    proValues.Remove("Link1_hcgj")
                    proValues.Add(CType(focusRebar, PoleRebarTableDataClass).HCentralTendon, "Link1_hcgj", )
                End If
                ' Both gjzs and HXQZS take the focused cell's value, which is the cell whose
                ' button was clicked.
                If proValues.Contains("gjzs") Then
                    proValues.Remove("gjzs")
                    proValues.Add(GridView1.GetFocusedValue, "gjzs")
                End If
                If proValues.Contains("HXQZS") Then
                    proValues.Remove("HXQZS")
                    proValues.Add(GridView1.GetFocusedValue, "HXQZS")
                End If
                ' The class name comes from the database, keyed by the element's "构件类型" parameter,
                ' and is passed to the dialog together with the row's current layout id and text.
                Dim cptClassName = SqlDbOperating.DBOperationClass.GetCptClassName(RevitDBOClass.GetPropertyValue(CType(GridView1.GetFocusedRow(), PoleRebarTableDataClass).Elem, "构件类型", m_doc)) '//从知识库中读取跟cpttype、modelstyle、sectionurl对应的构件名称
                Dim secStr As String = RebarFunc.RebarPublicClass.GetSection(m_doc, CType(GridView1.GetFocusedRow(), PoleRebarTableDataClass).Elem)
                Dim gjzs As String = focusRebar.TypeSteel
                Using form As MxDrawFunction.LimbChooseForm = New MxDrawFunction.LimbChooseForm()
                form.StartPosition = FormStartPosition.CenterScreen
                Dim ent As Element = m_doc.GetElement(CType(GridView1.GetFocusedRow(), PoleRebarTableDataClass).Elem.Id)
                Dim curCalBase As RebarEngine.Calculate.CalBase = PublicMethod.ElemTurnCalBase(ent)
                form.Init(curCalBase, pubid, cptClassName, proValues, focusRebar.GjzsId, gjzs, True)
                ' The dialog is owned by the form that has the process main-window handle. If that
                ' handle is not a Windows Forms control, FromHandle returns Nothing and the dialog
                ' has no owner.
                Dim myid As System.IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                Dim mywindow = System.Windows.Forms.Control.FromHandle(myid)
                If form.ShowDialog(mywindow) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                '刷新界面
                Dim sql = "Select * From gj_gjzs_defaultinfo where id=" + form.gjid.ToString
                ' The chosen layout's name is read by id. newParam keeps the second dash-separated
                ' piece, so a name "a-b-c" gives "b". If no row comes back, newParam stays empty.
                Dim myst As DataSet = Nothing
                g_db.SqlParameters.Clear()
                g_db.QueryInterfacePara(sql, myst, Nothing)
                Dim newParam = ""
                If myst.Tables(0).Rows.Count > 0 Then
                    newParam = myst.Tables(0).Rows(0).Item("zsname")
                    newParam = newParam.Split("-").ToList(1)

                End If

                ' The bottom-area graphic of the element is split into point lists for the chosen
                ' layout: bottom, left, right and all. The count checks below use these lists.
                Dim limbClass1 As New RebarFunc.LimbGraphClass()
                limbClass1.init(40)
                Dim graph As CadLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetPoleBottomAreaGraphy(m_doc, m_doc.Application, CType(GridView1.GetFocusedRow(), PoleRebarTableDataClass).Elem)
                Dim BottomList As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
                Dim leftList As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
                Dim rightList As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
                Dim allList As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
                limbClass1.GetObjPt(form.gjid, graph, BottomList, leftList, rightList, allList, True)
                Dim zxbh As String = ""
                Dim bjbh As String = ""
                Dim bcgj As String = ""
                Dim hcgj As String = ""
                ' VB Collection keys ignore case, so "LINK1_ZXGJ" finds the "Link1_zxgj" item.
                ' These reads return the bar texts that were written into proValues before the
                ' dialog.
                If proValues.Contains("LINK1_ZXGJ") Then
                    zxbh = proValues.Item("LINK1_ZXGJ").ToString()
                End If
                If proValues.Contains("LINK1_JJ") Then
                    bjbh = proValues.Item("LINK1_JJ").ToString()
                End If
                If proValues.Contains("LINK1_BCGJ") Then
                    bcgj = proValues.Item("LINK1_BCGJ").ToString()
                End If
                If proValues.Contains("LINK1_HCGJ") Then
                    hcgj = proValues.Item("LINK1_HCGJ").ToString()
                End If
                ' From here on, gjzs and HXQZS always hold the chosen layout id as text, and they
                ' are added even if they were absent before.
                If proValues.Contains("gjzs") Then
                    proValues.Remove("gjzs")
                End If
                proValues.Add(form.gjid.ToString(), "gjzs", )

                If proValues.Contains("HXQZS") Then
                    proValues.Remove("HXQZS")
                End If
                proValues.Add(form.gjid.ToString(), "HXQZS", )

                ' Rectangular layouts are checked by total bar count, or else by corner and
                ' per-side counts. Other shapes are checked only by total count.
                Dim zsname = RebarEngine.LimbBaseClass.Load_gj_gjzs_defaultinfo_name(form.gjid)
                ''矩形构件有总配筋,圆柱构件只有对数

                If zsname.Contains("矩形") Then
                    '''检查箍筋的钢筋根数是否跟对应的限制值一致
                    Dim str = zsname.Replace("矩形-", "")
                    Dim parmdic As New Dictionary(Of String, String)
                    ' When an all-longitudinal bar text exists, the number of layout points must
                    ' equal its GS value. The two are compared as strings, so 12 points pass
                    ' against "12".
                    If zxbh IsNot Nothing AndAlso zxbh <> "" Then
                        parmdic = RegexLib.RegexClass.GetRebarParam(zxbh)
                        If Not (allList.Count.ToString = parmdic.Item("GS")) Then
                            Dim mstr = "选择的图形与纵向受力钢筋的根数不匹配,无法设置箍筋支数"
                            MsgBox(mstr, MsgBoxStyle.OkOnly, "提示")
                            Exit Sub
                        End If
                    Else
                        ' Without a total bar text, the counts are built from the corner, B-side
                        ' and H-side texts. A missing GS counts as "0", so the matching point list
                        ' must then be empty.
                        Dim BGJ = RegexLib.RegexClass.GetRebarParam(bjbh)
                        Dim BEND = RegexLib.RegexClass.GetRebarParam(bcgj)
                        Dim HEND = RegexLib.RegexClass.GetRebarParam(hcgj)
                        Dim bjstr As String = "0"
                        If BGJ.ContainsKey("GS") Then
                            ' CInt turns GS into a number and back to text, so a value like "04"
                            ' compares as "4".
                            bjstr = CInt(BGJ.Item("GS"))
                        End If

                        Dim bendstr As String = "0"
                        If BEND.ContainsKey("GS") Then
                            ' The side value gives the bars on one side, so it is doubled for both
                            ' sides. For example, a B-side GS of 2 needs 4 bottom points and an
                            ' H-side GS of 3 needs 6 left points.
                            bendstr = CInt(BEND.Item("GS")) * 2
                        End If

                        Dim hendstr As String = "0"
                        If HEND.ContainsKey("GS") Then
                            hendstr = CInt(HEND.Item("GS")) * 2
                        End If
                        ' All three counts must match: corners against the right list, B sides
                        ' against the bottom list and H sides against the left list. Any mismatch
                        ' stops the save.
                        If (bjstr.ToString <> rightList.Count.ToString) Or (bendstr.ToString <> BottomList.Count.ToString) Or (hendstr.ToString <> leftList.Count.ToString) Then
                            Dim mstr = "选择的图形与纵向受力钢筋的根数不匹配,无法设置箍筋支数"
                            MsgBox(mstr, MsgBoxStyle.OkOnly, "提示")
                            Exit Sub
                        End If
                    End If

                Else
                    ''圆柱构件的单边根数
                    Dim parmdic As New Dictionary(Of String, String)
                    parmdic = RegexLib.RegexClass.GetRebarParam(zxbh)
                    ' Empty diameter and grade are filled with defaults. Only GS is used in the
                    ' check below.
                    If parmdic.Item("ZJ") = "" Then
                        parmdic.Item("ZJ") = "20"
                    End If
                    If parmdic.Item("DJ") = "" Then
                        parmdic.Item("DJ") = "C"
                    End If
                    If Not (allList.Count.ToString = parmdic.Item("GS")) Then
                        Dim mstr = "选择的图形与纵向受力钢筋的根数不匹配,无法设置箍筋支数"
                        MsgBox(mstr, MsgBoxStyle.OkOnly, "提示")
                        Exit Sub
                    End If
                End If
                ' The layout is saved once per puid. Only rows whose JM is "矩形" also get their
                ' instance table rewritten through ReSaveIns, with the layout id as the graphic
                ' id.
                For Each i As Integer In CType(focusRebar, PoleRebarTableDataClass).Puids
                    If CType(focusRebar, PoleRebarTableDataClass).JM = "矩形" Then
                        Dim graphID = form.gjid
                        ReSaveIns(m_doc, i, graphID, CType(focusRebar, PoleRebarTableDataClass).Elem, proValues, True, False)
                    End If
                    ' TypeSteel and GjzsId get the same values on every pass. UpdateGjzsValue
                    ' stores the id under "GJZS" for each puid in turn.
                    CType(focusRebar, PoleRebarTableDataClass).TypeSteel = newParam
                    CType(focusRebar, PoleRebarTableDataClass).GjzsId = form.gjid
                    CType(focusRebar, PoleRebarTableDataClass).UpdateGjzsValue(i, "GJZS", form.gjid.ToString(), proValues)
                Next
                grdSrcData.Focus()
                End Using
            Case "梁钢筋表"
                ' The beam branch follows the column branch, but it rewrites only the top and
                ' bottom through-bar texts and gjzs. It checks counts through the layout name
                ' number and does not call ReSaveIns.
                Dim focusRebar = CType(GridView1.GetFocusedRow(), BeamRebarTableDataClass)
                Dim pubid = -1
                Dim puids As List(Of Integer) = focusRebar.Puids
                If puids Is Nothing Then Exit Sub
                If puids.Count = 0 Then Exit Sub
                pubid = puids.Item(0)
                Dim proValues As Microsoft.VisualBasic.Collection = focusRebar.ProperInfoList.Item(0)
                ' The bars are copied into the row's own collection before the dialog, so the
                ' dialog is opened with the row's current bar texts.
                If proValues.Contains("sbtcj") Then

                    proValues.Remove("sbtcj")
                    proValues.Add(focusRebar.UpperSteel, "sbtcj", )
                End If


                If proValues.Contains("xbtcj") Then
                    proValues.Remove("xbtcj")
                    proValues.Add(focusRebar.LowerSteel, "xbtcj", )
                End If

                If proValues.Contains("gjzs") Then
                    proValues.Remove("gjzs")
                    proValues.Add(GridView1.GetFocusedValue, "gjzs")
                End If

                Dim cptClassName = SqlDbOperating.DBOperationClass.GetCptClassName(RevitDBOClass.GetPropertyValue(CType(GridView1.GetFocusedRow(), BeamRebarTableDataClass).Elem, "构件类型", m_doc)) '//从知识库中读取跟cpttype、modelstyle、sectionurl对应的构件名称
                Dim secStr As String = RebarFunc.RebarPublicClass.GetSection(m_doc, CType(GridView1.GetFocusedRow(), BeamRebarTableDataClass).Elem)
                Dim gjzs As String = focusRebar.TypeSteel
                Using form As MxDrawFunction.LimbChooseForm = New MxDrawFunction.LimbChooseForm()
                form.StartPosition = FormStartPosition.CenterScreen


                Dim ent As Element = m_doc.GetElement(CType(GridView1.GetFocusedRow(), BeamRebarTableDataClass).Elem.Id)
                Dim curCalBase As RebarEngine.Calculate.CalBase = PublicMethod.ElemTurnCalBase(ent)
                form.Init(curCalBase, pubid, cptClassName, proValues, focusRebar.GjzsId, gjzs, True)

                Dim myid As System.IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                Dim mywindow = System.Windows.Forms.Control.FromHandle(myid)
                ' A cancelled dialog ends the handler. The gjzs value copied before the dialog is
                ' kept.
                If form.ShowDialog(mywindow) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                '刷新界面
                Dim sql = "Select * From gj_gjzs_defaultinfo where id=" + form.gjid.ToString
                ' As in the column case, newParam becomes the second dash-separated piece of the
                ' layout name. Here it must be numeric, because the count check converts it with
                ' CInt, which throws on empty or non-numeric text.
                Dim myst As DataSet = Nothing
                g_db.SqlParameters.Clear()
                g_db.QueryInterfacePara(sql, myst, Nothing)
                Dim newParam = ""
                If myst.Tables(0).Rows.Count > 0 Then
                    newParam = myst.Tables(0).Rows(0).Item("zsname")
                    newParam = newParam.Split("-").ToList(1)

                End If

                Dim xbLoad As String = ""
                Dim sbLoad As String = ""
                Dim xbNum As Integer = 0
                Dim sbNum As Integer = 0
                If proValues.Contains("sbtcj") Then
                    ' The bar texts are read from the row's backing fields, not from the
                    ' collection, and only when the collection has the matching key.
                    sbLoad = CType(focusRebar, BeamRebarTableDataClass)._UpperSteel
                End If
                If proValues.Contains("xbtcj") Then
                    xbLoad = CType(focusRebar, BeamRebarTableDataClass)._LowerSteel
                End If

                If proValues.Contains("gjzs") Then
                    proValues.Remove("gjzs")
                End If
                proValues.Add(form.gjid.ToString(), "gjzs", )
                ' The leading digits of the bar text are read as a bar count. "4C25" gives 4,
                ' "12C25" gives 12, and text starting with a letter leaves 0.
                Dim pattern As String = "^\d+"
                Dim xbreg As New Regex(pattern)
                If sbLoad <> "" Then
                    If xbreg.IsMatch(sbLoad) Then
                        sbNum = CInt(xbreg.Match(sbLoad).Value)
                    End If
                End If

                If xbLoad <> "" Then
                    If xbreg.IsMatch(xbLoad) Then
                        xbNum = CInt(xbreg.Match(xbLoad).Value)
                    End If
                End If

                Dim newLimbstr As String = Str(form.gjid)
                ' The layout's number may not exceed the larger of the top and bottom bar counts.
                ' For example, top "3C20" and bottom "2C20" give a maximum of 3, so a layout
                ' numbered 4 is rejected and 3 is accepted.
                If CInt(newParam) > Math.Max(sbNum, xbNum) Then
                    Dim mstr = "选择的图形与纵向受力钢筋的根数不匹配,无法设置箍筋支数"
                    MsgBox(mstr, MsgBoxStyle.OkOnly, "提示")
                    Exit Sub
                End If
                ' For each puid the row's layout text and id are set and the id is stored under
                ' "GJZS". The same proValues collection is passed each time.
                For Each i As Integer In CType(focusRebar, BeamRebarTableDataClass).Puids
                    CType(focusRebar, BeamRebarTableDataClass).TypeSteel = newParam
                    CType(focusRebar, BeamRebarTableDataClass).GjzsId = form.gjid
                    CType(focusRebar, BeamRebarTableDataClass).UpdateGjzsValue(i, "GJZS", form.gjid.ToString(), proValues)
                Next
                grdSrcData.Focus()
                End Using

        End Select
    End Sub
    ''' <summary>
    ''' Stores a stirrup-layout instance for one puid. issPro and the column flag go to
    ''' PolegjzsClass.Init before any save.
    ''' </summary>
    Public Shared Sub ReSaveIns(m_doc As Autodesk.Revit.DB.Document, pubid As Integer, limbId As Integer, sysEle As Autodesk.Revit.DB.Element, colValues As Microsoft.VisualBasic.Collection, issPro As Boolean, isHxqzs As Boolean)
        Dim ColNum As Integer
        ColNum = 0
        ' The flag picks which column PolegjzsClass works with: 1 for HXQZS, 0 otherwise.
        If isHxqzs Then
            ColNum = 1
        End If
        Dim curCalBase As RebarEngine.Calculate.CalBase = PublicMethod.ElemTurnCalBase(sysEle)
        Dim curPoleClass As New RebarFunc.PolegjzsClass
        curPoleClass.Init(curCalBase, issPro, ColNum, colValues)
        ' A limb id of 0 means no graphic exists yet. A new one is created for this puid, and its
        ' returned id is the one saved.
        If limbId = 0 Then '//这个字段已经存，但图形为空的情形
            '//添加图形信息
            limbId = curPoleClass.CreateNewPoleLimbGragh(curCalBase, pubid, issPro)

        End If
        '//更新实例表 
        curPoleClass.SaveIns(limbId, pubid, isHxqzs, issPro)
    End Sub
    ''' <summary>
    ''' Builds typed rebar rows for every selected source row and appends them to
    ''' TableRebarDataList, which is not cleared here. The valid and error counts are updated
    ''' afterwards.
    ''' </summary>
    Private Sub Loadgrddest()
        ' With no source rows the method ends before the destination grid is cleared and before
        ' the counts are updated.
        If grdSrcData.Rows Is Nothing OrElse grdSrcData.Rows.Count = 0 Then
            Exit Sub
        End If
        grddestData.DataSource = Nothing
        For i As Integer = 0 To grdSrcData.RowCount - 1
            Dim tagId = grdSrcData.Rows(i).Cells(0).Value
            ' Rows whose second cell is True are skipped, and so are rows without a tag id in the
            ' first cell.
            If grdSrcData.Rows(i).Cells(1).Value OrElse tagId Is Nothing Then
                Continue For
            End If

            ' Only rows whose tag id text is listed in rowIndexList are converted.
            If Not rowIndexList.Contains(tagId.ToString) Then
                Continue For
            End If

            ' The table kind is matched with Contains here, while the other methods need the exact
            ' text. Both kinds load their data through GetPoleRebarData.
            If ComboBoxLX.Text.Contains("柱钢筋表") Then
                Dim focusRebar As PoleRebarTableDataClass = Nothing
                Dim tempRebar As New RebarTableDataClass
                ' When GetPoleRebarData returns False for a row, that row is skipped and nothing
                ' is added for it.
                Dim isR = GetPoleRebarData(i, tagId.ToString, tempRebar)
                If Not isR Then Continue For
                focusRebar = New PoleRebarTableDataClass(m_doc, tempRebar)
                focusRebar.TagId = tagId.ToString()
                ' The tag id is copied onto the new row object, which links it back to its source
                ' grid row.
                TableRebarDataList.Add(focusRebar)
            ElseIf ComboBoxLX.Text.Contains("梁钢筋表") Then
                Dim focusRebar As BeamRebarTableDataClass = Nothing
                Dim tempRebar As New RebarTableDataClass
                Dim isR = GetPoleRebarData(i, tagId.ToString, tempRebar)
                If Not isR Then Continue For
                focusRebar = New BeamRebarTableDataClass(m_doc, tempRebar)
                focusRebar.TagId = tagId.ToString()
                TableRebarDataList.Add(focusRebar)
            End If
        Next
        ''设置合法性的数量
        SetRightAndErrCount()
    End Sub
End Class
