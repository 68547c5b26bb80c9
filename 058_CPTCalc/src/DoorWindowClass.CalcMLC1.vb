' Builds the quantity results for a modular-brick door or window element and offers a parameter
' lookup that falls back from an element to its type. CalcMLC1 reads a spec value and the profile
' area from curEle and turns them into one MLCProperty holding door, window, brick and stable
' formulas and areas. It then walks the item names derived from the current type and adds one
' CalcResult per recognised name to a keyed Collection. When the quota rule is active, that
' collection is passed on through the item, list, and enterprise result steps in a fixed order.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports System.Math
Imports System.Data.SqlClient

Imports CptLib
Imports LockClass
Imports RevitLib
Imports ComponentProper.ComponentProper
Imports Autodesk.Revit.Attributes
Imports System.Runtime.InteropServices
Imports Func
Imports CADLib
Imports sysWinDraw = System.Drawing


Partial Public Class DoorWindowClass
    Inherits BaseGraphy
    '模数砖处理
    Private Sub CalcMLC1()
        ' The spec is read from a named property of curEle and, together with the profile area,
        ' selects the formulas below.
        Dim spec As String = RevitDBOClass.GetProperValue(curEle, PubModule.m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20518))
        '等效处理方法
        Dim area As Double = GetMLCProfileArea(curEle)
        Dim mlcFormula As MLCProperty = GetMLCDoorWindowAreaFormula(spec, area)

        ' Each name in this collection can produce at most one result entry.
        Dim nameSparate As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim result As Collection = New Collection
        Dim name As String = ElevationLib.MemoryProperDataClass.CurType
        Dim oldName As String = String.Empty
        Dim characteristic As String = ""

        ' Characteristic and annotation are handled once, before the loop, so every result entry
        ' gets the same characteristic string.
        AddCharacteristic(curEle, characteristic)
        AddAnnotation(curEle, characteristic)

        For Each te As String In nameSparate
            Dim cCalcResult As CalcResult = New CalcResult
            cCalcResult.characteristic = characteristic
            cCalcResult.remark = CStr(GetRemark(Me.curEle, curValue.cptClass, te))
            Dim checkedList As Collection = New Collection
            ' Names that match none of the five cases add nothing to result.
            Select Case te
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20402)
                    ' Formula and result come from mlcFormula only when user-defined rules are on;
                    ' otherwise they are left to GetDedectionsCheckContent and the CalcResult
                    ' defaults.
                    If PubModule.IsUserDefineRule Then
                        cCalcResult.formula = mlcFormula.doorFormula
                        cCalcResult.result = mlcFormula.doorArea
                    End If
                    GetDedectionsCheckContent(curEle, checkedList, ElevationLib.MemoryProperDataClass.CurType, te, cCalcResult)
                    ' The name is the Collection key, so a repeated name in nameSparate would make
                    ' Add throw.
                    result.Add(cCalcResult, te)
                    Continue For

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20422)
                    If PubModule.IsUserDefineRule Then
                        cCalcResult.formula = mlcFormula.windowFormula
                        cCalcResult.result = mlcFormula.windowArea
                    End If
                    GetDedectionsCheckContent(curEle, checkedList, ElevationLib.MemoryProperDataClass.CurType, te, cCalcResult)
                    result.Add(cCalcResult, te)
                    Continue For

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20530)
                    If PubModule.IsUserDefineRule Then
                        cCalcResult.formula = mlcFormula.mlcFormula
                        cCalcResult.result = mlcFormula.mlcArea
                    End If
                    GetDedectionsCheckContent(curEle, checkedList, ElevationLib.MemoryProperDataClass.CurType, te, cCalcResult)
                    result.Add(cCalcResult, te)
                    Continue For

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20544)
                    If PubModule.IsUserDefineRule Then
                        cCalcResult.formula = mlcFormula.stableFormula
                        cCalcResult.result = mlcFormula.stableArea
                    End If
                    GetDedectionsCheckContent(curEle, checkedList, ElevationLib.MemoryProperDataClass.CurType, te, cCalcResult)
                    result.Add(cCalcResult, te)
                    Continue For

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20556)
                    If PubModule.IsUserDefineRule Then
                        cCalcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10916)
                        ' This item gets a fixed count of 1 rather than an area.
                        cCalcResult.result = 1
                    End If
                    GetDedectionsCheckContent(curEle, checkedList, ElevationLib.MemoryProperDataClass.CurType, te, cCalcResult)
                    result.Add(cCalcResult, te)
                    Continue For

            End Select
        Next

        ' The follow-up steps all work on the finished result collection and run only under this
        ' rule. GetParamResult runs only for one component class.
        If PubModule.isQDDERule Then
            If curValue.cptClass = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6828) Then
                GetParamResult()
            End If

            GetItemResult(result, Mode.ZDYDE)
            GetItemResult(result, Mode.ZDYQD)

            ' The same collection is passed as both arguments.
            GetQDResult(result, result)

            GetEnterpriseResult(result)
        End If

    End Sub
    ''' <summary>
    ''' Searches the instance first and falls back to its type element only when the instance lookup
    ''' returns Nothing. If the type lookup also returns Nothing, Nothing is returned.
    ''' </summary>
    Public Shared Function GetElemParameter(elem As Element, PName As String) As Autodesk.Revit.DB.Parameter
        Dim p = RevitVersionClass.GetElemParameter(elem, PName)
        If p Is Nothing Then
            Dim elemT = PubModule.m_doc.GetElement(elem.GetTypeId)
            p = RevitVersionClass.GetElemParameter(elemT, PName)

        End If

        Return p
    End Function

End Class
