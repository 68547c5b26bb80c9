' Computes two kinds of quantity: a length-weighted height value for a girder from the elements
' that cross it, and wall-skirt and foot-line areas for outer walls from packed parameter
' collections. Heights and plan curves come from the ElevationLib helpers. Overlaps are found with
' BaseGraphy.IsCross and the GraphicsMathLib overlay. Both wall routines read the class field
' intOutDownHeight as the bottom of the band they measure. GetOutWallQQAndTJX sets that field to
' zero when it deducts openings, so a later GetOutWallQQ call sees zero there. Areas come out in
' the squared input units, while the formula text divides each factor by 1000.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ProjectXmlAndImge
Imports GraphicsMathLib
Imports LockClass
Imports Elevation.PubModule
Imports CadLib
Imports BasMaterialDefinationClass.BaseModule
Imports Myreport.PubTools
Imports SqlDbOperating
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Returns the sum of (element height minus overlap height) times the overlapped plan length
    ''' for each crossing element, divided by the girder's full plan length. It returns 0 when there
    ''' are no crossing elements or the girder has no LocationCurve.
    ''' </summary>
    Private Function GetFLHeight(ByVal girderElem As Element, ByVal colCrossFL As Collection) As Double
        Dim result As Double = 0
        If colCrossFL Is Nothing OrElse colCrossFL.Count = 0 Then
            Return 0
        End If
        If girderElem.Location Is Nothing OrElse Not TypeOf (girderElem.Location) Is LocationCurve Then
            Return 0
        End If
        Dim girderHeight As Double = 0
        Dim girderDown As Double = 0
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderDown, girderHeight)
        Dim girderCurve As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem)
        Dim sumLen As Double = 0
        For Each tmpFL As Element In colCrossFL
            Dim flHeight As Double = 0
            Dim flDown As Double = 0
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, tmpFL, flDown, flHeight)
            Dim isCross As Boolean = False
            Dim crossHeight As Double = 0
            isCross = BaseGraphy.IsCross(girderHeight, girderDown, flHeight, flDown, crossHeight)
            ' An element counts if IsCross reports a vertical overlap, or if its top lies within 5
            ' units of the girder top even without one.
            If isCross = True OrElse Math.Abs(flHeight - girderHeight) < 5 Then
                Dim flCurve As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(tmpFL)
                If flCurve Is Nothing Then
                    Continue For
                End If
                Dim lsCrossObjs() As GraphicsBlock = Nothing
                ' lsCrossObjs receives the pieces of the girder line that lie inside the element's
                ' plan area. Their lengths weight this element's contribution.
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderCurve, flCurve, lsCrossObjs)
                If lsCrossObjs Is Nothing Then
                    Continue For
                End If
                Dim height As Double = 0
                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, tmpFL, height, , m_app)
                ' The overlap height is capped at the element's own height, so (height -
                ' crossHeight) never goes negative.
                If crossHeight > height Then
                    crossHeight = height
                End If
                For Each tmpObj As GraphicsBlock In lsCrossObjs
                    sumLen = sumLen + (height - crossHeight) * tmpObj.CalcLen()
                Next
            End If
        Next
        Dim dXiShu As Double = 0
        ' For example, a 6000-long girder with one 2000-long overlapped piece, height 120 and
        ' crossHeight 0 gives 120*2000/6000 = 40. A zero-length girder gives 0 rather than
        ' dividing by zero.
        Dim totalLen As Double = girderCurve.CalcLen()
        If totalLen > 0 Then
            dXiShu = sumLen / totalLen
        End If
        result = dXiShu

        Return result
    End Function
    ''' <summary>
    ''' IntOutParam holds records of 21 items. Item 1 is the inner length and item 2 the extra
    ''' length. Item 5 is the skirt height and item 6 an opening collection. Item 10 is a flag, and
    ''' only records where it equals 1 count. The area and its text formula are built together.
    ''' </summary>
    Private Sub GetOutWallQQ(ByVal IntOutParam As Microsoft.VisualBasic.Collection, ByVal isAddPoleSide As Boolean, ByVal isDedMCD As Boolean, ByRef WallSkirtArea As Double, ByRef wallSkirtAreaFormula As String)
        Dim IntLineLen As Double = 0
        Dim EngLineLen As Double = 0
        Dim IntThickHt As Double = 0
        Dim DownHeight As Double = 0
        Dim Height As Integer = 0
        Dim colDM As Collection
        Dim Q1 As String = String.Empty
        Dim Q2 As String = String.Empty


        WallSkirtArea = 0 '墙裙面积
        wallSkirtAreaFormula = ""
        Dim strWallInfo As String = String.Empty
        For i As Integer = 1 To IntOutParam.Count Step 21
            IntLineLen = IntOutParam(i)
            EngLineLen = IntOutParam(i + 1)
            IntThickHt = CInt(IntOutParam(i + 2))
            DownHeight = IntOutParam(i + 3)
            Height = IntOutParam(i + 4)

            colDM = IntOutParam(i + 5)
            If CInt(IntOutParam(i + 9)) = 1 Then
                If isAddPoleSide = False Then
                    EngLineLen = 0
                End If
                ' For example, lengths 3000 and 500 with height 1200 add 4,200,000 to the area.
                WallSkirtArea = WallSkirtArea + (IntLineLen + EngLineLen) * Height
                ' Each term starts with "+", whether or not it is the first.
                If wallSkirtAreaFormula = "" Then
                    wallSkirtAreaFormula = "+(" & CTDbl((IntLineLen) / 1000) & "+" & CTDbl((EngLineLen) / 1000) & ")" & "*" & CTDbl(Height / 1000)
                Else
                    wallSkirtAreaFormula = wallSkirtAreaFormula & "+(" & CTDbl((IntLineLen) / 1000) & "+" & CTDbl((EngLineLen) / 1000) & ")" & "*" & CTDbl(Height / 1000)
                End If

                If isDedMCD = True AndAlso colDM IsNot Nothing AndAlso colDM.Count >= 1 Then
                    Dim crossHt As Integer = 0
                    Dim blnCross As Boolean
                    ' colDM is flat, in groups of four: bottom, width, height and a kind code.
                    ' Stepping by 4 to Count-1 visits the first item of each group.
                    For m As Integer = 1 To colDM.Count - 1 Step 4
                        crossHt = 0
                        blnCross = BaseGraphy.IsCross(intOutDownHeight + Height, intOutDownHeight, CInt(colDM(m)) + CInt(colDM(m + 2)), CInt(colDM(m)), crossHt)
                        If blnCross Then
                            ' Every crossing opening is deducted from the area. Only kind "1" adds
                            ' a term to Q1 and only kind "3" to Q2, so other kinds affect the area
                            ' but not the formula.
                            WallSkirtArea = WallSkirtArea - crossHt * CInt(colDM(m + 1))
                            If colDM(m + 3) = "1" Then
                                Q1 = Q1 & CTDbl((crossHt) / 1000) & "*" & CTDbl(CInt(colDM(m + 1)) / 1000) & "+"
                            ElseIf colDM(m + 3) = "3" Then
                                Q2 = Q2 & CTDbl((crossHt) / 1000) & "*" & CTDbl(CInt(colDM(m + 1)) / 1000) & "+"
                            End If
                        End If
                    Next
                End If
            End If
        Next

        If Q1.Length > 0 Then
            ' The substring drops the trailing "+" left by the term loop.
            strWallInfo = strWallInfo & "-(" & Q1.Substring(0, Q1.Length - 1) & ")"
        End If
        If Q2.Length > 0 Then
            strWallInfo = strWallInfo & "-(" & Q2.Substring(0, Q2.Length - 1) & ")"
        End If
        wallSkirtAreaFormula = wallSkirtAreaFormula & strWallInfo
    End Sub
    ''' <summary>
    ''' Here records have 23 items. Both band heights are read once, from items 5 and 21 of the
    ''' first record. colDM holds objects whose dmdm, dmcc and dmwz members are accessed late-bound,
    ''' unlike the flat layout used in GetOutWallQQ.
    ''' </summary>
    Private Sub GetOutWallQQAndTJX(ByVal IntOutParam As Microsoft.VisualBasic.Collection, ByVal len As Double, ByVal PolePartLen As Double, ByVal isDedQQ As Boolean, ByVal isDedTJX As Boolean, ByVal isAddPoleSide As Boolean, ByVal isDedMCD As Boolean, ByRef WallSkirtArea As Double, ByRef FootLineArea As Double)
        Dim ThickHt1 As Integer = CInt(IntOutParam(5))
        Dim ThickHt2 As Integer = CInt(IntOutParam(21))
        Dim IntThickHt As Double = 0
        Dim DownHeight As Double = 0
        Dim colDM As Collection
        Dim S1 As Double = 0
        Dim s2 As Double = 0

        For i As Integer = 1 To IntOutParam.Count Step 23
            IntThickHt = CInt(IntOutParam(i + 2))
            DownHeight = IntOutParam(i + 3)
            colDM = IntOutParam(i + 5)
            If CInt(IntOutParam(i + 9)) = 1 Then
                If isAddPoleSide = False Then
                    ' PolePartLen is ByVal, so clearing it affects only this call. It is cleared
                    ' only when at least one record has flag 1.
                    PolePartLen = 0
                End If
                If isDedMCD = True AndAlso colDM IsNot Nothing AndAlso colDM.Count > 0 Then
                    ' The band base is forced to zero, so each opening is measured against the
                    ' bands 0..ThickHt1 and 0..ThickHt2.
                    intOutDownHeight = 0
                    For j As Integer = 1 To colDM.Count
                        Dim cross1 As Integer = 0
                        If BaseGraphy.IsCross(intOutDownHeight + ThickHt1, intOutDownHeight,
                                              CInt(colDM(j).dmdm) + CInt(colDM(j).dmcc), CInt(colDM(j).dmdm), cross1) = True Then
                            S1 = S1 + cross1 * CInt(colDM(j).dmwz)
                        End If
                        If BaseGraphy.IsCross(intOutDownHeight + ThickHt2, intOutDownHeight,
                                              CInt(colDM(j).dmdm) + CInt(colDM(j).dmcc), CInt(colDM(j).dmdm), cross1) = True Then
                            s2 = s2 + cross1 * CInt(colDM(j).dmwz)
                        End If
                    Next
                End If
            End If
        Next

        '地脚线处理
        If isDedTJX = True Then
            ' The foot line must be computed before the skirt, because the skirt subtracts it. If
            ' isDedTJX is False, the caller's incoming FootLineArea is subtracted instead.
            FootLineArea = (len + PolePartLen) * ThickHt2 - s2
        End If
        '墙裙处理
        If isDedQQ = True Then
            ' For example, len 4000, no pole part, ThickHt1 1200, ThickHt2 150 and no openings
            ' gives a foot line of 600,000 and a skirt of 4,800,000 - 600,000 = 4,200,000.
            ' Negative results are clamped to 0.
            WallSkirtArea = (len + PolePartLen) * ThickHt1 - S1 - FootLineArea
            If WallSkirtArea < 0 Then
                WallSkirtArea = 0
            End If
        End If
    End Sub
End Class
