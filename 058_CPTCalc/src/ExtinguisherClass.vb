' Computes quantity results for the current element curEle. After SetPosValue(True), a
' characteristic string is built from the element and its LBBM and PB parameters, and the class
' names returned for MemoryProperDataClass.CurType are scanned. Only a CMJ entry produces a
' result: a fixed count of 1, stored in qdcont under that name. The collection then goes through
' the item, QD and enterprise result steps in the order written.
Imports Autodesk.Revit.DB
Imports CptLib.ElementLib
Imports ElevationLib
Imports CptLib
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Func
Imports Line3DLib
Imports GraphicsMathLib.Line2DLib
Imports GraphicsMathLib
Imports CptLibExit
Imports CptLibExit.ExitClass
Imports CptLib.Param3DResultClass
Imports System.Math

Public Class ExtinguisherClass
    Inherits BaseGraphy
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcPoint()
    End Sub
    Private Sub CalcPoint()

        Dim classArray As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim qdcont As New Collection
        Dim curCharacteristic As String = ""
        AddCharacteristic(curEle, curCharacteristic)
        Dim lbtype As String = GetElemParameterString(curEle, Tbxx.LBBM)
        AddCharacteristic(Tbxx.LBBM, lbtype, curCharacteristic)
        Dim lbtype2 As String = GetElemParameterString(curEle, Tbxx.PB)
        AddCharacteristic(Tbxx.PB, lbtype2, curCharacteristic)

        AddAnnotation(curEle, curCharacteristic)
        Dim strMid As String
        Dim Lev1name As String
        For Each strMid In classArray
            Dim cpmCur As New CptLib.CalcResult With {.characteristic = curCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, strMid)}

            Dim Qdpd As New Collection
            Lev1name = strMid
            ' Class names other than CMJ add nothing, leaving qdcont empty if CMJ is absent. A
            ' repeated CMJ would make Collection.Add throw on the duplicate key.
            If Lev1name = Tbxx.CMJ Then
                cpmCur.formula = "1"
                cpmCur.result = 1
                GetDedectionsCheckContent(curEle, Qdpd, MemoryProperDataClass.CurType, Lev1name, cpmCur)
                qdcont.Add(cpmCur, Lev1name)
                Continue For
            Else
                Continue For
            End If
        Next
        GetItemResult(qdcont, Mode.ZDYDE) '获取正单元工程量
        GetItemResult(qdcont, Mode.ZDYQD)
        GetQDResult(qdcont, qdcont)
        GetEnterpriseResult(qdcont)
    End Sub
End Class
