' Exports quantity-takeoff results to a .sl XML file, letting the user pick result sets in
' CheckListgcl and component categories in TreeViewCom. On confirm, the tree's checked leaves fill
' ClassNameCol and classTypeCol, and Outsl builds the XML header and project attributes. AddFolder
' then loads the result collections once through GetDataClass and filters them with AddCol,
' optionally merging grid beams in CombingGrid. It groups the rows by fb_name and category in
' GetGroupList and hands each group to a node writer. The mode value decides between the
' bill-based and the quota-based path throughout.
Imports report.PubJssClass
Imports Func
Public Class ShouGaoForm

    ''' <summary>
    ''' Pricing mode: 0 takes the bill (qd) path with four list options, and any other value takes
    ''' the quota (de) path with two.
    ''' </summary>
    Private mode As Integer
    Private prjname As String
    ''' <summary>
    ''' Guards GetDatas so the result collections are filled only on the first export of this form
    ''' instance; later exports reuse them.
    ''' </summary>
    Private isFirst As Boolean = True
    ''' <summary>
    ''' Eight result collections of DataResluts, four computed and four prefixed sg for manual
    ''' entries, plus addfloorCol, all filled together by GetDataClass.GetDataResluts.
    ''' </summary>
    Public qdkResultCol As New Collection
    Public DekResultCol As New Collection
    Public CsqdResultcol As New Collection
    Public CsdeResultCol As New Collection
    Public sgqdkResultCol As New Collection
    Public sgDekResultCol As New Collection
    Public sgCsqdResultcol As New Collection
    Public sgCsdeResultCol As New Collection
    ''' <summary>
    ''' Passed as-is to ShouGaoQDClass nodes on the bill path only.
    ''' </summary>
    Public addfloorCol As New Collection

    ''' <summary>
    ''' Keys are component class names whose rows may be merged across grids when CheckGridCom is
    ''' checked; filled in Load and cleared on close.
    ''' </summary>
    Public GridCptClass As New Collection '定义要合并的构建类

    ''' <summary>
    ''' Keyed and valued by leaf text; AddCol keeps only rows whose cptclass is a key here.
    ''' </summary>
    Public ClassNameCol As New Collection '定义要提取的构建名称
    ''' <summary>
    ''' Maps a leaf class name (key) to its parent category text (value); GetGroupList and AddFolder
    ''' use it to turn cptclass into a category.
    ''' </summary>
    Public classTypeCol As New Collection

    Private IsLeveTow As Boolean = False
    Private IsLeveOne As Boolean = False

    ''' <summary>
    ''' Builds the category tree first, then fills the option list whose item count (4 or 2) is what
    ''' GetListByQd and GetListByde check before reading the check states.
    ''' </summary>
    Private Sub ShouGaoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        InitNode()
        ' The mode value left after this call picks both the option list here and the XML branches
        ' later.
        GetMode(mode)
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
        ' Every option starts checked.
        BtnAll_Click(Nothing, Nothing)
        ' Beam classes registered for grid merging; each key must be unique or Collection.Add
        ' throws.
        GridCptClass.Add("基础梁", "基础梁")
        GridCptClass.Add("框架梁", "框架梁")
        GridCptClass.Add("次梁", "次梁")
        GridCptClass.Add("独立梁", "独立梁")
        GridCptClass.Add("连梁", "连梁")
    End Sub

    Private Sub BtnAll_Click(sender As Object, e As EventArgs) Handles BtnAll.Click
        ' Guard keeps the loop from running when the list is empty; BtnNotAll mirrors this with
        ' False.
        If CheckListgcl.Items.Count = 0 Then Exit Sub
        For i As Integer = 0 To CheckListgcl.Items.Count - 1
            CheckListgcl.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub BtnNotAll_Click(sender As Object, e As EventArgs) Handles BtnNotAll.Click
        If CheckListgcl.Items.Count = 0 Then Exit Sub
        For i As Integer = 0 To CheckListgcl.Items.Count - 1
            CheckListgcl.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Clears the result collections and the merge class list when the form closes.
    ''' </summary>
    Private Sub ShouGaoForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()
        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()
        GridCptClass.Clear()
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the selection from the tree: only checked third-level nodes count, and a leaf's
    ''' text must be unique across categories because it is the collection key.
    ''' </summary>
    Private Sub GetClassNameCol()
        classTypeCol.Clear()
        ClassNameCol.Clear()
        Dim ndone As TreeNode = TreeViewCom.Nodes(0)
        For i As Integer = 0 To ndone.Nodes.Count - 1
            Dim ndtwo As TreeNode = ndone.Nodes(i)
            For j As Integer = 0 To ndtwo.Nodes.Count - 1
                ' The manual category has no children, so this inner loop adds nothing for it.
                If Not ndtwo.Nodes(j).Checked Then Continue For
                ClassNameCol.Add(ndtwo.Nodes(j).Text, ndtwo.Nodes(j).Text)
                classTypeCol.Add(ndtwo.Text, ndtwo.Nodes(j).Text)
            Next
        Next
        ' The last child of the root is the manual category added at the end of InitNode; it is
        ' handled by its own check because it has no leaves.
        If ndone.Nodes(ndone.Nodes.Count - 1).Checked Then
            ClassNameCol.Add("手工", "手工")
            classTypeCol.Add("手工", "手工")
        End If
    End Sub

    ''' <summary>
    ''' Export entry point; it stops early with a message when no leaf or manual node is checked, so
    ''' Outsl never runs with an empty filter.
    ''' </summary>
    Private Sub BtnYes_Click(sender As Object, e As EventArgs) Handles BtnYes.Click
        GetClassNameCol()
        If ClassNameCol.Count = 0 Then
            MsgBox("没有选择导入的构件", MsgBoxStyle.Information, "算量")
            Exit Sub
        End If
        ' prjname, as left by GetPrj, becomes the default file name.
        GetPrj(prjname, Nothing, Nothing, Nothing)
        Dim sf As New SaveFileDialog
        sf.Filter = "晨曦17手稿算量文件(*.sl)|*.sl"
        sf.DefaultExt = "sl"
        sf.Title = "导出晨曦17手稿算量文件"
        sf.FileName = prjname
        ' Cancel leaves the file system untouched.
        If sf.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        ' The file is opened afterwards only when the export returned True and CheckOpen is
        ' ticked.
        If Outsl(sf.FileName) Then
            MsgBox("导出完成！", MsgBoxStyle.Information, "算量")
            If CheckOpen.Checked Then
                Dim fileopen As New OpenFileClass
                fileopen.init(".sl", "晨曦算量2017文件")
                fileopen.OpenFilePath(sf.FileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only after doc.Save succeeds; a save error shows a message and returns False,
    ''' and the progress marquee is stopped in Finally on every exit.
    ''' </summary>
    Private Function Outsl(ByVal fileName As String) As Boolean
        Dim wait As New MarqueeProgressClass
        wait.StartProgress("正在导出数据")
        Try
            Dim doc As New Xml.XmlDocument()
            ' The declaration names GB2312, so doc.Save writes the file in that encoding.
            Dim xmldecl As Xml.XmlNode = doc.CreateXmlDeclaration("1.0", "GB2312", "")
            doc.AppendChild(xmldecl)
            ' Root attributes: jjlx reflects mode, and CXZYLB carries a fixed literal.
            Dim root As Xml.XmlElement = doc.CreateElement("", "prject", "")
            root.SetAttribute("gcid", "")
            If mode = 0 Then
                root.SetAttribute("jjlx", "工程量清单计价")
            Else
                root.SetAttribute("jjlx", "工程量定额计价")
            End If
            root.SetAttribute("CXZYLB", "7A4C561E71496B09")
            doc.AppendChild(root)

            ' Add prjecttree element.
            Dim prjecttreeElem As Xml.XmlElement = doc.CreateElement("", "prjecttree", "")
            prjecttreeElem.SetAttribute("name", prjname)
            root.AppendChild(prjecttreeElem)

            ' Add attribs element.
            Addattribs(prjecttreeElem)

            '添加单项工程节点
            AddFolder(prjecttreeElem)

            ' Save failure is treated as the target file being locked by another program.
            Try
                doc.Save(fileName)
            Catch
                MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出.sl文件")
                Return False
            End Try
            Return True

        Finally
            wait.EndProgress()
        End Try

    End Function

    ''axis是导出在图纸中的，应该不用添加
    Private Sub AddAxis(ByRef xmlelem As Xml.XmlElement)
        ' Writes an empty axis skeleton with titles, rows and calcvarlist children.
        Dim doc As Xml.XmlDocument = xmlelem.OwnerDocument
        Dim AxisElem As Xml.XmlElement = doc.CreateElement("", "axis", "")
        xmlelem.AppendChild(AxisElem)

        Dim titlesElem As Xml.XmlElement = doc.CreateElement("", "titles", "")
        AxisElem.AppendChild(titlesElem)

        Dim rowsElem As Xml.XmlElement = doc.CreateElement("", "rows", "")
        AxisElem.AppendChild(rowsElem)

        Dim calcvarlistElem As Xml.XmlElement = doc.CreateElement("", "calcvarlist", "")
        AxisElem.AppendChild(calcvarlistElem)

    End Sub

    ''groupdata 数据是自动生成的，不添加节点
    Private Sub Addgroupdata(ByRef xmlelem As Xml.XmlElement)
        ' Appends an empty groupdata element.
        Dim doc As Xml.XmlDocument = xmlelem.OwnerDocument
        Dim groupdataElem As Xml.XmlElement = doc.CreateElement("", "groupdata", "")
        xmlelem.AppendChild(groupdataElem)

    End Sub
    ''calcdata 不需要添加，导入时自动计算
    Private Sub Addcalcdata(ByRef xmlelem As Xml.XmlElement)
        ' Appends a calcdata element holding empty calcitems and tablecalcitems.
        Dim doc As Xml.XmlDocument = xmlelem.OwnerDocument
        Dim calcdataElem As Xml.XmlElement = doc.CreateElement("", "calcdata", "")
        xmlelem.AppendChild(calcdataElem)

        Dim calcitemsElem As Xml.XmlElement = doc.CreateElement("", "calcitems", "")
        calcdataElem.AppendChild(calcitemsElem)

        Dim tablecalcitemsElem As Xml.XmlElement = doc.CreateElement("", "tablecalcitems", "")
        calcdataElem.AppendChild(tablecalcitemsElem)
    End Sub

    ''' <summary>
    ''' Adds attribs/attriblist under the given element, then fills items from the first row of
    ''' prj_project. If the query fails or returns no rows, the empty attriblist stays in the
    ''' document.
    ''' </summary>
    Private Sub Addattribs(ByRef xmlelem As Xml.XmlElement)
        Dim doc As Xml.XmlDocument = xmlelem.OwnerDocument
        Dim attribsElem As Xml.XmlElement = doc.CreateElement("", "attribs", "")
        xmlelem.AppendChild(attribsElem)

        Dim attriblistElem As Xml.XmlElement = doc.CreateElement("", "attriblist", "")
        attribsElem.AppendChild(attriblistElem)

        'sql语句
        Dim sql As String = "select * from prj_project"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' SqlParameters is shared on g_db, so it is cleared before this parameterless query.
        If Not g_db.QueryInterfacePara(sql, ds, "查询工程信息出错") Then Exit Sub
        If Not ds Is Nothing Then
            ' Only row 0 is read; with several project rows, the extra rows are ignored.
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            Dim itemElem As Xml.XmlElement = doc.CreateElement("", "item", "")
            itemElem.SetAttribute("name", "Gcmc")
            itemElem.SetAttribute("value", ds.Tables(0).Rows(0)("name"))
            itemElem.SetAttribute("caption", "工程名称")
            attriblistElem.AppendChild(itemElem)

            itemElem = doc.CreateElement("", "item", "")
            itemElem.SetAttribute("name", "Jmc")
            itemElem.SetAttribute("value", ds.Tables(0).Rows(0)("area"))
            itemElem.SetAttribute("caption", "建筑面积")
            attriblistElem.AppendChild(itemElem)

            itemElem = doc.CreateElement("", "item", "")
            itemElem.SetAttribute("name", "Bzdw")
            itemElem.SetAttribute("value", ds.Tables(0).Rows(0)("writeunit"))
            itemElem.SetAttribute("caption", "编制单位")
            attriblistElem.AppendChild(itemElem)

            itemElem = doc.CreateElement("", "item", "")
            itemElem.SetAttribute("name", "Bzr")
            itemElem.SetAttribute("value", ds.Tables(0).Rows(0)("writer"))
            itemElem.SetAttribute("caption", "编制人")
            attriblistElem.AppendChild(itemElem)

            itemElem = doc.CreateElement("", "item", "")
            itemElem.SetAttribute("name", "Jsdw")
            itemElem.SetAttribute("value", ds.Tables(0).Rows(0)("createunit"))
            itemElem.SetAttribute("caption", "建设单位")
            attriblistElem.AppendChild(itemElem)

            itemElem = doc.CreateElement("", "item", "")
            itemElem.SetAttribute("name", "Jjlx")
            ' Same mode rule as the root jjlx attribute, though the non-zero wording here differs;
            ' the items attribute lists the two allowed choices.
            If mode = 0 Then
                itemElem.SetAttribute("value", "工程量清单计价")
            Else
                itemElem.SetAttribute("value", "定额计价")
            End If
            itemElem.SetAttribute("caption", "计价类型")
            itemElem.SetAttribute("items", "工程量清单计价,定额计价")
            attriblistElem.AppendChild(itemElem)

        End If

    End Sub

    ''是添加一个构件的节点
    Private Sub Addrefer(ByRef xmlelem As Xml.XmlElement)
        ' Appends one empty refer element.
        Dim doc As Xml.XmlDocument = xmlelem.OwnerDocument
        Dim referElem As Xml.XmlElement = doc.CreateElement("", "refer", "")
        xmlelem.AppendChild(referElem)

    End Sub

    ''Hztj 可能不用添加
    Private Sub AddHztj(ByRef xmlelem As Xml.XmlElement)
        ' Appends hztj with a single tj1 condition carrying fixed LB and PRIFIX values.
        Dim doc As Xml.XmlDocument = xmlelem.OwnerDocument
        Dim hztjElem As Xml.XmlElement = doc.CreateElement("", "hztj", "")
        xmlelem.AppendChild(hztjElem)

        Dim tjElem As Xml.XmlElement = doc.CreateElement("", "tj1", "")
        tjElem.SetAttribute("LB", "全部")
        tjElem.SetAttribute("PRIFIX", "2")
        hztjElem.AppendChild(tjElem)
    End Sub

    ''' <summary>
    ''' Builds a single top Folder, then one child Folder per fb_name in first-seen order, and one
    ''' node writer per category group inside it. The steps must run in this order: GetDatas fills
    ''' the collections, the list builder filters them, and GetGroupList groups them.
    ''' </summary>
    Private Sub AddFolder(ByRef xmlelem As Xml.XmlElement)
        Dim doc As Xml.XmlDocument = xmlelem.OwnerDocument
        Dim firstfolder As Xml.XmlElement = doc.CreateElement("", "Folder", "")
        firstfolder.SetAttribute("name", "单项工程")
        xmlelem.AppendChild(firstfolder)
        ' Must run before the list builders, which read the collections it fills.
        GetDatas()
        Dim list As New ArrayList
        If mode = 0 Then
            Me.GetListByQd(CheckFs.Checked, CheckZero.Checked, CheckGridCom.Checked, list)
            Dim fbnamecol As Collection = Nothing
            Dim groupCol As Collection = Nothing
            GetGroupList(list, fbnamecol, groupCol)
            ' GetGroupList leaves groupCol as Nothing when the filtered list is empty, so the file
            ' keeps only the empty top folder.
            If groupCol Is Nothing Then Exit Sub
            For i As Integer = 1 To fbnamecol.Count
                Dim doc1 As Xml.XmlDocument = xmlelem.OwnerDocument
                Dim folder As Xml.XmlElement = doc1.CreateElement("", "Folder", "")
                folder.SetAttribute("name", fbnamecol(i))
                firstfolder.AppendChild(folder)

                ' Each value is a Collection of ArrayLists keyed by category name, built in
                ' GetGroupList.
                Dim fbcol As Collection = groupCol(CStr(fbnamecol(i)))
                If fbcol.Count = 0 Then Continue For
                For j As Integer = 1 To fbcol.Count
                    Dim nodeadd As New ShouGaoQDClass
                    nodeadd.init(fbcol(j))
                    ' init is called before this empty-group check, so it sees empty groups too.
                    If CType(fbcol(j), ArrayList).Count = 0 Then Continue For
                    Dim cptclass As String = ""
                    ' The category of the group's first row names the whole group; every row in
                    ' that ArrayList already shares it by construction.
                    cptclass = Me.classTypeCol(CType(CType(fbcol(j), ArrayList)(0), DataResluts).cptclass)
                    ' Only the bill-path writer receives addfloorCol.
                    nodeadd.addfloorcol = Me.addfloorCol
                    nodeadd.AddNodes(fbcol(j), cptclass, folder)
                Next
            Next

        Else
            Me.GetListByde(CheckFs.Checked, CheckZero.Checked, CheckGridCom.Checked, list)
            Dim fbnamecol As Collection = Nothing
            Dim groupCol As Collection = Nothing
            GetGroupList(list, fbnamecol, groupCol)
            If groupCol Is Nothing Then Exit Sub

            For i As Integer = 1 To fbnamecol.Count
                Dim doc1 As Xml.XmlDocument = xmlelem.OwnerDocument
                Dim folder As Xml.XmlElement = doc1.CreateElement("", "Folder", "")
                folder.SetAttribute("name", fbnamecol(i))
                firstfolder.AppendChild(folder)

                Dim fbcol As Collection = groupCol(CStr(fbnamecol(i)))
                If fbcol.Count = 0 Then Continue For
                For j As Integer = 1 To fbcol.Count
                    Dim nodeadd As New ShouGaoDeClass
                    nodeadd.init(fbcol(j))
                    If CType(fbcol(j), ArrayList).Count = 0 Then Continue For
                    Dim cptclass As String = ""
                    cptclass = Me.classTypeCol(CType(CType(fbcol(j), ArrayList)(0), DataResluts).cptclass)
                    nodeadd.AddNodes(fbcol(j), cptclass, folder)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Two-level grouping. groupCol maps fb_name to a Collection keyed by category, and each
    ''' category holds an ArrayList of rows. fbnamecol keeps fb_names in first-seen order, because a
    ''' keyed Collection cannot be walked by key. For example, rows (A, beam), (B, wall) and (A,
    ''' beam) give fbnamecol [A, B] and groupCol A→{beam: 2 rows}, B→{wall: 1 row}.
    ''' </summary>
    Private Sub GetGroupList(ByVal list As ArrayList, ByRef fbnamecol As Collection, ByRef groupCol As Collection)
        ' On an empty list both ByRef outputs keep their incoming value, which AddFolder passes as
        ' Nothing.
        If list.Count = 0 Then Exit Sub
        groupCol = New Collection
        fbnamecol = New Collection
        For i As Integer = 0 To list.Count - 1
            Dim k As DataResluts = list(i)
            Dim fbcol As Collection
            If groupCol.Contains(k.fb_name) Then
                fbcol = groupCol(k.fb_name)
            Else
                fbcol = New Collection
                groupCol.Add(fbcol, k.fb_name)
                fbnamecol.Add(k.fb_name)
            End If
            ' classTypeCol has an entry for every row that survived AddCol, because both are keyed
            ' by the checked leaves; manual rows map to the manual category.
            Dim classname As String = classTypeCol(k.cptclass)
            Dim col As ArrayList
            If fbcol.Contains(classname) Then
                col = fbcol(classname)
            Else
                col = New ArrayList
                fbcol.Add(col, classname)
            End If
            col.Add(k)
        Next
    End Sub

    ''' <summary>
    ''' Bill path. Option 1 includes the bill rows and their quota rows, and otherwise option 0 adds
    ''' bill rows alone. Option 3 or option 2 does the same for measure rows. Computed sets use the
    ''' user's negative, zero and merge flags.
    ''' </summary>
    Private Sub GetListByQd(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByVal iscombine As Boolean, ByRef list As ArrayList)
        If CheckListgcl.Items.Count = 4 Then
            If CheckListgcl.GetItemChecked(1) Then
                AddCol(qdkResultCol, nebn, zerobn, iscombine, list)
                AddCol(DekResultCol, nebn, zerobn, iscombine, list)
                ' Manual rows always keep negatives and are never grid-merged.
                AddCol(sgqdkResultCol, True, zerobn, False, list)
                AddCol(sgDekResultCol, True, zerobn, False, list)
            Else
                If CheckListgcl.GetItemChecked(0) Then
                    AddCol(qdkResultCol, nebn, zerobn, iscombine, list)
                    AddCol(sgqdkResultCol, True, zerobn, False, list)
                End If
            End If

            If CheckListgcl.GetItemChecked(3) Then
                AddCol(CsqdResultcol, nebn, zerobn, iscombine, list)
                AddCol(CsdeResultCol, nebn, zerobn, iscombine, list)
                AddCol(sgCsqdResultcol, True, zerobn, False, list)
                AddCol(sgCsdeResultCol, True, zerobn, False, list)
            ElseIf CheckListgcl.GetItemChecked(2) Then
                AddCol(CsqdResultcol, nebn, zerobn, iscombine, list)
                ' In the measure-bill-only case the manual rows also keep near-zero values
                ' regardless of CheckZero.
                AddCol(sgCsqdResultcol, True, True, False, list)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Quota path: option 0 covers the quota rows and option 1 the measure quota rows, each joined
    ''' by its manual counterpart.
    ''' </summary>
    Private Sub GetListByde(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByVal iscombine As Boolean, ByRef list As ArrayList)
        If CheckListgcl.Items.Count = 2 Then
            If CheckListgcl.GetItemChecked(0) Then
                AddCol(DekResultCol, nebn, zerobn, iscombine, list)
                AddCol(sgDekResultCol, True, zerobn, False, list)
            End If

            If CheckListgcl.GetItemChecked(1) Then
                AddCol(CsdeResultCol, nebn, zerobn, iscombine, list)
                AddCol(sgCsdeResultCol, True, zerobn, False, list)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends filtered rows from col to list. Rows outside ClassNameCol are dropped. When
    ''' iscombine is on, rows of a GridCptClass class are held back per class and merged by
    ''' CombingGrid; all other rows are appended straight away in collection order.
    ''' </summary>
    Public Sub AddCol(ByVal col As Collection, ByVal nebn As Boolean, ByVal ZeroBn As Boolean, ByVal iscombine As Boolean, ByRef list As ArrayList)
        Dim gridCol As New Collection
        For Each a As DataResluts In col
            If Not ClassNameCol.Contains(a.cptclass) Then Continue For
            ' With nebn False, a result of -2 is dropped. With ZeroBn False, any |result| below
            ' 0.0005 is dropped, for example -0.0003 or 0.0004, even when negatives are allowed.
            If (a.result < 0 And Not nebn) Or (Math.Abs(a.result) < 0.0005 And Not ZeroBn) Then Continue For
            If iscombine Then
                If GridCptClass.Contains(a.cptclass) Then
                    If gridCol.Contains(a.cptclass) Then
                        DirectCast(gridCol(a.cptclass), ArrayList).Add(a)
                    Else
                        Dim arl As New ArrayList
                        arl.Add(a)
                        gridCol.Add(arl, a.cptclass)
                    End If
                Else
                    list.Add(a)
                End If
            Else
                list.Add(a)
            End If


        Next
        ' Held-back grid rows are appended only after the loop, so they follow the unmerged rows
        ' in the list.
        If iscombine Then
            CombingGrid(gridCol, list)
        End If


    End Sub

    ''' <summary>
    ''' For each grid class, sorts its rows with GridReverserClass and then walks them once, merging
    ''' runs of adjacent rows that agree on qd_no, value, floorfrom, Gj_name, remark, TQD and pfid.
    ''' A merged run keeps the first row, summing the results and joining the formulas with grid
    ''' descriptions. Example: sorted A, B, C where only A and B match. B folds into A, giving
    ''' result A+B and formula "【A(descA)】fA+【B(descB)】fB". C then emits the merged A and starts a
    ''' new run, and as the last row C is emitted alone.
    ''' </summary>
    Private Sub CombingGrid(ByVal gridCol As Collection, ByRef list As ArrayList)
        If gridCol Is Nothing Then Exit Sub
        If gridCol.Count = 0 Then Exit Sub
        Dim gridreverser As New GridReverserClass
        Dim entityA As New DataResluts
        Dim formula As String, valuedou As Double
        Dim position As String
        For j As Integer = 1 To gridCol.Count
            Dim arl As ArrayList = gridCol(j)
            ' Merging only joins neighbours, so matching rows must be sorted next to each other by
            ' this comparer.
            arl.Sort(gridreverser)
            entityA = CType(arl(0), DataResluts)
            formula = entityA.formula
            valuedou = entityA.result
            position = entityA.position
            ' Counts the rows in the current run; 1 means nothing has been merged yet.
            Dim gridnum As Integer = 1
            If arl.Count = 1 Then
                list.Add(entityA)
            Else
                For k As Integer = 1 To arl.Count - 1
                    Dim entityB As DataResluts = arl(k)
                    ' All seven fields must be equal for a row to join the current run.
                    If entityA.qd_no = entityB.qd_no And entityA.value = entityB.value And entityA.floorfrom = entityB.floorfrom And _
                        entityA.Gj_name = entityB.Gj_name And entityA.remark = entityB.remark And entityA.TQD = entityB.TQD And entityA.pfid = entityB.pfid Then
                        valuedou += entityB.result
                        ' The run takes the position of a member whose fid equals its pfid;
                        ' otherwise the run start's position stays.
                        If entityB.fid = entityB.pfid Then
                            position = entityB.position
                        End If
                        ' The first merge rewrites the formula with both grid descriptions; later
                        ' merges append one term each.
                        If gridnum = 1 Then
                            Dim Gridname1 As String = Me.GetGirdMS(entityA.Gj_id)
                            Dim Gridname2 As String = Me.GetGirdMS(entityB.Gj_id)
                            formula = "【" & entityA.Gj_name & "(" & Gridname1 & ")】" & entityA.formula & "+【" & entityB.Gj_name & "(" & Gridname2 & ")】" & entityB.formula
                        Else
                            Dim Gridname2 As String = Me.GetGirdMS(entityB.Gj_id)
                            formula = formula & "+【" & entityB.Gj_name & "(" & Gridname2 & ")】" & entityB.formula
                        End If
                        gridnum += 1
                    Else
                        ' A non-matching row closes the run. The first row's fields are
                        ' overwritten with the accumulated values only when something was merged.
                        If gridnum = 1 Then
                            list.Add(entityA)
                        Else
                            entityA.formula = formula
                            entityA.result = valuedou
                            entityA.position = position
                            list.Add(entityA)
                        End If
                        ' The current row becomes the start of the next run.
                        entityA = entityB
                        formula = entityA.formula
                        valuedou = entityA.result
                        position = entityA.position
                        gridnum = 1
                    End If
                    ' After the last row, the still-open run is flushed; otherwise it would be
                    ' lost, because the loop only emits on a mismatch.
                    If k = arl.Count - 1 Then
                        If gridnum = 1 Then
                            list.Add(entityA)
                        Else
                            entityA.formula = formula
                            entityA.result = valuedou
                            entityA.position = position
                            list.Add(entityA)
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks up the description text of a component item by id; it returns an empty string when the
    ''' query fails or finds no row.
    ''' </summary>
    Public Function GetGirdMS(ByVal id As Integer) As String
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim strresult As String = ""
        sql = "select descript from pub_cpt_item where id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, ds, "查询公共构件出错") Then Return strresult
        ' Short-circuit OrElse keeps Tables(0) from being read when ds is Nothing.
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Return strresult
        strresult = ds.Tables(0).Rows(0).Item(0)
        ds.Dispose()
        ds = Nothing
        Return strresult
    End Function

    ''' <summary>
    ''' Loads all nine collections in one GetDataClass call using the current mode, then sets
    ''' isFirst so later calls skip the load.
    ''' </summary>
    Private Sub GetDatas()
        If isFirst Then
            Dim k As New GetDataClass
            k.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorCol)
            isFirst = False
        End If
    End Sub

    ''' <summary>
    ''' Builds a three-level checked tree: a root node, one category per pub_cpt_type row in id
    ''' order with its pub_cpt_class children, and a final manual category with no children.
    ''' GetClassNameCol relies on this shape and on the manual node being last.
    ''' </summary>
    Private Sub InitNode()
        TreeViewCom.Nodes.Clear()
        Dim node As TreeNode = TreeViewCom.Nodes.Add("所有构件")
        node.Checked = True
        Dim row As DataRow
        Dim nodeson As TreeNode
        '读取3级数据
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", ds, "查询图层信息") Then Exit Sub
        For Each row In ds.Tables(0).Rows
            nodeson = node.Nodes.Add(CStr(row("cpttype")))
            nodeson.Checked = True
            Call AddSubNode(nodeson, row("id"))
        Next
        ' Added after the database categories so it is always the root's last child.
        nodeson = node.Nodes.Add("手工")
        nodeson.Checked = True
        node.Expand()
    End Sub

    ''' <summary>
    ''' Adds one checked child per pub_cpt_class row whose pid matches the category id.
    ''' </summary>
    Private Sub AddSubNode(ByRef PNode As TreeNode, ByVal pid As Integer)
        Dim ds As DataSet = Nothing
        Dim subnd As TreeNode
        Dim pchildbn As Boolean = True

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)

        If Not g_db.QueryInterfacePara("select typename from pub_cpt_class where pid=?", ds, "查询图层信息出错！") Then Exit Sub
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            subnd = New TreeNode
            subnd.Checked = True
            subnd.Text = ds.Tables(0).Rows(i)("typename")
            PNode.Nodes.Add(subnd)
        Next

    End Sub

    ''' <summary>
    ''' Cascades a check change downward. Setting a child's Checked raises AfterCheck again for that
    ''' child, so a root change reaches the leaves both through the nested loop and through the
    ''' level-1 recursion. Level-2 changes do not propagate.
    ''' </summary>
    Private Sub TreeViewCom_Aftercheck(sender As Object, e As TreeViewEventArgs) Handles TreeViewCom.AfterCheck
        Dim nd1 As TreeNode = e.Node
        If nd1.Level = 0 Then
            IsLeveOne = True
            Dim nd2 As TreeNode = Nothing, nd3 As TreeNode = Nothing
            For Each nd2 In nd1.Nodes
                ' Each assignment here re-enters this handler at level 1.
                nd2.Checked = nd1.Checked
                For Each nd3 In nd2.Nodes
                    nd3.Checked = nd2.Checked
                Next
            Next
            IsLeveOne = False
        ElseIf nd1.Level = 1 Then
            IsLeveTow = True
            Dim nd2 As TreeNode = Nothing
            For Each nd2 In nd1.Nodes
                nd2.Checked = nd1.Checked
            Next
            IsLeveTow = False
        ElseIf nd1.Level = 2 Then
            Exit Sub
        End If
    End Sub
End Class
