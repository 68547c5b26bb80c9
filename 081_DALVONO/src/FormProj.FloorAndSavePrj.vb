' Keeps the floor grid grdfloor consistent and writes the project form's data back to the project
' database. Each grdfloor row holds a floor label in column 0, which is either a single number or
' a range such as 2~5. Column 1 holds a name, column 2 a per-floor height and column 3 an
' elevation. The elevation helpers walk every row, add height times floor count, divide by 1000,
' and add the ground-beam height read from floor 1's row. Adding or deleting a floor recomputes
' elevations from that shared grid. The save routines fill the shared g_Projectdb parameter list
' in the order of each statement's ? placeholders.
Imports SqlDB
Imports Func.PaperClass
Imports CPTCalc.GJ
Imports CPTCalc
Imports CPT3D


Partial Public Class FormProj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 填充grdpaper
    ''' </summary>
    ''' <param name="grdpaper">需要填充的datagrid </param>
    ''' <param name="ds">数据源</param>
    ''' <param name="dlmheight">地梁面高度</param>
    ''' <param name="IsBG">是否显示标高</param>
    ''' <remarks></remarks>
    Private Sub Fillgrdpaper(ByRef grdpaper As DataGridView, ByVal ds As DataSet, _
                             ByVal dlmheight As Double, Optional ByVal IsBG As Boolean = False)
        ' Returns with the grid untouched when there is no data, so an empty result leaves the
        ' previous rows on screen. Otherwise the grid is cleared and rebuilt with one row per
        ' table row, and the grid index equals the table index.
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        grdpaper.Rows.Clear()
        Dim index As Integer
        If Not IsBG Then
            For index = 0 To ds.Tables(0).Rows.Count - 1
                grdpaper.Rows.Add()
                grdpaper.Rows(index).Cells(0).Value = CInt(ds.Tables(0).Rows(index).Item("id"))
                ' A layerfrom or layerto of -100 marks the foundation and is shown by name instead
                ' of as a number.
                If CInt(ds.Tables(0).Rows(index).Item("layerfrom")) = -100 Then
                    grdpaper.Rows(index).Cells(1).Value = "基础层"
                Else
                    grdpaper.Rows(index).Cells(1).Value = CInt(ds.Tables(0).Rows(index).Item("layerfrom"))
                End If
                If CInt(ds.Tables(0).Rows(index).Item("layerto")) = -100 Then
                    grdpaper.Rows(index).Cells(2).Value = "基础层"
                Else
                    grdpaper.Rows(index).Cells(2).Value = CInt(ds.Tables(0).Rows(index).Item("layerto"))
                End If
                grdpaper.Rows(index).Cells(3).Value = CStr(ds.Tables(0).Rows(index).Item("memo"))
            Next
        Else
            ' With IsBG set, each bound also shows its elevation from GetfloorJGBG. For example,
            ' layerfrom 2 over a single 1~2 row of height 3000, with a ground-beam height of 0, is
            ' shown as 2(6m).
            For index = 0 To ds.Tables(0).Rows.Count - 1
                grdpaper.Rows.Add()
                grdpaper.Rows(index).Cells(0).Value = CInt(ds.Tables(0).Rows(index).Item("id"))
                If CInt(ds.Tables(0).Rows(index).Item("layerfrom")) = -100 Then
                    grdpaper.Rows(index).Cells(1).Value = "基础层(" & GetfloorJGBG(-100, dlmheight) & "m)"
                Else
                    grdpaper.Rows(index).Cells(1).Value = CInt(ds.Tables(0).Rows(index).Item("layerfrom")) & "(" & GetfloorJGBG(CInt(ds.Tables(0).Rows(index).Item("layerfrom")), dlmheight) & "m)"
                End If
                If CInt(ds.Tables(0).Rows(index).Item("layerto")) = -100 Then
                    grdpaper.Rows(index).Cells(2).Value = "基础层(" & GetfloorJGBG(-100, dlmheight) & "m)"
                Else
                    grdpaper.Rows(index).Cells(2).Value = CInt(ds.Tables(0).Rows(index).Item("layerto")) & "(" & GetfloorJGBG(CInt(ds.Tables(0).Rows(index).Item("layerto")), dlmheight) & "m)"
                End If
                grdpaper.Rows(index).Cells(3).Value = CStr(ds.Tables(0).Rows(index).Item("memo"))
            Next
        End If


    End Sub

    ''' <summary>
    ''' 获得地梁面高度
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLdmHeight() As Double
        Dim i As Integer
        Dim ldmHeight As Double
        ' The ground-beam height is the value in column 3 of the first row that IsFirstFloor
        ' accepts. An empty grid, or a grid with no such row, yields 0.
        If grdfloor.Rows.Count = 0 Then
            Return 0
        Else
            For i = 0 To grdfloor.Rows.Count - 1
                If IsFirstFloor(grdfloor.Rows(i).Cells(0).Value) Then
                    ldmHeight = CDbl(grdfloor.Rows(i).Cells(3).Value)
                    Exit For
                End If
            Next
            Return ldmHeight
        End If

    End Function
    ''' <summary>
    ''' 判断是否是1层,考虑一层有多个层号时如1~2
    ''' </summary>
    ''' <param name="floorNum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsFirstFloor(ByVal floorNum As String) As Boolean

        ' Only the text before the first ~ is compared, as a string, so 1~3 counts as floor 1 and
        ' 2~3 does not. A range not starting at 1 reaches the end of the function, which returns
        ' the default False.
        If floorNum.Contains("~") Then
            Dim layers As String() = floorNum.Split("~"c)
            If layers Is Nothing Then
                Return False
            Else
                If layers(0) = "1" Then
                    Return True
                End If
            End If
        Else
            If floorNum = "1" Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    '''增加楼层
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnAddFloor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddFloor.Click
        Dim lay As Integer
        ' The new floor is numbered one above GetMaxLay and inserted as row 0, which matches the
        ' top-to-bottom order that FloorSort produces.
        lay = GetMaxLay()

        LabelStudyInfo.Visible = False
        Dim dlmHeight As Double
        dlmHeight = GetLdmHeight()
        ' Both branches insert the same row. A gap in the numbering only adds the notice first,
        ' and the new floor still takes the number above the maximum rather than filling the gap.
        If IsLackLay() Then
            MsgBox("缺层！", MsgBoxStyle.Information, "evtarex")
            grdfloor.Rows.Insert(0)
            grdfloor.Rows(0).Cells(0).Value = CStr(lay + 1)
            grdfloor.Rows(0).Cells(1).Value = "第" & CStr(lay + 1) & "层"
            ' 3000 is the default per-floor height. The elevation code divides column 2 by 1000,
            ' so each such floor adds 3 to elevations above it.
            grdfloor.Rows(0).Cells(2).Value = 3000
            ' Computed after the insert. For a positive floor, getFloorBG skips any row whose
            ' range neither ends nor starts below the target, so the new row does not add to its
            ' own elevation.
            grdfloor.Rows(0).Cells(3).Value = getFloorBG(CStr(lay + 1), dlmHeight)

            grdfloor.CurrentCell = grdfloor.Rows(0).Cells(0)
            ' Only floor 1's elevation cell stays editable, because GetLdmHeight reads the
            ' ground-beam height from it and every other elevation is built on it.
            grdfloor.Rows(0).Cells(3).ReadOnly = Not IsFirstFloor(CStr(lay + 1))

        Else
            grdfloor.Rows.Insert(0)
            grdfloor.Rows(0).Cells(0).Value = CStr(lay + 1)
            grdfloor.Rows(0).Cells(1).Value = "第" & CStr(lay + 1) & "层"
            grdfloor.Rows(0).Cells(2).Value = 3000
            grdfloor.Rows(0).Cells(3).Value = getFloorBG(CStr(lay + 1), dlmHeight)

            grdfloor.CurrentCell = grdfloor.Rows(0).Cells(0)
            grdfloor.Rows(0).Cells(3).ReadOnly = Not IsFirstFloor(CStr(lay + 1))

        End If

    End Sub
    ''' <summary>
    ''' 获得指定楼层的标高,考虑一层多层情况
    ''' </summary>
    ''' <param name="floor">层号</param>
    ''' <param name="dlmHeight">地梁面高度</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getFloorBG(ByVal floor As String, ByVal dlmHeight As Double) As Single
        Dim j As Integer = 0
        Dim layerStart As Integer = 0
        ' Reduces the label to the start value Getlayerfrom gives for it, then delegates to the
        ' integer overload.
        layerStart = Getlayerfrom(floor)
        Return getFloorBG(layerStart, dlmHeight)

    End Function

    ''' <summary>
    ''' 获取指定楼层的标高
    ''' </summary>
    ''' <param name="floorNum"></param>
    ''' <returns>从首层到该层某层的标高</returns>
    ''' <remarks></remarks>
    Private Function getFloorBG(ByVal floorNum As Integer, ByVal dlmHeight As Double) As Single
        ' height sums column-2 values as an Integer and is divided by 1000 only at the end. VB's /
        ' is floating-point division, so fractions survive until the Single conversion.
        Dim height As Integer = 0
        Dim i As Integer
        ' Above ground, a row ending below floorNum adds height times all its floors. A range
        ' reaching floorNum or beyond, but starting below it, adds floorNum - layerStart + 1
        ' floors. Example: rows 1~2 and 3, each 3000, with floorNum 3. Row 1~2 adds 6000 and row 3
        ' is skipped, giving 6 plus dlmHeight.
        If floorNum > 0 Then
            For i = 0 To grdfloor.Rows.Count - 1

                Dim layer As String

                Dim layerStart As Integer
                Dim layerEnd As Integer
                layer = CStr(grdfloor.Rows(i).Cells(0).Value)
                layerStart = Getlayerfrom(layer)
                layerEnd = Getlayerto(layer)
                ' Rows ending at 0 or below never count toward an above-ground elevation.
                If layerEnd > 0 Then
                    If layerEnd < floorNum Then
                        ' A range starting below ground is clamped to floor 1, so only its
                        ' above-ground floors are counted.
                        If layerStart < 0 Then layerStart = 1
                        height += CInt(grdfloor.Rows(i).Cells(2).Value) * (layerEnd - layerStart + 1)
                    ElseIf layerStart < floorNum Then
                        If layerStart < 0 Then layerStart = 1
                        height += CInt(grdfloor.Rows(i).Cells(2).Value) * (floorNum - layerStart + 1)
                    Else
                        Continue For
                    End If
                Else

                    Continue For
                End If
            Next
        Else
            ' At or below ground, only rows starting below 0 count, and their heights are
            ' subtracted. Example: row -2~-1 of height 4000. With floorNum -1, the second branch
            ' subtracts 4000 once, giving -4. With floorNum -2, the whole range subtracts 8000,
            ' giving -8.
            For i = 0 To grdfloor.Rows.Count - 1

                Dim layer As String

                Dim layerStart As Integer
                Dim layerEnd As Integer
                layer = CStr(grdfloor.Rows(i).Cells(0).Value)
                layerStart = Getlayerfrom(layer)
                layerEnd = Getlayerto(layer)
                If layerStart < 0 Then
                    If layerStart >= floorNum Then
                        If layerEnd > 0 Then
                            ' A basement range that runs above ground is cut off at -1, so its
                            ' above-ground floors are not subtracted.
                            layerEnd = -1
                        End If
                        height += -CInt(grdfloor.Rows(i).Cells(2).Value) * (layerEnd - layerStart + 1)
                    ElseIf layerEnd >= floorNum Then

                        If layerEnd > 0 Then
                            layerEnd = -1
                        End If
                        height += -CInt(grdfloor.Rows(i).Cells(2).Value) * (layerEnd - floorNum + 1)

                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If

            Next
        End If

        getFloorBG = height / 1000 + dlmHeight

    End Function

    ''' <summary>
    ''' 获可计算工程量的层的标高
    ''' </summary>
    ''' <param name="floorNum">层号</param>
    ''' <param name="dlmHeight">地梁面高度</param>
    ''' <returns>指定楼层的标高，如GetfloorJGBG(2,3)表示2层的高度加上梁面的高度,基础时层号为-100</returns>
    ''' <remarks></remarks>
    Private Function GetfloorJGBG(ByVal floorNum As Integer, ByVal dlmHeight As Double) As Single
        Dim height As Integer = 0
        Dim i As Integer
        Dim layer As String

        Dim layerStart As Integer
        Dim layerEnd As Integer
        ' This is the same walk as the integer getFloorBG, but the positive tests use <=, so a row
        ' ending at floorNum counts fully. Example: rows 1~2 and 3 at 3000 each, with floorNum 3.
        ' Both rows add up to 9000, giving 9 plus dlmHeight, where getFloorBG gives 6.
        If floorNum > 0 Then
            For i = 0 To grdfloor.Rows.Count - 1

                layer = CStr(grdfloor.Rows(i).Cells(0).Value)
                layerStart = Getlayerfrom(layer)
                layerEnd = Getlayerto(layer)
                If layerEnd > 0 Then
                    If layerEnd <= floorNum Then
                        If layerStart < 0 Then layerStart = 1
                        height += CInt(grdfloor.Rows(i).Cells(2).Value) * (layerEnd - layerStart + 1)
                    ElseIf layerStart <= floorNum Then
                        If layerStart < 0 Then layerStart = 1
                        height += CInt(grdfloor.Rows(i).Cells(2).Value) * (floorNum - layerStart + 1)
                    Else
                        Continue For
                    End If
                Else

                    Continue For
                End If
            Next
        Else
            ' Below ground, the target is first raised by one. So -100 for the foundation becomes
            ' -99, and -1 becomes 0. Example: row -2~-1 at 4000. floorNum -1 subtracts nothing and
            ' gives dlmHeight. floorNum -2 becomes -1, subtracts 4000, and gives -4.
            floorNum = floorNum + 1
            For i = 0 To grdfloor.Rows.Count - 1

                layer = CStr(grdfloor.Rows(i).Cells(0).Value)
                layerStart = Getlayerfrom(layer)
                layerEnd = Getlayerto(layer)
                If layerStart < 0 Then
                    If layerStart >= floorNum Then
                        If layerEnd > 0 Then
                            layerEnd = -1
                        End If
                        ' The whole basement range lies between the raised target and ground, so
                        ' all its floors are subtracted.
                        height += -CInt(grdfloor.Rows(i).Cells(2).Value) * (layerEnd - layerStart + 1)
                    ElseIf layerEnd >= floorNum Then
                        If layerEnd > 0 Then
                            layerEnd = -1
                        End If
                        height += -CInt(grdfloor.Rows(i).Cells(2).Value) * (layerEnd - floorNum + 1)

                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If

            Next
        End If
        GetfloorJGBG = height / 1000 + dlmHeight
    End Function

    ''' <summary>
    ''' 获得指定层的高度
    ''' </summary>
    ''' <param name="floorNum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFloorHeight(ByVal floorNum As Integer) As Integer
        Dim layerFrom As Integer = 0
        Dim layerTo As Integer = 0
        Dim i As Integer
        ' Returns column 2 of the first row, in grid order, whose range contains floorNum. A floor
        ' covered by no row gives 0.
        For i = 0 To grdfloor.Rows.Count - 1
            layerFrom = Getlayerfrom(CStr(grdfloor.Rows(i).Cells(0).Value))
            layerTo = Getlayerto(CStr(grdfloor.Rows(i).Cells(0).Value))
            If layerFrom <= floorNum AndAlso layerTo >= floorNum Then '如果存在这样的一个层段 
                GetFloorHeight = CInt(grdfloor.Rows(i).Cells(2).Value)
                Exit Function
            End If
        Next
        Return 0

    End Function
    ''' <summary>
    ''' 删除楼层
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelFloor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelFloor.Click
        ' The foundation row and floor 1 cannot be removed because floor 1 supplies the base level
        ' for every elevation. A range starting at 1 counts as floor 1.
        If CStr(grdfloor.CurrentRow.Cells(0).Value).Contains("基础层") Then
            MsgBox("不能删除基础层！", MsgBoxStyle.OkOnly)
            Exit Sub
        ElseIf IsFirstFloor(CStr(grdfloor.CurrentRow.Cells(0).Value)) Then
            MsgBox("不能删除1层！", MsgBoxStyle.OkOnly)
            Exit Sub
        Else
            ' After removal, every remaining row's elevation is recomputed, because floors above
            ' the deleted one lose its height. Floor 1's row is never removed here, so the
            ' ground-beam height read next is still available.
            grdfloor.Rows.RemoveAt(grdfloor.CurrentRow.Index)
            Dim dlmHeight As Double = GetLdmHeight()
            Dim i As Integer, bg As Single
            For i = 0 To grdfloor.Rows.Count - 1
                bg = getFloorBG(CStr(grdfloor.Rows(i).Cells(0).Value), dlmHeight)
                grdfloor.Rows(i).Cells(3).Value = bg
            Next
            ' Sorting happens after the recompute. FloorSort leaves the order unchanged when the
            ' numbering now has a gap.
            FloorSort()
        End If
    End Sub
    ''' <summary>
    '''对grid按照层号排序
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FloorSort()
        If IsLackLay() Then Exit Sub
        Dim sjcjBg As Single
        Dim ReadOnly1, ReadOnly2, ReadOnly3, ReadOnly4 As Boolean
        Dim i, j As Integer
        Dim layer1, floorHeight1, sjbg1, sjcg1 As String
        Dim layer2, floorHeight2, sjbg2, sjcg2 As String
        Dim layerfrom, layerfrom1 As Integer
        Dim cID As Integer = 0
        Dim lay As Integer = 0

        sjcjBg = 0
        layerfrom = 0
        layerfrom1 = 0
        ' This is a selection sort from the bottom. For each row i, starting at the last, the rows
        ' above it are scanned, and any row with a smaller start floor is swapped into row i. Row
        ' i thus ends with the smallest start among rows 0..i, and the grid runs from the highest
        ' floor at the top to the lowest at the bottom.
        For i = grdfloor.Rows.Count - 1 To 1 Step -1
            layerfrom = Getlayerfrom(CStr(grdfloor.Rows(i).Cells(0).Value))
            For j = i - 1 To 0 Step -1
                layerfrom1 = Getlayerfrom(CStr(grdfloor.Rows(j).Cells(0).Value))
                If layerfrom > layerfrom1 Then
                    ' After the swap, row i holds layerfrom1, so layerfrom is updated and later
                    ' comparisons in the inner loop use the new start.
                    layerfrom = layerfrom1
                    ' Rows are swapped by copying the four cell values and their ReadOnly flags,
                    ' not by moving row objects. This way the editable elevation cell travels with
                    ' floor 1. Row i's values are written back into row j as strings.
                    layer1 = CStr(grdfloor.Rows(i).Cells(0).Value)
                    floorHeight1 = CStr(grdfloor.Rows(i).Cells(1).Value)
                    sjbg1 = CStr(grdfloor.Rows(i).Cells(2).Value)
                    sjcg1 = CStr(grdfloor.Rows(i).Cells(3).Value)
                    ReadOnly1 = grdfloor.Rows(i).Cells(0).ReadOnly
                    ReadOnly2 = grdfloor.Rows(i).Cells(1).ReadOnly
                    ReadOnly3 = grdfloor.Rows(i).Cells(2).ReadOnly
                    ReadOnly4 = grdfloor.Rows(i).Cells(3).ReadOnly

                    grdfloor.Rows(i).Cells(0).Value = grdfloor.Rows(j).Cells(0).Value
                    grdfloor.Rows(i).Cells(1).Value = grdfloor.Rows(j).Cells(1).Value
                    grdfloor.Rows(i).Cells(2).Value = grdfloor.Rows(j).Cells(2).Value
                    grdfloor.Rows(i).Cells(3).Value = grdfloor.Rows(j).Cells(3).Value
                    grdfloor.Rows(i).Cells(0).ReadOnly = grdfloor.Rows(j).Cells(0).ReadOnly
                    grdfloor.Rows(i).Cells(1).ReadOnly = grdfloor.Rows(j).Cells(1).ReadOnly
                    grdfloor.Rows(i).Cells(2).ReadOnly = grdfloor.Rows(j).Cells(2).ReadOnly
                    grdfloor.Rows(i).Cells(3).ReadOnly = grdfloor.Rows(j).Cells(3).ReadOnly

                    grdfloor.Rows(j).Cells(0).Value = layer1
                    grdfloor.Rows(j).Cells(1).Value = floorHeight1
                    grdfloor.Rows(j).Cells(2).Value = sjbg1
                    grdfloor.Rows(j).Cells(3).Value = sjcg1
                    grdfloor.Rows(j).Cells(0).ReadOnly = ReadOnly1
                    grdfloor.Rows(j).Cells(1).ReadOnly = ReadOnly2
                    grdfloor.Rows(j).Cells(2).ReadOnly = ReadOnly3
                    grdfloor.Rows(j).Cells(3).ReadOnly = ReadOnly4
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 判断是否缺层
    ''' </summary>
    ''' <returns>true:缺层，False：不缺层</returns>
    ''' <remarks></remarks>
    Private Function IsLackLay() As Boolean
        Dim i As Integer
        Dim intlay As Integer = 0
        intlay = GetMaxLay()
        Dim start, [end] As Integer
        Dim layStr As String = Nothing
        start = 0
        [end] = 0
        Dim iloc As Integer = 0
        ' Every floor number from 1 to GetMaxLay must be covered by some row, either equal to a
        ' single label or inside an a~b range. Numbers below 1 are not checked.
        For i = 1 To intlay
            ' The scan starts at Count - 2, so the last grid row is never examined.
            For iloc = grdfloor.Rows.Count - 2 To 0 Step -1
                layStr = CStr(grdfloor.Rows(iloc).Cells(0).Value)
                If layStr.Contains("~") Then
                    ' start and end are Integer, so the substrings around the ~ are converted
                    ' implicitly on assignment.
                    start = layStr.Substring(0, layStr.IndexOf("~"c))
                    [end] = layStr.Substring(layStr.IndexOf("~"c) + 1, layStr.Length - layStr.IndexOf("~"c) - 1)
                    If i >= start And i <= [end] Then
                        Exit For
                    End If
                Else
                    If i = CInt(layStr) Then
                        Exit For
                    End If
                End If
            Next
            ' iloc is -1 only when the inner loop ran to the end without Exit For, which means no
            ' row covers floor i. Example: labels 3 and 1 with a maximum of 3. Floor 2 finds no
            ' row, so the function returns True.
            If iloc < 0 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    '''保存项目信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SavePrj_Project()
        Dim aName As Reflection.AssemblyName = Reflection.Assembly.GetExecutingAssembly.GetName
        Dim strVer As String = ""

        strVer = CStr(aName.Version.Major) & "." & _
        CStr(aName.Version.Minor) & "." & _
        CStr(aName.Version.Build) & "." & _
        CStr(aName.Version.Revision)
        ' IIf returns Object, which is converted here to Integer. A checked Radioqd selects
        ' ModeFlag.QDMode; otherwise ModeFlag.DEMode is used.
        Dim mode As Integer = IIf(Radioqd.Checked, ModeFlag.QDMode, ModeFlag.DEMode)
        Dim sql As String = Nothing

        ' The update has no WHERE clause, so every row of prj_project receives these values.
        sql = "update prj_project set name=?,path=?,createunit=?,buildunit=?,designunit=?,projecttype=?,mode=?," _
            & "area=?,writer=?,code=?,writeunit=?,writerdata=?,swsj_height=?,zrsj_height=?,dxsw_height=? ,isstudy=?"
        ' Parameters bind by position to the ? placeholders, so the sixteen Add calls must follow
        ' the column order of the statement. dxsw_height and isstudy are always written as 0.
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(txtGCMC.Text)
        g_Projectdb.SqlParameters.Add(txtGCDZ.Text)
        g_Projectdb.SqlParameters.Add(txtJSDW.Text)
        g_Projectdb.SqlParameters.Add(txtSGDW.Text)
        g_Projectdb.SqlParameters.Add(txtSJDW.Text)
        g_Projectdb.SqlParameters.Add(txtGCLB.Text)
        g_Projectdb.SqlParameters.Add(mode)
        g_Projectdb.SqlParameters.Add(txtJZMJ.Text)
        g_Projectdb.SqlParameters.Add(txtBZR.Text)
        g_Projectdb.SqlParameters.Add(txtZH.Text)
        g_Projectdb.SqlParameters.Add(txtBZDW.Text)
        g_Projectdb.SqlParameters.Add(txtBZRQ.Text)
        ' CSng raises an exception when the elevation text isn't numeric, and that exception stops
        ' the save before the statement runs.
        g_Projectdb.SqlParameters.Add(CSng(txtSWBG.Text))
        g_Projectdb.SqlParameters.Add(CSng(txtZRBG.Text))
        g_Projectdb.SqlParameters.Add(0)
        g_Projectdb.SqlParameters.Add(0)

        ' A failed update only shows a message; nothing is returned to the caller.
        If Not g_Projectdb.ExecSQLPara(sql, True, "保存当前工程信息不成功！", CommandType.Text) Then
            MsgBox("保存当前工程信息不成功！", MsgBoxStyle.OkOnly)
        End If
    End Sub

    ''' <summary>
    '''保存图纸
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SavePrj_Paper()
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        ' The ids present before the save are captured first, so the papers dropped by this save
        ' can be found afterwards.
        sql = "select id from prj_paper "
        g_Projectdb.SqlParameters.Clear()
        ' If this first query fails, nothing is deleted or rewritten.
        If Not g_Projectdb.QueryInterfacePara(sql, ds) Then
            Exit Sub
        End If
        Dim ids() As Integer
        If Not ds Is Nothing Then
            ReDim ids(ds.Tables(0).Rows.Count - 1)
            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                ids(i) = CInt(ds.Tables(0).Rows(i).Item("id"))
            Next
        End If
        ' All paper rows are deleted, then rewritten from the four paper grids, with 0 to 3 passed
        ' as Savegrdpaper's second argument.
        sql = "delete from prj_paper "
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "删除图纸记录不成功！", CommandType.Text)
        Savegrdpaper(grdPaper, 0)
        Savegrdpaper(grdpaper1, 1)
        Savegrdpaper(grdpaper2, 2)
        Savegrdpaper(grdpaper3, 3)

        '要删除的图纸
        sql = "select id from prj_paper "
        ' The table is re-read after the rewrite to collect the ids that exist now.
        g_Projectdb.SqlParameters.Clear()
        If Not g_Projectdb.QueryInterfacePara(sql, ds) Then Exit Sub
        Dim idnews() As Integer
        If Not ds.Tables(0).Rows Is Nothing Then
            ReDim idnews(ds.Tables(0).Rows.Count - 1)
            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                idnews(i) = CInt(ds.Tables(0).Rows(i).Item("id"))
            Next
        End If
        Dim delid() As Integer = Nothing
        Dim indexnew, indexold As Integer
        indexnew = 0
        indexold = 0
        ' An old id with no match among the new ids is appended to delid, which grows by one each
        ' time. delid stays Nothing when every old id is still present. Example: old 5,6,7 and new
        ' 5,7,9 give delid = {6}; the new id 9 is not included.
        For indexnew = 0 To ids.Length - 1
            For indexold = 0 To idnews.Length - 1
                If ids(indexnew) = idnews(indexold) Then
                    '新id在旧的里面
                    Exit For
                End If
            Next
            ' indexold reaches idnews.Length only when the inner loop finished without Exit For.
            If indexold >= idnews.Length Then
                '旧的里面不存在
                If delid Is Nothing Then
                    ReDim delid(0)
                Else
                    ReDim Preserve delid(delid.Length)
                End If
                delid(delid.Length - 1) = ids(indexnew)
            End If
        Next
        'updata图层设置
        UpdataPrj_Layer_set(delid)

    End Sub
    ''' <summary>
    '''保存其他构件
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SavePrj_cpt_TQD2()
        Dim sql As String = Nothing
        If Not grdQTGJ Is Nothing Then
            For i As Integer = 0 To grdQTGJ.Rows.Count - 1
                ' Rows missing a value in column 1 or column 2 are skipped, so a partly filled row
                ' leaves its stored record unchanged. Or evaluates both tests.
                If grdQTGJ.Rows(i).Cells(1).Value Is Nothing Or grdQTGJ.Rows(i).Cells(2).Value Is Nothing Then
                    Continue For
                End If
                ' Each row updates the record whose cptclass equals column 0. The parameters
                ' follow the placeholder order tqd, remark, cptclass, and the result of
                ' ExecSQLPara is not checked.
                sql = "update prj_cpt_TQD2 set tqd=?,remark=? where cptclass=?"
                g_Projectdb.SqlParameters.Clear()
                g_Projectdb.SqlParameters.Add(CStr(grdQTGJ.Rows(i).Cells(1).Value))
                g_Projectdb.SqlParameters.Add(CStr(grdQTGJ.Rows(i).Cells(2).Value))
                g_Projectdb.SqlParameters.Add(CStr(grdQTGJ.Rows(i).Cells(0).Value))
                g_Projectdb.ExecSQLPara(sql, True)
            Next
        End If

    End Sub


End Class
