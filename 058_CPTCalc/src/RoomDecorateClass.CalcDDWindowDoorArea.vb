' Calculates, for one wall, how much of its hosted doors, windows and openings falls inside a
' vertical band and a given outline, either as a summed area with a text formula or as a list of
' MCDInfo records. Both methods walk the collection the same way: an IsCross test against the band
' held in lineDecoUpHeight and lineDecoDownHeight, a plan check that the element lies within half
' the wall thickness of the wall's line graph, a move onto the wall middle line with
' MoveMCDEdgeToMid1, and an intersection with crossObj. They share the class fields m_doc, m_app
' and curEle, which must be set before either is called.
Imports Autodesk.Revit.DB
Imports CPTCalc.PubModule
Imports GraphicsMathLib
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports CADLib
Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase




    ''' <summary>
    ''' 计算门窗的面积
    ''' </summary>
    ''' <param name="colCrossMCD">相交的窗</param>
    ''' <param name="wallElem">墙对象</param>
    ''' <param name="crossObj">与顶面相交的轮廓</param>
    ''' <returns>窗的面积</returns>
    ''' <remarks></remarks>
    Private Function CalcDDWindowDoorArea(ByVal colCrossMCD As Collection, ByVal wallElem As Element, ByVal crossObj As CadLib.GraphicsBlock, _
                                   ByRef doorWindowParam As Collection, _
                                   ByVal ddHeight As Double, ByRef formula As String) As Double
        ' An empty or missing collection returns 0 and leaves formula untouched.
        CalcDDWindowDoorArea = 0
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            CalcDDWindowDoorArea = 0
            Exit Function
        End If
        '门:mj窗:cj洞口dk
        '窗
        Dim cjFormula As String = ""
        Dim mjFormula As String = ""
        Dim dkFormula As String = ""


        Dim curDDHeight As Double = 0
        ' Only the third output is kept: curDDHeight holds the value read from curEle, the current
        ' element, not from wallElem.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, 0, curDDHeight)
        ' Revit stores lengths in feet, so multiplying by 304.8 gives millimetres; half of this is
        ' the plan tolerance used below.
        Dim wallWidth As Double = CType(wallElem, Wall).Width * 304.8
        Dim linegraph As CADLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallElem)
        Dim ddHeightTemp As Integer = 0
        Dim ddHeightDown As Integer = 0
        ddHeightTemp = lineDecoUpHeight
        ddHeightDown = lineDecoDownHeight
        ' Collection is 1-based, so the loop runs 1 to Count.
        For i As Integer = 1 To colCrossMCD.Count
            Dim cWall As Element = Nothing
            ' For a family instance the host element is used as the reference for the height
            ' offset; an Opening is used as its own reference.
            If TypeOf colCrossMCD(i) Is FamilyInstance Then
                cWall = CType(colCrossMCD(i), FamilyInstance).Host
            ElseIf TypeOf colCrossMCD(i) Is Opening Then
                cWall = CType(colCrossMCD(i), Opening)
            End If
            Dim cHeight As Integer = 0
            Dim colHeight As Integer = 0
            MemoryProperDataClass.GetMCDRealUDHeight(m_doc, colCrossMCD(i), cHeight, colHeight)

            Dim iret As Integer = 0
            ' First filter: only elements whose height range meets the band pass; iret is reused
            ' for the second test.
            If IsCross(ddHeightTemp, ddHeightDown, cHeight, colHeight, iret) Then
                If cWall IsNot Nothing Then
                    Dim crossLct As CADLib.GraphicsBlock = Nothing
                    If TypeOf colCrossMCD(i) Is Opening Then
                        crossLct = BaseGraphy.ConstructHoleLocation(m_doc, colCrossMCD(i))
                    Else
                        crossLct = BaseGraphy.ConstructDoorWindowLocation(m_doc, colCrossMCD(i))
                    End If
                    If crossLct IsNot Nothing Then
                        ' With no line graph the distance check is skipped and every located
                        ' element is accepted.
                        If linegraph Is Nothing OrElse BaseGraphy.GetTowObjDist(crossLct, linegraph) <= wallWidth / 2 Then
                            '移动相交的构件到构件的中线
                            Dim newBolck As CADLib.GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, wallElem, crossLct)
                            Dim crossPartObj As CADLib.GraphicsBlock = Nothing
                            ' The part of the moved location that lies inside crossObj gives the
                            ' horizontal length that counts; a null or zero-length result skips
                            ' the element.
                            crossPartObj = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(newBolck, crossObj)

                            If crossPartObj IsNot Nothing AndAlso crossPartObj.CalcLen > 0 Then
                                Dim dbcjHeight As Double = 0
                                Dim colHeight2 As Double = 0
                                Dim dbcjLen As Double = 0
                                Dim dbcjWidth As Double = 0
                                Dim IsWindowOrDoor = String.Empty

                                dbcjLen = crossPartObj.CalcLen
                                MemoryProperDataClass.GetMCDWH(m_doc, colCrossMCD(i), 0, dbcjWidth)
                                Dim cRealHeight As Integer = 0
                                MemoryProperDataClass.GetMCDRealUDHeight(m_doc, colCrossMCD(i), 0, cRealHeight)
                                If Not cWall Is Nothing Then
                                    Dim wHeight As Integer = 0
                                    MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, cWall, 0, wHeight)
                                    ' Heights are made relative to the reference element, e.g.
                                    ' cRealHeight 900 with wHeight 0 gives dbcjHeight 900.
                                    dbcjHeight = cRealHeight - wHeight
                                    colHeight2 = curDDHeight - wHeight
                                End If
                                '判断是窗还是门
                                IsWindowOrDoor = MemoryProperDataClass.GetComponentClassName(colCrossMCD(i), m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))

                                iret = 0
                                ' The element span runs from dbcjHeight up to dbcjHeight plus the
                                ' second GetMCDWH output, e.g. 900 to 2400, and is tested against
                                ' ddHeight and colHeight2.
                                If IsCross(ddHeight, colHeight2, dbcjHeight + dbcjWidth, dbcjHeight, iret) Then
                                    '判段与天棚都能相交的,才是天棚需要计算的东东
                                    If iret >= 0 Then
                                        ' The value IsCross wrote into iret is taken as the
                                        ' overlapping height, e.g. length 1500 and iret 900 add
                                        ' 1,350,000 to the result.
                                        CalcDDWindowDoorArea += iret * dbcjLen
                                        If IsWindowOrDoor = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6828) Then      '窗
                                            ' Each entry stores length and height divided by 1000,
                                            ' e.g. 1.5 and 0.9, followed by a closing piece.
                                            cjFormula = cjFormula & CTDbl(dbcjLen / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6730) & CTDbl(iret / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)

                                        ElseIf IsWindowOrDoor = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6718) Then   '门
                                            mjFormula = mjFormula & CTDbl(dbcjLen / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6730) & CTDbl(iret / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                        ElseIf IsWindowOrDoor = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6724) Then   '洞口
                                            dkFormula = dkFormula & CTDbl(dbcjLen / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6730) & CTDbl(iret / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                        End If

                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next i

        ' The Substring call drops the last character of the joined entries before the prefix and
        ' suffix are added.
        If cjFormula IsNot Nothing And cjFormula.Length > 0 Then
            cjFormula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5982) + cjFormula.Substring(0, cjFormula.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
        End If

        If mjFormula IsNot Nothing And mjFormula.Length > 0 Then
            mjFormula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16478) + mjFormula.Substring(0, mjFormula.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
        End If

        If dkFormula IsNot Nothing And dkFormula.Length > 0 Then
            dkFormula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16492) + dkFormula.Substring(0, dkFormula.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
        End If

        ' Formula text is appended to what the caller passed in, never replacing it; the area sum
        ' is the return value.
        formula = formula & cjFormula & mjFormula & dkFormula
    End Function
    ''' <summary>
    ''' 获取窗的所有图元
    ''' </summary>
    ''' <param name="colCrossMCD">相交的窗门</param>
    ''' <param name="wallElem">墙对象</param>
    ''' <param name="crossObj">与顶面相交的轮廓</param>
    ''' <param name="windowParam">窗的参数</param>
    ''' <remarks></remarks>
    Private Sub GetWindowParam(ByVal colCrossMCD As Collection, ByVal wallElem As Element, ByVal crossObj As CADLib.GraphicsBlock, _
                               ByRef windowParam As Collection)
        ' Nothing is added to windowParam for an empty collection; the caller's collection must
        ' already exist because items are added to it.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Exit Sub
        End If

        Dim ddHeightTemp As Integer = 0
        Dim ddHeightDown As Integer = 0
        ddHeightTemp = lineDecoUpHeight
        ddHeightDown = lineDecoDownHeight
        Dim wallWidth As Double = CType(wallElem, Wall).Width * 304.8
        Dim linegraph As CADLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallElem)
        '门:mj窗:cj洞口dk
        Dim curDDHeight As Integer = 0
        Dim DownHeight As Integer = 0
        ' Here both outputs are kept, and curDDHeight becomes the base subtracted from element
        ' heights below.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, DownHeight, curDDHeight)
        For i As Integer = 1 To colCrossMCD.Count
            Dim cWall As Element = Nothing
            If TypeOf colCrossMCD(i) Is FamilyInstance Then
                cWall = CType(colCrossMCD(i), FamilyInstance).Host
            ElseIf TypeOf colCrossMCD(i) Is Opening Then
                cWall = CType(colCrossMCD(i), Opening)
            End If
            Dim cHeight As Integer = 0
            Dim colHeight As Integer = 0
            ' Outputs land in colHeight then cHeight, and IsCross receives them in that same
            ' order.
            MemoryProperDataClass.GetMCDRealUDHeight(m_doc, colCrossMCD(i), colHeight, cHeight)
            Dim iret As Integer = 0

            If IsCross(ddHeightTemp, ddHeightDown, colHeight, cHeight, iret) Then
                ' Unlike the area method, a Wall item is also accepted even though it yields no
                ' host reference.
                If cWall IsNot Nothing OrElse TypeOf colCrossMCD(i) Is Wall Then
                    Dim crossLct As CADLib.GraphicsBlock = Nothing
                    If TypeOf colCrossMCD(i) Is Wall Then
                        ' Walls get their location from Graphics2D, openings and family instances
                        ' from BaseGraphy.
                        crossLct = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, colCrossMCD(i))
                    ElseIf TypeOf colCrossMCD(i) Is Opening Then
                        crossLct = BaseGraphy.ConstructHoleLocation(m_doc, colCrossMCD(i))
                    Else
                        crossLct = BaseGraphy.ConstructDoorWindowLocation(m_doc, colCrossMCD(i))
                    End If
                    If crossLct IsNot Nothing Then
                        If linegraph Is Nothing OrElse BaseGraphy.GetTowObjDist(crossLct, linegraph) <= wallWidth / 2 Then
                            '移动相交的构件到构件的中线
                            Dim newBolck As CADLib.GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, wallElem, crossLct)
                            Dim crossPartObj As CADLib.GraphicsBlock = Nothing
                            crossPartObj = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(newBolck, crossObj)

                            If crossPartObj IsNot Nothing AndAlso crossPartObj.CalcLen > 0 Then
                                Dim dbcjHeight As Double = 0
                                Dim dbcjLen As Double = 0
                                Dim dbcjWidth As Double = 0
                                Dim IsWindowOrDoor = String.Empty

                                dbcjLen = crossPartObj.CalcLen
                                MemoryProperDataClass.GetMCDWH(m_doc, colCrossMCD(i), 0, dbcjWidth)
                                Dim cRealHeight As Integer = 0


                                MemoryProperDataClass.GetMCDRealUDHeight(m_doc, colCrossMCD(i), 0, cRealHeight)
                                If Not cWall Is Nothing Then
                                    Dim wHeight As Integer = 0
                                    MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, cWall, 0, wHeight)
                                    ' Height is measured from curDDHeight, not from the host; for
                                    ' a Wall item cWall stays Nothing and ctdownHeight stays 0.
                                    dbcjHeight = cRealHeight - curDDHeight
                                End If
                                '判断是窗还是门

                                IsWindowOrDoor = MemoryProperDataClass.GetComponentClassName(colCrossMCD(i), m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                                ' One record per element that passes all filters, carrying the
                                ' intersected length as width and the second GetMCDWH output as
                                ' height.
                                Dim oMCD As New MCDInfo
                                oMCD.ctdownHeight = dbcjHeight
                                oMCD.width = dbcjLen
                                oMCD.height = dbcjWidth
                                oMCD.isWindowOrDoor = IsWindowOrDoor
                                ' The element id is stored as its integer value so the record can
                                ' be matched back to the model element.
                                oMCD.Id = CType(colCrossMCD(i), Element).Id.IntegerValue
                                windowParam.Add(oMCD)


                            End If
                        End If
                    End If
                End If
            End If
        Next i

    End Sub

End Class
