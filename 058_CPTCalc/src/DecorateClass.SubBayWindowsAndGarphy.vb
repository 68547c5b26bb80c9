' Computes plan outlines and deduction figures for bay-window family instances that cross a wall,
' working in millimetres converted from Revit's internal feet. SubBayWindowsHole and SubBayWindows
' take a wall plus the bay windows crossing it and build a bracketed formula string.
' SubBayWindowsHole also adds to a running area. GetBayWindowsGarphy picks one of two outline
' builders by the instance's family name and returns a closed polyline rotated about the insertion
' point, with bottom and top heights passed back by reference. GetLDMPoleCrossWallLB narrows the
' shared overlap table PubModule.colIntersetElems to elements of selected component classes, and
' GetSideFaceCheckContent appends one check record to a CalcResult.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib
Imports CptLib.ert
Imports CptLib
Imports RevitCalc
Imports CptLib.JackNumComponent
Imports GraphicsMathLib
Imports LockClass
Imports LockDLL
Imports CptLib.BaseLayerName
Imports Microsoft.VisualBasic.ApplicationServices
Imports LDMEntryCalc
Imports CptLib.OrnamentLib
Imports RevitLib
Imports ElevationLib
Imports btFy13pd5uf4WC4h18


Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 获取楼道内墙窗套内轮廓
    ''' </summary>
    Private Sub GetLDMPoleCrossWallLB(ByVal pole As Element, ByRef colCrossWallLB As Collection)
        '得到与第一个构件有重叠的对象,不包括自身  2022-2-16
        If PubModule.IsSingleComponentCalc OrElse PubModule.IsSomeComponentCalc Then Exit Sub

        ' The collection is replaced only after the single- or some-component early exit, so in
        ' those modes the caller's collection is left as passed; past this point every exit hands
        ' back a new collection, empty or filtered.
        colCrossWallLB = New Collection

        ' The overlap table is keyed by the element id as a string; a missing table, an empty
        ' table or a missing key ends here with the empty collection.
        If PubModule.colIntersetElems Is Nothing OrElse PubModule.colIntersetElems.Count <= 0 _
            OrElse PubModule.colIntersetElems.Contains(pole.Id.IntegerValue.ToString) = False Then Exit Sub
        ' The stored value is the collection of elements overlapping this one, which can include
        ' the element itself.
        Dim col As Collection = PubModule.colIntersetElems(pole.Id.IntegerValue.ToString)
        If col Is Nothing OrElse col.Count = 0 Then Exit Sub
        For Each elem As Element In col
            ' Skips the element itself by comparing integer ids, so only other elements are
            ' considered.
            If elem.Id.IntegerValue <> pole.Id.IntegerValue Then
                ' The component class name is resolved through MemoryProperDataClass with a fixed
                ' lookup argument; it decides whether the element is kept.
                Dim className As String = MemoryProperDataClass.GetComponentClassName(elem, elem.Document, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                Select Case className
                    ' Only elements whose class name matches one of these seven values are
                    ' collected; all others are dropped silently.
                    Case kgbOBx7BanbFa22Hp9.ol99ukmDA(4468), kgbOBx7BanbFa22Hp9.ol99ukmDA(4478), kgbOBx7BanbFa22Hp9.ol99ukmDA(4488), kgbOBx7BanbFa22Hp9.ol99ukmDA(4500), kgbOBx7BanbFa22Hp9.ol99ukmDA(4512), kgbOBx7BanbFa22Hp9.ol99ukmDA(4520), kgbOBx7BanbFa22Hp9.ol99ukmDA(4540)
                        colCrossWallLB.Add(elem)
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' 获取侧立面检查内容
    ''' </summary>
    Public Sub GetSideFaceCheckContent(ByVal colQJId As Collection, ByRef calcResult As CalcResult)
        ' Created on first use so that repeated calls append to the same collection instead of
        ' replacing earlier records.
        If calcResult.col3DCheckDedContent Is Nothing Then calcResult.col3DCheckDedContent = New Collection
        ' One CheckContent is added per call, however many ids are passed.
        Dim content As New CheckContent  '每个起架 都记录检查的内容
        content.Name = "门厅外门窗扣减内容"
        For Each id As Integer In colQJId
            ' Each id is followed by the same fixed text, so ids 3 and 5 give "3…5…" with that
            ' text after each; an empty colQJId adds nothing to Id.
            content.Id &= id.ToString & "号'窨井('外墙面排列及'窨井'外墙大样'"
        Next
        calcResult.col3DCheckDedContent.Add(content)
    End Sub

    ''' <summary>
    ''' 获取显示为外挑窗洞口的洞口面积
    ''' </summary>
    Private Sub SubBayWindowsHole(ByVal elem As Element _
                                   , ByVal colCorssBayWindows As Collection, ByRef area As Double, ByRef formula As String)
        ' Returns before touching area or formula, so with no crossing windows the caller keeps
        ' whatever values it passed in.
        If colCorssBayWindows Is Nothing OrElse colCorssBayWindows.Count = 0 Then Exit Sub
        Dim sillHeight As Integer = 0 '台度高度
        Dim bottomOffset As Integer = 0
        ' Fills sillHeight and bottomOffset by reference with the wall's absolute heights; IsCross
        ' compares these with each window's hole.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, elem, sillHeight, bottomOffset)
        ' dblX and dblY are parallel arrays of segment length and deduction width, one pair per
        ' intersected segment, used only to build the formula text.
        Dim dblX As Double() = Nothing
        Dim dblY As Double() = Nothing
        For Each baywindows As Element In colCorssBayWindows
            Dim dedCurHeight As Double = 0 '洞口宽度 
            Dim dedVerLen As Double = 0 '洞口高度 
            With CType(baywindows, FamilyInstance)
                Dim bottomHeight As Double = 0  '台度高度
                Dim upHeight As Double = 0  '窗洞口上皮高
                Dim holeLine As CadLib.GraphicsBlock = Nothing
                Dim shadowLine As CadLib.GraphicsBlock
                ' Returns the window's shadow outline and fills the hole width, height and
                ' bottom/top heights by reference; a Nothing outline skips the window.
                shadowLine = GetBayWindowsHoleGarphy(CType(baywindows, FamilyInstance), dedCurHeight, dedVerLen, bottomHeight, upHeight, holeLine)
                If Not shadowLine Is Nothing Then
                    Dim wallWidthArea As Double = 0  '减扣宽
                    ' A deduction is made only when IsCross reports that the wall's height range
                    ' meets the hole, and it supplies the width to multiply by.
                    If IsCross(sillHeight, bottomOffset, dedCurHeight, dedVerLen, wallWidthArea) Then
                        Dim olderInterLine() As CadLib.GraphicsBlock = Nothing
                        ' Intersects the current wall graphic CurGraphy with the window's shadow
                        ' outline; each resulting piece is one segment that gets a deduction.
                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, shadowLine, olderInterLine)
                        If Not olderInterLine Is Nothing Then
                            For Each line As CadLib.GraphicsBlock In olderInterLine
                                Dim dsLen As Double = line.CalcLen()  '2023-8-14
                                ' area is accumulated, never reset, across windows and segments;
                                ' for example a 1200 mm segment with a width of 300 adds 360000.
                                area += dsLen * wallWidthArea
                                If dblX Is Nothing Then
                                    ReDim dblX(0)
                                    ReDim dblY(0)
                                Else
                                    ' Both arrays are grown by one slot together, so their indexes
                                    ' stay paired for ReturnFormula.
                                    ReDim Preserve dblX(dblX.Length)
                                    ReDim Preserve dblY(dblY.Length)
                                End If
                                dblX(dblX.Length - 1) = dsLen
                                dblY(dblY.Length - 1) = wallWidthArea
                            Next

                        End If


                    End If
                End If

            End With
        Next
        ' ReturnFormula turns the paired lengths and widths into text; with no segments the arrays
        ' stay Nothing.
        Dim calcDetail As String = ReturnFormula(dblX, dblY)
        ' Drops the final character of the text, the same trimming SubBayWindows applies to its
        ' trailing '+'.
        If Not calcDetail Is Nothing AndAlso calcDetail.Length > 0 Then calcDetail = calcDetail.Substring(0, calcDetail.Length - 1)
        ' formula is overwritten, not appended to; with no segments it becomes "()".
        formula = "(" & calcDetail & ")"
    End Sub

    ''' <summary>
    ''' 获取显示为外挑窗
    ''' </summary>
    Private Sub SubBayWindows(ByVal elem As Element _
                                  , ByVal colCorssBayWindows As Collection, ByRef area As Double, ByRef formula As String)
        ' Same early exit as SubBayWindowsHole: formula keeps its incoming value when there are no
        ' crossing windows.
        If colCorssBayWindows Is Nothing OrElse colCorssBayWindows.Count = 0 Then Exit Sub
        Dim tmpFormula As String = ""
        ' The loop variable is typed FamilyInstance, so every item in the collection must be one,
        ' or the cast throws.
        For Each baywindows As FamilyInstance In colCorssBayWindows
            Dim tmpArea As Double = 0
            ' Dispatches on family name: two names share GetSubBayWindowsArea1 and three share
            ' GetSubBayWindowsArea5, while the others each have their own routine.
            If baywindows.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6912) OrElse baywindows.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6924) Then
                tmpArea = GetSubBayWindowsArea1(elem, baywindows)
            ElseIf baywindows.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6948) Then
                tmpArea = GetSubBayWindowsArea2(elem, baywindows)
            ElseIf baywindows.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6960) Then
                tmpArea = GetSubBayWindowsArea3(elem, baywindows)
            ElseIf baywindows.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6972) Then
                tmpArea = GetSubBayWindowsArea6(elem, baywindows)
            ElseIf baywindows.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6990) OrElse baywindows.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(7008) OrElse baywindows.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(7026) Then
                tmpArea = GetSubBayWindowsArea5(elem, baywindows)
            ElseIf baywindows.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(7044) Then
                tmpArea = GetSubBayWindowsArea4(elem, baywindows)
            End If
            ' Each area is in square millimetres and is divided by 1000 twice to give square
            ' metres, e.g. 2400000 becomes 2.4. An unmatched family name still adds a 0 term. Only
            ' formula is set in this method; area is not changed.
            tmpFormula &= CTDbl(tmpArea / 1000 / 1000) & "+"
        Next
        ' Removes the trailing '+' left by the loop.
        If Not tmpFormula Is Nothing AndAlso tmpFormula.Length > 0 Then tmpFormula = tmpFormula.Substring(0, tmpFormula.Length - 1)
        formula = "(" & tmpFormula & ")"
    End Sub

    ''' <summary>
    ''' 获取宾馆凸窗图形数据 2023-10-9 只是没有外挑部分的飘窗 2023-10-9 带外挑部分的飘窗 2024-4-20
    ''' </summary>
    Public Function GetBayWindowsGarphy(ByVal elem As FamilyInstance _
                                  , ByRef winUpHeight As Double, ByRef winDownHeight As Double) As CadLib.GraphicsBlock
        '外挑凸窗族名
        If elem.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6912) OrElse elem.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6924) Then
            ' The family names here, and at the final ElseIf, all use the plain outline from
            ' GetBayWindowsGarphy1.
            Return GetBayWindowsGarphy1(elem, winUpHeight, winDownHeight)
        ElseIf elem.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6948) Then
            Return GetBayWindowsGarphy1(elem, winUpHeight, winDownHeight)
        ElseIf elem.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6960) Then
            Return GetBayWindowsGarphy1(elem, winUpHeight, winDownHeight)
        ElseIf elem.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6972) Then
            Return GetBayWindowsGarphy1(elem, winUpHeight, winDownHeight)
            '2024-4-20
        ElseIf elem.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(6990) OrElse elem.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(7008) OrElse elem.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(7026) Then
            ' Only these three family names use GetBayWindowsGarphy2, which builds the notched
            ' outline with a platform.
            Return GetBayWindowsGarphy2(elem, winUpHeight, winDownHeight)
        ElseIf elem.Symbol.FamilyName = kgbOBx7BanbFa22Hp9.ol99ukmDA(7044) Then
            Return GetBayWindowsGarphy1(elem, winUpHeight, winDownHeight)
        End If
        ' An unrecognised family name returns Nothing and leaves both height arguments unchanged.
        Return Nothing
    End Function



    ''' <summary>
    ''' 获取宾馆飘窗无封板图形数据
    ''' </summary>
    Private Function GetBayWindowsGarphy1(ByVal elem As FamilyInstance _
                                  , ByRef holeUpHeight As Double, ByRef holeDownHeight As Double) As CadLib.GraphicsBlock
        ' The instance must be point-based, because its Location is cast to LocationPoint.
        Dim lp As LocationPoint = elem.Location
        ' 304.8 converts Revit's internal feet to millimetres, the unit used for all lengths
        ' below.
        Dim moveBasePoint As New CadLib.PointDouble(lp.Point.X * 304.8, lp.Point.Y * 304.8)
        ' Rotation is in radians; it is converted to degrees for ComponentMath.RotatePoint.
        Dim rotAngle As Double = lp.Rotation / Math.PI * 180
        Dim holeWidth As Double = 0 '洞口宽 + 左右外墙板 
        Dim leftOutHeight As Double = 0 '左外墙板  高度
        Dim rightOutHeight As Double = 0 '右外墙板  高度
        Dim winUpHeight As Double = 0 '窗上皮高 

        ' All six parameters are read from the instance's type element, not from the instance.
        Dim tmPara = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7072))
        Dim tmPara2 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7080))
        Dim tmPara3 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7116))
        Dim tmPara4 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7128))
        Dim tmPara5 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7166))
        Dim tmPara6 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7176))
        ' CInt rounds to whole millimetres, so a value of 1799.6 becomes 1800.
        If Not tmPara Is Nothing Then holeWidth = CInt(tmPara.AsDouble * 304.8)
        If Not tmPara2 Is Nothing Then winUpHeight = CInt(tmPara2.AsDouble * 304.8)
        ' A side panel's height counts only when its flag parameter is nonzero; otherwise that
        ' side adds nothing to the outline width.
        If Not tmPara5 Is Nothing AndAlso tmPara5.AsInteger <> 0 AndAlso Not tmPara3 Is Nothing Then
            leftOutHeight = CInt(tmPara3.AsDouble * 304.8)
        End If
        If Not tmPara6 Is Nothing AndAlso tmPara6.AsInteger <> 0 AndAlso Not tmPara4 Is Nothing Then
            rightOutHeight = CInt(tmPara4.AsDouble * 304.8)
        End If

        ' The instance's elevation gives the bottom height, and the top is that plus the type's
        ' window top height.
        holeDownHeight = lp.Point.Z * 304.8  '内外墙板下皮高
        holeUpHeight = holeDownHeight + winUpHeight
        Dim leftOutWidth As Double = 0  '外墙板厚度
        ' Depth of the outline equals the host wall's thickness; a missing or non-wall host gives
        ' a zero-depth outline.
        Dim preWall As Element = elem.Host
        If Not preWall Is Nothing AndAlso TypeOf (preWall) Is Wall Then
            leftOutWidth = (CType(preWall, Wall).Width * 304.8)
        End If
        Dim windowCenterX As Double = holeWidth / 2
        Dim windowCenterY As Double = leftOutWidth / 2

        ' Five points, the last repeating the first, so the rectangle closes.
        Dim insertPoint(4) As CadLib.PointDouble '插入点
        ' Example: centre (0,0), holeWidth 1800, left 200, right 100, wall 240 gives (-1100,-120),
        ' (1000,-120), (1000,120), (-1100,120): the rectangle extends past the half-width by the
        ' left and right panel heights.
        insertPoint(0) = New CadLib.PointDouble(moveBasePoint.X - (windowCenterX + leftOutHeight), moveBasePoint.Y - windowCenterY)
        insertPoint(1) = New CadLib.PointDouble(insertPoint(0).X + (holeWidth + leftOutHeight + rightOutHeight), insertPoint(0).Y)
        insertPoint(2) = New CadLib.PointDouble(insertPoint(1).X, insertPoint(1).Y + leftOutWidth)
        insertPoint(3) = New CadLib.PointDouble(insertPoint(0).X, insertPoint(2).Y)
        insertPoint(4) = insertPoint(0)
        ' Every point, including the closing copy, is rotated about the insertion point so the
        ' outline follows the instance's orientation.
        For i As Integer = 0 To insertPoint.Length - 1
            Call ComponentMath.RotatePoint(insertPoint(i), rotAngle, moveBasePoint)
        Next
        Return LayerObjectClass.ConstructGraphy(insertPoint)

    End Function

    ''' <summary>
    ''' 获取宾馆飘窗有封板图形数据 2024-4-20
    ''' </summary>
    Private Function GetBayWindowsGarphy2(ByVal elem As FamilyInstance _
                                  , ByRef holeUpHeight As Double, ByRef holeDownHeight As Double) As CadLib.GraphicsBlock
        Dim lp As LocationPoint = elem.Location
        Dim moveBasePoint As New CadLib.PointDouble(lp.Point.X * 304.8, lp.Point.Y * 304.8)
        Dim rotAngle As Double = lp.Rotation / Math.PI * 180
        Dim holeWidth As Double = 0 '洞口宽 + 左右外墙板
        Dim platTableWidth As Double = 0 '平台板宽 (深度)
        Dim leftOutHeight As Double = 0 '左外墙板  高度
        Dim rightOutHeight As Double = 0 '右外墙板  高度
        Dim upHeight As Double = 0 '窗上皮高
        Dim xcb1BoolHeight As Double = 0 '下侧板1   高度
        Dim ycb1BoolHeight As Double = 0 '右侧板1   高度
        '获取高度相关的参数
        '计算平台板宽

        Dim tmPara = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(curEle.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7310))
        Dim tmPara1 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(curEle.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7320))
        Dim tmPara2 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(curEle.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7330))
        Dim tmPara3 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(curEle.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7340))
        ' From here on the parameters come from elem's type; the four above are read from curEle's
        ' type.
        Dim tmPara4 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7080))
        Dim tmPara5 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7116))
        Dim tmPara6 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7128))
        Dim tmPara7 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7166))
        Dim tmPara8 = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), kgbOBx7BanbFa22Hp9.ol99ukmDA(7176))
        ' Unlike the side-panel heights, these four values are taken whenever the parameter
        ' exists, with no flag check.
        If Not tmPara Is Nothing Then holeWidth = CInt(tmPara.AsDouble * 304.8)
        If Not tmPara1 Is Nothing Then platTableWidth = CInt(tmPara1.AsDouble * 304.8)
        If Not tmPara2 Is Nothing Then leftOutHeight = CInt(tmPara2.AsDouble * 304.8)
        If Not tmPara3 Is Nothing Then rightOutHeight = CInt(tmPara3.AsDouble * 304.8)
        If Not tmPara4 Is Nothing Then upHeight = CInt(tmPara4.AsDouble * 304.8)
        ' Each side-panel height is used only when its flag parameter is nonzero, as in
        ' GetBayWindowsGarphy1.
        If Not tmPara7 Is Nothing AndAlso tmPara7.AsInteger <> 0 AndAlso Not tmPara5 Is Nothing Then
            xcb1BoolHeight = CInt(tmPara5.AsDouble * 304.8)
        End If
        '侧板1是否有值
        If Not tmPara8 Is Nothing AndAlso tmPara8.AsInteger <> 0 AndAlso Not tmPara6 Is Nothing Then
            ycb1BoolHeight = CInt(tmPara6.AsDouble * 304.8)
        End If
        ' Net values: a holeWidth of 2000 with rightOutHeight 150 becomes 1850, and leftOutHeight
        ' loses the platform depth.
        holeWidth -= rightOutHeight
        leftOutHeight -= platTableWidth

        holeDownHeight = lp.Point.Z * 304.8  '内外墙板下皮高
        holeUpHeight = holeDownHeight + upHeight
        Dim leftOutWidth As Double = 0  '外墙板厚度
        Dim platWidth As Double = 0
        ' The platform width is read from the instance itself, not its type, and is not rounded to
        ' whole millimetres.
        Dim tmPara9 = RevitVersionClass.GetElemParameter(elem, kgbOBx7BanbFa22Hp9.ol99ukmDA(7366))
        If Not tmPara9 Is Nothing Then platWidth = tmPara9.AsDouble * 304.8
        Dim preWall As Element = elem.Host
        If Not preWall Is Nothing AndAlso TypeOf (preWall) Is Wall Then
            leftOutWidth = (CType(preWall, Wall).Width * 304.8)
        End If
        Dim windowCenterX As Double = holeWidth / 2
        Dim windowCenterY As Double = leftOutWidth / 2

        ' Seven points, the last repeating the first, describe a closed outline with a notch for
        ' the platform.
        Dim insertPoint(6) As CadLib.PointDouble '插入点
        ' A mirrored instance starts at +half wall thickness and builds downward; an unmirrored
        ' one starts at −half and builds upward, so the platform leg lies on the opposite side.
        If elem.Mirrored Then
            ' In both branches the start lies half the width plus ycb1BoolHeight to the right of
            ' the insertion point.
            insertPoint(0) = New CadLib.PointDouble(moveBasePoint.X + (windowCenterX + ycb1BoolHeight), moveBasePoint.Y + windowCenterY)
            insertPoint(1) = New CadLib.PointDouble(insertPoint(0).X, insertPoint(0).Y - leftOutWidth)
            insertPoint(2) = New CadLib.PointDouble(insertPoint(1).X - (holeWidth + ycb1BoolHeight), insertPoint(1).Y)
            ' Point 3 extends beyond the wall face by leftOutHeight plus xcb1BoolHeight, the depth
            ' of the projecting leg.
            insertPoint(3) = New CadLib.PointDouble(insertPoint(2).X, insertPoint(2).Y + (leftOutHeight + xcb1BoolHeight))
            ' Point 4 steps platWidth along X, and point 5 returns to the start's Y, closing the
            ' notch.
            insertPoint(4) = New CadLib.PointDouble(insertPoint(3).X + platWidth, insertPoint(3).Y)
            insertPoint(5) = New CadLib.PointDouble(insertPoint(4).X, insertPoint(0).Y)
            insertPoint(6) = insertPoint(0)
        Else
            insertPoint(0) = New CadLib.PointDouble(moveBasePoint.X + (windowCenterX + ycb1BoolHeight), moveBasePoint.Y - windowCenterY)
            insertPoint(1) = New CadLib.PointDouble(insertPoint(0).X, insertPoint(0).Y + leftOutWidth)
            insertPoint(2) = New CadLib.PointDouble(insertPoint(1).X - (holeWidth + ycb1BoolHeight), insertPoint(1).Y)
            ' Same leg as the mirrored branch but extending in the negative Y direction.
            insertPoint(3) = New CadLib.PointDouble(insertPoint(2).X, insertPoint(2).Y - (leftOutHeight + xcb1BoolHeight))
            insertPoint(4) = New CadLib.PointDouble(insertPoint(3).X + platWidth, insertPoint(3).Y)
            insertPoint(5) = New CadLib.PointDouble(insertPoint(4).X, insertPoint(0).Y)
            insertPoint(6) = insertPoint(0)
        End If

        ' Rotation about the insertion point happens after the mirrored or unmirrored shape is
        ' built, so mirroring is applied in the instance's local frame.
        For i As Integer = 0 To insertPoint.Length - 1
            Call ComponentMath.RotatePoint(insertPoint(i), rotAngle, moveBasePoint)
        Next

        ' The rotated point array is turned into the returned graphics block by
        ' LayerObjectClass.ConstructGraphy.
        Return LayerObjectClass.ConstructGraphy(insertPoint)
    End Function

End Class
