' Gathers the elements that intersect a given element and sorts them into category collections,
' and measures how much of a curve overlaps four categories of elements, in metres.
' GetAllTXJCInterElems runs a box intersection and files each hit into collections held on the
' partial class, using its component class name. GetInterLen reads its candidates from a
' TXJCInterElem, tags the overlaps with a priority, and sums the lengths per priority. It also
' records each contributing element id in a collection owned by the caller.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports xmlHelper
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports BaseGraphy
Imports ElevationLib
Imports RevitLib
Imports LockClass.LockClass
Imports CPTCalc.BaseClass
Imports System.Data.SqlServerCe
Imports cvt = CADLib.ComAndCvtFunclib.StringConvertClass

Partial Public Class TTJClass
    Inherits BasicClass
#Region "封装标记族的类"
    ''' <summary>
    ''' Holds one Collection of elements per category; GetInterLen reads only colInterZJ,
    ''' colInterDLJC, colInterJSJ and colInterTXJC from it.
    ''' </summary>
    Private Class TXJCInterElem
        Public colInterMtj As Collection
        Public colInterSlabEdge As Collection
        Public colInterDLJC As Collection
        Public colInterZD As Collection
        Public colInterJSJ As Collection
        Public colInterHJD As Collection
        Public colInterJCL As Collection
        Public colInterTXJC As Collection
        Public colInterTXJC1 As Collection
        Public colInterTXJC2 As Collection
        Public colInterDC As Collection
        Public colInterZM As Collection
        Public colInterZJ As Collection
        Public colInterKJZ As Collection
        Public colInterQZ As Collection
        Public colInterGirder As Collection
        Public colInterLL As Collection
        Public colInterTQ As Collection
        Public colInterXJB As Collection
    End Class
#End Region
#Region "投影长度信息"
    ''' <summary>
    ''' Overlap lengths in metres, one per priority used in GetInterLen; fields start at zero, so a
    ''' category with no overlap reports 0.
    ''' </summary>
    Private Class TXJCLenInfo
        Public interTXJCLen As Double
        Public interDLJCLen As Double
        Public interJSJLen As Double
        Public interZJLen As Double
    End Class
#End Region
#Region "通信井"
#End Region
    '获取所有跟通信井相交的对象参数
    Private Function GetInterLen(elem As Element, curve As Curve, txjcInterElem As TXJCInterElem, ByRef col3DCheckId As Collection) As TXJCLenInfo
        Dim TXJCLenInfo As New TXJCLenInfo
        ' A null curve returns all-zero lengths and leaves col3DCheckId unchanged.
        If curve Is Nothing Then Return TXJCLenInfo
        ' The number passed as the second argument tags every overlap segment, so the loop below
        ' can route its length; the JSJ category uses its own helper, GetLineParamJSJ.
        Dim resultParam As New List(Of LineOverLineInfo3D)
        '1.增加层
        GetLineParam(curve, 1, txjcInterElem.colInterZJ, resultParam)
        '2.电缆槽
        GetLineParam(curve, 2, txjcInterElem.colInterDLJC, resultParam)
        '3.接线箱
        GetLineParamJSJ(curve, 3, txjcInterElem.colInterJSJ, resultParam)
        '4.通信井
        GetLineParam(curve, 4, txjcInterElem.colInterTXJC, resultParam)

        Dim resultParamWithoutRepeat As List(Of LineOverLineInfo3D) = Nothing

        ' Overlaps from all four categories go in together, and the sums are taken only from the
        ' filled resultParamWithoutRepeat, never from resultParam directly.
        GetOrderObjParamWithoutRepeat(curve, resultParam, resultParamWithoutRepeat)

        If resultParamWithoutRepeat IsNot Nothing AndAlso resultParamWithoutRepeat.Count > 0 Then
            For Each info In resultParamWithoutRepeat
                Select Case info.priority
                    Case 1
                        ' Revit curve lengths are in internal feet and 0.3048 converts them to
                        ' metres, so a 10 ft priority-1 segment adds 3.048 to interZJLen. A
                        ' priority outside 1–4 adds no length but still records its id.
                        TXJCLenInfo.interZJLen += ((info.curve.Length * 0.3048))
                    Case 2
                        TXJCLenInfo.interDLJCLen += ((info.curve.Length * 0.3048))
                    Case 3
                        TXJCLenInfo.interJSJLen += ((info.curve.Length * 0.3048))
                    Case 4
                        TXJCLenInfo.interTXJCLen += ((info.curve.Length * 0.3048))
                End Select
                ' Ids are keyed by their string form; the Contains check avoids the duplicate-key
                ' error Collection.Add raises when one element contributes several segments.
                If Not col3DCheckId.Contains(info.elem.Id.IntegerValue.ToString) Then
                    col3DCheckId.Add(info.elem.Id.IntegerValue, info.elem.Id.IntegerValue.ToString)
                End If
            Next
        End If

        Return TXJCLenInfo


    End Function
    '获取所有相交构件
    Private Sub GetAllTXJCInterElems(doc As Document, txjc As Element)

        ' Candidates come from a box intersection; Nothing ends the method with no collection
        ' changed.
        Dim InterElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, txjc, False, False, False)

        If InterElems Is Nothing Then Exit Sub

        For Each interElem As Element In InterElems
            ' The element itself can appear in its own box result, so it is skipped.
            If interElem.Id.IntegerValue = txjc.Id.IntegerValue Then
                Continue For
            End If
            ' A slab edge is kept only when 结构用途 is 道路 or 街坊; any other slab edge skips the
            ' category switch entirely, while a kept one still goes through it.
            If TypeOf (interElem) Is Autodesk.Revit.DB.SlabEdge Then
                Dim mjType As String = RevitDBOClass.GetProperValue(interElem, doc, "结构用途")
                If mjType Is Nothing OrElse (mjType <> "道路" AndAlso mjType <> "街坊") Then Continue For
                colSlabEdge.Add(interElem)
            End If
            ' A name with no matching Case is ignored. Some names fill more than one collection,
            ' such as 欧式灯柱, which goes to both colKJZ and colPole.
            Select Case MemoryProperDataClass.GetComponentClassName(interElem, interElem.Document, "结构用途")
                Case "直埋接插件"
                    colMtj.Add(interElem)
                Case "电缆槽"
                    colDLJC.Add(interElem)
                Case "接插件"
                    colJCL.Add(interElem)
                Case "通信井"
                    colTXJC.Add(interElem)
                    ' Wells are split by id relative to curEle: smaller ids go to colTXJC1, and
                    ' equal or larger ids go to colTXJC2. With curEle id 500, id 420 goes to
                    ' colTXJC1 and id 610 to colTXJC2.
                    If interElem.Id.IntegerValue < curEle.Id.IntegerValue Then
                        colTXJC1.Add(interElem)
                    Else
                        colTXJC2.Add(interElem)
                    End If
                Case "梁", "过梁", "Girder_3"
                    colGirder.Add(interElem)
                Case "LL"
                    colLL.Add(interElem)
                Case "基坑"
                    colJKKW.Add(interElem)
                    ' colTf receives every 基坑 element and, below, TF_Host elements that pass the
                    ' host check.
                    colTf.Add(interElem)
                Case "板带箱变"
                    ' Every 板带箱变 goes to colZM1, but colZM2 takes only those whose host exists and
                    ' is not txjc; DC and TF_Host below follow the same host rule.
                    Dim host As Element = GetComponentHost(interElem)
                    colZM1.Add(interElem)

                    If host IsNot Nothing AndAlso host.Id <> txjc.Id Then
                        colZM2.Add(interElem)
                    End If
                Case "DC"
                    colDc1.Add(interElem)
                    Dim hostDc As Element = GetComponentHost(interElem)

                    If hostDc IsNot Nothing AndAlso hostDc.Id <> txjc.Id Then
                        colDc2.Add(interElem)
                    End If
                Case "灯柱"
                    colPole.Add(interElem)
                Case "欧式灯柱"
                    colKJZ.Add(interElem)
                    colPole.Add(interElem)
                Case "QZ接出盒"
                    colQZ.Add(interElem)
                    colPole.Add(interElem)
                Case "TQ_1", "TQ_2"
                    colTQ.Add(interElem)
                Case "XJB"
                    colXJB.Add(interElem)
                Case "TF_Host"
                    Dim hostTf As Element = GetComponentHost(interElem)

                    If hostTf IsNot Nothing AndAlso hostTf.Id <> txjc.Id Then
                        colTf.Add(interElem)
                    End If
                Case "接线箱"
                    colJSJ.Add(interElem)
                Case "桁架"
                    colHJD.Add(interElem)
                Case "警示桩"
                    colZD.Add(interElem)
                Case "增加层", "ZJ_2", "ZJ_3", "ZJ_4"
                    colZJ.Add(interElem)
            End Select
        Next
    End Sub
End Class
