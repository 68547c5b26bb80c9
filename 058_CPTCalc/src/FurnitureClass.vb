' Makes a count result for a furniture-style element. A characteristic text is built from the
' element itself and several named parameters, and the recognised item name gets a result of 1
' with its deduction check. The results then pass through the same shared result steps as in
' CurtainClass.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports RevitLib
Imports CptLib
Imports CommonLib
Imports CadLib
Imports CPTCalc.btFy13pd5uf4WC4h18

Public Class FurnitureClass
    Inherits BaseGraphy

    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcPoint()
    End Sub
    ''' <summary>
    ''' No sizes are read here; only the characteristic text and a fixed count are produced.
    ''' </summary>
    Private Sub CalcPoint()
        Dim Rply As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim RetB As Collection = New Collection

        '特征描述0025
        Dim Characteristic As String = ""
        AddCharacteristic(curEle, Characteristic)

        Dim DSty0003 As String = GetElemParameterString(curEle, ol99ukmDA(22264))
        AddCharacteristic(ol99ukmDA(22264), DSty0003, Characteristic)
        Dim DSty00056 As String = GetElemParameterString(curEle, ol99ukmDA(22890))
        AddCharacteristic(ol99ukmDA(22890), DSty00056, Characteristic)

        Dim lha01free As String
        lha01free = GetElemParameterString(curEle, ol99ukmDA(22446))
        AddCharacteristic(ol99ukmDA(22446), lha01free, Characteristic)
        Dim mark0002 As String = GetElemParameterString(curEle, ol99ukmDA(22902))
        AddCharacteristic(ol99ukmDA(22902), mark0002, Characteristic)
        Dim PosD0127 As String = GetElemParameterString(curEle, ol99ukmDA(22914))
        AddCharacteristic(ol99ukmDA(22914), PosD0127, Characteristic)
        ' Several candidate parameter names feed one entry, and that entry is labelled with the
        ' first name.
        Dim DSty0005 As String = GetElemParameterString(curEle, New String() {ol99ukmDA(22928), ol99ukmDA(22940), ol99ukmDA(22950), ol99ukmDA(22958), ol99ukmDA(22966)})
        AddCharacteristic(ol99ukmDA(22928), DSty0005, Characteristic)


        ''批注
        AddAnnotation(curEle, Characteristic)
        For Each Wd As String In Rply
            Dim Result As CalcResult = New CalcResult()
            Result.characteristic = Characteristic
            Result.remark = GetRemark(curEle, curValue.cptClass, Wd)


            Dim ResultTest As Collection = New Collection
            ' Only this one item name yields a result, so each element counts as exactly one.
            If Wd = ol99ukmDA(22350) Then
                Result.formula = ol99ukmDA(10916)
                Result.result = 1
                Call GetDedectionsCheckContent(curEle, ResultTest, MemoryProperDataClass.CurType, Wd, Result)


                ' A repeated item name in Rply would make this keyed Add throw.
                RetB.Add(Result, Wd)
            End If
        Next


        ' The post-processing order matches CurtainClass: both GetItemResult modes, then
        ' GetQDResult, then GetEnterpriseResult.
        GetItemResult(RetB, Mode.ZDYDE)
        GetItemResult(RetB, Mode.ZDYQD)

        GetQDResult(RetB, RetB)
        GetEnterpriseResult(RetB)
    End Sub

End Class
