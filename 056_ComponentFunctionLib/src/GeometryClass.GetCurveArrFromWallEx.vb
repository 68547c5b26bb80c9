' Extracts a wall's profile loops (openings excluded) by working on a temporary copy of the wall.
' The copy is placed 2000 units along X and read for solid geometry: a straight wall takes its
' first planar face, a curved wall its first cylindrical face. Each face's edge loops are shifted
' half the wall width back onto the location plane, then sorted against the wall's outer outline:
' loops touching it are merged into entry 0 and open runs get a closing curve. Every path that
' leaves after the copy exists deletes it in a transaction, and results are shifted back by -2000.
' Further helpers collect solid edges, give top-side offset curves, split outer loop from holes,
' and return a side face.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib.CADMath
Imports System.Math
Imports ComponentFunctionLib.DataOperation
Imports RevitGeometryLib
Imports RevitGeometryLib.GeometryGraphy
Partial Public Class GeometryClass

  ''' <summary>
  ''' 获取墙的截面(不含门窗洞口)，考虑零度墙(修复)
  ''' </summary>
  ''' <param name="doc"></param>
  ''' <param name="app"></param>
  ''' <param name="wall"></param>
  Public Shared Function GetCurveArrFromWallEx(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal wall As Wall) As CurveArrArray

    ' wall_tmp is the temporary copy; the same Transaction object is started and committed again
    ' for each later deletion of the copy.
    Dim wall_tmp As Wall = Nothing
    Dim t As Transaction = New Transaction(doc, "Everything")
    '辅助函数：新建东西
    Try
      t.Start()
      '创建墙实例
      Dim elids As New List(Of ElementId)
      elids.Add(wall.Id)
      ' CopyElements returns the new ids, and First takes the single copy's id; every returned
      ' curve is later translated by (-2000,0,0) to cancel this offset.
      Dim elid_tmp As ElementId = ElementTransformUtils.CopyElements(doc, elids, New XYZ(2000, 0, 0)).First
      wall_tmp = doc.GetElement(elid_tmp)
    Catch ex As Exception
      ' Any failure while copying ends the call with an empty CurveArrArray.
      TaskDialog.Show("异常：", "发生不可推测的异常情况。")
      Return New CurveArrArray()
    Finally
      t.Commit()
    End Try

    Dim CurveArrArray_off As New EdgeArrayArray()
    Dim CurveArrArray_ALl_Wanted As New CurveArrArray '存放所有边界闭合的轮廓
    Dim CurveArrArray_Ori As New CurveArrArray '存放所有边界闭合的轮廓
    Dim op As Options = app.Create.NewGeometryOptions()
    op.ComputeReferences = True
    Dim ge As GeometryElement = Nothing
    Try
      ge = wall_tmp.Geometry(op)
    Catch ex As Exception
      ' If the copy yields no geometry, it is deleted and an empty result is returned.
      t.Start()
      doc.Delete(wall_tmp.Id)
      t.Commit()
      Return New CurveArrArray()
    End Try

    Dim ie As IEnumerator = ge.GetEnumerator()
    ' The type of the location curve (Line or Arc) selects the branch used for every solid below
    ' and for closing runs later.
    Dim cur As Curve = GetLocationCurve(wall_tmp)

    While ie.MoveNext()
      Dim sld As Solid = TryCast(ie.Current, Solid)
      If sld Is Nothing Then Continue While
      '如果体积约为0，则不对
      If sld.Volume < 0.001 Then
        t.Start()
        doc.Delete(wall_tmp.Id)
        t.Commit()
        Dim CurveArrArray_Back As New CurveArrArray
        For Each ca_ori As CurveArray In CurveArrArray_Ori
          Dim ca_back As New CurveArray
          For Each s_ori As Curve In ca_ori
            ca_back.Append(s_ori.CreateTransformed(Transform.CreateTranslation(New XYZ(-2000, 0, 0))))
          Next
          CurveArrArray_Back.Append(ca_back)
        Next
        Return CurveArrArray_Back
      End If

      Dim fai As FaceArrayIterator = sld.Faces.ForwardIterator()
      If cur.GetType() = GetType(Line) Then

        ' A straight wall reads only its first face, and uses it only when it is planar.
        fai.MoveNext()
        Dim pf As PlanarFace = TryCast(fai.Current, PlanarFace)
        Dim vec_dir As XYZ
        If pf IsNot Nothing Then '定位线到墙面的方向向量
          ' Moving half the width against the face normal brings the face onto the location-line
          ' plane; e.g. width 0.6 and normal (0,1,0) give vec_dir (0,-0.3,0).
          vec_dir = -wall_tmp.Width * pf.ComputeNormal(New UV(0.5, 0.5)) / 2
          Dim eai As EdgeArrayArrayIterator = pf.EdgeLoops.ForwardIterator() '遍历所有的边界
          While eai.MoveNext()
            Dim ea As EdgeArray = TryCast(eai.Current, EdgeArray)
            If ea IsNot Nothing Then
              CurveArrArray_off.Append(ea)
            End If
          End While
        End If

        '内墙轮廓
        For Each ea As EdgeArray In CurveArrArray_off
          Dim ca As New CurveArray
          For Each edg As Edge In ea
            ca.Append(edg.AsCurve.CreateTransformed(Transform.CreateTranslation(vec_dir)))
          Next
          CurveArrArray_Ori.Append(ca)
        Next

      ElseIf cur.GetType() = GetType(Arc) Then

        Dim list_pf As New List(Of CylindricalFace)
        While fai.MoveNext()
          Dim cf As CylindricalFace = TryCast(fai.Current, CylindricalFace)
          If cf IsNot Nothing Then list_pf.Add(cf)
        End While
        ' A curved wall uses the first cylindrical face found; list_pf(0) throws if the solid has
        ' none.
        Dim pf_inner As CylindricalFace = list_pf(0)
        Dim eai As EdgeArrayArrayIterator = pf_inner.EdgeLoops.ForwardIterator() '遍历所有的边界
        While eai.MoveNext()
          Dim ea As EdgeArray = TryCast(eai.Current, EdgeArray)
          If ea IsNot Nothing Then
            CurveArrArray_off.Append(ea)
          End If
        End While

        '内墙轮廓
        For Each ea As EdgeArray In CurveArrArray_off
          Dim ca As New CurveArray
          Dim cur_arc As Arc = cur
          Dim center_arc As XYZ = cur_arc.Center
          Dim radius_arc As Double = cur_arc.Radius
          Dim width_half As Double = wall_tmp.Width / 2
          ' Endpoints and midpoint are measured radially from the arc centre taken at each point's
          ' own height, so edges at any elevation move horizontally only.
          For Each e As Edge In ea
            '获取边的中点
            Dim cur_e As Curve = e.AsCurve
            Dim midPt As XYZ = GetCenterPtForCurve(cur_e)
            Dim startvec As XYZ = cur_e.GetEndPoint(0) - New XYZ(center_arc.X, center_arc.Y, cur_e.GetEndPoint(0).Z)
            Dim endvec As XYZ = cur_e.GetEndPoint(1) - New XYZ(center_arc.X, center_arc.Y, cur_e.GetEndPoint(1).Z)
            Dim mivec As XYZ = midPt - New XYZ(center_arc.X, center_arc.Y, midPt.Z)
            Dim dis As Double = startvec.GetLength()
            ' A start point closer to the centre than the location radius lies on the inner face
            ' and moves outward by half the width; otherwise it moves inward. E.g. radius 10,
            ' width 0.4, start at 9.8 moves by +0.2 to 10.
            If dis < radius_arc Then '外
              startvec = startvec.Normalize * width_half
              endvec = endvec.Normalize * width_half
              mivec = mivec.Normalize * width_half
            Else
              startvec = startvec.Normalize * -width_half
              endvec = endvec.Normalize * -width_half
              mivec = mivec.Normalize * -width_half
            End If

            Dim start_pt As XYZ = cur_e.GetEndPoint(0) + startvec
            Dim end_pt As XYZ = cur_e.GetEndPoint(1) + endvec
            Dim mi_Pt As XYZ = midPt + mivec
            '创建新的轮廓
            If TypeOf e.AsCurve Is Line Then
              ca.Append(CreateLine(start_pt, end_pt))
            ElseIf TypeOf e.AsCurve Is Arc Then
              ca.Append(Arc.Create(start_pt, end_pt, mi_Pt))
            End If

          Next
          CurveArrArray_Ori.Append(ca)
        Next
      End If
    End While
    '**************************判断是否是可以单独放在一个族中(属于族文件新建el是存在的)
    Dim b As Boolean = False
    ' In a family document the outline is a rectangle built from the location curve and
    ' WALL_USER_HEIGHT_PARAM: base, right side, reversed top, left side, end to end. Otherwise
    ' GetCurveArrFromWall fills curuary.
    If doc.IsFamilyDocument Then b = True
    Dim curuary As New CurveArray
    If b Then
      Dim wall_base_height As Double = wall_tmp.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
      Dim moved_pt = New XYZ(0, 0, wall_base_height)
      Dim base_cur As Curve = GetLocationCurve(wall_tmp)
      Dim top_cur As Curve = CreateLine(base_cur.GetEndPoint(1) + moved_pt, base_cur.GetEndPoint(0) + moved_pt)
      Dim curve_1 As Curve = CreateLine(base_cur.GetEndPoint(1), top_cur.GetEndPoint(0))
      Dim curve_2 As Curve = CreateLine(top_cur.GetEndPoint(1), base_cur.GetEndPoint(0))
      curuary.Append(base_cur)
      curuary.Append(curve_1)
      curuary.Append(top_cur)
      curuary.Append(curve_2)

    Else
      GetCurveArrFromWall(doc, app, wall_tmp, curuary, Nothing)

    End If
    '****************************

    '**************处理生成的边界不闭合的问题**********
    '获取随墙画的线等意外生成的情况
    Dim if_pass As Boolean = False
    ' A loop with any curve on the outline is outer geometry: the first such loop is inserted at
    ' index 0 and later ones have their curves appended to it; loops with no curve on the outline
    ' stay as separate entries.
    For Each curve_ar As CurveArray In CurveArrArray_Ori
      Dim if_delete As Boolean = True '是否删除curveArr(墙轮廓上的线)
      For Each cur_item As Curve In curve_ar
        If GeometryMath.CurveOnCurveArray(cur_item, curuary, False) Then
          If if_pass = False Then
            CurveArrArray_ALl_Wanted.Insert(curve_ar, 0)
            if_pass = True
          Else
            For Each c As Curve In curve_ar
              CurveArrArray_ALl_Wanted.Item(0).Append(c)
            Next
          End If

          if_delete = False
          Exit For
        End If
      Next
      If if_delete Then CurveArrArray_ALl_Wanted.Append(curve_ar)
    Next

    '实现paulcurvearr,处理墙与墙之间相接的情况
    Dim CurveArrArray_ALl_Wanted_output As New CurveArrArray
    ' Only when entry 0 has more than 4 curves is it split: curves lying on the outline are
    ' dropped and the rest are chained into runs of consecutive joined curves. E.g. tmp [a,b,c]
    ' with a joined to b but c not joined to b gives runs [a,b] and [c].
    If CurveArrArray_ALl_Wanted.Item(0).Size > 4 Then
      Dim tmp As New CurveArray
      For Each cur_all As Curve In CurveArrArray_ALl_Wanted.Item(0)
        If GeometryMath.CurveOnCurveArray(cur_all, curuary, False) Then Continue For
        tmp.Append(cur_all)
      Next
      Dim target As New CurveArray
      Dim count_badsec As Integer = 0
      For Each cur_seg As Curve In tmp
        ' The first curve of tmp starts a run that is only stored when a later curve fails to
        ' join; count_badsec counts only that first start.
        If target.Size = 0 Then
          target.Append(cur_seg)
          count_badsec += 1
        Else
          Dim cur_tmp As Curve = target.Item(target.Size - 1)
          If GeometryMath.IsJoinCurves(cur_seg, cur_tmp, False, 0) Then
            target.Append(cur_seg)
          Else
            CurveArrArray_ALl_Wanted_output.Append(target)
            target = New CurveArray
            target.Append(cur_seg)
          End If
        End If
      Next
      ' The final run wraps around: if its last curve joins the first curve of the first stored
      ' run, its curves are inserted at the front of that run in order; otherwise it is stored
      ' separately.
      If target.Size <> 0 Then
        If CurveArrArray_ALl_Wanted_output.Size = 0 Then
          CurveArrArray_ALl_Wanted_output.Append(target)
        Else
          Dim curr As Curve = target.Item(target.Size - 1)
          Dim curr_tmp As Curve = CurveArrArray_ALl_Wanted_output.Item(0).Item(0)
          If GeometryMath.IsJoinCurves(curr, curr_tmp, False, 0) Then
            Dim i As Integer = 0
            For Each c As Curve In target
              CurveArrArray_ALl_Wanted_output.Item(0).Insert(c, i)
              i = i + 1
            Next
          Else
            CurveArrArray_ALl_Wanted_output.Append(target)
          End If
        End If
      End If

      ' Each run is closed from the start of its first curve to the end of its last curve.
      For Each c As CurveArray In CurveArrArray_ALl_Wanted_output
        Dim cur_begin As Curve = c.Item(0)
        Dim cur_end As Curve = c.Item(c.Size - 1)
        Dim pt_begin As XYZ = cur_begin.GetEndPoint(0) '新生成线的起点
        Dim pt_end As XYZ = cur_end.GetEndPoint(1)

        If cur.GetType() = GetType(Line) Then
          Dim line_new As Line = CreateLine(pt_begin, pt_end)
          If line_new IsNot Nothing Then c.Append(line_new)

        ElseIf cur.GetType() = GetType(Arc) Then
          ' For a curved wall, an arc closes the run only when both ends share a height; otherwise
          ' a line is used.
          If GeometryMath.double_equals(pt_begin.Z, pt_end.Z) Then
            Dim arc_patch As Arc = cur
            Dim xy As XYZ = New XYZ(arc_patch.Center.X, arc_patch.Center.Y, pt_end.Z)
            Dim radius As Double = pt_end.DistanceTo(xy)
            Dim pt_mid As XYZ = (pt_begin + pt_end) / 2
            Dim vec As XYZ
            vec = pt_mid - xy
            ' AngleTo gives 0 to π, so a midpoint below the centre (negative Y) is mapped to 2π
            ' minus that angle; e.g. vec (0,-1,0) gives π/2 and becomes 3π/2. The midpoint is then
            ' placed on the circle of radius pt_end's distance, making a concentric closing arc.
            Dim angle As Double = m_XAxis.AngleTo(vec)
            If vec.Y < 0 Then angle = 2 * PI - angle
            pt_mid = xy + New XYZ(Cos(angle) * radius, Sin(angle) * radius, 0)
            Dim arc_new As Arc = Arc.Create(pt_begin, pt_end, pt_mid)
            c.Append(arc_new)
          Else
            Dim line_new As Line = CreateLine(pt_begin, pt_end)
            If line_new IsNot Nothing Then c.Append(line_new)
          End If
        End If
      Next
    End If
    '*****************************************************************
    For Each c As CurveArray In CurveArrArray_ALl_Wanted_output
      ' Closed runs are added after the merged outline and the opening loops, so entry 0 keeps its
      ' place.
      CurveArrArray_ALl_Wanted.Append(c)
    Next

    '删除生成的轮廓
    t.Start()
    ' The copy is deleted before the results are translated back, so the document keeps no trace
    ' of it.
    doc.Delete(wall_tmp.Id)
    t.Commit()
    Dim SafeCurveArrArray_ALl_Wanted As New CurveArrArray
    For Each ca As CurveArray In CurveArrArray_ALl_Wanted
      Dim saveScurve As New CurveArray
      For Each s As Curve In ca
        s = s.CreateTransformed(Transform.CreateTranslation(New XYZ(-2000, 0, 0)))
        saveScurve.Append(s)
      Next
      SafeCurveArrArray_ALl_Wanted.Append(saveScurve)
    Next
    Return SafeCurveArrArray_ALl_Wanted

  End Function

  '存储获取Edge数组
  Private Shared Function GetEdgesFromInstance(ByVal doc As Document, _
                                               ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                                               ByVal elm As Element) As List(Of Edge)
    ' Returns an empty list when the element has no geometry.
    Dim l_edge As New List(Of Edge)
    '通过具体的对象事例返回几何对象
    Dim op As Options = app.Create.NewGeometryOptions()
    op.ComputeReferences = True
    Dim geom_element As GeometryElement = elm.Geometry(op)

    If geom_element IsNot Nothing AndAlso geom_element.Count > 0 Then
      Dim flag As Boolean = False
      ' Edges come straight from solids that have edges; flag records whether any were found.
      For Each geom_obj As GeometryObject In geom_element
        If TypeOf geom_obj Is Solid Then
          Dim sld As Solid = geom_obj
          If sld.Edges.Size = 0 Then Continue For
          flag = True
          For Each e As Edge In sld.Edges
            l_edge.Add(e)
          Next

        End If
      Next
      ' Only when no such solid exists are GeometryInstance symbols read, with their geometry
      ' moved by the instance transform so edges are in model coordinates.
      If flag = False Then
        For Each geom_obj As GeometryObject In geom_element
          If TypeOf geom_obj Is GeometryInstance Then
            Dim geom_inst As GeometryInstance = geom_obj
            Dim geom_element_tmp = geom_inst.Symbol.Geometry(op)
            If geom_element_tmp IsNot Nothing Then
              geom_element_tmp = geom_element_tmp.GetTransformed(geom_inst.Transform)
              For Each geom_obj_tmp As GeometryObject In geom_element_tmp
                If TypeOf geom_obj_tmp Is Solid Then
                  Dim sld As Solid = geom_obj_tmp
                  If sld.Edges.Size = 0 Then Continue For
                  For Each e As Edge In sld.Edges
                    l_edge.Add(e)
                  Next
                End If
              Next
            End If
          End If
        Next
      End If
    End If
    Return l_edge
  End Function
  ''' <summary>
  ''' 获取墙体上口外轮廓线
  ''' </summary>
  ''' <param name="doc"></param>
  ''' <param name="elem"></param>
  ''' <returns></returns>
  ''' <remarks></remarks> 
  Public Shared Function GetUpFaceSideCurves(ByVal doc As Document, ByVal elem As Element) As CurveArray
    Dim relist As New CurveArray
    Dim beam_width As Double = 0
    Dim beam_Height As Double = 0
    Dim loc_Curve As Autodesk.Revit.DB.Curve = Nothing
    ' Family instances take width and height from GetBeamDimensionSize; walls use their width and
    ' raise the location curve by WALL_BASE_OFFSET. Any other element leaves loc_Curve Nothing and
    ' an empty array is returned.
    If TypeOf elem Is FamilyInstance Then
      GetBeamDimensionSize(doc, elem, beam_width, beam_Height)
      loc_Curve = GetLocationCurve(elem)
    ElseIf TypeOf elem Is Wall Then
      beam_width = CType(elem, Wall).Width
      beam_Height = elem.get_Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
      loc_Curve = GetLocationCurve(elem)
      loc_Curve = loc_Curve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, beam_Height)))
    End If
    If TypeOf loc_Curve Is Line Then
      Dim vec As XYZ = loc_Curve.GetEndPoint(1) - loc_Curve.GetEndPoint(0)
      Dim vec1 As XYZ
      ' MeMatrix.MatrixRotationOnZ with π/2 gives a direction across the line; the two lines are
      ' offset by minus and plus half the width along it. E.g. a line along X with width 0.4 and a
      ' counter-clockwise turn gives lines at y = -0.2 and y = +0.2.
      vec1 = MeMatrix.MatrixRotationOnZ(vec, Math.PI / 2)
      vec1 = vec1.Normalize
      Dim l As Line = CreateLine(loc_Curve.GetEndPoint(0) - vec1 * beam_width / 2, loc_Curve.GetEndPoint(1) - vec1 * beam_width / 2)
      Dim l1 As Line = CreateLine(loc_Curve.GetEndPoint(0) + vec1 * beam_width / 2, loc_Curve.GetEndPoint(1) + vec1 * beam_width / 2)
      relist.Append(l)
      relist.Append(l1)
    ElseIf TypeOf loc_Curve Is Arc Then
      Dim loc_Arc As Arc = loc_Curve
      ' Arcs give two concentric arcs at radius minus and plus half the width, keeping the
      ' original parameters and axes; inner arc first, outer second.
      Dim l As Arc = Arc.Create(loc_Arc.Center, (loc_Arc.Radius - beam_width / 2), loc_Arc.GetEndParameter(0), loc_Arc.GetEndParameter(1), loc_Arc.XDirection, loc_Arc.YDirection)
      Dim l1 As Arc = Arc.Create(loc_Arc.Center, (loc_Arc.Radius + beam_width / 2), loc_Arc.GetEndParameter(0), loc_Arc.GetEndParameter(1), loc_Arc.XDirection, loc_Arc.YDirection)
      relist.Append(l)
      relist.Append(l1)
    End If
    Return relist
  End Function

  ''' <summary>
  ''' The ByRef argument is replaced by an array holding only the outer loop; the return value holds
  ''' the holes.
  ''' </summary>
  Public Shared Function GetOpeningCurveArrArr(ByRef curveArrArr As CurveArrArray) As CurveArrArray
    Dim relist As New CurveArrArray
    Dim relist_hole As New CurveArrArray
    Dim maxIndex As Integer = 0
    Dim maxCurveArr As CurveArray = Nothing

    '获取长度最大的curveArray
    Dim maxLength As Double = 0
    Dim j As Integer = 0
    For Each CurArr As CurveArray In curveArrArr
      Dim length As Double = 0
      For Each Cur As Curve In CurArr
        length = length + Cur.Length
      Next
      ' The outer loop is the one with the largest total curve length; with a strict comparison,
      ' the earlier loop wins a tie.
      If length > maxLength Then
        maxCurveArr = CurArr
        maxLength = length
        maxIndex = j
      End If
      j = j + 1
    Next
    relist.Append(maxCurveArr)
    j = 0
    '将其他的weiguitaokong
    For Each CurveArr As CurveArray In curveArrArr
      If j = maxIndex Then
        j = j + 1
        Continue For
      End If
      ' A loop counts as a hole when the start point of its first curve lies inside the outer
      ' loop; loops outside it are dropped from both results.
      Dim midPoint As XYZ = CurveArr.Item(0).GetEndPoint(0)
      For Each curveArr1 As CurveArray In relist
        If GeometryMath.PtInPloygon(midPoint, curveArr1, False) Then
          relist_hole.Append(CurveArr)
          Exit For
        End If
      Next
      j = j + 1
    Next
    curveArrArr = relist
    Return relist_hole
  End Function
  ''' <summary>
  ''' 获取墙/梁的侧面(素墙体的侧面)
  ''' </summary>
  ''' <param name="doc"></param>
  ''' <param name="wall"></param>
  ''' <param name="index"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetWallSideFace(ByVal doc As Document, ByVal wall As Wall, Optional ByVal index As Integer = 0) As Face

    '只获取实体面的时候使用
    Dim op As Options = doc.Application.Create.NewGeometryOptions()
    op.ComputeReferences = True
    Dim ge As GeometryElement = wall.Geometry(op)
    Dim ie As IEnumerator = ge.GetEnumerator()
    While ie.MoveNext()
      Dim sld As Solid = TryCast(ie.Current, Solid)
      If sld Is Nothing Then Continue While

      Dim fai As FaceArrayIterator = sld.Faces.ForwardIterator()
      ' A straight wall returns its first face, or its second when index is 1, only if that face
      ' is planar; otherwise the next solid is tried.
      If GeometryGraphy.GetLocationCurve(wall).GetType = GetType(Line) Then
        fai.MoveNext()
        If index = 1 Then fai.MoveNext()
        Dim pf As PlanarFace = TryCast(fai.Current, PlanarFace)
        If pf IsNot Nothing Then
          Return pf
        End If
      ElseIf GeometryGraphy.GetLocationCurve(wall).GetType = GetType(Arc) Then
        Dim list_pf As New List(Of CylindricalFace)
        While fai.MoveNext()
          Dim cf As CylindricalFace = TryCast(fai.Current, CylindricalFace)
          If cf IsNot Nothing Then list_pf.Add(cf)
        End While
        ' A curved wall returns the first or second cylindrical face for index 0 or 1. Any other
        ' index moves on to the next solid, and Nothing is returned when no solid gives a face.
        If index = 0 Then
          Return list_pf(0)
        ElseIf index = 1 Then
          Return list_pf(1)
        End If
      End If
    End While
    Return Nothing
  End Function

End Class
