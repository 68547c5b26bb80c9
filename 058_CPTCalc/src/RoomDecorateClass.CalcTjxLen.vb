' Computes a length result and its formula text for the current element, then passes the collected
' edge ids to GetDedectionsCheckContent. In the rectangular case the given length gets a pole
' clearance added and a door width subtracted, each only when its rule name is in arrRule.
' Otherwise the length is measured from curEle: from its location curve if it has one, else from
' the mid lines of its unioned solid.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc.DataHelper
Imports CPTCalc.Data
Imports Autodesk.Revit.DB.IFC
Imports Autodesk.Revit.Creation
Imports CPTCalc.SelectResultToRevit
Imports CptLib
Imports ElevationLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase


#Region "计算提示线长度"


    Private Sub CalcTjxLen(len As Double, isRect As Boolean, arrRule As ArrayList, _
                           DoorWidth As Double, PolePartLen As Double, QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim reduceLen As Double = 0, extraLen As Double = 0
        ' Keyed by the id's string, so an id found in both the door and pole lists is stored only
        ' once.
        Dim dkseCol As New Microsoft.VisualBasic.Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(FormulaRule.QMRule.门宽.ToString) Then
                extraLen = DoorWidth
                '得到门洞口宽从顶角至边的距离
                For Each id As Integer In QM3DCheckIdClass.colMCD
                    If Not dkseCol.Contains(CStr(id)) Then dkseCol.Add(id, id.ToString)
                Next id
            End If
            If arrRule.Contains(FormulaRule.QMRule.独立柱离墙净距离.ToString) Then
                reduceLen = PolePartLen
                '得到独立柱离墙净距离的相连的房间边线id
                For Each dlzId As Integer In QM3DCheckIdClass.colPoleSide
                    If Not dkseCol.Contains(CStr(dlzId)) Then dkseCol.Add(dlzId, dlzId.ToString)
                Next dlzId
            End If
        End If

        If isRect Then
            calcResult.formula = CxtName.RoomName & Chr(10) & CTDbl(len / 1000) & CxtName.PoleName & CTDbl(reduceLen / 1000) & CxtName.DoorWidthName & CTDbl(extraLen / 1000)
            ' Example: len 5000, reduceLen 300, extraLen 900 gives (5000 + 300 - 900) / 1000 =
            ' 4.4; a rule that is absent leaves its term at 0.
            calcResult.result = (len + reduceLen - extraLen) / 1000
        Else
            If curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                ' Revit curve lengths are in feet, and 304.8 turns them into millimetres so the
                ' /1000 below yields metres.
                Dim len1 As Double = CType(curEle.Location, LocationCurve).Curve.Length * 304.8
                calcResult.formula = CTDbl(len1 / 1000)
                calcResult.result = len1 / 1000
            Else
                Dim solid As Solid = Nothing
                solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
                Dim Ddsolid As Solid = solid '如果是倒斜角的话
                Dim len1 As Double = 0
                Dim DedectionsCurveList As New List(Of Curve)
                ' The element's length is taken as the sum of all mid-line segment lengths from
                ' the unioned solid.
                Dim midLine As List(Of Curve) = GetMidLine2(Ddsolid, DedectionsCurveList)
                For Each v As Curve In midLine
                    len1 += v.Length * 304.8
                Next
                calcResult.formula = CTDbl(len1 / 1000)
                calcResult.result = len1 / 1000
            End If
        End If
        '创建提示信息
        GetDedectionsCheckContent(curEle, dkseCol, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


#End Region


End Class
