' Generates waterproofing layers, brick-mould walls, cushion slabs and earthwork blend families
' around foundation elements in a Revit document. Foundations are collected or picked, then
' filtered on the stored property "构件类型". The generators read host faces and plan edge loops,
' offset the curves, and create walls, floors or family instances. New ids are written as a
' ";"-joined string under a "<class>ID集合" key on the host, and the host id goes under "所属构件" on
' the new element, so GetBaseData and ClearBaseData can find earlier output. Sketching runs
' NewLines, then DrawDetailLine (which registers LineUpdater with m_LineIds), then NewLinesEnded,
' which dispatches on m_classId.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports System.IO
Imports System.Reflection
Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryClass
Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitVersionClass
Imports RevitCXConversionLib
Imports RevitGeometryLib.GeometryGraphy
Imports FuncIxreVik
Imports Graphics2DLib

''' <summary>
''' Every member is Shared, so the class holds the state of one drawing session at a time. m_uiapp,
''' m_app and m_activeDoc must be assigned before NewLines, GetBaseData or any other method that
''' reads them.
''' </summary>
Public Class BaseDraw
    Public Shared m_uiapp As UIApplication
    Public Shared m_app As Autodesk.Revit.ApplicationServices.Application
    Public Shared m_activeDoc As Document
    ''' <summary>
    ''' Command data handed to NewTfForCurveArr when NewLinesEnded finishes a sketched excavation
    ''' outline.
    ''' </summary>
    Public Shared m_revit As ExternalCommandData = Nothing
    ''' <summary>
    ''' The postable line command chosen by NewLines; NewLinesEnded removes its add-in binding when
    ''' one exists.
    ''' </summary>
    Private Shared m_commandId As RevitCommandId
    Private Shared m_externalEvent As ExternalEvent = Nothing
    ''' <summary>
    ''' Created on the first NewLines call and reused after that; NewLinesEnded detaches
    ''' DrawDetailLine from it and resets it to Nothing.
    ''' </summary>
    Private Shared m_commandBinding As AddInCommandBinding = Nothing
    ''' <summary>
    ''' The type used by the *_ForLines builders. They read this field to get the wall or floor type
    ''' and only test their own typeId argument for Nothing.
    ''' </summary>
    Public Shared m_TypeId As ElementId = Nothing

    ''' <summary>
    ''' Ids of the lines drawn in a sketch session. DrawDetailLine passes this same list to
    ''' LineUpdater, NewLines clears it, NewLinesNoClear keeps it, and the builders called by
    ''' NewLinesEnded read it and delete those lines.
    ''' </summary>
    Public Shared m_LineIds As New List(Of ElementId)
    Public Shared m_drawType As DrawType = DrawType.Manual
    ''' <summary>
    ''' Selects the branch taken in ToLinkBase1, DrawDetailLine and NewLinesEnded. It is compared
    ''' with the four class id fields below; any other value makes those Select blocks do nothing.
    ''' </summary>
    Public Shared m_classId As Integer = 0

    ''' <summary>
    ''' Compared with m_classId and with the classid argument of AddBaseFsType and GetBaseFsType. In
    ''' AddBaseFsType, cbfs maps to the wall type tagged 侧壁防水, dbfs to 底板防水 and skfs to 上口防水; jkkw
    ''' drives the excavation sketch path.
    ''' </summary>
    Public Shared cbfsClassid As Integer = 10055
    Public Shared dbfsClassid As Integer = 10056
    Public Shared skfsClassid As Integer = 10057
    Public Shared jkkwClassid As Integer = 10058

    ''' <summary>
    ''' A length in Revit internal feet. The default membrane type width is twice this value, it is
    ''' added to floor offsets so that membranes sit just off the host face, and NewZM_ForBase
    ''' compares wall widths against it.
    ''' </summary>
    Public Shared FS_WIDTH As Double = 0.00656
    ''' <summary>
    ''' The form whose settings drive the earthwork builders. The sketch path sets its WindowState
    ''' back to Normal when it finishes or is cancelled.
    ''' </summary>
    Public Shared TfForm As BaseTFForm = Nothing

    ''' <summary>
    ''' Returns each Floor in the structural-foundation and floor categories whose stored 构件类型 is
    ''' 筏板基础. ToLinkBase1 and ToLinkBase2 search these as candidate hosts.
    ''' </summary>
    Public Shared Function GetBases1(ByVal doc As Document) As List(Of Element)
        Dim bases As New List(Of Element)
        Dim collector1 As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_StructuralFoundation)
        Dim collector2 As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors)
        ' ToElements returns a list that can be appended to, so the second collector's floors are
        ' merged into the first set before filtering.
        Dim elems As IList(Of Element) = collector1.ToElements()
        For Each e As Element In collector2.ToElements()
            elems.Add(e)
        Next
        For Each e As Element In elems
            Dim c As String = RevitDBOClass.GetProperValue(e, doc, "构件类型")
            ' An element with no value for the property is skipped, the same as one with any other
            ' type string.
            If c Is Nothing OrElse c <> "筏板基础" Then
                Continue For
            End If
            bases.Add(e)
        Next
        Return bases
    End Function

    ''' <summary>
    ''' Merges the four lists that GetElementClass.GetElementList returns for the codes shown. It
    ''' keeps the elements whose Name is in selectNodeNames, using an exact match through
    ''' List.Contains. An element present in two of the lists would be added twice.
    ''' </summary>
    Public Shared Function GetBases2(ByVal doc As Document, ByVal selectNodeNames As List(Of String), Optional ByVal funcName As String = "") As List(Of Element)
        Dim allBases As New List(Of Element)
        allBases.AddRange(CType(GetElementClass.GetElementList(5), List(Of Element)))
        allBases.AddRange(CType(GetElementClass.GetElementList(6), List(Of Element)))
        allBases.AddRange(CType(GetElementClass.GetElementList(3), List(Of Element)))
        allBases.AddRange(CType(GetElementClass.GetElementList(7), List(Of Element)))
        Dim bases As New List(Of Element)
        For Each e As Element In allBases
            If selectNodeNames.Contains(e.Name) Then
                bases.Add(e)
            End If
        Next
        Return bases
    End Function

    ''' <summary>
    ''' Lets the user pick several elements through FloorAndSlabedgeSelectFilter and splits the
    ''' picks. Raft foundations and 筏板连接体 elements are returned; anything else becomes a CheckResult
    ''' in crs, so crs must not be Nothing.
    ''' </summary>
    Public Shared Function GetPickBases1(ByVal uiapp As UIApplication, ByVal doc As Document, ByRef crs As List(Of CheckResult), ByVal funcName As String) As List(Of Element)
        Dim bases As New List(Of Element)
        Dim refs As IList(Of Reference) = Nothing
        Try
            refs = uiapp.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New FloorAndSlabedgeSelectFilter(), "选择筏板基础")
        Catch ex As Exception
            Return bases
        End Try
        For Each ref1 As Reference In refs
            Dim elem As Element = doc.GetElement(ref1.ElementId)
            Dim c As String = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
            ' In Visual Basic a Nothing string compares equal to an empty string, so an element
            ' without the property is reported as not being a raft foundation.
            If c <> "筏板基础" AndAlso c <> "筏板连接体" Then
                Dim cr As New CheckResult
                cr.FunctionName = funcName
                cr.FailReason = "非筏板基础"
                cr.ProcessingMode = "请先将构件分类为筏板基础再进行布置"
                cr.ElemID = ref1.ElementId.ToString
                crs.Add(cr)
            Else
                bases.Add(elem)
            End If
        Next
        Return bases
    End Function

    ''' <summary>
    ''' Builds a pool of every element in GetElementClass.GetAllElementDic plus every DirectShape.
    ''' It then keeps the picked elements whose Name is in selectNodeNames. The result follows pool
    ''' order, not pick order.
    ''' </summary>
    Public Shared Function GetPickBases2(ByVal uidoc As UIApplication, ByVal doc As Document, ByVal selectNodeNames As List(Of String), ByVal funcName As String, Optional ByRef crs As List(Of CheckResult) = Nothing) As List(Of Element)
        Dim allElems As New List(Of Element)
        Dim bases As New List(Of Element)
        Dim refs As IList(Of Reference) = Nothing
        Dim dic As IDictionary(Of Integer, IList(Of Element)) = GetElementClass.GetAllElementDic()
        Dim collector As FilteredElementCollector
        For Each kv As KeyValuePair(Of Integer, IList(Of Element)) In dic
            Dim ls As IList(Of Element) = kv.Value
            For Each e As Element In ls
                allElems.Add(e)
            Next
        Next
        ' DirectShapes are added separately, so one element can enter the pool twice; the
        ' duplicate test below keeps it only once.
        collector = New FilteredElementCollector(doc).OfClass(GetType(DirectShape))
        allElems.AddRange(collector.ToElements())
        Try
            refs = uidoc.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "选择基础")
        Catch ex As Exception
            ' A cancelled pick returns Nothing, so callers must test for Nothing as well as for an
            ' empty list.
            Return Nothing
        End Try
        For Each e As Element In allElems
            If selectNodeNames.Contains(e.Name) Then
                Dim ref1 As New Reference(e)
                ' Matches on the IntegerValue of the picked references. The second test skips an
                ' element already taken, which happens when both the dictionary and the
                ' DirectShape collector supplied it.
                If refs.Any(Function(obj) obj.ElementId.IntegerValue.Equals(ref1.ElementId.IntegerValue)) AndAlso Not bases.Any(Function(b) b.Id.Equals(ref1.ElementId)) Then
                    bases.Add(e)
                End If
            End If
        Next
        Return bases
    End Function

    ''' <summary>
    ''' Scans the element's extensible-storage schemas in the order GetEntitySchemaGuids yields
    ''' them. It returns the first non-empty string stored in a field named key, or String.Empty
    ''' when no schema has one.
    ''' </summary>
    Public Shared Function GetExtensibleStorageValue(ByVal elem As Element, ByVal key As String) As String
        Dim value As String = String.Empty
        For Each schemaGuid As Guid In elem.GetEntitySchemaGuids()
            Dim ent As Entity = elem.GetEntity(Schema.Lookup(schemaGuid))
            Try
                ' A missing entity, or a schema with no fields, ends the search at once with the
                ' value found so far, even if later schemas have not been checked.
                If ent Is Nothing OrElse Schema.Lookup(schemaGuid).ListFields().Count = 0 Then
                    Return value
                End If
                ' GetField returns Nothing when the schema lacks the key, which makes Get throw.
                ' The empty Catch turns that into a move to the next schema.
                value = ent.Get(Of String)(Schema.Lookup(schemaGuid).GetField(key))
                If value IsNot Nothing AndAlso value.Length > 0 Then
                    Return value
                End If
            Catch ex As Exception
            End Try
        Next
        Return value
    End Function

    ''' <summary>
    ''' Picks foundations for the excavation workflow. A pick whose 构件类型 is one of six accepted
    ''' values is kept; any other is reported in crs when a list is supplied. The kept elements are
    ''' then narrowed to the names in selectNodeNames.
    ''' </summary>
    Public Shared Function GetPickBasesJK(ByVal uidoc As UIApplication, ByVal doc As Document, ByVal selectNodeNames As List(Of String), ByVal funcName As String, Optional ByRef crs As List(Of CheckResult) = Nothing) As List(Of Element)
        Dim bases As New List(Of Element)
        Dim refs As IList(Of Reference) = Nothing
        Dim result As List(Of Element)
        Try
            refs = uidoc.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "选择基础")
        Catch ex As Exception
            Return Nothing
        End Try
        For Each ref1 As Reference In refs
            Dim elem As Element = doc.GetElement(ref1.ElementId)
            Dim c As String = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
            ' An element with no type value is dropped silently, without a CheckResult.
            If c Is Nothing OrElse c = "" Then
                Continue For
            End If
            If c = "筏板基础" OrElse c = "基础梁" OrElse c = "独立基础(桩承台)" OrElse c = "集水井" OrElse c = "条形基础(桩承台)" OrElse c = "柱墩" Then
                bases.Add(elem)
            Else
                If crs IsNot Nothing Then
                    Dim cr As New CheckResult
                    cr.FunctionName = "布置" & funcName
                    cr.FailReason = "构件类型不支持布置" & funcName
                    cr.ProcessingMode = "当前构件类型不支持布置" & funcName & "，请选择构件类型为独基承台，基础梁，筏板基础，集水坑和条形基础进行布置" & funcName & "，请检查基础的构件分类后重新布置"
                    cr.ElemID = ref1.ElementId.ToString
                    crs.Add(cr)
                End If
            End If
        Next
        ' The name filter runs after the type check, so an accepted element whose Name is not in
        ' selectNodeNames is dropped without any report.
        result = New List(Of Element)
        For Each e As Element In bases
            If selectNodeNames.Contains(e.Name) Then
                result.Add(e)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Moves a newly drawn membrane floor onto a nearby raft foundation. It sets the floor's level
    ''' to the raft's and its offset according to m_classId. When the two are geometrically joined,
    ''' it stores the floor's id on the raft and returns True. Needs an open transaction.
    ''' </summary>
    Public Shared Function ToLinkBase1(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim bases As List(Of Element) = GetBases1(doc)
        Dim box As BoundingBoxXYZ = elem.BoundingBox(doc.ActiveView)
        Dim center As XYZ = (box.Min + box.Max) / 2
        Dim halfX As Double = (box.Max.X - box.Min.X) / 2
        Dim halfY As Double = (box.Max.Y - box.Min.Y) / 2
        ' The plan half-diagonal of the box, used as the radius of a bounding circle. A 10 by 6
        ' box gives halfX 5, halfY 3 and a radius of √34 ≈ 5.83.
        Dim radius As Double = Math.Sqrt(halfX * halfX + halfY * halfY)
        For Each b As Element In bases
            Dim box1 As BoundingBoxXYZ = b.BoundingBox(doc.ActiveView)
            Dim center1 As XYZ = (box1.Min + box1.Max) / 2
            halfX = (box1.Max.X - box1.Min.X) / 2
            halfY = (box1.Max.Y - box1.Min.Y) / 2
            Dim radius1 As Double = Math.Sqrt(halfX * halfX + halfY * halfY)
            ' DistanceTo is three-dimensional, so a vertical gap between the centres also counts
            ' against the sum of the two plan radii.
            Dim dist As Double = center.DistanceTo(center1)
            If dist > radius + radius1 Then
                Continue For
            End If
            Dim thickness As Double = b.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble()
            Dim offset As Double = b.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble()
            ' The level is set for every candidate that passes the distance test, even when it
            ' turns out not to be joined. If no raft is joined, the level and offset from the last
            ' such candidate remain on elem.
            elem.Parameter(BuiltInParameter.LEVEL_PARAM).Set(b.Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId())
            Select Case m_classId
                Case dbfsClassid
                    ' Places the membrane at the raft's underside: the raft's top offset minus its
                    ' thickness, raised by FS_WIDTH. With offset 0 and thickness 1.5 the membrane
                    ' offset is -1.5 + FS_WIDTH.
                    elem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(offset - thickness + FS_WIDTH)
                    If JoinGeometryUtils.AreElementsJoined(doc, elem, b) Then
                        ' Overwrites the raft's list with this single id, whereas ToLinkBase2
                        ' appends to its list.
                        RevitDBOClass.SetProperValue(b, doc, "底板防水ID集合", CStr(elem.Id.IntegerValue))
                        Return True
                    End If
                Case skfsClassid
                    ' Top membrane: the raft's top offset plus FS_WIDTH.
                    elem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(offset + FS_WIDTH)
                    If JoinGeometryUtils.AreElementsJoined(doc, elem, b) Then
                        RevitDBOClass.SetProperValue(b, doc, "上口防水ID集合", CStr(elem.Id.IntegerValue))
                        Return True
                    End If
            End Select
        Next
        Return False
    End Function

    ''' <summary>
    ''' Attaches a side membrane wall to the raft whose plan edge it lies on. The wall gets the
    ''' raft's level, starts at the raft underside and is as tall as the raft, and its id is
    ''' appended to the raft's 侧壁防水ID集合. Needs an open transaction; returns False when no raft edge
    ''' matches.
    ''' </summary>
    Public Shared Function ToLinkBase2(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element) As Boolean
        Dim bases As List(Of Element) = GetBases1(doc)
        Dim location As Curve = GetLocationCurve(elem)
        For Each b As Element In bases
            Dim edges As EdgeArray = GetPmEdgeArrFromInstance(doc, app, b, -1)
            Dim bIntersect As Boolean = False
            For Each e As Edge In edges
                ' The wall's location curve is moved vertically to each edge's height, so only
                ' plan positions are compared. SetComparisonResult.Equal means the two curves
                ' coincide.
                Dim dz As Double = e.AsCurve().GetEndPoint(0).Z - location.GetEndPoint(0).Z
                Dim trans As Transform = Transform.CreateTranslation(New XYZ(0, 0, dz))
                Dim newCurve As Curve = location.CreateTransformed(trans)
                Dim result As SetComparisonResult = newCurve.Intersect(e.AsCurve())
                If result = SetComparisonResult.Equal Then
                    bIntersect = True
                    Exit For
                End If
            Next
            If bIntersect Then
                Dim thickness As Double = b.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble()
                Dim offset As Double = b.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble()
                elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).Set(b.Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId())
                ' The base offset is the raft bottom relative to its level and the height is the
                ' raft thickness, so the wall spans exactly the raft's side.
                elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).Set(offset - thickness)
                elem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(thickness)
                Dim idStr As String = RevitDBOClass.GetProperValue(b, doc, "侧壁防水ID集合")
                If idStr Is Nothing Then idStr = ""
                ' Rebuilds the id list from the stored string, dropping empty entries and ids
                ' whose element no longer exists. A non-numeric entry makes CInt throw, and
                ' nothing here catches it.
                Dim ss() As String = idStr.Split(";"c)
                Dim ids As New List(Of ElementId)
                For Each s As String In ss
                    If s = "" Then
                        Continue For
                    End If
                    Dim id As New ElementId(CInt(s))
                    Dim e1 As Element = doc.GetElement(id)
                    If e1 Is Nothing Then
                        Continue For
                    End If
                    ids.Add(e1.Id)
                Next
                idStr = ""
                For i = 0 To ids.Count - 1
                    idStr += ids(i).ToString
                    If i <> ids.Count - 1 Then
                        idStr += ";"
                    End If
                Next
                ' The separator is added only when earlier ids survived, so the result never
                ' starts with ';'. For example, stored "101;;205" with 205 deleted becomes "101;"
                ' followed by the new id.
                If ids.Count > 0 Then idStr += ";"
                idStr += elem.Id.ToString
                RevitDBOClass.SetProperValue(b, doc, "侧壁防水ID集合", idStr)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Creates brick-mould walls along a foundation's plan outline. It first derives the level,
    ''' height and base offset for each kind of element. Then, inside one transaction, it reports an
    ''' existing mould for className as a duplicate, reports unsupported or sloped edges, offsets
    ''' each loop by half the wall width and builds one wall per curve. Returns Nothing for the
    ''' reported cases, an empty list when data extraction fails, and otherwise the walls created.
    ''' </summary>
    Public Shared Function NewZM_ForBase(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal doc As Document, ByVal elem As Element, ByVal type As WallType, ByVal className As String, ByRef crs As List(Of CheckResult)) As List(Of Element)
        Dim walls As New List(Of Element)
        Dim levelId As ElementId = Nothing
        Dim height As Double = 0
        Dim baseOffset As Double = 0
        ' Floors: the 标高 parameter gives the level, the thickness gives the height, and the top
        ' offset minus the thickness gives the bottom offset. Offset 0 and thickness 1.2 give a
        ' baseOffset of -1.2.
        If TypeOf elem Is Floor Then
            levelId = GetElemParameter(elem, "标高").AsElementId
            height = elem.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble
            baseOffset = elem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble - height
        ElseIf RevitVersionClass.IsWallFoundation(elem) OrElse TypeOf elem Is Wall Then
            levelId = RevitFloorClass.GetFloorLevels(doc)(0).Id
            Dim faceUp As PlanarFace = GetUFaceFromInstance(doc, app, elem)(0)
            Dim faceDown As PlanarFace = GetDFaceFromInstance(doc, app, elem)(0)
            height = faceUp.Origin.Z - faceDown.Origin.Z
            baseOffset = faceDown.Origin.Z - CType(doc.GetElement(levelId), Level).Elevation
        ElseIf TypeOf elem Is FamilyInstance Then
            ' Framing uses 参照标高. A geometry failure shows a message and returns the list, which is
            ' still empty.
            If elem.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_StructuralFraming) Then
                levelId = GetElemParameter(elem, "参照标高").AsElementId
                Try
                    Dim faceUp As PlanarFace = GetUFaceFromInstance(doc, app, elem)(0)
                    Dim faceDown As PlanarFace = GetDFaceFromInstance(doc, app, elem)(0)
                    height = faceUp.Origin.Z - faceDown.Origin.Z
                    baseOffset = faceDown.Origin.Z - CType(doc.GetElement(levelId), Level).Elevation
                Catch ex As Exception
                    MsgBox("构件:" & elem.Id.ToString & " 获取数据出错。", MsgBoxStyle.OkOnly, "提示：")
                    Return walls
                End Try
            ElseIf elem.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_StructuralFoundation) Then
                Try
                    levelId = GetElemParameter(elem, "标高").AsElementId
                    Dim faceUp As PlanarFace = GetUFaceFromInstance(doc, app, elem)(0)
                    Dim faceDown As PlanarFace = GetDFaceFromInstance(doc, app, elem)(0)
                    Dim typeId As ElementId = elem.GetTypeId
                    Dim elemType As Element = doc.GetElement(typeId)
                    ' Uses the family's labelled height dimension, read from the type's parameter,
                    ' when one exists; without such a label it uses the face-to-face height.
                    Dim dimName As String = GetDHeightDimensionName(doc, CType(elemType, FamilySymbol))
                    If dimName <> "" Then
                        height = GetElemParameter(elemType, dimName).AsDouble
                    Else
                        height = faceUp.Origin.Z - faceDown.Origin.Z
                    End If
                    ' An unset level (id value -1) is replaced by the level nearest the bottom
                    ' face. With levels at 0 and -4.5 and the bottom at -4.0, the distances are
                    ' 4.0 and 0.5, so -4.5 wins and baseOffset is 0.5.
                    If levelId.IntegerValue = -1 Then
                        Dim levels As List(Of Level) = RevitFloorClass.GetFloorLevels(doc)
                        Dim minDist As Double = Double.MaxValue
                        Dim nearLevel As Level = Nothing
                        For Each lv As Level In levels
                            If Math.Abs(lv.Elevation - faceDown.Origin.Z) < minDist Then
                                minDist = Math.Abs(lv.Elevation - faceDown.Origin.Z)
                                nearLevel = lv
                            End If
                        Next
                        levelId = nearLevel.Id
                    End If
                    baseOffset = faceDown.Origin.Z - CType(doc.GetElement(levelId), Level).Elevation
                Catch ex As Exception
                    MsgBox("构件:" & elem.Id.ToString & " 获取数据出错。", MsgBoxStyle.OkOnly, "提示：")
                    Return walls
                End Try
            ElseIf elem.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_StructuralColumns) Then
                ' Columns read 底部标高 and fall back to 标高 when it is unset.
                levelId = GetElemParameter(elem, "底部标高").AsElementId
                If levelId.IntegerValue = -1 Then
                    levelId = GetElemParameter(elem, "标高").AsElementId
                End If
                Try
                    height = GetElemParameter(elem, "长度").AsDouble
                    ' A zero 长度 falls back to the face difference. If that also fails, a message
                    ' is shown but the method continues with height 0.
                    If height = 0 Then
                        Try
                            Dim faceUp As PlanarFace = GetUFaceFromInstance(doc, app, elem)(0)
                            Dim faceDown As PlanarFace = GetDFaceFromInstance(doc, app, elem)(0)
                            height = faceUp.Origin.Z - faceDown.Origin.Z
                        Catch ex1 As Exception
                            MsgBox("构件:" & elem.Id.ToString & " 获取数据出错。", MsgBoxStyle.OkOnly, "提示：")
                        End Try
                    End If
                    baseOffset = GetElemParameter(elem, "底部偏移").AsDouble
                Catch ex As Exception
                    MsgBox("构件:" & elem.Id.ToString & " 获取数据出错。", MsgBoxStyle.OkOnly, "提示：")
                    Return walls
                End Try
            End If
        ElseIf elem.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_GenericModel) And TypeOf elem Is DirectShape Then
            levelId = RevitFloorClass.GetElemFloor(doc, elem).Id
            Try
                Dim faceUp As PlanarFace = GetUFaceFromInstance(doc, app, elem)(0)
                Dim faceDown As PlanarFace = GetDFaceFromInstance(doc, app, elem)(0)
                height = faceUp.Origin.Z - faceDown.Origin.Z
                baseOffset = faceDown.Origin.Z - CType(doc.GetElement(levelId), Level).Elevation
            Catch ex As Exception
                MsgBox("构件:" & elem.Id.ToString & " 获取数据出错。", MsgBoxStyle.OkOnly, "提示：")
                Return walls
            End Try
        ElseIf elem.Category.Id.IntegerValue = -2001392 Then
            Try
                Dim faceUp As PlanarFace = GetUFaceFromInstance(doc, app, elem)(0)
                Dim faceDown As PlanarFace = GetDFaceFromInstance(doc, app, elem)(0)
                Dim levels As List(Of Level) = RevitFloorClass.GetFloorLevels(doc)
                Dim minDist As Double = Double.MaxValue
                Dim nearLevel As Level = Nothing
                For Each lv As Level In levels
                    If Math.Abs(lv.Elevation - faceDown.Origin.Z) < minDist Then
                        minDist = Math.Abs(lv.Elevation - faceDown.Origin.Z)
                        nearLevel = lv
                    End If
                Next
                levelId = nearLevel.Id
                height = faceUp.Origin.Z - faceDown.Origin.Z
                baseOffset = faceDown.Origin.Z - CType(doc.GetElement(levelId), Level).Elevation
            Catch ex As Exception
                MsgBox("构件:" & elem.Id.ToString & " 获取数据出错。", MsgBoxStyle.OkOnly, "提示：")
                Return walls
            End Try
        End If

        ' Each early exit below commits before returning, and the Finally commits any transaction
        ' still open. So a reported exit keeps the walls that earlier loops already created, and
        ' walls made before an exception are kept too.
        Dim trans As New Transaction(doc, "Everything")
        Try
            trans.Start()
            ' GetBaseData finds a live element owned by this host under className & "ID集合";
            ' finding one stops the whole placement.
            Dim matchId As ElementId = GetBaseData(doc, elem, className)
            If matchId IsNot Nothing Then
                Dim cr As New CheckResult
                cr.FailReason = "重复布置砖模"
                cr.FunctionName = "布置砖模"
                cr.ElemID = elem.Id.ToString
                cr.ProcessingMode = "已布置砖模，不再布置新砖模，请核查模型进行调整后重新布置。"
                crs.Add(cr)
                trans.Commit()
                Return Nothing
            End If
            ' The host's plan edge loops. A Nothing entry in the converted array is reported below
            ' as an edge shape that cannot be walled.
            Dim edgeArrArr As EdgeArrayArray = GetPmEdgeArrArrFromInstance(doc, app, elem, -1)
            Dim curveArrArr As CurveArrArray = EdgeArrArrToCurveArrArrEx(edgeArrArr)
            ' Only elements whose exact type is Floor take this path. Their outer rings from
            ' GetBoardFloorHoleWithRingCurveArray replace the edge loops, and the holes returned
            ' with them are not walled.
            If elem.GetType Is GetType(Floor) Then
                Dim w As New CreationClass
                Dim floorHoles = w.GetBoardFloorHoleWithRingCurveArray(doc, app, elem, False)
                If floorHoles Is Nothing OrElse floorHoles.Count = 0 Then
                    Return Nothing
                End If
                curveArrArr = New CurveArrArray
                For Each fh In floorHoles
                    Dim fl As CurveArray = fh.floor
                    curveArrArr.Append(fl)
                Next
            End If
            Dim ids As New List(Of ElementId)
            Dim idStr As String = ""
            Dim index As Integer = 0
            For Each curveArr As CurveArray In curveArrArr
                ' Every loop is checked for Nothing before any wall is created.
                If curveArr Is Nothing Then
                    Dim cr As New CheckResult
                    cr.FailReason = "边线不支持生成砖模"
                    cr.FunctionName = "布置砖模"
                    cr.ProcessingMode = "不支持边线存在椭圆线和样条曲线布置砖模，请结合手算进行计算。"
                    cr.ElemID = elem.Id.ToString
                    crs.Add(cr)
                    trans.Commit()
                    Return Nothing
                End If
            Next
            For Each curveArr As CurveArray In curveArrArr
                For Each cur As Curve In curveArr
                    ' Only Line and Arc edges can be offset and walled; any other edge ends the
                    ' run with a report.
                    If cur.GetType IsNot GetType(Line) AndAlso cur.GetType IsNot GetType(Arc) Then
                        Dim cr As New CheckResult
                        cr.FailReason = "边线不支持生成砖模"
                        cr.FunctionName = "布置砖模"
                        cr.ProcessingMode = "不支持边线存在椭圆线和样条曲线布置砖模，请结合手算进行计算。"
                        cr.ElemID = elem.Id.ToString
                        crs.Add(cr)
                        trans.Commit()
                        Return Nothing
                    End If
                    ' Endpoints whose heights differ by more than 0.0001 ft mark a sloped edge,
                    ' which is rejected here.
                    If Math.Abs(cur.GetEndPoint(0).Z - cur.GetEndPoint(1).Z) > 0.0001 Then
                        Dim cr As New CheckResult
                        cr.FailReason = "基础底面有斜度"
                        cr.FunctionName = "布置砖模"
                        cr.ElemID = elem.Id.ToString
                        cr.ProcessingMode = "基础边非垂直面，不支持自动或手选布置砖模，请使用按面布置斜面砖模。"
                        crs.Add(cr)
                        trans.Commit()
                        Return Nothing
                    End If
                Next
                Dim scaleArr As New CurveArray
                ' Offsetting by half the wall width moves the wall's centre line so that one face
                ' lies on the foundation edge. A type narrower than 2·FS_WIDTH + 0.001 is centred
                ' on the edge instead. Width 0.8 gives an offset of 0.4; width 0.01 gives 0.
                Dim offset As Double = type.Width / 2
                If type.Width < FS_WIDTH * 2 + 0.001 Then
                    offset = 0
                End If
                ' index tracks the loop being processed, so curveArrArr(index) is the same loop as
                ' curveArr. Its orientation flag from PloygonSN is passed to ScaleCurvesEx
                ' together with the offset.
                Dim bSN As Boolean = GeometryMath.PloygonSN(curveArrArr(index))
                scaleArr = GeometryMath.ScaleCurvesEx(curveArr, offset, bSN)
                ' A failed offset ends the method; the walls already made for earlier loops are
                ' kept and returned.
                If scaleArr Is Nothing OrElse scaleArr.Size = 0 Then
                    trans.Commit()
                    Return walls
                End If
                For Each cur As Curve In scaleArr
                    ' Creates one wall per offset curve on the derived level, with the derived
                    ' height and base offset. The two True arguments are flip and structural; the
                    ' structural-significance parameter is cleared afterwards.
                    Dim newWall As Wall = Wall.Create(doc, cur, type.Id, levelId, height, baseOffset, True, True)
                    If newWall IsNot Nothing Then
                        walls.Add(newWall)
                        ids.Add(newWall.Id)
                        newWall.Parameter(BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).Set(0)
                        If idStr <> "" Then
                            idStr += ";"
                        End If
                        idStr += CStr(newWall.Id.IntegerValue)
                    End If
                Next
                index += 1
            Next
            trans.Commit()
        Catch ex As Exception
            ' The message is the only report. Walls already created stay in the list and are
            ' committed by the Finally.
            MsgBox("构件ID：" & elem.Id.IntegerValue.ToString & " 布置砖模时，发生异常。", MsgBoxStyle.OkOnly, "错误：")
        Finally
            If trans.HasStarted Then
                trans.Commit()
            End If
        End Try
        Return walls
    End Function

    ''' <summary>
    ''' Builds an excavation solid from a closed sketched outline. The bottom profile is the outline
    ''' widened by the work-face width, and the top profile is widened further by the slope run. A
    ''' blend family built from the two is placed so that its bottom sits at the form's excavation
    ''' elevation. Form values are in millimetres and are divided by 304.8 to give feet.
    ''' </summary>
    Public Shared Sub NewTfForCurveArr(ByVal revit As ExternalCommandData, ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal TfForm As BaseTFForm, ByVal curveArr As CurveArray)
        ' The excavation depth and the work-face width in feet. k starts at the work-face width
        ' and grows by the slope run below.
        Dim heightDC = BaseTFForm.m_JKKW_H / 304.8
        Dim widthGZMK = BaseTFForm.m_GZMK / 304.8
        Dim k = BaseTFForm.m_GZMK / 304.8

        Dim bSN = GeometryMath.PloygonSN(curveArr)

        Dim curveArr1 As New CurveArray
        ' GetExtendCurveArray takes its distance in millimetres, so the value in feet is
        ' multiplied back by 304.8.
        curveArr1 = RevitCXConversionLib.TransformGraphy.GetExtendCurveArray(curveArr, widthGZMK * 304.8)
        If curveArr1 Is Nothing OrElse curveArr1.Size = 0 Then
            TfForm.WindowState = System.Windows.Forms.FormWindowState.Normal
            Return
        End If
        ' The slope applies only when the depth exceeds the slope start height m_QPGD. m_FPXS has
        ' the form "a:b" and leg is a/b, so "1:0.5" gives leg 2 and a 3 ft depth adds a 1.5 ft
        ' run. A value without ':' makes the index into strs2 throw.
        If heightDC > TfForm.m_QPGD / 304.8 Then
            Dim strs As String
            strs = BaseTFForm.m_FPXS
            Dim strs2() As String = strs.Split(":")
            Dim leg As Double = CDbl(strs2(0)) / CDbl(strs2(1))
            k += heightDC / leg
        Else
            ' Below the start height only 0.001 ft is added, which gives practically vertical
            ' sides.
            k += 0.001
        End If
        Dim curveArr2 As New CurveArray
        curveArr2 = RevitCXConversionLib.TransformGraphy.GetExtendCurveArray(curveArr, k * 304.8)
        If curveArr2 Is Nothing OrElse curveArr2.Size = 0 Then
            Return
        End If

        ' Both profiles are shifted so that this centre becomes the family origin, and the
        ' instance is later placed back at it. The top profile is also raised by the depth.
        Dim sV As XYZ = GeometryMath.GetCenterPtForCurveArr(curveArr1)


        'ceate solid
        Dim curvearrMKTrans As New CurveArray
        Dim curvearrFPTrans As New CurveArray
        For Each cur As Curve In curveArr1
            Dim transXY As Transform = Transform.CreateTranslation(New XYZ(-sV.X, -sV.Y, 0))
            Dim newCurve As Curve = cur.CreateTransformed(transXY)
            curvearrMKTrans.Append(newCurve)
        Next
        For Each cur As Curve In curveArr2
            Dim transXY As Transform = Transform.CreateTranslation(New XYZ(-sV.X, -sV.Y, heightDC))
            Dim newCurve As Curve = cur.CreateTransformed(transXY)
            curvearrFPTrans.Append(newCurve)
        Next
        Dim curTime As Date = Date.Now
        ' The family name suffix joins the month, day, hour, minute and second with no separators,
        ' so 3 March 14:05:09 gives "331459". Different times can produce the same string, and
        ' NewTfFamily then replaces the family with that name.
        Dim curString As String = curTime.Month & curTime.Day & curTime.Hour & curTime.Minute & curTime.Second
        ' dch 0 gives a single blend, and True names the new family type JKKW.
        Dim family = NewTfFamily(doc, app, curvearrMKTrans, curvearrFPTrans, heightDC, 0, curString, "", True)
        If family Is Nothing Then
            Return
        End If

        Dim ls = GetFamilySymbols(family)
        Dim type As FamilySymbol = ls.Item(0)

        Dim trans2 As New Transaction(doc, "Everything")
        trans2.Start()
        ' The insertion height. m_DBG is read as metres (multiplied by 1000 and divided by 304.8
        ' to get feet), then the bottom profile's own Z is subtracted, so the solid's bottom lands
        ' at that elevation. "-3.5" gives about -11.48 ft.
        Dim middleZ = CDbl(TfForm.m_DBG) * 1000 / 304.8 - curvearrMKTrans.Item(0).GetEndPoint(0).Z
        sV = New XYZ(sV.X, sV.Y, middleZ)
        ' A symbol must be active before instances of it can be placed.
        If type.IsActive = False Then
            type.Activate()
        End If
        Dim f As FamilyInstance = doc.Create.NewFamilyInstance(sV, type, StructuralType.UnknownFraming)

        If Not f Is Nothing Then
            ' The properties go on the type. 所属构件 is left empty because a sketched excavation has
            ' no host.
            RevitDBOClass.AddProperty(type, RevitDBOClass.GetEntity("土方", doc, Nothing, ""))
            RevitDBOClass.SetProperValue(type, doc, "构件类型", "基坑开挖")
            RevitDBOClass.SetProperValue(type, doc, "基础工作面宽", CStr(BaseTFForm.m_GZMK))
            RevitDBOClass.SetProperValue(type, doc, "土方放坡系数", BaseTFForm.m_FPXS)
            RevitDBOClass.SetProperValue(type, doc, "放坡起点", CStr(TfForm.m_QPGD))
            RevitDBOClass.SetProperValue(type, doc, "所属构件", "")

        End If

        ' The sketched lines are deleted in the same transaction that places the solid.
        For Each id As ElementId In m_LineIds
            doc.Delete(id)
        Next
        trans2.Commit()
        TfForm.WindowState = System.Windows.Forms.FormWindowState.Normal
    End Sub


    ''' <summary>
    ''' Places an earthwork family for one foundation, or an excavation family when bJKKW is set. A
    ''' sloped base (IsSlopeBase) gets a frustum that continues its side slope up to ground level.
    ''' Any other base gets a height from CalcTfHeight, a bottom widened by the work face, and a top
    ''' widened by the work face plus the slope run. The new instance's id is stored on the host
    ''' under 土方ID集合, and problems are reported through cr.
    ''' </summary>
    Public Shared Sub NewTfForElem(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal TfForm As BaseTFForm, ByVal elem As Element, Optional ByVal bJKKW As Boolean = False, Optional ByRef cr As CheckResult = Nothing)
        ' An element with no 构件类型 value is skipped without a report.
        Dim elemType As String = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
        If elemType Is Nothing OrElse elemType = "" Then
            Return
        End If
        Dim trans As New Autodesk.Revit.DB.Transaction(doc, "CreateTF")


        ' An earthwork already owned by this host stops the run with a duplicate report in cr.
        Dim tfId As ElementId = GetBaseData(doc, elem, "土方")
        If tfId <> Nothing Then
            cr.FailReason = "重复布置基坑大开挖或土方"
            cr.ProcessingMode = "已布置土方，不再布置新土方，请核查模型进行调整后重新布置。"
            cr.ElemID = elem.Id.ToString
            Return
        End If

        Dim ls As New List(Of Element)
        Dim BaseCurveArr As New CurveArray, DCCurveArr As New CurveArray
        If IsSlopeBase(doc, app, elem, BaseCurveArr, DCCurveArr) Then
            ' dcWidth is the thickness of a cushion recorded on the host, or 0 when there is none.
            ' With a cushion, the bottom ring comes from the cushion's plan outline instead of the
            ' base's bottom face.
            Dim dcWidth As Double = GetDcWidth(doc, elem)
            Dim BCurveArr As CurveArray
            If dcWidth <> 0 Then
                BCurveArr = CalcTfDCurrveArr(doc, elem)
            Else
                BCurveArr = DCCurveArr
            End If
            ' The first closed loop is used when grouping finds any.
            Dim CurGroup = GeometryMath.GetCloseCurveArrEx(BCurveArr, True)
            If CurGroup.Size > 0 Then
                BCurveArr = CurGroup(0)
            End If
            ' The names cross over: bcAry holds bottom-face vertices, tfAry top-face vertices, and
            ' dcAry the cushion or bottom vertices. Each vertex is the start point of one curve.
            Dim bcAry As New List(Of XYZ)
            Dim tfAry As New List(Of XYZ)
            Dim dcAry As New List(Of XYZ)
            For Each curve As Curve In DCCurveArr
                bcAry.Add(curve.GetEndPoint(0))
            Next
            For Each curve As Curve In BaseCurveArr
                tfAry.Add(curve.GetEndPoint(0))
            Next
            For Each curve As Curve In BCurveArr
                dcAry.Add(curve.GetEndPoint(0))
            Next
            Dim dcxy As New List(Of XYZ), bcxy As New List(Of XYZ)
            ' For each bottom vertex, the nearest top vertex gives the side edge l. l2 is the
            ' vertical rise of that edge, and bl = slant length / rise. Bottom (0,0,0) and top
            ' (1,0,2) give l ≈ 2.236, l2 = 2 and bl ≈ 1.118.
            For Each dc As XYZ In bcAry
                Dim maxL As Double = Double.MaxValue
                Dim maxLt As XYZ = Nothing
                For Each tf As XYZ In tfAry
                    If dc.DistanceTo(tf) < maxL Then
                        maxL = dc.DistanceTo(tf)
                        maxLt = tf
                    End If
                Next
                Dim l As Line = Line.CreateBound(dc, maxLt)
                Dim l2 As Line = Line.CreateBound(dc, New XYZ(dc.X, dc.Y, maxLt.Z))
                ' Ground elevation from the form, converted from millimetres to feet.
                Dim minZ = TfForm.m_DPBG / 304.8
                Dim bl As Double = l.Length / l2.Length
                ' With a cushion, the edge direction is applied from the nearest cushion vertex
                ' over a slant length of rise·bl. Because the direction's Z part is 1/bl, the
                ' point climbs exactly to ground. With the example edge above and a rise of 3, the
                ' shift is (1.5, 0, 3).
                If dcWidth <> 0 Then
                    Dim dir As XYZ = l.Direction
                    Dim maxL2 As Double = Double.MaxValue
                    Dim maxLt2 As XYZ = Nothing
                    For Each dc2 As XYZ In dcAry
                        If dc.DistanceTo(dc2) < maxL2 Then
                            maxL2 = dc.DistanceTo(dc2)
                            maxLt2 = dc2
                        End If
                    Next
                    Dim l3 As Line = Line.CreateBound(maxLt2, New XYZ(maxLt2.X, maxLt2.Y, minZ))
                    dcxy.Add(maxLt2 + dir * (l3.Length * bl))
                    bcxy.Add(maxLt2)
                Else
                    ' Without a cushion the edge itself is extended: h2 is the slant length needed
                    ' to reach ground minus the edge's existing length. With ground 6 above the
                    ' vertex and the example edge above, h2 is 6 / 0.894 − 2.236 ≈ 4.47.
                    Dim h2 As Double = (minZ - dc.Z) / (l2.Length / l.Length) - l.Length
                    Dim l4 = GeometryMath.ExtendCurve(l, h2, 1, -9999)
                    dcxy.Add(l4.GetEndPoint(1))
                    bcxy.Add(dc)
                End If
            Next
            ' d1 joins the ground-level points and d2 the bottom points into closed rings, with
            ' the last segment returning to the first point. Two coincident consecutive points
            ' would make Line.CreateBound throw.
            Dim d1 As New CurveArray, d2 As New CurveArray
            For i = 0 To dcxy.Count - 1
                If i = dcxy.Count - 1 Then
                    d1.Append(Line.CreateBound(dcxy.Item(i), dcxy.Item(0)))
                    d2.Append(Line.CreateBound(bcxy.Item(i), bcxy.Item(0)))
                Else
                    d1.Append(Line.CreateBound(dcxy.Item(i), dcxy.Item(i + 1)))
                    d2.Append(Line.CreateBound(bcxy.Item(i), bcxy.Item(i + 1)))
                End If
            Next

            ' The profiles are shifted in XY only, so they keep their absolute heights and the
            ' instance is placed at Z 0.
            Dim sV As XYZ = GeometryMath.GetCenterPtForCurveArr(d1)

            'ceate solid
            Dim curvearrMKTrans As New CurveArray
            Dim curvearrFPTrans As New CurveArray
            For Each cur As Curve In d2
                Dim transXY As Transform = Transform.CreateTranslation(New XYZ(-sV.X, -sV.Y, 0))
                Dim newCurve As Curve = cur.CreateTransformed(transXY)
                curvearrMKTrans.Append(newCurve)
            Next
            For Each cur As Curve In d1
                Dim transXY As Transform = Transform.CreateTranslation(New XYZ(-sV.X, -sV.Y, 0))
                Dim newCurve As Curve = cur.CreateTransformed(transXY)
                curvearrFPTrans.Append(newCurve)
            Next

            ' The suffix is the host id followed by its type, so running again for the same host
            ' replaces that host's family.
            Dim sn As String = elem.Id.IntegerValue
            Dim c As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
            sn += c
            ' The blend height runs from the bottom loop's first point up to ground; dch 0 gives a
            ' single blend.
            Dim family = NewTfFamily(doc, app, curvearrMKTrans, curvearrFPTrans, TfForm.m_DPBG / 304.8 - BCurveArr.Item(0).GetEndPoint(0).Z, 0, sn, "FP", bJKKW)
            If family Is Nothing Then
                Return
            End If
            Dim ls1 = GetFamilySymbols(family)
            Dim type As FamilySymbol = ls1.Item(0)


            ' This transaction starts only after NewTfFamily returns, because that method runs its
            ' own transaction on doc and Revit does not allow two to be open at once.
            trans.Start()
            Dim sV1 As New XYZ(sV.X, sV.Y, 0)
            If type.IsActive = False Then
                type.Activate()
            End If
            ' The type gets the storage entity for 基坑开挖 or 土方 before its properties are set.
            If bJKKW Then
                RevitDBOClass.AddProperty(type, RevitDBOClass.GetEntity("基坑开挖", doc, Nothing, ""))
            Else
                RevitDBOClass.AddProperty(type, RevitDBOClass.GetEntity("土方", doc, Nothing, ""))

            End If
            RevitDBOClass.SetProperValue(type, doc, "基础工作面宽", CStr(BaseTFForm.m_GZMK))
            RevitDBOClass.SetProperValue(type, doc, "土方放坡系数", BaseTFForm.m_FPXS)
            RevitDBOClass.SetProperValue(type, doc, "放坡起点", CStr(TfForm.m_QPGD))
            RevitDBOClass.SetProperValue(type, doc, "所属构件", CStr(elem.Id.IntegerValue))
            RevitDBOClass.SetProperValue(type, doc, "放坡起点深度", TfForm.m_QDSD)

            ' The instance is committed before its own properties are written in a new
            ' transaction.
            Dim f As FamilyInstance = doc.Create.NewFamilyInstance(sV1, type, StructuralType.UnknownFraming)
            trans.Commit()
            trans.Start()

            If Not f Is Nothing Then
                If bJKKW Then
                    RevitDBOClass.SetProperValue(f, doc, "构件类型", "基坑开挖")
                End If
                RevitDBOClass.SetProperValue(f, doc, "基础工作面宽", CStr(BaseTFForm.m_GZMK))
                RevitDBOClass.SetProperValue(f, doc, "土方放坡系数", BaseTFForm.m_FPXS)
                RevitDBOClass.SetProperValue(f, doc, "放坡起点", CStr(TfForm.m_QPGD))
                RevitDBOClass.SetProperValue(f, doc, "所属构件", CStr(elem.Id.IntegerValue))
                RevitDBOClass.SetProperValue(f, doc, "放坡起点深度", TfForm.m_QDSD)
                ' ls holds only this instance, so 土方ID集合 is overwritten with a single id.
                ' GetBaseData(doc, elem, "土方") later finds it through that key and the 所属构件 value
                ' set just above.
                ls.Add(f)
                Dim str As String = ""
                For Each fi1 As Element In ls
                    Dim fi As FamilyInstance = fi1
                    If str <> "" Then
                        str += ";"
                    End If
                    str += CStr(fi.Id.IntegerValue)
                Next
                RevitDBOClass.SetProperValue(elem, doc, "土方ID集合", str)
            End If
            trans.Commit()
        Else
            Try
                Dim height As Double = 0
                Dim dch As Double = 0
                ' height is the depth from ground, or from an overlapping excavation's bottom,
                ' down to the base. In the overlap case dch comes back as the lowered top
                ' elevation; otherwise it is set to ground level here.
                height = CalcTfHeight(doc, elem, TfForm.m_DPBG, TfForm.m_DBG, TfForm.m_QDSD, bJKKW, dch)
                If dch = 0 Then dch = TfForm.m_DPBG / 304.8
                ' A zero or negative depth means the bottom is above the excavation surface, so it
                ' is reported instead of built.
                If height < 0.0001 Then
                    If bJKKW Then
                        cr.FailReason = "大开挖底面高于开挖面"
                        cr.ElemID = elem.Id.ToString
                        cr.ProcessingMode = "开挖底面标高高于开挖面标高，不布置基坑大开挖，请核实基础底标高和开挖面标高后重新布置。"
                    Else
                        cr.FailReason = "坑槽土方开挖底面高于开挖面"
                        cr.ElemID = elem.Id.ToString
                        cr.ProcessingMode = "开挖底面标高高于开挖面标高，不布置坑槽土方，请核实基础底标高和开挖面标高后重新布置。"
                    End If
                    Return
                End If

                Dim curveArr As CurveArray
                ' When m_DBG is 基础下表面, the outline comes from the base even if a cushion exists.
                If TfForm.m_DBG = "基础下表面" Then
                    curveArr = CalcTfDCurrveArr(doc, elem, False)
                Else
                    curveArr = CalcTfDCurrveArr(doc, elem)
                End If
                Dim curGroup = GeometryMath.GetCloseCurveArrEx(curveArr, True)
                If curGroup.Size > 0 Then
                    curveArr = curGroup(0)
                End If
                ' In this path heightDC is the work-face width, not a depth. curveArr2 (the
                ' bottom) is widened by it, and curveArr1 (the top) by k, which is the work face
                ' plus the slope run.
                Dim heightDC = BaseTFForm.m_GZMK / 304.8
                Dim k = BaseTFForm.m_GZMK / 304.8
                Dim angleStr As String = ""

                Dim bottomZ As Double = 0
                Dim flsDC As New List(Of Floor)
                ' bottomZ takes the thickness of the first listed cushion that still exists; the
                ' loop exits after that one.
                Dim dcStr As String = RevitDBOClass.GetProperValue(elem, doc, "垫层ID集合")
                If Not dcStr Is Nothing Then
                    Dim ss() As String = dcStr.Split(";")
                    For Each s As String In ss
                        If s = "" Then
                            Continue For
                        End If
                        Dim id As New ElementId(CInt(s))
                        Dim dc As Floor = TryCast(doc.GetElement(id), Floor)
                        If Not dc Is Nothing Then
                            flsDC.Add(dc)
                        End If
                    Next
                    For Each fl In flsDC
                        Dim bl As Double = fl.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble
                        bottomZ += bl
                        Exit For
                    Next
                End If
                ' The cushion thickness is ignored when the slope starts at the cushion underside,
                ' for excavations, or for a numeric start depth. Otherwise the outline is moved
                ' vertically by that thickness through CurveArrVerticalToZUp.
                If TfForm.m_QDSD = "自垫层下表面" OrElse bJKKW OrElse IsNumeric(TfForm.m_QDSD) Then
                    bottomZ = 0
                Else
                    curveArr = GeometryMath.CurveArrVerticalToZUp(curveArr, bottomZ)
                End If
                ' When measuring from the base underside, the cushion thickness is taken off the
                ' height before dividing by leg: height 3, cushion 0.3 and leg 2 add 1.35. Below
                ' the start height no run is added, and angleStr GC selects the single-blend form
                ' in NewTfFamily when dch is not zero.
                If height > TfForm.m_QPGD / 304.8 Then
                    Dim strs As String
                    strs = BaseTFForm.m_FPXS
                    Dim strs2() As String = strs.Split(":")
                    Dim leg As Double = CDbl(strs2(0)) / CDbl(strs2(1))
                    If TfForm.m_QDSD = "自基础下表面" Then
                        k += (height - bottomZ) / leg
                    Else
                        k += height / leg
                    End If
                Else
                    angleStr = "GC"
                End If

                Dim bSN = GeometryMath.PloygonSN(curveArr)
                Dim curveArr1 As New CurveArray
                If elemType = "基础梁" Then
                    curveArr1 = RevitCXConversionLib.TransformGraphy.GetExtendCurveArray(curveArr, k * 304.8)
                Else
                    curveArr1 = RevitCXConversionLib.TransformGraphy.GetExtendCurveArray(curveArr, k * 304.8)
                End If
                If curveArr1 Is Nothing OrElse curveArr1.Size = 0 Then
                    Return
                End If
                Dim curveArr2 As New CurveArray
                If elemType = "基础梁" Then
                    curveArr2 = RevitCXConversionLib.TransformGraphy.GetExtendCurveArray(curveArr, heightDC * 304.8)
                Else
                    curveArr2 = RevitCXConversionLib.TransformGraphy.GetExtendCurveArray(curveArr, heightDC * 304.8)
                End If
                If curveArr2 Is Nothing OrElse curveArr2.Size = 0 Then
                    Return
                End If
                Dim sV As XYZ = GeometryMath.GetCenterPtForCurveArr(curveArr2)


                'ceate solid
                Dim curvearrMKTrans As New CurveArray
                Dim curvearrFPTrans As New CurveArray
                trans.Start()
                If bJKKW Then
                    For Each cur As Curve In curveArr2
                        ' The bottom ring is placed at the absolute height dch − height and the
                        ' top ring at dch, both moved to the origin in XY. dch 0 and height 5 put
                        ' the bottom at -5.
                        Dim newZ = dch - height - cur.GetEndPoint(0).Z
                        Dim zTrans = Transform.CreateTranslation(New XYZ(-sV.X, -sV.Y, newZ))
                        Dim newCurve As Curve = cur.CreateTransformed(zTrans)
                        curvearrMKTrans.Append(newCurve)
                    Next
                    For Each cur As Curve In curveArr1
                        Dim newZ = dch - cur.GetEndPoint(0).Z
                        Dim zTrans = Transform.CreateTranslation(New XYZ(-sV.X, -sV.Y, newZ))
                        Dim newCurve As Curve = cur.CreateTransformed(zTrans)
                        curvearrFPTrans.Append(newCurve)
                    Next

                Else
                    For Each cur As Curve In curveArr2
                        Dim newZ = dch - height - cur.GetEndPoint(0).Z
                        ' When measuring from the base underside, both rings are raised by the
                        ' cushion thickness.
                        If TfForm.m_QDSD = "自基础下表面" Then
                            newZ = newZ + bottomZ
                        End If
                        Dim zTrans = Transform.CreateTranslation(New XYZ(-sV.X, -sV.Y, newZ))
                        Dim newCurve As Curve = cur.CreateTransformed(zTrans)
                        curvearrMKTrans.Append(newCurve)
                    Next
                    For Each cur As Curve In curveArr1
                        Dim newZ = dch - cur.GetEndPoint(0).Z
                        If TfForm.m_QDSD = "自基础下表面" Then
                            newZ = newZ + bottomZ
                        End If
                        Dim zTrans = Transform.CreateTranslation(New XYZ(-sV.X, -sV.Y, newZ))
                        Dim newCurve As Curve = cur.CreateTransformed(zTrans)
                        curvearrFPTrans.Append(newCurve)
                    Next
                End If
                trans.Commit()
                Dim sn As String = elem.Id.IntegerValue
                Dim c As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
                sn += c
                ' bottomZ is passed as dch, so a non-zero cushion thickness without GC produces a
                ' two-part blend.
                Dim family = NewTfFamily(doc, app, curvearrMKTrans, curvearrFPTrans, height, bottomZ, sn, angleStr, bJKKW)
                If family Is Nothing Then
                    Return
                End If
                Dim ls1 = GetFamilySymbols(family)
                Dim type As FamilySymbol = ls1.Item(0)


                trans.Start()
                Dim sV1 As New XYZ(sV.X, sV.Y, 0)
                If type.IsActive = False Then
                    type.Activate()
                End If
                If bJKKW Then
                    RevitDBOClass.AddProperty(type, RevitDBOClass.GetEntity("基坑开挖", doc, Nothing, ""))
                Else
                    RevitDBOClass.AddProperty(type, RevitDBOClass.GetEntity("土方", doc, Nothing, ""))
                End If
                RevitDBOClass.SetProperValue(type, doc, "基础工作面宽", CStr(BaseTFForm.m_GZMK))
                RevitDBOClass.SetProperValue(type, doc, "土方放坡系数", BaseTFForm.m_FPXS)
                RevitDBOClass.SetProperValue(type, doc, "放坡起点", CStr(TfForm.m_QPGD))
                RevitDBOClass.SetProperValue(type, doc, "所属构件", CStr(elem.Id.IntegerValue))
                RevitDBOClass.SetProperValue(type, doc, "放坡起点深度", TfForm.m_QDSD)
                ' In this path the soil class is stored on the type only.
                RevitDBOClass.SetProperValue(type, doc, "土壤类别", BaseTFForm.m_TRLB)

                Dim f As FamilyInstance = doc.Create.NewFamilyInstance(sV1, type, StructuralType.UnknownFraming)

                trans.Commit()
                trans.Start()
                If Not f Is Nothing Then
                    If bJKKW Then
                        RevitDBOClass.SetProperValue(f, doc, "构件类型", "基坑开挖")
                    End If
                    RevitDBOClass.SetProperValue(f, doc, "基础工作面宽", CStr(BaseTFForm.m_GZMK))
                    RevitDBOClass.SetProperValue(f, doc, "土方放坡系数", BaseTFForm.m_FPXS)
                    RevitDBOClass.SetProperValue(f, doc, "放坡起点", CStr(TfForm.m_QPGD))
                    RevitDBOClass.SetProperValue(f, doc, "所属构件", CStr(elem.Id.IntegerValue))
                    RevitDBOClass.SetProperValue(f, doc, "放坡起点深度", TfForm.m_QDSD)
                    ls.Add(f)
                    Dim str As String = ""
                    For Each fi1 As Element In ls
                        Dim fi As FamilyInstance = fi1
                        If str <> "" Then
                            str += ";"
                        End If
                        str += CStr(fi.Id.IntegerValue)
                    Next
                    RevitDBOClass.SetProperValue(elem, doc, "土方ID集合", str)
                End If
                trans.Commit()
            Catch ex As Exception
                MsgBox("构件ID：" & elem.Id.IntegerValue.ToString & " 布置土方时，发生异常。", MsgBoxStyle.OkOnly, "错误：")
            Finally
                ' The Finally commits whatever transaction is still open, including after the
                ' Catch.
                If trans.HasStarted Then
                    trans.Commit()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 计算土方高度
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <param name="DPBG"></param>
    ''' <param name="DBG"></param>
    ''' <param name="QDSD"></param>
    ''' <param name="bJKKW"></param>
    ''' <returns></returns>
    Private Shared Function CalcTfHeight(ByVal doc As Document, ByVal elem As Element,
                                         ByVal DPBG As Double, ByVal DBG As String, ByVal QDSD As String,
                                         ByVal bJKKW As Boolean, ByRef TopZ As Double) As Double
        ' The depth is ground (DPBG, in millimetres) minus the base's bottom face. It may be cut
        ' short by an overlapping excavation or replaced by a numeric depth from DBG or QDSD,
        ' given in metres. TopZ returns the lowered top when an overlap shortens the depth.
        Dim height As Double
        Dim baseFace As Double = 0
        ' When there is no bottom face, a message is shown and the depth is 0, which the caller
        ' treats as nothing to build.
        Dim fs As List(Of PlanarFace) = GetDFaceFromInstance(doc, doc.Application, elem)
        If Not fs Is Nothing AndAlso fs.Count <> 0 Then
            baseFace = fs(0).Origin.Z
        Else
            MsgBox("布置土方异常。", vbOKOnly, "提示：")
            Return 0
        End If
        height = DPBG / 304.8 - baseFace
        '如果垫层存在，加上垫层的厚度
        Dim dcHeight As Double = 0
        ' dcHeight is the thickness of the first listed cushion, or 0 when there is none.
        Dim flsDC As New List(Of Floor)
        Dim dcStr As String = ""
        dcStr = RevitDBOClass.GetProperValue(elem, doc, "垫层ID集合")
        If Not dcStr Is Nothing Then
            Dim ss() As String = dcStr.Split(";")
            For Each s As String In ss
                If s = "" Then
                    Continue For
                End If
                Dim id As New ElementId(CInt(s))
                Dim dc As Floor = TryCast(doc.GetElement(id), Floor)
                If Not dc Is Nothing Then
                    flsDC.Add(dc)
                End If
            Next
            For Each f In flsDC
                Dim bl As Double = f.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble
                dcHeight += bl
                Exit For
            Next
        End If

        Dim c As String = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
        If c Is Nothing OrElse c = "" Then
            Return 0
        End If

        Dim resultHeight = height
        If height > 0 Then
            ' A solid built from the element with an extent of height + 1 along +Z finds existing
            ' 基坑开挖 or 土方 elements above the base, excluding the base itself.
            Dim solidBase As Solid = GeometryClass.CreateSolidFormElem(doc, elem, height + 1, -1, New XYZ(0, 0, 1))
            Dim elems1 As IList(Of Element) = Nothing
            RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, solidBase, elems1, Nothing)
            Dim lsJK = New List(Of Element)
            For Each e In elems1
                If e.Id = elem.Id Then
                    Continue For
                End If
                Dim cc As String = RevitDBOClass.GetProperValue(e, doc, "构件类型")
                If cc = "基坑开挖" OrElse cc = "土方" Then
                    lsJK.Add(e)
                End If
            Next
            ' Earthworks only: an existing excavation limits the depth to the gap between the two
            ' bottoms. This applies when its bottom outline covers over 95% of the base's bottom
            ' area (first union block of the overlay) and its bottom is more than 0.001 higher.
            ' The smallest such depth wins.
            If Not bJKKW Then
                Dim lcs = TransformGraphy.TransformCurveArrayToLineArcCollection(GeometryClass.EdgeArrToCurveArr(fs(0).EdgeLoops(0)))
                Dim grBase As CadLib.GraphicsBlock = Nothing
                Graphics2D.GetGraphyByObjCol(lcs, grBase)
                If Not grBase Is Nothing Then
                    For Each elem1 In lsJK
                        Dim baseFaceJK As Double = 0
                        Dim fsJK As List(Of PlanarFace) = GetDFaceFromInstance(doc, doc.Application, elem1)
                        If Not fsJK Is Nothing AndAlso fsJK.Count <> 0 Then
                            baseFaceJK = fsJK(0).Origin.Z
                        Else
                            MsgBox("布置土方异常。", vbOKOnly, "提示：")
                            Return 0
                        End If
                        Dim lcsJK = TransformGraphy.TransformCurveArrayToLineArcCollection(GeometryClass.EdgeArrToCurveArr(fsJK(0).EdgeLoops(0)))
                        Dim grBaseJK As CadLib.GraphicsBlock = Nothing
                        Graphics2D.GetGraphyByObjCol(lcsJK, grBaseJK)
                        Dim grs As CadLib.UnionBlock() = Nothing
                        If Not grBaseJK Is Nothing Then
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, grBase, grBaseJK, grs)
                        End If
                        If Not grs Is Nothing AndAlso grs(0).CalcArea() > grBase.CalcArea() * 0.95 Then
                            If baseFaceJK - baseFace > 0.001 Then
                                height = baseFaceJK - baseFace
                            End If
                            resultHeight = Math.Min(resultHeight, height)
                        End If
                    Next
                End If

            End If

            ' When the depth was shortened, TopZ = baseFace + resultHeight. Ground 0, a base
            ' bottom at -10 and a depth of 4 give TopZ -6.
            If Math.Abs(DPBG / 304.8 - baseFace - resultHeight) > 0.001 Then
                TopZ = DPBG / 304.8 - (DPBG / 304.8 - baseFace - resultHeight)
            End If

        End If
        ' Excavations add the cushion thickness when DBG is 垫层下表面. Any DBG other than empty or the
        ' two face keywords is parsed as metres, and the depth becomes ground minus that
        ' elevation: ground 0 and "-5" give about 16.4 ft. A non-numeric value makes CDbl throw.
        If bJKKW Then
            If DBG = "垫层下表面" Then
                resultHeight += dcHeight
            End If
            If resultHeight < 0.0001 Then
                Return 0
            End If

            If DBG <> "" Then
                If DBG <> "基础下表面" AndAlso DBG <> "垫层下表面" Then
                    Dim h1 As Double = CDbl(DBG) * 1000 / 304.8
                    If h1 <> 0 Then
                        Return DPBG / 304.8 - h1
                    Else
                        Return resultHeight
                    End If
                End If
            End If
        Else
            ' Earthworks use QDSD the same way. Otherwise the cushion thickness is added to the
            ' depth.
            If QDSD <> "" AndAlso QDSD <> "自垫层下表面" AndAlso QDSD <> "自基础下表面" Then
                Dim h1 As Double = CDbl(QDSD) * 1000 / 304.8
                If h1 <> 0 Then
                    Return DPBG / 304.8 - h1
                Else
                    Return resultHeight
                End If
            End If
            If resultHeight + dcHeight < 0.001 Then
                Return 0
            End If
            resultHeight += dcHeight
        End If
        ' A depth under 0.001 ft is returned as 0.
        If resultHeight < 0.001 Then
            Return 0
        End If
        Return resultHeight
    End Function


    ''' <summary>
    ''' 是否为斜坡基础
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <param name="curveArr1"></param>
    ''' <param name="curveArr2"></param>
    ''' <returns></returns>
    Private Shared Function IsSlopeBase(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                  ByVal elem As Element, ByRef curveArr1 As CurveArray, ByRef curveArr2 As CurveArray) As Boolean
        ' Collects the outer-loop edges of the top faces into curveArr1 and those of the bottom
        ' faces into curveArr2. The base counts as sloped when both arrays have the same edge
        ' count and the top area exceeds the bottom by more than 1 square foot, so top 40 and
        ' bottom 36 give True. The arrays are filled whatever the result.
        Dim fsTop = GetUFaceFromInstance1(doc, app, elem)
        Dim fsBottom = GetDFaceFromInstance(doc, app, elem)
        Dim top As Double = 0
        Dim bottom As Double = 0
        For Each f In fsTop
            top += f.Area
            For Each e As Edge In f.EdgeLoops(0)
                curveArr1.Append(e.AsCurve)
            Next
        Next
        For Each f In fsBottom
            bottom += f.Area
            For Each e As Edge In f.EdgeLoops(0)
                curveArr2.Append(e.AsCurve)
            Next
        Next
        If curveArr1.Size = curveArr2.Size Then
            If top - bottom > 1 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 计算土方底curvearray
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Private Shared Function CalcTfDCurrveArr(ByVal doc As Document, ByVal elem As Element, Optional bDC As Boolean = True) As CurveArray
        ' Returns the plan outline of the first recorded cushion whose bounding-box height matches
        ' its thickness within 0.01 ft. It uses the element itself when there is no such cushion
        ' or bDC is False. Holes are left out.
        Dim elem1 As Element = elem
        Dim curveArr As New CurveArray
        Dim flsDC As New List(Of Floor)
        Dim dcStr As String = RevitDBOClass.GetProperValue(elem, doc, "垫层ID集合")
        If Not dcStr Is Nothing AndAlso bDC Then
            Dim ss() As String = dcStr.Split(";")
            For Each s As String In ss
                If s = "" Then
                    Continue For
                End If
                Dim id As New ElementId(CInt(s))
                Dim dc As Floor = TryCast(doc.GetElement(id), Floor)
                If Not dc Is Nothing Then
                    Dim bx As BoundingBoxXYZ = dc.BoundingBox(doc.GetElement(dc.OwnerViewId))
                    Dim bl As Double = dc.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble()
                    ' A box height that differs from the thickness rejects the cushion.
                    If Math.Abs(bx.Max.Z - bx.Min.Z - bl) > 0.01 Then
                        Continue For
                    End If
                    flsDC.Add(dc)
                End If
            Next
        End If
        If flsDC.Count > 0 Then
            elem1 = flsDC.Item(0)
        End If
        Dim holes As CurveArrArray = Nothing
        GetPmCurveArrFromFloor(doc, doc.Application, elem1, curveArr, holes, -1, False)

        Return curveArr
    End Function

    ''' <summary>
    ''' Applies the same cushion test as CalcTfDCurrveArr but keeps the thickness of the last
    ''' accepted cushion rather than the first; returns 0 when none qualifies.
    ''' </summary>
    Private Shared Function GetDcWidth(ByVal doc As Document, ByVal elem As Element) As Double
        Dim bl As Double = 0
        Dim dcStr As String = RevitDBOClass.GetProperValue(elem, doc, "垫层ID集合")
        If Not dcStr Is Nothing Then
            Dim ss() As String = dcStr.Split(";")
            For Each s As String In ss
                If s = "" Then
                    Continue For
                End If
                Dim id As New ElementId(CInt(s))
                Dim dc As Floor = TryCast(doc.GetElement(id), Floor)
                If Not dc Is Nothing Then
                    Dim bx As BoundingBoxXYZ = dc.BoundingBox(doc.GetElement(dc.OwnerViewId))
                    Dim t As Double = dc.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble()
                    If Math.Abs(bx.Max.Z - bx.Min.Z - t) > 0.01 Then
                        Continue For
                    End If
                    bl = t
                End If
            Next
        End If
        Return bl
    End Function

    Private Shared Function NewTfFamily(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                        ByVal curveArrayBottom As CurveArray, ByVal curveArrayTop As CurveArray,
  ByVal height As Double, ByVal dch As Double, ByVal Suffix As String, ByVal GCorFP As String, Optional ByVal bJKKW As Boolean = False) As Family
        ' Builds the earthwork family. It opens the CX土方.rfa template for the running Revit
        ' version, adds one or two blends in the material CX土方, and adds a JKKW or TF type. It
        ' then saves the family as TF<Suffix>.rfa, replaces any family of that name in doc, loads
        ' it and deletes the file. Returns Nothing if the template cannot be opened or the build
        ' fails.
        Dim famDoc As Document
        Try
            famDoc = app.OpenDocumentFile(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFA\" & doc.Application.VersionNumber & "\" & "CX土方.rfa")
        Catch ex As Exception
            MsgBox(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFT\" & doc.Application.VersionNumber & "中未找到‘公制常规模型.rft’文件 ", vbOKOnly, "提示")
            Return Nothing
        End Try
        Dim matId As ElementId = Nothing
        Dim Ls = New FilteredElementCollector(famDoc).OfClass(GetType(Material)).ToElements()
        ' The last material named CX土方 wins; if there is none, matId stays Nothing.
        For Each mat In Ls
            If CType(mat, Material).Name = "CX土方" Then
                matId = mat.Id
            End If
        Next
        Dim trans As New Transaction(famDoc, "Everything")
        Try
            trans.Start()
            ' dch 0: a single blend from the bottom profile to the top profile over the full
            ' height.
            If dch = 0 Then
                Dim BlendXYPlane As Plane = RevitLibIxreVik.RevitVersionClass.NewPlane(XYZ.BasisZ, XYZ.Zero)
                Dim sketchPlane As SketchPlane = SketchPlane.Create(famDoc, BlendXYPlane)

                Dim blend As Blend = famDoc.FamilyCreate.NewBlend(True, curveArrayTop, curveArrayBottom, sketchPlane)
                Dim mater = blend.Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
                mater.Set(matId)
                Dim para2 = blend.Parameter(BuiltInParameter.BLEND_END_PARAM)
                para2.Set(height)
            Else
                ' Otherwise the bottom profile is copied dch lower. GC blends straight from that
                ' copy to the top over the full height. Other values stack two blends: one from
                ' the bottom profile to the top with end height − dch, and one from the lowered
                ' copy to the bottom profile with end dch. Height 5 and dch 0.3 give 4.7 and 0.3.
                Dim curveArrayBottom1 As CurveArray = GeometryMath.CurveArrVerticalToZUp(curveArrayBottom, -dch)
                Dim BlendXYPlane As Plane = RevitLibIxreVik.RevitVersionClass.NewPlane(XYZ.BasisZ, XYZ.Zero)
                Dim sketchPlane As SketchPlane = SketchPlane.Create(famDoc, BlendXYPlane)
                If GCorFP = "GC" Then

                    Dim blend As Blend = famDoc.FamilyCreate.NewBlend(True, curveArrayTop, curveArrayBottom1, sketchPlane)
                    Dim mater = blend.Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
                    mater.Set(matId)
                    Dim para2 = blend.Parameter(BuiltInParameter.BLEND_END_PARAM)
                    para2.Set(height)
                Else
                    Dim blend As Blend = famDoc.FamilyCreate.NewBlend(True, curveArrayTop, curveArrayBottom, sketchPlane)
                    Dim mater = blend.Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
                    mater.Set(matId)
                    Dim para2 = blend.Parameter(BuiltInParameter.BLEND_END_PARAM)
                    para2.Set(height - dch)
                    Dim blend2 As Blend = famDoc.FamilyCreate.NewBlend(True, curveArrayBottom, curveArrayBottom1, sketchPlane)
                    Dim mater2 = blend2.Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
                    mater2.Set(matId)
                    Dim para22 = blend2.Parameter(BuiltInParameter.BLEND_END_PARAM)
                    para22.Set(dch)
                End If
            End If
            Dim newType As FamilyType
            If bJKKW Then
                newType = famDoc.FamilyManager.NewType("JKKW")
            Else
                newType = famDoc.FamilyManager.NewType("TF")
            End If
        Catch ex As Exception
            If trans.GetStatus() = TransactionStatus.Started Then
                trans.RollBack()
            End If
            MsgBox("生成土方族时，发生异常。", MsgBoxStyle.OkOnly, "错误：")
        Finally
            ' Commits the finished family. A failed build is rolled back and not saved.
            If trans.GetStatus() = TransactionStatus.Started Then
                trans.Commit()
            End If
        End Try
        ' Any state other than committed closes the family without saving and returns Nothing.
        If trans.GetStatus() <> TransactionStatus.Committed Then
            famDoc.Close(False)
            Return Nothing
        End If
        Dim sfo As New SaveAsOptions()
        ' Saved beside the assembly, with overwriting allowed. The file name becomes the family
        ' name on load, so the lookup below searches for "TF" & Suffix.
        Dim SName As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFA\" & "TF" & Suffix & ".rfa"
        sfo.OverwriteExistingFile = True
        Try
            famDoc.SaveAs(SName, sfo)
        Finally
            famDoc.Close(False)
        End Try
        Dim fa As Family = Nothing
        Dim trans1 As New Transaction(doc, "Everything")
        Try
            trans1.Start()
            Dim collector As New FilteredElementCollector(doc)
            collector.OfClass(GetType(Family))
            Dim fas = collector.ToElements()
            ' Any existing family with that name is deleted first, which also removes its types
            ' and placed instances, so LoadFamily brings in the new geometry.
            Dim lss = From element In fas
             Where element.Name.Equals("TF" & Suffix)
             Select element
            If lss.Count <> 0 Then
                For Each e In lss
                    doc.Delete(e.Id)
                Next
            End If
            ' A failed load leaves fa as Nothing. The empty Catch and the Finally still commit the
            ' deletions.
            doc.LoadFamily(SName, fa)
        Catch ex As Exception
        Finally
            trans1.Commit()
        End Try
        ' The saved file only carries the family into LoadFamily and is removed afterwards.
        File.Delete(SName)
        Return fa
    End Function

    ''' <summary>
    ''' Deletes each live element listed under ClassName &amp; "ID集合" on the host, then empties the
    ''' list. For 土方 the element's family is deleted too, since each earthwork gets its own family.
    ''' Needs an open transaction.
    ''' </summary>
    Public Shared Sub ClearBaseData(ByVal doc As Document, ByVal baseElem As Element, ByVal ClassName As String)
        Dim key As String = ClassName & "ID集合"
        Dim idStr As String = RevitDBOClass.GetProperValue(baseElem, doc, key)
        If idStr IsNot Nothing Then
            Dim ss() As String = idStr.Split(";"c)
            For Each s As String In ss
                If s = "" Then
                    Continue For
                End If
                Dim id As New ElementId(CInt(s))
                Dim e As Element = doc.GetElement(id)
                If e IsNot Nothing Then
                    If ClassName = "土方" Then
                        ' The symbol is read before the instance is deleted, because the
                        ' instance's type id cannot be read once the instance is gone.
                        Dim symbol As FamilySymbol = CType(doc.GetElement(e.GetTypeId()), FamilySymbol)
                        doc.Delete(id)
                        doc.Delete(symbol.Family.Id)
                    Else
                        doc.Delete(id)
                    End If
                End If
            Next
        End If
        ' The key is emptied even when it held no ids.
        RevitDBOClass.SetProperValue(baseElem, doc, key, "")
    End Sub

    ''' <summary>
    ''' Returns the first listed id whose element exists, has geometry with a solid of positive
    ''' volume, and whose 所属构件 equals the host's id string; returns Nothing otherwise. It reads
    ''' m_app, so that field must be set.
    ''' </summary>
    Public Shared Function GetBaseData(ByVal doc As Document, ByVal baseElem As Element, ByVal ClassName As String) As ElementId
        Dim key As String = ClassName & "ID集合"
        Dim idStr As String = RevitDBOClass.GetProperValue(baseElem, doc, key)
        If idStr IsNot Nothing Then
            Dim ss() As String = idStr.Split(";"c)
            For Each s As String In ss
                If s = "" Then
                    Continue For
                End If
                Dim id As New ElementId(CInt(s))
                Dim e As Element = doc.GetElement(id)
                If e Is Nothing OrElse Not e.IsValidObject Then
                    Continue For
                End If
                Dim opt As Options = m_app.Create.NewGeometryOptions()
                opt.ComputeReferences = True
                Dim geo As GeometryElement = e.Geometry(opt)
                Dim it As IEnumerator = geo.GetEnumerator()
                Dim maxVolume As Double = 0
                ' Only Solid objects lying directly in the geometry are measured; GeometryInstance
                ' entries are not opened.
                While it.MoveNext()
                    Dim so As Solid = TryCast(it.Current, Solid)
                    If so Is Nothing Then
                    ElseIf so.Volume > maxVolume Then
                        maxVolume = so.Volume
                    End If
                End While
                If maxVolume = 0 Then
                    Continue For
                End If
                Dim owner As String = RevitDBOClass.GetPropertyValue(e, "所属构件", doc)
                ' An element whose stored owner is a different host is skipped, even though its id
                ' is on this host's list.
                If owner <> baseElem.Id.ToString Then
                    Continue For
                End If
                If e IsNot Nothing Then
                    Return id
                End If
            Next
        End If
        Return Nothing
    End Function

    Public Shared Function NewDecorateWallPickFace(ByVal selectFace As Reference, ByVal p As Face,
        ByVal m_activeDoc As Document, ByVal lmid As ElementId, ByVal level As Level, ByVal Vector As XYZ) As List(Of Element)
        ' Creates face-profile walls from a picked face, shifted by Vector. A cylindrical face
        ' uses its longest edge loop. For other faces, each loop is projected to 2D in a frame
        ' built from the first loop, and each loop not caught by the containment test becomes a
        ' wall.
        Dim wa As New List(Of Element)
        Dim type As WallType = TryCast(m_activeDoc.GetElement(lmid), WallType)
        Dim elem As Element = m_activeDoc.GetElement(selectFace.ElementId)
        If TypeOf p Is CylindricalFace Then
            Dim s = p.GetEdgesAsCurveLoops()
            Dim curveLoop As CurveLoop = s.OrderByDescending(Function(l) l.GetExactLength()).FirstOrDefault()
            wa.Add(NewWall(m_activeDoc, curveLoop, lmid, level.Id, Vector, False))
        Else
            Dim s = p.GetEdgesAsCurveLoops()
            If s.Count > 0 Then
                Dim l2 As Line = Nothing, l3 As Line = Nothing
                Dim n1 As XYZ = Nothing, n2 As XYZ = Nothing, n3 As XYZ = Nothing
                Dim s1 As String = "X"
                Dim curve As CurveArray = GetCurveArrayFromCurveloop(s(0))
                TransformGraphy.GetRelativeCoordinate(curve, l2, l3, n1, n2, n3, s1)

                Dim stl As New List(Of KeyValuePair(Of CadLib.GraphicsBlock, CurveLoop))
                For Each cur As CurveLoop In s
                    Dim gp As KeyValuePair(Of CadLib.GraphicsBlock, CurveLoop) = New KeyValuePair(Of CadLib.GraphicsBlock, CurveLoop)(RevitCXConversionLib.TransformGraphy.Transform3DTo2DGraphy(GetCurveArrayFromCurveloop(cur), l2, l3, n1, n2, n3, s1), cur)
                    stl.Add(gp)
                Next
                ' The loops are sorted by projected area, smallest first, so in each pass maxObj
                ' holds the smallest remaining loop.
                Dim s2 = stl.OrderBy(Function(kv) kv.Key.CalcArea()).ToList()
                Do
                    Dim maxObj As KeyValuePair(Of CadLib.GraphicsBlock, CurveLoop) = s2.Item(0)
                    Dim maxArea = maxObj.Key.CalcArea()
                    s2.RemoveAt(0)
                    ' The largest loop is the last one left, and it always becomes a wall.
                    If s2.Count = 0 Then
                        wa.Add(NewWall(m_activeDoc, maxObj.Value, lmid, level.Id, Vector, False))
                        Exit Do
                    End If
                    For i = 0 To s2.Count - 1
                        ' A loop for which IsFullContain holds against any remaining larger loop
                        ' gets no wall and is treated as a hole. Only a loop that passes every
                        ' check reaches the last index and is walled.
                        If GraphicsMathLib.LayerObjectClass.IsFullContain(s2.Item(i).Key, maxObj.Key) Then
                            Exit For
                        Else
                            If i = s2.Count - 1 Then
                                wa.Add(NewWall(m_activeDoc, maxObj.Value, lmid, level.Id, Vector, False))
                            End If
                        End If
                    Next
                Loop
            End If
        End If

        Return wa
    End Function


    ''' <summary>
    ''' Copies the loop's curves into a CurveArray in loop order.
    ''' </summary>
    Public Shared Function GetCurveArrayFromCurveloop(ByVal curveLoop As CurveLoop) As CurveArray
        Dim a As New CurveArray
        For Each c As Curve In curveLoop
            a.Append(c)
        Next
        Return a
    End Function

    Private Shared Function NewWall(ByVal doc As Document, ByVal curveLoop As CurveLoop, ByVal typeId As ElementId, ByVal levelId As ElementId,
                                    ByVal Vector As XYZ, Optional ByVal bStructural As Boolean = True) As Element
        ' Creates a wall through NewNonRectangularWall from the loop moved by Vector, then sets
        ' its location-line parameter to 0 (WallLocationLine.WallCenterline). Profile-edited walls
        ' are marked; for a rectangular planar loop, the location curve is trimmed to the matching
        ' parallel edge.
        Dim s As New List(Of Curve)
        Dim trans As Transform = Transform.CreateTranslation(Vector)
        curveLoop = CurveLoop.CreateViaTransform(curveLoop, trans)
        For Each c In curveLoop
            s.Add(c)
        Next
        Dim wall = NewNonRectangularWall(doc, s, typeId, levelId, False)
        wall.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
        ' A planar loop that is not a rectangle gets 是否为轮廓编辑 set to 是.
        If curveLoop.HasPlane AndAlso curveLoop.IsRectangular(curveLoop.GetPlane) = False Then
            RevitDBOClass.SetPropertyValue(wall, "是否为轮廓编辑", "是", doc)

        Else
            If curveLoop.HasPlane Then
                Dim curve As Curve = CType(wall.Location, LocationCurve).Curve
                For Each c1 As Curve In curveLoop
                    ' The endpoints of the first loop edge that is parallel to the location curve
                    ' but of a different length are projected onto the location curve, and that
                    ' segment becomes the new location.
                    If GeometryMath.IsParallelLine(curve, c1) AndAlso Math.Abs(curve.Length - c1.Length) > 0.0001 Then
                        Dim p1 As XYZ = curve.Project(c1.GetEndPoint(0)).XYZPoint
                        Dim p2 As XYZ = curve.Project(c1.GetEndPoint(1)).XYZPoint
                        Dim l As Line = Line.CreateBound(p1, p2)
                        CType(wall.Location, LocationCurve).Curve = l
                        Exit For
                    End If
                Next

            End If
        End If

        Return wall
    End Function

    Private Shared Function GetDHeightDimensionName(ByVal doc As Document, ByVal type As FamilySymbol) As String
        ' Opens the family with EditFamily, which Revit refuses while doc has an open transaction,
        ' and returns the length-parameter label of the dimension chosen as the height, or "" when
        ' there is none. The family document is closed without saving.
        Dim fa As Family = type.Family
        Dim d As Document = doc.EditFamily(fa)
        Dim ParameterNames As New List(Of String)
        ' Only length-type parameters of the symbol are candidates.
        For Each para As Parameter In CType(type, Element).Parameters
            If RevitVersionClass.IsDefinitionUnitType("UT_Length", para) Then
                ParameterNames.Add(para.Definition.Name)
            End If
        Next
        Dim WatcherLm As String = ""
        Dim len As Double = 9999
        Dim widthLen As Double = -9999
        Dim DimCol As New Collection
        Dim dimLs = New FilteredElementCollector(d).OfClass(GetType(Dimension)).ToElements()
        For Each dim1 As Dimension In dimLs
            Dim para As Parameter = CType(dim1, Element).Parameter(BuiltInParameter.DIM_LABEL)
            If para Is Nothing Then
                Continue For
            End If
            Dim paraType As Element = d.GetElement(para.AsElementId)
            If paraType Is Nothing Then
                Continue For
            End If
            ' Formula-driven labels are skipped. DimCol keeps one entry per label name, so each
            ' label is considered only once.
            If dim1.FamilyLabel.IsDeterminedByFormula Then
                Continue For
            End If

            Dim ss As String = paraType.Name
            If ParameterNames.Contains(ss) Then
                If DimCol.Contains(ss) Then
                    Continue For
                End If
                Dim ids As New List(Of ElementId)
                For Each ref1 As Reference In dim1.References
                    Dim elem1 As Element = d.GetElement(ref1.ElementId)
                    If TypeOf elem1 Is ReferencePlane Then
                        ' Horizontal reference planes compete by the lowest free-end Z, with ties
                        ' going to the larger dimension value. The first non-horizontal reference
                        ' ends the scan of that dimension's references.
                        If GeometryMath.double_equals(Math.Abs(CType(elem1, ReferencePlane).Normal.Z), 1) = False Then
                            Exit For
                        End If
                        Dim le As Double = CType(elem1, ReferencePlane).FreeEnd.Z
                        Dim wd = CDbl(CType(dim1, Element).Parameter(BuiltInParameter.DIM_VALUE_LENGTH).AsDouble)
                        If le < len Then
                            len = le
                            widthLen = wd
                            WatcherLm = ss
                        ElseIf GeometryMath.double_equals(le, len) Then
                            If wd > widthLen Then

                                widthLen = wd
                                WatcherLm = ss
                            End If
                        End If
                    ElseIf TypeOf elem1 Is Extrusion Then
                        ' Extrusions compete by the lower of their start and end values, with ties
                        ' going to the larger depth.
                        Dim le As Double = CType(CType(elem1, Extrusion), Element).Parameter(BuiltInParameter.EXTRUSION_START_PARAM).AsDouble
                        Dim wd = CDbl(CType(CType(elem1, Extrusion), Element).Parameter(BuiltInParameter.EXTRUSION_END_PARAM).AsDouble)
                        Dim len1 As Double = Math.Min(le, wd)
                        Dim len2 As Double = Math.Abs(le - wd)
                        If len1 < len Then
                            len = len1
                            widthLen = len2
                            WatcherLm = ss
                        ElseIf GeometryMath.double_equals(len1, len) Then
                            If len2 > widthLen Then
                                widthLen = len2
                                WatcherLm = ss
                            End If
                        End If
                    End If
                    ids.Add(ref1.ElementId)
                Next
                DimCol.Add(ids, ss,,)
            End If
        Next
        d.Close(False)
        Return WatcherLm
    End Function

    Public Shared Function NewDC_ForBase(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal doc As Document, ByVal elem As Element, ByVal type As FloorType, ByVal entity As Entity, ByVal ClassName As String, ByRef crs As List(Of CheckResult)) As List(Of Element)
        ' Creates cushion floors under a foundation, one per closed bottom loop, widened by
        ' BaseDCForm.m_OutL millimetres. Bottom-face edges are gathered with splines turned into
        ' chords, and Floors switch to their ring outlines and hole openings. A new floor that
        ' overlaps a raft by more than 70% of its volume is deleted and reported. Needs an open
        ' transaction; returns Nothing for duplicates or missing outlines.
        Dim ls As New List(Of Element)
        Dim fs As New List(Of Face)
        Dim matchId As ElementId = GetBaseData(doc, elem, ClassName)
        If matchId IsNot Nothing Then
            Dim cr As New CheckResult
            cr.FailReason = "重复布置垫层"
            cr.FunctionName = "布置垫层"
            cr.ElemID = elem.Id.ToString
            cr.ProcessingMode = "已布置垫层，不再布置新垫层，请核查模型进行调整后重新布置。"
            crs.Add(cr)
            Return Nothing
        End If
        fs = GetDFaceFromInstance1(doc, app, elem)
        Dim ch As New List(Of IsHsCurveArrArray)
        Dim openingGroup As New CurveArrArray
        Dim bHave = False
        For Each f In fs
            Dim CurveArrArray As New IsHsCurveArrArray
            Dim elarr As New EdgeArray
            ' All edge loops of a face are merged before GetCloseCurveArr splits them into closed
            ' loops again.
            For Each ear As EdgeArray In f.EdgeLoops
                For Each e As Edge In ear
                    elarr.Append(e)
                Next
            Next
            Dim c As New CurveArray
            Dim carr = GeometryClass.EdgeArrToCurveArr(elarr)
            For Each cur As Curve In carr
                If cur.GetType Is GetType(HermiteSpline) Then
                    bHave = True
                    CurveArrArray.bHave = True
                    Dim hs = CType(cur, HermiteSpline)

                    ' HermiteSpline edges are replaced by chords between tessellation points, and
                    ' the bHave flag then keeps that face's loops from being widened.
                    Dim ls11 = hs.Tessellate.ToList
                    For ii1 = 0 To ls11.Count - 1
                        If ii1 <> ls11.Count - 1 Then
                            Dim l As Line = Line.CreateBound(ls11.Item(ii1), ls11.Item(ii1 + 1))
                            c.Append(l)
                        End If
                    Next
                Else
                    c.Append(cur)
                End If
            Next
            CurveArrArray.curveArrArr = GeometryMath.GetCloseCurveArr(c, True)
            ch.Add(CurveArrArray)
        Next
        If CType(elem, Object).GetType Is GetType(Floor) Then
            Dim w As New CreationClass
            Dim f1 = w.GetBoardFloorHoleWithRingCurveArray(doc, app, elem, False)
            If f1 Is Nothing OrElse f1.Count = 0 Then
                Return Nothing
            Else
                Dim curveArrayAll As New IsHsCurveArrArray
                For Each f2 In f1
                    Dim fl As CurveArray = f2.floor
                    Dim hole As CurveArrArray = f2.hole
                    For Each curArr As CurveArray In hole
                        If curArr.Size > 0 Then
                            openingGroup.Append(curArr)
                        End If
                    Next
                    Dim l = GeometryMath.GetCloseCurveArr(fl, True)

                    If l.Size > 0 Then
                        For jj = 0 To l.Size - 1
                            fl = l(jj)
                            curveArrayAll.curveArrArr.Append(fl)
                        Next
                    End If
                Next
                ' For exact Floors, the ring outlines replace the face loops only when no spline
                ' was found. Hole loops feed openingGroup either way.
                If bHave = False Then
                    ch.Clear()
                    ch.Add(curveArrayAll)
                End If
            End If

        End If
        Dim edgeArrayArray As EdgeArray = GeometryClass.GetPmEdgeArrFromInstance(doc, app, elem, -1)
        If edgeArrayArray Is Nothing OrElse edgeArrayArray.Size = 0 Then
            Return Nothing
        End If
        Dim offsetL As Double = BaseDCForm.m_OutL
        For Each cc In ch
            ' Once any group has more than one loop the widening is set to 0, and it stays 0 for
            ' every later group.
            If cc.curveArrArr.Size > 1 Then
                offsetL = 0
            End If
            For Each curveArr As CurveArray In cc.curveArrArr
                Dim s As New CurveArray
                Dim l1 As Double = offsetL / 304.8
                If cc.bHave OrElse l1 = 0 Then
                    s = curveArr
                Else
                    Try
                        s = TransformGraphy.GetExtendCurveArray(curveArr, l1 * 304.8)
                    Catch ex As Exception

                    End Try
                End If

                If s Is Nothing OrElse s.Size = 0 Then
                    Continue For
                End If
                ' The level comes from 标高, then 参照标高, then the first level from GetFloorLevels. A
                ' lookup that still gives no Level skips the loop.
                Dim levelParameter As Parameter = GetElemParameter(elem, "标高")
                If levelParameter Is Nothing OrElse levelParameter.AsElementId.IntegerValue = -1 Then
                    levelParameter = GetElemParameter(elem, "参照标高")
                End If
                Dim level As Level
                If levelParameter Is Nothing OrElse levelParameter.AsElementId.IntegerValue = -1 Then
                    level = RevitFloorClass.GetFloorLevels(doc)(0)
                Else
                    level = TryCast(doc.GetElement(levelParameter.AsElementId), Level)
                End If
                If level Is Nothing Then
                    Continue For
                End If
                Dim fsArr As New CurveArray
                ' The floor is sketched at Z 0 and then matched to the real outline by
                ' FloorMatchingToCurveArrNoup.
                fsArr = GeometryMath.CurveArrVerticalToZ(s, 0)

                Try

                    Dim flo As Floor = NewFloor(doc, fsArr, type, level, False)
                    Decorate.FloorMatchingToCurveArrNoup(flo, s)
                    For Each cur As CurveArray In openingGroup
                        ' Every hole collected from the host is cut in every cushion floor.
                        doc.Create.NewOpening(flo, cur, False)
                    Next
                    Dim s11 = GeometryClass.GetSolidFromInstance(doc, flo)(0)
                    Dim bx As BoundingBoxXYZ = flo.BoundingBox(doc.GetElement(flo.OwnerViewId))
                    Dim elems As IList(Of Element) = GetElementClass.GetElementListByBox(3, bx)
                    For Each elem1 As Element In elems
                        Dim s22 = GeometryClass.GetSolidFromInstance(doc, elem1)(0)
                        Dim s222 As Solid = Nothing
                        Try
                            s222 = BooleanOperationsUtils.ExecuteBooleanOperation(s22, s11,
         BooleanOperationsType.Intersect)
                        Catch ex As Exception
                            Continue For
                        End Try
                        ' An intersection volume above 70% of the cushion's volume counts as
                        ' overlap, so a cushion of volume 10 with an intersection of 7.5 is
                        ' deleted and reported.
                        If s222.Volume > s11.Volume * 0.7 Then
                            doc.Delete(flo.Id)
                            Dim cr As New CheckResult
                            cr.FailReason = "与筏板基础重叠"
                            cr.FunctionName = "布置垫层"
                            cr.ElemID = elem.Id.ToString
                            cr.ProcessingMode = "垫层与筏板基础重叠，不再布置新垫层，请核查模型进行调整后重新布置。"
                            crs.Add(cr)
                            Exit For
                        End If
                    Next
                    If Not flo Is Nothing AndAlso flo.IsValidObject Then
                        ls.Add(flo)
                    End If
                Catch ex As Exception
                    ' Any failure while building this floor is reported, and the next loop is
                    ' tried.
                    Dim cr As New CheckResult
                    cr.FailReason = "垫层生成失败"
                    cr.FunctionName = "布置垫层"
                    cr.ElemID = elem.Id.ToString
                    cr.ProcessingMode = "垫层生成失败，请核查基础边线后重新布置。"
                    crs.Add(cr)

                End Try

            Next
        Next
        Return ls
    End Function


    ''' <summary>
    ''' For each curve of CurveArr, and each curve of AllCurveArr it lies on according to
    ''' GeometryMath.CurveOnCurve, appends the curve turned to match. Lines are compared by
    ''' direction angle against GeometryMath.Precision and arcs by normal; a mismatch appends the
    ''' reversed curve. A curve lying on several targets is appended once per match.
    ''' </summary>
    Private Shared Function InspectBeamCurveArr(ByVal CurveArr As CurveArray, ByVal AllCurveArr As CurveArray) As CurveArray
        Dim ResultCurveArr As New CurveArray
        For Each CurN In CurveArr
            Dim CN As Curve = CurN
            For Each PUp As Curve In AllCurveArr
                Dim PU As Curve = PUp
                If GeometryMath.CurveOnCurve(CN, PU, True) Then
                    If TypeOf CN Is Line Then
                        Dim VectorCurve As XYZ = CN.GetEndPoint(1) - CN.GetEndPoint(0)
                        Dim VectorLine As XYZ = PU.GetEndPoint(1) - PU.GetEndPoint(0)
                        Dim Angle As Double = VectorCurve.AngleTo(VectorLine)
                        If Angle < GeometryMath.Precision Then
                            ResultCurveArr.Append(CN)
                        Else
                            Dim CurveN As Curve = GeometryMath.ReverseCurve(CN)
                            ResultCurveArr.Append(CurveN)
                        End If
                    ElseIf TypeOf CN Is Arc Then
                        Dim VectorArcO As XYZ = CType(CN, Arc).Normal
                        Dim VectorArcP As XYZ = CType(PU, Arc).Normal
                        Dim Angle As Double = VectorArcO.AngleTo(VectorArcP)
                        If Angle < GeometryMath.Precision Then
                            ResultCurveArr.Append(CN)
                        Else
                            Dim CurveN As Curve = GeometryMath.ReverseCurve(CN)
                            ResultCurveArr.Append(CurveN)
                        End If
                    End If
                End If
            Next
        Next
        Return ResultCurveArr
    End Function

    Private Shared Function InspectBeamCurveArrArr(ByRef CurveArr As CurveArray, ByVal AllCurveArrArr As CurveArrArray) As CurveArrArray
        ' Runs InspectBeamCurveArr against each loop of AllCurveArrArr and keeps one result per
        ' loop, empty results included.
        Dim ResultCurveArrArr As New CurveArrArray()
        For Each CurveArr1 In AllCurveArrArr
            Dim CurveArrNewUp As CurveArray = CurveArr1
            Dim CurvArrResultUp As CurveArray = InspectBeamCurveArr(CurveArr, CurveArrNewUp)

            ResultCurveArrArr.Append(CurvArrResultUp)
        Next
        Return ResultCurveArrArr
    End Function

    Private Shared Function FilterBeamCurve(ByVal doc As Document, ByVal CurveArr As CurveArray, ByVal beam As Element) As CurveArray
        ' Moves the beam's location curve to the height of CurveArr's first curve and keeps the
        ' curves that are parallel to it.
        Dim ResultCurveArr As New CurveArray
        Dim curve As Curve = GetLocationCurve(beam)
        Dim curve11 As Curve = curve
        Dim h As XYZ = New XYZ(0, 0, CurveArr(0).GetEndPoint(0).Z - curve.GetEndPoint(0).Z)
        If Math.Abs(h.Z) > 0 Then
            Dim trans As Transform = Transform.CreateTranslation(h)
            curve11 = curve.CreateTransformed(trans)
        End If
        For Each curveL As Curve In CurveArr
            If GeometryMath.IsParallelLine(curve11, curveL) Then
                ResultCurveArr.Append(curveL)
            End If
        Next

        Return ResultCurveArr
    End Function

    Public Shared Sub NewCBFS_ForBase(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal doc As Document, ByVal elem As Element, ByVal type As WallType, ByVal className As String, ByRef OtherBase As List(Of Element), ByRef Groups As List(Of Element))
        ' Replaces a host's side-waterproofing walls. It clears the old list and derives the level
        ' and base offset: Floors from their parameters, SlabEdges from their host's level and
        ' their own bounding-box bottom. It then creates one wall per plan edge and records the
        ' ids under className & "ID集合". Needs an open transaction.
        ClearBaseData(doc, elem, className)
        Dim levelId As ElementId = Nothing
        Dim height As Double = 0
        Dim baseUHeight As Double = 0
        If TypeOf elem Is Floor Then
            levelId = GetElemParameter(elem, "标高").AsElementId
            height = GetElemParameter(elem, "厚度").AsDouble
            baseUHeight = elem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble - height
        ElseIf TypeOf elem Is SlabEdge Then
            Dim bName As String = RevitDBOClass.GetPropertyValue(elem, "所属构件", doc)
            ' The slab edge's host comes from its 所属构件 property, which must hold a numeric id.
            Dim sle As Element = doc.GetElement(New ElementId(CInt(bName)))
            levelId = GetElemParameter(sle, "标高").AsElementId
            Dim bx As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
            baseUHeight = bx.Min.Z - CType(doc.GetElement(levelId), Level).Elevation
        End If
        Dim dUp = GetPmEdgeArrFromInstance(doc, app, elem, -1)
        Dim dDown = GetPmEdgeArrFromInstance(doc, app, elem, 1)
        ' The height is recomputed from the first edges of the two edge sets, replacing the Floor
        ' thickness read above.
        height = dDown(0).AsCurve.GetEndPoint(0).Z - dUp(0).AsCurve.GetEndPoint(0).Z
        Dim curveArrayAll As CurveArray = GeometryClass.EdgeArrToCurveArrEx(dUp)
        If curveArrayAll Is Nothing OrElse curveArrayAll.Size = 0 Then
            Return
        End If

        Dim idStr As String = ""
        For Each curveArray As Curve In curveArrayAll
            Dim s As Wall = Wall.Create(doc, curveArray, type.Id, levelId, height, baseUHeight, True, True)
            If Not s Is Nothing Then
                Groups.Add(s)
                s.Parameter(BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).Set(0)
                Dim entity As Entity = Nothing
                entity = RevitDBOClass.GetPropertyEntity(type)
                ' Each wall gets the type's storage entity and the host id as its 所属构件.
                RevitDBOClass.AddProperty(s, entity)
                RevitDBOClass.SetProperValue(s, m_activeDoc, "所属构件", CStr(elem.Id.IntegerValue))
                If idStr <> "" Then
                    idStr += ";"
                End If
                idStr += CStr(s.Id.IntegerValue)
            End If
        Next
        RevitDBOClass.SetProperValue(elem, doc, className & "ID集合", idStr)

    End Sub

    Public Shared Sub ReviseCBFS(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal doc As Document, ByVal elem As Element)
        ' Extends existing side-waterproofing walls around a host downward to the host's height.
        ' Walls that intersect the host, are typed 侧壁防水 and lie on its plan outline get the new
        ' height. Their base offset is lowered by the increase, so their top stays in place. Needs
        ' an open transaction.
        Dim levelId As ElementId = Nothing
        Dim height As Double = 0
        Dim baseUHeight As Double = 0
        Dim bt As String = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
        If TypeOf elem Is Floor Then
            levelId = GetElemParameter(elem, "标高").AsElementId
            height = GetElemParameter(elem, "厚度").AsDouble
            baseUHeight = elem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble - height
        ElseIf TypeOf elem Is FamilyInstance Then
            If bt = "基础梁" Then
                levelId = GetElemParameter(elem, "参照标高").AsElementId
                Dim FaceUps1 = GetUFaceFromInstance(doc, app, elem)
                Dim FaceDowns1 = GetDFaceFromInstance(doc, app, elem)
                height = FaceUps1(0).Origin.Z - FaceDowns1(0).Origin.Z
                baseUHeight = elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).AsDouble - height
            Else
                levelId = GetElemParameter(elem, "标高").AsElementId
                ' Other family instances take their height from the symbol's 厚度 and are skipped
                ' when it is missing.
                Dim hei As Parameter = GetElemParameter(CType(elem, FamilyInstance).Symbol, "厚度")
                If hei Is Nothing Then
                    Return
                End If
                height = hei.AsDouble
            End If
        End If
        Dim dUp = GetPmEdgeArrFromInstance(doc, app, elem, -1)
        Dim curveArrayAll As CurveArray = GeometryClass.EdgeArrToCurveArrEx(dUp)
        Dim walls As IList(Of Element) = Nothing
        RevitLibIxreVik.RevitClass.GetElementByInteserct(doc, GetType(Wall), elem, walls)
        For Each w1 As Wall In walls
            Dim bt1 As String = RevitDBOClass.GetProperValue(w1, doc, "构件类型")
            If bt1 Is Nothing OrElse bt1 <> "侧壁防水" Then
                Continue For
            End If
            Dim location As Curve = GetLocationCurve(w1)
            ' The wall's location is moved to the height of the plan edges before the on-outline
            ' test.
            Dim h As XYZ = New XYZ(0, 0, curveArrayAll(0).GetEndPoint(0).Z - location.GetEndPoint(0).Z)
            location = location.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, h.Z)))
            If Not GeometryMath.CurveOnCurveArray(location, curveArrayAll, True) Then
                Continue For
            End If
            Dim wId As Double = w1.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
            ' A wall with height 2 and base offset -2, against a host height of 3, becomes height
            ' 3 with offset -3, and its top stays at 0.
            If wId < height Then
                w1.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(height)
                Dim bm = w1.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
                w1.Parameter(BuiltInParameter.WALL_BASE_OFFSET).Set(bm - (height - wId))
            End If
        Next
    End Sub
    Public Shared Function NewDBFS_ForBase(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal doc As Document, ByVal elem As Element, ByVal type As FloorType, ByRef OtherBase As List(Of Element), ByRef listFS As List(Of Element), Optional ByVal DBorSK As Integer = -1) As ElementId
        ' Creates one membrane floor on a host's lower face (DBorSK -1, 底板防水) or upper face
        ' (上口防水), inside its own transaction on m_activeDoc. It records the floor's id on the host
        ' and cuts openings. Returns Nothing when the face has more than one edge loop or no
        ' single closed outline.
        Dim trans As New Autodesk.Revit.DB.Transaction(m_activeDoc, "Everything")
        trans.Start()
        Dim stz As String = Nothing
        If DBorSK = -1 Then
            stz = "底板防水"
        Else
            stz = "上口防水"
        End If
        ' Earlier membranes of this kind are deleted before any checks, so an early return leaves
        ' the host with none.
        ClearBaseData(doc, elem, stz)
        Dim levelId As ElementId = Nothing
        If TypeOf elem Is Floor Then
            levelId = GetElemParameter(elem, "标高").AsElementId
        ElseIf TypeOf elem Is SlabEdge Then
            Dim bName As String = RevitDBOClass.GetPropertyValue(elem, "所属构件", doc)
            Dim sle As Element = doc.GetElement(New ElementId(CInt(bName)))
            levelId = GetElemParameter(sle, "标高").AsElementId
        End If
        Dim dUp = GetPmEdgeArrArrFromInstance(doc, app, elem, DBorSK)
        If dUp Is Nothing Then
            trans.Commit()
            Return Nothing
        End If
        Dim curveArrayAll As CurveArrArray = GeometryClass.EdgeArrArrToCurveArrArrEx(dUp)
        Dim fs = GeometryClass.GetOpeningCurveArrArr(curveArrayAll)
        If curveArrayAll.Size > 1 Then
            trans.Commit()
            Return Nothing
        End If
        Dim curveArrayMax As New CurveArray
        For Each item In curveArrayAll
            Dim curveArr As CurveArray = CType(item, CurveArray)
            For Each subitem In curveArr
                curveArrayMax.Append(CType(subitem, Curve))
            Next
        Next
        Dim level As Level = doc.GetElement(levelId)
        ' All curves are merged and regrouped; only exactly one closed loop produces a floor.
        Dim curveArrayOuter As CurveArrArray = GeometryMath.GetCloseCurveArr(curveArrayMax, True)
        Dim flo As Floor = Nothing
        If curveArrayOuter.Size = 1 Then
            flo = NewFloor(m_activeDoc, curveArrayOuter(0), type, level, True)
        End If
        If flo IsNot Nothing Then
            ' The offset is the outline's height above the level plus FS_WIDTH. An outline at -4
            ' over a level at -3 gives -1 + FS_WIDTH.
            Dim height1 As Double = curveArrayOuter(0)(0).GetEndPoint(0).Z - level.Elevation
            flo.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(height1 + FS_WIDTH)
            Dim entity As Entity = Nothing
            entity = RevitDBOClass.GetPropertyEntity(type)
            RevitDBOClass.AddProperty(flo, entity)
            RevitDBOClass.SetProperValue(flo, m_activeDoc, "所属构件", CStr(elem.Id.IntegerValue))
            If DBorSK = -1 Then
                RevitDBOClass.SetProperValue(elem, m_activeDoc, "底板防水ID集合", CStr(flo.Id.IntegerValue))
            Else
                RevitDBOClass.SetProperValue(elem, m_activeDoc, "上口防水ID集合", CStr(flo.Id.IntegerValue))
            End If
            trans.Commit()
            ' The openings are cut in a second transaction, after the floor has been committed.
            trans.Start()
            '开洞
            For Each cCurveArr In fs
                m_activeDoc.Create.NewOpening(flo, cCurveArr, True)
            Next
            listFS.Add(flo)
            trans.Commit()
        Else
            trans.Commit()
            Return Nothing
        End If
        Return flo.Id
    End Function

    Public Shared Sub NewCBFSForCurve(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal doc As Document, ByVal level As Level, ByVal lineIds As List(Of ElementId), ByVal type As WallType, ByVal className As String)
        ' Creates a 0.01 ft wall per drawn line and drops it by its own height through 底部偏移.
        ' ToLinkBase2 then re-levels and resizes it to the raft whose edge it lies on; a wall with
        ' no matching raft is deleted. Needs an open transaction.
        Dim heightValue As Double = 0.01
        For Each lineid As ElementId In lineIds
            Dim modelCurve As ModelCurve = TryCast(doc.GetElement(lineid), Autodesk.Revit.DB.ModelCurve)
            Dim wall As Wall = Autodesk.Revit.DB.Wall.Create(doc, modelCurve.GeometryCurve,
                                                               type.Id, level.Id, heightValue, 0, True, True)
            If Not wall Is Nothing Then
                Dim para = GetElemParameter(wall, "底部偏移")
                para.Set(-heightValue)
                Dim entity As Entity = Nothing
                entity = RevitDBOClass.GetPropertyEntity(type)
                RevitDBOClass.AddProperty(wall, entity)


                ' ToLinkBase2 resets the wall's level, base offset and height when the wall
                ' matches a raft edge.
                Dim b As Boolean = ToLinkBase2(doc, app, wall)
                If Not b Then
                    doc.Delete(wall.Id)
                End If
            End If
        Next

    End Sub

    Public Shared Function NewLines(Optional ByVal bDetailLine As Boolean = True) As Boolean
        ' Starts a sketch session. It clears the collected ids, hides decorations, posts the
        ' detail-line or model-line command and hooks DrawDetailLine to it. When the command
        ' cannot be posted, decorations are shown again and False is returned. The posted command
        ' runs only after the current API call returns.
        m_LineIds.Clear()
        Dim trans As New Transaction(m_activeDoc, "Everything")
        trans.Start()
        Decorate.HideDecorate(m_activeDoc)
        trans.Commit()
        m_externalEvent = ExternalEvent.Create(New CommandEventFS)
        If bDetailLine Then
            m_commandId = RevitCommandId.LookupPostableCommandId(PostableCommand.DetailLine)
        Else
            m_commandId = RevitCommandId.LookupPostableCommandId(PostableCommand.ModelLine)
        End If

        If Not m_uiapp.CanPostCommand(m_commandId) Then
            trans.Start()
            Decorate.ShowDecorate(m_activeDoc)
            trans.Commit()
            Return False
        End If
        If m_commandBinding Is Nothing Then
            m_commandBinding = m_uiapp.CreateAddInCommandBinding(m_commandId)
        End If

        ' A handler is added on every call; NewLinesEnded removes it.
        AddHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine
        m_uiapp.PostCommand(m_commandId)
        Return True
    End Function

    ''' <summary>
    ''' Same as NewLines but keeps m_LineIds, so lines drawn after a "continue" answer join the
    ''' earlier ones.
    ''' </summary>
    Public Shared Function NewLinesNoClear(Optional ByVal bDetailLine As Boolean = True) As Boolean
        Dim trans As New Transaction(m_activeDoc, "Everything")
        trans.Start()
        Decorate.HideDecorate(m_activeDoc)
        trans.Commit()
        m_externalEvent = ExternalEvent.Create(New CommandEventFS)
        If bDetailLine Then
            m_commandId = RevitCommandId.LookupPostableCommandId(PostableCommand.DetailLine)
        Else
            m_commandId = RevitCommandId.LookupPostableCommandId(PostableCommand.ModelLine)
        End If

        If Not m_uiapp.CanPostCommand(m_commandId) Then
            trans.Start()
            Decorate.ShowDecorate(m_activeDoc)
            trans.Commit()
            Return False
        End If
        If m_commandBinding Is Nothing Then
            m_commandBinding = m_uiapp.CreateAddInCommandBinding(m_commandId)
        End If

        AddHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine
        m_uiapp.PostCommand(m_commandId)
        Return True
    End Function


    ''' <summary>
    ''' Runs as the posted command starts. It raises the CommandEventFS event and registers
    ''' LineUpdater, passing it m_LineIds, with a trigger on elements added in the lines category.
    ''' </summary>
    Private Shared Sub DrawDetailLine(ByVal sender As Object, ByVal args As BeforeExecutedEventArgs)
        If m_externalEvent IsNot Nothing Then
            m_externalEvent.Raise()
        End If

        Dim LineUpdater As New LineUpdater(m_activeDoc.Application.ActiveAddInId, m_LineIds)
        UpdaterRegistry.RegisterUpdater(LineUpdater)
        '创建线的触发器
        Dim ele_filter As New ElementCategoryFilter(BuiltInCategory.OST_Lines)
        UpdaterRegistry.AddTrigger(LineUpdater.GetUpdaterId(), ele_filter, Element.GetChangeTypeElementAddition())

        ' Floor and excavation sessions set m_bCloseLines to 1; side-wall sessions set it to 0.
        Select Case m_classId
            Case dbfsClassid, skfsClassid, jkkwClassid
                LineUpdater.m_bCloseLines = 1
            Case cbfsClassid
                LineUpdater.m_bCloseLines = 0
        End Select
    End Sub

    ''' <summary>
    ''' Ends a sketch session. It shows decorations, detaches the handler and binding, unregisters
    ''' the updater, and then builds from the collected lines according to m_classId.
    ''' </summary>
    Public Shared Sub NewLinesEnded()
        Dim trans As New Transaction(m_activeDoc, "Everything")
        trans.Start()
        Decorate.ShowDecorate(m_activeDoc)
        trans.Commit()
        If Not m_commandBinding Is Nothing Then
            RemoveHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine
        End If
        If m_commandId.HasBinding Then
            m_uiapp.RemoveAddInCommandBinding(m_commandId)
        End If

        ' A new LineUpdater is created here only to obtain the updater id for removal.
        Dim LineUpdater As New LineUpdater(m_activeDoc.Application.ActiveAddInId, m_LineIds)
        '移除trigger和register
        UpdaterRegistry.RemoveAllTriggers(LineUpdater.GetUpdaterId())
        UpdaterRegistry.UnregisterUpdater(LineUpdater.GetUpdaterId())
        m_commandBinding = Nothing
        m_externalEvent = Nothing
        Select Case m_classId
            Case dbfsClassid
                NewDBFS_ForLines(m_activeDoc, m_LineIds, m_TypeId)
            Case skfsClassid
                NewSKFS_ForLines(m_activeDoc, m_LineIds, m_TypeId)
            Case cbfsClassid
                NewCBFS_ForLines(m_activeDoc, m_LineIds, m_TypeId)
            Case jkkwClassid
                Dim selectcurveArr As New CurveArray
                For Each Id In m_LineIds
                    selectcurveArr.Append(CType(m_activeDoc.GetElement(Id), Autodesk.Revit.DB.ModelCurve).GeometryCurve)
                Next
                ' When the excavation lines form no closed loop, the user is prompted. No deletes
                ' the lines and restores the form; Yes resumes drawing and keeps the lines.
                Dim isCloseCurve As CurveArrArray = GeometryMath.GetCloseCurveArr(selectcurveArr, True)
                If isCloseCurve.Size = 0 Then
                    Dim str As Integer
                    str = System.Windows.Forms.MessageBox.Show("绘制的线不闭合，是否继续绘制？", "提示", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
                    If str = System.Windows.Forms.DialogResult.No Then
                        Dim tr11 As New Transaction(m_activeDoc, "DeleLine")
                        tr11.Start()
                        For Each LineId In m_LineIds
                            m_activeDoc.Delete(LineId)
                        Next
                        tr11.Commit()
                        TfForm.WindowState = System.Windows.Forms.FormWindowState.Normal
                        Return
                    ElseIf str = System.Windows.Forms.DialogResult.Yes Then
                        NewLinesNoClear(False)
                        Return
                    End If

                End If
                ' The sketched curves are used as drawn, not the grouped loop.
                NewTfForCurveArr(m_revit, m_activeDoc, m_app, TfForm, selectcurveArr)
        End Select
    End Sub


    Public Shared Function NewDBFS_ForLines(ByVal doc As Document, ByVal LineIds As List(Of ElementId), ByVal typeId As ElementId) As ElementId
        ' Builds a membrane floor from drawn lines inside one transaction, adding a closing line
        ' when the chain is open, and deletes the drawing lines. A second transaction then lets
        ' ToLinkBase1 place the floor on a raft. Fewer than two lines give Nothing, and a single
        ' line is deleted.
        If LineIds.Count = 0 OrElse typeId Is Nothing Then
            Return Nothing
        End If
        If LineIds.Count = 1 Then
            Dim trans11 As New Autodesk.Revit.DB.Transaction(doc, "Delete")
            trans11.Start()
            doc.Delete(LineIds(0))
            trans11.Commit()
            Return Nothing
        End If
        Dim trans1 As New Autodesk.Revit.DB.Transaction(doc, "Everything")
        trans1.Start()
        Dim level As Level = Nothing
        Dim s As New CurveArray
        ' The loop's end bound is read once, so a closing line appended to LineIds inside the loop
        ' is not visited, but it is still deleted later.
        For i = 0 To LineIds.Count - 1
            Dim ele As Element = doc.GetElement(LineIds(i))
            Dim cur As CurveElement = TryCast(ele, CurveElement)
            If cur Is Nothing Then
                Continue For
            End If

            s.Append(cur.GeometryCurve)
            If i = LineIds.Count - 1 Then
                Dim PreCurve As Element = doc.GetElement(LineIds(0))
                Dim curFst As CurveElement = TryCast(PreCurve, CurveElement)
                Dim newpoint1 As XYZ = curFst.GeometryCurve.GetEndPoint(0)
                Dim newpoint2 As XYZ = curFst.GeometryCurve.GetEndPoint(1)
                Dim point1 As XYZ = cur.GeometryCurve.GetEndPoint(0)
                Dim point2 As XYZ = cur.GeometryCurve.GetEndPoint(1)

                ' A closing line is drawn only when the last line's end is more than 0.0001 ft
                ' from the first line's start and the first line's end is also that far from the
                ' last line's start. It is drawn on a horizontal plane at the height of the first
                ' point.
                If newpoint1.DistanceTo(point2) > 0.0001 AndAlso newpoint2.DistanceTo(point1) > 0.0001 Then
                    Dim l As Line = Line.CreateBound(point2, newpoint1)
                    Dim newPlane1 As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, newpoint1.Z))
                    Dim qs As SketchPlane = SketchPlane.Create(doc, newPlane1)
                    Dim c1 As ModelCurve = doc.Create.NewModelCurve(l, qs)
                    LineIds.Add(c1.Id)
                    s.Append(c1.GeometryCurve)
                End If
            End If
            If level Is Nothing Then
                ' The level is the first Level whose name is contained in the line's 工作平面 string.
                ' A short name contained in a longer one ("1" inside "10") can match first,
                ' depending on collector order.
                Dim l = GetElemParameter(ele, "工作平面").AsString
                l.Remove(0, 2)
                Dim elements2 As ICollection(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Level)).ToElements()

                For Each elem As Level In elements2
                    If l.Contains(elem.Name) Then
                        level = elem
                        Exit For
                    End If
                Next
            End If
        Next
        ' The type comes from m_TypeId. The first closed loop is used if grouping finds one;
        ' otherwise the raw curves are used.
        Dim curveType As FloorType = CType(doc.GetElement(m_TypeId), FloorType)
        Dim oFArr As CurveArrArray = GeometryMath.GetCloseCurveArrEx(s, True)
        If oFArr.Size > 0 Then
            s = oFArr(0)
        End If
        Dim flo As Floor = NewFloor(doc, s, curveType, level, True)
        If Not flo Is Nothing Then
            Dim entity As Entity = Nothing
            entity = RevitDBOClass.GetPropertyEntity(curveType)
            RevitDBOClass.AddProperty(flo, entity)
        End If
        For Each LineId In LineIds
            doc.Delete(LineId)
        Next
        trans1.Commit()
        If flo Is Nothing Then
            Return Nothing
        End If
        Dim trans2 As New Transaction(doc, "Everything")
        trans2.Start()
        ToLinkBase1(doc, flo)
        trans2.Commit()
        Return flo.Id
    End Function

    Public Shared Function NewSKFS_ForLines(ByVal doc As Document, ByVal [LineIds] As List(Of ElementId), ByVal typeId As ElementId) As ElementId
        ' Builds the floor the same way as NewDBFS_ForLines, then cuts one opening along the outer
        ' curves, from GetOutWallCurves, of the walls the floor intersects.
        Dim floorId As ElementId = NewDBFS_ForLines(doc, LineIds, typeId)
        If floorId Is Nothing Then
            Return Nothing
        End If
        Dim flo As Floor = TryCast(doc.GetElement(floorId), Floor)

        Dim col As IList(Of Element) = Nothing
        RevitClass.GetElementByInteserct(doc, GetType(Wall), flo, col)
        If Not col Is Nothing AndAlso col.Count > 0 Then
            Dim WallIds As New List(Of ElementId)
            For Each wall1 As Wall In col
                WallIds.Add(wall1.Id)
            Next
            Dim outerList As New List(Of CustomCurveData)
            GetOutWallCurves(doc, WallIds, False, outerList, 0)
            Dim interCurveArr = New CurveArray
            For Each cCustomCurveData As CustomCurveData In outerList
                interCurveArr.Append(cCustomCurveData.Curve)
            Next
            Dim trans As New Transaction(doc, "Everything")
            trans.Start()
            doc.Create.NewOpening(flo, interCurveArr, True)
            trans.Commit()
        End If
        Return flo.Id
    End Function

    Public Shared Function NewCBFS_ForLines(ByVal doc As Document, ByVal [LineIds] As List(Of ElementId), ByVal typeId As ElementId) As ElementId
        ' Finds the level from the first line's 工作平面 string, as NewDBFS_ForLines does. It builds
        ' the walls with NewCBFSForCurve and deletes the lines in one transaction, and returns
        ' Nothing in every case.
        If LineIds.Count = 0 OrElse typeId Is Nothing Then
            Return Nothing
        End If
        Dim level As Level = Nothing
        Dim cele As Element = doc.GetElement(LineIds(0))
        Dim l = GetElemParameter(cele, "工作平面").AsString
        l.Remove(0, 2)
        Dim elements2 As ICollection(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Level)).ToElements()
        For Each elem As Level In elements2
            If l.Contains(elem.Name) Then
                level = elem
                Exit For
            End If
        Next
        Dim trans1 As New Transaction(doc, "Everything")
        trans1.Start()
        Dim curveType As WallType = TryCast(doc.GetElement(m_TypeId), WallType)
        '新建墙对象
        NewCBFSForCurve(m_app, doc, level, LineIds, curveType, "侧壁防水")
        For Each LineId In LineIds
            doc.Delete(LineId)
        Next
        trans1.Commit()
        Return Nothing
    End Function

    Public Shared Function AddBaseFsType(ByVal doc As Document, ByVal classid As Integer) As ElementId
        ' Creates a CBFS wall type, or a DBFS or SKFS floor type, twice FS_WIDTH wide and tags it
        ' with the matching storage entity and CX material; any other classid gives Nothing. The
        ' Finally commits in every case, so a type made before an exception stays even though
        ' Nothing is returned.
        Dim trans As New Transaction(doc, "Everything")
        trans.Start()
        Dim matchBaseType As ElementId = Nothing
        Try
            Select Case classid
                Case cbfsClassid

                    Dim wallType As WallType = GeometryClass.NewWallType(doc, "CBFS", FS_WIDTH * 2, True)
                    If Not wallType Is Nothing Then

                        matchBaseType = wallType.Id
                        RevitDBOClass.AddProperty(wallType, RevitDBOClass.GetEntity("侧壁防水", doc, Nothing, ""))
                        SetMaterial(doc, wallType, "CX侧壁防水")
                    End If
                Case dbfsClassid

                    Dim floorType As FloorType = GeometryClass.NewFloorType(doc, FS_WIDTH * 2, "DBFS", True)
                    If Not floorType Is Nothing Then
                        matchBaseType = floorType.Id
                        RevitDBOClass.AddProperty(floorType, RevitDBOClass.GetEntity("底板防水", doc, Nothing, ""))
                        SetMaterial(doc, floorType, "CX底板防水")
                    End If
                Case skfsClassid
                    Dim floorType1 As FloorType = GeometryClass.NewFloorType(doc, FS_WIDTH * 2, "SKFS", True)
                    If Not floorType1 Is Nothing Then
                        matchBaseType = floorType1.Id
                        RevitDBOClass.AddProperty(floorType1, RevitDBOClass.GetEntity("上口防水", doc, Nothing, ""))
                        SetMaterial(doc, floorType1, "CX上口防水")
                    End If

            End Select

        Catch ex As Exception
            matchBaseType = Nothing
            MsgBox("新建类型异常", vbOKOnly, "异常")
        Finally
            trans.Commit()
        End Try

        Return matchBaseType
    End Function

    ''' <summary>
    ''' Same as the overload above, but with an explicit width.
    ''' </summary>
    Public Shared Function AddBaseFsType(ByVal doc As Document, ByVal classid As Integer, ByVal width As Double) As ElementId
        Dim trans As New Transaction(doc, "Everything")
        trans.Start()
        Dim matchBaseType As ElementId = Nothing
        Try
            Select Case classid
                Case cbfsClassid

                    Dim wallType As WallType = GeometryClass.NewWallType(doc, "CBFS", width, True)
                    If Not wallType Is Nothing Then
                        matchBaseType = wallType.Id
                        RevitDBOClass.AddProperty(wallType, RevitDBOClass.GetEntity("侧壁防水", doc, Nothing, ""))
                        SetMaterial(doc, wallType, "CX侧壁防水")
                    End If
                Case dbfsClassid

                    Dim floorType As FloorType = GeometryClass.NewFloorType(doc, width, "DBFS", True)
                    If Not floorType Is Nothing Then
                        matchBaseType = floorType.Id
                        RevitDBOClass.AddProperty(floorType, RevitDBOClass.GetEntity("底板防水", doc, Nothing, ""))
                        SetMaterial(doc, floorType, "CX底板防水")
                    End If
                Case skfsClassid
                    Dim floorType1 As FloorType = GeometryClass.NewFloorType(doc, width, "SKFS", True)
                    If Not floorType1 Is Nothing Then
                        matchBaseType = floorType1.Id
                        RevitDBOClass.AddProperty(floorType1, RevitDBOClass.GetEntity("上口防水", doc, Nothing, ""))
                        SetMaterial(doc, floorType1, "CX上口防水")
                    End If

            End Select

        Catch ex As Exception
            matchBaseType = Nothing
            MsgBox("新建类型异常", vbOKOnly, "异常")
        Finally
            trans.Commit()
        End Try

        Return matchBaseType
    End Function

    Public Shared Function GetBaseFsType(ByVal doc As Document, ByVal classid As Integer) As List(Of Element)
        ' Lists wall types of family 基本墙, or floor types of family 楼板, whose 构件类型 matches the
        ' class. Returns Nothing, not an empty list, when none match or the classid is unknown.
        Dim fsName As String = ""
        Dim BaseTypes As New List(Of Element)
        Select Case classid
            Case cbfsClassid
                fsName = "侧壁防水"
                Dim collector1 As New FilteredElementCollector(doc)
                collector1.OfClass(GetType(WallType))
                Dim elements2 As IList(Of Element) = collector1.ToElements()
                For Each e As WallType In elements2
                    Dim s As String = e.Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString()
                    If s = "基本墙" AndAlso fsName.Equals(RevitDBOClass.GetPropertyValue(e, "构件类型", doc)) Then
                        BaseTypes.Add(e)
                    End If
                Next
            Case dbfsClassid
                fsName = "底板防水"
                Dim collector1 As New FilteredElementCollector(doc)
                collector1.OfClass(GetType(FloorType))
                Dim elements2 As IList(Of Element) = collector1.ToElements()
                For Each e As FloorType In elements2
                    Dim s As String = e.Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString()
                    If s = "楼板" AndAlso fsName.Equals(RevitDBOClass.GetPropertyValue(e, "构件类型", doc)) Then
                        BaseTypes.Add(e)
                    End If
                Next
            Case skfsClassid
                fsName = "上口防水"
                Dim collector1 As New FilteredElementCollector(doc)
                collector1.OfClass(GetType(FloorType))
                Dim elements2 As IList(Of Element) = collector1.ToElements()
                For Each e As FloorType In elements2
                    Dim s As String = e.Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString()
                    If s = "楼板" AndAlso fsName.Equals(RevitDBOClass.GetPropertyValue(e, "构件类型", doc)) Then
                        BaseTypes.Add(e)
                    End If
                Next
            Case Else
                Return Nothing
        End Select
        If BaseTypes.Count = 0 Then
            Return Nothing
        Else
            Return BaseTypes
        End If
    End Function


    Public Shared Function CopyBaseFsType(ByVal doc As Document, ByVal Type As Element) As ElementId
        ' Duplicates a membrane type under its name passed through OtherClass.ReMoveEndNum. A type
        ' with no storage entity, or with an unknown 构件类型, comes back unchanged.
        Dim entity As Entity = Nothing
        entity = RevitDBOClass.GetPropertyEntity(Type)
        If entity Is Nothing Then
            Return Type.Id
        End If
        Dim stz As String = RevitDBOClass.GetPropertyValue(Type, "构件类型", doc)
        Dim nm As String = Type.Name
        OtherClass.ReMoveEndNum(nm)
        Select Case stz
            Case "侧壁防水"
                Dim wType As WallType = TryCast(GeometryClass.CopyElementType(doc, Type, nm), WallType)
                Return wType.Id
            Case "底板防水"
                Dim wType As FloorType = TryCast(GeometryClass.CopyElementType(doc, Type, nm), FloorType)
                Return wType.Id
            Case "上口防水"
                Dim wType As FloorType = TryCast(GeometryClass.CopyElementType(doc, Type, nm), FloorType)
                Return wType.Id
            Case Else
                Return Type.Id
        End Select
    End Function
End Class
