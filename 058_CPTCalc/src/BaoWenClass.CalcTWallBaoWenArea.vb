' Computes one wall face's insulation quantity and writes both a numeric result and a readable
' formula into calcResult. Rule codes in arrRule decide which neighbouring element collections go
' into a decInterElem and which deductions or additions apply. The ids of matching checked
' elements are gathered into WallPosition along the way. Non-rectangular faces pass the solid,
' face and decInterElem to GetWQMSubArea and subtract every returned sub-area from the polygon
' area. Rectangular faces use a length-by-height product plus door, bay window, girder and
' special-opening terms. Both paths end in GetDedectionsCheckContent.
Option Strict Off
Imports System.Math
Imports Microsoft.VisualBasic.Information

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Sw = System.Diagnostics.Stopwatch


Imports CPTCalc.CPTUpLoadService1

Imports CurveLoop = Autodesk.Revit.DB.CurveLoop
Imports System.Data.OleDb

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase
    '°üÎÄÇ½Ãæ
    '»ØÌîÇø

    ''°üÎÄºñ¶È
    ''' <summary>
    ''' Works out the insulation area of one wall face into calcResult. Rectangular faces use
    ''' length times height with rule-driven adjustments; other faces subtract sub-areas found
    ''' on the solid. Lengths and areas come in millimetres and results go out in square metres.
    ''' </summary>
    Private Sub CalcTWallBaoWenArea(ByVal decSolid As Solid, ByVal face As Face, ByVal baowenGraphy As CadLib.GraphicsBlock, ByVal polygonTQBWArea As Double, _
                                 ByVal len As Double, ByVal WallHeight As Double, ByVal isRect As Boolean, _
                                 ByVal arrRule As ArrayList, _
                                 ByVal PolePartLen As Double, ByVal TWallLen As Double, _
                                 ByVal boardPly As Double, ByVal girderArea As Double, _
                                 ByVal girderOutFormula As String, ByVal QWallLen As Double, ByVal DoorArea As Double, ByVal DoorAreaFormula As String, ByVal doorParam As Collection, ByVal windowsPapram As Microsoft.VisualBasic.Collection, ByVal mlcParam As Collection, ByVal bayWindowArea As Double, ByVal bayWindowFormula As String, ByVal QM3DCheckIdClass As Func.QM3DCheckIdClass, ByVal DedMcmPRECISION As Double, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)

        ' Holds only the neighbour collections switched on by the rules below; it is read only in
        ' the non-rectangular branch.
        Dim decInterElem As New decInterElem
        ' Extra length from the column-side rule, added to len in the rectangular formula.
        Dim width As Double = 0
        Dim floorArea1 As Double = 0
        Dim DoorArea1 As Double = 0
        Dim DoorAreaFormula1 As String = String.Empty
        Dim girderArea1 As Double = 0
        Dim girderOutFormula1 As String = String.Empty
        Dim bayWindowFormula1 As String = String.Empty
        Dim bayWindowArea1 As Double = 0

        Dim QWallLen1 As Double = 0
        Dim TWallLen1 As Double = 0

        ' Set by rules 113 or 118; it enables the door, window and mlcParam adjustments in the
        ' rectangular branch.
        Dim hswitch As Boolean = False

        ' Keyed by id.ToString, so each Contains check stops a duplicate-key error when two rules
        ' share a source, such as colWall for rules 14 and 33 or colMCD for rules 16 and 113.
        Dim WallPosition As New Microsoft.VisualBasic.Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("15") Then 'ÖùÁ§Çý±ß
                ' Besides returning the side length, this call must fill
                ' QM3DCheckIdClass.colPoleSide before the loop reads it.
                width = CalcColumeSideLen1(curEle, baowenGraphy, BaoWenPly, DedMcmPRECISION, colPole, colRoom, colWallLB, colLineBaowen, QM3DCheckIdClass)
                For Each id As Integer In QM3DCheckIdClass.colPoleSide
                    If Not WallPosition.Contains(id) Then
                        WallPosition.Add(id, id.ToString)
                    End If
                Next
            End If
            '°üÎÄÇ½Ãæ
            If arrRule.Contains("14") Then 'îñÁ§Çý±ß
                ' Rule 14 stores TWallLen into QWallLen1, and rule 33 stores QWallLen into
                ' TWallLen1; both are subtracted from the length, so the result depends only on
                ' their sum.
                decInterElem.ColInterTWall = colTwall
                QWallLen1 = TWallLen
                For Each id As Integer In QM3DCheckIdClass.colWall
                    If Not WallPosition.Contains(id) Then
                        WallPosition.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("16") Then
                decInterElem.ColInterMcd = colMCD
                DoorArea1 = DoorArea
                DoorAreaFormula1 = DoorAreaFormula
                bayWindowFormula1 = bayWindowFormula
                bayWindowArea1 = bayWindowArea
                For Each id As Integer In QM3DCheckIdClass.colMCD
                    If Not WallPosition.Contains(id) Then
                        WallPosition.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("17") OrElse arrRule.Contains("28") Then
                ' boardPly is taken off WallHeight in the rectangular formula, so it acts as a
                ' height deduction.
                decInterElem.ColInterBoard = colFloor
                floorArea1 = boardPly
                For Each id As Integer In QM3DCheckIdClass.colBoard
                    If Not WallPosition.Contains(id) Then
                        WallPosition.Add(id, id.ToString)
                    End If
                Next
            End If

            If arrRule.Contains("121") OrElse arrRule.Contains("122") OrElse arrRule.Contains("123") OrElse arrRule.Contains("135") OrElse arrRule.Contains("134") Then
                ' The girder area is added to the rectangular result, not subtracted, and its
                ' formula text is appended unchanged.
                girderArea1 = girderArea
                girderOutFormula1 = girderOutFormula
                decInterElem.ColInterGirder = colGirder
                For Each id As Integer In QM3DCheckIdClass.colgirder
                    If Not WallPosition.Contains(id) Then
                        WallPosition.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("33") Then 'Æ»Ãæ°üÎÄÇ½Óëäì³Â¿ÛµÄ±ß¼ä²¿·Ö
                decInterElem.ColInterQWall = colQwall
                TWallLen1 = QWallLen
                For Each id As Integer In QM3DCheckIdClass.colWall
                    If Not WallPosition.Contains(id) Then
                        WallPosition.Add(id, id.ToString)
                    End If
                Next
            End If

            'ÌØÊâÃÅ´°ÖµÐÞ¸Ä »·Ç½
            If arrRule.Contains("113") OrElse arrRule.Contains("118") Then
                hswitch = True
                For Each id As Integer In QM3DCheckIdClass.colMCD
                    If Not WallPosition.Contains(id) Then
                        WallPosition.Add(id, id.ToString)
                    End If
                Next
            End If

        End If
        If isRect = False Then
            ' The ids gathered above are dropped; this fresh collection goes to GetWQMSubArea and
            ' then to GetDedectionsCheckContent.
            WallPosition = New Microsoft.VisualBasic.Collection
            Dim decsubArea As decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, decInterElem, WallPosition, countItem)
            calcResult.formula = "£¨" & CTDbl(polygonTQBWArea) & "-" & CTDbl(decsubArea.InterPoleArea) & "-" & CTDbl(decsubArea.InterTWallArea) & "-" _
                & CTDbl(decsubArea.InterQWallArea) & "-" & CTDbl(decsubArea.InterBoardArea) & "-" _
                & CTDbl(decsubArea.InterMcdArea) & "-" & CTDbl(decsubArea.InterGirderArea) & "-" & CTDbl(decsubArea.InterQQArea) & "-" & CTDbl(decsubArea.InterTJXArea) & "-" & CTDbl(decsubArea.InterStairArea) & "-" & CTDbl(decsubArea.InterStepArea) & "-" & CTDbl(decsubArea.InterRampwayArea) & "-" & CTDbl(decsubArea.InterTYTGArea) & "-" & CTDbl(decsubArea.InterYXArea) & "-" & CTDbl(decsubArea.InterYPArea) & "-" & CTDbl(decsubArea.InterCTArea) _
                & "-" & CTDbl(decsubArea.InterGLArea) & "-" & CTDbl(decsubArea.InterKTBArea)
            ' No unit division happens here, so the result stays in the units of polygonTQBWArea
            ' and the sub-areas.
            calcResult.result = polygonTQBWArea - decsubArea.InterPoleArea - decsubArea.InterTWallArea - decsubArea.InterQWallArea - decsubArea.InterBoardArea - decsubArea.InterMcdArea - decsubArea.InterGirderArea - decsubArea.InterQQArea - decsubArea.InterTJXArea - decsubArea.InterStairArea - decsubArea.InterStepArea - decsubArea.InterRampwayArea - decsubArea.InterTYTGArea - decsubArea.InterYXArea - decsubArea.InterYPArea - decsubArea.InterCTArea - decsubArea.InterGLArea - decsubArea.InterKTBArea
        Else

            ' Lengths are shown in metres; the door, bay window and girder formula strings are
            ' appended as given, so they must carry their own operators.
            calcResult.formula = "(" & CTDbl(len / 1000) & "+" & CTDbl(width / 1000) & "-" & CTDbl((QWallLen1) / 1000) & "-" & CTDbl(TWallLen1 / 1000) & ")*(" & CTDbl((WallHeight) / 1000) & "-" & CTDbl(floorArea1 / 1000) & ")" & DoorAreaFormula1 & bayWindowFormula1 & girderOutFormula1
            ' Each factor is rounded to whole millimetres by CLng before multiplying. For example,
            ' len 6000, QWallLen1 200 and WallHeight 3000 with floorArea1 120 give 5800*2880 =
            ' 16,704,000 mm², or 16.704 m² with no door, girder or bay window.
            calcResult.result = (CLng(len + width - QWallLen1 - TWallLen1) * CLng(WallHeight - floorArea1) - DoorArea1 + girderArea1 + bayWindowArea1) / 1000 / 1000
            If hswitch = True Then
                Dim tmpTeWin As Double = 0
                Dim totalTeWin As New Collection
                Dim windowList As New Collection
                Dim tmpDoorFormula As String
                Dim tmpwinFormula As String
                ' doorParam is read in groups of four (the collection is 1-based). Each door
                ' record keeps its first three items and adds half the gap between the first and
                ' third, so 1200 and 900 give 150. The fourth item is not copied.
                If doorParam IsNot Nothing AndAlso doorParam.Count > 0 Then
                    '¶¨ÒåÃÅ
                    For index As Integer = 1 To doorParam.Count Step 4
                        ' Option Strict Off allows this late-bound arithmetic on the Object items
                        ' of the Collection.
                        tmpTeWin = (doorParam.Item(index) - doorParam.Item(index + 2)) / 2
                        totalTeWin.Add(doorParam.Item(index))
                        totalTeWin.Add(doorParam.Item(index + 1))
                        totalTeWin.Add(doorParam.Item(index + 2))
                        totalTeWin.Add(tmpTeWin)
                    Next
                End If
                If windowsPapram IsNot Nothing AndAlso windowsPapram.Count > 0 Then
                    '¶¨Òå´°
                    For index As Integer = 1 To windowsPapram.Count Step 5
                        tmpTeWin = (windowsPapram.Item(index) - windowsPapram.Item(index + 2)) / 2
                        windowList.Add(windowsPapram.Item(index))
                        windowList.Add(windowsPapram.Item(index + 1))
                        windowList.Add(windowsPapram.Item(index + 2))
                        windowList.Add(tmpTeWin)
                        windowList.Add(windowsPapram.Item(index + 3))
                    Next
                End If
                ' Both formula strings are built before the areas are added, so they reflect every
                ' record regardless of the loops below.
                tmpDoorFormula = ReturnDoorFormula(totalTeWin)
                tmpwinFormula = ReturnWindowFormula(windowList)
                If totalTeWin IsNot Nothing Then
                    ' Adds half-difference times the second item for each door, converted to m²; a
                    ' half-difference of 150 with 2100 adds 0.15*2.1 = 0.315.
                    For index As Integer = 1 To totalTeWin.Count Step 4
                        '¼ÆËãÃÅÃæ»ý
                        calcResult.result += CInt(totalTeWin.Item(index + 3)) / 1000 * CInt(totalTeWin.Item(index + 1)) / 1000
                    Next

                    ' The built formula's last character is dropped; strings longer than 15
                    ' characters also get a closing parenthesis, while shorter ones are wrapped
                    ' with an opening one.
                    If tmpDoorFormula.Length > 0 Then
                        If tmpDoorFormula.Length > 15 Then
                            calcResult.formula += "£»º¬Ãŵ׿ۣº" & tmpDoorFormula.Substring(0, tmpDoorFormula.Length - 1) & ")"
                        Else
                            calcResult.formula += "£»£¨º¬Ãŵ×¿ÛÃæ»ý£º" & tmpDoorFormula.Substring(0, tmpDoorFormula.Length - 1)
                        End If

                    End If
                End If

                '´°

                If windowList IsNot Nothing Then
                    For index As Integer = 1 To windowList.Count Step 5
                        ' Same product as for doors, taken from the fourth and second items of
                        ' each five-item window record.
                        calcResult.result += CInt(windowList.Item(index + 3)) / 1000 * (CInt(windowList.Item(index + 1)) / 1000)
                    Next
                    If tmpwinFormula.Length > 0 Then
                        If tmpwinFormula.Length > 15 Then
                            calcResult.formula += "£»º¬¶¥´°£º" & tmpwinFormula.Substring(0, tmpwinFormula.Length - 1) & ")"
                        Else
                            calcResult.formula += "£»£¨º¬¶¥´°¿ÛÃæ»ý£º" & tmpwinFormula.Substring(0, tmpwinFormula.Length - 1)
                        End If

                    End If

                End If
                If mlcParam IsNot Nothing Then
                    ' mlcParam is read in groups of four: half the difference of items one and
                    ' two, clamped at zero, is multiplied by item three.
                    For index As Integer = 1 To mlcParam.Count Step 4
                        tmpTeWin = (mlcParam.Item(index) - mlcParam.Item(index + 1)) / 2
                        ' With 1000 and 1200 the half difference is -100, which becomes 0, so that
                        ' group adds no area but still writes a zero term into the formula.
                        If tmpTeWin < 0 Then
                            tmpTeWin = 0
                        End If
                        Dim tmpint As Integer = CInt(mlcParam.Item(index + 3))
                        calcResult.formula += "º¬Ãŵæ¿Û£¨" + CTDbl(mlcParam.Item(index + 2) / 1000) + ")" + "*" + CTDbl(CInt(tmpTeWin) / 1000) & "£©"

                        ' Item three and the half difference are both millimetres, so dividing
                        ' twice by 1000 yields m².
                        calcResult.result += (mlcParam.Item(index + 2) / 1000 * tmpTeWin) / 1000
                    Next
                End If


                ' When the formula ends with the two-character closing marker written by the last
                ' mlcParam term, those two characters are cut off.
                If Not calcResult.formula Is Nothing AndAlso calcResult.formula.Length > 1 AndAlso calcResult.formula.Substring(calcResult.formula.Length - 2, 2) = "£©" Then
                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 2)
                End If
            End If

        End If
        ' Runs for both branches, using the rectangular-rule ids or the collection passed through
        ' GetWQMSubArea.
        GetDedectionsCheckContent(curEle, WallPosition, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
