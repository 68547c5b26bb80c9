' Computes quantity results for an element of the current type (MemoryProperDataClass.CurType) and
' provides geometry helpers for formwork overlap areas. CalcYZQ reads size parameters from certain
' family types and builds the element's solid with GetYZQSolid1 or GetYZQSolid2. From that solid
' it takes the height, the bottom-face area and the longest bottom edge, and turns them into one
' CalcResult per class name. Each result goes into two keyed collections, which then pass through
' the item, QD and enterprise result steps. CalcYZQ reads curEle, curValue and m_doc and writes
' the shared fields upheight, downHeight and height. GetIntersectModuleNotTangent splits a solid
' against neighbouring element groups and adds each group's covered face area into accumulators
' the caller supplies.
Imports System.Windows.Markup
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CptLib
Imports RevitLib
Imports CadLib
Imports CommonLib
Imports ElevationLib
Imports NPOI.XSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel

Partial Public Class WallClass
    Inherits CPTCalc.BaoWenDecorateBase


    ''' <summary>
    ''' 研制勤
    ''' </summary>
    Private Sub CalcYZQ()
        ' Each class name returned here selects one Select Case branch below; a name that matches
        ' no branch produces no result.
        Dim proList = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colResult0 As Collection = New Collection()
        Dim colResult1 As Collection = New Collection()
        Dim strName = MemoryProperDataClass.CurType
        Dim characteristic = ""
        ' Whatever characteristic holds after AddCharacteristic is copied onto every CalcResult
        ' built in the loop.
        AddCharacteristic(curEle, characteristic)

        ' ziMu is an area in mm² and avgYZQhead a volume in mm³, both built from type parameters;
        ' they stay 0 when no branch below reads them. ziMu_volume is set only for the "底座(研制勤普通)"
        ' family.
        Dim ziMu As Double
        Dim ziMu_volume As Double
        Dim ziDdan_solid As Solid
        Dim isFamilyInstance As Boolean
        Dim yzqGraphy As CadLib.GraphicsBlock
        Dim avgYZQhead As Double


        ' Both solids are handed to GetYZQSolid1 or GetYZQSolid2; the "扣减天然砂砾石" and "扣砂浆" cases
        ' later read them and leave their result empty while they are still Nothing.
        Dim solidDynSub As Solid = Nothing '自定义扣减实体
        Dim solidDynAdd As Solid = Nothing '自定义增加实体

        If TypeOf curEle Is FamilyInstance Then
            Dim fi As FamilyInstance = curEle
            Try
                ' The family name decides isFamilyInstance. Families not named in these branches
                ' keep it False and take the GetYZQSolid2 path below.
                If CType(fi.Symbol, ElementType).FamilyName = "底座(研制勤耐耐水型)" OrElse CType(fi.Symbol, ElementType).FamilyName = "底座(研制勤1型)" Then
                    isFamilyInstance = True
                ElseIf CType(fi.Symbol, ElementType).FamilyName = "底座(研制勤普通)" Then
                    Dim a = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "a")
                    Dim a_d As Nullable(Of Double)
                    If a Is Nothing Then
                        a_d = Nothing
                    Else
                        ' Revit stores lengths in feet, so multiplying by 304.8 gives millimetres.
                        a_d = a.AsDouble * 304.8
                    End If
                    ' If the parameter is absent, .Value on an empty Nullable throws. The Catch
                    ' below swallows it, so isFamilyInstance stays False and ziMu stays 0.
                    Dim a_val As Double = a_d.Value

                    Dim b = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "b")
                    Dim b_d As Nullable(Of Double)
                    If b Is Nothing Then
                        b_d = Nothing
                    Else
                        b_d = b.AsDouble * 304.8
                    End If
                    Dim b_val As Double = b_d.Value

                    Dim c = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "c")
                    Dim c_d As Nullable(Of Double)
                    If c Is Nothing Then
                        c_d = Nothing
                    Else
                        c_d = c.AsDouble * 304.8
                    End If
                    Dim c_val As Double = c_d.Value

                    Dim d = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "d")
                    Dim d_d As Nullable(Of Double)
                    If d Is Nothing Then
                        d_d = Nothing
                    Else
                        d_d = d.AsDouble * 304.8
                    End If
                    Dim d_val As Double = d_d.Value

                    Dim e = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35546))
                    Dim e_d As Nullable(Of Double)
                    If e Is Nothing Then
                        e_d = Nothing
                    Else
                        e_d = e.AsDouble * 304.8
                    End If
                    Dim e_val As Double = e_d.Value

                    Dim f = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "底座高度")
                    Dim f_d As Nullable(Of Double)
                    If f Is Nothing Then
                        f_d = Nothing
                    Else
                        f_d = f.AsDouble * 304.8
                    End If
                    Dim f_val As Double = f_d.Value

                    ' Two rectangles summed, a×c plus b×d; e.g. a=200, c=100, b=50, d=40 gives
                    ' 20000 + 2000 = 22000 mm².
                    ziMu = a_val * c_val + b_val * d_val

                    ' The base area times the "底座高度" height gives the mm³ volume that the "面积"
                    ' case subtracts.
                    avgYZQhead = ziMu * f_val
                    ziMu_volume = ziMu * e_val

                    isFamilyInstance = True
                ElseIf CType(fi.Symbol, ElementType).FamilyName = "底座(研制勤椭圆)" Then
                    Dim a = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "底座")
                    Dim a_d As Nullable(Of Double)
                    If a Is Nothing Then
                        a_d = Nothing
                    Else
                        a_d = a.AsDouble * 304.8
                    End If
                    Dim a_val As Double = a_d.Value

                    Dim b = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "厚")
                    Dim b_d As Nullable(Of Double)
                    If b Is Nothing Then
                        b_d = Nothing
                    Else
                        b_d = b.AsDouble * 304.8
                    End If
                    Dim b_val As Double = b_d.Value

                    Dim f = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "底座高度")
                    Dim f_d As Nullable(Of Double)
                    If f Is Nothing Then
                        f_d = Nothing
                    Else
                        f_d = f.AsDouble * 304.8
                    End If
                    Dim f_val As Double = f_d.Value

                    ' For this family the area is the "底座" value times "厚"; ziMu_volume is left at
                    ' 0.
                    ziMu = a_val * b_val
                    avgYZQhead = ziMu * f_val

                    isFamilyInstance = True

                End If

            Catch ex As Exception

            End Try

            ' Reached whether or not the Try finished, so a failed parameter read falls through to
            ' GetYZQSolid2.
            If isFamilyInstance Then
                ziDdan_solid = GetYZQSolid1(curEle, solidDynSub, solidDynAdd)
            Else
                ziDdan_solid = GetYZQSolid2(curEle, solidDynSub, solidDynAdd)
            End If


        Else

            ' Elements that are not family instances always use GetYZQSolid1, but isFamilyInstance
            ' stays False for them.
            ziDdan_solid = GetYZQSolid1(curEle, solidDynSub, solidDynAdd)


        End If

        If ziDdan_solid IsNot Nothing Then
            Dim bb = ziDdan_solid.GetBoundingBox()
            ' The Min and Max of a BoundingBoxXYZ are in the box's Transform frame, so the
            ' origin's Z is added before converting feet to mm.
            upheight = (bb.Max.Z + bb.Transform.Origin.Z) * 304.8
            downHeight = (bb.Min.Z + bb.Transform.Origin.Z) * 304.8
        End If
        ' When no solid was built, upheight and downHeight keep whatever they held before, and
        ' height is derived from those values.
        height = upheight - downHeight
        Dim designThickness1 = RevitDBOClass.GetPropertyValue(curEle, "设计厚度", m_doc)
        ' An empty "设计厚度" value counts as zero thickness; otherwise the property string is
        ' converted to a number.
        Dim designThickness2 As Double = IIf(designThickness1 = "", 0, designThickness1)
        yzqGraphy = CalcGeometry2D.GetSolidLowBottomFace(ziDdan_solid)
        Dim diameter As Double = 0
        Dim boundaryCurs As Collection

        If yzqGraphy IsNot Nothing Then
            ' The bottom face is treated as a UnionBlock whose 1-based data collection holds its
            ' boundary curves.
            boundaryCurs = CType(yzqGraphy, CadLib.UnionBlock).data
            For i As Integer = 1 To boundaryCurs.Count
                Dim cur As CadLib.GraphicsBlock = boundaryCurs.Item(i)
                ' diameter ends as the longest boundary curve; e.g. edges of 400, 1200, 400 and
                ' 1200 give 1200.
                If cur.CalcLen > diameter Then
                    diameter = cur.CalcLen
                End If
            Next
        End If

        For Each classname As String In proList

            Dim cptResult1 As New CalcResult With {.characteristic =
                characteristic, .remark = GetRemark(curEle, curValue.cptClass, classname)}
            ' A branch that skips its calculation still adds this result, with formula and result
            ' left at their defaults.
            Dim cptResult2 As CalcResult = New CalcResult With {.characteristic =
                characteristic, .remark = GetRemark(curEle, curValue.cptClass, classname)}

            Dim zdydeResult As Collection = New Collection
            Select Case classname
                Case "面积", "扣金属网", "扣麻袋" '复位
                    If ziDdan_solid IsNot Nothing Then
                        If isFamilyInstance Then
                            Dim designThickness3 = yzqGraphy.CalcArea
                            ' The formula text is assembled from numbered label strings and the
                            ' values in metres, square metres or cubic metres, so it must stay in
                            ' step with the result line below it.
                            cptResult2.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) + CTDbl(designThickness3 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13424) + CTDbl(height / 1000) + _
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(25730) + CTDbl(avgYZQhead / 1000 / 1000 / 1000)
                            ' Bottom area times height, minus the base volume, then mm³ to m³;
                            ' e.g. 1,000,000 mm² × 500 mm = 0.5 m³, minus 6,600,000 mm³ (22000 ×
                            ' 300) gives 0.4934 m³.
                            cptResult2.result = (designThickness3 * height - avgYZQhead) / 1000 / 1000 / 1000
                        Else
                            ' For solids built by GetYZQSolid2 the quantity is simply the solid's
                            ' own volume, converted from cubic feet to m³.
                            Dim volumn1 As Double = ziDdan_solid.Volume * 304.8 * 304.8 * 304.8
                            cptResult2.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7666) + CTDbl(volumn1 / 1000 / 1000 / 1000)
                            cptResult2.result = volumn1 / 1000 / 1000 / 1000
                        End If

                    End If
                    ' Both collections are keyed by class name and hold the same CalcResult
                    ' object. A class name appearing twice in proList would make Add throw on the
                    ' duplicate key.
                    colResult0.Add(cptResult2, classname)
                    colResult1.Add(cptResult2, classname)
                Case "砼厚"     '复位
                    cptResult2.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5740) + CTDbl(height / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35676) + CTDbl(diameter / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(25730) + CTDbl(ziMu / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(25744)
                    ' Side area for two faces in m²: e.g. height 500, diameter 1200, ziMu 20000
                    ' gives (600000 − 20000) × 2 / 1e6 = 1.16.
                    cptResult2.result = (height * diameter - ziMu) * 2 / 1000 / 1000
                    colResult0.Add(cptResult2, classname)
                    colResult1.Add(cptResult2, classname)
                Case "模板厚"
                    cptResult2.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5776) + CTDbl(height / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35676) + CTDbl(diameter / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(25730) + CTDbl(ziMu / 1000 / 1000)
                    ' Same product as "砼厚" but counted once, so the same inputs give 0.58.
                    cptResult2.result = (height * diameter - ziMu) / 1000 / 1000
                    colResult0.Add(cptResult2, classname)
                    colResult1.Add(cptResult2, classname)

                Case "模板面积"
                    If ziDdan_solid IsNot Nothing Then
                        ' Unlike the other cases, this one adds a result only when a solid exists.
                        Dim area = yzqGraphy.CalcArea()
                        cptResult2.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) + CTDbl(area / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13424) + _
                            CTDbl(designThickness2 / 1000)
                        ' Bottom area in mm² times the design thickness in mm, converted to m³.
                        cptResult2.result = area * designThickness2 / 1000 / 1000 / 1000
                        colResult0.Add(cptResult2, classname)
                        colResult1.Add(cptResult2, classname)
                    End If
                Case "扣减天然砂砾石"
                    If solidDynSub IsNot Nothing Then
                        If isFamilyInstance Then
                            Dim bb = solidDynSub.GetBoundingBox()
                            ' This local height is the subtraction solid's own vertical extent and
                            ' is separate from the height field used by the other cases.
                            Dim height As Double = (bb.Max.Z - bb.Min.Z) * 304.8
                            Dim area = CalcGeometry2D.GetSolidLowBottomFace(solidDynSub).CalcArea
                            Dim vol = solidDynSub.Volume * 304.8 * 304.8 * 304.8
                            cptResult2.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) + CTDbl(area / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13424) + CTDbl(height / 1000) + _
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35692) + CTDbl(ziMu_volume / 1000 / 1000 / 1000)
                            ' The result is the solid's own volume; area, height and ziMu_volume
                            ' appear only in the formula text.
                            cptResult2.result = vol / 1000 / 1000 / 1000
                        Else
                            Dim vol As Double = solidDynSub.Volume * 304.8 * 304.8 * 304.8
                            cptResult2.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7666) + CTDbl(vol / 1000 / 1000 / 1000)
                            cptResult2.result = vol / 1000 / 1000 / 1000
                        End If
                    End If
                    colResult0.Add(cptResult2, classname)
                    colResult1.Add(cptResult2, classname)
                Case "扣砂浆"
                    If solidDynAdd IsNot Nothing Then
                        ' The added solid's volume, converted from cubic feet to m³.
                        Dim vol As Double = solidDynAdd.Volume * 304.8 * 304.8 * 304.8
                        cptResult2.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7666) + CTDbl(vol / 1000 / 1000 / 1000)
                        cptResult2.result = vol / 1000 / 1000 / 1000
                    End If
                    colResult0.Add(cptResult2, classname)
                    colResult1.Add(cptResult2, classname)
            End Select
        Next


        ' The order matters: both collections are first resolved in their own modes, GetQDResult
        ' then receives both together, and the enterprise step runs last on colResult1 only.
        If isQDDERule Then
            GetItemResult(colResult0, Mode.ZDYDE)
            GetItemResult(colResult1, Mode.ZDYQD)
            GetQDResult(colResult0, colResult1)
            GetEnterpriseResult(colResult1)
        End If
    End Sub

    ''' <summary>
    ''' 获取构件的顶高程和底高程
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="wall"></param>
    ''' <param name="upheight"></param>
    ''' <param name="downheight"></param>
    Public Shared Sub GetTipWallRelativeHeight(ByVal doc As Document, ByVal wall As Element, ByRef upheight As Integer, ByRef downheight As Integer)

        ' This Shared method reads the m_doc and m_app members for the absolute heights but uses
        ' the doc argument for the level lookup.
        DimensionSize.GetTipWallHeight(m_doc, m_app, wall, upheight, downheight)
        Dim level As Integer = MemoryProperDataClass.RefLevelHeight(doc, wall)
        ' Subtracting the reference level makes both heights relative to it; e.g. top 3500, bottom
        ' 0 and level 3000 give 500 and -3000.
        upheight -= level
        downheight -= level

    End Sub

    ''' <summary>
    ''' 判断两点是否距离小于指定值（比较x，y)
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <returns></returns>
    Public Shared Function IsSamePoint(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As Boolean
        ' Only X and Y are compared, each within 2 units, and Z is ignored; (0,0) against (1.5,-2)
        ' is True, against (2.1,0) is False. Non-short-circuit And evaluates both tests.
        If Math.Abs(pt1.X - pt2.X) <= 2 And Math.Abs(pt1.Y - pt2.Y) <= 2 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 计算点到执行面的距离
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    Public Function CalcPointToFaceDistance(ByVal pt As XYZ, ByVal f As Face) As Double

        ' Integer.MaxValue serves as a "no distance" result, so a caller looking for the nearest
        ' face never picks a missing input.
        If pt Is Nothing OrElse f Is Nothing Then
            Return Integer.MaxValue
        End If

        ' The normal is sampled at UV (0.5,0.5) and paired with the face's first mesh vertex, so
        ' the result is the distance to the plane through that vertex. It equals the distance to
        ' the face only where the face is planar.
        Dim vn As XYZ = f.ComputeNormal(New UV(0.5, 0.5))
        Dim vec As XYZ = f.Triangulate.Vertices(0)
        Dim vec2 As XYZ = New XYZ(vec.X - pt.X, vec.Y - pt.Y, vec.Z - pt.Z)
        ' |n·(v−p)| / |n| works for normals of any length; e.g. n=(0,0,1), v=(0,0,10), p=(5,5,4)
        ' gives 6.
        Return Math.Abs(vn.DotProduct(vec2)) / Math.Sqrt(Math.Abs(vn.X * vn.X + vn.Y * vn.Y + vn.Z * vn.Z))

    End Function

    ''' <summary>
    ''' 非相切模板被遮挡的情况
    ''' </summary>
    ''' <param name="curSolid">墙体主体实体</param>
    ''' <param name="colFace">模板相交面</param>
    ''' <param name="colInterPole">与柱子的相交面</param>
    ''' <param name="colInterWall">与墙的相交面</param>
    ''' <param name="colInterGirder">与梁的相交面</param>
    ''' <param name="colInterBoard">与板的相交面</param>
    ''' <param name="colInterLB1">与连梁1的相交面</param>
    ''' <param name="colInterLB2">与连梁2的相交面</param>
    ''' <param name="colInterQFG">与砌体墙的相交面</param>
    Public Sub GetIntersectModuleNotTangent(ByVal curSolid As Solid, ByVal colFace As Collection, ByVal colInterPole As Collection, _
    ByVal colInterWall As Collection, ByVal colInterGirder As Collection, ByVal colInterBoard As Collection, _
    ByVal colInterLB1 As Collection, ByVal colInterLB2 As Collection, ByVal colInterQFG As Collection, _
           ByRef outPoleArea As Double, ByRef outWallArea As Double, _
    ByRef outGirderArea As Double, ByRef outBoardArea As Double, _
    ByRef outLBArea As Double, ByRef outQFGArea As Double, ByRef col3DCheckId As Collection, calcItem As String)
        ' With no faces, or with no intersecting elements in any group, the method returns early
        ' and leaves every output area unchanged.
        If colFace Is Nothing Then
            Exit Sub
        End If

        If (colInterPole Is Nothing OrElse colInterPole.Count = 0) AndAlso (colInterWall Is Nothing OrElse colInterWall.Count = 0) AndAlso _
        (colInterGirder Is Nothing OrElse colInterGirder.Count = 0) AndAlso (colInterBoard Is Nothing OrElse colInterBoard.Count = 0) AndAlso
        (colInterLB1 Is Nothing OrElse colInterLB1.Count = 0) AndAlso (colInterLB2 Is Nothing OrElse colInterLB2.Count = 0) AndAlso
        (colInterQFG Is Nothing OrElse colInterQFG.Count = 0) Then
            Exit Sub
        End If
        Dim solid As Solid = curSolid
        ''拆分实体
        Dim dt = New Collection
        Dim interPDataPole As New List(Of CptLib.SolidInfo)
        Dim diffPDataPole As New List(Of CptLib.SolidInfo)
        ' Each call splits the same solid against one group's elements into intersecting and
        ' remaining parts. dt is shared across all calls, so everything it collects reaches
        ' AddErrorInfo at the end.
        GetInterAndDiffSolid(solid, colInterPole, interPDataPole, diffPDataPole, dt, False)

        Dim interPDataWall As New List(Of CptLib.SolidInfo)
        Dim diffPDataWall As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(solid, colInterWall, interPDataWall, diffPDataWall, dt, False)

        Dim interPDataGirder As New List(Of CptLib.SolidInfo)
        Dim diffPDataGirder As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(solid, colInterGirder, interPDataGirder, diffPDataGirder, dt, False)

        Dim interPDataBoard As New List(Of CptLib.SolidInfo)
        Dim diffPDataBoard As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(solid, colInterBoard, interPDataBoard, diffPDataBoard, dt, False)

        Dim interPDataLB1 As New List(Of CptLib.SolidInfo)
        Dim diffPDataLB1 As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(solid, colInterLB1, interPDataLB1, diffPDataLB1, dt, False)

        Dim interPDataLB2 As New List(Of CptLib.SolidInfo)
        Dim diffPDataLB2 As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(solid, colInterLB2, interPDataLB2, diffPDataLB2, dt, False)

        Dim interPDataQFG As New List(Of CptLib.SolidInfo)
        Dim diffPDataQFG As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(solid, colInterQFG, interPDataQFG, diffPDataQFG, dt, False)
        '拆分实体

        ''拆分面
        Dim curAxisX As Line = Nothing
        Dim curAxisY As Line = Nothing
        Dim curOriginPt As XYZ = Nothing
        Dim curVectorX As XYZ = Nothing
        Dim curVectorY As XYZ = Nothing
        Dim cur_Px As Double = 0
        Dim cur_Py As Double = 0
        Dim curXyzRef As String = "RefPoint"

        ' One AxisInformation object is reused for every face, and its fields are overwritten
        ' before each face is converted.
        Dim curAxisInfo As New MTJClass.AxisInformation


        For Each fa As Face In colFace

            Dim isSecBd As Boolean = False
            ' A normal with Z near +1 or -1 marks a horizontal face. Such faces are flattened
            ' without the local axes; all other faces use the frame computed next.
            If Math.Abs(fa.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse _
                Math.Abs(fa.ComputeNormal(New UV(0.5, 0.5)).Z - (-1)) < PRECISION Then
                isSecBd = True
            End If

            ' Faces for which no local coordinate frame can be built are skipped entirely.
            If CalcGeometry3D.GetRelativeCoordinate(fa, curAxisX, curAxisY, curOriginPt, curVectorX, curVectorY, curXyzRef) = False Then
                Continue For
            Else
                curAxisInfo.axisX = curAxisX
                curAxisInfo.axisY = curAxisY
                curAxisInfo.originPt = curOriginPt
                curAxisInfo.vectorX = curVectorX
                curAxisInfo.vectorY = curVectorY
                ' cur_Px and cur_Py are never changed, so both reference offsets are always 0.
                curAxisInfo.yRef = cur_Py
                curAxisInfo.xRef = cur_Px
                curAxisInfo.xyzRef = curXyzRef
            End If

            Dim ato_array As CptLib.GraphicsWithHole() = Nothing
            If isSecBd Then
                CalcTransform.TransformFaceToAreaGraphy(fa, ato_array)
            Else
                CalcTransform.TransformFaceToAreaGraphy(fa, curAxisInfo, ato_array)
            End If
            If ato_array Is Nothing Then
                Continue For
            End If
            For Each gh As CptLib.GraphicsWithHole In ato_array
                ' colParam collects the covering shapes from each group, tagged with a priority
                ' code from 1 to 6. LB1 and LB2 both use code 5.
                Dim colParam As List(Of CptLib.BasicOverObjClass1) = Nothing
                '获取不与模板相切遮挡柱子、墙、梁、板、连梁1、2的面

                GetAreaGraphyParam(gh, fa, isSecBd, diffPDataPole, interPDataPole, curAxisInfo, 1, colParam)
                GetAreaGraphyParam(gh, fa, isSecBd, diffPDataWall, interPDataWall, curAxisInfo, 2, colParam)
                GetAreaGraphyParam(gh, fa, isSecBd, diffPDataGirder, interPDataGirder, curAxisInfo, 3, colParam)
                GetAreaGraphyParam(gh, fa, isSecBd, diffPDataBoard, interPDataBoard, curAxisInfo, 4, colParam)
                GetAreaGraphyParam(gh, fa, isSecBd, diffPDataLB1, interPDataLB1, curAxisInfo, 5, colParam)
                GetAreaGraphyParam(gh, fa, isSecBd, diffPDataLB2, interPDataLB2, curAxisInfo, 5, colParam)
                GetAreaGraphyParam(gh, fa, isSecBd, diffPDataQFG, interPDataQFG, curAxisInfo, 6, colParam)


                ' A face piece with nothing covering it contributes no area.
                If colParam Is Nothing OrElse colParam.Count = 0 Then
                    Continue For
                End If

                ' The face piece itself goes in with priority 0, ranking below every covering
                ' group's code.
                Dim beiZuDanVw As New CptLib.BasicOverObjClass1
                beiZuDanVw.priority = 0
                beiZuDanVw.obj = gh

                Dim coll_overObj As List(Of CptLib.BasicOverObjClass) = Nothing
                ' coll_overObj receives the overlap pieces, each tagged with the priority of the
                ' group that covers it.
                GetModuleOverObj(beiZuDanVw, colParam, coll_overObj)

                If coll_overObj Is Nothing OrElse coll_overObj.Count = 0 Then
                    Continue For
                End If

                For Each co As CptLib.BasicOverObjClass In coll_overObj
                    Dim overObjArea As Double = co.obj.CalcArea
                    Select Case co.priority
                        Case 1
                            ' Areas are added to the ByRef totals and never reset here, so the
                            ' caller must zero them first. Code 5 merges both link-beam groups
                            ' into outLBArea.
                            outPoleArea = outPoleArea + overObjArea
                        Case 2
                            outWallArea = outWallArea + overObjArea
                        Case 3
                            outGirderArea = outGirderArea + overObjArea
                        Case 4
                            outBoardArea = outBoardArea + overObjArea
                        Case 5
                            outLBArea = outLBArea + overObjArea
                        Case 6
                            outQFGArea = outQFGArea + overObjArea
                    End Select
                    ' Each covering element's id is recorded once, keyed by its string form;
                    ' col3DCheckId must already exist when the method is called.
                    If Not col3DCheckId.Contains(co.id.ToString) Then
                        col3DCheckId.Add(co.id, co.id.ToString)
                    End If
                Next

            Next
        Next
        '增加构件错误信息
        AddErrorInfo(Me.curEle, dt, calcItem)
        Exit Sub
    End Sub

End Class
