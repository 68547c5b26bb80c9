' Computes the quantity results for one beam element. It first builds the element's location
' graphy and length, then sends any element that is not a straight rectangular family instance to
' CalcPolygonFL. For the elements it keeps, it gathers the solid, the end and side faces, and the
' top, surface and template face groups. It then builds one characteristic string and loops over
' the names GetClassnameCount returns for the current type. Each name fills one CalcResult into a
' deduction collection and, in rule mode, a second collection. The shared fields width, height,
' lenght, curEle and CurGraphy feed every per-item calculator; when isQDDERule is set, the two
' collections go in turn to GetItemResult, GetQDResult and GetEnterpriseResult.
#Region " Imports "

Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports System.Windows
Imports System.Math

Imports CADLib
Imports CptLib
Imports RevitLib

#End Region

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

#Region " 成员变量 - 基本属性"

#End Region

#Region " CalcFL  - 计算FL "

    '''------------------------------------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 计算FL - 立方体，对于不符合的面域轮廓异形构件，单独调用CalcPolygonFL函数，以完善各类构件算法
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub CalcFL()

        ' The graphy is rebuilt from colFL before its length is read, so lenght always matches the
        ' current control segments used by every later calculator.
        CurGraphy = GirderBase.ConstructQFGGirderLocationGraphy(curEle, CurGraphy, colFL, Nothing)
        lenght = CurGraphy.CalcLen

        '构建控制面积对象
        ConstructGirderAreaObj(curEle, CurGraphy, True)

        Dim bIsUnSymmetryRightTrapezoid As Boolean = False
        ' IsRectGirder also reports through its ByRef flag whether the section is an asymmetric
        ' right trapezoid. That flag counts as non-rectangular in the check below even when isRect
        ' is True.
        isRect = RevitLib.UnregularGirder.IsRectGirder(PubModule.m_doc, curEle, False, bIsUnSymmetryRightTrapezoid, Nothing, Nothing)
        Dim bIsPolygonGirder As Boolean = isCalcPolygon(curEle, colGirder)

        ' Any one of these conditions routes the element to CalcPolygonFL and ends this method.
        ' The face-based code below therefore runs only for rectangular, symmetric, non-polygon,
        ' straight family instances.
        If Not TypeOf curEle Is FamilyInstance OrElse isRect = False OrElse bIsUnSymmetryRightTrapezoid OrElse bIsPolygonGirder OrElse IsNotLineCpt Then
            CalcPolygonFL()
            Return
        End If

        '初始化
        Dim lowestFace As Autodesk.Revit.DB.Face = Nothing
        Dim topfaceArray As Collection = Nothing
        Dim surFaceArray_MFSM As Collection = Nothing
        Dim templeteTopFaceArray As Collection = Nothing
        Dim lengthFaceArray As Collection = Nothing
        Dim sideFace_MF_MM As Collection = Nothing

        '获取构件几何体
        Dim girderSolid As Autodesk.Revit.DB.Solid
        ' The Fine-detail solids are unioned into one solid. When the union gives Nothing, a
        ' single Medium-detail solid is taken instead, so the face search below still gets
        ' geometry.
        girderSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, Autodesk.Revit.DB.ViewDetailLevel.Fine))
        If girderSolid Is Nothing Then
            girderSolid = CalcGeometry3D.GetSolid(curEle, Autodesk.Revit.DB.ViewDetailLevel.Medium)
        End If

        Dim colEndFace As Collection = Nothing
        Dim colSideFace As Collection = Nothing
        '获取梁两断面、两侧面
        ClassifyGirder(colFL, colEndFace, colSideFace)

        ' One call fills the top, surface, template-top, length and side face collections plus
        ' lowestFace, all ByRef. The loop below filters and measures these face groups, so they
        ' must be filled before it runs.
        GetTempleteBrushLengthAndFace(curEle, girderSolid, _
                                      topfaceArray, surFaceArray_MFSM, _
                                      templeteTopFaceArray, lengthFaceArray, sideFace_MF_MM, _
                                      lowestFace, 0, 0, 0, 0, _
                                      False)

        '长度位置线集合
        Dim curves As New List(Of Autodesk.Revit.DB.Curve)
        ' The element's location curve is the only curve handed to CalcFlLen for the length items.
        curves.Add(CType(curEle.Location, Autodesk.Revit.DB.LocationCurve).Curve)

        ' Both stay zero, so the expression below divides zero by lenght.
        Dim colLen As Double = 0
        Dim jrzcNum As Integer = 0

        Dim colBeginSeg As Collection = Nothing
        Dim colEndSeg As Collection = Nothing
        Dim colLeftSeg As Collection = Nothing

        ' The begin, end and left segment collections are filled only when no user-defined rule is
        ' active; otherwise they stay Nothing.
        If PubModule.IsUserDefineRule = False Then
            ClassifyGirder(colFL, colBeginSeg, colEndSeg, colLeftSeg)
        End If

        '增加baseJiedianLen避免配置读取量过大
        Dim baseJiedianLen() As Double = Nothing
        Dim baseJiedianNum() As Double = Nothing
        ' FilterFormula fills both arrays ByRef, so the configuration is read once here rather
        ' than inside each item.
        FilterFormula(baseJiedianLen, baseJiedianNum)

        Dim UrbSpaceLen As Double = 0
        Dim spaceLength As Double = colLen / (lenght - UrbSpaceLen - jrzcNum)

        ' Whatever was computed above, CalcFlMFSM receives a spaceLength of zero.
        spaceLength = 0

        Dim colMod As New Collection
        Dim colCJ As New Collection

        ' The wall check is made once and passed to both surface-area calculators.
        Dim bHaveWall As Boolean = IsHaveWall(curEle)

        Dim tqdMaterialIdx As Integer = -1
        Dim tqdRebarIdx As Integer = -1
        Dim tqdType As String = String.Empty
        Dim tqdEnvir As String = ""
        ' The indexes start at -1 and the strings start empty, so these values remain whenever
        ' GetTQD does not set them. All four values feed both the characteristic string and the
        ' remarks added later.
        GetTQD(curEle, Root.GetUnionTypeName2(13868), tqdMaterialIdx, tqdRebarIdx, tqdType, tqdEnvir)
        Dim bIsMs As Boolean = IsMs(tqdType)

        '搜索清单定额表相关信息保存到hshclearType
        Dim hshclearType As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim hshclearTypeDe As New Collection
        Dim hshclearTypeZd As New Collection

        Dim strClass As String = ElevationLib.MemoryProperDataClass.CurType
        Dim curPosition As String = String.Empty

        Dim tmpCurPosition As String = ""

        ' tmpCurPosition is built up ByRef through these calls. It has to be complete before the
        ' loop, because each CalcResult copies it into its characteristic when created.
        AddCharacteristic(curEle, tmpCurPosition) '添加构件的特征值

        '添加梯形定额的特征值
        AddTQDCharacteristic(tqdMaterialIdx, tqdRebarIdx, bIsMs, tqdEnvir, tmpCurPosition)

        '新梁高、插筋锚固长度、截面周长
        Dim tmpRangBangGaoDu As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), Root.GetUnionTypeName2(4556), PubModule.m_doc)

        ' The value is read from the element's type, not the instance, and stored under the same
        ' key name.
        AddCharacteristic(Root.GetUnionTypeName2(4556), tmpRangBangGaoDu, tmpCurPosition)

        ' The factor is turned into an angle in degrees below. For example, gjXS = 2 gives
        ' Acos(0.5) = 60 degrees, and gjXS = 1 gives 0. A factor below 1 makes Math.Acos return
        ' NaN, which CStr then writes into the characteristic.
        Dim gjXS As Double = GriderClass.GetGirderXS(CurGraphy, curEle)

        Dim cqjd As Double = Math.Acos(1 / gjXS) * 180 / Math.PI

        AddCharacteristic(Root.GetUnionTypeName2(10010), CStr(cqjd), tmpCurPosition)

        AddCharacteristic(Root.GetUnionTypeName2(20518), Root.GetUnionTypeName2(13368), tmpCurPosition)

        '增加特征值自定义
        AddAnnotation(curEle, tmpCurPosition)
        ' Two result objects are made per name so that the deduction and the second collection can
        ' hold different values when the deducted and added rule lists differ.
        For Each name As String In hshclearType
            Dim tmpCurCpt As New Collection
            Dim tmpClearType1 As New CptLib.CalcResult With {.characteristic = tmpCurPosition, .remark = CStr(GetRemark(curEle, curValue.cptClass, name))}
            Dim tmpClearType2 As New CptLib.CalcResult With {.characteristic = tmpCurPosition, .remark = CStr(GetRemark(curEle, curValue.cptClass, name))}
            Select Case name
                Case Root.GetUnionTypeName2(9284)
                    ' Width and height are divided by 1000 only for the formula text. The result
                    ' divides their product by 1000 twice, so width 300 and height 600 print as
                    ' 0.3 and 0.6 and give 0.18. This one result object goes into both
                    ' collections.
                    tmpClearType1.formula = Root.GetUnionTypeName2(10782) & CTDbl(width / 1000) & Root.GetUnionTypeName2(10794) & CTDbl(height / 1000)
                    tmpClearType1.result = width * height / 1000 / 1000
                    GetDedectionsCheckContent(curEle, tmpCurCpt, ElevationLib.MemoryProperDataClass.CurType, name, tmpClearType1)
                    hshclearTypeDe.Add(tmpClearType1, name)
                    hshclearTypeZd.Add(tmpClearType1, name)
                Case Root.GetUnionTypeName2(9296), Root.GetUnionTypeName2(8086)
                    Dim userDeducted As ArrayList = Nothing
                    Dim userAdded As ArrayList = Nothing
                    ' When GetUserDefineRule returns True, only the deducted list is measured and
                    ' the same result fills both collections. Otherwise the deducted and added
                    ' lists are measured separately into the two results.
                    If GetUserDefineRule(strClass, name, userDeducted, userAdded) = True Then
                        CalcFlLen(curves, userDeducted, colEndFace, tmpClearType1, name)
                        hshclearTypeDe.Add(tmpClearType1, name)
                        hshclearTypeZd.Add(tmpClearType1, name)
                    Else
                        CalcFlLen(curves, userDeducted, colEndFace, tmpClearType1, name)
                        CalcFlLen(curves, userAdded, colEndFace, tmpClearType2, name)
                        hshclearTypeDe.Add(tmpClearType1, name)
                        hshclearTypeZd.Add(tmpClearType2, name)
                    End If
                Case Root.GetUnionTypeName2(31810)
                    ' Remarks are added to both results before either is calculated, so each keeps
                    ' the remark whichever branch runs.
                    AddTQDRemark(tqdMaterialIdx, tqdRebarIdx, bIsMs, tqdEnvir, tmpClearType1, tmpClearType2)   '添加规则计算不同结果的备注
                    ' Outside rule mode, only the deduction collection gets a result, from
                    ' GetDedectionsCheckContent on the whole element.
                    If PubModule.isQDDERule Then
                        Dim userDeducted As ArrayList = Nothing
                        Dim userAdded As ArrayList = Nothing

                        '上表面排除件
                        If GetUserDefineRule(strClass, name, userDeducted, userAdded) Then
                            CalcFlVol(width, height, lenght, userDeducted, tmpClearType1, name)
                            hshclearTypeDe.Add(tmpClearType1, name)
                            hshclearTypeZd.Add(tmpClearType1, name)
                        Else
                            CalcFlVol(width, height, lenght, userDeducted, tmpClearType1, name)
                            CalcFlVol(width, height, lenght, userAdded, tmpClearType2, name)
                            hshclearTypeDe.Add(tmpClearType1, name)
                            hshclearTypeZd.Add(tmpClearType2, name)
                        End If
                    Else
                        GetDedectionsCheckContent(curEle, tmpCurCpt, ElevationLib.MemoryProperDataClass.CurType, name, tmpClearType1)
                        hshclearTypeDe.Add(tmpClearType1, name)
                    End If

                ' Follows the same pattern as the branch above: one shared result or a
                ' deducted/added pair in rule mode, otherwise an element-wide check into the
                ' deduction collection only.
                Case Root.GetUnionTypeName2(31822)
                    If PubModule.isQDDERule Then
                        Dim userDeducted As ArrayList = Nothing
                        Dim userAdded As ArrayList = Nothing

                        '侧面积排除件
                        If GetUserDefineRule(strClass, name, userDeducted, userAdded) Then
                            CalcFlVol(width, height, lenght, userDeducted, tmpClearType1, name)
                            hshclearTypeDe.Add(tmpClearType1, name)
                            hshclearTypeZd.Add(tmpClearType1, name)
                        Else
                            CalcFlVol(width, height, lenght, userDeducted, tmpClearType1, name)
                            CalcFlVol(width, height, lenght, userAdded, tmpClearType2, name)
                            hshclearTypeDe.Add(tmpClearType1, name)
                            hshclearTypeZd.Add(tmpClearType2, name)
                        End If
                    Else
                        GetDedectionsCheckContent(curEle, tmpCurCpt, ElevationLib.MemoryProperDataClass.CurType, name, tmpClearType1)
                        hshclearTypeDe.Add(tmpClearType1, name)
                    End If

                Case Root.GetUnionTypeName2(31838)
                    If PubModule.isQDDERule Then
                        Dim userDeducted As ArrayList = Nothing
                        Dim userAdded As ArrayList = Nothing

                        If GetUserDefineRule(strClass, name, userDeducted, userAdded) Then
                            ' Area is measured from the top faces, side faces and template top
                            ' faces, together with height and lenght.
                            CalcFlArea(topfaceArray, sideFace_MF_MM, templeteTopFaceArray, height, lenght, userDeducted, tmpClearType1, name)
                            hshclearTypeDe.Add(tmpClearType1, name)
                            hshclearTypeZd.Add(tmpClearType1, name)
                        Else
                            CalcFlArea(topfaceArray, sideFace_MF_MM, templeteTopFaceArray, height, lenght, userDeducted, tmpClearType1, name)
                            CalcFlArea(topfaceArray, sideFace_MF_MM, templeteTopFaceArray, height, lenght, userAdded, tmpClearType2, name)
                            hshclearTypeDe.Add(tmpClearType1, name)
                            hshclearTypeZd.Add(tmpClearType2, name)
                        End If
                    Else
                        ' Outside rule mode, the faces checked are the top faces minus any face
                        ' equal to a template top face. An empty or Nothing template collection
                        ' keeps every top face.
                        Dim topCheckFaceArray As New Autodesk.Revit.DB.FaceArray

                        For Each ff As Face In topfaceArray
                            Dim findInTemp As Boolean = False
                            If Not (templeteTopFaceArray Is Nothing) Then
                                If templeteTopFaceArray.Count <> 0 Then
                                    For Each topFace As Face In templeteTopFaceArray
                                        If topFace = ff Then
                                            findInTemp = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                            If Not findInTemp Then
                                topCheckFaceArray.Append(ff)
                            End If
                        Next
                        ' This overload receives the filtered FaceArray instead of the element, so
                        ' the deduction check covers only the remaining top faces.
                        GetDedectionsCheckContent(topCheckFaceArray, tmpCurCpt, ElevationLib.MemoryProperDataClass.CurType, name, tmpClearType1)
                        hshclearTypeDe.Add(tmpClearType1, name)
                    End If

                Case Root.GetUnionTypeName2(31850)
                    '梁部分体积
                    If PubModule.isQDDERule Then
                        Dim userDeducted As ArrayList = Nothing
                        Dim userAdded As ArrayList = Nothing

                        If GetUserDefineRule(strClass, name, userDeducted, userAdded) Then
                            ' spaceLength is zero here, and bHaveWall from the element's wall
                            ' check is passed through.
                            CalcFlMFSM(surFaceArray_MFSM, templeteTopFaceArray, height, spaceLength, width,
                                       lenght, bHaveWall, userDeducted, tmpClearType1, name)
                            hshclearTypeDe.Add(tmpClearType1, name)
                            hshclearTypeZd.Add(tmpClearType1, name)
                        Else
                            CalcFlMFSM(surFaceArray_MFSM, templeteTopFaceArray, height, spaceLength, width,
                                       lenght, bHaveWall, userDeducted, tmpClearType1, name)
                            CalcFlMFSM(surFaceArray_MFSM, templeteTopFaceArray, height, spaceLength, width,
                                       lenght, bHaveWall, userAdded, tmpClearType2, name)
                            hshclearTypeDe.Add(tmpClearType1, name)
                            hshclearTypeZd.Add(tmpClearType2, name)
                        End If
                    Else
                        ' The surface faces are filtered the same way as the top faces above: any
                        ' face matching a template top face is dropped before the check.
                        Dim surCheckFaceArray As New Autodesk.Revit.DB.FaceArray

                        For Each ff As Face In surFaceArray_MFSM
                            Dim findInTemp As Boolean = False
                            If Not (templeteTopFaceArray Is Nothing) Then
                                If templeteTopFaceArray.Count <> 0 Then
                                    For Each topFace As Face In templeteTopFaceArray
                                        If topFace = ff Then
                                            findInTemp = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                            If Not findInTemp Then
                                surCheckFaceArray.Append(ff)
                            End If
                        Next
                        GetDedectionsCheckContent(surCheckFaceArray, tmpCurCpt, ElevationLib.MemoryProperDataClass.CurType, name, tmpClearType1)
                        hshclearTypeDe.Add(tmpClearType1, name)
                    End If

                Case Root.GetUnionTypeName2(31870)
                    '体积模数法（扣主梁）
                    If PubModule.isQDDERule Then
                        Dim userDeducted As ArrayList = Nothing
                        Dim userAdded As ArrayList = Nothing

                        If GetUserDefineRule(strClass, name, userDeducted, userAdded) Then
                            ' This calculator takes both the surface faces and the side faces,
                            ' unlike the surface-area item, which uses only the surface faces.
                            CalcFlMFLM(surFaceArray_MFSM, sideFace_MF_MM, templeteTopFaceArray, height, width, lenght, bHaveWall, _
                                     userDeducted, tmpClearType1, name)
                            hshclearTypeDe.Add(tmpClearType1, name)
                            hshclearTypeZd.Add(tmpClearType1, name)
                        Else

                            CalcFlMFLM(surFaceArray_MFSM, sideFace_MF_MM, templeteTopFaceArray, height, width, lenght, bHaveWall, _
                                     userDeducted, tmpClearType1, name)
                            CalcFlMFLM(surFaceArray_MFSM, sideFace_MF_MM, templeteTopFaceArray, height, width, lenght, bHaveWall, _
                                     userAdded, tmpClearType2, name)

                            hshclearTypeDe.Add(tmpClearType1, name)
                            hshclearTypeZd.Add(tmpClearType2, name)
                        End If
                    Else
                        ' A surface face survives only if it matches neither a template top face
                        ' nor a side face. The faces left over form the array checked as the
                        ' bottom.
                        Dim bottomFaceArray As New Autodesk.Revit.DB.FaceArray

                        For Each ff As Face In surFaceArray_MFSM
                            Dim findInTemp As Boolean = False
                            If Not (templeteTopFaceArray Is Nothing) Then
                                If templeteTopFaceArray.Count <> 0 Then
                                    For Each topFace As Face In templeteTopFaceArray
                                        If topFace = ff Then
                                            findInTemp = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                            If Not findInTemp Then
                                Dim findInBF_MM As Boolean = False
                                If Not (sideFace_MF_MM Is Nothing) Then
                                    If sideFace_MF_MM.Count <> 0 Then
                                        For Each sideFace As Face In sideFace_MF_MM
                                            If sideFace = ff Then
                                                findInBF_MM = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If

                                If Not findInBF_MM Then
                                    bottomFaceArray.Append(ff)
                                End If
                            End If
                        Next
                        GetDedectionsCheckContent(bottomFaceArray, tmpCurCpt, ElevationLib.MemoryProperDataClass.CurType, name, tmpClearType1)
                        hshclearTypeDe.Add(tmpClearType1, name)
                    End If

                ' An unmatched name gets an empty formula and zero result, but the result is added
                ' to neither collection, so it does not reach the totals.
                Case Else
                    tmpClearType1.formula = ""
                    tmpClearType1.result = 0

            End Select
        Next
        ' The totals are built only in rule mode: the deduction collection first, then the second
        ' collection, then both together, and last the second collection alone for the enterprise
        ' result.
        If PubModule.isQDDERule = True Then
            GetItemResult(hshclearTypeDe, BaseGraphy.Mode.ZDYDE)
            GetItemResult(hshclearTypeZd, BaseGraphy.Mode.ZDYQD)
            GetQDResult(hshclearTypeDe, hshclearTypeZd)
            GetEnterpriseResult(hshclearTypeZd)
        End If
    End Sub

#End Region

End Class
