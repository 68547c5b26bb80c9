' Computes quantity results for the current element and writes a readable formula and a numeric
' result into the ByRef CalcResult. Three methods work on areas from a solid and its faces, and
' one works on the length of curves. Each method first turns the rule list arrRule into a
' YDInterElem: it checks which resource strings the list contains and copies the matching
' class-level element collections onto that object. The object then goes to GetYDIntersectModule
' or GetYDSubLen. The per-category deduction figures they return are subtracted from a base
' quantity. That base comes from the class's height, width and lenght fields when isRect holds,
' and otherwise from the passed area or curve lengths. The area methods end by collecting faces
' that are not otherwise accounted for and handing them, with the face collection given to the
' intersection call, to the check-content helpers that extend calcResult.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Structure
Imports BaseControlLib
Imports CptLib
Imports DevExpress.XtraTreeList.Nodes
Imports ElevationLib
Imports Microsoft.VisualBasic.FileIO
Imports RevitLib.CptFaceGeomUtils
Imports RevitLib.FamilyUtils
Imports RevitLib.GeometryUtils
Imports RevitLib.SolidUtils
Imports RevitLib.VectorUtils
Imports RevitLib.XYZUtils
Imports Solid = Autodesk.Revit.DB.Solid

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Area variant based on the template faces; the base is either a rectangular-section formula
    ''' or templateArea, to which the side area is added and the intersection deductions are
    ''' applied.
    ''' </summary>
    Private Sub CalcPolygonFlArea(ByVal yxSolidRVT As Solid, ByVal colTemplateFace As Collection,
                                  ByVal dtFaces As Collection, ByVal templateArea As Double, ByVal dtArea As Double,
                                  ByVal arrRule As ArrayList, ByVal colFl1 As Collection, ByVal colFl2 As Collection,
                                  ByRef calcResult As CalcResult, ByVal countItem As String)
        ' colFace goes to GetYDIntersectModule and later to GetDedectionsCheckContent, so whatever
        ' the first call puts in it reaches the second.
        Dim colFace As New Collection
        Dim yxInterElem As YDInterElem = New YDInterElem '创建交集实体
        ' These keep False and 0 unless the String97 rule is present, so by default the side area
        ' adds nothing to the result and the side-face check content gets False.
        Dim isSideFaceCheck As Boolean = False
        Dim dtSideArea As Double = 0
        Dim yd As YDModuleInfo
        Dim checkArray As FaceArray
        ' With a Nothing or empty arrRule, yxInterElem keeps no collections, but
        ' GetYDIntersectModule is still called and the base area is still reported.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            ' Each local stays Nothing unless its rule is present, so AddTwoCollection receives
            ' Nothing for any category that was not selected.
            Dim colKPolePlany As Collection = Nothing
            Dim colQPolePlany As Collection = Nothing
            Dim colPole As Collection = Nothing
            Dim colGPolePlany As Collection = Nothing
            Dim colQlTemp As Collection = Nothing
            Dim colFL1Temp As Collection = Nothing
            Dim colGLTemp As Collection = Nothing
            Dim colQFGTwo As Collection = Nothing


            If arrRule.Contains(My.Resources.String204) Then
                colKPolePlany = colKPole
            End If

            If arrRule.Contains(My.Resources.String205) Then
                colQPolePlany = colQPole
            End If

            If arrRule.Contains(My.Resources.String250) Then
                colGPolePlany = colGPole
            End If
            ' Poles are merged in two steps: the first two pole selections into colPole, then that
            ' result with the third selection into the intersection's pole list.
            AddTwoCollection(colKPolePlany, colQPolePlany, colPole)
            AddTwoCollection(colPole, colGPolePlany, yxInterElem.colInterPole)

            If arrRule.Contains(My.Resources.String17) Then
                yxInterElem.colInterTWall = colTwall
            End If

            If arrRule.Contains(My.Resources.String69) Then
                yxInterElem.colInterQWall = colQWall
            End If

            If arrRule.Contains(My.Resources.String47) Then
                yxInterElem.colInterGirder = colGirder
            End If

            If arrRule.Contains(My.Resources.String182) Then
                colQlTemp = colQL
            End If

            ' One rule feeds two targets: colFl1 joins the QFG1 chain below, while colFl2 is
            ' placed straight into the QFG2 list.
            If arrRule.Contains(My.Resources.String278) Then
                colFL1Temp = colFl1
                yxInterElem.colInterQFG2 = colFl2 'QFG2轮廓
            End If
            AddTwoCollection(colQlTemp, colFL1Temp, colQFGTwo)

            If arrRule.Contains(My.Resources.String214) Then
                colGLTemp = colGL
            End If
            ' The QFG1 list is built as QL plus FL1, and that result plus GL, mirroring the pole
            ' merge above.
            AddTwoCollection(colQFGTwo, colGLTemp, yxInterElem.colInterQFG1)

            If arrRule.Contains(My.Resources.String213) Then
            End If

            If arrRule.Contains(My.Resources.String61) Then
                yxInterElem.colInterMCD = colMCD
            End If
            If arrRule.Contains(My.Resources.String97) Then    '任选物体 
                ' Setting the flag here also makes the caller's dtArea count toward the result
                ' through dtSideArea below.
                isSideFaceCheck = True
                dtSideArea = dtArea
            End If
        End If

        ' The third argument True and the Nothing in place of a lowest-face collection differ from
        ' the MFLM variant, which passes False and its lowestFaces.
        yd = GetYDIntersectModule(yxSolidRVT, colTemplateFace, True, Nothing, isSideFaceCheck, dtFaces, yxInterElem, colFace, countItem)
        ' The rectangular formula is used only when isRect holds and curEle is a FamilyInstance
        ' placed by a LocationCurve; every other case falls back to templateArea.
        If isRect AndAlso TypeOf curEle Is FamilyInstance AndAlso curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            '长方体
            calcResult.formula = My.Resources.String518 + CTDbl(height / 1000) + My.Resources.String519 + CTDbl(width / 1000) + My.Resources.String72 + CTDbl(lenght / 1000)
            ' height, width and lenght are divided by 1000 both in the formula and in the result,
            ' so a 600 by 300 section 5000 long gives (1200 + 300) * 5000 / 1000000 = 7.5.
            calcResult.result = (height * 2 + width) * lenght / 1000 / 1000
        Else
            ' templateArea is scaled by 1/1000000 the same way, so 8000000 becomes 8.0; the
            ' formula starts with just that number.
            calcResult.formula = CTDbl(templateArea / 1000 / 1000)
            calcResult.result = templateArea / 1000 / 1000
        End If
        ' The formula lists, in order, the side area and then the nine deduction figures, each
        ' separated by its own resource label, so it matches the subtraction on the next line term
        ' by term.
        calcResult.formula += My.Resources.MCDJhcd + CTDbl(dtSideArea / 1000 / 1000) + My.Resources.MCDJQQ + CTDbl(yd.interPoleModule) + My.Resources.MCDJQL + CTDbl(yd.interGirderModule) + My.Resources.MCDJGM + CTDbl(yd.interTWallModule) + My.Resources.MCDJQBM + CTDbl(yd.interQWallModule) + My.Resources.MCDJBM + CTDbl(yd.interBoardModule) + My.Resources.MCDJFGMC + CTDbl(yd.interQFGModule) + My.Resources.MCDJCTC + CTDbl(yd.interCTModule) + My.Resources.MCDJYDC + CTDbl(yd.interYDModule) + My.Resources.MCDJMCDC + CTDbl(yd.interMCDModule)
        ' Only dtSideArea is rescaled here; the deduction figures from YDModuleInfo are subtracted
        ' as they are. For example, 7.5 plus 200000 / 1000000 with no deductions gives 7.7.
        calcResult.result += (dtSideArea / 1000 / 1000 - yd.interPoleModule - yd.interGirderModule - yd.interTWallModule - yd.interQWallModule - yd.interBoardModule - yd.interQFGModule - yd.interCTModule - yd.interYDModule - yd.interMCDModule)

        ' checkArray collects each template face that does not equal any face in dtFaces; with a
        ' Nothing or empty dtFaces, every template face is collected.
        checkArray = New FaceArray
        For Each templateFace As Face In colTemplateFace
            Dim isInResut As Boolean = False
            If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                For Each dtFace As Face In dtFaces
                    If dtFace = templateFace Then
                        isInResut = True
                        Exit For
                    End If
                Next
            End If
            If Not isInResut Then
                checkArray.Append(templateFace)
            End If
        Next
        ' The side-face content is added before the deduction content, and both append to the
        ' calcResult already filled above.
        GetSideFaceCheckContent(isSideFaceCheck, dtFaces, calcResult)
        GetDedectionsCheckContent(checkArray, colFace, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Same flow as CalcPolygonFlArea, but the base is the brush faces and brushArea, and the
    ''' rectangular formula uses the full perimeter.
    ''' </summary>
    Private Sub CalcPolygonFlMFSM(ByVal yxSolidRVT As Solid, ByVal colBrushFace As Collection, ByVal dtFaces As Collection,
                                  ByVal brushArea As Double, ByVal dtArea As Double, ByVal arrRule As ArrayList,
                                  ByVal colFl1 As Collection, ByVal colFl2 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim yxInterElem As YDInterElem = New YDInterElem '创建交集实体
        Dim isSideFaceCheck As Boolean = False
        Dim dtSideArea As Double = 0
        Dim colFace As New Collection
        Dim yd As YDModuleInfo
        Dim checkArray As FaceArray
        ' The rule-to-collection mapping is the same as in CalcPolygonFlArea, including the
        ' two-step pole and QFG1 merges and colFl2 going straight to QFG2.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim colKPolePlany As Collection = Nothing
            Dim colQPolePlany As Collection = Nothing
            Dim colPole As Collection = Nothing
            Dim colGPolePlany As Collection = Nothing
            Dim colQlTemp As Collection = Nothing
            Dim colFL1Temp As Collection = Nothing
            Dim colGLTemp As Collection = Nothing
            Dim colQFGTwo As Collection = Nothing

            If arrRule.Contains(My.Resources.String204) Then
                colKPolePlany = colKPole
            End If

            If arrRule.Contains(My.Resources.String205) Then
                colQPolePlany = colQPole
            End If

            If arrRule.Contains(My.Resources.String250) Then
                colGPolePlany = colGPole
            End If

            AddTwoCollection(colKPolePlany, colQPolePlany, colPole)
            AddTwoCollection(colPole, colGPolePlany, yxInterElem.colInterPole)

            If arrRule.Contains(My.Resources.String17) Then
                yxInterElem.colInterTWall = colTwall
            End If

            If arrRule.Contains(My.Resources.String69) Then
                yxInterElem.colInterQWall = colQWall
            End If

            If arrRule.Contains(My.Resources.String47) Then
                yxInterElem.colInterGirder = colGirder
            End If

            If arrRule.Contains(My.Resources.String182) Then
                colQlTemp = colQL
            End If

            If arrRule.Contains(My.Resources.String278) Then
                colFL1Temp = colFl1
                yxInterElem.colInterQFG2 = colFl2 'QFG2轮廓
            End If
            AddTwoCollection(colQlTemp, colFL1Temp, colQFGTwo)

            If arrRule.Contains(My.Resources.String214) Then
                colGLTemp = colGL
            End If

            AddTwoCollection(colQFGTwo, colGLTemp, yxInterElem.colInterQFG1)

            If arrRule.Contains(My.Resources.String213) Then
            End If

            If arrRule.Contains(My.Resources.String61) Then
                yxInterElem.colInterMCD = colMCD
            End If
            ' As in the other area methods, the String97 rule is the only path by which dtArea
            ' enters the result.
            If arrRule.Contains(My.Resources.String97) Then    '任选物体 
                isSideFaceCheck = True
                dtSideArea = dtArea
            End If
        End If

        ' The brush faces replace the template faces as the face set passed to the intersection
        ' call.
        yd = GetYDIntersectModule(yxSolidRVT, colBrushFace, True, Nothing, isSideFaceCheck, dtFaces, yxInterElem, colFace, countItem)
        ' Unlike CalcPolygonFlArea, only isRect is checked here; curEle's type and location are
        ' not tested.
        If isRect Then
            '长方体
            calcResult.formula = My.Resources.String518 + CTDbl(height / 1000) + My.Resources.String432 + CTDbl(width / 1000) + My.Resources.String520 + CTDbl(lenght / 1000)
            ' For a 600 by 300 section 5000 long: (600 + 300) * 2 * 5000 / 1000000 = 9.0.
            calcResult.result = (height + width) * 2 * lenght / 1000 / 1000
        Else
            calcResult.formula = CTDbl(brushArea / 1000 / 1000)
            calcResult.result = brushArea / 1000 / 1000
        End If
        calcResult.formula += My.Resources.MCDJhcd + CTDbl(dtSideArea / 1000 / 1000) + My.Resources.MCDJQQ + CTDbl(yd.interPoleModule) + My.Resources.MCDJQL + CTDbl(yd.interGirderModule) + My.Resources.MCDJGM + CTDbl(yd.interTWallModule) + My.Resources.MCDJQBM + CTDbl(yd.interQWallModule) + My.Resources.MCDJBM + CTDbl(yd.interBoardModule) + My.Resources.MCDJFGMC + CTDbl(yd.interQFGModule) + My.Resources.MCDJCTC + CTDbl(yd.interCTModule) + My.Resources.MCDJYDC + CTDbl(yd.interYDModule) + My.Resources.MCDJMCDC + CTDbl(yd.interMCDModule)
        calcResult.result += (dtSideArea / 1000 / 1000 - yd.interPoleModule - yd.interGirderModule - yd.interTWallModule - yd.interQWallModule - yd.interBoardModule - yd.interQFGModule - yd.interCTModule - yd.interYDModule - yd.interMCDModule)
        ' Brush faces equal to none of dtFaces go to checkArray for the deduction check content.
        checkArray = New FaceArray
        For Each templateFace As Face In colBrushFace
            Dim isInResut As Boolean = False
            If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                For Each dtFace As Face In dtFaces
                    If dtFace = templateFace Then
                        isInResut = True
                        Exit For
                    End If
                Next
            End If

            If Not isInResut Then
                checkArray.Append(templateFace)
            End If
        Next
        GetSideFaceCheckContent(isSideFaceCheck, dtFaces, calcResult)
        GetDedectionsCheckContent(checkArray, colFace, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Variant that also takes lowest faces; their area is subtracted from brushArea, and they are
    ''' also left out of the checked faces.
    ''' </summary>
    Private Sub CalcPolygonFlMFLM(ByVal yxSolidRVT As Solid, ByVal colBrushFace As Collection, ByVal lowestFaces As Collection,
                                  ByVal dtFaces As Collection, ByVal brushArea As Double, ByVal lowestArea As Double,
                                  ByVal dtArea As Double, ByVal arrRule As ArrayList, ByVal colFl1 As Collection,
                                  ByVal colFl2 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim colFace As New Collection
        Dim yxInterElem As YDInterElem = New YDInterElem '创建交集实体
        Dim isSideFaceCheck As Boolean = False
        Dim dtSideArea As Double = 0
        Dim yd As YDModuleInfo
        Dim checkArray As FaceArray
        ' The rule mapping matches the other two area methods.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim colKPolePlany As Collection = Nothing
            Dim colQPolePlany As Collection = Nothing
            Dim colPole As Collection = Nothing
            Dim colGPolePlany As Collection = Nothing
            Dim colQlTemp As Collection = Nothing
            Dim colFL1Temp As Collection = Nothing
            Dim colGLTemp As Collection = Nothing
            Dim colQFGTwo As Collection = Nothing

            If arrRule.Contains(My.Resources.String204) Then
                colKPolePlany = colKPole
            End If

            If arrRule.Contains(My.Resources.String205) Then
                colQPolePlany = colQPole
            End If

            If arrRule.Contains(My.Resources.String250) Then
                colGPolePlany = colGPole
            End If
            AddTwoCollection(colKPolePlany, colQPolePlany, colPole)
            AddTwoCollection(colPole, colGPolePlany, yxInterElem.colInterPole)

            If arrRule.Contains(My.Resources.String17) Then
                yxInterElem.colInterTWall = colTwall
            End If

            If arrRule.Contains(My.Resources.String69) Then
                yxInterElem.colInterQWall = colQWall
            End If

            If arrRule.Contains(My.Resources.String47) Then
                yxInterElem.colInterGirder = colGirder
            End If

            If arrRule.Contains(My.Resources.String182) Then
                colQlTemp = colQL
            End If

            If arrRule.Contains(My.Resources.String278) Then
                colFL1Temp = colFl1
                yxInterElem.colInterQFG2 = colFl2 'QFG2轮廓
            End If
            AddTwoCollection(colQlTemp, colFL1Temp, colQFGTwo)

            If arrRule.Contains(My.Resources.String214) Then
                colGLTemp = colGL
            End If
            AddTwoCollection(colQFGTwo, colGLTemp, yxInterElem.colInterQFG1)

            If arrRule.Contains(My.Resources.String213) Then
            End If

            If arrRule.Contains(My.Resources.String61) Then
                yxInterElem.colInterMCD = colMCD
            End If
            If arrRule.Contains(My.Resources.String97) Then    '任选物体 
                isSideFaceCheck = True
                dtSideArea = dtArea
            End If
        End If

        ' This is the only call that passes False and the real lowestFaces; the other area methods
        ' pass True and Nothing.
        yd = GetYDIntersectModule(yxSolidRVT, colBrushFace, False, lowestFaces, isSideFaceCheck, dtFaces, yxInterElem, colFace, countItem)
        ' Face.Area is in square feet, Revit's internal unit; multiplying by 0.3048 twice gives
        ' square metres. The sum is added onto the passed lowestArea, which is ByVal, so the
        ' caller's variable is left unchanged.
        If Not lowestFaces Is Nothing AndAlso lowestFaces.Count > 0 Then
            For Each lowestFace As Face In lowestFaces
                lowestArea += lowestFace.Area * 0.3048 * 0.3048
            Next
        End If

        ' The rectangular case ignores lowestArea and the lowest faces altogether.
        If isRect Then
            '长方体
            calcResult.formula = My.Resources.String521 + CTDbl(height / 1000) + My.Resources.String499 + CTDbl(lenght / 1000)
            ' Only the two height sides count: 600 * 2 * 5000 / 1000000 = 6.0.
            calcResult.result = (height * 2) * lenght / 1000 / 1000
        Else
            ' brushArea is scaled by 1/1000000 and lowestArea is subtracted unscaled, so
            ' lowestArea must already be in square metres; 9000000 with 1.5 gives 7.5.
            calcResult.formula = CTDbl(brushArea / 1000 / 1000 - lowestArea)
            calcResult.result = brushArea / 1000 / 1000 - lowestArea
        End If
        calcResult.formula += My.Resources.MCDJhcd + CTDbl(dtSideArea / 1000 / 1000) + My.Resources.MCDJQQ + CTDbl(yd.interPoleModule) + My.Resources.MCDJQL + CTDbl(yd.interGirderModule) + My.Resources.MCDJGM + CTDbl(yd.interTWallModule) + My.Resources.MCDJQBM + CTDbl(yd.interQWallModule) + My.Resources.MCDJBM + CTDbl(yd.interBoardModule) + My.Resources.MCDJFGMC + CTDbl(yd.interQFGModule) + My.Resources.MCDJCTC + CTDbl(yd.interCTModule) + My.Resources.MCDJYDC + CTDbl(yd.interYDModule) + My.Resources.MCDJMCDC + CTDbl(yd.interMCDModule)
        calcResult.result += (dtSideArea / 1000 / 1000 - yd.interPoleModule - yd.interGirderModule - yd.interTWallModule - yd.interQWallModule - yd.interBoardModule - yd.interQFGModule - yd.interCTModule - yd.interYDModule - yd.interMCDModule)
        checkArray = New FaceArray
        For Each templateFace As Face In colBrushFace
            Dim isInResut As Boolean = False
            If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                For Each dtFace As Face In dtFaces
                    If dtFace = templateFace Then
                        isInResut = True
                        Exit For
                    End If
                Next
            End If
            ' A brush face reaches checkArray only when it matches neither dtFaces nor
            ' lowestFaces.
            If Not isInResut Then
                Dim isInLowest As Boolean = False
                If Not lowestFaces Is Nothing AndAlso lowestFaces.Count > 0 Then
                    For Each lowFace As Face In lowestFaces
                        If lowFace = templateFace Then
                            isInLowest = True
                            Exit For
                        End If
                    Next
                End If
                If Not isInLowest Then
                    checkArray.Append(templateFace)
                End If
            End If
        Next
        GetSideFaceCheckContent(isSideFaceCheck, dtFaces, calcResult)
        GetDedectionsCheckContent(checkArray, colFace, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Length variant: it sums the curve lengths and subtracts per-category lengths from
    ''' GetYDSubLen. Its rule mapping differs from the area methods in the board, CT and YD
    ''' categories and in how the side-face flag is set.
    ''' </summary>
    Private Sub CalcQlLen(ByVal listCurve As List(Of Curve),
                          ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim yxInterElem As YDInterElem = New YDInterElem '创建交集实体
        Dim colKPolePlany As Collection = Nothing
        Dim colQPolePlany As Collection = Nothing
        Dim colPole As Collection = Nothing
        Dim colGPolePlany As Collection = Nothing
        Dim colQlTemp As Collection = Nothing
        Dim colFL1Temp As Collection = Nothing
        Dim colGLTemp As Collection = Nothing
        Dim colQFGTwo As Collection = Nothing
        ' Unlike the area methods, the merged QFG1 collection is kept in a local and only
        ' distributed to the intersection lists by ClassifyGirder below.
        Dim colQFG1 As Collection = Nothing
        Dim colFace As New Collection
        Dim isSideFaceCheck As Boolean = False
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(My.Resources.String204) Then
                colKPolePlany = colKPole
            End If
            If arrRule.Contains(My.Resources.String205) Then
                colQPolePlany = colQPole
            End If
            ' These two checks run in order, so if String530 and either String250 or String531 are
            ' all present, isSideFaceCheck ends up True.
            If arrRule.Contains(My.Resources.String530) Then
                colGPolePlany = colGPole
                isSideFaceCheck = False
            End If
            If arrRule.Contains(My.Resources.String250) OrElse arrRule.Contains(My.Resources.String531) Then
                colGPolePlany = colGPole
                isSideFaceCheck = True
            End If
            AddTwoCollection(colKPolePlany, colQPolePlany, colPole)
            AddTwoCollection(colPole, colGPolePlany, yxInterElem.colInterPole)
            If arrRule.Contains(My.Resources.String17) Then
                yxInterElem.colInterTWall = colTwall
            End If
            If arrRule.Contains(My.Resources.String69) Then
                yxInterElem.colInterQWall = colQWall
            End If
            If arrRule.Contains(My.Resources.String47) Then
                yxInterElem.colInterGirder = colGirder
            End If
            ' The board collection is mapped here but not in the area methods.
            If arrRule.Contains(My.Resources.String16) Then
                yxInterElem.colInterBoard = colBoard
            End If
            If arrRule.Contains(My.Resources.String182) Then
                colQlTemp = colQL
            End If
            ' The class-level colFL is used here, since this method receives no FL parameters, and
            ' nothing is put directly into QFG2 at this point.
            If arrRule.Contains(My.Resources.String278) Then
                colFL1Temp = colFL
            End If
            AddTwoCollection(colQlTemp, colFL1Temp, colQFGTwo)
            If arrRule.Contains(My.Resources.String214) Then
                colGLTemp = colGL
            End If
            AddTwoCollection(colQFGTwo, colGLTemp, colQFG1)
            ' The same resource check adds the CT collection here, which is not done in the area
            ' methods.
            If arrRule.Contains(My.Resources.String213) Then
                yxInterElem.colInterCT = colCT
            End If
            If arrRule.Contains(My.Resources.String61) Then
                yxInterElem.colInterMCD = colMCD
            End If
            ' colYD2 is always assigned to the first YD list whenever arrRule has any entries,
            ' whatever the rules contain.
            yxInterElem.colInterYD1 = colYD2
        End If
        ' This call runs even when arrRule is Nothing or empty, in which case colQFG1 is still
        ' Nothing. Its two targets are the intersection's QFG1 and QFG2 lists.
        ClassifyGirder(colQFG1, yxInterElem.colInterQFG1, yxInterElem.colInterQFG2)

        ' Curve.Length is in feet, so multiplying by 0.3048 gives metres; curves of 10 and 5 feet
        ' give 15 * 0.3048 = 4.572.
        Dim curLen As Double = 0
        For Each icurve As Curve In listCurve
            curLen += icurve.Length * 0.3048
        Next
        ' colFace and isSideFaceCheck are passed here along with curEle and the same curves that
        ' were summed above.
        Dim yd As YDLenInfo = GetYDSubLen(curEle, listCurve, yxInterElem, colFace, isSideFaceCheck)
        ' The formula starts with the total length, then lists the eight deduction lengths with
        ' their labels. It has a single wall term where the area methods have two, and no
        ' side-area term.
        calcResult.formula = CTDbl(curLen) + My.Resources.MCDJQQ + CTDbl(yd.interPoleLen) + My.Resources.MCDJQL + CTDbl(yd.interGirderLen) + My.Resources.MCDJQM + CTDbl(yd.interWallLen) + My.Resources.MCDJBM + CTDbl(yd.interBoardLen) + My.Resources.MCDJFGMC + CTDbl(yd.interQFGLen) + My.Resources.MCDJCTC + CTDbl(yd.interCTLen) + My.Resources.MCDJYDC + CTDbl(yd.interYDLen) + My.Resources.MCDJMCDC + CTDbl(yd.interMCDLen)
        ' The result is the plain difference, with no scaling, so the deduction lengths must
        ' already be in metres; 4.572 minus a single 0.3 deduction gives 4.272.
        calcResult.result = curLen - yd.interPoleLen - yd.interGirderLen - yd.interWallLen - yd.interBoardLen - yd.interQFGLen - yd.interCTLen - yd.interYDLen - yd.interMCDLen
        ' The element itself is passed in place of a face array, and no side-face content is added
        ' for lengths.
        GetDedectionsCheckContent(curEle, colFace, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
