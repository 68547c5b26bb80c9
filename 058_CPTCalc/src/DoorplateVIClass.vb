' Computes quantity results for the current element curEle. Calc calls SetPosValue(True), then
' builds one characteristic string from the element and its XH, LB, T, DM and PB parameters. Of
' the class names returned for MemoryProperDataClass.CurType, only a CMJ entry gets a result: a
' fixed count of 1, stored in qdcont under that name. The collection then goes through the item,
' QD and enterprise result steps in the order written.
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

Public Class DoorplateVIClass
    Inherits BaseGraphy
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcDoorplate()
    End Sub
    Private Sub CalcDoorplate()

        Dim classArray As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim qdcont As New Collection
        Dim curCharacteristic As String = ""
        ' Every AddCharacteristic call and AddAnnotation receive the same curCharacteristic, which
        ' each CalcResult below then carries.
        AddCharacteristic(curEle, curCharacteristic)
        Dim ptype As String = GetElemParameterString(curEle, Tbxx.XH)
        AddCharacteristic(Tbxx.XH, ptype, curCharacteristic)
        Dim type As String = GetElemParameterString(curEle, Tbxx.LB)
        AddCharacteristic(Tbxx.LB, type, curCharacteristic)

        Dim cLeb As String = GetElemParameterString(curEle, Tbxx.T)
        AddCharacteristic(Tbxx.T, cLeb, curCharacteristic)
        Dim LDM As String = GetElemParameterString(curEle, Tbxx.DM)
        AddCharacteristic(Tbxx.DM, LDM, curCharacteristic)
        Dim T As String = GetElemParameterString(curEle, Tbxx.PB)
        AddCharacteristic(Tbxx.PB, T, curCharacteristic)

        AddAnnotation(curEle, curCharacteristic)
        Dim strMid As String
        Dim Lev1name As String
        For Each strMid In classArray
            Dim cpmCur As New CptLib.CalcResult With {.characteristic = curCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, strMid)}

            Dim Qdpd As New Collection
            Lev1name = strMid
            ' A CMJ entry counts the element as one unit, and any other class name adds nothing,
            ' so qdcont stays empty when CMJ is absent. A second CMJ in classArray would fail,
            ' since Collection.Add rejects a duplicate key.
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
