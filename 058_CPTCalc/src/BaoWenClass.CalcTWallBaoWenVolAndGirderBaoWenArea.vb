' Computes the deducted quantities of the current element for two component kinds. One routine
' builds its result from a polygon area or a length-by-height area; the other builds a girder-like
' area from height, board thickness and length. Both routines first test arrRule for localised
' rule names. Each rule found switches on one deduction and adds the ids of the matching
' neighbours from QM3DCheckIdClass to a Collection keyed by the id text. They then compute a
' number and a matching formula string starting with ".X", and both finish by handing the id
' collection, the current type and CountItem to GetDedectionsCheckContent along with calcResult.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CADLib.Constant
Imports CADLib.Model
Imports CADLib.Command
Imports System.Collections.Generic
Imports CPTCalc.CommonCalcMethod
Imports BaseDll.SqlData.SQLiteHelper
Imports ProjectXmlAndImge
Imports GraphicsMathLib

Imports LockClass
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports CommonLib
Imports CptLib
Imports CadLib
Imports RevitApp.ElevationClass
Imports RevitLib
Imports ComponentProper

Partial Public Class BaoWenClass : Inherits BaoWenDecorateBase

#Region "各种构件的集合，如玻璃窗集合，玻璃幕墙集合等"

#End Region

#Region "构件扣减后的体积和面积"
    ''' <summary>
    '''获得包问体积，实体需要扣减其他构件的体积后的包问体积
    ''' </summary>
    ''' <param name="decSolid">实体</param>
    ''' <remarks></remarks>
    Private Sub CalcTWallBaoWenVol(decSolid As Solid, face As Face, polygonTQBWArea As Double,
                                  len As Double,
                                  WallHeight As Double, isRect As Boolean,
                                  arrRule As ArrayList, PolePartLen As Double, TWallLen As Double,
                                  boardPly As Double, girderArea As Double, girderOutFormula As String, QWallLen As Double,
                                  DoorArea As Double, DoorAreaFormula As String, doorParam As Collection, windowsPapram As Collection,
                                 QM3DCheckIdClass As QM3DCheckIdClass,
                                 ByRef calcResult As CptLib.CalcResult, ByRef result As Double, ByRef formula As String, CountItem As String)
        ' decInter gathers only the neighbour collections whose rules are on and is used by
        ' GetWQMSubArea in the non-rectangular branch, while the Extend values below feed only the
        ' rectangular branch.
        Dim decInter As New decInterElem
        Dim PoleExtend As Double = 0
        Dim TWallExtend As Double = 0
        Dim WindowExtend As Double = 0
        Dim DoorAreaFormula1 As String = String.Empty
        Dim QWallExtend As Double = 0
        Dim FloorExtend As Double = 0
        Dim girderExtend As Double = 0
        Dim girderFormula1 As String = String.Empty
        Dim SubtractGirderWithBoard As Boolean = False
        ' Ids of deducted neighbours, keyed by their string form so that each id is stored once
        ' even when several rules draw from the same source list.
        Dim item As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Each rule is matched by comparing arrRule entries with the localised text from
            ' multi_language.ResStr, so arrRule must hold names in the current language for any
            ' deduction to switch on.
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(3))) Then
                PoleExtend = PolePartLen
                For Each ID As Integer In QM3DCheckIdClass.colPoleSide
                    ' The key check is needed because Collection.Add throws when the key already
                    ' exists.
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(6))) Then
                decInter.ColInterTWall = colTwall
                TWallExtend = TWallLen
                ' Rule 6 and rule 23 both copy ids from colWall, and the keyed check keeps a
                ' shared id from being added twice.
                For Each ID As Integer In QM3DCheckIdClass.colWall
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If
            ' The opening area and its formula text are taken as given from the caller, and
            ' WindowExtend is subtracted whole from the rectangular product.
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(14))) Then
                decInter.ColInterMcd = colMCD
                WindowExtend = DoorArea
                DoorAreaFormula1 = DoorAreaFormula
                For Each ID As Integer In QM3DCheckIdClass.colMCD
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If
            ' Either of the two rule names turns on the same board deduction, which shortens the
            ' usable height by boardPly in the rectangular branch.
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(7))) OrElse
                    arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(18))) Then
                decInter.ColInterBoard = colFloor
                FloorExtend = boardPly
                For Each ID As Integer In QM3DCheckIdClass.colBoard
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If
            '---------------梁--------------------------
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(16))) OrElse _
                arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(19))) OrElse _
                arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(20))) OrElse _
                arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(13))) OrElse
                    arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(21))) Then

                ' girderArea is added to the rectangular product rather than subtracted, and its
                ' formula fragment is appended unchanged.
                girderExtend = girderArea
                girderFormula1 = girderOutFormula
                decInter.ColInterGirder = colGirder

                For Each ID As Integer In QM3DCheckIdClass.colgirder
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If
            ' QWallExtend is subtracted from len in the rectangular product alongside TWallExtend.
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(23))) Then
                decInter.ColInterQWall = colQwall
                QWallExtend = QWallLen
                For Each ID As Integer In QM3DCheckIdClass.colWall
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If
            ' These rules set the flag for the opening-edge additions later in the rectangular
            ' branch and record the colMCD ids.
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(9))) OrElse
                           arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(10))) Then
                SubtractGirderWithBoard = True
                For Each ID As Integer In QM3DCheckIdClass.colMCD
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If
        End If

        ' For non-rectangular shapes the ids collected above are discarded, and a fresh item is
        ' handed to GetWQMSubArea, so only ids placed there by that call reach the final check.
        If isRect = False Then
            item = New Collection()

            Dim SubArea As decSubAreaInfo = GetWQMSubArea(Me.curEle, decSolid, face, decInter, item, CountItem)
            ' The formula lists the polygon area followed by the seventeen intersection areas, in
            ' the same order as they are subtracted below.
            formula = ".X 面积组成:" + CTDbl(polygonTQBWArea) + "-" + CTDbl(SubArea.InterPoleArea) + "-" + CTDbl(SubArea.InterTWallArea) + "-" + CTDbl(SubArea.InterQWallArea) +
               "-" + CTDbl(SubArea.InterBoardArea) + "-" + CTDbl(SubArea.InterMcdArea) + "-" + CTDbl(SubArea.InterGirderArea) + "-" + CTDbl(SubArea.InterQQArea) +
           "-" + CTDbl(SubArea.InterTJXArea) + "-" + CTDbl(SubArea.InterStairArea) + "-" + CTDbl(SubArea.InterStepArea) + "-" + CTDbl(SubArea.InterRampwayArea) + "-" +
              CTDbl(SubArea.InterTYTGArea) + "-" + CTDbl(SubArea.InterYXArea) + "-" + CTDbl(SubArea.InterYPArea) + "-" + CTDbl(SubArea.InterCTArea) + "-" + CTDbl(SubArea.InterGLArea) + "-" + CTDbl(SubArea.InterKTBArea)
            ' No lower bound is applied, so deductions larger than polygonTQBWArea give a negative
            ' result.
            result = (polygonTQBWArea -
                      SubArea.InterPoleArea -
                  SubArea.InterTWallArea -
                  SubArea.InterQWallArea -
                  SubArea.InterBoardArea -
                  SubArea.InterMcdArea -
                  SubArea.InterGirderArea -
                  SubArea.InterQQArea -
                  SubArea.InterTJXArea -
                  SubArea.InterStairArea -
                  SubArea.InterStepArea -
                  SubArea.InterRampwayArea -
                  SubArea.InterTYTGArea -
                  SubArea.InterYXArea -
                  SubArea.InterYPArea -
                  SubArea.InterCTArea -
                  SubArea.InterGLArea -
                  SubArea.InterKTBArea
                  )


        Else
            ' The text shows each length divided by 1000 and appends the opening and girder
            ' fragments exactly as received.
            formula = ".X 长度减去暗柱长度:" + CTDbl(len / 1000) + "-" + CTDbl(PoleExtend / 1000) + "-" + CTDbl(TWallExtend / 1000) +
             "-" + CTDbl(QWallExtend / 1000) + "-" + CTDbl(WallHeight / 1000) &
            "-" + CTDbl(FloorExtend / 1000) + "-" + DoorAreaFormula1 + girderFormula1

            ' CLng rounds each factor to a whole number before they are multiplied; the opening
            ' area is then removed, the girder area added, and the total divided by 1000 twice.
            ' Example: len 3000, PoleExtend 200, no wall deductions, WallHeight 2800 and
            ' FloorExtend 120 give 3200 * 2680 = 8576000, which becomes 8.576 when WindowExtend
            ' and girderExtend are 0. PoleExtend is added here, not subtracted.
            Dim PolygonExtend As Double = ((CLng(len + PoleExtend - TWallExtend - QWallExtend) * CLng(WallHeight - FloorExtend)) -
                                      WindowExtend + girderExtend) / 1000 / 1000
            If SubtractGirderWithBoard Then
                Dim AddGirderArea As Double = 0
                Dim dic As New Collection
                Dim SuanQituArea As New Collection
                If doorParam IsNot Nothing AndAlso doorParam.Count > 0 Then
                    ' doorParam is read in groups of four. Each group is copied to dic as its
                    ' first three values plus half the difference between the first and third, and
                    ' the fourth value is dropped. Example: 1200, 2100, 900 gives an added value
                    ' of 150.
                    For i As Integer = 1 To doorParam.Count Step 4
                        AddGirderArea = (doorParam.Item(i) - doorParam.Item(i + 2)) / 2
                        dic.Add(doorParam.Item(i))
                        dic.Add(doorParam.Item(i + 1))
                        dic.Add(doorParam.Item(i + 2))
                        dic.Add(AddGirderArea)
                    Next
                End If

                If windowsPapram IsNot Nothing AndAlso windowsPapram.Count > 0 Then
                    ' windowsPapram is read in groups of five. SuanQituArea receives the first
                    ' three values, the half difference of first and third, then the fourth value,
                    ' so the half difference sits at offset 3. Counts that are not multiples of
                    ' four and five make Item throw on the missing index.
                    For i As Integer = 1 To windowsPapram.Count Step 5
                        AddGirderArea = (windowsPapram.Item(i) - windowsPapram.Item(i + 2)) / 2
                        SuanQituArea.Add(windowsPapram.Item(i))
                        SuanQituArea.Add(windowsPapram.Item(i + 1))
                        SuanQituArea.Add(windowsPapram.Item(i + 2))

                        SuanQituArea.Add(AddGirderArea)
                        SuanQituArea.Add(windowsPapram.Item(i + 3))
                    Next
                End If

                ' The formula fragments are built from the regrouped collections, so they describe
                ' the same groups that are added to PolygonExtend below.
                Dim doorFormula As String = ReturnDoorFormula(dic)
                Dim windowFormula As String = ReturnWindowFormula(SuanQituArea)
                If dic IsNot Nothing Then
                    For i As Integer = 1 To dic.Count Step 4
                        ' Each door group adds its half difference times its second value, each
                        ' converted with CInt and scaled by 1000 twice. Example: 150 and 2100 add
                        ' 0.315.
                        PolygonExtend = PolygonExtend + ((CInt(dic.Item(i + 3)) / 1000 * CInt(dic(i + 1))) / 1000)
                    Next
                    If doorFormula.Length > 0 Then
                        ' The last character of the returned text is dropped and a minus sign
                        ' appended before joining the formula.
                        formula = formula + ".X 底宽:" + doorFormula.Substring(0, doorFormula.Length - 1) + "-"
                    End If

                End If

                If SuanQituArea IsNot Nothing Then
                    For i As Integer = 1 To SuanQituArea.Count Step 5
                        ' Window groups add the half difference at offset 3 times the second
                        ' value, scaled the same way as the door groups.
                        PolygonExtend = PolygonExtend + ((CInt(SuanQituArea.Item(i + 3)) / 1000 * (CInt(SuanQituArea.Item(i + 1)) / 1000)))
                    Next

                    If windowFormula.Length > 0 Then
                        formula = formula + ".X 高:" + windowFormula.Substring(0, windowFormula.Length - 1) + "-"
                    End If

                End If
                ' A trailing plus sign is trimmed so that the formula does not end in that
                ' operator.
                If formula IsNot Nothing AndAlso formula.Length > 0 Then
                    If formula.Substring(formula.Length - 1, 1) = "+" Then
                        formula = formula.Substring(0, formula.Length - 1)
                    End If
                End If
            End If


            ' The rectangular result includes the opening additions only when
            ' SubtractGirderWithBoard was set.
            result = PolygonExtend

        End If
        ' Runs in both branches, with item holding either the rule-collected ids or those left by
        ' GetWQMSubArea.
        GetDedectionsCheckContent(curEle, item, ElevationLib.MemoryProperDataClass.CurType, CountItem, calcResult)

    End Sub
#End Region

#Region "配筋工程量"

    ''' <summary>
    ''' 计算梁的包问面积
    ''' </summary>
    ''' <param name="poleAreaGraphys">柱子的图形数据 </param>
    ''' <remarks></remarks>
    Private Sub CalcGirderBaoWenArea(glist As List(Of Element), girderLenWidth As Collection, len As Double, width As Double, girderBWHeight As Double, isRect As Boolean,
                                     arrRule As ArrayList, poleLen As Double,
                                     poleAreaGraphys() As GraphicsBlock,
                                     boardPly As Double, TWallLen As Double, TwallLenWithoutPole As Double, QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CptLib.CalcResult, CountItem As String)
        ' Keyed ids of deducted neighbours, filled by the rule checks and then passed on to the
        ' cross-girder lookups.
        Dim item As New Collection
        Dim BoardExtend As Double = 0
        Dim TWallExtend As Double = 0
        Dim HasPole As Boolean = False
        Dim PoleExtend As Double = 0
        Dim HasGirder As Boolean = False
        Dim SubtractGirderWithBoard As Boolean = False
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Rule 1 sets HasPole, which also chooses the wall length below. It decides whether
            ' poleAreaGraphys is passed to the girder lookups and whether pole lengths are removed
            ' from girderLenWidth rows.
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(1))) Then
                HasPole = True
                PoleExtend = poleLen
                For Each ID As Integer In QM3DCheckIdClass.colPole
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If
            ' Either rule only sets HasGirder; the girder deduction values come later from the
            ' cross-girder lookups, not from parameters.
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(11))) OrElse
               arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(24))) Then
                HasGirder = True
            End If
            ' BoardExtend is subtracted from the height in every result formula below.
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(7))) Then
                BoardExtend = boardPly
                For Each ID As Integer In QM3DCheckIdClass.colBoard
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If
            ' Which wall length is deducted depends on whether the column rule is on. The ids
            ' added here come from colWall.
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(6))) OrElse
               arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(26))) Then
                If HasPole Then
                    TWallExtend = TWallLen
                Else
                    TWallExtend = TwallLenWithoutPole
                End If
                For Each ID As Integer In QM3DCheckIdClass.colWall
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If


            ' Rule 21 switches the result to the branch that adds either width or the per-row
            ' girder areas.
            If arrRule.Contains(multi_language.ResStr(LanguageKeywordsClass.Ko7t7mVa.Item(21))) Then
                SubtractGirderWithBoard = True
                For Each ID As Integer In QM3DCheckIdClass.colgirder
                    If Not item.Contains(ID.ToString) Then
                        item.Add(ID, ID.ToString)
                    End If
                Next
            End If
        End If
        Dim girderExtend As Double = 0
        Dim Girder1Extend As Double = 0
        Dim CrossGirderExtend As Double = 0
        Dim CrossGirderZ As Double = 0
        ' Runs only when a girder rule is on; otherwise girderExtend and CrossGirderZ stay 0.
        If HasGirder Then
            If glist IsNot Nothing AndAlso glist.Count > 0 Then
                ' Only the first element of glist is measured, and ConstructGirderAreaObj is
                ' called on it before GetCrossGirderLength.
                Dim Girder1 As Element = glist(0)
                ConstructGirderAreaObj(Girder1)
                If HasPole Then
                    GetCrossGirderLength(Girder1, Me.colGirder, poleAreaGraphys, Girder1Extend, CrossGirderExtend, Nothing, CrossGirderZ, Nothing, item)
                Else
                    GetCrossGirderLength(Girder1, Me.colGirder, Nothing, Girder1Extend, CrossGirderExtend, Nothing, CrossGirderZ, Nothing, item)
                End If
                ' The two lengths obtained from the lookup are summed into a single length
                ' deduction.
                girderExtend = CrossGirderExtend + Girder1Extend
            Else
                If HasPole Then
                    ' With no glist the lookup works from the current element and its graphic,
                    ' using girderBWHeight.
                    GetGirderBWCrossGirder(Me.curEle, Me.CurGraphy, girderBWHeight, Me.colGirder, poleAreaGraphys, girderExtend, CrossGirderZ, item)
                Else
                    GetGirderBWCrossGirder(Me.curEle, Me.CurGraphy, girderBWHeight, Me.colGirder, Nothing, girderExtend, CrossGirderZ, item)
                End If

            End If
        End If
        ' Example: len 6000, PoleExtend 400, girderExtend 250 and TWallExtend 0 give polyLen 5350.
        Dim polyLen As Double = len - (PoleExtend + girderExtend + TWallExtend)
        If SubtractGirderWithBoard Then
            ' With no per-row data, width is added to the height. Example: width 300,
            ' girderBWHeight 600, BoardExtend 120 and polyLen 5350 give 780 * 5350 / 1000000 =
            ' 4.173, less CrossGirderZ divided by 1000 twice.
            If girderLenWidth Is Nothing OrElse girderLenWidth.Count = 0 Then
                calcResult.formula = ".X 面积组成:" + CTDbl(width / 1000) + "*" + CTDbl(girderBWHeight / 1000) + "-" + CTDbl(BoardExtend / 1000) + "*" + CTDbl(len / 1000) &
                    "-" + CTDbl(PoleExtend / 1000) + "-" + CTDbl(TWallExtend / 1000) + "-" + CTDbl(girderExtend / 1000) + "-" + CTDbl(CrossGirderZ / 1000 / 1000)
                calcResult.result = (width + girderBWHeight - BoardExtend) * polyLen / 1000 / 1000 - CrossGirderZ / 1000 / 1000
            Else
                Dim AddGirderArea As Double = 0
                Dim Total As Integer = girderLenWidth.Count
                ' girderLenWidth is read as rows of three: length, width, and a pole length that
                ' is used only when HasPole. Its count must be a multiple of three, or the read at
                ' i + 2 fails.
                For i As Integer = 1 To Total Step 3
                    Dim poleLen1 As Double = 0
                    If HasPole Then
                        poleLen1 = girderLenWidth(i + 2)
                    End If
                    ' Example: the row 5000, 300, 400 with HasPole adds 300 * 4600 = 1380000,
                    ' which becomes 1.38 after scaling.
                    AddGirderArea = AddGirderArea + CDbl(girderLenWidth(i + 1)) * (CDbl(girderLenWidth(i)) - poleLen1)
                Next
                calcResult.formula = ".X 面积组成:" + CTDbl(girderBWHeight / 1000) + "-" + CTDbl(BoardExtend / 1000) + "*" + CTDbl(len / 1000) &
                    "-" + CTDbl(PoleExtend / 1000) + "-" + CTDbl(TWallExtend / 1000) + "-" + CTDbl(girderExtend / 1000) + "-" + CTDbl(CrossGirderZ / 1000 / 1000) + "+" + CTDbl(AddGirderArea / 1000 / 1000)
                calcResult.result = (girderBWHeight - BoardExtend) * polyLen / 1000 / 1000 - CrossGirderZ / 1000 / 1000 + AddGirderArea / 1000 / 1000
            End If
        Else
            calcResult.formula = ".X 面积组成:" + CTDbl(girderBWHeight / 1000) + "-" + CTDbl(BoardExtend / 1000) + "*" + CTDbl(len / 1000) &
                    "-" + CTDbl(PoleExtend / 1000) + "-" + CTDbl(TWallExtend / 1000) + "-" + CTDbl(girderExtend / 1000) + "-" + CTDbl(CrossGirderZ / 1000 / 1000)
            ' Without rule 21 the area is the height less board thickness, times polyLen, minus
            ' CrossGirderZ, all scaled by 1000 twice.
            calcResult.result = (girderBWHeight - BoardExtend) * polyLen / 1000 / 1000 - CrossGirderZ / 1000 / 1000
        End If

        ' Non-rectangular input is reported as zero with an empty formula, but only after the
        ' lookups above have run with item.
        If isRect = False Then
            calcResult.formula = ""
            calcResult.result = 0
        End If
        ' Runs for rectangular and non-rectangular input alike.
        GetDedectionsCheckContent(curEle, item, ElevationLib.MemoryProperDataClass.CurType, CountItem, calcResult)

    End Sub

#End Region

End Class
