' Measures the openings cut into a wall-like element and classifies the faces of its solid for
' area takeoffs. GetLBDoorWindowHoleParam intersects each candidate door, window, hole or bay
' window with the element's height range and its current outline. It sorts the overlapping widths
' and heights into sixteen parallel arrays. GetLBMCDAreaFormula reads those arrays back by
' position to total the deducted area and build labelled text formulas, so both methods must agree
' on the slot order. GetLBMouldFaces picks a face routine by the type of curEle, and
' GetTempleteBrushLengthAndFace5 splits a solid's faces into template, brush, top, bottom and
' mid-line groups while summing their areas in square millimetres.
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Microsoft.VisualBasic
Imports CptHatchEdit.HatchEditorClass
Imports CptAlgorithm
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib.MemoryProperDataClass
Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Records each element in colCrossMCD that overlaps elem vertically and has a positive-length
    ''' part crossing CurGraphy, as a width (the crossing part's CalcLen) and a height. The results
    ''' come back in doorWindowHoleParam as sixteen arrays, and a slot whose category got no entry
    ''' holds Nothing. On a null or empty list it returns before assigning doorWindowHoleParam, so
    ''' the caller's value is left as it was.
    ''' </summary>
    Private Sub GetLBDoorWindowHoleParam(ByVal colCrossMCD As Collection, elem As Element, condition As Double, ByRef doorWindowHoleParam As Collection)
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return
        End If
        Dim maxZ As Double = 0
        Dim minZ As Double = 0
        ' Vertical extent of elem comes from its bounding box in its owner view; the Z values are
        ' converted from Revit's internal feet to millimetres (×304.8) before being compared with
        ' the opening heights.
        Dim ebox As BoundingBoxXYZ = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
        Dim maxpt As XYZ = ebox.Max
        Dim minpt As XYZ = ebox.Min
        maxZ = maxpt.Z * 304.8
        minZ = minpt.Z * 304.8
        doorWindowHoleParam = New Collection
        ' Arrays come in pairs per category: the *Area array holds the crossing width and the *Len
        ' array the overlapping height. They are filled in lockstep, so index i of both describes
        ' one opening.
        Dim roundWinArea() As Double = Nothing
        Dim roundWinLen() As Double = Nothing
        Dim roundWinHei() As Double = Nothing

        Dim recWinArea() As Double = Nothing
        Dim recWinLen() As Double = Nothing
        Dim recWinHei() As Double = Nothing

        Dim roundDoorArea() As Double = Nothing
        Dim roundDoorLen() As Double = Nothing
        Dim roundDoorHei() As Double = Nothing

        Dim recDoorArea() As Double = Nothing
        Dim recDoorLen() As Double = Nothing
        Dim recDoorHei() As Double = Nothing

        Dim roundHoleArea() As Double = Nothing
        Dim roundHoleLen() As Double = Nothing
        Dim roundHoleHei() As Double = Nothing

        Dim recHoleArea() As Double = Nothing
        Dim recHoleLen() As Double = Nothing
        Dim recHoleHei() As Double = Nothing

        Dim winBayArea() As Double = Nothing
        Dim winBayLen() As Double = Nothing
        Dim winBayHei() As Double = Nothing

        Dim winBayPinRelief() As Double = Nothing
        Dim winBayPinReliefWid() As Double = Nothing
        Dim winBayPinReliefHei() As Double = Nothing
        ' Collection indices are 1-based.
        For indexW As Integer = 1 To colCrossMCD.Count Step 1
            Dim stR As Double = 0
            Dim endR As Double = 0
            ' stR and endR receive the opening's vertical range, rounded to integers by CInt
            ' before IsCross tests it against elem's range; UDH, set by IsCross, is used below as
            ' the opening's height.
            GetMCDRealUDHeight(m_doc, colCrossMCD(indexW), stR, endR)
            Dim UDH As Double = 0

            If BaseGraphy.IsCross(CInt(stR), CInt(endR),
                                  CInt(maxZ), CInt(minZ), UDH) Then
                Dim winComName As String = GetComponentClassName(colCrossMCD(indexW), m_doc, eModelComponentClass.iDoorWindow)
                Dim winDoorHoleLocation As GraphicsBlock = Nothing
                ' Family instances and Opening elements get their outline from different builders;
                ' any other element type leaves the location Nothing and is skipped.
                If TypeOf (colCrossMCD(indexW)) Is FamilyInstance Then
                    winDoorHoleLocation = BaseGraphy.ConstructDoorWindowLocation(m_doc, colCrossMCD(indexW))
                ElseIf TypeOf (colCrossMCD(indexW)) Is Opening Then

                    winDoorHoleLocation = BaseGraphy.ConstructHoleLocation(m_doc, colCrossMCD(indexW))
                End If
                If winDoorHoleLocation Is Nothing Then
                    Continue For
                End If
                ' The outline is moved onto the wall's location and intersected with CurGraphy. An
                ' opening whose crossing part is missing or has no length does not cut this
                ' element and is skipped; this check applies to bay windows too.
                Dim winDoorHoleRectangle As GraphicsBlock = MoveDoorWindowObjToWallLocation(winDoorHoleLocation)

                If winDoorHoleRectangle Is Nothing Then
                    Continue For
                End If
                Dim CrossObj As GraphicsBlock = Nothing

                CrossObj = LayerObjectClass.GetCrossPartObj(winDoorHoleRectangle, CurGraphy)
                If CrossObj Is Nothing OrElse CrossObj.CalcLen <= 0 Then
                    Continue For
                End If
                Dim sillBottomZ As Integer = 0
                Dim sillTopZ As Integer = 0
                GetMCDRealUDHeight(m_doc, colCrossMCD(indexW), sillBottomZ, sillTopZ)

                ' Doors and windows are recorded whatever their size. A round one is kept as round
                ' only when its crossing width equals the overlap height within 1, so the whole
                ' circle lies within elem. For example, a 600 round window with UDH 600 is round,
                ' but with UDH 400 it is recorded as a 600 × 400 rectangle.
                If winComName = eModelComponentClass.iDoorWindow Then
                    If IsRoundDoorWindow(colCrossMCD(indexW)) Then
                        If Math.Abs(CrossObj.CalcLen - UDH) < 1 Then
                            If roundWinArea Is Nothing Then
                                ' ReDim Preserve arr(arr.Length) raises the upper bound to the old
                                ' length, growing the array by one: length 2 becomes 3, and the
                                ' new value goes to index 2 = Length - 1. Both arrays of a pair
                                ' grow together to stay in step.
                                ReDim roundWinArea(0)
                                ReDim roundWinLen(0)
                            Else
                                ReDim Preserve roundWinArea(roundWinArea.Length)
                                ReDim Preserve roundWinLen(roundWinLen.Length)
                            End If
                            roundWinArea(roundWinArea.Length - 1) = CrossObj.CalcLen
                            roundWinLen(roundWinLen.Length - 1) = UDH
                        Else
                            If recWinArea Is Nothing Then
                                ReDim recWinArea(0)
                                ReDim recWinLen(0)
                            Else
                                ReDim Preserve recWinArea(recWinArea.Length)
                                ReDim Preserve recWinLen(recWinLen.Length)
                            End If
                            recWinArea(recWinArea.Length - 1) = CrossObj.CalcLen
                            recWinLen(recWinLen.Length - 1) = UDH
                        End If

                    Else
                        If recWinArea Is Nothing Then
                            ReDim recWinArea(0)
                            ReDim recWinLen(0)
                        Else
                            ReDim Preserve recWinArea(recWinArea.Length)
                            ReDim Preserve recWinLen(recWinLen.Length)
                        End If
                        recWinArea(recWinArea.Length - 1) = CrossObj.CalcLen
                        recWinLen(recWinLen.Length - 1) = UDH
                    End If
                ElseIf winComName = eModelComponentClass.iHole Then
                    ' Holes are kept only when their area exceeds condition. A round hole uses
                    ' width × height × 3.14 / 4, so a 500 × 500 hole gives 196250 and is dropped
                    ' when condition is 200000. The same hole as a rectangle gives 250000 and is
                    ' kept.
                    If IsRoundDoorWindow(colCrossMCD(indexW)) Then
                        If CrossObj.CalcLen * UDH * 3.14 / 4 > condition Then
                            If roundHoleArea Is Nothing Then
                                ReDim roundHoleArea(0)
                                ReDim roundHoleLen(0)
                            Else
                                ReDim Preserve roundHoleArea(roundHoleArea.Length)
                                ReDim Preserve roundHoleLen(roundHoleLen.Length)
                            End If
                            roundHoleArea(roundHoleArea.Length - 1) = CrossObj.CalcLen
                            roundHoleLen(roundHoleLen.Length - 1) = UDH
                        End If
                    Else
                        If CrossObj.CalcLen * UDH > condition Then
                            If recHoleArea Is Nothing Then
                                ReDim recHoleArea(0)
                                ReDim recHoleLen(0)
                            Else
                                ReDim Preserve recHoleArea(recHoleArea.Length)
                                ReDim Preserve recHoleLen(recHoleLen.Length)
                            End If
                            recHoleArea(recHoleArea.Length - 1) = CrossObj.CalcLen
                            recHoleLen(recHoleLen.Length - 1) = UDH
                        End If
                    End If
                ElseIf winComName = eModelComponentClass.iBay_Window Then
                    Dim ubH As Double = 0
                    Dim ueH As Double = 0
                    Dim dbH As Double = 0
                    Dim deH As Double = 0
                    Dim pinRebate As GraphicsBlock = Nothing
                    ' GetBayWindowsHoleGarphy returns the bay window outline with one height range
                    ' (ubH, ueH), plus a second outline pinRebate with its own range (dbH, deH);
                    ' each range is tested against elem's range separately.
                    Dim winBayGra As GraphicsBlock = GetBayWindowsHoleGarphy(colCrossMCD(indexW), ubH, ueH, dbH, deH, pinRebate)
                    Dim bayH As Double = 0
                    If BaseGraphy.IsCross(CInt(maxZ), CInt(minZ), CInt(ubH), CInt(ueH), bayH) AndAlso Not winBayGra Is Nothing Then
                        Dim objectBayCol() As GraphicsBlock = Nothing
                        ' Each piece of the bay outline that overlaps CurGraphy is recorded with
                        ' its own length and the shared overlap height bayH, so one bay window can
                        ' add several entries.
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, winBayGra, objectBayCol)
                        If Not objectBayCol Is Nothing Then
                            For Each som As GraphicsBlock In objectBayCol
                                Dim len As Double = som.CalcLen

                                If winBayArea Is Nothing Then
                                    ReDim winBayArea(0)
                                    ReDim winBayHei(0)
                                Else
                                    ReDim Preserve winBayArea(winBayArea.Length)
                                    ReDim Preserve winBayHei(winBayHei.Length)
                                End If
                                winBayArea(winBayArea.Length - 1) = len
                                winBayHei(winBayHei.Length - 1) = bayH
                            Next
                            Dim winBayPinrelieH As Double = 0
                            ' The pinRebate pieces are examined only when the bay outline produced
                            ' overlap pieces, and only if the dbH–deH range crosses elem's range.
                            If BaseGraphy.IsCross(CInt(maxZ), CInt(minZ), CInt(dbH), CInt(deH), winBayPinrelieH) AndAlso Not pinRebate Is Nothing Then
                                Dim pinRebateGraphyCol() As GraphicsBlock = Nothing
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, pinRebate, pinRebateGraphyCol)
                                If Not pinRebateGraphyCol Is Nothing Then

                                    For Each so As GraphicsBlock In pinRebateGraphyCol
                                        Dim len As Double = so.CalcLen

                                        If winBayPinRelief Is Nothing Then
                                            ReDim winBayPinRelief(0)
                                            ReDim winBayPinReliefHei(0)
                                        Else
                                            ReDim Preserve winBayPinRelief(winBayPinRelief.Length)
                                            ReDim Preserve winBayPinReliefHei(winBayPinReliefHei.Length)
                                        End If
                                        winBayPinRelief(winBayPinRelief.Length - 1) = len
                                        winBayPinReliefHei(winBayPinReliefHei.Length - 1) = winBayPinrelieH
                                    Next
                                End If
                            End If
                        End If
                    End If
                ElseIf winComName = eModelComponentClass.iDoor Then
                    ' Doors follow the same round-or-rectangular rule as windows, with no size
                    ' threshold.
                    If IsRoundDoorWindow(colCrossMCD(indexW)) Then
                        If Math.Abs(CrossObj.CalcLen - UDH) < 1 Then
                            If roundDoorArea Is Nothing Then
                                ReDim roundDoorArea(0)
                                ReDim roundDoorLen(0)
                            Else
                                ReDim Preserve roundDoorArea(roundDoorArea.Length)
                                ReDim Preserve roundDoorLen(roundDoorLen.Length)
                            End If
                            roundDoorArea(roundDoorArea.Length - 1) = CrossObj.CalcLen
                            roundDoorLen(roundDoorLen.Length - 1) = UDH
                        Else
                            If recDoorArea Is Nothing Then
                                ReDim recDoorArea(0)
                                ReDim recDoorLen(0)
                            Else
                                ReDim Preserve recDoorArea(recDoorArea.Length)
                                ReDim Preserve recDoorLen(recDoorLen.Length)
                            End If
                            recDoorArea(recDoorArea.Length - 1) = CrossObj.CalcLen
                            recDoorLen(recDoorLen.Length - 1) = UDH
                        End If
                    Else
                        If recDoorArea Is Nothing Then
                            ReDim recDoorArea(0)
                            ReDim recDoorLen(0)
                        Else
                            ReDim Preserve recDoorArea(recDoorArea.Length)
                            ReDim Preserve recDoorLen(recDoorLen.Length)
                        End If
                        recDoorArea(recDoorArea.Length - 1) = CrossObj.CalcLen
                        recDoorLen(recDoorLen.Length - 1) = UDH
                    End If
                End If
            End If
        Next
        ' The order of these sixteen Adds is what GetLBMCDAreaFormula reads through the fixed
        ' indices 1 to 16. Categories that got no entry are added as Nothing.
        doorWindowHoleParam.Add(recWinArea)
        doorWindowHoleParam.Add(recWinLen)
        doorWindowHoleParam.Add(roundWinArea)
        doorWindowHoleParam.Add(roundWinLen)
        doorWindowHoleParam.Add(recDoorArea)
        doorWindowHoleParam.Add(recDoorLen)
        doorWindowHoleParam.Add(roundDoorArea)
        doorWindowHoleParam.Add(roundDoorLen)
        doorWindowHoleParam.Add(recHoleArea)
        doorWindowHoleParam.Add(recHoleLen)
        doorWindowHoleParam.Add(roundHoleArea)
        doorWindowHoleParam.Add(roundHoleLen)
        doorWindowHoleParam.Add(winBayArea)
        doorWindowHoleParam.Add(winBayHei)
        doorWindowHoleParam.Add(winBayPinRelief)
        doorWindowHoleParam.Add(winBayPinReliefHei)
    End Sub

    ''' <summary>
    ''' Totals the area of all recorded openings and writes a labelled text formula per category
    ''' into the ByRef strings. Each string is assigned only when its category has entries, so
    ''' otherwise it keeps the caller's value. Returns 0 for a null or empty collection; a non-empty
    ''' one must hold the sixteen Double() arrays in the order GetLBDoorWindowHoleParam adds them.
    ''' </summary>
    Private Function GetLBMCDAreaFormula(doorWinHoleParam As Collection, ByRef winFormula As String, ByRef doorFormula As String,
                                         ByRef holeFormula As String, ByRef bayFormula As String) As Double
        If doorWinHoleParam Is Nothing OrElse doorWinHoleParam.Count = 0 Then
            Return 0
        End If

        Dim recWinArea() As Double = DirectCast(doorWinHoleParam(1), Double())
        Dim recWinLen() As Double = DirectCast(doorWinHoleParam(2), Double())
        Dim roundWinArea() As Double = DirectCast(doorWinHoleParam(3), Double())
        Dim roundWinLen() As Double = DirectCast(doorWinHoleParam(4), Double())
        Dim recDoorArea() As Double = DirectCast(doorWinHoleParam(5), Double())
        Dim recDoorLen() As Double = DirectCast(doorWinHoleParam(6), Double())
        Dim roundDoorArea() As Double = DirectCast(doorWinHoleParam(7), Double())
        Dim roundDoorLen() As Double = DirectCast(doorWinHoleParam(8), Double())
        Dim recHoleArea() As Double = DirectCast(doorWinHoleParam(9), Double())
        Dim recHoleLen() As Double = DirectCast(doorWinHoleParam(10), Double())
        Dim roundHoleArea() As Double = DirectCast(doorWinHoleParam(11), Double())
        Dim roundHoleLen() As Double = DirectCast(doorWinHoleParam(12), Double())
        Dim winBayArea() As Double = DirectCast(doorWinHoleParam(13), Double())
        Dim winBayHei() As Double = DirectCast(doorWinHoleParam(14), Double())

        Dim winBayPinRelief() As Double = DirectCast(doorWinHoleParam(15), Double())
        Dim winBayPinReliefHei() As Double = DirectCast(doorWinHoleParam(16), Double())

        Dim area As Double = 0
        Dim reWinFormula As String = String.Empty
        Dim doWinFormula As String = String.Empty
        ' Rectangular items add width × height: a window 1500 wide and 1200 high adds 1,800,000.
        ' Each array is read by index together with its partner, so the pair must have equal
        ' length.
        If Not recWinArea Is Nothing Then
            For indexW As Integer = 0 To recWinArea.Length - 1 Step 1
                area += recWinArea(indexW) * recWinLen(indexW)
            Next
            ' ReturnFormula and ReturnRoundFormula build the text for a pair of arrays. One
            ' character is trimmed from the end of each result, and the rectangular and round
            ' fragments are then joined with nothing between them.
            reWinFormula = ReturnFormula(recWinArea, recWinLen)
            reWinFormula = reWinFormula.Substring(0, reWinFormula.Length - 1)
        End If

        If Not roundWinArea Is Nothing Then
            For indexW As Integer = 0 To roundWinArea.Length - 1 Step 1
                ' Round items use width × height × 3.14 / 4; a 600 × 600 round window adds
                ' 282,600.
                area += roundWinArea(indexW) * roundWinLen(indexW) * 3.14 / 4
            Next
            doWinFormula = ReturnRoundFormula(roundWinArea, roundWinLen)
            doWinFormula = doWinFormula.Substring(0, doWinFormula.Length - 1)

        End If
        ' The window label (窗, window) is prefixed once. It goes before both fragments when a
        ' rectangular one exists, otherwise before the round one alone; with neither, winFormula
        ' is left untouched.
        If reWinFormula.Length > 0 Then
            winFormula = "窗：" & reWinFormula & doWinFormula
        ElseIf doWinFormula.Length > 0 Then
            winFormula = "窗：" & doWinFormula
        End If

        ' Doors repeat the window steps under the door label and add to the same running area.
        Dim reDoorFormula As String = String.Empty
        Dim doDoorFormula As String = String.Empty
        If Not recDoorArea Is Nothing Then
            For indexW As Integer = 0 To recDoorArea.Length - 1 Step 1
                area += recDoorArea(indexW) * recDoorLen(indexW)
            Next
            reDoorFormula = ReturnFormula(recDoorArea, recDoorLen)
            reDoorFormula = reDoorFormula.Substring(0, reDoorFormula.Length - 1)
        End If
        If Not roundDoorArea Is Nothing Then
            For indexW As Integer = 0 To roundDoorArea.Length - 1 Step 1
                area += roundDoorArea(indexW) * roundDoorLen(indexW) * 3.14 / 4
            Next
            doDoorFormula = ReturnRoundFormula(roundDoorArea, roundDoorLen)
            doDoorFormula = doDoorFormula.Substring(0, doDoorFormula.Length - 1)
        End If
        If reDoorFormula.Length > 0 Then
            doorFormula = "门：" & reDoorFormula & doDoorFormula
        ElseIf doDoorFormula.Length > 0 Then
            doorFormula = "门：" & doDoorFormula
        End If

        ' Holes are handled the same way under the hole label. The size threshold was already
        ' applied when the arrays were filled, so every stored hole is counted here.
        Dim reHoleFormula As String = String.Empty
        Dim doHoleFormula As String = String.Empty
        If Not recHoleArea Is Nothing Then
            For indexW As Integer = 0 To recHoleArea.Length - 1 Step 1
                area += recHoleArea(indexW) * recHoleLen(indexW)
            Next
            reHoleFormula = ReturnFormula(recHoleArea, recHoleLen)
            reHoleFormula = reHoleFormula.Substring(0, reHoleFormula.Length - 1)
        End If
        If Not roundHoleArea Is Nothing Then
            For indexW As Integer = 0 To roundHoleArea.Length - 1 Step 1
                area += roundHoleArea(indexW) * roundHoleLen(indexW) * 3.14 / 4
            Next
            doHoleFormula = ReturnRoundFormula(roundHoleArea, roundHoleLen)
            doHoleFormula = doHoleFormula.Substring(0, doHoleFormula.Length - 1)
        End If
        If reHoleFormula.Length > 0 Then
            holeFormula = "洞：" & reHoleFormula & doHoleFormula
        ElseIf doHoleFormula.Length > 0 Then
            holeFormula = "洞：" & doHoleFormula
        End If
        ' Bay window pieces are always treated as rectangles (length × overlap height). Unlike the
        ' other categories, the trim here is guarded against an empty result.
        If Not winBayHei Is Nothing AndAlso Not winBayArea Is Nothing Then
            Dim baysF As String = ReturnFormula(winBayArea, winBayHei)
            For indexW As Integer = 0 To winBayArea.Length - 1 Step 1
                area += winBayArea(indexW) * winBayHei(indexW)
            Next
            If Not baysF Is Nothing AndAlso baysF.Length > 0 Then
                baysF = baysF.Substring(0, baysF.Length - 1)
            End If
            bayFormula = "飘窗：" & baysF
        End If
        ' Bay window patch pieces add to the area. Their formula is appended to bayFormula after
        ' its own label, so bayFormula can hold both parts one after the other.
        If Not winBayPinReliefHei Is Nothing AndAlso Not winBayPinRelief Is Nothing Then
            Dim baysF As String = ReturnFormula(winBayPinRelief, winBayPinReliefHei)
            For indexW As Integer = 0 To winBayPinRelief.Length - 1 Step 1
                area += winBayPinRelief(indexW) * winBayPinReliefHei(indexW)
            Next
            If Not baysF Is Nothing AndAlso baysF.Length > 0 Then
                baysF = baysF.Substring(0, baysF.Length - 1)
            End If
            bayFormula = bayFormula & "飘窗窗框补口：" & baysF
        End If
        Return area
    End Function

    ''' <summary>
    ''' Fills template and related face collections by dispatching on the runtime type of curEle,
    ''' while elem and s are passed on to the chosen routine. Returns Nothing if elem or s is
    ''' Nothing, or if curEle matches none of the handled types.
    ''' </summary>
    Private Function GetLBMouldFaces(elem As Element, s As Solid, ByRef templeteArea As Double, ByRef dtArea As Double, ByRef dtFaces As Collection _
                                     , ByRef topestFaces As Collection, ByRef lowestFaces As Collection, isNeedTop As Boolean, isNeedDt As Boolean, isaddtop As Boolean, isaddlow As Boolean) As Collection
        If elem Is Nothing OrElse s Is Nothing Then
            Return Nothing
        End If
        Dim listCurve As New List(Of Curve)

        ' A family instance placed along a curve goes to GetLBMouldFaces1. This test must stay
        ' ahead of the plain FamilyInstance branch below, which would otherwise catch it.
        If TypeOf curEle Is FamilyInstance AndAlso Not curEle.Location Is Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            Return GetLBMouldFaces1(elem, s, templeteArea, dtArea, dtFaces, topestFaces, lowestFaces, isNeedTop, isNeedDt, isaddtop, isaddlow)
        ElseIf TypeOf curEle Is FamilyInstance Then
            ' For other family instances, GetMidLine1 collects mid-line curves of curEle. With
            ' curves, GetTempleteBrushLengthAndFace5 separates the faces lying on them; otherwise
            ' GetTempleteBrushLengthAndFace6 is used. The literals and Nothing passed for the
            ' ByRef brush and side outputs go to temporaries, so those results never reach the
            ' caller, and the isNeed/isadd flags are unused on this path.
            GetMidLine1(curEle, listCurve)
            Dim listB As Collection = Nothing
            If listCurve.Count > 0 Then
                GetTempleteBrushLengthAndFace5(curEle, s, listCurve, listB, Nothing, dtFaces, topestFaces, lowestFaces, Nothing, 0, templeteArea, 0, dtArea)
            Else
                GetTempleteBrushLengthAndFace6(curEle, s, listB, Nothing, dtFaces, topestFaces, lowestFaces, Nothing, 0, templeteArea, 0, dtArea)
            End If
            ' listB is the template-face collection built by the call above.
            Return listB
        ElseIf TypeOf curEle Is WallSweep Then
            Return GetLBMouldFaces2(elem, s, templeteArea, dtArea, dtFaces, topestFaces, lowestFaces, isNeedTop, isNeedDt, isaddtop, isaddlow)
        ElseIf TypeOf curEle Is Floor Then
            Return GetLBMouldFaces3(elem, s, templeteArea, dtArea, dtFaces, topestFaces, lowestFaces, isNeedTop, isNeedDt, isaddtop, isaddlow)
        ElseIf TypeOf curEle Is HostedSweep Then
            Return GetLBMouldFaces4(elem, s, templeteArea, dtArea, dtFaces, topestFaces, lowestFaces, isNeedTop, isNeedDt, isaddtop, isaddlow)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Sorts every face of s into groups and adds their areas onto the ByRef totals without
    ''' resetting them. Areas are converted from square feet to square millimetres by ×304.8², so
    ''' 0.5 ft² becomes 46451.52. Topest and lowest collections keep only the faces at the extreme
    ''' heights.
    ''' </summary>
    Public Sub GetTempleteBrushLengthAndFace5(elem As Element, s As Solid, listCurve As List(Of Curve),
                                              ByRef colTempliteFace As Collection, ByRef colBrushFace As Collection,
                                              ByRef dtFaces As Collection, ByRef topestFaces As Collection, ByRef lowestFaces As Collection,
                                              ByRef sideFace As Collection, ByRef sideArea As Double, ByRef templeteArea As Double, ByRef brushArea As Double,
                                              ByRef dtArea As Double)

        ' Missing output collections are created here, but topestFaces and lowestFaces are not.
        ' The first up- or down-facing face still replaces them with a new collection, because
        ' zmax and zmin start at the extreme Integer values and that face is always higher or
        ' lower.
        If colTempliteFace Is Nothing Then colTempliteFace = New Collection
        If colBrushFace Is Nothing Then colBrushFace = New Collection
        If dtFaces Is Nothing Then dtFaces = New Collection
        Dim listLines As Collection = New Collection
        ' Each curve is reduced to its endpoints, midpoint and an end-to-start direction; the
        ' endpoints are used below to test side faces.
        For Each cur As Curve In listCurve
            Dim info As New BaseGraphy.LineInfo
            Dim spt As XYZ = cur.GetEndPoint(0)
            Dim ept As XYZ = cur.GetEndPoint(1)
            info.spt = spt
            info.ept = ept
            info.orgin = (spt + ept) / 2
            info.direction = (spt - ept)
            listLines.Add(info)
        Next
        Dim zmax As Double = Integer.MinValue
        Dim zmin As Double = Integer.MaxValue
        For Each f As Face In s.Faces
            If TypeOf f Is PlanarFace Then
                Dim pf As PlanarFace = CType(f, PlanarFace)
                ' A planar face has the same normal everywhere, so sampling at UV (0.5, 0.5) gives
                ' its orientation. normal.Z within PRECISION of 1 or -1 means it faces straight up
                ' or down. Up-facing faces count as brush only; down-facing faces count as
                ' template and brush.
                Dim normal As XYZ = f.ComputeNormal(New UV(0.5, 0.5))
                If Math.Abs(normal.Z - 1) < PRECISION Then
                    Dim p As XYZ = f.Evaluate(New UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea = brushArea + f.Area * 304.8 * 304.8
                    ' Faces at the current top height within PRECISION join topestFaces, and a
                    ' higher face discards the group and starts a new one. For example, faces at Z
                    ' 3.0, 3.0 and then 3.5 leave only the 3.5 face.
                    If Math.Abs(p.Z - zmax) < PRECISION Then
                        topestFaces.Add(f)
                    ElseIf p.Z > zmax Then
                        zmax = p.Z
                        topestFaces = New Collection
                        topestFaces.Add(f)
                    End If
                ElseIf Math.Abs(normal.Z + 1) < PRECISION Then
                    Dim p As XYZ = f.Evaluate(New UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea = brushArea + f.Area * 304.8 * 304.8
                    templeteArea = templeteArea + f.Area * 304.8 * 304.8
                    ' This mirrors the top test: a face at the same height joins lowestFaces, and
                    ' a lower face restarts it.
                    If Math.Abs(p.Z - zmin) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < zmin Then
                        zmin = p.Z
                        lowestFaces = New Collection
                        lowestFaces.Add(f)
                    End If
                Else
                    ' A side face is marked when both endpoints of any mid-line curve lie within
                    ' 0.0001 of its plane, as measured by GetPointToPlanarFace.
                    Dim flag As Boolean = False
                    For Each li As BaseGraphy.LineInfo In listLines
                        CalcGeometry3D.CalcPointToFaceDistance(pf, li.orgin + XYZ.BasisZ * pf.Origin.Z)
                        If CalcGeometry3D.GetPointToPlanarFace(li.spt, pf) < 0.0001 AndAlso CalcGeometry3D.GetPointToPlanarFace(li.ept, pf) < 0.0001 Then
                            flag = True
                            Exit For
                        End If
                    Next
                    ' Unmarked side faces are template and brush. Marked ones go to colBrushFace
                    ' and dtFaces, with their area added to dtArea only, not to brushArea.
                    If Not flag Then
                        colBrushFace.Add(f)
                        colTempliteFace.Add(f)
                        brushArea = brushArea + f.Area * 304.8 * 304.8
                        templeteArea = templeteArea + f.Area * 304.8 * 304.8
                    Else
                        colBrushFace.Add(f)
                        dtFaces.Add(f)
                        dtArea = dtArea + f.Area * 304.8 * 304.8

                    End If

                End If
            Else
                ' Non-planar faces always count as both template and brush.
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea = templeteArea + f.Area * 304.8 * 304.8
                brushArea = brushArea + f.Area * 304.8 * 304.8
            End If
        Next
    End Sub

End Class
