' Computes quantity results for building components in a Revit model and gathers the geometry and
' neighbouring elements that those results depend on. The JSJClass part keeps the faces of a
' component's solid that are not facing up and that have no deduction faces against a hole solid.
' It also sorts the elements found in the component's bounding box into category collections by
' class-name string. The three BaseGraphy classes share one flow. Calc calls SetPosValue(True)
' first, and the calculation then builds a characteristic string from parameters and makes one
' CalcResult per recognised item. Each list then passes through the item, quantity and enterprise
' result routines in a fixed order.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib.AssistFunc
Imports ElevationLib.ComponentSplitOperation
Imports RevitLib.RevitAPIOperation
Imports CPTCalc.LevelLineSubstract
Imports ElevationLib.IntersectOperation
Imports CptLib
Imports RevitLib
Imports ElevationLib
Imports RevitTranCxSolid.RevitTranCxSolidOBJ
Imports RevitLib.RevitDBOClass
Imports ComponentLib.MCOClass
Imports RevitTranCxSolid
Imports ElevationLib.MemoryProperDataClass

Partial Public Class JSJClass
    Inherits BasicClass
    Dim colJSJ1, colJSJ2, colMtjDC As Collection

    ''' <summary>
    ''' Keeps the solid's faces that are not facing up and for which GetNeedDedctionFace1 finds no
    ''' faces against the hole solid. As a side effect it sets holeUp and holeDown in millimetres.
    ''' When JSJsolid is Nothing, faceArr is left as the caller passed it.
    ''' </summary>
    Private Sub GetJSJModuleFace(ByVal elem As Element, ByVal JSJsolid As Solid, ByRef faceArr As FaceArray)
        If Not JSJsolid Is Nothing Then
            Dim holesolid As Solid
            Dim holesolidArr As FaceArray
            holesolid = GetJSJHoleSolid(elem, holesolidArr)
            ' The box extremes are relative to the box transform, so the origin Z is added before
            ' converting feet to millimetres. For example, Max.Z 1.0 plus origin 0.5 gives 1.5 ft,
            ' which is 457.2 mm.
            holeUp = holesolid.GetBoundingBox.Max.Z * 304.8 + holesolid.GetBoundingBox.Transform.Origin.Z * 304.8
            holeDown = holesolid.GetBoundingBox.Min.Z * 304.8 + holesolid.GetBoundingBox.Transform.Origin.Z * 304.8
            faceArr = New FaceArray
            For Each fc As Face In JSJsolid.Faces
                ' A normal Z within PRECISION of 1 marks an upward face, which is never kept.
                If Abs(fc.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                    Continue For
                End If
                Dim downfaceOfSolid As List(Of Face) = GetNeedDedctionFace1(fc, holesolid)
                ' The double negative means the face is kept only when the deduction list is
                ' empty.
                If Not downfaceOfSolid.Count <> 0 Then
                    faceArr.Append(fc)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills the shared category collections from every element whose box meets this component's
    ''' box. The component itself is skipped by comparing integer ids.
    ''' </summary>
    Private Sub GetAllJSJInterElems(doc As Document, JSJ As Element)
        Dim colInterBox As List(Of Element) = GetAllIntersectElemInBox(doc, JSJ, False, False, False)
        If Not colInterBox Is Nothing Then
            For Each el As Element In colInterBox
                If el.Id.IntegerValue = JSJ.Id.IntegerValue Then
                    Continue For
                End If
                ' A slab edge is added only when its parameter is "是" or "√". A missing value or
                ' any other value skips the element entirely. A slab edge that passes still goes
                ' on to the class-name routing below.
                If TypeOf el Is SlabEdge Then
                    Dim JcIsOutWall As String = GetProperValue(el, doc, "是否墙上扶手")
                    ' AndAlso binds tighter than OrElse, so this reads as: Nothing, or neither
                    ' accepted value.
                    If JcIsOutWall Is Nothing OrElse JcIsOutWall <> "是" AndAlso JcIsOutWall <> "√" Then
                        Continue For
                    End If
                    colSlabEdge.Add(el)
                End If
                ' Class names not listed below are ignored. Some names, such as "砼构件" and "墙柱",
                ' add the element to two collections.
                Dim strClassName As String = GetComponentClassName(el, el.Document, "是否墙上扶手")
                Select Case strClassName
                    Case "碰一下窗台一下"
                        colMtj.Add(el)
                    Case "单腿架窗"
                        colDLJC.Add(el)
                    Case "金属抹灰面积"
                        colJSJ.Add(el)
                        ' Elements with a lower id than curEle go to colJSJ1, and all others go to
                        ' colJSJ2. Every match is also kept in colJSJ.
                        If el.Id.IntegerValue < curEle.Id.IntegerValue Then
                            colJSJ1.Add(el)
                        Else
                            colJSJ2.Add(el)
                        End If
                    Case "单面电沟（凿槽）"
                        ' Every such element is recorded in colDc1. It reaches colDc2 only when it
                        ' has a host other than this component. It reaches colMtjDC only when that
                        ' host's property also equals "碰一下窗台一下".
                        colDc1.Add(el)
                        Dim pEle As Element = GetComponentHost(el)
                        If pEle Is Nothing OrElse pEle.Id = JSJ.Id Then
                            Continue For
                        End If
                        colDc2.Add(el)
                        If GetPropertyValue(pEle, "是否墙上扶手", doc) = "碰一下窗台一下" Then
                            colMtjDC.Add(el)
                        End If
                    Case "装修"
                        ' Elements whose "栅栏孔洞" value equals this component's id as text are
                        ' excluded. All others are kept.
                        If GetProperValue(el, doc, "栅栏孔洞") <> JSJ.Id.IntegerValue.ToString Then
                            colZM2.Add(el)
                        End If
                    Case "橡胶面台阶"
                        ' Only elements hosted by some other element are kept. Unhosted ones and
                        ' those hosted by this component are dropped.
                        Dim pEle As Element = GetComponentHost(el)
                        If Not pEle Is Nothing AndAlso Not (pEle.Id = JSJ.Id) Then
                            colTf.Add(el)
                        End If
                    Case "架空橡胶面层"
                        colJKKW.Add(el)
                        colTf.Add(el)
                    Case "柱"
                        colPole.Add(el)
                    Case "砼构件"
                        colKJZ.Add(el)
                        colPole.Add(el)
                    Case "墙柱", "墙柱二"
                        colQZ.Add(el)
                        colPole.Add(el)
                    Case "砌石台aa", "砌石台aa二"
                        colTQ.Add(el)
                    Case "下基础"
                        colXJB.Add(el)
                    Case "架角钢"
                        colJCL.Add(el)

                    Case "梁",
                            "梁二", "梁三"
                        colGirder.Add(el)
                    Case "连梁"
                        colLL.Add(el)
                    Case "凸型窗"
                        colTXJC.Add(el)
                    Case "柱墩"
                        colZD.Add(el)
                    Case "砖基", "砖基二", "砖基三", "砖基四"
                        colZJ.Add(el)
                End Select
            Next
        End If
    End Sub


    ''' <summary>
    ''' Groups per-category collections under one object. Each field is a Collection reference that
    ''' is Nothing until assigned.
    ''' </summary>
    Private Class JSJInterElem
        Public ColInterMtj, ColInterSlabEdge, ColInterDLJC, ColInterZD, ColInterJSJ, ColInterJSJ1, ColInterJSJ2, ColInterJCL, ColInterTXJC, ColInterDC, ColInterZM, ColInterDG, ColInterZJ As Collection
        Public colInterKJZ, colInterQZ, colInterGirder, colInterLL, colInterTQ, colInterXJB As Collection
    End Class

End Class


''' <summary>
''' Produces a fixed count of one for the "换铁箍" item of the current element.
''' </summary>
Public Class BathroomClass
    Inherits BaseGraphy
    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcPoint()
    End Sub

    ''' <summary>
    ''' The characteristic string gathers the element, "材料" and "浴盆周边材料", then the annotation. Items
    ''' other than "换铁箍" produce no result.
    ''' </summary>
    Private Sub CalcPoint()
        Dim components As Collection = GetClassnameCount(CurType)
        Dim listValue As New Collection
        Dim strClass As String = ""
        AddCharacteristic(curEle, strClass)
        Dim cailiao As String
        cailiao = GetElemParameterString(curEle, "材料")
        AddCharacteristic("材料", cailiao, strClass)
        Dim cailiao1 As String
        cailiao1 = GetElemParameterString(curEle, "浴盆周边材料")
        AddCharacteristic("浴盆周边材料", cailiao1, strClass)
        AddAnnotation(curEle, strClass)
        For Each item As String In components
            Dim result As New CalcResult With {.characteristic = strClass, .remark = GetRemark(curEle, curValue.CptClass, item)}
            Dim deList As New Collection
            If item = "换铁箍" Then
                result.formula = "1"
                result.result = 1
                GetDedectionsCheckContent(curEle, deList, CurType, item, result)
                ' The item name is the Collection key, so a repeated name from GetClassnameCount
                ' would make Add raise an error.
                listValue.Add(result, item)
            End If
        Next
        ' The same list goes through both ZDYDE and ZDYQD item modes before the quantity and
        ' enterprise results are derived from it.
        GetItemResult(listValue, Mode.ZDYDE)
        GetItemResult(listValue, Mode.ZDYQD)
        GetQDResult(listValue, listValue)
        GetEnterpriseResult(listValue)
    End Sub

End Class


''' <summary>
''' Handles a count item and a length item for the current element. It is the only class here that
''' calls GetParamResult.
''' </summary>
Public Class DoorHeadVIClass
    Inherits BaseGraphy
    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcDoorHead()
    End Sub
    Private Sub CalcDoorHead()
        Dim components As Collection = GetClassnameCount(CurType)
        Dim listValue As New Collection
        Dim strClass As String = ""
        AddCharacteristic(curEle, strClass)
        Dim cailiao As String
        cailiao = GetElemParameterString(curEle, "门窗材料")
        AddCharacteristic("门窗材料", cailiao, strClass)
        Dim daokuan As String
        daokuan = GetElemParameterString(curEle, "导框断面")
        AddCharacteristic("导框断面", daokuan, strClass)
        Dim banhoudu As String
        banhoudu = GetElemParameterString(curEle, "板厚")
        AddCharacteristic("板厚", banhoudu, strClass)

        AddAnnotation(curEle, strClass)
        For Each item As String In components
            Dim result As New CalcResult With {.characteristic = strClass, .remark = GetRemark(curEle, curValue.CptClass, item)}
            Dim deList As New Collection
            If item = "换铁箍" Then
                result.formula = "1"
                result.result = 1
                GetDedectionsCheckContent(curEle, deList, CurType, item, result)
                listValue.Add(result, item)
            ElseIf item = "嵌芯材3" Then
                Dim lineLength As Double = GetLineComponentLength(curEle)
                result.formula = lineLength / 10
                result.result = lineLength / 10
                GetDedectionsCheckContent(curEle, deList, CurType, item, result)
                listValue.Add(result, item)
            End If


        Next

        ' Runs before the item results, so any parameter-driven values exist when the modes are
        ' applied.
        GetParamResult()
        GetItemResult(listValue, Mode.ZDYDE)
        GetItemResult(listValue, Mode.ZDYQD)
        GetQDResult(listValue, listValue)
        GetEnterpriseResult(listValue)

    End Sub

    ''' <summary>
    ''' Chooses the first matching case: a location curve, then a railing path, then category id
    ''' -2001330, and otherwise the mid-lines of the fused solid. The result is in millimetres, and
    ''' 0 is returned when a railing has no path curves.
    ''' </summary>
    Private Function GetLineComponentLength(elem As Element) As Double
        Dim result As Double
        result = 0
        If Not elem.Location Is Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
            ' A 3 ft location curve gives 3 × 304.8 = 914.4 mm.
            result = CType(elem.Location, LocationCurve).Curve.Length * 304.8
        ElseIf TypeOf elem Is Architecture.Railing Then
            Dim pathcurves As List(Of Curve)
            pathcurves = CType(elem, Architecture.Railing).GetPath
            If Not pathcurves Is Nothing AndAlso pathcurves.Count > 0 Then
                ' Path segments are summed. Segments of 2 ft and 1 ft also give 914.4 mm.
                For Each cv As Curve In pathcurves
                    result = result + cv.Length * 304.8
                Next

            End If
        ElseIf elem.Category.Id.IntegerValue = -2001330
            Dim solid As Solid = Nothing
            ' Both solid-based branches read geometry from curEle rather than from the elem
            ' argument.
            solid = GetUnionSolid(GetSolids(curEle, False, ViewDetailLevel.Fine))
            Dim max, min As Double
            max = solid.GetBoundingBox.Max.Z + solid.GetBoundingBox.Transform.Origin.Z
            min = solid.GetBoundingBox.Min.Z + solid.GetBoundingBox.Transform.Origin.Z
            ' This branch uses the height of the union solid's box. Feet × 304.8 gives millimetres.
            result = (max - min) * 304.8
        Else
            Dim unionsolid As Solid = Nothing '求融合体
            unionsolid = GetUnionSolid(GetSolids(curEle, False, ViewDetailLevel.Fine))
            Dim midlines As List(Of Curve)
            ' Total length is taken as the summed length of the mid-line curves derived from the
            ' union solid.
            midlines = GetMidLine2(unionsolid, New List(Of Curve))
            For Each cv As Curve In midlines
                result = result + cv.Length * 304.8
            Next
        End If
        Return result
    End Function

End Class


''' <summary>
''' Produces a fixed count of one for the "补缀" item.
''' </summary>
Public Class DoorLockClass
    Inherits BaseGraphy
    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcDoorLock()
    End Sub
    ''' <summary>
    ''' The characteristic string records five parameters, including "移死栓孔不计管长" and "锁孔低于侧面". Only
    ''' the "补缀" item yields a result.
    ''' </summary>
    Private Sub CalcDoorLock()

        Dim listValue As New Collection
        Dim components As Collection = GetClassnameCount(CurType)
        Dim strClass As String = ""
        AddCharacteristic(curEle, strClass)
        Dim cailiao1 As String
        cailiao1 = GetElemParameterString(curEle, "孔洞代号")
        AddCharacteristic("孔洞代号", cailiao1, strClass)
        Dim cailiao As String
        cailiao = GetElemParameterString(curEle, "门窗材料")
        AddCharacteristic("门窗材料", cailiao, strClass)
        Dim danmian As String
        danmian = GetElemParameterString(curEle, "厂家定制")
        AddCharacteristic("厂家定制", danmian, strClass)
        Dim ysdkbj As String = GetElemParameterString(curEle, "移死栓孔不计管长")
        AddCharacteristic("移死栓孔不计管长", ysdkbj, strClass)
        Dim gdkbj As String = GetElemParameterString(curEle, "锁孔低于侧面")
        AddCharacteristic("锁孔低于侧面", gdkbj, strClass)
        AddAnnotation(curEle, strClass)
        For Each item As String In components
            Dim result As New CalcResult With {.characteristic = strClass, .remark = GetRemark(curEle, curValue.CptClass, item)}
            Dim deList As New Collection
            If item = "补缀" Then
                result.formula = "1"
                result.result = 1
                GetDedectionsCheckContent(curEle, deList, CurType, item, result)
                listValue.Add(result, item)
            End If
        Next

        ' Follows the same mode order as the other classes, but without GetParamResult.
        GetItemResult(listValue, Mode.ZDYDE)
        GetItemResult(listValue, Mode.ZDYQD)
        GetQDResult(listValue, listValue)
        GetEnterpriseResult(listValue)
    End Sub

End Class
