' Computes the net volume of one rectangular pole section and writes a readable formula and a
' numeric result into the caller's CalcResult. The rule list decides which neighbouring element
' collections go into a PoleVolInterElem. If any of several of them is non-empty, or the element
' is a generic model, GetPoleSubVol measures each intersection volume and their sum is subtracted
' from the gross box. Otherwise the net volume is built from a GraphicsBlock area, an average ply
' from GetPoleBoardAverPly and extra volumes from GetPoleWallVolume. Both paths feed the shared
' dataItems collection, which GetDedectionsCheckContent reads last.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports System.Text
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.ObjectModel
Imports System.Math
Imports CadLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports CPTCalc.PubModule
Imports CPTCalc.StringProtection
Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 计算碰面和柱相交的体积,直接从基础和标高下方庞到的墙面进行减就可以
    ''' </summary>
    Private Sub CalcQZrectVol(ByVal elem As Autodesk.Revit.DB.Element, ByVal cursolid As Autodesk.Revit.DB.Solid, ByVal xVal As Double, _
                                  ByVal yVal As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, _
                                  ByVal curXGAreaObj As GraphicsBlock, ByRef calcResult As CalcResult, _
                                  ByVal countItem As String)
        ' Holds the intersecting collections chosen by the rules. It is passed whole to
        ' GetPoleSubVol, while the fallback path reads only its YZZ, YZL, YZQ, YZB and Board
        ' collections.
        Dim objCurIntersect As New PoleVolInterElem
        Dim tempXGObj As GraphicsBlock = Nothing
        ' Stays 0 unless tempXGObj is set, so in that case the fallback path subtracts no area
        ' from the section.
        Dim tempXGArea As Double = 0  '相干小于等于墙厚 
        ' Set only when rule 10970 is present, and passed to GetPoleSubVol.
        Dim isCalcDetaile As Boolean = False
        ' Any qualifying non-empty collection below sets this flag, and nothing resets it. One hit
        ' is therefore enough to select the solid-based path.
        Dim isCalcPoleNewway As Boolean = False
        Dim plyVol As Double
        Dim tempOverPoleObj As New Generic.List(Of OverObjClass)
        Dim PolePly As Double = 0
        ' Collects deduction details from whichever helper runs and is handed to
        ' GetDedectionsCheckContent at the end.
        Dim dataItems As New Collection

        ' A null or empty rule list skips all gathering and leaves the flag False, so only
        ' isGenericModel can then select the solid-based path.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(StringDecoder.GetString(10970)) = True Then
                isCalcDetaile = True
                tempXGObj = curXGAreaObj
                ' Each filtered collection is narrowed against Me.curEle with the same True
                ' argument.
                objCurIntersect.colInterXG = FilterIntersectElement(Me.curEle, Me.colXG, True)
                ' isNotStanderXG forces the solid-based path even when the filtered collection is
                ' empty.
                If isNotStanderXG OrElse (Not objCurIntersect.colInterXG Is Nothing AndAlso objCurIntersect.colInterXG.Count > 0) Then
                    isCalcPoleNewway = True
                End If
            End If
            If arrRule.Contains(StringDecoder.GetString(10960)) = True Then
                objCurIntersect.colInterZM = FilterIntersectElement(Me.curEle, Me.colZM, True)
                If Not objCurIntersect.colInterZM Is Nothing AndAlso objCurIntersect.colInterZM.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
            ' Me.colFloor is assigned unfiltered and never sets the flag, so boards alone keep the
            ' fallback path.
            If arrRule.Contains(StringDecoder.GetString(4678)) = True Then
                objCurIntersect.colInterBoard = Me.colFloor
            End If
            If arrRule.Contains(StringDecoder.GetString(7636)) = True Then
                objCurIntersect.colInterZD = FilterIntersectElement(Me.curEle, Me.colZD, True)
                If Not objCurIntersect.colInterZD Is Nothing AndAlso objCurIntersect.colInterZD.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
            If arrRule.Contains(StringDecoder.GetString(7518)) = True Then
                objCurIntersect.colInterMTJ = FilterIntersectElement(Me.curEle, Me.colMtj, True)
                If Not objCurIntersect.colInterMTJ Is Nothing AndAlso objCurIntersect.colInterMTJ.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
            ' Either of two rule strings enables the same filtering, and the same pattern is used
            ' for TXJC below.
            If arrRule.Contains(StringDecoder.GetString(7532)) = True OrElse arrRule.Contains(StringDecoder.GetString(7556)) Then
                objCurIntersect.colInterDLJC = FilterIntersectElement(Me.curEle, Me.colDLJC, True)
                If Not objCurIntersect.colInterDLJC Is Nothing AndAlso objCurIntersect.colInterDLJC.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
            If arrRule.Contains(StringDecoder.GetString(7602)) = True Then
                objCurIntersect.colInterJSJ = FilterIntersectElement(Me.curEle, Me.colJsj, True)
                If Not objCurIntersect.colInterJSJ Is Nothing AndAlso objCurIntersect.colInterJSJ.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
            If arrRule.Contains(StringDecoder.GetString(7614)) = True Then
                objCurIntersect.colInterJCL = FilterIntersectElement(Me.curEle, Me.colJCL, True)
                If Not objCurIntersect.colInterJCL Is Nothing AndAlso objCurIntersect.colInterJCL.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
            If arrRule.Contains(StringDecoder.GetString(7480)) = True OrElse arrRule.Contains(StringDecoder.GetString(7504)) Then
                objCurIntersect.colInterTXJC = FilterIntersectElement(Me.curEle, Me.colTxjc, True)
                If Not objCurIntersect.colInterTXJC Is Nothing AndAlso objCurIntersect.colInterTXJC.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
            If arrRule.Contains(StringDecoder.GetString(10946)) = True Then
                objCurIntersect.colInterSBJC = FilterIntersectElement(Me.curEle, Me.colSbjc, True)
                If Not objCurIntersect.colInterSBJC Is Nothing AndAlso objCurIntersect.colInterSBJC.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
            ' colKQPole1, YZZ, YZL and YZB are assigned directly, without filtering, and do not
            ' switch the path.
            If arrRule.Contains(StringDecoder.GetString(4652)) = True Then
                objCurIntersect.colInterPole = Me.colKQPole1
            End If
            If arrRule.Contains(StringDecoder.GetString(11030)) = True Then
                objCurIntersect.colInterYZZ = Me.colYZZ
            End If
            If arrRule.Contains(StringDecoder.GetString(11042)) = True Then
                objCurIntersect.colInterYZL = Me.colYZL
            End If
            ' This rule and the next both target colInterYZQ, so enabling both feeds colYZQ and
            ' colYZNEQ into one collection.
            If arrRule.Contains(StringDecoder.GetString(11054)) = True Then
                CopyCollection(Me.colYZQ, objCurIntersect.colInterYZQ)
            End If
            If arrRule.Contains(StringDecoder.GetString(11066)) = True Then
                CopyCollection(Me.colYZNEQ, objCurIntersect.colInterYZQ)
            End If
            If arrRule.Contains(StringDecoder.GetString(11082)) = True Then
                objCurIntersect.colInterYZB = Me.colYZB
            End If
            ' YZYTB, YZKTB and YZLT are also unfiltered, but unlike YZZ and YZL they switch to the
            ' solid-based path when non-empty.
            If arrRule.Contains(StringDecoder.GetString(11094)) = True Then
                objCurIntersect.colInterYZYTB = Me.colYZYTB
                If Not objCurIntersect.colInterYZYTB Is Nothing AndAlso objCurIntersect.colInterYZYTB.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
            If arrRule.Contains(StringDecoder.GetString(11110)) = True Then
                objCurIntersect.colInterYZKTB = Me.colYZKTB
                If Not objCurIntersect.colInterYZKTB Is Nothing AndAlso objCurIntersect.colInterYZKTB.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
            If arrRule.Contains(StringDecoder.GetString(11126)) = True Then
                objCurIntersect.colInterYZLT = Me.colYZLT
                If Not objCurIntersect.colInterYZLT Is Nothing AndAlso objCurIntersect.colInterYZLT.Count > 0 Then
                    isCalcPoleNewway = True
                End If
            End If
        End If
        ' Generic models always take the solid-based path, whatever the rules say.
        If isCalcPoleNewway = True OrElse Me.isGenericModel Then

            ' Returns each category's intersection volume in cubic source units, which is why
            ' every volume below is divided by 1000 three times.
            Dim interObj As PoleVolInfo = Me.GetPoleSubVol(cursolid, isCalcDetaile, objCurIntersect, dataItems, countItem)

            ' Joins the decoded labels with the dimensions (each divided by 1000) and the
            ' intersection volumes (each divided by 1000^3).
            calcResult.formula = StringDecoder.GetString(13392) & CTDbl(xVal / 1000) & StringDecoder.GetString(13406) & CTDbl(yVal / 1000) & StringDecoder.GetString(13424) & CTDbl(Me.height / 1000) & StringDecoder.GetString(27744) & CTDbl(interObj.InterYZZVol / 1000 / 1000 / 1000) & StringDecoder.GetString(11186) & CTDbl(interObj.InterYZLVol / 1000 / 1000 / 1000) & StringDecoder.GetString(11202) & CTDbl(interObj.InterYZQVol / 1000 / 1000 / 1000) & StringDecoder.GetString(11218) & CTDbl(interObj.InterYZNEQVol / 1000 / 1000 / 1000) & StringDecoder.GetString(11256) & CTDbl(interObj.InterYZBVol / 1000 / 1000 / 1000) & StringDecoder.GetString(11272) & CTDbl(interObj.InterYZYTBVol / 1000 / 1000 / 1000) & StringDecoder.GetString(11292) & CTDbl(interObj.InterYZKTBVol / 1000 / 1000 / 1000) & StringDecoder.GetString(11312) & CTDbl(interObj.InterYZLTVol / 1000 / 1000 / 1000) & StringDecoder.GetString(11330) & CTDbl(interObj.InterXGVol / 1000 / 1000 / 1000) & StringDecoder.GetString(7692) & CTDbl(interObj.InterMTJVol / 1000 / 1000 / 1000) & StringDecoder.GetString(7710) & CTDbl(interObj.InterDLJCVol / 1000 / 1000 / 1000) & StringDecoder.GetString(7728) & CTDbl(interObj.InterZDVol / 1000 / 1000 / 1000) & StringDecoder.GetString(7754) & CTDbl(interObj.InterJSJVol / 1000 / 1000 / 1000) & StringDecoder.GetString(7770) & CTDbl(interObj.InterJCLVol / 1000 / 1000 / 1000) & StringDecoder.GetString(7786) & CTDbl(interObj.InterTXJCVol / 1000 / 1000 / 1000) & StringDecoder.GetString(11238) & CTDbl(interObj.InterSBJCVol / 1000 / 1000 / 1000) & StringDecoder.GetString(11344) & CTDbl(interObj.InterZMVol / 1000 / 1000 / 1000) & StringDecoder.GetString(7742) & CTDbl(interObj.InterPoleVol / 1000 / 1000 / 1000) & StringDecoder.GetString(5534) & CTDbl(interObj.InterTWallVol / 1000 / 1000 / 1000) & StringDecoder.GetString(7834) & CTDbl(interObj.InterGirderVol / 1000 / 1000 / 1000) & StringDecoder.GetString(27762) & CTDbl(interObj.InterRFQGirderVol / 1000 / 1000 / 1000) & StringDecoder.GetString(7860) & CTDbl(interObj.InterBoardVol / 1000 / 1000 / 1000) & StringDecoder.GetString(13524) & CTDbl(interObj.InterMCDVol / 1000 / 1000 / 1000) & StringDecoder.GetString(13540) & CTDbl(interObj.InterQLVol / 1000 / 1000 / 1000)
            ' Division binds tighter than subtraction, so the summed intersections are scaled
            ' before they are subtracted. Example: 400 × 500 × 3000 gives 600,000,000, which
            ' scales to 0.6; intersections totalling 60,000,000 scale to 0.06, giving 0.54.
            calcResult.result = (xVal * yVal * Me.height / 1000 / 1000 / 1000) - (interObj.InterYZZVol + interObj.InterYZLVol + interObj.InterYZQVol + interObj.InterYZNEQVol + interObj.InterYZBVol + interObj.InterYZYTBVol + interObj.InterYZKTBVol + interObj.InterYZLTVol + interObj.InterXGVol + interObj.InterMTJVol + interObj.InterDLJCVol + interObj.InterZDVol + interObj.InterJSJVol + interObj.InterJCLVol + interObj.InterTXJCVol + interObj.InterSBJCVol + interObj.InterZMVol + interObj.InterPoleVol + interObj.InterTWallVol + interObj.InterGirderVol + interObj.InterBoardVol + interObj.InterMCDVol + interObj.InterRFQGirderVol + interObj.InterQLVol) / 1000 / 1000 / 1000
        Else
            Dim boardVol As Double = 0
            Dim boardPly As Double = 0

            ' These accumulators are handed to the two helpers below. Only AddupVol, AddDownVol,
            ' AddGirderVol, AddQLVOL and plyVol are read afterward.
            Dim AddupVol As Double = 0
            Dim AddDownVol As Double = 0
            Dim AddGirderVol As Double = 0
            Dim AddFloorVol As Double = 0
            Dim AddQLVOL As Double = 0
            Dim syPolePly As Double = 0

            Dim averageZC As Double
            Dim plyVol1 As Double = 0
            ' tempXGObj is non-null only when rule 10970 was present but no collection set the
            ' flag.
            If Not tempXGObj Is Nothing Then
                ' Wraps the block with the current element's up height, down height and Id so the
                ' helpers can treat it as an overlap object.
                Dim tempObjInfo As OverObjClass = New OverObjClass With {.obj = tempXGObj, _
                     .upHeight = Me.upheight, .downHeight = Me.downHeight, .id = Me.curEle.Id.IntegerValue}
                tempOverPoleObj.Add(tempObjInfo)

                ' Its area is removed from the section area before the height is applied.
                tempXGArea = tempXGObj.CalcArea()
            End If

            ' Uses only the YZZ, YZL, YZQ and YZB collections and the overlap list. The extra
            ' volumes it yields are subtracted directly in the result below.
            GetPoleWallVolume(Me.curEle, Me.CurGraphy, objCurIntersect.colInterYZZ, _
                              objCurIntersect.colInterYZL, objCurIntersect.colInterYZQ, Nothing, Nothing, False, _
                              0, tempOverPoleObj, AddupVol, AddDownVol, AddGirderVol, PolePly, syPolePly, dataItems, _
                              AddQLVOL, objCurIntersect.colInterYZB, plyVol)

            ' The returned average ply is the only value from this call used in the result, where
            ' it is subtracted from Me.height.
            averageZC = Me.GetPoleBoardAverPly(Me.curEle, Me.CurGraphy, objCurIntersect.colInterBoard, Nothing, _
                                               Nothing, tempOverPoleObj, False, PubModule.CGCondition, boardVol, _
                                               plyVol1, boardPly, AddFloorVol, dataItems)

            ' Lengths are divided by 1000, tempXGArea by 1000^2 and the volumes by 1000^3,
            ' matching each term's dimension.
            calcResult.formula = StringDecoder.GetString(13392) & CTDbl(xVal / 1000) & StringDecoder.GetString(13406) & CTDbl(yVal / 1000) & StringDecoder.GetString(11330) & CTDbl(tempXGArea / 1000 / 1000) & StringDecoder.GetString(28944) & CTDbl(Me.height / 1000) & StringDecoder.GetString(5504) & CTDbl(averageZC / 1000) & StringDecoder.GetString(23004) & CTDbl(AddupVol / 1000 / 1000 / 1000) & StringDecoder.GetString(23026) & CTDbl(AddDownVol / 1000 / 1000 / 1000) & StringDecoder.GetString(23046) & CTDbl(AddGirderVol / 1000 / 1000 / 1000) & StringDecoder.GetString(23066) & CTDbl(plyVol / 1000 / 1000 / 1000) & StringDecoder.GetString(23090) & CTDbl(AddQLVOL / 1000 / 1000 / 1000)
            ' Example: 400 × 500 minus an area of 20,000 gives 180,000. Multiplied by (3000 − 120)
            ' this is 518,400,000, which scales to 0.5184 when the added volumes are zero.
            calcResult.result = ((xVal * yVal - tempXGArea) * (Me.height - averageZC) - AddupVol - AddDownVol - AddQLVOL - AddGirderVol - plyVol) / 1000 / 1000 / 1000
        End If

        ' Runs after either path, so both results pass through the same deduction check with the
        ' collected dataItems.
        GetDedectionsCheckContent(Me.curEle, dataItems, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
