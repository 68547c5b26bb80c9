' Quantity calculations for one wall-like element. CalcJBQ builds the wall solid and its side
' faces, gathers hole deductions, finds where girders, floors and columns meet the wall, and then
' works out a volume, an area or a length for each applied item. CalcLG does the same for an
' element measured only by its length and type width. Both procedures add each result to
' CalcResultColl, and also to RuleResultColl when rules are in force; when isQDDERule is set, both
' collections then pass through GetItemResult, GetQDResult and GetEnterpriseResult. CalcJSJPoleLen
' adds up how far CurGraphy overlaps the columns that cross the wall's height range. All three
' read fields of the class such as curEle, m_doc, CurGraphy, ply, isRectWall and the
' colMCD/colGirder/colFloor/colCT collections.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports GraphicsMathLib
Imports ElevationLib
Imports RevitLib
Imports CadLib
Imports ComponentLib
Imports CptLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Computes the volume, area and length items for curEle. The later steps need the geometry
    ''' from the first steps: WallSolid goes to the volume item, ColFace to the area item, and
    ''' MidLine to the length item's check content.
    ''' </summary>
    Private Sub CalcJBQ()
        ' Nothing is computed, and no result is written, when the wall solid cannot be built.
        Dim WallSolid As Solid = GetWallSolid(curEle, ply, isRectWall)
        If WallSolid Is Nothing Then Exit Sub
        Dim ColFace As List(Of Face) = Nothing
        ' The False argument gets the plain side objects; the outline variant fetched with True is
        ' used only for non-rectangular walls.
        Dim collTWallSide As Collection = GetWallSideObj(curEle, False)

        ' twallSolid is built for every wall, and its faces supply ColFace in the rectangular
        ' branch and the T-wall branch.
        Dim twallSolid As Solid = GetTWallModuleSolid(curEle, collTWallSide, isRectWall)
        If Not isRectWall Then
            Dim outlineWallLength As Double = 0.0
            Dim outlineWallWidth As Double = 0.0
            ' GetOutLineWall fills the two outline dimensions ByRef; they size the outline solid
            ' that replaces WallSolid below.
            Call GetOutLineWall(m_doc, curEle, outlineWallLength, outlineWallWidth)
            Dim collTWallSide_Outline As Collection = GetWallSideObj(curEle, True)
            ' For non-rectangular walls, everything later, including the volume item, works from
            ' this outline solid and not from the first solid.
            WallSolid = GetOutLinTWallSolid(curEle, WallSolid, collTWallSide_Outline, outlineWallLength, outlineWallWidth)
        End If

        Dim MidLine As New List(Of Curve)
        Dim List_tmp As New List(Of Curve)
        If isRectWall Then
            ' Revit solids are measured in cubic feet, so the volume is multiplied by 0.3048³ to
            ' give cubic metres. For example, 10 ft³ becomes about 0.283 m³.
            polygonWallVol = If(WallSolid Is Nothing, 0.0, WallSolid.Volume * 0.3048 * 0.3048 * 0.3048)
            Dim wallCurve As Curve = CType(curEle.Location, LocationCurve).Curve
            ColFace = New List(Of Face)
            If TypeOf wallCurve Is Line Then
                ' Horizontal direction at right angles to a straight wall, found as the wall
                ' direction crossed with Z. The faces whose normals run along it are the two long
                ' sides.
                Dim dirOfFace As XYZ = CType(wallCurve, Line).Direction.CrossProduct(XYZ.BasisZ).Normalize
                For Each fIth As Face In twallSolid.Faces
                    If TypeOf fIth Is PlanarFace Then
                        ' A cross-product length near zero means the face normal is parallel or
                        ' anti-parallel to dirOfFace, so both opposite side faces pass and the
                        ' end, top and bottom faces fail. A planar face has one normal everywhere,
                        ' so the UV point used is irrelevant.
                        If fIth.ComputeNormal(New UV(0.5, 0.5)).CrossProduct(dirOfFace).GetLength() < ComponentLib.GeometryMath.Precision2 Then
                            ColFace.Add(fIth)
                        End If
                    End If
                Next
            Else
                ' On a curved wall, the side faces are the only non-planar ones, so keeping
                ' non-planar faces drops the flat ends, top and bottom.
                For Each fIth As Face In twallSolid.Faces
                    If Not TypeOf fIth Is PlanarFace Then
                        ColFace.Add(fIth)
                    End If
                Next
            End If

            ' For a rectangular wall, the midline is just the location curve.
            MidLine.Add(CType(curEle.Location, LocationCurve).Curve)
        ElseIf TypeOf curEle Is Wall Then
            ' A non-rectangular Revit Wall takes its side faces from the shared geometry helper
            ' and keeps its own location curve as the midline.
            ColFace = CalcGeometry3D.GetWallSideFaces1(curEle)
            MidLine.Add(CType(curEle.Location, LocationCurve).Curve)
        Else
            '获得T型墙的MidLine((求和) ,List_tmp（求差）
            MidLine = GetMidLine1(curEle, List_tmp)
            '求T型墙的外叶墙两个面,InsideFace, OutSideFace,
            If List_tmp.Count > 0 Then
                ' GetMidLine1 fills List_tmp with the curves to subtract. When it has any, the
                ' faces are cut using them; otherwise the second face routine runs without them.
                GetTWallMBFaces1(curEle, twallSolid, List_tmp, ColFace, New List(Of Face))
            Else
                GetTWallMBFaces2(curEle, twallSolid, ColFace, New List(Of Face))
            End If
        End If

        '层数保护
        Dim BaoHuLayer As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)

        ' CT is the length of CurGraphy, rounded to an integer by CInt. A zero value ends the
        ' procedure before any item is computed.
        Dim CT As Integer '层高
        Dim colHost As Collection = Nothing

        CT = CInt(CurGraphy.CalcLen())

        If CT = 0 Then Exit Sub

        Dim defaultRule As Collection = Nothing
        Dim defaultDm As Integer = 0
        '如果是自定义规则，则会添加到colhost中，如果不是自定义的规则,默认规则是扣除门洞的构件，则会添加到colhost中
        Dim collCalcRule As Collection = Nothing

        ' colHost and both rule collections are still Nothing here, and defaultDm stays 0, so the
        ' check below passes for any positive CT.
        AddTwoCollection(colHost, defaultRule, collCalcRule)
        '默认规则是不扣除门洞的构件，则把其对应的默认值赋给CT
        If CT >= defaultDm Then

            Dim nLength1() As Integer = Nothing
            Dim nLength2() As Integer = Nothing
            Dim nLength3() As Integer = Nothing
            Dim nLength4() As Integer = Nothing
            Dim nWidth1() As Integer = Nothing
            Dim nWidth2() As Integer = Nothing
            Dim nWidth3() As Integer = Nothing
            Dim nWidth4() As Integer = Nothing
            Dim nHeight1() As Integer = Nothing
            Dim nHeight2() As Integer = Nothing
            Dim nHeight3() As Integer = Nothing
            Dim nHeight4() As Integer = Nothing
            Dim dblValue1() As Double = Nothing
            Dim dblValue2() As Double = Nothing
            Dim dblValue3() As Double = Nothing
            Dim dblValue4() As Double = Nothing
            Dim dblValue5() As Double = Nothing

            Dim intersectTing As Integer = 0
            Dim dblSubValue1 As Double = 0.0
            ' The four formula calls share the same five dblValue arrays and the same
            ' intersectTing counter. Each fills its own length, width and height arrays and its
            ' own sub value.
            Dim strSubFormula1 As String = ReturnSubQFGCtFormula(nLength1, nWidth1, nHeight1, dblValue1, dblValue2, dblValue3, dblValue4, dblValue5, dblSubValue1, intersectTing)
            Dim dblSubValue2 As Double = 0.0
            Dim strSubFormula2 As String = ReturnSubQFGCtFormula(nLength2, nWidth2, nHeight2, dblValue1, dblValue2, dblValue3, dblValue4, dblValue5, dblSubValue2, intersectTing)
            Dim dblSubValue3 As Double = 0.0
            Dim strSubFormula3 As String = ReturnSubQFGCtFormula(nLength3, nWidth3, nHeight3, dblValue1, dblValue2, dblValue3, dblValue4, dblValue5, dblSubValue3, intersectTing)
            Dim dblSubValue4 As Double = 0.0
            Dim strSubFormula4 As String = ReturnSubQFGCtFormula(nLength4, nWidth4, nHeight4, dblValue1, dblValue2, dblValue3, dblValue4, dblValue5, dblSubValue4, intersectTing)

            '门窗洞口相关的扣减长度或者面积值
            Dim strCurveLen As String = ""
            Dim strSurFaceLen As String = ""
            Dim strHoleLen As String = ""

            '楼板柱重叠长度 ,其他，
            Dim strRestullArea As String = ""

            '增加算量标识
            strCurveLen &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35770) & strSubFormula1 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34364)
            ' Each sub-formula is wrapped in its own prefix text and one common suffix text before
            ' it is kept.
            strSurFaceLen &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35784) & strSubFormula2 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34364)
            strHoleLen &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35798) & strSubFormula3 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34364)
            strRestullArea &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35812) & strSubFormula4 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34364)

            Dim strQDHoleArea As String = ""
            Dim strQDFormulaLength As String = ""
            Dim strDoorLength As String = ""
            Dim strDoorArea_IK As String = ""
            Dim strLastDoorArea_IK As String = ""
            Dim strDoorArea As String = ""

            Dim holeWidth() As Double = Nothing
            Dim holeHeight() As Double = Nothing
            Dim holeBottomHeight() As Double = Nothing
            Dim holeArea() As Double = Nothing
            Dim SameDoorLen() As Double = Nothing
            Dim FaceArea() As Double = Nothing
            Dim blnCrossAll() As Double = Nothing
            Dim CrossHoleLen() As Double = Nothing
            '窗洞口与梁板重叠处的周长
            Dim CrossBoardLen() As Double = Nothing

            Dim dblOtherArea As Double = 0.0
            Dim dblGZArea As Double = 0.0
            Dim colHoleInfo As New Collection
            Dim dblDoorArea_I_K As Double
            ' Fills the hole arrays, the overlap arrays, the base overlap area dblDoorArea_I_K,
            ' and the door formula texts strDoorArea and strDoorLength.
            Call CalcDoorWidthHeight(colMCD, curEle, holeWidth, holeHeight, holeBottomHeight, holeArea, SameDoorLen, FaceArea, dblDoorArea_I_K, strDoorArea, blnCrossAll, CrossHoleLen, CrossBoardLen, colHoleInfo, Nothing, Nothing, Nothing, dblOtherArea, dblGZArea, strDoorLength)
            ' The untouched base overlap area is kept so that the second threshold below can start
            ' from the same value as the first.
            Dim dblBaseDoorArea_I_K As Double = dblDoorArea_I_K

            Dim dblDeductArea As Double = 0.0
            Dim dblLastDeductArea As Double = 0.0
            Dim strCondition As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35826)
            ' Reads two deduction thresholds from the condition setting. dblDeductArea feeds the
            ' first result of the area item, and dblLastDeductArea feeds the second.
            GetConditionValue(strCondition, dblDeductArea, dblLastDeductArea)

            If holeWidth IsNot Nothing OrElse blnCrossAll IsNot Nothing Then
                strQDHoleArea = ReturnDoorWindowFormula(holeWidth, holeHeight, blnCrossAll)
                ' Drops the last character of the text that ReturnDoorWindowFormula returns.
                strQDHoleArea = strQDHoleArea.Substring(0, strQDHoleArea.Length - 1)
            Else
                strQDHoleArea = ""
            End If

            If holeBottomHeight IsNot Nothing OrElse CrossHoleLen IsNot Nothing Then
                strQDFormulaLength = ReturnDoorWindowFormula(holeBottomHeight, holeArea, CrossHoleLen)
                strQDFormulaLength = strQDFormulaLength.Substring(0, strQDFormulaLength.Length - 1)
            End If

            ' The door-length text is appended whether or not any hole formula was built.
            strQDFormulaLength += strDoorLength

            '门洞与梁板重叠处的面积
            If SameDoorLen IsNot Nothing OrElse CrossBoardLen IsNot Nothing Then
                If SameDoorLen IsNot Nothing Then
                    For index As Integer = 0 To SameDoorLen.Length - 1
                        ' The threshold is multiplied by 1,000,000 before the comparison. With a
                        ' threshold of 0.3, a product of 250000 is skipped and 350000 is added.
                        ' FaceArea is read at the same index as SameDoorLen, so it must be at
                        ' least as long.
                        If SameDoorLen(index) * FaceArea(index) <= dblDeductArea * 1000 * 1000 Then
                            Continue For
                        Else
                            dblDoorArea_I_K += SameDoorLen(index) * FaceArea(index)
                        End If
                    Next
                End If

                If CrossBoardLen IsNot Nothing Then
                    For index As Integer = 0 To CrossBoardLen.Length - 1
                        ' Board-overlap values are added only when they are strictly above the
                        ' scaled threshold; equal values are left out.
                        If CrossBoardLen(index) > dblDeductArea * 1000 * 1000 Then
                            dblDoorArea_I_K += CrossBoardLen(index)
                        End If
                    Next
                End If

                ' The formula text uses the same scaled threshold as the sums above, so the text
                ' and the total include the same entries.
                strDoorArea_IK = ReturnHoleFormula(SameDoorLen, FaceArea, CrossBoardLen, dblDeductArea * 1000 * 1000)

                If strDoorArea_IK IsNot Nothing AndAlso strDoorArea_IK.Length > 0 Then
                    strDoorArea_IK = strDoorArea_IK.Substring(0, strDoorArea_IK.Length - 1)
                End If
            Else
                strDoorArea_IK = ""
            End If

            ' Starts again from the base value and not from the first total, so the two totals
            ' differ only by the threshold applied.
            Dim dblLastDoorArea_I_K As Double = dblBaseDoorArea_I_K

            '和梁板重叠处的门洞面积的长度乘高度
            If SameDoorLen IsNot Nothing OrElse CrossBoardLen IsNot Nothing Then
                If SameDoorLen IsNot Nothing Then
                    For index As Integer = 0 To SameDoorLen.Length - 1
                        If SameDoorLen(index) * FaceArea(index) <= dblLastDeductArea * 1000 * 1000 Then
                            Continue For
                        Else
                            dblLastDoorArea_I_K += SameDoorLen(index) * FaceArea(index)
                        End If
                    Next
                End If

                If CrossBoardLen IsNot Nothing Then
                    For index As Integer = 0 To CrossBoardLen.Length - 1
                        If CrossBoardLen(index) > dblLastDeductArea * 1000 * 1000 Then
                            dblLastDoorArea_I_K += CrossBoardLen(index)
                        End If
                    Next
                End If

                strLastDoorArea_IK = ReturnHoleFormula(SameDoorLen, FaceArea, CrossBoardLen, dblLastDeductArea * 1000 * 1000)
                If strLastDoorArea_IK IsNot Nothing AndAlso strLastDoorArea_IK.Length > 0 Then
                    strLastDoorArea_IK = strLastDoorArea_IK.Substring(0, strLastDoorArea_IK.Length - 1)
                End If
            Else
                strLastDoorArea_IK = ""
            End If

            '不是用户自定义规则下，门窗与墙相交的点
            Dim temPoint() As PointDouble = Nothing
            Dim pointIndex() As Integer = Nothing
            Dim blnHave As Boolean = False
            ' Intersection points between doors or windows and the wall are collected only when
            ' IsUserDefineRule is False.
            If IsUserDefineRule = False Then
                '求门窗与墙相交的点
                DoorWindowStayWall1(colMCD, temPoint, pointIndex, blnHave)
            End If
            '判断上面是否有梁板柱
            Call WallUpHaveLB1(colGirder, colFloor, CurGraphy, Nothing)

            '普通墙的沿高度墙脚线*****************************************************
            '是否属于不规则墙
            Call IsRegularWall(m_doc, m_app, curEle, 0)

            '求下面属于女儿墙时的下面高度和上面高度
            '求下翻梁的上面高度，下翻板的和柱相遇处的
            '梁
            Dim GirderTopPoint As New Collection
            Dim BoardBottomPoint As New Collection
            '板
            Dim TopPoint As New Collection
            Dim CTBottomPoint As New Collection
            '柱子
            Dim CTTopPoint As New Collection
            ' These six collections start empty and are filled by GetIntersectGirderBoard.
            ' CalcJbqVol receives all of them, while CalcJbqArea and CalcJbqLen use only
            ' CTTopPoint and endColFace.
            Dim endColFace As New Collection
            'colGirderTopOfDownFace, colBoardBottomHeight, colBoardTopHeight, colCTBottomHeght, colCTTopHeight, colCTFace
            Call GetIntersectGirderBoard(colGirder,
                                         colFloor,
                                         colCT,
                                         GirderTopPoint,
                                         BoardBottomPoint,
                                         TopPoint,
                                         CTBottomPoint,
                                         CTTopPoint,
                                         endColFace)

            '端头****************************************
            Dim uptouCollection As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
            ' Results are keyed by item name. Collection.Add throws on a duplicate key, so each
            ' item name may be added only once per collection.
            Dim CalcResultColl As Collection = New Collection
            Dim RuleResultColl As Collection = New Collection
            Dim curClassType As String = ElevationLib.MemoryProperDataClass.CurType
            Dim curItemName As String = String.Empty
            Dim appliedCountColl As Collection = GetAppliedCountItem()

            Dim sCharacteristic As String = ""

            Call AddCharacteristic(curEle, sCharacteristic)

            ' The type's property value, looked up by this key, is recorded as a characteristic
            ' under the same key.
            Dim sCharac1 As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), m_doc)
            Call AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), sCharac1, sCharacteristic)

            '墙厚
            Call AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4548), CTDbl(ply / 1000), sCharacteristic)

            ' The characteristic text is complete before the loop, so every result created in the
            ' loop copies the same final string.
            Call AddAnnotation(curEle, sCharacteristic)
            For Each curItemName In uptouCollection
                '****************1期要求： 计算规则未和构造柱边添加到 构件对应的计算规则中，需要在界面上可以选择，先取消，后期再评添加*******************
                '判断是否为应用的项目，不是应用的项目,默认是不计算
                If appliedCountColl.Contains(curItemName) = False Then
                    ' Items that are not in the applied list produce no result at all.
                    Continue For
                End If

                Dim JBQRemarkColl As Collection = New Collection
                ' Two results are prepared for each item: curCalcResult goes to CalcResultColl,
                ' and curCalcResultZDY goes to RuleResultColl when the two rule property lists are
                ' used separately.
                Dim curCalcResult As New CalcResult With {.characteristic = sCharacteristic, .remark = CStr(GetRemark(curEle, curValue.cptClass, curItemName))}

                Dim curCalcResultZDY As New CalcResult With {.characteristic = sCharacteristic, .remark = CStr(GetRemark(curEle, curValue.cptClass, curItemName))}

                Select Case curItemName
                    ' Volume item. The solid, CT, the protective layer and all six intersection
                    ' collections go to CalcJbqVol.
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35848)
                        If isQDDERule Then

                            Dim qdProperty As ArrayList = Nothing, zdyProperty As ArrayList = Nothing
                            If GetUserDefineRule(curClassType, curItemName, qdProperty, zdyProperty) Then
                                ' When GetUserDefineRule returns True, only qdProperty is used,
                                ' and the same result object is put in both collections.
                                Call CalcJbqVol(WallSolid, CT, BaoHuLayer, qdProperty, GirderTopPoint, BoardBottomPoint, TopPoint, CTBottomPoint, CTTopPoint, endColFace, curCalcResult, curItemName)
                                CalcResultColl.Add(curCalcResult, curItemName)
                                RuleResultColl.Add(curCalcResult, curItemName)
                            Else
                                Call CalcJbqVol(WallSolid, CT, BaoHuLayer, qdProperty, GirderTopPoint, BoardBottomPoint, TopPoint, CTBottomPoint, CTTopPoint, endColFace, curCalcResult, curItemName)
                                ' Otherwise the volume is computed twice, once for each property
                                ' list, into the two separate results.
                                Call CalcJbqVol(WallSolid, CT, BaoHuLayer, zdyProperty, GirderTopPoint, BoardBottomPoint, TopPoint, CTBottomPoint, CTTopPoint, endColFace, curCalcResultZDY, curItemName)
                                CalcResultColl.Add(curCalcResult, curItemName)
                                RuleResultColl.Add(curCalcResultZDY, curItemName)
                            End If
                        Else

                            ' Without rules, only check content is recorded, and only in
                            ' CalcResultColl.
                            Call GetDedectionsCheckContent(curEle, JBQRemarkColl, ElevationLib.MemoryProperDataClass.CurType, curItemName, curCalcResult)
                            CalcResultColl.Add(curCalcResult, curItemName)
                            Continue For
                        End If
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35862)
                        If isQDDERule Then

                            Dim qdProperty As ArrayList = Nothing, zdyProperty As ArrayList = Nothing
                            ' One shared result is used only when GetUserDefineRule returns True
                            ' and both thresholds are equal. Otherwise the two results are
                            ' computed from different overlap totals and formulas.
                            If GetUserDefineRule(curClassType, curItemName, qdProperty, zdyProperty) AndAlso dblDeductArea = dblLastDeductArea Then
                                '洞口面积
                                Call CalcJbqArea(CT, ColFace, qdProperty, CTTopPoint, endColFace, dblDoorArea_I_K, strQDHoleArea, strDoorArea_IK, strQDFormulaLength, strDoorArea, curCalcResult, curItemName)
                                CalcResultColl.Add(curCalcResult, curItemName)
                                RuleResultColl.Add(curCalcResult, curItemName)
                            Else
                                '洞口面积
                                Call CalcJbqArea(CT, ColFace, qdProperty, CTTopPoint, endColFace, dblDoorArea_I_K, strQDHoleArea, strDoorArea_IK, strQDFormulaLength, strDoorArea, curCalcResult, curItemName)
                                ' The second area result uses dblLastDoorArea_I_K and
                                ' strLastDoorArea_IK, both built with dblLastDeductArea.
                                Call CalcJbqArea(CT, ColFace, zdyProperty, CTTopPoint, endColFace, dblLastDoorArea_I_K, strQDHoleArea, strLastDoorArea_IK, strQDFormulaLength, strDoorArea, curCalcResultZDY, curItemName)
                                CalcResultColl.Add(curCalcResult, curItemName)
                                RuleResultColl.Add(curCalcResultZDY, curItemName)
                            End If
                        Else
                            Call GetDedectionsCheckContent(curEle, JBQRemarkColl, ElevationLib.MemoryProperDataClass.CurType, curItemName, curCalcResult)
                            CalcResultColl.Add(curCalcResult, curItemName)
                            Continue For
                        End If

                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35876)
                        If isQDDERule Then

                            Dim qdProperty As ArrayList = Nothing, zdyProperty As ArrayList = Nothing
                            If GetUserDefineRule(curClassType, curItemName, qdProperty, zdyProperty) Then
                                '基本长
                                Call CalcJbqLen(CT, qdProperty, CTTopPoint, endColFace, curCalcResult, curItemName)
                                CalcResultColl.Add(curCalcResult, curItemName)
                                RuleResultColl.Add(curCalcResult, curItemName)
                            Else
                                '基本长
                                Call CalcJbqLen(CT, qdProperty, CTTopPoint, endColFace, curCalcResult, curItemName)
                                Call CalcJbqLen(CT, zdyProperty, CTTopPoint, endColFace, curCalcResultZDY, curItemName)
                                CalcResultColl.Add(curCalcResult, curItemName)
                                RuleResultColl.Add(curCalcResultZDY, curItemName)
                            End If
                        Else

                            ' Unlike the other items, the check content for the length item is
                            ' built from MidLine and not from the element.
                            Call GetDedectionsCheckContent(MidLine, JBQRemarkColl, ElevationLib.MemoryProperDataClass.CurType, curItemName, curCalcResult)
                            CalcResultColl.Add(curCalcResult, curItemName)
                            Continue For
                        End If
                    Case Else
                        ' Any other item name clears the formula and result on curValue and adds
                        ' nothing.
                        curValue.formula = ""
                        curValue.result = 0
                        Continue For
                End Select
            Next

            If PubModule.isQDDERule Then
                '增加到Curstyle与Curref，用于其他外部程序添加的界面取得同类型的项目的计算规则***************************
                GetItemResult(CalcResultColl, BaseGraphy.Mode.ZDYDE)
                ' The same item results are registered twice, in ZDYDE mode for CalcResultColl and
                ' in ZDYQD mode for RuleResultColl. After that, GetQDResult receives both
                ' collections and GetEnterpriseResult receives RuleResultColl.
                GetItemResult(RuleResultColl, BaseGraphy.Mode.ZDYQD)

                GetQDResult(CalcResultColl, RuleResultColl)

                GetEnterpriseResult(RuleResultColl)

                '将计算结果按企业定额的清单项目分类添加（每一个清单项目对应多条定额子目）后到查询２期加上到curStyle，
            End If


        End If

    End Sub

    ''' <summary>
    ''' Adds up the length of CurGraphy that overlaps columns which cross the wall's height range
    ''' and also touch one of its two side lines. For example, overlap pieces of 120 and 80 add 200.
    ''' An empty or missing input returns 0.
    ''' </summary>
    Private Function CalcJSJPoleLen(ByVal colCrossPole As Collection) As Double
        '基本长如果是柱子的话，是中间部分超出部分
        Dim BZZLen As Double = 0.0
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Return 0
        ' Gets the wall's two side lines. Indexes 0 and 1 are both read, so the array must hold at
        ' least two entries.
        Dim arry() As GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
        If arry Is Nothing Then Return 0
        Dim LineGraphy As GraphicsBlock = arry(0), LineGraphy1 As GraphicsBlock = arry(1)

        Dim judge As New Judgement
        For Each item As Element In colCrossPole
            '判断柱子是否为构造柱，如果是就不减去。
            If judge.IsGZZ(m_doc, item) Then Continue For
            Dim poleUpNum As Integer = 0
            Dim poleDownNum As Integer = 0
            Call ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, item, poleUpNum, poleDownNum)
            ' The column's absolute top and bottom heights are compared with the wall's upheight
            ' and downHeight, and columns outside that range are skipped.
            If IsCross(upheight, downHeight, poleUpNum, poleDownNum) = False Then Continue For
            Dim ComLen As Double = 0.0
            Dim graphyDoor() As GraphicsBlock = Nothing
            Dim graphyPole As GraphicsBlock = Nothing

            '计算相交构件的面积
            If ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, item, graphyPole) = False OrElse graphyPole Is Nothing OrElse graphyPole.CalcArea <= 0 Then Continue For

            ' graphyDoor holds the pieces where CurGraphy and the column's area shape overlap;
            ' their lengths make up the sum.
            Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, graphyPole, graphyDoor)
            If graphyDoor Is Nothing OrElse graphyDoor.Length = 0 Then Continue For

            Dim graphySide() As GraphicsBlock = Nothing
            Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, LineGraphy, graphyPole, graphySide)

            Dim graphySide1() As GraphicsBlock = Nothing
            Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, LineGraphy1, graphyPole, graphySide1)
            ' A column counts only if it meets at least one side line; a column inside the wall
            ' outline without touching either side is skipped.
            If graphySide Is Nothing AndAlso graphySide1 Is Nothing Then Continue For
            For Each graphyBL As GraphicsBlock In graphyDoor
                ComLen += graphyBL.CalcLen()
            Next

            ' A zero overlap contributes nothing and is skipped.
            If ComLen = 0 Then Continue For

            BZZLen += ComLen

        Next

        Return BZZLen

    End Function

    ''' <summary>
    ''' Computes the length and area items for curEle from its measured length and its type width,
    ''' with no geometry solids involved.
    ''' </summary>
    Private Sub CalcLG()

        Dim 涵盖扣减后的长度 As Integer = 0

        ' A Railing takes its length from a named parameter; any other element with a location
        ' curve uses the curve length. Otherwise the length stays 0.
        If TypeOf curEle Is Railing Then
            Dim curParam As Parameter = RevitVersionClass.GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8086))
            If curParam IsNot Nothing Then
                涵盖扣减后的长度 = CInt(curParam.AsDouble() * 304.8)
            End If
        ElseIf TypeOf curEle.Location Is LocationCurve Then
            ' Feet are converted to millimetres and rounded to an integer by CInt. For example, a
            ' 10 ft curve gives 3048.
            Dim curCurve As Curve = CType(curEle.Location, LocationCurve).Curve
            涵盖扣减后的长度 = CInt(curCurve.Length * 304.8)
        End If

        Dim uptouCollection As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)

        Dim CalcResultColl As Collection = New Collection
        Dim RuleResultColl As Collection = New Collection
        Dim curClassType As String = ElevationLib.MemoryProperDataClass.CurType
        Dim curItemName As String = String.Empty
        Dim appliedCountColl As Collection = GetAppliedCountItem()

        Dim sCharacteristic As String = ""

        Call AddCharacteristic(curEle, sCharacteristic)

        Dim sCharac1 As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), m_doc)
        Call AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), sCharac1, sCharacteristic)


        ' The width comes from the built-in wall width parameter first, then from a named
        ' parameter whose key is also the label of the characteristic below.
        Dim parWidth As Parameter = m_doc.GetElement(curEle.GetTypeId()).Parameter(BuiltInParameter.WALL_ATTR_WIDTH_PARAM)
        If parWidth Is Nothing Then
            parWidth = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId()), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17302))
        End If

        ' Feet are converted to metres, so 0.656 ft gives about 0.2. A missing parameter gives a
        ' width of 0.
        Dim wallWidth As Double = If(parWidth Is Nothing, 0, parWidth.AsDouble() * 0.3048)

        Call AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17302), CTDbl(wallWidth), sCharacteristic)
        Call AddAnnotation(curEle, sCharacteristic)

        ' Each applied item produces one result per collection, following the same rule branches
        ' as CalcJBQ.
        For Each curItemName In uptouCollection
            '****************1期要求： 计算规则未和构造柱边添加到 构件对应的计算规则中，需要在界面上可以选择，先取消，后期再评添加*******************
            '判断是否为应用的项目，不是应用的项目,默认是不计算
            If appliedCountColl.Contains(curItemName) = False Then
                Continue For
            End If
            Dim LGRemarkColl As Collection = New Collection

            Dim curCalcResult As New CalcResult With {.characteristic = sCharacteristic, .remark = CStr(GetRemark(curEle, curValue.cptClass, curItemName))}
            Dim curCalcResultZDY As New CalcResult With {.characteristic = sCharacteristic, .remark = CStr(GetRemark(curEle, curValue.cptClass, curItemName))}
            Select Case curItemName
                  '------------------------------模板安拆------------------------------------
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35890)
                    If isQDDERule Then
                        Dim qdProperty As ArrayList = Nothing, zdyProperty As ArrayList = Nothing
                        ' When GetUserDefineRule returns True, one length result computed from
                        ' qdProperty goes into both collections.
                        If GetUserDefineRule(curClassType, curItemName, qdProperty, zdyProperty) Then
                            '基本长
                            Call CalcLgLen(涵盖扣减后的长度, qdProperty, curCalcResult, curItemName)
                            CalcResultColl.Add(curCalcResult, curItemName)
                            RuleResultColl.Add(curCalcResult, curItemName)
                            Continue For
                        Else
                            Call CalcLgLen(涵盖扣减后的长度, qdProperty, curCalcResult, curItemName)
                            ' Otherwise the length is computed once with each property list,
                            ' giving two independent results.
                            Call CalcLgLen(涵盖扣减后的长度, zdyProperty, curCalcResultZDY, curItemName)
                            CalcResultColl.Add(curCalcResult, curItemName)
                            RuleResultColl.Add(curCalcResultZDY, curItemName)
                            Continue For
                        End If

                    Else
                        ' Without rules, only the check content is recorded, and only in
                        ' CalcResultColl.
                        Call GetDedectionsCheckContent(curEle, LGRemarkColl, ElevationLib.MemoryProperDataClass.CurType, curItemName, curCalcResult)
                        CalcResultColl.Add(curCalcResult, curItemName)
                        Continue For
                    End If


                ' Area item. The length and wall width are passed on, and CalcLgArea combines them
                ' using the chosen property list.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35902)
                    '洞口面积,电缆沟断面面积，明沟断面面积，踢脚线断面面积等
                    If isQDDERule Then

                        Dim qdProperty As ArrayList = Nothing, zdyProperty As ArrayList = Nothing
                        If GetUserDefineRule(curClassType, curItemName, qdProperty, zdyProperty) Then
                            ' The same single-result-or-two-results choice applies here, depending
                            ' on what GetUserDefineRule returns.
                            Call CalcLgArea(涵盖扣减后的长度, wallWidth, qdProperty, curCalcResult, curItemName)
                            CalcResultColl.Add(curCalcResult, curItemName)
                            RuleResultColl.Add(curCalcResult, curItemName)
                            Continue For
                        Else
                            Call CalcLgArea(涵盖扣减后的长度, wallWidth, qdProperty, curCalcResult, curItemName)
                            Call CalcLgArea(涵盖扣减后的长度, wallWidth, zdyProperty, curCalcResultZDY, curItemName)
                            CalcResultColl.Add(curCalcResult, curItemName)
                            RuleResultColl.Add(curCalcResultZDY, curItemName)
                            Continue For
                        End If
                    Else
                        Call GetDedectionsCheckContent(curEle, LGRemarkColl, ElevationLib.MemoryProperDataClass.CurType, curItemName, curCalcResult)
                        CalcResultColl.Add(curCalcResult, curItemName)
                        Continue For
                    End If


                Case Else
                    ' For unknown items, the new result is cleared and dropped without being added
                    ' to either collection.
                    curCalcResult.formula = ""
                    curCalcResult.result = 0
                    Continue For
            End Select
        Next

        ' After the loop, the same aggregation runs in the same order as in CalcJBQ, but only when
        ' isQDDERule is set.
        If PubModule.isQDDERule Then
            '增加到Curstyle与Curref，用于其他外部程序添加的界面取得同类型的项目的计算规则***************************
            GetItemResult(CalcResultColl, BaseGraphy.Mode.ZDYDE)
            GetItemResult(RuleResultColl, BaseGraphy.Mode.ZDYQD)

            GetQDResult(CalcResultColl, RuleResultColl)

            GetEnterpriseResult(RuleResultColl)

            '将计算结果按企业定额的清单项目分类添加（每一个清单项目对应多条定额子目）后到查询２期加上到curStyle，
        End If

    End Sub

End Class
