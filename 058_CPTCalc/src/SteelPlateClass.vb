' Computes quantity results for a layered steel plate element (curEle). Calc runs SetPosValue
' first, then CalcSteelPlate measures the element's geometry: solid volume, total surface area and
' a base area chosen by element kind, plus a thickness read from type data. It then builds one
' CalcResult per item name that GetClassnameCount returns for the current type, and files each
' under that name in two collections. The layered item is expanded by GetXsPly into one result per
' factor/key pair. IsStanderBoard separately sorts a board's faces into bottom, side and hole-side
' sets.
Imports CptLib
Imports ElevationLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections.ObjectModel
Imports System.Collections.Generic

Public Class SteelPlateClass
    Inherits OtherBase
    '分层钢板
    Public Sub New()
    End Sub

    ''' <summary>
    ''' SetPosValue(True) is called before any measurement, so the calculation always runs after it.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcSteelPlate()
    End Sub

    Private Sub CalcSteelPlate()
        Dim objectBottomArea As Double = 0 '底面积

        ' ExtraSolid feeds the volume items and the largest-face search for elements that are not
        ' floors, ceilings, roofs or walls.
        Dim ExtraSolid As Solid = CalcGeometry3D.ExtraSolid(curEle)

        '获取表格工程量
        Dim tymsolids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        ' If no solids come back at Fine detail, Medium detail is tried as a fallback.
        If tymsolids Is Nothing Then
            tymsolids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Medium)
        End If
        Dim unionSolid = Intersect.GetUnionSolid(tymsolids)
        Dim bengcaiValue As Double = 0
        ' Adds up every face of the unioned solid and converts ft² (Revit internal units) to m²
        ' with 0.3048². This gives the total surface area, e.g. a 1 m cube gives 6 m².
        For Each f6 As Face In unionSolid.Faces
            bengcaiValue += f6.Area * 0.3048 * 0.3048
        Next

        Dim lastH As Double = 0
        '根据构件类型分别获取顶面面域，底面面域，体积，以面积最大的面为正面（截面）

        If TypeOf curEle Is Floor OrElse TypeOf curEle Is Ceiling OrElse TypeOf curEle Is FootPrintRoof Then
            '底模板 顶模板 坡屋面
            Dim ListFace As List(Of Face) = CalcGeometry3D.GetHostObjectBottomListFace(curEle)
            For Each f As Face In ListFace
                objectBottomArea += f.Area * 0.3048 * 0.3048
            Next

            ' For floors, ceilings and footprint roofs, the base area is the sum of all bottom
            ' faces. Thickness comes from the board type.
            lastH = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, curEle) '获取参数中的厚度

        ElseIf TypeOf curEle Is Wall Then
            ' For walls, the computed host area parameter is used directly, converted from ft² to
            ' m².
            objectBottomArea = curEle.Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048
            lastH = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, curEle)

        Else
            ' Elements with a location curve are handled as beams. Any other element falls to the
            ' largest-face branch.
            If curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                '梁
                Dim linecurve As Curve = (TryCast(curEle.Location, LocationCurve)).Curve
                Dim ListFace As New List(Of Face)
                If TypeOf linecurve Is Line Then
                    ' vZ is horizontal and perpendicular to a straight beam axis. For an axis of
                    ' (1,0,0), it is (1,0,0)×(0,0,1) = (0,-1,0).
                    Dim vZ As XYZ = (TryCast(linecurve, Line)).Direction.CrossProduct(XYZ.BasisZ).Normalize
                    For Each f As Face In ExtraSolid.Faces
                        If TypeOf f Is PlanarFace Then
                            ' A face is kept when its normal, sampled at parameter point (0.5,
                            ' 0.5), is parallel to vZ (cross product length below Precision2). For
                            ' the example axis, only faces with normals along ±Y pass.
                            If (f.ComputeNormal(New UV(0.5, 0.5)).CrossProduct(vZ)).GetLength < ComponentLib.GeometryMath.Precision2 Then
                                ListFace.Add(f)
                            End If
                        End If
                    Next
                Else
                    ' For a curved beam, all non-planar faces are candidates instead.
                    For Each f As Face In ExtraSolid.Faces
                        If TypeOf f Is PlanarFace = False Then
                            ListFace.Add(f)
                        End If
                    Next
                End If

                For Each f As Face In ListFace
                    ' Keeps the maximum area in ft². If no face qualifies, the area stays 0.
                    If Not objectBottomArea > f.Area Then
                        objectBottomArea = f.Area
                    End If
                Next
                ' Converts to m² only once, after the maximum has been chosen.
                objectBottomArea *= (0.3048 * 0.3048) '符合面积最大的面
                Dim girderWidth As Double = 0
                ' girderWidth is discarded. Only the height written into lastH is used as the
                ' thickness.
                ElevationLib.MemoryProperDataClass.GetGirderWidthHeight(PubModule.m_doc, curEle, girderWidth, lastH) '根据材料厚度找高

            Else
                '不是梁 找面积最大的面
                For Each f As Face In ExtraSolid.Faces
                    ' Same maximum-area rule as the beam branch, applied to all faces of
                    ' ExtraSolid.
                    If Not objectBottomArea > f.Area Then
                        objectBottomArea = f.Area
                    End If
                Next
                objectBottomArea *= (0.3048 * 0.3048)

            End If

        End If


        '根据构件类别表中添加需要计算工程量的项，计算每一项的值
        Dim typeNameCount As Microsoft.VisualBasic.Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim colCellValue As New Microsoft.VisualBasic.Collection()
        Dim colQDValue As New Microsoft.VisualBasic.Collection()
        ' One characteristic string is built here from the element, lastH / 1000 and the
        ' annotation. Every item result shares it.
        Dim strCharacteristic As String = "" '特性
        AddCharacteristic(curEle, strCharacteristic)
        AddCharacteristic(GF("解码_7857"), CTDbl(lastH / 1000), strCharacteristic)
        AddAnnotation(curEle, strCharacteristic)
        For Each countItem As String In typeNameCount
            Dim colItemRemakData As New Collection
            Dim itemResult As CalcResult
            itemResult = New CalcResult()

            itemResult.characteristic = strCharacteristic
            itemResult.remark = GetRemark(curEle, curValue.cptClass, countItem)

            Select Case countItem
                Case GF("解码_7865") '体积
                    If ExtraSolid IsNot Nothing Then
                        Dim volume = ExtraSolid.Volume * 0.3048 * 0.3048 * 0.3048
                        itemResult.formula = CTDbl(volume)
                        itemResult.result = volume
                    End If

                    GetDedectionsCheckContent(curEle, colItemRemakData, ElevationLib.MemoryProperDataClass.CurType, countItem, itemResult)

                    ' Microsoft.VisualBasic.Collection.Add throws if the key is already present,
                    ' so each countItem key can be added only once per collection.
                    colCellValue.Add(itemResult, countItem)
                    colQDValue.Add(itemResult, countItem)

                Case GF("解码_8407")
                    itemResult.formula = CTDbl(objectBottomArea)
                    itemResult.result = objectBottomArea

                    GetDedectionsCheckContent(curEle, colItemRemakData, ElevationLib.MemoryProperDataClass.CurType, countItem, itemResult)

                    colCellValue.Add(itemResult, countItem)
                    colQDValue.Add(itemResult, countItem)

                Case GF("解码_8421")
                    ' This item carries the summed surface area (bengcaiValue) and is added
                    ' without the deduction check.
                    itemResult.formula = GF("解码_8432") & CTDbl(bengcaiValue)
                    itemResult.result = bengcaiValue
                    colCellValue.Add(itemResult, countItem)
                    colQDValue.Add(itemResult, countItem)

                Case GF("解码_8440")
                    Dim colQDItemValue As New Microsoft.VisualBasic.Collection
                    Dim colItemValue As New Microsoft.VisualBasic.Collection
                    ' Volume falls back to 0 when ExtraSolid is Nothing. A zero volume adds
                    ' nothing for this item.
                    Dim volume = If(ExtraSolid IsNot Nothing, ExtraSolid.Volume * 0.3048 * 0.3048 * 0.3048, 0.0) '获取体积

                    If volume <> 0 Then
                        itemResult.formula = CTDbl(volume)
                        itemResult.result = volume

                        ' The same itemResult is passed as both source results. Unlike the other
                        ' items, this branch stores two whole collections of expanded results
                        ' under countItem instead of a single CalcResult.
                        GetXsPly(countItem, itemResult, itemResult, colQDItemValue, colItemValue) '获取项值
                        colCellValue.Add(colItemValue, countItem)
                        colQDValue.Add(colQDItemValue, countItem)
                    End If
            End Select
        Next

        ' The collected results go through custom-norm and custom-list processing, main-item
        ' deduction and the enterprise step only when isQDDERule is set.
        If PubModule.isQDDERule Then
            GetItemResult(colCellValue, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colQDValue, BaseGraphy.Mode.ZDYQD)

            GetQDResult(colCellValue, colQDValue) '主项扣减

            GetEnterpriseResult(colQDValue)
        End If

    End Sub

    ''' <summary>
    ''' Reads flat lists of alternating factor and key from GetItemAddValue. For each pair, it
    ''' copies the base result, multiplies it by the factor and stores it under the key.
    ''' </summary>
    Protected Sub GetXsPly(ByVal countItem As String, ByRef calcResult As CalcResult, ByRef calcItemResult As CalcResult, ByRef colQDValue As Microsoft.VisualBasic.Collection, ByRef colItemValue As Microsoft.VisualBasic.Collection)
        Dim colItemAdd As Microsoft.VisualBasic.Collection = Nothing
        Dim colQDItemAdd As Microsoft.VisualBasic.Collection = Nothing
        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, countItem, GF("解码_8456"), colQDItemAdd, colItemAdd) '扣减规则中 附加分层
        If colQDItemAdd.Count <> 0 Then
            ' Odd positions hold the multiplier and the following even position holds the key. For
            ' {1.5, "A"} with a result of 2.0, a copy with result 3.0 is added under "A".
            For i As Integer = 1 To colQDItemAdd.Count Step 2
                Dim itemResultValue As CalcResult = calcResult.Copy()
                itemResultValue.formula += GF("解码_8464") & colQDItemAdd(i).ToString
                itemResultValue.result = itemResultValue.result * CDbl(colQDItemAdd(i))
                ' Results built from colQDItemAdd go into colItemValue, the caller's item
                ' collection. Results from colItemAdd go into colQDValue.
                colItemValue.Add(itemResultValue, CStr(colQDItemAdd(i + 1)))
            Next
        End If

        If colItemAdd.Count <> 0 Then
            For i As Integer = 1 To colItemAdd.Count Step 2
                Dim itemResultValue As CalcResult = calcItemResult.Copy()
                itemResultValue.formula += GF("解码_8464") & colItemAdd(i).ToString
                itemResultValue.result = itemResultValue.result * CDbl(colItemAdd(i))
                colQDValue.Add(itemResultValue.Copy(), CStr(colItemAdd(i + 1)))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Splits a board into bottom, side and hole-side faces and returns its volume in m³.
    ''' bottonArea is accumulated with +=, and the face lists must already exist because faces are
    ''' added to them.
    ''' </summary>
    Private Function IsStanderBoard(ByVal elem As Element, ByRef bottonArea As Double, _
                            ByRef listBottomFace As List(Of Face), _
                            ByRef sideArea As Double, ByRef listSideFace As List(Of Face), _
                            ByRef holeSideArea As Double, ByRef listHoleSideFace As List(Of Face), _
                            ByRef volume As Double) As Boolean
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof Then
            listBottomFace = CalcGeometry3D.GetHostObjectBottomListFace(elem)

            Dim ExtrddaSolid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)

            ' With no solids, the function returns True after collecting bottom faces only,
            ' leaving volume and the side values untouched.
            If ExtrddaSolid Is Nothing OrElse ExtrddaSolid.Length = 0 Then
                Return True
            End If
            Dim unionSolid = Intersect.GetUnionSolid(ExtrddaSolid)
            volume = unionSolid.Volume * 0.3048 * 0.3048 * 0.3048

            ' Collects the edges of each bottom face's first edge loop, keyed by hash code so that
            ' duplicates are stored once.
            Dim dict As New Dictionary(Of Integer, Edge)
            For Each bottomFace As Face In listBottomFace
                bottonArea += bottomFace.Area * 0.3048 * 0.3048
                If bottomFace.EdgeLoops.Size > 0 Then
                    For Each loopEdge As Edge In bottomFace.EdgeLoops(0)
                        If Not dict.ContainsKey(loopEdge.GetHashCode) Then
                            dict.Add(loopEdge.GetHashCode, loopEdge)
                        End If
                    Next
                End If
            Next

            Dim listTopFace = CalcGeometry3D.GetHostObjectTopListFace(elem)
            sideArea = 0
            holeSideArea = 0
            For Each solidFace As Face In unionSolid.Faces
                Dim isside As Boolean = False
                For Each bottonFace As Face In listBottomFace
                    If solidFace.Equals(bottonFace) Then
                        isside = True
                        Exit For
                    End If
                Next

                If Not isside Then
                    For Each bottonFace As Face In listTopFace
                        If solidFace.Equals(bottonFace) Then
                            isside = True
                            Exit For
                        End If
                    Next
                End If

                ' Any face that is neither a bottom nor a top face is a side face if it shares an
                ' edge hash with those bottom loops. Otherwise it counts as a hole side.
                If Not isside Then
                    Dim isIinnerPly = False
                    For Each tempListEdge As EdgeArray In solidFace.EdgeLoops
                        For Each loopEdge As Edge In tempListEdge
                            If dict.ContainsKey(loopEdge.GetHashCode) Then
                                isIinnerPly = True
                                Exit For
                            End If
                        Next
                        If isIinnerPly Then
                            Exit For
                        End If
                    Next

                    If isIinnerPly Then
                        sideArea += solidFace.Area * 0.3048 * 0.3048
                        listSideFace.Add(solidFace)
                    Else
                        holeSideArea += solidFace.Area * 0.3048 * 0.3048
                        listHoleSideFace.Add(solidFace)
                    End If

                End If


            Next

            ' The board counts as standard only when it has exactly one bottom face and that face
            ' is planar.
            If listBottomFace.Count = 1 AndAlso TypeOf listBottomFace(0) Is PlanarFace Then
                Return True
            Else
                Return False
            End If
        Else
            Dim unionVolume = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
            volume = unionVolume.Volume * 0.3048 * 0.3048 * 0.3048
            For Each f As Face In unionVolume.Faces
                ' In this branch, faces are sorted by the Z component of the sampled normal: about
                ' −1 means bottom, about +1 means top (ignored), and anything else means side.
                ' sideArea is added to here, not reset.
                If Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    listBottomFace.Add(f)
                    bottonArea += f.Area * 0.3048 * 0.3048
                ElseIf Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                    '顶面
                Else
                    sideArea += f.Area * 0.3048 * 0.3048
                    listSideFace.Add(f)
                End If
            Next


            ' Elements other than floors, ceilings and footprint roofs always return False.
            Return False
        End If
    End Function
End Class
