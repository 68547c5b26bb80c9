' Builds text expressions and geometry used for quantity takeoff. GetArea sorts a room's faces
' into measured planar areas and raw side areas, then joins them into one formula string. The
' GetXGSolid overloads collect element solids whose graphics style is named "X轴向". GetMCDSideArea
' and IsRoundDoorWindow both work from the solid that GetMCDSolid returns for a door or window.
' GetBayWindowsHoleGarphy picks a builder by family name; the builder reads size parameters and
' returns rotated plan rectangles for the hole and the board.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Imports CptLib
Imports CadLib
Imports GraphicsMathLib
Imports RevitLib
Imports CPTCalc.Module
Imports CPTCalc.CalcUtil
Imports CalcOpening
Imports CPTCalc.CalcGeometry3D

Partial Public Class BaseGraphy



#Region "房间面积中的面层面积计算"


    ''' <summary>
    ''' 计算出平面图形的简化面积
    ''' </summary>
    ''' <param name="colFace"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetArea(ByVal colFace As Collection) As String
        ' The result starts with this label, and every term is appended after it with a leading
        ' "+", so the string reads as a label followed by a sum.
        Dim sReturn As String = "面层面积"

        ' GetRelativeCoordinate fills these axis outputs for each planar face; oInfo is then
        ' overwritten with the latest values before each transform.
        Dim oLengthAxis As Line = Nothing
        Dim oWidthAxis As Line = Nothing
        Dim oOriginPT As XYZ = Nothing
        Dim oVectorX As XYZ = Nothing
        Dim oVectorY As XYZ = Nothing

        ' These reference offsets stay zero throughout and are copied into oInfo unchanged.
        Dim dXRef As Double = 0
        Dim dYRef As Double = 0
        Dim sXYZRef As String = "南西地上"
        Dim oInfo As New MTJClass.AxisInformation

        ' arrArea and arrAreaWithHole always grow together, so one index pairs the two values
        ' measured from the same face.
        Dim arrArea() As Double = Nothing
        Dim arrAreaWithHole() As Double = Nothing

        ' Collects areas that could not be measured as a plan shape, converted from square feet to
        ' square metres (0.3048 squared).
        Dim arrSidesPlanar() As Double = Nothing
        For Each objItem As Face In colFace
            If TypeOf objItem Is PlanarFace Then
                Dim objPlanarFace As PlanarFace = objItem

                ' A face with more than one edge loop has openings, so it is not measured. Its
                ' full area goes straight to the side list.
                If objPlanarFace.EdgeLoops.Size <> 1 Then
                    If arrSidesPlanar Is Nothing Then
                        ReDim arrSidesPlanar(0)
                    Else
                        ' Grows the array by one slot; the new value is then written into the last
                        ' slot.
                        ReDim Preserve arrSidesPlanar(arrSidesPlanar.Length)

                    End If
                    arrSidesPlanar(arrSidesPlanar.Length - 1) = objPlanarFace.Area * 0.3048 * 0.3048
                    Continue For
                End If

                Dim bIsMainPlanar As Boolean = False
                ' The normal is sampled at the middle of the face's UV range. A Z component within
                ' PRECISION of +1 or -1 marks a horizontal face, which is transformed without the
                ' relative axis information.
                If Math.Abs(objPlanarFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                   Math.Abs(objPlanarFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    bIsMainPlanar = True
                End If
                If CalcGeometry3D.GetRelativeCoordinate(objPlanarFace, oLengthAxis, oWidthAxis, oOriginPT, oVectorX, oVectorY, sXYZRef) = True Then
                    oInfo.axisX = oLengthAxis
                    oInfo.axisY = oWidthAxis
                    oInfo.originPt = oOriginPT
                    oInfo.vectorX = oVectorX
                    oInfo.vectorY = oVectorY
                    oInfo.yRef = dYRef
                    oInfo.xRef = dXRef
                    oInfo.xyzRef = sXYZRef

                    Dim objGraphyObj As GraphicsWithHole = Nothing
                    If bIsMainPlanar Then
                        objGraphyObj = CalcTransform.TransformFaceToAreaGraphy(objPlanarFace)
                    Else
                        objGraphyObj = CalcTransform.TransformFaceToAreaGraphy(objPlanarFace, oInfo)
                    End If
                    ' If the face cannot be turned into an area shape, its raw area is kept as a
                    ' side term, so its area still appears in the result.
                    If objGraphyObj Is Nothing Then
                        If arrSidesPlanar Is Nothing Then
                            ReDim arrSidesPlanar(0)
                        Else
                            ReDim Preserve arrSidesPlanar(arrSidesPlanar.Length)

                        End If
                        arrSidesPlanar(arrSidesPlanar.Length - 1) = objPlanarFace.Area * 0.3048 * 0.3048
                        Continue For
                    End If

                    Dim dArea As Double = 0
                    Dim dAreaWithHole As Double = 0
                    Dim dAreaHole As Double = 0
                    ' CalcArea runs only when the shape has no holes. A shape with holes leaves
                    ' dArea at zero and falls into the side list below.
                    If objGraphyObj.holeObjs Is Nothing OrElse objGraphyObj.holeObjs.Length = 0 Then
                        CalcArea(objGraphyObj.areaObj, dArea, dAreaWithHole, dAreaHole)
                    End If

                    If dArea = 0 Then
                        If arrSidesPlanar Is Nothing Then
                            ReDim arrSidesPlanar(0)
                        Else
                            ReDim Preserve arrSidesPlanar(arrSidesPlanar.Length)

                        End If
                        arrSidesPlanar(arrSidesPlanar.Length - 1) = objPlanarFace.Area * 0.3048 * 0.3048

                    Else
                        If arrArea Is Nothing Then
                            ReDim arrArea(0)
                            ReDim arrAreaWithHole(0)
                        Else
                            ReDim Preserve arrArea(arrArea.Length)
                            ReDim Preserve arrAreaWithHole(arrAreaWithHole.Length)
                        End If

                        ' The larger value is stored in arrArea and the smaller in
                        ' arrAreaWithHole, so the grouping loop below always keys on the larger
                        ' dimension.
                        If dArea > dAreaWithHole Then
                            arrArea(arrArea.Length - 1) = dArea
                            arrAreaWithHole(arrAreaWithHole.Length - 1) = dAreaWithHole
                        Else
                            arrArea(arrArea.Length - 1) = dAreaWithHole
                            arrAreaWithHole(arrAreaWithHole.Length - 1) = dArea
                        End If

                    End If

                End If
            Else
                If arrSidesPlanar Is Nothing Then
                    ReDim arrSidesPlanar(0)
                Else
                    ReDim Preserve arrSidesPlanar(arrSidesPlanar.Length)

                End If
                arrSidesPlanar(arrSidesPlanar.Length - 1) = objItem.Area * 0.3048 * 0.3048

            End If

        Next

        ' Entries whose arrArea values differ by less than 0.0001 share a factor. Their second
        ' values are joined with "+" and the later entries are zeroed so the both-zero check skips
        ' them. For example, arrArea {3000, 3000} with arrAreaWithHole {2000, 1500} gives
        ' "+(2+1.5)*3", with each number formatted by CTDbl.
        If Not arrArea Is Nothing AndAlso arrArea.Length <> 0 Then
            For index As Integer = 0 To arrArea.Length - 1
                Dim iCount As Integer = 1
                Dim dArea As Double = arrArea(index)
                Dim dAreaWithHole As Double = arrAreaWithHole(index)

                If dArea = 0 AndAlso dAreaWithHole = 0 Then
                    Continue For
                End If

                ' Every value is divided by 1000 before formatting, so the printed product of two
                ' values is one million times smaller than the raw product.
                Dim temp As String = CTDbl(dAreaWithHole / 1000)
                For index1 As Integer = index + 1 To arrArea.Length - 1
                    If Math.Abs(dArea - arrArea(index1)) < 0.0001 Then
                        iCount += 1
                        temp &= "+" & CTDbl(arrAreaWithHole(index1) / 1000)
                        arrAreaWithHole(index1) = 0
                        arrArea(index1) = 0

                    End If

                Next
                ' An entry with no match is written as "+(a*(b))", using its own pair of values.
                If iCount = 1 Then
                    If dArea <> 0 Then
                        sReturn &= "+(" & CTDbl(dArea / 1000) & "*(" & CTDbl(dAreaWithHole / 1000) & "))"
                    End If
                Else
                    If dArea <> 0 Then
                        sReturn &= "+(" & temp & ")*" & CTDbl(dArea / 1000)
                    End If

                End If
            Next
        End If

        ' Side areas are appended one by one, already in square metres, with no grouping.
        If Not arrSidesPlanar Is Nothing AndAlso arrSidesPlanar.Length <> 0 Then
            For Each sideArea As Double In arrSidesPlanar
                sReturn &= "+" & CTDbl(sideArea)
            Next
        End If

        Return sReturn
    End Function

#End Region


    ''' <summary>
    ''' 通过断面集合进行元素穿过检测,最后得到开洞信息
    ''' </summary>
    ''' <param name="colCrossElem"></param>
    ''' <remarks></remarks>
    Public Sub GetXGSolid(colCrossElem As Collection, listSolid As List(Of SolidInfo))
        ' A null or empty collection returns at once and leaves the list untouched.
        If colCrossElem Is Nothing OrElse colCrossElem.Count = 0 Then
            Exit Sub
        End If

        ' The parameter is passed ByVal, so a list created here exists only inside this call.
        If listSolid Is Nothing Then
            listSolid = New List(Of SolidInfo)
        End If

        For Each elem As Element In colCrossElem
            ' Fine detail level is requested; each returned solid is kept only if its graphics
            ' style, looked up in PubModule.m_doc, has the exact name "X轴向".
            Dim solidArr() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)

            If Not solidArr Is Nothing Then
                For Each xgSolid As Solid In solidArr
                    Dim gstyle As GraphicsStyle = PubModule.m_doc.GetElement(xgSolid.GraphicsStyleId)
                    If Not gstyle Is Nothing AndAlso gstyle.Name = "X轴向" Then
                        ' The element's integer id is stored with each matching solid, so one
                        ' element can add several entries.
                        listSolid.Add(New SolidInfo(elem.Id.IntegerValue, xgSolid))
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does the same filtering as the collection overload, for a single element.
    ''' </summary>
    Public Sub GetXGSolid(elem As Element, listSolid As List(Of SolidInfo))
        If elem Is Nothing Then
            Exit Sub
        End If

        If listSolid Is Nothing Then
            listSolid = New List(Of SolidInfo)
        End If

        Dim solidArr() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)

        If Not solidArr Is Nothing Then
            For Each xgSolid As Solid In solidArr
                Dim gstyle As GraphicsStyle = PubModule.m_doc.GetElement(xgSolid.GraphicsStyleId)
                If Not gstyle Is Nothing AndAlso gstyle.Name = "X轴向" Then
                    listSolid.Add(New SolidInfo(elem.Id.IntegerValue, xgSolid))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds up, over every crossing door or window element, the areas that GetCreateFaceArea
    ''' returns for the door or window solid's horizontal planar faces, measured against the given
    ''' solid. An empty or null collection returns 0.
    ''' </summary>
    Public Function GetMCDSideArea(solid As Solid, colCrossMCD As Collection) As Double
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If

        Dim result As Double = 0
        For Each elem As Element In colCrossMCD
            Dim elemPoint As XYZ = Nothing
            Dim mcdSolid As Solid = GetMCDSolid(elem, elemPoint)

            If Not mcdSolid Is Nothing Then
                ' When there is no overlap, the whole input solid is used instead, so the faces
                ' are still measured against something.
                Dim intsectSolid As Solid = Intersect.GetIntersectSolid(solid, mcdSolid)
                If intsectSolid Is Nothing Then
                    intsectSolid = solid
                End If

                ' The filter uses exact comparisons: the normalized normal must have exactly zero
                ' X and Y dot products and a non-zero Z, so faces tilted by even rounding error
                ' are left out.
                result += mcdSolid.Faces.OfType(Of PlanarFace)() _
                    .Where(Function(f) f.FaceNormal.Normalize.DotProduct(XYZ.BasisX) = 0 AndAlso f.FaceNormal.Normalize.DotProduct(XYZ.BasisY) = 0 AndAlso f.FaceNormal.Normalize.DotProduct(XYZ.BasisZ) <> 0) _
                    .Sum(Function(f) GetCreateFaceArea(intsectSolid, f))
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Returns True as soon as the door or window solid has any cylindrical face. It returns False
    ''' when there is no solid or no such face.
    ''' </summary>
    Public Function IsRoundDoorWindow(elem As Element) As Boolean
        Dim elemPoint As XYZ = Nothing
        Dim doorSolid As Solid = GetMCDSolid(elem, elemPoint)
        If doorSolid Is Nothing Then
            Return False
        End If
        Dim fitor As FaceArrayIterator = doorSolid.Faces.ForwardIterator()

        ' Reset places the iterator before the first face, so the first MoveNext returns the first
        ' face.
        fitor.Reset()
        Dim curFace As Face
        While fitor.MoveNext()
            curFace = fitor.Current
            If TypeOf curFace Is CylindricalFace Then
                Return True
            End If
        End While
        Return False
    End Function

#Region "飘窗开洞相关"


    Public Function GetBayWindowsHoleGarphy(ByVal elem As FamilyInstance, ByRef holeUpHeight As Double, ByRef holeDownHeight As Double, ByRef BoardUpHeight As Double, ByRef BoardDownHeight As Double, ByRef Boardobj As GraphicsBlock) As GraphicsBlock
        ' Each listed family name is routed to one of two builders. The TBC families use the
        ' second builder and all other listed names use the first. An unlisted name returns
        ' Nothing and leaves every ByRef output unchanged.
        If elem.Symbol.FamilyName = "TC1" OrElse elem.Symbol.FamilyName = "TC2" Then
            GetBayWindowsHoleGarphy = GetBayWindowsHoleGarphy1(elem, holeUpHeight, holeDownHeight, BoardUpHeight, BoardDownHeight, Boardobj)
        ElseIf elem.Symbol.FamilyName = "TLC1" Then
            GetBayWindowsHoleGarphy = GetBayWindowsHoleGarphy1(elem, holeUpHeight, holeDownHeight, BoardUpHeight, BoardDownHeight, Boardobj)
        ElseIf elem.Symbol.FamilyName = "TYC1" Then
            GetBayWindowsHoleGarphy = GetBayWindowsHoleGarphy1(elem, holeUpHeight, holeDownHeight, BoardUpHeight, BoardDownHeight, Boardobj)
        ElseIf elem.Symbol.FamilyName = "TYC2" Then
            GetBayWindowsHoleGarphy = GetBayWindowsHoleGarphy1(elem, holeUpHeight, holeDownHeight, BoardUpHeight, BoardDownHeight, Boardobj)
        ElseIf elem.Symbol.FamilyName = "TBC1" OrElse elem.Symbol.FamilyName = "TBC2" OrElse elem.Symbol.FamilyName = "TBC3" Then
            GetBayWindowsHoleGarphy = GetBayWindowsHoleGarphy2(elem, holeUpHeight, holeDownHeight, BoardUpHeight, BoardDownHeight, Boardobj)
        ElseIf elem.Symbol.FamilyName = "TULC1" Then
            GetBayWindowsHoleGarphy = GetBayWindowsHoleGarphy1(elem, holeUpHeight, holeDownHeight, BoardUpHeight, BoardDownHeight, Boardobj)
        Else
            GetBayWindowsHoleGarphy = Nothing
        End If

    End Function


    ''' <summary>
    ''' Returns the hole's plan rectangle and sets Boardobj to the board's rectangle. Both are built
    ''' in millimetres around the insertion point and turned by the instance rotation.
    ''' </summary>
    Private Function GetBayWindowsHoleGarphy1(ByVal elem As FamilyInstance, ByRef holeUpHeight As Double, ByRef holeDownHeight As Double, ByRef BoardUpHeight As Double, ByRef BoardDownHeight As Double, ByRef Boardobj As GraphicsBlock) As GraphicsBlock
        Dim ptTemp As LocationPoint = elem.Location

        ' Revit internal feet are converted to millimetres (304.8), and the rotation is converted
        ' from radians to degrees for RotatePoint.
        Dim ptBasePos As New PointDouble(ptTemp.Point.X * 304.8, ptTemp.Point.Y * 304.8)
        Dim dRotate As Double = ptTemp.Rotation / Math.PI * 180

        Dim dHoleHeight As Double = 0
        Dim dHoleWidth As Double = 0

        ' Lookup order for each size is: type "H" or "W", then type "门窗高度" or "门窗宽度", then the
        ' same names on the instance. A size with no parameter found stays 0.
        Dim parHoleHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), "H")
        Dim parHoleWidth As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId()), "W")
        If parHoleHeight Is Nothing Then
            parHoleHeight = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "门窗高度")
        End If
        If parHoleWidth Is Nothing Then
            parHoleWidth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "门窗宽度")
        End If
        If parHoleHeight Is Nothing Then
            parHoleHeight = RevitVersionClass.GetElemParameter(elem, "H")
        End If
        If parHoleWidth Is Nothing Then
            parHoleWidth = RevitVersionClass.GetElemParameter(elem, "W")
        End If
        If parHoleHeight Is Nothing Then
            parHoleHeight = RevitVersionClass.GetElemParameter(elem, "门窗高度")
        End If
        If parHoleWidth Is Nothing Then
            parHoleWidth = RevitVersionClass.GetElemParameter(elem, "门窗宽度")
        End If
        If Not parHoleHeight Is Nothing Then
            ' CInt rounds the size to a whole number of millimetres.
            dHoleHeight = CInt(parHoleHeight.AsDouble * 304.8)
        End If
        If Not parHoleWidth Is Nothing Then
            dHoleWidth = CInt(parHoleWidth.AsDouble * 304.8)
        End If

        Dim dBoardHeight As Double = 0
        Dim dBoardWidth As Double = 0
        ' GetBayWindows fills the board height and width. The height is used as the board's plan
        ' length and the width as its vertical depth.
        GetBayWindows(elem, dBoardHeight, dBoardWidth)

        ' The hole's bottom is the insertion elevation. The board sits directly under the hole,
        ' spanning from the hole bottom down by dBoardWidth.
        holeDownHeight = ptTemp.Point.Z * 304.8
        holeUpHeight = holeDownHeight + dHoleHeight
        BoardUpHeight = holeDownHeight
        BoardDownHeight = BoardUpHeight - dBoardWidth

        Dim dWallWidth As Double = 0
        Dim hostElem As Element = elem.Host
        ' When the host is not a wall, the wall width stays 0 and both rectangles collapse to zero
        ' depth.
        If Not hostElem Is Nothing AndAlso TypeOf hostElem Is Wall Then
            dWallWidth = CType(hostElem, Wall).Width * 304.8
        End If

        Dim dHoleLength As Double = dHoleWidth / 2
        Dim dWallThickness As Double = dWallWidth / 2
        Dim dBoardLength As Double = dBoardHeight / 2
        ' The fifth vertex repeats the first to close the outline. For example, hole width 1500,
        ' wall width 200 and base (0,0) give (-750,-100), (750,-100), (750,100), (-750,100), then
        ' back to (-750,-100).
        Dim ptRecVertex(4) As PointDouble
        ptRecVertex(0) = New PointDouble(ptBasePos.X - dHoleLength, ptBasePos.Y - dWallThickness)
        ptRecVertex(1) = New PointDouble(ptRecVertex(0).X + dHoleWidth, ptRecVertex(0).Y)
        ptRecVertex(2) = New PointDouble(ptRecVertex(1).X, ptRecVertex(1).Y + dWallWidth)
        ptRecVertex(3) = New PointDouble(ptRecVertex(0).X, ptRecVertex(2).Y)
        ptRecVertex(4) = ptRecVertex(0)

        Dim ptBoardVertex(4) As PointDouble
        ' The board rectangle uses the same wall-depth band as the hole but spans dBoardHeight
        ' along X, centred on the same base point.
        ptBoardVertex(0) = New PointDouble(ptBasePos.X - dBoardLength, ptBasePos.Y - dWallThickness)
        ptBoardVertex(1) = New PointDouble(ptBoardVertex(0).X + dBoardHeight, ptBoardVertex(0).Y)
        ptBoardVertex(2) = New PointDouble(ptBoardVertex(1).X, ptBoardVertex(1).Y + dWallWidth)
        ptBoardVertex(3) = New PointDouble(ptBoardVertex(0).X, ptBoardVertex(2).Y)
        ptBoardVertex(4) = ptBoardVertex(0)

        '旋转坐标
        Dim iIndex As Integer
        ' Both outlines are rotated about the insertion point, so their centre stays fixed while
        ' they turn to match the family's orientation.
        For iIndex = 0 To ptRecVertex.Length - 1
            ComponentMath.RotatePoint(ptRecVertex(iIndex), dRotate, ptBasePos)
        Next
        For iIndex = 0 To ptBoardVertex.Length - 1
            ComponentMath.RotatePoint(ptBoardVertex(iIndex), dRotate, ptBasePos)
        Next

        Boardobj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ptBoardVertex)

        GetBayWindowsHoleGarphy1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ptRecVertex)
    End Function

#End Region

End Class
