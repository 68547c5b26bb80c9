' Creates and replaces Revit dimensions in the active view and prepares the dimension type they
' use. The ToRightDimension overloads and ZeroValueDimensionToRight all delete the dimension
' passed ByRef as a, then create a new one along tempLine4 and hand it back through a.
' ZeroValueDimensionToRight reads lists of PtReference grouped by coordinate, and GetDimensionType
' reads the same grouping to build a throwaway dimension and then configure its type.
' GetDimensionType starts and commits its own transactions on ts, so ts must not already be
' started, while the other creators modify the document and need a transaction the caller has
' opened.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LogoInfomation.PublicClass
Imports RevitLib.RevitVersionClass

Imports LogoInfomation.PublicWindowsClass
Imports System.IO
Imports Autodesk.Revit.DB.Structure
Imports NetExtension
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Mechanical
Imports System.Windows.Forms
Imports GraphicsMathLib.Functions
Imports Autodesk.Revit.DB.Architecture
Imports ProjectXmlAndImge.GetTotalXmlToImge
Imports System.Math
Imports ProjectXmlAndImge
Imports ProjectXmlAndImge.GetTotalXmlToImge.RebarTotal
Imports RevitGeometryLib
Imports RevitCXConversionLib
Imports LogoInfomation.PublicClass.GeometryFace
Imports Autodesk.Revit

Partial Public Class DrawDimensionsProlife
    Implements IExternalEventHandler
    ''' <summary>
    ''' Pairs a point with the Reference found there; lists of these are grouped under a coordinate
    ''' key in ZeroValueDimensionToRight and GetDimensionType.
    ''' </summary>
    Public Class PtReference
        Public Pt As XYZ = Nothing
        Public Ref As Reference = Nothing
        Public Sub New(ppt As XYZ, pref As Reference)
            Pt = ppt
            Ref = pref
        End Sub
    End Class

    ''' <summary>
    ''' When IsWinDoor is True, ele is swapped for its host, so ele must then be a FamilyInstance or
    ''' the CType throws InvalidCastException; both references are resolved through
    ''' ToStableReference against that element.
    ''' </summary>
    Public Shared Sub ToRightDimension(doc As Document, uidoc As UIDocument, ele As Element, ref1 As Reference, ref2 As Reference, tempLine4 As Line, ByRef a As Dimension, Optional IsWinDoor As Boolean = False)
        Dim va1 As New ReferenceArray
        If IsWinDoor Then
            ele = CType(ele, FamilyInstance).Host
        End If
        va1.Append(ToStableReference(doc, ele, ref1))
        va1.Append(ToStableReference(doc, ele, ref2))
        ' The old dimension is deleted before the new one is created, so if NewDimension throws, a
        ' still points at the deleted element.
        doc.Delete(a.Id)
        a = doc.Create.NewDimension(uidoc.ActiveView, tempLine4, va1)
    End Sub
    Public Shared Sub ToRightDimension(doc As Document, uidoc As UIDocument, ref As ReferenceArray, tempLine4 As Line, ByRef a As Dimension)
        Dim va1 As New ReferenceArray

        ' A detail-curve reference contributes a whole-element reference and then its
        ' ToStableReference result, so va1 can hold more entries than ref.
        For Each f As Reference In ref
            If TypeOf doc.GetElement(f.ElementId) Is DetailCurve Then
                va1.Append(New Reference(doc.GetElement(f.ElementId)))
            End If
            va1.Append(ToStableReference(doc, doc.GetElement(f.ElementId), f))
        Next

        doc.Delete(a.Id)
        a = doc.Create.NewDimension(uidoc.ActiveView, tempLine4, va1)
    End Sub
    ''' <summary>
    ''' Apart from whole-element references for detail curves in ref, this overload measures to two
    ''' new short detail lines that start at pt1 and pt2; other references in ref are not used.
    ''' </summary>
    Public Shared Sub ToRightDimension(doc As Document, uidoc As UIDocument, ref As ReferenceArray, tempLine4 As Line, pt1 As XYZ, pt2 As XYZ, vdir As XYZ, ByRef a As Dimension)
        Dim va1 As New ReferenceArray
        For Each f1 In ref
            If TypeOf doc.GetElement(f1.ElementId) Is DetailCurve Then
                va1.Append(New Reference(doc.GetElement(f1.ElementId)))
            End If
        Next

        ' Each line runs 1/304.8 ft (1 mm) against vdir; for vdir (0,2,0) it ends at pt1 +
        ' (0,-0.00328,0), and endpoint 0 stays on pt1.
        Dim newline3 As Line = Line.CreateBound(pt1, pt1 + vdir.Normalize.Negate / 304.8)
        Dim newline4 As Line = Line.CreateBound(pt2, pt2 + vdir.Normalize.Negate / 304.8)
        Dim ddetail As DetailCurve = Nothing
        Dim ddetail2 As DetailCurve = Nothing
        SetCategoryHidden(uidoc.ActiveView, doc.Settings.Categories("线"), False)
        ddetail = doc.Create.NewDetailCurve(uidoc.ActiveView, newline3)
        ' Endpoint reference 0 is the start at pt1 (pt2 for the second line), so the dimension
        ' measures the given points.
        va1.Append(ddetail.GeometryCurve.GetEndPointReference(0))
        SetCategoryHidden(uidoc.ActiveView, doc.Settings.Categories("线"), False)
        ddetail2 = doc.Create.NewDetailCurve(uidoc.ActiveView, newline4)
        va1.Append(ddetail2.GeometryCurve.GetEndPointReference(0))

        doc.Delete(a.Id)
        a = doc.Create.NewDimension(uidoc.ActiveView, tempLine4, va1)
    End Sub

    ''' <summary>
    ''' Xlist is read as sorted by key, each value holding the points that share that coordinate. An
    ''' empty Xlist makes First throw after a is already deleted, and if every candidate measures
    ''' zero, a is left pointing at the deleted dimension.
    ''' </summary>
    Public Shared Sub ZeroValueDimensionToRight(doc As Document, uidoc As UIDocument, ele As Element, Xlist As List(Of KeyValuePair(Of Double, List(Of PtReference))), tempLine4 As Line, ByRef a As Dimension)
        doc.Delete(a.Id)

        ' With five groups whose ends hold one point each, this measures group 1 to group 3, the
        ' inner groups, using each one's first reference.
        If Xlist.First.Value.Count = 1 AndAlso Xlist.Last.Value.Count = 1 AndAlso Xlist.Count > 3 Then
            Dim ref As New ReferenceArray
            ref.Append(Xlist(1).Value.First.Ref)
            ref.Append(Xlist(Xlist.Count - 2).Value.First.Ref)
            a = doc.Create.NewDimension(uidoc.ActiveView, tempLine4, ref)
        ElseIf Xlist.First.Value.Count = 1 AndAlso Xlist.Last.Value.Count > 1 AndAlso Xlist.Count > 2 Then
            For Each i In Xlist.Last.Value
                Dim ref As New ReferenceArray
                ref.Append(Xlist(1).Value.First.Ref)
                ref.Append(i.Ref)

                Dim newdia As Dimension = doc.Create.NewDimension(uidoc.ActiveView, tempLine4, ref)
                ' A zero value means the two references coincide along tempLine4, so that
                ' candidate is deleted and the next point of the multi-point group is tried.
                If newdia.Value > 0 Then
                    a = newdia
                    Exit For
                Else
                    doc.Delete(newdia.Id)
                End If
            Next
        ElseIf Xlist.Last.Value.Count = 1 AndAlso Xlist.First.Value.Count > 1 AndAlso Xlist.Count > 2 Then
            For Each i In Xlist.First.Value
                Dim ref As New ReferenceArray
                ref.Append(Xlist(Xlist.Count - 2).Value.First.Ref)
                ref.Append(i.Ref)

                Dim newdia As Dimension = doc.Create.NewDimension(uidoc.ActiveView, tempLine4, ref)
                If newdia.Value > 0 Then
                    a = newdia
                    Exit For
                Else
                    doc.Delete(newdia.Id)
                End If
            Next
        Else
            ' Falls back to every pairing of the first and last groups, keeping the first pair
            ' with a nonzero length.
            For Each i In Xlist.First.Value
                For Each ii In Xlist.Last.Value

                    Dim ref As New ReferenceArray
                    ref.Append(i.Ref)
                    ref.Append(ii.Ref)

                    Dim newdia As Dimension = doc.Create.NewDimension(uidoc.ActiveView, tempLine4, ref)
                    If newdia.Value > 0 Then
                        a = newdia
                        Return
                    Else
                        doc.Delete(newdia.Id)
                    End If
                Next
            Next
        End If
    End Sub

    '创建标注类型
    Public Shared Function GetDimensionType(doc As Document, uidoc As UIDocument, ts As Transaction, ele As Element, XDic As Dictionary(Of Double, List(Of PtReference))) As Object
        ' A throwaway dimension between the smallest and largest keys of XDic reveals the view's
        ' current dimension type. That type is returned untouched when it already has the target
        ' name; otherwise a second transaction styles and renames it. Nothing is returned if the
        ' first transaction fails.
        Dim refLine As Line = Nothing
        Dim minpt = ele.get_BoundingBox(uidoc.ActiveView).Min
        '暂时写死2.29m，执行效率原因
        refLine = Line.CreateUnbound(New XYZ(minpt.X, minpt.Y - 2.2965879265091864, ele.get_BoundingBox(uidoc.ActiveView).Max.Z), uidoc.ActiveView.RightDirection)
        ' Only the first reference of the lowest and highest keys is used; an empty XDic throws
        ' here, before any transaction starts.
        Dim Orlist As List(Of KeyValuePair(Of Double, List(Of PtReference))) = XDic.OrderBy(Function(x) x.Key).ToList

        Dim refArr As New ReferenceArray
        refArr.Append(Orlist.First.Value.First.Ref)
        refArr.Append(Orlist.Last.Value.First.Ref)

        Dim dim0 As Dimension = Nothing
        Dim dimType0 As Autodesk.Revit.DB.DimensionType = Nothing
        Try
            ts.Start("绘制尺寸标注")
            dim0 = doc.Create.NewDimension(uidoc.ActiveView, refLine, refArr)
            dimType0 = dim0.DimensionType
            ' The type is captured before the dimension is deleted in the same transaction, so
            ' only the type outlives it.
            doc.Delete(dim0.Id)
            ts.Commit()
        Catch ex As Exception
            ts.RollBack()
            MsgBox(ex.Message & ex.StackTrace)
            Return Nothing
        End Try

        If dimType0.Name = "对角线_1.4mm_RomanD" Then
            Return dimType0
        End If
        ts.Start("设置标注字体大小")
        ' newDT copies the type under its current name plus a suffix; after dimType0 is renamed,
        ' the suffix is stripped, so the copy carries the old name.
        Dim newDT As ElementType = dimType0.Duplicate(dimType0.Name & "副本")

        ' Deleting other types that hold the target name frees it for the rename of dimType0
        ' further down.
        Dim dts As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).ToElements
        For Each ele_ In dts
            If ele_.Name = "对角线_1.4mm_RomanD" Then
                doc.Delete(ele_.Id)
            End If
        Next

        Dim pDt As ElementType = Nothing
        Dim lines As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements
        ' If several element types match the name, the last one found is reused.
        For Each ele_ As ElementType In lines
            If ele_.Name = "对角线 1.4mm" Then
                pDt = ele_
            End If
        Next

        Dim newDimsionName = "对角线 1.4mm"
        Try
            ' Only the first parameter with this name is handled: its tick-mark type is reused or
            ' duplicated, sized 1.4/304.8 ft (1.4 mm) and assigned back. Any error here only shows
            ' a message box, and styling continues.
            For Each pa As Parameter In dimType0.Parameters
                If pa.Definition.Name = "记号" Then
                    Dim existingdt As ElementType = doc.GetElement(pa.AsElementId)
                    Dim newnamedt As ElementType = Nothing

                    If pDt Is Nothing Then
                        newnamedt = existingdt.Duplicate(newDimsionName)
                    Else
                        newnamedt = pDt
                    End If
                    For Each pa2 As Parameter In newnamedt.Parameters
                        If pa2.Definition.Name = "记号尺寸" Then
                            pa2.Set(1.4 / 304.8)
                            Exit For
                        End If
                    Next
                    pa.Set(newnamedt.Id)
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try

        ' GetParameters(...)(0) throws when a named parameter is absent; only the width factor has
        ' a fallback name. SetValueString reads its text in the project's display units.
        dimType0.GetParameters("记号线宽")(0).Set(1)
        dimType0.GetParameters("尺寸界线控制点")(0).Set(1)
        dimType0.GetParameters("尺寸标注线延长")(0).SetValueString("1")
        dimType0.GetParameters("文字偏移")(0).SetValueString("0.5")
        dimType0.GetParameters("文字背景")(0).Set(1)
        dimType0.GetParameters("颜色")(0).Set(0)
        If Not dimType0.LookupParameter("宽度系数") Is Nothing Then
            dimType0.GetParameters("宽度系数")(0).SetValueString("0.7")
        ElseIf Not dimType0.LookupParameter("宽度因子") Is Nothing Then
            dimType0.GetParameters("宽度因子")(0).SetValueString("0.7")
        End If
        dimType0.GetParameters("尺寸界线长度")(0).SetValueString("5")
        dimType0.GetParameters("尺寸界线延伸")(0).SetValueString("1")
        dimType0.GetParameters("读取规则")(0).Set(1)
        dimType0.GetParameters("文字字体")(0).Set("RomanD")
        dimType0.GetParameters("文字大小")(0).SetValueString("2.5")
        dimType0.GetParameters("粗体")(0).Set(0)
        dimType0.Name = "对角线_1.4mm_RomanD"
        ' When no format options are returned, the unit accuracy stays as it was.
        Dim format As FormatOptions = GetUnitsFormatOptions(dimType0)
        If Not format Is Nothing Then
            SetFormatOptions(format)
            format.Accuracy = 0.001
            SetUnitsFormatOptions(dimType0, format)
        End If

        ' Replace strips every occurrence of the suffix from the copy's name, not only the
        ' trailing one.
        newDT.Name = newDT.Name.Replace("副本", "")
        ts.Commit()
        Return dimType0
    End Function

    '删除文字标注
    Public Shared Sub DeleDimsion(doc As Document, listDimen As List(Of Element), pstr As String)
        ' Only the first element whose named string parameter equals pstr is removed, from both
        ' the list and the document; an element lacking that parameter makes AsString throw on
        ' Nothing.
        If Not listDimen Is Nothing AndAlso listDimen.Count > 0 Then
            Dim diment = listDimen.Where(Function(x) x.LookupParameter("文字标注").AsString = pstr).FirstOrDefault

            If Not diment Is Nothing Then
                listDimen.Remove(diment)
                doc.Delete(diment.Id)
            End If
        End If
    End Sub

    '获取列表中与指定值重合的值
    Public Shared Function ListContains(X As Double, Dic As List(Of Double), ByRef Rnum As Double, Optional per As Double = 0.001) As Boolean
        ' The first value strictly within per of X wins; for X = 1.0005 and {0.5, 1.0}, Rnum
        ' becomes 1.0. Rnum is left unchanged when False is returned.
        For Each d In Dic
            If Abs(d - X) < per Then '重合
                Rnum = d
                Return True
            Else

            End If
        Next
        Return False
    End Function

    '添加与指定点重合的边端点引用
    Public Sub AddRefArray(listedge As List(Of Edge), SamePt As XYZ, OtherPt As XYZ, ByRef rerArr As ReferenceArray)
        ' Cyclic edges are skipped; Edge.Evaluate takes a normalized parameter, so 0 and 1 are the
        ' two ends. At most one reference is appended, from the first edge with an end at SamePt,
        ' and the start is checked before the end.
        For Each e As Edge In listedge
            If e.AsCurve.IsCyclic Then
                Continue For
            End If
            If IsSameXyz(SamePt, e.Evaluate(0)) Then
                rerArr.Append(e.GetEndPointReference(0))
                Exit For
            Else
                If IsSameXyz(SamePt, e.Evaluate(1)) Then
                    rerArr.Append(e.GetEndPointReference(1))
                    Exit For
                End If
            End If
        Next
    End Sub

    '判断两点是否相等
    Public Shared Function IsSameXyz(pt1 As XYZ, pt2 As XYZ, Optional per As Double = 0.001) As Boolean
        ' The tolerance is per axis, a box rather than a sphere: points 0.0009 apart on each axis
        ' match though they are about 0.00156 apart.
        If Abs(pt1.X - pt2.X) < per AndAlso Abs(pt1.Y - pt2.Y) < per AndAlso Abs(pt1.Z - pt2.Z) < per Then
            Return True
        Else
            Return False
        End If
    End Function

    '获取最大的Z
    Public Shared Function GetMaxZByEdge(pFaceList As List(Of Edge)) As Double
        ' Both endpoints of every edge count; an empty list returns Double.MinValue.
        Dim rMaxZ As Double = Double.MinValue

        For Each ee In pFaceList
            Dim z0 = ee.AsCurve.GetEndPoint(0).Z
            Dim z1 = ee.AsCurve.GetEndPoint(1).Z
            If z0 > rMaxZ Then rMaxZ = z0
            If z1 > rMaxZ Then rMaxZ = z1
        Next
        Return rMaxZ
    End Function

    '获取最小的Z
    Public Shared Function GetMinZByEdge(pFaceList As List(Of Edge)) As Double
        ' Mirrors GetMaxZByEdge; an empty list returns Double.MaxValue.
        Dim rMaxZ As Double = Double.MaxValue

        For Each ee In pFaceList
            Dim z0 = ee.AsCurve.GetEndPoint(0).Z
            Dim z1 = ee.AsCurve.GetEndPoint(1).Z
            If z0 < rMaxZ Then rMaxZ = z0
            If z1 < rMaxZ Then rMaxZ = z1
        Next
        Return rMaxZ
    End Function

    ''' <summary>
    ''' Name that IExternalEventHandler reports for this handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function


End Class
