' Computes bill-of-quantity results for a sloped-roof element by splitting its solid into bottom,
' side and hole-side faces, measuring plan area, a height difference and an edge length, and
' filling one CalcResult per class name returned by GetClassnameCount. Calc runs the steps in a
' fixed order: reset position values, create the intersect collection, fill it with nearby
' elements of the five listed classes, then compute. CalcYP reads colWall only through
' GetKTBWCXLength, so the collection must be filled before it runs. Results go through the quota
' and list rules only when IsQDDERule is set.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib
Imports ComponentProper
Imports CptLib
Imports RevitLib
Public Class YPClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 934
    ''' <summary>
    ''' Intersecting elements found by GetAllYPInterElems. It stays Nothing until
    ''' InitIntersectComponent runs, and GetKTBWCXLength treats Nothing or empty as having no walls
    ''' to subtract.
    ''' </summary>
    Dim colWall As Collection = Nothing
    ''' <summary>
    ''' Holds the same five class names that GetAllYPInterElems accepts in its Select Case.
    ''' </summary>
    Public Shared NeedSubClassNames() As String = {墙, 柱, 楼板, 坡屋面, 屋顶}
    Public Overrides Sub Calc()
        SetPosValue(True)

        InitIntersectComponent()

        ' Must follow InitIntersectComponent, because colWall.Add would fail on a Nothing
        ' collection.
        GetAllYPInterElems(curEle.Document, curEle)

        CalcYP()

    End Sub

    Public Overrides Sub InitIntersectComponent()
        colWall = New Collection
    End Sub

#Region "坡屋顶工程量计算"

    ''' <summary>
    ''' Builds the face lists and the area, height and length measures once, then fills a result for
    ''' each class name and adds it to a collection keyed by that name.
    ''' </summary>
    Private Sub CalcYP()

        '定义一个list，保存底面外轮廓的面，侧面（主要是侧面），侧面开洞
        Dim listBottomFace As New List(Of Face)
        Dim listSideFace As New List(Of Face)
        Dim listHoleSideFace As New List(Of Face)
        getFace(curEle, listBottomFace, listSideFace, listHoleSideFace)

        '檐口面积
        Dim d_yankouMJ As String = ""
        Dim yankouMJ = SSClass.CalcPolygonSSBottomArea(OtherBase.GetBottomFace(curEle))

        Dim totalArea As Double = 0
        Dim m As Double = 0
        Dim m1 As Double = 0
        ' When CurGraphy is Nothing the label stays empty and totalArea stays 0, so every
        ' user-defined result below comes out as zero.
        If CurGraphy IsNot Nothing Then
            ' CalcArea fills m, m1 and totalArea. When it returns True the label shows m and m1
            ' divided once by 1000; otherwise it shows totalArea divided by 1000 twice.
            If CalcArea(CurGraphy, m, m1, totalArea) Then
                d_yankouMJ = "总面积:" & CTDbl(m / 1000.0) & "m2 梯形面积:" & CTDbl(m1 / 1000.0)
            Else
                d_yankouMJ = "总面积:" & CTDbl(totalArea / 1000.0 / 1000.0)
            End If
        End If
        '求屋脊长度
        Dim YPPly As Double = GetYPPly(curEle)

        Dim typeId As Integer = -1
        Dim familyTypeId As Integer = -1

        Dim ktbClassName As String = String.Empty
        Dim subClassName1 As String = ""
        GetTQD(curEle, DISPOSAWAY_PYCSCL, typeId, familyTypeId, ktbClassName, subClassName1)

        Dim bIsCaiWu As Boolean = IsMs(ktbClassName)

        Dim ClassNameCollection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim resultCollection As New Collection
        Dim ktbclass As String = MemoryProperDataClass.CurType
        Dim cdclassname As String = String.Empty
        Dim characteristic As String = ""
        ' Characteristic text builds up in order: element data, TQD data, type name, then
        ' annotation. Every result in the loop shares this string.
        AddCharacteristic(curEle, characteristic)
        AddTQDCharacteristic(typeId, familyTypeId, bIsCaiWu, subClassName1, characteristic)
        Dim TypeName As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), TYPE_NAME_1, m_doc)
        AddCharacteristic(TYPE_NAME_1, TypeName, characteristic)

        AddAnnotation(curEle, characteristic)

        ' resultCollection is keyed by class name, so a name repeated in ClassNameCollection would
        ' make Collection.Add throw.
        For Each classname As String In ClassNameCollection
            Dim cptResult As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, classname)}
            '需要处理的对象序列
            Dim objectArrayList As New Collection
            Select Case classname
                Case KUANGSHE
                    AddTQDRemark(typeId, familyTypeId, bIsCaiWu, subClassName1, cptResult, Nothing)
                    If IsUserDefineRule Then
                        cptResult.formula = d_yankouMJ & " 屋脊长:" & CTDbl(YPPly / 1000)
                        ' This is area times height. For example, totalArea 12,000,000 and YPPly
                        ' 150 give 12 × 0.15 = 1.8.
                        cptResult.result = totalArea / 1000 / 1000 * YPPly / 1000
                    End If

                    GetDedectionsCheckContent(curEle, objectArrayList, MemoryProperDataClass.CurType, classname, cptResult)
                    resultCollection.Add(cptResult, classname)
                Case PYM_AREA_CLASS
                    If IsUserDefineRule Then
                        cptResult.formula = d_yankouMJ & " 屋脊长:" & CTDbl(YPPly / 1000)
                        cptResult.result = totalArea / 1000 / 1000 * YPPly / 1000
                    End If

                    GetDedectionsCheckContent(curEle, objectArrayList, MemoryProperDataClass.CurType, classname, cptResult)
                    resultCollection.Add(cptResult, classname)
                ' These classes use the plan area alone, and their deductions are checked against
                ' the bottom faces instead of the whole element.
                Case 檐口线, 踢脚线, PYM_BOTTOM_CLASS_1, PYM_BOTTOM_CLASS_2
                    If IsUserDefineRule Then
                        cptResult.formula = d_yankouMJ
                        cptResult.result = totalArea / 1000 / 1000
                    End If

                    GetDedectionsCheckContent(listBottomFace, objectArrayList, MemoryProperDataClass.CurType, classname, cptResult)

                    resultCollection.Add(cptResult, classname)
                Case 槽口

                    ' Outline length minus the parts covered by crossing walls, multiplied below
                    ' by YPPly. For example, 20,000 and 150 give 20 × 0.15 = 3.
                    Dim totalLen As Double = GetKTBWCXLength(curEle)
                    If IsUserDefineRule Then
                        cptResult.formula = "pyc长:" & CTDbl(totalLen / 1000) & "屋脊长" & CTDbl(YPPly / 1000)
                        cptResult.result = totalLen / 1000 * YPPly / 1000
                    End If

                    ' Deductions for this class are checked against the side faces that touch the
                    ' bottom outline.
                    GetDedectionsCheckContent(listSideFace, objectArrayList, MemoryProperDataClass.CurType, classname, cptResult)

                    resultCollection.Add(cptResult, classname)

                ' Classes not handled here are still added with an empty formula and a zero
                ' result, so every requested name gets an entry.
                Case Else
                    cptResult.formula = ""
                    cptResult.result = 0
                    resultCollection.Add(cptResult, classname)
            End Select

        Next
        ' The two custom modes run first, then the list result is derived from the same
        ' collection, and the enterprise result comes last.
        If IsQDDERule Then
            GetItemResult(resultCollection, Mode.ZDYDE)
            GetItemResult(resultCollection, Mode.ZDYQD)
            GetQDResult(resultCollection, resultCollection)

            GetEnterpriseResult(resultCollection)
        End If
    End Sub

    ''' <summary>
    ''' Fills the three lists that the caller passes in. For Floor, Ceiling and FootPrintRoof it
    ''' compares the union solid's faces with the host's own bottom and top faces; for other
    ''' elements it sorts faces by their normal.
    ''' </summary>
    Private Sub getFace(elem As Element, ByRef listBottomFace As List(Of Face), ByRef listSideFace As List(Of Face), ByRef listHoleSideFace As List(Of Face))
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof Then

            listBottomFace = CalcGeometry3D.GetHostObjectBottomListFace(elem)

            Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            If solids IsNot Nothing AndAlso solids.Length <> 0 Then
                Dim unionSolid As Solid = Intersect.GetUnionSolid(solids)
                ' Only the first edge loop of each bottom face is taken, and edges are keyed by
                ' GetHashCode, so duplicates across faces are stored once.
                Dim listBottomEdge As New Dictionary(Of Integer, Edge)
                For Each face As Face In listBottomFace
                    If face.EdgeLoops.Size > 0 Then
                        For Each edge As Edge In face.EdgeLoops(0)
                            If Not listBottomEdge.ContainsKey(edge.GetHashCode) Then
                                listBottomEdge.Add(edge.GetHashCode, edge)
                            End If
                        Next
                    End If
                Next
                Dim listFace = CalcGeometry3D.GetHostObjectTopListFace(elem)
                For Each face As Face In unionSolid.Faces
                    Dim isFind As Boolean = False
                    For Each bottomFace As Face In listBottomFace
                        If face.Equals(bottomFace) Then
                            isFind = True
                            Exit For
                        End If
                    Next
                    ' Faces that match neither the bottom nor the top face lists are side faces of
                    ' some kind.
                    If Not isFind Then
                        For Each faceTop As Face In listFace
                            If face.Equals(faceTop) Then
                                isFind = True
                                Exit For
                            End If
                        Next
                        If Not isFind Then
                            Dim isHasBottomEdge As Boolean = False
                            For Each elelist As EdgeArray In face.EdgeLoops
                                For Each edge1 As Edge In elelist
                                    If listBottomEdge.ContainsKey(edge1.GetHashCode) Then
                                        isHasBottomEdge = True
                                        Exit For
                                    End If
                                Next
                                If isHasBottomEdge Then
                                    Exit For
                                End If
                            Next
                            ' A face that shares an edge with the bottom outer loop is an outer
                            ' side face. Any other face, such as an opening wall, goes to the
                            ' hole-side list.
                            If isHasBottomEdge Then
                                listSideFace.Add(face)
                            Else
                                listHoleSideFace.Add(face)
                            End If
                        End If
                    End If
                Next
            End If
        Else
            Dim unionSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
            For Each face As Face In unionSolid.Faces
                ' The normal is sampled only at parameter (0.5, 0.5). Z near -1 marks a bottom
                ' face, and Z near +1 marks a top face, which is dropped. Every other face counts
                ' as a side face.
                If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - (-1)) < PRECISION Then
                    listBottomFace.Add(face)
                ElseIf Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                Else
                    listSideFace.Add(face)
                End If
            Next
        End If

    End Sub

#Region "获取开间长，延伸出去的墙不算"

    ''' <summary>
    ''' Returns the outline length of CurGraphy, less the lengths where it overlaps walls whose
    ''' vertical range crosses the roof's range. It returns 0 when CurGraphy is Nothing.
    ''' </summary>
    Private Function GetKTBWCXLength(ByVal ktb As Element) As Double
        If CurGraphy Is Nothing Then Return 0
        If colWall Is Nothing OrElse colWall.Count = 0 Then
            Return CurGraphy.CalcLen()
        Else
            Dim ktbft As Integer = 0
            Dim ktbmmcc As Integer = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, ktb, ktbft, ktbmmcc)

            Dim otherwallss As Double = 0

            For Each wall As Element In colWall
                Dim wallft As Integer = 0
                Dim wallmmcc As Integer = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallft, wallmmcc)
                Dim crossType As Integer = 0
                ' Only walls whose absolute height span crosses the roof span take part. Walls
                ' entirely above or below are ignored.
                If IsCross(ktbft, ktbmmcc, wallft, wallmmcc, crossType) Then
                    Dim ktbCalGraphy = GetWallGraphy(wall)
                    Dim baIntList As GraphicsBlock() = Nothing
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, ktbCalGraphy, baIntList)
                    If baIntList IsNot Nothing Then
                        For Each gb As GraphicsBlock In baIntList
                            ' Adds up every overlap block, so overlaps from different walls add
                            ' together. For example, an outline of 10,000 with overlaps of 2,000
                            ' and 1,500 returns 6,500.
                            otherwallss += gb.CalcLen()
                        Next
                    End If
                End If
            Next

            Return CurGraphy.CalcLen() - otherwallss
        End If

    End Function

#End Region

    ''' <summary>
    ''' Collects elements whose bounding boxes intersect the roof into colWall, leaving out the roof
    ''' itself and any element whose component class name is not one of the five listed.
    ''' </summary>
    Private Sub GetAllYPInterElems(doc As Document, YP As Element)
        Dim eleList As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, YP, False, False, False)
        If eleList IsNot Nothing Then
            For Each elemIntersect As Element In eleList
                If elemIntersect.Id.IntegerValue <> YP.Id.IntegerValue Then
                    Dim CpClassName As String = MemoryProperDataClass.GetComponentClassName(elemIntersect, elemIntersect.Document, COMPONENT_CLASS_PARAM_NAME)
                    Select Case CpClassName
                        Case 墙, 柱, 楼板, 坡屋面, 屋顶
                            ' A Nothing key adds the element without a key, so the same element
                            ' added twice does not throw.
                            colWall.Add(elemIntersect, Nothing)
                    End Select
                End If
            Next
        End If
    End Sub

#Region "获取坡屋面层高（高度差）"

    ''' <summary>
    ''' Returns the type thickness when it is non-zero. Otherwise it measures the distance between
    ''' the highest and lowest horizontal planar faces of curEle.
    ''' </summary>
    Private Function GetYPPly(ByVal elem As Element) As Double
        '获取坡屋面的层高
        Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, curEle)
        ' A zero thickness is the only case that falls back to geometry. If no planar faces are
        ' found, the result stays 0.
        If ply = 0 Then
            '获取面
            Dim facearr As FaceArray = CalcGeometry3D.GetAllTopBottomPlanarFaces(curEle)

            If facearr IsNot Nothing AndAlso facearr.Size > 0 Then
                Dim faceBottom = facearr(0)
                Dim faceop As Face = facearr(0)
                Dim maxCor As Double = faceop.Evaluate(New UV(0.5, 0.5)).Z
                Dim minCor As Double = faceBottom.Evaluate(New UV(0.5, 0.5)).Z
                ' Each face's height is taken at its parameter midpoint, and the highest and
                ' lowest faces are tracked separately. Both start from the first face, so a single
                ' face gives a distance of 0.
                For Each face As Face In facearr
                    Dim valHeight As Double = face.Evaluate(New UV(0.5, 0.5)).Z
                    If maxCor < valHeight Then
                        faceop = face
                        maxCor = valHeight
                    End If
                    If minCor > valHeight Then
                        faceBottom = face
                        minCor = valHeight
                    End If
                Next
                If faceBottom IsNot Nothing AndAlso faceop IsNot Nothing Then
                    ply = CalcGeometry3D.CalcFaceToFaceDistance(CType(faceop, PlanarFace), CType(faceBottom, PlanarFace))
                End If

            End If
        End If
        Return ply
    End Function

#End Region


#End Region


End Class
