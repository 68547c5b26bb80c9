' Builds a rectangle around a staircase's bounding box, widened by a margin and set at the height
' of the view's crop shape, and reports which element kinds a plan view lacks. GetShapeRange
' returns that rectangle as a closed CurveLoop, and GetShapePt returns only its two opposite
' corners. ShowMsgbox records the missing kinds in DrawingEleDic under the view name and may show
' a prompt. DrawDimensioning gathers the grids and element lists, then passes the same arguments
' to four side-specific dimension routines.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports PlaneDrawLib.DrawNameLogoClass
Imports RevitLibIxreVik.ElementsDraw
Imports RevitLibIxreVik.GetRevitElementClass

Partial Public Class CreateStairPlanfrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 获得视图中的包含楼梯的轮廓
    ''' </summary>
    ''' <param name="ShapeManager">视图剪裁对象</param>
    Private Function GetShapeRange(ShapeManager As ViewCropRegionShapeManager, sc As CreateStairsFrm.Staircases, exp As Double) As Object
        ' Only the start point of the first curve in the first crop loop is read, to get the Z
        ' height. An empty crop shape list makes currentScope(0) throw.
        Dim currentScope = ShapeManager.GetCropShape()
        Dim StaircasesShape As CurveLoop = New CurveLoop

        Dim clist As IList(Of Curve) = New List(Of Curve) From {}
        Dim btomZ As Double = 0
        ' The loop exits after one curve, so btomZ stays 0 only if the first loop has no curves.
        For Each geo In currentScope(0)
            btomZ = geo.GetEndPoint(0).Z
            Exit For
        Next
        ' For example, with a box Max of (10,8), a Min of (0,0) and exp = 2, the corners become
        ' (12,10) and (-2,-2), both at btomZ.
        Dim MaxXYZ As XYZ = New XYZ(sc.Box.Max.X + exp, sc.Box.Max.Y + exp, btomZ)
        Dim MinXYZ As XYZ = New XYZ(sc.Box.Min.X - exp, sc.Box.Min.Y - exp, btomZ)
        Dim P1 As XYZ = New XYZ(MaxXYZ.X, MaxXYZ.Y, btomZ)
        Dim P2 As XYZ = New XYZ(MaxXYZ.X, MinXYZ.Y, btomZ)
        ' The edges run (max,max)→(max,min)→(min,min)→(min,max)→(max,max), and each edge starts
        ' where the previous one ends, so CurveLoop.Create gets a closed, contiguous loop.
        clist.Add(Line.CreateBound(P1, P2))
        Dim P3 As XYZ = New XYZ(MinXYZ.X, MinXYZ.Y, btomZ)
        clist.Add(Line.CreateBound(P2, P3))
        ' P2 is reused as the fourth corner, the one with minimum X and maximum Y.
        P2 = New XYZ(MinXYZ.X, MaxXYZ.Y, btomZ)
        clist.Add(Line.CreateBound(P3, P2))
        clist.Add(Line.CreateBound(P2, P1))

        ' The declared return type is Object, so callers must cast the result back to CurveLoop.
        StaircasesShape = CurveLoop.Create(clist)
        Return StaircasesShape
    End Function
    ''' <summary>
    ''' Uses the same corner arithmetic as GetShapeRange but builds no curves. xyz1 receives the
    ''' expanded maximum corner and xyz2 the expanded minimum corner.
    ''' </summary>
    Private Sub GetShapePt(ShapeManager As ViewCropRegionShapeManager, sc As CreateStairsFrm.Staircases, exp As Double, ByRef xyz1 As XYZ, ByRef xyz2 As XYZ)
        Dim currentScope = ShapeManager.GetCropShape()
        Dim clist As IList(Of Curve) = New List(Of Curve) From {}
        Dim btomZ As Double = 0
        For Each geo In currentScope(0)
            btomZ = geo.GetEndPoint(0).Z
            Exit For
        Next
        Dim MaxXYZ As XYZ = New XYZ(sc.Box.Max.X + exp, sc.Box.Max.Y + exp, btomZ)
        Dim MinXYZ As XYZ = New XYZ(sc.Box.Min.X - exp, sc.Box.Min.Y - exp, btomZ)
        xyz1 = New XYZ(MaxXYZ.X, MaxXYZ.Y, btomZ)
        xyz2 = New XYZ(MinXYZ.X, MinXYZ.Y, btomZ)
    End Sub
    Private Sub ShowMsgbox(InfDic As Dictionary(Of String, List(Of ElementId)), Viewpm As ViewPlan)

        Try

            Dim MsgStr As String = ""
            ' The InfDic indexer throws if one of these keys is absent, and the Catch block then
            ' shows the message and stack trace.
            Dim ValueCList As List(Of String) = New List(Of String) From {"楼梯梁", "现浇板", "楼梯"}
            For Each DrawEleKey As String In ValueCList
                If InfDic(DrawEleKey).Count = 0 Then
                    ' Changing the loop variable only changes the name shown in the message, not
                    ' the key that was checked.
                    If DrawEleKey = "现浇板" Then
                        DrawEleKey = "楼板"
                    End If
                    If MsgStr = "" Then
                        MsgStr = DrawEleKey
                    Else
                        MsgStr += "," + DrawEleKey
                    End If
                End If
            Next
            ' Walls are reported once, and only when all four wall categories are empty.
            If InfDic("砼内墙").Count = 0 AndAlso InfDic("砼外墙").Count = 0 AndAlso InfDic("砌体外墙").Count = 0 AndAlso InfDic("砌体内墙").Count = 0 Then
                If MsgStr = "" Then
                    MsgStr = "墙"
                Else
                    MsgStr += ",墙"
                End If
            End If
            If MsgStr <> "" Then
                ' Dictionary.Add throws on a view name that is already present, so a second call
                ' for the same view ends in the Catch block.
                DrawingEleDic.Add(Viewpm.Name, MsgStr)
                ' The dialog appears only when CreateList is empty and PromptFrm.IsShow is True.
                ' Otherwise the text is only stored in DrawingEleDic.
                If CreateList.Count = 0 Then
                    Dim o As PromptFrm = New PromptFrm

                    If PromptFrm.IsShow = True Then

                        ' Removes "临时" and every space from the view name before the
                        ' missing-element text is shown.
                        o.Label1.Text = (Viewpm.Name.Replace("临时", "") + "视图中缺少" + MsgStr + "构件。").Replace(" ", "")
                        o.ShowDialog()
                    End If

                End If
            End If


        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace, MsgBoxStyle.Information, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' 添加标注
    ''' </summary>
    Private Sub DrawDimensioning(doc As Document, viewpm As ViewPlan, tempView3D As View3D, levelId As ElementId, DimensionTypeGrid As DimensionType)
        ' Grids holds the ids of grids visible in this view, while Grids3D holds every grid in the
        ' document and serves as a fallback.
        Dim Grids = (New FilteredElementCollector(doc, viewpm.Id).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid)).Select(Function(x) x.Id)).ToList
        Dim Grids3D = (New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid)).Select(Function(x) CType(x, Grid))).ToList
        Dim ColGrid As List(Of Grid) = New List(Of Grid)
        Dim RowGrid As List(Of Grid) = New List(Of Grid)
        Dim Grid_BrkXY As List(Of Grid) = New List(Of Grid)
        GetXYGrid(Grids, ColGrid, RowGrid, Grid_BrkXY, doc)

        Dim RowGridId = (From X In Grids3D Select X.Id).ToList
        Dim ColGrid3D As List(Of Grid) = New List(Of Grid)
        Dim RowGrid3D As List(Of Grid) = New List(Of Grid)
        Dim Grid_BrkXY3D As List(Of Grid) = New List(Of Grid)
        GetXYGrid(RowGridId, ColGrid3D, RowGrid3D, Grid_BrkXY3D, doc)
        ' A direction with fewer than two grids in the view falls back to that direction's grids
        ' from the whole document.
        If ColGrid.Count < 2 Then ColGrid = ColGrid3D
        If RowGrid.Count < 2 Then RowGrid = RowGrid3D
        ' Column grids are ordered by the Y of their start point and row grids by X, both
        ' ascending.
        ColGrid = (From oneEle As Grid In ColGrid Order By oneEle.Curve.GetEndPoint(0).Y).ToList '从小到大排序
        RowGrid = (From oneEle As Grid In RowGrid Order By oneEle.Curve.GetEndPoint(0).X).ToList


        Dim WallList = (GetElementByClassName(doc, "砌体内墙", viewpm)).ToList '墙体
        WallList.AddRange((GetElementByClassName(doc, "砌体外墙", viewpm)).ToList)
        WallList.AddRange((GetElementByClassName(doc, "砼内墙", viewpm)).ToList)
        WallList.AddRange((GetElementByClassName(doc, "砼外墙", viewpm)).ToList)
        Dim DoorList = (GetElementByClassName(doc, "门", viewpm)).ToList '门体
        Dim WindowList = (GetElementByClassName(doc, "窗", viewpm)).ToList '窗体
        Dim LtList = (GetElementByClassName(doc, "楼梯", viewpm)).ToList  '楼梯

        ' Only elements whose GetElementRevitAngle value is 0 and whose GetToplineInfo result is
        ' not Nothing are kept. The unfiltered lists are still passed on beside them.
        Dim WallList_row = (From ColE In WallList Where RevitLibIxreVik.GetRevitElementClass.GetElementRevitAngle(ColE, tempView3D) = 0 Where GetToplineInfo(ColE, tempView3D) IsNot Nothing).ToList
        Dim DoorList_row = (From ColE In DoorList Where RevitLibIxreVik.GetRevitElementClass.GetElementRevitAngle(ColE, tempView3D) = 0 Where GetToplineInfo(ColE, tempView3D) IsNot Nothing).ToList
        Dim WindowList_row = (From ColE In WindowList Where RevitLibIxreVik.GetRevitElementClass.GetElementRevitAngle(ColE, tempView3D) = 0 Where GetToplineInfo(ColE, tempView3D) IsNot Nothing).ToList

        ' All four drawing calls receive identical arguments and run in the order top, bottom,
        ' left, right.
        DrawTopDimension(ColGrid, RowGrid, WallList, DoorList, WindowList, LtList, viewpm, tempView3D, DimensionTypeGrid, WallList_row, DoorList_row, WindowList_row)
        DrawButtDimension(ColGrid, RowGrid, WallList, DoorList, WindowList, LtList, viewpm, tempView3D, DimensionTypeGrid, WallList_row, DoorList_row, WindowList_row)
        DrawLtDimension(ColGrid, RowGrid, WallList, DoorList, WindowList, LtList, viewpm, tempView3D, DimensionTypeGrid, WallList_row, DoorList_row, WindowList_row)
        DrawRtDimension(ColGrid, RowGrid, WallList, DoorList, WindowList, LtList, viewpm, tempView3D, DimensionTypeGrid, WallList_row, DoorList_row, WindowList_row)
    End Sub
#Disable Warning IDE1006 ' 命名样式
#Enable Warning IDE1006 ' 命名样式
End Class
