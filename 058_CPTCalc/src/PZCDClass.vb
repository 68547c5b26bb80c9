' Calculates a quantity for the current element from its plan area. Calc first calls
' SetPosValue(True) and then CalcPZCD. CalcPZCD divides the graphic's area by 1000 twice, so an
' area of 2,500,000 gives 2.5. It fills a CalcResult for the count item of the current type and
' collects it by item name. When IsQDDERule is set, the collected results then go through the four
' totalling calls in a fixed order.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports ElevationLib
''' <summary>
''' 功能：   屋面锚垫片
''' </summary>
Public Class PZCDClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 705
    ''' <summary>
    ''' 功能：   构造函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' 功能：    计算函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcPZCD()
    End Sub
    ''' <summary>
    ''' 功能：   计算
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcPZCD()
        Dim area As Double = CurGraphy.CalcArea()
        Dim calcItemDatas As New Microsoft.VisualBasic.Collection
        Dim calcItemDatasForDisplay As New Microsoft.VisualBasic.Collection
        calcItemDatas.Add(area / 1000 / 1000, CNames.CptCalc_ItemNo, , )
        calcItemDatasForDisplay.Add(CTDbl(area / 1000 / 1000), CNames.CptCalc_ItemNo, , )
        Dim setCptName As Microsoft.VisualBasic.Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colResultDORLETOR As New Microsoft.VisualBasic.Collection
        Dim curType As String = MemoryProperDataClass.CurType
        Dim floorName As String = String.Empty
        Dim characteristics As String = ""
        AddCharacteristic(Me.curEle, characteristics)
        AddAnnotation(Me.curEle, characteristics)
        For Each calcCptName As String In setCptName
            Dim result As New CptLib.CalcResult With {.characteristic = characteristics, .remark = GetRemark(Me.curEle, curValue.cptClass, calcCptName)}
            Dim col3DCheckId As New Microsoft.VisualBasic.Collection '记录所有扣减的id
            Select Case calcCptName
                Case CNames.CptCalc_countName
                    ' Formula and result are set only under a user-defined rule. Otherwise the
                    ' CalcResult keeps the values it was constructed with, yet still goes through
                    ' the deduction check and into the totals.
                    If IsUserDefineRule = True Then
                        result.formula = CTDbl(area / 1000 / 1000)
                        result.result = area / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(Me.curEle, col3DCheckId, MemoryProperDataClass.CurType, calcCptName, result)
                    ' The collection is keyed by item name, so a name that appears twice in
                    ' setCptName would make this Add fail.
                    colResultDORLETOR.Add(result, calcCptName)
                ' Other items are not added to colResultDORLETOR, so they take no part in the totals.
                Case Else
                    result.formula = ""
                    result.result = 0
            End Select
        Next
        ' 求清单总量

        If IsQDDERule Then
            GetItemResult(colResultDORLETOR, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colResultDORLETOR, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colResultDORLETOR, colResultDORLETOR)
            GetEnterpriseResult(colResultDORLETOR)
        End If
    End Sub
End Class
