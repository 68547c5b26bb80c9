' Computes a length quantity for the current Revit element and writes both a readable formula and
' a numeric result into calcResult. An outline of the element is built first. That outline is then
' walked to fill a flat collection of per-item values and the ID sets of nearby objects. Rule
' codes in arrRule decide which extra side lengths are added and which object IDs are gathered for
' the deduction check that runs last.
Imports Autodesk.Revit.DB
Imports CPTCalc.PWD
Imports CadLib
Imports CptLib
Imports CPTCalc.PubModule
Imports ElevationLib
Imports Func.LinqEx
Imports CPTCalc.RoomPolyClass
Imports RevitLib.RevitDBOClass
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    Private Sub CalcTjxKLLen(
                             decSolid As Autodesk.Revit.DB.Solid,
                             face As Autodesk.Revit.DB.Face,
                             wlist As List(Of Wall),
                             isRect As Boolean,
                             arrRule As ArrayList,
                             ByRef calcResult As CalcResult,
                             countItem As String
                             )
        Dim rwLen As Double = 0, colLen As Integer = 0
        Dim colPerimeter As Integer = 0
        Dim colList As Collection = New Collection
        Dim colListGroup As Collection = New Collection
        Dim strSql As String = String.Empty

        Dim qmCheckIdClass = New QM3DCheckIdClass
        Dim prfThickness As Double = GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), "p5I3", m_doc)
        Dim tmpOutline As GraphicsBlock = GetDecExtendObj(curEle, prfThickness,
                                        DedMcmPRECISION, wlist, colWallLB, colLineDecorate)
        ' GetTJXParam fills colList and the ID sets in qmCheckIdClass that the rule checks below
        ' read, so it must run before them.
        GetTJXParam(tmpOutline, wlist, colList, qmCheckIdClass, colListGroup)
        rwLen = CalcColumeSideLen1(curEle, tmpOutline, prfThickness,
                                      DedMcmPRECISION, colPole, colRoom, colWall,
                                      colLineDecorate, qmCheckIdClass)
        colPerimeter = 0
        ' colList is flat, with ten entries per item; length, height and perimeter sit at offsets
        ' 0, 1 and 2 of each block, using the 1-based Collection index.
        For i As Integer = 1 To colList.Count Step 10
            colLen += CInt(colList.Item(i))              '长
            rwLen += CDbl(colList.Item(i + 1))           '高
            colPerimeter += CInt(colList.Item(i + 2))    '周长
            Dim colNum As Integer = colList.Item(i + 3)
            Dim tmpColPoints As Collection = colList.Item(i + 7)
        Next

        Dim x_PoleSide As Double = 0
        Dim x_MCM As Double = 0
        Dim s_Deduction As New Collection
        If arrRule IsNot Nothing AndAlso
            arrRule.Count > 0 Then
            If arrRule.Contains(4690) Then
                x_MCM = colPerimeter
                For Each dObj As Integer In qmCheckIdClass.colMCD
                    ' Entries are keyed by the ID string, so an ID that appears in both colMCD and
                    ' colPoleSide is added only once.
                    If Not s_Deduction.Contains(CStr(dObj)) Then
                        s_Deduction.Add(dObj, dObj.ToString)
                    End If
                Next
            End If
            If arrRule.Contains(5272) Then
                x_PoleSide = rwLen
                For Each dObj As Integer In qmCheckIdClass.colPoleSide
                    If Not s_Deduction.Contains(CStr(dObj)) Then
                        s_Deduction.Add(dObj, dObj.ToString)
                    End If
                Next
            End If
        End If

        ' Replaces the value summed in the loop with the outline length, which becomes the base
        ' term of the rectangular formula.
        colLen = CInt(tmpOutline.CalcLen)

        ' Example: colLen 12000, x_PoleSide 800 and x_MCM 0 give (12000+800+0)/1000 = 12.8.
        If isRect Then
            calcResult.formula = "L=" & CTDbl(colLen / 1000) &
                            "+" & CTDbl(x_PoleSide / 1000) & "+" & CTDbl(x_MCM / 1000)
            calcResult.result = (colLen + x_PoleSide + x_MCM) / 1000
        Else
            If curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                ' Revit curve lengths are in feet, so 304.8 converts them to millimetres and /1000
                ' then gives the result.
                Dim slen As Double = CType(curEle.Location, LocationCurve).Curve.Length * 304.8
                calcResult.formula = CTDbl(slen / 1000)
                calcResult.result = slen / 1000
            Else
                Dim oSolid As Solid = Nothing
                ' With no location curve, the length is the sum of the middle lines of the union
                ' of the element's fine-detail solids.
                oSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
                Dim ckSolid As Solid = oSolid
                Dim sLen As Double = 0
                Dim tmpCurves As New List(Of Autodesk.Revit.DB.Curve)
                Dim ls As List(Of Autodesk.Revit.DB.Curve) = GetMidLine2(ckSolid, tmpCurves)
                For Each c As Autodesk.Revit.DB.Curve In ls
                    sLen += c.Length * 304.8
                Next
                calcResult.formula = CTDbl(sLen / 1000)
                calcResult.result = sLen / 1000
            End If
        End If

        ' Runs on every branch; when no rule matched, s_Deduction is passed empty.
        GetDedectionsCheckContent(curEle, s_Deduction, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
