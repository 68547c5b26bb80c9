' Computes the net quantities of a multi-segment beam floor element held in curEle: net length
' after deductions, fill volume, and formwork area. Each calculation first reads the rule list in
' arrRule to choose which of the class's element collections count as deducting elements, merging
' them in pairs with AddTwoCollection. It then measures overlaps with geometry helpers and writes
' a readable formula string and a numeric result into calcResult. It ends by handing the collected
' deduction records to GetDedectionsCheckContent. The results depend on the collection fields
' already holding elements when a method runs.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports ElevationLib.Wall
Imports ElevationLib.Girder
Imports CptLib
Imports CptLib.CptServiceProvider
Imports CptLib.FrameDesign.ConfigNode
Imports CadLib.Intersection

Imports CadLib.RevitGraphic

Imports GraphicsMathLib.Math2D.Plane2D
Imports Func.btFy13pd5uf4WC4h18ata6cfzNzIcpsV56Z2N
Partial Public Class QFGGirderClass
	Inherits BaseGraphy
    Public Shared MFno As Integer = 309
    Public Shared MidLine As Integer = 308
    Private upHeight As Integer = 0
    Private downHeight As Integer = 0
    Private height As Integer
    Private width As Integer
    Private isRect As Boolean
    Private regular As Boolean
    Private IsNotLineCpt As Boolean

    ''' <summary>
    ''' Candidate deducting elements grouped by kind, each starting as Nothing. The methods below
    ''' either pass a field on only when the matching rule is in arrRule, or read it directly. Local
    ''' variables of the same names shadow several of these fields, and only the Me. prefix reaches
    ''' the field.
    ''' </summary>
    Private colPole As Microsoft.VisualBasic.Collection = Nothing
	Private colGPole As Microsoft.VisualBasic.Collection = Nothing
	Private colKPole As Microsoft.VisualBasic.Collection = Nothing
	Private colQPole As Microsoft.VisualBasic.Collection = Nothing
	Private colWall As Microsoft.VisualBasic.Collection = Nothing
	Private colLB As Microsoft.VisualBasic.Collection = Nothing
	Private colTwall As Microsoft.VisualBasic.Collection = Nothing
	Private colAllGirder As Microsoft.VisualBasic.Collection = Nothing
	Private colGirder As Microsoft.VisualBasic.Collection = Nothing
	Private colQWall As Microsoft.VisualBasic.Collection = Nothing
	Private colGL As Microsoft.VisualBasic.Collection = Nothing
	Private colQL As Microsoft.VisualBasic.Collection = Nothing
	Private colFL As Microsoft.VisualBasic.Collection = Nothing
	Private colMCD As Microsoft.VisualBasic.Collection = Nothing
	Private colCT As Microsoft.VisualBasic.Collection = Nothing
	Private colBoard As Microsoft.VisualBasic.Collection = Nothing
	Private colYD As Microsoft.VisualBasic.Collection = Nothing
	Private colYD1 As Microsoft.VisualBasic.Collection = Nothing
	Private colYD2 As Microsoft.VisualBasic.Collection = Nothing
	Private colRoom As Microsoft.VisualBasic.Collection = Nothing

#Region "多段梁地面相关"
    ''' <summary>
    ''' 计算多段梁地面长度
    ''' </summary>
    ''' <param name="calcResult"></param>
    ''' <remarks></remarks>
    Private Sub CalcFlLen(ByVal listCurve As List(Of Curve), ByVal arrRule As ArrayList,
                          ByVal colFl1 As Collection,
                          ByRef calcResult As CalcResult,
                          ByVal countItem As String)
        ' interElem carries the chosen deducting collections into GetYDSubLen. colYDLenInfo
        ' collects the per-deduction records that GetDedectionsCheckContent uses at the end.
        Dim interElem As New YDInterElem
        Dim colYDLenInfo As New Collection
        ' The gross length is the plain sum of the segment curve lengths, kept in curve units with
        ' no conversion.
        Dim totalLen = listCurve.Sum(Function(item) item.Length)
        ' When arrRule is Nothing or empty, no collection is selected, but GetYDSubLen still runs
        ' with interElem as newly constructed.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim colP3 As Collection = Nothing
            Dim colP4 As Collection = Nothing
            Dim colPole As Collection = Nothing
            Dim colT1 As Collection = Nothing
            Dim colT3 As Collection = Nothing
            Dim colLbGl As Collection = Nothing
            Dim colG2 As Collection = Nothing
            Dim colGL As Collection = Nothing
            Dim colFl1Gl As Collection = Nothing
            Dim colYDGl As Collection = Nothing

            If arrRule.Contains(MF龚建照规则) Then
                colP3 = Me.colKPole
            End If
            If arrRule.Contains(MF群凯规则) Then
                colP4 = Me.colQPole
            End If
            If arrRule.Contains(CJG贵港市规则) Then
                colG2 = Me.colGPole
            End If
            ' Up to three pole groups are combined in two steps, first into a temporary collection
            ' and then into interElem.colInterPole.
            AddTwoCollection(colP3, colP4, colPole)
            AddTwoCollection(colPole, colG2, interElem.colInterPole)
            If arrRule.Contains(MF义乌戴亮规则) Then
                colT1 = Me.colTwall
            End If
            If arrRule.Contains(CJ厚柱当墙算规则) Then
                colT3 = Me.colQWall
            End If
            AddTwoCollection(colT1, colT3, interElem.colInterTWall)
            If arrRule.Contains(MF毛丽规则) Then
                interElem.colInterGirder = Me.colGirder
            End If
            If arrRule.Contains(强康汶县规则) Then
                colGL = Me.colQL
            End If
            If arrRule.Contains(YDFL叉口和灰坑相连算规则) Then
                colFl1Gl = colFl1
            End If
            ' Two paired merges build colInterQFG1 from the QL collection, the caller's colFl1 and
            ' the GL field.
            AddTwoCollection(colGL, colFl1Gl, colYDGl)
            If arrRule.Contains(MF贵港市梁算规则) Then
                colLbGl = Me.colGL
            End If
            AddTwoCollection(colYDGl, colLbGl, interElem.colInterQFG1)
            If arrRule.Contains(QM顷牟镇面积算规则) Then
                interElem.colInterMCD = Me.colMCD
            End If
        End If
        ' lenInfo returns one overlap length per deduction category, and the final True argument
        ' is passed through unchanged.
        Dim lenInfo = GetYDSubLen(curEle, listCurve, interElem, colYDLenInfo, True)
        ' The formula text lists the same eight deductions in the same order as the arithmetic
        ' below, so the shown formula matches the stored result.
        calcResult.formula = CTDbl(totalLen) & "-" & CTDbl(lenInfo.interPoleLen) _
        & "-" & CTDbl(lenInfo.interGirderLen) & "-" & CTDbl(lenInfo.interWallLen) _
        & "-" & CTDbl(lenInfo.interBoardLen) & "-" & CTDbl(lenInfo.interQFGLen) _
        & "-" & CTDbl(lenInfo.interCTLen) & "-" & CTDbl(lenInfo.interYDLen) _
        & "-" & CTDbl(lenInfo.interMCDLen)
        ' Example: a total of 6000 with interPoleLen 400 and interWallLen 200, and all other
        ' overlaps 0, gives 6000 − 400 − 200 = 5400.
        calcResult.result = totalLen - lenInfo.interPoleLen - lenInfo.interGirderLen - lenInfo.interWallLen - lenInfo.interBoardLen - lenInfo.interQFGLen - lenInfo.interCTLen - lenInfo.interYDLen - lenInfo.interMCDLen
        GetDedectionsCheckContent(curEle, colYDLenInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 根据填充截面，计算多段梁地面体积
    ''' </summary>
    ''' <param name="width"></param>
    ''' <param name="height"></param>
    ''' <param name="length"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Private Sub CalcFlVol(ByVal width As Double, ByVal height As Double,
                          ByVal length As Double, ByVal arrRule As ArrayList,
                          ByRef calcResult As CalcResult,
                          ByVal countItem As String)
        Dim colP3 As Collection = Nothing
        Dim colP4 As Collection = Nothing
        Dim colPole As Collection = Nothing
        Dim colT1 As Collection = Nothing
        Dim colT3 As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colG2 As Collection = Nothing
        Dim colGL As Collection = Nothing
        Dim colGL2 As Collection = Nothing
        Dim colAllGirder As Collection = Nothing
        Dim colQL As Collection = Nothing
        Dim colFlElem As Collection = Nothing
        Dim colLbElem As Collection = Nothing
        Dim colQtB As Collection = Nothing
        Dim colMCD As Collection = Nothing
        Dim colPoleK As Collection = Nothing
        Dim colInterGirderK As Collection = Nothing
        Dim colAll As New Collection
        ' The rule-to-collection mapping matches the length calculation, but the results go to
        ' locals. The girder, QL, FL and MCD collections are read through Me. because locals with
        ' the same names shadow the fields.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(MF龚建照规则) Then
                colP3 = Me.colKPole
            End If
            If arrRule.Contains(MF群凯规则) Then
                colP4 = Me.colQPole
            End If
            If arrRule.Contains(CJG贵港市规则) Then
                colG2 = Me.colGPole
            End If
            AddTwoCollection(colP3, colP4, colPole)
            AddTwoCollection(colPole, colG2, colPoleK)
            If arrRule.Contains(MF义乌戴亮规则) Then
                colT1 = Me.colTwall
            End If
            If arrRule.Contains(CJ厚柱当墙算规则) Then
                colT3 = Me.colQWall
            End If
            AddTwoCollection(colT1, colT3, colTwall)
            If arrRule.Contains(MF毛丽规则) Then
                colAllGirder = Me.colGirder
            End If
            If arrRule.Contains(强康汶县规则) Then
                colQL = Me.colQL
            End If
            If arrRule.Contains(YDFL叉口和灰坑相连算规则) Then
                colFlElem = Me.colFL
            End If
            AddTwoCollection(colQL, colFlElem, colQtB)
            If arrRule.Contains(MF贵港市梁算规则) Then
                colLbElem = Me.colGL
            End If
            AddTwoCollection(colQtB, colLbElem, colGL)
            If arrRule.Contains(QM顷牟镇面积算规则) Then
                colMCD = Me.colMCD
            End If
        End If
        Dim colPoleCheck As Collection = Nothing
        ' GetPoleVol returns the overlapping pole volume in cubic source units. It also fills
        ' colPoleCheck with the poles it used, which later limit the girder intersections.
        Dim doubolPoleVol = GetPoleVol(colPoleK, colPoleCheck, colAll, True)
        ' Only colT1 is passed here, not the merged colTwall. The returned value is subtracted as
        ' a volume, and colGL2 receives further intersecting elements.
        Dim dbTwallLen = GetTwallLength(colT1, colPoleCheck, colGL2, colAll)
        ' colInterGirderK, made from the pole and wall hits, is the intersection set handed to the
        ' girder volume and end-girder helpers.
        AddTwoCollection(colPoleCheck, colGL2, colInterGirderK)
        Dim sFormula As Double() = Nothing
        Dim danWeiVal As Double() = Nothing
        Dim colIndexGirder As Collection = Nothing
        Dim colBeamDataGirder As Collection = Nothing
        Dim colFLGirder As Collection = Nothing
        ' The FL elements are split into index girders, beam data and FL girders. The last group
        ' feeds the cross-girder volume, and the first two feed SubEndGirder.
        ClassifyGirder(colFlElem, colIndexGirder, colBeamDataGirder, colFLGirder)
        Dim beamArea As Double = 0
        Dim crossGirderArea As Double = 0
        Dim moduleThickArea As Double = 0
        ' beamArea is returned in final units and subtracted as is. crossGirderArea and
        ' moduleThickArea come back in cubic source units and are divided by 1000 three times in
        ' the result.
        beamArea = GetCrossGirderVolume(curEle, colAllGirder, Nothing, colMCD, Nothing, Nothing, _
                    colFLGirder, Nothing, colInterGirderK, sFormula, danWeiVal, crossGirderArea, _
                    0, moduleThickArea, 0, colAll)
        ' FilterFormula turns the sFormula and danWeiVal arrays into the girder part of the
        ' formula text, which is placed after the wall term.
        Dim girderFormula As String = FilterFormula(sFormula, danWeiVal)
        Dim startGirderLen As Double = 0
        Dim endGirderLen As Double = 0
        ' The start and end girder lengths are cut from the beam length before it is multiplied by
        ' the section, so the fill is not counted twice where girders meet it.
        SubEndGirder(curEle, colIndexGirder, colBeamDataGirder, colPoleK, _
                     colAllGirder, startGirderLen, endGirderLen, colAll)
        calcResult.formula = CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & "*(" _
        & CTDbl(length / 1000) & "-" _
        & CTDbl(endGirderLen / 1000) _
        & "-" & CTDbl(startGirderLen / 1000) & ")-" _
        & CTDbl(doubolPoleVol / 1000 / 1000 / 1000) _
        & "-" & CTDbl(dbTwallLen / 1000 / 1000 / 1000) & girderFormula _
        & "-" & CTDbl(crossGirderArea / 1000 / 1000 / 1000) _
        & "-" & CTDbl(moduleThickArea / 1000 / 1000 / 1000)
        ' Each dimension is divided by 1000, turning millimetres into cubic metres. Example: width
        ' 200, height 300, length 5000, start and end girders 250 each gives 0.2×0.3×4.5 = 0.27.
        ' Subtracting a pole volume of 12,000,000 gives 0.27 − 0.012 = 0.258.
        calcResult.result = (width * height * (length - endGirderLen - startGirderLen) / 1000 / 1000 / 1000) - doubolPoleVol / 1000 / 1000 / 1000 - dbTwallLen / 1000 / 1000 / 1000 - beamArea - crossGirderArea / 1000 / 1000 / 1000 - moduleThickArea / 1000 / 1000 / 1000
        GetDedectionsCheckContent(curEle, colAll, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算多段梁模板面积
    ''' </summary>
    ''' <param name="colTemplateFace"></param>
    ''' <param name="lowestFaces"></param>
    ''' <param name="dtFaces"></param>
    ''' <param name="height"></param>
    ''' <param name="length"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Private Sub CalcFlArea(ByVal colTemplateFace As Collection,
                           ByVal lowestFaces As Collection, ByVal dtFaces As Collection,
                           ByVal height As Double, ByVal length As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim colP3 As Collection = Nothing
        Dim colP4 As Collection = Nothing
        Dim colPole As Collection = Nothing
        Dim colT1 As Collection = Nothing
        Dim colT3 As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colG2 As Collection = Nothing
        Dim colGL As Collection = Nothing
        Dim colGL2 As Collection = Nothing
        Dim colAllGirder As Collection = Nothing
        Dim colQL As Collection = Nothing
        Dim colFlElem As Collection = Nothing
        Dim colLbElem As Collection = Nothing
        Dim colQtB As Collection = Nothing
        Dim colMCD As Collection = Nothing
        Dim colPoleK As Collection = Nothing
        Dim colInterGirderK As Collection = Nothing
        Dim colAll As New Collection
        Dim isCalcMCD_TB As Boolean = False
        Dim isCalcMCD_QT As Boolean = False
        ' The first five rules feed the same collections as the volume calculation. Here, though,
        ' the girder, QL, FL and GL collections pass through FilterIntersectElement against curEle
        ' first.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(MF龚建照规则) Then
                colP3 = Me.colKPole
            End If
            If arrRule.Contains(MF群凯规则) Then
                colP4 = Me.colQPole
            End If
            If arrRule.Contains(CJG贵港市规则) Then
                colG2 = Me.colGPole
            End If
            AddTwoCollection(colP3, colP4, colPole)
            AddTwoCollection(colPole, colG2, colPoleK)
            If arrRule.Contains(MF义乌戴亮规则) Then
                colT1 = Me.colTwall
            End If
            If arrRule.Contains(CJ厚柱当墙算规则) Then
                colT3 = Me.colQWall
            End If
            AddTwoCollection(colT1, colT3, colTwall)
            If arrRule.Contains(MF毛丽规则) Then
                colAllGirder = FilterIntersectElement(curEle, Me.colGirder, True)
            End If
            If arrRule.Contains(强康汶县规则) Then
                colQL = FilterIntersectElement(curEle, Me.colQL, True)
            End If
            If arrRule.Contains(YDFL叉口和灰坑相连算规则) Then
                colFlElem = FilterIntersectElement(curEle, Me.colFL, True)
            End If
            AddTwoCollection(colQL, colFlElem, colQtB)
            If arrRule.Contains(MF贵港市梁算规则) Then
                colLbElem = FilterIntersectElement(curEle, Me.colGL, True)
            End If
            AddTwoCollection(colQtB, colLbElem, colGL)
            If arrRule.Contains(QM顷牟镇面积算规则) Then
                colMCD = Me.colMCD
            End If
            ' Two extra flags come from rules. isCalcMCD_TB turns on the triangular MCD area term,
            ' and isCalcMCD_QT turns on the side-area term called xigang.
            If arrRule.Contains(QM顷牟镇面积算墙侧面) Then
                isCalcMCD_TB = True
            End If
            If arrRule.Contains(JS建始叉口算规则) Then
                colMCD = Me.colMCD
                isCalcMCD_QT = True
            End If
        End If
        Dim colPoleCheck As Collection = Nothing
        Dim physicalPoleLen As Double = 0
        ' The pole length is subtracted from the side length, because both faces lose the same
        ' strip where a pole passes.
        physicalPoleLen = GetPoleLength(colPoleK, colPoleCheck, colAll, True)
        ' Only the output colGL2 is used here, and the returned value is discarded.
        GetTwallLength(colT1, colPoleCheck, colGL2, colAll)
        AddTwoCollection(colPoleCheck, colGL2, colInterGirderK)
        Dim girderArea As Double = 0
        Dim moduleArea As Double = 0
        Dim colIndexGirder As Collection = Nothing
        Dim colBeamDataGirder As Collection = Nothing
        Dim colGirderFl As Collection = colFlElem
        Dim errorInfo As String = Nothing
        ' The three module helpers run in order. girderArea and errorInfo are passed to the first
        ' and third calls, and girderArea1 is filled by the second.
        GetCrossGirderModule(curEle, 1, False, False, False, colAllGirder, Nothing, Nothing, colT3, colMCD, Nothing, Nothing, _
                             colGirderFl, colInterGirderK, Nothing, girderArea, 0, errorInfo, colAll, "")
        Dim girderArea1 As Double = 0
        GetCrossGirderModule2(curEle, 1, True, False, colAllGirder, Nothing, Nothing, colT3, colMCD, _
                              colIndexGirder, colBeamDataGirder, colGirderFl, colInterGirderK, _
                              Nothing, 0, 0, 0, colAll, girderArea1, "")
        ' Unlike the two calls above, this one reads colGirder, colBoard, colQWall and Me.colMCD
        ' from the fields directly, so arrRule does not decide what it receives. It also supplies
        ' moduleArea.
        GetCrossGirderModule1(curEle, 1, True, False, colGirder, Nothing, colBoard, colQWall, Me.colMCD,
                              colIndexGirder, colBeamDataGirder, colGirderFl, colInterGirderK, Nothing, girderArea, moduleArea, errorInfo, colAll, "")
        Dim xigang As Double
        Dim triMCDArea As Double = 0
        ' With the rule on, the side area is the MCD side area, plus twice the gzfl value from
        ' CalcDoorLen, plus girderArea1. Otherwise it is 0.
        If isCalcMCD_QT Then
            xigang = GetMCDSideArea(curEle, colMCD, colInterGirderK)
            Dim gzfl As Double = 0
            Dim gzbs As Double = 0
            CalcDoorLen(colMCD, colAll, gzfl, gzbs, colInterGirderK)
            xigang = xigang + gzfl * 2 + girderArea1
        Else
            xigang = 0
        End If
        Dim startGirderLen As Double = 0
        Dim endGirderLen As Double = 0
        SubEndGirder(curEle, colIndexGirder, colBeamDataGirder, colPoleK, _
                     colAllGirder, startGirderLen, endGirderLen, colAll)
        ' width here is the class field, not a parameter, because this method takes none. The
        ' bottom face is length × width minus the area returned as moduleArea.
        Dim bottomArea As Double = length * width - moduleArea
        ' The triangular area is measured only with that rule on, using wall sides not parallel to
        ' the midline and the DT lines picked from colGirder.
        If isCalcMCD_TB Then
            Dim colDTLines As New Collection
            Dim wallSideBlocks As CadLib.GraphicsBlock() = GetWallSideNotParallelMidLine(curEle, False)
            GetNeedCalcDTLines(curEle, colGirder, colDTLines)
            triMCDArea = GetGirderDTAreaByEntity(curEle, 1, wallSideBlocks, colAllGirder, colGL, Nothing, colMCD, Nothing, colQWall, colInterGirderK, colDTLines, colAll, colT1)
        End If

        ' errorInfo text from the module helpers is placed after the bottom term. The girder
        ' deduction shows up only through that text, not as a number.
        calcResult.formula = CTDbl(height / 1000) _
        & "*(" & CTDbl(length / 1000) & "-" _
        & CTDbl(endGirderLen / 1000) & "-" _
        & CTDbl(startGirderLen / 1000) _
        & "-" & CTDbl(physicalPoleLen / 1000) & ")*2+" _
        & CTDbl(bottomArea / 1000 / 1000) & errorInfo & "+" _
        & CTDbl(triMCDArea / 1000 / 1000) _
        & "+" & CTDbl(xigang / 1000 / 1000)
        ' Example: height 300, length 5000, no end girders, pole length 400 gives 2×300×4600/10⁶ =
        ' 2.76. Adding width 200 gives a bottom of 5000×200/10⁶ = 1.0, for 3.76 before the other
        ' terms.
        calcResult.result = 2 * height * (length - endGirderLen - startGirderLen - physicalPoleLen) / 1000 / 1000 - girderArea / 1000 / 1000 + triMCDArea / 1000 / 1000 + bottomArea / 1000 / 1000 + xigang / 1000 / 1000
        ' The check faces are the template faces minus any found in dtFaces or lowestFaces. A
        ' Nothing or empty exclusion list removes nothing.
        Dim colResultFace As New FaceArray
        For Each templateFace As Face In colTemplateFace
            Dim inDtFace As Boolean = False
            If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                For Each dtFace As Face In dtFaces
                    If dtFace = templateFace Then
                        inDtFace = True
                        Exit For
                    End If
                Next
            End If
            If Not inDtFace Then
                Dim isLowestFace As Boolean = False
                If lowestFaces IsNot Nothing AndAlso lowestFaces.Count <> 0 Then
                    For Each lowestFace As Face In lowestFaces
                        If lowestFace = templateFace Then
                            isLowestFace = True
                            Exit For
                        End If
                    Next
                End If
                If Not isLowestFace Then
                    colResultFace.Append(templateFace)
                End If
            End If
        Next
        ' This overload receives the filtered faces instead of curEle, together with every
        ' deducting element gathered in colAll.
        GetDedectionsCheckContent(colResultFace, colAll, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region


End Class
