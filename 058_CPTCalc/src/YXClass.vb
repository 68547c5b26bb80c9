' Computes quantities for one opening element held in curEle: centreline length, solid volume,
' side and brush face areas, and configured check-face areas, each reduced by overlaps with
' neighbouring components. Calc runs a fixed order. InitIntersectComponent creates the shared
' neighbour collections, GetAllYXInterElems sorts elements from the opening's bounding-box search
' into them by class name, and CalcYX3 builds the geometry and loops over the current type's item
' names. For each item, user rule lists choose which shared collections reach the Calc* helpers,
' which fill a CalcResult formula and result. Results are gathered into quota and bill-list
' collections keyed by item name.
Imports Autodesk.Revit.DB
Imports System.Math
Imports ElevationLib
Imports CadLib
Imports RevitLib
Imports GraphicsMathLib
Imports CptLib

''' <summary>
''' Each instance keeps the neighbour collections of the element it last processed.
''' InitIntersectComponent resets them at the start of every Calc, and only MFno and
''' NeedSubClassNames are shared across instances.
''' </summary>
Public Class YXClass
    Inherits OtherBase

    Public Shared MFno As Integer = 833

    Private YXAngle As Double = 0

    '洞口的中线
    Private MidYXObj As GraphicsBlock

    ''' <summary>
    ''' Neighbour buckets are filled only by GetAllYXInterElems. colWall receives every wall found
    ''' (classes A1, A2, A9, A10 and A11), while colTWall keeps only A1/A2 and colQWall only
    ''' A9/A10/A11, so one wall sits in two collections. All start as Nothing and become empty
    ''' collections in InitIntersectComponent, which must therefore run before the search adds to
    ''' them.
    ''' </summary>
    Private colWall As Collection = Nothing
    Private colQWall As Collection = Nothing
    Private colTWall As Collection = Nothing
    ''' <summary>
    ''' colGirder is the union of the A48, A44, A61 and A62 elements whose category id is not
    ''' -2000123. colKJL, colCL and colLL hold the A44, A61 and A62 shares of it, so the volume path
    ''' can rebuild a girder set from whichever subsets its rules pick.
    ''' </summary>
    Private colGirder As Collection = Nothing
    Private colKJL As Collection = Nothing
    Private colCL As Collection = Nothing
    Private colLL As Collection = Nothing
    ''' <summary>
    ''' colKJZ, colQZ and colGZZ hold the A45, A47 and A74 elements respectively. Each of these
    ''' elements is also added to colPole, which the length and area paths use as their single
    ''' column set.
    ''' </summary>
    Private colKJZ As Collection = Nothing
    Private colQZ As Collection = Nothing
    Private colGZZ As Collection = Nothing
    Private colFloor As Collection = Nothing
    Private colPole As Collection = Nothing
    ''' <summary>
    ''' colYX holds every other opening (class A5) found, and colYX1 and colYX2 split it by element
    ''' id against curEle. With openings 100 and 200 overlapping, opening 100 puts 200 in colYX1 and
    ''' opening 200 puts 100 in colYX2. A path that uses only colYX1, as the volume path does,
    ''' therefore deducts the shared part from the lower-id opening alone.
    ''' </summary>
    Private colYX As Collection = Nothing  '洞口
    Private colYX1 As Collection = Nothing
    Private colYX2 As Collection = Nothing
    ''' <summary>
    ''' colHostElem holds every Floor or FootPrintRoof instance from the search, whatever its class
    ''' name, and is handed only to GetTempleteBrushLengthAndFace3 for hosted sweeps.
    ''' </summary>
    Private colHostElem As Collection = Nothing

    ''' <summary>
    ''' Public shared class-name list built from CalcLength and CalcVolume constants. Its A1, A2,
    ''' A9, A10 and A11 entries are the wall classes that GetAllYXInterElems sorts into colTWall and
    ''' colQWall.
    ''' </summary>
    Public Shared NeedSubClassNames() As String = {CalcLength.A1, CalcLength.A2, CalcLength.A9, CalcLength.A10, CalcLength.A11, CalcLength.A42, CalcVolume.C1, CalcVolume.C2, CalcVolume.C3, CalcVolume.C4, CalcVolume.C5, CalcVolume.J60, CalcVolume.J1}

    ''' <summary>
    ''' Length quantity: the summed curve length in metres minus the lengths GetInterLen reports for
    ''' the neighbour kinds the rule list enables. TY1 attaches colPole, TY10 colGirder, TY4 colWall
    ''' (all wall classes) and TY97 colYX. With a Nothing or empty rule list no collection is
    ''' attached to interElem.
    ''' </summary>
    Private Sub CalcYxLen(ByVal listCurve As List(Of Curve), ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        '构成洞口的间隔图元集合
        Dim interElem As YXInterElem = New YXInterElem
        ' Collects the check records that GetInterLen produces; they are later passed to
        ' GetDedectionsCheckContent together with the same curves.
        Dim colCheckInfo As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(TY1) Then
                interElem.colInterPole = colPole
            End If
            If arrRule.Contains(TY10) Then
                interElem.colInterGirder = colGirder
            End If
            If arrRule.Contains(TY4) Then
                interElem.colInterWall = colWall
            End If
            If arrRule.Contains(TY97) Then
                interElem.colInterYX = colYX
            End If
        End If

        ' Revit curve lengths are in feet, and 0.3048 turns them into metres. Curves of 10 ft and
        ' 5 ft give 4.572 m, and an empty list gives 0.
        Dim len = listCurve.Sum(Function(c) c.Length * 0.3048)

        ' curEle is passed along with the curves. The four lengths returned are subtracted from
        ' len without any conversion.
        Dim yxInfo = GetInterLen(curEle, listCurve, interElem, colCheckInfo)
        ' The formula text pairs each label constant with its CTDbl-formatted number in the same
        ' order as the subtraction below, so a change to one line must be mirrored in the other.
        calcResult.formula = YXL + CTDbl(len) + YXMinusB + CTDbl(yxInfo.interPoleLen) + YXMinuscong + CTDbl(yxInfo.interGirderLen) + YXMinuszaiG + CTDbl(yxInfo.interWallLen) + YXMinusdong + CTDbl(yxInfo.interYXLen)
        ' Worked case: len 4.572 with pole 0.3, girder 0, wall 0.2 and opening 0 gives 4.072 m.
        calcResult.result = len - yxInfo.interPoleLen - yxInfo.interGirderLen - yxInfo.interWallLen - yxInfo.interYXLen

        ' Here the check content is tied to the curve list rather than to faces, together with the
        ' current type and countItem, and is written into calcResult.
        GetDedectionsCheckContent(listCurve, colCheckInfo, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算洞口的体积
    ''' </summary>
    Private Sub CalcYxVol(ByVal yxSolidRVT As Solid, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        ' These locals shadow the class fields of the same names, which is why the rule block
        ' reaches the fields through Me. A rule absent from the list leaves its local Nothing,
        ' which keeps that kind out of the deduction.
        Dim yxDMBWOVolume As Double = 0
        Dim yxTWallVolume As Double = 0
        Dim yxTJWVolume As Double = 0
        Dim yxSubYXVolume As Double = 0
        Dim colSubYX As Collection = Nothing
        Dim colKJZ As Collection = Nothing
        Dim colQZ As Collection = Nothing       '抗震柱
        Dim tempColKJZZ As Collection = Nothing
        Dim colGZZ As Collection = Nothing      '构造柱
        Dim colGirder As Collection = Nothing
        Dim colLL As Collection = Nothing
        Dim colCL As Collection = Nothing
        Dim colKJL As Collection = Nothing      '圈梁
        Dim tempColJL As Collection = Nothing
        Dim colTJW As Collection = Nothing
        Dim colYX1 As Collection = Nothing
        Dim bItemValues As New Collection       '要扣除的构件

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(TY1) Then
                colKJZ = Me.colKJZ
            End If
            If arrRule.Contains(TY5) Then      '抗震柱
                colQZ = Me.colQZ
            End If
            If arrRule.Contains(TY27) Then        '构造柱
                colGZZ = Me.colGZZ
            End If
            ' Column selection: TY1 picks colKJZ, TY5 colQZ and TY27 colGZZ. Two chained
            ' AddTwoCollection calls feed these into colSubYX, which GetYXVolume receives in its
            ' pole slot, so colSubYX carries columns here. Unlike the length path, TY1 does not
            ' bring in colPole.
            AddTwoCollection(colQZ, colKJZ, tempColKJZZ)
            AddTwoCollection(tempColKJZZ, colGZZ, colSubYX)

            If arrRule.Contains(TY60) Then
                colCL = Me.colCL
            End If
            If arrRule.Contains(TY61) Then
                colLL = Me.colLL
            End If
            If arrRule.Contains(TY6) Then     '圈梁
                colKJL = Me.colKJL
            End If
            ' Beam selection uses TY60, TY61 and TY6 and rebuilds a local colGirder from colCL,
            ' colLL and colKJL. TY10, which the length and area paths use for the field colGirder,
            ' has no effect on volume.
            AddTwoCollection(colCL, colLL, tempColJL)
            AddTwoCollection(tempColJL, colKJL, colGirder)

            ' TY4 or TY23 selects colTWall, which holds only the A1/A2 walls. The length path
            ' instead maps TY4 to colWall, which holds every wall class.
            If arrRule.Contains(TY4) OrElse arrRule.Contains(TY23) Then
                colTJW = Me.colTWall
            End If

            ' Only colYX1 is used, so overlapping openings are deducted from the lower-id one
            ' alone, as described at the colYX field.
            If arrRule.Contains(TY97) Then   '洞口内部
                colYX1 = Me.colYX1
            End If
        End If

        ' Revit volumes are in cubic feet, and multiplying by 304.8 three times gives mm³. For 2
        ' ft³: 2 × 28,316,846.592 = 56,633,693.184 mm³, shown below as 0.0566 m³ after dividing by
        ' 1000 three times.
        Dim totalYXVolume = yxSolidRVT.Volume * 304.8 * 304.8 * 304.8       '洞口体积
        ' Outputs land by position, not by name. yxTWallVolume receives the column volume,
        ' yxTJWVolume the beam volume, yxDMBWOVolume the wall volume and yxSubYXVolume the
        ' overlapping-opening volume. All four are subtracted from the mm³ total below, and
        ' bItemValues is passed as the check collection.
        GetYXVolume(yxSolidRVT, colSubYX, colGirder, colTJW, colYX1, yxTWallVolume, yxTJWVolume, yxDMBWOVolume, yxSubYXVolume, bItemValues, countItem)
        ' Each term is divided by 10^9 to show m³, and the labels follow the subtraction order on
        ' the next line.
        calcResult.formula = CTDbl(totalYXVolume / 1000 / 1000 / 1000) + YXMinusB + CTDbl(yxTWallVolume / 1000 / 1000 / 1000) + YXMinuscong + CTDbl(yxTJWVolume / 1000 / 1000 / 1000) + YXMinuszaiG + CTDbl(yxDMBWOVolume / 1000 / 1000 / 1000) + YXMinusdong + CTDbl(yxSubYXVolume / 1000 / 1000 / 1000)
        ' Example: a total of 56,633,693.184 mm³ minus 6,633,693.184 mm³ of columns, with nothing
        ' else deducted, leaves 50,000,000 mm³, which is 0.05 m³.
        calcResult.result = (totalYXVolume - yxTWallVolume - yxTJWVolume - yxDMBWOVolume - yxSubYXVolume) / 1000 / 1000 / 1000

        ' Unlike the face-based paths, this path ties the check content to curEle itself, with the
        ' deducted components gathered in bItemValues.
        GetDedectionsCheckContent(curEle, bItemValues, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Side-area quantity: templiteArea, plus DTArea when TY98 is in the rules, minus the four
    ''' deductions reported by GetIntersectBrushNotTangent. All terms are in mm² and are divided by
    ''' 10^6 to give m².
    ''' </summary>
    Private Sub CalcYxArea(ByVal yxSolidRVT As Solid, colTempliteFace As Collection, lowestFaces As Collection, _
                           sideFace As Collection, dtFaces As Collection, templiteArea As Double, DTArea As Double, ByVal arrRule As ArrayList, _
                           ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim totalYXVolume As Double = 0
        Dim yxGirderVolume As Double = 0
        Dim yxTWallVolume As Double = 0
        Dim yxTJWVolume As Double = 0
        ' isAllTan stays False unless TY98 is listed. When it is listed, the area passed as DTArea
        ' is added to the result, and the flag also reaches GetIntersectBrushNotTangent and
        ' GetSideFaceCheckContent.
        Dim isAllTan As Boolean = False
        Dim totalSCWTCMKHMJ As Double = 0

        ' These locals shadow the fields and stay Nothing unless a rule selects them, so an absent
        ' rule removes that deduction entirely.
        Dim colPole As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colWall As Collection = Nothing
        Dim colSubYX As Collection = Nothing

        Dim colYX1 As Collection = Nothing
        Dim colYX2 As Collection = Nothing
        Dim bItemValues As New Collection       '要扣除的构件

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(TY1) Then          '墙上柱
                colPole = Me.colPole
            End If
            If arrRule.Contains(TY10) Then
                colGirder = Me.colGirder
            End If
            ' TY4 or TY23 selects colTWall, so only the A1/A2 walls are deducted here.
            If arrRule.Contains(TY4) OrElse arrRule.Contains(TY23) Then
                colWall = Me.colTWall
            End If
            ' TY97 selects both id halves, colYX1 and colYX2, so this path sees openings on either
            ' side of curEle's id.
            If arrRule.Contains(TY97) Then          '洞口内部
                colSubYX = Me.colYX
                colYX1 = Me.colYX1
                colYX2 = Me.colYX2
            End If

            If arrRule.Contains(TY98) Then
                isAllTan = True
                totalSCWTCMKHMJ = DTArea
            End If
        End If

        ' Called with True and Nothing for the top-face arguments. The four outputs come back in
        ' the order totalYXVolume, yxGirderVolume, yxTWallVolume, yxTJWVolume. Despite their
        ' Volume names they hold areas: the lines below divide them by 10^6 and subtract them from
        ' an area.
        GetIntersectBrushNotTangent(yxSolidRVT, colTempliteFace, True, Nothing, isAllTan, dtFaces, colPole, colWall, _
                                    colGirder, colYX1, colYX2, totalYXVolume, yxGirderVolume, yxTWallVolume, yxTJWVolume, _
                                    bItemValues, countItem)

        calcResult.formula = CTDbl(templiteArea / 1000 / 1000) + LXGSMD + CTDbl(totalSCWTCMKHMJ / 1000 / 1000) + YXMinusB + CTDbl(totalYXVolume / 1000 / 1000) + YXMinuszaiG + CTDbl(yxGirderVolume / 1000 / 1000) + YXMinuscong + CTDbl(yxTWallVolume / 1000 / 1000) + YXMinusdong + CTDbl(yxTJWVolume / 1000 / 1000)
        ' Example: 6,000,000 mm² of template faces plus 500,000 mm² of DTArea minus 1,000,000 mm²
        ' of deductions gives 5.5 m².
        calcResult.result = (templiteArea + totalSCWTCMKHMJ - totalYXVolume - yxGirderVolume - yxTWallVolume - yxTJWVolume) / 1000 / 1000

        ' remianFaces keeps each template face that is not also in dtFaces, matched with the Revit
        ' API Face = operator. A Nothing or empty dtFaces keeps every template face.
        Dim remianFaces As New FaceArray
        For Each templiteface As Face In colTempliteFace
            Dim contain As Boolean = False
            If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                For Each sideFC As Face In dtFaces
                    If sideFC = templiteface Then
                        contain = True
                        Exit For
                    End If
                Next
            End If
            If Not contain Then
                remianFaces.Append(templiteface)
            End If
        Next

        ' Only the remaining faces go to the deduction check. The faces in dtFaces are left to
        ' GetSideFaceCheckContent.
        GetDedectionsCheckContent(remianFaces, bItemValues, MemoryProperDataClass.CurType, countItem, calcResult)

        '侧面，不是直接剪切的，要判断要不要弹框
        GetSideFaceCheckContent(isAllTan, dtFaces, calcResult)
    End Sub

    ''' <summary>
    ''' 计算洞口的刷面积
    ''' </summary>
    Private Sub CalcYxBrushArea(ByVal yxSolidRVT As Solid, colBrushFace As Collection, lowestFaces As Collection, sideFace As Collection, dtFaces As Collection, topestFaces As Collection, _
                             brushArea As Double, topestArea As Double, DTArea As Double, ByVal arrRule As ArrayList, ByVal isAddTopFace As Boolean, ByRef calcResult As CalcResult, ByVal countItem As String)

        ' Brush-area quantity: brushArea minus topestArea, plus DTArea under TY98, minus the four
        ' deductions, converted from mm² to m². The rule mapping matches CalcYxArea: TY1 gives
        ' colPole, TY10 colGirder, TY4 or TY23 colTWall, and TY97 both colYX1 and colYX2.
        Dim totalYXVolume As Double = 0
        Dim yxGirderVolume As Double = 0
        Dim yxTWallVolume As Double = 0
        Dim yxTJWVolume As Double = 0
        Dim isAllTan As Boolean = False
        Dim totalSCWTCMKHMJ As Double = 0
        Dim bItemValues As New Collection       '要扣除的构件
        Dim colPole As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colWall As Collection = Nothing
        Dim colSubYX As Collection = Nothing

        Dim colYX1 As Collection = Nothing
        Dim colYX2 As Collection = Nothing

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(TY1) Then          '墙上柱
                colPole = Me.colPole
            End If
            If arrRule.Contains(TY10) Then
                colGirder = Me.colGirder
            End If
            If arrRule.Contains(TY4) OrElse arrRule.Contains(TY23) Then
                colWall = Me.colTWall
            End If
            If arrRule.Contains(TY98) Then
                isAllTan = True
                totalSCWTCMKHMJ = DTArea
            End If
            If arrRule.Contains(TY97) Then          '洞口内部
                colSubYX = Me.colYX
                colYX1 = Me.colYX1
                colYX2 = Me.colYX2
            End If
        End If

        ' isAddTopFace and topestFaces come from the caller. YB1 passes False and subtracts its
        ' top area; YB2 passes True and subtracts 0. yxTWallVolume and yxGirderVolume sit in
        ' swapped positions compared with CalcYxArea. The formula below still keeps each output
        ' slot beside the same label, the second after YXMinuszaiG and the third after
        ' YXMinuscong.
        GetIntersectBrushNotTangent(yxSolidRVT, colBrushFace, isAddTopFace, topestFaces, isAllTan, dtFaces, colPole, colWall, _
                                    colGirder, colYX1, colYX2, totalYXVolume, yxTWallVolume, yxGirderVolume, yxTJWVolume, _
                                    bItemValues, countItem)
        calcResult.formula = CTDbl(brushArea / 1000 / 1000 - topestArea / 1000 / 1000) + LXGSMD + CTDbl(totalSCWTCMKHMJ / 1000 / 1000) + YXMinusB + CTDbl(totalYXVolume / 1000 / 1000) + YXMinuszaiG + CTDbl(yxTWallVolume / 1000 / 1000) + YXMinuscong + CTDbl(yxGirderVolume / 1000 / 1000) + YXMinusdong + CTDbl(yxTJWVolume / 1000 / 1000)
        ' Example: brush 8,000,000 mm² minus top 2,000,000 mm², plus 0, minus 500,000 mm² of
        ' deductions gives 5.5 m².
        calcResult.result = (brushArea - topestArea + totalSCWTCMKHMJ - totalYXVolume - yxTWallVolume - yxGirderVolume - yxTJWVolume) / 1000 / 1000

        ' A brush face is checked only if it is neither a top face nor in dtFaces. Both lookups
        ' use the Face = operator and treat a Nothing or empty collection as no match.
        Dim remianFaces As New FaceArray
        For Each f As Face In colBrushFace
            Dim contain As Boolean = False
            If topestFaces IsNot Nothing AndAlso topestFaces.Count <> 0 Then
                For Each sideFC As Face In topestFaces
                    If sideFC = f Then
                        contain = True
                        Exit For
                    End If
                Next
            End If
            If Not contain Then
                Dim con1 As Boolean = False
                If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                    For Each dtf As Face In dtFaces
                        If dtf = f Then
                            con1 = True
                            Exit For
                        End If
                    Next
                End If
                If Not con1 Then
                    remianFaces.Append(f)
                End If

            End If
        Next

        ' The filtered faces go to the deduction check, while the faces in dtFaces are handled
        ' separately by GetSideFaceCheckContent.
        GetDedectionsCheckContent(remianFaces, bItemValues, MemoryProperDataClass.CurType, countItem, calcResult)

        '侧面，不是直接剪切的，要判断要不要弹框
        GetSideFaceCheckContent(isAllTan, dtFaces, calcResult)

    End Sub

    ''' <summary>
    ''' Check-face quantity for items configured through GetCheckFace: the caller's summed area
    ''' minus four deductions, all in mm² before the 10^6 division. Here TY4 selects colWall, which
    ''' holds every wall class, and TY97 passes the whole colYX as one collection.
    ''' </summary>
    Private Sub CalcYxCheckFaceArea(yxSolidRVT As Solid, colFace As Collection, area As Double, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        Dim totalYXVolume As Double = 0
        Dim yxGirderVolume As Double = 0
        Dim yxTWallVolume As Double = 0
        Dim yxTJWVolume As Double = 0
        Dim totalarea As String = GetArea(colFace)
        Dim bItemValues As New Collection       '要扣除的构件

        Dim colPole As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colWall As Collection = Nothing
        Dim colSubYX As Collection = Nothing
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(TY1) Then          '墙上柱
                colPole = Me.colPole
            End If
            If arrRule.Contains(TY10) Then
                colGirder = Me.colGirder
            End If
            If arrRule.Contains(TY4) Then
                colWall = Me.colWall
            End If
            If arrRule.Contains(TY97) Then          '洞口内部
                colSubYX = Me.colYX
            End If

        End If
        ' Uses the overload that takes a single opening collection. By position against the other
        ' calls, True lands in the isAllTan slot and Nothing in the dtFaces slot, so no side faces
        ' are supplied here.
        GetIntersectBrushNotTangent(yxSolidRVT, colFace, True, Nothing, True, Nothing, colPole, colWall, colGirder, colSubYX, _
                                    totalYXVolume, yxGirderVolume, yxTWallVolume, yxTJWVolume, bItemValues, countItem)
        ' The formula text names the faces with the string from GetArea(colFace) and starts from
        ' the area argument passed in by the caller, as the result does.
        calcResult.formula = "垂直于外墙面的多边形编号" + totalarea + "组成的外墙门窗洞口体积" + CTDbl(area / 1000 / 1000) + YXMinusB + CTDbl(totalYXVolume / 1000 / 1000) + YXMinuszaiG + CTDbl(yxGirderVolume / 1000 / 1000) + YXMinuscong + CTDbl(yxTWallVolume / 1000 / 1000) + YXMinusdong + CTDbl(yxTJWVolume / 1000 / 1000)
        ' Example: an area of 3,000,000 mm² minus 1,000,000 mm² of deductions gives 2 m².
        calcResult.result = (area - totalYXVolume - yxGirderVolume - yxTWallVolume - yxTJWVolume) / 1000 / 1000

        Dim remianFaces As New FaceArray
        For Each templiteface As Face In colFace
            remianFaces.Append(templiteface)
        Next

        ' The whole colFace collection goes to the check, because this item kind excludes no
        ' faces.
        GetDedectionsCheckContent(colFace, bItemValues, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#Region "核心方法"

    '洞口的面积和体积计算 暂时都要接边
    Public Overrides Sub Calc()
        ' Order matters. InitIntersectComponent must precede GetAllYXInterElems because the search
        ' Adds to the field collections. CalcYX3 comes last because every item reads those filled
        ' collections.
        Me.SetPosValue(True)
        Me.InitIntersectComponent()
        Me.GetAllYXInterElems(curEle.Document, curEle)

        Me.CalcYX3()
    End Sub

    ''' <summary>
    ''' 构件赋初值
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        ' Fresh collections are created on every call, so neighbours found for an earlier element
        ' by the same instance are discarded before the new search.
        colQWall = New Collection
        colTWall = New Collection()
        colWall = New Collection()
        colGirder = New Collection()
        colFloor = New Collection
        colYX = New Collection
        colYX1 = New Collection()
        colYX2 = New Collection()
        colPole = New Collection
        colHostElem = New Collection()
        colCL = New Collection
        colKJL = New Collection
        colLL = New Collection
        colKJZ = New Collection
        colQZ = New Collection
        colGZZ = New Collection    '构造柱
    End Sub
    ''' <summary>
    ''' 计算墙洞
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcYX3()
        ' This solid is the geometry source for every volume and area item: the union of the
        ' element's Fine-detail solids, or a single Medium-detail solid when the union comes back
        ' Nothing.
        Dim sectFaceDuKuangSolidRVT As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        If sectFaceDuKuangSolidRVT Is Nothing Then
            sectFaceDuKuangSolidRVT = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
        End If
        Dim sideFaceColl As Collection = Nothing
        Dim totalCLQFACE As Double = 0
        '截本洞口得到的立面面积
        Dim DuKuangClipBySectMiddleLineFace As Collection = Nothing
        'DuKuangClipBySectMiddleLineFace里的面面积之和
        Dim totalLCSCQLMMJ As Double = 0
        Dim girderClipByFaceMiddleLineFace As Collection = Nothing
        'girderClipByFaceMiddleLineFace里的面面积之和
        Dim totalGirderSCLMMJ As Double = 0
        Dim tWallClipByFaceMiddleLineFace As Collection = Nothing
        'tWallClipByFaceMiddleLineFace里的面面积之和
        Dim totalTLMJ As Double = 0
        Dim topestFaceColl As Collection = Nothing
        Dim totalTopestFacesArea As Double = 0
        Dim bottomestFaceColl As Collection = Nothing '洞口最低面集合
        Dim bottomestFaceArea As Double = 0 '最低面面积

        ' sideFaceViewMiddleLine holds the centreline curves that the length item measures.
        ' qZSideFaces is filled by GetMidLine1 or GetMidLine2, and when it is non-empty it selects
        ' GetTempleteBrushLengthAndFace5.
        Dim sideFaceViewMiddleLine As New List(Of Curve)
        Dim qZSideFaces As New List(Of Curve)

        ' Branch order matters. A FamilyInstance or Wall with a LocationCurve takes this branch
        ' and uses that curve as its only centreline, so the next FamilyInstance branch sees only
        ' instances without a curve location. An element type not matched by any branch leaves the
        ' centreline list empty, so its length is 0.
        If (TypeOf curEle Is FamilyInstance OrElse TypeOf curEle Is Wall) AndAlso curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            sideFaceViewMiddleLine.Add(DirectCast(curEle.Location, LocationCurve).Curve)
            ' The face collections and area totals declared above are set only by these
            ' GetTempleteBrushLengthAndFace variants. Every item case below therefore depends on
            ' the branch chosen here.
            GetTempleteBrushLengthAndFace(curEle, sectFaceDuKuangSolidRVT, DuKuangClipBySectMiddleLineFace, girderClipByFaceMiddleLineFace, tWallClipByFaceMiddleLineFace, _
                                          topestFaceColl, bottomestFaceColl, sideFaceColl, totalCLQFACE, totalLCSCQLMMJ, totalGirderSCLMMJ, totalTLMJ)
        ElseIf TypeOf curEle Is FamilyInstance Then
            ' GetMidLine1 returns the centrelines and fills qZSideFaces. Variant 5 is used when it
            ' found side faces, and variant 6 otherwise.
            sideFaceViewMiddleLine = GetMidLine1(curEle, qZSideFaces)
            If qZSideFaces.Count > 0 Then
                GetTempleteBrushLengthAndFace5(curEle, sectFaceDuKuangSolidRVT, qZSideFaces, DuKuangClipBySectMiddleLineFace, girderClipByFaceMiddleLineFace, tWallClipByFaceMiddleLineFace, _
                                               topestFaceColl, bottomestFaceColl, sideFaceColl, totalCLQFACE, totalLCSCQLMMJ, totalGirderSCLMMJ, totalTLMJ)
            Else
                GetTempleteBrushLengthAndFace6(curEle, sectFaceDuKuangSolidRVT, DuKuangClipBySectMiddleLineFace, girderClipByFaceMiddleLineFace, tWallClipByFaceMiddleLineFace, _
                                               topestFaceColl, bottomestFaceColl, sideFaceColl, totalCLQFACE, totalLCSCQLMMJ, totalGirderSCLMMJ, totalTLMJ)
            End If
        ElseIf TypeOf curEle Is WallSweep Then
            ' Wall sweeps take their centrelines from the solid through GetMidLine2 and always use
            ' variant 2, whatever qZSideFaces holds.
            sideFaceViewMiddleLine = GetMidLine2(sectFaceDuKuangSolidRVT, qZSideFaces)
            GetTempleteBrushLengthAndFace2(curEle, sectFaceDuKuangSolidRVT, DuKuangClipBySectMiddleLineFace, girderClipByFaceMiddleLineFace, tWallClipByFaceMiddleLineFace, _
                                           topestFaceColl, bottomestFaceColl, sideFaceColl, totalCLQFACE, totalLCSCQLMMJ, totalGirderSCLMMJ, totalTLMJ)
        ElseIf TypeOf curEle Is Floor Then
            ' Floors first call GetOtherComponentBottomFace and GetOtherComponentTopFace on the
            ' element. They then follow the same centreline and variant 5/6 choice as family
            ' instances without a curve location.
            GetOtherComponentBottomFace(curEle)
            GetOtherComponentTopFace(curEle)

            sideFaceViewMiddleLine = GetMidLine1(curEle, qZSideFaces)
            If qZSideFaces.Count > 0 Then
                GetTempleteBrushLengthAndFace5(curEle, sectFaceDuKuangSolidRVT, qZSideFaces, DuKuangClipBySectMiddleLineFace, girderClipByFaceMiddleLineFace, tWallClipByFaceMiddleLineFace, _
                                               topestFaceColl, bottomestFaceColl, sideFaceColl, totalCLQFACE, totalLCSCQLMMJ, totalGirderSCLMMJ, totalTLMJ)
            Else
                GetTempleteBrushLengthAndFace6(curEle, sectFaceDuKuangSolidRVT, DuKuangClipBySectMiddleLineFace, girderClipByFaceMiddleLineFace, tWallClipByFaceMiddleLineFace, _
                                               topestFaceColl, bottomestFaceColl, sideFaceColl, totalCLQFACE, totalLCSCQLMMJ, totalGirderSCLMMJ, totalTLMJ)
            End If
        ElseIf TypeOf curEle Is HostedSweep Then
            sideFaceViewMiddleLine = GetMidLine2(sectFaceDuKuangSolidRVT, qZSideFaces)
            ' Hosted sweeps use variant 3, the only variant that receives colHostElem, the floors
            ' and footprint roofs found around the opening.
            GetTempleteBrushLengthAndFace3(curEle, sectFaceDuKuangSolidRVT, colHostElem, DuKuangClipBySectMiddleLineFace, girderClipByFaceMiddleLineFace, tWallClipByFaceMiddleLineFace, _
                                           topestFaceColl, bottomestFaceColl, sideFaceColl, totalCLQFACE, totalLCSCQLMMJ, totalGirderSCLMMJ, totalTLMJ)
        End If

        ' Revit areas are in square feet, and 304.8² converts them to mm², so a face of 1 ft² adds
        ' 92,903.04 mm². A Nothing or empty collection leaves the total at 0, and YB1 then
        ' subtracts nothing.
        If topestFaceColl IsNot Nothing AndAlso topestFaceColl.Count <> 0 Then
            For Each f As Face In topestFaceColl
                totalTopestFacesArea += f.Area * 304.8 * 304.8
            Next
        End If

        If bottomestFaceColl IsNot Nothing AndAlso bottomestFaceColl.Count <> 0 Then
            For Each f As Face In bottomestFaceColl
                bottomestFaceArea += f.Area * 304.8 * 304.8
            Next
        End If

        ' These sentinel values hold until GetTQD fills them. They describe the side element and
        ' face, and are reused for the characteristic text and for the YY1 remark.
        Dim sideEleID As Integer = -1
        Dim sideFaceID As Integer = -1
        Dim sideName As String = String.Empty
        Dim sideFaceName As String = ""

        GetTQD(curEle, "", sideEleID, sideFaceID, sideName, sideFaceName)
        ' The flag IsMs gives for sideName is passed with the side ids to AddTQDCharacteristic and
        ' AddTQDRemark.
        Dim isMsSide As Boolean = IsMs(sideName)

        ' These are the item names defined for the current type, and the loop below produces
        ' results for each one. Each name is also used as a collection key, so a name appearing
        ' twice would make Collection.Add throw.
        Dim colItemName As Collection = GetClassnameCount(MemoryProperDataClass.CurType) '工程量名称集合
        Dim colCurRst As New Collection      '定额结果集
        Dim colCurQD As New Collection       '清单结果集

        Dim curType As String = MemoryProperDataClass.CurType
        ' The characteristic text is assembled once from the element, its side information, the
        ' 成本类别 property of its type and its annotation. It is then copied into every item's
        ' results.
        Dim totalCharacteristic As String = ""
        AddCharacteristic(curEle, totalCharacteristic)
        AddTQDCharacteristic(sideEleID, sideFaceID, isMsSide, sideFaceName, totalCharacteristic)
        ' The property is read from the element's type (curEle.GetTypeId) in PubModule.m_doc, not
        ' from the instance.
        Dim sCbtype As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), "成本类别", PubModule.m_doc)
        AddCharacteristic("成本类别", sCbtype, totalCharacteristic)

        AddAnnotation(curEle, totalCharacteristic)

        ' Each item gets two new CalcResult objects, one for quota rules and one for bill-list
        ' rules, carrying the same characteristic and remark.
        For Each itemName As String In colItemName
            Dim colItemCheckInfo As New Collection

            Dim calcResult As New CalcResult
            Dim qdCalcResult As New CalcResult

            calcResult.characteristic = totalCharacteristic
            calcResult.remark = GetRemark(curEle, curValue.cptClass, itemName)
            qdCalcResult.characteristic = totalCharacteristic
            qdCalcResult.remark = GetRemark(curEle, curValue.cptClass, itemName)

            Select Case itemName

                ' Length item. When PubModule.isQDDERule is set and the two-list GetUserDefineRule
                ' returns True, only listDE is computed, and that one calcResult object is added
                ' to both colCurRst and colCurQD. On False, listDE and listQD each fill their own
                ' result.
                Case Y1    '洞口工程量
                    If PubModule.isQDDERule Then
                        Dim listDE As ArrayList = Nothing
                        Dim listQD As ArrayList = Nothing
                        If GetUserDefineRule(curType, itemName, listDE, listQD) Then
                            CalcYxLen(sideFaceViewMiddleLine, listDE, calcResult, itemName)
                            colCurRst.Add(calcResult, itemName)
                            colCurQD.Add(calcResult, itemName)
                        Else
                            CalcYxLen(sideFaceViewMiddleLine, listDE, calcResult, itemName)
                            CalcYxLen(sideFaceViewMiddleLine, listQD, qdCalcResult, itemName)
                            colCurRst.Add(calcResult, itemName)
                            colCurQD.Add(qdCalcResult, itemName)
                        End If
                    Else
                        ' Without isQDDERule only one rule list exists. This block repeats
                        ' CalcYxLen inline with a per-item check collection and adds the result to
                        ' colCurRst alone.
                        Dim interElem As New YXInterElem
                        Dim listRst As ArrayList = GetUserDefineRule(curType, itemName)
                        If listRst IsNot Nothing AndAlso listRst.Count > 0 Then
                            If listRst.Contains(TY1) Then
                                interElem.colInterPole = colPole
                            End If
                            If listRst.Contains(TY10) Then
                                interElem.colInterGirder = colGirder
                            End If
                            If listRst.Contains(TY4) Then
                                interElem.colInterWall = colWall
                            End If
                            If listRst.Contains(TY97) Then
                                interElem.colInterYX = colYX
                            End If
                        End If
                        ' This is the same feet-to-metre sum as in CalcYxLen: 3 ft of curve adds
                        ' 0.9144 m.
                        Dim totalLen As Double = 0
                        For Each lenCurve As Curve In sideFaceViewMiddleLine
                            totalLen += lenCurve.Length * 0.3048
                        Next
                        Dim yxInfo As YXLenInfo = GetInterLen(curEle, sideFaceViewMiddleLine, interElem, colItemCheckInfo)
                        calcResult.formula = YXL + CTDbl(totalLen) + YXMinusB + CTDbl(yxInfo.interPoleLen) + YXMinuscong + CTDbl(yxInfo.interGirderLen) + YXMinuszaiG + CTDbl(yxInfo.interWallLen) + YXMinusdong + CTDbl(yxInfo.interYXLen)
                        calcResult.result = totalLen - yxInfo.interPoleLen - yxInfo.interGirderLen - yxInfo.interWallLen - yxInfo.interYXLen
                        GetDedectionsCheckContent(sideFaceViewMiddleLine, colItemCheckInfo, MemoryProperDataClass.CurType, itemName, calcResult)
                        colCurRst.Add(calcResult, itemName)
                    End If

                ' Volume item. Unlike Y1 it does not consult isQDDERule and always asks for both
                ' rule lists. Only the quota result receives AddTQDRemark, so a separately
                ' computed bill-list result carries just the remark set above.
                Case YY1   '洞口工程量
                    AddTQDRemark(sideEleID, sideFaceID, isMsSide, sideFaceName, calcResult, Nothing)

                    Dim listDE As ArrayList = Nothing
                    Dim listQD As ArrayList = Nothing
                    If GetUserDefineRule(curType, itemName, listDE, listQD) Then
                        CalcYxVol(sectFaceDuKuangSolidRVT, listDE, calcResult, itemName)
                        ' The same result gets a second check entry, tied to curEle with this
                        ' item's colItemCheckInfo, after the one CalcYxVol already added.
                        GetDedectionsCheckContent(curEle, colItemCheckInfo, MemoryProperDataClass.CurType, itemName, calcResult)
                        colCurRst.Add(calcResult, itemName)
                        colCurQD.Add(calcResult, itemName)
                    Else
                        CalcYxVol(sectFaceDuKuangSolidRVT, listDE, calcResult, itemName)
                        CalcYxVol(sectFaceDuKuangSolidRVT, listQD, qdCalcResult, itemName)
                        ' In the split case this extra check goes to qdCalcResult, not to
                        ' calcResult.
                        GetDedectionsCheckContent(curEle, colItemCheckInfo, MemoryProperDataClass.CurType, itemName, qdCalcResult)
                        colCurRst.Add(calcResult, itemName)
                        colCurQD.Add(qdCalcResult, itemName)
                    End If

                ' Same as YY1 except that no side remark is added.
                Case YY2  '洞口工程量
                    Dim listDE As ArrayList = Nothing
                    Dim listQD As ArrayList = Nothing
                    If GetUserDefineRule(curType, itemName, listDE, listQD) Then
                        CalcYxVol(sectFaceDuKuangSolidRVT, listDE, calcResult, itemName)
                        GetDedectionsCheckContent(curEle, colItemCheckInfo, MemoryProperDataClass.CurType, itemName, calcResult)
                        colCurRst.Add(calcResult, itemName)
                        colCurQD.Add(calcResult, itemName)
                    Else
                        CalcYxVol(sectFaceDuKuangSolidRVT, listDE, calcResult, itemName)
                        CalcYxVol(sectFaceDuKuangSolidRVT, listQD, qdCalcResult, itemName)
                        GetDedectionsCheckContent(curEle, colItemCheckInfo, MemoryProperDataClass.CurType, itemName, qdCalcResult)
                        colCurRst.Add(calcResult, itemName)
                        colCurQD.Add(qdCalcResult, itemName)
                    End If

                ' Side-area item. The template faces are DuKuangClipBySectMiddleLineFace, with
                ' total totalLCSCQLMMJ. tWallClipByFaceMiddleLineFace serves as dtFaces, and its
                ' total totalTLMJ serves as DTArea.
                Case Y2  '洞口侧面积
                    If PubModule.isQDDERule Then
                        Dim listDE As ArrayList = Nothing
                        Dim listQD As ArrayList = Nothing
                        If GetUserDefineRule(curType, itemName, listDE, listQD) Then
                            CalcYxArea(sectFaceDuKuangSolidRVT, DuKuangClipBySectMiddleLineFace, bottomestFaceColl, sideFaceColl, tWallClipByFaceMiddleLineFace, totalLCSCQLMMJ, totalTLMJ, listDE, calcResult, itemName)
                            colCurRst.Add(calcResult, itemName)
                            colCurQD.Add(calcResult, itemName)
                        Else
                            CalcYxArea(sectFaceDuKuangSolidRVT, DuKuangClipBySectMiddleLineFace, bottomestFaceColl, sideFaceColl, tWallClipByFaceMiddleLineFace, totalLCSCQLMMJ, totalTLMJ, listDE, calcResult, itemName)
                            CalcYxArea(sectFaceDuKuangSolidRVT, DuKuangClipBySectMiddleLineFace, bottomestFaceColl, sideFaceColl, tWallClipByFaceMiddleLineFace, totalLCSCQLMMJ, totalTLMJ, listQD, qdCalcResult, itemName)
                            colCurRst.Add(calcResult, itemName)
                            colCurQD.Add(qdCalcResult, itemName)
                        End If
                    Else
                        ' Inline side area when isQDDERule is off. Its rule mapping differs from
                        ' CalcYxArea: TY4 alone selects colWall with every wall class, TY23 is not
                        ' read, and TY97 passes the whole colYX through the single-opening
                        ' overload.
                        Dim totalYXVolume As Double = 0
                        Dim yxGirderVolume As Double = 0
                        Dim yxTWallVolume As Double = 0
                        Dim yxTJWVolume As Double = 0
                        Dim isAllTan As Boolean = False
                        Dim totalSCWTCMKHMJ As Double = 0
                        Dim rulePole As Collection = Nothing
                        Dim ruleGirder As Collection = Nothing
                        Dim ruleWall As Collection = Nothing
                        Dim ruleYX As Collection = Nothing
                        Dim listRst As ArrayList = GetUserDefineRule(curType, itemName)
                        If listRst IsNot Nothing AndAlso listRst.Count > 0 Then
                            If listRst.Contains(TY1) Then
                                rulePole = colPole
                            End If
                            If listRst.Contains(TY10) Then
                                ruleGirder = colGirder
                            End If
                            If listRst.Contains(TY4) Then
                                ruleWall = colWall
                            End If
                            If listRst.Contains(TY97) Then
                                ruleYX = colYX
                            End If
                            If listRst.Contains(TY98) Then
                                isAllTan = True
                                totalSCWTCMKHMJ = totalTLMJ
                            End If
                        End If
                        ' The output variables sit in the same order as in CalcYxArea, so the
                        ' formula below pairs them with the same labels.
                        GetIntersectBrushNotTangent(sectFaceDuKuangSolidRVT, DuKuangClipBySectMiddleLineFace, True, Nothing, isAllTan, tWallClipByFaceMiddleLineFace, _
                                                    rulePole, ruleWall, ruleGirder, ruleYX, totalYXVolume, yxGirderVolume, yxTWallVolume, yxTJWVolume, colItemCheckInfo, itemName)
                        calcResult.formula = CTDbl(totalLCSCQLMMJ / 1000 / 1000) + LXGSMD + CTDbl(totalSCWTCMKHMJ / 1000 / 1000) + YXMinusB + CTDbl(totalYXVolume / 1000 / 1000) + YXMinuszaiG + CTDbl(yxGirderVolume / 1000 / 1000) + YXMinuscong + CTDbl(yxTWallVolume / 1000 / 1000) + YXMinusdong + CTDbl(yxTJWVolume / 1000 / 1000)
                        ' Example: 4,000,000 mm² of template faces, with no TY98 and 400,000 mm²
                        ' deducted, gives 3.6 m².
                        calcResult.result = (totalLCSCQLMMJ + totalSCWTCMKHMJ - totalYXVolume - yxGirderVolume - yxTWallVolume - yxTJWVolume) / 1000 / 1000

                        ' Template faces that also appear in the side-face set are excluded from
                        ' the deduction check, as in CalcYxArea.
                        Dim remianFaces As New FaceArray
                        For Each templiteface As Face In DuKuangClipBySectMiddleLineFace
                            Dim contain As Boolean = False
                            If tWallClipByFaceMiddleLineFace IsNot Nothing AndAlso tWallClipByFaceMiddleLineFace.Count <> 0 Then
                                For Each dtFace As Face In tWallClipByFaceMiddleLineFace
                                    If dtFace = templiteface Then
                                        contain = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not contain Then
                                remianFaces.Append(templiteface)
                            End If
                        Next
                        GetDedectionsCheckContent(remianFaces, colItemCheckInfo, MemoryProperDataClass.CurType, itemName, calcResult)
                        GetSideFaceCheckContent(isAllTan, tWallClipByFaceMiddleLineFace, calcResult)
                        colCurRst.Add(calcResult, itemName)
                    End If

                ' Brush-area item with the top faces removed. The brush faces are
                ' girderClipByFaceMiddleLineFace, totalling totalGirderSCLMMJ, and
                ' totalTopestFacesArea is subtracted with the top-face flag set to False.
                Case YB1
                    If PubModule.isQDDERule Then
                        Dim listDE As ArrayList = Nothing
                        Dim listQD As ArrayList = Nothing
                        If GetUserDefineRule(curType, itemName, listDE, listQD) Then
                            CalcYxBrushArea(sectFaceDuKuangSolidRVT, girderClipByFaceMiddleLineFace, bottomestFaceColl, sideFaceColl, tWallClipByFaceMiddleLineFace, _
                                            topestFaceColl, totalGirderSCLMMJ, totalTopestFacesArea, totalTLMJ, listDE, False, calcResult, itemName)
                            colCurRst.Add(calcResult, itemName)
                            colCurQD.Add(calcResult, itemName)
                        Else
                            CalcYxBrushArea(sectFaceDuKuangSolidRVT, girderClipByFaceMiddleLineFace, bottomestFaceColl, sideFaceColl, tWallClipByFaceMiddleLineFace, _
                                            topestFaceColl, totalGirderSCLMMJ, totalTopestFacesArea, totalTLMJ, listDE, False, calcResult, itemName)
                            CalcYxBrushArea(sectFaceDuKuangSolidRVT, girderClipByFaceMiddleLineFace, bottomestFaceColl, sideFaceColl, tWallClipByFaceMiddleLineFace, _
                                            topestFaceColl, totalGirderSCLMMJ, totalTopestFacesArea, totalTLMJ, listQD, False, qdCalcResult, itemName)
                            colCurRst.Add(calcResult, itemName)
                            colCurQD.Add(qdCalcResult, itemName)
                        End If
                    Else
                        ' Inline form of CalcYxBrushArea for the single-list mode. TY4 selects
                        ' colWall and TY97 the whole colYX, as in the inline Y2 block.
                        Dim totalYXVolume As Double = 0
                        Dim yxGirderVolume As Double = 0
                        Dim yxTWallVolume As Double = 0
                        Dim yxTJWVolume As Double = 0
                        Dim isAllTan As Boolean = False
                        Dim totalSCWTCMKHMJ As Double = 0
                        Dim rulePole As Collection = Nothing
                        Dim ruleGirder As Collection = Nothing
                        Dim ruleWall As Collection = Nothing
                        Dim ruleYX As Collection = Nothing
                        Dim listRst As ArrayList = GetUserDefineRule(curType, itemName)
                        If listRst IsNot Nothing AndAlso listRst.Count > 0 Then
                            If listRst.Contains(TY1) Then
                                rulePole = colPole
                            End If
                            If listRst.Contains(TY10) Then
                                ruleGirder = colGirder
                            End If
                            If listRst.Contains(TY4) Then
                                ruleWall = colWall
                            End If
                            If listRst.Contains(TY98) Then
                                isAllTan = True
                                totalSCWTCMKHMJ = totalTLMJ
                            End If
                            If listRst.Contains(TY97) Then
                                ruleYX = colYX
                            End If
                        End If
                        GetIntersectBrushNotTangent(sectFaceDuKuangSolidRVT, girderClipByFaceMiddleLineFace, False, topestFaceColl, isAllTan, tWallClipByFaceMiddleLineFace, _
                                                    rulePole, ruleWall, ruleGirder, ruleYX, totalYXVolume, yxTWallVolume, yxGirderVolume, yxTJWVolume, colItemCheckInfo, itemName)
                        ' Example: 9,000,000 mm² of brush faces minus 1,500,000 mm² of top faces,
                        ' with nothing else, gives 7.5 m².
                        calcResult.formula = CTDbl(totalGirderSCLMMJ / 1000 / 1000 - totalTopestFacesArea / 1000 / 1000) + LXGSMD + CTDbl(totalSCWTCMKHMJ / 1000 / 1000) + YXMinusB + CTDbl(totalYXVolume / 1000 / 1000) + YXMinuszaiG + CTDbl(yxTWallVolume / 1000 / 1000) + YXMinuscong + CTDbl(yxGirderVolume / 1000 / 1000) + YXMinusdong + CTDbl(yxTJWVolume / 1000 / 1000)
                        calcResult.result = (totalGirderSCLMMJ - totalTopestFacesArea + totalSCWTCMKHMJ - totalYXVolume - yxTWallVolume - yxGirderVolume - yxTJWVolume) / 1000 / 1000

                        ' Faces that are top faces or side faces are excluded from the check, the
                        ' same two-step filter CalcYxBrushArea uses.
                        Dim remianFaces As New FaceArray
                        For Each brushFace As Face In girderClipByFaceMiddleLineFace
                            Dim contain As Boolean = False
                            If topestFaceColl IsNot Nothing AndAlso topestFaceColl.Count <> 0 Then
                                For Each topFace As Face In topestFaceColl
                                    If topFace = brushFace Then
                                        contain = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not contain Then
                                Dim con1 As Boolean = False
                                If tWallClipByFaceMiddleLineFace IsNot Nothing AndAlso tWallClipByFaceMiddleLineFace.Count <> 0 Then
                                    For Each dtFace As Face In tWallClipByFaceMiddleLineFace
                                        If dtFace = brushFace Then
                                            con1 = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                If Not con1 Then
                                    remianFaces.Append(brushFace)
                                End If
                            End If
                        Next
                        GetDedectionsCheckContent(remianFaces, colItemCheckInfo, MemoryProperDataClass.CurType, itemName, calcResult)
                        GetSideFaceCheckContent(isAllTan, tWallClipByFaceMiddleLineFace, calcResult)
                        colCurRst.Add(calcResult, itemName)
                    End If

                ' Brush area with the top faces kept: 0 is passed as the top area and True as the
                ' top-face flag.
                Case YB2
                    If PubModule.isQDDERule Then
                        Dim listDE As ArrayList = Nothing
                        Dim listQD As ArrayList = Nothing
                        If GetUserDefineRule(curType, itemName, listDE, listQD) Then
                            CalcYxBrushArea(sectFaceDuKuangSolidRVT, girderClipByFaceMiddleLineFace, bottomestFaceColl, sideFaceColl, tWallClipByFaceMiddleLineFace, _
                                            topestFaceColl, totalGirderSCLMMJ, 0, totalTLMJ, listDE, True, calcResult, itemName)
                            colCurRst.Add(calcResult, itemName)
                            colCurQD.Add(calcResult, itemName)
                        Else
                            CalcYxBrushArea(sectFaceDuKuangSolidRVT, girderClipByFaceMiddleLineFace, bottomestFaceColl, sideFaceColl, tWallClipByFaceMiddleLineFace, _
                                            topestFaceColl, totalGirderSCLMMJ, 0, totalTLMJ, listDE, True, calcResult, itemName)
                            CalcYxBrushArea(sectFaceDuKuangSolidRVT, girderClipByFaceMiddleLineFace, bottomestFaceColl, sideFaceColl, tWallClipByFaceMiddleLineFace, _
                                            topestFaceColl, totalGirderSCLMMJ, 0, totalTLMJ, listQD, True, qdCalcResult, itemName)
                            colCurRst.Add(calcResult, itemName)
                            colCurQD.Add(qdCalcResult, itemName)
                        End If
                    Else
                        Dim totalYXVolume As Double = 0
                        Dim yxGirderVolume As Double = 0
                        Dim yxTWallVolume As Double = 0
                        Dim yxTJWVolume As Double = 0
                        Dim isAllTan As Boolean = False
                        Dim totalSCWTCMKHMJ As Double = 0
                        Dim rulePole As Collection = Nothing
                        Dim ruleGirder As Collection = Nothing
                        Dim ruleWall As Collection = Nothing
                        Dim ruleYX As Collection = Nothing
                        Dim listRst As ArrayList = GetUserDefineRule(curType, itemName)
                        If listRst IsNot Nothing AndAlso listRst.Count > 0 Then
                            If listRst.Contains(TY1) Then
                                rulePole = colPole
                            End If
                            If listRst.Contains(TY10) Then
                                ruleGirder = colGirder
                            End If
                            If listRst.Contains(TY4) Then
                                ruleWall = colWall
                            End If
                            If listRst.Contains(TY98) Then
                                isAllTan = True
                                totalSCWTCMKHMJ = totalTLMJ
                            End If
                            If listRst.Contains(TY97) Then
                                ruleYX = colYX
                            End If
                        End If
                        ' Passes True as the top-face flag together with topestFaceColl, while the
                        ' formula below subtracts no top area.
                        GetIntersectBrushNotTangent(sectFaceDuKuangSolidRVT, girderClipByFaceMiddleLineFace, True, topestFaceColl, isAllTan, tWallClipByFaceMiddleLineFace, _
                                                    rulePole, ruleWall, ruleGirder, ruleYX, totalYXVolume, yxTWallVolume, yxGirderVolume, yxTJWVolume, colItemCheckInfo, itemName)
                        calcResult.formula = CTDbl(totalGirderSCLMMJ / 1000 / 1000) + LXGSMD + CTDbl(totalSCWTCMKHMJ / 1000 / 1000) + YXMinusB + CTDbl(totalYXVolume / 1000 / 1000) + YXMinuszaiG + CTDbl(yxTWallVolume / 1000 / 1000) + YXMinuscong + CTDbl(yxGirderVolume / 1000 / 1000) + YXMinusdong + CTDbl(yxTJWVolume / 1000 / 1000)
                        calcResult.result = (totalGirderSCLMMJ + totalSCWTCMKHMJ - totalYXVolume - yxTWallVolume - yxGirderVolume - yxTJWVolume) / 1000 / 1000

                        Dim remianFaces As New FaceArray
                        ' This filter excludes only side faces, so top faces stay in the set sent
                        ' to the deduction check.
                        For Each brushFace As Face In girderClipByFaceMiddleLineFace
                            Dim contain As Boolean = False
                            If tWallClipByFaceMiddleLineFace IsNot Nothing AndAlso tWallClipByFaceMiddleLineFace.Count <> 0 Then
                                For Each dtFace As Face In tWallClipByFaceMiddleLineFace
                                    If dtFace = brushFace Then
                                        contain = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not contain Then
                                remianFaces.Append(brushFace)
                            End If
                        Next
                        GetDedectionsCheckContent(remianFaces, colItemCheckInfo, MemoryProperDataClass.CurType, itemName, calcResult)
                        GetSideFaceCheckContent(isAllTan, tWallClipByFaceMiddleLineFace, calcResult)
                        colCurRst.Add(calcResult, itemName)
                    End If

                ' Any other item name is looked up as a check-face setting under the key curType &
                ' itemName. When that yields faces, the result is computed and stored, and
                ' Continue For skips the reset below.
                Case Else
                    Dim checkFaceV As CheckFace = GetCheckFaceValue(curType & itemName)
                    If Not checkFaceV Is Nothing Then
                        Dim areaSum As Double = 0
                        ' GetCheckFace returns the matching faces and their total area through
                        ' areaSum, which becomes the starting value in CalcYxCheckFaceArea.
                        Dim colFace As Collection = GetCheckFace(PubModule.m_doc, curEle, checkFaceV, areaSum)
                        If colFace IsNot Nothing AndAlso colFace.Count <> 0 Then
                            Dim listDE As ArrayList = Nothing
                            Dim listQD As ArrayList = Nothing
                            If GetUserDefineRule(curType, itemName, listDE, listQD) Then     '获取用户定义的定额和清单规则,如果没有用户定义则取系统默认
                                CalcYxCheckFaceArea(sectFaceDuKuangSolidRVT, colFace, areaSum, listDE, calcResult, itemName)
                                colCurRst.Add(calcResult, itemName)                               '将计算结果加入结果集中
                                colCurQD.Add(calcResult, itemName)

                            Else
                                CalcYxCheckFaceArea(sectFaceDuKuangSolidRVT, colFace, areaSum, listDE, calcResult, itemName)
                                CalcYxCheckFaceArea(sectFaceDuKuangSolidRVT, colFace, areaSum, listQD, qdCalcResult, itemName)
                                colCurRst.Add(calcResult, itemName)                               '将计算结果加入结果集中
                                colCurQD.Add(qdCalcResult, itemName)

                            End If
                            Continue For
                        End If
                    End If
                    ' Fallback for a name with no check-face setting or no faces. The result is
                    ' zeroed and added to neither collection, so the item has no entry in
                    ' colCurRst or colCurQD.
                    calcResult.formula = ""
                    calcResult.result = 0
            End Select
        Next

        ' Only in this mode do the quota and bill-list collections pass through GetItemResult with
        ' their own modes. They are then combined by GetQDResult and finally passed to
        ' GetEnterpriseResult, in that order.
        If PubModule.isQDDERule Then
            GetItemResult(colCurRst, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colCurQD, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colCurRst, colCurQD)
            GetEnterpriseResult(colCurQD)
        End If
    End Sub

    ''' <summary>
    ''' Runs GetIntersectVolume for openings, poles, girders and walls, in that order, against the
    ''' same solid. All four calls share yxConIntersectYX and col3DCheckId, and AddErrorInfo
    ''' receives the shared yxConIntersectYX afterwards. Each ByRef output is assigned, not
    ''' accumulated.
    ''' </summary>
    Private Function GetYXVolume(ByVal curSolid As Solid, ByVal usColPole As Collection, ByVal usColGirder As Collection, ByVal usColTWall As Collection, ByVal usColYX As Collection,
                                 ByRef usPoleVol As Double, ByRef usGirderVol As Double, ByRef usTWallVol As Double, ByRef usYXVol As Double, ByRef col3DCheckId As Collection, calcItem As String)

        Dim yxSolid As Solid = curSolid
        Dim yxConIntersectYX As Collection = New Collection

        usYXVol = GetIntersectVolume(usColYX, yxSolid, yxConIntersectYX, col3DCheckId, False)
        usPoleVol = GetIntersectVolume(usColPole, yxSolid, yxConIntersectYX, col3DCheckId, False)
        usGirderVol = GetIntersectVolume(usColGirder, yxSolid, yxConIntersectYX, col3DCheckId, False)
        usTWallVol = GetIntersectVolume(usColTWall, yxSolid, yxConIntersectYX, col3DCheckId, False)

        AddErrorInfo(curEle, yxConIntersectYX, calcItem)
    End Function

#End Region

#Region "土建.外部接口"


    ''' <summary>
    ''' Returns the girder side centrelines that the opening's ends still need, dropping any end
    ''' whose line is closed by a crossing girder of matching thickness. The opening graphic
    ''' CurGraphy is matched end by end against the two lines from GetWallSideNotParallelMidLine.
    ''' Crossing girders of a different thickness are reported through endCrossGirder.
    ''' </summary>
    Private Function GetNeedCalcDTLines(girder As Element, colCrossGirder As Collection, ByRef endCrossGirder As Collection) As GraphicsBlock()
        Dim dKToUpGirderCenterLine As GraphicsBlock() = GetWallSideNotParallelMidLine(girder, False)
        Dim yxObj As GraphicsBlock = CurGraphy
        ' Early exit: with fewer than two lines, no crossing girders or no opening graphic, the
        ' side lines are returned unfiltered and endCrossGirder is left as it was.
        If dKToUpGirderCenterLine Is Nothing OrElse dKToUpGirderCenterLine.Count <= 1 OrElse colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 OrElse yxObj Is Nothing Then
            Return dKToUpGirderCenterLine
        End If

        Dim begPoint As PointDouble = New PointDouble()
        Dim endPoint As PointDouble = New PointDouble()
        yxObj.GetBegEndPoint(begPoint, endPoint)
        Dim line1Beg As PointDouble = New PointDouble()
        Dim line1End As PointDouble = New PointDouble()
        dKToUpGirderCenterLine(0).GetBegEndPoint(line1Beg, line1End)
        Dim line2Beg As PointDouble = New PointDouble()
        Dim line2End As PointDouble = New PointDouble()
        dKToUpGirderCenterLine(1).GetBegEndPoint(line2Beg, line2End)

        Dim midLine1 As GraphicsBlock = Nothing
        Dim midLine2 As GraphicsBlock = Nothing
        If ComponentMath.IsOnSect(begPoint, line1Beg, line1End) Then
            midLine1 = dKToUpGirderCenterLine(0)
        ElseIf ComponentMath.IsOnSect(begPoint, line2Beg, line2End) Then
            midLine1 = dKToUpGirderCenterLine(1)
        End If

        If ComponentMath.IsOnSect(endPoint, line1Beg, line1End) Then
            midLine2 = dKToUpGirderCenterLine(0)
        ElseIf ComponentMath.IsOnSect(endPoint, line2Beg, line2End) Then
            midLine2 = dKToUpGirderCenterLine(1)
        End If
        Dim neeArray As GraphicsBlock() = Nothing
        ' If either end lies on neither side line, the function returns Nothing and endCrossGirder
        ' is not reset.
        If midLine1 IsNot Nothing AndAlso midLine2 IsNot Nothing Then

            endCrossGirder = New Collection
            ' These are the girder's absolute bottom and top elevations, used to test each
            ' crossing girder for vertical overlap.
            Dim girderBotElev As Double = 0
            Dim girderTopElev As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girder, girderBotElev, girderTopElev)

            Dim girderThick As Double = 0
            MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girder, girderBotElev, girderThick, PubModule.m_app)
            ' The girder's plan outline; crossing girders whose outline does not overlap it are
            ' skipped.
            Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(girder)

            Dim findLine1 As Boolean = False
            Dim findLine2 As Boolean = False
            For Each crossGirder As Element In colCrossGirder
                Dim crosGirderBotElev As Double = 0
                Dim crosGirderTopElev As Double = 0
                MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, crossGirder, crosGirderBotElev, crosGirderTopElev)
                Dim crossGirderThick As Double = 0
                ' Only crossing girders whose elevation range overlaps the girder's are
                ' considered. crossGirderThick is passed into IsCross before GetGriderHeight sets
                ' it below.
                Dim isCross As Boolean = BaseGraphy.IsCross(girderBotElev, girderTopElev, crosGirderBotElev, crosGirderTopElev, crossGirderThick)
                '是相交关系的才考虑接边
                If isCross Then
                    Dim crossGirderThick1 As Double = 0
                    '获取构件集合里面构建的实体厚度
                    MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, crossGirder, crossGirderThick1, crossGirderThick, PubModule.m_app)
                    Dim crossGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, crossGirder)
                    If crossGirderLine IsNot Nothing Then
                        Dim beg As PointDouble = New PointDouble()
                        Dim en As PointDouble = New PointDouble()
                        crossGirderLine.GetBegEndPoint(beg, en)
                        Dim crossGirderArea As GraphicsBlock = ConstructGirderAreaObj(crossGirder)
                        If Not crossGirderArea Is Nothing Then
                            If OverlayClass.IsOverGraphy(crossGirderArea, girderAreaObj) Then
                                ' The start end is split into three cases on exact thickness:
                                ' equal, girder thicker, girder thinner. Most hits mark findLine1
                                ' when girderThick and crossGirderThick differ by less than
                                ' Precision, and otherwise record the crossing girder in
                                ' endCrossGirder. The thicker case and the final line-over test in
                                ' the equal case only record.
                                If Not findLine1 Then
                                    If girderThick = crossGirderThick1 Then
                                        ' Equal case: a crossing girder that shares an endpoint
                                        ' with the opening's start is a direct hit. Otherwise the
                                        ' outline, visibility and line-overlap tests below decide.
                                        If ComponentMath.IsSamePoint(begPoint, beg) OrElse ComponentMath.IsSamePoint(begPoint, en) Then
                                            If Abs(girderThick - crossGirderThick) < Precision Then
                                                findLine1 = True
                                            Else
                                                endCrossGirder.Add(crossGirder)
                                            End If
                                        Else
                                            If OverlayClass.IsOnObjPath(crossGirderArea, begPoint) Then
                                                If Not OverlayClass.IsLineOverAreaGraphy(yxObj, crossGirderArea) AndAlso (OverlayClass.IsOnObjPath(girderAreaObj, beg) OrElse OverlayClass.IsOnObjPath(girderAreaObj, en)) Then
                                                    ' When the opening does not run over the crossing
                                                    ' girder and one of its ends touches the main girder
                                                    ' outline, IsBigger(girder, crossGirder) decides
                                                    ' whether it counts.
                                                    If IsBigger(girder, crossGirder) Then
                                                        If Abs(girderThick - crossGirderThick) < Precision Then
                                                            findLine1 = True
                                                        Else
                                                            endCrossGirder.Add(crossGirder)
                                                        End If
                                                    End If
                                                Else
                                                    If Not LayerObjectClass.IsVisible(crossGirderArea, beg) AndAlso Not LayerObjectClass.IsVisible(crossGirderArea, en) Then
                                                        If Abs(girderThick - crossGirderThick) < Precision Then
                                                            findLine1 = True
                                                        Else
                                                            endCrossGirder.Add(crossGirder)
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                If LayerObjectClass.IsVisible(crossGirderArea, begPoint) Then
                                                    If Abs(girderThick - crossGirderThick) < Precision Then
                                                        findLine1 = True
                                                    Else
                                                        endCrossGirder.Add(crossGirder)
                                                    End If
                                                Else
                                                    If Not OverlayClass.IsLineOverAreaGraphy(yxObj, crossGirderArea) Then
                                                        If OverlayClass.IsLineOverAreaGraphy(midLine1, crossGirderArea) Then
                                                            endCrossGirder.Add(crossGirder)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    ElseIf girderThick > crossGirderThick1 Then
                                        If Not OverlayClass.IsLineOverAreaGraphy(yxObj, crossGirderArea) Then
                                            If OverlayClass.IsOnObjPath(crossGirderArea, begPoint) Then
                                                endCrossGirder.Add(crossGirder)
                                            End If
                                        End If
                                    Else
                                        If LayerObjectClass.IsVisible(crossGirderArea, begPoint) OrElse OverlayClass.IsOnObjPath(crossGirderArea, begPoint) Then
                                            If Abs(girderThick - crossGirderThick) < Precision Then
                                                findLine1 = True
                                            Else
                                                endCrossGirder.Add(crossGirder)
                                            End If
                                        End If
                                    End If
                                End If

                                ' The end point goes through the same cascade as the start, with
                                ' endPoint, findLine2 and midLine2 in place of begPoint, findLine1
                                ' and midLine1.
                                If Not findLine2 Then
                                    If girderThick = crossGirderThick1 Then
                                        If ComponentMath.IsSamePoint(endPoint, beg) OrElse ComponentMath.IsSamePoint(endPoint, en) Then
                                            If Abs(girderThick - crossGirderThick) < Precision Then
                                                findLine2 = True
                                            Else
                                                endCrossGirder.Add(crossGirder)
                                            End If
                                        Else
                                            If OverlayClass.IsOnObjPath(crossGirderArea, endPoint) Then
                                                If Not OverlayClass.IsLineOverAreaGraphy(yxObj, crossGirderArea) AndAlso (OverlayClass.IsOnObjPath(girderAreaObj, beg) OrElse OverlayClass.IsOnObjPath(girderAreaObj, en)) Then
                                                    If IsBigger(girder, crossGirder) Then
                                                        If Abs(girderThick - crossGirderThick) < Precision Then
                                                            findLine2 = True
                                                        Else
                                                            endCrossGirder.Add(crossGirder)
                                                        End If
                                                    End If
                                                Else
                                                    If Not LayerObjectClass.IsVisible(crossGirderArea, beg) AndAlso Not LayerObjectClass.IsVisible(crossGirderArea, en) Then
                                                        If Abs(girderThick - crossGirderThick) < Precision Then
                                                            findLine2 = True
                                                        Else
                                                            endCrossGirder.Add(crossGirder)
                                                        End If
                                                    End If
                                                End If

                                            Else
                                                If LayerObjectClass.IsVisible(crossGirderArea, endPoint) Then
                                                    If Abs(girderThick - crossGirderThick) < Precision Then
                                                        findLine2 = True
                                                    Else
                                                        endCrossGirder.Add(crossGirder)
                                                    End If
                                                Else
                                                    If Not OverlayClass.IsLineOverAreaGraphy(yxObj, crossGirderArea) Then
                                                        If OverlayClass.IsLineOverAreaGraphy(midLine2, crossGirderArea) Then
                                                            endCrossGirder.Add(crossGirder)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    ElseIf girderThick > crossGirderThick1 Then
                                        If Not OverlayClass.IsLineOverAreaGraphy(yxObj, crossGirderArea) Then
                                            If OverlayClass.IsOnObjPath(crossGirderArea, endPoint) Then
                                                endCrossGirder.Add(crossGirder)
                                            End If
                                        End If
                                    Else
                                        If LayerObjectClass.IsVisible(crossGirderArea, endPoint) OrElse OverlayClass.IsOnObjPath(crossGirderArea, endPoint) Then
                                            If Abs(girderThick - crossGirderThick) < Precision Then
                                                findLine2 = True
                                            Else
                                                endCrossGirder.Add(crossGirder)
                                            End If
                                        End If
                                    End If
                                End If
                                ' Scanning stops once both ends are closed, so girders after this
                                ' one are not added to endCrossGirder.
                                If findLine1 AndAlso findLine2 Then
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Each end left open adds its side line, and ReDim Preserve grows the array by one.
            ' With only the end open the result is {midLine2}; with both open it is {midLine1,
            ' midLine2}; with both closed it is Nothing.
            If Not findLine1 Then
                If neeArray Is Nothing Then
                    neeArray = New GraphicsBlock(0) {}
                Else
                    ReDim Preserve neeArray(neeArray.Length)
                End If
                neeArray(neeArray.Length - 1) = midLine1
            End If

            If Not findLine2 Then
                If neeArray Is Nothing Then
                    neeArray = New GraphicsBlock(0) {}
                Else
                    ReDim Preserve neeArray(neeArray.Length)
                End If
                neeArray(neeArray.Length - 1) = midLine2
            End If
        End If
        Return neeArray
    End Function

    Private Sub GetAllYXInterElems(doc As Document, yx As Element)
        ' Elements found by GetAllIntersectElemInBox around the opening; a Nothing result leaves
        ' every collection empty.
        Dim yxInterElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, yx, False, False, False)
        If yxInterElems IsNot Nothing Then
            For Each ele As Element In yxInterElems
                ' Skips the opening itself by comparing integer ids.
                If ele.Id.IntegerValue <> yx.Id.IntegerValue Then
                    ' Floors and footprint roofs go to colHostElem before, and independently of,
                    ' the class-name switch, so they can land in a second collection as well.
                    If TypeOf ele Is Floor OrElse TypeOf ele Is FootPrintRoof Then
                        colHostElem.Add(ele)
                    End If

                    ' One element can fill two collections: a general one (colWall, colGirder or
                    ' colPole) and a specific one used by the volume rules. Class names not listed
                    ' here are ignored.
                    Dim itemName As String = MemoryProperDataClass.GetComponentClassName(ele, ele.Document, "")
                    Select Case itemName
                        Case A1, A2
                            colTWall.Add(ele)
                            colWall.Add(ele)
                        Case A9, A10, A11
                            colQWall.Add(ele)
                            colWall.Add(ele)
                        Case A48
                            ' Elements of category id -2000123 are kept out of all girder
                            ' collections, and the same test repeats for A44, A61 and A62.
                            If ele.Category IsNot Nothing AndAlso ele.Category.Id.IntegerValue = -2000123 Then
                            Else
                                colGirder.Add(ele)
                            End If
                        Case A44
                            If ele.Category IsNot Nothing AndAlso ele.Category.Id.IntegerValue = -2000123 Then
                            Else
                                colGirder.Add(ele)
                                colKJL.Add(ele)
                            End If

                        Case A61
                            If ele.Category IsNot Nothing AndAlso ele.Category.Id.IntegerValue = -2000123 Then
                            Else
                                colGirder.Add(ele)
                                colCL.Add(ele)
                            End If
                        Case A62
                            If ele.Category IsNot Nothing AndAlso ele.Category.Id.IntegerValue = -2000123 Then
                            Else
                                colGirder.Add(ele)
                                colLL.Add(ele)
                            End If
                        Case A4
                            colFloor.Add(ele)
                        Case A45
                            colPole.Add(ele)
                            colKJZ.Add(ele)
                        Case A47
                            colPole.Add(ele)
                            colQZ.Add(ele)
                        Case A74
                            colPole.Add(ele)
                            colGZZ.Add(ele)    '构造柱
                        Case A5
                            colYX.Add(ele)
                            ' Ids below curEle's go to colYX2 and the rest to colYX1. With a
                            ' curEle id of 150, an opening with id 100 lands in colYX2 and one
                            ' with id 200 in colYX1.
                            If ele.Id < curEle.Id Then
                                colYX2.Add(ele)
                            Else
                                colYX1.Add(ele)
                            End If
                    End Select
                End If
            Next
        End If
    End Sub

#End Region

End Class
