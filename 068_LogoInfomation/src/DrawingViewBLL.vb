' Builds a plan view for one level, trims it down to that level's structural elements and can tag
' them. CreateDrawingView first gets a plan from CreatedrawingViewPlan. That function either
' reuses a plan with the same name, or duplicates a plan of the target level and sets its scale
' and view range. UpdateViewPlanSetting runs only when a plan comes back. It loads the first type
' of each of four tag families in one transaction. In a second transaction it hides everything
' hideable except grids, shows the level's columns, structural walls and beams and the view's
' dimensions again, then adds floors and tags according to the DrawingViewType.
Imports Autodesk.Revit.DB
''' <summary>
''' Plain holder of a length and a flag, both starting at their zero values.
''' </summary>
Public Class rebarLengthData
    Public length As Double = 0
    Public isMere As Boolean = False
End Class

Public Class DrawingViewBLL


    '-------------------------------------出平面布置图------------------------------------------------------------------------------



    '创建平面图
    Public Shared Sub CreateDrawingView(ByVal doc As Document, ByVal drawingName As String, ByVal targetViewType As DrawingViewType, ByVal level As Level, _
                                        ByRef drawingView As ViewPlan, IsTag As Boolean, Optional isCover As Boolean = True)
        Dim ListRevitFloor = RevitLib.RevitDBOClass.GetRevitFloor(doc)
        ' A view scale of 100 means 1:100; it is written into the new plan's scale parameter.
        Dim scale As Integer = 100

        ' drawingView is ByRef, so the caller gets Nothing when a plan with this name exists and
        ' isCover is False, and then no settings are applied.
        drawingView = CreatedrawingViewPlan(doc, drawingName, scale, level, isCover)
        If drawingView IsNot Nothing Then

            UpdateViewPlanSetting(doc, targetViewType, drawingView, IsTag)
        End If


    End Sub

    Private Shared Function CreatedrawingViewPlan(ByVal doc As Document, ByVal drawingName As String, ByVal scale As Integer, ByVal targetLevel As Level, ByVal isCover As Boolean) As ViewPlan
        Dim newViewPlan As ViewPlan = Nothing
        ' Tildes become hyphens before the lookup, so a request for "A~B" finds or creates "A-B".
        ' The existing-view test compares the exact, case-sensitive name.
        drawingName = drawingName.Replace("~", "-")
        Dim existingView = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).FirstOrDefault(Function(v) v.Name.Equals(drawingName))

        If existingView Is Nothing Then
            Using trans As New Transaction(doc)

                trans.Start("create drawing view")
                ' The source is the first plan whose generating level is the target level; plans
                ' without a level give Nothing and fail the comparison. Duplicating with detailing
                ' copies its annotation too and returns the new view's id.
                Dim defaultTemplateId = CType(New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).FirstOrDefault(Function(v As ViewPlan)
                                                                                                                        Return v.GenLevel?.Id = targetLevel.Id
                                                                                                                    End Function), View).Duplicate(ViewDuplicateOption.WithDetailing)
                If defaultTemplateId IsNot Nothing Then
                    newViewPlan = doc.GetElement(defaultTemplateId)
                    newViewPlan.DisplayStyle = DisplayStyle.Realistic
                    newViewPlan.Name = drawingName
                    ' Sets the first parameter named "视图比例" to the scale passed in.
                    newViewPlan.GetParameters("视图比例")(0).Set(scale)
                    Dim viewRange As PlanViewRange = newViewPlan.GetViewRange()
                    ' Offsets are given in millimetres and divided by 304.8 to get Revit's
                    ' internal feet. For example, the cut plane is 1200 / 304.8 ≈ 3.94 ft, and the
                    ' bottom and view depth are both −1500 mm ≈ −4.92 ft.
                    viewRange.SetOffset(PlanViewPlane.TopClipPlane, 570.13 / 304.8)
                    viewRange.SetOffset(PlanViewPlane.CutPlane, 1200.0 / 304.8)
                    viewRange.SetOffset(PlanViewPlane.BottomClipPlane, -1500 / 304.8)
                    viewRange.SetOffset(PlanViewPlane.ViewDepthPlane, -1500 / 304.8)
                    newViewPlan.SetViewRange(viewRange)
                End If
                trans.Commit()
            End Using
        Else
            '赋值用于返回
            If isCover Then
                ' With isCover False the existing view is not returned, so the caller gets Nothing
                ' and leaves that view untouched.
                newViewPlan = existingView
            End If

        End If
        Return newViewPlan
    End Function

    ''' <summary>
    ''' One Transaction object is started twice: first for loading tag types when IsTag is set, then
    ''' for the visibility changes and tags.
    ''' </summary>
    Private Shared Sub UpdateViewPlanSetting(ByVal doc As Document, ByVal drawingType As DrawingViewType, ByVal drawingViewPlan As ViewPlan, IsTag As Boolean)
        Using trans As New Transaction(doc)
            Dim fltId As ElementId = Nothing '板编号
            Dim FltbgId As ElementId = Nothing '柱编号
            Dim FltwallId As ElementId = Nothing '墙编号
            Dim FltBeamId As ElementId = Nothing '梁编号


            If IsTag = True Then
                '首先注进入族符号(从模板 读取族？还是在族库读取)
                Try
                    trans.Start("Eventing")

                    ' Only the first symbol of each tag family is used. Its id is kept for
                    ' tagging, and it gets a property built from the "板标记" entity, which all four
                    ' families share. An empty symbol list leaves that id Nothing.
                    Dim fly As Family = RevitLib.CreateDetailElement.GetFamily(doc, "楼板编号标记")
                    Dim flyList = RevitLib.RevitVersionClass.GetFamilySymbols(fly)
                    For Each fltTagComp In flyList
                        fltId = fltTagComp.Id

                        RevitLib.RevitDBOClass.AddProperty(fltTagComp, RevitLib.RevitDBOClass.GetEntity("板标记", doc))

                        Exit For
                    Next

                    Dim fly2 As Family = RevitLib.CreateDetailElement.GetFamily(doc, "柱编号标记")
                    Dim fly2List = RevitLib.RevitVersionClass.GetFamilySymbols(fly2)
                    For Each fltbg In fly2List
                        RevitLib.RevitDBOClass.AddProperty(fltbg, RevitLib.RevitDBOClass.GetEntity("板标记", doc))
                        FltbgId = fltbg.Id
                        Exit For
                    Next

                    Dim fly3 As Family = RevitLib.CreateDetailElement.GetFamily(doc, "墙编号标记")
                    Dim fly3List = RevitLib.RevitVersionClass.GetFamilySymbols(fly3)
                    For Each fltWall In fly3List
                        RevitLib.RevitDBOClass.AddProperty(fltWall, RevitLib.RevitDBOClass.GetEntity("板标记", doc))
                        FltwallId = fltWall.Id
                        Exit For
                    Next

                    Dim fly4 As Family = RevitLib.CreateDetailElement.GetFamily(doc, "梁编号标记")
                    Dim fly4List = RevitLib.RevitVersionClass.GetFamilySymbols(fly4)
                    For Each fltBeam In fly4List
                        RevitLib.RevitDBOClass.AddProperty(fltBeam, RevitLib.RevitDBOClass.GetEntity("板标记", doc))
                        FltBeamId = fltBeam.Id
                        Exit For
                    Next

                    trans.Commit()

                Catch ex As Exception
                    ' Any error while loading shows a message, undoes the partial loading and
                    ' returns before any view change.
                    MsgBox("加载族出错！", , "提示")
                    trans.RollBack()
                    Exit Sub

                End Try

            End If


            trans.Start("update viewplan setting")
            ' Everything in the view that can be hidden is hidden except grids. The view then
            ' starts from axes only, and the sets below are made visible again.
            Dim ieunselectedCategories As IEnumerable(Of Element) = New FilteredElementCollector(doc, drawingViewPlan.Id).WhereElementIsNotElementType().Where(Function(e) TypeOf e IsNot Grid AndAlso e.CanBeHidden(drawingViewPlan))
            Dim unselectedCategories As List(Of ElementId) = ieunselectedCategories.[Select](Function(el) el.Id).ToList()
            If unselectedCategories.Count > 0 Then
                drawingViewPlan.HideElements(unselectedCategories)
            End If

            ' Columns, walls and floors are matched through this filter on the view's generating
            ' level. Beams are matched separately, by their own level or their "参照标高" parameter.
            Dim levelFilter As New ElementLevelFilter(drawingViewPlan.GenLevel.Id)

            '1、过滤规则取到所需要的构件


            '柱子标高下的柱子
            Dim nunhidedColumns As IEnumerable(Of ElementId) = New FilteredElementCollector(doc).WherePasses(levelFilter).OfCategory(BuiltInCategory.OST_StructuralColumns).OfClass(GetType(FamilyInstance)).[Select](Function(e) e.Id)

            '墙标高的构件现在基本都是在墙上，墙上的都是结构墙吗？
            Dim nunhidedWalls As IEnumerable(Of ElementId) = New FilteredElementCollector(doc).WherePasses(levelFilter).OfCategory(BuiltInCategory.OST_Walls).OfClass(GetType(Wall)).Where(Function(w As Wall) w.GetParameters("结构")(0).AsInteger() = 1).[Select](Function(e) e.Id)

            '结构梁，可以直接用结构属性过滤
            Dim nunhidedBeams As IEnumerable(Of ElementId) = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFraming).OfClass(GetType(FamilyInstance)).Where(Function(e) e.LevelId = drawingViewPlan.GenLevel.Id OrElse e.GetParameters("参照标高")?(0).AsElementId() = drawingViewPlan.GenLevel.Id).[Select](Function(e) e.Id)


            '楼板
            Dim floors = New FilteredElementCollector(doc).WherePasses(levelFilter).OfCategory(BuiltInCategory.OST_Floors).OfClass(GetType(Floor)).Where(Function(w As Floor) w.GetParameters("结构")(0).AsInteger() = 1)
            ' Floors, like walls, count only when their "结构" parameter is 1. They are shown only
            ' for the 板图 type further down.
            Dim nunhidedFloor = floors.[Select](Function(e) e.Id)

            '轴网
            Dim nunhidedGrid = New FilteredElementCollector(doc).
		OfCategory(BuiltInCategory.OST_Grids).
		OfClass(GetType(Grid)).
		[Select](Function(e) e.Id)

            '标注
            Dim nunhidedDimensions = New FilteredElementCollector(doc, drawingViewPlan.Id).
		OfCategory(BuiltInCategory.OST_Dimensions).
		OfClass(GetType(Dimension)).
		[Select](Function(e) e.Id)


            ' Columns, structural walls, beams and the view's dimensions are shown for every
            ' drawing type. These queries are lazy, so each later loop over them runs the
            ' collector again.
            Dim nunhidedElem As New List(Of ElementId) '不隐藏的elems(参考楼仪的做法)
            nunhidedElem.AddRange(nunhidedColumns)
            nunhidedElem.AddRange(nunhidedWalls)
            nunhidedElem.AddRange(nunhidedBeams)
            nunhidedElem.AddRange(nunhidedDimensions)

            If nunhidedElem.Count > 0 Then
                drawingViewPlan.UnhideElements(nunhidedElem)
            End If

            ' For 柱墙图, columns are tagged with the first "柱编号标记" type and walls with the first
            ' "墙编号标记" type. Floors stay hidden and beams get no tags.
            If drawingType = DrawingViewType.柱墙图 Then
                If IsTag = True Then
                    Dim elinComs As New List(Of Element)
                    Dim elincoW As New List(Of Element)

                    For Each elcom As ElementId In nunhidedColumns
                        elinComs.Add(doc.GetElement(elcom))
                    Next
                    PublicClass.CreatIndependentTag(doc, elinComs, drawingViewPlan, New Dictionary(Of ElementId, List(Of ElementId)), FltbgId, True)


                    For Each elwall As ElementId In nunhidedWalls
                        elincoW.Add(doc.GetElement(elwall))
                    Next
                    PublicClass.CreatIndependentTag(doc, elincoW, drawingViewPlan, New Dictionary(Of ElementId, List(Of ElementId)), FltwallId, True)
                End If

            Else
                '梁
                If nunhidedBeams.Count > 0 Then
                    ' Every type other than 柱墙图 shows the beams again. Only 梁图 tags them, with the
                    ' first "梁编号标记" type.
                    drawingViewPlan.UnhideElements(nunhidedBeams.ToList())

                    '创建标记
                    If IsTag = True Then
                        ''暂时这样。
                        Dim modelelems As New List(Of Element)
                        Dim elstru As Element
                        For Each elem In nunhidedBeams
                            elstru = doc.GetElement(elem)
                            modelelems.Add(elstru)
                        Next

                        If drawingType = DrawingViewType.梁图 Then
                            PublicClass.CreatIndependentTag(doc, modelelems, drawingViewPlan, New Dictionary(Of ElementId, List(Of ElementId)), FltBeamId, True)
                        End If
                    End If
                End If
                '板
                If drawingType = DrawingViewType.板图 Then
                    ' Floors appear only in 板图 and are tagged with the type taken from the
                    ' "楼板编号标记" family.
                    If nunhidedFloor.Count > 0 Then
                        drawingViewPlan.UnhideElements(nunhidedFloor.ToList())
                        If IsTag = True Then
                            '创建标记
                            Dim modelelems As New List(Of Element)
                            Dim elstru As Element

                            For Each elem In nunhidedFloor
                                elstru = doc.GetElement(elem)
                                modelelems.Add(elstru)
                            Next
                            PublicClass.CreatIndependentTag(doc, modelelems, drawingViewPlan, New Dictionary(Of ElementId, List(Of ElementId)), fltId, True)
                        End If

                    End If

                End If

            End If

            ' Hiding, unhiding and tags are committed together. If an exception escapes before
            ' this point, disposing the uncommitted transaction rolls all of them back.
            trans.Commit()
        End Using
    End Sub

End Class
