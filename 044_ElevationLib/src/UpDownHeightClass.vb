' Computes top and bottom elevations in millimetres, plus thickness, width and height, for Revit
' elements such as walls, panels, framing members and form boards. Most public methods share one
' pattern. GetMaxMinZValue walks the element's solid geometry through GetGeometryObjectVertex to
' find the lowest and highest vertex Z in feet. When no vertex is found, the element's bounding
' box is used instead, and results are then scaled by MILLIMETERS and usually rounded to whole
' millimetres. Other methods derive elevations from level, offset and thickness parameters, with
' GetMCDWH supplying thickness and RefLevelHeight supplying a storey elevation to subtract. All
' members are Shared and keep no state between calls.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports CadLib
Imports Graphics2DLib

Public Class UpDownHeightClass
#Region "REVIT单位转换为毫米的系数"
   ''' <summary>
   ''' Revit stores lengths in feet internally, and multiplying by 304.8 converts feet to
   ''' millimetres, e.g. 10 ft gives 3048 mm.
   ''' </summary>
   Public Const MILLIMETERS = 304.8
#End Region

#Region "获取杆件的绝对标高位置"
   ''' <summary>
   ''' 根据Revit构件获取构件的绝对标高位置
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="elem"></param>
   ''' <param name="upheight"></param>
   ''' <param name="downHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetComponentElevation(doc As Document, elem As Element, ByRef upheight As Double, ByRef downHeight As Double)
      '墙体单独处理
      If TypeOf elem Is Wall Then
         ' Walls take the bounding box directly and, unlike the other elements below, are not
         ' rounded to whole millimetres. When the element has no owner view, GetElement yields
         ' Nothing and the model-space box is returned.
         Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
         upheight = bb.Max.Z * MILLIMETERS
         downHeight = bb.Min.Z * MILLIMETERS
         Return
      End If

      ' Integer.MinValue and Integer.MaxValue act as "not found" markers. GetMaxMinZValue only
      ' overwrites them when it collects at least one vertex, so an unchanged marker means the
      ' geometry gave no usable solid edges.
      Dim upHei As Double = Integer.MinValue
      Dim downHei As Double = Integer.MaxValue
      '调用函数获取杆件绝对标高最大最小值
      '如果没有获取到，再通过传统的方法获取  2021.10.17
      '主要是杆件不是CircleExtrusion
      GetMaxMinZValue(doc, doc.Application, elem, upHei, downHei)

      ' Either branch converts feet to millimetres and then applies CInt, which rounds to a whole
      ' number with halves going to the nearest even integer, e.g. a vertex at 3.0 ft gives 914.4
      ' and then 914.
      If upHei = Integer.MinValue OrElse downHei = Integer.MaxValue Then
         '通过包围盒计算
         Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
         upHei = CInt(bb.Max.Z * MILLIMETERS)
         downHei = CInt(bb.Min.Z * MILLIMETERS)
      Else
         upHei = CInt(upHei * MILLIMETERS)
         downHei = CInt(downHei * MILLIMETERS)
      End If

      upheight = upHei
      downHeight = downHei
      '主要是圆钢这种情况，大头地段为原始地段
      If upheight < downHeight Then
         Dim temp As Double = 0
         temp = upheight
         upheight = downHeight
         downHeight = temp
      End If
   End Sub

   ''' <summary>
   ''' 根据electricpole获取杆件的上下标高
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="app"></param>
   ''' <param name="elem"></param>
   ''' <param name="upHeight"></param>
   ''' <param name="downHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetPoleAbsoluteUDHeight(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element, ByRef upHeight As Double, ByRef downHeight As Double)
      ' Same procedure as the non-wall path of GetComponentElevation, except that the caller's
      ' Application is passed through to build the geometry options and walls get no special case.
      Dim upHei As Double = Integer.MinValue
      Dim downHei As Double = Integer.MaxValue
      '调用函数获取杆件绝对标高最大最小值
      '如果没有获取到，再通过传统的方法获取  2021.10.17
      '主要是杆件不是CircleExtrusion
      GetMaxMinZValue(doc, app, elem, upHei, downHei)

      If upHei = Integer.MinValue OrElse downHei = Integer.MaxValue Then
         '通过包围盒计算
         Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
         upHei = CInt(bb.Max.Z * MILLIMETERS)
         downHei = CInt(bb.Min.Z * MILLIMETERS)
      Else
         upHei = CInt(upHei * MILLIMETERS)
         downHei = CInt(downHei * MILLIMETERS)
      End If

      upHeight = upHei
      downHeight = downHei
      '主要是圆钢这种情况，大头地段为原始地段
      If upHeight < downHeight Then
         Dim temp As Double = 0
         temp = upHeight
         upHeight = downHeight
         downHeight = temp
      End If
   End Sub

   ''' <summary>
   ''' 通过族库中的方式单独计算墙埋件的偏移量
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="elem"></param>
   ''' <param name="upHeight"></param>
   ''' <param name="downHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetWallAbsoluteUDHeight(doc As Document, elem As Element, ByRef upHeight As Double, ByRef downHeight As Double)
      '墙体单独处理
      If TypeOf elem Is Wall Then
         Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
         ' If the wall has no bounding box, the outputs are left as the caller passed them, unlike
         ' the non-wall path, which writes zeros.
         If bb IsNot Nothing Then
            upHeight = bb.Max.Z * MILLIMETERS
            downHeight = bb.Min.Z * MILLIMETERS
         End If
         Return
      End If

      Dim upHei As Double = 0
      Dim downHei As Double = 0

      ' Panels skip the box, and both outputs end as 0.
      If TypeOf elem Is Panel Then
      Else
         ' Other elements get their box rounded to whole millimetres, and a missing box also
         ' yields 0 and 0.
         Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
         If bb IsNot Nothing Then
            upHei = CInt(bb.Max.Z * MILLIMETERS)
            downHei = CInt(bb.Min.Z * MILLIMETERS)
         End If
      End If

      upHeight = upHei
      downHeight = downHei
   End Sub

   ''' <summary>
   ''' 【20240522】根据模板地段安装类型获取模板安装地段
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="elem"></param>
   ''' <param name="UHeight"></param>
   ''' <param name="DHeight"></param>
   Public Shared Sub GetMCDUDHeight(doc As Document, elem As Element, ByRef UHeight As Double, ByRef DHeight As Double)
      ' Both outputs are made relative to the storey elevation returned by RefLevelHeight, so they
      ' are heights above that reference rather than absolute values.
      Dim refLevelHei As Double = 0
      refLevelHei = RefLevelHeight(doc, elem)

      '统一偏移
      '获取标高参数
      Dim iLevel As ElementId = RevitLib.RevitVersionClass.GetElemParameter(elem, "标高").AsElementId
      ' The level comes from the element's "标高" parameter. That level's "立面" value is its
      ' elevation, and "底高度" is the element's offset above it, both converted to whole
      ' millimetres.
      Dim Level As Level = doc.GetElement(iLevel)
      '杆件的高度
      Dim CompHei As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(elem, "底高度").AsDouble * MILLIMETERS)
      '杆件的立面
      Dim elemHeight As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(Level, "立面").AsDouble * MILLIMETERS)
      '模板厚度
      Dim Thickness As Double = 0
      ' Only the second output of GetMCDWH is used as thickness. The literal 0 fills the ByRef
      ' width slot, so the width written back is discarded.
      GetMCDWH(doc, elem, 0, Thickness)
      GetMCDWH(doc, elem, 0, Thickness)
      ' Example: level elevation 3000, base offset 150, thickness 18 and reference level 3000 give
      ' UHeight 168 and DHeight 150.
      UHeight = (elemHeight + CompHei + Thickness - refLevelHei)
      DHeight = (elemHeight + CompHei - refLevelHei)
   End Sub
#End Region


#Region "获取杆件的实体几何信息——实体"
   ''' <summary>
   ''' 【20240521】根据实体计算模板的位置信息
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="elem"></param>
   ''' <param name="UHeight"></param>
   ''' <param name="DHeight"></param>
   Public Shared Sub GetMCDRealUDHeight(doc As Document, elem As Element, ByRef UHeight As Double, ByRef DHeight As Double, Optional IsbpOffset As Boolean = False, Optional BasePtMinZ As Double = 0)
      '20240502 只有模板用实体计算上下标高，其余的还是用包围盒，准确性太低
      If TypeOf elem Is FamilyInstance Then

         ' Any exception thrown while reading the level, offset or elevation parameters sends
         ' control to the bounding-box fallback.
         Try
            '统一偏移
            '获取标高参数
            Dim iLevel As ElementId = RevitLib.RevitVersionClass.GetElemParameter(elem, "标高").AsElementId
            Dim Level As Level = doc.GetElement(iLevel)
            '杆件的高度
            Dim CompHei As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(elem, "底高度").AsDouble * MILLIMETERS)
            '杆件的立面
            Dim elemHeight As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(Level, "立面").AsDouble * MILLIMETERS)
            '模板厚度
            Dim Thickness As Double = 0
            GetMCDWH(doc, elem, 0, Thickness)

            ' Unlike GetMCDUDHeight, no reference level is subtracted here. With IsbpOffset, the
            ' caller's BasePtMinZ shifts both values equally, e.g. 3000 + 150 + 18 + (-500) gives
            ' 2668 at the top and 2650 at the bottom.
            If IsbpOffset Then
               UHeight = (elemHeight + CompHei + Thickness + BasePtMinZ)
               DHeight = (elemHeight + CompHei + BasePtMinZ)
            Else
               UHeight = (elemHeight + CompHei + Thickness)
               DHeight = (elemHeight + CompHei)
            End If
            '标高  底高度
         Catch ex As Exception
            ' The fallback yields absolute box extents in whole millimetres and ignores IsbpOffset
            ' and BasePtMinZ.
            Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
            Dim upHeight As Double = CInt(bb.Max.Z * MILLIMETERS)
            Dim downHeight As Double = CInt(bb.Min.Z * MILLIMETERS)
            UHeight = upHeight
            DHeight = downHeight
         End Try
      Else
         ' Elements that are not family instances always use the rounded bounding box.
         Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
         Dim upHeight As Double = CInt(bb.Max.Z * MILLIMETERS)
         Dim downHeight As Double = CInt(bb.Min.Z * MILLIMETERS)
         UHeight = upHeight
         DHeight = downHeight
      End If

   End Sub

#End Region

#Region "***获取杆件的上下标高（已弃用）***"
   ''' <summary>
   ''' Girder的上下标高
   ''' 2023.6.6
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="elem"></param>
   ''' <param name="upHeight"></param>
   ''' <param name="dowHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetGirderUDHeight(doc As Document, elem As Element, ByRef upHeight As Double, ByRef dowHeight As Double)
      ' GetQFUDHeight takes the bottom before the top, so the arguments are passed in that order
      ' to land the top in upHeight.
      GetQFUDHeight(doc, elem, dowHeight, upHeight)
   End Sub


   ''' <summary>
   ''' 获取起防杆件的上下标高
   ''' 2023.6.6
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="elem"></param>
   ''' <param name="upHeight"></param>
   ''' <param name="downHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetQFUDHeight(doc As Document, elem As Element, ByRef downHeight As Double, ByRef upHeight As Double)
      ' Works in absolute millimetres from the bounding box, adds the Z offsets to the top only,
      ' and finally subtracts the reference storey elevation from both values.
      Dim refLevelHei As Double = 0
      refLevelHei = RefLevelHeight(doc, elem)

      Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
      upHeight = CInt(bb.Max.Z * MILLIMETERS)
      downHeight = CInt(bb.Min.Z * MILLIMETERS)
      '主要是圆钢这种情况，大头地段为原始地段
      If upHeight < downHeight Then
         Dim temp As Double = 0
         temp = upHeight
         upHeight = downHeight
         downHeight = temp
      End If

      ' "YZ 轴对正" is compared as its display string. Any value other than the two handled leaves
      ' the top unadjusted.
      Dim zRegister As String = RevitLib.RevitVersionClass.GetElemParameter(elem, "YZ 轴对正").AsValueString()
      If zRegister = "统一" Then
         Dim zOffset As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(elem, "Z 轴偏移值").AsDouble * MILLIMETERS)
         upHeight = upHeight + zOffset
      ElseIf zRegister = "独立" Then
         Dim zOffset1 As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(elem, "起点 Z 轴偏移值").AsDouble * MILLIMETERS)
         Dim zOffset2 As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(elem, "终点 Z 轴偏移值").AsDouble * MILLIMETERS)
         ' In the independent case, the larger of the start and end offsets is added. For example,
         ' a box from 3000 to 3300 with offsets 50 and 80 gives a top of 3380, and with a
         ' reference of 3000 the outputs become 380 and 0.
         If zOffset1 > zOffset2 Then
            upHeight = upHeight + zOffset1
         Else
            upHeight = upHeight + zOffset2
         End If
      End If

      upHeight = upHeight - refLevelHei
      downHeight = downHeight - refLevelHei

   End Sub

   ''' <summary>
   ''' 获取钢筋连接器的上下标高
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="app"></param>
   ''' <param name="dljcElem"></param>
   ''' <param name="upHeight"></param>
   ''' <param name="downHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetDLCTUpDownHeight(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, dljcElem As Element, ByRef upHeight As Double, ByRef downHeight As Double)

      ' Same vertex-then-box procedure as GetPoleAbsoluteUDHeight, including the sentinel check
      ' and the final swap.
      Dim upHei As Double = Integer.MinValue
      Dim downHei As Double = Integer.MaxValue
      GetMaxMinZValue(doc, app, dljcElem, upHei, downHei)

      If upHei = Integer.MinValue OrElse downHei = Integer.MaxValue Then
         '通过包围盒计算
         Dim bb As BoundingBoxXYZ = dljcElem.get_BoundingBox(doc.GetElement(dljcElem.OwnerViewId))
         upHei = CInt(bb.Max.Z * MILLIMETERS)
         downHei = CInt(bb.Min.Z * MILLIMETERS)
      Else
         upHei = CInt(upHei * MILLIMETERS)
         downHei = CInt(downHei * MILLIMETERS)
      End If

      upHeight = upHei
      downHeight = downHei
      '主要是圆钢这种情况，大头地段为原始地段
      If upHeight < downHeight Then
         Dim temp As Double = 0
         temp = upHeight
         upHeight = downHeight
         downHeight = temp
      End If
   End Sub

   ''' <summary>
   ''' 获取木吊架
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="elem"></param>
   ''' <param name="upheight"></param>
   ''' <param name="downHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetMTJUDheight(doc As Document, elem As Element, ByRef upheight As Double, ByRef downHeight As Double)
      ' The box is not checked for Nothing. Values are kept to five decimal places, with halves
      ' rounded away from zero, instead of being converted to whole millimetres.
      Dim bBox As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))

      upheight = Math.Round(bBox.Max.Z * UpDownHeightClass.MILLIMETERS, 5, MidpointRounding.AwayFromZero)
      downHeight = Math.Round(bBox.Min.Z * UpDownHeightClass.MILLIMETERS, 5, MidpointRounding.AwayFromZero)
   End Sub

   ''' <summary>
   ''' 获取挤压锚头的上下标高
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="app"></param>
   ''' <param name="elem"></param>
   ''' <param name="upHeight"></param>
   ''' <param name="downHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetJCLUDHeight(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element, ByRef upHeight As Double, ByRef downHeight As Double)
      ' GetQFAbsoluteUDHeight takes the bottom first, matching this argument order, so the top
      ' still ends in upHeight.
      GetQFAbsoluteUDHeight(doc, app, elem, downHeight, upHeight)
   End Sub

   ''' <summary>
   ''' 根据杆件获取模板的厚度
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="elem"></param>
   ''' <param name="mcdWidth"></param>
   ''' <param name="mcdHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetMCDWH(doc As Document, elem As Element, ByRef mcdWidth As Double, ByRef mcdHeight As Double)
      ' The "1" variables hold the exact "高度"/"宽度" values and the "2" variables the rough
      ' "粗略高度"/"粗略宽度" values, all in millimetres.
      Dim mcdHeight1 As Double = 0
      Dim mcdWidth1 As Double = 0
      Dim mcdHeight2 As Double = 0
      Dim mcdWidth2 As Double = 0


      '导入的模板为械图族，类型参数叫做 高度 宽度 粗略高度 粗略宽度
      '建立的模板为建筑模板，实例有 高度 宽度
      Dim paraName As String = ""
      Dim elemType As FamilySymbol = Nothing

      '先从类型中找，再从实例中找
      If TypeOf elem Is FamilyInstance Then
         ' Type parameters are read first. If a name appears more than once, the last match
         ' overwrites earlier ones.
         elemType = doc.GetElement(elem.GetTypeId())
         For Each fpa As Parameter In elemType.Parameters
            paraName = fpa.Definition.Name
            Select Case paraName
               Case "高度"
                  mcdHeight1 = fpa.AsDouble * MILLIMETERS
               Case "宽度"
                  mcdWidth1 = fpa.AsDouble * MILLIMETERS
               Case "粗略高度"
                  mcdHeight2 = fpa.AsDouble * MILLIMETERS
               Case "粗略宽度"
                  mcdWidth2 = fpa.AsDouble * MILLIMETERS
            End Select
         Next
      End If
      '如果上面的地方没有找到，再单独到实例里面查找
      If mcdHeight1 = 0 AndAlso mcdWidth1 = 0 AndAlso mcdHeight2 = 0 AndAlso mcdWidth2 = 0 Then
         For Each fpa As Parameter In elem.Parameters
            paraName = fpa.Definition.Name
            Select Case paraName
               Case "高度"
                  mcdHeight1 = fpa.AsDouble * MILLIMETERS
               Case "宽度"
                  mcdWidth1 = fpa.AsDouble * MILLIMETERS
               Case "粗略高度"
                  mcdHeight2 = fpa.AsDouble * MILLIMETERS
               Case "粗略宽度"
                  mcdWidth2 = fpa.AsDouble * MILLIMETERS
            End Select
         Next
      End If

      ' A Double used as a condition is True when non-zero. Height therefore prefers 高度, then
      ' 粗略高度, then 宽度, then 粗略宽度, while width prefers 宽度 and then 粗略宽度.
      If mcdHeight1 Then
         mcdHeight = mcdHeight1
      ElseIf mcdHeight2 Then
         mcdHeight = mcdHeight2
      ElseIf mcdWidth1 Then
         mcdHeight = mcdWidth1
      Else
         mcdHeight = mcdWidth2
      End If
      If mcdWidth1 Then
         mcdWidth = mcdWidth1
      Else
         mcdWidth = mcdWidth2
      End If

      ' Unless both exact values are non-zero, the parameter results are replaced by the bounding
      ' box: height becomes the whole-millimetre Z extent and width the larger of the X and Y
      ' extents. For example, 宽度 600 with 高度 0 still falls through to the box, even if 粗略高度 was
      ' found.
      If mcdWidth1 = 0 OrElse mcdHeight1 = 0 Then
         '计算宽度和高度
         Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
         Dim pt1 As XYZ = bb.Max
         Dim pt2 As XYZ = bb.Min
         Dim upHei As Double = CInt(pt1.Z * MILLIMETERS)
         Dim downHei As Double = CInt(pt2.Z * MILLIMETERS)

         mcdHeight = Math.Abs(upHei - downHei)
         Dim width1 As Double = Math.Abs(pt1.X - pt2.X) * MILLIMETERS
         Dim width2 As Double = Math.Abs(pt1.Y - pt2.Y) * MILLIMETERS
         mcdWidth = Math.Max(width1, width2)
      End If
   End Sub

   ''' <summary>
   ''' 20230929添加
   ''' 获取埋件定位标高
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <remarks></remarks>
   Public Shared Function RefLevelHeight(doc As Document, elem As Element) As Integer
      ' The return type is Integer, so elevations read as Double are rounded when assigned.
      Dim refLevelHei As Integer = 0

      Dim levelId As ElementId = elem.LevelId
      ' An IntegerValue of -1 marks an invalid ElementId. An element placed directly on a level,
      ' other than a floor, returns that level's "立面" elevation, or 0 if the level has no such
      ' parameter.
      If levelId.IntegerValue <> -1 AndAlso Not TypeOf elem Is Floor Then
         Dim levelElem As Element = doc.GetElement(levelId)
         '立面
         For Each fPara As Parameter In levelElem.Parameters
            Dim paraName As String = fPara.Definition.Name
            Select Case paraName
               Case "立面"
                  refLevelHei = (fPara.AsDouble * MILLIMETERS)
                  Exit For
            End Select
         Next
         Return refLevelHei
      Else
         ' Otherwise, the storey list is built from every Level whose name does not contain "地坪"
         ' (InStr returns 0 when the text is absent) and that has a non-null "楼层编号" value.
         Dim fec As New FilteredElementCollector(doc)
         fec.OfClass(GetType(Level))
         Dim Id() As Integer = Nothing
         For Each elemLevel As Element In fec.ToElements
            Dim elemName As String = elemLevel.Name
            Dim findStr As String = "地坪"
            If InStr(elemName, findStr) = 0 Then   '不包含字符串地坪
               If RevitLib.RevitDBOClass.GetProperValue(elemLevel, doc, "楼层编号") IsNot Nothing Then
                  '楼层
                  For Each para As Parameter In elemLevel.Parameters
                     Dim paraName As String = para.Definition.Name
                     Select Case paraName
                        Case "立面"
                           If Id Is Nothing Then
                              ' The array grows by one slot per elevation found, so its length
                              ' equals the number of qualifying "立面" values.
                              ReDim Id(0)
                           Else
                              ReDim Preserve Id(Id.Length)
                           End If
                           Id(Id.Length - 1) = (para.AsDouble * MILLIMETERS)
                     End Select
                  Next
               End If
            End If
         Next

         '对立面按照标高大小进行排序
         If Id IsNot Nothing Then
            ' An exchange sort into ascending order. The check on k + 1 is always true inside the
            ' inner loop.
            Dim temp As Integer = 0
            For k = 0 To Id.Length - 1
               For j = k + 1 To Id.Length - 1
                  If k + 1 <= Id.Length - 1 Then
                     If Id(k) > Id(j) Then
                        temp = Id(k)
                        Id(k) = Id(j)
                        Id(j) = temp
                     End If
                  End If
               Next
            Next
         End If

         Dim elemLevelHeight As Double = 0
         Dim idLevel As ElementId = Nothing
         '参照标高
         For Each paramer As Parameter In elem.Parameters
            Dim paramName As String = paramer.Definition.Name
            Select Case paramName
               Case "参照标高"
                  idLevel = paramer.AsElementId
                  Exit For
            End Select
         Next
         If idLevel Is Nothing OrElse idLevel.IntegerValue = -1 Then
            '标高
            For Each paramer As Parameter In elem.Parameters
               Dim paramName As String = paramer.Definition.Name
               Select Case paramName
                  Case "标高"
                     idLevel = paramer.AsElementId
                     Exit For
               End Select
            Next
         End If

         ' Without a usable level the function returns 0, so callers that subtract it keep
         ' absolute heights.
         If idLevel Is Nothing OrElse idLevel.IntegerValue = -1 Then
            '这个就直接设置为0，不然会导致嵌入件的ID消失
            Return 0
         Else

            Dim levelElem As Element = doc.GetElement(idLevel)
            For Each fPara As Parameter In levelElem.Parameters
               Dim paraName As String = fPara.Definition.Name
               Select Case paraName
                  Case "立面"
                     elemLevelHeight = (fPara.AsDouble * MILLIMETERS)
                     Exit For
               End Select
            Next
            '与构件同一立面数值相近的F1立面 返回数值 其他所有楼层立面均返回F1-1
            Dim elemIndex As Integer = 0
            ' Matching uses exact equality between the rounded storey elevations and the level's
            ' elevation in millimetres. A match at the lowest storey returns that storey, a match
            ' higher up returns the storey just below it, and no match leaves the index at 0 and
            ' returns the lowest storey. With storeys 0, 3000 and 6000, level 6000 gives 3000,
            ' level 0 gives 0 and level 4500 gives 0. If no storeys qualified, 0 is returned.
            If Id IsNot Nothing Then
               For index = 0 To Id.Length - 1
                  If Id(index) = elemLevelHeight Then
                     If index <> 0 Then
                        elemIndex = index - 1
                        Exit For
                     End If
                     elemIndex = index
                     Exit For
                  End If
               Next
               refLevelHei = Id(elemIndex)
            End If

            Return refLevelHei
         End If


      End If
   End Function
#End Region

#Region "起防类型标注确定杆件的上下标高"
   ''' <summary>
   ''' 获取构件几何顶点Z值的最大最小值
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="app"></param>
   ''' <param name="elm"></param>
   ''' <param name="maxZ"></param>
   ''' <param name="minZ"></param>
   ''' <remarks></remarks>
   Private Shared Sub GetMaxMinZValue(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elm As Element, ByRef maxZ As Double, ByRef minZ As Double)
      ' Geometry options come from RevitGeometryLib, built with the Application when one is
      ' supplied.
      Dim opt As Options = Nothing

      '创建几何选项
      If app Is Nothing Then
         opt = RevitGeometryLib.GeometryGraphy.CreateSolidOptions()
      Else
         opt = RevitGeometryLib.GeometryGraphy.CreateSolidOptions(app)
      End If

      '获取构件的几何信息
      Dim geoElem As GeometryElement = elm.get_Geometry(opt)

      Dim listPt As New List(Of XYZ)
      ' The outputs are written only when at least one vertex is collected, and they stay in feet.
      ' Otherwise maxZ and minZ keep whatever the caller passed, which is why callers seed them
      ' with sentinel values.
      If geoElem IsNot Nothing AndAlso geoElem.Count > 0 Then
         For Each geoObj As GeometryObject In geoElem
            GetGeometryObjectVertex(geoObj, listPt)
         Next
      End If

      '获取最大最小值
      If listPt.Count > 0 Then
         maxZ = listPt.Item(0).Z
         minZ = listPt.Item(0).Z

         For Each pt As XYZ In listPt
            If minZ > pt.Z Then
               minZ = pt.Z
            End If

            If maxZ < pt.Z Then
               maxZ = pt.Z
            End If
         Next
      End If

   End Sub

   ''' <summary>
   ''' 获取实体顶点
   ''' </summary>
   ''' <param name="geometryObj"></param>
   ''' <param name="listVertex"></param>
   ''' <remarks></remarks>
   Private Shared Sub GetGeometryObjectVertex(geometryObj As GeometryObject, ByRef listVertex As List(Of XYZ))
      ' Sample points are appended to the caller's list. Shared edges add duplicates, which do not
      ' affect a min/max search.
      If geometryObj Is Nothing Then
         Return
      End If

      '实体几何
      If TypeOf geometryObj Is Solid Then
         Dim geoSolid As Solid = geometryObj
         '获取几何中面的信息
         If geoSolid.Faces.Size > 0 Then
            '遍历所有面
            Dim geoFace As Face = Nothing
            For Each geoFace In geoSolid.Faces
               Dim geoCurveloop As List(Of CurveLoop) = geoFace.GetEdgesAsCurveLoops()
               '遍历几何边
               Dim geoEdge As Curve = Nothing
               For Each edgeLoop As CurveLoop In geoCurveloop
                  For Each geoEdge In edgeLoop
                     ' Lines contribute their two endpoints, and arcs contribute their endpoints
                     ' plus the point at normalized parameter 0.5. Other edge curve types add
                     ' nothing, so the extent is measured only at these samples.
                     If TypeOf geoEdge Is Line Then
                        listVertex.Add(geoEdge.GetEndPoint(0))
                        listVertex.Add(geoEdge.GetEndPoint(1))
                     ElseIf TypeOf geoEdge Is Arc Then
                        listVertex.Add(geoEdge.GetEndPoint(0))
                        listVertex.Add(geoEdge.Evaluate(0.5, True))
                        listVertex.Add(geoEdge.GetEndPoint(1))
                     End If
                  Next
               Next
            Next
         End If
      ElseIf TypeOf geometryObj Is GeometryInstance Then
         ' GetInstanceGeometry returns the nested geometry transformed by the instance's
         ' placement, and the recursion handles instances nested to any depth. Geometry objects
         ' other than solids and instances are ignored.
         Dim geoInstance As GeometryInstance = geometryObj
         Dim geoELement As GeometryElement = geoInstance.GetInstanceGeometry()
         '递归遍历对象
         For Each geoobj As GeometryObject In geoELement
            GetGeometryObjectVertex(geoobj, listVertex)
         Next
      End If
   End Sub
#End Region

#Region "计算实体"
   ''' <summary>
   ''' 根据BOARD获取木吊架等的上下标高
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="app"></param>
   ''' <param name="elem"></param>
   ''' <param name="upHeight"></param>
   ''' <param name="downHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetBoardAbsoluteUDHeight(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element, ByRef upHeight As Double, ByRef downHeight As Double)
      ' Only structural framing family instances use the vertex method. Everything else uses the
      ' bounding box, rounded first to five decimals and then to whole millimetres by CInt.
      If TypeOf elem Is FamilyInstance AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
         GetQFAbsoluteUDHeight(doc, app, elem, downHeight, upHeight)
      Else
         Dim bBox As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
         Dim upHeight1 As Double = CInt(Math.Round(bBox.Max.Z * UpDownHeightClass.MILLIMETERS, 5, MidpointRounding.AwayFromZero))
         Dim downHeight1 As Double = CInt(Math.Round(bBox.Min.Z * UpDownHeightClass.MILLIMETERS, 5, MidpointRounding.AwayFromZero))

         upHeight = upHeight1
         downHeight = downHeight1
      End If

   End Sub

   ''' <summary>
   ''' 获取上下标高
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="app"></param>
   ''' <param name="elem"></param>
   ''' <param name="upHeight"></param>
   ''' <param name="downHeight"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetQFAbsoluteUDHeight(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element, ByRef downHeight As Double, ByRef upHeight As Double)
      ' Same as GetPoleAbsoluteUDHeight, but with the bottom output first in the parameter list,
      ' which is why GetJCLUDHeight and GetBoardAbsoluteUDHeight pass their arguments in that
      ' order.
      Dim upHei As Double = Integer.MinValue
      Dim downHei As Double = Integer.MaxValue
      '调用函数获取杆件绝对标高最大最小值
      '如果没有获取到，再通过传统的方法获取  2021.10.17
      '主要是杆件不是CircleExtrusion
      GetMaxMinZValue(doc, app, elem, upHei, downHei)

      If upHei = Integer.MinValue OrElse downHei = Integer.MaxValue Then
         '通过包围盒计算
         Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
         upHei = CInt(bb.Max.Z * MILLIMETERS)
         downHei = CInt(bb.Min.Z * MILLIMETERS)
      Else
         upHei = CInt(upHei * MILLIMETERS)
         downHei = CInt(downHei * MILLIMETERS)
      End If

      upHeight = upHei
      downHeight = downHei
      '主要是圆钢这种情况，大头地段为原始地段
      If upHeight < downHeight Then
         Dim temp As Double = 0
         temp = upHeight
         upHeight = downHeight
         downHeight = temp
      End If
   End Sub
#End Region

#Region "根据传统族（边框,标注）获取杆件的的高度信息"
   ''' <summary>
   ''' 根据ELEM获取Girder的高度信息
   ''' </summary>
   ''' <param name="doc"></param>
   ''' <param name="elem"></param>
   ''' <param name="gHeight"></param>
   ''' <param name="gWidth"></param>
   ''' <remarks></remarks>
   Public Shared Sub GetGriderHeight(doc As Document, elem As Element, ByRef gHeight As Double, Optional ByRef gWidth As Double = Nothing, Optional app As Application = Nothing)
      '直接获取构件的宽度和高度  暂时只适用于抱箍（抱箍矩形用的线，所有 用垂直于y的线的长度来计算相对准确）
      If elem.Location IsNot Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
         ' For family instances along a curve, GetGirderWidthHeight fills width and height from
         ' the element's type and returns a flag that decides below whether the section scan is
         ' needed.
         If TypeOf elem Is FamilyInstance Then
            '获取构件的中心线
            Dim curve As Curve = CType(elem.Location, LocationCurve).Curve
            Dim isRec As Boolean = Graphics2D.GetGirderWidthHeight(doc, app, doc.GetElement(elem.GetTypeId()), gWidth, gHeight, 0)
            '当从传统的数据读取失败的时候，只有一个方向上的高度是确定的
            '其余的杆件暂时都是横着放的  上下方向的为杆件的高度
            '上面的那种情况为垂直于Z轴的杆件,并且不帮筋矩形按照线画
            '【2023.10.22添加】
            '当垂直于Z轴之外的其余情况，按照传统图形扫描的方式获取杆件高度和宽度
            If Math.Abs(curve.GetEndPoint(0).Z - curve.GetEndPoint(1).Z) < 0.001 Then
               ' Reached only when the location curve is horizontal, with end Z values within
               ' 0.001 ft. Sloped or vertical members keep the values from GetGirderWidthHeight.
               Dim maxZ As Double = Integer.MinValue
               Dim minZ As Double = Integer.MaxValue

               '调用函数获取杆件绝对标高最大最小值
               GetMaxMinZValue(doc, app, CType(doc.GetElement(elem.GetTypeId()), FamilySymbol), maxZ, minZ)
               ' Vertical extent in millimetres of the family type's own geometry, measured on the
               ' type rather than on the placed instance.
               Dim compHei As Double = Math.Abs((maxZ - minZ) * MILLIMETERS)

               '判断构件的宽度
               Dim tempWidth As Double = 0
               ' If the vertical extent matches the reported width within 1 mm, width and height
               ' are swapped so gHeight holds the vertical size. Example: width 300, height 500
               ' and a vertical extent of 300.4 give gWidth 500 and gHeight 300.
               If Math.Abs(compHei - gWidth) < 1 Then
                  tempWidth = gWidth
                  gWidth = gHeight
                  gHeight = tempWidth
               ElseIf Not isRec Then '如果传统集合中没有找到
                  '通过扫描轮廓获取高度和宽度
                  Dim geoBlock As GraphicsBlock = Graphics2D.GetGirderSectionAreaGraphy(doc, CType(doc.GetElement(elem.GetTypeId()), FamilySymbol))
                  ' A circular section gets the vertical extent for both dimensions. Other
                  ' sections are read by GetSpecialShapeHeightWidth and then get the same swap
                  ' check.
                  If Graphics2D.JudgeCircular(geoBlock) Then
                     gWidth = compHei
                     gHeight = compHei
                  ElseIf geoBlock IsNot Nothing Then
                     '异形一一添加
                     Graphics2D.GetSpecialShapeHeightWidth(geoBlock, gHeight, gWidth)

                     If Math.Abs(compHei - gWidth) < 1 Then
                        tempWidth = gWidth
                        gWidth = gHeight
                        gHeight = tempWidth
                     End If
                  End If
               End If
            End If
         ElseIf TypeOf elem Is Wall Then
            ' Walls take their width from the wall type and their height from the vertex or
            ' bounding-box Z extent in whole millimetres.
            gWidth = CType(doc.GetElement(elem.GetTypeId()), WallType).Width * MILLIMETERS
            Dim upHei As Double = Integer.MinValue
            Dim downHei As Double = Integer.MaxValue
            '调用函数获取杆件绝对标高最大最小值
            '如果没有获取到，再通过传统的方法获取  2021.10.17
            '主要是杆件不是CircleExtrusion
            GetMaxMinZValue(doc, app, elem, upHei, downHei)

            If upHei = Integer.MinValue OrElse downHei = Integer.MaxValue Then
               '通过包围盒计算
               Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
               upHei = CInt(bb.Max.Z * MILLIMETERS)
               downHei = CInt(bb.Min.Z * MILLIMETERS)
            Else
               upHei = CInt(upHei * MILLIMETERS)
               downHei = CInt(downHei * MILLIMETERS)
            End If
            gHeight = Math.Abs(upHei - downHei)
         End If
      Else
         '手动绘制的构件，采用面积轮廓获取（这种信息获取之后，后面确定等高线的时候，以宽度所在面创建线）

         Dim geoGraphy As GraphicsBlock = Nothing
         ' Elements without a location curve need the Application to read their graphics. With no
         ' Application, no graphics or no straight lines, the method returns and leaves the
         ' outputs unchanged.
         If app Is Nothing Then
            Return
         End If
         Graphics2D.GetGraphy(doc, app, elem, geoGraphy)
         If geoGraphy Is Nothing Then
            Return
         End If

         Dim colLine As Collection = RevitCXConversionLib.TransformGraphy.TransAreaobjToLineObj(geoGraphy)

         If colLine Is Nothing OrElse colLine.Count = 0 Then
            Return
         End If

         Dim colLines As New Collection
         For Each lineLine As GraphicsBlock In colLine
            ' Arcs are dropped, and the width is taken as the shortest straight segment.
            ' Collection is 1-based, so Item(1) is its first entry.
            If TypeOf lineLine Is ArcBlock Then
            Else
               colLines.Add(lineLine)
            End If
         Next

         If colLines.Count = 0 Then
            Return
         End If

         Dim minLenth As Double = CType(colLines.Item(1), GraphicsBlock).CalcLen
         For Each lineObj As GraphicsBlock In colLines
            If minLenth > lineObj.CalcLen Then
               minLenth = lineObj.CalcLen
            End If
         Next
         gWidth = minLenth
         '计算高度

         Dim upHeight As Double = Integer.MinValue
         Dim downHeight As Double = Integer.MaxValue

         ' Height is the vertical extent from the vertices, or from the box if none were found, in
         ' whole millimetres.
         GetMaxMinZValue(doc, app, elem, upHeight, downHeight)
         If upHeight = Integer.MinValue OrElse downHeight = Integer.MaxValue Then
            '通过包围盒计算
            Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
            upHeight = CInt(bb.Max.Z * MILLIMETERS)
            downHeight = CInt(bb.Min.Z * MILLIMETERS)
         Else
            upHeight = CInt(upHeight * MILLIMETERS)
            downHeight = CInt(downHeight * MILLIMETERS)
         End If

         gHeight = Math.Abs(upHeight - downHeight)
      End If
   End Sub

#End Region

End Class
