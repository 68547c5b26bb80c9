' Adds annotations to a stair plan view and records which element ids belong to each component
' group. GetViewSet fills the group dictionary from the view's elements by class name and returns
' the ids of the groups the user chose to show. DrawWinDoor, DrawStairsPath and DrawRoomTag then
' add their tags to that same dictionary and to the shown-id list IdCol1. DrawWinDoor relies on
' the "门" and "窗" entries that GetViewSet creates, and DrawStairsPath needs a "楼梯" entry to be
' present already. DrawSpotElevation places spot elevations on one staircase's boards and
' landings, choosing them by comparing each stair's base level with the current level and the next
' level up.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports BaseFucClass
Imports BaseWindowClass
Imports GeometryClass.GeoemtryClass
Imports GeometryClass
Imports CreateStairsFrm
Imports System.Windows.Forms
Imports RevitLibIxreVik
Imports TeighaNet.TeighaBase
Partial Public Class CreateStairPlanfrm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Tags the rooms visible in the view using the style picked in RoomTagCom, and registers both
    ''' rooms and tags in InfDic. InfDic.Add throws if "房间" or "房间名称" is already a key, so this can
    ''' run only once per dictionary. Any other combo selection leaves the rooms untagged and adds
    ''' nothing to IdCol1, though both keys are still registered.
    ''' </summary>
    Private Sub DrawRoomTag(Viewpm As ViewPlan, EleShowList As List(Of String),
                            ByRef InfDic As Dictionary(Of String, List(Of ElementId)), ByRef IdCol1 As List(Of ElementId))


        '添加房间标记构件
        Dim CodeStr As String = RoomTagCom.SelectedItem.ToString
        '隐藏房间构件
        Dim cates = doc.Settings.Categories
        Dim SelectCate As Category = cates.Item(BuiltInCategory.OST_RoomInteriorFill)
        RevitVersionClass.SetVisibility(Viewpm, SelectCate, False)

        Dim RoomTagIds = New List(Of ElementId)
        ' The collector is limited to elements in Viewpm, and the TypeOf filter keeps only Room
        ' instances from the rooms category.
        Dim RoomIds = (From ele As Element In New FilteredElementCollector(doc, Viewpm.Id).
                        OfCategory(BuiltInCategory.OST_Rooms) Where TypeOf ele Is Room Select ele.Id).ToList()
        InfDic.Add("房间", RoomIds)
        ' The empty list is registered before TagRoom fills it. Because the dictionary holds the
        ' same list object, the tags that TagRoom adds afterwards appear under "房间名称" as well.
        InfDic.Add("房间名称", RoomTagIds)

        ' The two branches differ only in the CodeStr handed to TagRoom, which selects the tag
        ' variant.
        If CodeStr = "显示房间名称-带面积" Then
            TagRoom(RoomIds, Viewpm, doc, RoomTagIds, CodeStr)

            ' Tags always join the shown list, but rooms join it only when the "房间" group is
            ' selected.
            IdCol1.AddRange(RoomTagIds)
            If EleShowList.Contains("房间") Then
                IdCol1.AddRange(RoomIds)
            End If
        ElseIf CodeStr = "显示房间名称-不带面积" Then

            TagRoom(RoomIds, Viewpm, doc, RoomTagIds, CodeStr)

            IdCol1.AddRange(RoomTagIds)
            If EleShowList.Contains("房间") Then
                IdCol1.AddRange(RoomIds)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws path lines for the given stairs, then tags every run of each stairs that has a "底部标高"
    ''' parameter, placing the tag at the middle of the run's path.
    ''' </summary>
    Private Sub DrawStairsPath(Viewpm As ViewPlan, EleShowList As List(Of String), runList As List(Of Autodesk.Revit.DB.Architecture.Stairs),
                               ByRef InfDic As Dictionary(Of String, List(Of ElementId)), ByRef IdCol1 As List(Of ElementId))

        Dim StairsIds = (From tem As Autodesk.Revit.DB.Architecture.Stairs In runList Select tem.Id).ToList
        Dim PathIds As List(Of ElementId) = MethodPublicClass.DrawStairsPath(doc, StairsIds, Viewpm)


        Dim PathTagList As List(Of IndependentTag) = New List(Of IndependentTag)

        ' This uses the indexer rather than Add, so "楼梯" must already be a key or a
        ' KeyNotFoundException is thrown.
        InfDic("楼梯").AddRange(PathIds)
        If EleShowList.Contains("楼梯") Then

            IdCol1.AddRange(PathIds)
        End If

        ' Stairs without a "底部标高" parameter get path lines but no tags.
        For Each StaId In (From f As Element In runList Where f.GetParameters("底部标高").Count > 0 Select f.Id)
            Dim sta As Autodesk.Revit.DB.Architecture.Stairs = doc.GetElement(StaId)
            For Each runId As ElementId In sta.GetStairsRuns()
                Dim run As StairsRun = doc.GetElement(runId)




                ' Only the first curve of the run's path is used, and First throws if the path is
                ' empty.
                Dim CurLine = run.GetStairsPath().ToList().First()
                Dim pstar = CurLine.GetEndPoint(0)
                Dim pend = CurLine.GetEndPoint(1)

                Dim PathTag As IndependentTag = Nothing
                ' Failures are swallowed. If creation fails, PathTag stays Nothing and the run is
                ' skipped. If the tag was created but setting the leader parameter failed, the tag
                ' is still kept.
                Try
                    ' The tag point is the midpoint of the curve's ends; for example, ends (0,0,0)
                    ' and (10,4,2) give (5,2,1).
                    PathTag = RevitVersionClass.IndependentTagCreate(doc, Viewpm, sta, New XYZ((pstar.X + pend.X) / 2.0, (pstar.Y + pend.Y) / 2.0, (pstar.Z + pend.Z) / 2.0))
                    '该构件 不显示引线
                    PathTag.GetParameters("引线")(0).Set(0)
                Catch ex As Exception

                End Try


                If PathTag IsNot Nothing Then
                    PathTagList.Add(PathTag)
                End If
            Next

        Next
        ' Add throws if "楼梯名称" already exists, so this runs once per dictionary.
        InfDic.Add("楼梯名称", (From tag In PathTagList Select tag.Id).ToList)
        ' Whether the stair tags are shown follows the RoomName check box, not EleShowList.
        If RoomName.Checked Then
            IdCol1.AddRange((From tag In PathTagList Select tag.Id).ToList)
        End If


    End Sub

    ''' <summary>
    ''' Tags doors and windows in the view, skipping the listed type names, and files the tag ids
    ''' under "门" and "窗", which GetViewSet creates.
    ''' </summary>
    Private Sub DrawWinDoor(Viewpm As ViewPlan, EleShowList As List(Of String), ByRef InfDic As Dictionary(Of String, List(Of ElementId)), ByRef IdCol1 As List(Of ElementId))

        '标记门
        Dim DoorTags As List(Of ElementId) = New List(Of ElementId)
        Dim Doorinds = (From ele As Element In GetElementByClassName(doc, "门", Viewpm) Where ele.GetParameterValueById(BuiltInParameter.ALL_MODEL_TYPE_NAME) <> "设备管" And ele.GetParameterValueById(BuiltInParameter.ALL_MODEL_TYPE_NAME) <> "消火栓箱设备管").ToList
        ' The last argument is True for doors here and False for windows below.
        TagNamefir(Doorinds, Viewpm, DoorTags, True)

        InfDic("门").AddRange(DoorTags)
        If EleShowList.Contains("门") Then

            IdCol1.AddRange(DoorTags)
        End If

        '标记窗
        DoorTags.Clear()
        Dim Windinds = (From ele As Element In GetElementByClassName(doc, "窗", Viewpm) Where ele.GetParameterValueById(BuiltInParameter.ALL_MODEL_TYPE_NAME) <> "雨水管").ToList
        TagNamefir(Windinds, Viewpm, DoorTags, False)

        InfDic("窗").AddRange(DoorTags)
        If EleShowList.Contains("窗") Then

            IdCol1.AddRange(DoorTags)
        End If

    End Sub

    ''' <summary>
    ''' Stores each component group's element ids in viewInf and returns the ids of the groups that
    ''' EleShowList selects.
    ''' </summary>
    Private Function GetViewSet(Viewpm As Autodesk.Revit.DB.View, viewInf As Dictionary(Of String, List(Of ElementId)), EleShowList As List(Of String)) As List(Of ElementId)

        Dim ComList As List(Of String) = New List(Of String) From {"框架柱", "构造柱", "砌体柱",
                                                                   "框架梁", "次梁", "独立梁", "连梁", "楼梯梁", "现浇板",
                                                                   "砌体内墙", "砌体外墙", "砼内墙", "砼外墙",
                                                                   "栏板", "栏杆", "幕墙", "间壁墙",
                                                                   "门", "窗", "洞", "飘窗", "空调板", "雨篷", "台阶", "挑檐天沟"}
        Dim NewIdCol = New List(Of ElementId)

        Try
            For Each Cname As String In ComList
                Dim elements As IList(Of Element) = GetElementByClassName(doc, Cname, Viewpm)
                Dim ComId = (From ele As Element In elements Select ele.Id).ToList
                viewInf.Add(Cname, ComId)
                ' Some groups map to a broader option name: 现浇板 falls under 楼板, both masonry walls
                ' under 砌体墙, and both concrete walls under 砼墙. Every other name matches itself.
                If Cname = "现浇板" Then
                    If EleShowList.Contains("楼板") Then
                        NewIdCol.AddRange(ComId)
                    End If
                ElseIf Cname = "砌体外墙" OrElse Cname = "砌体内墙" Then
                    If EleShowList.Contains("砌体墙") Then
                        NewIdCol.AddRange(ComId)
                    End If
                ElseIf Cname = "砼内墙" OrElse Cname = "砼外墙" Then
                    If EleShowList.Contains("砼墙") Then
                        NewIdCol.AddRange(ComId)
                    End If
                Else
                    If EleShowList.Contains(Cname) Then
                        NewIdCol.AddRange(ComId)
                    End If
                End If
            Next
        Catch ex As Exception
            ' An exception ends the whole loop, so groups after the failing one get no viewInf
            ' entry. A duplicate key raised by Add also ends up here.
            MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
        End Try

        ' Generic annotations in the view are appended regardless of EleShowList.
        NewIdCol.AddRange((From ele As Element In New FilteredElementCollector(doc, Viewpm.Id).
        OfCategory(BuiltInCategory.OST_GenericAnnotation) Select ele.Id).ToList())
        Return NewIdCol


    End Function

    ''' <summary>
    ''' Places spot elevations on one staircase from StairCasesList, positioned with reference
    ''' points taken from its runs.
    ''' </summary>
    Private Sub DrawSpotElevation(doc As Document, index As Integer, Viewpm As Autodesk.Revit.DB.View, levelId As ElementId, LevelList As List(Of Double),
                                  InfDic As Dictionary(Of String, List(Of ElementId)),
                                  ByRef IdCol1 As List(Of ElementId))
        Dim sptType As Autodesk.Revit.DB.SpotDimensionType = Nothing
        sptType = GetSpotElevationType(doc, False)
        '添加楼板标高
        Dim slabIds = (From f As Element In GetElementByClassName(doc, "现浇板", CType(doc.GetElement(levelId), Level)) Select f.Id).ToList

        '添加楼梯中间平台标高
        Dim LadSpotList = New List(Of Element)
        Dim allLand = GetElementByClassName(doc, "楼梯", Viewpm).ToList
        For Each elem In allLand
            If TypeOf elem Is Stairs Then
                LadSpotList.AddRange(CType(elem, Stairs).GetStairsLandings.Select(Function(c) doc.GetElement(c)).ToList)
            End If
        Next
        LadSpotList = LadSpotList.OrderBy(Function(c) c.GetBoundingBox.Min.Z).ToList


        '添加楼梯标高   
        Dim BaseTransList As List(Of Transform) = StairCasesList(index).transfrom
        Dim pnts As List(Of XYZ) = New List(Of XYZ)
        ' For each transform, this finds the first run whose line lies within one degree of the
        ' transform's X axis, in either direction, and records two points beyond its ends. The
        ' last run is never tested because the loop stops at Count - 1. A transform with no
        ' matching run contributes no points.
        For Each basetran As Transform In BaseTransList
            Dim i As Integer = 0
            While i < StairCasesList(index).CustomizeRuns.Count - 1
                Dim run As Run = StairCasesList(index).CustomizeRuns(i)
                Dim curLine = CType(run.cur, Line)


                If (curLine.GetEndPoint(0) - curLine.GetEndPoint(1)).AngleTo(basetran.BasisX) < Math.PI / 180.0 Then

                    ' 1000 / 304.8 converts 1000 mm into Revit's internal feet, about 3.281 ft.
                    ' Since end 0 minus end 1 points along BasisX, p1 falls 1000 mm past end 0 and
                    ' p2 falls 1000 mm past end 1, both outside the run.
                    Dim p1 As XYZ = curLine.GetEndPoint(0) + basetran.BasisX * 1000.0 / 304.8
                    Dim p2 As XYZ = curLine.GetEndPoint(1) - basetran.BasisX * 1000.0 / 304.8
                    pnts.Add(p1)
                    pnts.Add(p2)
                    Exit While
                ElseIf (curLine.GetEndPoint(1) - curLine.GetEndPoint(0)).AngleTo(basetran.BasisX) < Math.PI / 180.0 Then
                    ' This mirrors the branch above, with the two ends swapped.
                    Dim p1 As XYZ = curLine.GetEndPoint(1) + basetran.BasisX * 1000.0 / 304.8
                    Dim p2 As XYZ = curLine.GetEndPoint(0) - basetran.BasisX * 1000.0 / 304.8
                    pnts.Add(p1)
                    pnts.Add(p2)
                    Exit While
                End If
                i = i + 1
            End While
        Next

        ' The comparison is strictly greater, so the current level itself is excluded.
        Dim uplevels = (From a As Double In LevelList Where a > CType(doc.GetElement(levelId), Level).Elevation).ToList
        ' Sorted ascending, so First() is the next level above the current one. For levels {0,
        ' 3, 6, 9} and a current level of 3, it gives 6.
        Dim ReflevelList As List(Of Double) = (From a As Double In uplevels Order By a Ascending).ToList
        ' When a higher level exists and some run passes the don comparison against the stair's
        ' base level, only stairs based on the next level up get Board and Landing tags.
        ' Otherwise, stairs based on the current level get a LowBoard tag. Elevations are compared
        ' with exact Double equality.
        For Each run In StairCasesList(index).CustomizeRuns

            If run.pRun.GetStairs().GetParameters("底部标高").Count > 0 Then
                Dim lev As Level = CType(doc.GetElement(run.pRun.GetStairs().GetParameters("底部标高")(0).AsElementId()), Level)
                If ReflevelList.Count > 0 AndAlso (From mc As Run In StairCasesList(index).CustomizeRuns Where don(mc.cur.DfElevEndPoint) < don(lev.DfElevStarPoint)).ToList.Count > 0 Then
                    If lev.Elevation = ReflevelList.First() Then
                        If run.Board IsNot Nothing Then
                            DrawSpotTag(run.Board, Viewpm, pnts, sptType, IdCol1)
                        End If
                        If run.Landing IsNot Nothing Then
                            DrawSpotTag(run.Landing, Viewpm, pnts, sptType, IdCol1)
                        End If
                    End If
                Else
                    If lev.Elevation = CType(doc.GetElement(levelId), Level).Elevation Then
                        If run.LowBoard IsNot Nothing Then
                            DrawSpotTag(run.LowBoard, Viewpm, pnts, sptType, IdCol1)
                        End If
                    End If
                End If
            End If
        Next

    End Sub

End Class
