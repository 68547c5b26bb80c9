' Writes a list of FloorLevel records into the Revit document as levels, then rebuilds the floor
' manager from what the model now holds. SaveRvtFloor passes the list, with a new instance, to
' RevitCommandManager, and ChangeModel receives it as args(0). ChangeModel first switches to an
' elevation view and rejects duplicate names. It then runs one transaction that deletes
' unreferenced levels and moves or creates the rest, and a second that makes floor plan views,
' saving after each. Finally GetFloorList reads the levels back into numbered FloorLevel objects
' through AddListLevel's ordered insertion, and these replace m_DbM.FloorManager.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Mechanical
Imports CxFmDB
Imports CxFmCommon
Imports CxFmRevitBase
Imports RevitLibIxreVik

Public Class FloorOperationForRvt
    Implements IModelUpdata
    ''' <summary>
    ''' Friend, so code outside this assembly goes through SaveRvtFloor rather than building the
    ''' updater itself.
    ''' </summary>
    Friend Sub New()

    End Sub

    ''' <summary>
    ''' The list sent here is the object ChangeModel reads as args(0), and its items get new element
    ''' ids written into them during the update.
    ''' </summary>
    Public Shared Sub SaveRvtFloor(levels As List(Of FloorLevel))
        Call RevitCommandManager.SendCommand(New FloorOperationForRvt(), levels)
    End Sub

    Public Sub ChangeModel(app As UIApplication, ParamArray args() As Object) Implements IModelUpdata.ChangeModel
        '设置激活视图
        Call ChangeActiveView(app)

        Dim levels As List(Of FloorLevel) = args(0)
        ' Finds the first name used by more than one item; any duplicate stops the whole update
        ' before the document is touched.
        Dim result = levels.GroupBy(Function(f) f.Name).Where(Function(g) g.Count > 1).FirstOrDefault

        If result IsNot Nothing Then
            Dim msg As Object = "楼层名称重复: " + result.Key
            System.Windows.Forms.MessageBox.Show(msg)
            Exit Sub
        End If

        ' If the level update fails, this transaction is rolled back and Exit Sub skips both
        ' saves, the view step and the floor manager rebuild.
        Dim ts As New Transaction(m_doc, "创建标高")
        Try
            ts.Start()
            '更改标高
            Call UpdateLevels(levels)
            ts.Commit()
        Catch ex As Exception
            If ts.HasStarted() Then ts.RollBack()
            MsgBox(ex.Message & ex.StackTrace)
            Exit Sub
        End Try
        ' Saving here keeps the level changes even if the following view transaction rolls back.
        m_doc.Save()

        '设置标高扩展属性
        Using st As New Transaction(m_doc, "设置标高扩展属性")
            Try
                st.Start()
                Call UpdateLevelProperty(levels)
                st.Commit()
            Catch ex As Exception
                st.RollBack()
                MsgBox(ex.Message & ex.StackTrace)
            End Try
        End Using
        m_doc.Save()

        '更新楼层管理
        Dim listInfo As List(Of CxFmDB.FloorLevel) = GetFloorList()
        ' The manager is rebuilt from the model instead of the input list, so it carries the
        ' element ids and elevations Revit actually holds.
        m_DbM.FloorManager = New FloorManager(listInfo)
    End Sub

    Private Sub UpdateLevelProperty(floorLevels As List(Of FloorLevel))
        ' A null or empty list does nothing; only each item's ElementId is visited, so an
        ' interfloor's upper level (NextElementId) gets no plan view here.
        If floorLevels IsNot Nothing AndAlso floorLevels.Count > 0 Then
            For Each item In floorLevels
                Dim elem = m_doc.GetElement(New ElementId(item.ElementId))
                If elem IsNot Nothing AndAlso elem.IsValidObject Then
                    Call SetLevelProperty(elem, item)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 更改标高
    ''' </summary>
    ''' <param name="levels"></param>
    Private Function UpdateLevels(ByRef levels As List(Of FloorLevel)) As Boolean
        ' The order matters: unreferenced levels are deleted first, then survivors get a "_"
        ' suffix so that renaming one level to a name another still carries does not clash. For
        ' example, level B can take the name "F1" while level A is temporarily "F1_". The Finally
        ' block then strips the suffix.
        Dim rvtLevelList As IList(Of Element) = Nothing

        '删除Revit标高
        rvtLevelList = DeleteRvtLevels(levels)
        '更改标高名称
        Call ChangeRvtLevelName(rvtLevelList, True)
        '添加标高
        Try
            For Each item In levels
                Dim levelEle = m_doc.GetElement(New ElementId(item.ElementId))
                Dim levelElevation As Double = item.Level
                If levelEle IsNot Nothing AndAlso TypeOf levelEle Is Level Then
                    ' Input elevations are in metres and Revit stores feet, so 3.0 m becomes 3.0 /
                    ' 0.3048 ≈ 9.8425 ft.
                    levelEle.Parameter(BuiltInParameter.LEVEL_ELEV).Set(levelElevation / 0.3048)
                    levelEle.Name = item.GetRevitName()
                    levelEle.Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY).Set(1)
                Else
                    levelEle = RevitVersionClass.NewLevel(m_doc, levelElevation / 0.3048)
                    ' The new id is written back into the caller's item (the list is shared),
                    ' which is how UpdateLevelProperty finds this level in the next transaction.
                    item.ElementId = levelEle.Id.IntegerValue
                    levelEle.Name = item.GetRevitName()
                    levelEle.Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY).Set(1)
                End If


                ' An interfloor owns two Revit levels: its own at Level and an upper one at
                ' TopLevel, named with GetRevitName(False) and tracked through NextElementId.
                If item.IsInterFloor Then
                    Dim nextLevelEle = m_doc.GetElement(New ElementId(item.NextElementId))
                    levelElevation = item.TopLevel
                    If nextLevelEle IsNot Nothing AndAlso TypeOf nextLevelEle Is Level Then
                        nextLevelEle.Parameter(BuiltInParameter.LEVEL_ELEV).Set(levelElevation / 0.3048)
                        nextLevelEle.Name = item.GetRevitName(False)
                        nextLevelEle.Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY).Set(1)
                    Else
                        nextLevelEle = RevitVersionClass.NewLevel(m_doc, levelElevation / 0.3048)
                        item.NextElementId = nextLevelEle.Id.IntegerValue
                        nextLevelEle.Name = item.GetRevitName(False)
                        nextLevelEle.Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY).Set(1)
                    End If

                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on success and failure alike; TrimEnd removes every trailing underscore, so
            ' levels renamed in the loop are also passed through it.
            Call ChangeRvtLevelName(rvtLevelList, False)
        End Try

        Return True
    End Function

    ''' <param name="element"></param>
    ''' <param name="floorItem"></param>
    Private Sub SetLevelProperty(element As Element, floorItem As FloorLevel)
        '生成楼层平面
        Call UpdateViewFloorPlan(element, True)
    End Sub

    ''' <summary>
    ''' 设置为立面
    ''' </summary>
    ''' <param name="app"></param>
    Private Sub ChangeActiveView(app As UIApplication)
        ' Prefers an existing elevation view that has a crop box; only when none exists does it
        ' create a section from the first elevation view family type.
        Dim actView = app.ActiveUIDocument.ActiveView
        Dim fc = New FilteredElementCollector(m_doc)
        Dim views = fc.OfClass(GetType(ViewSection))
        Dim viewSections = From v In views Where DirectCast(v, View).ViewType = ViewType.Elevation AndAlso v.IsValidObject AndAlso DirectCast(v, View).CropBox IsNot Nothing
        If viewSections IsNot Nothing AndAlso viewSections.Count > 0 Then
            app.ActiveUIDocument.ActiveView = viewSections.FirstOrDefault
        Else
            fc = New FilteredElementCollector(m_doc)
            Dim viewTypeElems = fc.OfClass(GetType(ViewFamilyType))
            Dim viewTypeElemSection = viewTypeElems.FirstOrDefault(Function(vt) DirectCast(vt, ViewFamilyType).ViewFamily = ViewFamily.Elevation)
            If viewTypeElemSection IsNot Nothing Then
                Dim newSection As ViewSection = Nothing
                ' This transaction is committed in Finally even when CreateSection throws;
                ' newSection then stays Nothing and the active view is left unchanged.
                Dim ts As New Transaction(m_doc, "创建立面")
                Try
                    ts.Start()
                    newSection = ViewSection.CreateSection(m_doc, viewTypeElemSection.Id, New BoundingBoxXYZ())
                Catch ex As Exception

                Finally
                    ts.Commit()
                End Try
                If newSection IsNot Nothing Then
                    app.ActiveUIDocument.ActiveView = newSection
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 将Revit标高转换为FloorLevel
    ''' </summary>
    ''' <param name="i"></param>
    ''' <param name="floorDefi"></param>
    ''' <returns></returns>
    Private Shared Function GetFloorLevelFromRvtLevel(i As Integer, floorDefi As FloorDefinition) As FloorLevel
        ' Heights come out in millimetres and elevations in metres. For example, a level at 3.2808
        ' ft with the next at 13.1234 ft gives (9.8426 × 304.8) ≈ 3000.0 mm height and 3.2808 ×
        ' 304.8 / 1000 ≈ 1.0 m elevation.
        Dim rvtLevel = DirectCast(m_doc.GetElement(floorDefi.mElementId), Level)
        Dim nextFl = RevitFloorClass.GetNextFloorLevel(m_doc, rvtLevel)
        Dim interfloorHight As Double = 0.0
        If nextFl IsNot Nothing Then
            interfloorHight = (nextFl.Elevation - rvtLevel.Elevation) * 304.8
            interfloorHight = Math.Round(interfloorHight, 3)

        End If
        Dim newLevel = FloorLevel.CreateFloorLevel(i, interfloorHight, Math.Round(rvtLevel.Elevation * 304.8 / 1000, 3))
        ' Floor 1 is marked as the first floor; if no level lies above it, its height falls back
        ' to 3000.
        If i = 1 Then
            newLevel.IsFirstFloor = True
            If interfloorHight = 0.0 Then newLevel.Height = 3000.0
        End If
        newLevel.Name = rvtLevel.Name
        newLevel.ElementId = rvtLevel.Id.IntegerValue
        Return newLevel
    End Function

    ''' <summary>
    ''' 获取所有楼层信息
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetFloorList() As List(Of FloorLevel)
        Dim resultList As New List(Of FloorLevel)
        Dim levelList = RevitFloorClass.GetFloorLevels(m_doc)
        Dim rvtLevelListDefi = (From x In levelList Select New FloorDefinition With {.mElementId = x.Id, .mName = x.Name, .mElevation = x.Elevation}).ToList
        ' num counts levels, in the order GetFloorLevels returns them, up to and including the
        ' first one whose elevation is at or above zero.
        Dim num As Integer = 0
        For Each item In rvtLevelListDefi
            num += 1
            If item.mElevation >= 0.0 Then
                Exit For
            End If
        Next
        If rvtLevelListDefi IsNot Nothing Then
            ' Numbering starts at 1 - num and skips zero. Levels at -6, -3, 0 and 3.5 m give num =
            ' 3, so they become floors -2, -1, 1 and 2. If every level is negative, num equals the
            ' count and the last level becomes floor 1.
            Dim i = 1 - num
            For Each item In rvtLevelListDefi
                If i = 0 Then i += 1
                Dim floorItem = GetFloorLevelFromRvtLevel(i, item)
                If floorItem Is Nothing Then Continue For
                Call AddListLevel(resultList, floorItem)
                i += 1
            Next

        End If

        Return resultList
    End Function

    Private Shared Sub AddListLevel(ByRef list As List(Of FloorLevel), f As FloorLevel)
        ' Non-interfloor items are kept sorted by FloorId: appended after the last, put in front
        ' of the first, or inserted between neighbours. An id equal to one already present matches
        ' no branch and is not added.
        If list.Count = 0 Then
            list.Add(f)
        Else
            If Not f.IsInterFloor Then
                If f.FloorId > list(list.Count - 1).FloorId Then
                    list.Add(f)
                ElseIf f.FloorId < list(0).FloorId Then
                    list.Insert(0, f)
                Else
                    For i = 0 To list.Count - 2
                        If f.FloorId > list(i).FloorId AndAlso f.FloorId < list(i + 1).FloorId Then
                            list.Insert(i + 1, f)
                            Exit For
                        End If
                    Next
                End If
            Else
                ' Interfloor items are placed after the entry whose Num equals their ParentNum.
                ' interf holds every entry with that Num, and count is how many follow the first
                ' such entry. When count is zero the item goes directly after it; otherwise it is
                ' ordered among those entries by InterFloorNum, then by FloorId.
                Dim interf = (From l In list Where l.Num = f.ParentNum).ToList
                For i As Integer = 0 To list.Count - 1
                    If list(i).Num = f.ParentNum Then
                        Dim count = interf.Count - 1
                        If count = 0 Then
                            list.Insert(i + 1, f)
                            Exit For
                        Else
                            If f.InterFloorNum > list(i + count).InterFloorNum Then
                                list.Insert(i + count + 1, f)
                                Exit For
                            ElseIf f.InterFloorNum < list(i + 1).InterFloorNum Then
                                list.Insert(i + 1 + 1, f)
                                Exit For
                            Else
                                For j = i + 1 To i + count
                                    If f.FloorId > list(j).FloorId AndAlso f.FloorId < list(j + 1).FloorId Then
                                        list.Insert(j + 1, f)
                                        Exit Sub
                                    End If
                                Next
                            End If
                        End If
                    End If

                Next
            End If

        End If
    End Sub

    Private Shared Sub GetRevitInnerFloor(ByRef resultList As List(Of FloorLevel))
        Dim collector = New FilteredElementCollector(m_doc)
        Dim levelList As IList(Of Element) = collector.OfClass(GetType(Level)).ToElements
        Dim levelDic As New Dictionary(Of Integer, FloorLevel)
        For Each item In resultList
            levelDic.Add(item.FloorId, item)
        Next
        Dim listInnerFloor As New List(Of FloorLevel)
        Dim levelDictionary As New Dictionary(Of Integer, List(Of Level))
        If levelList IsNot Nothing Then
            For Each item In levelList
                Dim propValue = RevitDBOClass.GetPropertyValue(item, "夹层", m_doc)
                If String.IsNullOrEmpty(propValue) Then Continue For
                Dim levelFloorNums = propValue.Split(","c)
                If levelFloorNums.Length = 0 Then Continue For
                If String.IsNullOrEmpty(levelFloorNums(0)) Then Continue For
                Dim floorId As Integer = Nothing
                If Integer.TryParse(levelFloorNums(0), floorId) AndAlso floorId <> 0 Then
                    If Not levelDictionary.ContainsKey(floorId) Then levelDictionary.Add(floorId, New List(Of Level))
                    levelDictionary(floorId).Add(item)
                End If
            Next
        End If
        For Each item In levelDictionary
            If item.Value.Count <> 2 Then
                Continue For
            End If
            Dim parentNum = RegexClass.GetParentFloorNum(item.Key)
            Dim interFloorNum1 = RevitDBOClass.GetPropertyValue(item.Value(0), "夹层", m_doc)
            Dim interFloorNum2 = RevitDBOClass.GetPropertyValue(item.Value(1), "夹层", m_doc)
            Dim valueStr = interFloorNum1
            Dim valueInt As Integer = Nothing
            Dim interfloorLevel As FloorLevel
            If Integer.TryParse(valueStr, valueInt) Then
                Dim evlevation = Math.Round(item.Value(1).Elevation * 0.3048, 3)
                interfloorLevel = FloorLevel.CreateInterFloorLevel(levelDic(parentNum), interFloorNum2, evlevation)
                interfloorLevel.ElementId = item.Value(1).Id.IntegerValue
                interfloorLevel.NextElementId = item.Value(0).Id.IntegerValue
            Else
                Dim evlevation = Math.Round(item.Value(0).Elevation * 0.3048, 3)
                interfloorLevel = FloorLevel.CreateInterFloorLevel(levelDic(parentNum), interFloorNum1, evlevation)
                interfloorLevel.ElementId = item.Value(0).Id.IntegerValue
                interfloorLevel.NextElementId = item.Value(1).Id.IntegerValue
            End If

            Call AddListLevel(resultList, interfloorLevel)
        Next
    End Sub

    ''' <summary>
    ''' 删除Revit标高
    ''' </summary>
    ''' <param name="levels"></param>
    Private Function DeleteRvtLevels(levels As List(Of FloorLevel)) As IList(Of Element)
        Dim rvtLevelList As IList(Of Element) = Nothing
        Dim collector = New FilteredElementCollector(m_doc)
        rvtLevelList = collector.OfClass(GetType(Level)).ToElements
        Dim rvtLevelCount = rvtLevelList.Count
        ' The ids to keep are every non-zero ElementId plus the NextElementId of each interfloor;
        ' a zero id means the item has no Revit level yet.
        Dim rvtLevelHashCode As IEnumerable(Of Integer) = (From l In levels Where l.ElementId <> 0 Select l.ElementId).Concat(From l In levels Where l.IsInterFloor AndAlso l.NextElementId <> 0 Select l.NextElementId)
        Dim resultLevels = (From l In rvtLevelList Where Not rvtLevelHashCode.Contains(l.Id.IntegerValue)).ToList
        For nInt As Integer = 0 To resultLevels.Count - 1
            '判断是否含有楼层中为删除的标高
            Dim item = resultLevels(nInt)
            ' When every Revit level is unreferenced, the last one is not deleted but handed to
            ' the first-floor item as its ElementId, so the update reuses it. For example, with 3
            ' model levels and only new items, 2 are deleted and the third is kept.
            If nInt = resultLevels.Count - 1 AndAlso rvtLevelCount = resultLevels.Count Then
                Dim fLevel = (From l In levels Where l.IsFirstFloor).FirstOrDefault
                If fLevel IsNot Nothing Then fLevel.ElementId = item.Id.IntegerValue
            Else
                m_doc.Delete(item.Id)
                ' Removing deleted levels keeps the returned list to survivors only, which is the
                ' set that receives and later loses the "_" suffix.
                rvtLevelList.Remove(item)
            End If


        Next
        Return rvtLevelList
    End Function

    ''' <summary>
    ''' 更改Revit标高的名称
    ''' </summary>
    ''' <param name="levelList"></param>
    ''' <param name="isAddChar"></param>
    Private Sub ChangeRvtLevelName(levelList As IList(Of Element), isAddChar As Boolean)
        For Each item In levelList
            ' Entries that are null or no longer valid are skipped so renaming never touches a
            ' deleted element.
            If item Is Nothing OrElse Not item.IsValidObject Then
                Continue For
            End If
            If isAddChar Then
                item.Name += "_"

            Else
                item.Name = item.Name.TrimEnd("_"c)
            End If

        Next
    End Sub

    ''' <summary>
    ''' 处理楼层平面
    ''' </summary>
    ''' <param name="element">revit楼层标高element</param>
    ''' <param name="isAdd">是否是添加楼层</param>
    Private Sub UpdateViewFloorPlan(element As Element, isAdd As Boolean)
        '获取视图族中的楼层平面
        Dim fc As New FilteredElementCollector(m_doc)
        ' Only view family types whose family is FloorPlan are used, and the first of them is the
        ' type for any plan created.
        Dim viewTypes = fc.OfClass(GetType(ViewFamilyType))
        Dim vvtTypeNew = From elem In viewTypes Select New With {.elem = elem, .type = DirectCast(elem, ViewFamilyType)}
        Dim viewFamTypePlan = (From e In vvtTypeNew Where e.type.ViewFamily = ViewFamily.FloorPlan).Select(Function(e) e.type)
        '构建所有视图平面
        Dim listVp = RevitFloorClass.GetFloorViewPs(m_doc, element)
        ' When isAdd is True, a plan is created only if the level has none, so repeated saves do
        ' not duplicate views. When isAdd is False, every plan of the level is deleted; a Nothing
        ' result from GetFloorViewPs does nothing.
        If listVp IsNot Nothing Then
            If isAdd AndAlso listVp.Count = 0 Then
                ViewPlan.Create(m_doc, viewFamTypePlan.First.Id, element.Id)
            ElseIf Not isAdd AndAlso listVp.Count > 0 Then
                For Each item In listVp
                    m_doc.Delete(item.Id)
                Next
            End If
        End If
    End Sub
End Class
