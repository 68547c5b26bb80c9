' Reads door and window type data per level, merges per-level rebar records into runs of identical
' consecutive floors, and turns CAD graphics blocks into Revit drawing content: detail curves,
' spot types, tags, view ranges and hole symbols in plan views. Block coordinates are millimetres
' and are divided by 304.8 to get Revit feet. GetDrawStteing groups levels by a level property;
' GetMCDInfoData then walks the levels of the "门窗图" group and calls GetFloorMCDData per category,
' which uses GetRightFloor to map each level code to its drawing's code. ArchitectureView runs the
' GetTheOutWin, GetWindowList and JudgeB ray tests, then tags doors and windows through WinTagName
' and TagNamefir. DrawBanHole builds closed regions from wall and beam axes with
' AutoCreateFloorByElems1 and marks the regions that slabs do not cover.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports CadLib
Imports CxGeometryLib
Imports DataStructureLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RebarEngine
Imports RebarFunc
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports SqlDbOperating

''' <summary>
''' Shared helpers for the plan drawings. Methods that create, change or delete elements must run
''' inside an open Revit transaction. Several of them use FuncIxreVik.PubModule.doc instead of
''' their doc argument, so that document must be the one the view belongs to.
''' </summary>
Partial Public Class PlanDrawPublicClass
    ''' <summary>
    ''' 获取该图层的MCD信息
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFloorMCDData(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, level As Autodesk.Revit.DB.Level, typename As String, listPoleName_MCD As List(Of String), drawNameSettingDic As Dictionary(Of String, List(Of DrawNameClass))) As Dictionary(Of ElementId, MCDNameClass)
        ' Each element of the class named typename on this level becomes one MCDNameClass keyed by
        ' its element id, so the result holds at most one entry per element.
        Dim eleList As List(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, typename, level)
        Dim mcdNameDic As New Dictionary(Of ElementId, MCDNameClass)
        For Each obj In eleList
            ' The mark and sizes are read from the element's type, not the instance, so every
            ' instance of one type gets the same mark and size text.
            Dim familyType = doc.GetElement(obj.GetTypeId)
            Dim ClassNameStr As String = obj.Category.Name.ToString
            Dim typeNameStr As String = ""
            Dim rlStr As String = ""
            '尺寸
            Dim hStr As String = ""
            Dim lStr As String = ""
            ' Only the first parameter with a given name is used. AsValueString returns the
            ' display-formatted text, so the size strings follow the project's display units.
            Dim parList1 As IList(Of Parameter) = familyType.GetParameters("类型标记")
            If parList1.Count > 0 Then
                typeNameStr = parList1(0).AsValueString
            End If
            Dim parList3 As IList(Of Parameter) = familyType.GetParameters("高度")
            If parList3.Count > 0 Then
                hStr = parList3(0).AsValueString
            End If
            Dim parList4 As IList(Of Parameter) = familyType.GetParameters("宽度")
            If parList4.Count > 0 Then
                lStr = parList4(0).AsValueString
            End If
            ' When the type mark is empty, the element name up to its first ASCII "(" is used,
            ' e.g. "M1021(x)" gives "M1021". A name with no "(" is kept whole, so the full-width
            ' "（" split runs only when the ASCII split left an empty first piece, i.e. the name is
            ' empty or starts with "(".
            If typeNameStr = "" Then
                typeNameStr = Split(obj.Name.ToString, "(").First
                If typeNameStr = "" Then
                    typeNameStr = Split(obj.Name.ToString, "（").First
                End If
            End If
            ' Elements that still have no usable name are left out of the result entirely.
            If typeNameStr = "" Then
                Continue For
            End If
            ' Size text is width, "x", then height, e.g. 宽度 "1000" and 高度 "2100" give "1000x2100".
            ' It stays empty when either value is missing.
            If lStr <> "" AndAlso hStr <> "" Then
                rlStr = lStr & "x" & hStr
            End If
            Dim levelCode As String = ""
            Dim fiedClassName As String = ""
            If familyType.GetParameters("族名称").Count > 0 Then
                fiedClassName = familyType.GetParameters("族名称")(0).AsString
            End If
            ' levelCode starts as the level's "楼层编号" value and may be replaced below by the code
            ' of the drawing that covers this level.
            levelCode = RevitDBOClass.GetPropertyValue(level, "楼层编号", doc)
            '找配置文件的图纸名称
            For Each keyDx In drawNameSettingDic
                If keyDx.Key <> "门窗图" Then
                    Continue For
                End If
                Dim listdrawName = keyDx.Value
                For Each drawNameClass In listdrawName
                    '找对
                    If GetRightFloor(drawNameClass.FloorStr, levelCode) Then
                        levelCode = Split(drawNameClass.DrawName, "层").First
                        Exit For
                    End If
                Next
            Next
            Dim mcdNameclass As New MCDNameClass(ClassNameStr, typeNameStr, fiedClassName, rlStr, levelCode)
            ' If an id is repeated, the first entry is kept and later ones are ignored.
            If mcdNameDic.ContainsKey(obj.Id) = False Then
                mcdNameDic.Add(obj.Id, mcdNameclass)
            End If
        Next
        Return mcdNameDic
    End Function

    ''' <summary>
    ''' Exact match of l against each comma-separated item of floorStr. ("1,2,3","2") is True, but
    ''' ("1, 2","2") is False because of the space. An empty floorStr yields one empty item, so it
    ''' matches only an empty l.
    ''' </summary>
    Public Shared Function GetRightFloor(floorStr As String, l As String) As Boolean
        Dim fArr As String() = Split(floorStr, ",")
        For Each f In fArr
            If f = l Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Joins value then key for each entry with "+". When isJJ is False each value is halved first,
    ''' e.g. {"X":4,"Y":2} gives "4X+2Y", or "2X+1Y" when halved. The division is floating point, so
    ''' an odd count of 3 prints as "1.5". The order follows the dictionary's enumeration order, and
    ''' an empty dictionary gives "".
    ''' </summary>
    Public Shared Function GetCjValue(dic As Dictionary(Of String, Integer), isJJ As Boolean) As String
        Dim reStr As String = ""
        For Each kvp As KeyValuePair(Of String, Integer) In dic
            If isJJ Then
                reStr &= kvp.Value & kvp.Key & "+"
            Else
                reStr &= kvp.Value / 2 & kvp.Key & "+"
            End If
        Next
        ' Removes the separator left after the last entry.
        reStr = reStr.TrimEnd("+")
        Return reStr
    End Function

    ''' <summary>
    ''' Groups levels by the value of their property named key, creating one DrawNameClass per
    ''' distinct non-empty value. Each group holds the comma-joined level numbers and the level ids.
    ''' For example, levels 1, 2 and 3 with values "A", "A" and "B" give A with "1,2" and B with
    ''' "3". Groups are appended to any list already stored under key.
    ''' </summary>
    Public Shared Sub GetDrawStteing(doc As Document, key As String, ByRef drawNameStteingDic As Dictionary(Of String, List(Of DrawNameClass)))
        If drawNameStteingDic.ContainsKey(key) = False Then
            drawNameStteingDic.Add(key, New List(Of DrawNameClass))
        End If
        ' Levels are processed in the order GetRevitFloor returns them. That order sets the order
        ' of numbers in FloorStr, and GetRightFloor depends on those numbers.
        Dim floorList = RevitDBOClass.GetRevitFloor(doc)
        For i As Integer = 0 To floorList.Count - 1
            Dim floor = doc.GetElement(floorList(i).mElementId)
            '获取成图名称
            Dim drawNameStr As String = RevitDBOClass.GetPropertyValue(floor, key, doc)
            If drawNameStr <> "" Then
                '如果成图名称不为空，分类为0、1、2、3等，新建一个集合
                Dim llist = drawNameStteingDic(key)
                ' A new group is added only when no existing group matched, so DrawName values
                ' stay unique within the list.
                If llist.Count > 0 Then
                    Dim isA As Boolean = False
                    '对比名称，如果有相同，那么将名称添加到相同键的属性的数组
                    For Each dd In llist
                        If dd.DrawName = drawNameStr Then
                            dd.FloorStr &= "," & floorList(i).Number
                            dd.ListId.Add(floorList(i).mElementId)
                            isA = True
                        End If
                    Next
                    If isA Then
                        Continue For
                    End If
                End If

                ' A new group starts with this level as its only floor and its only id.
                Dim drawNameClass = New DrawNameClass()
                '如果没有相同的，那么新增一类进去
                drawNameClass.ListId.Add(floorList(i).mElementId)
                drawNameClass.DrawName = drawNameStr
                drawNameClass.FloorStr = floorList(i).Number
                drawNameStteingDic(key).Add(drawNameClass)
            End If
        Next
    End Sub

    Public Shared Sub GetMCDInfoData(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByRef MCDFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, MCDNameClass)), drawNameSettingDic As Dictionary(Of String, List(Of DrawNameClass)), listPoleName_MCD As List(Of String))
        ' Each of these category names is passed as typename to GetFloorMCDData, and the results
        ' for one level are merged into one dictionary.
        Dim MCDClassName As New List(Of String) From {"门", "窗", "飘窗", "转角飘窗", "门联窗"}
        Dim listFloorId As New List(Of ElementId)
        '根据配置文件，获取所有的图层id
        For Each keyDx In drawNameSettingDic.Keys
            If keyDx <> "门窗图" Then
                Continue For
            End If
            Dim drawNameStettings = drawNameSettingDic(keyDx)
            For Each dns In drawNameStettings
                ' Distinct removes repeats only within one group. A level id must not appear in
                ' two groups, or already be a key in MCDFloorInfoDic, because Dictionary.Add
                ' throws on a repeated key.
                Dim floorList = dns.ListId.Distinct.ToList
                listFloorId.AddRange(floorList)
            Next
        Next
        For i As Integer = 0 To listFloorId.Count - 1
            Dim rebarClassIdDic As New Dictionary(Of ElementId, MCDNameClass)
            Dim level = doc.GetElement(listFloorId(i))
            For Each className In MCDClassName
                Dim levelMCD As Dictionary(Of ElementId, MCDNameClass) = GetFloorMCDData(doc, app, level, className, listPoleName_MCD, drawNameSettingDic)
                If levelMCD.Count = 0 Then
                    Continue For
                End If
                '获取
                For Each kvp As KeyValuePair(Of ElementId, MCDNameClass) In levelMCD
                    ' Add throws if the same element id comes back under two of the category
                    ' names, so the category lists must not share elements.
                    rebarClassIdDic.Add(kvp.Key, kvp.Value)
                Next
            Next
            ' Every listed level gets an entry, even when it has no doors or windows; that entry
            ' is an empty dictionary.
            MCDFloorInfoDic.Add(level.Id, rebarClassIdDic)
        Next
    End Sub

    ''' <summary>
    ''' Walks listFloor in order and copies each host's PoleInfoClass. When the previously processed
    ''' level has the same host with equal values, the floor list is carried over and extended, and
    ''' the host is removed from that earlier level's dictionary. Runs of identical consecutive
    ''' floors therefore end up only on their last floor. For example, host H equal on F1 and F2 but
    ''' changed on F3: F1 loses H, F2's H lists [F1,F2], and F3's H lists [F3].
    ''' </summary>
    Public Shared Function GetFloorInfoData(doc As Document, listFloor As List(Of ElementId), rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass))) As List(Of Dictionary(Of ElementId, PoleInfoClass))
        Dim resultFloorDic As New List(Of Dictionary(Of ElementId, PoleInfoClass))
        For i As Integer = 0 To listFloor.Count - 1
            ' Levels with no data are skipped. They do not break a run, because the comparison is
            ' always against the last level that had data.
            If rebarFloorInfoDic.ContainsKey(listFloor(i)) = False Then
                Continue For
            End If
            Dim dic As Dictionary(Of ElementId, PoleInfoClass) = rebarFloorInfoDic(listFloor(i))
            Dim compareDic As New Dictionary(Of ElementId, PoleInfoClass)
            ' compareDic is the same dictionary object already stored in resultFloorDic, so the
            ' Remove below changes that earlier result entry.
            If resultFloorDic.Count > 0 Then
                compareDic = resultFloorDic.LastOrDefault
            End If
            '存储当前图层钢筋的dic
            Dim currentDic As New Dictionary(Of ElementId, PoleInfoClass)
            For Each kvp As KeyValuePair(Of ElementId, PoleInfoClass) In dic
                ' A fresh object is built so that the records inside rebarFloorInfoDic are not
                ' changed by the floor-list merging.
                Dim pooleInfoClass As New PoleInfoClass
                pooleInfoClass.allValue = kvp.Value.allValue
                pooleInfoClass.jjValue = kvp.Value.jjValue
                pooleInfoClass.bbValue = kvp.Value.bbValue
                pooleInfoClass.hbValue = kvp.Value.hbValue
                pooleInfoClass.Gj = kvp.Value.Gj
                pooleInfoClass.SpValue = kvp.Value.SpValue
                pooleInfoClass.CzValue = kvp.Value.CzValue
                pooleInfoClass.Sbtcj = kvp.Value.Sbtcj
                pooleInfoClass.Xbtcj = kvp.Value.Xbtcj
                pooleInfoClass.Yj = kvp.Value.Yj
                pooleInfoClass.Ljj = kvp.Value.Ljj
                pooleInfoClass.hostIdEle = kvp.Key
                pooleInfoClass.HxqGjValue = kvp.Value.HxqGjValue
                pooleInfoClass.gjTypeValue = kvp.Value.gjTypeValue
                If compareDic.ContainsKey(kvp.Key) = False Then
                    pooleInfoClass.FloorList.Add(listFloor(i))
                Else
                    Dim compareKvp As PoleInfoClass = compareDic(kvp.Key)
                    ' HxqGjValue and gjTypeValue are copied but not compared, so floors that
                    ' differ only in those two fields still merge.
                    If pooleInfoClass.allValue = compareKvp.allValue AndAlso
                        pooleInfoClass.jjValue = compareKvp.jjValue AndAlso
                        pooleInfoClass.bbValue = compareKvp.bbValue AndAlso
                        pooleInfoClass.hbValue = compareKvp.hbValue AndAlso
                        pooleInfoClass.Gj = compareKvp.Gj AndAlso
                        pooleInfoClass.SpValue = compareKvp.SpValue AndAlso
                        pooleInfoClass.CzValue = compareKvp.CzValue AndAlso
                        pooleInfoClass.Sbtcj = compareKvp.Sbtcj AndAlso
                        pooleInfoClass.Xbtcj = compareKvp.Xbtcj AndAlso
                        pooleInfoClass.Ljj = compareKvp.Ljj AndAlso
                       pooleInfoClass.Yj = compareKvp.Yj Then
                        compareDic.Remove(kvp.Key)
                        ' The earlier floor's list object is reused and appended to, so a
                        ' three-floor run ends as [F1,F2,F3] on the last floor.
                        pooleInfoClass.FloorList = compareKvp.FloorList
                        pooleInfoClass.FloorList.Add(listFloor(i))
                    Else
                        ' A host whose values changed starts a new run with only this floor, and
                        ' the previous level keeps its own entry.
                        pooleInfoClass.FloorList.Add(listFloor(i))
                    End If
                End If
                currentDic.Add(kvp.Key, pooleInfoClass)
            Next
            resultFloorDic.Add(currentDic)
        Next
        Return resultFloorDic
    End Function

    ''' <summary>
    ''' 获取mcd的fbdif
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listFloor"></param>
    ''' <param name="rebarFloorInfoDic"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFloorInfoDataUsedByMCD(doc As Document, listFloor As List(Of ElementId), rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass))) As List(Of Dictionary(Of ElementId, PoleInfoClass))
        ' Performs the same merge of identical consecutive floors as GetFloorInfoData, with the
        ' same compared fields and the same removal from the previous level's dictionary. A change
        ' to the merge rule in one method leaves the two out of step unless both are edited.
        Dim resultFloorDic As New List(Of Dictionary(Of ElementId, PoleInfoClass))
        For i As Integer = 0 To listFloor.Count - 1
            If rebarFloorInfoDic.ContainsKey(listFloor(i)) = False Then
                Continue For
            End If
            Dim dic As Dictionary(Of ElementId, PoleInfoClass) = rebarFloorInfoDic(listFloor(i))
            Dim compareDic As New Dictionary(Of ElementId, PoleInfoClass)
            If resultFloorDic.Count > 0 Then
                compareDic = resultFloorDic.LastOrDefault
            End If
            '存储当前图层钢筋的dic
            Dim currentDic As New Dictionary(Of ElementId, PoleInfoClass)
            For Each kvp As KeyValuePair(Of ElementId, PoleInfoClass) In dic
                Dim pooleInfoClass As New PoleInfoClass
                pooleInfoClass.allValue = kvp.Value.allValue
                pooleInfoClass.jjValue = kvp.Value.jjValue
                pooleInfoClass.bbValue = kvp.Value.bbValue
                pooleInfoClass.hbValue = kvp.Value.hbValue
                pooleInfoClass.Gj = kvp.Value.Gj
                pooleInfoClass.SpValue = kvp.Value.SpValue
                pooleInfoClass.CzValue = kvp.Value.CzValue
                pooleInfoClass.Sbtcj = kvp.Value.Sbtcj
                pooleInfoClass.Xbtcj = kvp.Value.Xbtcj
                pooleInfoClass.Yj = kvp.Value.Yj
                pooleInfoClass.Ljj = kvp.Value.Ljj
                pooleInfoClass.hostIdEle = kvp.Key
                pooleInfoClass.HxqGjValue = kvp.Value.HxqGjValue
                pooleInfoClass.gjTypeValue = kvp.Value.gjTypeValue
                If compareDic.ContainsKey(kvp.Key) = False Then
                    pooleInfoClass.FloorList.Add(listFloor(i))
                Else
                    Dim compareKvp As PoleInfoClass = compareDic(kvp.Key)
                    If pooleInfoClass.allValue = compareKvp.allValue AndAlso
                        pooleInfoClass.jjValue = compareKvp.jjValue AndAlso
                        pooleInfoClass.bbValue = compareKvp.bbValue AndAlso
                        pooleInfoClass.hbValue = compareKvp.hbValue AndAlso
                        pooleInfoClass.Gj = compareKvp.Gj AndAlso
                        pooleInfoClass.SpValue = compareKvp.SpValue AndAlso
                        pooleInfoClass.CzValue = compareKvp.CzValue AndAlso
                        pooleInfoClass.Sbtcj = compareKvp.Sbtcj AndAlso
                        pooleInfoClass.Xbtcj = compareKvp.Xbtcj AndAlso
                        pooleInfoClass.Ljj = compareKvp.Ljj AndAlso
                        pooleInfoClass.Yj = compareKvp.Yj Then
                        compareDic.Remove(kvp.Key)
                        pooleInfoClass.FloorList = compareKvp.FloorList
                        pooleInfoClass.FloorList.Add(listFloor(i))
                    Else
                        pooleInfoClass.FloorList.Add(listFloor(i))
                    End If
                End If
                currentDic.Add(kvp.Key, pooleInfoClass)
            Next
            resultFloorDic.Add(currentDic)
        Next
        Return resultFloorDic
    End Function

    ''' <summary>
    ''' Draws each polyline and arc block as a detail curve in the active view at drawPointXyz,
    ''' using override settings o. When isCheck is set, it also draws a quarter-scale copy at ptXyz1
    ''' with default graphics. The copy gets a small fixed shift in feet that depends on haveLj and
    ''' on ishorizontal, as set by JudgeDirection. Non-polyline, non-arc blocks are ignored.
    ''' </summary>
    Public Shared Sub DrawLineAndArc(hoopListObj() As GraphicsBlock, drawPointXyz As XYZ, isCheck As Boolean, haveLj As Boolean, ishorizontal As Integer, ptXyz1 As XYZ, doc As Document, o As OverrideGraphicSettings, offset As Double)
        For Each obj As GraphicsBlock In hoopListObj
            If TypeOf obj Is PolyLineBlock Then
                Dim startPoint As PointDouble = New PointDouble
                Dim endPoint As PointDouble = New PointDouble
                obj.GetBegEndPoint(startPoint, endPoint)
                ' Coordinates are rounded to 0.001 mm away from zero, then converted. For example,
                ' X 1234.5678 mm becomes 1234.568 / 304.8 ≈ 4.0504 ft. For lines, offset is added
                ' in millimetres before conversion.
                Dim pt1 As XYZ = New XYZ(Math.Round(startPoint.X + offset, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(startPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0)
                Dim pt2 As XYZ = New XYZ(Math.Round(endPoint.X + offset, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(endPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0)
                ' Segments shorter than 0.01 ft (about 3 mm) in both X and Y are skipped. Revit
                ' refuses curves below its short-curve tolerance.
                If Math.Abs(pt1.X - pt2.X) < 0.01 AndAlso Math.Abs(pt1.Y - pt2.Y) < 0.01 Then
                    Continue For
                End If
                Dim xLine As Line = Nothing
                xLine = Line.CreateBound(pt1 + drawPointXyz, pt2 + drawPointXyz)
                If xLine Is Nothing Then
                    Continue For
                End If
                ' Only the full-size curve receives the overrides; the quarter-scale copy keeps
                ' the view's default graphics.
                doc.ActiveView.SetElementOverrides(doc.Create.NewDetailCurve(doc.ActiveView, xLine).Id, o)
                If Not isCheck Then
                    Continue For
                End If
                ' The copy divides the point by 4 about the block origin, then moves it to ptXyz1
                ' plus (0.5,0.48) ft when haveLj and ishorizontal is 1, (0.48,0.5) when haveLj and
                ' it is 2, and (0.5,0.5) otherwise.
                If haveLj And ishorizontal = 1 Then
                    xLine = Line.CreateBound(pt1 / 4 + ptXyz1 + New XYZ(0.5, 0.48, 0), pt2 / 4 + ptXyz1 + New XYZ(0.5, 0.48, 0))
                ElseIf haveLj And ishorizontal = 2 Then
                    xLine = Line.CreateBound(pt1 / 4 + ptXyz1 + New XYZ(0.48, 0.5, 0), pt2 / 4 + ptXyz1 + New XYZ(0.48, 0.5, 0))
                Else
                    xLine = Line.CreateBound(pt1 / 4 + ptXyz1 + New XYZ(0.5, 0.5, 0), pt2 / 4 + ptXyz1 + New XYZ(0.5, 0.5, 0))
                End If
                doc.Create.NewDetailCurve(doc.ActiveView, xLine)
            ElseIf TypeOf obj Is ArcBlock Then
                ' The arc's centre and radius come from the block's bounding rectangle, not from
                ' its end points.
                Dim ptCenter As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Dim radius As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                ' Each angle becomes 360 minus itself, and the old end angle becomes Revit's
                ' start. StartAng 0 and EndAng 90 thus become 270° to 360°, which reflects the arc
                ' across the X axis. For arcs, offset is added to the centre after conversion, so
                ' it is in feet.
                Dim endAngle As Double = 360 - CType(obj, ArcBlock).EndAng
                Dim startAngle As Double = 360 - CType(obj, ArcBlock).StartAng
                Dim xyz As XYZ = New XYZ(ptCenter.X / 304.8 + offset, ptCenter.Y / 304.8, 0)
                Dim mArcBlock As Arc = Arc.Create(xyz + drawPointXyz, radius / 304.8, endAngle / 180.0 * Math.PI, startAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                doc.ActiveView.SetElementOverrides(doc.Create.NewDetailCurve(doc.ActiveView, mArcBlock).Id, o)
                If Not isCheck Then
                    Continue For
                End If
                ' In the small copy, an arc narrower than 10° is widened to span 20° from its
                ' start so it stays visible, e.g. 270°–275° becomes 270°–290°.
                If startAngle - endAngle < 10 Then
                    startAngle = endAngle + 20
                End If
                If haveLj And ishorizontal = 1 Then
                    mArcBlock = Arc.Create(xyz / 4 + ptXyz1 + New XYZ(0.5, 0.48, 0), radius / 304.8 / 4, endAngle / 180.0 * Math.PI, startAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                ElseIf haveLj And ishorizontal = 2 Then
                    mArcBlock = Arc.Create(xyz / 4 + ptXyz1 + New XYZ(0.48, 0.5, 0), radius / 304.8 / 4, endAngle / 180.0 * Math.PI, startAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                Else
                    mArcBlock = Arc.Create(xyz / 4 + ptXyz1 + New XYZ(0.5, 0.5, 0), radius / 304.8 / 4, endAngle / 180.0 * Math.PI, startAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                End If
                doc.Create.NewDetailCurve(doc.ActiveView, mArcBlock)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets ishorizontal to 1 when a block's ends share X within 0.01 ft, and to 2 when they share
    ''' Y. Each block overwrites the value, so the last axis-aligned block decides. If no block is
    ''' aligned, the value passed in is left unchanged.
    ''' </summary>
    Public Shared Sub JudgeDirection(hoopListObj() As GraphicsBlock, ByRef ishorizontal As Integer)
        For Each obj As GraphicsBlock In hoopListObj
            Dim startPoint As PointDouble = New PointDouble
            Dim endPoint As PointDouble = New PointDouble
            obj.GetBegEndPoint(startPoint, endPoint)
            Dim pt1 As XYZ = New XYZ(Math.Round(startPoint.X, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(startPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0)
            Dim pt2 As XYZ = New XYZ(Math.Round(endPoint.X, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(endPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0)
            If Math.Abs(pt1.X - pt2.X) < 0.01 Then
                ishorizontal = 1
            ElseIf Math.Abs(pt1.Y - pt2.Y) < 0.01 Then
                ishorizontal = 2
            End If
        Next
    End Sub

    '基础标记(缺少注释符号)
    '基础平面标高标记
    ''' <summary>
    ''' Returns the spot type named "无符号_3mm_RomanD_0.7_水平线可见". When it is missing, it is created
    ''' from the first type of the "高程点" family and configured. Creating it changes the document, so
    ''' a transaction must be open. Returns Nothing when neither type exists.
    ''' </summary>
    Public Shared Function GetSpotElevationType(doc As Document, Optional IsViewPlan As Boolean = True) As SpotDimensionType
        Dim dimensionType As SpotDimensionType = Nothing
        Dim spotFamilySymbolExist As FamilySymbol = Nothing
        ' Both collectors scan the whole document, not only one view.
        Dim spotElementTypes As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(SpotDimensionType)).ToElements.ToList()
        Dim familyList As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(FamilySymbol)).ToElements.ToList()
        ' If several symbols share this name, the last one found is kept.
        For Each fSymbol As FamilySymbol In familyList
            If fSymbol.Name = "高程点+水平线可见" Then
                spotFamilySymbolExist = fSymbol
            End If
        Next
        If spotFamilySymbolExist Is Nothing Then
            Dim spotFamilyName As String = "CX_高程点"
            Dim family As Family = CreateDetailElement.GetFamily(doc, spotFamilyName)
            Dim familySymbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(family)
            ' Plan views take the family's first symbol and other views its second, so a non-plan
            ' call needs the family to hold at least two symbols.
            If IsViewPlan Then
                spotFamilySymbolExist = familySymbols(0)
            Else
                spotFamilySymbolExist = familySymbols(1)
            End If
        End If
        For Each spotElementType As SpotDimensionType In spotElementTypes
            ' Name match is exact; if duplicates exist, the last matching type wins.
            If "无符号_3mm_RomanD_0.7_水平线可见" = spotElementType.Name Then
                dimensionType = spotElementType
            End If
        Next
        If dimensionType Is Nothing Then
            ' Only the first type of the "高程点" family is duplicated, and Exit For stops after that
            ' one copy. The width factor is set under whichever of the two parameter names the
            ' type carries.
            For i = 0 To spotElementTypes.Count - 1
                If CType(spotElementTypes(i), SpotDimensionType).FamilyName = "高程点" Then
                    dimensionType = CType(spotElementTypes(i), SpotDimensionType).Duplicate("无符号_3mm_RomanD_0.7_水平线可见")
                    If dimensionType.LookupParameter("宽度系数") IsNot Nothing Then
                        dimensionType.GetParameters("宽度系数")(0).SetValueString("0.7")
                    ElseIf dimensionType.LookupParameter("宽度因子") IsNot Nothing Then
                        dimensionType.GetParameters("宽度因子")(0).SetValueString("0.7")
                    End If
                    If dimensionType.GetParameters("文字大小").Count > 0 Then
                        ' SetValueString parses the text the way the user interface would. The
                        ' values must therefore be in a form the document's units accept.
                        dimensionType.GetParameters("文字大小")(0).SetValueString("3.0000 mm")
                    End If
                    If dimensionType.GetParameters("文字字体").Count > 0 Then
                        dimensionType.GetParameters("文字字体")(0).Set("RomanD")
                    End If
                    If dimensionType.GetParameters("文字背景").Count > 0 Then
                        ' "文字背景" and "文字位置" are integer parameters, set here to 1.
                        dimensionType.GetParameters("文字背景")(0).Set(1)
                    End If
                    If dimensionType.GetParameters("文字位置").Count > 0 Then
                        dimensionType.GetParameters("文字位置")(0).Set(1)
                    End If
                    If dimensionType.GetParameters("文字与符号的偏移量").Count > 0 Then
                        dimensionType.GetParameters("文字与符号的偏移量")(0).SetValueString("5.0000 mm")
                    End If
                    If dimensionType.GetParameters("文字距引线的偏移量").Count > 0 Then
                        dimensionType.GetParameters("文字距引线的偏移量")(0).SetValueString("0.0000 mm")
                    End If
                    ' ElementId(-1) is the invalid id, so the type shows no symbol. This parameter
                    ' must exist, because indexing (0) on an empty list throws.
                    dimensionType.GetParameters("符号")(0).Set(New ElementId(-1))
                    Exit For
                End If
            Next
        End If
        Return dimensionType
    End Function


    ''' <summary>
    ''' Prepares a plan view for architectural output: medium detail, stair display settings, and
    ''' outer-wall dimensions through GridClass.TagOutWall for the four wall classes. It then runs
    ''' the outer-window ray test and tags windows, openings and doors. Ids of created tags are
    ''' appended to wDHtagList.
    ''' </summary>
    Friend Shared Sub ArchitectureView(doc As Document, m_app As Autodesk.Revit.ApplicationServices.Application, drawingViewPlan As ViewPlan, ByRef wDHtagList As List(Of ElementId),
                                       sideGridList As Dictionary(Of String, List(Of Grid)),
                                       dimensionTypeGrid As DimensionType,
                                       listGridout As Dictionary(Of String, Dimension))

        Dim listGrids = New FilteredElementCollector(doc, drawingViewPlan.Id).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid)).Select(Function(e) e.Id)
        drawingViewPlan.DetailLevel = ViewDetailLevel.Medium
        MethodPublicClass.ViewStairsSetting(drawingViewPlan)
        Dim doorFamily = CreateDetailElement.GetFamily(doc, "CX_窗标记")
        Dim doorFamily_2 = CreateDetailElement.GetFamily(doc, "CX_门标记")
        Dim newDicWall As New List(Of Element)
        ' Walls of the four concrete and masonry classes are gathered within the level's box. They
        ' feed both the dimensioning and the ray tests in GetTheOutWin.
        newDicWall.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砼内墙", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList())
        newDicWall.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砼外墙", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList())
        newDicWall.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砌体外墙", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList())
        newDicWall.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砌体内墙", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList())
        GridClass.TagOutWall(listGridout, sideGridList, newDicWall, drawingViewPlan)

        Dim listWin As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "窗", drawingViewPlan.GenLevel)
        Dim listOutWin = listWin.Select(Function(e) doc.GetElement(e)).ToList()
        Dim listodr = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "门", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList()
        Dim newldr = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "洞", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList()
        ' Openings "洞" join the window list, so they go through the same outer test and get
        ' window-style tags.
        listOutWin.AddRange(newldr)
        ' GetTheOutWin returns Object, and the value is a List(Of ElementId), which this cast
        ' requires.
        Dim listOutId As List(Of ElementId) = CType(GetTheOutWin(doc, m_app, newDicWall, listOutWin, drawingViewPlan), List(Of ElementId))
        Dim listIndoorWindow = listWin.ToList.Except(listOutId).ToList
        ' Tags are placed on every element in listOutWin and listodr, regardless of the outer
        ' test.
        WinTagName(listOutWin, listodr, drawingViewPlan, wDHtagList)
    End Sub

    ''' <summary>
    ''' Tags windows and openings first with v False, then doors with v True. The v flag selects the
    ''' tag offset rule in TagNamefir.
    ''' </summary>
    Private Shared Sub WinTagName(windowList As List(Of Element), doorlist As List(Of Element), drawingViewPlan As ViewPlan, wDHtagList As List(Of ElementId))
        TagNamefir(windowList, drawingViewPlan, wDHtagList, False)
        TagNamefir(doorlist, drawingViewPlan, wDHtagList, True)
    End Sub

    ''' <summary>
    ''' Creates one tag per hosted instance in FuncIxreVik.PubModule.doc at the instance's location.
    ''' The tag is turned vertical when the host runs mostly along Y, its leader is dropped, and its
    ''' head is shifted 400 mm. Window tags always move toward +Y or +X. Door tags move by
    ''' FacingFlipped: −Y or −X when not flipped, +Y or +X when flipped. A tag whose text is empty
    ''' is deleted, but its id was already added to wDHtagList.
    ''' </summary>
    Public Shared Sub TagNamefir(windowList As List(Of Element), drawingViewPlan As ViewPlan, wDHtagList As List(Of ElementId), v As Boolean)
        For Each e In windowList
            Dim win = e
            Dim host As Element = Nothing
            ' Elements that are not FamilyInstance throw on this cast and are skipped. Instances
            ' without a host are skipped just below.
            Try
                host = CType(win, FamilyInstance).Host
            Catch ex As Exception
                Continue For
            End Try
            If host Is Nothing Then
                Continue For
            End If
            Dim hostVector As XYZ
            Dim winLocation As XYZ
            ' The host must have a LocationCurve. These casts sit outside the Try, so any other
            ' location type throws here.
            If TypeOf CType(host.Location, LocationCurve).Curve Is Arc Then
                hostVector = CType(CType(host.Location, LocationCurve).Curve, Arc).Center
                winLocation = CType(win.Location, LocationPoint).Point
            Else
                hostVector = CType(CType(host.Location, LocationCurve).Curve, Line).Direction
                ' Instances without a location point use the centre of their bounding box in this
                ' view.
                If win.Location Is Nothing Then
                    winLocation = (win.BoundingBox(drawingViewPlan).Max + win.BoundingBox(drawingViewPlan).Min) / 2
                Else
                    winLocation = CType(win.Location, LocationPoint).Point
                End If
            End If
            Dim isHorizontal = True
            ' Direction is a unit vector, so |Y| > 0.5 means the host lies more than 30° off the X
            ' axis; for example (0.6,0.8) makes the tag vertical.
            If Math.Abs(hostVector.Y) > 0.5 Then
                isHorizontal = False
            End If
            Dim myTag = RevitVersionClass.IndependentTagCreate(FuncIxreVik.PubModule.doc, drawingViewPlan, win, winLocation)
            wDHtagList.Add(myTag.Id)
            If Not isHorizontal Then
                myTag.TagOrientation = TagOrientation.Vertical
            End If
            ' Every parameter named "引线" on the instance is set to 0.
            For Each par As Parameter In win.Parameters
                If par.Definition.Name = "引线" Then
                    par.Set(0)
                End If
            Next par
            Dim isFacingFlipped As Boolean = CType(win, FamilyInstance).FacingFlipped
            myTag.HasLeader = False
            ' 20 × 20 = 400 mm, which is 400 / 304.8 ≈ 1.312 ft once converted below.
            Dim taglenght As Double = 20.0 * 20
            If v Then
                If isHorizontal Then
                    myTag.TagHeadPosition = winLocation
                    If v AndAlso Not isFacingFlipped Then ' 如果取得的门窗标记要朝下，那么将标记上方的门框向上取负值 v=true为门
                        myTag.TagHeadPosition = New XYZ(winLocation.X, winLocation.Y - taglenght / 304.8, winLocation.Z)
                    ElseIf v AndAlso isFacingFlipped Then ' 如果取得的门窗标记要朝上，那么将标记上边的门框向下取+1
                        myTag.TagHeadPosition = New XYZ(winLocation.X, winLocation.Y + taglenght / 304.8, winLocation.Z)
                    End If
                Else
                    myTag.TagHeadPosition = winLocation
                    If v AndAlso Not isFacingFlipped Then
                        myTag.TagHeadPosition = New XYZ(winLocation.X - taglenght / 304.8, winLocation.Y, winLocation.Z)
                    ElseIf v AndAlso isFacingFlipped Then
                        myTag.TagHeadPosition = New XYZ(winLocation.X + taglenght / 304.8, winLocation.Y, winLocation.Z)
                    End If
                End If
            ElseIf Not v Then
                If isHorizontal Then
                    myTag.TagHeadPosition = New XYZ(winLocation.X, winLocation.Y + taglenght / 304.8, winLocation.Z)
                Else
                    myTag.TagHeadPosition = New XYZ(winLocation.X + taglenght / 304.8, winLocation.Y, winLocation.Z)
                End If
            End If
            ' Deletion goes through FuncIxreVik.PubModule.doc, the same document the tag was
            ' created in.
            If myTag.TagText.Equals("") Then
                FuncIxreVik.PubModule.doc.Delete(myTag.Id)
            End If
        Next e
    End Sub

    'mcd
    Public Shared Function GetFaceList(doc As Document, landing As Element, Optional ByRef biggestFace As PlanarFace = Nothing) As List(Of PlanarFace)
        ' Faces are classified against the active view's direction, so the view active at call
        ' time decides which faces count as side faces.
        Dim basis As XYZ = doc.ActiveView.ViewDirection
        Dim opt As Options = doc.Application.Create.NewGeometryOptions
        ' ComputeReferences makes the returned faces carry references usable for dimensions, and
        ' IncludeNonVisibleObjects adds geometry that is hidden in the view.
        opt.ComputeReferences = True
        opt.IncludeNonVisibleObjects = True
        Dim listfaces As New List(Of PlanarFace)
        Dim list2 As New List(Of PlanarFace)
        Dim geo As GeometryElement = landing.Geometry(opt)
        If Not geo Is Nothing AndAlso geo.Count > 0 Then
            Dim result As Boolean = False
            result = GetPlanarFaceGroup(geo, listfaces, basis, biggestFace)

            ' Instance geometry is walked only when no top-level solid had any planar face. Symbol
            ' geometry is moved into model space by the instance transform, and biggestFace is not
            ' updated on this path.
            If Not result Then
                For Each g As GeometryObject In geo
                    If TypeOf g Is GeometryInstance Then
                        Dim ginst As GeometryInstance = CType(g, GeometryInstance)
                        Dim geosym As GeometryElement = ginst.Symbol.Geometry(opt)
                        If Not geosym Is Nothing Then
                            geosym = geosym.GetTransformed(ginst.Transform)
                            GetPlanarFaceGroup(geosym, listfaces, basis, Nothing)
                        End If
                    End If
                Next
            End If
        End If
        Return listfaces
    End Function

    ''' <summary>
    ''' 获取等于basis视图方向的表面
    ''' </summary>
    ''' <param name="Geometry"></param>
    ''' <param name="DFaces"></param>
    ''' <param name="Basis"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPlanarFaceGroup(Geometry As GeometryElement,
                                        DFaces As List(Of PlanarFace),
                                        Basis As XYZ, Optional ByRef biggestFace As PlanarFace = Nothing) As Boolean
        ' Returns True once any planar face of a solid with volume of at least 0.0001 ft³ is seen,
        ' whether or not it matched. Faces whose normal is at a right angle to Basis (within 0.001
        ' rad) go to DFaces. Faces whose normal is parallel or opposite to Basis compete by area
        ' for biggestFace across all solids.
        Dim status As Boolean = False
        Dim area As Double = Double.MinValue
        For Each g As GeometryObject In Geometry
            If TypeOf g Is Solid Then
                Dim geosol As Solid = CType(g, Solid)
                ' Solids with almost no volume are skipped, so their faces neither set status nor
                ' enter DFaces.
                If geosol.Volume < 0.0001 Then Continue For
                Dim fit As FaceArrayIterator = geosol.Faces.ForwardIterator
                Dim pface As PlanarFace
                While fit.MoveNext
                    pface = TryCast(fit.Current, PlanarFace)
                    If pface Is Nothing Then Continue While
                    status = True
                    Dim angle As Double = 0
                    ' A planar face has the same normal everywhere, so the UV point used here does
                    ' not change the angle.
                    angle = pface.ComputeNormal(New UV(0.5, 0.5)).AngleTo(Basis)
                    If Math.Abs(angle - Math.PI / 2) < 0.001 OrElse Math.Abs(angle - 3 * Math.PI / 2) < 0.001 Then '若面垂直于basis
                        DFaces.Add(pface)
                    End If
                    If Math.Abs(angle - Math.PI) < 0.001 OrElse Math.Abs(angle - 0) < 0.001 Then
                        ' area starts at Double.MinValue, so the first parallel face always
                        ' becomes biggestFace and only a strictly larger face replaces it.
                        If pface.Area > area Then
                            area = pface.Area
                            biggestFace = pface
                        End If
                    End If
                End While
            End If
        Next
        Return status
    End Function

    ''' <summary>
    ''' Returns, as an Object holding a List(Of ElementId), the ids of windows in newlist that pass
    ''' the outer test. Each wall's location is first converted to a CAD block by GetLocationGraphy.
    ''' The Try wraps the whole loop, so the first wall that fails, including a repeated wall id,
    ''' ends conversion. The remaining walls are then absent from the ray tests.
    ''' </summary>
    Public Shared Function GetTheOutWin(doc As Document, m_app As Autodesk.Revit.ApplicationServices.Application, listWall As List(Of Element), newlist As List(Of Element), drawingViewPlan As ViewPlan) As Object

        Dim listObj As New Dictionary(Of Autodesk.Revit.DB.ElementId, CadLib.GraphicsBlock)
        Try
            For i As Integer = 0 To listWall.Count - 1
                Dim obj1 As CadLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_app, listWall(i))
                listObj.Add(listWall(i).Id, obj1)
            Next
        Catch ex As Exception
        End Try
        Dim listId As New List(Of ElementId)
        Call GetWindowList(newlist, listObj, listId, drawingViewPlan)
        Return listId
    End Function

    ''' <summary>
    ''' For each window, two 100000 mm rays are cast from the minimum corner of its bounding box in
    ''' this view. Hosts at exactly 0° or 180° get rays along −Y and +Y; all other hosts get rays
    ''' along +X and −X. The window is added when either ray leaves b False after JudgeB, and listId
    ''' never holds an id twice.
    ''' </summary>
    Private Shared Sub GetWindowList(windowList As List(Of Element), listObj As Dictionary(Of ElementId, GraphicsBlock), ByRef listId As List(Of ElementId), drawingViewPlan As ViewPlan)
        For i As Integer = 0 To windowList.Count - 1
            ' Every element must be a FamilyInstance with a host. Otherwise the cast or the
            ' Host.Id access throws.
            Dim win = CType(windowList(i), FamilyInstance)
            Dim angle As Double = 0
            ' A window whose host is not in listObj keeps angle 0 and so gets the Y rays.
            If listObj.ContainsKey(win.Host.Id) Then
                Dim blockPt1 = New PointDouble
                Dim blockPr2 = New PointDouble
                Call listObj(win.Host.Id).GetBegEndPoint(blockPt1, blockPr2)
                angle = ComponentMath.GetLineAngle(blockPt1, blockPr2)
            End If
            ' The bounding box is converted from feet to millimetres to match the block
            ' coordinates.
            Dim x As Double = windowList(i).BoundingBox(drawingViewPlan).Min.X * 304.8
            Dim y As Double = windowList(i).BoundingBox(drawingViewPlan).Min.Y * 304.8
            Dim pt As PointDouble = New PointDouble
            Dim pt1 As New PointDouble
            Dim b As Boolean = False
            ' Equals is an exact comparison, so a host at 0.001° is treated as not horizontal and
            ' gets the X rays.
            If angle.Equals(0) OrElse angle.Equals(180) Then
                pt = New PointDouble(x, y)
                pt1 = New PointDouble(x, y - 100000)
                JudgeB(pt, pt1, b, win, listObj)
                If b = False And Not listId.Contains(windowList(i).Id) Then
                    listId.Add(windowList(i).Id)
                End If
                ' b is reset before the second ray because JudgeB leaves it unchanged when no wall
                ' decides.
                b = False
                pt = New PointDouble(x, y)
                pt1 = New PointDouble(x, y + 100000)
                JudgeB(pt, pt1, b, win, listObj)
                If b = False And Not listId.Contains(windowList(i).Id) Then
                    listId.Add(windowList(i).Id)
                End If
            Else
                pt = New PointDouble(x, y)
                pt1 = New PointDouble(x + 100000, y)
                JudgeB(pt, pt1, b, win, listObj)
                If b = False And Not listId.Contains(windowList(i).Id) Then
                    listId.Add(windowList(i).Id)
                End If
                b = False
                pt = New PointDouble(x, y)
                pt1 = New PointDouble(x - 100000, y)
                JudgeB(pt, pt1, b, win, listObj)
                If b = False And Not listId.Contains(windowList(i).Id) Then
                    listId.Add(windowList(i).Id)
                End If

            End If
        Next i
    End Sub

    ''' <summary>
    ''' Walks listObj in dictionary order, skipping the window's own host. The first wall decides
    ''' the result: b becomes False when the point from GetTowLineIntersecPt equals one of that
    ''' wall's end points, and True when IsLineLineBreak reports a crossing. If no wall decides, b
    ''' keeps its incoming value.
    ''' </summary>
    Private Shared Sub JudgeB(pt As PointDouble, pt1 As PointDouble, ByRef b As Boolean, f As FamilyInstance, listObj As Dictionary(Of ElementId, GraphicsBlock))
        For Each e In listObj '循环
            If e.Key = f.Host.Id Then
                Continue For
            End If
            Dim pt2 As New PointDouble
            Dim pt3 As New PointDouble
            e.Value.GetBegEndPoint(pt2, pt3)
            Dim iNterPt As PointDouble = ComponentMath.GetTowLineIntersecPt(pt, pt1, pt2, pt3)
            ' End-point tests use exact double equality, so a point that differs only by rounding
            ' falls through to the IsLineLineBreak test.
            If iNterPt.X = pt2.X And iNterPt.Y = pt2.Y Then
                b = False
                Exit For
            ElseIf iNterPt.X = pt3.X And iNterPt.Y = pt3.Y Then
                b = False
                Exit For
            ElseIf ComponentMath.IsLineLineBreak(pt, pt1, pt2, pt3, iNterPt) Then
                b = True
                Exit For
            End If
        Next
    End Sub
    '给平面加范围
    Public Shared Sub sectioning(doc As Document, drawingViewPlan As ViewPlan, Optional sectInt As Integer = 2100, Optional BottomClipPlane As Double = 0, Optional isTou As Boolean = False)
        '剖切框体
        Dim m As ViewPlan = drawingViewPlan
        Dim genlevel = m.GenLevel
        ' When isTou is False and the level's "楼层编号" is "1", BottomClipPlane is replaced by the
        ' project value "室外地坪" times 1000. For example, "-0.45" gives −450 mm, which is about
        ' −1.476 ft below the level. CDbl throws on non-numeric text, and this call is outside the
        ' Try.
        If Not isTou Then
            If RevitDBOClass.GetPropertyValue(genlevel, "楼层编号", doc) <> "" AndAlso RevitDBOClass.GetPropertyValue(genlevel, "楼层编号", doc) = "1" Then
                Dim liStr As String = "select prjvalue from Prj_Information where prjname='室外地坪'"
                Dim da As System.Data.DataSet = Nothing
                Dim errMsg As String = ""
                SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(liStr, da, errMsg)
                If da IsNot Nothing AndAlso da.Tables.Count > 0 AndAlso da.Tables(0).Rows.Count > 0 Then
                    BottomClipPlane = CDbl(da.Tables(0).Rows(0).Item("prjvalue").ToString) * 1000
                End If
            End If
        End If

        Dim nextFloor = RevitFloorClass.GetNextFloorLevel(doc, genlevel)
        Dim height As Double
        ' The top is one storey up, e.g. levels at 0 and 3600 mm give 3600 / 304.8 ≈ 11.81 ft.
        ' Without a distinct next level, 3000 mm is used.
        If nextFloor Is Nothing OrElse genlevel.Id.ToString() = nextFloor.Id.ToString() Then
            height = 3000 / 304.8
        Else
            height = nextFloor.Elevation - genlevel.Elevation
        End If
        Try
            Dim myRange As PlanViewRange = m.GetViewRange()
            myRange.SetLevelId(PlanViewPlane.TopClipPlane, m.GenLevel.Id)
            myRange.SetOffset(PlanViewPlane.TopClipPlane, height) '俯视范围到下一层
            ' sectInt is in millimetres; the default 2100 gives ≈ 6.89 ft. It is capped at the
            ' storey height, so a 2000 mm storey cuts at 2000 mm.
            Dim cutePlaneTemp As Double = sectInt / 304.8  '单位英尺
            '剖切高度超过层高时，取层高
            If cutePlaneTemp > height Then
                cutePlaneTemp = height
            End If
            myRange.SetLevelId(PlanViewPlane.CutPlane, m.GenLevel.Id)
            myRange.SetOffset(PlanViewPlane.CutPlane, cutePlaneTemp)
            myRange.SetLevelId(PlanViewPlane.BottomClipPlane, m.GenLevel.Id)
            myRange.SetOffset(PlanViewPlane.BottomClipPlane, BottomClipPlane / 304.8) '俯视范围
            myRange.SetLevelId(PlanViewPlane.ViewDepthPlane, m.GenLevel.Id)
            ' View depth equals the bottom clip, so nothing below the bottom plane is shown.
            myRange.SetOffset(PlanViewPlane.ViewDepthPlane, BottomClipPlane / 304.8) '视图深度
            ' SetViewRange throws when the planes are inconsistent, e.g. a bottom above the cut.
            ' The exception is swallowed, and the view keeps its previous range.
            m.SetViewRange(myRange)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 绘制开洞图案
    ''' </summary>
    ''' <param name="doc"></param>
    Public Shared Function DrawJmObj(doc As Document, poleObj() As GraphicsBlock, pointXyz As XYZ, jmFilledType As FilledRegionType, ByRef GeometryLine As List(Of Line), jMXZ As String) As FilledRegion

        Dim angle As XYZ = Nothing
        Dim crvArr As New CurveArray
        For Each obj As GraphicsBlock In poleObj
            If TypeOf obj Is PolyLineBlock Then
                Dim startPoint As PointDouble = New PointDouble
                Dim endPoint As PointDouble = New PointDouble
                obj.GetBegEndPoint(startPoint, endPoint)
                ' Points are rounded to 0.001 mm, converted to feet, and shifted by pointXyz,
                ' which is already in feet.
                Dim pt1 As XYZ = New XYZ(Math.Round(startPoint.X, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(startPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0) + pointXyz
                Dim pt2 As XYZ = New XYZ(Math.Round(endPoint.X, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(endPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0) + pointXyz
                ' Lines are built from end to start and also collected in GeometryLine; arcs go
                ' only into crvArr.
                Dim xLine As Line = Line.CreateBound(pt2, pt1)
                crvArr.Append(xLine)
                GeometryLine.Add(xLine)
            ElseIf TypeOf obj Is ArcBlock Then '这里要计算起始和终止角度
                Dim ptCenter As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Dim radius As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                ' Uses the same 360-minus reflection and start/end swap as DrawLineAndArc, so arcs
                ' mirror across the X axis.
                Dim endAngle As Double = 360 - CType(obj, ArcBlock).EndAng
                Dim startAngle As Double = 360 - CType(obj, ArcBlock).StartAng
                Dim xyz As XYZ = New XYZ(ptCenter.X / 304.8, ptCenter.Y / 304.8, 0) + pointXyz
                Dim mArcBlock As Arc = Arc.Create(xyz, radius / 304.8, endAngle / 180.0 * Math.PI, startAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                crvArr.Append(mArcBlock)
            End If
        Next
        Dim curveLoops As New List(Of CurveLoop)
        ' GetCloseCurveArr_RoomFloor is run again for each index inside the loop. Every closed
        ' chain it returns is appended into one CurveLoop, and CurveLoop.Append requires each
        ' curve to start where the previous one ended.
        Dim crvArr_1 As Autodesk.Revit.DB.CurveArrArray = ComponentFunctionLib.GeometryMath.GetCloseCurveArr_RoomFloor(crvArr, True)
        Dim curveLoop As New CurveLoop
        For i As Integer = 0 To crvArr_1.Size - 1
            For Each crv As Curve In ComponentFunctionLib.GeometryMath.GetCloseCurveArr_RoomFloor(crvArr, True)(i)
                curveLoop.Append(crv)
            Next crv
        Next i
        curveLoops.Add(curveLoop)
        If curveLoops.Count = 0 Then Return Nothing
        Dim regions As FilledRegion = Nothing
        Return regions
    End Function


    ''' <summary>
    ''' 再次调整值
    ''' </summary>
    ''' <param name="col"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetGirderKSCol(col As Collection) As Collection
        ' Returns a new Collection holding the same NewGriderInfo objects, which are modified in
        ' place. ObjLength becomes the object's own length plus every ObjCol member's length, e.g.
        ' 3000 with members 2000 and 1500 gives 6500. rightObj becomes the last member's value.
        ' Collections are 1-based.
        Dim newCol As New Collection
        Dim Count = col.Count
        For i As Integer = 1 To Count
            Dim gridinfo As NewGriderInfo = col.Item(i)
            gridinfo.ObjLength = gridinfo.Obj.lineObj.CalcLen

            If gridinfo.ObjCol IsNot Nothing OrElse gridinfo.ObjCol.Count > 0 Then
                For n As Integer = 1 To gridinfo.ObjCol.Count
                    Dim gridinfo1 As NewGriderInfo = gridinfo.ObjCol(n)
                    gridinfo.ObjLength += gridinfo1.Obj.lineObj.CalcLen

                    ' IIf evaluates both branches. An empty rightObjUnion takes the member's
                    ' value, and later members are appended with ", ", e.g. "" then "A" then "B"
                    ' gives "A, B".
                    gridinfo.rightObjUnion = IIf(gridinfo.rightObjUnion.Equals(""), gridinfo1.rightObjUnion, gridinfo.rightObjUnion & ", " & gridinfo1.rightObjUnion)  '有些右边支座信息不再碰撞范围内
                    gridinfo.rightObj = gridinfo1.rightObj
                Next
            End If
            newCol.Add(gridinfo)
        Next
        Return newCol
    End Function


#Region "绘制开洞"
    ''' <summary>
    ''' 绘制开洞符号
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="drawingViewPlan"></param>
    ''' <param name="listWall"></param>
    ''' <param name="listBeamAll"></param>
    Public Shared Sub DrawBanHole(doc As Document, drawingViewPlan As ViewPlan, listWall As List(Of ElementId), listBeamAll As List(Of ElementId))
        ' Places the first symbol of the "开洞符号" family as a line-based instance in the view. One
        ' is placed for each closed region bounded by wall and beam location curves that no "现浇板"
        ' slab on the level fully contains. The symbol must be active before NewFamilyInstance can
        ' use it.
        Dim family = CreateDetailElement.GetFamily(doc, "开洞符号")
        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(family)
        Dim symboBan = CType(symbols(0), FamilySymbol)
        If Not symboBan.IsActive Then
            symboBan.Activate()
        End If
        Dim listBan As List(Of ElementId) = Nothing
        listBan = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "现浇板", drawingViewPlan.GenLevel).ToList()
        Dim listCurveData As New List(Of CustomCurveData)

        Dim hostList As New List(Of ElementId)
        '处理梁和墙的solid
        hostList.AddRange(listWall)
        hostList.AddRange(listBeamAll)
        For Each objId In hostList
            Dim wallCurveData As New CustomCurveData
            Dim wallObj = doc.GetElement(objId)
            ' Hosts without a curve location cannot form region edges and are skipped.
            If Not TypeOf wallObj.Location Is LocationCurve Then
                Continue For
            End If
            wallCurveData.Curve = CType(wallObj.Location, LocationCurve).Curve
            wallCurveData.HostElemId = objId
            listCurveData.Add(wallCurveData)
        Next
        ' The regions come back in millimetre coordinates, built in memory without drawing
        ' anything.
        Dim ListFloor As List(Of CadLib.GraphicsBlock) = AutoCreateFloorByElems1(listCurveData)
        Dim BanDic As New Dictionary(Of ElementId, GraphicsBlock)
        Dim floorZ = drawingViewPlan.GenLevel.Elevation
        For Each bo In ListFloor
            Dim isOverall As Boolean = False
            ' Slab outlines are cached per slab id in BanDic, so each slab is converted once for
            ' all regions.
            For Each bi In listBan
                Dim solda = doc.GetElement(bi)
                Dim floorG As CadLib.GraphicsBlock = Nothing
                If BanDic.ContainsKey(bi) Then
                    floorG = BanDic(bi)
                Else
                    Graphics2DLib.Graphics2D.GetBoardGraphy(doc, doc.Application, solda, floorG)
                    BanDic.Add(bi, floorG)
                End If
                If LayerObjectClass.IsFullContain(floorG, bo) Then '这里的判定非常危险，会导致墙体全部判定在板为墙中
                    isOverall = True
                    Exit For
                Else
                    ' On partial overlap, the first non-overlapping piece replaces bo and no
                    ' further slabs are checked. A region that touches no slab is marked whole.
                    ' notOverlay must hold at least one piece.
                    If OverlayClass.IsOverGraphy1(floorG, bo) Then  '还没判定是否完全包含
                        Dim notOverlay As CadLib.UnionBlock() = Nothing
                        OverlayClass.GetNotOverGraphy2(Nothing, bo, floorG, notOverlay)
                        isOverall = False
                        '选取1个分割图开洞
                        bo = notOverlay(0)
                        Exit For
                    End If
                End If
            Next
            If Not isOverall Then
                '绘制洞
                Dim minx As Double = Double.MinValue
                Dim miny As Double = Double.MaxValue
                Dim maxX As Double = Double.MinValue
                Dim maxY As Double = Double.MaxValue
                For Each g As GraphicsBlock In CType(bo, UnionBlock).data
                    Dim p As New System.Drawing.Point
                    Dim p1 As New System.Drawing.Point
                    g.GetBegEndPoint(p, p1)
                    minx = Math.Max(minx, p.X)
                    minx = Math.Max(minx, p1.X)
                    miny = Math.Min(miny, p.X)
                    miny = Math.Min(miny, p1.X)

                    maxX = Math.Max(maxX, p.Y)
                    maxX = Math.Max(maxX, p1.Y)
                    maxY = Math.Min(maxY, p.Y)
                    maxY = Math.Min(maxY, p1.Y)
                Next

                ' The symbol line runs diagonally across the region's box at the level's
                ' elevation. For example, a box spanning 1000–3000 mm in X and 2000–5000 mm in Y
                ' gives a line from (3.28, 6.56) ft to (9.84, 16.40) ft.
                Dim holeLine As Line = Line.CreateBound(New XYZ(miny / 304.8, maxY / 304.8, floorZ), New XYZ(minx / 304.8, maxX / 304.8, floorZ))
                Dim LineHold1 = doc.Create.NewFamilyInstance(holeLine, symboBan, drawingViewPlan)
            End If
        Next
    End Sub
    '自动生成
    Public Shared Function AutoCreateFloorByElems1(CurveDatas As List(Of CustomCurveData)) As List(Of CadLib.GraphicsBlock)
        Dim exePath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim filename1 As String = exePath & "\Data\Default\"
        Dim cadObj As New CadCore
        ' The layer number obtained here belongs to a CadCore session that is discarded by Cancel
        ' before returning.
        Dim fid As Integer = cadObj.GetRealFno(1, 99)
        Dim gclass As New GraphicsMathLib.GraphicsBlockDataClass
        ' Each wall or beam axis becomes an in-memory CAD line or arc in millimetres. Its key is
        ' the host id times ten, e.g. 12345 becomes 123450, and it carries the host's width so the
        ' closing step can offset by half-thickness.
        For Each curveData In CurveDatas
            If TypeOf (curveData.Curve) Is Line Then '直接用
                '地面以上
                Dim lineCurve As Curve = GeometryOperation.ExtendCurve(curveData.Curve, 0.82, 2, -9999.0)
                Dim startPoint As New PointDouble(lineCurve.GetEndPoint(0).X * 304.8, lineCurve.GetEndPoint(0).Y * 304.8)
                Dim endPoint As New PointDouble(lineCurve.GetEndPoint(1).X * 304.8, lineCurve.GetEndPoint(1).Y * 304.8)
                ' Hosts are looked up in FuncIxreVik.PubModule.doc, so every HostElemId must
                ' belong to that document.
                Dim wallr = FuncIxreVik.PubModule.doc.GetElement(curveData.HostElemId)
                '偏移的时候考虑有宽度的偏移，即中心偏移
                Dim width As Double = 0
                ' Walls use Width, converted from feet to mm. Elements whose category id is
                ' -2001320 use their type's "b" parameter, and all others get width 0.
                If wallr.GetType() = GetType(Wall) Then
                    width = CType(wallr, Wall).Width * 304.8
                ElseIf wallr.Category.Id.IntegerValue = -2001320 Then
                    If Not RevitVersionClass.GetElemParameter(FuncIxreVik.PubModule.doc.GetElement(wallr.GetTypeId), "b") Is Nothing Then width = RevitVersionClass.GetElemParameter(FuncIxreVik.PubModule.doc.GetElement(wallr.GetTypeId), "b").AsDouble * 304.8
                End If
                gclass.DrawLine(startPoint, endPoint, curveData.HostElemId.IntegerValue * 10, width)

            ElseIf TypeOf (curveData.Curve) Is Arc Then '圆形先获取起始和终止角度，计算中心，然后做圆弧
                Dim lineCurve As Curve = GeometryOperation.ExtendCurve(curveData.Curve, 0.82, 2, -9999.0)
                Dim arcObj As Arc = CType(lineCurve, Arc)
                Dim cenPoint As New PointDouble(arcObj.Center.X * 304.8, arcObj.Center.Y * 304.8)
                Dim ssat As Double = 0
                Dim leat As Double = 90
                ' ssat and leat start at 0 and 90 and are passed ByRef to TransAngle with the arc
                ' before DrawArc uses them.
                TransformGraphy.TransAngle(arcObj, ssat, leat)
                Dim wallr = FuncIxreVik.PubModule.doc.GetElement(curveData.HostElemId)
                '偏移的时候考虑有宽度的偏移，即中心偏移
                Dim width As Double = 0
                If wallr.GetType() = GetType(Wall) Then
                    width = CType(wallr, Wall).Width * 304.8
                ElseIf wallr.Category.Id.IntegerValue = -2001320 Then
                    If Not RevitVersionClass.GetElemParameter(FuncIxreVik.PubModule.doc.GetElement(wallr.GetTypeId), "b") Is Nothing Then width = RevitVersionClass.GetElemParameter(FuncIxreVik.PubModule.doc.GetElement(wallr.GetTypeId), "b").AsDouble * 304.8
                End If
                gclass.DrawArc(cenPoint, arcObj.Radius * 304.8, ssat, leat, curveData.HostElemId.IntegerValue * 10, width)

            End If
        Next
        '这里不能真实的绘制,在内存中绘制
        Dim closeClass As New CloseClassNew
        Dim PS() As Microsoft.VisualBasic.Collection = Nothing
        closeClass.SetData(gclass.Tkeylist, gclass.BlockInfoDic)  '初始化

        ' GetAllClose fills PS with one Collection per closed loop found among the keyed lines and
        ' arcs.
        closeClass.GetAllClose(PS)
        Dim Indexs() As Integer = Nothing
        GetOutfid(PS, Indexs)
        ' When no loop closes, an empty list is returned rather than Nothing.
        If PS Is Nothing OrElse PS.Count = 0 Then
            Return New List(Of GraphicsBlock)
        End If

        Dim ListArea As New List(Of GraphicsBlock)
        For i As Integer = 0 To PS.Length - 1
            Dim newPs As Collection = Nothing
            ' Each loop is converted to an outline collection, and loops that produce nothing are
            ' skipped.
            closeClass.TransformIntOutClose(PS(i), PS(i), newPs, True, 0)
            If newPs IsNot Nothing Then
                Dim areg = GraphicsMathLib.LayerObjectClass.ConstructAreaGraphy(newPs)
                ListArea.Add(areg)
            End If
        Next
        ' Cancel discards the in-memory CAD session after the area blocks have been built.
        cadObj.Cancel()
        Return ListArea
    End Function
    '这个算法会找到最外面的轮廓
    Public Shared Sub GetOutfid(ByVal closePs() As Microsoft.VisualBasic.Collection, ByRef Indexs() As Integer)

        ' Flattens the point indices of all loops, skipping each Collection's first item, and
        ' de-duplicates them with FilterFid. Indexs keeps only the indices that occur exactly once
        ' in the flattened list. For example, loops {10,20,30} and {20,40} flatten to
        ' [10,20,30,20,40], and the result is [10,30,40]. Indexs stays Nothing when no index is
        ' unique, and empty or Nothing input returns at once.
        If closePs Is Nothing OrElse closePs.Length = 0 Then
            Exit Sub
        End If
        ' Collections are 1-based and item 1 is skipped, so the first loop fills Count−1 slots
        ' with upper bound Count−2.
        Dim Indexss(closePs(0).Count - 2) As Integer
        For i As Integer = 2 To closePs(0).Count
            Indexss(i - 2) = DirectCast(closePs(0).Item(i), GraphicsMathLib.UserPointNew).index  'Unique编号

        Next
        For n As Integer = 1 To closePs.Length - 1
            Dim pt_1 As Integer = Indexss.Length - 1
            ' Each further loop grows the array by Count−1 slots, and its items 2..Count land
            ' right after the previous last slot.
            ReDim Preserve Indexss(pt_1 + closePs(n).Count - 1)
            For i As Integer = 2 To closePs(n).Count
                Indexss(pt_1 + i - 1) = DirectCast(closePs(n).Item(i), GraphicsMathLib.UserPointNew).index  'Unique编号
            Next
        Next

        Dim fids() As Integer = Nothing
        FilterFid(Indexss, fids)
        Indexs = Nothing
        Dim pt As Integer = 0
        Dim pt1 As Integer = 0
        For i As Integer = 0 To fids.Length - 1
            pt1 = 0
            pt = 0
            ' Counts how often this distinct index occurs in the flattened list, which is a full
            ' scan per distinct value.
            Do Until pt > Indexss.Length - 1
                If fids(i) = Indexss(pt) Then
                    pt1 = pt1 + 1
                End If
                pt = pt + 1
            Loop
            If pt1 = 1 Then
                If Indexs Is Nothing Then
                    ReDim Indexs(0)
                Else
                    ReDim Preserve Indexs(Indexs.Length)
                End If
                Indexs(Indexs.Length - 1) = fids(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Copies fids into Outfids in first-occurrence order and drops repeats, e.g. [5,3,5,7,3] gives
    ''' [5,3,7]. A Nothing array leaves Outfids untouched.
    ''' </summary>
    Private Shared Sub FilterFid(ByVal fids() As Integer, ByRef Outfids() As Integer)
        If fids Is Nothing Then
            Exit Sub
        End If
        ReDim Outfids(0)
        Outfids(0) = fids(0)
        Dim pt As Integer = 0
        For i As Integer = 1 To fids.Length - 1
            pt = 0
            Do Until pt > Outfids.Length - 1
                If fids(i) = Outfids(pt) Then
                    Exit Do
                End If
                pt += 1
            Loop
            ' pt runs past the end only when no earlier entry matched, so only new values are
            ' appended.
            If pt >= Outfids.Length Then
                ReDim Preserve Outfids(Outfids.Length)
                Outfids(Outfids.Length - 1) = fids(i)
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Returns True when an open form has the same Name as ofrm. That form is set TopMost and the
    ''' search stops. Matching is by Name only, so a different instance with the same name counts.
    ''' </summary>
    Public Shared Function IsFromOpen(ofrm As System.Windows.Forms.Form) As Boolean
        Dim b As Boolean = False
        For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If f.Name = ofrm.Name Then  '如果是open程序，直接提到最顶端
                f.TopMost = True
                b = True
                Exit For
            End If
        Next
        Return b
    End Function
#End Region


    ''' <summary>
    '''  房间标记
    ''' </summary>
    'TagType为房间标记选择  v_rf_22;
    Public Shared Sub TagRoom(roomList As List(Of ElementId), drawingViewPlan As ViewPlan, doc As Document, ByRef tagList As List(Of ElementId), TagType As String)
        ' "不显示房间名称" means no tags are created and tagList is left unchanged.
        If TagType = "不显示房间名称" Then Exit Sub
        Dim family As Family = CreateDetailElement.GetFamily(doc, "CX_房间标记")
        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(family)
        Dim firstFamId As ElementId = Nothing, secondFamId As ElementId = Nothing
        ' Both type names must exist in "CX_房间标记", because ChangeTypeId is called with whichever
        ' id is chosen and an id that was never found stays Nothing.
        For Each su In symbols
            If su.Name = "房间标记_名称" Then
                firstFamId = su.Id
            End If
            If su.Name = "房间标记_名称+面积" Then
                secondFamId = su.Id
            End If
        Next
        For Each roomId As ElementId In roomList
            Dim roomEle As Element = doc.GetElement(roomId)
            ' The tag is placed at the room's location point in this view. Each room must be
            ' placed, since an unplaced room has no location point and the cast fails.
            Dim spaceTag As Autodesk.Revit.DB.Architecture.RoomTag = doc.Create.NewRoomTag(New LinkElementId(roomId), New UV(CType(roomEle.Location, LocationPoint).Point.X, CType(roomEle.Location, LocationPoint).Point.Y), drawingViewPlan.Id)
            Dim name As String = spaceTag.RoomTagType.Name
            ' Only "显示房间名称-带面积" selects the name-and-area type; any other TagType value gets the
            ' name-only type.
            If TagType = "显示房间名称-带面积" Then
                If Not spaceTag.RoomTagType.Id = secondFamId Then
                    spaceTag.ChangeTypeId(secondFamId)
                End If
            Else
                If Not spaceTag.RoomTagType.Id = firstFamId Then
                    spaceTag.ChangeTypeId(firstFamId)
                End If
            End If
            tagList.Add(spaceTag.Id)
        Next roomId
    End Sub

    ''' <summary>
    ''' Configures a TextNoteType through its parameter names. Every GetParameters(...)(0) throws if
    ''' the name is missing, except the width factor, which tries two names and is skipped when
    ''' neither exists. size and widthCoefficient are parsed as display text. Boundaryoffset is set
    ''' raw, so it must be in feet, e.g. 2 mm is 2 / 304.8 ≈ 0.00656. isBold is an integer flag.
    ''' </summary>
    Public Shared Sub SetCharacter(size As String, background As Integer, font As String, widthCoefficient As String, Boundaryoffset As Double, isBold As Integer, ByRef textType As TextNoteType)

        textType.GetParameters("文字大小")(0).SetValueString(size)
        textType.GetParameters("背景")(0).Set(background)
        textType.GetParameters("文字字体")(0).Set(font)
        If textType.LookupParameter("宽度系数") IsNot Nothing Then
            textType.GetParameters("宽度系数")(0).SetValueString(widthCoefficient)
        ElseIf textType.LookupParameter("宽度因子") IsNot Nothing Then
            textType.GetParameters("宽度因子")(0).SetValueString(widthCoefficient)
        End If
        textType.GetParameters("引线/边界偏移量")(0).Set(Boundaryoffset)


        textType.GetParameters("粗体")(0).Set(isBold)

    End Sub

    Public Class MyDictionaryComparer
        Implements IEqualityComparer(Of String)
        ''' <summary>
        ''' Bound to IEqualityComparer(Of String).Equals despite its name, so any dictionary or LINQ
        ''' call given this comparer uses this result.
        ''' </summary>
        Public Function Equals_old(ByVal x As String, ByVal y As String) As Boolean Implements IEqualityComparer(Of String).Equals
            Return x <> y
        End Function

        ''' <summary>
        ''' Uses the string's own hash, so obj must not be Nothing.
        ''' </summary>
        Public Function GetHashCode(ByVal obj As String) As Integer Implements IEqualityComparer(Of String).GetHashCode
            Return obj.GetHashCode
        End Function
    End Class
End Class
