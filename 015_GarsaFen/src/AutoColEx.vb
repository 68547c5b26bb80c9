' Places constructional columns at wall junctions, at openings and at unsupported wall ends, as a
' Revit external event handler driven by an AutoColumnForm. Execute either only stores the form's
' rules when isSave is set, or does the full placement. For placement it gathers non-structural
' walls, by picking or from the form's levels, and sorts them. Inside one transaction it then runs
' each checked rule whose width range holds a wall through RuleOne, NewColumnForOpening and
' NewColumnForWallEnd. A second start of the same transaction unjoins created elements and deletes
' queued ones, and the collected CheckResult failures are shown at the end. RuleOne depends on
' GetWallDataList for neighbouring walls and on m_symbols, which Execute must fill before any wall
' is processed.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports System.Windows.Forms

Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports RevitGeometryLib
Imports RevitTranCxSolid
Imports CXSolidClass
Imports CadLib
Imports Graphics2DLib

Imports Application = Autodesk.Revit.ApplicationServices.Application


Partial Public Class AutoColEx
    Implements IExternalEventHandler

    ''' <summary>
    ''' Set from the UIApplication at the start of every Execute; the helper methods read these
    ''' fields instead of taking parameters, so they only hold the right document during an Execute
    ''' call.
    ''' </summary>
    Private m_app As Application
    Private m_activeDoc As Document
    ''' <summary>
    ''' Integer ids of elements created in this run; cleared at each Execute, and after placement
    ''' each listed element has its geometry unjoined.
    ''' </summary>
    Private m_NewElemIds As New List(Of Integer)
    ''' <summary>
    ''' Integer ids queued for deletion; cleared at each Execute, and after placement each is
    ''' deleted unless it also appears in m_NewElemIds.
    ''' </summary>
    Private m_DelElemIds As New List(Of Integer)

    ''' <summary>
    ''' Types of the first rule's column family, reloaded in each Execute; RuleOne looks types up
    ''' here by the rule's type name and appends any type it creates.
    ''' </summary>
    Private m_symbols As List(Of Element)
    ''' <summary>
    ''' Type lists of the five families the form names for the 马牙槎 variants, loaded only when bMyc
    ''' is on.
    ''' </summary>
    Private m_myc_y, m_myc_d, m_myc_l, m_myc_t, m_myc_s As List(Of Element)
    ''' <summary>
    ''' First type of the "洞口剪切" family, activated inside the transaction; it keeps its previous
    ''' value if that family yields no types.
    ''' </summary>
    Private m_dkjq As FamilySymbol

    '是否生成马牙槎标记
    Private bMyc As Boolean = False
    ''' <summary>
    ''' Defaults only; Execute overwrites all three from AutoColumnForm.KD, JJ and GD whenever 马牙槎
    ''' marking is switched on.
    ''' </summary>
    Private mycKD As Double = 60.0 ' 马牙槎宽
    Private mycJJ As Double = 300.0 ' 马牙槎尺寸
    Private mycGD As Double = 300.0 ' 马牙槎尺寸
    ''' <summary>
    ''' Reset to False at the start of each placement run and after each column RuleOne creates;
    ''' failure reports are only added while it is False.
    ''' </summary>
    Private bCover As Boolean = False ' 是否覆盖
    Public ColumnForm As AutoColumnForm
    ''' <summary>
    ''' Reference direction for column rotation, so every angle is measured from +X.
    ''' </summary>
    Private m_XAxis As XYZ = New XYZ(1, 0, 0)
    '是否存储，不执行任何程序
    '存储则只存储，不布置，不存储则只布置，不存储
    Public isSave As Boolean = False

    '布置规则一:编程定位算法
    '返回墙附近符合规则的墙结构信息列表
    Private Function GetWallDataList(thiswall As Wall, Rule As ColumnRuleData) As List(Of WallData)
        ' Search region for neighbours: this wall's bounding box, taken with its owner view as the
        ' view argument.
        Dim box As BoundingBoxXYZ = thiswall.get_BoundingBox(m_activeDoc.GetElement(thiswall.OwnerViewId))
        ' Trims a tenth of the height off the top, then a tenth of the already reduced height off
        ' the bottom, so walls that only touch this one at its top or bottom face are less likely
        ' to be found. For example, a 10 ft tall box loses 1 ft at the top and 0.9 ft at the
        ' bottom.
        box.Max = New XYZ(box.Max.X, box.Max.Y, box.Max.Z - (box.Max.Z - box.Min.Z) / 10)
        box.Min = New XYZ(box.Min.X, box.Min.Y, box.Min.Z + (box.Max.Z - box.Min.Z) / 10)

        Dim wallEles = New List(Of Element)
        If box IsNot Nothing Then
            '查找矩形框内墙元素
            Dim eles As List(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_Walls, box).ToList
            For Each ele As Element In eles
                ' Only elements whose runtime type name contains "Wall" are kept as neighbours.
                If ele.GetType.ToString.Contains("Wall") Then
                    wallEles.Add(ele)
                End If
            Next
            '对墙按长度进行排序
            If wallEles IsNot Nothing AndAlso wallEles.Count >= 2 Then
                ' Sorted with the SortWall comparer so junctions are tried in a fixed order; a
                ' list of 0 or 1 walls needs no sorting.
                Dim wcomparer As New GeometryClass.SortWall
                wallEles.Sort(wcomparer)
            End If
        End If

        Dim wallInfos = New List(Of WallData)
        For i As Integer = 0 To wallEles.Count() - 1
            ' This wall lies inside its own box and is kept here too; RuleOne skips it by id.
            ' WallData widths are compared with the rule bounds unconverted, while RuleOne divides
            ' wallWidth by 304.8 to get feet, so these values are millimetres.
            Dim wallData = Class2.RvtWallTranCxWall(wallEles(i))
            ' Keeps widths in the half-open range (min, max]: with min 100 and max 240, a 240 wall
            ' is kept and a 100 wall is not.
            If (Rule.bCheck AndAlso wallData.wallWidth > Rule.WallWidthMin AndAlso
                wallData.wallWidth <= Rule.WallWidthMax) Then
                wallInfos.Add(wallData)
            End If
        Next
        Return wallInfos
    End Function

    ' 面布置构造柱
    Public Sub RuleOne(Rule As ColumnRuleData, thiswall As Wall, ByVal Index As Integer, ByRef resultList As List(Of CheckResult), ByRef wallIds As List(Of String), ByRef gjDy As List(Of String))
        ' Collects at most one failure for this wall, reported at the end only if FailReason ends
        ' up non-empty.
        Dim result = New CheckResult   '检查结果
        Dim noSearchWall = False
        Dim wallInfos As List(Of WallData) = GetWallDataList(thiswall, Rule)

        Dim thisData = Class2.RvtWallTranCxWall(thiswall)
        ' Curved walls are refused only when 马牙槎 marks are on; otherwise arcs continue and get a
        ' radial angle below.
        If thisData.wallCurve.[GetType]().Name <> "CxLine" AndAlso bMyc Then
            result.FailReason = "弧形墙暂不支持布置马牙槎"
        Else
            For Each item As WallData In wallInfos
                If (item.id.ToString = thiswall.Id.ToString) Then
                    Continue For
                End If
                Dim otherThiswall As Wall = Nothing
                Dim thisOtherwall As Wall = Nothing
                Dim newPosition As XYZ = Nothing
                '获取柱子尺寸
                Dim colW As Double
                Dim colH As Double
                Dim curFamilyType As FamilySymbol = Nothing
                ' An empty type name leaves curFamilyType Nothing, so a new type sized from colW
                ' and colH is created further down; "b" and "h" are read in internal units (feet).
                If (Rule.ColumnTypeName <> "") Then
                    For Each familyType As FamilySymbol In m_symbols
                        If (familyType.Name = Rule.ColumnTypeName) Then
                            curFamilyType = familyType
                            colW = RevitVersionClass.GetElemParameter(curFamilyType, "b").AsDouble
                            colH = RevitVersionClass.GetElemParameter(curFamilyType, "h").AsDouble
                            Exit For
                        End If
                    Next
                End If

                Dim angle As Double
                Try
                    '计算柱子参数:类型,位置，旋转角度
                    Dim thisWallData As WallData = thisData
                    Dim otherWallData As WallData = item
                    Dim otherData As WallData = New WallData
                    Dim thisOtherData As WallData = New WallData
                    ' GetOrderWall decides which wall of the pair takes the otherData role and
                    ' which the thisOtherData role; everything after this works with those two
                    ' roles rather than with thiswall and item directly.
                    Call Class2.GetOrderWall(Rule, thisWallData, otherWallData, otherData, thisOtherData)

                    otherThiswall = m_activeDoc.GetElement(New ElementId(CInt(otherData.id)))
                    thisOtherwall = m_activeDoc.GetElement(New ElementId(CInt(thisOtherData.id)))
                    Dim otherCurve As Curve, thisCurve As Curve
                    ' 获取两墙的作为中心线的线，缩放轴网
                    GetWallCurves(otherThiswall, thisOtherwall, m_activeDoc, otherCurve, thisCurve)
                    ' The extension length is the other wall's width, converted from millimetres
                    ' to feet.
                    Dim otherHalfCurve As Curve = GeometryMath.ExtendCurve(otherCurve, otherData.wallWidth / 304.8, 2, -9999)
                    Dim thisHalfCurve As Curve = GeometryMath.ExtendCurve(thisCurve, otherData.wallWidth / 304.8, 2, -9999)

                    ' 如果有交点进行下一步操作
                    Dim thisCrossArray As IntersectionResultArray = Nothing
                    ' Only the first intersection point is used; any comparison result other than
                    ' Overlap or Disjoint, such as coincident curves, skips this pair.
                    Dim crossResult As SetComparisonResult = otherCurve.Intersect(thisHalfCurve, thisCrossArray)
                    If Nothing Is thisCrossArray Then Continue For
                    newPosition = thisCrossArray.Item(0).XYZPoint
                    If (crossResult = SetComparisonResult.Overlap OrElse
                        crossResult = SetComparisonResult.Disjoint) Then
                        If (thisCrossArray.Size = 1) Then
                            newPosition = thisCrossArray.Item(0).XYZPoint
                        End If
                    Else
                        ' 其他Continue For
                        Continue For
                    End If

                    ' 11 从Revit坐标点获取造型实体坐标点
                    ' 12 处理坐标
                    Dim pt1 As CxXYZ = TransformCxAndRvt.RvtXYZToCxXYZ(newPosition)
                    ' For a straight wall the angle comes from its Orientation. AngleTo only
                    ' returns 0 to π, so a negative Y flips the sign: orientation (0,-1,0) gives
                    ' π/2 and becomes -π/2. For an arc the radial vector from the centre to the
                    ' junction is used in the same way.
                    If GeometryGraphy.GetLocationCurve(thisOtherwall).[GetType]().Name = "Line" Then
                        angle = m_XAxis.AngleTo(thisOtherwall.Orientation)
                        If (thisOtherwall.Orientation.Y < 0) Then angle = -angle
                    ElseIf GeometryGraphy.GetLocationCurve(thisOtherwall).[GetType]().Name = "Arc" Then
                        Dim v = (newPosition - TryCast(GeometryGraphy.GetLocationCurve(thisOtherwall), Arc).Center)
                        angle = m_XAxis.AngleTo(v)
                        If (v.Y < 0) Then angle = -angle
                    End If

                    If bMyc Then
                        Dim type As String = ""  ' 若twoCurveOnPt不合法type是""
                        ' twoCurveOnPt classifies the junction shape; an empty string means no
                        ' valid 马牙槎 shape, and the pair is skipped. Otherwise GetMycParamet works
                        ' out the column from that type.
                        type = twoCurveOnPt(newPosition, otherCurve, thisCurve, otherThiswall.Width)
                        If type = "" Then
                            ' ----马牙槎不合法继续，没有返回值
                            Continue For
                        Else
                            GetMycParamet(Rule, type, otherThiswall, thisOtherwall, newPosition, curFamilyType, colW, colH, angle)
                        End If
                    Else
                        ' GetLengthAndWidth gives sizes in millimetres from the rule and the wall
                        ' width; dividing by 304.8 converts them to feet, e.g. 240 becomes about
                        ' 0.787.
                        Class1.GetLengthAndWidth(Rule, otherData.wallWidth, colW, colH)
                        colW = colW / 304.8
                        colH = colH / 304.8
                    End If

                Catch ex As Exception
                    ' Any exception in the geometry steps drops only this pair, and the loop goes
                    ' on with the next neighbour.
                    Continue For
                Finally
                End Try

                ' 2  没有图元的情况，布置新构造柱
                ' 2012 创建新参数的柱子类型
                If curFamilyType Is Nothing Then
                    ' The created type is cached in m_symbols so later lookups in the same run can
                    ' see it.
                    curFamilyType = GeometryClass.NewGzzType(m_activeDoc, colW, colH)
                    m_symbols.Add(curFamilyType)
                End If
                ' 2011 创建构造柱
                Dim column = CreateCloumn(colW, colH, angle, otherThiswall, newPosition, curFamilyType, Index, gjDy, result)
                If column IsNot Nothing Then
                    bCover = False
                Else
                    '标记为全不处理的墙
                    If Not wallIds.Contains(otherThiswall.Id.ToString) Then
                        wallIds.Add(otherThiswall.Id.ToString)
                    End If
                    If Not wallIds.Contains(thisOtherwall.Id.ToString) Then
                        wallIds.Add(thisOtherwall.Id.ToString)
                    End If
                End If
            Next

        End If
        ' The report uses the message set by the arc check or by CreateCloumn through result.
        If result.FailReason <> Nothing AndAlso result.FailReason <> "" AndAlso bCover = False Then
            result.FunctionName = "布置构造柱"
            result.ElemID = thiswall.Id.ToString
            result.ProcessingMode = "该相交位置已布置柱，不再布置新构造柱，请核查模型进行调整后重新布置。"
            resultList.Add(result)
        ElseIf noSearchWall AndAlso Not wallIds.Contains(thiswall.Id.ToString) Then  '需要查找相交墙但未查到,且之前已布置的不添加
            result.FunctionName = "布置构造柱"
            result.FailReason = "无相交点"
            result.ElemID = thiswall.Id.ToString
            result.ProcessingMode = "未找到满足条件的相交点，相交情形有：（1）两堵砌体墙端点重叠（L型）；（2）砌体墙端点在另外一堵砌体墙中线上（T型）；（3）两堵砌体墙中心线有相交点（十字型）；请检查墙体之间的相交情形后重新进行布置。"
            resultList.Add(result)
        End If
    End Sub

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        m_app = app.Application
        m_activeDoc = app.ActiveUIDocument.Document
        ' The storing path only saves the form's rules; the model is not touched and no
        ' transaction is opened.
        If Me.isSave Then
            '存储
            ColumnForm.SetRule()
            Me.isSave = False
        Else
            '构造柱布置逻辑
            '是否布置马牙槎
            Me.bMyc = ColumnForm.CheckBox8.Checked
            If Me.bMyc Then
                ' CheckMYCtype runs before the static KD, JJ and GD values and the 马牙槎 family
                ' fields are read.
                ColumnForm.CheckMYCtype(ColumnForm.FamilyList)
                mycKD = AutoColumnForm.KD
                mycJJ = AutoColumnForm.JJ
                mycGD = AutoColumnForm.GD

                m_myc_y = RevitVersionClass.GetFamilySymbols(ColumnForm.m_familyMYC_y)
                m_myc_d = RevitVersionClass.GetFamilySymbols(ColumnForm.m_familyMYC_d)
                m_myc_l = RevitVersionClass.GetFamilySymbols(ColumnForm.m_familyMYC_l)
                m_myc_t = RevitVersionClass.GetFamilySymbols(ColumnForm.m_familyMYC_t)
                m_myc_s = RevitVersionClass.GetFamilySymbols(ColumnForm.m_familyMYC_s)
            End If

            Dim resultList As New List(Of CheckResult)
            m_DelElemIds.Clear()
            m_NewElemIds.Clear()

            bCover = False ' 是否覆盖
            Dim gjzBehaviorIds As New List(Of String) '构件ID_规则索引_墙构件ID
            Dim thisWallList As List(Of Wall) = New List(Of Wall)

            '选择框
            If (ColumnForm.m_bPickObject) Then
                ' 获得选择的墙
                ColumnForm.WindowState = FormWindowState.Minimized
                Dim picks As IList(Of Reference) = Nothing
                Try
                    picks = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New WallSelectFilter, "选择墙体")
                Catch ex As Exception
                    ColumnForm.WindowState = FormWindowState.Normal
                    Return
                End Try
                For Each item As Reference In picks
                    Dim wall As Element = m_activeDoc.GetElement(item.ElementId)
                    ' Only wall-category picks are used; structural walls are reported rather than
                    ' processed.
                    If wall.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                        ' 获取墙类型
                        If AutoGLEx.isStructWall(wall) = False Then
                            thisWallList.Add(wall)
                        Else
                            resultList.Add(ColumnAppCommon.AddResult(wall.Id.ToString, "", "", "布置构造柱", "墙体非建筑墙", "墙体非建筑墙，请检查墙体构件类型后重新布置。"))
                        End If
                    End If
                Next
            Else
                ' 遍历层
                For Each item As Level In ColumnForm.m_selectLevels
                    ' 获得楼层上的墙
                    Dim filter As ElementLevelFilter = New ElementLevelFilter(item.Id)
                    ' Level path: walls of class Wall whose level is one of the levels selected in
                    ' the form.
                    Dim collector As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(m_activeDoc).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls)
                    collector.WherePasses(filter)
                    Dim colWalls = collector.ToElements
                    For Each wall As Element In colWalls
                        ' 获取墙类型
                        If AutoGLEx.isStructWall(wall) = False Then
                            thisWallList.Add(wall)
                        Else
                            resultList.Add(ColumnAppCommon.AddResult(wall.Id.ToString, "", "", "布置构造柱", "墙体非建筑墙", "墙体非建筑墙，请检查墙体构件类型后重新布置。"))
                        End If
                    Next
                Next
            End If

            Dim formProgress As New FormProgress
            formProgress.StartProgress("开始布置，请稍等...")
            '' 得到所有的构造柱文字规则,要更改范围，目前取了第一个（实际只有一个）
            m_symbols = RevitVersionClass.GetFamilySymbols(AutoColumnForm.m_ColumnRuleList(0).ColumnFamily)

            ' 遍历墙，查找墙相交的墙，在相交位置布置构造柱
            Dim wallIds As New List(Of String)
            Dim posComparer As New GeometryClass.SortPt2
            ' Walls are processed in the SortPt2 comparer's position order.
            thisWallList.Sort(posComparer)

            Dim trans = New Transaction(m_activeDoc, "NewColumn")
            ' Everything up to the deletions sits in this Try. On any exception an open
            ' transaction is rolled back, the progress form is closed, the form is restored and
            ' the exception is rethrown; Finally disposes the transaction either way.
            Try
            trans.Start()


            '创建洞口剪切族
            Dim dkjq As Family = GeometryClass.GetFamily(m_activeDoc, "洞口剪切")
            Dim dkjqsymbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(dkjq)
            ' Activation happens after Start because it changes the document.
            If dkjqsymbols IsNot Nothing AndAlso dkjqsymbols.Count > 0 Then
                m_dkjq = dkjqsymbols(0)
                If Not m_dkjq.IsActive Then
                    m_dkjq.Activate()
                End If
            End If

            Dim index = 0
            For i As Integer = 0 To thisWallList.Count() - 1
                Dim thiswall As Wall = thisWallList(i)
                ' Progress is (i + 1) / count * 100 with floating division; for example, the 3rd
                ' of 12 walls shows 25.
                formProgress.SetProgressCPT("正在布置:构件ID:" & thiswall.Id.IntegerValue.ToString & "构件名称:" & thiswall.Name, (i + 1) / thisWallList.Count * 100)

                For j As Integer = 0 To AutoColumnForm.m_ColumnRuleList.Count - 1
                    Dim rule As ColumnRuleData = AutoColumnForm.m_ColumnRuleList(j)
                    ' Rule widths are converted to internal units and both bounds are raised by
                    ' 0.0001. A wall exactly at the maximum still passes despite rounding, while
                    ' one exactly at the minimum does not.
                    Dim ruleWidthMin As Double = GraphicsMathLib.Unit.CovertToYC(rule.WallWidthMin) + 0.0001
                    Dim ruleWidthMax As Double = GraphicsMathLib.Unit.CovertToYC(rule.WallWidthMax) + 0.0001
                    If (rule.bCheck AndAlso thiswall.Width > ruleWidthMin AndAlso
                        thiswall.Width <= ruleWidthMax) Then
                        '面布置构造柱
                        If ColumnForm.CheckBox9.Checked Then
                            ' CheckBox9 enables junction columns; CheckBoxes 2, 3, 4, 5 and 7
                            ' enable opening and end columns.
                            RuleOne(rule, thiswall, j, resultList, wallIds, gjzBehaviorIds)
                        End If

                        '端部,主洞口上布置构造柱
                        If ColumnForm.CheckBox2.Checked OrElse ColumnForm.CheckBox3.Checked OrElse ColumnForm.CheckBox4.Checked OrElse
                            ColumnForm.CheckBox5.Checked OrElse ColumnForm.CheckBox7.Checked Then
                            NewColumnForOpening(thiswall, ColumnForm, j, rule, gjzBehaviorIds, resultList)
                        End If

                        Dim textValue As Double
                        If ColumnForm.CheckBox6.Checked Then
                            '无支座墙端
                            ' 新布置已存在的为此规则
                            Dim result = New CheckResult
                            If rule Is Nothing Then
                                Continue For
                            End If
                            '提取文字规则
                            textValue = CDbl(ColumnForm.TextBox5.Text) / 0.3048
                            If (ColumnForm.ComboBox6.Text = ">=") Then
                                textValue -= 0.0001
                            End If
                            Dim locationCurve As Curve = GeometryGraphy.GetLocationCurve(thiswall)
                            ' Walls shorter than the threshold are reported, and only this rule is
                            ' skipped for them.
                            If (locationCurve.Length < textValue) Then
                                result.FunctionName = "布置构造柱"
                                result.FailReason = "墙净长不满足条件"
                                result.ProcessingMode = "无支座墙净长小于等于或小于xm，不满足设置条件，请核实设置条件后重新布置。"
                                result.ElemID = thiswall.Id.ToString
                                resultList.Add(result)
                                Continue For
                            End If

                            ' Same trimmed bounding box as in GetWallDataList; here it gathers
                            ' walls by class and structural columns near this wall.
                            Dim box As BoundingBoxXYZ = thiswall.get_BoundingBox(m_activeDoc.GetElement(thiswall.OwnerViewId))
                            box.Max = New XYZ(box.Max.X, box.Max.Y, box.Max.Z - (box.Max.Z - box.Min.Z) / 10)
                            box.Min = New XYZ(box.Min.X, box.Min.Y, box.Min.Z + (box.Max.Z - box.Min.Z) / 10)
                            Dim eles As List(Of Element) = RevitIntersectClass.GetElementByBoxAndType(m_activeDoc, GetType(Wall), box).ToList
                            Dim places As List(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_StructuralColumns, box).ToList

                            '对于两个不同墙体相交并洞口相交的情况，在洞口端也能剪切墙体，不再布置柱子。
                            Dim cutLine = GeometryGraphy.GetLocationCurve(thiswall)
                            Dim leftCutLine As Curve = cutLine
                            Dim rightCutLine = cutLine
                            ' GetCutLinesForWall may leave either cut line as Nothing, which falls
                            ' back to the full location curve before existing columns are applied.
                            GetCutLinesForWall(eles, leftCutLine, rightCutLine)
                            If leftCutLine Is Nothing Then leftCutLine = cutLine
                            If rightCutLine Is Nothing Then rightCutLine = cutLine
                            GetCutLinesForColumn(m_activeDoc, m_app, places, cutLine, leftCutLine, rightCutLine, thiswall)

                            NewColumnForWallEnd(leftCutLine, rightCutLine, thiswall, rule, textValue, j, gjzBehaviorIds, result)
                            ' Same reporting as in RuleOne, but with the wall-end wording.
                            If result.FailReason <> Nothing AndAlso result.FailReason <> "" AndAlso bCover = False Then
                                result.FunctionName = "布置构造柱"
                                result.ElemID = thiswall.Id.ToString
                                result.ProcessingMode = "无支座端已布置柱，不再布置新柱，请核查模型进行调整后重新布置。"
                                resultList.Add(result)
                            End If
                        End If

                    End If
                Next

            Next

            ' The first commit keeps the placed columns even if the cleanup that follows fails.
            trans.Commit()

            For Each item As String In gjzBehaviorIds
                ' Each entry has the form "columnId_ruleIndex_wallId"; CType throws on a
                ' non-integer part, and ruleID indexes m_ColumnRuleList.
                Dim splitStrings() As String = Split(item, "_")
                Dim columnID As Integer = CType(splitStrings(0), Integer)
                Dim ruleID As Integer = CType(splitStrings(1), Integer)
                Dim wallID As Integer = CType(splitStrings(2), Integer)
                Dim gb As GraphicsBlock = Nothing
                Graphics2D.GetGraphy(m_activeDoc, m_app, m_activeDoc.GetElement(New ElementId(wallID)), gb)
                Dim rule As ColumnRuleData = AutoColumnForm.m_ColumnRuleList(ruleID)
            Next

            ' The same Transaction object is started again for the cleanup phase.
            trans.Start()
            For Each item As Integer In m_NewElemIds
                RevitVersionClass.UnjoinGeometry(m_activeDoc, m_activeDoc.GetElement(New ElementId(item)))
            Next
            'delete all
            If m_DelElemIds.Count >= 0 Then
                For i As Integer = 0 To m_DelElemIds.Count - 1
                    ' Ids that were also created in this run are not deleted.
                    If (m_NewElemIds.Contains(m_DelElemIds(i))) Then
                        Continue For
                    End If
                    Dim delId As ElementId = New ElementId(m_DelElemIds(i))
                    m_activeDoc.Delete(delId)
                Next
            End If
            trans.Commit()
            Catch
                ' Rolls back only an open transaction, so a failure in the cleanup phase undoes
                ' only the cleanup, not the columns committed earlier.
                If trans.GetStatus() = TransactionStatus.Started Then
                    trans.RollBack()
                End If
                formProgress.EndProgress()
                ColumnForm.WindowState = FormWindowState.Normal
                Throw
            Finally
                trans.Dispose()
            End Try
            ' Success path: closes the progress form here, since Catch only closes it on failure.
            If (formProgress IsNot Nothing) Then
                formProgress.EndProgress()
            End If

            ColumnForm.WindowState = FormWindowState.Normal

            ' Failures are shown in a modeless tree view, and only when there is at least one.
            If resultList.Count <> 0 Then
                Dim showform As MisplacementForm = New MisplacementForm()
                showform.InitTreeView(app.ActiveUIDocument, resultList)
                showform.Show(New PeltaTia.WindowsHandler())
            End If
        End If
    End Sub
End Class
