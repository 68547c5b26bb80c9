' Revit external-event handler that dimensions walls and foundation beams in the active plan view.
' It uses the document and two flags that the form sets before raising the event. It finds the
' dimension type by name and indexes this tool's earlier dimensions by their stored description,
' which is a wall type id. Inside one transaction it then runs the grid-based tagging, adds one
' thickness dimension per wall type, or does both.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper
Imports RevitGeometryLib
Imports RevitLibIxreVik
Public Class WallAndBeamTagEventHandler
    Implements IExternalEventHandler
    ''' <summary>
    ''' These three fields are assigned by the form just before Raise and are read when Revit calls
    ''' Execute.
    ''' </summary>
    Public doc As Autodesk.Revit.DB.Document
    Public tagWall As Boolean
    Public tagWidth As Boolean


    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' The transaction is only started inside the Try, so the early return for a non-plan view
        ' needs no rollback.
        Dim trans As Transaction = New Transaction(doc, "windoor")
        FailureProcessor.NoShowErrorOrWarning(trans, doc)
        Dim av As View = doc.ActiveView
        Dim vp As ViewPlan = TryCast(av, ViewPlan)
        If vp Is Nothing Then
            MessageBox.Show("当前视图无法生成标注，请先切换到平面视图", caption:="提示")
            Return
        End If
        ' 获取当前视图所有轴网
        Dim gridList = (New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_Grids).OfClass(GetType(Grid))).Select(Function(x) x.Id)
        Dim dimensionTypeNew As DimensionType = Nothing
        Dim symbolDim As ElementType = Nothing
        Dim listDimenType = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.DimensionType)).ToElements()
        Dim listSymbolType = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.ElementType)).ToElements()
        ' 获取导入的标头类型
        For Each symbol In listSymbolType
            ' Exit For keeps the first element type with this name; symbolDim stays Nothing if
            ' none exists.
            If symbol.Name = "对角线 1.4mm" Then
                symbolDim = symbol
                Exit For
            End If

        Next
        ' 获取导入的标注类型
        For Each Dimension In listDimenType

            ' With no Exit For the last match wins; dimensionTypeNew stays Nothing when no type
            ' has this name.
            If Dimension.Name = "对角线_1.4mm_RomanD" Then
                dimensionTypeNew = Dimension
            End If
        Next
        ' 找到当前视图已有的尺寸标注
        Dim ListIdGrid = (New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_Dimensions).Select(Function(x) x.Id))
        Dim dirG = New Dictionary(Of String, Dimension)
        For Each GID In ListIdGrid
            Dim DimenG = CType(doc.GetElement(GID), Dimension)
            Dim getP = RevitDBOClass.GetPropertyEntity(DimenG)
            ' Dimensions without the attached property entity were not made by this tool and are
            ' ignored.
            If getP Is Nothing Then Continue For
            Dim s = RevitDBOClass.GetPropertyValue(DimenG, "描述", doc)
            ' Only the first dimension per description is kept; the key is the wall type id string
            ' written in TagWallWidth.
            If Not dirG.ContainsKey(s) Then dirG.Add(s, DimenG)
        Next
        ' 创建标注类型
        DrawNameLogoClass.CreateDimen(dimensionTypeNew, listDimenType, symbolDim, "对角线_1.4mm_RomanD", "对角线 1.4mm", 1.4, doc)
        Try
            trans.Start()
            Dim ListRebar = New List(Of Element)
            ' 收集视图中可能标注的构件
            ListRebar.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砼内墙", doc.ActiveView).ToList())
            ListRebar.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砼外墙", doc.ActiveView).ToList())
            ListRebar.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砌体外墙", doc.ActiveView).ToList())
            ListRebar.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砌体内墙", doc.ActiveView).ToList())

            If tagWall Then
                ListRebar.AddRange(GetRevitElementClass.GetElementByClassName(doc, "基础梁", doc.ActiveView))
                ' The walls were added before this check, so it reports only when neither walls
                ' nor beams were found.
                If ListRebar.Count = 0 Then
                    MsgBox("视图不存在可标记的构件", vbInformation, "提示")
                    trans.RollBack()
                    Return
                End If

                ' 在构件上标注
                GridClass.TagInnerWall(ListRebar, doc.ActiveView, gridList, dimensionTypeNew, doc, dirG)
            End If
            ' 墙厚标注
            If tagWidth Then

                Dim ListWallId = New List(Of ElementId)

                Dim ListX = New List(Of Grid)
                Dim ListY = New List(Of Grid)
                Dim ListXY = New List(Of Grid)
                DrawNameLogoClass.GetXYGrid(gridList, ListX, ListY, ListXY, doc)
                Dim ListGridT = ListXY.Except(ListX.Union(ListY)).ToList
                Dim ret = True
                For Each door In ListRebar
                    ' ListWallId limits this run to one width dimension per wall type.
                    If ListWallId.Contains(door.GetTypeId) Then
                        ' 同类型已标注
                        Continue For
                    Else
                        ' 标记
                        If dirG.ContainsKey(door.GetTypeId.ToString) Then Continue For
                        TagWallWidth(door, dimensionTypeNew, doc, ListWallId)
                    End If
                Next
            End If
            trans.Commit()
            ' When only tagWidth is set and nothing was found, the transaction commits silently.
            If ListRebar.Count > 0 Then
                MsgBox("标注成功", vbInformation, "提示")
            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            trans.RollBack()

        End Try


    End Sub
    Private Sub TagWallWidth(wall As Element, dimensionTypeDoorWin As Autodesk.Revit.DB.DimensionType, doc As Document, listId As List(Of ElementId))
        ' 进行角度处理 
        Dim ret = True
        Try
            ' ret starts True and is read later as whether the wall runs horizontally; a failure
            ' here is reported, and processing continues with the current value.
            GridClass.JudgeWallDirection(wall, ret)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        ' 得到墙位置
        Dim pt As XYZ = Nothing
        If TypeOf wall.Location Is LocationPoint Then
            pt = CType(wall.Location, LocationPoint).Point
        ElseIf TypeOf wall.Location Is LocationCurve Then
            pt = CType(wall.Location, LocationCurve).Curve.Evaluate(0.5, True)
        Else
            Return
        End If
        Dim newarc = TryCast(CType(wall.Location, LocationCurve).Curve, Arc)
        ' Curved walls are skipped because the code below needs a straight Line location.
        If newarc IsNot Nothing Then
            Return
        End If

        ' 获得墙边线的参照
        Dim l = GetWallRefArry(wall)
        Dim pt1 As XYZ = Nothing
        ' Normalized parameter 0.5 gives the midpoint of the wall's location line.
        pt1 = CType(CType(wall.Location, LocationCurve).Curve, Line).Evaluate(0.5, True)
        Dim pt2 As XYZ = Nothing
        ' 是否为横着的
        If ret = True Then

            pt2 = pt1 + doc.ActiveView.UpDirection
        Else
            pt2 = pt1 + doc.ActiveView.RightDirection
        End If

        Dim line1 As Line = Line.CreateBound(pt1, pt2)
        Dim ra = New ReferenceArray
        If l Is Nothing Then Return
        ' The filtered list replaces l, with 0.001 as the tolerance along the dimension line's
        ' direction.
        l = MethodPublicClass.RemoveSameRefObj(line1.Direction, l, 0.001)
        For Each ref In l
            If TypeOf ref Is Autodesk.Revit.DB.PlanarFace Then
                ra.Append(CType(ref, Autodesk.Revit.DB.PlanarFace).Reference)
            ElseIf TypeOf ref Is Autodesk.Revit.DB.Edge Then

                ra.Append(CType(ref, Autodesk.Revit.DB.Edge).Reference)
            End If
        Next
        ' A dimension needs at least two references, one on each side of the wall.
        If ra Is Nothing OrElse ra.Size() < 2 Then Return
        Dim [dim] = doc.Create.NewDimension(doc.ActiveView, line1, ra, dimensionTypeDoorWin)
        ' The type is recorded only after the dimension exists, so a failed type can be retried on
        ' the next wall of that type.
        listId.Add(wall.GetTypeId)
        ' 添加描述字段
        RevitLibIxreVik.RevitDBOClass.AddProperty([dim], RevitLibIxreVik.RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
        ' 设置无引线
        [dim].GetParameters("引线").Item(0).Set(0)
        ' The description holds the wall type id, which Execute reads back into dirG on later runs
        ' to skip this type.
        RevitLibIxreVik.RevitDBOClass.SetPropertyValue([dim], "描述", wall.GetTypeId.ToString, doc)
        RevitLibIxreVik.RevitDBOClass.SetPropertyValue([dim], "所属功能", "墙梁定位标注", doc)
    End Sub
    ''' <summary>
    ''' Collects edges parallel to the wall axis from faces whose normal is perpendicular to that
    ''' axis. It takes at most one edge per edge loop and returns Nothing when fewer than two are
    ''' found.
    ''' </summary>
    Private Function GetWallRefArry(wall As Element) As List(Of Object)
        Dim ListRefArry = New List(Of Object)

        Dim line1 = CType(CType(wall.Location, LocationCurve).Curve, Line).Direction.Normalize
        ' The reversed direction lets edges that point either way along the wall match.
        Dim line2 = line1 * -1
        Dim l = PlanDrawPublicClass.GetFaceList(doc, wall, Nothing)
        For Each ref In l
            If ref.Reference Is Nothing Then
                Continue For
            End If
            If Math.Abs(line1.DotProduct(ref.FaceNormal)) < 0.001 OrElse Math.Abs(line2.DotProduct(ref.FaceNormal)) < 0.001 Then
                ' 找到直线 获取直线1 添加refArry
                For Each eaArry As EdgeArray In ref.EdgeLoops
                    For Each e As Edge In eaArry
                        Dim curve = CType(e.AsCurve, Line)
                        ' Edges shorter than 1/1000 of an internal unit (a foot) are ignored.
                        If curve.ApproximateLength < 1.0 / 1000 Then
                            Continue For
                        End If
                        If GridClass.IsSameXYZPt(curve.Direction, line1) OrElse GridClass.IsSameXYZPt(curve.Direction, line2) Then
                            ' 如果是同一个方向
                            Try
                                ' The edge is kept only if a flattened copy at Z=0 can be built;
                                ' CreateBound throws when the projected endpoints are too close.
                                Dim newline = Line.CreateBound(New XYZ(curve.GetEndPoint(0).X, curve.GetEndPoint(0).Y, 0), New XYZ(curve.GetEndPoint(1).X, curve.GetEndPoint(1).Y, 0))
                                ListRefArry.Add(e)
                            Catch exx As Exception
                                MsgBox(exx.Message + exx.StackTrace)
                            End Try
                            ' Leaving after the first matching edge adds one reference per loop.
                            Exit For
                        End If
                    Next
                Next
            End If
        Next
        ' TagWallWidth treats Nothing as having no usable references and returns without creating
        ' a dimension.
        If ListRefArry.Count < 2 Then Return Nothing
        Return ListRefArry

    End Function
    Public Function GetName() As String Implements IExternalEventHandler.GetName

        ' Revit uses this fixed string to identify the handler.
        Return "name"

    End Function

End Class
