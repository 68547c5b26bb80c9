' Builds the rebar report grid when the form loads. It assembles a SQL query from the floor and
' classification selections, or uses a SqlText set beforehand, reads the rebar lines and keeps
' only the levels of the current document. Rows are grouped per level by component id plus floor
' number, then by a signature of their display fields, and summed into root counts and weight or
' length in ReportTable. A last pass merges components on the same floor whose signature sets
' match into one labelled block before binding the grid. The print button and the custom sort read
' ReportTable and its ordering column afterwards, and the public fields must be set before Load
' runs.
Imports CadLib
Imports RebarEngine
Imports RebarEngine.Calculate
Imports SqlDbOperating

Public Class Form4
    ''' <summary>
    ''' Final grid source. Load fills it, then replaces it with a regrouped copy, and Button1 prints
    ''' whatever it holds at that time.
    ''' </summary>
    Public ReportTable As New DataTable
    ''' <summary>
    ''' Only when this is True and IsSelect is False does Load build SqlText itself; otherwise the
    ''' caller must have set SqlText.
    ''' </summary>
    Public IsShow As Boolean = False '是否预览
    ''' <summary>
    ''' 1-based Collection of floor ids, each quoted with single quotes doubled into the floorId IN
    ''' list; if it is empty, Load ends before the grid is bound.
    ''' </summary>
    Public FloorIdCol As New Collection
    Public ClassNames As New Collection
    ''' <summary>
    ''' Classification name to its LiangGuiId values. Key 不分类 is skipped, key 立筋 adds a fixed
    ''' filter, and a value 不分钢筋 also admits LiangGuiId '1'. For Revit reports only the keys are
    ''' used.
    ''' </summary>
    Public ClassFloorMap As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Load always appends an order by on a.Id to this text, so text supplied from outside must be
    ''' a query that can take that clause at its end.
    ''' </summary>
    Public SqlText As String = ""
    ''' <summary>
    ''' Turns on the LeftLength filter, whose direction and threshold come from FlSelectIndex.
    ''' </summary>
    Public IsHeightFilterOn As Boolean = False '是否分离
    Public IsSelect As Boolean = False
    Public isRevitReport As Boolean = False '是否是Revit过来的报表
    ''' <summary>
    ''' When True, row scanning stops once more than 100 distinct component-and-floor keys are
    ''' collected, counted over all levels together.
    ''' </summary>
    Public IsPreviewLimited As Boolean = False
    ''' <summary>
    ''' Switches every total from weight in Kg (column 10) to length in metres, computed as single
    ''' length times count.
    ''' </summary>
    Public IsLength As Boolean = False
    ''' <summary>
    ''' Thresholds applied to LeftLength: 1 keeps values above 10, 2 keeps 26.34 and above, -1 keeps
    ''' 10 and below, -2 keeps below 26.34; any other value keeps every row.
    ''' </summary>
    Public FlSelectIndex As Integer = 0 '1代表>一级筋，2代表三级筋，-1小于一级筋,-2小于三级筋
    ''' <summary>
    ''' Works in three passes: group the query rows per level, emit one report row per signature
    ''' group with its totals, then merge matching components per floor into ndt.
    ''' </summary>
    Public Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim zhubiqDdic As New Dictionary(Of String, List(Of Data.DataRow)) '主筋对应的所有锚固弯钩
        Dim fujinqDic As New Dictionary(Of String, List(Of Data.DataRow)) '每种附加筋对应的所有弯钩
        ' Fills both hook dictionaries, which are later passed to every bitmap drawn for a report
        ' row.
        DrawBitmapClass.GetRebarGraphy(zhubiqDdic, fujinqDic)
        Dim dtdylist As List(Of CalLevel) = New List(Of CalLevel)
        ' Only levels returned here produce report rows; query rows on other floor ids are never
        ' selected.
        dtdylist = PubModule.CalDoc.LevelMgr.GetLevels()
        ' Column order matters: the merge pass reads columns by position (19 floor number, 26, 27
        ' and 28 SumWeight), so inserting or moving a column here shifts those indexes.
        ReportTable.Columns.Add(GridColumn2.FieldName, GetType(Integer)) '序号
        ReportTable.Columns.Add(GridColumn1.FieldName, GetType(Integer)) '钢筋信息唯一id
        ReportTable.Columns.Add(GridColumn21.FieldName, GetType(String)) '立筋钢筋规格
        ReportTable.Columns.Add(GridColumn5.FieldName, GetType(String)) '钢筋规格
        ReportTable.Columns.Add(GridColumn6.FieldName, GetType(Byte())) '钢筋示意图
        ReportTable.Columns.Add(GridColumn11.FieldName, GetType(String)) '关系式
        ReportTable.Columns.Add(GridColumn7.FieldName, GetType(Integer)) '根数
        ReportTable.Columns.Add(GridColumn8.FieldName, GetType(String)) '单根长度
        ReportTable.Columns.Add(GridColumn10.FieldName, GetType(Double)) '总重
        ReportTable.Columns.Add(GridColumn3.FieldName, GetType(String)) '钢筋编号
        ReportTable.Columns.Add(GridColumn4.FieldName, GetType(String)) '钢筋名称
        ' HoleDiameter3 has no grid column, but the signature pass converts it to Double, so it
        ' needs numeric text.
        ReportTable.Columns.Add("HoleDiameter3", GetType(String))
        ReportTable.Columns.Add("HoleSpace3", GetType(Double))
        ReportTable.Columns.Add(GridColumn9.FieldName, GetType(Integer)) '单重
        ReportTable.Columns.Add(GridColumn12.FieldName, GetType(String)) '圆孔直径1
        ReportTable.Columns.Add(GridColumn13.FieldName, GetType(Integer)) '圆孔间距1
        ReportTable.Columns.Add(GridColumn14.FieldName, GetType(Integer)) '圆孔直径2
        ReportTable.Columns.Add(GridColumn15.FieldName, GetType(Integer)) '圆孔间距2
        ReportTable.Columns.Add(GridColumn16.FieldName, GetType(String)) '直径
        ReportTable.Columns.Add(GridColumn17.FieldName, GetType(String)) '楼层号
        ReportTable.Columns.Add(GridColumn18.FieldName, GetType(String)) '用钢材质
        ReportTable.Columns.Add(GridColumn19.FieldName, GetType(Integer)) '配件编号
        ReportTable.Columns.Add(GridColumn20.FieldName, GetType(String)) '立筋编号
        ReportTable.Columns.Add(GridColumn22.FieldName, GetType(String)) '横筋钢筋规格
        ReportTable.Columns.Add(GridColumn23.FieldName, GetType(String)) '弯折横筋规格
        ReportTable.Columns.Add(GridColumn24.FieldName, GetType(String)) '排序
        ReportTable.Columns.Add(GridColumn26.FieldName, GetType(String)) '构件数量
        ReportTable.Columns.Add(GridColumn25.FieldName, GetType(String)) '钢筋钢号
        ' SumWeight holds the component group total as text and is read back by position 28 in the
        ' merge pass.
        ReportTable.Columns.Add("SumWeight", GetType(String))
        ' Receives the creation counter dcou; GridView1_CustomColumnSort sorts GridColumn24 by
        ' this column.
        ReportTable.Columns.Add(GridColumn27.FieldName, GetType(Double))
        ReportTable.Columns.Add(GridColumn28.FieldName, GetType(Integer)) '是否一级构件
        Dim ds As New DataSet
        Dim ds2 As New DataSet
        ' Maps each level, with its total label, to that level's collection of component groups.
        Dim dic As New Dictionary(Of RebarReortClass, Collection)
        If Me.IsShow AndAlso Not IsSelect Then
            ' Or evaluates both counts; if either is empty, Load ends with the grid unbound.
            If Me.FloorIdCol.Count = 0 Or Me.ClassFloorMap.Count = 0 Then Exit Sub
            Dim str As String = ""
            Dim str2 As String = ""
            ' Builds 'id1','id2', and the trailing comma is trimmed further down.
            For i As Integer = 1 To Me.FloorIdCol.Count
                str &= "'" & Replace(Me.FloorIdCol(i).ToString, "'", "''") & "',"
            Next
            ' Revit reports filter on the classification names alone; the listed values are not
            ' used.
            If isRevitReport Then
                For Each m As KeyValuePair(Of String, List(Of String)) In Me.ClassFloorMap
                    str2 &= "'" & Replace(m.Key, "'", "''") & "',"
                Next
            Else
                For Each m As KeyValuePair(Of String, List(Of String)) In Me.ClassFloorMap
                    If m.Key = "不分类" Then
                    Else
                        Dim strlist As String = ""
                        ' Set to 1 when 不分钢筋 is among the values; that same number is then
                        ' compared as LiangGuiId '1'.
                        Dim IsAll As Integer = 0
                        For Each n As String In m.Value
                            If n = "不分钢筋" Then
                                IsAll = 1
                            Else
                                strlist += "'" & Replace(n, "'", "''") & "',"
                            End If
                        Next

                        Dim str26 As String = ""
                        If IsAll = 1 Then
                            str26 = " or c.LiangGuiId = '" & IsAll & "'"
                        End If
                        ' The trailing '' literal absorbs the last comma and keeps the list valid
                        ' even when every value was 不分钢筋, e.g. ('a','b','').
                        strlist = "(" & strlist & "" & "'')"
                        ' 立筋 matches on the 立筋 field alone, whatever values are listed for it.
                        If m.Key = "立筋" Then
                            str2 &= If(str2 = "", "", " or ") & "x.系统.立筋='立筋'"
                        Else
                            str2 &= If(str2 = "", "", " or ") & "(x.系统.附加筋分类='" & Replace(m.Key, "'", "''") & "' and (c.LiangGuiId in " & strlist & str26 & "))"
                        End If
                    End If


                Next
            End If

            ' Only the Revit branch leaves a trailing comma in str2, because the other branch
            ' joins its conditions with or.
            If Not str Is Nothing Then
                str = str.TrimEnd(",")
            End If
            If Not str2 Is Nothing Then
                str2 = str2.TrimEnd(",")
            End If
            If Not isRevitReport Then
                ' Rows classified 不分钢筋 are always added to the chosen classes; when nothing else
                ' was chosen, this is the only condition.
                str2 &= If(str2 = "", "", " or ") & "x.系统.系统分类='不分钢筋'"
                ' RealLength prefers WorkingLength and falls back to Length, divided by 1000,
                ' times TotalNum and rounded to 3 places; e.g. 2500 and 4 give 10.
                SqlText = "select (case when a.WorkingLength is not null then round((a.WorkingLength/1000* a.TotalNum),3) else round((cast(a.Length as float)/1000* a.TotalNum),3)  end) as RealLength,  b.RftSpeciName ,d.Name AS SteelGradeName,a.LiangGuiId,x.系统.图元名称,x.系统.ClassId,* from Global_Building_RfctLines a LEft join Global_Model_RftSpeci b on a.RftSpeci = b.Id left  join RfctSln c on a.SlnID = c.SlnId left join Global_SysDict_CommMdlLgFrom d on c.SteelGradeMain  = d.Id left join view_Model_分类系统对照总合表 x on c.ClassId = x.系统. Id and b.RftSpezId = x.系统.钢筋规格 where  floorId in (" & str & ") and (" & str2 & ")"
            Else
                ' Same select, but the classification filter is an IN list of the map keys.
                SqlText = "select (case when a.WorkingLength is not null then round((a.WorkingLength/1000* a.TotalNum),3) else   round((cast(a.Length as float)/1000* a.TotalNum),3)  end) as RealLength, b.RftSpeciName ,d.Name AS SteelGradeName,a.LiangGuiId,x.系统.图元名称,x.系统.ClassId,* from Global_Building_RfctLines a LEft join Global_Model_RftSpeci b on a.RftSpeci = b.Id left  join RfctSln c on a.SlnID = c.SlnId left join Global_SysDict_CommMdlLgFrom d on c.SteelGradeMain = d.Id left join view_Model_分类系统对照总合表 x on c.ClassId = x.系统. Id and b.RftSpezId = x.系统.钢筋规格 where floorId in (" & str & ") and ( x.系统.附加筋分类 in (" & str2 & "))"
            End If
        End If
        ' Appended in every case, including when SqlText came from the caller.
        SqlText &= " order by cast(a.Id as int)"
        Dim dt As New DataSet
        ' Parameters left over from an earlier query are cleared, because this text carries its
        ' values inline.
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(SqlText, ds, Nothing)
        Dim ldic As New Collection
        ' Each level is filtered separately from the single result set; a level adds an entry to
        ' dic only when the query returned any rows.
        For Each dylist As CalLevel In dtdylist
            Dim rows() As DataRow
            If Not ds Is Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count <> 0 Then
                Dim dt2 As DataTable = ds.Tables(0)
                rows = dt2.Select("FloorId='" & dylist.Id & "'")
                ' Keyed by component id followed by floor number; each value is a Collection keyed
                ' by the row signature col that holds its DataRows.
                Dim pdic As New Collection '一个大层对应构件类型和中间构件数集合
                Dim drd As New RebarReortClass
                Dim rfctSum As Double = 0.0
                Dim passRangList As New List(Of Integer)
                Dim floorIdCo As New Collection
                Dim dic3 As New Collection
                For i As Integer = 0 To rows.Length - 1


                    ' Example with FlSelectIndex 2: LeftLength 20 is skipped and 30 is kept; with
                    ' 1 both are kept.
                    If (IsHeightFilterOn) Then
                        Dim leftLength As Double = 0.0
                        ' An empty LeftLength counts as 0, which passes the -1 and -2 filters and
                        ' fails 1 and 2.
                        If Not rows(i)("LeftLength") Is Nothing AndAlso rows(i)("LeftLength").ToString().Length > 0 Then
                            leftLength = rows(i)("LeftLength").ToString()
                        End If
                        If FlSelectIndex = 1 Then
                            If leftLength <= 10.0 Then
                                Continue For
                            End If
                        ElseIf FlSelectIndex = 2 Then
                            If leftLength < 26.34 Then
                                Continue For
                            End If
                        ElseIf FlSelectIndex = -1 Then
                            If leftLength > 10.0 Then
                                Continue For
                            End If
                        ElseIf FlSelectIndex = -2 Then
                            If leftLength >= 26.34 Then
                                Continue For
                            End If
                        End If
                    End If


                    ' DBNull turns into an empty string, so rows lacking text in columns 4, 21, 22
                    ' or 23 are left out of the report entirely.
                    If (Not rows(i)(GridColumn4.FieldName) Is Nothing AndAlso Not rows(i)(GridColumn5.FieldName) Is Nothing AndAlso Not rows(i)(GridColumn21.FieldName) Is Nothing AndAlso Not rows(i)(GridColumn22.FieldName) Is Nothing) And Not rows(i)(GridColumn23.FieldName) Is Nothing AndAlso Not rows(i)(GridColumn4.FieldName).ToString = "" AndAlso Not rows(i)(GridColumn21.FieldName).ToString = "" AndAlso Not rows(i)(GridColumn22.FieldName).ToString = "" AndAlso Not rows(i)(GridColumn23.FieldName).ToString = "" Then
                        Dim kl As String = rows(i)(GridColumn17.FieldName).ToString()
                        Dim counteidtu As String = rows(i)(GridColumn4.FieldName)
                        Dim numitu As String = rows(i)(GridColumn5.FieldName)
                        Dim counteidtujing As String = rows(i)(GridColumn8.FieldName)
                        Dim counteidtujianjv As String = rows(i)("HoleDiameter3")
                        Dim formula As String = ExpressValueUtility.GetReplaceStr(CStr(rows(i)(GridColumn11.FieldName)))
                        Dim counteidtujing2 As String = rows(i)(GridColumn12.FieldName)
                        Dim zhijing As String = rows(i)(GridColumn16.FieldName)
                        Dim gangjinmaizhi As String = rows(i)(GridColumn18.FieldName)
                        Dim lanaspeci As String = rows(i)(GridColumn22.FieldName)
                        Dim dlispeci As String = rows(i)(GridColumn23.FieldName)
                        Dim liangguige As String = rows(i)(GridColumn3.FieldName)
                        Dim totalWeight As Double = rows(i)(GridColumn10.FieldName)
                        Dim compId As Integer = rows(i)(GridColumn20.FieldName)
                        ' Signature of the displayed fields plus the component id; rows that share
                        ' it collapse into one report line with summed counts.
                        Dim col As String = numitu & counteidtujing & counteidtujianjv & formula & counteidtujing2 & zhijing & gangjinmaizhi & lanaspeci & dlispeci & liangguige & CStr(compId) & counteidtu
                        ' Components are kept apart per floor number, so the same id on two floors
                        ' forms two groups.
                        If Not pdic.Contains(compId.ToString + kl) Then
                            Dim cdic As New Collection
                            pdic.Add(cdic, compId.ToString + kl, Nothing, Nothing)
                        End If

                        ' ldic lives outside the level loop, so it counts the keys of all levels
                        ' together for the preview limit.
                        If Not ldic.Contains(compId.ToString + kl) Then
                            ldic.Add("中间构件", compId.ToString + kl, Nothing, Nothing)
                        End If

                        If IsPreviewLimited Then
                            ' Exit For leaves only this level's row loop; later levels still run
                            ' but stop at their first valid row once the count is past 100.
                            If ldic.Count > 100 Then Exit For
                        End If

                        Dim drlist As Collection = pdic(compId.ToString + kl)

                        If drlist.Contains(col) Then
                            Dim datarowlist As List(Of DataRow) = drlist(col)
                            datarowlist.Add(rows(i))
                        Else
                            Dim newList As New List(Of DataRow)
                            newList.Add(rows(i))
                            drlist.Add(newList, col, Nothing, Nothing)
                        End If
                    End If
                Next
                ' This first pass over the groups only totals the level for its floorSum label;
                ' the same sums are computed again below per group.
                Dim clamp As Integer = pdic.Count
                For c As Integer = 1 To clamp
                    Dim sum As Double = 0.0
                    Dim pc As Collection = pdic.Item(c)
                    Dim passcol As New Collection
                    Dim pcou As Integer = 0
                    Dim passcou As Integer = 0
                    Dim pr As DataRow = Nothing
                    Dim lc As Integer = pc.Count
                    For l As Integer = 1 To lc
                        Dim rowList As List(Of DataRow) = pc.Item(l)
                        Dim co As Integer = 0
                        Dim sum2 As Double = 0

                        For Each r As DataRow In rowList
                            pr = r
                            co += CInt(r(GridColumn7.FieldName))
                            If IsLength Then
                                ' Length mode: single length in mm times count, rounded, then
                                ' divided by 1000; 2500 x 4 gives 10 m.
                                sum2 += Math.Round(CDbl(r(GridColumn8.FieldName)) * CInt(r(GridColumn7.FieldName)), 3, MidpointRounding.AwayFromZero) / 1000.0
                            Else
                                sum2 += Math.Round(CDbl(r(GridColumn10.FieldName)), 3, MidpointRounding.AwayFromZero)
                            End If
                        Next
                        Dim compId As Integer = pr(GridColumn20.FieldName)
                        rfctSum += Math.Round(sum2, 3, MidpointRounding.AwayFromZero)

                    Next
                Next
                drd.ld = dylist
                If IsLength Then
                    ' Gives a label such as 总<level name>:12.345(Kg), which later goes into
                    ' GridColumn24 of every row of the level.
                    drd.floorSum = "总" + dylist.Name + ":" + Math.Round(rfctSum, 3, MidpointRounding.AwayFromZero).ToString + "(m)"
                Else
                    drd.floorSum = "总" + dylist.Name + ":" + Math.Round(rfctSum, 3, MidpointRounding.AwayFromZero).ToString + "(Kg)"
                End If
                dic.Add(drd, pdic)
            End If
        Next
        '第二步，将数据分类
        Dim stopCol As New Collection
        ' stopCol, filled below, maps floor number to a Collection keyed by component id, each
        ' holding signature to report rows; dcou numbers rows in creation order across all levels.
        Dim dcou = 0
        For Each kk As KeyValuePair(Of RebarReortClass, Collection) In dic
            Dim value3 As Collection = kk.Value
            Dim count3 As Integer = value3.Count
            ' Each k is one component-and-floor group; its emitted rows start at startIndex in
            ' ReportTable.
            For k As Integer = 1 To count3
                Dim rfctSum As Double = 0.0
                Dim pc As Collection = value3(k)
                Dim passcol As New Collection
                Dim pcou As Integer = 0
                Dim passcou As Integer = 0
                ' pr ends as the last row of a signature list and serves as the template for the
                ' emitted row.
                Dim pr As DataRow = Nothing
                Dim startIndex As Integer = ReportTable.Rows.Count
                Dim length As Integer = pc.Count
                For l As Integer = 1 To length
                    Dim rowList As List(Of DataRow) = pc.Item(l)
                    Dim co As Integer = 0
                    Dim sum2 As Double = 0
                    For Each r As DataRow In rowList
                        pr = r
                        co += CInt(r(GridColumn7.FieldName))
                        If IsLength Then
                            sum2 += Math.Round(CDbl(r(GridColumn8.FieldName)) * CInt(r(GridColumn7.FieldName)), 3, MidpointRounding.AwayFromZero) / 1000.0
                        Else
                            sum2 += Math.Round(CDbl(r(GridColumn10.FieldName)), 3, MidpointRounding.AwayFromZero)
                        End If
                    Next
                    Dim compId As Integer = pr(GridColumn20.FieldName)
                    rfctSum += Math.Round(sum2, 3, MidpointRounding.AwayFromZero)

                    ' pcou counts distinct component ids among the group's signature lists.
                    If Not passcol.Contains(compId.ToString()) Then
                        passcol.Add(compId, compId.ToString(), Nothing, Nothing)
                        pcou += 1
                    End If


                    Dim nr As DataRow = Nothing
                    nr = ReportTable.NewRow()
                    ' passcou numbers the rows from 1 within each component group.
                    passcou += 1
                    nr(GridColumn2.FieldName) = passcou
                    nr(GridColumn1.FieldName) = pr(GridColumn1.FieldName)
                    nr(GridColumn5.FieldName) = pr(GridColumn5.FieldName)
                    Dim scale As Double = 1.0
                    ' FloorScale is used only when numeric; CInt rounds it, e.g. 2.6 becomes 3,
                    ' and the bitmap is drawn 250 by 50.
                    If Not IsDBNull(pr("FloorScale")) AndAlso IsNumeric(pr("FloorScale")) Then
                        scale = CInt(pr("FloorScale"))
                    End If

                    Dim bitmap = DrawBitmapClass.LoadNewBitMap(CInt(scale), zhubiqDdic, fujinqDic, 250, 50)
                    ' When no bitmap comes back, the image column stays DBNull.
                    If Not bitmap Is Nothing Then
                        nr(GridColumn6.FieldName) = DrawBitmapClass.BitmapToByte(bitmap)
                    End If


                    Dim formula As String = pr(GridColumn11.FieldName)
                    Dim remark As String = pr("Remark").ToString
                    ' A remark other than empty or 无 is appended after five spaces before the
                    ' expression text is replaced.
                    If remark.Length > 0 AndAlso Not remark.Equals("无") Then
                        formula = formula & "     " & remark
                    End If
                    nr(GridColumn11.FieldName) = ExpressValueUtility.GetReplaceStr(formula)
                    nr(GridColumn7.FieldName) = co
                    ' The length column holds text: whole millimetres normally, metres in length
                    ' mode, e.g. 2500.4 gives 2500 or 2.5004.
                    Dim leng As Double = CDbl(pr(GridColumn8.FieldName)) / 1000.0

                    nr(GridColumn8.FieldName) = Math.Round(CDbl(pr(GridColumn8.FieldName)), 0, MidpointRounding.AwayFromZero)
                    If IsLength Then
                        nr(GridColumn8.FieldName) = leng
                    End If

                    ' Total of this signature list alone, not of the whole group.
                    nr(GridColumn10.FieldName) = Math.Round(sum2, 3, MidpointRounding.AwayFromZero)
                    Dim addstring As String = pr(GridColumn3.FieldName)
                    ' IsPartCircle 1 marks the bar number with a partial-circle suffix.
                    Dim count As Integer = pr("IsPartCircle").ToString
                    If count = 1 Then
                        addstring += "(非整圈)"
                    End If
                    nr(GridColumn3.FieldName) = addstring
                    nr(GridColumn4.FieldName) = pr(GridColumn4.FieldName)
                    nr("HoleDiameter3") = pr("HoleDiameter3")
                    nr("HoleSpace3") = pr("HoleSpace3")
                    nr(GridColumn9.FieldName) = pr(GridColumn9.FieldName)
                    nr(GridColumn12.FieldName) = pr(GridColumn12.FieldName)
                    nr(GridColumn13.FieldName) = pr(GridColumn13.FieldName)
                    nr(GridColumn14.FieldName) = pr(GridColumn14.FieldName)
                    nr(GridColumn15.FieldName) = pr(GridColumn15.FieldName)
                    nr(GridColumn16.FieldName) = pr(GridColumn16.FieldName)
                    nr(GridColumn18.FieldName) = pr(GridColumn18.FieldName)
                    nr(GridColumn19.FieldName) = pr(GridColumn19.FieldName)
                    nr(GridColumn20.FieldName) = pr(GridColumn20.FieldName)
                    nr(GridColumn21.FieldName) = pr(GridColumn21.FieldName)
                    nr(GridColumn22.FieldName) = pr(GridColumn22.FieldName)
                    nr(GridColumn23.FieldName) = pr(GridColumn23.FieldName)
                    nr(GridColumn17.FieldName) = pr(GridColumn17.FieldName)
                    ' dcou keeps rising across all levels, so the custom sort can restore creation
                    ' order.
                    nr(GridColumn27.FieldName) = dcou
                    nr(GridColumn28.FieldName) = pr(GridColumn28.FieldName)
                    dcou += 1
                    ReportTable.Rows.Add(nr)
                Next
                Dim par() As PointDouble = Nothing
                Dim str As String = ""
                If startIndex < 0 Then startIndex = 0
                ' Only rows emitted for this group get its totals; rfctSum here is the group's
                ' sum, not the level's.
                For i As Integer = startIndex To ReportTable.Rows.Count - 1
                    Dim str5 As String = "共计" + ReportTable.Rows(i)(GridColumn17.FieldName).ToString + "锚固弯钩" + pcou.ToString + "种" + "共计" + Math.Round(rfctSum, 3, MidpointRounding.AwayFromZero).ToString + "(Kg)"

                    If IsLength Then
                        str5 = "共计" + ReportTable.Rows(i)(GridColumn17.FieldName).ToString + "锚固弯钩" + pcou.ToString + "种" + "共计" + Math.Round(rfctSum, 3, MidpointRounding.AwayFromZero).ToString + "(m)"
                    End If
                    ReportTable.Rows(i)(GridColumn26.FieldName) = str5
                    ' Column 25 (position 27) starts as 无 on every row built here; the merge pass
                    ' reads it back.
                    ReportTable.Rows(i)(GridColumn25.FieldName) = "无"
                    ReportTable.Rows(i)(GridColumn24.FieldName) = kk.Key.floorSum
                    ReportTable.Rows(i)("SumWeight") = Math.Round(rfctSum, 3, MidpointRounding.AwayFromZero).ToString()
                    ' Builds floor number, then component id, then signature, then rows, for the
                    ' merge pass.
                    If Not stopCol.Contains(ReportTable.Rows(i)(GridColumn17.FieldName).ToString()) Then
                        stopCol.Add(New Collection, ReportTable.Rows(i)(GridColumn17.FieldName).ToString())
                    End If
                    Dim d As Collection = stopCol.Item(ReportTable.Rows(i)(GridColumn17.FieldName).ToString())
                    Dim spn5 As String = ReportTable.Rows(i)(GridColumn5.FieldName)
                    Dim spn8 As String = Math.Round(CDbl(ReportTable.Rows(i)(GridColumn8.FieldName)), 3, MidpointRounding.AwayFromZero).ToString()
                    Dim spnHole3 As String = Math.Round(CDbl(ReportTable.Rows(i)("HoleDiameter3")), 3, MidpointRounding.AwayFromZero).ToString()
                    Dim spn11 As String = ExpressValueUtility.GetReplaceStr(CStr(ReportTable.Rows(i)(GridColumn11.FieldName)))
                    Dim spn12 As String = ReportTable.Rows(i)(GridColumn12.FieldName)
                    Dim spn16 As String = ReportTable.Rows(i)(GridColumn16.FieldName)
                    Dim spn18 As String = ReportTable.Rows(i)(GridColumn18.FieldName)
                    Dim spn22 As String = ReportTable.Rows(i)(GridColumn22.FieldName)
                    Dim spn23 As String = ReportTable.Rows(i)(GridColumn23.FieldName)
                    Dim spn3 As String = ReportTable.Rows(i)(GridColumn3.FieldName)
                    Dim spn21 As String = ReportTable.Rows(i)(GridColumn21.FieldName)
                    If Not d.Contains(ReportTable.Rows(i)(GridColumn20.FieldName).ToString()) Then
                        d.Add(New Dictionary(Of String, List(Of DataRow)), ReportTable.Rows(i)(GridColumn20.FieldName).ToString())
                    End If
                    Dim dic2 As Dictionary(Of String, List(Of DataRow)) = d(ReportTable.Rows(i)(GridColumn20.FieldName).ToString())
                    ' The group total is part of the key, so two components can merge only if
                    ' their totals match as text too.
                    Dim format As String = spn5 & spn8 & spnHole3 & spn11 & spn12 & spn16 & spn18 & spn22 & spn23 & spn3 & spn21 & rfctSum.ToString()
                    Dim drr As New List(Of DataRow)
                    If dic2.ContainsKey(format) Then
                        drr = dic2(format)
                    Else
                        dic2.Add(format, drr)
                    End If
                    drr.Add(ReportTable.Rows(i))
                Next
            Next
        Next
        Dim ndt As New DataTable
        ' Clone copies the schema without rows, so ndt has the same column positions.
        ndt = ReportTable.Clone
        ndt.Clear()

        ' Per floor, each component's signature dictionary is compared with every later one on
        ' that floor.
        For i = 1 To stopCol.Count
            Dim sco As Collection = stopCol(i)

            Dim deletelist As List(Of Integer) = New List(Of Integer)
            Dim sc As Integer = sco.Count
            For j = 1 To sc
                Dim headnumber As String = ""
                ' Components already merged into an earlier one are not emitted again.
                If deletelist.Contains(j) Then
                    Continue For
                End If
                Dim hejilist As List(Of Integer) = New List(Of Integer)
                Dim dic3 As Dictionary(Of String, List(Of DataRow)) = sco(j)

                If Not j = sco.Count Then
                    For j2 As Integer = j + 1 To sco.Count
                        Dim isequre As Boolean = True
                        Dim dic4 As Dictionary(Of String, List(Of DataRow)) = sco(j2)
                        ' A match means the same number of signatures with every signature of the
                        ' later component present in the earlier one, so both sets are identical.
                        If dic3.Count = dic4.Count Then
                            For Each k As KeyValuePair(Of String, List(Of DataRow)) In dic4
                                Dim value As String = k.Key
                                If Not dic3.ContainsKey(value) Then
                                    isequre = False
                                    Exit For
                                End If
                            Next
                        Else
                            isequre = False
                        End If

                        If isequre Then
                            ' Each match appends both ids followed by 圈的, e.g. components 3 and 7
                            ' give 3圈的7圈的.
                            headnumber += dic3(dic3.First.Key)(0)(GridColumn20.FieldName).ToString + "圈的"
                            headnumber += dic4(dic4.First.Key)(0)(GridColumn20.FieldName).ToString + "圈的"

                            hejilist.Add(j2)
                            deletelist.Add(j2)
                        End If
                    Next
                End If

                If hejilist.Count > 0 Then

                    ' Takes the position-27 value from the first row of each merged component;
                    ' rows built above carry 无 there, and 无 entries are skipped below.
                    Dim gangjinzhonglei As New List(Of String)
                    For Each g As Integer In hejilist
                        Dim dic7 As Dictionary(Of String, List(Of DataRow)) = sco(g)
                        For Each gi As KeyValuePair(Of String, List(Of DataRow)) In dic7
                            Dim drl As List(Of DataRow) = gi.Value
                            For Each gt As DataRow In drl
                                Dim str28 As String = gt.ItemArray.GetValue(27).ToString
                                gangjinzhonglei.Add(str28)
                                Exit For
                            Next
                            Exit For
                        Next
                    Next


                    ' Only the first component's rows are emitted; merged ones contribute their
                    ' ids, the kind count and their position-27 text.
                    For Each kv As KeyValuePair(Of String, List(Of DataRow)) In dic3
                        Dim dr As List(Of DataRow) = kv.Value
                        Dim drr As DataRow = Nothing
                        drr = ndt.NewRow
                        For Each kk As DataRow In dr
                            Dim Leftlength As String = kk.ItemArray.GetValue(27).ToString
                            ' Mid from position 6 drops the first five characters and the last
                            ' one, e.g. an 8-character value keeps characters 6 and 7.
                            If Not Leftlength = "无" Then
                                Leftlength = "抗震搭接增加优化--减少长度" + Mid(Leftlength, 6, Leftlength.Length - 6) + "mm"
                            End If
                            Dim floorId As String = kk.ItemArray.GetValue(19).ToString
                            ' Position 28 is SumWeight, text converted to Double here.
                            Dim BottomLength As Double = kk.ItemArray.GetValue(28)

                            ' The kind count is the number of matches plus the first component,
                            ' e.g. two matches give 3.
                            Dim Remark As String = "共计" & floorId & "每组共" & headnumber & "总量梁组" & (hejilist.Count + 1) & "种共计" & Math.Round(BottomLength, 3, MidpointRounding.AwayFromZero).ToString + "(Kg)"
                            If IsLength Then
                                Remark = "共计" & floorId & "锚固弯钩" & (hejilist.Count + 1) & "种共计" & Math.Round(BottomLength, 3, MidpointRounding.AwayFromZero).ToString + "(m)"
                            End If

                            For g2 As Integer = 0 To gangjinzhonglei.Count - 1
                                If gangjinzhonglei(g2) = "无" Then Continue For
                                Leftlength += "系统分类" + Mid(gangjinzhonglei(g2), 6, gangjinzhonglei(g2).Length - 6) + "mm"
                            Next
                            ' Rewrites positions 27 and 26 and the component id column in the
                            ' ReportTable row itself, then copies its values into ndt.
                            kk.Item(27) = Leftlength
                            kk.Item(26) = Remark
                            kk.Item(GridColumn20.FieldName) = headnumber
                            ndt.Rows.Add(kk.ItemArray)
                        Next
                    Next
                Else
                    ' Components without a match are copied unchanged.
                    For Each kv As KeyValuePair(Of String, List(Of DataRow)) In dic3
                        Dim dr As List(Of DataRow) = kv.Value
                        Dim drr As DataRow = Nothing
                        drr = ndt.NewRow
                        For Each kk As DataRow In dr
                            drr = kk
                            ndt.Rows.Add(drr.ItemArray)
                        Next
                    Next
                End If

            Next
        Next
        ' The merged table replaces ReportTable, which the print button then uses.
        ReportTable = ndt
        GridControl1.DataSource = ReportTable
    End Sub
    ''' <summary>
    ''' Prints the current ReportTable; the preview opens only when Init accepts the table, a new
    ''' print document and the grid's row count.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim printView As New GjReportView()
        Dim p As New Printing.PrintDocument()
        Dim isInit As Boolean = printView.Init(ReportTable, p, GridView1.RowCount)
        If isInit Then
            printView.PreviewPrint()
        End If
    End Sub


    ''' <summary>
    ''' Sorting GridColumn24, whose text is the level total label, uses the creation counter in
    ''' GridColumn27 so rows keep their build order; other columns sort by default.
    ''' </summary>
    Private Sub GridView1_CustomColumnSort(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles GridView1.CustomColumnSort
        If e.Column.Equals(GridColumn24) Then
            Dim v1 As Double = CType(e.RowObject1, DataRowView).Item(GridColumn27.FieldName)
            Dim v2 As Double = CType(e.RowObject2, DataRowView).Item(GridColumn27.FieldName)
            e.Handled = True
            e.Result = v1.CompareTo(v2)
        End If
    End Sub
End Class
