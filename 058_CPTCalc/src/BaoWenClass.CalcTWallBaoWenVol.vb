' Computes the volume of insulation on one wall face and fills calcResult with a readable formula
' string and a numeric result. The rule list decides which neighbouring elements count: columns, T
' walls, Q walls, doors and windows, floors, beams and bay windows. For each one chosen, the
' method copies the matching length or area parameter and the class-level intersect collection
' into a decInterElem, and gathers related element IDs. A non-rectangular face takes its area from
' GetWQMSubArea's per-category intersection areas, while a rectangular face uses length times
' height with adjustments. Both paths then multiply by the thickness and pass the IDs and result
' to GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CommonLib.TQClass
Imports ComponentLib
Imports CptLib
Imports ElevationLib
Imports Func.XtraGridFunc
Imports LockClass
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices
Imports RevitLib.RevitClass
Imports RevitTranCxSolid

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

#Region "基本参数"
#End Region

#Region "计算"
    ''' <summary>
    ''' 计算墙保温体积
    ''' </summary>
    ''' <param name="decSolid"></param>
    ''' <param name="face"></param>
    ''' <param name="ply"></param>
    ''' <param name="PolePartLen">柱侧面长</param>
    ''' <param name="TWallLen">t墙侧面长</param>
    ''' <param name="boardPly">楼板厚度</param>
    ''' <param name="girderArea">梁面积</param>
    ''' <param name="QWallLen">q墙侧面长</param>
    ''' <param name="DoorArea">门面积和</param>
    ''' <param name="bayWindowArea">凸窗附加面积</param>
    ''' <remarks></remarks>
    Private Sub CalcTWallBaoWenVol(decSolid As Solid, face As Face, baowenGraphy As GraphicsBlock, polygonTQBWArea As Double, len As Double, WallHeight As Double, ply As Double, isRect As Boolean, arrRule As ArrayList, PolePartLen As Double, TWallLen As Double, boardPly As Double, girderArea As Double, girderOutFormula As String, QWallLen As Double, DoorArea As Double, DoorAreaFormula As String, doorParam As Microsoft.VisualBasic.Collection, windowsPapram As Microsoft.VisualBasic.Collection, mlcParam As Microsoft.VisualBasic.Collection, bayWindowArea As Double, bayWindowFormula As String, QM3DCheckIdClass As QM3DCheckIdClass, DedMcmPRECISION As Double, ByRef calcResult As CptLib.CalcResult, countItem As String)
        ' Only the collections for rules found in arrRule are set below; any category not selected
        ' keeps whatever decInterElem starts with, so GetWQMSubArea does not deduct it on the
        ' non-rectangular path.
        Dim deductElem As decInterElem = New decInterElem()
        ' These locals stay zero or empty unless a rule enables them, so an unselected category
        ' drops out of the rectangular formula without needing its own branch.
        Dim PolePartLen2 As Double = 0
        Dim boardPly2 As Double = 0
        Dim doorArea2 As Double = 0
        Dim DoorAreaFormula2 As String = String.Empty
        Dim girderArea2 As Double = 0
        Dim girderOutFormula2 As String = String.Empty
        Dim bayWindowFormula2 As String = String.Empty
        Dim bayWindowArea2 As Double = 0
        Dim QWallLen2 As Double = 0
        Dim TWallLen2 As Double = 0
        Dim IsCalcBayWindow As Boolean = False

        '20211108记录提量内容
        Dim colQM3DContent As New Microsoft.VisualBasic.Collection
        ' With a null or empty rule list every adjustment stays zero, so a rectangular face
        ' reduces to length times wall height times thickness.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(QMPublicClass.UploadContentStr05) Then
                PolePartLen2 = CalcColumeSideLen1(curEle, baowenGraphy, BaoWenPly, DedMcmPRECISION, colPole, colRoom, colWallLB, colLineBaowen, QM3DCheckIdClass)
                ' IDs are keyed by their string form, and the Contains check keeps Collection.Add
                ' from failing on a key that is already present.
                For Each id As Integer In QM3DCheckIdClass.colPoleSide
                    If Not colQM3DContent.Contains(id) Then colQM3DContent.Add(id, id.ToString())
                Next
            End If
            If arrRule.Contains(QMPublicClass.UploadContentStr09) Then
                deductElem.ColInterTWall = colTwall
                TWallLen2 = TWallLen
                ' The T-wall and Q-wall rules both read colWall, so selecting both relies on the
                ' Contains check to avoid adding the same key twice.
                For Each ID1 As Integer In QM3DCheckIdClass.colWall
                    If Not colQM3DContent.Contains(ID1) Then colQM3DContent.Add(ID1, ID1.ToString())
                Next
            End If
            ' This rule both sets the door deduction and copies the bay-window area and formula,
            ' so bay-window extras in the base formula depend on it and not on the bay-window rule
            ' further down.
            If arrRule.Contains(QMPublicClass.UploadContentStr13) Then
                deductElem.ColInterMcd = colMCD
                doorArea2 = DoorArea
                DoorAreaFormula2 = DoorAreaFormula
                bayWindowFormula2 = bayWindowFormula
                bayWindowArea2 = bayWindowArea
                For Each ID1 As Integer In QM3DCheckIdClass.colMCD
                    If Not colQM3DContent.Contains(ID1) Then colQM3DContent.Add(ID1, ID1.ToString())
                Next
            End If
            ' Either of two rule names turns on the floor deduction and the board-thickness
            ' reduction of the wall height.
            If arrRule.Contains(QMPublicClass.UploadContentStr05F) OrElse arrRule.Contains(QMPublicClass.UploadContentStr04L) Then
                deductElem.ColInterBoard = colFloor
                boardPly2 = boardPly
                For Each ID1 As Integer In QM3DCheckIdClass.colBoard
                    If Not colQM3DContent.Contains(ID1) Then colQM3DContent.Add(ID1, ID1.ToString())
                Next
            End If
            ' Any of five rule names turns on the beam adjustment; girderArea2 is later added to
            ' the area, not subtracted.
            If arrRule.Contains(QMPublicClass.UploadContentStr07AC) OrElse arrRule.Contains(QMPublicClass.UploadContentStr07AH) OrElse arrRule.Contains(QMPublicClass.UploadContentStr07J) OrElse arrRule.Contains(QMPublicClass.UploadContentStr06) OrElse arrRule.Contains(QMPublicClass.UploadContentStr07A) Then
                girderArea2 = girderArea
                girderOutFormula2 = girderOutFormula
                deductElem.ColInterGirder = colGirder
                For Each ID1 As Integer In QM3DCheckIdClass.colgirder
                    If Not colQM3DContent.Contains(ID1) Then colQM3DContent.Add(ID1, ID1.ToString())
                Next
            End If
            If arrRule.Contains(QMPublicClass.UploadContentStr16) Then
                deductElem.ColInterQWall = colQwall
                QWallLen2 = QWallLen
                For Each ID1 As Integer In QM3DCheckIdClass.colWall
                    If Not colQM3DContent.Contains(ID1) Then colQM3DContent.Add(ID1, ID1.ToString())
                Next
            End If
            ' The bay-window flag only matters on the rectangular path, where it triggers the
            ' per-opening sill additions after the base result.
            If arrRule.Contains(QMPublicClass.UploadContentStr14CF) OrElse arrRule.Contains(QMPublicClass.UploadContentStr14) Then
                IsCalcBayWindow = True
                '凸窗面积
                For Each ID1 As Integer In QM3DCheckIdClass.colMCD
                    If Not colQM3DContent.Contains(ID1) Then colQM3DContent.Add(ID1, ID1.ToString())
                Next
            End If
        End If

        ' The non-rectangular path discards the IDs gathered above and hands a fresh collection to
        ' GetWQMSubArea, so only what that call records is passed on at the end.
        If isRect = False Then
            colQM3DContent = New Microsoft.VisualBasic.Collection
            Dim decinterArea As decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, deductElem, colQM3DContent, countItem)
            '墙 柱 门窗等获取出来
            calcResult.formula = "(" + CTDbl(polygonTQBWArea) + "-" + CTDbl(decinterArea.InterPoleArea) + "-" + CTDbl(decinterArea.InterTWallArea) + "-" + CTDbl(decinterArea.InterQWallArea) + "-" + CTDbl(decinterArea.InterBoardArea) + "-" + CTDbl(decinterArea.InterMcdArea) + "-" + CTDbl(decinterArea.InterGirderArea) + "-" + CTDbl(decinterArea.InterQQArea) + "-" + CTDbl(decinterArea.InterTJXArea) + "-" + CTDbl(decinterArea.InterStairArea) + "-" + CTDbl(decinterArea.InterStepArea) + "-" + CTDbl(decinterArea.InterRampwayArea) + "-" + CTDbl(decinterArea.InterTYTGArea) + "-" + CTDbl(decinterArea.InterYXArea) + "-" + CTDbl(decinterArea.InterYPArea) + "-" + CTDbl(decinterArea.InterCTArea) + "-" + CTDbl(decinterArea.InterGLArea) + "-" + CTDbl(decinterArea.InterKTBArea)

            ' The result mirrors the formula term by term: the polygon area minus each of the
            ' seventeen intersection areas returned by GetWQMSubArea.
            calcResult.result = polygonTQBWArea - decinterArea.InterPoleArea - decinterArea.InterTWallArea - decinterArea.InterQWallArea - decinterArea.InterBoardArea _
                - decinterArea.InterMcdArea - decinterArea.InterGirderArea - decinterArea.InterQQArea - decinterArea.InterTJXArea - decinterArea.InterStairArea - decinterArea.InterStepArea - decinterArea.InterRampwayArea _
                - decinterArea.InterTYTGArea - decinterArea.InterYXArea - decinterArea.InterYPArea - decinterArea.InterCTArea - decinterArea.InterGLArea - decinterArea.InterKTBArea
        Else
            ' Each length is divided by 1000 for display, and the door, bay-window and beam
            ' formula strings are appended directly with no operator between them; the opening
            ' parenthesis is closed at the end of the method.
            calcResult.formula = "(" + CTDbl(len / 1000) + "+" + CTDbl(PolePartLen2 / 1000) + "-" + CTDbl(TWallLen2 / 1000) + "-" + CTDbl(QWallLen2 / 1000) + ")*(" + CTDbl(WallHeight / 1000) + "-" + CTDbl(boardPly2 / 1000) + ")-" + DoorAreaFormula2 + bayWindowFormula2 + girderOutFormula2

            ' Both factors are rounded to Long before multiplying. Example: len 3000, column 200,
            ' T wall 100, Q wall 0 give 3100; height 2900 minus board 100 gives 2800; 3100*2800 =
            ' 8,680,000, minus a door of 1,800,000 gives 6,880,000, divided by 1000 twice gives
            ' 6.88.
            calcResult.result = ((CLng(len + PolePartLen2 - TWallLen2 - QWallLen2) * CLng(WallHeight - boardPly2)) - doorArea2 + girderArea2 + bayWindowArea2) / 1000 / 1000

            If IsCalcBayWindow Then '需要计算凸窗
                Dim baywindowHight As Double = 0
                Dim mlcList As New Microsoft.VisualBasic.Collection 'baoWindowHight, 门或凸窗的洞口宽度, 关联的房间ID
                Dim windowList As New Microsoft.VisualBasic.Collection
                Dim doorAreaFB As String = String.Empty '凸窗附加面积计算公式
                Dim windowsAreaFB As String = String.Empty '凸窗附加面积计算公式
                If doorParam IsNot Nothing AndAlso doorParam.Count > 0 Then
                    ' doorParam is read in groups of four, so its count must be a multiple of four
                    ' or the later indexes run past the end.
                    For i As Integer = 1 To doorParam.Count Step 4
                        ' The fourth stored value is half the difference of the first and third
                        ' entries, e.g. (1800 - 1500) / 2 = 150.
                        baywindowHight = ((doorParam(i) - doorParam(i + 2)) / 2)
                        mlcList.Add(doorParam(i)) '宽度
                        mlcList.Add(doorParam(i + 1)) '编号
                        mlcList.Add(doorParam(i + 2)) '高度
                        mlcList.Add(baywindowHight) '窗台高
                    Next
                End If
                If windowsPapram IsNot Nothing AndAlso windowsPapram.Count > 0 Then
                    ' windowsPapram is read in groups of five, but only the first four entries of
                    ' each group are used; the copied list keeps a stride of five.
                    For i As Integer = 1 To windowsPapram.Count Step 5
                        baywindowHight = ((windowsPapram(i) - windowsPapram(i + 2)) / 2)
                        windowList.Add(windowsPapram(i)) '宽度
                        windowList.Add(windowsPapram(i + 1)) '编号
                        windowList.Add(windowsPapram(i + 2)) '高度
                        windowList.Add(baywindowHight) '窗台高
                        windowList.Add(windowsPapram(i + 3)) '关联的房间ID
                    Next
                End If
                doorAreaFB = ReturnDoorFormula(mlcList)
                windowsAreaFB = ReturnWindowFormula(windowList)
                If mlcList IsNot Nothing Then
                    For i As Integer = 1 To mlcList.Count Step 4
                        ' Adds the fourth entry times the second of each group, each divided by
                        ' 1000; e.g. 150 and 1200 add 0.15 * 1.2 = 0.18.
                        calcResult.result += (CInt(mlcList.Item(i + 3)) / 1000) * CInt(mlcList.Item(i + 1)) / 1000
                    Next
                    If doorAreaFB.Length > 0 Then
                        ' The formula piece loses its final character, and it is wrapped in
                        ' parentheses only when it is longer than 15 characters.
                        If doorAreaFB.Length > 15 Then
                            calcResult.formula += "+(" & doorAreaFB.Substring(0, doorAreaFB.Length - 1) & ")"
                        Else
                            calcResult.formula += "+" & doorAreaFB.Substring(0, doorAreaFB.Length - 1)
                        End If
                    End If
                End If

                If windowList IsNot Nothing Then
                    For i As Integer = 1 To windowList.Count Step 5
                        calcResult.result += (CInt(windowList.Item(i + 3)) / 1000) * ((CInt(windowList.Item(i + 1)) / 1000))
                    Next
                    If windowsAreaFB.Length > 0 Then
                        If windowsAreaFB.Length > 15 Then
                            calcResult.formula += "+(" & windowsAreaFB.Substring(0, windowsAreaFB.Length - 1) & ")"
                        Else
                            calcResult.formula += "+" & windowsAreaFB.Substring(0, windowsAreaFB.Length - 1)
                        End If
                    End If
                End If
                If mlcParam IsNot Nothing Then
                    For i As Integer = 1 To mlcParam.Count Step 4
                        ' The height is half the difference of the first two entries and is
                        ' clamped at zero, so a negative difference adds nothing to the result.
                        baywindowHight = ((mlcParam.Item(i) - mlcParam.Item(i + 1)) / 2)
                        If baywindowHight < 0 Then
                            baywindowHight = 0
                        End If

                        Dim relateRoomId As Integer = mlcParam.Item(i + 3)
                        ' The appended text puts the third entry, in metres, through
                        ' GetMCReszValueFormula and follows it with the height in metres, rounded
                        ' to a whole number before dividing.
                        calcResult.formula += " + (" + GetMCReszValueFormula(mlcParam.Item(i + 2) / 1000) + ")" + "" + CTDbl(CInt(baywindowHight) / 1000) & ")"
                        calcResult.result += (mlcParam.Item(i + 2) / 1000) * (baywindowHight) / 1000
                    Next
                End If
                ' A trailing closing parenthesis is removed here because the final step appends
                ' its own ")" to close the bracket opened at the start of the formula.
                If calcResult.formula IsNot Nothing AndAlso calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(calcResult.formula.Length - 1, 1) = ")" Then
                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                End If
            End If
        End If
        ' Both paths end with an area times thickness in metres; e.g. 6.88 with ply 80 gives 6.88
        ' * 80 / 1000 = 0.5504.
        calcResult.formula = "" + calcResult.formula + ")*" + CTDbl(ply / 1000)
        calcResult.result = calcResult.result * ply / 1000

        ' Hands the collected element IDs, the current type, countItem and the finished result to
        ' GetDedectionsCheckContent, after formula and result are final.
        GetDedectionsCheckContent(curEle, colQM3DContent, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region

End Class
