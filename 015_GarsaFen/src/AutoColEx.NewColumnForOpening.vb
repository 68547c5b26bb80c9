' Places constructional columns on one wall according to the tick boxes of the AutoColumnForm:
' beside door and window openings, beneath raised openings, in the gaps between neighbouring
' openings, along long solid stretches of wall, and along walls longer than twice the floor
' height. NewColumnForOpening first settles the column FamilySymbol, then converts the form's
' metre thresholds to feet and fetches the wall's opening curves at most once per list. It then
' either calls GeometryClass.NewColumn directly or hands a segment to NewColumnForLine. Straight
' walls and arc walls take separate branches with the same checkbox order. Created ids go to
' m_NewElemIds, replaced columns to m_DelElemIds, annotation keys to gjDy and rejected placements
' to crs.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Analysis
Imports ComponentFunctionLib
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports RevitLibIxreVik

Partial Public Class AutoColEx
    Implements IExternalEventHandler

#Region "布置构造柱 洞口侧 墙上有门窗洞口 侧面和密肋梁"
    '**************************************************
    '**子过程：NewColumnForOpening
    '**功能：洞口侧 墙上有门窗洞口
    '**************************************************
    Private Function NewColumnForOpening(wall As Wall, from As AutoColumnForm, ruleindex As Integer, rule As ColumnRuleData, ByRef gjDy As List(Of String), Optional ByRef crs As List(Of CheckResult) = Nothing) As Boolean
        Dim lst_ColumnRule = AutoColumnForm.m_ColumnRuleList
        ' The wall's location curve, fetched once here. It is the reference curve handed to every
        ' GetWallOpeningCurve call, and the straight-wall opening-side check casts it to Line to
        ' read the wall direction.
        Dim curve = GeometryGraphy.GetLocationCurve(wall)
        ' Without a matching rule nothing is placed. A single failure result is written for the
        ' wall and the method returns False before any type lookup or document change.
        If rule Is Nothing Then
            Dim crc As New CheckResult
            crc.FunctionName = "布置构造柱"
            crc.ElemID = wall.Id.ToString()
            crc.FailReason = "墙尺寸不合条件"
            crc.ProcessingMode = "在规则中添加符合墙尺寸的布置条件。"
            crs.Add(crc)
            Return False
        End If
        ' Resolved in one of two ways below. The first way is a lookup by rule.ColumnTypeName, and
        ' the second creates a new type from the rule's B and H. Every later placement in this
        ' method uses this one symbol.
        Dim myc As FamilySymbol = Nothing
        ' With bMyc set, the types come from the m_myc_y collection kept on the class, so a type
        ' built for an earlier wall is found again by name instead of being created twice.
        If bMyc Then
            If rule.ColumnTypeName <> "" Then
                ' Takes the first symbol whose Name equals the rule's type name exactly. An empty
                ' ColumnTypeName skips the search and goes straight to creating a type.
                For Each xx As FamilySymbol In m_myc_y
                    If xx.Name = rule.ColumnTypeName Then
                        myc = xx
                        Exit For
                    End If
                Next
            End If
            ' No type of that name exists, so one is built. A rule value of -1 for B or H means
            ' the column side equals the wall thickness; any other value goes through
            ' Unit.CovertToYC.
            If myc Is Nothing Then
                Dim Gzzb1 As Double
                ' Example: a rule with B = -1 on a wall of width 0.656 ft makes Gzzb1 = 0.656 ft,
                ' whatever the other side H turns out to be.
                If rule.B = -1 Then
                    Gzzb1 = wall.Width
                Else
                    Gzzb1 = Unit.CovertToYC(rule.B)
                End If
                Dim Gzzb2 As Double
                If rule.H = -1 Then
                    Gzzb2 = wall.Width
                Else
                    Gzzb2 = Unit.CovertToYC(rule.H)
                End If
                ' The new type is made from the family named here, with the two side sizes
                ' computed above.
                myc = GeometryClass.NewGzz_YType(m_activeDoc, "CX-构造柱-一字型", Gzzb1, Gzzb2)
                Dim Gzz_y_kd As Parameter = RevitVersionClass.GetElemParameter(myc, "马牙槎宽度")
                ' The form holds the three 马牙槎 sizes in millimetres; dividing by 304.8 gives
                ' Revit's internal feet. For example, KD = 60 sets 0.19685 ft.
                Gzz_y_kd.Set(AutoColumnForm.KD / 304.8)
                Dim Gzz_y_jj As Parameter = RevitVersionClass.GetElemParameter(myc, "马牙槎间距")
                Gzz_y_jj.Set(AutoColumnForm.JJ / 304.8)
                Dim Gzz_y_gd As Parameter = RevitVersionClass.GetElemParameter(myc, "马牙槎高度")
                Gzz_y_gd.Set(AutoColumnForm.GD / 304.8)
                ' Added to the cache so a later call can reuse it, but the lookup above matches on
                ' rule.ColumnTypeName. A later call therefore finds this symbol only when its Name
                ' equals that rule value.
                m_myc_y.Add(myc)
            End If
        Else
            ' Without bMyc, the search runs over the symbols of the family named by
            ' rule.ColumnFamily. The same exact-name match and empty-name skip apply here.
            If rule.ColumnTypeName <> "" Then
                Dim Fhs = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(rule.ColumnFamily)
                For Each xx As FamilySymbol In Fhs
                    If xx.Name = rule.ColumnTypeName Then
                        myc = xx
                        Exit For
                    End If
                Next
            End If
            ' The fallback type is created from B and H with the same -1 rule for wall thickness.
            ' Unlike the other branch, it is not added to any cache here.
            If myc Is Nothing Then
                Dim Gzzb1 As Double
                If rule.B = -1 Then
                    Gzzb1 = wall.Width
                Else
                    Gzzb1 = Unit.CovertToYC(rule.B)
                End If
                Dim Gzzb2 As Double
                If rule.H = -1 Then
                    Gzzb2 = wall.Width
                Else
                    Gzzb2 = Unit.CovertToYC(rule.H)
                End If
                myc = GeometryClass.NewGzzType(m_activeDoc, Gzzb1, Gzzb2)
            End If
        End If
        ' Base and top levels with their height values. GetWallHeightParameter fills all four from
        ' the wall, and every column placed below is bounded by them unless adjusted per position.
        Dim Wll As Level = Nothing
        Dim Wuu As Level = Nothing
        Dim Wll_height As Double = 0
        Dim Wuu_height As Double = 0
        RevitLibIxreVik.RevitClass.GetWallHeightParameter(m_activeDoc, wall, Wll, Wuu, Wll_height, Wuu_height)
        ' abcds is filled with the True flag of GetWallOpeningCurve and serves the wall-length and
        ' wall-top checks. ab3ds serves the opening-side, under-opening and gap checks; on
        ' straight walls it uses the False flag.
        Dim abcds As List(Of Curve) = New List(Of Curve)
        Dim ab3ds As List(Of Curve) = New List(Of Curve)
        ' Load flags for the two lists. Each list is requested at most once, by whichever checked
        ' option needs it first, and later options reuse the result.
        Dim bAb3ds As Boolean = False
        Dim bwdTmp As Boolean = False
        ' The column type's b and h in internal feet. b sets how far column centres sit from
        ' opening edges. Both b and h set how far the duplicate-search box is shrunk.
        Dim Mlle As Double = RevitVersionClass.GetElemParameter(myc, "b").AsDouble()
        Dim Mlhe As Double = RevitVersionClass.GetElemParameter(myc, "h").AsDouble()
        ' Everything from reading the form onward is guarded. Any exception, including non-numeric
        ' text in a threshold box, ends the method with False, and columns already created stay in
        ' the document.
        Try
            Dim tmpDk1 As Double
            Dim tmpDk2 As Double
            Dim tmpGjz As Double
            Dim tmpLtd1 As Double
            Dim tmpLtd2 As Double
            Dim tmpLqk As Double
            ' Form values are metres; dividing by 0.3048 gives feet. The 0.000001 nudges push
            ' lower bounds up and upper bounds down so that values equal to the threshold within
            ' floating noise count as not passing.
            tmpDk1 = CDbl(from.TextBox1.Text) / 0.3048 + 0.000001
            tmpDk2 = CDbl(from.TextBox2.Text) / 0.3048 + 0.000001
            tmpGjz = CDbl(from.TextBox6.Text) / 0.3048 - 0.000001
            tmpLtd1 = CDbl(from.TextBox3.Text) / 0.3048 - 0.000001
            tmpLtd2 = CDbl(from.TextBox4.Text) / 0.3048 - 0.000001
            tmpLqk = CDbl(from.TextBox7.Text) / 0.3048 + 0.000001
            ' An inclusive "≥" choice lowers the bound by 0.0001 ft. Example: 1.0 m becomes
            ' 3.280841 ft, then 3.280741, so an opening of exactly 1.000 m (3.280840 ft) passes
            ' the later strict > test. With ">" it would fail.
            If from.ComboBox1.Text = ">=" Then
                tmpDk1 = tmpDk1 - 0.0001
            End If
            If from.ComboBox2.Text = ">=" Then
                tmpDk2 = tmpDk2 - 0.0001
            End If
            ' "≤" raises the upper bounds by 0.0001 ft so that a value equal to the entered one
            ' still counts. The same raise applies to tmpLtd2 below.
            If from.ComboBox5.Text = "<=" Then
                tmpGjz = tmpGjz + 0.0001
            End If
            ' tmpLtd1 is raised when ComboBox3 reads "<=" and also when it reads ">". The gap
            ' check later compares against it with > or < depending on that same combo box.
            If from.ComboBox3.Text = "<=" OrElse from.ComboBox3.Text = ">" Then
                tmpLtd1 = tmpLtd1 + 0.0001
            End If
            If from.ComboBox4.Text = "<=" Then
                tmpLtd2 = tmpLtd2 + 0.0001
            End If
            If from.ComboBox7.Text = ">=" Then
                tmpLqk = tmpLqk - 0.0001
            End If
            ' The branch is chosen by runtime type name. "Line" and "Arc" location curves are
            ' handled; for any other curve type no option runs and the method still returns True.
            If GeometryGraphy.GetLocationCurve(wall).GetType().Name = "Line" Then
                ' Option 7: a column at each side of every opening that is wide enough.
                If from.CheckBox2.Checked = True Then
                    '7洞口处柱
                    If bwdTmp = False Then
                        ' The wall curve is passed as the reference, and ab3ds receives one Line
                        ' per opening. The loop below casts each entry to Line, so the list must
                        ' hold lines for straight walls.
                        GetWallOpeningCurve(wall, curve, ab3ds, False)
                        bwdTmp = True
                    End If
                    If ab3ds IsNot Nothing AndAlso ab3ds.Count <> 0 Then
                        ' Every opening column on this wall takes the wall direction for its
                        ' offsets and rotation.
                        Dim line1 As Line = curve
                        For Each opLine As Line In ab3ds
                            Dim vec = line1.Direction
                            ' Only openings longer than tmpDk1 get side columns; each narrower one
                            ' adds its own width failure in the Else below.
                            If opLine.Length > tmpDk1 Then
                                '洞口
                                Dim angle As Double = m_XAxis.AngleTo(vec)
                                If vec.Y < 0 Then
                                    angle = -angle
                                End If
                                '柱边
                                Dim p21 = opLine.GetEndPoint(0) - vec * Mlle / 2
                                Dim p31 = opLine.GetEndPoint(1) + vec * Mlle / 2
                                Dim Zxyc As New CheckResult
                                '判断这个点的位置处已经有柱
                                Dim checkucc = checkColumnByPoint(Mlle, Mlhe, p21, Wll, Wuu, Wll_height, Wuu_height)
                                ' Grown by 0.03 ft in X and Y to pick up doors and windows whose
                                ' boxes only touch the column's box.
                                Dim csopc As New BoundingBoxIntersectsFilter(New Outline(
                                                                             New XYZ(checkucc.Min.X - 0.03, checkucc.Min.Y - 0.03, checkucc.Min.Z),
                                                                             New XYZ(checkucc.Max.X + 0.03, checkucc.Max.Y + 0.03, checkucc.Max.Z)))
                                ' Shrunk by 20% of b in X and 20% of h in Y on each side, so a
                                ' column that merely grazes the edge is not treated as already
                                ' there. Example: b = 0.787 ft trims 0.157 ft from each X side.
                                Dim csopc1 = New BoundingBoxIntersectsFilter(New Outline(
                                                                             New XYZ(checkucc.Min.X + Mlle * 0.2, checkucc.Min.Y + Mlhe * 0.2, checkucc.Min.Z),
                                                                             New XYZ(checkucc.Max.X - Mlle * 0.2, checkucc.Max.Y - Mlhe * 0.2, checkucc.Max.Z)))
                                Dim fec = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_StructuralColumns).WherePasses(csopc1)
                                Dim querry = fec.ToElements()
                                Dim dkjqVoid As FamilyInstance = Nothing
                                ' With bMyc, an opening of this wall near the column is found and
                                ' a void instance of m_dkjq is placed at it. The void is sized to
                                ' the opening so the column can be cut around the opening later.
                                If bMyc Then
                                    Dim fecDkjq = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_Windows).WherePasses(csopc)
                                    Dim fecDkjq1 = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_Doors).WherePasses(csopc)
                                    Dim lstDkjqVoid = fecDkjq.ToElements().ToList()
                                    lstDkjqVoid.AddRange(fecDkjq1.ToElements())
                                    For Each el1 In lstDkjqVoid
                                        Dim fi1 As FamilyInstance = el1
                                        ' Doors and windows hosted by other walls can fall in the
                                        ' box too; only those hosted by this wall are used.
                                        If Not fi1.Host.Id.ToString() = wall.Id.ToString() Then
                                            Continue For
                                        End If
                                        ' Only the first qualifying opening gets a void, and none
                                        ' is made when m_dkjq is Nothing. In that case dkjqVoid
                                        ' stays Nothing and no cut is applied.
                                        If m_dkjq IsNot Nothing Then
                                            Dim w1, h1 As Double
                                            GeometryClass.GetOpeningData(fi1, w1, h1)
                                            Dim v1 = CType(el1.Location, LocationPoint).Point
                                            ' The void is hosted on the wall at the opening's
                                            ' location point and on the opening's own level. Its
                                            ' width and height parameters then take the values
                                            ' GetOpeningData read from the opening.
                                            dkjqVoid = m_activeDoc.Create.NewFamilyInstance(v1, m_dkjq, wall, m_activeDoc.GetElement(el1.LevelId), [Structure].StructuralType.NonStructural)
                                            RevitVersionClass.GetElemParameter(dkjqVoid, "空心宽度").Set(w1)
                                            RevitVersionClass.GetElemParameter(dkjqVoid, "空心高度").Set(h1)
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' These start as copies of the wall's base and top height values
                                ' and go to getColumnUpset with the box. Any adjustment for this
                                ' position therefore stays out of Wll_height and Wuu_height.
                                Dim GZZ_Uplevel As Double = Wll_height
                                Dim GZZ_UpTime As Double = Wuu_height
                                getColumnUpset(checkucc, Wll, Wuu, GZZ_Uplevel, GZZ_UpTime)
                                ' Cover mode: existing columns in the shrunk box are recorded in
                                ' m_DelElemIds, each id once, and the new column is placed
                                ' regardless of what was found.
                                If bCover Then
                                    For Each er In querry
                                        If Not m_DelElemIds.Contains(er.Id.IntegerValue) Then
                                            m_DelElemIds.Add(er.Id.IntegerValue)
                                        End If
                                    Next
                                    Dim columnS1 As ElementId = GeometryClass.NewColumn(m_activeDoc, myc, p21, angle, Wll, Wuu, GZZ_Uplevel, GZZ_UpTime, False)
                                    If columnS1 IsNot Nothing Then
                                        If dkjqVoid IsNot Nothing Then
                                            ' The void made above, if any, is cut from the new
                                            ' column so its geometry stops at the opening.
                                            InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(columnS1), dkjqVoid)
                                        End If
                                        m_NewElemIds.Add(columnS1.IntegerValue)
                                        '标注
                                        Dim floorLevel As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, Wll)
                                        ' Annotation key of type id, rule index and type id again.
                                        ' Example: type 4521 under rule 2 gives "4521_2_4521".
                                        ' gjDy keeps one key per type and rule, however many
                                        ' columns use them.
                                        Dim strGjdy As String = myc.Id.ToString() & "_" & ruleindex.ToString() & "_" & myc.Id.ToString()
                                        If Not gjDy.Contains(strGjdy) Then
                                            gjDy.Add(strGjdy)
                                        End If
                                    End If
                                Else
                                    ' Without cover, any column in the shrunk box blocks
                                    ' placement. A duplicate failure is written only when one of
                                    ' those columns is not recorded in m_NewElemIds, so a column
                                    ' made earlier with its id recorded there blocks silently.
                                    If querry IsNot Nothing AndAlso querry.Count > 0 Then
                                        For Each ee In querry
                                            If Not m_NewElemIds.Contains(ee.Id.IntegerValue) Then
                                                Zxyc.FailReason = "重复布置构造柱"
                                                Zxyc.ProcessingMode = "门窗洞侧已布置柱，不再布置新构造柱，请核查调整模型后重新布置。"
                                                Zxyc.FunctionName = "布置构造柱"
                                                Zxyc.ElemID = wall.Id.ToString
                                                crs.Add(Zxyc)
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        ' The box held no column, so the near-end column is placed
                                        ' and recorded just as in cover mode.
                                        Dim column1 As ElementId = GeometryClass.NewColumn(m_activeDoc, myc, p21, angle, Wll, Wuu, GZZ_Uplevel, GZZ_UpTime, False)
                                        If column1 IsNot Nothing Then
                                            If dkjqVoid IsNot Nothing Then
                                                InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(column1), dkjqVoid)
                                            End If
                                            m_NewElemIds.Add(column1.IntegerValue)

                                            '标注 
                                            Dim floorLeve As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, Wll)
                                            Dim strGjdy As String = myc.Id.ToString() & "_" & ruleindex.ToString() & "_" & myc.Id.ToString()
                                            If Not gjDy.Contains(strGjdy) Then gjDy.Add(strGjdy)
                                        End If
                                    End If
                                End If

                                ' Restored to the wall's values before the far end, so whatever
                                ' getColumnUpset did to them for the near-end column does not
                                ' carry into the second one.
                                GZZ_Uplevel = Wll_height
                                GZZ_UpTime = Wuu_height

                                Dim abcd = New CheckResult
                                '判断这个点的位置处已经有柱
                                Dim checkucc1 = checkColumnByPoint(Mlle, Mlhe, p31, Wll, Wuu, Wll_height, Wuu_height)
                                getColumnUpset(checkucc1, Wll, Wuu, GZZ_Uplevel, GZZ_UpTime)
                                Dim fec1 As IList(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_StructuralColumns, checkucc1)
                                ' Cover mode at the far end checks fec1 for Nothing before
                                ' recording ids, since the intersect helper's result is used
                                ' directly.
                                If bCover Then
                                    If fec1 IsNot Nothing Then
                                        For Each er In fec1
                                            If Not m_DelElemIds.Contains(er.Id.IntegerValue) Then
                                                m_DelElemIds.Add(er.Id.IntegerValue)
                                            End If
                                        Next
                                    End If
                                    Dim columnS11 As ElementId = GeometryClass.NewColumn(m_activeDoc, myc, p31, angle, Wll, Wuu, GZZ_Uplevel, GZZ_UpTime, False)
                                    If columnS11 IsNot Nothing Then
                                        If dkjqVoid IsNot Nothing Then
                                            InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(columnS11), dkjqVoid)
                                        End If
                                        m_NewElemIds.Add(columnS11.IntegerValue)
                                        '标注
                                        Dim floorLevel As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, Wll)
                                        Dim strGjdy As String = myc.Id.ToString() & "_" & ruleindex.ToString() & "_" & myc.Id.ToString()
                                        If Not gjDy.Contains(strGjdy) Then
                                            gjDy.Add(strGjdy)
                                        End If
                                    End If
                                Else
                                    ' The same duplicate rule as the near end applies: a column
                                    ' absent from m_NewElemIds produces one failure and blocks
                                    ' placement; columns all listed there block without a report.
                                    If fec1 IsNot Nothing AndAlso fec1.Count > 0 Then
                                        For Each ee In fec1
                                            If Not m_NewElemIds.Contains(ee.Id.IntegerValue) Then
                                                abcd.FailReason = "重复布置构造柱"
                                                abcd.ProcessingMode = "门窗洞侧已布置柱，不再布置新构造柱，请核查调整模型后重新布置。"
                                                abcd.FunctionName = "布置构造柱"
                                                abcd.ElemID = wall.Id.ToString
                                                crs.Add(abcd)
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        Dim columns2 As ElementId = GeometryClass.NewColumn(m_activeDoc, myc, p31, angle, Wll, Wuu, GZZ_Uplevel, GZZ_UpTime, False)
                                        If columns2 IsNot Nothing Then
                                            If dkjqVoid IsNot Nothing Then
                                                InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(columns2), dkjqVoid)
                                            End If
                                            m_NewElemIds.Add(columns2.IntegerValue)
                                            '标注
                                            Dim floorLevel2 As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, Wll)
                                            Dim strGjdy2 As String = myc.Id.ToString() & "_" & ruleindex.ToString() & "_" & myc.Id.ToString()
                                            If Not gjDy.Contains(strGjdy2) Then gjDy.Add(strGjdy2)
                                        End If
                                    End If
                                End If
                            Else
                                ' Each opening at or under the width bound adds its own failure
                                ' entry, so one wall can report several width failures.
                                Dim abcd = New CheckResult
                                abcd.FunctionName = "布置构造柱"
                                abcd.FailReason = "洞口宽不满足条件"
                                abcd.ProcessingMode = "门窗洞口宽度尺寸小于等于/小于xm，请核实门窗洞宽尺寸和设置条件后重新布置。"
                                abcd.ElemID = wall.Id.ToString
                                crs.Add(abcd)
                            End If
                        Next
                    End If
                End If

                ' Option 9: columns under raised openings, running from the wall base up to the
                ' opening's lower edge.
                If from.CheckBox3.Checked = True Then
                    '9窗间
                    If bwdTmp = False Then
                        GetWallOpeningCurve(wall, curve, ab3ds, False)
                        bwdTmp = True
                    End If
                    If ab3ds IsNot Nothing AndAlso ab3ds.Count <> 0 Then
                        Dim lin1Z As Double = 0
                        For Each opLine As Line In ab3ds
                            ' Height of the opening's first end point above the wall base, which
                            ' is the level elevation plus the base height value. Example: level at
                            ' 0, base value 0, opening line at Z = 2.95 ft gives 2.95.
                            lin1Z = Math.Abs(opLine.GetEndPoint(0).Z - (Wll.Elevation + Wll_height))
                            ' Openings starting within 0.9 ft of the wall base, as most doors do,
                            ' are left out. The opening must also be wider than tmpDk2.
                            If lin1Z > 0.9 AndAlso opLine.Length > tmpDk2 Then
                                Dim Zxyc As New CheckResult
                                ' Base and top both use level Wll, with the top raised by the
                                ' measured height, so the columns end at the opening. tmpGjz is
                                ' the spacing value handed to NewColumnForLine.
                                NewColumnForLine(opLine, tmpGjz, ruleindex, gjDy, myc, Wll, Wll, Wll_height, Wll_height + lin1Z, Nothing, Zxyc)
                                ' A FailReason left on Zxyc by NewColumnForLine is reported with
                                ' this wall's id, but only outside cover mode.
                                If Zxyc.FailReason <> Nothing AndAlso Zxyc.FailReason <> "" AndAlso bCover = False Then
                                    Zxyc.FunctionName = "布置构造柱"
                                    Zxyc.ProcessingMode = "生成位置已布置柱，不再布置新构造柱，请核查模型进行调整后重新布置。"
                                    Zxyc.ElemID = wall.Id.ToString()
                                    crs.Add(Zxyc)
                                End If
                            Else
                                ' Reached when either test fails, including a low opening, and it
                                ' always writes the width failure text.
                                Dim abcd = New CheckResult
                                abcd.FunctionName = "布置构造柱"
                                abcd.FailReason = "洞口宽不满足条件"
                                abcd.ProcessingMode = "门窗洞口宽度尺寸小于等于/小于xm，请核实门窗洞宽尺寸和设置条件后重新布置。"
                                abcd.ElemID = wall.Id.ToString
                                crs.Add(abcd)
                            End If
                        Next
                    End If
                End If

                ' Option 8: columns inside the gap between two neighbouring openings when that gap
                ' meets the ComboBox3 condition.
                If from.CheckBox4.Checked = True Then
                    '8窗间间距
                    If bwdTmp = False Then
                        GetWallOpeningCurve(wall, curve, ab3ds, False)
                        bwdTmp = True
                    End If
                    ' Gaps need two openings. Pairs are taken in list order, so the openings must
                    ' be ordered along the wall for each pair to be neighbours.
                    If ab3ds IsNot Nothing AndAlso ab3ds.Count >= 2 Then
                        For xx = 0 To ab3ds.Count - 2
                            ' The gap runs from the end of one opening to the start of the next,
                            ' measured in plan with Z dropped to 0. Example: ends at x = 20 and x
                            ' = 22 give a gap of 2 ft.
                            Dim p1 = New XYZ(ab3ds(xx + 0).GetEndPoint(1).X, ab3ds(xx + 0).GetEndPoint(1).Y, 0)
                            Dim p2 = New XYZ(ab3ds(xx + 1).GetEndPoint(0).X, ab3ds(xx + 1).GetEndPoint(0).Y, 0)
                            Dim gpy = p1.DistanceTo(p2)
                            Dim abcd As CheckResult = New CheckResult
                            Dim bbmb As Boolean = False
                            ' ">" selects gaps wider than tmpLtd1; every other choice selects gaps
                            ' narrower than it. Each pair not selected writes the spacing failure
                            ' in the Else.
                            If from.ComboBox3.Text = ">" Then
                                bbmb = gpy > tmpLtd1
                            Else
                                bbmb = gpy < tmpLtd1
                            End If
                            If bbmb Then
                                '判断这个点的位置处已经有柱
                                Dim lxgp0 = GeometryClass.CreateLine(p1, p2)
                                Dim dir As XYZ = lxgp0.Direction
                                Dim p3 = lxgp0.GetEndPoint(0) + dir * Mlle / 2
                                Dim p4 = lxgp0.GetEndPoint(1) - dir * Mlle / 2
                                ' The signed plan angle of the gap direction, with the same sign
                                ' rule as the opening-side columns.
                                Dim angle As Double = m_XAxis.AngleTo(dir)
                                If dir.Y < 0 Then
                                    angle = -angle
                                End If
                                ''第1个点
                                If p3 IsNot Nothing Then

                                    ' The first gap column uses the same box, void and duplicate
                                    ' handling as the opening-side columns. The top height value
                                    ' comes from Wuu_height in its own variable.
                                    Dim checkucc = checkColumnByPoint(Mlle, Mlhe, p3, Wll, Wuu, Wll_height, Wuu_height)
                                    Dim GZZ_UpTime As Double = Wuu_height
                                    getColumnUpset(checkucc, Wll, Wuu, Wll_height, GZZ_UpTime)
                                    Dim csopc As New BoundingBoxIntersectsFilter(New Outline(
                                                                                 New XYZ(checkucc.Min.X - 0.03, checkucc.Min.Y - 0.03, checkucc.Min.Z),
                                                                                 New XYZ(checkucc.Max.X + 0.03, checkucc.Max.Y + 0.03, checkucc.Max.Z)))
                                    Dim csopc1 = New BoundingBoxIntersectsFilter(New Outline(
                                                                                 New XYZ(checkucc.Min.X + Mlle * 0.2, checkucc.Min.Y + Mlhe * 0.2, checkucc.Min.Z),
                                                                                 New XYZ(checkucc.Max.X - Mlle * 0.2, checkucc.Max.Y - Mlhe * 0.2, checkucc.Max.Z)))
                                    Dim fec = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_StructuralColumns).WherePasses(csopc1)
                                    Dim querry = fec.ToElements()
                                    Dim dkjqVoid As FamilyInstance = Nothing
                                    If bMyc Then
                                        Dim fecDkjq = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_Windows).WherePasses(csopc)
                                        Dim fecDkjq1 = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_Doors).WherePasses(csopc)
                                        Dim lstDkjqVoid = fecDkjq.ToElements().ToList()
                                        lstDkjqVoid.AddRange(fecDkjq1.ToElements())
                                        For Each el1 In lstDkjqVoid
                                            Dim fi1 As FamilyInstance = el1
                                            If Not fi1.Host.Id.ToString() = wall.Id.ToString() Then
                                                Continue For
                                            End If
                                            If m_dkjq IsNot Nothing Then
                                                Dim w1, h1 As Double
                                                GeometryClass.GetOpeningData(fi1, w1, h1)
                                                Dim v1 = CType(el1.Location, LocationPoint).Point
                                                dkjqVoid = m_activeDoc.Create.NewFamilyInstance(v1, m_dkjq, wall, m_activeDoc.GetElement(el1.LevelId), [Structure].StructuralType.NonStructural)
                                                RevitVersionClass.GetElemParameter(dkjqVoid, "空心宽度").Set(w1)
                                                RevitVersionClass.GetElemParameter(dkjqVoid, "空心高度").Set(h1)
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' Cover and normal mode behave as for opening sides. The
                                    ' shrunk-box result decides replacement or blocking, and new
                                    ' ids go to m_NewElemIds and the key to gjDy.
                                    If bCover Then
                                        For Each er In querry
                                            If Not m_DelElemIds.Contains(er.Id.IntegerValue) Then
                                                m_DelElemIds.Add(er.Id.IntegerValue)
                                            End If
                                        Next
                                        Dim columnS1 As ElementId = GeometryClass.NewColumn(m_activeDoc, myc, p3, angle, Wll, Wuu, Wll_height, GZZ_UpTime, False)
                                        If columnS1 IsNot Nothing Then
                                            If dkjqVoid IsNot Nothing Then
                                                InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(columnS1), dkjqVoid)
                                            End If
                                            m_NewElemIds.Add(columnS1.IntegerValue)
                                            '标注
                                            Dim floorLevel As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, Wll)
                                            Dim strGjdy As String = myc.Id.ToString() & "_" & ruleindex.ToString() & "_" & myc.Id.ToString()
                                            If Not gjDy.Contains(strGjdy) Then
                                                gjDy.Add(strGjdy)
                                            End If
                                        End If
                                    Else
                                        If querry IsNot Nothing AndAlso querry.Count > 0 Then
                                            For Each ee In querry
                                                If Not m_NewElemIds.Contains(ee.Id.IntegerValue) Then
                                                    abcd.FailReason = "重复布置构造柱"
                                                    abcd.ProcessingMode = "门窗洞侧已布置柱，不再布置新构造柱，请核查调整模型后重新布置。"
                                                    abcd.FunctionName = "布置构造柱"
                                                    abcd.ElemID = wall.Id.ToString
                                                    crs.Add(abcd)
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            Dim column1 As ElementId = GeometryClass.NewColumn(m_activeDoc, myc, p3, angle, Wll, Wuu, Wll_height, GZZ_UpTime, False)
                                            If column1 IsNot Nothing Then
                                                If dkjqVoid IsNot Nothing Then
                                                    InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(column1), dkjqVoid)
                                                End If
                                                m_NewElemIds.Add(column1.IntegerValue)

                                                '标注 
                                                Dim floorLeve As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, Wll)
                                                Dim strGjdy As String = myc.Id.ToString() & "_" & ruleindex.ToString() & "_" & myc.Id.ToString()
                                                If Not gjDy.Contains(strGjdy) Then gjDy.Add(strGjdy)
                                            End If
                                        End If
                                    End If
                                End If

                                ''第2个点
                                If p4 IsNot Nothing Then
                                    '判断这个点的位置处已经有柱
                                    Dim checkucc1 = checkColumnByPoint(Mlle, Mlhe, p4, Wll, Wuu, Wll_height, Wuu_height)
                                    ' The second gap column repeats the full search for its own
                                    ' point, including its own void lookup, rather than reusing
                                    ' the first column's void.
                                    Dim csopc As New BoundingBoxIntersectsFilter(New Outline(
                                                                                 New XYZ(checkucc1.Min.X - 0.03, checkucc1.Min.Y - 0.03, checkucc1.Min.Z),
                                                                                 New XYZ(checkucc1.Max.X + 0.03, checkucc1.Max.Y + 0.03, checkucc1.Max.Z)))
                                    Dim csopc1 = New BoundingBoxIntersectsFilter(New Outline(
                                                                                 New XYZ(checkucc1.Min.X + Mlle * 0.2, checkucc1.Min.Y + Mlhe * 0.2, checkucc1.Min.Z),
                                                                                 New XYZ(checkucc1.Max.X - Mlle * 0.2, checkucc1.Max.Y - Mlhe * 0.2, checkucc1.Max.Z)))
                                    Dim fec = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_StructuralColumns).WherePasses(csopc1)
                                    Dim querry = fec.ToElements()
                                    Dim dkjqVoid As FamilyInstance = Nothing
                                    If bMyc Then
                                        Dim fecDkjq = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_Windows).WherePasses(csopc)
                                        Dim fecDkjq1 = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_Doors).WherePasses(csopc)
                                        Dim lstDkjqVoid = fecDkjq.ToElements().ToList()
                                        lstDkjqVoid.AddRange(fecDkjq1.ToElements())
                                        For Each el1 In lstDkjqVoid
                                            Dim fi1 As FamilyInstance = el1
                                            If Not fi1.Host.Id.ToString() = wall.Id.ToString() Then
                                                Continue For
                                            End If
                                            If m_dkjq IsNot Nothing Then
                                                Dim w1, h1 As Double
                                                GeometryClass.GetOpeningData(fi1, w1, h1)
                                                Dim v1 = CType(el1.Location, LocationPoint).Point
                                                dkjqVoid = m_activeDoc.Create.NewFamilyInstance(v1, m_dkjq, wall, m_activeDoc.GetElement(el1.LevelId), [Structure].StructuralType.NonStructural)
                                                RevitVersionClass.GetElemParameter(dkjqVoid, "空心宽度").Set(w1)
                                                RevitVersionClass.GetElemParameter(dkjqVoid, "空心高度").Set(h1)
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' The top value for the second point starts again from
                                    ' Wuu_height, so it is independent of the first point's
                                    ' adjustment.
                                    Dim GZZ_UpTime As Double = Wuu_height
                                    getColumnUpset(checkucc1, Wll, Wuu, Wll_height, GZZ_UpTime)
                                    If bCover Then
                                        For Each er In querry
                                            If Not m_DelElemIds.Contains(er.Id.IntegerValue) Then
                                                m_DelElemIds.Add(er.Id.IntegerValue)
                                            End If
                                        Next
                                        Dim column2 As ElementId = GeometryClass.NewColumn(m_activeDoc, myc, p4, angle, Wll, Wuu, Wll_height, GZZ_UpTime, False)
                                        If column2 IsNot Nothing Then
                                            If dkjqVoid IsNot Nothing Then
                                                InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(column2), dkjqVoid)
                                            End If
                                            m_NewElemIds.Add(column2.IntegerValue)
                                            '标注
                                            Dim floorLevel2 As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, Wll)
                                            Dim strGjdy2 As String = myc.Id.ToString() & "_" & ruleindex.ToString() & "_" & myc.Id.ToString()
                                            If Not gjDy.Contains(strGjdy2) Then gjDy.Add(strGjdy2)
                                        End If
                                    Else
                                        If querry IsNot Nothing AndAlso querry.Count > 0 Then
                                            For Each ee In querry
                                                If Not m_NewElemIds.Contains(ee.Id.IntegerValue) Then
                                                    abcd.FailReason = "重复布置构造柱"
                                                    abcd.ProcessingMode = "门窗洞侧已布置柱，不再布置新构造柱，请核查调整模型后重新布置。"
                                                    abcd.FunctionName = "布置构造柱"
                                                    abcd.ElemID = wall.Id.ToString
                                                    crs.Add(abcd)
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            Dim column1 As ElementId = GeometryClass.NewColumn(m_activeDoc, myc, p4, angle, Wll, Wuu, Wll_height, GZZ_UpTime, False)
                                            If column1 IsNot Nothing Then
                                                If dkjqVoid IsNot Nothing Then
                                                    InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(column1), dkjqVoid)
                                                End If
                                                m_NewElemIds.Add(column1.IntegerValue)

                                                '标注 
                                                Dim floorLeve As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, Wll)
                                                Dim strGjdy As String = myc.Id.ToString() & "_" & ruleindex.ToString() & "_" & myc.Id.ToString()
                                                If Not gjDy.Contains(strGjdy) Then gjDy.Add(strGjdy)
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' abcd is made fresh for every pair, so each rejected gap writes
                                ' its own entry.
                                abcd.FailReason = "窗间间距不满足条件"
                                abcd.FunctionName = "布置构造柱"
                                abcd.ProcessingMode = "窗间间距大于等于/大于xm，不满足设置条件，请核实窗间间距和设置条件后重新布置。"
                                abcd.ElemID = wall.Id.ToString
                                crs.Add(abcd)
                            End If
                        Next
                    End If
                End If

                '6墙长
                If from.CheckBox5.Checked = True Then
                    ' Option 6: columns spaced along solid stretches of a long wall, skipping the
                    ' openings.
                    Dim cuu1 As Curve = GeometryGraphy.GetLocationCurve(wall)
                    ' The whole wall must be longer than tmpLqk before any stretch is considered.
                    ' A shorter wall writes the net-length failure instead.
                    If GeometryGraphy.GetLocationCurve(wall).Length > tmpLqk Then
                        If bAb3ds = False Then
                            ' Uses the abcds list, filled with the True flag, which option 12
                            ' shares; ab3ds is not used here.
                            GetWallOpeningCurve(wall, curve, abcds, True)
                            bAb3ds = True
                        End If
                        ' One result object serves every stretch of this wall, so at most one
                        ' failure is reported for the option however many stretches fail.
                        Dim abcd = New CheckResult
                        ''无窗
                        If abcds Is Nothing OrElse abcds.Count = 0 Then
                            NewColumnForLine(GeometryGraphy.GetLocationCurve(wall), tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcd)
                            ''单窗户
                        ElseIf abcds.Count = 1 Then
                            ' One opening splits the wall into two stretches: wall start to
                            ' opening start, and opening end to wall end, both taken in plan.
                            Dim p1 As New XYZ(cuu1.GetEndPoint(0).X, cuu1.GetEndPoint(0).Y, 0)
                            Dim p2 As New XYZ(abcds(0).GetEndPoint(0).X, abcds(0).GetEndPoint(0).Y, 0)
                            ' Stretches shorter than Precision2 are skipped, which covers an
                            ' opening that starts exactly at the wall end.
                            If p1.DistanceTo(p2) > ComponentFunctionLib.GeometryMath.Precision2 Then
                                Dim line1 = GeometryClass.CreateLine(p1, p2)
                                ' Each stretch must itself be longer than tmpLqk; tmpLtd2 is only
                                ' the spacing handed to NewColumnForLine.
                                If line1.Length > tmpLqk Then
                                    NewColumnForLine(line1, tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcd)
                                End If
                            End If
                            ' With a single opening, Count − 1 is 0, so this is the end of that
                            ' same opening.
                            p1 = New XYZ(abcds.Item(abcds.Count - 1).GetEndPoint(1).X, abcds.Item(abcds.Count - 1).GetEndPoint(1).Y, 0)
                            p2 = New XYZ(cuu1.GetEndPoint(1).X, cuu1.GetEndPoint(1).Y, 0)
                            If p1.DistanceTo(p2) > ComponentFunctionLib.GeometryMath.Precision2 Then
                                Dim line1 = GeometryClass.CreateLine(p1, p2)
                                If line1.Length > tmpLqk Then
                                    NewColumnForLine(line1, tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcd)
                                End If
                            End If
                        ''多窗
                        ElseIf abcds.Count >= 2 Then
                            ' Several openings: the two end stretches first, then the spaces
                            ' between neighbours in list order.
                            Dim p1 As New XYZ(cuu1.GetEndPoint(0).X, cuu1.GetEndPoint(0).Y, 0)
                            Dim p2 As New XYZ(abcds(0).GetEndPoint(0).X, abcds(0).GetEndPoint(0).Y, 0)
                            ' Each stretch has its own empty Catch, so a failure on one stretch
                            ' skips it and the others still run. The single-opening case above has
                            ' no such guard and would end the method.
                            Try
                                If p1.DistanceTo(p2) > ComponentFunctionLib.GeometryMath.Precision2 Then
                                    Dim line1 = GeometryClass.CreateLine(p1, p2)
                                    If line1.Length > tmpLqk Then
                                        NewColumnForLine(line1, tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcd)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            p1 = New XYZ(abcds.Item(abcds.Count - 1).GetEndPoint(1).X, abcds.Item(abcds.Count - 1).GetEndPoint(1).Y, 0)
                            p2 = New XYZ(cuu1.GetEndPoint(1).X, cuu1.GetEndPoint(1).Y, 0)
                            Try
                                If p1.DistanceTo(p2) > ComponentFunctionLib.GeometryMath.Precision2 Then
                                    Dim line1 = GeometryClass.CreateLine(p1, p2)
                                    If line1.Length > tmpLqk Then
                                        NewColumnForLine(line1, tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcd)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            ' Interior stretches run from the end of each opening to the start of
                            ' the next, with the same length and Precision2 tests.
                            For xd = 0 To abcds.Count - 2
                                p1 = New XYZ(abcds(xd + 0).GetEndPoint(1).X, abcds(xd + 0).GetEndPoint(1).Y, 0)
                                p2 = New XYZ(abcds(xd + 1).GetEndPoint(0).X, abcds(xd + 1).GetEndPoint(0).Y, 0)
                                Try
                                    If p1.DistanceTo(p2) > ComponentFunctionLib.GeometryMath.Precision2 Then
                                        Dim line1 = GeometryClass.CreateLine(p1, p2)
                                        If line1.Length > tmpLqk Then
                                            NewColumnForLine(line1, tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcd)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                        End If
                        ' Reported once per wall, after every stretch has run, and only outside
                        ' cover mode.
                        If abcd.FailReason <> Nothing AndAlso abcd.FailReason <> "" AndAlso bCover = False Then
                            abcd.FunctionName = "布置构造柱"
                            abcd.ProcessingMode = "生成位置已布置构造柱，不再布置新构造柱，请核查模型进行调整后重新布置。"
                            abcd.ElemID = wall.Id.ToString()
                            crs.Add(abcd)
                        End If
                    Else
                        ' The wall as a whole is not longer than tmpLqk.
                        Dim abcdNtj As New CheckResult
                        abcdNtj.FailReason = "墙净长不满足条件"
                        abcdNtj.FunctionName = "布置构造柱"
                        abcdNtj.ProcessingMode = "墙净长小于等于或小于xm，不满足设置条件，请核实设置条件后重新布置；说明：墙净长是按柱和窗之间的净长计算。"
                        abcdNtj.ElemID = wall.Id.ToString()
                        crs.Add(abcdNtj)
                    End If
                End If

                '12墙顶
                If from.CheckBox7.Checked = True Then
                    ' Option 12: columns along stretches longer than twice the height of the
                    ' wall's floor level.
                    Dim lvlg = RevitElemParamClass.GetElemFloorLevel(m_activeDoc, wall)
                    Dim lvlgHight As Double = RevitFloorClass.GetFloorLevelHeight(m_activeDoc, lvlg)
                    ' Example: a floor height of 3.0 m (9.8425 ft) gives 19.685 ft. That value is
                    ' both the length each stretch must exceed and the spacing handed to
                    ' NewColumnForLine.
                    Dim lvlgHight1 As Double = lvlgHight * 2
                    If from.ComboBox8.Text = ">=" Then
                        lvlgHight1 = lvlgHight1 - 0.0001
                    End If
                    Dim abcdNtj As New CheckResult
                    ' The whole wall must exceed the doubled height first; otherwise the
                    ' net-length failure is written.
                    If GeometryGraphy.GetLocationCurve(wall).Length > lvlgHight1 Then
                        If bAb3ds = False Then
                            GetWallOpeningCurve(wall, curve, abcds, True)
                            bAb3ds = True
                        End If
                        If GeometryGraphy.GetLocationCurve(wall).GetType().Name = "Line" Then
                            Dim lin1 As Curve = GeometryGraphy.GetLocationCurve(wall)
                            Dim vec = CType(lin1, Line).Direction
                            Dim angle As Double = m_XAxis.AngleTo(vec)
                            If wall.Orientation.Y < 0 Then
                                angle = -angle
                            End If
                            ' Stretches are cut from abcds exactly as in option 6, with the
                            ' doubled height in place of both tmpLqk and tmpLtd2.
                            If abcds Is Nothing OrElse abcds.Count = 0 Then
                                NewColumnForLine(GeometryGraphy.GetLocationCurve(wall), lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcdNtj)
                            ElseIf abcds.Count = 1 Then
                                Dim p1 As New XYZ(lin1.GetEndPoint(0).X, lin1.GetEndPoint(0).Y, 0)
                                Dim p2 As New XYZ(abcds.Item(0).GetEndPoint(0).X, abcds.Item(0).GetEndPoint(0).Y, 0)
                                If p1.DistanceTo(p2) > ComponentFunctionLib.GeometryMath.Precision2 Then
                                    Dim line1 = GeometryClass.CreateLine(p1, p2)
                                    If line1.Length > lvlgHight1 Then
                                        NewColumnForLine(line1, lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcdNtj)
                                    End If
                                End If
                                p1 = New XYZ(abcds.Item(abcds.Count - 1).GetEndPoint(1).X, abcds.Item(abcds.Count - 1).GetEndPoint(1).Y, 0)
                                p2 = New XYZ(lin1.GetEndPoint(1).X, lin1.GetEndPoint(1).Y, 0)
                                If p1.DistanceTo(p2) > ComponentFunctionLib.GeometryMath.Precision2 Then
                                    Dim line1 = GeometryClass.CreateLine(p1, p2)
                                    If line1.Length > lvlgHight1 Then
                                        NewColumnForLine(line1, lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcdNtj)
                                    End If
                                End If
                            ElseIf abcds.Count >= 2 Then
                                Dim p1 As New XYZ(lin1.GetEndPoint(0).X, lin1.GetEndPoint(0).Y, 0)
                                Dim p2 As New XYZ(abcds.Item(0).GetEndPoint(0).X, abcds.Item(0).GetEndPoint(0).Y, 0)
                                Try
                                    If p1.DistanceTo(p2) > ComponentFunctionLib.GeometryMath.Precision2 Then
                                        Dim line1 = GeometryClass.CreateLine(p1, p2)
                                        If line1.Length > lvlgHight1 Then
                                            NewColumnForLine(line1, lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcdNtj)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                                p1 = New XYZ(abcds.Item(abcds.Count - 1).GetEndPoint(1).X, abcds.Item(abcds.Count - 1).GetEndPoint(1).Y, 0)
                                p2 = New XYZ(lin1.GetEndPoint(1).X, lin1.GetEndPoint(1).Y, 0)
                                Try
                                    If p1.DistanceTo(p2) > ComponentFunctionLib.GeometryMath.Precision2 Then
                                        Dim line1 = GeometryClass.CreateLine(p1, p2)
                                        If line1.Length > lvlgHight1 Then
                                            NewColumnForLine(line1, lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcdNtj)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                                For xd = 0 To abcds.Count - 2
                                    p1 = New XYZ(abcds(xd + 0).GetEndPoint(1).X, abcds(xd + 0).GetEndPoint(1).Y, 0)
                                    p2 = New XYZ(abcds.Item(xd + 1).GetEndPoint(0).X, abcds(xd + 1).GetEndPoint(0).Y, 0)
                                    Try
                                        If p1.DistanceTo(p2) > ComponentFunctionLib.GeometryMath.Precision2 Then
                                            Dim line1 = GeometryClass.CreateLine(p1, p2)
                                            If line1.Length > lvlgHight1 Then
                                                NewColumnForLine(line1, lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds, abcdNtj)
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Next
                            End If
                            ' abcdNtj is shared by all stretches of this option and reported once,
                            ' outside cover mode only.
                            If abcdNtj.FailReason <> Nothing AndAlso abcdNtj.FailReason <> "" AndAlso bCover = False Then
                                abcdNtj.FunctionName = "布置构造柱"
                                abcdNtj.ProcessingMode = "生成位置已布置柱，不再布置新构造柱，请核查模型进行调整后重新布置。"
                                abcdNtj.ElemID = wall.Id.ToString()
                                crs.Add(abcdNtj)
                            End If
                        End If
                    Else
                        ' Reached when the wall is not longer than twice the floor height.
                        abcdNtj.FunctionName = "布置构造柱"
                        abcdNtj.ElemID = wall.Id.ToString
                        abcdNtj.ProcessingMode = "墙净长小于等于/小于两倍层高，不满足设置条件，请核实设置条件后重新布置。"
                        abcdNtj.FailReason = "墙净长不满足条件"
                        crs.Add(abcdNtj)
                    End If
                End If

            ElseIf GeometryGraphy.GetLocationCurve(wall).GetType().Name = "Arc" Then
                ' Arc walls compute positions from angles on the circle. No option here writes a
                ' failure to crs, and only the opening-side and gap options check for nothing.
                Dim arc1 As Arc = TryCast(GeometryGraphy.GetLocationCurve(wall), Arc)
                ' The Z of XDirection × YDirection is +1 for an arc running counterclockwise in
                ' plan and −1 for clockwise. It flips the sine term in the point formulas below.
                Dim NWpp As Double = arc1.XDirection.CrossProduct(arc1.YDirection).Z
                Dim basisVector1 As New XYZ(1.0, 0.0, 0.0)
                ' The angle from global X to the arc's XDirection. AngleTo gives only 0..π.
                Dim dstartAngle = basisVector1.AngleTo(arc1.XDirection)
                ' When X × XDirection points away from the arc normal, the angle is replaced by 2π
                ' minus itself. That measures it in the arc's own turning sense.
                If basisVector1.CrossProduct(arc1.XDirection).AngleTo(arc1.XDirection.CrossProduct(arc1.YDirection)) > 0.1 Then
                    dstartAngle = 6.283185307179586 - dstartAngle
                End If
                '7洞口
                If from.CheckBox2.Checked = True Then
                    ' On arc walls ab3ds is filled with the True flag, and the loops below cast
                    ' each entry to Arc.
                    If bwdTmp = False Then
                        GetWallOpeningCurve(wall, curve, ab3ds, True)
                        bwdTmp = True
                    End If
                    If ab3ds IsNot Nothing AndAlso ab3ds.Count <> 0 Then
                        For Each temp As Arc In ab3ds
                            ' Arc length is compared with the same bound as on straight walls;
                            ' narrower openings are skipped with no result.
                            If temp.Length > tmpDk1 Then
                                ' Half the column width as an angle, since arc length = radius ×
                                ' angle. Example: b = 0.787 ft on a 20 ft radius gives 0.0197 rad.
                                Dim oangle As Double = Mlle / temp.Radius / 2
                                ' Point at angle dstart + parameter: centre + R·(cos, NWpp·sin).
                                ' The start moves back by oangle and the end forward, placing
                                ' centres just outside the opening. Example: R 20, angle 0.4803
                                ' gives about (17.74, 9.24).
                                Dim cc1 As Double = Math.Cos(dstartAngle + temp.GetEndParameter(0) - oangle)
                                Dim s1 As Double = Math.Sin(dstartAngle + temp.GetEndParameter(0) - oangle) * NWpp
                                Dim tmpPStart1 As New XYZ(temp.Center.X + temp.Radius * cc1, temp.Center.Y + temp.Radius * s1, 0)
                                cc1 = Math.Cos(dstartAngle + temp.GetEndParameter(1) + oangle)
                                s1 = Math.Sin(dstartAngle + temp.GetEndParameter(1) + oangle) * NWpp
                                Dim tmpPStartEnd As New XYZ(temp.Center.X + temp.Radius * cc1, temp.Center.Y + temp.Radius * s1, 0)
                                ' Columns on arcs face along the radius: the rotation is the
                                ' signed plan angle of the vector from the centre to the column
                                ' point.
                                Dim v1 As XYZ = tmpPStart1 - temp.Center
                                Dim angle As Double = m_XAxis.AngleTo(v1)
                                If v1.Y < 0 Then
                                    angle = -angle
                                End If
                                Dim v2 As XYZ = tmpPStartEnd - temp.Center
                                Dim angle2 As Double = m_XAxis.AngleTo(v2)
                                If v2.Y < 0 Then
                                    angle2 = -angle2
                                End If
                                '判断这个点的位置处已经有柱
                                Dim columnS1 = GeometryClass.NewColumn(m_activeDoc, myc, tmpPStart1, angle, Wll, Wuu, Wll_height, Wuu_height, True)
                                Dim columnS2 = GeometryClass.NewColumn(m_activeDoc, myc, tmpPStartEnd, angle2, Wll, Wuu, Wll_height, Wuu_height, True)
                                '标注
                                If columnS1 IsNot Nothing Then
                                    m_NewElemIds.Add(columnS1.IntegerValue)
                                End If
                                If columnS2 IsNot Nothing Then
                                    m_NewElemIds.Add(columnS2.IntegerValue)
                                End If
                            End If

                        Next
                    End If
                End If

                '9窗间
                If from.CheckBox3.Checked = True Then
                    If bwdTmp = False Then
                        GetWallOpeningCurve(wall, curve, ab3ds, True)
                        bwdTmp = True
                    End If
                    If ab3ds IsNot Nothing AndAlso ab3ds.Count <> 0 Then
                        Dim lin1Z As Double = 0
                        For Each opArc As Arc In ab3ds
                            lin1Z = Math.Abs(opArc.GetEndPoint(0).Z - (Wll.Elevation + Wll_height))
                            ' Same 0.9 ft and width tests as on straight walls. Openings that fail
                            ' are skipped without a result.
                            If lin1Z > 0.9 AndAlso opArc.Length > tmpDk2 Then
                                ' No result object is passed on the arc path, so nothing
                                ' NewColumnForLine rejects reaches crs, and the duplicate report
                                ' of the straight-wall branch does not occur here.
                                NewColumnForLine(opArc, tmpGjz, ruleindex, gjDy, myc, Wll, Wll, Wll_height, Wll_height + lin1Z, ab3ds)
                            End If
                        Next
                    End If
                End If
                '8窗间间距
                If from.CheckBox4.Checked = True Then
                    If bwdTmp = False Then
                        GetWallOpeningCurve(wall, curve, ab3ds, True)
                        bwdTmp = True
                    End If
                    If ab3ds IsNot Nothing AndAlso ab3ds.Count >= 2 Then
                        For xx = 0 To ab3ds.Count - 2
                            Dim lx1 As Arc = TryCast(ab3ds(xx), Arc)

                            Dim p01, p02 As Double
                            ' The gap runs from the end parameter of one opening to the start
                            ' parameter of the next.
                            p01 = ab3ds(xx + 0).GetEndParameter(1)
                            p02 = ab3ds(xx + 1).GetEndParameter(0)
                            ' The two bounds are made increasing across the parameter seam.
                            ' Example: p01 = 6.1 and p02 = 0.2 makes p01 = −0.183, a 0.383 rad
                            ' gap; a p02 more than 2π ahead is pulled back instead.
                            If p02 > p01 AndAlso p02 - p01 > 2 * Math.PI Then
                                p02 -= 2 * Math.PI
                            ElseIf p01 > p02 Then
                                p01 -= 2 * Math.PI
                            End If
                            ' The gap is rebuilt as an arc on the wall's own circle and axes so
                            ' its length can be tested against tmpLtd1 with the ComboBox3 rule.
                            Dim lxgp0 = Arc.Create(arc1.Center, arc1.Radius, p01, p02, arc1.XDirection, arc1.YDirection)
                            Dim gpy = lxgp0.Length
                            Dim bbmb As Boolean = False
                            If from.ComboBox3.Text = ">" Then
                                bbmb = gpy > tmpLtd1
                            Else
                                bbmb = gpy < tmpLtd1
                            End If
                            If bbmb Then
                                '判断这个点的位置处已经有柱
                                '第1个点

                                Dim oangle As Double = Mlle / lxgp0.Radius / 2
                                ' Here the start moves forward and the end back by oangle, putting
                                ' both columns inside the gap, each flush against an opening.
                                Dim cc1 As Double = Math.Cos(dstartAngle + lxgp0.GetEndParameter(0) + oangle)
                                Dim s1 As Double = Math.Sin(dstartAngle + lxgp0.GetEndParameter(0) + oangle) * NWpp
                                Dim tmpPStart1 As New XYZ(lxgp0.Center.X + lxgp0.Radius * cc1, lxgp0.Center.Y + lxgp0.Radius * s1, 0)
                                cc1 = Math.Cos(dstartAngle + lxgp0.GetEndParameter(1) - oangle)
                                s1 = Math.Sin(dstartAngle + lxgp0.GetEndParameter(1) - oangle) * NWpp
                                Dim tmpPStartEnd As New XYZ(lxgp0.Center.X + lxgp0.Radius * cc1, lxgp0.Center.Y + lxgp0.Radius * s1, 0)
                                ' Radial vectors are taken from the first opening's centre, which
                                ' lies on the wall's circle.
                                Dim v1 As XYZ = tmpPStart1 - lx1.Center
                                Dim v2 As XYZ = tmpPStartEnd - lx1.Center
                                Dim angle As Double = m_XAxis.AngleTo(v1)
                                If v1.Y < 0 Then
                                    angle = -angle
                                End If

                                ''第2个点
                                Dim angle2 As Double = m_XAxis.AngleTo(v2)
                                If v2.Y < 0 Then
                                    angle2 = -angle2
                                End If
                                ' Placed directly with no duplicate search, as for arc opening
                                ' sides; gap pairs that are not selected are skipped without a
                                ' result.
                                Dim columnS1 = GeometryClass.NewColumn(m_activeDoc, myc, tmpPStart1, angle, Wll, Wuu, Wll_height, Wuu_height, True)
                                Dim columnS2 = GeometryClass.NewColumn(m_activeDoc, myc, tmpPStartEnd, angle2, Wll, Wuu, Wll_height, Wuu_height, True)
                                If columnS1 IsNot Nothing Then
                                    m_NewElemIds.Add(columnS1.IntegerValue)
                                End If
                                If columnS2 IsNot Nothing Then
                                    m_NewElemIds.Add(columnS2.IntegerValue)
                                End If

                            End If
                        Next
                    End If
                End If

                '6墙长
                If from.CheckBox5.Checked = True Then
                    ' On arcs the whole-wall bound is tmpLtd2, not tmpLqk, and the same value is
                    ' the spacing for every stretch.
                    If GeometryGraphy.GetLocationCurve(wall).Length > tmpLtd2 Then
                        If bAb3ds = False Then
                            GetWallOpeningCurve(wall, curve, abcds, True)
                            bAb3ds = True
                        End If
                        If abcds Is Nothing OrElse abcds.Count = 0 Then
                            NewColumnForLine(GeometryGraphy.GetLocationCurve(wall), tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                        ElseIf abcds.Count = 1 Then
                            Dim arc2 As Arc
                            ' Before the single opening: from the wall's start parameter to the
                            ' opening's start, with the same seam handling as the gaps.
                            Dim p01 As Double = arc1.GetEndParameter(0)
                            Dim p02 As Double = abcds(0).GetEndParameter(0)
                            If p02 > p01 AndAlso p02 - p01 > 2 * Math.PI Then
                                p02 -= 2 * Math.PI
                            ElseIf p01 > p02 Then
                                p01 -= 2 * Math.PI
                            End If
                            arc2 = Arc.Create(arc1.Center, arc1.Radius, p01, p02, arc1.XDirection, arc1.YDirection)
                            If arc2.Length > tmpLtd2 Then
                                NewColumnForLine(arc2, tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                            End If
                            ' After the single opening: from its end parameter to the wall's end
                            ' parameter.
                            p01 = abcds(0).GetEndParameter(1)
                            p02 = arc1.GetEndParameter(1)
                            If p02 > p01 AndAlso p02 - p01 > 2 * Math.PI Then
                                p02 -= 2 * Math.PI
                            ElseIf p01 > p02 Then
                                p01 -= 2 * Math.PI
                            End If
                            arc2 = Arc.Create(arc1.Center, arc1.Radius, p01, p02, arc1.XDirection, arc1.YDirection)
                            If arc2.Length > tmpLtd2 Then
                                NewColumnForLine(arc2, tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                            End If
                        ElseIf abcds.Count >= 2 Then
                            Dim arc2 As Arc
                            Dim p01, p02 As Double
                            ' The wall's start parameter is kept as the reference for the interior
                            ' stretches below.
                            Dim pstart As Double = arc1.GetEndParameter(0)
                            p01 = pstart
                            p02 = abcds(0).GetEndParameter(0)
                            If p02 > p01 AndAlso p02 - p01 > 2 * Math.PI Then
                                p02 -= 2 * Math.PI
                            ElseIf p01 > p02 Then
                                p01 -= 2 * Math.PI
                            End If
                            arc2 = Arc.Create(arc1.Center, arc1.Radius, p01, p02, arc1.XDirection, arc1.YDirection)
                            If arc2.Length > tmpLtd2 Then
                                NewColumnForLine(arc2, tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                            End If
                            p01 = abcds(abcds.Count - 1).GetEndParameter(1)
                            p02 = arc1.GetEndParameter(1)
                            If p02 > p01 AndAlso p02 - p01 > 2 * Math.PI Then
                                p02 -= 2 * Math.PI
                            ElseIf p01 > p02 Then
                                p01 -= 2 * Math.PI
                            End If
                            arc2 = Arc.Create(arc1.Center, arc1.Radius, p01, p02, arc1.XDirection, arc1.YDirection)
                            If arc2.Length > tmpLtd2 Then
                                NewColumnForLine(arc2, tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                            End If
                            ' Interior stretches use a different seam rule. Any parameter below
                            ' the wall start gets 2π added, so every bound is measured forward
                            ' from where the wall begins.
                            For xd = 0 To abcds.Count - 2
                                Dim arcd As Arc = TryCast(abcds(xd + 0), Arc)
                                Dim arcd1 As Arc = TryCast(abcds(xd + 1), Arc)
                                p01 = arcd.GetEndParameter(1)
                                If p01 < pstart Then
                                    p01 += 2 * Math.PI
                                End If
                                p02 = arcd1.GetEndParameter(0)
                                If p02 < pstart Then
                                    p02 += 2 * Math.PI
                                End If
                                arc2 = Arc.Create(arc1.Center, arc1.Radius, p01, p02, arc1.XDirection, arc1.YDirection)
                                If arc2.Length > tmpLtd2 Then
                                    NewColumnForLine(arc2, tmpLtd2, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                                End If
                            Next
                        End If
                    End If
                End If

                '12墙顶
                If from.CheckBox7.Checked = True Then
                    ' The doubled floor height is computed exactly as on straight walls.
                    Dim lvlg = RevitElemParamClass.GetElemFloorLevel(m_activeDoc, wall)
                    Dim lvlgHight As Double = RevitFloorClass.GetFloorLevelHeight(m_activeDoc, lvlg)
                    Dim lvlgHight1 As Double = lvlgHight * 2
                    If from.ComboBox8.Text = ">=" Then
                        lvlgHight1 = lvlgHight1 - 0.0001
                    End If

                    If basisVector1.CrossProduct(arc1.XDirection).AngleTo(arc1.XDirection.CrossProduct(arc1.YDirection)) > 0.1 Then
                        dstartAngle = 6.283185307179586 - dstartAngle
                    End If

                    ' Stretches are built as in arc option 6, with the doubled height as both
                    ' bound and spacing.
                    If GeometryGraphy.GetLocationCurve(wall).Length > lvlgHight1 Then
                        If bAb3ds = False Then
                            GetWallOpeningCurve(wall, curve, abcds, True)
                            bAb3ds = True
                        End If
                        If abcds Is Nothing OrElse abcds.Count = 0 Then
                            NewColumnForLine(GeometryGraphy.GetLocationCurve(wall), lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                        ElseIf abcds.Count = 1 Then
                            Dim arc2 As Arc
                            Dim p01 As Double = arc1.GetEndParameter(0)
                            Dim p02 As Double = abcds(0).GetEndParameter(0)
                            If p02 > p01 AndAlso p02 - p01 > 2 * Math.PI Then
                                p02 -= 2 * Math.PI
                            ElseIf p01 > p02 Then
                                p01 -= 2 * Math.PI
                            End If
                            arc2 = Arc.Create(arc1.Center, arc1.Radius, p01, p02, arc1.XDirection, arc1.YDirection)
                            If arc2.Length > lvlgHight1 Then
                                NewColumnForLine(arc2, lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                            End If
                            p01 = abcds(0).GetEndParameter(1)
                            p02 = arc1.GetEndParameter(1)
                            If p02 > p01 AndAlso p02 - p01 > 2 * Math.PI Then
                                p02 -= 2 * Math.PI
                            ElseIf p01 > p02 Then
                                p01 -= 2 * Math.PI
                            End If
                            arc2 = Arc.Create(arc1.Center, arc1.Radius, p01, p02, arc1.XDirection, arc1.YDirection)
                            If arc2.Length > lvlgHight1 Then
                                NewColumnForLine(arc2, lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                            End If
                        ElseIf abcds.Count >= 2 Then
                            Dim arc2 As Arc
                            Dim p01 As Double = arc1.GetEndParameter(0)
                            Dim p02 As Double = abcds(0).GetEndParameter(0)
                            If p02 > p01 AndAlso p02 - p01 > 2 * Math.PI Then
                                p02 -= 2 * Math.PI
                            ElseIf p01 > p02 Then
                                p01 -= 2 * Math.PI
                            End If
                            arc2 = Arc.Create(arc1.Center, arc1.Radius, p01, p02, arc1.XDirection, arc1.YDirection)
                            If arc2.Length > lvlgHight1 Then
                                NewColumnForLine(arc2, lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                            End If
                            p01 = abcds(abcds.Count - 1).GetEndParameter(1)
                            p02 = arc1.GetEndParameter(1)
                            If p02 > p01 AndAlso p02 - p01 > 2 * Math.PI Then
                                p02 -= 2 * Math.PI
                            ElseIf p01 > p02 Then
                                p01 -= 2 * Math.PI
                            End If
                            arc2 = Arc.Create(arc1.Center, arc1.Radius, p01, p02, arc1.XDirection, arc1.YDirection)
                            If arc2.Length > lvlgHight1 Then
                                NewColumnForLine(arc2, lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                            End If
                            For xd = 0 To abcds.Count - 2
                                Dim arc3 = TryCast(abcds(xd + 0), Arc)
                                Dim arc4 = TryCast(abcds(xd + 1), Arc)
                                ' Interior stretches are created straight from the neighbouring
                                ' openings' end and start parameters, with no seam adjustment.
                                arc2 = Arc.Create(arc1.Center, arc1.Radius, arc3.GetEndParameter(1), arc4.GetEndParameter(0), arc1.XDirection, arc1.YDirection)
                                If arc2.Length > lvlgHight1 Then
                                    NewColumnForLine(arc2, lvlgHight1, ruleindex, gjDy, myc, Wll, Wuu, Wll_height, Wuu_height, abcds)
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception from the block ends the method with False. Columns, voids and list
            ' entries made before it stay in place.
            Return False
        End Try
        ' True means the run reached the end, not that every column was placed; rejected
        ' placements are reported only through crs.
        Return True
    End Function

#End Region

End Class
