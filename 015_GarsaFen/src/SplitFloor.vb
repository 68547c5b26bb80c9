' Revit external commands that reshape model elements. SplitFloorClass takes pre-selected or
' picked floors, reads the edge loops of one face from each, and divides them into separate outer
' boundaries with their holes. It makes one new floor or foundation slab per region, restores its
' height offset, re-slopes it when the face was tilted and cuts the holes as openings. It then
' deletes the originals in a final transaction. CreateFloorByEdgeArray does a similar split from
' edge arrays in two transactions, and ChangeTypeName gives selected elements duplicated types
' whose names carry a user-typed suffix.
Imports System.Collections
Imports System.Collections.Generic
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
''' <summary>
''' Manual transaction mode means nothing here changes the model unless the command opens its own
''' Transaction, which every editing step below does.
''' </summary>
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class SplitFloorClass
    Implements IExternalCommand

    ''' <summary>
    ''' Set at the start of each SplitFloors run and read by its loops; Execute in this class does
    ''' not reset them.
    ''' </summary>
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' The split runs only when Item1 of the tuple returned by IsCheckMajor is True; otherwise
        ' a dialog is shown and the command reports Failed without reading the selection.
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(CType(21, LockClass.SpecialtyProductEnum)).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        Return SplitFloors(commandData)
    End Function

    ''' <summary>What the command runs once its licence check has passed.</summary>
    Private Function SplitFloors(ByVal commandData As ExternalCommandData) As Result

        ' While the handler's form is not Nothing, the command stops with Failed before storing
        ' anything or touching the model.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If

        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim elemSetW As List(Of Element) = RevitLibIxreVik.RevitVersionClass.GetSelectElems(m_revit.Application.ActiveUIDocument)
        Dim elems As New List(Of Element)
        Dim elemImg As FuncIxreVik.CreationClass
        For Each elem1 As Element In elemSetW
            ' Only elements whose runtime type is exactly Floor are kept, so subclasses of Floor
            ' are excluded by this comparison.
            If elem1.GetType() = GetType(Autodesk.Revit.DB.Floor) Then
                elems.Add(elem1)
            End If
        Next
        ' Interactive picking is offered only when the pre-selection held no Floor; cancelling the
        ' pick raises an exception that ends the command as Succeeded with nothing changed.
        If elems.Count = 0 Then
            Dim frs As IList(Of Reference) = Nothing
            Try
                frs = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New FloorSelectFilter, "选择要分离的板")
            Catch ex As Exception
                Return Result.Succeeded
            End Try
            If frs IsNot Nothing Then
                For Each fr As Reference In frs
                    Dim elem2 As Element = m_activeDoc.GetElement(fr.ElementId)
                    ' Picked references are checked against the exact Floor type again, so an
                    ' element passed by FloorSelectFilter but of another type is dropped here.
                    If elem2.GetType() = GetType(Autodesk.Revit.DB.Floor) Then
                        elems.Add(elem2)
                    End If
                Next
            End If
        End If
        elemImg = New FuncIxreVik.CreationClass()
        Dim deleElems As New List(Of Element)
        For Each elem As Element In elems
            Dim list As New CurveArray()
            Dim curArrArrHole As New CurveArrArray()
            Dim geoList As List(Of Face) = GeometryClass.GetUFaceFromInstance1(m_activeDoc, m_app, elem)
            ' An element with no usable face is skipped, so it is neither rebuilt nor deleted.
            If geoList Is Nothing OrElse geoList.Count = 0 Then
                ' This skips the element, which is kept and not queued for deletion.
                Continue For
            End If
            ' The angle between the face normal at parameter (0.5, 0.5) and +Z tells flat from
            ' sloped: 0 (facing up) or π (facing down) means horizontal, while any other value,
            ' such as 0.26 for a 15° tilt, sends the boundary through projection and re-sloping
            ' below.
            Dim ang As Double = (geoList(0).ComputeNormal(New UV(0.5, 0.5))).AngleTo(XYZ.BasisZ)
            Dim loops As IList(Of CurveLoop) = geoList(0).GetEdgesAsCurveLoops()
            Dim isPtDeleted As Boolean = False
            ' Each returned item pairs one outer boundary (floor) with the hole loops (hole) that
            ' belong to it.
            Dim faceHoleCrvAryList = GeometryClass.GetBoardFloorHoleCurveArray(loops, isPtDeleted)
            ' With one region or none there is nothing to split, so the floor is left in place and
            ' not queued for deletion.
            If faceHoleCrvAryList.Count <= 1 Then
                Continue For
            End If
            ' The original is only queued here; its level, offset and type are still read in each
            ' region pass, and it is deleted after every region has been built.
            deleElems.Add(elem)
            ' One Transaction object is reused, started and committed twice per region: once to
            ' create the slab and once to add its openings.
            Dim trans As New Transaction(m_activeDoc, "Cut Floor")
            For Each floorHoleCurveArray As GeometryClass.FloorHoleCurveArray In faceHoleCrvAryList
                list = floorHoleCurveArray.floor
                curArrArrHole = floorHoleCurveArray.hole
                Dim zVec As Double
                ' The Z of the first curve's start point becomes the flat height onto which a
                ' sloped boundary is projected.
                zVec = list.Item(0).GetEndPoint(0).Z
                Dim listSrc As CurveArray = Nothing
                ' For a tilted face the original 3D curves are kept in listSrc and the boundary is
                ' replaced by its projection at zVec, because the new slab is sketched flat;
                ' listSrc later supplies the heights for re-sloping.
                If Not GeometryMath.double_equals(ang, 0) AndAlso Not GeometryMath.double_equals(ang, Math.PI) Then
                    listSrc = list
                    list = GeometryMath.CurveArrVerticalToZ(list, zVec)
                End If
                Dim level As Level = m_activeDoc.GetElement(elem.get_Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId)
                Dim offset As Double = elem.get_Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble
                trans.Start()
                Dim createFloor As Floor = Nothing
                ' The category picks the creation call; for a category other than floors or
                ' structural foundations createFloor stays Nothing, so that region gets no slab
                ' and no openings.
                If elem.Category.Id.IntegerValue = CategoryEnum.OST_Floors Then
                    Dim floorType As Element = m_activeDoc.GetElement(elem.GetTypeId)
                    Dim comp As CompoundStructure = CType(floorType, HostObjAttributes).GetCompoundStructure
                    ' A VariableLayerIndex of -1 leaves the compound structure with no variable
                    ' layer, and writing it back changes the type itself, so every element of that
                    ' floor type is affected, not only the new slab.
                    comp.VariableLayerIndex = -1
                    CType(floorType, HostObjAttributes).SetCompoundStructure(comp)
                    createFloor = RevitLibIxreVik.RevitVersionClass.NewFloor(m_activeDoc, list, CType(floorType, FloorType), level, True)
                    '创建楼板

                ElseIf elem.Category.Id.IntegerValue = CategoryEnum.OST_StructuralFoundation Then
                    Dim floorType As Element = m_activeDoc.GetElement(elem.GetTypeId)
                    createFloor = RevitLibIxreVik.RevitVersionClass.NewFoundationSlab(m_activeDoc, list, CType(floorType, FloorType), level, True, XYZ.BasisZ.Negate)
                    '创建基础底板

                End If
                If createFloor IsNot Nothing Then
                    ' The new slab is created on the level, so the original's height offset is
                    ' copied onto it.
                    createFloor.get_Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(offset)

                    ' Re-sloping: for each boundary start point, the first projected curve passing
                    ' within 0.01 of it gives the source height, taken from the matching source
                    ' curve's start, end or interpolated point; for a point 4 from the start of a
                    ' 10-long curve the parameter is 0.4.
                    If Not GeometryMath.double_equals(ang, 0) AndAlso Not GeometryMath.double_equals(ang, Math.PI) Then
                        Dim ptList As List(Of XYZ) = New List(Of XYZ)
                        For Each crv As Curve In list
                            Dim pt As XYZ = crv.GetEndPoint(0)
                            Dim ptNew As XYZ = Nothing

                            Dim ln As Line = Line.CreateBound(New XYZ(pt.X, pt.Y, pt.Z + 10), New XYZ(pt.X, pt.Y, pt.Z - 10))

                            For i As Integer = 0 To list.Size - 1
                                Dim crv1 As Autodesk.Revit.DB.Curve = list.Item(i)
                                If crv1.Distance(pt) < 0.01 Then
                                    If crv1.GetEndPoint(0).DistanceTo(pt) < 0.01 Then
                                        ptList.Add(New XYZ(pt.X, pt.Y, listSrc.Item(i).GetEndPoint(0).Z))
                                        Exit For
                                    ElseIf crv1.GetEndPoint(1).DistanceTo(pt) < 0.01 Then
                                        ptList.Add(New XYZ(pt.X, pt.Y, listSrc.Item(i).GetEndPoint(1).Z))
                                        Exit For
                                    Else
                                        Dim param As Double = crv1.GetEndPoint(0).DistanceTo(pt) / crv1.Length
                                        ptList.Add(New XYZ(pt.X, pt.Y, listSrc.Item(i).Evaluate(param, True).Z))
                                        Exit For
                                    End If
                                End If
                            Next
                        Next
                        ' The collected points carry the original heights, and
                        ' FloorMatchingToListPt is given them to bring the flat slab back to the
                        ' tilted shape.
                        If ptList.Count > 0 Then
                            GeometryClass.FloorMatchingToListPt(createFloor, ptList)
                        End If
                    End If
                End If
                ' The slab is committed before its holes are computed, so it exists as a host when
                ' the second transaction adds openings.
                trans.Commit()
                Dim sketch As New CurveArrArray
                ' Each hole loop is clipped against this region's boundary (the projected one when
                ' sloped); a Nothing result means the loop is used whole, otherwise every clipped
                ' piece becomes its own opening loop.
                For Each curArr As CurveArray In curArrArrHole
                    Dim cutArrArr = GeometryClass.CutCurveArr(curArr, list)
                    If cutArrArr IsNot Nothing Then
                        For Each cutArr As CurveArray In cutArrArr
                            sketch.Append(cutArr)
                        Next
                    Else
                        sketch.Append(curArr)
                    End If
                Next
                trans.Start()
                If sketch.Size > 0 AndAlso createFloor IsNot Nothing Then
                    ' The sketch of this region is applied only to the slab made from this region.
                    GeometryClass.AddOpening(createFloor, list, sketch, m_activeDoc)
                End If
                trans.Commit()
            Next
        Next
        ' Originals are deleted in their own transaction only when at least one floor was split; a
        ' run that split nothing opens no transaction here.
        If deleElems.Count > 0 Then
            Dim trans1 As New Transaction(m_activeDoc, "DeleteOld")
            trans1.Start()
            For Each elem As Element In deleElems
                m_activeDoc.Delete(elem.Id)
            Next
            trans1.Commit()

        End If
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Builds one floor or foundation slab per region from edge arrays and deletes the original in
    ''' a single transaction, so any failed creation or exception rolls all of it back and returns
    ''' the original element. It returns the first new floor, appending every new floor to listFloor
    ''' when a list is passed. Openings are cut in a second transaction, where an exception rolls
    ''' back only the openings and is rethrown, leaving the committed floors in place.
    ''' </summary>
    Public Function CreateFloorByEdgeArray(ByVal doc As Document, ByVal app As Application, ByVal elem As Element, ByRef listFloor As List(Of Element)) As Element

        Dim isPtDeleted As Boolean = False
        Dim list As List(Of GeometryClass.FloorHoleEdgeArray) = GeometryClass.GetBoardFloorHoleEdgeArray(doc, app, elem, isPtDeleted)
        If list Is Nothing OrElse list.Count = 0 Then
            Return Nothing
        End If
        Dim trans As Transaction = New Transaction(doc, "CreateFloor")
        Dim create As Element = Nothing
        Dim typeEle As FloorType = doc.GetElement(elem.GetTypeId)
        Dim offsetV As Double = elem.get_Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble()
        Dim level As Level = CType(doc.GetElement(elem.get_Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId()), Level)
        Dim isStr As Boolean = False
        ' The structural flag of the original is carried over as True only when its parameter
        ' reads 1.
        If elem.get_Parameter(BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL).AsInteger() = 1 Then
            isStr = True
        End If
        ' Hole loops are keyed by the new floor's integer id so openings can be cut after the
        ' creation transaction commits.
        Dim dic As Dictionary(Of Integer, CurveArrArray) = New Dictionary(Of Integer, CurveArrArray)()
        trans.Start()
        Try
            For Each item As GeometryClass.FloorHoleEdgeArray In list
                'floor：创建楼板的外轮廓线，hole：创建楼板的洞口
                Dim floor_ As EdgeArray = item.floor
                Dim hole As EdgeArrayArray = item.hole
                Dim curveArr As CurveArray = New CurveArray()
                For Each edge As Edge In floor_
                    curveArr.Append(edge.AsCurve())
                Next
                Dim newFloor As Floor = Nothing
                ' The type's IsFoundationSlab flag, not the category, decides between a floor and
                ' a foundation slab.
                If typeEle.IsFoundationSlab = False Then
                    newFloor = RevitLibIxreVik.RevitVersionClass.NewFloor(doc, curveArr, typeEle, level, isStr)
                    '创建楼板

                Else
                    newFloor = RevitLibIxreVik.RevitVersionClass.NewFoundationSlab(doc, curveArr, typeEle, level, isStr, XYZ.BasisZ)
                    '创建基础底板

                End If
                ' Rolling back here also discards any floors already created earlier in this call,
                ' and the original element is returned unchanged.
                If newFloor Is Nothing Then
                    trans.RollBack()
                    Return elem
                Else
                    If create Is Nothing AndAlso newFloor IsNot Nothing Then
                        create = newFloor
                    End If
                    If listFloor IsNot Nothing AndAlso newFloor IsNot Nothing Then
                        listFloor.Add(newFloor)
                    End If
                    Dim paraNoc As Parameter = newFloor.get_Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM)
                    If paraNoc IsNot Nothing Then
                        paraNoc.[Set](offsetV)
                    End If
                    Dim curArrArray As CurveArrArray = New CurveArrArray()
                    For Each edgeArray As EdgeArray In hole
                        Dim curArr As CurveArray = New CurveArray()
                        For Each migEdge As Edge In edgeArray
                            curArr.Append(migEdge.AsCurve())
                        Next

                        ' Hole arrays with no edges are skipped so no empty loop is handed to
                        ' NewOpening.
                        If curArr.Size > 0 Then
                            curArrArray.Append(curArr)
                        End If
                    Next

                    dic.Add(newFloor.Id.IntegerValue, curArrArray)
                End If
            Next
            ' Deleting the original inside the same transaction keeps creation and deletion
            ' all-or-nothing.
            doc.Delete(elem.Id)

        Catch ex As Exception
            trans.RollBack()
            Return elem
        End Try
        trans.Commit()
        trans.Start()
        Try
            If dic.Count > 0 Then
                Dim newFloor As Floor = Nothing
                Dim curArrArray As CurveArrArray = Nothing
                For Each item As KeyValuePair(Of Integer, CurveArrArray) In dic
                    newFloor = CType(doc.GetElement(New ElementId(item.Key)), Floor)
                    curArrArray = item.Value
                    If curArrArray Is Nothing OrElse curArrArray.Size = 0 Then
                        Continue For
                    End If

                    For Each curArr0 As CurveArray In curArrArray
                        ' The third argument asks NewOpening for a cut perpendicular to the face,
                        ' made once for each hole loop of this floor.
                        doc.Create.NewOpening(newFloor, curArr0, True)
                    Next
                Next

            End If
        Catch ex As Exception
            trans.RollBack()
            Throw
        End Try
        trans.Commit()
        Return create
    End Function
End Class

<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class ChangeTypeName
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document
    ''' <summary>
    ''' Category ids compared against Category.Id.IntegerValue; an element whose category is not
    ''' listed keeps its type and is counted as unmodified.
    ''' </summary>
    Private ints() As Integer = {BuiltInCategory.OST_Walls, BuiltInCategory.OST_GenericModel, BuiltInCategory.OST_Columns, BuiltInCategory.OST_StairsRailing,
                BuiltInCategory.OST_Floors, BuiltInCategory.OST_Stairs, BuiltInCategory.OST_Windows, BuiltInCategory.OST_StructuralFoundation,
                BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_StructuralFraming, BuiltInCategory.OST_Doors}
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim SelectedElements As List(Of Element) = RevitLibIxreVik.RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        Dim count As Integer = SelectedElements.Count

        Dim isFilter As Boolean = True
        Dim elment As Element
        Dim Frs As IList(Of Reference) = Nothing
        Dim isExist As Boolean = True
        ' Picking repeats until at least one element is chosen or the user answers No; cancelling
        ' the pick ends the command as Succeeded.
        If count = 0 Then
            While isExist
                Try
                    Frs = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New TJSelectFilter(), "选择构件")
                Catch ex As Exception
                    Return Result.Succeeded
                End Try
                If Frs Is Nothing OrElse Frs.Count = 0 Then

                    If MsgBox("当前选择构件个数为0，是否继续选择构件。", MsgBoxStyle.YesNo, "请选择") = MsgBoxResult.No Then
                        isExist = False
                        Return Result.Succeeded
                    End If
                Else
                    isExist = False
                End If
            End While

            ' The count becomes the number of picked references, shown in the form and used for
            ' the unmodified tally.
            count = Frs.Count
        Else
            ' With a pre-selection, isFilter False makes the loop below walk SelectedElements
            ' instead of picked references.
            isFilter = False
        End If
        Dim str As String = ""
        Dim form As ChangeTypeNameFrm = New ChangeTypeNameFrm()
        form.init(count)
        form.ShowDialog()
        ' Only OK continues, with TextBox1's text as the suffix; any other result exits before a
        ' transaction is opened.
        If form.DialogResult = System.Windows.Forms.DialogResult.OK Then
            str = form.TextBox1.Text
        Else
            Return Result.Succeeded
        End If
        Dim num As Integer = 0
        Dim trans As Transaction = New Transaction(m_activeDoc, "ChangeTypeName")
        trans.Start()
        If Not isFilter Then
            For Each ssrf As Element In SelectedElements
                elment = m_activeDoc.GetElement(ssrf.Id)
                If ints.Contains(elment.Category.Id.IntegerValue) Then
                    If Not elment.GetType() Is Nothing Then
                        Dim elt As ElementType = m_activeDoc.GetElement(elment.GetTypeId)
                        ' The new type name is the current name, a hyphen and the suffix, so "Wall
                        ' 200" with suffix "A" becomes "Wall 200-A"; elements sharing a type reuse
                        ' the same duplicate through ElementTypeDuplicate.
                        Dim ele_dup As ElementType = ElementTypeDuplicate(m_activeDoc, elt, elt.Name & "-" & str)
                        elment.ChangeTypeId(ele_dup.Id)
                        num = num + 1

                    End If

                End If
            Next
        Else
            For Each ssref As Reference In Frs
                elment = m_activeDoc.GetElement(ssref.ElementId)
                If ints.Contains(elment.Category.Id.IntegerValue) Then
                    If Not elment.GetType() Is Nothing Then
                        Dim elt As ElementType = m_activeDoc.GetElement(elment.GetTypeId)
                        Dim ele_dup As ElementType = ElementTypeDuplicate(m_activeDoc, elt, elt.Name & "-" & str)
                        elment.ChangeTypeId(ele_dup.Id)
                        num = num + 1

                    End If

                End If
            Next
        End If


        ' The unmodified count is count minus num: 5 selected with 3 in listed categories reports
        ' 3 and 2; the message is shown while the transaction is still open and before the commit.
        MsgBox("已成功修改的构件个数：" & num.ToString() & vbCrLf & "未修改的构件个数：" & (count - num).ToString() & "族类别不支持修改后缀名" & vbCrLf &
                           "支持以下族类别添加修改后缀名：墙、常规模型、幕墙系统、柱、栏杆扶手、楼板、楼梯、窗、结构基础、结构柱、结构框架和门。", MsgBoxStyle.OkOnly, "提示")
        trans.Commit()
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Searches types of the same .NET class and category for one with the new name and the same
    ''' family name, returning it when found; only otherwise is a duplicate made, so repeating a
    ''' suffix on the same type reuses its earlier duplicate.
    ''' </summary>
    Private Function ElementTypeDuplicate(doc As Document, type As ElementType, newName As String) As ElementType
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
        Dim eleList As IList(Of Element) = collector.OfClass(type.GetType).OfCategoryId(type.Category.Id).ToElements()
        For Each cur As Element In eleList
            If newName = cur.Name Then
                Dim et As ElementType = cur
                If type.FamilyName = et.FamilyName Then
                    Return cur
                End If
            End If
        Next
        Dim ty_new As ElementType = type.Duplicate(newName)
        Return ty_new
    End Function
End Class


''' <summary>
''' Carries the command attributes but declares no members and does not implement IExternalCommand.
''' </summary>
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class BDZSZ
End Class
