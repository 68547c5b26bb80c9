' Runs a configurable set of model checks on chosen levels of a Revit document and keeps the
' results as InspectR findings in the shared irs list. Init fills the level list and restores
' saved options and earlier findings from dataSaveStorage. Button3_Click saves the options and
' sorts each selected level's elements into AllElemCol by index 0 to 11. It then calls the check
' routines, most of which read that map and append findings to irs. Options and findings go back
' to dataSaveStorage inside transactions, and the dialog returns OK only when findings exist.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports ComponentFunctionLib
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports RevitLibIxreVik

''' <summary>
''' The caller has to assign dataSaveStorage before calling Init and before the form loads. Init,
''' GetSel, GetIrs and the Load handler all read through it, and a Nothing reference there throws.
''' </summary>
Public Class InspectDocumentExFrm

    ''' <summary>
    ''' Document under check; every transaction, collector and GetElement call in this form runs
    ''' against it.
    ''' </summary>
    Dim doc As Document
    ''' <summary>
    ''' Used only to reach the Application object passed to GetAppointLineArc inside GetMCDSolid.
    ''' </summary>
    Dim m_app As UIApplication
    ''' <summary>
    ''' Levels in the order returned by RevitFloorClass.GetFloorLevels, which is also the FloorList
    ''' row order; Button3_Click maps checked rows back to these levels by their label text.
    ''' </summary>
    Dim m_levels As List(Of Level)

    ''' <summary>
    ''' Levels chosen for the current run; rebuilt at the start of every Button3_Click from either
    ''' the active view's level or the checked FloorList rows.
    ''' </summary>
    Public m_SelectLevels As List(Of Level) = New List(Of Level)
    ''' <summary>
    ''' Integer ids of m_SelectLevels in the same order; the per-level checks turn each id into the
    ''' string key they use to read AllElemCol.
    ''' </summary>
    Public m_SelectLevelInts As List(Of Integer) = New List(Of Integer)
    ''' <summary>
    ''' Per-run element map. The outer key is a selected level's integer id as text, and the inner
    ''' key is the index 0 to 11 passed to GetElementClass.GetElementIdListByBox. Every index gets
    ''' an entry, empty when nothing matched, so some checks read col.Item(8) or col.Item(9) without
    ''' ContainsKey.
    ''' </summary>
    Public AllElemCol As Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId))) = New Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId)))
    ''' <summary>
    ''' allCount is the number of check names in the enabled lists; each check that starts raises
    ''' nowCount by one and shows nowCount / allCount * 100 as progress.
    ''' </summary>
    Public allCount As Integer = 0
    ''' <summary>
    ''' Reset to zero before the checks so progress restarts for every run.
    ''' </summary>
    Public nowCount As Integer = 0

    ''' <summary>
    ''' Gates the join step in Button3_Click together with isJion; it starts False.
    ''' </summary>
    Public m_IsJoin As Boolean = False
    ''' <summary>
    ''' Mirrors CheckBox1 during a run and, together with isJion, gates the unjoin pass over all
    ''' non-type elements.
    ''' </summary>
    Public m_IsUnJoin As Boolean = False

    ''' <summary>
    ''' Findings shared by every instance of the form. Button3_Click clears it before a run, and
    ''' GetIrs loads stored findings only while it is empty.
    ''' </summary>
    Public Shared irs As List(Of InspectR) = New List(Of InspectR)

    ''' <summary>
    ''' Must run before the form is shown. It picks the level mode, fills FloorList with every level
    ''' ticked, then restores saved options and findings. When the active view has a generating
    ''' level, the single-level mode stays available and the list is disabled; otherwise the
    ''' multi-level mode is forced.
    ''' </summary>
    Public Sub Init(doc As Document, app As UIApplication)
        Me.doc = doc
        m_app = app
        If doc.ActiveView.GenLevel IsNot Nothing Then
            FloorList.Enabled = False
            ' A Nothing result means no floor plan exists for this level; the user is warned but
            ' initialisation continues.
            Dim curFloor = RevitLibIxreVik.RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
            If curFloor Is Nothing Then
                MsgBox("此楼层无平面视图！请重新确认！", vbOKOnly, "提示")
            End If
        Else
            ' Without a generating level there is no current level to check, so only the
            ' multi-level option remains.
            RadioButton1.Enabled = False
            RadioButton2.Checked = True
        End If

        m_levels = RevitFloorClass.GetFloorLevels(doc)
        For Each level In m_levels
            ' Label is the level name plus its elevation converted from feet to metres with three
            ' decimals; for example 9.84252 ft is 3000 mm and shows as "L1:3.000m". Button3_Click
            ' rebuilds this exact text to find checked rows, so both formats must stay identical.
            FloorList.Items.Add(level.Name & ":" & Format(level.Elevation * 304.8 / 1000, "#0.000") & "m", True)
        Next

        ' GetSel restores the three option boxes and replaces QLJC/GFJC from storage; GetIrs then
        ' reloads findings saved by an earlier run.
        GetSel()
        GetIrs()
    End Sub


    ''' <summary>
    ''' The two radio buttons switch between checking only the active view's level and checking the
    ''' levels ticked in FloorList; the list is enabled only for the latter.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            FloorList.Enabled = False
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            FloorList.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Ticks every level row; Button2 below clears them all.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        For i = 0 To FloorList.Items.Count - 1
            FloorList.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        For i = 0 To FloorList.Items.Count - 1
            FloorList.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds irs from data-storage entries whose key contains the findings prefix written by
    ''' SetIrs. Each value has the form "level,element,name,reason," with a trailing comma. For
    ''' example "311,52814,Door A,坐标漏画," splits into five parts, of which indexes 0 to 3 are used.
    ''' Empty values, which SetIrs leaves for blanked keys, are skipped.
    ''' </summary>
    Private Sub GetIrs()
        ' Findings already in memory take precedence, so storage is only read while the shared
        ' list is empty.
        If irs.Count > 0 Then Return
        Dim propDic As Dictionary(Of String, String) = dataSaveStorage.GetPropertyDic()
        For Each key In propDic.Keys
            If key.Contains("复杂建筑检查数据") AndAlso propDic(key) <> "" Then
                Dim ir As InspectR = New InspectR()
                Dim Id() As String = propDic(key).Split(",")
                ' An empty id part means the field was Nothing when saved, so the matching
                ' ElementId is left Nothing.
                If Id(0) <> "" Then
                    ir.Level = New ElementId(CInt(Id(0)))
                End If
                If Id(1) <> "" Then
                    ir.ElemId = New ElementId(CInt(Id(1)))
                End If
                ' Name and reason are taken as stored; any comma inside them would shift the later
                ' parts of the split.
                ir.ElemName = Id(2)
                ir.reason = Id(3)

                irs.Add(ir)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces every stored finding with the current irs contents inside one transaction, because
    ''' writing to data storage modifies the document. Old keys are blanked first so that a shorter
    ''' list leaves no stale entries behind. Each finding is then written under the prefix plus its
    ''' index, so the third finding goes to the prefix followed by "2".
    ''' </summary>
    Private Sub SetIrs()
        Dim ts = New Transaction(doc, "复杂建筑检查数据")
        ts.Start()
        ' The key list is copied before the blanking writes begin, and only keys containing the
        ' findings prefix are touched.
        For Each oldKey In dataSaveStorage.GetPropertyDic().Keys.ToList()
            If oldKey.Contains("复杂建筑检查数据") Then
                dataSaveStorage.SetPropertyValue(oldKey, "")
            End If
        Next
        For Each ir In irs
            ' Builds "level,element,name,reason," field by field; a Nothing field becomes an empty
            ' part so GetIrs can still read each field by its position.
            Dim comment = ""
            If ir.Level Is Nothing Then
                comment = comment & "" & ","
            Else
                comment = comment & ir.Level.IntegerValue.ToString & ","
            End If

            If ir.ElemId Is Nothing Then
                comment = comment & "" & ","
            Else
                comment = comment & ir.ElemId.IntegerValue.ToString & ","
            End If

            If ir.ElemName Is Nothing Then
                comment = comment & "" & ","
            Else
                comment = comment & ir.ElemName & ","
            End If

            If ir.reason Is Nothing Then
                comment = comment & "" & ","
            Else
                comment = comment & ir.reason & ","
            End If

            ' The key suffix is the finding's position in irs, so keys run 0, 1, 2 and so on
            ' without gaps.
            dataSaveStorage.SetPropertyValue("复杂建筑检查数据" & irs.IndexOf(ir).ToString(), comment)
        Next
        ts.Commit()
    End Sub

    ''' <summary>
    ''' Restores CheckBox1, CheckBox4 and CheckBox6 from stored "1"/"0" flags; any other value,
    ''' including a missing one, leaves the box unchecked. It also replaces the shared QLJC and GFJC
    ''' lists with the stored comma lists.
    ''' </summary>
    Private Sub GetSel()
        Dim str = dataSaveStorage.GetProperValue("checkBoxImp1")
        If str IsNot Nothing AndAlso str = "1" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If
        str = dataSaveStorage.GetProperValue("checkBoxImp4")
        If str IsNot Nothing AndAlso str = "1" Then
            CheckBox4.Checked = True
        Else
            CheckBox4.Checked = False
        End If
        str = dataSaveStorage.GetProperValue("checkBoxImp6")
        If str IsNot Nothing AndAlso str = "1" Then
            CheckBox6.Checked = True
        Else
            CheckBox6.Checked = False
        End If

        Dim fun_FLBMJC = dataSaveStorage.GetProperValue("funFLBMJC")
        ' In VB string comparison Nothing equals an empty string. A missing stored value and an
        ' empty one therefore both keep the current list unchanged.
        If (fun_FLBMJC <> Nothing) Then
            QLJC = fun_FLBMJC.Split(",").ToList()
        End If

        Dim fun_GJGFJC = dataSaveStorage.GetProperValue("funGJGFJC")
        If (fun_GJGFJC <> Nothing) Then
            GFJC = fun_GJGFJC.Split(",").ToList()
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of GetSel: writes the three checkbox flags and both check-name lists to storage
    ''' in one transaction. Lists are joined with commas and no trailing comma, so {"漏缺检查","坐垫检查"}
    ''' becomes "漏缺检查,坐垫检查". An empty list is stored as an empty string.
    ''' </summary>
    Private Sub UpdateSel()
        Dim ts = New Transaction(doc, "复杂建筑轮廓值及检查项保存")
        ts.Start()

        Dim str1 As String = ""
        If QLJC.Count > 0 Then
            For i = 0 To QLJC.Count - 1
                Dim bd = QLJC.Item(i)
                If (i = QLJC.Count - 1) Then
                    str1 = str1 & bd
                Else
                    str1 = str1 & bd & ","
                End If
            Next
        End If

        Dim str2 As String = ""
        If GFJC.Count > 0 Then
            For i = 0 To GFJC.Count - 1
                Dim bd = GFJC.Item(i)
                If (i = GFJC.Count - 1) Then
                    str2 = str2 & bd
                Else
                    str2 = str2 & bd & ","
                End If
            Next
        End If

        If CheckBox1.Checked Then
            dataSaveStorage.SetPropertyValue("checkBoxImp1", "1")
        Else
            dataSaveStorage.SetPropertyValue("checkBoxImp1", "0")
        End If

        If CheckBox4.Checked Then
            dataSaveStorage.SetPropertyValue("checkBoxImp4", "1")
        Else
            dataSaveStorage.SetPropertyValue("checkBoxImp4", "0")
        End If

        If CheckBox6.Checked Then
            dataSaveStorage.SetPropertyValue("checkBoxImp6", "1")
        Else
            dataSaveStorage.SetPropertyValue("checkBoxImp6", "0")
        End If

        dataSaveStorage.SetPropertyValue("funFLBMJC", str1)
        dataSaveStorage.SetPropertyValue("funGJGFJC", str2)

        ts.Commit()
    End Sub

    ''' <summary>
    ''' Runs one full check pass. The order is: clear the old findings and the map, save the
    ''' options, choose levels, compute progress totals, run the optional unjoin/join, then fill
    ''' AllElemCol before any check runs, since most checks read it. Findings are saved at the end
    ''' even when there are none, so a clean run also clears stored findings.
    ''' </summary>
    Public Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        irs.Clear()
        AllElemCol.Clear()

        ' Options are saved before anything else, so the stored state always matches the options
        ' this run uses.
        UpdateSel()
        m_SelectLevels.Clear()
        m_SelectLevelInts.Clear()

        ' Single-level mode takes the active view's generating level; Init leaves RadioButton1
        ' enabled only when that level exists.
        If RadioButton1.Checked Then
            m_SelectLevels.Add(doc.ActiveView.GenLevel)
            m_SelectLevelInts.Add(doc.ActiveView.GenLevel.Id.IntegerValue)
        Else
            For Each level As Level In m_levels
                ' A level is selected only if its label, name plus formatted elevation, is
                ' identical to a checked row built in Init.
                If FloorList.CheckedItems.Contains(level.Name & ":" & Format(level.Elevation * 304.8 / 1000, "#0.000") & "m") Then
                    m_SelectLevels.Add(level)
                    m_SelectLevelInts.Add(level.Id.IntegerValue)
                End If
            Next
        End If

        Dim allFloorElems As List(Of ElementId) = New List(Of ElementId)
        Dim allFloorGroup As List(Of Element) = New List(Of Element)

        ' All levels in the document, handed to the level lookup that decides which selected level
        ' an element belongs to.
        Dim levels As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Level)).ToElements().ToList()

        allCount = 0
        ' With both groups enabled and the default lists, allCount is 7 + 10 = 17, so the first
        ' check that starts shows 1 / 17 * 100, about 5.9 percent. A check whose name is missing
        ' returns before touching nowCount.
        If CheckBox4.Checked Then
            allCount = QLJC.Count + allCount
        End If

        If CheckBox6.Checked Then
            allCount = GFJC.Count + allCount
        End If

        nowCount = 0

        Dim prg = New ProgressClass
        prg.StartProgress("进度条初始化")

        If CheckBox1.Checked Then
            m_IsUnJoin = True
        Else
            m_IsUnJoin = False
        End If

        Dim inspectClass = New InspectClass()

        ' The unjoin pass covers every non-type element in the document, not only those on the
        ' selected levels.
        If m_IsUnJoin AndAlso isJion Then
            prg.SetProgress("碰撞检查", 0)
            inspectClass.UnjoinAllGeometry(doc, New FilteredElementCollector(doc).WhereElementIsNotElementType().ToList())
        End If

        ' The join pass, unlike unjoin, is limited to the selected levels.
        If m_IsJoin AndAlso isJion Then
            prg.SetProgress("组合所有打组构件", 0)
            inspectClass.JoinAllGeometry(doc, m_SelectLevels)
            inspectClass.JoinAllWall(doc, m_SelectLevels)
        End If

        ' The map is filled only when at least one check group is enabled, and every check called
        ' afterwards belongs to one of those groups.
        If CheckBox4.Checked OrElse CheckBox6.Checked Then
            prg.SetProgress("收集构件及组", 0)
            For Each selectLevel In m_SelectLevels
                Dim StoreReturn = New Dictionary(Of Integer, List(Of ElementId))

                Dim nowFloor As Element = Nothing
                Dim topFloor As Element = Nothing
                ' The vertical search range runs between the levels returned by GetLastFloorLevel
                ' and GetNextFloorLevel. Each is read through its "标高" parameter in feet and
                ' stored as whole millimetres.
                nowFloor = RevitFloorClass.GetLastFloorLevel(doc, selectLevel)
                topFloor = RevitFloorClass.GetNextFloorLevel(doc, selectLevel, CType(Nothing, List(Of Element)))
                Dim nowFloorE As Integer = RevitVersionClass.GetElemParameter(nowFloor, "标高").AsDouble * 304.8
                Dim topFloorE As Integer = RevitVersionClass.GetElemParameter(topFloor, "标高").AsDouble * 304.8

                ' The box spans nearly the whole Integer range in X and Y and reaches 2000 mm
                ' beyond both levels in Z. For example, levels at 3000 mm and 6000 mm give Z from
                ' 1000/304.8 to 8000/304.8 feet.
                Dim pt1 = New XYZ(-2147483648.0, -2147483648.0, (nowFloorE - 2000) / 304.8)
                Dim pt2 = New XYZ(2147483647.0, 2147483647.0, (topFloorE + 2000) / 304.8)
                Dim bBox = New BoundingBoxXYZ()
                bBox.Min = pt1
                bBox.Max = pt2

                ' Indexes 0 to 11 go to GetElementClass.GetElementIdListByBox, and the same
                ' numbers become the map keys that the checks below select by.
                For i = 0 To 11
                    Dim elemIdList As IList(Of ElementId) = GetElementClass.GetElementIdListByBox(i, bBox)
                    For Each elemId In elemIdList
                        Dim elem As Element = doc.GetElement(elemId)
                        '仅此楼层标高
                        Dim levelCh As Level
                        levelCh = RevitFloorClass.GetElemenetElevation(doc, elem, levels, (Nothing))
                        ' Elements with no resolved level are kept as well as those on this level.
                        ' Because the search boxes of neighbouring levels overlap, such an element
                        ' can land in the map of more than one selected level.
                        If levelCh Is Nothing OrElse levelCh.Id.IntegerValue = selectLevel.Id.IntegerValue Then
                            allFloorElems.Add(elem.Id)
                            ' Exact type comparison, so only elements whose runtime type is Group
                            ' are collected for the binding check.
                            If elem.GetType() = GetType(Group) Then
                                allFloorGroup.Add(elem)
                            End If
                            If StoreReturn.ContainsKey(i) Then
                                Dim Ids = StoreReturn.Item(CStr(i))
                                Ids.Add(elem.Id)
                            Else
                                Dim list = New List(Of ElementId)
                                list.Add(elem.Id)
                                StoreReturn.Add(CStr(i), list)
                            End If
                        End If
                    Next
                    ' Ensures an empty list for every index that matched nothing, which is what
                    ' lets later checks read a map entry directly.
                    If StoreReturn.ContainsKey(i) = False Then
                        Dim list = New List(Of ElementId)
                        StoreReturn.Add(CStr(i), list)
                    End If
                Next

                '相交盒子
                Dim list2 = RevitLibIxreVik.RevitIntersectClass.GetElementByBox(doc, bBox).ToList()
                ' Groups found by RevitIntersectClass.GetElementByBox in the same box are also
                ' collected under the same level rule; these are not placed in the indexed map.
                For Each elem In list2
                    '仅此楼层标高
                    Dim levelCh As Level
                    levelCh = RevitFloorClass.GetElemenetElevation(doc, elem, levels, (Nothing))
                    If levelCh Is Nothing OrElse levelCh.Id.IntegerValue = selectLevel.Id.IntegerValue Then
                        If elem.GetType() = GetType(Group) Then
                            allFloorGroup.Add(elem)
                        End If
                    End If
                Next

                ' Stores this level's map under its integer id as text, the key every per-level
                ' check uses to read it back.
                AllElemCol.Add(selectLevel.Id.IntegerValue.ToString(), StoreReturn)
            Next

            ' Completeness group: each check called here returns at once unless its name is in
            ' QLJC or the progress has stopped.
            If CheckBox4.Checked Then
                '漏画检查
                getMissElem(prg)

                '房间包含门检查
                RoomHvaeDoor(prg)

                '缺少士字层检查
                NoZsLevel(prg)

                '坐垫检查
                CheckCushion(prg)

                '砌筑砖检查
                CheckBrickMold(prg)
            End If

            ' Geometry group: each check called here returns unless its name is in GFJC. The
            ' progress-based checks also return once prg.run is false, and beamCoverOpening
            ' additionally returns when no element reached the map.
            If CheckBox6.Checked Then
                '构件绑定检查
                getGroupElem(allFloorGroup, prg)

                '梁上开洞
                beamCoverOpening(allFloorElems)

                '【查找梁未与墙柱上侧齐】
                findZcUp(prg)
                '【查找梁未与墙柱下侧齐】
                findTqDown(prg)

                '构件压基础
                elemIntoJC(prg)

                '剪力墙未上柱
                bWallOnColumn(prg)

                '【梁未上柱】
                bBeamOnColumn(prg)

                '【开高翻边】
                OpeningHighWall(prg)

                'checkFloorHight
                checkFloorH(prg)

                'check楼板/筏板的厚度以及类型
                CheckRaftNameAndThinckness(prg)
            End If
        End If

        ' When prg.run is false the run was stopped and the remaining checks skipped themselves;
        ' the final step is shown only if it is still true.
        If prg.run Then
            prg.SetProgress("完成", 100)
        End If

        prg.EndProgress()

        ' OK is set before the findings are saved, so the caller sees OK whenever at least one
        ' finding exists.
        If irs.Count <> 0 Then
            Me.DialogResult = DialogResult.OK
        End If

        SetIrs()

        If irs.Count = 0 Then
            MessageBox.Show("恭喜！图纸合格！请继续审查！", "提示信息")
        End If
    End Sub

    ''' <summary>
    ''' Reads the opening size from its type. oL gets the "洞口宽" value left in feet, while oH gets
    ''' the "洞口高" value converted to millimetres. When no height is found, oL in millimetres is used
    ''' instead, so oL 3.28084 ft gives oH 1000. Missing parameters leave the caller's ByRef values
    ''' untouched.
    ''' </summary>
    Public Sub GetOpeningData(opening As FamilyInstance, ByRef oL As Double, ByRef oH As Double)
        Dim familySymb = opening.Symbol
        '线长，线长必然读取
        If RevitVersionClass.GetElemParameter(familySymb, "洞口宽") IsNot Nothing Then
            oL = RevitVersionClass.GetElemParameter(familySymb, "洞口宽").AsDouble()
        End If
        '高度，存在读不到的情况，读不到读线长；洞口大小是俩个参数，洞口高度，洞口宽度
        If RevitVersionClass.GetElemParameter(familySymb, "洞口高") IsNot Nothing Then
            oH = RevitVersionClass.GetElemParameter(familySymb, "洞口高").AsDouble() * 304.8
        End If
        ' The fallback also triggers when the caller passed zero and the height parameter is
        ' missing, which is how getMissElem calls it.
        If GeometryGraphy.double_equals(oH, 0) Then
            oH = oL * 304.8
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing instead of a line when the points are closer than Module1.Precision2, since
    ''' Line.CreateBound rejects very short segments; callers must handle Nothing.
    ''' </summary>
    Public Function CreateLine(pt0 As XYZ, pt1 As XYZ) As Line
        If pt0.DistanceTo(pt1) < RevitLibIxreVik.Module1.Precision2 Then
            Return Nothing
        Else
            Return Line.CreateBound(pt0, pt1)
        End If
    End Function

    ''' <summary>
    ''' Lengthens a line or arc at the start (extendType 0), the end (1) or both ends (2) by
    ''' outLength, optionally moving it to height Z. The value -9999 means keep the existing Z. A
    ''' zero length with no Z returns the input curve unchanged. Other curve types return Nothing.
    ''' </summary>
    Public Function ExtendCurve(curve As Curve, outLength As Double, Optional extendType As Integer = 2, Optional ByVal Z As Double = -9999) As Curve
        Dim newCurve As Curve
        If GeometryGraphy.double_equals(outLength, 0) AndAlso Z < -9000 Then
            Return curve
        Else
            ' A negative length shortens the curve. When both ends are cut and the total cut
            ' exceeds the length, the curve comes back unchanged; a 10 ft line with outLength -6
            ' would lose 12 ft, so it is returned as is.
            If outLength < 0 Then
                If extendType = 2 AndAlso System.Math.Abs(outLength) * 2 > curve.Length Then
                    Return curve
                End If
            End If
            If curve.GetType() Is GetType(Line) Then
                Dim lineO As Line = TryCast(curve, Line)
                Dim dir As XYZ = lineO.Direction
                Dim newStart As XYZ = XYZ.Zero
                Dim newEnd As XYZ = XYZ.Zero

                If extendType = 0 Then
                    ' Direction is the unit vector from start to end, so subtracting it moves the
                    ' start backwards and adding it moves the end forwards.
                    newStart = lineO.GetEndPoint(0) - dir * outLength
                    newEnd = lineO.GetEndPoint(1)
                ElseIf extendType = 1 Then
                    newStart = lineO.GetEndPoint(0)
                    newEnd = lineO.GetEndPoint(1) + dir * outLength
                ElseIf extendType = 2 Then
                    newStart = lineO.GetEndPoint(0) - dir * outLength
                    newEnd = lineO.GetEndPoint(1) + dir * outLength
                End If
                Dim pt1 As XYZ
                Dim pt2 As XYZ
                ' The line branch tests the exact sentinel, while the arc branch treats any Z
                ' below -9000 as not given.
                If Z <> -9999 Then
                    pt1 = New XYZ(newStart.X, newStart.Y, Z)
                    pt2 = New XYZ(newEnd.X, newEnd.Y, Z)
                Else
                    pt1 = New XYZ(newStart.X, newStart.Y, newStart.Z)
                    pt2 = New XYZ(newEnd.X, newEnd.Y, newEnd.Z)
                End If

                Dim newLine = CreateLine(pt1, pt2)
                newCurve = newLine
            ElseIf curve.GetType() Is GetType(Arc) Then
                Dim arcO As Arc = TryCast(curve, Arc)
                Dim cirLength As Double = 2 * Math.PI * arcO.Radius
                ' An arc cannot grow past a full circle, so its total length is capped at the
                ' circumference minus 0.01. With radius 1 (circumference 6.283), length 3.14 and
                ' outLength 2, the total would be 7.14, so outLength becomes (6.283 - 3.14 - 0.01)
                ' / 2, about 1.567.
                If outLength * 2 + curve.Length > cirLength Then
                    outLength = (cirLength - curve.Length - 0.01) / 2
                End If
                If Z < -9000 Then
                    Z = curve.GetEndPoint(0).Z
                End If
                ' Converts the extension to an angle and caps it again at half the angle the arc
                ' does not yet cover.
                Dim rad As Double = outLength / arcO.Radius
                If rad * 2 > 2 * Math.PI - (arcO.GetEndParameter(1) - arcO.GetEndParameter(0)) Then
                    rad = (2 * Math.PI - (arcO.GetEndParameter(1) - arcO.GetEndParameter(0))) / 2
                End If

                Dim cen As XYZ = New XYZ(arcO.Center.X, arcO.Center.Y, Z)
                Dim startRad As Double = 0
                Dim endRad As Double = 0
                If extendType = 0 Then
                    startRad = arcO.GetEndParameter(0) - rad
                    endRad = arcO.GetEndParameter(1)
                ElseIf extendType = 1 Then
                    startRad = arcO.GetEndParameter(0)
                    endRad = arcO.GetEndParameter(1) + rad
                ElseIf extendType = 2 Then
                    startRad = arcO.GetEndParameter(0) - rad
                    endRad = arcO.GetEndParameter(1) + rad
                End If
                ' Keeps the original axes so the arc stays in its plane. If the centre does not
                ' land at Z, the arc is rebuilt through its end points and middle point moved to
                ' Z. Any exception in this step returns Nothing.
                Dim newArc As Arc = Arc.Create(cen, arcO.Radius, startRad, endRad, arcO.XDirection, arcO.YDirection)
                Try
                    If Math.Abs(newArc.Center.Z - Z) > 0 Then
                        Dim pc As XYZ = GeometryGraphy.GetCenterPtForCurve(newArc)
                        newArc = Arc.Create(New XYZ(newArc.GetEndPoint(0).X, newArc.GetEndPoint(0).Y, Z), New XYZ(newArc.GetEndPoint(1).X, newArc.GetEndPoint(1).Y, Z), New XYZ(pc.X, pc.Y, Z))
                    End If
                    newCurve = newArc
                Catch ex As Exception
                    newCurve = Nothing
                End Try
            Else
                newCurve = Nothing
            End If
        End If
        Return newCurve
    End Function

    ''' <summary>
    ''' Builds a plan box around a curve's chord. Copies of both endpoints, in millimetres, are
    ''' passed to ComponentMath.MoveByCross with +b/2 and -b/2, and the box covers all four
    ''' resulting points. The bottom is the start point's Z and the top is that Z plus h, all in
    ''' feet. Only endpoints are used, so an arc's bulge lies outside the box.
    ''' </summary>
    Public Sub SetBoundingBoxByCurve(curve As Curve, b As Double, h As Double, ByRef bBox As BoundingBoxXYZ)
        Dim ptMax As XYZ = New XYZ()
        Dim ptMin As XYZ = New XYZ()
        Dim z As Double = curve.GetEndPoint(0).Z
        Dim pt1 As PointDouble = New PointDouble(curve.GetEndPoint(0).X * 304.8, curve.GetEndPoint(0).Y * 304.8)
        Dim pt2 As PointDouble = New PointDouble(curve.GetEndPoint(1).X * 304.8, curve.GetEndPoint(1).Y * 304.8)
        Dim pt4 As PointDouble = New PointDouble(curve.GetEndPoint(0).X * 304.8, curve.GetEndPoint(0).Y * 304.8)
        Dim pt5 As PointDouble = New PointDouble(curve.GetEndPoint(1).X * 304.8, curve.GetEndPoint(1).Y * 304.8)
        ComponentMath.MoveByCross(pt1, pt2, b * 304.8 / 2)
        ComponentMath.MoveByCross(pt4, pt5, -b * 304.8 / 2)
        ' Points are divided back by 304.8 so the box is in the document's internal feet.
        Dim XmaxValue As Double = Math.Max(pt1.X / 304.8, pt2.X / 304.8)
        XmaxValue = Math.Max(pt4.X / 304.8, XmaxValue)
        XmaxValue = Math.Max(pt5.X / 304.8, XmaxValue)
        Dim YmaxValue As Double = Math.Max(pt1.Y / 304.8, pt2.Y / 304.8)
        YmaxValue = Math.Max(pt4.Y / 304.8, YmaxValue)
        YmaxValue = Math.Max(pt5.Y / 304.8, YmaxValue)
        Dim XminValue As Double = Math.Min(pt1.X / 304.8, pt2.X / 304.8)
        XminValue = Math.Min(pt4.X / 304.8, XminValue)
        XminValue = Math.Min(pt5.X / 304.8, XminValue)
        Dim YminValue As Double = Math.Min(pt1.Y / 304.8, pt2.Y / 304.8)
        YminValue = Math.Min(pt4.Y / 304.8, YminValue)
        YminValue = Math.Min(pt5.Y / 304.8, YminValue)
        ptMax = New XYZ(XmaxValue, YmaxValue, z + h)
        ptMin = New XYZ(XminValue, YminValue, z)
        bBox.Max = ptMax
        bBox.Min = ptMin
    End Sub

    ''' <summary>
    ''' Locates an opening at height z, the sum of an opening parameter, its level's elevation and
    ''' OH. X and Y are the midpoint of the opening's active-view box diagonal. For a straight wall,
    ''' that point is projected onto the wall line in plan unless it already lies on it; arc walls
    ''' use the midpoint directly. Any other curve type returns the origin.
    ''' </summary>
    Public Function GetOpeningLocation2(doc As Document, opening As FamilyInstance, wallCurve As Curve, OH As Double) As XYZ
        Dim level = CType(doc.GetElement(opening.LevelId), Level)
        Dim ol = opening.Parameter(CType(-1001361, BuiltInParameter)).AsDouble()
        Dim z = ol + level.Elevation + OH
        Dim pt1 As XYZ = New XYZ(opening.BoundingBox(doc.ActiveView).Max.X, opening.BoundingBox(doc.ActiveView).Max.Y, z)
        Dim pt2 As XYZ = New XYZ(opening.BoundingBox(doc.ActiveView).Min.X, opening.BoundingBox(doc.ActiveView).Min.Y, z)
        Dim openingDirLine As Curve = Line.CreateBound(pt1, pt2)
        Dim location As XYZ = GeometryGraphy.GetCenterPtForCurve(openingDirLine)
        Dim location1 As XYZ = New XYZ()
        If wallCurve.GetType() Is GetType(Line) Then
            If PtOnCurve_2D(location, wallCurve) Then
                location1 = location
            Else
                Dim linePt1 As XYZ = New XYZ(location.X, location.Y, wallCurve.GetEndPoint(0).Z)
                Dim location2 As XYZ = PtToLineXYZ(linePt1, CType(wallCurve, Line))
                ' The projection is done at the wall's height, so the height is reset to z
                ' afterwards.
                location1 = New XYZ(location2.X, location2.Y, z)
            End If
        ElseIf wallCurve.GetType() Is GetType(Arc) Then
            location1 = location
        End If
        Return location1
    End Function

    ''' <summary>
    ''' Returns the foot of the perpendicular from pt to the unbounded line through the two
    ''' endpoints, using the projection parameter d. For line (0,0,0)-(10,0,0) and pt (3,4,0): a =
    ''' -10, d = -30 / 100 = -0.3, giving (3,0,0). Coincident endpoints return the first endpoint.
    ''' </summary>
    Public Function PtToLineXYZ(pt As XYZ, line As Line) As XYZ
        Dim ptLine As XYZ = New XYZ()
        Dim inPt1 As XYZ = line.GetEndPoint(0)
        Dim inPt2 As XYZ = line.GetEndPoint(1)
        Dim a As Double = inPt1.X - inPt2.X
        Dim b As Double = inPt1.Y - inPt2.Y
        Dim c As Double = inPt1.Z - inPt2.Z
        If Math.Abs(a) < 0.00000001 AndAlso Math.Abs(b) < 0.00000001 AndAlso Math.Abs(c) < 0.00000001 Then
            ptLine = inPt1
            Return ptLine
        End If
        Dim d As Double = (pt.X - inPt1.X) * (inPt1.X - inPt2.X) + (pt.Y - inPt1.Y) * (inPt1.Y - inPt2.Y) + (pt.Z - inPt1.Z) * (inPt1.Z - inPt2.Z)
        d /= a * a + b * b + c * c
        ptLine = New XYZ(inPt1.X + d * a, inPt1.Y + d * b, inPt1.Z + d * c)
        Return ptLine
    End Function

    ''' <summary>
    ''' Tests whether a point lies on a curve in plan by dropping the point to Z = 0 and projecting
    ''' the curve onto the horizontal plane through the origin before calling
    ''' GeometryMath.PtOnCurve.
    ''' </summary>
    Public Function PtOnCurve_2D(pt As XYZ, curve As Curve) As Boolean
        Dim plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, 0))
        Dim projectPt As XYZ = New XYZ(pt.X, pt.Y, 0)
        Dim projectCurve = GeometryMath.CurveToPlane(curve, plane)
        Return GeometryMath.PtOnCurve(projectPt, projectCurve)
    End Function

    ''' <summary>
    ''' Checks elements of map indexes 0 and 2 on each selected level against elements of indexes 3,
    ''' 5, 7 and 6 queried by box around them. When none touches, even after a small shift, the box
    ''' is stretched 3 ft downward. Any element found in that stretched box produces a finding for
    ''' the checked element.
    ''' </summary>
    Private Sub elemIntoJC(prg As ProgressClass)
        If (Not GFJC.Contains("构件伸入基础检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("构件伸入基础检查", nowCount / allCount * 100)


        Dim ids = New Integer() {0, 2}
        Dim cmps = New Integer() {3, 5, 7, 6}

        '遍历楼层
        For Each elemId In m_SelectLevelInts

            Dim col = Me.AllElemCol.Item(elemId.ToString())
            For Each id In ids
                If Not col.ContainsKey(id) Then
                    Continue For
                End If

                Dim count = 0
                Dim names As List(Of String) = Nothing
                Dim ePrts As List(Of ElementId) = col.Item(id)
                For Each ePrt In ePrts
                    Dim elePrt = doc.GetElement(ePrt)
                    ' Boxes are taken in the element's owner view; model elements have none, so
                    ' the lookup yields Nothing and the model box is used.
                    Dim bBox_p = elePrt.BoundingBox(doc.GetElement(elePrt.OwnerViewId))
                    Dim centerPoint_p As XYZ = New XYZ((bBox_p.Max.X + bBox_p.Min.X) / 2, (bBox_p.Max.Y + bBox_p.Min.Y) / 2, (bBox_p.Max.Z + bBox_p.Min.Z) / 2)

                    '查找伸入
                    Dim list = New List(Of Element)()
                    For Each id2 In cmps
                        list.AddRange(GetElementClass.GetElementListByBox(id2, bBox_p))
                    Next

                    Dim hasElem As Boolean = False
                    For Each elem As Element In list
                        Dim bBox_c = elem.BoundingBox(doc.ActiveView)
                        Dim centerPoint_c = New XYZ((bBox_c.Max.X + bBox_c.Min.X) / 2, (bBox_c.Max.Y + bBox_c.Min.Y) / 2, (bBox_c.Max.Z + bBox_c.Min.Z) / 2)

                        Dim solid_p As Solid
                        Dim solids_p As List(Of Solid) = New List(Of Solid)
                        Dim solidsArr_p = GeometryGraphy.GetSolids(elePrt)
                        ' Only the first solid of each element is compared; an element without
                        ' solids is skipped for this candidate.
                        If solidsArr_p IsNot Nothing AndAlso solidsArr_p.Count > 0 Then
                            solids_p = solidsArr_p.ToList()
                        End If
                        If solids_p.Count <> 0 Then
                            solid_p = solids_p.Item(0)
                        Else
                            Continue For
                        End If

                        Dim solid_c As Solid
                        Dim solids_c As List(Of Solid) = New List(Of Solid)
                        Try
                            solids_c.AddRange(GeometryGraphy.GetSolids(elem).ToList())
                        Catch ex As Exception

                        End Try
                        If solids_c.Count <> 0 Then
                            solid_c = solids_c.Item(0)
                        Else
                            Continue For
                        End If

                        Dim interSolid As Solid = Nothing
                        Try
                            ' A failed boolean operation counts as contact, so such pairs never
                            ' lead to a finding.
                            interSolid = BooleanOperationsUtils.ExecuteBooleanOperation(solid_c, solid_p, BooleanOperationsType.Intersect)
                        Catch ex As Exception
                            hasElem = True
                            Exit For
                        End Try

                        If interSolid.Volume > 0 Then
                            hasElem = True
                            Exit For
                        End If

                        ' Faces that only touch give zero intersection volume. The candidate's
                        ' solid is therefore moved a tiny distance toward the checked element's
                        ' box centre and intersected again, and any overlap then counts as
                        ' contact.
                        Dim pointChu As XYZ
                        pointChu = centerPoint_p
                        Dim length2 As XYZ
                        length2 = pointChu.Subtract(centerPoint_c)
                        length2 = length2.Normalize()
                        Dim outLength As Double
                        outLength = 0.0005381955208354861
                        length2 = length2 * outLength

                        Dim translation As Transform = Transform.CreateTranslation(length2)
                        solid_c = SolidUtils.CreateTransformed(solid_c, translation)

                        Try
                            interSolid = BooleanOperationsUtils.ExecuteBooleanOperation(solid_c, solid_p, BooleanOperationsType.Intersect)
                        Catch ex As Exception
                            hasElem = True
                            Exit For
                        End Try
                        If interSolid.Volume > 0 Then
                            hasElem = True
                            Exit For
                        End If
                    Next


                    ' Any contact clears the element, and the downward search below is skipped.
                    If hasElem Then
                        Continue For
                    End If

                    ' Lowers only the box bottom, by 3 ft; the same index list is queried in the
                    ' enlarged box.
                    bBox_p.Min = New XYZ(bBox_p.Min.X, bBox_p.Min.Y, bBox_p.Min.Z - 3)
                    '实体构件
                    Dim list2 = New List(Of Element)()
                    For Each id2 In cmps
                        list2.AddRange(GetElementClass.GetElementListByBox(id2, bBox_p))
                    Next

                    If list2.Count > 0 Then
                        Dim insp = New InspectR
                        insp.ElemId = elePrt.Id
                        insp.reason = "添加梁未伸入基础"
                        ' Elements of this category take their level from one of their parameters;
                        ' all others get the selected level.
                        If elePrt.Category.Id.IntegerValue = -2001320 Then
                            insp.Level = elePrt.Parameter(CType(-1001383, BuiltInParameter)).AsElementId()
                        Else
                            insp.Level = New ElementId(elemId)
                        End If
                        insp.ElemName = elePrt.Name
                        irs.Add(insp)
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Works on the bucket 8 and 9 instances of each selected level. Depending on the ischeck
    ''' flags, it compares the host wall's structural thickness, the opening width and the opening
    ''' distance against stored thresholds. Every opening in a straight wall is also looked for in a
    ''' thin box at its computed location, and it is reported when bucket index 1 has nothing there.
    ''' </summary>
    Private Sub getMissElem(prg As ProgressClass)
        If (Not QLJC.Contains("漏缺检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("漏缺检查", nowCount / allCount * 100)

        '有二次装修的坐垫不算漏画
        Dim exWalls = New List(Of Element)()
        Dim classType As String() = New String() {"墙柱饰面 - 涂料", "墙柱饰面 - 贴面砖"}

        '遍历楼层
        For Each elemId In m_SelectLevelInts
            ' The "blanket" value is required; without it every level is skipped. The test is
            ' repeated per level although it does not depend on the level.
            If dataSaveStorage.GetProperValue("blanket") Is Nothing Then
                Continue For
            End If

            '坐垫漏缺
            Dim col = Me.AllElemCol.Item(elemId.ToString())
            ' Entries 8 and 9 always exist after filling the map, so they are read without
            ' ContainsKey; each element is cast to FamilyInstance.
            Dim doorAndWin = New List(Of ElementId)(col.Item(8))
            doorAndWin.AddRange(col.Item(9))
            For Each elemId2 In doorAndWin
                Dim elem = doc.GetElement(elemId2)
                Dim famIns As FamilyInstance = CType(elem, FamilyInstance)
                Dim wall As Wall = TryCast(famIns.Host, Wall)
                If TypeOf famIns.Host Is Wall Then
                    '测面砖底面
                    If ischeckWallThick Then
                        Dim blanket As String = dataSaveStorage.GetProperValue("blanket")
                        ' Stored settings are comma lists whose third part is the threshold in
                        ' millimetres; the thickness in feet is converted before comparing.
                        Dim wallName As Double = CDbl(blanket.Split(",")(2))
                        Dim wallType As WallType = wall.WallType
                        Dim wallComp As CompoundStructure = wallType.GetCompoundStructure()
                        Dim wallCompThick As Double = 0.0
                        If wallComp Is Nothing Then
                            wallCompThick = wallType.Width
                        Else
                            Dim layers = wallComp.GetLayers()
                            ' Only structure-function layers count, and a type without compound
                            ' structure uses its full width. Layers of 20, 200 and 20 mm with only
                            ' the middle one structural give 200 mm.
                            wallCompThick = layers.Where(Function(l) l.Function = MaterialFunctionAssignment.Structure).Sum(Function(s) s.Width)
                        End If
                        If wallCompThick * 304.8 < wallName Then
                            Dim insp = New InspectR
                            insp.ElemId = elemId2
                            insp.reason = "坐垫实际宽度小于面砖或墙面底面小于要求的双饰面墙体宽度"
                            insp.Level = New ElementId(elemId)
                            insp.ElemName = famIns.Name
                            irs.Add(insp)
                        End If
                    End If
                End If

                '开洞宽大于配置文件中的值
                If ischeckHoleWidth Then
                    ' Width is looked up on the type first and on the instance when the type lacks
                    ' it.
                    Dim openWidth As Parameter = famIns.Symbol.LookupParameter("洞口宽")
                    If openWidth Is Nothing Then
                        openWidth = famIns.LookupParameter("洞口宽")
                    End If
                    Dim openWid As Double = openWidth.AsDouble() * 304.8
                    Dim openData As String = dataSaveStorage.GetProperValue("holeWidth")
                    Dim openWidConfig As Double = CDbl(openData.Split(",")(2))
                    If openWid < openWidConfig Then
                        Dim insp1 = New InspectR
                        insp1.ElemId = elemId2
                        insp1.reason = "开洞实际宽度小于配置宽度"
                        insp1.Level = New ElementId(elemId)
                        insp1.ElemName = famIns.Name
                        irs.Add(insp1)
                    End If
                End If

                '构造柱不算漏缺
                If wall Is Nothing OrElse wall.Parameter(CType(-1002051, BuiltInParameter)).AsValueString() = "构造柱" Then
                    Continue For
                End If

                ' Curved walls are skipped because the location segment below is built along a
                ' straight wall direction.
                Dim line As Curve = GeometryGraphy.GetLocationCurve(wall)
                If line.GetType() Is GetType(Arc) Then
                    Continue For
                End If
                Dim pt = line.GetEndPoint(0)
                Dim z = pt.Z
                ' topZ is in millimetres: the wall's start Z plus its "底部偏移" value.
                Dim topZ = (z + wall.LookupParameter("底部偏移").AsDouble()) * 304.8
                Dim openLength As Double, openHight As Double
                ' openLength stays in feet while openHight comes back in millimetres and is
                ' converted to feet; a zero size skips the opening.
                GetOpeningData(famIns, openLength, openHight)
                openHight = openHight / 304.8
                If openLength = 0 OrElse openHight = 0 Then
                    Continue For
                End If
                Dim location As XYZ = GetOpeningLocation2(doc, famIns, line, openHight)
                Dim Z2 As Double = location.Z
                Dim direction As XYZ = CType(line, Line).Direction

                ' A segment as long as the opening is centred at its location along the wall.
                ' Since SetBoundingBoxByCurve offsets by half the b it receives, the box reaches a
                ' quarter wall width each side and is 0.0328084 ft tall. Bucket index 1 elements
                ' inside it count as present.
                Dim line1 As Line = CreateLine(location - direction * openLength / 2, location + direction * openLength / 2)
                Dim bBox As BoundingBoxXYZ = New BoundingBoxXYZ()
                SetBoundingBoxByCurve(line1, wall.Width / 2, 0.0328084, bBox)
                Dim list As IList(Of ElementId) = GetElementClass.GetElementIdListByBox(1, bBox)
                Dim haveCut As Boolean = False
                If list.Count > 0 Then haveCut = True
                If IscheckHoleDistance Then
                    Dim openDis As String = dataSaveStorage.GetProperValue("holeDistance")
                    Dim openDisConfig As Double = CDbl(openDis.Split(",")(2))
                    ' Distance is topZ minus the location height in millimetres; a value smaller
                    ' than the stored one produces a finding.
                    If topZ - Z2 * 304.8 < openDisConfig Then
                        Dim insp1 = New InspectR
                        insp1.ElemId = elemId2
                        insp1.reason = "开洞底面距离梁下皮或板下皮距离不满足要求"
                        insp1.Level = New ElementId(elemId)
                        insp1.ElemName = famIns.Name
                        irs.Add(insp1)
                    End If
                End If

                If Not haveCut Then
                    Dim insp1 = New InspectR
                    insp1.ElemId = elemId2
                    insp1.reason = "坐标漏画"
                    insp1.Level = New ElementId(elemId)
                    insp1.ElemName = famIns.Name
                    irs.Add(insp1)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' For every element of indexes 3, 5, 7 and 6 on each level, the top of its box is raised by
    ''' 0.02/3.048 ft, about 2 mm, and index 4 is queried in it. An empty result is reported as
    ''' "坐垫漏缺".
    ''' </summary>
    Private Sub CheckCushion(prg As ProgressClass)
        If (Not QLJC.Contains("坐垫检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("坐垫检查", nowCount / allCount * 100)


        Dim cmps = New Integer() {3, 5, 7, 6}

        '遍历楼层
        For Each elemId In m_SelectLevelInts


            Dim col = Me.AllElemCol.Item(elemId.ToString())
            For Each id2 In cmps
                If Not col.ContainsKey(id2) Then
                    Continue For
                End If

                Dim ePrts As List(Of ElementId) = col.Item(id2)
                For Each ePrt In ePrts
                    Dim elePrt = doc.GetElement(ePrt)
                    Dim bBox_p = elePrt.BoundingBox(doc.GetElement(elePrt.OwnerViewId))
                    ' The small lift brings elements that begin exactly at the top face inside the
                    ' query box.
                    bBox_p.Max = New XYZ(bBox_p.Max.X, bBox_p.Max.Y, bBox_p.Max.Z + 0.02 / 3.048)

                    '查找坐垫
                    Dim list = GetElementClass.GetElementIdListByBox((4), bBox_p)
                    Dim hasElem As Boolean = False
                    If list.Count > 0 Then
                        hasElem = True
                    End If

                    If Not hasElem Then
                        Dim insp = New InspectR
                        insp.ElemId = elePrt.Id
                        insp.reason = "坐垫漏缺"
                        insp.Level = New ElementId(elemId)
                        insp.ElemName = elePrt.Name
                        irs.Add(insp)
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same pattern as CheckCushion, but index 2 is queried above the raised top and misses are
    ''' reported as "砌筑砖漏缺".
    ''' </summary>
    Private Sub CheckBrickMold(prg As ProgressClass)
        If (Not QLJC.Contains("砌筑砖检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("砌筑砖检查", nowCount / allCount * 100)

        Dim cmps = New Integer() {3, 5, 7, 6}

        '遍历楼层
        For Each elemId In m_SelectLevelInts

            Dim col = Me.AllElemCol.Item(elemId.ToString())
            For Each id2 In cmps
                If Not col.ContainsKey(id2) Then
                    Continue For
                End If

                Dim ePrts As List(Of ElementId) = col.Item(id2)
                For Each ePrt In ePrts
                    Dim elePrt = doc.GetElement(ePrt)
                    Dim bBox_p = elePrt.BoundingBox(doc.GetElement(elePrt.OwnerViewId))
                    bBox_p.Max = New XYZ(bBox_p.Max.X, bBox_p.Max.Y, bBox_p.Max.Z + 0.02 / 3.048)

                    '查找砌筑砖
                    Dim list = GetElementClass.GetElementIdListByBox((2), bBox_p)
                    Dim hasElem As Boolean = False
                    If list.Count > 0 Then
                        hasElem = True
                    End If

                    If Not hasElem Then
                        Dim insp = New InspectR
                        insp.ElemId = elePrt.Id
                        insp.reason = "砌筑砖漏缺"
                        insp.Level = New ElementId(elemId)
                        insp.ElemName = elePrt.Name
                        irs.Add(insp)
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each Floor in map index 4, compares numbers parsed from its name with its "标高"
    ''' parameter. Three patterns are tried in order and the first match decides. Every number from
    ''' 60 to 1000 must equal the parameter in millimetres within 0.1; otherwise a finding is made.
    ''' </summary>
    Private Sub checkFloorH(prg As ProgressClass)
        If (Not GFJC.Contains("楼板标高检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("楼板标高检查", nowCount / allCount * 100)

        '遍历楼层
        For Each elemId In m_SelectLevelInts

            Dim col = Me.AllElemCol.Item(elemId.ToString())
            If col.ContainsKey(4) = False Then
                Continue For
            End If

            Dim ePrts As List(Of ElementId) = col.Item(4)
            For Each ePrt In ePrts
                Dim elePrt = doc.GetElement(ePrt)

                ' Exact type test, so only Floor elements in this entry are checked.
                If elePrt.GetType() <> GetType(Floor) Then
                    Continue For
                End If

                Dim standH As Double = RevitVersionClass.GetElemParameter(elePrt, "标高").AsDouble()

                '匹配数值，如60，180，200等
                Dim str = elePrt.Name

                Dim listH = New List(Of Double)

                ' "200mm与250mm楼板-100" gives 200, 250 and 100; all three are in range, so each must
                ' equal the parameter value.
                Dim nFreg As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(str, "(?<thick1>[\d]{3,4})mm与(?<thick2>[\d]{3,4})mm楼板-(?<H>[\d]{2,4})")
                If nFreg.Success Then
                    ' Group values are text and are converted to Double when added to the list.
                    listH.Add(nFreg.Groups.Item("thick1").Value)
                    listH.Add(nFreg.Groups.Item("thick2").Value)
                    listH.Add(nFreg.Groups.Item("H").Value)
                Else
                    ' "120mm楼板-50" gives 120 and 50; 50 is below 60 and ignored, so only 120 is
                    ' compared.
                    nFreg = System.Text.RegularExpressions.Regex.Match(str, "(?<thick1>[\d]{3,4})mm楼板( )*-(?<thick2>[\d]{2,4})")
                    If nFreg.Success Then
                        listH.Add(nFreg.Groups.Item("thick1").Value)
                        listH.Add(nFreg.Groups.Item("thick2").Value)
                    Else
                        ' The fallback takes the first number not directly preceded by 广, 和 or 层;
                        ' a name without digits skips the element.
                        nFreg = System.Text.RegularExpressions.Regex.Match(str, "(?<!广)(?<!和)(?<!层)(?<H>\d+\.?\d*)")
                        If nFreg.Success Then
                            listH.Add(nFreg.Value)
                        Else
                            Continue For
                        End If
                    End If
                End If

                If listH.Count = 0 Then
                    Continue For
                End If

                Dim elemflag = True
                For Each dubleH In listH
                    ' A parameter of 0.3937 ft is 120.0 mm, so a parsed 120 passes and a parsed
                    ' 150 sets the flag.
                    If 60 <= Math.Abs(dubleH) AndAlso Math.Abs(dubleH) <= 1000 Then
                        If Math.Abs(Math.Abs(dubleH) - standH * 304.8) > 0.1 Then
                            elemflag = False
                        End If
                    End If
                Next

                If Not elemflag Then
                    Dim insp = New InspectR
                    insp.ElemId = elePrt.Id
                    insp.reason = "楼板标高检查"
                    insp.Level = New ElementId(elemId)
                    insp.ElemName = elePrt.Name
                    irs.Add(insp)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same name parsing and comparison as checkFloorH, applied to Floors in map index 3 and
    ''' reported under the raft heading.
    ''' </summary>
    Private Sub CheckRaftNameAndThinckness(prg As ProgressClass)
        If (Not GFJC.Contains("筏板板厚及标高检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("筏板板厚及标高检查", nowCount / allCount * 100)

        '遍历楼层
        For Each elemId In m_SelectLevelInts

            Dim col = Me.AllElemCol.Item(elemId.ToString())
            If col.ContainsKey(3) = False Then
                Continue For
            End If

            Dim ePrts As List(Of ElementId) = col.Item(3)
            For Each ePrt In ePrts
                Dim elePrt = doc.GetElement(ePrt)

                If elePrt.GetType() <> GetType(Floor) Then
                    Continue For
                End If

                Dim standH As Double = RevitVersionClass.GetElemParameter(elePrt, "标高").AsDouble()

                '匹配数值，如60，180，200等
                Dim str = elePrt.Name

                Dim listH = New List(Of Double)

                Dim nFreg As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(str, "(?<thick1>[\d]{3,4})mm与(?<thick2>[\d]{3,4})mm楼板-(?<H>[\d]{2,4})")
                If nFreg.Success Then
                    listH.Add(nFreg.Groups.Item("thick1").Value)
                    listH.Add(nFreg.Groups.Item("thick2").Value)
                    listH.Add(nFreg.Groups.Item("H").Value)
                Else
                    nFreg = System.Text.RegularExpressions.Regex.Match(str, "(?<thick1>[\d]{3,4})mm楼板( )*-(?<thick2>[\d]{2,4})")
                    If nFreg.Success Then
                        listH.Add(nFreg.Groups.Item("thick1").Value)
                        listH.Add(nFreg.Groups.Item("thick2").Value)
                    Else
                        nFreg = System.Text.RegularExpressions.Regex.Match(str, "(?<!广)(?<!和)(?<!层)(?<H>\d+\.?\d*)")
                        If nFreg.Success Then
                            listH.Add(nFreg.Value)
                        Else
                            Continue For
                        End If
                    End If
                End If

                If listH.Count = 0 Then
                    Continue For
                End If

                Dim elemflag = True
                For Each dubleH In listH
                    If 60 <= Math.Abs(dubleH) AndAlso Math.Abs(dubleH) <= 1000 Then
                        If Math.Abs(Math.Abs(dubleH) - standH * 304.8) > 0.1 Then
                            elemflag = False
                        End If
                    End If
                Next

                If Not elemflag Then
                    Dim insp = New InspectR
                    insp.ElemId = elePrt.Id
                    insp.reason = "筏板板厚及标高检查"
                    insp.Level = New ElementId(elemId)
                    insp.ElemName = elePrt.Name
                    irs.Add(insp)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each element of map index 5, raises its box top by the same small amount and queries
    ''' indexes 0 and 2; nothing found means a finding.
    ''' </summary>
    Private Sub findZcUp(prg As ProgressClass)
        If (Not GFJC.Contains("梁未与墙柱上侧齐检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("梁未与墙柱上侧齐检查", nowCount / allCount * 100)

        ' Indexes queried around each element; they are not read from the map.
        Dim ids = New Integer() {0, 2}

        '遍历楼层
        For Each elemId In m_SelectLevelInts

            Dim col = Me.AllElemCol.Item(elemId.ToString())
            If col.ContainsKey(5) = False Then
                Continue For
            End If

            Dim gEles As List(Of ElementId) = col.Item(5)
            For Each gIdEle In gEles
                Dim eleCld = doc.GetElement(gIdEle)
                Dim bBox_p = eleCld.BoundingBox(doc.GetElement(eleCld.OwnerViewId))
                bBox_p.Max = New XYZ(bBox_p.Max.X, bBox_p.Max.Y, bBox_p.Max.Z + 0.02 / 3.048)

                Dim list = New List(Of ElementId)()
                For Each id2 In ids
                    list.AddRange(GetElementClass.GetElementIdListByBox(id2, bBox_p))
                Next

                Dim hasElem = False
                If list.Count > 0 Then
                    hasElem = True
                End If

                If Not hasElem Then
                    Dim insp = New InspectR
                    insp.ElemId = eleCld.Id
                    insp.reason = "梁未与墙柱上侧齐检查"
                    insp.Level = New ElementId(elemId)
                    insp.ElemName = eleCld.Name
                    irs.Add(insp)
                End If

            Next

        Next
    End Sub

    ''' <summary>
    ''' Checks elements of map index 2 whose integer parameter is 1. Each box bottom is lowered by
    ''' the same small amount and indexes 3, 5, 7 and 6 are queried; nothing found means a finding.
    ''' The dy array takes more source indexes but holds only 2.
    ''' </summary>
    Private Sub findTqDown(prg As ProgressClass)
        If (Not GFJC.Contains("梁未与墙柱下侧齐检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("梁未与墙柱下侧齐检查", nowCount / allCount * 100)

        Dim ids = New Integer() {3, 5, 7, 6}
        Dim dy = New Integer() {2}

        '遍历楼层
        For Each elemId In m_SelectLevelInts

            Dim col = Me.AllElemCol.Item(elemId.ToString())

            For Each id3 In dy
                If col.ContainsKey(id3) Then
                    ' Filters the entry to elements whose integer parameter equals 1 before
                    ' checking.
                    Dim gEles As List(Of ElementId) = col.Item(id3).Where(Function(x) doc.GetElement(x).Parameter(CType(-1001596, BuiltInParameter)).AsInteger() = 1).ToList()
                    For Each gIdEle In gEles
                        Dim eleCld = doc.GetElement(gIdEle)
                        Dim bBox_p = eleCld.BoundingBox(doc.GetElement(eleCld.OwnerViewId))
                        bBox_p.Min = New XYZ(bBox_p.Min.X, bBox_p.Min.Y, bBox_p.Min.Z - 0.02 / 3.048)

                        Dim list = New List(Of ElementId)()
                        For Each id2 In ids
                            list.AddRange(GetElementClass.GetElementIdListByBox(id2, bBox_p))
                        Next

                        Dim hasElem = False
                        If list.Count > 0 Then
                            hasElem = True
                        End If

                        If Not hasElem Then
                            Dim insp = New InspectR
                            insp.ElemId = eleCld.Id
                            insp.reason = "梁未与墙柱下侧齐检查"
                            insp.Level = New ElementId(elemId)
                            insp.ElemName = eleCld.Name
                            irs.Add(insp)
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reports every collected group with its own LevelId; no geometry is tested.
    ''' </summary>
    Private Sub getGroupElem(groups As List(Of Element), prg As ProgressClass)
        If (Not GFJC.Contains("构件绑定检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("构件绑定检查", nowCount / allCount * 100)

        For Each elem In groups
            Dim insp = New InspectR
            insp.ElemId = elem.Id
            insp.reason = "添加组"
            insp.Level = elem.LevelId
            insp.ElemName = elem.Name
            irs.Add(insp)
        Next
    End Sub

    ''' <summary>
    ''' Starts from every room with boundary segments on a selected level whose name contains none
    ''' of the exRooms words. Each room that a map index 8 instance reports as its from-room or room
    ''' in its creation phase is then removed. The rooms left over are reported.
    ''' </summary>
    Private Sub RoomHvaeDoor(prg As ProgressClass)
        If (Not QLJC.Contains("房间包含门检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("房间包含门检查", nowCount / allCount * 100)

        Dim exRooms = New String() {"排烟", "前室", "加压送风", "排风竖井", "风井", "本层", "后室", "消防连廊"}

        Dim rooms = (New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_Rooms).ToElements().ToList()
        Dim list = New List(Of Element)
        Dim btList = New List(Of Integer)
        For Each room In rooms
            Dim room1 As Architecture.Room = CType(room, Architecture.Room)
            Dim roomSet = room1.GetBoundarySegments(New SpatialElementBoundaryOptions())
            ' Rooms with no boundary segments, such as unplaced ones, are ignored.
            If roomSet.Count = 0 Then
                Continue For
            End If
            ' Rooms off the selected levels are dropped here so only the chosen levels are
            ' reported.
            If Not m_SelectLevelInts.Contains(room.LevelId.IntegerValue) Then
                Continue For
            End If
            Dim elemflag = False
            For Each flagStr In exRooms
                If room.Name.Contains(flagStr) Then
                    elemflag = True
                    Exit For
                End If
            Next

            If Not elemflag Then
                btList.Add(room.Id.IntegerValue)
            End If
        Next
        '遍历楼层
        For Each elemId In m_SelectLevelInts

            Dim col = Me.AllElemCol.Item(elemId.ToString())
            If col.ContainsKey(8) = False Then
                Continue For
            End If

            Dim ePrts As List(Of ElementId) = col.Item(8)
            For Each ePrt In ePrts
                Dim elePrt = doc.GetElement(ePrt)
                list.Add(elePrt)
            Next
        Next

        For Each elem In list
            Dim fmi As FamilyInstance = CType(elem, FamilyInstance)
            ' A failure on one instance is ignored so the others are still processed.
            Try
                If fmi.FromRoom(CType(doc.GetElement(fmi.CreatedPhaseId), Phase)) IsNot Nothing Then
                    Dim rid = fmi.FromRoom.Id.IntegerValue
                    If btList.Contains(rid) Then
                        btList.Remove(rid)
                    End If
                End If

                If fmi.Room(CType(doc.GetElement(fmi.CreatedPhaseId), Phase)) IsNot Nothing Then
                    Dim rid = fmi.Room.Id.IntegerValue
                    If btList.Contains(rid) Then
                        btList.Remove(rid)
                    End If
                End If
            Catch ex As Exception

            End Try

        Next

        For Each btid In btList
            Dim ele As Element = doc.GetElement(New ElementId(btid))
            If ele IsNot Nothing Then
                Dim insp = New InspectR
                insp.ElemId = ele.Id
                insp.reason = "房间包含门"
                insp.Level = ele.LevelId
                insp.ElemName = ele.Name
                irs.Add(insp)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes each element from GetElementList(1) and the index 9, 8 and 10 elements found in its
    ''' box. It builds a hole solid for each found element with GetMCDSolid and reports the found
    ''' element when that solid overlaps the first solid of the outer element by more than 0.001
    ''' cubic feet. The elemids list only serves as an emptiness guard.
    ''' </summary>
    Private Sub beamCoverOpening(elemids As List(Of ElementId))
        If elemids.Count = 0 Then
            Return
        End If
        If (Not GFJC.Contains("梁上开洞检查")) Then
            Return
        End If

        Dim vinPt = New Integer() {9, 8, 10}

        Dim beams As IList(Of Element) = GetElementClass.GetElementList(1)
        For Each beam In beams
            Dim bBox = beam.BoundingBox(doc.GetElement(beam.OwnerViewId))
            If bBox Is Nothing Then
                Continue For
            End If

            '减少长度，防止平齐     
            If (bBox.Max.Z - bBox.Min.Z) > (0.06) Then
                bBox.Max = New XYZ(bBox.Max.X, bBox.Max.Y, bBox.Max.Z - 0.03)
                bBox.Min = New XYZ(bBox.Min.X, bBox.Min.Y, bBox.Min.Z + 0.03)
            End If


            Dim elemList = New List(Of Element)
            For Each ids In vinPt
                elemList.AddRange(GetElementClass.GetElementListByBox(ids, bBox))
            Next

            For Each elem In elemList
                Dim geoSolidPrt As Solid
                Dim solidsPrt As Solid() = GeometryGraphy.GetSolids(beam)
                Dim solidsPrtList As New List(Of Solid)
                If solidsPrt IsNot Nothing Then
                    solidsPrtList = solidsPrt.ToList()
                End If
                If solidsPrtList.Count <> 0 Then
                    geoSolidPrt = solidsPrtList.Item(0)
                Else
                    Continue For
                End If

                '有中空墙特殊处理
                Dim geoSolidPrt2 As Solid = GetMCDSolid(elem)

                If geoSolidPrt Is Nothing Then
                    Continue For
                End If

                Dim HoleIntersectPrt As Solid = Nothing
                ' A failed boolean leaves the result Nothing, and such pairs produce no finding.
                Try
                    '有中空墙特殊处理
                    HoleIntersectPrt = BooleanOperationsUtils.ExecuteBooleanOperation(geoSolidPrt2, geoSolidPrt, BooleanOperationsType.Intersect)

                Catch ex As Exception

                End Try

                If HoleIntersectPrt <> Nothing AndAlso HoleIntersectPrt.Volume > 1 / 1000 Then
                    Dim insp = New InspectR
                    insp.ElemId = elem.Id
                    insp.reason = "梁上开洞检查"
                    ' The level comes from a parameter when the element has it, otherwise from
                    ' LevelId.
                    If elem.Parameter(CType(-1001383, BuiltInParameter)) IsNot Nothing Then
                        insp.Level = elem.Parameter(CType(-1001383, BuiltInParameter)).AsElementId()
                    Else
                        insp.Level = elem.LevelId
                    End If
                    insp.ElemName = elem.Name
                    irs.Add(insp)
                End If

            Next
        Next
    End Sub

    Private Sub NoZsLevel(prg As ProgressClass)
        Dim bk = True
    End Sub

    ''' <summary>
    ''' For each structural or architectural column family instance on a selected level, calls
    ''' GarsaFen.BeamToColumnClass.GetBeams once with tolerance 0.328 ft and once with 0. Elements
    ''' in the first result list of the first call but missing from that of the second call are
    ''' reported.
    ''' </summary>
    Private Sub bWallOnColumn(prg As ProgressClass)
        If (Not GFJC.Contains("剪力墙未上柱检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("剪力墙未上柱检查", nowCount / allCount * 100)

        Dim list As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements().ToList()
        Dim list2 As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns).ToElements().ToList()
        list.AddRange(list2)

        For Each wall In list
            Dim hasFlag As Boolean = False
            For Each level In m_SelectLevels
                ' Levels are compared by the text of their ElementIds.
                If wall.LevelId.ToString() = level.Id.ToString() Then
                    hasFlag = True
                End If
            Next
            If Not hasFlag Then
                Continue For
            End If
            Dim sideElemlist As List(Of IList(Of Element)) = GarsaFen.BeamToColumnClass.GetBeams(doc, wall, Nothing, 0.32808398950131235, "剪力墙扣减容差 - 1英寸")
            Dim botElemlist As List(Of IList(Of Element)) = GarsaFen.BeamToColumnClass.GetBeams(doc, wall, Nothing, 0.0, "剪力墙扣减容差 - 1英寸")
            ' Only the first list of each result is compared, by integer id.
            For Each elemId In sideElemlist(0)

                Dim intId As Integer = elemId.Id.IntegerValue
                Dim hasElem As Boolean = False

                For Each ele1 In botElemlist(0)
                    If ele1.Id.IntegerValue = intId Then
                        hasElem = True
                        Exit For
                    End If
                Next

                If Not hasElem Then
                    Dim insp = New InspectR
                    insp.ElemId = elemId.Id
                    insp.reason = "剪力墙未上柱检查"
                    insp.Level = elemId.LevelId
                    insp.ElemName = elemId.Name
                    irs.Add(insp)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same comparison as bWallOnColumn with a different type name. The finding's level is read
    ''' from a parameter of the reported element.
    ''' </summary>
    Private Sub bBeamOnColumn(prg As ProgressClass)
        If (Not GFJC.Contains("梁未上柱检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("梁未上柱检查", nowCount / allCount * 100)

        Dim list As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements().ToList()
        Dim list2 As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns).ToElements().ToList()
        list.AddRange(list2)

        For Each beam In list
            Dim hasFlag As Boolean = False
            For Each level In m_SelectLevels
                If beam.LevelId.ToString() = level.Id.ToString() Then
                    hasFlag = True
                End If
            Next
            If Not hasFlag Then
                Continue For
            End If
            Dim sideElemlist As List(Of IList(Of Element)) = GarsaFen.BeamToColumnClass.GetBeams(doc, beam, Nothing, 0.32808398950131235, "梁扣减容差 - 1英寸")
            Dim botElemlist As List(Of IList(Of Element)) = GarsaFen.BeamToColumnClass.GetBeams(doc, beam, Nothing, 0.0, "梁扣减容差 - 1英寸")
            For Each elemId In sideElemlist(0)

                Dim intId As Integer = elemId.Id.IntegerValue
                Dim hasElem As Boolean = False

                For Each ele1 In botElemlist(0)
                    If ele1.Id.IntegerValue = intId Then
                        hasElem = True
                        Exit For
                    End If
                Next

                If Not hasElem Then
                    Dim insp = New InspectR
                    insp.ElemId = elemId.Id
                    insp.reason = "梁未上柱检查"
                    Dim eleId2 = elemId.Parameter(CType(-1001383, BuiltInParameter)).AsElementId()
                    If eleId2 IsNot Nothing Then
                        insp.Level = eleId2
                    End If
                    insp.ElemName = elemId.Name
                    irs.Add(insp)
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' For wall-hosted instances in map indexes 8 and 9, reports those whose box top is more than
    ''' 0.0001 ft above the top of the host wall's box.
    ''' </summary>
    Private Sub OpeningHighWall(prg As ProgressClass)
        If (Not GFJC.Contains("开高翻边检查")) Then
            Return
        End If
        If Not prg.run Then
            Return
        End If
        nowCount = nowCount + 1
        prg.SetProgress("开高翻边检查", nowCount / allCount * 100)

        Dim vinPt = New Integer() {8, 9}

        '遍历楼层
        For Each elemId In m_SelectLevelInts
            Dim col = Me.AllElemCol.Item(elemId.ToString())

            For Each id3 In vinPt
                If col.ContainsKey(id3) = False Then
                    Continue For
                End If

                Dim yPtEles As List(Of ElementId) = col.Item(id3)
                For Each yPtEle In yPtEles
                    Dim vinPrt = doc.GetElement(yPtEle)

                    Dim famIns As FamilyInstance = CType(vinPrt, FamilyInstance)
                    Dim wall As Wall = TryCast(famIns.Host, Wall)

                    If TypeOf famIns.Host Is Wall Then
                        Dim bBox_prt = vinPrt.BoundingBox(doc.GetElement(vinPrt.OwnerViewId))
                        Dim Zup As Double = bBox_prt.Max.Z
                        Dim bBox_wall = wall.BoundingBox(doc.GetElement(wall.OwnerViewId))
                        Dim ZUp_wall As Double = bBox_wall.Max.Z

                        If Zup - ZUp_wall > 0.0001 Then
                            Dim insp = New InspectR
                            insp.ElemId = vinPrt.Id
                            insp.reason = "开高翻边检查"
                            insp.Level = vinPrt.LevelId
                            insp.ElemName = vinPrt.Name
                            irs.Add(insp)
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Cancel closes without running; findings already in irs are kept.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the three option boxes; nothing is stored until the next run saves them.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        CheckBox1.Checked = False
        CheckBox4.Checked = False
        CheckBox6.Checked = False
    End Sub

    ''' <summary>
    ''' Ticks all three option boxes; like the clear button, this is stored only by the next run.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        CheckBox1.Checked = True
        CheckBox4.Checked = True
        CheckBox6.Checked = True
    End Sub

    ''' <summary>
    ''' Opens the check-selection dialog inside an open transaction, so any document change made
    ''' while it is shown is committed when it closes. It shares this form's storage.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim frm As SelectFun = New SelectFun
        frm.Owner = Me
        frm.dataSaveStorage = dataSaveStorage

        Dim ts = New Transaction(doc, "int判断图标TransparentIcon")
        ts.Start()
        frm.ShowDialog()
        ts.Commit()
    End Sub

    ''' <summary>
    ''' Returns OK to the caller only when there are findings, whether from a run or from storage.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        If irs.Count <> 0 Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            MsgBox("恭喜！图纸合格！请继续审查！", , "提示信息")
        End If
    End Sub

    ''' <summary>
    ''' Builds a solid for an opening in its host. Curves come from the edges of an Opening's own
    ''' solid when hosted by a wall, or from the unstyled geometry of a FamilyInstance. Opening-type
    ''' elements with a host that is not a wall return Nothing. The curves are filtered, chained
    ''' into loops and extruded one wall width from the interior side face, and the union of the
    ''' extrusions is returned.
    ''' </summary>
    Function GetMCDSolid(mcdElem As Element) As Solid
        Dim hostElem As Element
        Dim colLineArc As Collection = Nothing
        If TypeOf mcdElem Is Opening Then
            hostElem = CType(mcdElem, Opening).Host

            If TypeOf hostElem Is Wall Then
                colLineArc = GetOpeningBoundary(mcdElem, CType(hostElem, Wall).Width)
            Else
                colLineArc = GetAppointLineArc(m_app.Application, mcdElem)
                Return Nothing
            End If
        Else
            hostElem = CType(mcdElem, FamilyInstance).Host
            colLineArc = GetAppointLineArc(m_app.Application, mcdElem)
        End If
        ' Removes curves as long as the wall width before chaining, so only the outline remains.
        FilterLineArc(colLineArc, hostElem)
        Dim colPt = GetDoorWindowCloseCurve(colLineArc)

        Dim caCol As CurveArrArray = New CurveArrArray()
        If colLineArc Is Nothing OrElse colLineArc.Count = 0 Then
            ' With no curves, a curtain wall element falls back to the curve loops of its curtain
            ' cells.
            If TypeOf mcdElem Is Wall Then '幕墙墙特殊处理
                If CType(doc.GetElement(mcdElem.GetTypeId()), WallType).Kind = WallKind.Curtain Then
                    Dim curtainGrid As CurtainGrid = CType(mcdElem, Wall).CurtainGrid
                    Dim curtainCells As List(Of CurtainCell) = curtainGrid.GetCurtainCells()
                    If curtainCells IsNot Nothing AndAlso curtainCells.Count > 0 Then
                        For Each cell In curtainCells
                            Try
                                For Each curveArr As CurveArray In cell.CurveLoops
                                    caCol.Append(curveArr)
                                Next
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                End If
            End If
        Else
            If colPt IsNot Nothing AndAlso colPt.Count > 0 Then
                Dim cloLine As CurveArray = New CurveArray()
                For Each cur As Curve In colPt
                    cloLine.Append(cur)
                Next
                caCol.Append(cloLine)
            End If
        End If

        Dim solidArr() As Solid = Nothing
        ' No interior face, as for a non-wall host, means no solid.
        Dim wallSideFace As Face = GetWallSideFace(hostElem)
        If wallSideFace Is Nothing Then Return Nothing
        Dim wallNormal As XYZ = wallSideFace.ComputeNormal(New UV(0.5, 0.5))
        For Each caIns As CurveArray In caCol
            Dim pointHost As Double = GetPointToFaceDistance(caIns(0).GetEndPoint(0), wallSideFace)
            Dim direction As XYZ = Nothing
            ' A loop starting on the interior face is extruded against the face normal, otherwise
            ' along it. A projection failure returns Integer.MaxValue, which selects the normal.
            If pointHost < 0.0001 Then
                direction = wallNormal.Negate()
            Else
                direction = wallNormal
            End If
            Dim loops As List(Of CurveLoop) = New List(Of CurveLoop)()
            For Each cloIns As CurveArray In GeometryMath.GetCloseCurveArr(caIns, False)
                loops.Add(GetCurveLoop(cloIns))
            Next
            Dim sd As Solid = Nothing
            Try
                sd = GeometryCreationUtilities.CreateExtrusionGeometry(loops, direction, CType(hostElem, Wall).Width)
            Catch ex As Exception
                Continue For
            End Try

            If sd Is Nothing Then
                Continue For
            End If
            ' The array grows by one slot per solid made; when none was made the function returns
            ' Nothing instead of a union.
            If solidArr Is Nothing Then
                ReDim solidArr(0)
            Else
                ReDim Preserve solidArr(solidArr.Length)
            End If
            solidArr(solidArr.Length - 1) = sd
        Next

        If solidArr Is Nothing OrElse solidArr.Length = 0 Then
            Return Nothing
        Else
            Return CPTCalc.Intersect.GetUnionSolid(solidArr.ToList())
        End If
    End Function

    ''' <summary>
    ''' Rebuilds a chain of curves as straight segments from a free starting end. For A (0,0)-(1,0)
    ''' and B (1,0)-(1,1), A's first point touches nothing in B, so the loop starts at (0,0): A
    ''' gives (0,0)-(1,0) and B gives (1,0)-(1,1). A reversed curve is walked toward its start point
    ''' instead. Arcs become chords.
    ''' </summary>
    Public Function GetCurveLoop(curveArr As CurveArray) As CurveLoop
        Dim lin As Curve = curveArr(0)
        Dim lin2 As Curve = curveArr(1)
        Dim pt1 As XYZ = lin.GetEndPoint(0)
        Dim pt2 As XYZ = lin.GetEndPoint(1)
        Dim pt3 As XYZ = lin2.GetEndPoint(0)
        Dim pt4 As XYZ = lin2.GetEndPoint(1)
        Dim pt_start As XYZ
        If RevitClass.IsSameXYZ(pt1, pt3) OrElse RevitClass.IsSameXYZ(pt1, pt4) Then
            pt_start = pt2
        Else
            pt_start = pt1
        End If
        Dim curveLoop As CurveLoop = New CurveLoop()
        For i As Integer = 0 To curveArr.Size - 1
            Dim lin3 As Curve = curveArr(i)

            Dim pt_F As XYZ = lin3.GetEndPoint(0)
            Dim pt_S As XYZ = lin3.GetEndPoint(1)
            If RevitClass.IsSameXYZ(pt_start, pt_F) Then
                curveLoop.Append(Line.CreateBound(pt_start, pt_S))
                pt_start = pt_S
            Else
                curveLoop.Append(Line.CreateBound(pt_start, pt_F))
                pt_start = pt_F
            End If
        Next

        Return curveLoop
    End Function


    ''' <summary>
    ''' Drops curves whose length is within 0.001 ft of the wall width and replaces the caller's
    ''' collection. Empty input or a non-wall host leaves it unchanged.
    ''' </summary>
    Public Shared Sub FilterLineArc(ByRef colLineArc As Collection, wall As Element)
        If colLineArc Is Nothing OrElse colLineArc.Count = 0 Then
            Return
        End If
        If TypeOf wall Is Wall Then
            Dim width As Double = CType(wall, Wall).Width
            Dim lineLength As Double = 0.0
            Dim colLineArc2 As Collection = New Collection()
            For Each curveIns As Curve In colLineArc
                lineLength = curveIns.Length
                If Math.Abs(lineLength - width) < 0.001 Then
                    Continue For
                End If
                colLineArc2.Add(curveIns)
            Next
            colLineArc = colLineArc2
        End If
    End Sub

    ''' <summary>
    ''' Orders the curves with SelecteCurves, then records for each curve the end that touches no
    ''' other curve. If exactly two free ends result, a closing line between them is added. An empty
    ''' input returns an empty collection.
    ''' </summary>
    Public Function GetDoorWindowCloseCurve(sourceCurve As Collection) As Collection
        Dim curCol As Collection = New Collection()
        If sourceCurve Is Nothing OrElse sourceCurve.Count = 0 Then
            Return curCol
        End If
        Dim selectCol As Collection = SelecteCurves(sourceCurve)
        Dim ptList As Collection = New Collection()
        For Each lineIn As Curve In selectCol
            Dim startPoint As XYZ = lineIn.GetEndPoint(0)
            Dim endPoint As XYZ = lineIn.GetEndPoint(1)
            Dim isSelecteStart As Boolean = False
            Dim isSelecteEnd As Boolean = False
            For Each curveItemIn As Curve In selectCol
                Dim startPoint2 As XYZ = curveItemIn.GetEndPoint(0)
                Dim endPoint2 As XYZ = curveItemIn.GetEndPoint(1)
                ' A curve identical to itself in either direction is not counted as a neighbour.
                If (startPoint.IsAlmostEqualTo(startPoint2) AndAlso endPoint.IsAlmostEqualTo(endPoint2)) OrElse (startPoint.IsAlmostEqualTo(endPoint2) AndAlso endPoint.IsAlmostEqualTo(startPoint2)) Then
                    Continue For
                End If
                If startPoint.IsAlmostEqualTo(startPoint2) OrElse startPoint.IsAlmostEqualTo(endPoint2) Then
                    isSelecteStart = True
                ElseIf endPoint.IsAlmostEqualTo(startPoint2) OrElse endPoint.IsAlmostEqualTo(endPoint2) Then
                    isSelecteEnd = True
                End If
                If isSelecteStart AndAlso isSelecteEnd Then
                    Exit For
                End If
            Next
            If isSelecteStart AndAlso isSelecteEnd Then
                curCol.Add(lineIn)
                Continue For
            End If
            If isSelecteStart Then
                ptList.Add(endPoint)
                curCol.Add(lineIn)
            Else
                ptList.Add(startPoint)
                curCol.Add(lineIn)
            End If
        Next
        If ptList.Count = 2 Then
            ' VB Collection indexes start at 1, so these are the two recorded free ends.
            Dim pt10 As XYZ = ptList.Item(1)
            Dim pt20 As XYZ = ptList.Item(2)
            Dim line20 As Line = Line.CreateBound(pt10, pt20)
            curCol.Add(line20)
        End If
        Return curCol
    End Function

    ''' <summary>
    ''' Returns the first interior side face of a wall that resolves to a face, or Nothing for other
    ''' elements.
    ''' </summary>
    Public Function GetWallSideFace(elem As Element) As Face
        Dim wallSideFace As Face = Nothing
        If TypeOf elem Is Wall Then
            Dim hostWall As Wall = CType(elem, Wall)
            Dim sf As List(Of Reference) = Nothing
            sf = HostObjectUtils.GetSideFaces(hostWall, ShellLayerType.Interior)
            If sf IsNot Nothing AndAlso sf.Count > 0 Then
                For Each refer As Reference In sf
                    wallSideFace = CType(hostWall.GetGeometryObjectFromReference(refer), Face)
                    If wallSideFace IsNot Nothing Then
                        Exit For
                    End If
                Next
            End If
        End If
        Return wallSideFace
    End Function

    ''' <summary>
    ''' Grows a collection of connected curves. The first item seeds it, and each pass over the
    ''' source adds at most one curve that shares an endpoint with a collected curve and is not a
    ''' copy of one. The number of passes equals the number of source curves.
    ''' </summary>
    Public Function SelecteCurves(sourceCurve As Collection) As Collection
        Dim newCurve As Collection = New Collection()
        Dim num As Integer = sourceCurve.Count
        For i As Integer = 1 To num
            For Each Item As Curve In sourceCurve
                If newCurve.Count = 0 Then
                    newCurve.Add(Item)
                    Continue For
                End If
                Dim startPoint As XYZ = Item.GetEndPoint(0)
                Dim endPoint As XYZ = Item.GetEndPoint(1)
                Dim isSelecteStart As Boolean = False
                Dim isSelecteEnd As Boolean = False
                For Each itemIn As Curve In newCurve
                    Dim startPoint2 As XYZ = itemIn.GetEndPoint(0)
                    Dim endPoint2 As XYZ = itemIn.GetEndPoint(1)
                    ' A curve matching a collected one end for end is treated as already
                    ' collected, so it is not added again.
                    If (startPoint.IsAlmostEqualTo(startPoint2) AndAlso endPoint.IsAlmostEqualTo(endPoint2)) OrElse (startPoint.IsAlmostEqualTo(endPoint2) AndAlso endPoint.IsAlmostEqualTo(startPoint2)) Then
                        isSelecteStart = False
                        isSelecteEnd = False
                        Exit For
                    End If
                    If startPoint.IsAlmostEqualTo(startPoint2) OrElse startPoint.IsAlmostEqualTo(endPoint2) Then
                        isSelecteStart = True
                    ElseIf endPoint.IsAlmostEqualTo(startPoint2) OrElse endPoint.IsAlmostEqualTo(endPoint2) Then
                        isSelecteEnd = True
                    End If
                Next
                If isSelecteStart OrElse isSelecteEnd Then
                    newCurve.Add(Item)
                    Exit For
                End If
            Next
        Next
        Return newCurve
    End Function

    ''' <summary>
    ''' Only Opening elements give edges; edges as long as the given width, within 0.001 ft, are
    ''' left out, and other elements return an empty collection.
    ''' </summary>
    Public Function GetOpeningBoundary(hole As Element, width As Double) As Collection
        Dim lineCol As Collection = New Collection()
        If TypeOf hole Is Opening Then
            Dim solid As Solid = GetSolid(hole)
            Dim edgeArr As EdgeArray = solid.Edges
            If edgeArr IsNot Nothing AndAlso edgeArr.Size > 0 Then
                For Each edgeIn As Edge In edgeArr
                    Dim lineIn As Curve = edgeIn.AsCurve()
                    If Math.Abs(lineIn.Length - width) < 0.001 Then
                        Continue For
                    End If
                    lineCol.Add(lineIn)
                Next
            End If
        End If
        Return lineCol
    End Function

    ''' <summary>
    ''' Face.Project returns Nothing when the point does not project onto the face; that case is
    ''' reported as Integer.MaxValue so callers see it as far away.
    ''' </summary>
    Public Function GetPointToFaceDistance(point As XYZ, face As Face) As Double
        Dim intersectionResult As IntersectionResult = face.Project(point)
        If intersectionResult Is Nothing Then
            Return Integer.MaxValue
        Else
            Return intersectionResult.Distance
        End If
    End Function

    ''' <summary>
    ''' Reads geometry including non-visible objects at undefined detail level and searches it for a
    ''' solid.
    ''' </summary>
    Public Function GetSolid(elem As Element) As Solid
        Dim solidResult As Solid = Nothing
        Dim opt As Options = New Options()
        opt.IncludeNonVisibleObjects = True
        opt.DetailLevel = ViewDetailLevel.Undefined
        Dim geoElem As GeometryElement = elem.Geometry(opt)
        If geoElem Is Nothing Then
            Return Nothing
        Else
            solidResult = GetSolidFromGeometryObject(geoElem)
            Return solidResult
        End If
    End Function

    ''' <summary>
    ''' Depth-first search for the first solid with faces and a volume of at least
    ''' 0.0032808398950131233 cubic feet, descending into instance geometry. If nothing qualifies,
    ''' the last value assigned is returned, which may be a small solid or Nothing.
    ''' </summary>
    Public Function GetSolidFromGeometryObject(geoElem As GeometryElement) As Solid
        Dim solid As Solid = Nothing
        For Each geoIn As GeometryObject In geoElem
            If TypeOf geoIn Is Solid Then
                solid = CType(geoIn, Solid)
                If solid IsNot Nothing AndAlso solid.Faces.Size > 0 Then
                    If Math.Abs(solid.Volume) < 0.0032808398950131233 Then
                        Continue For
                    End If
                    Return solid
                End If
            Else
                If TypeOf geoIn Is GeometryInstance Then
                    Dim instance As GeometryInstance = CType(geoIn, GeometryInstance)
                    Dim geoElemIns As GeometryElement = instance.GetInstanceGeometry()
                    solid = GetSolidFromGeometryObject(geoElemIns)
                    If solid IsNot Nothing AndAlso solid.Faces.Size > 0 AndAlso Math.Abs(solid.Volume) >= 0.0032808398950131233 Then
                        Return solid
                    End If
                End If
            End If
        Next
        Return solid
    End Function

    ''' <summary>
    ''' Collects line and arc geometry without a positive graphics style id, including curves inside
    ''' nested instances, into a new Collection.
    ''' </summary>
    Public Function GetAppointLineArc(app As Autodesk.Revit.ApplicationServices.Application, elm As Element) As Collection
        Dim opt As Options = New Options With {
            .IncludeNonVisibleObjects = True,
            .ComputeReferences = True
        }
        Dim geoElem As GeometryElement = elm.Geometry(opt)
        Dim curveArr As Collection = New Collection()
        GetAppointLineArcFromGeometryObject(geoElem, curveArr)
        Return curveArr
    End Function

    Public Sub GetAppointLineArcFromGeometryObject(geoElem As GeometryElement, ByRef colLineArc As Collection)
        For Each geoIn As GeometryObject In geoElem
            If TypeOf geoIn Is Line Then
                GetLineArcStyleIdIsNull(geoIn, True, colLineArc)
            ElseIf TypeOf geoIn Is Arc Then
                GetLineArcStyleIdIsNull(geoIn, False, colLineArc)
            ElseIf TypeOf geoIn Is GeometryInstance Then
                Dim instance As GeometryInstance = CType(geoIn, GeometryInstance)
                Dim geoElemIns As GeometryElement = instance.GetInstanceGeometry()
                GetAppointLineArcFromGeometryObject(geoElemIns, colLineArc)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Curves whose GraphicsStyleId is Nothing or not positive are added; curves carrying a real
    ''' style are skipped.
    ''' </summary>
    Public Sub GetLineArcStyleIdIsNull(geometryObj As GeometryObject, isLine As Boolean, ByRef colLineArc As Collection)
        Dim gsoid As ElementId = geometryObj.GraphicsStyleId
        If gsoid Is Nothing OrElse Not (gsoid.IntegerValue > 0) Then
            If isLine Then
                colLineArc.Add(CType(geometryObj, Curve))
            Else
                colLineArc.Add(CType(geometryObj, Curve))
            End If
        End If
    End Sub

    ''' <summary>
    ''' isJion gates the join and unjoin steps; the other three gate the thickness, width and
    ''' distance tests in getMissElem. All start True and are public, so a caller can change them
    ''' before a run.
    ''' </summary>
    Public isJion As Boolean = True
    Public ischeckWallThick As Boolean = True
    Public ischeckHoleWidth As Boolean = True
    Public IscheckHoleDistance As Boolean = True
    ''' <summary>
    ''' Must be set before Init and before the form loads; it is also handed to the SelectFun
    ''' dialogs.
    ''' </summary>
    Public dataSaveStorage As DataSaveInDataStorage

    ''' <summary>
    ''' Completeness check names: a check in this group runs only if its name is present. GetSel
    ''' replaces the list from storage, UpdateSel saves it, and its count feeds allCount.
    ''' </summary>
    Public Shared QLJC As List(Of String) = New List(Of String) From { _
        "漏缺检查", _
        "房间包含门检查", _
        "缺少士字层检查", _
        "检查项4", _
        "检查项5", _
        "坐垫检查", _
        "砌筑砖检查"
        }

    ''' <summary>
    ''' On load, a SelectFun instance sharing the storage runs SetCheck inside a transaction, so any
    ''' document change it makes is committed.
    ''' </summary>
    Private Sub InspectDocumentExFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim frm As SelectFun = New SelectFun
        frm.dataSaveStorage = dataSaveStorage

        Dim ts = New Transaction(doc, "int判断图标TransparentIcon")
        ts.Start()
        frm.SetCheck()
        ts.Commit()

    End Sub

    ''' <summary>
    ''' One finding: level, element, element name and reason text. SetIrs stores these four as a
    ''' comma list and GetIrs restores them by position.
    ''' </summary>
    Public Class InspectR
        Public Level As ElementId
        Public ElemName As String
        Public ElemId As ElementId
        Public reason As String
    End Class

    ''' <summary>
    ''' Geometry check names; handled the same way as QLJC by GetSel, UpdateSel and the progress
    ''' count.
    ''' </summary>
    Public Shared GFJC As List(Of String) = New List(Of String) From { _
        "构件绑定检查", _
        "梁上开洞检查", _
        "梁未与墙柱上侧齐检查", _
        "构件固定位置检查", _
        "构件伸入基础检查", _
        "开高翻边检查", _
        "梁未上柱检查", _
        "剪力墙未上柱检查", _
        "楼板标高检查", _
        "筏板板厚及标高检查"
        }
End Class
