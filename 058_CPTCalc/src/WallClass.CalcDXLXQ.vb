' Extends the partial WallClass with one quantity routine and several wall helpers. CalcDXLXQ
' reads the current element's geometry, thickness and elevation properties into class fields and a
' characteristic string. It computes one CalcResult per applicable class name and optionally
' passes the two result collections through the rule-based result steps. The other helpers each do
' one job: pick a wall thickness, sum compound-layer widths on either side of the structure core,
' pick support or top/bottom elevations by class name, and collect heights where openings meet the
' wall at given points. They share the document, current element and height fields held by the
' class.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib.CADOper
Imports CadLib.CADShape
Imports System.Math
Imports RevitLib.RevitClass
Imports RevitLib.RevitDBOClass
Imports CptLib
Imports CadLib
Imports RevitLib
Imports BaseControlLib
Imports Autodesk.Revit.DB.Architecture
Imports RevitTranCxSolid
Imports CadLib.CADGeometry
Imports CptDataBase
Imports Graphics2DLib.UnitConversion
Imports ComponentLib.ComponentOper
Imports CadLib.PointDouble
Imports System.Windows.Forms.TreeListView
Imports ProjectXmlAndImge
Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "吊顶"

    ''' <summary>
    ''' 吊顶
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcDXLXQ()
        ' The location curve is extended against the walls in colWall first, so curLen below is
        ' measured on the extended line rather than the raw wall curve.
        CurGraphy = GetExtendWallLocation1(CurGraphy, curEle, colWall)

        Dim lsFace As New List(Of Face)
        Dim solid As Solid = GetWallSolid(curEle, ply, isRectWall)
        Dim colSide As Collection = GetWallSideObj(curEle, False)
        ' Must run after GetWallSideObj because it consumes colSide; the solid and side list are
        ' built before any quantity is calculated.
        GetTWallModuleSolid(curEle, colSide, isRectWall)

        Dim colClassname As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colCalcValue As New Collection
        Dim colBaseCalc As New Collection
        Dim colAppliedItem As Collection = GetAppliedCountItem()
        ' curLen is an Integer in millimetres, so fractional millimetres of the extended curve are
        ' dropped before any result is computed.
        Dim curLen As Integer = CurGraphy.CalcLen() '单位mm

        Dim iTqdId As Integer = -1, iCountType As Integer = -1
        Dim strTqdchar As String = String.Empty, strFmType As String = ""
        GetTQD(curEle, DXLJCPMC, iTqdId, iCountType, strTqdchar, strFmType)
        Dim bIsMs As Boolean = IsMs(strTqdchar)
        Dim characteristic As String = ""
        AddCharacteristic(curEle, characteristic)
        ' The characteristic text is built up in order: element data first, then the TQD data from
        ' GetTQD, then type name, thickness and locating line. The result's description therefore
        ' follows this sequence.
        AddTQDCharacteristic(iTqdId, iCountType, bIsMs, strFmType, characteristic)

        Dim doorType As String = GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), "族与类型", m_doc)
        AddCharacteristic("族名称", doorType, characteristic)
        AddCharacteristic("壁厚1", CTDbl(ply / 1000), characteristic)
        ' Only polyline and arc locations add a locating-line entry; any other graphic type leaves
        ' it out.
        If TypeOf (CurGraphy) Is PolyLineBlock Then
            AddCharacteristic("定位线", "沿轴线", characteristic)
        ElseIf TypeOf (CurGraphy) Is ArcBlock Then
            AddCharacteristic("定位线", "弧心距", characteristic)
        End If
        AddAnnotation(curEle, characteristic)

        Dim luBoardHeigh As Double = 0
        Dim luBoardCal As String = ""
        Dim topDeclDouble As Double = 0
        Dim valueStr As String = GetPropertyValue(curEle, "底板标高离室内地坪高差(m)", m_doc)

        ' A non-numeric or empty property value falls back to 0. Numeric values are taken in
        ' metres and scaled by 1000 to millimetres, e.g. "0.5" becomes 500.
        If IsNumeric(valueStr) Then
            luBoardHeigh = CDbl(valueStr) * 1000
        Else
            luBoardHeigh = 0
        End If

        luBoardCal = GetPropertyValue(curEle, "顶标高取值", m_doc)
        ' The same property can hold one of two keywords or a number. The first keyword uses the
        ' room's floor level scaled by 1000, minus downHeight; the second uses the wall height as
        ' is.
        If luBoardCal = "室净高" Then
            topDeclDouble = GetZrdpbg * 1000 - downHeight
        ElseIf luBoardCal = "墙实高" Then
            topDeclDouble = height
        Else
            Dim topDeclaredOrdinate As Double = 0
            ' Reached only when the value is neither keyword, so it is read again and treated as
            ' an elevation; the implicit string-to-Double conversion applies.
            valueStr = GetPropertyValue(curEle, "顶标高取值", m_doc)
            If IsNumeric(valueStr) Then
                topDeclaredOrdinate = valueStr
            Else
                topDeclaredOrdinate = 0
            End If
            topDeclDouble = topDeclaredOrdinate - downHeight
        End If
        ' Clamped so that a top level below the wall base gives a zero result instead of a
        ' negative one.
        If topDeclDouble < 0 Then topDeclDouble = 0


        For Each classname As String In colClassname
            ' Only class names that also appear in the applied items are calculated; the rest
            ' produce no entry at all.
            If colAppliedItem.Contains(classname) Then
                Dim colDedect As New Collection
                Dim calcValue As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, classname)}
                Dim BaseCalcValue As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, classname)}
                Select Case classname
                    Case "面积"
                        calcValue.formula = "长度" & CTDbl(curLen / 1000) & "*" & "壁厚" & CTDbl(ply / 1000) & "*(" & CTDbl(height / 1000) & "+" & CTDbl(luBoardHeigh / 1000) & ")"
                        ' Length, thickness and total height are all in millimetres, so dividing
                        ' by 1000 three times gives cubic metres. For example, 6000 × 200 × (3000
                        ' + 500) / 1e9 = 4.2, shown as 6*0.2*(3+0.5).
                        calcValue.result = curLen * ply * (height + luBoardHeigh) / 1000 / 1000 / 1000

                        ' Deductions are checked against calcValue before it is stored, so the
                        ' stored entry already reflects them.
                        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, classname, calcValue)

                        ' Collection keys must be unique, so a class name repeated in colClassname
                        ' would make Add throw. The same calcValue goes into both the quantity and
                        ' base collections.
                        colCalcValue.Add(calcValue, classname)
                        colBaseCalc.Add(calcValue, classname)
                    Case "含保温的顶棚面"
                        calcValue.formula = "长度" & CTDbl(curLen / 1000) & "*" & "壁厚" & CTDbl(ply / 1000) & "*" & "顶标高" & CTDbl(topDeclDouble / 1000)
                        ' Same as the area case, but the height comes from topDeclDouble instead
                        ' of height plus the bottom-slab offset.
                        calcValue.result = curLen * ply * topDeclDouble / 1000 / 1000 / 1000

                        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, classname, calcValue)

                        colCalcValue.Add(calcValue, classname)
                        colBaseCalc.Add(calcValue, classname)
                    Case "壁厚"
                        calcValue.formula = "壁厚" & CTDbl(ply / 1000)
                        calcValue.result = ply / 1000

                        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, classname, calcValue)

                        colCalcValue.Add(calcValue, classname)
                        colBaseCalc.Add(calcValue, classname)
                    Case "墙高"
                        calcValue.formula = "顶标高" & CTDbl(height / 1000)
                        calcValue.result = height / 1000

                        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, classname, calcValue)

                        colCalcValue.Add(calcValue, classname)
                        colBaseCalc.Add(calcValue, classname)
                    Case "长度"
                        calcValue.formula = "长度" & CTDbl(curLen / 1000)
                        calcValue.result = curLen / 1000

                        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, classname, calcValue)

                        colCalcValue.Add(calcValue, classname)
                        colBaseCalc.Add(calcValue, classname)
                End Select
            End If
        Next

        ' The collections exist only inside this method, so without this rule flag the computed
        ' results are not passed on. The order matters: ZDYDE on the quantity set, then ZDYQD on
        ' the base set, then both combined, then the enterprise step on the base set.
        If isQDDERule Then
            GetItemResult(colCalcValue, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colBaseCalc, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colCalcValue, colBaseCalc)
            GetEnterpriseResult(colBaseCalc)
        End If
    End Sub


#End Region


    Private Function DistinguishWallPly(ByVal wall As Element, ByVal classname As String) As Double
        Dim ReturnValue As Double = 0
        ' For this class name the instance width is used: Revit stores Width in feet, and ×304.8
        ' gives millimetres. A non-Wall element returns 0; every other class name uses the
        ' type-based thickness.
        If classname = "现浇板装修分界线" Then
            If TypeOf wall Is Wall Then
                ReturnValue = CType(wall, Wall).Width * 304.8
            End If
        Else
            ReturnValue = GetWallPlyByType(m_doc, wall)
        End If
        Return ReturnValue
    End Function


#Region "删除"

    ''' <summary>
    ''' Adds to LeftPly and RightPly instead of assigning them, so callers must pass zeroed values
    ''' to get the sums for this wall alone.
    ''' </summary>
    Public Shared Function GetOutLineWall(ByVal doc As Document, ByVal elem As Element, ByRef LeftPly As Double, ByRef RightPly As Double)

        If TypeOf elem Is Wall Then
            Dim IsPlyFlag As Boolean = True
            Dim LeftWallPlyCol As Collection = New Collection
            Dim RightwallPlyCol As Collection = New Collection
            If TypeOf elem Is Wall Then
                Dim wallType As CompoundStructure = CType(doc.GetElement(elem.GetTypeId()), WallType).GetCompoundStructure
                If Not wallType Is Nothing Then
                    Dim layers As IList(Of CompoundStructureLayer) = wallType.GetLayers
                    If layers Is Nothing Or layers.Count = 0 Then
                    Else
                        For Each tempPly As CompoundStructureLayer In layers
                            ' Non-structure layers before the first Structure layer count toward
                            ' the left side, and those after it count toward the right. Structure
                            ' layers are never added. For example, layers 20 | structure 200 | 15
                            ' give Left 20 and Right 15, in the units Width returns.
                            If MaterialFunctionAssignment.Structure <> tempPly.Function AndAlso IsPlyFlag <> False Then
                                LeftWallPlyCol.Add(tempPly.Width)
                            ElseIf MaterialFunctionAssignment.Structure <> tempPly.Function AndAlso IsPlyFlag = False Then
                                RightwallPlyCol.Add(tempPly.Width)
                            Else
                                IsPlyFlag = False
                            End If
                        Next
                    End If
                End If

            End If
            If Not LeftWallPlyCol Is Nothing Then
                For Each objLeftLayerPly As Double In LeftWallPlyCol
                    LeftPly += objLeftLayerPly
                Next
            End If

            If Not RightwallPlyCol Is Nothing Then
                For Each objRightLayerPly As Double In RightwallPlyCol
                    RightPly += objRightLayerPly
                Next
            End If
        End If
    End Function
#End Region


    Private Function DistinguishWallSupportPoint(ByVal classname As String, ByVal colCrossFloor As Collection, ByVal colCrossMtj As Collection) As Double
        Dim ReturnValue As Double = 0
        ' The two excluded class names return 0 without any elevation lookup.
        If classname <> "外墙" AndAlso classname <> "幕墙" Then
            ReturnValue = Elevation.GetWallSupportingPointElevation(m_doc, m_app, curEle, listProjectLevel, colCrossFloor, colCrossMtj)
        End If
        Return ReturnValue
    End Function


    Private Sub DistinguishWallUpDownheight(ByVal classname As String, ByRef uHeight As Double, ByRef dHeight As Double)
        ' For the excluded class name, uHeight and dHeight keep whatever values the caller passed
        ' in.
        If classname <> "外墙" Then
            GetWallAbsoluteUDHeight(m_doc, curEle, uHeight, dHeight)
        End If
    End Sub


    Private Sub DoorWindowStayWall1(ByVal colCrossMCD As Collection, ByVal crossPs() As PointDouble, ByRef height() As Integer, ByRef isStayWall As Boolean)
        ' Empty or missing input returns at once, leaving height and isStayWall untouched.
        If crossPs Is Nothing OrElse crossPs.Length = 0 OrElse colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Return

        Dim colHeightPoints As New Collection
        For pi As Integer = 0 To crossPs.Length - 1
            For mi As Integer = 1 To colCrossMCD.Count

                Dim mcdHost As Autodesk.Revit.DB.Element = Nothing
                If TypeOf (colCrossMCD(mi)) Is Autodesk.Revit.DB.FamilyInstance Then
                    mcdHost = DirectCast(colCrossMCD(mi), Autodesk.Revit.DB.FamilyInstance).Host
                ElseIf TypeOf (colCrossMCD(mi)) Is Autodesk.Revit.DB.Opening Then
                    mcdHost = DirectCast(colCrossMCD(mi), Autodesk.Revit.DB.Opening).Host
                End If

                ' Only family instances and openings that have a host are considered; any other
                ' item in the collection is skipped.
                If mcdHost Is Nothing Then
                    Continue For
                End If

                Dim mcdBegCadLine As GraphicsBlock = Nothing
                If TypeOf (colCrossMCD.Item(mi)) Is Autodesk.Revit.DB.Opening Then
                    mcdBegCadLine = ConstructHoleLocation(m_doc, colCrossMCD.Item(mi))
                Else
                    mcdBegCadLine = ConstructDoorWindowLocation(m_doc, colCrossMCD.Item(mi))
                End If

                If mcdBegCadLine Is Nothing Then
                    Continue For
                End If
                Dim mcdBegPt As CadLib.PointDouble = Nothing
                Dim mcdEndPt As CadLib.PointDouble = Nothing
                mcdBegCadLine.GetBegEndPoint(mcdBegPt, mcdEndPt)
                ' An opening counts for this point only when its location line starts or ends
                ' exactly on it.
                If Not IsSamePoint(mcdBegPt, crossPs(pi)) AndAlso Not IsSamePoint(mcdEndPt, crossPs(pi)) Then
                    Continue For
                End If

                Dim mcdDownHeight As Integer = 0
                Dim mcdHeadHeight As Integer = 0
                GetMCDRealUDHeight(m_doc, colCrossMCD.Item(mi), mcdDownHeight, mcdHeadHeight)
                Dim crossHeight As Integer = 0

                ' The opening's bottom-to-head range is overlapped with the wall's
                ' downHeight..upheight range. Openings with no overlap, or a zero-length overlap,
                ' are ignored.
                If Not IsCross(upheight, downHeight, mcdDownHeight, mcdHeadHeight, crossHeight) Then Continue For
                If crossHeight = 0 Then Continue For

                If colHeightPoints.Count = 0 Then
                    Dim pt As New HeightPoint
                    pt.height = crossHeight
                    pt.pt = crossPs(pi)
                    colHeightPoints.Add(pt)
                Else
                    ' Each point keeps one entry whose height is the sum of all overlaps found
                    ' there. For example, a door overlapping 2100 and an opening overlapping 900
                    ' at the same point give a single entry of 3000.
                    Dim isSamePt As Boolean = False
                    Dim sampHeightPt As New HeightPoint
                    Dim sampPtIndex As Integer = 0
                    For i As Integer = 1 To colHeightPoints.Count
                        If IsSamePoint(colHeightPoints(i).pt, crossPs(pi)) Then
                            Dim newHeight As Double = colHeightPoints(i).height + crossHeight
                            Dim samePoint As PointDouble = colHeightPoints(i).pt
                            sampHeightPt.height = newHeight
                            sampHeightPt.pt = samePoint
                            sampPtIndex = i
                            isSamePt = True
                            Exit For
                        End If
                    Next

                    If Not isSamePt Then
                        Dim pt As New HeightPoint
                        pt.height = crossHeight
                        pt.pt = crossPs(pi)
                        colHeightPoints.Add(pt)
                    Else
                        ' The old entry is removed and replaced by a new one, which moves the
                        ' accumulated point to the end of the collection.
                        colHeightPoints.Remove(sampPtIndex)
                        colHeightPoints.Add(sampHeightPt)
                    End If
                End If
                ' Set once any opening contributes, even if other points yield nothing.
                isStayWall = True
            Next
        Next

        If colHeightPoints.Count <= 0 Then Exit Sub

        ' The array grows by one slot per point, with existing contents of height kept. Per-point
        ' sums are appended in collection order, starting from a one-element array when height is
        ' Nothing.
        For Each ptHeight As HeightPoint In colHeightPoints
            If height Is Nothing Then
                ReDim Preserve height(0)
            Else
                ReDim Preserve height(height.Length)
            End If
            height(height.Length - 1) = ptHeight.height
        Next
    End Sub

End Class
