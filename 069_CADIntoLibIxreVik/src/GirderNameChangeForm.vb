' Reads beam label texts from the chosen CAD layers, parses each one into a beam name and size,
' lists the results in a grid, and creates rectangular beam types from the grid rows. Init
' supplies the layer collections before the form loads. Identification clears the working pools
' and passes every layer object through LbzAnalysis and NameIsTrue, which sort them into sized
' labels, name-only labels and standalone sizes. LbzSelectSize and then LbzOnlyNameGetWidth try to
' give each name-only label a size. ChangZD reads only the grid, inside one transaction. The
' marker strings and the show flag are saved to fm_bjsb_history when the form closes and restored
' when it loads.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports BaseControlLib.Progress
Imports Autodesk.Revit.DB
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik
Imports RebarChange
Imports System.Windows.Forms.ListView
Imports OnLineFamily
Imports ProjectXmlAndImge
Imports RevitCXConversionLib
Imports RevitLibIxreVik
Imports CadLib
Imports GraphicsMathLib
Imports System.Drawing.Drawing2D
Imports SqlDbOperating

''' <summary>
''' Implements BaseFormInterFace so the shared handler can reload the form, run ChangZD and forward
''' picks, and IModelChangeUpdata so that model-change calls reach ChangeModel.
''' </summary>
Public Class GirderNameChangeForm
    Implements BaseFormInterFace
    Implements IModelChangeUpdata
    ''' <summary>
    ''' The four marker strings are copied from the text boxes at each identification run.
    ''' NameIsTrue tests them with Contains in this order, so the first marker found in a name
    ''' decides its class.
    ''' </summary>
    Dim klStr As String '框架梁标记
    Dim dlStr As String '独立梁标记
    Dim llStr As String '连梁标记
    Dim lStr As String '次梁标记
    ''' <summary>
    ''' Line pieces taken from the non-text graphics on the label layers, each built from the first
    ''' two points of a polyline.
    ''' </summary>
    Private LbzLineCol As New Collection
    Private LbzArcCol As New Collection
    ''' <summary>
    ''' Labels that carry both a name and a size. This is the only pool that BtnSB turns into grid
    ''' rows.
    ''' </summary>
    Private lbzTextCol As New Collection
    ''' <summary>
    ''' Labels with a name but no size yet. They wait here until LbzSelectSize or
    ''' LbzOnlyNameGetWidth finds a size and moves them into lbzTextCol.
    ''' </summary>
    Private LbzNameCol As New Collection
    ''' <summary>
    ''' Standalone size texts. LbzSelectSize removes a size text once it uses it, so each one can
    ''' serve at most one name-only label.
    ''' </summary>
    Private CUbzcol As New Collection
    ''' <summary>
    ''' lines and arcs hold the groups built by GraphicsAdd: lines grouped by equal angle, arcs
    ''' grouped by a shared centre.
    ''' </summary>
    Private lines As New Collection
    Private arcs As New Collection
    ''' <summary>
    ''' Accepts texts such as 300x600, 300X600, 300*600 or 300×600, with nothing around the two
    ''' integers.
    ''' </summary>
    Private sizeRegex As New Regex("^\d+(×|X|x|\*)\d+$")  '尺寸正则表达式
    ''' <summary>
    ''' For example, both KL1(3A) 300×600 and KL1(3A) match, because the part after the bracket may
    ''' be empty. NameIsTrue then uses regex3 to tell the two apart.
    ''' </summary>
    Private regex1 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\(\w+\)(\s*|(\s*\d+(×|X|x|\*)\d+))$")     '标注文字正则表达式带括号，不分次数尺寸必须有
    Private regex3 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\(\w+\)+$")     '标注文字正则表达式带括号(( ))，不分次数尺寸不能有
    ''' <summary>
    ''' Matches any text that contains l or L, so NameIsTrue tries it last as the fallback for bare
    ''' names.
    ''' </summary>
    Private regex4 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)$")     '标注文字正则表达式(只有梁名称字符串)
    ''' <summary>
    ''' For example, KL1 300×600. Texts are trimmed before matching, so a size must follow the space
    ''' for this to match.
    ''' </summary>
    Private regex5 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\s+(\s*|(\s*\d+(×|X|x|\*)\d+))$")  '标注文字带空格
    ''' <summary>
    ''' For example, KL1(3A) 300×600/700, a size with a varying height that regex1 does not accept.
    ''' </summary>
    Private regex6 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\(\w+\)(\s*|(\s*\d+(×|x|X|\*)\d+/\d+))$") '标注文字尺寸带斜杠
    Private regex7 As New Regex("^\d+(×|X|x|\*)\d+/\d+$")     '尺寸正则表达式（带斜杠）
    Private textCol As New Collection
    Private textKeyCol As New Collection
    ''' <summary>
    ''' Running id counters for parsed lines, arcs and labels. ColClear does not reset them, so ids
    ''' keep rising across identification runs.
    ''' </summary>
    Private lbzLineId As Integer
    Private lbzArcid As Integer
    Private lbzTextId As Integer
    Private leLineId As Integer
    Private leArcId As Integer
    ''' <summary>
    ''' Set by Init. ZFCol holds the layer names chosen for beam labels, and AllLayerCol maps each
    ''' layer name to a Collection of its CAD objects.
    ''' </summary>
    Private ZFCol, ZLCol As Collection
    Private AllLayerCol As Collection
    ''' <summary>
    ''' Read only by the bn = True path of GetZSign, which limits analysis to the picked region.
    ''' </summary>
    Private PickedBox As PickedBox

    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "梁名称"
        End Get
    End Property

    ''' <summary>
    ''' Init must run before the form loads, because FormReLoad fills the layer list from ZFCol. The
    ''' saved text-box values are applied afterwards.
    ''' </summary>
    Private Sub GirderChangleForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormReLoad()
        InitializeData()
    End Sub

    Sub Init(ZFCol As Collection, ZLCol As Collection, AllLayerCol As Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    ''' <summary>
    ''' Restores the four marker strings and the show flag saved by CacheUIDataToSql. BJinfo is
    ''' split on "-", so a marker containing a hyphen shifts every later field. A row with fewer
    ''' than five parts, or a flag that is not numeric, raises an exception that the empty Catch
    ''' swallows, leaving the fields already set in place.
    ''' </summary>
    Private Sub InitializeData()
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        sql = "select * from fm_bjsb_history where BJName= 'GirderNameChange UIData'"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询构件实例出错！") Then Exit Sub
        ' With no saved row, the designer defaults stay.
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Try
            For Each tb As DataTable In ds.Tables
                Dim rn As Integer = 1
                ' If several rows exist, each one overwrites the boxes, so the last row wins.
                For Each dr As DataRow In tb.Rows
                    Dim parts As List(Of String) = dr.Item("BJinfo").ToString.Split("-").ToList
                    TextKL.Text = parts(0)
                    TextDL.Text = parts(1)
                    TextLL.Text = parts(2)
                    TextCL.Text = parts(3)
                    ' Any non-zero flag checks the box. For example, KL-DL-LL-L-1 sets the markers
                    ' to KL, DL, LL and L and checks cbShow.
                    If CInt(parts(4)) = 0 Then
                        cbShow.Checked = False
                    Else
                        cbShow.Checked = True
                    End If
                Next
            Next
        Catch ex As Exception

        End Try

    End Sub

    '提取梁标注
    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        ' Layer extraction needs Revit API access, so the click only records the button type and
        ' raises the external event for the handler to run.
        m_Handler.m_ButtonType = EnumButtonType.GIRDERNAMECHANGE_GETZF
        m_ExEvent.Raise()
    End Sub

    '删除梁标注
    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZF.SelectedIndex < 0 Then Exit Sub
        ' Removing the selected layer from the list box and from RevitDwgClass.ZFCol is left to
        ' the handler under the delete button type.
        m_Handler.deleteListBox(Me.ListZF, RevitDwgClass.ZFCol, EnumButtonType.GIRDERNAMECHANGE_DELZF)
    End Sub

    Private Sub BtnDelLine_Click(sender As Object, e As EventArgs) Handles BtnDelLine.Click
        AnalogButton.AnalogButton.SetOk()
        If dgv.CurrentRow Is Nothing Then Exit Sub
        ' The new-row placeholder cannot be removed like a data row. Turning AllowUserToAddRows
        ' off makes the grid drop it, and btnAdd turns it back on.
        If dgv.CurrentRow.IsNewRow Then
            dgv.AllowUserToAddRows = False
        Else
            Me.dgv.Rows.Remove(dgv.CurrentRow)
        End If
    End Sub

    Private Sub BtnDelZlAll_Click(sender As Object, e As EventArgs) Handles BtnDelZlAll.Click
        AnalogButton.AnalogButton.SetOk()
        ' Clearing the grid empties everything ChangZD would read.
        Me.dgv.Rows.Clear()
    End Sub

    '确定
    Private Sub BtnSure_Click(sender As Object, e As EventArgs) Handles BtnSure.Click
        m_Handler.EventRaise(EnumButtonType.GIRDERNAMECHANGE_CHANGEZD)  '调用事件处理
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        m_Handler.EventRaise(EnumButtonType.GIRDERNAMECHANGE_CLOSE)  '调用事件处理
    End Sub

    '添加
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        AnalogButton.AnalogButton.SetOk()
        ' Enabling user-added rows creates the placeholder at NewRowIndex, and moving the current
        ' cell there starts editing the new row.
        dgv.AllowUserToAddRows = True
        dgv.CurrentCell = dgv.Rows(dgv.NewRowIndex).Cells(0)
        dgv.Rows(0).HeaderCell.Value = 0
    End Sub

    '窗体关闭事件
    Private Sub GirderForm_FormClosed(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' While the handler is still running an event, the close is cancelled. The state is saved
        ' and the close event raised only after the Revit-side work has finished.
        If m_Handler.IsEventRun() Then
            e.Cancel = True
        Else
            CacheUIDataToSql()
            m_Handler.EventRaise(EnumButtonType.GIRDERNAMECHANGE_CLOSE)
        End If
    End Sub

    ''' <summary>
    ''' Keeps a single saved row: the delete removes any earlier UI row before the insert. The saved
    ''' string looks like KL-DL-LL-L-1, where the last part is 1 when cbShow is checked and 0
    ''' otherwise.
    ''' </summary>
    Private Sub CacheUIDataToSql()
        Dim sql As String = ""
        sql = "delete from fm_bjsb_history where BJName='GirderNameChange UIData'"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Dim info As String = TextKL.Text
        info = info & "-" & TextDL.Text
        info = info & "-" & TextLL.Text
        info = info & "-" & TextCL.Text
        If cbShow.Checked Then
            info = info & "-" & "1"
        Else
            info = info & "-" & "0"
        End If
        Updateins_fm_bjsb_history(1, "GirderNameChange UIData", info, "1")
    End Sub
    ''' <summary>
    ''' Inserts by position, so the five parameters must follow the table's column order. The fifth
    ''' column always receives an empty string.
    ''' </summary>
    Private Sub Updateins_fm_bjsb_history(id As Integer, bjName As String, info As String, type As String)
        Dim sql As String = ""
        sql = "insert into fm_bjsb_history values(?,?,?,?,?)"
        g_db.SqlParameters.Clear()

        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(bjName, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(info, Nothing, Nothing, Nothing) '字符串的Bj_info
        g_db.SqlParameters.Add(type, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
    End Sub

    '梁名称识别
    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnSB.Click
        ' Identification requires at least one extracted layer. It takes a snapshot of the
        ' markers, rebuilds every pool from the layer objects, and fills the grid with one row per
        ' distinct beam name.
        AnalogButton.AnalogButton.SetOk()
        Dim lbz2 As Lbz
        Dim lbz1 As Lbz
        If ListZF.Items.Count = 0 Then
            MsgBox("梁边线图层没提取", vbInformation, "提示")
            Exit Sub
        End If
        klStr = TextKL.Text
        dlStr = TextDL.Text
        llStr = TextLL.Text
        lStr = TextCL.Text
        ' The pools must be emptied first, because GetZSign only appends and would otherwise list
        ' labels from the previous run again.
        ColClear()
        GetZSign(False)   '提取图层
        Dim lbzCol As New Collection
        Dim lbzStrList As New List(Of String)

        '根据名称排除重复添加
        For Each textMark As Lbz In lbzTextCol
            ' Keys in a VB Collection compare without regard to case, so KL1 and kl1 count as one
            ' name. The first label with a non-zero width and height is kept. A zero-sized label
            ' is replaced by a later label of the same name, while lbzStrList records each name
            ' only once.
            If lbzCol.Contains(textMark.name) Then
                lbz1 = lbzCol(textMark.name)
                If lbz1.width <> 0 And lbz1.higth <> 0 Then
                    Continue For
                Else
                    lbzCol.Remove(textMark.name)
                    lbzCol.Add(textMark, textMark.name)
                End If
            Else
                lbzCol.Add(textMark, textMark.name)
                lbzStrList.Add(textMark.name)
            End If
        Next

        '排序
        Dim strReplace As New StrOrderClass
        ' StrOrderClass orders the names through PublicMethod.CompareStr.
        lbzStrList.Sort(strReplace)
        '插入呈现
        dgv.Rows.Clear()
        ' coldgv holds the names already displayed, so two labels whose GetGirderName results
        ' coincide produce only one row. The size column is written as width*height, which
        ' GetListLbz later splits on *.
        Dim coldgv As New Collection
        For Each key In lbzStrList
            lbz2 = lbzCol(key)
            Dim girderName = GetGirderName(lbz2)
            Dim header = lbz2.width.ToString & "*" & lbz2.higth.ToString
            If coldgv.Contains(girderName) Then Continue For
            coldgv.Add("", girderName)
            ' Columns 2 and 3 keep the label's insertion point, which the double-click handler
            ' uses to centre the view.
            dgv.Rows.Add(girderName, header, lbz2.comtext.pt.X, lbz2.comtext.pt.Y)
        Next
    End Sub

    ''' <summary>
    ''' Copies ZFCol into the list box. The list stays empty when Init has not set ZFCol.
    ''' </summary>
    Private Sub Load_listzf()
        ListZF.Items.Clear()
        Dim i As String
        If ZFCol Is Nothing = False Then
            For Each i In ZFCol
                ListZF.Items.Add(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' LbzArcCol and the id counters are not touched here.
    ''' </summary>
    Private Sub ColClear()
        LbzLineCol.Clear()
        lbzTextCol.Clear()
        LbzNameCol.Clear()
        CUbzcol.Clear()
        lines.Clear()
        arcs.Clear()

    End Sub

    ''' <summary>
    ''' Walks every chosen layer that has objects in AllLayerCol and passes each object to
    ''' LbzAnalysis. With bn True, an object is analysed only when its bounding rectangle overlaps
    ''' the rectangle spanned by the picked box. Layers missing from AllLayerCol, or holding no
    ''' objects, are skipped.
    ''' </summary>
    Private Sub GetZSign(bn As Boolean)
        Dim count As Integer = ZFCol.Count
        For index = 1 To count
            Dim layername As String = ZFCol.Item(index)
            If AllLayerCol.Contains(layername) Then
                If AllLayerCol.Item(layername) Is Nothing Then Continue For
                If bn = False Then
                    Dim layerObjCol As Collection = Nothing
                    layerObjCol = AllLayerCol.Item(layername)
                    If layerObjCol Is Nothing OrElse layerObjCol.Count = 0 Then Continue For
                    Dim layercount As Integer = layerObjCol.Count
                    For index1 = 1 To layercount
                        LbzAnalysis(layerObjCol.Item(index1))
                    Next
                Else
                    Dim layerObjCol As Collection = AllLayerCol.Item(layername)
                    If layerObjCol Is Nothing OrElse layerObjCol.Count = 0 Then Continue For
                    Dim layercount As Integer = layerObjCol.Count
                    For index1 = 1 To layercount
                        Dim drawGraphy As GraphicsBlock = CADConvertClass.GetGraphyByElem(layerObjCol.Item(index1))
                        Dim mbr1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(drawGraphy)
                        ' The picked box becomes a bounded line from Min to Max, so the line's MBR
                        ' equals the box rectangle.
                        Dim pickLine As Line = Line.CreateBound(PickedBox.Min, PickedBox.Max)
                        Dim mbr2 As MBRDoubleVar = CADConvertClass.GetGraphyByElem(pickLine).DblMbr
                        If OverlayClass.IsMbrOver(mbr1, mbr2) Then
                            LbzAnalysis(layerObjCol.Item(index1))
                        Else
                            Continue For
                        End If
                    Next
                End If
            End If
        Next
        ' The order matters. Name-only labels first claim a nearby standalone size text, and only
        ' those still unmatched fall back to same-named sized labels or database sizes.
        LbzSelectSize()
        LbzOnlyNameGetWidth()
    End Sub

    '分析
    Private Sub LbzAnalysis(ByVal ele As Object)
        ' Non-text graphics become line and arc pieces. A text becomes a ComText, which NameIsTrue
        ' sorts into one of the three label pools.
        Dim draGra As GraphicsBlock = CADConvertClass.GetGraphyByElem(ele)
        If TypeOf draGra Is TextObjectBlock = False Then
            GraphicsLbZAdd(draGra)
        Else
            Dim textInfo As New ComText
            ' The element behind a text block is cast to CADTextData. Its insertion point seeds
            ' the MBR through LayerObjectClass.GetMbrValue, and mbrpt is the centre of that MBR.
            Dim dblpt As PointDouble = TransformGraphy.XYToPointDouble(CType(ele, CADTextData).Point)
            textInfo.fid = 1
            ' Trimming here is why regex5 needs a size after the space.
            textInfo.str = CType(ele, CADTextData).Text.Trim
            textInfo.angle = CType(draGra, TextObjectBlock).Angle
            textInfo.MBR = New MBRVar
            LayerObjectClass.GetMbrValue(dblpt, textInfo.MBR)
            textInfo.mbrpt = New PointDouble((textInfo.MBR.XMax + textInfo.MBR.XMin) / 2, (textInfo.MBR.YMin + textInfo.MBR.YMax) / 2)
            textInfo.pt = New PointDouble(CType(draGra, TextObjectBlock).X, CType(draGra, TextObjectBlock).Y)
            textInfo.textObj = draGra
            NameIsTrue(textInfo)
        End If
    End Sub

    ''' <summary>
    ''' Flattens a graphic into LbzLineCol and LbzArcCol, recursing into union blocks, whose data is
    ''' indexed from 1. Other graphic types are ignored.
    ''' </summary>
    Private Sub GraphicsLbZAdd(ByVal obj As GraphicsBlock)
        If TypeOf obj Is PolyLineBlock Then
            Dim lineTmp As New GirderLineShape
            lbzLineId += 1
            lineTmp.id = lbzLineId
            ' Only the first two vertices are read, so a polyline with several segments is
            ' recorded as its first segment.
            lineTmp.Pt1 = CType(obj, PolyLineBlock).ps(0)
            lineTmp.pt2 = CType(obj, PolyLineBlock).ps(1)
            lineTmp.Angle = ComponentMath.GetLineAngle(lineTmp.Pt1, lineTmp.pt2)
            lineTmp.lineObj = CType(obj, PolyLineBlock)
            LbzLineCol.Add(lineTmp)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim arcTmp As New GirderArcShape
            lbzArcid += 1
            arcTmp.id = lbzArcid
            arcTmp.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            arcTmp.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' Negating the angles reverses the sweep, so start and end swap to describe the same
            ' arc. For example, StartAng 30 and EndAng 90 give StartAngle 270 and EndAngle 330.
            arcTmp.StartAngle = (360 - CType(obj, ArcBlock).EndAng)
            arcTmp.EndAngle = (360 - CType(obj, ArcBlock).StartAng)
            arcTmp.arcobj = CType(obj, ArcBlock)
            LbzArcCol.Add(arcTmp)
        ElseIf TypeOf obj Is UnionBlock Then
            Dim Count As Integer = CType(obj, UnionBlock).data.Count
            For i As Integer = 1 To Count
                GraphicsLbZAdd(CType(obj, UnionBlock).data(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Tries the patterns in a fixed order: plain size, slashed size, bracketed label, spaced
    ''' label, bracketed label with a slashed size, then bare name. The first match wins. A text is
    ''' dropped when its name contains none of the four markers or its numbers do not parse.
    ''' </summary>
    Private Sub NameIsTrue(ByVal textInfo As ComText)
        Dim lbzName As String = "", str1 As String = ""
        Dim lbzNum As Integer
        Dim nameStr As String = ""
        Dim strArr As String() = Nothing
        Dim sizeWidth As Integer
        Dim heigth As Integer
        Dim lbzClass As String = ""
        Dim mark As Lbz
        If sizeRegex.IsMatch(Trim(textInfo.str)) Then
            ' Without a bracket, IndexOf returns -1, so Substring starts at 0 and keeps the whole
            ' text. All separators become × before the split, so 300*600 gives width 300 and
            ' height 600.
            str1 = Trim(textInfo.str.Substring(textInfo.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            strArr = str1.Split("×")
            If IsNumeric(strArr(0)) Then sizeWidth = CInt(strArr(0)) Else Exit Sub
            If IsNumeric(strArr(1)) Then heigth = CInt(strArr(1)) Else Exit Sub
            mark = New Lbz
            lbzTextId += 1
            mark.id = lbzTextId
            mark.comtext = textInfo
            mark.width = sizeWidth
            mark.higth = heigth
            CUbzcol.Add(mark)
        ElseIf regex7.IsMatch(textInfo.str) Then '正则匹配尺寸带斜杠的
            str1 = Trim(textInfo.str.Substring(textInfo.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            strArr = str1.Split("×")   '  300x300/325  3000*300/500
            If IsNumeric(strArr(0)) Then sizeWidth = CInt(strArr(0)) Else Exit Sub  '宽度值
            '计算高度
            Dim strh As String = strArr(1)  '300/325  300/500
            Dim strArrh As String() = strh.Split("/")  '斜杠分隔的数组 
            If strArrh IsNot Nothing Then
                If strArrh.Length = 2 Then
                    If IsNumeric(strArrh(0)) AndAlso IsNumeric(strArrh(1)) Then
                        ' The height is the average of the two values. For 300x300/325 this is
                        ' (325 + 300) / 2 = 312.5, which assignment to an Integer rounds to the
                        ' even value 312.
                        heigth = (CInt(strArrh(1)) + CInt(strArrh(0))) / 2
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If  '处理到这儿就获取了宽度和高度的整数，存放在sizeWidth、heigth变量中(下限整数与上限整数的均值)

            mark = New Lbz
            lbzTextId += 1
            mark.id = lbzTextId
            mark.comtext = textInfo
            mark.width = sizeWidth
            mark.higth = heigth
            CUbzcol.Add(mark)
        ElseIf regex1.IsMatch(textInfo.str) Then
            '正则匹配带括号的 
            lbzName = Trim(textInfo.str.Substring(0, textInfo.str.IndexOf("(")))
            ' For KL1(3A) 300×600, this gives the name KL1, the size text 300×600 and the bracket
            ' content 3A.
            str1 = Trim(textInfo.str.Substring(textInfo.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            nameStr = Trim(textInfo.str.Substring(textInfo.str.IndexOf("(") + 1, textInfo.str.IndexOf(")") - textInfo.str.IndexOf("(") - 1))
            If lbzName.Contains(klStr) Then
                lbzClass = "框架梁"
            ElseIf lbzName.Contains(dlStr) Then
                lbzClass = "独立梁"
            ElseIf lbzName.Contains(llStr) Then
                lbzClass = "连梁"
            ElseIf lbzName.Contains(lStr) Then
                lbzClass = "次梁"
            Else
                Exit Sub
            End If
            ' The bracket content sets num. 3 gives 3; 3A gives 3 + 1 = 4; 3B, or any other
            ' trailing character, gives 3 + 2 = 5. Content such as WKL, which is not numeric even
            ' without its last character, gives 1.
            If IsNumeric(nameStr) Then
                lbzNum = nameStr
            ElseIf IsNumeric(nameStr.Substring(0, nameStr.Length - 1)) Then
                lbzNum = nameStr.Substring(0, nameStr.Length - 1)
                If nameStr.EndsWith("a") OrElse nameStr.EndsWith("A") Then
                    lbzNum = lbzNum + 1
                Else
                    lbzNum = lbzNum + 2
                End If
            Else
                lbzNum = 1
            End If

            ' When the text ends at the bracket, regex3 matches and the label is stored as
            ' name-only, with width 0 and a placeholder height of 10.
            If regex3.IsMatch(textInfo.str) Then   '不带尺寸括号  (3A)
                mark = New Lbz
                lbzTextId += 1
                mark.id = lbzTextId
                mark.comtext = textInfo
                mark.classname = lbzClass
                mark.name = lbzName
                mark.higth = 10
                mark.width = 0
                mark.num = lbzNum
                mark.isOnlyName = True
                mark.widths = Nothing
                mark.higths = Nothing

                LbzNameCol.Add(mark)

            ElseIf sizeRegex.IsMatch(str1) Then
                strArr = str1.Split("×")
                If IsNumeric(strArr(0)) Then sizeWidth = CInt(strArr(0)) Else Exit Sub
                If IsNumeric(strArr(1)) Then heigth = CInt(strArr(1)) Else Exit Sub
                mark = New Lbz
                lbzTextId += 1
                mark.id = lbzTextId
                mark.comtext = textInfo
                mark.classname = lbzClass
                mark.name = lbzName
                mark.higth = heigth
                mark.width = sizeWidth
                mark.num = lbzNum
                mark.isOnlyName = False
                mark.widths = Nothing
                mark.higths = Nothing

                lbzTextCol.Add(mark)

            End If
        ElseIf regex5.IsMatch(textInfo.str) Then
            '带空格(第一个空格前为文字，后为尺寸)
            lbzName = textInfo.str.Substring(0, textInfo.str.IndexOf(" "))  '前面字符串为梁名
            ' The name is everything before the first space and the size is everything after it,
            ' so KL1 300×600 gives the name KL1 and the size 300×600.
            str1 = Trim(textInfo.str.Substring(textInfo.str.IndexOf(" ") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")  '后面字符串为尺寸
            If lbzName.Contains(klStr) Then
                lbzClass = "框架梁"
            ElseIf lbzName.Contains(dlStr) Then
                lbzClass = "独立梁"
            ElseIf lbzName.Contains(llStr) Then
                lbzClass = "连梁"
            ElseIf lbzName.Contains(lStr) Then
                lbzClass = "次梁"
            Else
                Exit Sub
            End If
            ' num keeps its initial value of 0 here, so GetGirderName later shows the name without
            ' a bracketed count.
            lbzNum = lbzNum  '默认为0号

            strArr = str1.Split("×")
            If IsNumeric(strArr(0)) Then sizeWidth = CInt(strArr(0)) Else Exit Sub
            If IsNumeric(strArr(1)) Then heigth = CInt(strArr(1)) Else Exit Sub
            mark = New Lbz
            mark.comtext = textInfo
            lbzTextId += 1
            mark.id = lbzTextId
            mark.classname = lbzClass
            mark.name = lbzName
            mark.higth = heigth
            mark.width = sizeWidth
            mark.num = lbzNum
            mark.isOnlyName = False
            mark.widths = Nothing
            mark.higths = Nothing

            lbzTextCol.Add(mark)

        ElseIf regex6.IsMatch(textInfo.str) Then  '带括号的尺寸带斜杠的
            lbzName = Trim(textInfo.str.Substring(0, textInfo.str.IndexOf("(")))
            str1 = Trim(textInfo.str.Substring(textInfo.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            nameStr = Trim(textInfo.str.Substring(textInfo.str.IndexOf("(") + 1, textInfo.str.IndexOf(")") - textInfo.str.IndexOf("(") - 1))
            If lbzName.Contains(klStr) Then
                lbzClass = "框架梁"
            ElseIf lbzName.Contains(dlStr) Then
                lbzClass = "独立梁"
            ElseIf lbzName.Contains(llStr) Then
                lbzClass = "连梁"
            ElseIf lbzName.Contains(lStr) Then
                lbzClass = "次梁"
            Else
                Exit Sub
            End If
            If IsNumeric(nameStr) Then
                lbzNum = nameStr
            ElseIf IsNumeric(nameStr.Substring(0, nameStr.Length - 1)) Then
                lbzNum = nameStr.Substring(0, nameStr.Length - 1)
                If nameStr.EndsWith("a") OrElse nameStr.EndsWith("A") Then
                    lbzNum = lbzNum + 1
                Else
                    lbzNum = lbzNum + 2
                End If
            Else
                lbzNum = 1
            End If
            '计算宽度和高度
            sizeWidth = str1.Substring(0, str1.IndexOf("×"))  '宽度值
            ' The values come from the positions of × and /. For 300×600/700, the width is 300 and
            ' the height is (600 + 700) × 0.5 = 650.
            Dim x2 As Integer = str1.Substring(str1.IndexOf("×") + 1, str1.IndexOf("/") - str1.IndexOf("×") - 1)
            Dim y2 As Integer = str1.Substring(str1.IndexOf("/") + 1)
            heigth = (x2 + y2) * 0.5

            mark = New Lbz
            lbzTextId += 1
            mark.id = lbzTextId
            mark.comtext = textInfo
            mark.classname = lbzClass
            mark.name = lbzName
            mark.higth = heigth
            mark.width = sizeWidth
            mark.num = lbzNum
            mark.isOnlyName = False
            mark.widths = Nothing
            mark.higths = Nothing

            lbzTextCol.Add(mark)

        ElseIf regex4.IsMatch(textInfo.str) Then
            '只有梁名字 
            nameStr = Trim(textInfo.str)
            ' Bare names have no count, so num is fixed at 1, and GetGirderName later renders L1
            ' as L1(1).
            If nameStr.Contains(klStr) Then
                lbzClass = "框架梁"
            ElseIf nameStr.Contains(dlStr) Then
                lbzClass = "独立梁"
            ElseIf nameStr.Contains(llStr) Then
                lbzClass = "连梁"
            ElseIf nameStr.Contains(lStr) Then
                lbzClass = "次梁"
            Else
                Exit Sub
            End If
            lbzNum = 1
            mark = New Lbz
            lbzTextId += 1
            mark.id = lbzTextId
            mark.comtext = textInfo
            mark.classname = lbzClass
            mark.name = nameStr
            mark.higth = 10
            mark.width = 0
            mark.num = lbzNum
            mark.isOnlyName = True
            mark.widths = Nothing
            mark.higths = Nothing

            LbzNameCol.Add(mark)
        End If
    End Sub

    '针对没有尺寸的梁名，找出它的尺寸填充到只有名字的Lbz尺寸中去，找不到这个尺寸就不管它。（这个尺寸允许有多个值）
    Private Sub LbzOnlyNameGetWidth()
        ' Handles each name-only label still unmatched after LbzSelectSize. It collects candidate
        ' sizes from sized labels of the same name, then from the public component tables, takes
        ' the first candidate as the size, and moves the label into lbzTextCol. Labels with no
        ' candidate stay in LbzNameCol and never reach the grid.
        Dim mark As Lbz
        Dim lbz1 As Lbz
        Dim i As Integer = 1
        Dim ds1 As DataSet = Nothing
        Dim col As New Collection


        '连接数据库  梁名与尺寸分别读到不同的列中
        Dim sql As String = "select a.id,a.name,c.value from pub_cpt_item a , pub_cpt_class b ,pub_cpt_item_param c  where a.pid=b.id and (b.typename='框架梁' or b.typename='次梁'or b.typename='独立梁') and c.pid=a.id order by a.id,c.id "
        g_db.SqlParameters.Clear()
        ' A failed query exits before any name-only label is matched, including matches against
        ' same-named sized labels.
        If Not g_db.QueryInterfacePara(sql, ds1, "查找公共构件出错") Then Exit Sub
        If ds1 Is Nothing OrElse ds1.Tables(0).Rows.Count = 0 Then
        Else
            ' With six rows, count is 4, so i takes 0, 2 and 4 and pairs the rows (0,1), (2,3) and
            ' (4,5). An odd last row is not read.
            Dim count As Integer = ds1.Tables(0).Rows.Count - 2
            i = 0
            While i <= count   '  0 2 4 6 8     1 3 5 7 9
                mark = New Lbz
                mark.name = ds1.Tables(0).Rows(i).Item(1)
                mark.width = ds1.Tables(0).Rows(i).Item(2)
                mark.higth = ds1.Tables(0).Rows(i + 1).Item(2)
                ' col maps each component name to a Collection holding every width and height pair
                ' stored under that name.
                If col.Contains(mark.name) Then
                    CType(col.Item(mark.name), Collection).Add(mark)
                Else
                    Dim tmp As New Collection
                    tmp.Add(mark)
                    col.Add(tmp, mark.name)
                End If
                i = i + 2
            End While
            ds1.Dispose()
            ds1 = Nothing
        End If


        i = 1
        ' The index is kept by hand because a matched label is removed from LbzNameCol, which
        ' shifts the later items down. i advances only when the label stays.
        While i <= LbzNameCol.Count
            lbz1 = LbzNameCol(i)
            Dim count As Integer = lbzTextCol.Count
            For j = 1 To count
                mark = lbzTextCol(j)
                ' Skips name-only labels, including those moved in by earlier passes of this loop,
                ' which keep isOnlyName True.
                If mark.isOnlyName Then Continue For
                If lbz1.name = mark.name Then
                    '将尺寸值赋值给一个没有尺寸的梁名lbz1
                    If lbz1.widths Is Nothing Then
                        ' The arrays grow one slot at a time. ReDim Preserve to upper bound Length
                        ' turns an array of length n into one of length n+1, and the size goes
                        ' into the new last slot.
                        ReDim lbz1.widths(0)
                        ReDim lbz1.higths(0)
                    Else
                        ReDim Preserve lbz1.widths(lbz1.widths.Length)
                        ReDim Preserve lbz1.higths(lbz1.higths.Length)
                    End If
                    lbz1.widths(lbz1.widths.Length - 1) = mark.width
                    lbz1.higths(lbz1.higths.Length - 1) = mark.higth
                End If
            Next
            If col.Contains(lbz1.name) Then
                Dim count1 As Integer = CType(col.Item(lbz1.name), Collection).Count
                For j = 1 To count1
                    mark = CType(col.Item(lbz1.name), Collection).Item(j)
                    If lbz1.widths Is Nothing Then
                        ReDim lbz1.widths(0)
                        ReDim lbz1.higths(0)
                    Else
                        ReDim Preserve lbz1.widths(lbz1.widths.Length)
                        ReDim Preserve lbz1.higths(lbz1.higths.Length)
                    End If
                    lbz1.widths(lbz1.widths.Length - 1) = mark.width
                    lbz1.higths(lbz1.higths.Length - 1) = mark.higth
                Next
            End If
            ' The first candidate wins: sizes from labels come before database sizes, each in the
            ' order they were found.
            If lbz1.widths Is Nothing OrElse lbz1.widths.Length = 0 Then
                i = i + 1
            Else
                lbz1.width = lbz1.widths(0)
                lbz1.higth = lbz1.higths(0)
                lbzTextCol.Add(lbz1)
                LbzNameCol.Remove(i)
            End If
        End While
    End Sub

    '尺寸获取
    Private Sub LbzSelectSize()
        ' Gives each name-only label the size of a standalone size text at the same angle that
        ' lies within twice the height of the label's own text outline. The size text is consumed,
        ' and the label moves to lbzTextCol.
        Dim lbz1 As Lbz, lbz2 As Lbz
        Dim i = 1, j As Integer
        j = j
        Dim dismin As Double
        Dim tmpcol As New Collection
        Dim flag As Boolean = False
        Dim GPath As New GraphicsPath
        While i <= LbzNameCol.Count
            '一条梁名
            flag = False
            lbz1 = LbzNameCol(i)
            GPath.Reset()
            ' The outline height comes from laying out the label text in Arial, style 2 (italic),
            ' at the CAD text size, so the distance limit scales with the text. For example, an
            ' outline 350 high accepts size texts closer than 700.
            GPath.AddString(lbz1.comtext.str, (New FontFamily("arial")), 2, lbz1.comtext.textObj.TextSize, New System.Drawing.Point(0, 0), StringFormat.GenericDefault)
            Dim rec As RectangleF = GPath.GetBounds()
            j = 1
            ' Size texts are checked in collection order and the first one close enough is taken,
            ' not the nearest.
            While j <= CUbzcol.Count
                lbz2 = CUbzcol(j)
                If ComponentMath.IsSameAngle(lbz1.comtext.angle, lbz2.comtext.angle) Then
                    dismin = CADCommTextClass.GetTextToTextMinLen(lbz1.comtext.textObj, lbz2.comtext.textObj)
                    If dismin < rec.Height * 2 Then
                        lbz1.width = lbz2.width
                        lbz1.higth = lbz2.higth
                        lbz1.isOnlyName = False
                        ' Removing the used size text means it cannot be given to another label.
                        ' Exit While ends the scan once a match is found.
                        CUbzcol.Remove(j)
                        flag = True
                        Exit While
                    End If
                End If
                j = j + 1
            End While
            If flag Then
                LbzNameCol.Remove(i)
                lbzTextCol.Add(lbz1)
            Else
                i = i + 1
            End If
        End While
    End Sub

    '遍历一层,或者居中集合
    Private Sub GraphicsAdd(ByVal obj As GraphicsBlock)
        ' Groups graphics. A line joins the first group whose first line has the same angle, and
        ' an arc joins the first group whose first arc has the same centre. Otherwise a new group
        ' is opened. Union blocks are walked recursively.
        Dim i As Integer, count As Integer, newcol As Collection
        If TypeOf obj Is PolyLineBlock Then
            Dim lineTmp As New GirderLineShape
            leLineId += 1
            lineTmp.id = leLineId
            lineTmp.Pt1 = CType(obj, PolyLineBlock).ps(0)
            lineTmp.pt2 = CType(obj, PolyLineBlock).ps(1)
            lineTmp.Angle = ComponentMath.GetLineAngle(lineTmp.Pt1, lineTmp.pt2)
            lineTmp.lineObj = CType(obj, PolyLineBlock)
            count = lines.Count
            For i = 1 To count
                newcol = lines(i)
                Dim angle As Double = CType(newcol(1), GirderLineShape).Angle
                If ComponentMath.IsSameAngle(lineTmp.Angle, angle) Then
                    newcol.Add(lineTmp)
                    Exit Sub
                End If
            Next
            newcol = New Collection
            newcol.Add(lineTmp)
            lines.Add(newcol)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim arcTmp As New GirderArcShape
            leArcId += 1
            arcTmp.id = leArcId
            arcTmp.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            arcTmp.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            arcTmp.StartAngle = (360 - CType(obj, ArcBlock).EndAng)
            arcTmp.EndAngle = (360 - CType(obj, ArcBlock).StartAng)
            arcTmp.arcobj = CType(obj, ArcBlock)
            count = arcs.Count
            For i = 1 To count
                newcol = arcs(i)
                Dim originPt As PointDouble = CType(newcol(1), GirderArcShape).OriginPt
                If ComponentMath.IsSamePoint(arcTmp.OriginPt, originPt) Then
                    newcol.Add(arcTmp)
                    Exit Sub
                End If
            Next
            newcol = New Collection
            newcol.Add(arcTmp)
            arcs.Add(newcol)
        ElseIf TypeOf obj Is UnionBlock Then
            Dim Count1 As Integer = CType(obj, UnionBlock).data.Count
            For j As Integer = 1 To Count1
                GraphicsAdd(CType(obj, UnionBlock).data(j))
            Next
        End If
    End Sub

    '根据字母排序
    Private Sub OrderString(ByRef l As List(Of String))
        ' Sorts in place by selection. For each position it scans the rest of the list, replacing
        ' the candidate whenever PublicMethod.CompareStr(candidate, other) is true, then swaps the
        ' final candidate into that position.
        For i = 0 To l.Count - 1
            Dim min As String = l(i)
            Dim flag As Integer = -1
            For j = i + 1 To l.Count - 1
                If PublicMethod.CompareStr(min, (l(j))) Then
                    min = l(j)
                    flag = j
                End If
            Next
            If flag = -1 Then
                Continue For
            End If
            l(flag) = l(i)
            l(i) = min
        Next
    End Sub

    '获取拼接的梁名
    Private Function GetGirderName(mark As Lbz) As String
        ' Builds the displayed name. Full-width closing brackets are first turned into ASCII, and
        ' a text with a bracket is cut after the first closing bracket, so KL1(3A) 300×600 gives
        ' KL1(3A). Otherwise the name and num give KL1(2), or just the name when num is 0.
        Dim girderName As String = ""
        girderName = mark.comtext.str
        girderName = girderName.Replace("）", ")")

        If girderName.Contains(")") Then
            girderName = girderName.Substring(0, girderName.IndexOf(")") + 1)
            Return girderName
        Else
            If mark.num <> 0 Then
                girderName = mark.name & "(" & mark.num & ")"
            Else
                girderName = mark.name
            End If

            Return girderName
        End If


    End Function

    ''' <summary>
    ''' Calls NewBeamType in the family CX矩形梁 for each usable grid row and counts the rows for which
    ''' a type comes back. Millimetre sizes become Revit internal feet by dividing by 304.8, so 300
    ''' becomes about 0.984. This must run inside the transaction opened by ChangZD.
    ''' </summary>
    Private Function DrawGirderInRevit() As Integer
        Dim lbzList As List(Of Lbz) = GetListLbz()
        Dim num As Integer = 0  '识别出的数量作为返回值

        For Each g In lbzList
            Dim beamType = ComponentFunctionLib.GeometryClass.NewBeamType(PubModule.m_doc, "CX矩形梁", g.name, g.width / 304.8, g.higth / 304.8, False)
            If beamType Is Nothing Then
                Continue For
                '不计入到num
            Else
                num = num + 1
            End If

        Next
        Return num
    End Function

    ''' <summary>
    ''' Reads the grid back. Rows with an empty name or size cell, and rows sized 0*0, are skipped.
    ''' The size cell must be in width*height form with integer parts, as BtnSB writes it.
    ''' </summary>
    Private Function GetListLbz() As List(Of Lbz)
        Dim lbzList As New List(Of Lbz)
        For Each row As DataGridViewRow In dgv.Rows
            Dim mark As New Lbz
            If row.Cells(0).Value Is Nothing Then Continue For  '第一列没有值跳过这一行
            If row.Cells(1).Value Is Nothing Then Continue For
            If CType(row.Cells(1).Value, String) = "0*0" Then Continue For
            Dim girderName As String = row.Cells(0).Value
            Dim headers As String = row.Cells(1).Value
            Dim sa() As String = headers.Split("*")
            mark.name = girderName
            mark.width = CInt(sa(0))
            mark.higth = CInt(sa(1))

            lbzList.Add(mark)
        Next
        Return lbzList
    End Function

    ''' <summary>
    ''' Refreshes the layer list and sets this form as the handler's current object before raising
    ''' event code 2. cbShow_CheckedChanged repeats the same registration.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        m_RevitHandler.mIObj = Me  '被杀死的model节点改的
        m_RevitHandler.EventRaise(2)
    End Sub

    ''' <summary>
    ''' Runs type creation inside one transaction with a marquee progress bar, then reports how many
    ''' types came back and the elapsed time. The commit is in Finally, so types created before an
    ''' exception are kept. If DrawGirderInRevit throws, Result stays 0 and the report still
    ''' appears.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        '记录开始时间
        Dim StartTime As DateTime = System.DateTime.Now

        MarqueeProgress.Start()
        Dim trans As New Transaction(m_doc, "Import CAD")
        Dim Result As Integer = 0
        Try
            MarqueeProgress.SetTipInfo("正在进行梁名称转化")
            trans.Start()

            Result = DrawGirderInRevit()

        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString() & ex.StackTrace)
        Finally
            trans.Commit()
            MarqueeProgress.close()
        End Try
        Me.Focus()
        '记录结束时间
        Dim EndTime As DateTime = System.DateTime.Now
        '计算两个时间的时间间隔
        Dim SpaceTime As TimeSpan = EndTime.Subtract(StartTime)
        ' Only whole hours, minutes and seconds are shown, so a run under one second reports
        ' 0时0分0秒.
        TaskDialog.Show("提示", "成功识别" & Result.ToString & "个梁类型" & vbCrLf & "时间：" & SpaceTime.Hours & "时" & SpaceTime.Minutes & "分" & SpaceTime.Seconds & "秒")
        Return True

    End Function

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub

    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange


    End Sub

    Private Sub dgv_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgv.CellMouseDoubleClick
        If dgv.CurrentRow Is Nothing Then Exit Sub
        ' Centres the active view on the label insertion point stored in columns 2 and 3,
        ' converting millimetres to feet by dividing by 304.8.
        RevitCPUClass.CenterInView(PubModule.commandData.Application.ActiveUIDocument, New XYZ(dgv.CurrentRow.Cells(2).Value / 304.8, dgv.CurrentRow.Cells(3).Value / 304.8, 0), 15)
    End Sub

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' Passes the current state of cbShow, together with the given object, to
        ' PublicMethod.LayerVisibleAndTagCreate.
        PublicMethod.LayerVisibleAndTagCreate(obj, cbShow.Checked, False, Nothing, Nothing)
    End Sub

    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        m_RevitHandler.mIObj = Me  '被杀死的model节点改的
        m_RevitHandler.EventRaise(2)
    End Sub

#Region "比较器"
    ''' <summary>
    ''' Comparer for List.Sort built on PublicMethod.CompareStr. It returns 1 when CompareStr(first,
    ''' second) is true and -1 otherwise, never 0, so even equal strings are given an order.
    ''' </summary>
    Protected Class StrOrderClass
        Implements IComparer(Of String)
        Public Function Compare(first As String, second As String) As Integer Implements IComparer(Of String).Compare
            If PublicMethod.CompareStr(first, second) Then
                Return 1
            Else
                Return -1
            End If
        End Function

    End Class
#End Region
End Class
