' Calculates quantity results for the current element against each class name of its current type.
' Calc runs a fixed order: set position values, reset the wall collection, fill it with
' intersecting walls, then build results. CalcKTB1 builds one shared characteristic text, then a
' remark, formula and result per class name, and passes the collected results to the item, bill
' and enterprise routines when that rule mode is on. colWall is filled by GetAllKTBInterElems and
' read by GetKTBWCXLength, so it must be reset and filled before results are built.
Imports Autodesk.Revit.DB
Imports CptLib.CalcResult
Imports CadLib.CADOperate
Imports CadLib.DrawCad
Imports CadLib.CadElementCls
Imports CadLib.CommonCls
Imports GraphicsMathLib.Intersect
Imports GraphicsMathLib.CalcCls
Imports GraphicsMathLib.OverlayClass
Imports CPTCalc.DrawClass


Public Class KTBClass
Inherits BaseGraphy

    Public Shared MFno As Integer = 824
    ''' <summary>
    ''' Holds the same five wall subclass names that GetAllKTBInterElems checks one by one.
    ''' </summary>
    Public Shared NeedSubClassNames As String() = {WallClass.MultiSubClassName, WallClass.MultiSubClassName2, WallClass.SingleSubClassName, _
                  WallClass.SingleSubClassName2, WallClass.CurtainSubClassName}
    ''' <summary>
    ''' Stays Nothing until InitIntersectComponent runs; after that it holds the walls found for the
    ''' current element.
    ''' </summary>
    Private colWall As Collection = Nothing

    Public Sub New()

    End Sub

    Public Overrides Sub Calc()
        ' The order matters: GetAllKTBInterElems adds to colWall, so colWall must be created
        ' first, and CalcKTB1 reads it through GetKTBWCXLength.
        SetPosValue(True)
        InitIntersectComponent()
        GetAllKTBInterElems(curEle.Document, curEle)
        CalcKTB1()
    End Sub
    Public Overrides Sub InitIntersectComponent()
        colWall = New Collection()
    End Sub
    Private Sub CalcKTB1()
        Dim formula As String = ""
        Dim area As Double = 0
        Dim length As Double = 0
        Dim perimeter As Double = 0
        ' When CalcArea succeeds, the formula text is built from perimeter and area; otherwise it
        ' uses length alone. The numeric results below always use length.
        If BaseGraphy.CalcArea(CurGraphy, perimeter, area, length) = True Then
            formula = "(" + CTDbl(perimeter / 1000) + "/1000)*" + CTDbl(area / 1000)
        Else
            formula = "(" + CTDbl(length / 1000) + "/1000)"
        End If

        Dim curHeight As Double = 0
        ' Only floors, ceilings and footprint roofs get a board thickness; for other elements
        ' curHeight stays 0, so results that use height come out as zero.
        If TypeOf curEle Is Floor OrElse TypeOf curEle Is Ceiling _
          OrElse TypeOf curEle Is FootPrintRoof Then
            curHeight = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, curEle)
        End If

        Dim TQD As Integer = -1
        Dim TQDInside As Integer = -1
        Dim TQDMs As String = String.Empty
        Dim Thick As String = ""
        ' GetTQD fills the four values by reference; the -1 and empty defaults remain if it sets
        ' nothing.
        GetTQD(curEle, ElevationLib.MemoryProperDataClass.FHQBfStrucType, TQD, TQDInside, TQDMs, Thick)
        Dim isMsFlag As Boolean = IsMs(TQDMs)

        Dim ClassNameCount As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)

        Dim CalcResultCol As New Collection

        Dim characteristic As String = ""
        ' The characteristic text is built in order: element data, TQD data, fire rating, then
        ' annotation. Every result below gets this same text.
        AddCharacteristic(curEle, characteristic)
        AddTQDCharacteristic(TQD, TQDInside, isMsFlag, Thick, characteristic)

        '这里获取防火等级
        Dim fhdj As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), "防火等级", PubModule.m_doc)
        AddCharacteristic("防火等级", fhdj, characteristic)
        AddAnnotation(curEle, characteristic)

        ' Each class name produces one CalcResult keyed by that name, so a repeated name would
        ' make Collection.Add fail on the duplicate key.
        For Each ClassName As String In ClassNameCount
            Dim CalcResult As New CptLib.CalcResult
            CalcResult.characteristic = characteristic

            CalcResult.remark = GetRemark(curEle, curValue.cptClass, ClassName)
            Dim CheckResultCol As New Collection '计算是否有备注,针对某些项关闭备注，在计算详细算式时计算是否关闭
            Select Case ClassName
                Case ZHSJNode.Content
                    AddTQDRemark(TQD, TQDInside, isMsFlag, Thick, CalcResult, Nothing)
                    If PubModule.isUserDefineRule = True Then
                        ' Example: length 2,000,000 and curHeight 100 give
                        ' 2,000,000/1000/1000*100/1000 = 0.2.
                        CalcResult.formula = formula + "*" + CTDbl(curHeight / 1000)
                        CalcResult.result = length / 1000 / 1000 * curHeight / 1000
                    End If
                    GetDedectionsCheckContent(curEle, CheckResultCol, ElevationLib.MemoryProperDataClass.CurType, ClassName, CalcResult)
                    CalcResultCol.Add(CalcResult, ClassName)
                Case TSSJNode.Content, ZYSJNode.Content, BZNZSY
                    If PubModule.isUserDefineRule = True Then
                        CalcResult.formula = formula
                        ' Example: length 5,000,000 gives a result of 5.
                        CalcResult.result = (length / 1000 / 1000)
                    End If
                    GetDedectionsCheckContent(curEle, CheckResultCol, ElevationLib.MemoryProperDataClass.CurType, ClassName, CalcResult)
                    CalcResultCol.Add(CalcResult, ClassName)
                Case XYSJNode.Content
                    ' length1 is the plan length minus the parts covered by walls whose elevations
                    ' overlap this element.
                    Dim length1 As Double = GetKTBWCXLength(curEle)
                    If PubModule.isUserDefineRule = True Then
                        ' Example: length1 3000 and curHeight 200 give 3*0.2 = 0.6.
                        CalcResult.formula = "(" + CTDbl(length1 / 1000) + ")*" + CTDbl(curHeight / 1000)
                        CalcResult.result = length1 / 1000 * curHeight / 1000
                    End If
                    GetDedectionsCheckContent(curEle, CheckResultCol, ElevationLib.MemoryProperDataClass.CurType, ClassName, CalcResult)
                    CalcResultCol.Add(CalcResult, ClassName)
                Case GDTZSY
                    If PubModule.isUserDefineRule = True Then
                    End If
                    ' These three cases add a result that has only its characteristic and remark
                    ' set, with no formula.
                    CalcResultCol.Add(CalcResult, ClassName)
                Case MQQDL1SY
                    If PubModule.isUserDefineRule = True Then
                    End If
                    CalcResultCol.Add(CalcResult, ClassName)
                Case MQQDL2SY
                    If PubModule.isUserDefineRule = True Then
                    End If
                    CalcResultCol.Add(CalcResult, ClassName)
                Case Else
                    ' Results for other names are cleared but never added, so they do not reach
                    ' the result routines below.
                    CalcResult.formula = ""
                    CalcResult.result = 0
            End Select
        Next
        If PubModule.isQDDERule Then
            ' The custom quota items are processed first, then the custom bill items, then the
            ' bill results, and the enterprise results last.
            GetItemResult(CalcResultCol, Mode.ZDYDE)
            GetItemResult(CalcResultCol, Mode.ZDYQD)
            GetQDResult(CalcResultCol, CalcResultCol)
            GetEnterpriseResult(CalcResultCol)
        End If
    End Sub
    ''' <summary>
    ''' Uses the full plan length when no walls were collected. Otherwise, for each wall whose
    ''' elevation range crosses the element's range, it adds up the lengths of the element's outline
    ''' that overlap the wall and subtracts that sum. Example: plan length 10000 with overlaps of
    ''' 2000 and 1500 gives 6500.
    ''' </summary>
    Private Function GetKTBWCXLength(ktb As Element) As Double
        If Me.colWall Is Nothing OrElse colWall.Count = 0 Then
            Return CurGraphy.CalcLen()
        Else
            Dim h1 As Integer = 0
            Dim h2 As Integer = 0
            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, ktb, h1, h2)
            ' The lower value comes from h2 and the upper value from h1, and wall elevations are
            ' paired the same way.
            Dim minElevation As Integer = h2
            Dim maxElevation As Integer = h1
            Dim length As Double = 0
            For Each e2 As Element In colWall
                Dim Elevation1 As Integer = 0
                Dim Elevation2 As Integer = 0
                ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(e2.Document, e2, Elevation1, Elevation2)
                Dim minElevation_1 As Integer = Elevation2
                Dim maxElevation_1 As Integer = Elevation1
                Dim isOvered As Integer = 0
                If IsCross(minElevation, maxElevation, minElevation_1, maxElevation_1, isOvered) Then
                    Dim g1 As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(e2)
                    Dim tmp As CadLib.GraphicsBlock() = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, g1, tmp)
                    ' tmp stays Nothing when the wall shape does not overlap the element's
                    ' outline, so that wall adds nothing.
                    If Not tmp Is Nothing Then
                        For Each g3 As CadLib.GraphicsBlock In tmp
                            length += g3.CalcLen()
                        Next
                    End If
                End If
            Next
            Return CurGraphy.CalcLen() - length
        End If
    End Function
    ''' <summary>
    ''' Keeps only elements that are found in the element's bounding-box query and whose class name
    ''' matches one of the five wall subclass names. It relies on colWall already being created.
    ''' </summary>
    Private Sub GetAllKTBInterElems(ByVal doc As Document, ByVal ktb As Element)
        Dim elems As List(Of Element) = GetAllIntersectElemInBox(doc, ktb, False, False, False)
        If Not elems Is Nothing Then
            For Each e As Element In elems
                ' Compares ids so that the element is not collected as its own wall.
                If e.Id.IntegerValue <> ktb.Id.IntegerValue Then
                    Dim name As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(e, e.Document, "Class")
                    If name = WallClass.MultiSubClassName OrElse name = WallClass.MultiSubClassName2 _
                        OrElse name = WallClass.SingleSubClassName OrElse name = WallClass.SingleSubClassName2 _
                        OrElse name = WallClass.CurtainSubClassName Then
                        colWall.Add(e)
                    End If
                End If
            Next
        End If
    End Sub
End Class
