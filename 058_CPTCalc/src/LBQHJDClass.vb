' Computes takeoff quantities for the 混筑段 members: girder volume, bottom-board volume, side-wall
' volume and girder area. Each Calc method first reads the rule list (arrRule) to pick which
' class-level member collections are offered as deductions. It then calls a Get*Param helper once
' per graphics block, which returns that block's dimensions and deducted amounts and also adds
' deducting items to a shared collection. From those values the method builds a readable formula
' string and a numeric total. Finally it passes the deducting items to GetDedectionsCheckContent,
' so the member collections must be filled before any Calc method runs.
Imports Autodesk.Revit.DB
Imports ElevationLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    Public Shared MFno As Integer = 820
    Public Shared MidFno As Integer = 819
    ''' <summary>
    ''' The category collections start as Nothing and are only read here: a Calc method copies one
    ''' into a local when arrRule names its keyword ("墙底" selects colFloor, "侧墙" colTwall, "垫梁"
    ''' colGirder, and so on). A collection never filled stays Nothing, and that category is then
    ''' never deducted.
    ''' </summary>
    Private colFloor As Collection = Nothing '底
    Private colGirder As Collection = Nothing '垫梁
    Private colPole As Collection = Nothing '断梁柱
    Private colKQPole As Collection = Nothing '孔桥洞墩桩
    Private colKPole As Collection = Nothing '平台墩桩
    Private colGPole As Collection = Nothing   '交叉梁柱
    Private colQPole As Collection = Nothing '桥墩桩
    Private colTwall As Collection = Nothing '侧墙
    Private colWall As Collection = Nothing '侧墙

    Public Shared NeedSubClassNames As String() = {"LBQHJD_底", "LBQHJD_垫梁", "LBQHJD_断梁柱", "LBQHJD_侧墙", "LBQHJD_平台墩桩", "LBQHJD_孔桥洞墩桩", "LBQHJD_桥墩桩", "LBQHJD_JL5_底", "LBQHJD_JL40_底", "LBQHJD_JL5_垫梁", "LBQHJD_JL40_垫梁", "LBQHJD_JL5_断梁柱", "LBQHJD_JL40_断梁柱"}
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sums the girder volume over every block in griderObjs. girderElems is indexed in step with
    ''' griderObjs, so it must be at least as long. The total and its formula are written into
    ''' calcResult.
    ''' </summary>
    Private Sub CalcHJDGirderVol(girderElems() As Element, griderObjs() As CadLib.GraphicsBlock, xs As Double, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        '混筑段底垫梁工程量归集后，根据规则设置，从中选择需要出具的计算书
        Dim kpoles As Collection = Nothing
        Dim qpoles As Collection = Nothing
        Dim pole As Collection = Nothing
        Dim gpoles As Collection = Nothing
        Dim poles As Collection = Nothing
        Dim twalls As Collection = Nothing
        Dim walls As Collection = Nothing
        Dim allWalls As Collection = Nothing
        Dim floors As Collection = Nothing
        Dim girders As Collection = Nothing
        Dim isds As New Collection
        ' When arrRule is Nothing or empty, every local selection stays Nothing, so the parameter
        ' helper is offered no neighbouring members to deduct.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("平台墩桩") Then
                kpoles = colKPole
            End If
            If arrRule.Contains("桥墩桩") Then
                qpoles = colQPole
            End If
            If arrRule.Contains("交叉梁柱") Then
                gpoles = colGPole
            End If
            ' Pile sets are combined in two steps: platform and bridge piles into pole, then pole
            ' with the cross girder-columns into poles.
            Call AddTwoCollection(kpoles, qpoles, pole)
            Call AddTwoCollection(pole, gpoles, poles)
            If arrRule.Contains("垫梁") Then
                girders = colGirder
            End If
            If arrRule.Contains("墙底") Then
                floors = colFloor
            End If
            If arrRule.Contains("侧墙") Then
                twalls = colTwall
            End If
            ' The "超挖回填" and "基坑土石方" branches are empty, so these keywords do not change the
            ' selection.
            If arrRule.Contains("超挖回填") Then
            End If
            Call AddTwoCollection(twalls, walls, allWalls)

            If arrRule.Contains("基坑土石方") Then
            End If
        End If
        ' Each block yields one GirderVolParam from GetGirderParam, which also appends its
        ' deducting items to isds. The params are kept in block order and read back from index 1,
        ' because Collection is 1-based.
        Dim girderVpars As New Collection
        If griderObjs IsNot Nothing Then
            For i As Integer = 0 To griderObjs.Length - 1
                Dim girderVPar As GirderVolParam = Nothing
                Call GetGirderParam(pole, twalls, girders, floors, griderObjs(i), girderElems(i), girderVPar, isds)
                girderVpars.Add(girderVPar)
            Next
        End If
        ' The formula and result are reset here, so any earlier contents of calcResult are
        ' replaced rather than added to.
        calcResult.formula = ""
        calcResult.result = 0

        If girderVpars.Count > 0 Then
            For i2 As Integer = 1 To girderVpars.Count
                Dim girderVpar As GirderVolParam = girderVpars(i2)
                ' Lengths are shown divided by 1000 and volumes by 1000³, matching the scaling in
                ' the result line. Each value is wrapped in a ““…”” pair. The coefficient xs is
                ' used in the result but does not appear in this text.
                calcResult.formula = calcResult.formula & "““" & girderVpar.name & "”” ＝（““" & CTDbl(girderVpar.width / 1000) & "”” × ““" & CTDbl(girderVpar.height / 1000) & "”” ×（““" & CTDbl(girderVpar.len / 1000) & "”” - ““" & CTDbl(girderVpar.bigger / 1000) & "”” - ““" & CTDbl(girderVpar.relater / 1000) & "”” )-（““" & CTDbl(girderVpar.poleVol / 1000 / 1000 / 1000) & "””+““" & CTDbl(girderVpar.twallVol / 1000 / 1000 / 1000) & "””+““" & CTDbl(girderVpar.girderVol / 1000 / 1000 / 1000) & "””+““" & CTDbl(girderVpar.boardVol / 1000 / 1000 / 1000)
                ' The gross prism width × height × (len − bigger − relater) is scaled by xs, then
                ' the four deducted volumes are subtracted and the result is divided by 1000³.
                ' Example: 400 × 600 × (5000 − 200 − 300) with xs 1 and no deductions gives
                ' 1,080,000,000, which becomes 1.08.
                calcResult.result += ((girderVpar.width * girderVpar.height * (girderVpar.len - girderVpar.bigger - girderVpar.relater) * xs - (girderVpar.poleVol + girderVpar.twallVol + girderVpar.girderVol + girderVpar.boardVol)) / 1000 / 1000 / 1000)
            Next
        End If
        ' If the formula begins with a full-width ＋, only that first character is dropped. The
        ' length check keeps Substring from running on an empty string.
        If calcResult.formula.Length > 0 Then
            If calcResult.formula.Substring(0, 1) = "＋" Then
                calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
            End If
        End If

        '给体积元素赋值扣减内容
        Call GetDedectionsCheckContent(curEle, isds, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Sums bottom-board volume per block. The threshold hold is compared against each board's
    ''' DArea after multiplying hold by 1000², so hold is given in the displayed area unit.
    ''' </summary>
    Private Sub CalcHjdBoardVol(boardElems() As Element, BoardObjs() As CadLib.GraphicsBlock, xs As Double, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String, hold As Double)
        '混筑段底板体积工程量归集后，根据规则设置，从中选择需要出具的计算书
        Dim kpoles As Collection = Nothing
        Dim qpoles As Collection = Nothing
        Dim pole As Collection = Nothing
        Dim gpoles As Collection = Nothing
        Dim poles As Collection = Nothing
        Dim twalls As Collection = Nothing
        Dim walls As Collection = Nothing
        Dim allWalls As Collection = Nothing
        Dim floors As Collection = Nothing
        Dim girders As Collection = Nothing
        Dim overHs As Boolean = False
        Dim isd As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("平台墩桩") Then
                kpoles = colKPole
            End If
            If arrRule.Contains("桥墩桩") Then
                qpoles = colQPole
            End If
            If arrRule.Contains("交叉梁柱") Then
                gpoles = colGPole
            End If
            Call AddTwoCollection(kpoles, qpoles, pole)
            Call AddTwoCollection(pole, gpoles, poles)
            If arrRule.Contains("垫梁") Then
                girders = colGirder
            End If
            If arrRule.Contains("墙底") Then
                floors = colFloor
            End If
            If arrRule.Contains("侧墙") Then
                twalls = colTwall
            End If
            If arrRule.Contains("超挖回填") Then
            End If
            Call AddTwoCollection(twalls, walls, allWalls)

            If arrRule.Contains("基坑土石方") Then
            End If
            ' Only this keyword lets a board's DArea be taken off its BArea, and even then only
            ' when DArea reaches the hold threshold.
            If arrRule.Contains("混筑段总体积是否扣减超挖回填体积") Then
                overHs = True
            End If
        End If
        Dim boardVpars As New Collection
        If BoardObjs IsNot Nothing Then
            For i As Integer = 0 To BoardObjs.Length - 1
                Dim girderVPar As BoardVolParam = Nothing
                ' Unlike the girder volume method, this call receives poles, which also includes
                ' the cross girder-columns when "交叉梁柱" is selected.
                Call GetBoardParam(poles, twalls, girders, floors, BoardObjs(i), boardElems(i), girderVPar, isd)
                boardVpars.Add(girderVPar)
            Next
        End If
        calcResult.formula = ""
        calcResult.result = 0

        If boardVpars.Count > 0 Then
            For i2 As Integer = 1 To boardVpars.Count
                Dim girderVpar As BoardVolParam = boardVpars(i2)
                ' Example: with hold 1 the threshold is 1,000,000. A board with DArea 2,000,000
                ' and overHs True takes this branch, while DArea 500,000 or overHs False falls to
                ' the plain BArea branch.
                If girderVpar.DArea >= hold * 1000 * 1000 AndAlso overHs <> False Then
                    calcResult.formula = calcResult.formula & "““”” ＝（““" & CTDbl(girderVpar.BArea / 1000 / 1000) & "””- ““" & CTDbl(girderVpar.DArea / 1000 / 1000) & "”” ）× ““" & CTDbl(girderVpar.Ply / 1000) & "”” -（““" & CTDbl(girderVpar.poleVol / 1000 / 1000 / 1000) & "””+““" & CTDbl(girderVpar.twallVol / 1000 / 1000 / 1000) & "””+““" & CTDbl(girderVpar.girderVol / 1000 / 1000 / 1000) & "””+““" & CTDbl(girderVpar.overVol / 1000 / 1000 / 1000)
                    ' With BArea 10,000,000, DArea 2,000,000, Ply 300, xs 1 and no deductions,
                    ' (10,000,000 − 2,000,000) × 300 / 1000³ gives 2.4. overVol is subtracted in
                    ' both branches.
                    calcResult.result = calcResult.result + (((girderVpar.BArea - girderVpar.DArea) * girderVpar.Ply * xs - (girderVpar.poleVol + girderVpar.twallVol + girderVpar.girderVol + girderVpar.overVol)) / 1000 / 1000 / 1000)
                Else
                    ' The no-hold branch uses the whole BArea × Ply, so its formula text has no
                    ' DArea term.
                    calcResult.formula = calcResult.formula & "““”” ＝（““" & CTDbl(girderVpar.BArea / 1000 / 1000) & "”” × ““" & CTDbl(girderVpar.Ply / 1000) & "”” -（““" & CTDbl(girderVpar.poleVol / 1000 / 1000 / 1000) & "”” + ““" & CTDbl(girderVpar.twallVol / 1000 / 1000 / 1000) & "””+““" & CTDbl(girderVpar.girderVol / 1000 / 1000 / 1000) & "””+““" & CTDbl(girderVpar.overVol / 1000 / 1000 / 1000)
                    calcResult.result = calcResult.result + ((girderVpar.BArea * girderVpar.Ply * xs - (girderVpar.poleVol + girderVpar.twallVol + girderVpar.girderVol + girderVpar.overVol)) / 1000 / 1000 / 1000)
                End If
            Next
        End If
        ' The same leading-＋ trim is applied as for girders, so the shown formula never starts
        ' with that sign.
        If calcResult.formula.Length > 0 Then
            If calcResult.formula.Substring(0, 1) = "＋" Then
                calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
            End If
        End If

        ' calcResult already holds the summed board volume here and is passed on together with the
        ' collected deducting items.
        Call GetDedectionsCheckContent(curEle, isd, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Sums side-wall volume. wallObjs, wallObjs1, wallObjs2 and walls are read at the same index
    ''' for each wall, so the last three must each be at least as long as wallObjs.
    ''' </summary>
    Private Sub CalcTWallVol(walls() As Element, wallObjs() As CadLib.GraphicsBlock, wallObjs1() As CadLib.GraphicsBlock, wallObjs2() As CadLib.GraphicsBlock, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim kpoles As Collection = Nothing
        Dim qpoles As Collection = Nothing
        Dim pole As Collection = Nothing
        Dim gpoles As Collection = Nothing
        Dim poles As Collection = Nothing
        Dim twalls As Collection = Nothing
        Dim walls2 As Collection = Nothing
        Dim allWalls As Collection = Nothing
        Dim floors As Collection = Nothing
        Dim girders As Collection = Nothing
        Dim isds As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("平台墩桩") Then
                kpoles = colKPole
            End If
            If arrRule.Contains("桥墩桩") Then
                qpoles = colQPole
            End If
            If arrRule.Contains("交叉梁柱") Then
                gpoles = colGPole
            End If
            Call AddTwoCollection(kpoles, qpoles, pole)
            Call AddTwoCollection(pole, gpoles, poles)
            If arrRule.Contains("垫梁") Then
                girders = colGirder
            End If
            If arrRule.Contains("墙底") Then
                floors = colFloor
            End If
            If arrRule.Contains("侧墙") Then
                twalls = colTwall
            End If
            If arrRule.Contains("超挖回填") Then
            End If
            Call AddTwoCollection(twalls, walls2, allWalls)

            If arrRule.Contains("基坑土石方") Then
            End If
        End If
        Dim girderVpars As New Collection
        If wallObjs IsNot Nothing Then
            For i As Integer = 0 To wallObjs.Length - 1
                Dim girderVPar As TWallVolParam = Nothing
                ' The pile set passed here is pole (platform plus bridge piles), and the argument
                ' order is girders, floors, twalls, which differs from the girder helpers.
                Call GetWallParam(pole, girders, floors, twalls, wallObjs(i), wallObjs1(i), wallObjs2(i), walls(i), girderVPar, isds)
                girderVpars.Add(girderVPar)
            Next
        End If
        calcResult.formula = ""
        calcResult.result = 0

        If girderVpars.Count > 0 Then
            For i2 As Integer = 1 To girderVpars.Count
                Dim girderVpar As TWallVolParam = girderVpars(i2)
                ' The height term uses girderFormula, text supplied by GetWallParam, in place of a
                ' numeric girder-height value. Unlike the other methods, no xs factor applies to
                ' walls.
                calcResult.formula = calcResult.formula & "““" & girderVpar.name & "”” ＝ (““" & CTDbl(girderVpar.len / 1000) & "”” -““" & CTDbl(girderVpar.twallLen / 1000) & "”” ）×（““" & CTDbl(girderVpar.height / 1000) & girderVpar.girderFormula & ")×““" & CTDbl(girderVpar.ply / 1000) & "”” -（““" & CTDbl(girderVpar.poleVol / 1000 / 1000 / 1000) & "””+““" & CTDbl(girderVpar.twallVol / 1000 / 1000 / 1000) & "”” ）"
                ' Example: len 6000, twallLen 1000, height 3000, girderHeight 500, ply 250 gives
                ' 5000 × 2500 × 250 = 3,125,000,000, which becomes 3.125 before any pole or wall
                ' deduction.
                calcResult.result += ((girderVpar.len - girderVpar.twallLen) * (girderVpar.height - girderVpar.girderHeight) * girderVpar.ply - girderVpar.poleVol - girderVpar.twallVol) / 1000 / 1000 / 1000
            Next
        End If
        If calcResult.formula.Length > 0 Then
            If calcResult.formula.Substring(0, 1) = "＋" Then
                calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
            End If
        End If
        '给体积元素赋值扣减内容
        Call GetDedectionsCheckContent(curEle, isds, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Computes girder area. Unlike the volume methods, the caller's result and formula are
    ''' appended to and never cleared here, so passing non-empty values accumulates onto them. The
    ''' deduction content is based on girderModuleFaceArr.
    ''' </summary>
    Private Sub CalcHjlGirderArea(girderElems() As Element, griderObjs() As CadLib.GraphicsBlock, girderModuleFaceArr As FaceArray, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByRef result As Double, ByRef formula As String, countItem As String)
        Dim kpoles As Collection = Nothing
        Dim qpoles As Collection = Nothing
        Dim pole As Collection = Nothing
        Dim gpoles As Collection = Nothing
        Dim poles As Collection = Nothing
        Dim twalls As Collection = Nothing
        Dim walls As Collection = Nothing
        Dim allWalls As Collection = Nothing
        Dim floors As Collection = Nothing
        Dim girders As Collection = Nothing
        Dim isds As New Collection
        Dim isHoldback As Boolean = False
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("平台墩桩") Then
                kpoles = colKPole
            End If
            If arrRule.Contains("桥墩桩") Then
                qpoles = colQPole
            End If
            If arrRule.Contains("交叉梁柱") Then
                gpoles = colGPole
            End If
            Call AddTwoCollection(kpoles, qpoles, pole)
            Call AddTwoCollection(pole, gpoles, poles)
            If arrRule.Contains("垫梁") Then
                girders = colGirder
            End If
            If arrRule.Contains("墙底") Then
                floors = colFloor
            End If
            If arrRule.Contains("侧墙") Then
                twalls = colTwall
            End If
            If arrRule.Contains("超挖回填") Then
            End If
            Call AddTwoCollection(twalls, walls, allWalls)
            ' isHoldback selects the three-face perimeter (two sides plus the bottom width) and is
            ' also passed to GetGirderParam, which may change which areas it deducts.
            If arrRule.Contains("扣除回填面积") Then
                isHoldback = True
            End If
        End If
        Dim girderAreas As New Collection
        If griderObjs IsNot Nothing Then
            For i As Integer = 0 To griderObjs.Length - 1
                Dim girderVPar As GirderAreaParam = Nothing
                ' This GetGirderParam call has an extra Nothing before the block and the
                ' isHoldback flag, and it returns a GirderAreaParam instead of a volume param.
                Call GetGirderParam(pole, twalls, girders, floors, Nothing, griderObjs(i), girderElems(i), girderVPar, isHoldback, isds)
                girderAreas.Add(girderVPar)
            Next
        End If

        If girderAreas.Count > 0 Then
            For i2 As Integer = 1 To girderAreas.Count
                Dim girderVpar As GirderAreaParam = girderAreas(i2)
                ' Example: height 600, width 400, len − bigger − relater 4500. With isHoldback the
                ' area is (1200 + 400) × 4500 = 7,200,000, which becomes 7.2. Without it, 1200 ×
                ' 4500 gives 5.4.
                If isHoldback Then
                    formula = formula & "““" & girderVpar.name & "”” ＝（““" & CTDbl(girderVpar.height / 1000) & "””×2+““" & CTDbl(girderVpar.width / 1000) & "””)×（““" & CTDbl(girderVpar.len / 1000) & "”” -““" & CTDbl(girderVpar.bigger / 1000) & "””- ““" & CTDbl(girderVpar.relater / 1000) & "”” ）-（““" & CTDbl(girderVpar.poleArea / 1000 / 1000) & "””+““" & CTDbl(girderVpar.twallArea / 1000 / 1000) & "””+““" & CTDbl(girderVpar.girderArea / 1000 / 1000) & "””+““" & CTDbl(girderVpar.boardArea / 1000 / 1000)
                    result += ((girderVpar.height * 2 + girderVpar.width) * (girderVpar.len - girderVpar.bigger - girderVpar.relater) - girderVpar.poleArea - girderVpar.twallArea - girderVpar.girderArea - girderVpar.boardArea) / 1000 / 1000
                Else
                    formula = formula & "““" & girderVpar.name & "”” ＝（““" & CTDbl(girderVpar.height / 1000) & "””  ×" & "““”” × ( ““" & CTDbl(girderVpar.len / 1000) & "”” - ““" & CTDbl(girderVpar.bigger / 1000) & "”” - ““" & CTDbl(girderVpar.relater / 1000) & "”” )-（““" & CTDbl(girderVpar.poleArea / 1000 / 1000) & "””+““" & CTDbl(girderVpar.twallArea / 1000 / 1000) & "””+““" & CTDbl(girderVpar.girderArea / 1000 / 1000) & "””+““" & CTDbl(girderVpar.boardArea / 1000 / 1000)
                    ' Areas are scaled by 1000² here, not 1000³ as in the volume methods.
                    result += (girderVpar.height * 2 * (girderVpar.len - girderVpar.bigger - girderVpar.relater) - girderVpar.poleArea - girderVpar.twallArea - girderVpar.girderArea - girderVpar.boardArea) / 1000 / 1000
                End If
            Next
        End If
        ' The trim works on the ByRef formula, so it also affects any text the caller passed in.
        If formula.Length > 0 Then
            If formula.Substring(0, 1) = "＋" Then
                formula = formula.Substring(1, formula.Length - 1)
            End If
        End If
        ' Deduction content is attached to the girder face array rather than curEle, and
        ' calcResult's result and formula fields are not set by this method.
        Call GetDedectionsCheckContent(girderModuleFaceArr, isds, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
