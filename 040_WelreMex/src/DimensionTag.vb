' Generates dimension annotations for one support element in a preview view. Each call clears that
' view's dimensions and grids and the tick detail lines drawn the last time, makes sure a linear
' dimension type named "CX-尺寸标记" exists and is styled, then draws the h-side, b-side and a-side
' dimensions from the values in the DimenZdjClass dictionary. Each dimension is built from two
' short detail lines used as references, plus a line the dimension runs along. Values are
' millimetres divided by 304.8 to get Revit's internal feet, and they are laid out along the
' view's RightDirection and UpDirection from _LimitPoints and from the element's solids. The
' ModifyDimension overloads update the inputs and call TagZdj again; transRowToDic, GetDirection
' and GetTagByName turn DevExpress vertical-grid rows into those inputs. All drawing and deleting
' changes the document, so callers must hold an open Revit transaction.
Imports Autodesk.Revit.DB

Public Class DimensionTag
    ''' <summary>
    ''' Shared, so every instance uses whichever document the latest TagZdj call stored;
    ''' GetSolidFromEle and the drawing helpers read it instead of taking it as a parameter.
    ''' </summary>
    Public Shared doc As Document
    ''' <summary>
    ''' Symbol names for which TagZdj skips the b-side dimensions.
    ''' </summary>
    Public NoBside As New List(Of String) From {"单管吊架", "单臂吊架", "抗震单管吊架", "单根支撑"}
    ''' <summary>
    ''' Together with a1a2, the symbol names that get a-side dimensions; GetTagByName also adds the
    ''' a1, a2 and a3 keys for these.
    ''' </summary>
    Public AEle As New List(Of String) From {"U型吊架", "U型吊架(延长)", "U型吊架(吊杆)", "龙门支架"}
    Public a1a2 As New List(Of String) From {"抗震单层龙门吊架", "抗震双层龙门吊架"}
    ''' <summary>
    ''' Symbols whose b-side direction GetDirection reads from the "侧锚位置" row.
    ''' </summary>
    Public direclist As New List(Of String) From {"复合生根吊架", "复合支架", "水平支架", "水平斜撑支架"}
    Public OnlyB1 As New List(Of String) From {"侧壁立管支架"}
    ''' <summary>
    ''' Symbols that also get h0 and b0 dimensions in Tag_HSide and Tag_BSide and the h0/b0 keys in
    ''' GetTagByName.
    ''' </summary>
    Public H0Ele As New List(Of String) From {"U型吊架(延长)", "U型吊架(吊杆)"}
    Public DimenZdjClass As DimenZdjClass
    Public preview As View
    ''' <summary>
    ''' Rotation centre and first tick point for the "侧壁立管支架" b-side dimension; it is never assigned
    ''' in this class, so it must be set before TagZdj runs for that symbol.
    ''' </summary>
    Public ViewCutPoint As XYZ
    ''' <summary>
    ''' Ids of the tick detail lines drawn by CreateDimen and Tag_BSide. They are kept so the next
    ''' TagZdj call can delete them; otherwise old ticks would pile up in the preview view.
    ''' </summary>
    Private tickCurveIds As New List(Of ElementId)
    ''' <summary>
    ''' Redraws every annotation for the element. Deleting comes first so that repeated calls
    ''' replace the annotations instead of adding more; type setup follows, then the three sides.
    ''' </summary>
    Public Sub TagZdj(_DimenZdjClass As DimenZdjClass, _doc As Document)
        doc = _doc
        DimenZdjClass = _DimenZdjClass
        preview = DimenZdjClass._preview
#Region "删除标注"
        ' Removes every dimension and grid in the preview view, not only the ones this class
        ' created.
        Dim otherDimension As List(Of Element) = New FilteredElementCollector(doc, preview.Id).OfClass(GetType(Dimension)).ToElements
        doc.Delete(otherDimension.Select(Function(e) e.Id).ToList)
        Dim otherGrid As List(Of Element) = New FilteredElementCollector(doc, preview.Id).OfCategory(BuiltInCategory.OST_Grids).ToElements
        doc.Delete(otherGrid.Select(Function(e) e.Id).ToList)
        ' Only ids whose element still exists and belongs to the current preview view are deleted.
        ' The list is cleared afterwards, so ticks in other views stop being tracked but stay in
        ' the model.
        Dim oldTicks As List(Of ElementId) = tickCurveIds.Where(Function(id) doc.GetElement(id) IsNot Nothing AndAlso doc.GetElement(id).OwnerViewId = preview.Id).ToList
        doc.Delete(oldTicks)
        tickCurveIds.Clear()
#End Region
        Dim DimenZdjEle = doc.GetElement(DimenZdjClass._eleid)
        Dim solidList = GetSolidFromEle(DimenZdjEle)


        Dim DimensionTypeGrid As DimensionType = Nothing
        Dim GridTypeEle As ElementType = Nothing
        ' Each loop keeps the last name match. If no type named "CX-尺寸标记" exists,
        ' DimensionTypeGrid stays Nothing and CreateDimenType fills it through its ByRef
        ' parameter.
        Dim list As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).ToElements
        Dim listGrid As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements
        For Each ele In list
            If ele.Name = "CX-尺寸标记" Then
                DimensionTypeGrid = CType(ele, DimensionType)
            End If
        Next
        For Each ele As ElementType In listGrid
            If ele.Name = "对角线 1.5mm" Then
                GridTypeEle = ele
            End If
        Next
        ' CreateDimenType acts only when the type was missing. SetDimenType then runs on every
        ' call and overrides several values set there, e.g. extension line length 6 becomes 1 and
        ' text size 0.5 becomes 0.6.
        CreateDimenType(DimensionTypeGrid, list, GridTypeEle, "CX-尺寸标记", "对角线 1.5mm", 1.5, doc)
        SetDimenType(DimensionTypeGrid)

        ' Tag_HSide always runs but exits when there is no "h1" key; the b-side is skipped for
        ' NoBside symbols, and the a-side is drawn only for AEle or a1a2 symbols.
        Tag_HSide(DimenZdjClass._symbol, solidList, DimenZdjClass, DimensionTypeGrid)
        If Not NoBside.Contains(DimenZdjClass._symbol) Then
            Tag_BSide(DimenZdjEle, DimenZdjClass._symbol, solidList, DimenZdjClass, DimensionTypeGrid)
        End If
        If AEle.Contains(DimenZdjClass._symbol) OrElse a1a2.Contains(DimenZdjClass._symbol) Then
            Tag_ASide(DimenZdjEle, DimenZdjClass._symbol, solidList, DimenZdjClass, DimensionTypeGrid)
        End If
    End Sub

    ''' <summary>
    ''' Creates the type by duplicating an existing one and hands it back through ByRef. It prefers
    ''' a type named "箭头 - 2.5mm Arial" in a family whose name contains "线性", and otherwise takes
    ''' the first type of family "线性尺寸标注样式". It does nothing when a type was passed in or the list
    ''' is empty.
    ''' </summary>
    Private Sub CreateDimenType(ByRef DimensionTypeEle As DimensionType, DimensionTypeList As List(Of Element), ByVal newEle As ElementType, dimenName As String, eletypeName As String, eletypeLen As Double, doc As Document)
        If DimensionTypeEle Is Nothing AndAlso DimensionTypeList.Count > 0 Then
            For Each ele In DimensionTypeList
                If ele.Name = "箭头 - 2.5mm Arial" AndAlso CType(ele, DimensionType).FamilyName.Contains("线性") Then
                    DimensionTypeEle = CType(ele, DimensionType).Duplicate(dimenName)
                    Exit For
                End If
            Next
            If DimensionTypeEle Is Nothing Then
                For i = 0 To DimensionTypeList.Count - 1
                    If CType(DimensionTypeList(i), DimensionType).FamilyName <> "线性尺寸标注样式" Then
                        Continue For
                    End If
                    If DimensionTypeList(i).GetParameters("记号") Is Nothing Then
                        Continue For
                    End If
                    DimensionTypeEle = CType(DimensionTypeList(i), DimensionType).Duplicate(dimenName)
                    Exit For
                Next
            End If
            ' Points the "记号" parameter at a tick-mark type: newEle when given, otherwise a
            ' duplicate of the current tick type named eletypeName. Its "记号尺寸" is set to
            ' eletypeLen mm in feet, e.g. 1.5 / 304.8 ≈ 0.00492. Errors here only show a message
            ' box, and the remaining settings still run.
            Try
                For Each para As Parameter In DimensionTypeEle.Parameters
                    If para.Definition.Name = "记号" Then
                        Dim eletyp As ElementType = doc.GetElement(para.AsElementId)
                        Dim newEleType As ElementType = Nothing
                        If newEle Is Nothing Then
                            newEleType = eletyp.Duplicate(eletypeName)
                        Else
                            newEleType = newEle
                        End If
                        For Each newPAra As Parameter In newEleType.Parameters
                            If newPAra.Definition.Name = "记号尺寸" Then
                                newPAra.Set(eletypeLen / 304.8)
                                Exit For
                            End If
                        Next
                        para.Set(newEleType.Id)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.Message.ToString + ex.StackTrace)
            End Try


            ' Each GetParameters(...)(0) assumes the parameter exists on the type, and a missing
            ' one throws. SetValueString values are parsed in the document's display units.
            DimensionTypeEle.GetParameters("记号线宽")(0).Set(1)
            DimensionTypeEle.GetParameters("尺寸界线控制点")(0).Set(1)
            DimensionTypeEle.GetParameters("尺寸界线长度")(0).SetValueString("6")
            DimensionTypeEle.GetParameters("尺寸界线延伸")(0).SetValueString("1")
            DimensionTypeEle.GetParameters("尺寸标注线延长")(0).SetValueString("1")
            DimensionTypeEle.GetParameters("文字偏移")(0).SetValueString("1")
            DimensionTypeEle.GetParameters("文字背景")(0).Set(1)
            DimensionTypeEle.GetParameters("颜色")(0).Set(0)
            DimensionTypeEle.GetParameters("文字大小")(0).SetValueString("0.5")
            ' Sets a format accuracy of 1 through the helper library, and only when it returns
            ' format options.
            Dim unitformatOption = RevitLibIxreVik.RevitVersionClass.GetUnitsFormatOptions(DimensionTypeEle)
            If Not unitformatOption Is Nothing Then
                RevitLibIxreVik.RevitVersionClass.SetFormatOptions(unitformatOption)
                unitformatOption.Accuracy = 1
                RevitLibIxreVik.RevitVersionClass.SetUnitsFormatOptions(DimensionTypeEle, unitformatOption)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 标注前修改
    ''' </summary>
    ''' <param name="modifyList"></param>
    Public Sub ModifyDimension(modifyList As (String, Double), _doc As Document)
        ' Merges one changed value into the dimension dictionary and redraws. It does nothing
        ' until TagZdj has stored a DimenZdjClass.
        If DimenZdjClass Is Nothing Then
            Exit Sub
        End If
        ' The new entry goes in first, so it wins over the old value: old {b1:100, h1:200} with
        ' ("b1", 150) gives {b1:150, h1:200}. When Item1 is Nothing, the drawing is simply redone
        ' with the same values.
        Dim dic As New Dictionary(Of String, Double)

        If Not modifyList.Item1 Is Nothing Then
            dic.Add(modifyList.Item1, modifyList.Item2)
        End If
        For Each key In DimenZdjClass._dimemsionValue.Keys
            If Not dic.ContainsKey(key) Then
                dic.Add(key, DimenZdjClass._dimemsionValue(key))
            End If
        Next
        DimenZdjClass._dimemsionValue = dic
        TagZdj(DimenZdjClass, _doc)
    End Sub

    ''' <summary>
    ''' Applies one grid-row edit and redraws using the caller's dictionary, which replaces the
    ''' stored one rather than merging with it. "侧锚位置" sets _direcChange to True for "左" or when the
    ''' row is hidden, the same rule as GetDirection. "旋转" is added only if dic lacks it, so an
    ''' existing rotation is not overwritten here.
    ''' </summary>
    Public Sub ModifyDimension(editorRow As DevExpress.XtraVerticalGrid.Rows.EditorRow, dic As Dictionary(Of String, Double), _doc As Document)
        Dim dicc = New Dictionary(Of String, Double)
        If editorRow.Properties.Caption = "侧锚位置" Then
            If editorRow.Visible Then
                Dim val = editorRow.Properties.Value
                If val = "左" Then
                    DimenZdjClass._direcChange = True
                Else
                    DimenZdjClass._direcChange = False
                End If
            Else
                DimenZdjClass._direcChange = True
            End If
        End If
        If editorRow.Properties.Caption = "旋转" Then
            Dim val = editorRow.Properties.Value
            If Not dic.ContainsKey("旋转") Then
                dic.Add("旋转", val)
            End If
        End If
        DimenZdjClass._dimemsionValue = dic
        TagZdj(DimenZdjClass, _doc)

    End Sub
    ''' <summary>
    ''' Applies the fixed style on every TagZdj call after CreateDimenType, so these values are the
    ''' final ones. The width factor is tried under either parameter name, and bold is set only when
    ''' that parameter exists.
    ''' </summary>
    Private Sub SetDimenType(ByRef DimensionTypeEle As Element)
        DimensionTypeEle.GetParameters("记号线宽")(0).Set(1)
        DimensionTypeEle.GetParameters("尺寸界线控制点")(0).Set(1)
        DimensionTypeEle.GetParameters("尺寸界线长度")(0).SetValueString("1")
        DimensionTypeEle.GetParameters("尺寸界线延伸")(0).SetValueString("1")
        DimensionTypeEle.GetParameters("尺寸标注线延长")(0).SetValueString("1")
        DimensionTypeEle.GetParameters("文字偏移")(0).SetValueString("1")
        DimensionTypeEle.GetParameters("文字字体")(0).Set("RomanS")
        DimensionTypeEle.GetParameters("文字背景")(0).Set(1)
        DimensionTypeEle.GetParameters("颜色")(0).Set(0)
        DimensionTypeEle.GetParameters("文字大小")(0).SetValueString("0.6")
        '设置宽度系数
        If Not DimensionTypeEle.LookupParameter("宽度系数") Is Nothing Then
            DimensionTypeEle.GetParameters("宽度系数")(0).SetValueString("0.7")
        ElseIf Not DimensionTypeEle.LookupParameter("宽度因子") Is Nothing Then
            DimensionTypeEle.GetParameters("宽度因子")(0).SetValueString("0.7")
        End If
        If Not DimensionTypeEle.GetParameters("粗体") Is Nothing AndAlso DimensionTypeEle.GetParameters("粗体").Count > 0 Then
            DimensionTypeEle.GetParameters("粗体")(0).Set(1)
        End If
    End Sub


    ''' <summary>
    ''' Collects the element's solids in model coordinates. Only solids inside a GeometryInstance
    ''' are taken, each is transformed by the instance transform, and zero-volume solids are
    ''' dropped. References are computed so the geometry can be referenced.
    ''' </summary>
    Private Function GetSolidFromEle(elem As Element) As List(Of Solid)
        Dim ListSolid = New List(Of Solid)
        Dim option1 As Options = doc.Application.Create.NewGeometryOptions()
        option1.ComputeReferences = True
        option1.IncludeNonVisibleObjects = True
        Dim elemGeometry = elem.Geometry(option1)
        If Not elemGeometry Is Nothing And elemGeometry.Count > 0 Then
            For Each ogj In elemGeometry
                If TypeOf (ogj) Is GeometryInstance Then
                    Dim inst = CType(ogj, GeometryInstance)
                    Dim geometry = inst.Symbol.Geometry(option1)
                    If Not geometry Is Nothing Then
                        geometry = geometry.GetTransformed(inst.Transform)
                        For Each ogj1 In geometry
                            If TypeOf (ogj1) Is Solid Then
                                If CType(ogj1, Solid).Volume = 0 Then
                                    Continue For
                                End If
                                ListSolid.Add(CType(ogj1, Solid))
                            End If
                        Next
                    End If
                End If
            Next
        End If
        Return ListSolid
    End Function

    ''' <summary>
    ''' Draws the b dimensions horizontally. _direcChange chooses which key goes left: True puts b1
    ''' left of _LimitPoints.Item1 and b2 right of Item3, and False swaps them.
    ''' </summary>
    Private Sub Tag_BSide(ele As Element, symbol As String, solidList As List(Of Solid), zdjClass As DimenZdjClass, dimensionTypeGrid As Element)
        Dim hlineStandard As Line = Nothing
        Dim b1 As String = "b1"
        Dim b2 As String = "b2"
        Dim sindex As String = ""
        Dim eindex As String = ""
        Dim referLftTopPt As New XYZ
        Dim referRgtTopPt As New XYZ
        Dim newBPt As New XYZ
        If zdjClass._direcChange Then
            sindex = b1
            eindex = b2
        Else
            sindex = b2
            eindex = b1
        End If
        Dim hValue = zdjClass._dimemsionValue(sindex)
        referLftTopPt = zdjClass._LimitPoints.Item1
        referRgtTopPt = zdjClass._LimitPoints.Item3
        ' Rotated case: one tick hangs 1/5 ft down from ViewCutPoint and another from a point
        ' hValue mm to its left. Both are rotated about -Z by "旋转" degrees around ViewCutPoint,
        ' and the dimension joins their lower ends. E.g. hValue 304.8 puts the second tick 1 ft
        ' left before rotation. The early exit means no second b or b0 dimension is drawn.
        If symbol = "侧壁立管支架" Then
            Dim tranf = Transform.CreateRotationAtPoint(-XYZ.BasisZ, zdjClass._dimemsionValue("旋转") * Math.PI / 180, ViewCutPoint)
            Dim newF = ViewCutPoint
            Dim newFTop = newF - preview.UpDirection / 5
            Dim newS = newF - preview.RightDirection * (hValue / 304.8)
            Dim newSTop = newS - preview.UpDirection / 5
            newF = tranf.OfPoint(newF)
            newFTop = tranf.OfPoint(newFTop)
            newS = tranf.OfPoint(newS)
            newSTop = tranf.OfPoint(newSTop)
            Dim referArray As New ReferenceArray
            Dim newLine As Line = Line.CreateBound(newF, newFTop)
            Dim newdownLine As Line = Line.CreateBound(newS, newSTop)
            Dim detailLine1 = doc.Create.NewDetailCurve(preview, newLine)
            Dim detailLine2 = doc.Create.NewDetailCurve(preview, newdownLine)
            tickCurveIds.Add(detailLine1.Id)
            tickCurveIds.Add(detailLine2.Id)
            Dim standardLine As Line = Line.CreateBound(CType(detailLine1.Location, LocationCurve).Curve.GetEndPoint(1), CType(detailLine2.Location, LocationCurve).Curve.GetEndPoint(1))
            referArray.Append(New Reference(detailLine1))
            referArray.Append(New Reference(detailLine2))
            Dim newDimen = doc.Create.NewDimension(preview, standardLine, referArray, dimensionTypeGrid)
            newDimen.Prefix = sindex + ":"
            newDimen.GetParameters("引线")(0).Set(0)
            Exit Sub
        End If
        ' The left dimension runs from Item1 leftwards by the first key's value.
        newBPt = referLftTopPt - preview.RightDirection * (hValue / 304.8)
        CreateLine(referLftTopPt, newBPt, sindex, dimensionTypeGrid)
        If Not OnlyB1.Contains(symbol) Then
            Dim eValue = zdjClass._dimemsionValue(eindex)
            newBPt = referRgtTopPt + preview.RightDirection * (eValue / 304.8)
            CreateLine(referRgtTopPt, newBPt, eindex, dimensionTypeGrid)
        End If
        ' b0 needs the "b0" key. It starts right of Item3 by the first key's value in feet plus
        ' the element's "竖杆高h" (already feet from AsDouble), then extends b0 mm further right.
        If H0Ele.Contains(symbol) Then
            sindex = "b0"
            Dim b0Value = zdjClass._dimemsionValue("b0")
            Dim ListHBySolMinZ As New SortedDictionary(Of Double, List(Of Solid))
            For Each sol In solidList
                Dim minPt As New XYZ
                Dim maxPt As New XYZ
                GetSolidMaxAndMinPt(sol, minPt, maxPt)
                If Not ListHBySolMinZ.ContainsKey(minPt.Z) Then
                    ListHBySolMinZ.Add(minPt.Z, New List(Of Solid))
                End If
                ListHBySolMinZ(minPt.Z).Add(sol)
            Next
            Dim hSol = ListHBySolMinZ.Values(ListHBySolMinZ.Count - 2)
            Dim xValue As New SortedDictionary(Of Double, Solid)
            For Each sol In hSol
                If Not xValue.ContainsKey(sol.ComputeCentroid().X) Then
                    xValue.Add(sol.ComputeCentroid().X, sol)
                End If
            Next
            Dim leftHsol = xValue.Last.Value
            Dim minpt1 As New XYZ
            Dim maxPt1 As New XYZ
            GetSolidMaxAndMinPt(leftHsol, minpt1, maxPt1)
            Dim secondnewBPt As XYZ
            Dim thirdnewBPt As XYZ
            Dim va55habveal = ele.GetParameters("竖杆高h")(0).AsDouble
            secondnewBPt = referRgtTopPt + preview.RightDirection * ((hValue / 304.8) + va55habveal)
            thirdnewBPt = secondnewBPt + preview.RightDirection * (b0Value / 304.8)
            CreateLine(secondnewBPt, thirdnewBPt, sindex, dimensionTypeGrid)
        End If
    End Sub

    ''' <summary>
    ''' Builds one horizontal dimension: a 1/10 ft tick hanging down at each point and the span
    ''' between the points. CreateDimen turns its first two arguments into the referenced ticks and
    ''' uses the third as the line the dimension runs along.
    ''' </summary>
    Private Sub CreateLine(firstPT As XYZ, secondPt As XYZ, prefix As String, dimensionTypeGrid As Element)
        Dim standardLine As Line = Line.CreateBound(firstPT, firstPT - preview.UpDirection / 10)
        Dim newline As Line = Line.CreateBound(secondPt, secondPt - preview.UpDirection / 10)
        Dim newdownLine As Line = Line.CreateBound(secondPt, firstPT)
        CreateDimen(standardLine, newline, newdownLine, dimensionTypeGrid, prefix)
    End Sub
    ''' <summary>
    ''' Makes the first two lines detail curves in the preview view and records their ids for
    ''' deletion on the next TagZdj. It then dimensions between them along the third line, with a
    ''' prefix such as "b1:" and "引线" set to 0.
    ''' </summary>
    Private Sub CreateDimen(newline As Line, newdownline As Line, standardLine As Line, dimensionTypeGrid As Element, prefix As String)
        Dim referArray As New ReferenceArray
        Dim detailLine1 = doc.Create.NewDetailCurve(preview, newline)
        Dim detailLine2 = doc.Create.NewDetailCurve(preview, newdownline)
        tickCurveIds.Add(detailLine1.Id)
        tickCurveIds.Add(detailLine2.Id)
        referArray.Append(New Reference(detailLine1))
        referArray.Append(New Reference(detailLine2))
        Dim newDimen = doc.Create.NewDimension(preview, standardLine, referArray, dimensionTypeGrid)
        newDimen.Prefix = prefix + ":"
        newDimen.GetParameters("引线")(0).Set(0)
    End Sub
    ''' <summary>
    ''' Draws the h dimensions vertically on the left. Solids are grouped by the Z of the corner
    ''' that GetSolidMaxAndMinPt returns in its first ByRef, which is the Max corner, so layers are
    ''' keyed by top height in ascending order.
    ''' </summary>
    Private Sub Tag_HSide(v As String, solidList As List(Of Solid), zdjClass As DimenZdjClass, dimensionTypeGrid As Element)
        If Not zdjClass._dimemsionValue.ContainsKey("h1") Then
            Exit Sub
        End If
        '先给部件按照标高分层
        Dim ListAllByZ As New SortedDictionary(Of Double, List(Of Solid))
        For Each solid In solidList
            Dim minPt As New XYZ
            Dim maxPt As New XYZ
            GetSolidMaxAndMinPt(solid, minPt, maxPt)
            If Not ListAllByZ.ContainsKey(minPt.Z) Then
                ListAllByZ.Add(minPt.Z, New List(Of Solid))
            End If
            ListAllByZ(minPt.Z).Add(solid)
        Next
        Dim hlineStandard As Line = Nothing
        Dim hlineSecondDime As String = ""
        Dim refArray As New ReferenceArray
        Dim referHFromPt As New XYZ
        Dim referHToPt As New XYZ
        Dim hValue = zdjClass._dimemsionValue("h1")
        hlineSecondDime = "h1"
        ' Start point: 单臂吊架 uses Item2, and 复合支架/龙门支架 use Item1 moved 1 ft left (RightDirection is
        ' a unit vector). Other symbols take the Max corner of the first solid in the
        ' second-highest layer, moved 1 ft left; this needs at least two layers.
        Select Case v
            Case "单臂吊架"
                referHFromPt = zdjClass._LimitPoints.Item2
                referHToPt = referHFromPt - preview.UpDirection * (hValue / 304.8)
            Case "复合支架", "龙门支架"
                referHFromPt = zdjClass._LimitPoints.Item1 - preview.RightDirection
                referHToPt = referHFromPt - preview.UpDirection * (hValue / 304.8)
            Case Else
                '获得左下角最高的长方体底面的左点
                Dim listSol = ListAllByZ.Values(ListAllByZ.Count - 2)
                Dim l1 = listSol(0)
                Dim maxPt As New XYZ(0, 0, 0)
                GetSolidMaxAndMinPt(l1, referHFromPt, maxPt)
                referHFromPt = referHFromPt - preview.RightDirection
                ' For 复合生根吊架 with _direcChange True, the start point moves right by half the
                ' element's "总宽B" in feet.
                If v = "复合生根吊架" Then
                    Dim newBpt As XYZ = New XYZ(0, 0, 0)
                    Dim bVal = doc.GetElement(zdjClass._eleid).GetParameters("总宽B")(0).AsDouble
                    newBpt = preview.RightDirection * bVal
                    If Not zdjClass._direcChange Then
                        referHFromPt = referHFromPt
                    Else
                        referHFromPt += newBpt / 2
                    End If
                ElseIf v = "抗震单层龙门吊架" OrElse v = "抗震双层龙门吊架" Then
                    ' For the 抗震 portal types, the layer used is the second-last among layers
                    ' holding exactly two solids, so there must be at least two such layers.
                    Dim secondspitySol = ListAllByZ.Where(Function(e) e.Value.Count = 2).ToList
                    listSol = secondspitySol(secondspitySol.Count - 2).Value
                    l1 = listSol(0)
                    maxPt = New XYZ(0, 0, 0)
                    GetSolidMaxAndMinPt(l1, referHFromPt, maxPt)
                    referHFromPt = referHFromPt - preview.RightDirection
                    Dim va = zdjClass._dimemsionValue("b1") / 304.8
                    Dim vb = zdjClass._dimemsionValue("b2") / 304.8
                    Dim fdbyb = doc.GetElement(zdjClass._eleid).GetParameters("竖杆宽b")(0).AsDouble
                    referHFromPt = referHFromPt
                End If
                referHToPt = referHFromPt - preview.UpDirection * (hValue / 304.8)
        End Select
        ' Ticks point 1/10 ft left, and the dimension runs vertically between the two points.
        Dim newhLine1 As Line = Line.CreateBound(referHFromPt, referHFromPt - preview.RightDirection / 10)
        Dim newhLine2 As Line = Line.CreateBound(referHToPt, referHToPt - preview.RightDirection / 10)
        hlineStandard = Line.CreateBound(referHToPt, referHFromPt)
        CreateDimen(newhLine1, newhLine2, hlineStandard, dimensionTypeGrid, hlineSecondDime)
        ' Extra dimensions h2, h3 and so on come from the gaps between consecutive Item2 values of
        ' _LimitPoints.Item4, used directly as feet. Most symbols sort descending and chain from
        ' h1's bottom: 5, 3, 1 give gaps of -2 and -2, so h2 runs 2 ft down from there and h3
        ' another 2 ft. 复合支架/龙门支架 sort ascending: 1, 3, 5 give +2 and +2, and h2 starts at h1's
        ' top going up.
        If zdjClass._LimitPoints.Item4.Count > 1 Then
            Dim index As Integer = 1
            '依照距离进行排序
            Dim pointList = zdjClass._LimitPoints.Item4.Select(Function(e) e.Item2).ToList
            pointList = pointList.OrderByDescending(Function(e) e).ToList
            If v = "复合支架" OrElse v = "龙门支架" Then
                pointList = pointList.OrderBy(Function(e) e).ToList
            End If
            For i = 0 To pointList.Count - 1
                ' The last value has no successor, so n values give n-1 extra dimensions.
                If i + 1 > pointList.Count - 1 Then
                    Continue For
                End If
                Dim vint = pointList(i + 1) - pointList(i)
                index += 1
                If v = "复合支架" OrElse v = "龙门支架" Then
                    If i > 0 Then
                        referHFromPt = referHToPt
                    End If
                    referHToPt = referHFromPt + preview.UpDirection * vint
                Else
                    referHFromPt = referHToPt
                    referHToPt = referHFromPt + preview.UpDirection * vint
                End If
                newhLine1 = Line.CreateBound(referHFromPt, referHFromPt - preview.RightDirection / 10)
                newhLine2 = Line.CreateBound(referHToPt, referHToPt - preview.RightDirection / 10)
                hlineStandard = Line.CreateBound(referHToPt, referHFromPt)
                hlineSecondDime = "h" & index

                CreateDimen(newhLine1, newhLine2, hlineStandard, dimensionTypeGrid, hlineSecondDime)
            Next
        End If
        ' h0 is drawn for the lowest layer only, since the loop exits after one pass, and here the
        ' Min corner is read. That point moves left by its distance from the last h dimension
        ' line, and h0 extends downward from it.
        If H0Ele.Contains(v) Then
            For Each hh In ListAllByZ.Keys
                hlineSecondDime = "h0"
                Dim hSolid = ListAllByZ(hh)(0)
                Dim minZPT = New XYZ
                Dim solid = hSolid
                Dim maxPt As New XYZ(0, 0, 0)
                GetSolidMaxAndMinPt(solid, maxPt, minZPT)
                Dim vals = hlineStandard.Distance(minZPT)
                referHFromPt = minZPT - preview.RightDirection * vals
                referHToPt = referHFromPt - preview.UpDirection * (zdjClass._dimemsionValue("h0") / 304.8)
                Dim newhLine11 As Line = Line.CreateBound(referHFromPt, referHFromPt - preview.RightDirection / 10)
                Dim newhLine21 As Line = Line.CreateBound(referHToPt, referHToPt - preview.RightDirection / 10)
                hlineStandard = Line.CreateBound(referHToPt, referHFromPt)
                CreateDimen(newhLine11, newhLine21, hlineStandard, dimensionTypeGrid, hlineSecondDime)
                Exit For
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws the a dimensions horizontally. The start lies left of Item1 by b1 mm and is raised by
    ''' half of h1 (0 when there is no h1). 龙门支架 instead offsets by b1 minus "竖杆高h" and lowers the
    ''' start by half of h1. "竖杆高h" and "b1" must exist.
    ''' </summary>
    Private Sub Tag_ASide(elem As Element, symbol As String, solidList As List(Of Solid), zdjClass As DimenZdjClass, dimensionTypeGrid As Element)
        Dim habveal As Double = elem.GetParameters("竖杆高h")(0).AsDouble
        Dim aveal As Double = 0
        If Not elem.LookupParameter("加固杆高h") Is Nothing Then
            aveal = elem.LookupParameter("加固杆高h").AsDouble
        End If
        Dim halfhValue As Double = 0
        If zdjClass._dimemsionValue.ContainsKey("h1") Then
            halfhValue = zdjClass._dimemsionValue("h1") / 304.8 / 2
        End If
        Dim aFromPt = zdjClass._LimitPoints.Item1 - preview.RightDirection * (zdjClass._dimemsionValue("b1") / 304.8) + preview.UpDirection * halfhValue
        If symbol = "龙门支架" Then
            aFromPt = zdjClass._LimitPoints.Item1 - preview.RightDirection * (zdjClass._dimemsionValue("b1") / 304.8 - habveal) - preview.UpDirection * halfhValue
        End If

        '第一根
        Dim aToPt = aFromPt - preview.UpDirection / 10
        Dim a1Value As Double = 0
        Dim a2Value As Double = 0
        Dim a3Value As Double = 0
        ' For 龙门吊架 symbols the "纵向斜撑" key must exist, and transRowToDic adds it only for a
        ' non-empty row. With 1, a1 runs right from the left start and a2 runs left from a point
        ' b2 right of Item3 and half h1 up, then the method stops. With 0, no a dimensions are
        ' drawn.
        If symbol.Contains("龙门吊架") AndAlso zdjClass._dimemsionValue("纵向斜撑") = 1 Then
            a1Value = (zdjClass._dimemsionValue("a1") / 304.8)
            Dim newWithNewA1Pt = aFromPt + preview.RightDirection * a1Value
            Dim newWithNewA1Pt1 = newWithNewA1Pt - preview.UpDirection / 10
            CreateLine(aFromPt, newWithNewA1Pt, "a1", dimensionTypeGrid)
            a2Value = (zdjClass._dimemsionValue("a2") / 304.8)
            aFromPt = zdjClass._LimitPoints.Item3 + preview.RightDirection * (zdjClass._dimemsionValue("b2") / 304.8) + preview.UpDirection * halfhValue
            newWithNewA1Pt = aFromPt - preview.RightDirection * a2Value
            newWithNewA1Pt1 = newWithNewA1Pt - preview.UpDirection / 10
            CreateLine(aFromPt, newWithNewA1Pt, "a2", dimensionTypeGrid)
            Exit Sub
        Else
            If symbol.Contains("龙门吊架") AndAlso zdjClass._dimemsionValue("纵向斜撑") = 0 Then
                Exit Sub
            End If
            ' The "加固杆" integers become Booleans, and each enables its dimension only when its key
            ' is present. a2 starts after a1's end plus "加固杆高h", and a3 after a2's end plus the
            ' same. E.g. a1 = 304.8 mm (1 ft) with 加固杆高h 0.1 ft starts a2 1.1 ft right of a1's
            ' start. A disabled a1 leaves a1Value at 0.
            Dim a1 As Boolean = elem.LookupParameter("加固杆1").AsInteger
            Dim a2 As Boolean = elem.LookupParameter("加固杆2").AsInteger
            Dim a3 As Boolean = elem.LookupParameter("加固杆3").AsInteger
            If a1 And zdjClass._dimemsionValue.ContainsKey("a1") Then
                a1Value = (zdjClass._dimemsionValue("a1") / 304.8)
                Dim newWithNewA1Pt = aFromPt + preview.RightDirection * a1Value
                Dim newWithNewA1Pt1 = newWithNewA1Pt - preview.UpDirection / 10
                CreateLine(aFromPt, newWithNewA1Pt, "a1", dimensionTypeGrid)
            End If
            If a2 And zdjClass._dimemsionValue.ContainsKey("a2") Then
                a2Value = (zdjClass._dimemsionValue("a2") / 304.8)

                aFromPt = aFromPt + preview.RightDirection * (a1Value + aveal)
                Dim newWithNewA2Pt = aFromPt + preview.RightDirection * a2Value
                Dim newWithNewA2Pt1 = newWithNewA2Pt - preview.UpDirection / 10
                CreateLine(aFromPt, newWithNewA2Pt, "a2", dimensionTypeGrid)
            End If
            If a3 And zdjClass._dimemsionValue.ContainsKey("a3") Then
                a3Value = (zdjClass._dimemsionValue("a3") / 304.8)
                aFromPt = aFromPt + preview.RightDirection * (a2Value + aveal)
                Dim newWithNewA3Pt = aFromPt + preview.RightDirection * a3Value
                Dim newWithNewA3Pt1 = newWithNewA3Pt - preview.UpDirection / 10
                CreateLine(aFromPt, newWithNewA3Pt, "a3", dimensionTypeGrid)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Maps the bounding-box corners from the box's own coordinates to model coordinates by basis
    ''' and origin, the same as Transform.OfPoint. The first ByRef receives the Max corner and the
    ''' second the Min corner; callers here pass variables named in both orders, so what they get
    ''' depends on position, not name.
    ''' </summary>
    Private Sub GetSolidMaxAndMinPt(s As Solid, ByRef maxPt As XYZ, ByRef minPt As XYZ)
        Dim tranf = s.GetBoundingBox.Transform
        Dim vt1 = tranf.Basis(0), vt2 = tranf.Basis(1), vt3 = tranf.Basis(2), vt4 = tranf.Origin
        Dim minX = s.GetBoundingBox.Min.X * vt1.X + s.GetBoundingBox.Min.Y * vt2.X + s.GetBoundingBox.Min.Z * vt3.X + vt4.X,
            minY = s.GetBoundingBox.Min.X * vt1.Y + s.GetBoundingBox.Min.Y * vt2.Y + s.GetBoundingBox.Min.Z * vt3.Y + vt4.Y,
            minZ = s.GetBoundingBox.Min.X * vt1.Z + s.GetBoundingBox.Min.Y * vt2.Z + s.GetBoundingBox.Min.Z * vt3.Z + vt4.Z
        Dim solidMinPt = New XYZ(minX, minY, minZ)
        Dim maxX = s.GetBoundingBox.Max.X * vt1.X + s.GetBoundingBox.Max.Y * vt2.X + s.GetBoundingBox.Max.Z * vt3.X + vt4.X,
            maxY = s.GetBoundingBox.Max.X * vt1.Y + s.GetBoundingBox.Max.Y * vt2.Y + s.GetBoundingBox.Max.Z * vt3.Y + vt4.Y,
            maxZ = s.GetBoundingBox.Max.X * vt1.Z + s.GetBoundingBox.Max.Y * vt2.Z + s.GetBoundingBox.Max.Z * vt3.Z + vt4.Z
        maxPt = New XYZ(maxX, maxY, maxZ)
        minPt = New XYZ(minX, minY, minZ)
    End Sub

    ''' <summary>
    ''' Builds the dimension dictionary from grid rows. For each key from GetTagByName, it looks for
    ''' a child row with that caption in listRows(0), then in listRows(1). Only visible rows with a
    ''' non-empty value are added, so hidden rows are neither shown nor dimensioned. Row values are
    ''' Objects converted to Double on Add.
    ''' </summary>
    Public Function transRowToDic(listRows As List(Of DevExpress.XtraVerticalGrid.Rows.BaseRow), symbolName As String) As Dictionary(Of String, Double)
        transRowToDic = New Dictionary(Of String, Double)
        For Each s In GetTagByName(symbolName)
            Dim cr As DevExpress.XtraVerticalGrid.Rows.BaseRow = listRows(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption = s)
            If cr Is Nothing Then
                cr = listRows(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption = s)
            End If
            If Not cr Is Nothing AndAlso cr.Visible Then
                Dim val = cr.Properties.Value
                If val <> "" Then
                    transRowToDic.Add(s, val)
                End If
            Else
                '不可见的行不显示 也不标注
            End If
        Next
        ' "总宽B" is always read from the first row group, and for 侧壁立管支架 "旋转" is read from the
        ' second.
        Dim r1 = listRows(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption = "总宽B")
        If r1.Properties.Value <> "" Then
            transRowToDic.Add("总宽B", r1.Properties.Value)
        End If
        If symbolName = "侧壁立管支架" Then
            r1 = listRows(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption = "旋转")
            If r1.Properties.Value <> "" Then
                transRowToDic.Add("旋转", r1.Properties.Value)
            End If
        End If

        ' "纵向斜撑" becomes 0 for "无" and 1 for any other non-empty value; when the row is empty the
        ' key is absent, which Tag_ASide then cannot read.
        If symbolName.Contains("龙门吊架") Then
            r1 = listRows(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption = "纵向斜撑")
            If r1.Properties.Value = "无" Then
                transRowToDic.Add("纵向斜撑", 0)
            ElseIf r1.Properties.Value <> "" Then
                transRowToDic.Add("纵向斜撑", 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' The result is stored as _direcChange. It is False only when the symbol is in direclist and
    ''' the visible "侧锚位置" row holds something other than "左"; otherwise it is True.
    ''' </summary>
    Public Function GetDirection(listRows As List(Of DevExpress.XtraVerticalGrid.Rows.BaseRow), symbolName As String) As Boolean
        GetDirection = True
        If direclist.Contains(symbolName) Then
            Dim r1 = listRows(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption = "侧锚位置")
            If r1.Visible Then
                Dim val = r1.Properties.Value
                If val = "左" Then
                    Return GetDirection
                Else
                    Return Not GetDirection
                End If
            Else
                Return GetDirection
            End If
        Else
            Return GetDirection
        End If
    End Function


    ''' <summary>
    ''' Lists the keys to dimension for a symbol. E.g. "U型吊架(延长)" gives h1, b1, b2, h0, b0, a1, a2,
    ''' a3; "侧壁立管支架" gives b1 only; "单臂吊架" gives h1 only. No symbol gets a key twice, which matters
    ''' because transRowToDic adds each key with Dictionary.Add.
    ''' </summary>
    Public Function GetTagByName(symbolName As String) As List(Of String)
        Dim SigleSide As New List(Of String) From {"水平支架", "水平斜撑支架", "侧壁立管支架"}
        Dim hasHSide As New List(Of String) From {"L型吊架", "U型吊架", "U型吊架(延长)", "U型吊架(吊杆)", "复合生根吊架", "抗震单层龙门吊架", "抗震双层龙门吊架", "龙门支架", "复合支架", "水平支架", "水平斜撑支架"}
        Dim aside As New List(Of String) From {"抗震单层龙门吊架", "抗震双层龙门吊架"}

        Dim list As New List(Of String)
        If symbolName = "侧壁立管支架" Then
            list.Add("b1")
        End If
        If Not SigleSide.Contains(symbolName) Then
            list.Add("h1")
        End If
        If hasHSide.Contains(symbolName) Then
            list.Add("b1")
            list.Add("b2")
        End If
        If H0Ele.Contains(symbolName) Then
            list.Add("h0")
            list.Add("b0")
        End If
        If aside.Contains(symbolName) Then
            list.Add("a1")
            list.Add("a2")
        End If
        If AEle.Contains(symbolName) Then
            list.Add("a1")
            list.Add("a2")
            list.Add("a3")
        End If
        Return list
    End Function
    ''' <summary>
    ''' Returns True only for the seven names listed, which include row captions handled elsewhere
    ''' in this class, such as 侧锚位置, 旋转 and 纵向斜撑.
    ''' </summary>
    Public Function JudgeModify(symbolName As String) As Boolean
        JudgeModify = False
        Dim ModifyList As New List(Of String) From {
            "加固杆根数", "侧锚位置", "竖杆规格", "加固杆规格",
            "纵向斜撑", "旋转", "横担规格"
        }
        If ModifyList.Contains(symbolName) Then
            JudgeModify = True
        End If
    End Function
End Class
