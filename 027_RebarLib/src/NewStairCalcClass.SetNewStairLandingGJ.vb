' Generates the horizontal bars of one stair landing as a partial of NewStairCalcClass. The rebar
' spec in gjxx is parsed, and parallel bar lines are laid across the landing's bounding box in its
' unrotated frame, then rotated into place by the landing's angle. Each line is clipped against
' the landing outline at the bar elevation. Each end of a surviving segment is then shaped, either
' pulled back by cover with an optional vertical leg or anchored into the widest girder found
' there, before CalcNewRebar receives the ordered point list and a length formula. Class fields
' angCol, tbHou, ptbbhc, tdbhc and IntersectEleDic supply the shared inputs.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Microsoft.VisualBasic.Information
Imports CXSolidClass
Imports CadLib
Imports CxGeometryLib
Imports DataStructureLib
Imports GraphicsMathLib
Imports RebarFunc
Imports BaseControlLib
Imports RebarEngine
Imports RegexLib
Imports RevitGeometryLib
Imports RebarUseControl

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

    Private Sub Set_New_StairLanding_GJ(ByVal gjName As String, ByVal gjxx As String, ByVal stairLand As StairLandClass, ByVal isTowardsUp As Boolean, ByVal isHx As Boolean)
        Dim reinInfo As ReinInfoAnalyClass = AnalyRebarInfo(gjxx)
        ' An unparsable spec produces no bars at all.
        If reinInfo Is Nothing Then Return
        ' The stored angle is negated so that rotating the box-aligned points about cpt puts them
        ' back onto the real landing orientation.
        Dim ang As Double = -CDbl(angCol(stairLand.stairLand.Id.ToString))
        Dim landObj As GraphicsBlock = stairLand.topObj
        Dim mbrDouble As MBRDoubleVar = landObj.DblMbr
        Dim pt As PointDouble = stairLand.cpt
        ' These keys are the variables the anchorage expressions from GetLandBottomQBJL and
        ' GetLandUpQBJL may reference when evaluated by CalcFormulaValue.
        Dim jssMap As New JssMapData({"balm", "djm", "zj"}, New Object() {tdbhc, reinInfo.JM, reinInfo.zj}, False)
        Dim hookOrientation As RebarHookOrientation = RebarHookOrientation.Left
        ' maxZ is in Revit feet, so 304.8 converts it to millimetres; the default puts the bars
        ' tbHou plus cover below the landing top.
        Dim elevation As Double = Math.Round((stairLand.maxZ * 304.8 - (tbHou + ptbbhc)))
        Dim dire As XYZ = Nothing
        Dim isAddHook As Boolean = CheckIsAddHook(isHook, reinInfo.lb) '结构标准化构件库判断是否加hook 

        Dim lenAdd As Double = CDbl(0)
        Dim lenAddStr As String = ""
        Dim formulaStr As String
        ' Upward bars sit one cover above the landing bottom (maxZ minus Height plus ptbbhc) and
        ' use the bottom anchorage expression; downward bars keep the top elevation and use the
        ' top expression.
        If isTowardsUp Then
            dire = New XYZ(0, 0, 1)
            elevation = Math.Round(stairLand.maxZ * 304.8 - (stairLand.Height - ptbbhc))
            Dim exlpr As String = GetLandBottomQBJL()
            formulaStr = Nothing
            MyBase.CalcFormulaValue(exlpr, jssMap, lenAdd, formulaStr)
            lenAddStr = GetLandDJMGCD()
        Else
            dire = New XYZ(0, 0, -1)
            Dim exlpr As String = GetLandUpQBJL()
            formulaStr = Nothing
            MyBase.CalcFormulaValue(exlpr, jssMap, lenAdd, formulaStr)
            lenAddStr = GetLandMJMGCD()
        End If

        Dim len As Double = 0
        Dim width As Double = 0
        Dim beg As New PointDouble
        Dim ed As New PointDouble
        ' In both cases the line overshoots the box by 50 mm on each side so clipping, not the
        ' box, decides where it ends. The first bar is set lenAdd in from the starting edge.
        If isHx Then
            len = Math.Round(mbrDouble.YMax - mbrDouble.YMin)
            width = 90
            beg = New PointDouble(mbrDouble.XMin - 50, mbrDouble.YMin + lenAdd)
            ed = New PointDouble(mbrDouble.XMax + 50, mbrDouble.YMin + lenAdd)
        Else
            len = Math.Round(mbrDouble.XMax - mbrDouble.XMin)
            width = 180
            beg = New PointDouble(mbrDouble.XMax - lenAdd, mbrDouble.YMin - 50)
            ed = New PointDouble(mbrDouble.XMax - lenAdd, mbrDouble.YMax + 50)
        End If
        ' The count comes from the clear run divided by the spacing, rounded under the "yfjs"
        ' precision rule. Example: len 1200, lenAdd 50, JM 200 gives 1100 / 200 = 5.5.
        Dim num As Integer = MyBase.SetNumericalValueByPrecision("yfjs", (len - 2 * lenAdd) / reinInfo.JM)
        ' The actual spacing spreads the clear run evenly. If the rounding yields 6 bars, 1100 / 5
        ' = 220 mm; a single bar gets 0.
        Dim jianj As Double = If(num > 1, (len - 2 * lenAdd) / (num - 1), 0)
        ' Outline of the landing at the bar elevation, used both for clipping and to test whether
        ' an end lies on the boundary.
        Dim landObjAddBottom As GraphicsBlock = GetPlatFormPureObj(stairLand, elevation)
        Dim editCutCutObjDic As Dictionary(Of Integer, Dictionary(Of Integer, GraphicsBlock)) = stairLand.GetLandCutObjs(IntersectEleDic, elevation) '判断使用自己需要剪断的物体 
        Dim tydy As String = "水平筋" & (stairLand.Height - tbHou) & "-" & ptbbhc & "="
        ' Length of the vertical leg used at free ends of downward bars. Example: Height 200,
        ' tbHou 20, ptbbhc 15 gives 150 mm.
        Dim jiangquzhi As Double = Math.Round((stairLand.Height - tbHou) - 2 * ptbbhc)
        For i As Integer = 0 To num - 1
            ' Both end points are offset by the same distance i * jianj, so every bar stays
            ' parallel to the first.
            Dim begTemp As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(beg, width, i * jianj)
            Dim edTemp As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(ed, width, i * jianj)
            '旋转底筋 
            GraphicsMathLib.ComponentMath.RotatePoint(begTemp, ang, pt)
            GraphicsMathLib.ComponentMath.RotatePoint(edTemp, ang, pt)
            Dim begFjIndex As Integer = 0 '在第几根线上  
            Dim endFjIndex As Integer = 0
            ' Records which outline edge lies at each end. The girder branches later compare these
            ' edge indices with the girder's edge index to pick the anchorage formula.
            GetLandGJMinAndFarLineIndex(begTemp, edTemp, stairLand.oriObj, begFjIndex, endFjIndex)
            Dim pline As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(begTemp, edTemp)
            ' Clipping can split one line into several pieces when the outline has openings or
            ' notches, and each piece becomes its own bar.
            Dim lines As GraphicsBlock() = GraphicOperation.GetLineOverGraphy(pline, landObjAddBottom)
            If lines Is Nothing Then
                Continue For
            End If
            For Each lineTemp As GraphicsBlock In lines
                ' Slivers shorter than 35 mm are dropped.
                If lineTemp.CalcLen < 35 Then Continue For
                Dim begPtd As PointDouble = Nothing
                Dim endPtd As PointDouble = Nothing
                lineTemp.GetBegEndPoint(begPtd, endPtd)
                '计算正确的开始结束形状
                GetOrderFjPt(begTemp, begPtd, endPtd)
                Dim begPt As XYZ = GraphicOperation.PointDoubleToXYZ(begPtd, elevation)
                Dim endPt As XYZ = GraphicOperation.PointDoubleToXYZ(endPtd, elevation)
                ' Unnormalised direction from start to end. Outward extensions at A use -dir, and
                ' those at B use +dir.
                Dim dir As XYZ = endPt - begPt
                Dim ptALst As New List(Of XYZ)
                Dim strAdjA As String = ""
                Dim strAdjALable As String = ""
                '''组筋A
                Dim objA As List(Of GirderInfoClass) = Nothing
                Dim begA As Integer = 0
                GetAnchorGirderInfo(begPtd, editCutCutObjDic, objA, begA)
                '''组筋A
                If objA Is Nothing OrElse objA.Count = 0 Then
                    ' A free end on the outline is pulled inward by one cover. An end inside an
                    ' opening keeps its position.
                    If OverlayClass.IsOnObjPath(landObjAddBottom, begPtd) Then
                        begPt = Func.ThreeDCalcClass.GetExpendPt(begPt, dir, ptbbhc / 304.8)
                    End If
                    ' Downward bars get a vertical leg first, so the point list runs from the leg
                    ' tip to the bar.
                    If Not isTowardsUp Then
                        ptALst.Add(Func.ThreeDCalcClass.GetExpendPt(begPt, dire, jiangquzhi / 304.8))
                        strAdjA = tydy & "+"
                        strAdjALable = "板顶部高度-板保护层厚度"
                    End If
                    ptALst.Add(begPt)
                Else
                    ' With a girder at this end, the bar runs into the widest one and its far
                    ' intersection bounds how far it may go.
                    Dim girderAddWidth = GetTheMaxWidthGirder(objA)
                    Dim beg1 As XYZ = Func.ThreeDCalcClass.GetExpendPt(begPt, -dir, girderAddWidth.width)
                    Dim addAIntersectGirdPt As XYZ = GetTheFarIntersectXyz(endPt, beg1, girderAddWidth)
                    ' If no intersection is found, the whole segment is skipped, including any
                    ' points already built for it.
                    If Func.ThreeDCalcClass.IsXYZDblNothing(addAIntersectGirdPt) Then Continue For
                    Dim bbArcBanjin = Math.Round(Func.ThreeDCalcClass.CalcDistance(begPt, addAIntersectGirdPt))
                    ' Cover is scaled by how far the available run exceeds the girder width.
                    ' Example: run 300, width 250, cover 20 gives 24.
                    Dim arcVal As Double = Math.Round(bbArcBanjin / girderAddWidth.width * ptbbhc)
                    Dim adjExplr As String = ""
                    Dim adjVal As Double = 0
                    ' A girder on the same outline edge as the bar's start uses this landing's
                    ' anchorage formula; other girders use the default "balm" rule.
                    If begA = begFjIndex Then
                        CalcMgValue(lenAddStr, reinInfo.zj, reinInfo.lb, bbArcBanjin, arcVal, stairLand.Height, adjVal, adjExplr)
                        adjExplr = "水平筋" & adjExplr & "="
                        strAdjALable = "第一段水平筋从分解线开始到组筋外皮的距离除以组筋宽度*板保护层厚度"
                    Else
                        '用水平钢筋默认的计算方法
                        CalcMgValue("balm", reinInfo.zj, reinInfo.lb, bbArcBanjin, arcVal, stairLand.Height, adjVal, adjExplr)
                        strAdjALable = "需要增加的水加长度"
                    End If
                    ' Straight length available inside the girder after cover. Continuing the
                    ' example, 300 - 24 = 276.
                    Dim dd As Double = bbArcBanjin - arcVal
                    If adjVal > dd Then
                        Dim ptE = Func.ThreeDCalcClass.GetExpendPt(begPt, -dir, dd / 304.8)
                        Dim jiagqdd As Double = adjVal - dd
                        ' The excess beyond the straight run is bent along dire only when it
                        ' exceeds 25 mm and reaches 4.5 bar diameters with a hook or 3 without.
                        ' Example: 400 - 276 = 124, and with zj 10 and a hook the threshold is 45,
                        ' so it bends. Otherwise the excess is dropped and only dd enters the
                        ' formula.
                        If jiagqdd > 25 AndAlso ((isAddHook AndAlso jiagqdd >= 4.5 * reinInfo.zj) OrElse (Not isAddHook AndAlso jiagqdd >= 3 * reinInfo.zj)) Then
                            Dim ptF As XYZ = Func.ThreeDCalcClass.GetExpendPt(ptE, dire, jiagqdd / 304.8)
                            ptALst.Add(ptF)
                            strAdjA = adjExplr & "+"
                        Else
                            strAdjA = dd & "+"
                        End If
                        ptALst.Add(ptE)
                    Else
                        ' The anchorage fits inside the girder, so the bar is simply extended
                        ' straight by adjVal.
                        Dim ptE As XYZ = Func.ThreeDCalcClass.GetExpendPt(begPt, -dir, adjVal / 304.8)
                        ptALst.Add(ptE)
                        strAdjA = adjExplr & "+"
                    End If
                End If
                Dim strAdjB As String = ""
                Dim strAdjBLable As String = ""
                '''组筋B
                Dim objB As List(Of GirderInfoClass) = Nothing
                Dim begB As Integer = 0
                ' End B mirrors end A, but points are appended after the body, so a bent leg or
                ' vertical leg comes last in the list.
                GetAnchorGirderInfo(endPtd, editCutCutObjDic, objB, begB)
                '''组筋B
                If objB Is Nothing OrElse objB.Count = 0 Then
                    If OverlayClass.IsOnObjPath(landObjAddBottom, endPtd) Then
                        endPt = Func.ThreeDCalcClass.GetExpendPt(endPt, -dir, ptbbhc / 304.8)
                    End If
                    ptALst.Add(endPt)
                    If Not isTowardsUp Then
                        ptALst.Add(Func.ThreeDCalcClass.GetExpendPt(endPt, dire, jiangquzhi / 304.8))
                        strAdjB = "+" & tydy
                        strAdjBLable = "板顶部高度-板保护层厚度"
                    End If
                Else
                    Dim girderAddWidth = GetTheMaxWidthGirder(objB)
                    Dim beg1 As XYZ = Func.ThreeDCalcClass.GetExpendPt(endPt, dir, girderAddWidth.width)
                    Dim addAIntersectGirdPt As XYZ = GetTheFarIntersectXyz(begPt, beg1, girderAddWidth)
                    If Func.ThreeDCalcClass.IsXYZDblNothing(addAIntersectGirdPt) Then Continue For
                    Dim bbArcBanjin = Math.Round(Func.ThreeDCalcClass.CalcDistance(endPt, addAIntersectGirdPt))
                    Dim arcVal As Double = Math.Round(bbArcBanjin / girderAddWidth.width * ptbbhc)
                    Dim adjExplr As String = ""
                    Dim adjVal As Double = 0
                    If endFjIndex = begB Then
                        CalcMgValue(lenAddStr, reinInfo.zj, reinInfo.lb, bbArcBanjin, arcVal, stairLand.Height, adjVal, adjExplr)
                        adjExplr = "水平筋" & adjExplr & "="
                        strAdjBLable = "第一段水平筋从分解线开始到组筋外皮的距离除以组筋宽度*板保护层厚度"
                    Else
                        '用水平钢筋默认的计算方法
                        CalcMgValue("balm", reinInfo.zj, reinInfo.lb, bbArcBanjin, arcVal, stairLand.Height, adjVal, adjExplr)
                        strAdjBLable = "需要增加的水加长度"
                    End If
                    Dim dd As Double = bbArcBanjin - arcVal
                    If adjVal > dd Then
                        Dim ptE = Func.ThreeDCalcClass.GetExpendPt(endPt, dir, dd / 304.8)
                        Dim jiagqdd As Double = adjVal - dd
                        ' ptE precedes ptF here, the reverse of end A, so the polyline ends at the
                        ' leg tip.
                        ptALst.Add(ptE)
                        If jiagqdd > 25 AndAlso ((isAddHook AndAlso jiagqdd >= 4.5 * reinInfo.zj) OrElse (Not isAddHook AndAlso jiagqdd >= 3 * reinInfo.zj)) Then
                            Dim ptF As XYZ = Func.ThreeDCalcClass.GetExpendPt(ptE, dire, jiagqdd / 304.8)
                            ptALst.Add(ptF)
                            strAdjB = "+" & adjExplr
                        Else
                            strAdjB = "+" & dd
                        End If
                    Else
                        Dim ptE As XYZ = Func.ThreeDCalcClass.GetExpendPt(endPt, dir, adjVal / 304.8)
                        ptALst.Add(ptE)
                        strAdjB = "+" & adjExplr
                    End If
                End If
                ' The body length is measured between the possibly cover-adjusted ends, not the
                ' girder extension points.
                Dim nbLen As Double = Math.Round(Func.ThreeDCalcClass.CalcDistance(begPt, endPt))
                ' Pieces whose body is under 30 mm are not created.
                If nbLen < 30 Then Continue For
                ' The formula text joins the A adjustment, body length and B adjustment, matching
                ' the order of points in ptALst.
                Dim tiaoJieExplr As String = strAdjA & nbLen & strAdjB
                Dim nameZF As String = strAdjALable & "+梁内长度+" & strAdjBLable
                ' jianj is passed as the spacing and isTowardsUp as a flag. Both hook orientations
                ' are Left.
                Call CalcNewRebar(gjxx, name & gjName, gjName, reinInfo.zj, reinInfo.lb, ClassName, ClassName,
                                  reinInfo.djType, ptALst, tiaoJieExplr, nameZF,
                                  reinInfo.barType, 1, "", jianj, Nothing, isAddHook, "预制楼梯", "预制楼梯", RebarStyle.Standard, hookOrientation, hookOrientation, isTowardsUp, Nothing, True)
            Next
        Next

    End Sub

End Class
