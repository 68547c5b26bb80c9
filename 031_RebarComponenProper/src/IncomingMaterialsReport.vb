' Hosts four sheets on a form and fills them from one another: remnant bars are set against cut
' pieces of the same specification, and cut pieces are packed greedily onto stock bars to produce
' cutting patterns, with a total row per specification and stock length.
' btnOptimalCombination_Click runs the packing first, which refills _totalRowDatas, and only then
' builds the rest and scrap statistics, which read those total rows. Calculation settings are read
' from a fresh CalculateSetting each time they are needed; they supply the stock lengths (one
' value, or short and long separated by a slash) and the scrap threshold. The shared IsOpen flag
' records whether the form is loaded, and closing the form stores every sheet's data.
Imports System.Text.RegularExpressions

Public Class IncomingMaterialsReport
    ''' <summary>
    ''' Set at the end of Load and cleared on FormClosed; being Shared, it is one flag for every
    ''' instance of the form.
    ''' </summary>
    Public Shared IsOpen As Boolean
    Private _cs As CalculateSetting
    Private _cmsSheet As CuttingMaterialSummarySheet
    Private _rmSheet As RestMaterialSheet
    Private _cmcoSheet As CuttingMaterialCombinatorialOptimizationSheet
    Private _rsmsTable As RestScrapMaterialStatisticalTable
    ''' <summary>
    ''' Total rows collected by GetCuttingMaterialCombination during one optimisation run;
    ''' btnOptimalCombination_Click replaces the list before each run and the statistics methods
    ''' read it afterwards, so they reflect only the latest run.
    ''' </summary>
    Private _totalRowDatas As New List(Of CuttingMaterialCombinatorialOptimizationSheet.BoundData)

    ''' <summary>
    ''' Each sheet is created, docked to fill its group box with padding of 5 and added to it; the
    ''' button handlers and FormClosed use these fields, so they rely on Load having run.
    ''' </summary>
    Private Sub IncomingMaterialsReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '下料材料汇总表  
        _cmsSheet = New CuttingMaterialSummarySheet
        _cmsSheet.Dock = DockStyle.Fill
        _cmsSheet.Padding = New Padding(5)
        grpCuttingMaterialSummarySheet.Controls.Add(_cmsSheet)
        '剩余材料表  
        _rmSheet = New RestMaterialSheet
        _rmSheet.Dock = DockStyle.Fill
        _rmSheet.Padding = New Padding(5)
        grpRestMaterialSheet.Controls.Add(_rmSheet)
        '下料材料组合优化表  
        _cmcoSheet = New CuttingMaterialCombinatorialOptimizationSheet
        _cmcoSheet.Dock = DockStyle.Fill
        _cmcoSheet.Padding = New Padding(5)
        grpCuttingMaterialCombinatorialOptimizationSheet.Controls.Add(_cmcoSheet)
        '剩料废料统计表 
        _rsmsTable = New RestScrapMaterialStatisticalTable
        _rsmsTable.Dock = DockStyle.Fill
        _rsmsTable.Padding = New Padding(5)
        grpRestScrapMaterialStatisticalTable.Controls.Add(_rsmsTable)

        IsOpen = True
    End Sub

    ''' <summary>
    ''' Each remnant may stand in for one piece of the same specification that is strictly shorter,
    ''' and pieces are taken in sheet order until the remnant count runs out. Example: 5 remnants of
    ''' 9000 against rows of 3000 needing 3 and 4000 needing 4, none yet deducted, give 3 to the
    ''' first row and 2 to the second, leaving the remnant row with 5 deducted and 0 surplus.
    ''' </summary>
    Private Sub btnDeductRestMaterial_Click(sender As Object, e As EventArgs) Handles btnDeductRestMaterial.Click
        '刷新剩余材料表 
        _rmSheet.InitPartColumnData()
        Dim rmBoundDatas As List(Of RestMaterialSheet.BoundData) = _rmSheet.bds

        '按照查询的先后顺序处理（表格中的顺序）
        _cmsSheet.SortData()
        '刷新下料材料汇总表
        _cmsSheet.InitPartColumnData()
        Dim cmsBoundDatas As List(Of CuttingMaterialSummarySheet.BoundData) = _cmsSheet.bds

        ' Both bound lists are read after their sheets are initialised; if either is missing,
        ' nothing is deducted and neither sheet is refreshed.
        If rmBoundDatas Is Nothing OrElse cmsBoundDatas Is Nothing Then
            Return
        End If

        For i As Integer = 0 To rmBoundDatas.Count - 1
            Dim rmBoundData As RestMaterialSheet.BoundData = rmBoundDatas(i)
            Dim rmSpecification As String = rmBoundData.Specification
            Dim rmLength As Integer = rmBoundData.RestMaterialLength
            Dim rmRootNumber As Integer = rmBoundData.RestMaterialRootNumber
            Dim rmOldRootNumber As Integer = rmRootNumber
            Dim deductRootNumber As Integer = 0
            Dim isExist As Boolean = False

            ' Rows with no specification, no length or no count are skipped and keep whatever
            ' deduction values they had.
            If Not String.IsNullOrEmpty(rmSpecification) AndAlso rmLength > 0 AndAlso rmRootNumber > 0 Then
                For j As Integer = 0 To cmsBoundDatas.Count - 1
                    Dim cmsBoundData As CuttingMaterialSummarySheet.BoundData = cmsBoundDatas(j)
                    Dim cmsSpecification As String = cmsBoundData.Specification
                    Dim cmsLength As Integer = cmsBoundData.CuttingMaterialLength
                    Dim cmsRootNumber As Integer = cmsBoundData.CuttingMaterialRootNumber
                    Dim cmsDeductRootNumber As Integer = 0
                    ' Deductions already recorded on the summary row count against it; text that
                    ' does not parse counts as 0.
                    Integer.TryParse(cmsBoundData.RestMaterialRootNumber, cmsDeductRootNumber)
                    ' Pieces of this summary row still open to deduction.
                    Dim cmsDifferenceRootNumber As Integer = cmsRootNumber - cmsDeductRootNumber

                    If rmSpecification.Equals(cmsSpecification) Then
                        '规格相符  
                        If rmLength > cmsLength Then
                            ' Only a strictly longer remnant matches, not an equal one. The flag
                            ' is set even when the row has nothing left to take, so the remnant
                            ' row may record a deduction of 0.
                            isExist = True
                            Dim deductRootNumber2 As Integer = Math.Min(rmRootNumber, cmsDifferenceRootNumber)
                            ' The deduction accumulates on the summary row, and ActualAmount
                            ' becomes what is still to be cut from new stock.
                            cmsBoundData.RestMaterialRootNumber = cmsDeductRootNumber + deductRootNumber2
                            cmsBoundData.ActualAmount = cmsRootNumber - cmsBoundData.RestMaterialRootNumber
                            deductRootNumber += deductRootNumber2
                            rmRootNumber -= deductRootNumber2
                            ' Once this remnant row is used up, the remaining summary rows are not
                            ' examined for it.
                            If rmRootNumber <= 0 Then
                                Exit For
                            End If
                        End If
                    End If

                Next
            End If

            ' Remnant rows that matched no piece keep their previous deduction and surplus values.
            If isExist Then
                rmBoundData.DeductCuttingMaterialRootNumber = deductRootNumber
                rmBoundData.SurplusRestMaterialRootNumber = rmOldRootNumber - deductRootNumber
            End If
        Next

        _rmSheet.RefreshData()
        _cmsSheet.RefreshData()
    End Sub

    ''' <summary>
    ''' Any earlier settings dialog is disposed before a new one is shown modally, so _cs holds at
    ''' most one instance.
    ''' </summary>
    Private Sub btnCalculateSetting_Click(sender As Object, e As EventArgs) Handles btnCalculateSetting.Click
        If _cs IsNot Nothing Then
            _cs.Dispose()
        End If
        _cs = New CalculateSetting
        _cs.ShowDialog()
    End Sub

    Private Sub btnOptimalCombination_Click(sender As Object, e As EventArgs) Handles btnOptimalCombination.Click
        ' Cleared first because GetCuttingMaterialCombination appends one total row per pattern
        ' group, and the statistics built below are computed from this list.
        _totalRowDatas = New List(Of CuttingMaterialCombinatorialOptimizationSheet.BoundData)

        Dim cmcoBounds As List(Of CuttingMaterialCombinatorialOptimizationSheet.BoundData) = GetCuttingMaterialCombinatorialOptimizationSheetData()
        ' Nothing means no settings could be read, and the sheet then keeps its previous rows; an
        ' empty list still replaces them.
        If cmcoBounds IsNot Nothing Then
            _cmcoSheet.bds = cmcoBounds
            _cmcoSheet.RefreshData()
        End If

        ' Has to follow the combination step, since the per-pattern statistics rows and the grand
        ' total come from _totalRowDatas.
        Dim rsmsBounds As List(Of RestScrapMaterialStatisticalTable.BoundData) = GetRestScrapMaterialStatisticalTableDatas()
        If rsmsBounds IsNot Nothing Then
            _rsmsTable.bds = rsmsBounds
            _rsmsTable.RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' 获取下料材料组合优化表数据
    ''' </summary>
    ''' <returns></returns>
    Private Function GetCuttingMaterialCombinatorialOptimizationSheetData() As List(Of CuttingMaterialCombinatorialOptimizationSheet.BoundData)
        ' Builds all pattern rows, specification by specification in settings order, splitting
        ' each specification's pieces by stock length first when two stock lengths are configured.
        Dim cs As New CalculateSetting
        Dim csDatas As List(Of CalculateSetting.BoundData) = cs.ReadData()
        If csDatas Is Nothing Then
            Return Nothing
        End If

        '按照查询的先后顺序处理（表格中的顺序）
        _cmsSheet.SortData()
        Dim rtnDatas As New List(Of CuttingMaterialCombinatorialOptimizationSheet.BoundData)
        ' Declared outside both loops, so separators also fall between specifications. A separator
        ' goes before each non-empty group except the first. A group that yields nothing leaves
        ' the flag as it was.
        Dim isAdd As Boolean = False

        ''从计算设置中获取长、短边的原材长度
        For Each item As CalculateSetting.BoundData In csDatas
            '规格  
            Dim specification As String = item.Specification
            '原材长度  
            Dim rawMaterialLengths() As String = item.RawMaterialLength.Split("/"c)
            '碎料长度  
            Dim scrapMaterialLength As Integer = item.ScrapMaterialLength

            ''判断库中同规格是否有数据
            Dim cmsSpecifieds As List(Of CuttingMaterialSummarySheet.BoundData) = _cmsSheet.GetSpecifiedSpecificationDatas(specification)
            ' Settings for specifications absent from the summary produce no rows.
            If cmsSpecifieds Is Nothing OrElse cmsSpecifieds.Count = 0 Then
                Continue For
            End If

            Dim cmsGroupDic As New Dictionary(Of Integer, List(Of CuttingMaterialSummarySheet.BoundData))
            ' One part means a single stock length; two parts give short and long lengths, parts
            ' after the second are ignored, and CInt fails on text that is not a number.
            If rawMaterialLengths.Length = 1 Then
                ' With one stock length every piece goes into the group, including pieces longer
                ' than the stock, which CombinationOperation never places.
                cmsGroupDic.Add(CInt(rawMaterialLengths(0)), cmsSpecifieds)
            Else
                Dim shortLength As Integer = CInt(rawMaterialLengths(0))
                Dim longLength As Integer = CInt(rawMaterialLengths(1))
                ''下料长度与原材长度分组
                cmsGroupDic = GetCuttingMaterialSummaryGroupDatas(shortLength, longLength, cmsSpecifieds)
            End If

            If cmsGroupDic Is Nothing Then
                Continue For
            End If

            ''将每个原材的规格、根数、长度，从下料材料汇总表中拿出来，把其对应的rootNumber和cuttingMaterialLength，利用组合，放到组合表中。
            For Each rawCmsDataPair As KeyValuePair(Of Integer, List(Of CuttingMaterialSummarySheet.BoundData)) In cmsGroupDic
                ''获取最优组合
                Dim cmcoBoundData As List(Of CuttingMaterialCombinatorialOptimizationSheet.BoundData) = GetCuttingMaterialCombination(specification, rawCmsDataPair.Key, scrapMaterialLength, rawCmsDataPair.Value, isAdd)
                If cmcoBoundData Is Nothing OrElse cmcoBoundData.Count = 0 Then
                    isAdd = rtnDatas.Count > 0
                    Continue For
                Else
                    ''isAdd:是否添加分隔行
                    isAdd = True
                    ' Groups are appended in settings order and then in dictionary order within a
                    ' specification.
                    rtnDatas.AddRange(cmcoBoundData)
                End If
            Next
        Next

        Return rtnDatas
    End Function

    ''' <summary>
    ''' 获取最优组合
    ''' </summary>
    ''' <param name="specification">规格</param>
    ''' <param name="rawMaterialLength">原料材料长度</param>
    ''' <param name="scrapMaterialLength">碎料长度</param>
    ''' <param name="cmsBoundDatas">下料材料汇总数据</param>
    ''' <param name="isAddSeparateRow">是否添加分隔行</param>
    ''' <returns></returns>
    Private Function GetCuttingMaterialCombination(specification As String, rawMaterialLength As Integer, scrapMaterialLength As Integer, cmsBoundDatas As List(Of CuttingMaterialSummarySheet.BoundData), isAddSeparateRow As Boolean) As List(Of CuttingMaterialCombinatorialOptimizationSheet.BoundData)
        If cmsBoundDatas Is Nothing Then
            Return Nothing
        End If

        Dim newCmsBoundDatas As New List(Of CuttingMaterialSummarySheet.BoundData)
        ' CombinationOperation lowers CuttingMaterialRootNumber on the rows it receives, so it is
        ' handed the results of Copy() rather than the sheet's own rows.
        cmsBoundDatas.ForEach(Sub(x) newCmsBoundDatas.Add(x.Copy()))
        ''组合
        Dim cmcoBoundDatas As New List(Of CuttingMaterialCombinatorialOptimizationSheet.BoundData)
        CombinationOperation(specification, rawMaterialLength, scrapMaterialLength, newCmsBoundDatas, cmcoBoundDatas)
        ' Nothing when no piece fits the stock, so the caller adds neither a separator nor a total
        ' for this group.
        If cmcoBoundDatas Is Nothing OrElse cmcoBoundDatas.Count = 0 Then
            Return Nothing
        End If

        ''是否添加分隔行
        If isAddSeparateRow Then
            ' The separator is a fresh row with none of its fields set here, placed above the
            ' group's pattern rows.
            cmcoBoundDatas.Insert(0, New CuttingMaterialCombinatorialOptimizationSheet.BoundData(1))
        End If

        ' The total row adds each pattern row's lengths once for every bar it is cut from, and
        ' sums RootNumber on its own.
        Dim totalRowData As New CuttingMaterialCombinatorialOptimizationSheet.BoundData(1)
        totalRowData.Specification = "总计"   ''规格
        totalRowData.TotalRowSpecificationNumber = specification  ''合计行的规格数值
        totalRowData.RawMaterialLength = rawMaterialLength  ''原材长度/米
        Dim tRootNumber As Integer = 0  ''投入根数 
        Dim tCuttingMaterialCombinationLength As Integer = 0  ''下料材料组合长度 mm
        Dim tRestMaterialLength As Integer = 0  ''剩余材料长度 mm 
        Dim tScrapMaterialLength As Integer = 0  ''废料长度 mm

        cmcoBoundDatas.ForEach(Sub(x)
                                   ''计算合计行
                                   tRootNumber += x.RootNumber
                                   ' Lengths are in millimetres here and converted to metres
                                   ' below.
                                   tCuttingMaterialCombinationLength += x.CuttingMaterialCombinationLength * x.RootNumber
                                   tRestMaterialLength += x.RestMaterialLength * x.RootNumber
                                   tScrapMaterialLength += x.ScrapMaterialLength * x.RootNumber
                               End Sub)

        ''下料材料组合长度/剩余材料长度/废料长度 单位转换为米，并设置到合计行中
        totalRowData.RootNumber = tRootNumber
        ' Example: patterns summing to 25500 mm give 25.5 m; the Integer column gets CInt(25.5) =
        ' 26 because CInt rounds halves to even, while the text column keeps 25.5米.
        totalRowData.CuttingMaterialCombinationLength = CInt(Math.Round(tCuttingMaterialCombinationLength / 1000, 2))
        ' The statistics methods parse this text back to a number after trimming the 米 suffix.
        totalRowData.CuttingMaterialCombination = String.Format("{0}米", Math.Round(tCuttingMaterialCombinationLength / 1000, 2))
        ' Rest and scrap text stays unset when its sum is 0, and the statistics methods branch on
        ' that emptiness.
        If tRestMaterialLength <> 0 Then
            totalRowData.RestMaterialLength = String.Format("{0}米", Math.Round(tRestMaterialLength / 1000, 2))
        End If
        If tScrapMaterialLength <> 0 Then
            totalRowData.ScrapMaterialLength = String.Format("{0}米", Math.Round(tScrapMaterialLength / 1000, 2))
        End If
        ' The same object goes into _totalRowDatas and into the returned list.
        _totalRowDatas.Add(totalRowData)

        cmcoBoundDatas.Add(totalRowData)

        Return cmcoBoundDatas
    End Function

    ''' <summary>
    ''' 组合操作
    ''' </summary>
    ''' <param name="specification">规格</param>
    ''' <param name="rawMaterialLength">原料材料长度</param>
    ''' <param name="restScrapLength">碎料长度</param>
    ''' <param name="cmsBoundDatas">下料材料汇总数据</param>
    ''' <param name="cmcoBoundDatas">下料材料组合优化数据</param>
    Private Sub CombinationOperation(specification As String, rawMaterialLength As Double, restScrapLength As Integer, cmsBoundDatas As List(Of CuttingMaterialSummarySheet.BoundData), ByRef cmcoBoundDatas As List(Of CuttingMaterialCombinatorialOptimizationSheet.BoundData))
        ' Stock length still free in the bar being filled; the Double parameter is converted to
        ' Integer here.
        Dim usedRawMaterialLength As Integer = rawMaterialLength  ''已使用原计材料长度
        Dim factorDatas As New List(Of FactorCmsBoundData)
        Dim isFind As Boolean = False

        ''遍历下料材料汇总表，将大于组合原料的下料材料依次寻找倍数，取不大于原料长度的一种，一直到下料材料的长度与原料相等，或小于组合原料的长度
        For j As Integer = 0 To cmsBoundDatas.Count - 1
            Dim cmsBoundData As CuttingMaterialSummarySheet.BoundData = cmsBoundDatas(j)
            ' Rows with a blank count or length, or a count of 0, take no part in the pattern.
            If String.IsNullOrEmpty(cmsBoundData.CuttingMaterialRootNumber) OrElse String.IsNullOrEmpty(cmsBoundData.CuttingMaterialLength) Then
                Continue For
            End If

            ''下料材料的根数 
            Dim rootNumber As Integer = CInt(cmsBoundData.CuttingMaterialRootNumber)
            If rootNumber = 0 Then
                Continue For
            End If

            ''下料材料的长度
            Dim spacing As Integer = CInt(cmsBoundData.CuttingMaterialLength)
            ' A piece longer than the free length is skipped, and later, shorter rows may still
            ' fill the gap.
            If usedRawMaterialLength - spacing >= 0 Then
                isFind = True  ''找到了合适的倍数
                ''取最大倍数:为了方便后期计算所取的倍数是：能被余数整除的最大值
                Dim fmod As Double = usedRawMaterialLength Mod spacing
                Dim factor As Integer = (usedRawMaterialLength - fmod) / spacing
                ''倍数不能超过下料材料本身的根数 
                factor = Math.Min(rootNumber, factor)
                '' 存起来
                factorDatas.Add(New FactorCmsBoundData(factor, cmsBoundData))
                '' 减去已经占用的长度：从组合原料中减去当前下料材料的长度 * 取的最大倍数
                usedRawMaterialLength = usedRawMaterialLength - spacing * factor
                ''剩余长度等于下料材料长度时，直接break
                If usedRawMaterialLength - spacing = 0 Then
                    ' Without the cap the remainder is always shorter than spacing, so this exit
                    ' is reached only when the row's count limited the factor; the rows after it
                    ' are then not tried for this pattern.
                    Exit For
                End If
            End If

        Next

        ''如果没有找到合适的倍数，直接返回 
        If Not isFind Then
            ' The recursion ends here, once no row with a positive count fits in an empty bar.
            Return
        End If

        ' Despite its name this tracks the smallest number of bars any chosen row can fill at its
        ' factor; that minimum becomes the pattern's repeat count.
        Dim fCuttingMaterialLength As Double = Double.MaxValue  ''最短
        Dim fCuttingMaterialLengthFactor As Integer = 0  ''最短
        Dim fCuttingMaterialCombination As String = String.Empty
        Dim fCuttingMaterialCombinationLength As Integer = 0  ''下料材料组合长度/mm

        For Each factorData As FactorCmsBoundData In factorDatas
            Dim factor As Integer = factorData.Factor
            Dim cmsBoundData As CuttingMaterialSummarySheet.BoundData = factorData.Data
            Dim rootNumber As Integer = CInt(cmsBoundData.CuttingMaterialRootNumber)
            Dim fmod As Integer = rootNumber Mod factor
            ' Whole bars this row can supply: 5 pieces at factor 2 give (5 − 1) / 2 = 2. Because
            ' each factor is capped at its row's count, this is always at least 1.
            Dim combinationRootNumber As Integer = (rootNumber - fmod) / factor
            If combinationRootNumber < fCuttingMaterialLength Then
                fCuttingMaterialLengthFactor = combinationRootNumber
                fCuttingMaterialLength = combinationRootNumber
            End If
            ''结果：例如"7.31+7.31+7.31"
            Dim fCuttingMaterial As String = IIf(factor = 1, String.Format("{0}", cmsBoundData.CuttingMaterialLength), String.Format("{0}*{1}", cmsBoundData.CuttingMaterialLength, factor))
            fCuttingMaterialCombination = fCuttingMaterialCombination & fCuttingMaterial & "+"
            fCuttingMaterialCombinationLength = fCuttingMaterialCombinationLength + CDbl(cmsBoundData.CuttingMaterialLength) * factor
        Next

        ''生成下料材料组合优化数据
        Dim cmcoBoundData As New CuttingMaterialCombinatorialOptimizationSheet.BoundData(1)
        cmcoBoundData.RawMaterialLength = rawMaterialLength
        cmcoBoundData.Specification = specification
        cmcoBoundData.RootNumber = fCuttingMaterialLengthFactor
        cmcoBoundData.CuttingMaterialCombination = fCuttingMaterialCombination.TrimEnd("+"c)
        cmcoBoundData.CuttingMaterialCombinationLength = fCuttingMaterialCombinationLength
        ''剩余材料长度 = 原材长度 - 下料组合长度
        If usedRawMaterialLength > 0 Then
            ' A leftover longer than the scrap threshold counts as rest material, otherwise as
            ' scrap, so 400 with a threshold of 500 is scrap; a leftover of 0 sets neither.
            If usedRawMaterialLength > restScrapLength Then
                '' 放到剩余材料长度表格中
                cmcoBoundData.RestMaterialLength = usedRawMaterialLength
            Else
                '' 碎料
                cmcoBoundData.ScrapMaterialLength = usedRawMaterialLength
            End If
        End If

        ' Example, stock 9000 with rows 4000×3, 2500×10 and 600×5: the first pattern is
        ' 4000*2+600, 8600 mm on min(1, 5) = 1 bar with 400 left; counts become 1, 10 and 4, and
        ' the next call yields 4000+2500*2 on 1 bar with nothing left.
        cmcoBoundDatas.Add(cmcoBoundData)

        '' 将剩余的下料材料根数重新赋值,并用剩余的下料材料组合
        For Each cmsBoundData As CuttingMaterialSummarySheet.BoundData In cmsBoundDatas
            For Each factorData As FactorCmsBoundData In factorDatas
                ' Rows are matched by SerialNumber, and each chosen row loses repeat count ×
                ' factor pieces; since both are at least 1, every call removes pieces and the
                ' recursion always reaches the return above.
                If cmsBoundData.SerialNumber = factorData.Data.SerialNumber Then
                    Dim factor As Integer = factorData.Factor
                    ''相同的数据
                    cmsBoundData.CuttingMaterialRootNumber = CDbl(cmsBoundData.CuttingMaterialRootNumber) - fCuttingMaterialLengthFactor * factor
                    Exit For
                End If
            Next
        Next

        ''递归遍历
        CombinationOperation(specification, rawMaterialLength, restScrapLength, cmsBoundDatas, cmcoBoundDatas)
    End Sub

    ''' <summary>
    ''' 获取下料材料汇总表分组数据
    ''' </summary>
    ''' <param name="shortRawMaterialLength">短边长度</param>
    ''' <param name="longRawMaterialLength">长边长度</param>
    ''' <param name="datas">下料材料汇总数据</param>
    ''' <returns></returns>
    Private Function GetCuttingMaterialSummaryGroupDatas(shortRawMaterialLength As Integer, longRawMaterialLength As Integer, datas As List(Of CuttingMaterialSummarySheet.BoundData)) As Dictionary(Of Integer, List(Of CuttingMaterialSummarySheet.BoundData))
        If datas Is Nothing Then
            Return Nothing
        End If

        Dim rtnDatas As New Dictionary(Of Integer, List(Of CuttingMaterialSummarySheet.BoundData))
        For Each data As CuttingMaterialSummarySheet.BoundData In datas
            Dim cmsLength As Integer = data.CuttingMaterialLength
            Dim rawLength As Integer = longRawMaterialLength
            If cmsLength <= shortRawMaterialLength Then
                rawLength = shortRawMaterialLength  ''默认是短边
            End If

            If rtnDatas.ContainsKey(rawLength) Then
                rtnDatas(rawLength).Add(data)
            Else
                rtnDatas.Add(rawLength, New List(Of CuttingMaterialSummarySheet.BoundData) From {data})
            End If
        Next
        Return rtnDatas
    End Function

    ''' <summary>
    ''' 获取剩料废料统计表数据（总计行）
    ''' </summary>
    ''' <returns></returns>
    Private Function GetRestScrapMaterialStatisticalTableDatas() As List(Of RestScrapMaterialStatisticalTable.BoundData)
        Dim tRestScrapMaterialStatisticalTableDatas As New List(Of RestScrapMaterialStatisticalTable.BoundData)

        Dim notCombinationRestScrapMaterialBoundDatas As List(Of RestScrapMaterialStatisticalTable.BoundData) = GetNotCombinationRestScrapMaterialBoundDatas()
        If notCombinationRestScrapMaterialBoundDatas IsNot Nothing Then
            tRestScrapMaterialStatisticalTableDatas.AddRange(notCombinationRestScrapMaterialBoundDatas)
        End If

        Dim combinationRestScrapMaterialBoundDatas As List(Of RestScrapMaterialStatisticalTable.BoundData) = GetCombinationRestScrapMaterialBoundDatas()
        If combinationRestScrapMaterialBoundDatas IsNot Nothing Then
            tRestScrapMaterialStatisticalTableDatas.AddRange(combinationRestScrapMaterialBoundDatas)
        End If

        If tRestScrapMaterialStatisticalTableDatas Is Nothing OrElse tRestScrapMaterialStatisticalTableDatas.Count = 0 Then
            Return Nothing
        End If

        Dim totalRowData As New RestScrapMaterialStatisticalTable.BoundData(1)
        totalRowData.Specification = "总计"

        Dim tIncomingMaterial As Double = 0  ''进料材料总重 
        Dim tRestMaterial As Double = 0  ''剩余材料总重 
        Dim tScrapMaterial As Double = 0  ''废料总重 

        ' Cut length is always added; each rest or scrap text that is present is added too, all in
        ' metres.
        _totalRowDatas.ForEach(Sub(x)
                                   tIncomingMaterial += CDbl(x.CuttingMaterialCombination.Trim("米"c))
                                   If Not String.IsNullOrEmpty(x.RestMaterialLength) AndAlso Not String.IsNullOrEmpty(x.ScrapMaterialLength) Then
                                       tRestMaterial += CDbl(x.RestMaterialLength.Trim("米"c))
                                       tScrapMaterial += CDbl(x.ScrapMaterialLength.Trim("米"c))
                                   ElseIf Not String.IsNullOrEmpty(x.ScrapMaterialLength) Then
                                       tScrapMaterial += CDbl(x.ScrapMaterialLength.Trim("米"c))
                                   ElseIf Not String.IsNullOrEmpty(x.RestMaterialLength) Then
                                       tRestMaterial += CDbl(x.RestMaterialLength.Trim("米"c))
                                   End If
                               End Sub)

        ''碎料率=废料/总重；带入的是米 0.001,保留两位数    
        Dim restMaterialRate As Double = 0
        ' Both rates share one denominator, cut plus rest plus scrap. Example: 25.5 m cut, 0.4 m
        ' rest and 0.1 m scrap give 0.4 / 26 × 100 = 1.54 and 0.1 / 26 × 100 = 0.38, so
        ' utilisation is 98.08.
        If tRestMaterial <> 0 Then
            restMaterialRate = Math.Round(tRestMaterial / (tIncomingMaterial + tRestMaterial + tScrapMaterial) * 100, 2)
            totalRowData.RestMaterialRate = String.Format("{0:F2}", restMaterialRate)
        End If
        Dim scrapMaterialRate As Double = 0
        If tScrapMaterial <> 0 Then
            scrapMaterialRate = Math.Round(tScrapMaterial / (tIncomingMaterial + tRestMaterial + tScrapMaterial) * 100, 2)
            totalRowData.ScrapMaterialRate = String.Format("{0:F2}", scrapMaterialRate)
        End If
        ' A zero sum leaves its rate blank but still subtracts 0, so with no total rows at all the
        ' utilisation reads 100.00.
        totalRowData.FinishedProductUtilizationRate = String.Format("{0:F2}", 100 - restMaterialRate - scrapMaterialRate)

        Dim tTotalWeight As Double = 0  ''总重
        tRestScrapMaterialStatisticalTableDatas.ForEach(Sub(x)
                                                            ' Every row's TotalWeight text has to parse as a
                                                            ' number; the sum is shown with a t suffix.
                                                            tTotalWeight += CDbl(x.TotalWeight)
                                                        End Sub)
        totalRowData.TotalWeight = String.Format("{0}t", tTotalWeight)

        tRestScrapMaterialStatisticalTableDatas.Add(totalRowData)

        Return tRestScrapMaterialStatisticalTableDatas
    End Function

    ''' <summary>
    ''' 获取未进行“材料组合优化”表的“剩料废料统计表”的数据 
    ''' </summary>
    ''' <returns></returns>
    Private Function GetNotCombinationRestScrapMaterialBoundDatas() As List(Of RestScrapMaterialStatisticalTable.BoundData)
        ''按照查询的先后顺序处理（表格中的顺序）
        _cmsSheet.SortData()
        ' Weighs the pieces of each specification in the summary and returns one row per
        ' specification whose weight is not zero.
        Dim specificationDic As Dictionary(Of String, List(Of CuttingMaterialSummarySheet.BoundData)) = _cmsSheet.TransformSpecificationDic()
        If specificationDic Is Nothing OrElse specificationDic.Count = 0 Then
            Return Nothing
        End If

        ' The settings may be missing; every specification is then weighed as if it had no
        ' setting.
        Dim cs As New CalculateSetting
        Dim csDatas As List(Of CalculateSetting.BoundData) = cs.ReadData()
        Dim tRestScrapMaterialStatisticalTableDatas As New List(Of RestScrapMaterialStatisticalTable.BoundData)

        For Each item As KeyValuePair(Of String, List(Of CuttingMaterialSummarySheet.BoundData)) In specificationDic
            Dim specification As String = item.Key
            Dim cmsDatas As List(Of CuttingMaterialSummarySheet.BoundData) = item.Value
            If cmsDatas Is Nothing OrElse cmsDatas.Count = 0 Then
                Continue For
            End If

            '''获取长短边计算设置
            Dim isc As Boolean = False
            Dim isCs As CalculateSetting.BoundData = Nothing
            If csDatas IsNot Nothing Then
                ' Return only ends the lambda for the current setting, so every setting is visited
                ' and the last one with this specification wins.
                csDatas.ForEach(Sub(x)
                                    If x.Specification = specification Then
                                        isc = True
                                        isCs = x
                                    Else
                                        Return
                                    End If
                                End Sub)
            End If

            '''获取密度
            Dim sRegex1 As New Regex("\d+\.\d+")
            ' Density is the first decimal number in the specification and diameter its first run
            ' of digits; if the decimal comes first, the digits before its point are taken as the
            ' diameter. For diameter 12 and density 7.85 the weight per metre is π/4 × 144 × 7.85
            ' / 1000 ≈ 0.888.
            Dim density As Double = CDbl(sRegex1.Match(specification).Value)
            '''获取直径
            Dim sRegex2 As New Regex("\d+")
            Dim diameter As String = sRegex2.Match(specification).Value

            '''单支重量
            Dim singleWeight As Double = Math.PI / 4 * CDbl(diameter) ^ 2 * density / 1000
            '''总重
            Dim totalWeight As Double = 0
            ' With a setting, only pieces longer than LongRawMaterialLength are weighed; without
            ' one, every piece is. The weight per metre comes from diameter and density: at 0.888,
            ' 6000 mm × 100 pieces gives 0.888 × 6 × 100 / 1000 = 0.5328.
            If isc Then
                cmsDatas.ForEach(Sub(x)
                                     ' The comparison uses the setting's LongRawMaterialLength
                                     ' even when the setting gives a single stock length.
                                     If CInt(x.CuttingMaterialLength) > isCs.LongRawMaterialLength Then
                                         totalWeight += singleWeight * (CDbl(x.CuttingMaterialLength) / 1000) * CDbl(x.CuttingMaterialRootNumber) / 1000
                                     End If
                                 End Sub)
            Else
                cmsDatas.ForEach(Sub(x)
                                     totalWeight += singleWeight * (CDbl(x.CuttingMaterialLength) / 1000) * CDbl(x.CuttingMaterialRootNumber) / 1000
                                 End Sub)
            End If

            ' Specifications with nothing weighed get no row in the statistics.
            If totalWeight = 0 Then
                Continue For
            End If

            Dim rsmsBoundData As New RestScrapMaterialStatisticalTable.BoundData(1)
            rsmsBoundData.Specification = specification
            ' Stored unrounded, unlike the weights of the per-pattern rows.
            rsmsBoundData.TotalWeight = CStr(totalWeight)
            rsmsBoundData.FinishedProductUtilizationRate = "不适用"

            tRestScrapMaterialStatisticalTableDatas.Add(rsmsBoundData)
        Next

        Return tRestScrapMaterialStatisticalTableDatas
    End Function

    ''' <summary>
    ''' 获取进行“材料组合优化”表的“剩料废料统计表”的数据 
    ''' </summary>
    ''' <returns></returns>
    Private Function GetCombinationRestScrapMaterialBoundDatas() As List(Of RestScrapMaterialStatisticalTable.BoundData)
        If _totalRowDatas Is Nothing OrElse _totalRowDatas.Count = 0 Then
            Return Nothing
        End If

        Dim rtnDatas As New List(Of RestScrapMaterialStatisticalTable.BoundData)

        ''进料规格根数 
        _totalRowDatas.ForEach(Sub(x)
                                   Dim data As New RestScrapMaterialStatisticalTable.BoundData(1)
                                   data.Specification = x.TotalRowSpecificationNumber
                                   data.RawMaterialLength = x.RawMaterialLength
                                   ' The bar count is the group's sum of pattern repeats.
                                   data.IncomingMaterialRootNumber = x.RootNumber

                                   ''总重 
                                   '''获取密度
                                   Dim sRegex1 As New Regex("\d+\.\d+")
                                   ' The specification comes from TotalRowSpecificationNumber,
                                   ' because the total row's Specification column holds the total
                                   ' label.
                                   Dim density As Double = CDbl(sRegex1.Match(data.Specification).Value)
                                   '''获取直径
                                   Dim sRegex2 As New Regex("\d+")
                                   Dim diameter As String = sRegex2.Match(data.Specification).Value
                                   '''单支重量
                                   Dim singleWeight As Double = Math.PI / 4 * CDbl(diameter) ^ 2 * density / 1000
                                   ' Weight comes from stock length and bar count: at 0.888, 9000 mm
                                   ' and 3 bars give 0.888 × 9 × 3 / 1000 = 0.023976, rounded to 0.024.
                                   Dim totalWeight As Double = Math.Round(singleWeight * (CInt(data.RawMaterialLength) / 1000) * CInt(data.IncomingMaterialRootNumber) / 1000, 3)
                                   data.TotalWeight = String.Format("{0}", totalWeight)

                                   ''成品利用率 
                                   Dim tCuttingMaterialCombination As Double = CDbl(x.CuttingMaterialCombination.Trim("米"c))  ''下料材料长度
                                   ' Example with scrap only: 8.6 m cut and 0.4 m scrap give 0.4 /
                                   ' 9 × 100 = 4.44 and utilisation 95.56; with neither rest nor
                                   ' scrap the row gets the fixed text instead of rates.
                                   If String.IsNullOrEmpty(x.RestMaterialLength) AndAlso String.IsNullOrEmpty(x.ScrapMaterialLength) Then
                                       data.FinishedProductUtilizationRate = "不适用"
                                   ElseIf String.IsNullOrEmpty(x.RestMaterialLength) Then  ''只有废料
                                       Dim tScrapMaterial As Double = CDbl(x.ScrapMaterialLength.Trim("米"c))
                                       Dim scrapMaterialRate As Double = Math.Round(tScrapMaterial / (tCuttingMaterialCombination + tScrapMaterial) * 100, 2)
                                       data.ScrapMaterialRate = String.Format("{0}", scrapMaterialRate)
                                       data.FinishedProductUtilizationRate = String.Format("{0}", 100 - scrapMaterialRate)
                                   ElseIf String.IsNullOrEmpty(x.ScrapMaterialLength) Then  ''只有剩余材料
                                       Dim tRestMaterial As Double = CDbl(x.RestMaterialLength.Trim("米"c))
                                       Dim restMaterialRate As Double = Math.Round(tRestMaterial / (tCuttingMaterialCombination + tRestMaterial) * 100, 2)
                                       data.RestMaterialRate = String.Format("{0}", restMaterialRate)
                                       data.FinishedProductUtilizationRate = String.Format("{0}", 100 - restMaterialRate)
                                   Else  ''有废料也有剩余材料
                                       Dim tRestMaterial As Double = CDbl(x.RestMaterialLength.Trim("米"c))
                                       Dim tScrapMaterial As Double = CDbl(x.ScrapMaterialLength.Trim("米"c))
                                       Dim restMaterialRate As Double = Math.Round(tRestMaterial / (tCuttingMaterialCombination + tRestMaterial + tScrapMaterial) * 100, 2)
                                       Dim scrapMaterialRate As Double = Math.Round(tScrapMaterial / (tCuttingMaterialCombination + tRestMaterial + tScrapMaterial) * 100, 2)
                                       data.RestMaterialRate = String.Format("{0}", restMaterialRate)
                                       data.ScrapMaterialRate = String.Format("{0}", scrapMaterialRate)
                                       data.FinishedProductUtilizationRate = String.Format("{0}", 100 - restMaterialRate - scrapMaterialRate)
                                   End If

                                   rtnDatas.Add(data)
                               End Sub)

        Return rtnDatas
    End Function

    ''' <summary>
    ''' IsOpen is cleared first, then each sheet stores its data in the order summary, remnant,
    ''' optimisation, statistics.
    ''' </summary>
    Private Sub IncomingMaterialsReport_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        IsOpen = False

        _cmsSheet.StoreData()
        _rmSheet.StoreData()
        _cmcoSheet.StoreData()
        _rsmsTable.StoreData()
    End Sub

#Region "辅助类"
    ''' <summary>
    ''' 因数与下料材料汇总数据
    ''' </summary>
    Public Class FactorCmsBoundData

        ''' <summary>
        ''' 倍数
        ''' </summary>
        Public Factor As Integer

        ''' <summary>
        ''' 下料材料汇总数据
        ''' </summary>
        Public Data As CuttingMaterialSummarySheet.BoundData

        ''' <summary>
        ''' Used by CombinationOperation: Data is the very row in the list being packed and Factor
        ''' is how many of its pieces go into one bar of the current pattern.
        ''' </summary>
        Public Sub New(factor As Integer, data As CuttingMaterialSummarySheet.BoundData)
            Me.Factor = factor
            Me.Data = data
        End Sub

    End Class
#End Region
End Class
