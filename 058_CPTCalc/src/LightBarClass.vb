' Computes a length-based quantity for the current element curEle. After SetPosValue(True), a
' characteristic string is built from the element and its XH, GCKS and LHCZ parameters. Of the
' class names returned for MemoryProperDataClass.CurType, only a ZK entry gives a result: the
' element length in millimetres divided by 1000, stored in qdcont under that name. The collection
' then goes through the item, QD and enterprise result steps in the order written.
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

Public Class LightBarClass
    Inherits BaseGraphy
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcDoorHead()
    End Sub
    Private Sub CalcDoorHead()

        Dim classArray As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim qdcont As New Collection
        Dim curCharacteristic As String = ""
        AddCharacteristic(curEle, curCharacteristic)
        Dim ptype As String = GetElemParameterString(curEle, Tbxx.XH)
        AddCharacteristic(Tbxx.XH, ptype, curCharacteristic)
        Dim gcks As String = GetElemParameterString(curEle, Tbxx.GCKS)
        AddCharacteristic(Tbxx.GCKS, gcks, curCharacteristic)
        Dim lhcz As String = GetElemParameterString(curEle, Tbxx.LHCZ)
        AddCharacteristic(Tbxx.LHCZ, lhcz, curCharacteristic)
        AddAnnotation(curEle, curCharacteristic)
        Dim strMid As String
        Dim Lev1name As String
        For Each strMid In classArray
            Dim cpmCur As New CptLib.CalcResult With {.characteristic = curCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, strMid)}

            Dim Qdpd As New Collection
            Lev1name = strMid
            ' Only ZK is handled here, so no CMJ result is produced and qdcont is empty when ZK is
            ' absent. A repeated ZK would make Collection.Add throw on the duplicate key.
            If Lev1name = Tbxx.ZK Then
                Dim len As Double = 0.0
                ' A location curve gives the length directly. Otherwise the curves from
                ' GetMidLine1 are summed, each converted from feet to millimetres by 304.8.
                If curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                    len = CType(curEle.Location, LocationCurve).Curve.Length * 304.8
                Else
                    Dim mids = GetMidLine1(curEle, New List(Of Curve))
                    len = mids.Sum(Function(c) c.Length * 304.8)
                End If

                ' Dividing by 1000 turns millimetres into metres: a 2.5 ft curve is 762 mm, giving
                ' 0.762.
                cpmCur.formula = CTDbl(len / 1000)
                cpmCur.result = len / 1000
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
