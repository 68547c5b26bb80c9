' Works out a girder or wall element's area quantity as a theoretical value plus a check formula,
' using the element's intersecting components. Calc validates the current element, refills the
' component collections, derives lenght, height and width, and then routes to CalcFL, CalcQL,
' CalcGL, CalcCT or CalcYD by class. The two polygon routines map the selected rules onto those
' collections and get the deductions from GetYDIntersectModule. They then write a formula string
' and a numeric result into CalcResult, with check content for faces and deductions. The routines
' share instance state: the collection fields, curEle, isRect, height, width and lenght.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc.PubModuleFunc
Imports CptLib
Imports RevitLib.ClsRevit
Imports CPTCalc.ClsElevationPers
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports Graphics2DLib.Graphics2D

Partial Public Class QFGGirderClass : Inherits BaseGraphy

#Region "门窗,相交建筑"

    ''' <summary>
    ''' Only FamilyInstance elements are tested, through the Boolean that GetGirderWidthHeight
    ''' returns for the element's FamilySymbol with zeroed size arguments. Any other element, such
    ''' as a Wall, counts as regular, and Calc stops when this returns False.
    ''' </summary>
    Private Function IsRegular(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                               ByVal elem As Autodesk.Revit.DB.Element) As Boolean
        Dim _elem As FamilyInstance = TryCast(elem, FamilyInstance)

        If Not _elem Is Nothing Then
            Return GetGirderWidthHeight(doc, app, TryCast(doc.GetElement(elem.GetTypeId), FamilySymbol), 0, 0, 0)
        End If

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Replaces all twenty component collections with new empty ones. Calc calls this on every run
    ''' just before GetAllQFGInterElems, so no entries are left over from an earlier element.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colPole = New Collection
        colKPole = New Collection
        colGPole = New Collection
        colQPole = New Collection
        colWall = New Collection
        colTwall = New Collection
        colAllGirder = New Collection
        colGirder = New Collection
        colQWall = New Collection
        colGL = New Collection
        colQL = New Collection
        colMCD = New Collection
        colCT = New Collection
        colFL = New Collection
        colBoard = New Collection
        colYD = New Collection
        colYD1 = New Collection
        colYD2 = New Collection
        colLB = New Collection
        colRoom = New Collection
    End Sub

    ''' <summary>
    ''' 相同规则输出计算理论值和检查式-多边形逐个切
    ''' </summary>
    Private Sub CalcPolygonArea(ByVal yxSolidRVT As Solid, ByVal colTemplateFace As Collection, ByVal dtFaces As Collection, _
                                ByVal templiteArea As Double, ByVal dtArea As Double, _
                                ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, _
                                ByVal countItem As String)

        ' colFaces is passed to GetYDIntersectModule and then to GetDedectionsCheckContent, so
        ' both calls see the same collection instance.
        Dim colFaces As New Collection
        Dim interElems As New YDInterElem
        Dim IsSideFace As Boolean = False               '是否选择了侧面
        Dim insideArea As Double = 0                    '侧面的面积
        ' These locals are never given New, so a rule that is not selected leaves its slot Nothing
        ' when it reaches AddTwoCollection.
        Dim colInterPole, colInterPole1, colInterPole2, colInterPole3 As Collection
        Dim colInterTWall1, colInterTWall2 As Collection
        Dim colInterQFG1, colInterQFG2, colInterQFG3 As Collection
        Dim colInterQFG4 As Collection

        Dim IsIntersectMCD As Boolean = False      '是否计算梅花墩相交
        ' With no rules, interElems stays empty, IsSideFace stays False and insideArea stays 0, so
        ' the result reduces to the base area minus whatever GetYDIntersectModule reports.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then   '选择了规则

            If arrRule.Contains(规则_框柱) Then                   '1.1
                colInterPole1 = colKPole
            End If
            If arrRule.Contains(规则_构造柱) Then
                colInterPole2 = colQPole
            End If
            If arrRule.Contains(规则_砖柱) Then                   '1.1
                colInterPole3 = colGPole
            End If
            ' The brick-column collection is chosen by any of three rules, so selecting only the
            ' side-face or size-deviation rule still brings in colGPole.
            If arrRule.Contains(规则_砖柱侧面) OrElse arrRule.Contains(规则_砖柱尺寸偏差) Then
                colInterPole3 = colGPole
            End If
            AddTwoCollection(colInterPole1, colInterPole2, colInterPole)
            AddTwoCollection(colInterPole, colInterPole3, interElems.colInterPole)

            If arrRule.Contains(规则_门垛) Then
                colInterTWall1 = colTwall
            End If
            If arrRule.Contains(规则_墙_其它) Then              '1.1
                colInterTWall2 = colQWall
            End If
            AddTwoCollection(colInterTWall1, colInterTWall2, interElems.colInterTWall)

            If arrRule.Contains(规则_过梁) Then
                interElems.colInterGirder = colGirder
            End If

            If arrRule.Contains(规则_圈梁_其它) Then
                colInterQFG1 = colQL
            End If
            If arrRule.Contains(规则_圈地梁) Then
                colInterQFG2 = colFL
            End If
            ' The ring-beam and ground-beam collections are merged first, and the 构造柱马牙槎
            ' collection is then added to that merge to fill colInterQFG1.
            AddTwoCollection(colInterQFG1, colInterQFG2, colInterQFG3)
            If arrRule.Contains(规则_构造柱马牙槎) Then
                colInterQFG4 = colGL
            End If
            AddTwoCollection(colInterQFG3, colInterQFG4, interElems.colInterQFG1)

            If arrRule.Contains(规则_层厚) Then         '1.1 
                interElems.colInterCT = colCT
            End If
            ' Under 规则_防火墙, colMCD is passed to GetYDIntersectModule as an intersecting set. The
            ' separate 规则_梅花墩 flag below controls only the side-area term.
            If arrRule.Contains(规则_防火墙) Then       '1.1 
                interElems.colInterMCD = colMCD
            End If
            '假定选中梅花墩需要减
            If arrRule.Contains(规则_梅花墩) Then       '1.1 
                IsIntersectMCD = True
            End If
            If arrRule.Contains(规则_面层) Then            '1.1
                interElems.colInterBoard = colBoard
            End If
            '有YD, 相交管件应为0
            If arrRule.Contains(规则_预留) Then                '1.1
                IsSideFace = True
                ' dtArea is used only when 规则_预留 is selected, and IsSideFace tells
                ' GetYDIntersectModule to treat dtFaces as selected side faces.
                insideArea = dtArea
            End If
        End If

        Dim ydInfo = GetYDIntersectModule(yxSolidRVT, colTemplateFace, True, Nothing, IsSideFace, dtFaces, interElems, colFaces, countItem)

        Dim mchsdArea As Double = 0 '梅花墩侧面面积
        If IsIntersectMCD Then
            mchsdArea = GetMCDSideArea(yxSolidRVT, colMCD)
        End If

        ' The shortcut applies only to a rectangular FamilyInstance placed on a curve, and it
        ' takes two sides plus the bottom along the length. Example: H=300, b=200, L=4000 mm gives
        ' (600+200)*4000/1e6 = 3.2 m². Anything else uses templiteArea converted from mm² to m².
        If isRect AndAlso TypeOf curEle Is FamilyInstance AndAlso Not curEle.Location Is Nothing AndAlso _
            TypeOf curEle.Location Is LocationCurve Then
            calcResult.formula = "0.2m(H)" & CTDbl(height / 1000) & "0.2m(b)" & CTDbl(width / 1000) & "0.2m(L)" & CTDbl(lenght / 1000)
            calcResult.result = ((height * 2 + width) * lenght) / 1000 / 1000
        Else
            calcResult.formula = CTDbl(templiteArea / 1000 / 1000)
            calcResult.result = templiteArea / 1000 / 1000
        End If

        ' The formula text lists every term, even zero ones, in the order that the result below
        ' applies them.
        calcResult.formula += "-预留面积" & CTDbl(insideArea / 1000 / 1000) & "+相交管件面积" & CTDbl(mchsdArea) & _
            "-" & CTDbl(ydInfo.interPoleModule) & "-" & CTDbl(ydInfo.interGirderModule) & "-" & CTDbl(ydInfo.interTWallModule) & _
            "-" & CTDbl(ydInfo.interQWallModule) & "-" & CTDbl(ydInfo.interBoardModule) & "-" & CTDbl(ydInfo.interQFGModule) & _
            "-" & CTDbl(ydInfo.interCTModule) & "-" & CTDbl(ydInfo.interYDModule) & "-" & CTDbl(ydInfo.interMCDModule)
        ' insideArea is scaled from mm² here, but mchsdArea and the nine ydInfo module values go
        ' in unscaled, so they must already be in result units.
        calcResult.result += insideArea / 1000 / 1000 - ydInfo.interPoleModule - ydInfo.interGirderModule - ydInfo.interTWallModule - _
            ydInfo.interQWallModule - ydInfo.interBoardModule - ydInfo.interQFGModule - _
            ydInfo.interCTModule - ydInfo.interYDModule - ydInfo.interMCDModule + mchsdArea

        ' The faces left after removing the dtFaces entries go to GetDedectionsCheckContent. If
        ' dtFaces is Nothing or empty, every template face is kept.
        Dim choosedFaces As New FaceArray
        For Each templiteFace As Face In colTemplateFace
            Dim IsContain As Boolean = False
            If Not dtFaces Is Nothing AndAlso dtFaces.Count <> 0 Then
                For Each dtFace As Face In dtFaces
                    If dtFace = templiteFace Then
                        IsContain = True
                        Exit For
                    End If
                Next
            End If

            If Not IsContain Then
                choosedFaces.Append(templiteFace)
            End If
        Next

        ' Side-face check text is written first and the deduction check text second, both onto the
        ' same calcResult.
        GetSideFaceCheckContent(IsSideFace, dtFaces, calcResult)
        GetDedectionsCheckContent(choosedFaces, colFaces, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


    ''' <summary>
    ''' 相同规则输出计算理论值和检查式-多边形逐个切-扣去涂刷
    ''' </summary>
    Private Sub CalcPolygonYdBrushArea(ByVal yxSolidRVT As Solid, ByVal colBrushFace As Collection, ByVal dtFaces As Collection, _
                                 ByVal brushArea As Double, ByVal dtArea As Double, _
                                 ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)

        Dim colFaces As New Collection
        Dim interElems As New YDInterElem

        Dim IsSideFace As Boolean = False               '是否选择了侧面
        Dim insideArea As Double = 0                    '侧面的面积

        Dim colInterPole, colInterPole1, colInterPole2, colInterPole3 As Collection
        Dim colInterTWall1, colInterTWall2 As Collection
        Dim colInterQFG1, colInterQFG2, colInterQFG3 As Collection
        Dim colInterQFG4 As Collection

        Dim IsIntersectMCD As Boolean = False      '是否计算梅花墩相交
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then   '选择了规则

            If arrRule.Contains(规则_框柱) Then                   '1.1
                colInterPole1 = colKPole
            End If
            If arrRule.Contains(规则_构造柱) Then
                colInterPole2 = colQPole
            End If
            If arrRule.Contains(规则_砖柱) Then                   '1.1
                colInterPole3 = colGPole
            End If
            If arrRule.Contains(规则_砖柱侧面) OrElse arrRule.Contains(规则_砖柱尺寸偏差) Then
                colInterPole3 = colGPole
            End If
            AddTwoCollection(colInterPole1, colInterPole2, colInterPole)
            AddTwoCollection(colInterPole, colInterPole3, interElems.colInterPole)

            If arrRule.Contains(规则_门垛) Then
                colInterTWall1 = colTwall
            End If
            If arrRule.Contains(规则_墙_其它) Then              '1.1
                colInterTWall2 = colQWall
            End If
            AddTwoCollection(colInterTWall1, colInterTWall2, interElems.colInterTWall)

            If arrRule.Contains(规则_过梁) Then
                interElems.colInterGirder = colGirder
            End If

            If arrRule.Contains(规则_圈梁_其它) Then
                colInterQFG1 = colQL
            End If
            If arrRule.Contains(规则_圈地梁) Then
                colInterQFG2 = colFL
            End If
            AddTwoCollection(colInterQFG1, colInterQFG2, colInterQFG3)
            If arrRule.Contains(规则_构造柱马牙槎) Then
                colInterQFG4 = colGL
            End If
            AddTwoCollection(colInterQFG3, colInterQFG4, interElems.colInterQFG1)

            If arrRule.Contains(规则_层厚) Then         '1.1 
                interElems.colInterCT = colCT
            End If
            If arrRule.Contains(规则_防火墙) Then       '1.1 
                interElems.colInterMCD = colMCD
            End If
            If arrRule.Contains(规则_梅花墩) Then       '1.1 
                IsIntersectMCD = True
            End If

            If arrRule.Contains(规则_面层) Then            '1.1
                interElems.colInterBoard = colBoard
            End If

            ' colYD1 and colYD2 are added without checking a rule, but only when arrRule is
            ' non-empty. Otherwise interElems carries no YD collections.
            interElems.colInterYD1 = colYD1
            interElems.colInterYD2 = colYD2

            If arrRule.Contains(规则_预留) Then                '1.1
                IsSideFace = True
                insideArea = dtArea

            End If
        End If

        Dim ydInfo = GetYDIntersectModule(yxSolidRVT, colBrushFace, True, Nothing, IsSideFace, dtFaces, interElems, colFaces, countItem)
        Dim mchsdArea As Double = 0 '梅花墩侧面面积

        If IsIntersectMCD Then
            '假定选中梅花墩需要减
            mchsdArea = GetMCDSideArea(yxSolidRVT, colMCD)
        End If

        ' Unlike CalcPolygonArea, this shortcut needs only isRect and uses the full perimeter.
        ' Example: H=300, b=200, L=4000 mm gives (300+200)*2*4000/1e6 = 4.0 m².
        If isRect Then
            calcResult.formula = "0.2m(H)" & CTDbl(height / 1000) & "0.2m(b)" & CTDbl(width / 1000) & "0.2m(L)" & CTDbl(lenght / 1000)
            calcResult.result = ((height + width) * 2 * lenght) / 1000 / 1000
        Else
            calcResult.formula = CTDbl(brushArea / 1000 / 1000)
            calcResult.result = brushArea / 1000 / 1000
        End If

        calcResult.formula += "-预留面积" & CTDbl(insideArea / 1000 / 1000) & "+相交管件面积" & CTDbl(mchsdArea) & _
            "-" & CTDbl(ydInfo.interPoleModule) & "-" & CTDbl(ydInfo.interGirderModule) & "-" & CTDbl(ydInfo.interTWallModule) & _
            "-" & CTDbl(ydInfo.interQWallModule) & "-" & CTDbl(ydInfo.interBoardModule) & "-" & CTDbl(ydInfo.interQFGModule) & _
            "-" & CTDbl(ydInfo.interCTModule) & "-" & CTDbl(ydInfo.interYDModule) & "-" & CTDbl(ydInfo.interMCDModule)
        calcResult.result += insideArea / 1000 / 1000 - ydInfo.interPoleModule - ydInfo.interGirderModule - ydInfo.interTWallModule - _
            ydInfo.interQWallModule - ydInfo.interBoardModule - ydInfo.interQFGModule - _
            ydInfo.interCTModule - ydInfo.interYDModule - ydInfo.interMCDModule + mchsdArea

        Dim choosedFaces As New FaceArray
        For Each brushFace As Face In colBrushFace
            Dim IsContain As Boolean = False
            If Not dtFaces Is Nothing AndAlso dtFaces.Count <> 0 Then
                For Each dtFace As Face In dtFaces
                    If dtFace = brushFace Then
                        IsContain = True
                        Exit For
                    End If
                Next
            End If

            If Not IsContain Then
                choosedFaces.Append(brushFace)
            End If
        Next

        ' The check content is built in the same order as in CalcPolygonArea, from the brush faces
        ' not listed in dtFaces.
        GetSideFaceCheckContent(IsSideFace, dtFaces, calcResult)
        GetDedectionsCheckContent(choosedFaces, colFaces, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


    ''' <summary>
    ''' 计算主体入口
    ''' </summary>
    Public Overrides Sub Calc()

        ' Each early exit leaves the element uncomputed. The checks run in order: classification
        ' error, then walls that IsFL rejects, then elements that IsRegular reports as irregular.
        If ClassifyError(curEle, curValue.cptClass) Then Exit Sub

        SetPosValue(False)
        ' downHeight and upHeight are filled before any class routine runs, so the routines can
        ' use them.
        GetQFAbsoluteUDHeight(m_doc, m_app, curEle, downHeight, upHeight)

        ' The collections are reset before GetAllQFGInterElems runs, so that call works on fresh
        ' collections for curEle.
        InitIntersectComponent()
        GetAllQFGInterElems(curEle.Document, curEle)

        If TypeOf curEle Is Wall AndAlso Not (New Judgement).IsFL(m_doc, curEle) Then Exit Sub   '注意 不剪围堰
        If Not IsRegular(m_doc, m_app, curEle) Then Exit Sub    '异形

        ' Walls get height from GetWallHeight and width from the type's ply. Other elements get
        ' both from GetGriderHeight, and these fields feed the isRect shortcuts above.
        lenght = CurGraphy.CalcLen
        If TypeOf curEle Is Wall Then
            height = GetWallHeight(m_doc, curEle)                                            '注意
            width = GetWallPlyByType(m_doc, curEle)
        Else
            GetGriderHeight(m_doc, curEle, height, width, m_app)
        End If

        ' Elements without a LocationCurve, including those with no Location, are flagged through
        ' IsNotLineCpt for the class routines.
        If Not curEle.Location Is Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            IsNotLineCpt = False
        Else
            IsNotLineCpt = True
        End If

        Try
            ' A cptClass outside these five cases does nothing further after the shared
            ' preparation.
            Select Case curValue.cptClass
                Case ClassFL
                    CalcFL()
                Case ClassQL
                    CalcQL()
                Case ClassGL
                    CalcGL()
                Case ClassCT            '层厚
                    CalcCT()
                Case ClassYD            '预留
                    CalcYD()
            End Select
        Catch ex As Exception
            ' An exception is shown to the user only in single-component mode. In batch runs it is
            ' dropped, and the element keeps whatever the routine had set before failing.
            If IsSingleComponentCalc Then
                Call New Prompt().ShowExceptionMessage(curEle, ex.ToString())
            End If
        End Try

    End Sub


    ''' <summary>
    ''' 按排序后的准则进行计数
    ''' </summary>
    Public Sub OrderGLCountItem(ByRef colItem As Collection)

        ' Nothing or an empty collection is left as it is.
        If colItem Is Nothing OrElse colItem.Count = 0 Then Exit Sub
        Dim arrMatch As New ArrayList

        ' Each 预留侧面面积 entry is inserted at index 0, so these entries come first in reverse order
        ' while the others keep their order. Example: A, 预留侧面面积1, B, 预留侧面面积2 becomes 预留侧面面积2,
        ' 预留侧面面积1, A, B.
        For Each countInfo As String In colItem
            If countInfo.Contains("预留侧面面积") Then
                arrMatch.Insert(0, countInfo)
            Else
                arrMatch.Add(countInfo)
            End If
        Next

        If arrMatch.Count <= 0 Then Exit Sub

        ' The caller's variable is given a new Collection through ByRef, and the items are added
        ' back without keys.
        colItem = New Collection
        For Each countInfo As String In arrMatch
            colItem.Add(countInfo)
        Next
    End Sub

End Class
