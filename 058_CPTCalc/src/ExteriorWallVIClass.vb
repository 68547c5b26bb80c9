' Computes quantity results for the current element curEle. After SetPosValue(True), a
' characteristic string is built from the element and its XH and LHCZ parameters, and each class
' name returned for MemoryProperDataClass.CurType is checked. A CMJ entry yields a count of 1, and
' a ZK entry yields the length in millimetres from GetLineComponentLength, divided by 10. Each
' result is keyed by its class name in qdcont, which then passes through GetParamResult and the
' item, QD and enterprise result steps in the order written.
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

Public Class ExteriorWallVIClass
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
        Dim lhcz As String = GetElemParameterString(curEle, Tbxx.LHCZ)
        AddCharacteristic(Tbxx.LHCZ, lhcz, curCharacteristic)
        AddAnnotation(curEle, curCharacteristic)
        Dim strMid As String
        Dim Lev1name As String
        For Each strMid In classArray
            Dim cpmCur As New CptLib.CalcResult With {.characteristic = curCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, strMid)}

            Dim Qdpd As New Collection
            Lev1name = strMid
            If Lev1name = Tbxx.CMJ Then
                cpmCur.formula = "1"
                cpmCur.result = 1
                GetDedectionsCheckContent(curEle, Qdpd, MemoryProperDataClass.CurType, Lev1name, cpmCur)
                ' classArray must not repeat CMJ or ZK, since Collection.Add throws on a duplicate
                ' key.
                qdcont.Add(cpmCur, Lev1name)
                Continue For
            ElseIf Lev1name = Tbxx.ZK Then
                Dim len As Double = GetLineComponentLength(curEle)
                cpmCur.formula = CTDbl(len / 10)
                cpmCur.result = len / 10
                GetDedectionsCheckContent(curEle, Qdpd, MemoryProperDataClass.CurType, Lev1name, cpmCur)
                qdcont.Add(cpmCur, Lev1name)
                Continue For
            Else
                Continue For
            End If
        Next
        GetParamResult()
        GetItemResult(qdcont, Mode.ZDYDE) '获取正单元工程量
        GetItemResult(qdcont, Mode.ZDYQD)
        GetQDResult(qdcont, qdcont)
        GetEnterpriseResult(qdcont)
    End Sub

    ''' <summary>
    ''' Measures in millimetres by converting Revit's internal feet by 304.8, taking the first
    ''' matching case. The cases, in order, are a location curve's length, the summed path curves of
    ''' a railing (0 if the path is Nothing or empty), and the height of a structural column.
    ''' Otherwise it sums the mid-lines of curEle's unioned solid.
    ''' </summary>
    Private Function GetLineComponentLength(elem As Autodesk.Revit.DB.Element) As Double
        '构件长
        Dim len As Double = 0
        '如果构件是线形图元
        If elem.Location IsNot Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
            ' A 10 ft curve gives 3048 mm.
            len = CType(elem.Location, LocationCurve).Curve.Length * 304.8
        ElseIf TypeOf elem Is Autodesk.Revit.DB.Architecture.Railing Then
            Dim rl = CType(elem, Autodesk.Revit.DB.Architecture.Railing)
            Dim Curves As List(Of Curve) = rl.GetPath()
            If Curves IsNot Nothing AndAlso Curves.Count > 0 Then
                For Each c In Curves
                    len += c.Length * 304.8
                Next
            End If
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns Then
            Dim Solid As Solid = Nothing
            Solid = GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
            ' Column height is the Z extent of the unioned solid's bounding box, shifted by its
            ' transform origin and converted from feet to millimetres by 304.8.
            Dim hmax As Double = Solid.GetBoundingBox.Max.Z + Solid.GetBoundingBox.Transform.Origin.Z
            Dim hmin As Double = Solid.GetBoundingBox.Min.Z + Solid.GetBoundingBox.Transform.Origin.Z
            len = (hmax - hmin) * 304.8
        Else
            Dim Solid As Solid = Nothing
            Solid = GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
            Dim Lines = GetMidLine2(Solid, New List(Of Curve))
            For Each l In Lines
                len += l.Length * 304.8
            Next
        End If

        Return len
    End Function
End Class
