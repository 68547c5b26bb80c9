' Turns CAD graphics blocks (polylines, arcs, ellipses and unions of them, with coordinates in
' millimetres) into Revit geometry: model curves on a level, detail curves in the active view, a
' CurveLoop at a chosen height, and diamond-shaped revision clouds with optional tags. Coordinates
' are divided by 304.8 to reach Revit's internal feet, and for a polyline only its begin and end
' points are used. Most element-creating methods work on the shared m_doc and its active view and
' open no transaction themselves; the two layer-visibility methods open and commit their own. The
' remaining helpers fill a level combo box, order strings that contain numbers, group window
' graphics by facing parallel lines, collect planar faces, detect open forms and hold regex
' patterns for annotation text.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports CadLib
Imports GraphicsMathLib
Imports System.Text.RegularExpressions
Imports RevitLibIxreVik
Imports ComponentFunctionLib

''' <summary>
''' Apart from IsCross and the handle field, every member is Shared (Declare functions are
''' implicitly Shared), so callers use the class without an instance; the Revit methods reach the
''' document through the shared m_doc unless a Document is passed in as a parameter.
''' </summary>
Public Class PublicMethod
    Private active As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Win32 user32 import that returns the handle of the active window attached to the calling
    ''' thread's message queue, or zero when there is none.
    ''' </summary>
    Public Declare Function GetActiveWindow Lib "user32.dll" () As IntPtr
    ''' <summary>
    ''' Win32 user32 import that activates the given top-level window and returns the handle of the
    ''' window that was active before, so a caller can restore it afterwards.
    ''' </summary>
    Public Declare Function SetActiveWindow Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr
    ''' <summary>
    ''' Matches one of the listed letters, one or more digits, then "@" with optional digits,
    ''' optionally followed by "/" and more digits; for example "A12@150/200" and "C8@200" both
    ''' match, and so does "C8@" because the digits after "@" are optional.
    ''' </summary>
    Public Shared regularHGJ As New System.Text.RegularExpressions.Regex("(A|B|C|E|U|M|K|T|R)\d{1,}(@\d*/(\d)*|@\d*)")

    ''' <summary>
    ''' Matches letter, digits, "@", digits, then "*", "x" or "X" and more digits, for example
    ''' "B10@200x300"; unlike regularHGJ, the digits after "@" are required here.
    ''' </summary>
    Public Shared regexLJ As New System.Text.RegularExpressions.Regex("(A|B|C|E|U|M|K|T|R)\d+(@)\d+(\*|x|X)(\d+)")

    ''' <summary>
    ''' Matches digits, one of the listed letters, then digits, for example "4C25"; the pattern is
    ''' not anchored, so it also matches inside longer text.
    ''' </summary>
    Public Shared regexZJ As New System.Text.RegularExpressions.Regex("\d+(A|B|C|E|U|M|K|T|R)\d+")

    ''' <summary>
    ''' Matches a number with an optional decimal part, optionally followed by an ASCII "~" or
    ''' full-width "～" and a second number; since everything after the first number is optional,
    ''' "12" and "3.5" match as well as "3.5~4.2".
    ''' </summary>
    Public Shared regexBG As New System.Text.RegularExpressions.Regex("\d+(\.\d+)?(\~|\～)?(\d*(\.\d+)?)?")

    ''' <summary>
    ''' Matches a size written as two integers joined by "x", "X", "×" or "*", for example "200x300"
    ''' or "200*300"; decimals are not covered, so "200.5x300" only matches from "5x300".
    ''' </summary>
    Public Shared regexSize As New Regex("\d+(x|X|×|\*)\d+")

    '刷新添加楼层
    Public Shared Function SetLevelInComboBox(ByVal m_doc As Document, ByVal pComboBox As ComboBox, Optional ByVal IsNextLevel As Boolean = False) As List(Of Level)

        ' Fills the combo box with level names and selects the active view's level, or the one
        ' after it when IsNextLevel is set; the selected index equals the position in LevelList
        ' only if the box starts empty, because names are appended without clearing.
        Dim LevelList As List(Of Level) = RevitFloorClass.GetFloorLevels(m_doc)
        Dim i As Integer = 0
        Dim m As Integer = 0
        For Each lvel As Level In LevelList
            pComboBox.Items.Add(lvel.Name)
            ' Levels are matched by integer id against the active view's generating level, which
            ' must exist because it is read on every pass; if no level matches, m stays 0 and the
            ' first entry is selected.
            If lvel.Id.IntegerValue = m_doc.ActiveView.GenLevel.Id.IntegerValue Then
                m = i
            End If
            i = i + 1
        Next
        ' Example: with levels L1, L2, L3 and L2 active, m is 1 and index 2 (L3) is selected; with
        ' L3 active there is nothing above, so the message is shown and L3 stays selected.
        If IsNextLevel = True Then
            If m + 1 < LevelList.Count Then
                pComboBox.SelectedIndex = m + 1
            Else
                MsgBox("请添加更高的标高，作为顶标高！", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "提示")
                pComboBox.SelectedIndex = m
            End If
        Else
            pComboBox.SelectedIndex = m
        End If
        ' Returns the result of a second GetFloorLevels call rather than LevelList itself.
        Return RevitFloorClass.GetFloorLevels(m_doc)
    End Function


    ''' <summary>
    ''' 判断list中是否存在不同的数字
    ''' </summary>
    ''' <typeparam name="T">旧版本只支持String</typeparam>
    ''' <param name="sourceCollection">数组1</param>
    ''' <param name="targetCollection">数组2</param>
    ''' <returns>true存在不同 false 不存在</returns>
    Public Shared Function EqualList(Of T As IEquatable(Of T))(ByVal sourceCollection As IList(Of T), ByVal targetCollection As IList(Of T)) As Boolean
        ' Despite the name, the result is True when the lists differ; a Nothing list on either
        ' side counts as no difference and gives False.
        If sourceCollection Is Nothing OrElse targetCollection Is Nothing Then
            Return False
        End If

        ' Example: {"1","2"} against {"1","2","3"} returns True here without any element being
        ' compared.
        If sourceCollection.Count <> targetCollection.Count Then  '数量不同必然不等。  
            Return True
        End If

        ' Example: {"1","2"} against {"2","1"} has equal counts but fails SequenceEqual, which
        ' compares with IEquatable(Of T).Equals, so True is returned.
        If Not sourceCollection.SequenceEqual(targetCollection) Then Return True '使用SequenceEqual比较，相等序列要求顺序都相同
        Return False
    End Function

    ''' <summary>
    ''' 判断字符串排序
    ''' </summary>
    ''' <param name="str1"></param>
    ''' <param name="str2"></param>
    ''' <returns></returns>
    Public Shared Function CompareStr(ByVal str1 As String, ByVal str2 As String) As Boolean
        ' Returns True when str1 should sort after str2, comparing runs of digits by numeric value
        ' and other characters as text, so the result can serve as a "greater than" test in a
        ' sort.
        Dim IsNumr As New System.Text.RegularExpressions.Regex("\d")
        ' If either string has no digit, falls back to the plain string comparison of the "greater
        ' than" operator under the project's Option Compare setting; for example "B" against "A"
        ' gives True.
        If Not (IsNumr.IsMatch(str1) And IsNumr.IsMatch(str2)) Then
            If str1 > str2 Then
                Return True
            Else
                Return False
            End If
        End If

        ' Both strings contain a digit here, so SplitNum returns non-empty token arrays; tokens
        ' are then compared pairwise up to the shorter length.
        Dim Arr1$() = SplitNum(str1), Arr2$() = SplitNum(str2)
        Dim Len% = Arr1.Length
        If Len > Arr2.Length Then Len = Arr2.Length
        For i As Integer = 0 To Len - 1
            ' Both tokens are non-digit characters: equal ones move on to the next position,
            ' otherwise the string comparison decides.
            If Not IsNumeric(Arr1(i)) And Not IsNumeric(Arr2(i)) Then
                If Arr1(i) = Arr2(i) Then
                    Continue For
                Else
                    If Arr1(i) > Arr2(i) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            ElseIf IsNumeric(Arr1(i)) And (Not IsNumeric(Arr2(i))) Then
                ' A digit run sorts before a text token at the same position, so "1" against "A"
                ' gives False here and the reverse pair gives True in the next branch.
                Return False
            ElseIf Not IsNumeric(Arr1(i)) And IsNumeric(Arr2(i)) Then
                Return True
            Else  '后面都是数字
                ' Both tokens are digit runs and are compared as Integer values, which puts "A9"
                ' before "A10" (9 < 10) where a plain string comparison would not; a run too long
                ' for Integer makes CType throw.
                If CType(Arr1(i), Integer) = CType(Arr2(i), Integer) Then
                    Continue For
                Else
                    If CType(Arr1(i), Integer) > CType(Arr2(i), Integer) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Next
        ' Reached when every shared token is equal, for example "A1" against "A1B", so extra
        ' trailing tokens on either side never make the result True.
        Return False
    End Function

    ''' <summary>
    ''' Splits a string into tokens in which each run of consecutive digits forms one token and
    ''' every other character forms its own token; for example "AB12-3" becomes
    ''' {"A","B","12","-","3"}, and an empty string returns Nothing.
    ''' </summary>
    Private Shared Function SplitNum(ByVal str As String) As String()
        Dim cr() As Char = str.ToCharArray
        Dim s$() = Nothing, i% = 0, sTemp$ = "", bIsLast As Boolean = False   '是否进入最后的数字
        For j As Integer = 0 To cr.Length - 1
            ' IsNumeric on a single character keeps digits together in sTemp until a non-digit
            ' closes the run.
            If IsNumeric(cr(j)) Then
                sTemp &= cr(j)
            Else
                ' A pending digit run is flushed before the current character, so the order of
                ' tokens follows the original text; the array grows by one slot per token through
                ' ReDim Preserve.
                If sTemp <> "" Then
                    ReDim Preserve s(i)
                    s(i) = sTemp
                    i += 1
                    sTemp = ""
                End If
                ReDim Preserve s(i)
                s(i) = cr(j)
                i += 1
            End If
        Next
        ' Flushes a digit run that ends the string, such as the "3" in "AB12-3", which no later
        ' non-digit character would flush.
        If sTemp <> "" Then
            ReDim Preserve s(i)
            s(i) = sTemp
            i += 1
            sTemp = ""
        End If
        Return s
    End Function

    ''' <summary>
    ''' Tests whether two vertical ranges, each given as top and bottom, overlap, and returns the
    ''' overlap height through CrossHeight (0 when they do not); values within 0.0001 are treated as
    ''' equal, and each range is expected to have top at or above bottom.
    ''' </summary>
    Private Function IsCross(upheight1 As Double, downHeight1 As Double, upheight2 As Double, downHeight2 As Double, ByRef CrossHeight As Double) As Boolean
        CrossHeight = 0

        ' First range is higher at the top: they overlap only if the second top is above the first
        ' bottom. Example: range 1 from 4 to 10 and range 2 from 2 to 8 give an overlap of 8 - 4 =
        ' 4.
        If (upheight1 - 0.0001 > upheight2) Then
            If (upheight2 - 0.0001 > downHeight1) Then
                If (downHeight1 - 0.0001 > downHeight2) Then
                    CrossHeight = upheight2 - downHeight1
                Else
                    CrossHeight = upheight2 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        ElseIf (upheight1 + 0.0001 < upheight2) Then
            If (upheight1 - 0.0001 > downHeight2) Then
                If (downHeight1 - 0.0001 > downHeight2) Then
                    CrossHeight = upheight1 - downHeight1
                Else
                    CrossHeight = upheight1 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        Else
            ' Tops are equal within tolerance, so the ranges always overlap and the higher of the
            ' two bottoms gives the height; for example tops 10, bottoms 4 and 2 give 6.
            If (downHeight1 - 0.0001 >= downHeight2) Then
                CrossHeight = upheight1 - downHeight1
            Else
                CrossHeight = upheight2 - downHeight2
            End If
            Return True
        End If
    End Function

    '文字是否存在
    Public Shared Function IsNameKey(ByVal name As String, ByVal SortDic As Dictionary(Of String, String())) As Boolean
        ' Ignores the dictionary keys and searches every value array; returns True when name
        ' contains any listed item as a substring, and a Nothing dictionary gives False.
        If SortDic Is Nothing Then
            Return False
        End If
        For Each kvp As KeyValuePair(Of String, String()) In SortDic
            Dim innerArray() As String = kvp.Value
            For Each item As String In innerArray
                If name.Contains(item) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function


    '是否数值相等
    Public Shared Function IsSameValue(ByVal value1 As Double, ByVal value2 As Double, Optional wc As Double = 1) As Boolean
        ' Tolerance comparison with an inclusive bound in the caller's units, default 1; for
        ' example 10 and 11 count as the same, while 10 and 11.5 do not.
        If Math.Abs(value1 - value2) <= wc Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' 选择cad构件，绘制dwg曲线 CADIntoLibIxreVik.PublicMethod.DrawCurveByCad(result)
    ''' </summary>
    ''' <param name="graps"></param>
    Public Shared Sub DrawCurveByCad(graps As List(Of GraphicsBlock))
        ' With no blocks, no dialog is shown.
        If graps Is Nothing OrElse graps.Count = 0 Then
            Return
        End If
        ' The list is copied into an array, growing it one slot at a time, because the dialog's
        ' graphys member is assigned an array; the order of the blocks is kept.
        Dim result() As GraphicsBlock = Nothing
        For Each i As GraphicsBlock In graps
            If result Is Nothing Then
                ReDim result(0)
            Else
                ReDim Preserve result(result.Length)
            End If
            result(result.Length - 1) = i
        Next

        Dim dlg As New FuncIxreVik.DrawGraphydlg
        dlg.graphys = result
        ' Shown modally, so this call returns only after the dialog is closed.
        dlg.ShowDialog()

    End Sub


    ''' <summary>
    ''' 点选或选择图层
    ''' </summary>
    ''' <param name="typeInt">1图层，2CAD，3标记</param>
    ''' <param name="showCheck">打开图层时，是否显示其他图层自带标记</param>
    ''' <param name="tagCheck">添加标记时，是否包含其他图层的单个构件标记。true包含，即都加上。</param>
    ''' <param name="typeNames">添加标记的名字集合</param>
    ''' <param name="elems"></param>
    Public Shared Sub LayerVisibleAndTagCreate(ByVal typeInt As Integer, ByVal showCheck As Boolean, Optional ByVal tagCheck As Boolean = False, Optional ByVal typeNames As List(Of String) = Nothing, Optional ByVal elems As List(Of Element) = Nothing)
        ' Dispatches on typeInt: 1 shows the picked layer, 2 shows the picked drawing according to
        ' showCheck, and 3 creates tags from tagCheck, typeNames and elems; any other value does
        ' nothing, and each branch uses only its own arguments.
        If typeInt = 1 Then
            SetSelectedLayerVisible()
        ElseIf typeInt = 2 Then
            SetSelectedDwgVisible(showCheck)
        ElseIf typeInt = 3 Then
            CreaTeIndependenTag(tagCheck, typeNames, elems)
        End If

    End Sub


    Public Shared Sub SetSelectedDwgVisible(ByVal isShow As Boolean)
        ' With isShow set, this reduces to the layer path, which opens its own transaction;
        ' otherwise a separate transaction wraps the drawing-level call.
        If isShow Then '全部显示，标记所有图层,选择指定图层打开
            '显示图层
            SetSelectedLayerVisible()
        Else
            ' Opens its own transaction on m_doc, so it is meant to run when no other transaction
            ' is open on that document; exceptions from the work are caught without handling, and
            ' Commit in Finally runs either way, keeping whatever changes were made before the
            ' failure.
            Dim t = New Transaction(m_doc, "visible layer")
            Try
                t.Start()
                FuncIxreVik.RevitDwgClass.SetSelectedDwgVisible(True)
            Catch ex As Exception
            Finally
                t.Commit()
            End Try
        End If
    End Sub


    '图层是否标记，默认不标记
    Public Shared Sub SetSelectedLayerVisible()
        ' Runs both visibility calls in one transaction, the drawing-level call with False first
        ' and the layer-level call with True second; as in SetSelectedDwgVisible, errors are
        ' caught and the transaction is committed in Finally regardless.
        Dim t = New Transaction(m_doc, "visible layer")
        Try
            t.Start()
            FuncIxreVik.RevitDwgClass.SetSelectedDwgVisible(False)
            FuncIxreVik.CADConvertEventHandler.SetSelectedLayerVisible(True)
        Catch ex As Exception
        Finally
            t.Commit()
        End Try
    End Sub

    ''' <summary>
    ''' 创建独立标记
    ''' </summary>
    ''' <param name="typeNames">创建类型的名字集合</param>
    ''' <param name="isCreate">true包含其他图层的单个构件的 标记，一起生成</param>
    Public Shared Sub CreaTeIndependenTag(isCreate As Boolean, typeNames As List(Of String), Optional ByVal elemIds As List(Of Element) = Nothing)
        ' Forwards to TagCreateClass.CreateIndependentTag with Nothing as the third argument and
        ' the elements as the fourth.
        Call TagCreateClass.CreateIndependentTag(isCreate, typeNames, Nothing, elemIds)
    End Sub


    ''' <summary>
    ''' 首先必须存在曲线，再创建模型线。
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="Level">需要按高度跳过后续创建</param>
    ''' <returns>生成模型线的曲线数组，为了创建模型：需求模式下，模型体</returns>
    Public Shared Function CreateModelLine(obj As CadLib.GraphicsBlock, Level As Level) As ModelCurveArray
        ' Converts one block into straight lines, three-point arcs or full circles placed at
        ' Level.Elevation and turns them into model curves through LineNewModelLine; other block
        ' types add nothing and yield Nothing, and so does a union that ends up without a usable
        ' curve. Element creation means the caller must have a transaction open.
        Dim curveary As New CurveArray
        If TypeOf obj Is UnionBlock Then
            ' Only polyline, arc and ellipse members of a union are converted, and members are
            ' appended in their stored order.
            For Each i As GraphicsBlock In CType(obj, UnionBlock).data
                If TypeOf i Is PolyLineBlock Then
                    Dim pl As PolyLineBlock = CType(i, PolyLineBlock)
                    Dim beg As PointDouble, end1 As PointDouble
                    pl.GetBegEndPoint(beg, end1)
                    '转化为模型线
                    Dim begXyz As New XYZ(beg.X / 304.8, beg.Y / 304.8, Level.Elevation)
                    Dim endXyz As New XYZ(end1.X / 304.8, end1.Y / 304.8, Level.Elevation)
                    ' Segments shorter than 0.001 ft (about 0.3 mm) are skipped inside a union,
                    ' because Line.CreateBound cannot build a line that short; a lone polyline
                    ' that short returns Nothing instead.
                    If begXyz.DistanceTo(endXyz) < 0.001 Then
                        Continue For
                    End If
                    Dim L1 As Autodesk.Revit.DB.Line = Line.CreateBound(begXyz, endXyz)
                    curveary.Append(L1)
                ElseIf TypeOf i Is ArcBlock Then
                    Dim pl As ArcBlock = CType(i, ArcBlock)
                    Dim area1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(pl)
                    ' The arc passes through its begin point, end point and the point returned by
                    ' GetMediaPoint, a System.Drawing.Point with integer coordinates, so the
                    ' middle point is whole millimetres.
                    Dim mid As System.Drawing.Point = pl.GetMediaPoint()
                    Dim beg As PointDouble, end1 As PointDouble
                    pl.GetBegEndPoint(beg, end1)

                    '转化为模型线
                    Dim begXyz As New XYZ(beg.X / 304.8, beg.Y / 304.8, Level.Elevation)
                    Dim endXyz As New XYZ(end1.X / 304.8, end1.Y / 304.8, Level.Elevation)
                    Dim arcXyz As New XYZ(mid.X / 304.8, mid.Y / 304.8, Level.Elevation)
                    Dim arc1 = Arc.Create(begXyz, endXyz, arcXyz)
                    curveary.Append(arc1)
                ElseIf TypeOf i Is EllipseBlock Then
                    Dim circle As EllipseBlock = CType(i, EllipseBlock)
                    Dim area1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(circle)
                    ' Centre and radius come from the block's bounding rectangle, and equal X and
                    ' Y radii make RevitVersionClass.EllipseCreate build a circle in the
                    ' horizontal plane through the centre.
                    Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(area1)
                    Dim radiu As Double = ComponentMath.GetRadiusByMbr(area1)  '毫米单位


                    Dim radX As Double = radiu / 304.8
                    Dim radY As Double = radiu / 304.8
                    Dim norXyz As XYZ = New XYZ(center.X / 304.8, center.Y / 304.8, Level.Elevation)
                    Dim xaxis As XYZ = New XYZ(1, 0, 0)
                    Dim yaxis As XYZ = New XYZ(0, 1, 0)
                    Dim majorXYZ As XYZ = New XYZ(radX, 0, Level.Elevation)
                    Dim secondXYZ As XYZ = New XYZ(0, radY, Level.Elevation)
                    Dim ZeroXYZ As XYZ = New XYZ(-10, 0, 0)
                    Dim a1 = Line.CreateBound(XYZ.Zero, ZeroXYZ)

                    Dim circle1 As Curve = RevitVersionClass.EllipseCreate(norXyz, radX, radY, xaxis, yaxis)

                    curveary.Append(circle1)

                End If
            Next
        ElseIf TypeOf obj Is PolyLineBlock Then
            Dim pl As PolyLineBlock = CType(obj, PolyLineBlock)
            Dim beg As PointDouble, end1 As PointDouble
            pl.GetBegEndPoint(beg, end1)
            '转化为模型线
            Dim begXyz As New XYZ(beg.X / 304.8, beg.Y / 304.8, Level.Elevation)
            Dim endXyz As New XYZ(end1.X / 304.8, end1.Y / 304.8, Level.Elevation)
            If begXyz.DistanceTo(endXyz) < 0.001 Then
                Return Nothing
            End If

            Dim L1 As Autodesk.Revit.DB.Line = Line.CreateBound(begXyz, endXyz)
            curveary.Append(L1)
        ElseIf TypeOf obj Is EllipseBlock Then
            Dim circle As EllipseBlock = CType(obj, EllipseBlock)
            Dim area1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(circle)
            Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(area1)
            Dim radiu As Double = ComponentMath.GetRadiusByMbr(area1)  '毫米单位


            Dim radX As Double = radiu / 304.8
            Dim radY As Double = radiu / 304.8
            Dim norXyz As XYZ = New XYZ(center.X / 304.8, center.Y / 304.8, Level.Elevation)
            Dim xaxis As XYZ = New XYZ(1, 0, 0)
            Dim yaxis As XYZ = New XYZ(0, 1, 0)
            Dim majorXYZ As XYZ = New XYZ(radX, 0, Level.Elevation)
            Dim secondXYZ As XYZ = New XYZ(0, radY, Level.Elevation)
            Dim ZeroXYZ As XYZ = New XYZ(-10, 0, 0)
            Dim a1 = Line.CreateBound(XYZ.Zero, ZeroXYZ)

            Dim circle1 As Curve = RevitVersionClass.EllipseCreate(norXyz, radX, radY, xaxis, yaxis)

            curveary.Append(circle1)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim pl As ArcBlock = CType(obj, ArcBlock)
            Dim area1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(pl)
            Dim mid As System.Drawing.Point = pl.GetMediaPoint()
            Dim beg As PointDouble, end1 As PointDouble
            pl.GetBegEndPoint(beg, end1)

            '转化为模型线
            Dim begXyz As New XYZ(beg.X / 304.8, beg.Y / 304.8, Level.Elevation)
            Dim endXyz As New XYZ(end1.X / 304.8, end1.Y / 304.8, Level.Elevation)
            Dim arcXyz As New XYZ(mid.X / 304.8, mid.Y / 304.8, Level.Elevation)
            Dim arc1 = Arc.Create(begXyz, endXyz, arcXyz)
            curveary.Append(arc1)
        End If
        ' An empty array means nothing was converted, and Nothing is returned before any sketch
        ' plane is created.
        If curveary.Size = 0 Then
            Return Nothing
        End If
        ' The curves sit at Level.Elevation, but LineNewModelLine takes its sketch plane from the
        ' active view's level, so the two should share an elevation for the curves to lie on that
        ' plane.
        Return LineNewModelLine(curveary)
    End Function


    ''' <summary>
    ''' 创建模型线，默认取gen标高做为高程
    ''' </summary>
    ''' <param name="curveary"></param>
    ''' <returns></returns>
    Public Shared Function LineNewModelLine(curveary As CurveArray) As ModelCurveArray
        ' Builds the sketch plane from the active view's generating level as resolved by
        ' RevitCPUClass.GetFloorLevel, whatever heights the curves carry.
        Dim Level As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim mdoc As ModelCurveArray = Nothing
        ' The active view is assigned to a ViewPlan variable, so the method expects a plan view to
        ' be active.
        Dim planView As ViewPlan = m_doc.ActiveView
        Dim planeF = RevitVersionClass.GetLevelPlaneReference(Level)
        Dim sk1 = SketchPlane.Create(m_doc, planeF)
        ' NewModelCurveArray creates one model curve per entry in the array on the new sketch
        ' plane; it needs an open transaction and curves lying in that plane.
        mdoc = m_doc.Create.NewModelCurveArray(curveary, sk1)
        If mdoc Is Nothing Then
            Return Nothing
        End If
        Return mdoc
    End Function

    ''' <summary>
    ''' 绘制详图线
    ''' </summary>
    ''' <param name="obj">绘制依据的cad图元</param>
    ''' <returns>成功返回详图线集合，否则返回nothing</returns>
    Public Shared Function DrawDetailCurve(obj As GraphicsBlock) As DetailCurveArray
        ' A CurveArray collects the curves, so union pieces need not be connected or in
        ' end-to-start order. Only polylines and arcs in a union are used.
        Dim curveary As New CurveArray
        ' Builds the curves at Z = 0 and creates each one as a detail curve in the active view;
        ' the result holds only curves that were created, so it can be empty, and Nothing is
        ' returned only for a lone polyline that is too short.
        Dim dcryary As New DetailCurveArray

        If TypeOf obj Is UnionBlock Then
            For Each i As GraphicsBlock In CType(obj, UnionBlock).data
                If TypeOf i Is PolyLineBlock Then
                    Dim pl As PolyLineBlock = CType(i, PolyLineBlock)
                    Dim beg As PointDouble, end1 As PointDouble
                    pl.GetBegEndPoint(beg, end1)
                    '转化为模型线
                    Dim begXyz As New XYZ(beg.X / 304.8, beg.Y / 304.8, 0)
                    Dim endXyz As New XYZ(end1.X / 304.8, end1.Y / 304.8, 0)
                    If begXyz.DistanceTo(endXyz) < 0.001 Then
                        Continue For
                    End If

                    Dim L1 As Autodesk.Revit.DB.Line = Line.CreateBound(begXyz, endXyz)
                    curveary.Append(L1)
                ElseIf TypeOf i Is ArcBlock Then
                    Dim pl As ArcBlock = CType(i, ArcBlock)
                    Dim area1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(pl)
                    Dim mid As System.Drawing.Point = pl.GetMediaPoint()
                    Dim beg As PointDouble, end1 As PointDouble
                    pl.GetBegEndPoint(beg, end1)

                    '转化为模型线
                    Dim begXyz As New XYZ(beg.X / 304.8, beg.Y / 304.8, 0)
                    Dim endXyz As New XYZ(end1.X / 304.8, end1.Y / 304.8, 0)
                    Dim arcXyz As New XYZ(mid.X / 304.8, mid.Y / 304.8, 0)
                    Dim arc1 = Arc.Create(begXyz, endXyz, arcXyz)
                    curveary.Append(arc1)
                End If
            Next
        ElseIf TypeOf obj Is PolyLineBlock Then
            Dim pl As PolyLineBlock = CType(obj, PolyLineBlock)
            Dim beg As PointDouble, end1 As PointDouble
            pl.GetBegEndPoint(beg, end1)
            '转化为模型线
            Dim begXyz As New XYZ(beg.X / 304.8, beg.Y / 304.8, 0)
            Dim endXyz As New XYZ(end1.X / 304.8, end1.Y / 304.8, 0)
            If begXyz.DistanceTo(endXyz) < 0.001 Then
                Return Nothing
            End If

            Dim L1 As Autodesk.Revit.DB.Line = Line.CreateBound(begXyz, endXyz)
            curveary.Append(L1)
        ElseIf TypeOf obj Is EllipseBlock Then
            Dim circle As EllipseBlock = CType(obj, EllipseBlock)
            Dim area1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(circle)
            Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(area1)
            Dim radiu As Double = ComponentMath.GetRadiusByMbr(area1)  '毫米单位


            Dim radX As Double = radiu / 304.8
            Dim radY As Double = radiu / 304.8
            Dim norXyz As XYZ = New XYZ(center.X / 304.8, center.Y / 304.8, 0)
            Dim xaxis As XYZ = New XYZ(1, 0, 0)
            Dim yaxis As XYZ = New XYZ(0, 1, 0)
            Dim majorXYZ As XYZ = New XYZ(radX, 0, 0)
            Dim secondXYZ As XYZ = New XYZ(0, radY, 0)
            Dim ZeroXYZ As XYZ = New XYZ(-10, 0, 0)
            Dim a1 = Line.CreateBound(XYZ.Zero, ZeroXYZ)

            Dim circle1 As Curve = RevitVersionClass.EllipseCreate(norXyz, radX, radY, xaxis, yaxis)
            curveary.Append(circle1)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim pl As ArcBlock = CType(obj, ArcBlock)
            Dim area1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(pl)
            Dim mid As System.Drawing.Point = pl.GetMediaPoint()
            Dim beg As PointDouble, end1 As PointDouble
            pl.GetBegEndPoint(beg, end1)

            '转化为模型线
            Dim begXyz As New XYZ(beg.X / 304.8, beg.Y / 304.8, 0)
            Dim endXyz As New XYZ(end1.X / 304.8, end1.Y / 304.8, 0)
            Dim arcXyz As New XYZ(mid.X / 304.8, mid.Y / 304.8, 0)
            Dim arc1 = Arc.Create(begXyz, endXyz, arcXyz)
            curveary.Append(arc1)
        End If

        ' Each curve is created on its own, so one that the view rejects is dropped without
        ' stopping the rest; this needs an open transaction on m_doc.
        For Each c As Curve In curveary
            Dim detailcurve As DetailCurve = Nothing
            Try
                detailcurve = m_doc.Create.NewDetailCurve(m_doc.ActiveView, c)
            Catch ex As Exception

            End Try
            If detailcurve IsNot Nothing Then
                dcryary.Append(detailcurve)
            End If
        Next

        Return dcryary
    End Function

    ''' <summary>
    ''' 将几何图元转化为一个闭合环
    ''' </summary>
    ''' <param name="obj">几何图元</param>
    ''' <param name="Z"></param>
    ''' <returns></returns>
    Public Shared Function TurnCurveloop(obj As GraphicsBlock, Optional Z As Double = 0) As CurveLoop
        ' Builds a CurveLoop at height Z: a single line, arc or circle goes in as it is, while the
        ' members of a union are turned end to end and chained. The loop is returned as built, so
        ' whether it is closed depends on the members; a lone polyline that is too short gives
        ' Nothing, and other block types give an empty loop.
        Dim curveary As New CurveLoop
        Dim dcryary As New DetailCurveArray
        Dim num As Integer
        If TypeOf obj Is UnionBlock Then
            num = 1
            ' num follows the member's position counting from 1, matching the 1-based indexing of
            ' data used here and in UnionGraphicsGroup.
            For Each i As GraphicsBlock In CType(obj, UnionBlock).data
                Dim geo2 As GraphicsBlock = Nothing
                ' The neighbour is the next member, wrapping to the first for the last one; with
                ' two members, member 1 is checked against member 2 and member 2 against member 1,
                ' and a single member is checked against itself.
                If num + 1 > CType(obj, UnionBlock).data.Count Then
                    geo2 = CType(obj, UnionBlock).data(1)
                Else
                    geo2 = CType(obj, UnionBlock).data(num + 1)
                End If

                If TypeOf i Is PolyLineBlock Then
                    Dim pl As PolyLineBlock = CType(i, PolyLineBlock)
                    Dim beg As PointDouble, end1 As PointDouble
                    pl.GetBegEndPoint(beg, end1)
                    Dim beg2 As PointDouble, end2 As PointDouble
                    geo2.GetBegEndPoint(beg2, end2)
                    Dim begXyz As XYZ
                    Dim endXyz As XYZ
                    ' If this member's begin point touches the neighbour, it is reversed so that
                    ' its end meets the neighbour; if only its end point touches, it keeps its
                    ' direction; a member touching neither neighbour end is left out of the loop.
                    If ComponentMath.IsSamePoint(beg, beg2) OrElse ComponentMath.IsSamePoint(beg, end2) Then
                        '转化为模型线
                        endXyz = New XYZ(beg.X / 304.8, beg.Y / 304.8, Z)
                        begXyz = New XYZ(end1.X / 304.8, end1.Y / 304.8, Z)
                    ElseIf ComponentMath.IsSamePoint(end1, beg2) OrElse ComponentMath.IsSamePoint(end1, end2) Then
                        '转化为模型线
                        begXyz = New XYZ(beg.X / 304.8, beg.Y / 304.8, Z)
                        endXyz = New XYZ(end1.X / 304.8, end1.Y / 304.8, Z)
                    Else
                        Continue For
                    End If

                    If begXyz.DistanceTo(endXyz) < 0.001 Then
                        Continue For
                    End If

                    Dim L1 As Autodesk.Revit.DB.Line = Line.CreateBound(begXyz, endXyz)
                    ' CurveLoop.Append throws when a curve does not start where the previous one
                    ' ended; the catch then bridges from the last end point to the farther of the
                    ' two end points. Example: the last curve ends at (0,0) and the new line runs
                    ' from (0.01,0) to (5,0); the end is farther, so a line from (0,0) to (5,0) is
                    ' appended.
                    Try
                        curveary.Append(L1)
                    Catch ex As Exception
                        Dim laseEndPoint As XYZ = CurveExtension.EndPoint(curveary.Last())
                        If laseEndPoint.DistanceTo(endXyz) > laseEndPoint.DistanceTo(begXyz) Then
                            L1 = Line.CreateBound(laseEndPoint, endXyz)
                        Else
                            L1 = Line.CreateBound(laseEndPoint, begXyz)
                        End If
                        ' This second Append is outside the Try, so if the bridged line also
                        ' fails, the exception reaches the caller.
                        curveary.Append(L1)
                    End Try

                ElseIf TypeOf i Is ArcBlock Then
                    Dim pl As ArcBlock = CType(i, ArcBlock)
                    Dim area1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(pl)
                    Dim mid As System.Drawing.Point = pl.GetMediaPoint()
                    Dim beg As PointDouble, end1 As PointDouble
                    pl.GetBegEndPoint(beg, end1)
                    Dim beg2 As PointDouble, end2 As PointDouble
                    geo2.GetBegEndPoint(beg2, end2)
                    Dim begXyz As XYZ
                    Dim endXyz As XYZ

                    If ComponentMath.IsSamePoint(beg, beg2) OrElse ComponentMath.IsSamePoint(beg, end2) Then
                        '转化为模型线
                        endXyz = New XYZ(beg.X / 304.8, beg.Y / 304.8, Z)
                        begXyz = New XYZ(end1.X / 304.8, end1.Y / 304.8, Z)
                    ElseIf ComponentMath.IsSamePoint(end1, beg2) OrElse ComponentMath.IsSamePoint(end1, end2) Then
                        '转化为模型线
                        begXyz = New XYZ(beg.X / 304.8, beg.Y / 304.8, Z)
                        endXyz = New XYZ(end1.X / 304.8, end1.Y / 304.8, Z)
                    Else
                        Continue For
                    End If


                    ' Arcs use the same orientation rule, with the integer middle point from
                    ' GetMediaPoint fixing the bulge whichever way the ends are swapped.
                    Dim arcXyz As New XYZ(mid.X / 304.8, mid.Y / 304.8, Z)
                    Dim arc1 = Arc.Create(begXyz, endXyz, arcXyz)
                    Try
                        curveary.Append(arc1)
                    Catch ex As Exception
                        ' Same bridge as for lines: a new arc from the last end point through the
                        ' original middle point to the farther end point.
                        Dim laseEndPoint As XYZ = CurveExtension.EndPoint(curveary.Last())
                        If laseEndPoint.DistanceTo(endXyz) > laseEndPoint.DistanceTo(begXyz) Then
                            arc1 = Arc.Create(laseEndPoint, endXyz, arcXyz)
                        Else
                            arc1 = Arc.Create(laseEndPoint, begXyz, arcXyz)
                        End If
                        curveary.Append(arc1)
                    End Try

                End If
                num += 1
            Next

        ElseIf TypeOf obj Is PolyLineBlock Then
            Dim pl As PolyLineBlock = CType(obj, PolyLineBlock)
            Dim beg As PointDouble, end1 As PointDouble
            pl.GetBegEndPoint(beg, end1)
            '转化为模型线
            Dim begXyz As New XYZ(beg.X / 304.8, beg.Y / 304.8, Z)
            Dim endXyz As New XYZ(end1.X / 304.8, end1.Y / 304.8, Z)
            ' Too short for Line.CreateBound (about 0.3 mm), so Nothing is returned rather than an
            ' empty loop.
            If begXyz.DistanceTo(endXyz) < 0.001 Then
                Return Nothing
            End If

            Dim L1 As Autodesk.Revit.DB.Line = Line.CreateBound(begXyz, endXyz)
            curveary.Append(L1)
        ElseIf TypeOf obj Is EllipseBlock Then
            Dim circle As EllipseBlock = CType(obj, EllipseBlock)
            Dim area1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(circle)
            Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(area1)
            Dim radiu As Double = ComponentMath.GetRadiusByMbr(area1)  '毫米单位


            Dim radX As Double = radiu / 304.8
            Dim radY As Double = radiu / 304.8
            ' The circle is built at the given Z, like the line and arc
            ' branches.
            Dim norXyz As XYZ = New XYZ(center.X / 304.8, center.Y / 304.8, Z)
            Dim xaxis As XYZ = New XYZ(1, 0, 0)
            Dim yaxis As XYZ = New XYZ(0, 1, 0)
            Dim majorXYZ As XYZ = New XYZ(radX, 0, 0)
            Dim secondXYZ As XYZ = New XYZ(0, radY, 0)
            Dim ZeroXYZ As XYZ = New XYZ(-10, 0, 0)
            Dim a1 = Line.CreateBound(XYZ.Zero, ZeroXYZ)

            Dim circle1 As Curve = RevitVersionClass.EllipseCreate(norXyz, radX, radY, xaxis, yaxis)
            curveary.Append(circle1)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim pl As ArcBlock = CType(obj, ArcBlock)
            Dim area1 As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(pl)
            Dim mid As System.Drawing.Point = pl.GetMediaPoint()
            Dim beg As PointDouble, end1 As PointDouble
            pl.GetBegEndPoint(beg, end1)

            '转化为模型线
            Dim begXyz As New XYZ(beg.X / 304.8, beg.Y / 304.8, Z)
            Dim endXyz As New XYZ(end1.X / 304.8, end1.Y / 304.8, Z)
            Dim arcXyz As New XYZ(mid.X / 304.8, mid.Y / 304.8, Z)
            Dim arc1 = Arc.Create(begXyz, endXyz, arcXyz)
            curveary.Append(arc1)
        End If


        ' The loop can be open, or empty when no union member touched its neighbour.
        Return curveary

    End Function

    ''' <summary>
    ''' 获取数字
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    Public Shared Function GetNumber(ByVal str As String) As String
        ' Removes every non-digit, joining all digit runs; "B12@150" gives "12150", "3.5" gives
        ' "35", and text without digits gives an empty string.
        Dim OutString As String
        OutString = System.Text.RegularExpressions.Regex.Replace(str, "[^0-9]+", "")
        Return OutString
    End Function


    ''' <summary>
    ''' 绘制云线
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="errName"></param>
    ''' <returns></returns>
    Public Shared Function DrawRevisionCloud(ByVal obj As GraphicsBlock, errName As String, Optional size As Double = 500) As RevisionCloud
        ' Draws a diamond revision cloud on the active view around an anchor taken from the block,
        ' and tags it with errName when a tag type is found; each call creates a new Revision, and
        ' the caller must have a transaction open.
        Dim middlePoint As PointDouble
        ' The anchor is an arc's middle point, or the first arc found in a union; other shapes
        ' leave middlePoint at its default value.
        If TypeOf obj Is ArcBlock Then
            middlePoint = ComponentMath.GetLineArcMiddlePoint(obj)
        ElseIf TypeOf obj Is UnionBlock Then
            For Each i As GraphicsBlock In CType(obj, UnionBlock).data
                If TypeOf i Is ArcBlock Then
                    middlePoint = ComponentMath.GetLineArcMiddlePoint(i)
                    Exit For
                End If
            Next
        End If
        ' A point still equal to a new PointDouble counts as unset and falls back to the centre of
        ' the block's bounding rectangle; an arc whose middle point equals that default is treated
        ' the same way.
        If middlePoint.Equals(New PointDouble) Then
            middlePoint = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
        End If

        ' Size is in millimetres, like the anchor; the default 500 gives about 1.640 ft, which is
        ' half the diamond's width and height.
        Dim dblsize As Double = size / 304.8
        Dim level1 As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If level1 Is Nothing Then
            Return Nothing
        End If
        Dim level2 = RevitCPUClass.GetNextFloorLevel(m_doc, level1)
        ' Z is the height difference between the active level and the next level up, not an
        ' absolute elevation; GetNextFloorLevel must return a level, because its Elevation is read
        ' without a check.
        Dim elevation As Double = level2.Elevation - level1.Elevation
        ' The diamond starts on its left vertex; for an anchor at (3048, 0) mm and size 500, the
        ' vertices are (8.360, 0), (10, 1.640), (11.640, 0) and (10, -1.640) in feet, so the shape
        ' is centred on the anchor.
        Dim sp As XYZ = New XYZ(middlePoint.X / 304.8 - dblsize, middlePoint.Y / 304.8, elevation)
        Dim a1 As Autodesk.Revit.DB.Line = Line.CreateBound(sp, New XYZ(sp.X + dblsize, sp.Y + dblsize, sp.Z))
        Dim a2 As Autodesk.Revit.DB.Line = Line.CreateBound(New XYZ(sp.X + dblsize, sp.Y + dblsize, sp.Z), New XYZ(sp.X + dblsize * 2, sp.Y, sp.Z))
        Dim a3 As Autodesk.Revit.DB.Line = Line.CreateBound(New XYZ(sp.X + dblsize * 2, sp.Y, sp.Z), New XYZ(sp.X + dblsize, sp.Y - dblsize, sp.Z))
        Dim a4 As Autodesk.Revit.DB.Line = Line.CreateBound(New XYZ(sp.X + dblsize, sp.Y - dblsize, sp.Z), New XYZ(sp.X, sp.Y, sp.Z))
        Dim revioin As Autodesk.Revit.DB.Revision = Revision.Create(m_doc)
        ' The cloud is built from four new lines forming a closed outline; the a1 to a4 lines
        ' above have the same ends but are not the ones passed here.
        Dim revCloud = Autodesk.Revit.DB.RevisionCloud.Create(m_doc, m_doc.ActiveView, revioin.Id, New List(Of Curve) From {Line.CreateBound(sp, New XYZ(sp.X + dblsize, sp.Y + dblsize, sp.Z)), Line.CreateBound(New XYZ(sp.X + dblsize, sp.Y + dblsize, sp.Z), New XYZ(sp.X + dblsize * 2, sp.Y, sp.Z)), Line.CreateBound(New XYZ(sp.X + dblsize * 2, sp.Y, sp.Z), New XYZ(sp.X + dblsize, sp.Y - dblsize, sp.Z)), Line.CreateBound(New XYZ(sp.X + dblsize, sp.Y - dblsize, sp.Z), New XYZ(sp.X, sp.Y, sp.Z))})
        ' A tag is added only when errName has text and the "CX_云线批注" revision cloud tag type is
        ' found; otherwise the cloud is returned untagged.
        If Not String.IsNullOrEmpty(errName) Then
            Dim SymbolType As FamilySymbol = TagCreateClass.GetTagType(BuiltInCategory.OST_RevisionCloudTags, "CX_云线批注")
            Dim itg As IndependentTag = Nothing
            If SymbolType IsNot Nothing Then
                ' The tag sits one size left of the anchor and two sizes above it, for example
                ' 3.281 ft above with the default size, and its head is then moved to three sizes
                ' above (4.921 ft).
                itg = TagCreateClass.IndependentTagCreate(m_doc.ActiveView, revCloud, True, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, New XYZ(middlePoint.X / 304.8 - dblsize, middlePoint.Y / 304.8 + dblsize * 2, elevation))
                If itg IsNot Nothing Then
                    If SymbolType IsNot Nothing AndAlso (itg.GetTypeId <> SymbolType.Id) Then itg.ChangeTypeId(SymbolType.Id)
                    itg.TagHeadPosition = New XYZ(middlePoint.X / 304.8 - dblsize, middlePoint.Y / 304.8 + dblsize * 3, elevation)
                    ' The "注释" parameter of the cloud receives errName only when the tag was
                    ' created, so an untagged cloud keeps the value it was created with.
                    RevitVersionClass.GetElemParameter(revCloud, "注释").Set(errName)
                End If
            End If
        End If
        Return revCloud
    End Function

    ''' <summary>
    ''' 绘制云线
    ''' </summary>
    ''' <param name="oright"></param>
    ''' <param name="errName"></param>
    ''' <returns></returns>
    Public Shared Function DrawRevisionCloud(ByVal oright As PointDouble, errName As String, Optional size As Double = 500) As RevisionCloud

        ' Same diamond, height rule and tagging as the overload above, centred directly on the
        ' given point in millimetres rather than on a point taken from a graphics block.
        Dim dblsize As Double = size / 304.8
        Dim level1 As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If level1 Is Nothing Then
            Return Nothing
        End If
        Dim level2 = RevitCPUClass.GetNextFloorLevel(m_doc, level1)
        ' As above, the next level up must exist, because its Elevation is read without a check.
        Dim elevation As Double = level2.Elevation - level1.Elevation
        Dim sp As XYZ = New XYZ(oright.X / 304.8 - dblsize, oright.Y / 304.8, elevation)
        Dim a1 As Autodesk.Revit.DB.Line = Line.CreateBound(sp, New XYZ(sp.X + dblsize, sp.Y + dblsize, sp.Z))
        Dim a2 As Autodesk.Revit.DB.Line = Line.CreateBound(New XYZ(sp.X + dblsize, sp.Y + dblsize, sp.Z), New XYZ(sp.X + dblsize * 2, sp.Y, sp.Z))
        Dim a3 As Autodesk.Revit.DB.Line = Line.CreateBound(New XYZ(sp.X + dblsize * 2, sp.Y, sp.Z), New XYZ(sp.X + dblsize, sp.Y - dblsize, sp.Z))
        Dim a4 As Autodesk.Revit.DB.Line = Line.CreateBound(New XYZ(sp.X + dblsize, sp.Y - dblsize, sp.Z), New XYZ(sp.X, sp.Y, sp.Z))
        Dim revioin As Autodesk.Revit.DB.Revision = Revision.Create(m_doc)
        Dim revCloud = Autodesk.Revit.DB.RevisionCloud.Create(m_doc, m_doc.ActiveView, revioin.Id, New List(Of Curve) From {Line.CreateBound(sp, New XYZ(sp.X + dblsize, sp.Y + dblsize, sp.Z)),
                                                                                                                         Line.CreateBound(New XYZ(sp.X + dblsize, sp.Y + dblsize, sp.Z), New XYZ(sp.X + dblsize * 2, sp.Y, sp.Z)),
                                                                                                                         Line.CreateBound(New XYZ(sp.X + dblsize * 2, sp.Y, sp.Z), New XYZ(sp.X + dblsize, sp.Y - dblsize, sp.Z)),
                                                                                                                         Line.CreateBound(New XYZ(sp.X + dblsize, sp.Y - dblsize, sp.Z), New XYZ(sp.X, sp.Y, sp.Z))})
        If Not String.IsNullOrEmpty(errName) Then
            Dim SymbolType As FamilySymbol = TagCreateClass.GetTagType(BuiltInCategory.OST_RevisionCloudTags, "CX_云线批注")
            Dim itg As IndependentTag = Nothing
            If SymbolType IsNot Nothing Then
                itg = TagCreateClass.IndependentTagCreate(m_doc.ActiveView, revCloud, True, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, New XYZ(oright.X / 304.8 - dblsize, oright.Y / 304.8 + dblsize * 2, elevation))
                If itg IsNot Nothing Then
                    If SymbolType IsNot Nothing AndAlso (itg.GetTypeId <> SymbolType.Id) Then itg.ChangeTypeId(SymbolType.Id)
                    itg.TagHeadPosition = New XYZ(oright.X / 304.8 - dblsize, oright.Y / 304.8 + dblsize * 3, elevation)
                    RevitVersionClass.GetElemParameter(revCloud, "注释").Set(errName)
                End If
            End If
        End If
        Return revCloud
    End Function


    ''' <summary>
    ''' Centres the view on the element when one is given; otherwise on the centre of the graphic's
    ''' bounding rectangle, converted to feet at the active level's elevation. When both are
    ''' Nothing, nothing happens, and rane is passed through unchanged.
    ''' </summary>
    Public Shared Sub CenterInView(elem As Element, graphy As GraphicsBlock, Optional rane As Double = 15)
        If elem IsNot Nothing Then
            ComponentFunctionLib.GeometryClass.CenterInView(commandData.Application.ActiveUIDocument, elem, rane)
        ElseIf graphy IsNot Nothing Then
            Dim level1 As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
            Dim oVPoint As PointDouble = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
            Dim sp As XYZ = New XYZ(oVPoint.X / 304.8, oVPoint.Y / 304.8, level1.Elevation)
            ComponentFunctionLib.GeometryClass.CenterInView(commandData.Application.ActiveUIDocument, sp, rane)
        End If
    End Sub


    ''' <summary>
    ''' 是否已打开窗体
    ''' </summary>
    ''' <param name="ofrm"></param>
    ''' <returns></returns>
    Public Shared Function IsFromOpen(ofrm As System.Windows.Forms.Form) As Boolean
        ' Looks for an open form with the same Name as ofrm, not the same instance; the first
        ' match is brought to the front through TopMost as a side effect before True is returned.
        Dim isChildFormOP As Boolean = False

        For Each frm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If (frm.Name = ofrm.Name) Then
                frm.TopMost = True
                isChildFormOP = True
                Exit For
            End If
        Next
        Return isChildFormOP
    End Function

    ''' <summary>
    ''' 是否已打开窗体
    ''' </summary>
    ''' <param name="formName">窗体名字</param>
    ''' <returns>没有打开的或已释放的窗体返回false，其余true</returns>
    Public Shared Function IsFromOpen(formName As String) As Boolean
        ' FormCollection.Item returns Nothing when no open form has this name, and a disposed form
        ' is also treated as not open.
        Dim [form] As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms.Item(formName)
        If [form] Is Nothing OrElse [form].IsDisposed Then
            Return False
        Else
            Return True
        End If
    End Function


    '获取组的闭合多边形或房间
    Public Shared Sub UnionGraphicsGroup(ByVal windowsList As List(Of GraphicsBlock), ByRef windowsgroupList As List(Of GraphicsBlock))
        ' ''获取组的闭合多边形
        Dim dic As Dictionary(Of Integer, List(Of GraphicsBlock)) = Nothing
        '给所给图形按洞口Grop分类
        UnionGropClass.FilterGropy(windowsList, dic)
        ' Builds the group result in three passes: each group from FilterGropy is flattened and
        ' turned into one graphic; groups that yield a single non-arc piece are held back and
        ' chained with facing parallel pieces; leftover single pieces are then attached to a
        ' matching chain. The ByRef list is always replaced by a new one.
        windowsgroupList = New List(Of GraphicsBlock)
        Dim UnionWibdowsList As New List(Of GraphicsBlock)


        For Each gropK As Integer In dic.Keys
            Dim minAreaData() As GraphicsBlock = Nothing
            ' Union members are flattened into the group's array so that ConstructGraphy receives
            ' individual pieces; the member loop counts from 1 to Count, the same way other unions
            ' here are indexed.
            For K As Integer = 0 To dic(gropK).Count - 1
                Dim pg As GraphicsBlock = dic(gropK)(K)
                If TypeOf pg Is UnionBlock Then
                    For j As Integer = 1 To CType(pg, UnionBlock).data.Count
                        If minAreaData Is Nothing Then
                            ReDim minAreaData(0)
                        Else
                            ReDim Preserve minAreaData(minAreaData.Length)
                        End If
                        minAreaData(minAreaData.Length - 1) = CType(pg, UnionBlock).data(j)
                    Next
                Else
                    If minAreaData Is Nothing Then
                        ReDim minAreaData(0)
                    Else
                        ReDim Preserve minAreaData(minAreaData.Length)
                    End If
                    minAreaData(minAreaData.Length - 1) = pg
                End If

            Next
            If minAreaData Is Nothing Then
                Continue For
            Else
                ' A group that is one straight piece, or any other non-arc piece, cannot form a
                ' shape alone and is kept for the line-based merge below; a lone arc still goes to
                ' ConstructGraphy.
                If minAreaData.Length = 1 AndAlso TypeOf minAreaData(0) IsNot ArcBlock Then
                    UnionWibdowsList.Add(minAreaData(0))
                    Continue For
                End If
            End If
            Dim opg As GraphicsBlock = LayerObjectClass.ConstructGraphy(minAreaData)
            windowsgroupList.Add(opg)
        Next

        ''将剩余的合并，根据直线合并
        Dim ReUnionWibdowsList As New List(Of List(Of GraphicsBlock))
        Dim i As Integer = 0

        ' Each pass removes the first remaining piece as the seed of a new chain; the inner loop
        ' advances af only when nothing is removed, since RemoveAt shifts the later items down.
        While i < UnionWibdowsList.Count
            Dim OpList As New List(Of CadLib.GraphicsBlock)
            ReUnionWibdowsList.Add(OpList)
            OpList.Add(UnionWibdowsList(i))
            UnionWibdowsList.RemoveAt(i)
            Dim beg1 As New CadLib.PointDouble
            Dim end1 As New CadLib.PointDouble
            OpList(0).GetBegEndPoint(beg1, end1)
            Dim af As Integer = 0
            While af < UnionWibdowsList.Count '' 计算线与直线的平行：平行
                Dim beg2 As New CadLib.PointDouble
                Dim end2 As New CadLib.PointDouble
                UnionWibdowsList(af).GetBegEndPoint(beg2, end2)
                ' The parallel test always uses the seed's own line (beg1, end1), even after other
                ' pieces have joined the chain.
                If Not GraphicsMathLib.ComponentMath.IsParallel(beg1, end1, beg2, end2) Then
                    af = af + 1
                    Continue While
                Else
                    ' 根据按构件分类，计算每组图形集合，以同一直线遍历，平行线的垂点在直线上，则已该图形集合与剩余有组进行关联
                    Dim HasLine As Boolean = False
                    For Each pg As CadLib.GraphicsBlock In OpList
                        Dim PPbeg As New CadLib.PointDouble
                        Dim PPend As New CadLib.PointDouble
                        pg.GetBegEndPoint(PPbeg, PPend)
                        ' A candidate joins when it faces a chain member: the feet of its two end
                        ' points on that member's line must lie within 1 of the member's ends, in
                        ' either order, and its begin point must be no more than 101 from the
                        ' member's line.
                        Dim insection As PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(beg2, PPbeg, PPend)
                        Dim insection2 As PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(end2, PPbeg, PPend)
                        ' Example: member (0,0)-(1000,0) and candidate (0,100)-(1000,100) are
                        ' parallel; the foot of (0,100) is (0,0), 100 away, and the feet match
                        ' both ends, so the candidate joins, while at 150 apart it is skipped.
                        If GraphicsMathLib.ComponentMath.CalcLength(New PointDouble() {insection, beg2}) > 101 Then
                            Continue For
                        End If
                        If (GraphicsMathLib.ComponentMath.IsSamePoint(insection, PPbeg, 1) AndAlso
                                GraphicsMathLib.ComponentMath.IsSamePoint(insection2, PPend, 1)) OrElse
                                (GraphicsMathLib.ComponentMath.IsSamePoint(insection, PPend, 1) AndAlso
                                GraphicsMathLib.ComponentMath.IsSamePoint(insection2, PPbeg, 1)) Then
                            HasLine = True
                            Exit For
                        End If
                    Next
                    If HasLine Then
                        OpList.Add(UnionWibdowsList(af))
                        UnionWibdowsList.RemoveAt(af)
                    Else
                        af = af + 1
                    End If
                End If
            End While
        End While

        Dim z As Integer = 0
        ' Second pass: a chain that kept only its seed is tested against chains with more than one
        ' piece, using the same facing test with a looser 1000 limit.
        While z < ReUnionWibdowsList.Count
            If ReUnionWibdowsList(z).Count = 1 Then
                Dim beg1 As New CadLib.PointDouble
                Dim end1 As New CadLib.PointDouble
                ReUnionWibdowsList(z)(0).GetBegEndPoint(beg1, end1)
                Dim af As Integer = 0
                While af < ReUnionWibdowsList.Count
                    If ReUnionWibdowsList(af).Count = 1 Then
                        af = af + 1
                        Continue While
                    End If
                    Dim beg2 As New CadLib.PointDouble
                    Dim end2 As New CadLib.PointDouble
                    ReUnionWibdowsList(af)(0).GetBegEndPoint(beg2, end2)
                    If Not GraphicsMathLib.ComponentMath.IsParallel(beg1, end1, beg2, end2) Then
                        af = af + 1
                        Continue While
                    Else
                        ' 根据按构件分类，计算每组图形集合，以同一直线遍历，平行线的垂点在直线上，则已该图形集合与剩余有组进行关联
                        Dim HasLine As Boolean = False
                        For Each pg As GraphicsBlock In ReUnionWibdowsList(af)
                            Dim PPbeg As New CadLib.PointDouble
                            Dim PPend As New CadLib.PointDouble
                            pg.GetBegEndPoint(PPbeg, PPend)
                            Dim insection As PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(beg1, PPbeg, PPend)
                            Dim insection2 As PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(end1, PPbeg, PPend)
                            ' Here the single piece's begin point is projected onto each member of
                            ' the larger chain, so the 1000 limit is the gap between that piece
                            ' and the member's line.
                            If GraphicsMathLib.ComponentMath.CalcLength(New PointDouble() {insection, beg1}) > 1000 Then
                                Continue For
                            End If
                            If (GraphicsMathLib.ComponentMath.IsSamePoint(insection, PPbeg, 1) AndAlso
                        GraphicsMathLib.ComponentMath.IsSamePoint(insection2, PPend, 1)) OrElse
                        (GraphicsMathLib.ComponentMath.IsSamePoint(insection, PPend, 1) AndAlso
                        GraphicsMathLib.ComponentMath.IsSamePoint(insection2, PPbeg, 1)) Then
                                HasLine = True
                                Exit For
                            End If
                        Next
                        ' After a merge, the single chain is removed and z is stepped back, so the
                        ' index that now holds the next chain is not skipped; only the first
                        ' matching chain receives the piece.
                        If HasLine Then
                            ReUnionWibdowsList(af).Add(ReUnionWibdowsList(z)(0))
                            ReUnionWibdowsList.RemoveAt(z)
                            z = z - 1
                            Exit While
                        Else
                            af = af + 1
                        End If
                    End If
                End While
            End If
            z = z + 1
        End While


        '组合成几何集合
        For Each pList As List(Of GraphicsBlock) In ReUnionWibdowsList
            ' Every remaining chain, single ones included, becomes one graphic through
            ' ConstructGraphy, with pieces kept in the order in which they joined.
            Dim minAreaData() As GraphicsBlock = Nothing
            For Each pg As GraphicsBlock In pList
                If minAreaData Is Nothing Then
                    ReDim minAreaData(0)
                Else
                    ReDim Preserve minAreaData(minAreaData.Length)
                End If
                minAreaData(minAreaData.Length - 1) = pg
            Next
            Dim opg As GraphicsBlock = LayerObjectClass.ConstructGraphy(minAreaData)
            windowsgroupList.Add(opg)
        Next

    End Sub

    ''' <summary>
    '''  获取模型中所有面片
    ''' </summary>
    ''' <param name="m_doc">文档</param>
    ''' <param name="landing">构件</param>
    ''' <returns>面片集合，为空时，则没找到面片</returns>
    Public Shared Function GetAllFaceList(ByVal m_doc As Document, landing As Element) As List(Of PlanarFace)
        ' Collects planar faces that carry references, as the element appears in the active view;
        ' top-level solids are used first, and symbol geometry is used only when they yield none,
        ' so the list is empty when neither has faces.
        Dim op1 = m_doc.Application.Create.NewGeometryOptions
        ' References are computed because GetAllPlanarFaceGroup drops faces without one;
        ' IncludeNonVisibleObjects also brings in geometry that is hidden in the view.
        op1.ComputeReferences = True
        op1.IncludeNonVisibleObjects = True
        op1.View = m_doc.ActiveView
        Dim DFaces As New List(Of PlanarFace)
        Dim DFaces1 As New List(Of PlanarFace)
        ''获取Element的Geometry属性
        Dim geometry As GeometryElement = landing.Geometry(op1)
        ''判断Element的Geometry是否成功获取
        If geometry IsNot Nothing AndAlso geometry.Count > 0 Then
            Dim HasPlane As Boolean = False
            HasPlane = GetAllPlanarFaceGroup(geometry, DFaces)

            ' Instance geometry is searched only when no top-level solid gave a face, so an
            ' element that has both yields only its top-level faces.
            If Not HasPlane Then
                For Each obj As GeometryObject In geometry
                    If TypeOf obj Is GeometryInstance Then
                        Dim gInst As GeometryInstance = CType(obj, GeometryInstance)
                        Dim sybGeo = gInst.Symbol.Geometry(op1)
                        If sybGeo IsNot Nothing Then
                            ' Symbol geometry is in family coordinates, and GetTransformed moves
                            ' it to model space with the instance transform before faces are taken
                            ' from it.
                            sybGeo = sybGeo.GetTransformed(gInst.Transform)
                            GetAllPlanarFaceGroup(sybGeo, DFaces)
                        End If
                    End If
                Next
            End If
        End If

        Return DFaces
    End Function

    ''' <summary>
    ''' 获取构件集合中的面
    ''' </summary>
    ''' <param name="Geometry"></param>
    ''' <param name="DFaces"></param>
    ''' <returns></returns>
    Public Shared Function GetAllPlanarFaceGroup(ByVal Geometry As GeometryElement, ByVal DFaces As List(Of PlanarFace)) As Boolean
        ''遍历构件的每一个最小几何Object
        Dim HasParent As Boolean = False
        ' Appends to the caller's list without clearing it, and looks only at solids directly in
        ' this GeometryElement, not inside nested geometry instances; it returns True when at
        ' least one face was added.
        For Each obj As GeometryObject In Geometry
            ''获取Solid
            If (TypeOf obj Is Solid) Then
                Dim sd As Solid = CType(obj, Solid)
                ' Walks the solid's faces with the FaceArray forward iterator; cylindrical and
                ' other non-planar faces fail the TryCast and are skipped.
                Dim [dst] As FaceArrayIterator = sd.Faces.ForwardIterator()
                While [dst].MoveNext()
                    Dim f As [PlanarFace] = TryCast([dst].Current, PlanarFace)
                    ''筛选获取PlanarFace
                    If (f Is Nothing) Then
                        Continue While
                    End If
                    ''筛选Reference为Null的面，剔除Null面
                    If (f.Reference Is Nothing) Then
                        ' A face without a reference cannot be used as a reference for dimensions
                        ' or placement, so it is skipped; such faces remain when ComputeReferences
                        ' was not set on the options.
                        Continue While
                    End If
                    HasParent = True

                    ''将筛选过后的面的指针加入集合DFaces
                    DFaces.Add(f)
                End While
            End If
        Next

        ' HasParent is True only if some face passed both filters, which GetAllFaceList uses to
        ' decide whether to search symbol geometry.
        Return HasParent
    End Function

    ''' <summary>
    ''' 元素转计算基
    ''' </summary>
    ''' <param name="ele"></param>
    ''' <returns></returns>
    Public Shared Function ElemTurnCalBase(ByVal ele As Element) As RebarEngine.Calculate.CalBase
        ' Creates the calculation base from the element's integer id: a type goes through
        ' CreateCalBaseType with -1 as the second argument, and an instance through CreateCalBase;
        ' any other element returns Nothing.
        Dim cb As RebarEngine.Calculate.CalBase = Nothing
        If TypeOf ele Is FamilySymbol Then
            cb = RebarEngine.PubModule.CalDoc.CreateCalBaseType(ele.Id.IntegerValue, -1) '创建计算基类
        ElseIf TypeOf ele Is FamilyInstance Then
            cb = RebarEngine.PubModule.CalDoc.CreateCalBase(ele.Id.IntegerValue) '创建计算基类
        End If
        Return cb
    End Function


End Class
