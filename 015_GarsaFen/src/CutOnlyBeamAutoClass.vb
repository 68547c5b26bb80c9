' Finds level beams in the active view that floors do not fully cover, and gives the uncovered
' spans a duplicated type whose name ends in "-单". Execute, and the similar init, gather beams of
' six class names and build a downward solid under each one. They then find the floors that solid
' touches in the active view. Beams touching no floor just switch to the duplicated type; the
' others go to GetDLelems, which deletes the beam and recreates covered spans with the original
' type and uncovered spans with the duplicated type. All edits run in one manual transaction, and
' Execute reports beams it could not handle through CheckResult entries shown in a
' MisplacementForm.
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports ComponentFunctionLib.GeometryClass
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports Autodesk.Revit.DB.Structure
Imports RevitGeometryLib
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class CutOnlyBeamAutoClass
    Implements Autodesk.Revit.UI.IExternalCommand

    ''' <summary>
    ''' Command data, application and document are stored by Execute, and the last two also by init,
    ''' so both entry points share them; the helper methods take the document as a parameter
    ''' instead.
    ''' </summary>
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' Declining the confirmation returns Succeeded before any transaction starts, so the model
        ' is left untouched.
        Dim btn As TaskDialogResult = TaskDialog.Show("提示：", "将当前视图中自动查询无板的梁，并自动打断和重命名，是否继续？", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
        If btn = TaskDialogResult.No Then
            Return Result.Succeeded
        End If
        ' Collects one CheckResult per problem found; the report form is shown only if this list
        ' is non-empty after the commit.
        Dim cheRes As List(Of CheckResult) = New List(Of CheckResult)
        Dim beamList As List(Of Element) = New List(Of Element)
        ' Beams are gathered from the active view only, one call per class name, so a beam
        ' matching two names would appear twice.
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "框架梁", m_activeDoc.ActiveView))
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "独立梁", m_activeDoc.ActiveView))
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "次梁", m_activeDoc.ActiveView))
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "暗梁", m_activeDoc.ActiveView))
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "连梁", m_activeDoc.ActiveView))
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "楼梯梁", m_activeDoc.ActiveView))
        ' An empty beam list is only recorded as a CheckResult; execution continues, and the empty
        ' loop simply produces no new beams.
        If beamList.Count = 0 Then
            Dim cr As CheckResult = New CheckResult()
            cr.FunctionName = "自动设置单梁"
            cr.FailReason = "工程中未找到结构框架"
            cr.ProcessingMode = "楼层中未找到结构框架，请核查模型后重新设置单梁。"
            cheRes.Add(cr)
        End If
        '创建事务
        Dim tr As Transaction = New Transaction(m_activeDoc, "New Beam")
        tr.Start()
        '新创建的单梁
        Dim newBeamList As List(Of Element) = New List(Of Element)
        ' Every collected element is cast to FamilyInstance here, because the elevation parameters
        ' and ChangeTypeId below need an instance.
        For Each beam As FamilyInstance In beamList
            Dim left As Double = beam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).AsDouble()
            Dim right As Double = beam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).AsDouble()
            ' Only beams whose two end elevations match are processed; sloped beams are skipped
            ' and keep their type.
            If Not GeometryMath.double_equals(left, right) Then
                Continue For
            End If
            Dim elems As IList(Of Element) = Nothing
            Dim width As Double
            Dim height As Double
            GetBeamDimensionSize(m_activeDoc, beam, width, height)
            Dim s As Solid = Nothing
            ' The probe solid is built from the location curve with the beam width, half the beam
            ' height and a downward direction, so it reaches the floors lying just under the beam
            ' line.
            s = GeometryClass.CreateSolidFormCurve(m_activeDoc, GetLocationCurve(beam), width, height / 2, New XYZ(0, 0, -1))
            ' Floors are searched only in the active view. Beams here are also collected from the
            ' active view.
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, m_activeDoc.ActiveView.Id, GetType(Floor), BuiltInCategory.OST_Floors, s, elems)
            ' No floor touches the beam, so the whole beam is uncovered: it keeps its geometry and
            ' only switches to the "-单" type, which is reused if it already exists.
            If (IsNothing(elems) OrElse elems.Count = 0) Then
                Dim originType As ElementType = m_activeDoc.GetElement(beam.GetTypeId())
                Dim newType As ElementType = ElementTypeDuplicate(m_activeDoc, originType, originType.Name + "-单")
                newBeamList.Add(m_activeDoc.GetElement(beam.ChangeTypeId(newType.Id)))
            Else
                Dim cr1 As CheckResult = New CheckResult()
                Dim newBeams As List(Of Element) = GetDLelems(m_activeDoc, beam, elems, cr1)
                ' A report entry is kept only when GetDLelems filled in the passed CheckResult by
                ' setting its FunctionName.
                If cr1.FunctionName <> "" Then
                    cheRes.Add(cr1)
                End If
                If Not IsNothing(newBeams) AndAlso newBeams.Count <> 0 Then
                    newBeamList.AddRange(newBeams)
                End If
            End If
        Next


        ' Null entries are skipped so the selection list holds only real element ids.
        Dim newBeamIds As List(Of ElementId) = New List(Of ElementId)
        For Each item As Element In newBeamList
            If Not item Is Nothing Then
                newBeamIds.Add(item.Id)
            End If
        Next

        '2021.11.13,检测是否有板厚大于80mm的板族
        Dim floorNum As Integer = 0
        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_activeDoc)
        ' The category collector returns both floor types and floor instances; the type check
        ' below keeps only FloorType elements.
        Dim allFloors As List(Of Element) = collector.OfCategory(BuiltInCategory.OST_Floors).ToElements().ToList()
        For Each myFloor As Element In allFloors
            If myFloor.GetType() = GetType(FloorType) Then
                Dim thick As Double = GetFloorDescrip(myFloor, m_activeDoc)
                ' GetFloorDescrip returns millimetres, so 80 here means 80 mm of total structural
                ' layer thickness.
                If thick > 80 Then
                    floorNum += 1
                End If
            End If
        Next

        ' The check runs after all beams were already modified, so answering No rolls back every
        ' type duplication, deletion and new beam made in this transaction.
        If floorNum = 0 Then
            Dim msgResult As Microsoft.VisualBasic.MsgBoxResult = MsgBox("楼层中未找到板厚大于80mm的板族，是否继续设置单梁。" & vbCrLf _
                                                                         & "点击【是】全部设置为单梁；" & vbCrLf _
                                                                         & "点击【否】退出自动设置单梁命令；" & vbCrLf _
                                                                         & "建议核查模型后再重新设置单梁。", MsgBoxStyle.YesNo, "提示")
            If msgResult = MsgBoxResult.No Then
                tr.RollBack()
                Return Result.Succeeded
            End If
        End If

        ' The new "-单" beams are selected before the commit, so the user sees exactly which spans
        ' changed.
        RevitVersionClass.SetSelectElemIds(commandData.Application.ActiveUIDocument, newBeamIds)
        tr.Commit()
        If cheRes.Count <> 0 Then
            ' The form is shown modeless, owned by the Revit main window through its process
            ' handle, after the transaction is committed.
            Dim form As MisplacementForm = New MisplacementForm()
            form.InitTreeView(m_revit.Application.ActiveUIDocument, cheRes)
            Dim win32Hnd As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            form.Show(System.Windows.Forms.Control.FromHandle(win32Hnd))
        End If
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' 获取楼板厚度
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Function GetFloorDescrip(elem As Element, doc As Document) As Double
        ' The element is converted implicitly to FloorType, so callers must pass a floor type, not
        ' a floor instance.
        Dim tmpFloorType As FloorType = Nothing
        Dim tmpLength_1 As Double = 0.0
        tmpFloorType = elem
        ' Sums the widths of layers whose function is Structure and converts feet to millimetres;
        ' for example, a 0.5 ft structure layer plus a finish layer gives 152.4, while a missing
        ' compound structure gives 0.
        Dim tmpCs As CompoundStructure = tmpFloorType.GetCompoundStructure()
        If Not tmpCs Is Nothing Then
            Dim layers As IList(Of CompoundStructureLayer) = tmpCs.GetLayers()
            If Not layers Is Nothing Then
                For Each layer As CompoundStructureLayer In layers
                    If MaterialFunctionAssignment.Structure = layer.Function Then
                        tmpLength_1 += layer.Width * 304.8
                    End If
                Next
            End If
        End If
        Return tmpLength_1
    End Function

    ''' <summary>
    ''' 复制图元类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="type"></param>
    ''' <param name="newName"></param>
    ''' <returns></returns>
    Private Function ElementTypeDuplicate(doc As Document, type As ElementType, newName As String) As ElementType
        ' Looks for an existing type of the same class and category with the target name and
        ' family, so repeated runs reuse that type instead of creating a second type with the same
        ' name.
        Dim beamsType As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(type.GetType()).OfCategoryId(type.Category.Id).ToElements()
        For Each item As Element In beamsType
            If newName = item.Name AndAlso type.FamilyName = DirectCast(item, ElementType).FamilyName Then
                Return item
            End If
        Next
        Return type.Duplicate(newName)
    End Function

    ''' <summary>
    ''' Variant of Execute with no CheckResult report and no floor-thickness question: every level
    ''' beam is passed to GetDLelems, whether or not a floor was found.
    ''' </summary>
    Public Sub init(uiapp As UIApplication, uidoc As UIDocument)
        m_app = uiapp.Application
        m_activeDoc = uidoc.Document
        Dim btn As TaskDialogResult = TaskDialog.Show("提示：", "将当前视图中自动查询无板的梁，并自动打断和重命名，是否继续？", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
        If btn = TaskDialogResult.No Then
            Return
        End If

        Dim beamList As List(Of Element) = New List(Of Element)
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "框架梁", m_activeDoc.ActiveView))
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "独立梁", m_activeDoc.ActiveView))
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "次梁", m_activeDoc.ActiveView))
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "暗梁", m_activeDoc.ActiveView))
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "连梁", m_activeDoc.ActiveView))
        beamList.AddRange(GetRevitElementClass.GetElementByClassName(m_activeDoc, "楼梯梁", m_activeDoc.ActiveView))

        '创建事务
        Using tr As Transaction = New Transaction(m_activeDoc, "New Beam")
        tr.Start()
        '新创建的单梁
        Dim newBeamList As List(Of Element) = New List(Of Element)
        For Each beam As FamilyInstance In beamList
            Dim left As Double = beam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).AsDouble()
            Dim right As Double = beam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).AsDouble()
            If Not GeometryMath.double_equals(left, right) Then
                Continue For
            End If
            Dim elems As IList(Of Element) = Nothing
            Dim width As Double
            Dim height As Double
            GetBeamDimensionSize(m_activeDoc, beam, width, height)
            Dim s As Solid = Nothing
            ' Unlike Execute, the solid depth argument here is the fixed value 2 instead of half
            ' the beam height.
            s = GeometryClass.CreateSolidFormCurve(m_activeDoc, GetLocationCurve(beam), width, 2, New XYZ(0, 0, -1))
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, m_activeDoc.ActiveView.Id, GetType(Floor), BuiltInCategory.OST_Floors, s, elems)
            '2019.11.07,添加碰不到楼板的梁
            Dim newBeams As List(Of Element) = GetDLelems(m_activeDoc, beam, elems)
            If Not IsNothing(newBeams) Then
                newBeamList.AddRange(newBeams)
            End If
        Next
        Dim newBeamIds As List(Of ElementId) = New List(Of ElementId)
        For Each item As Element In newBeamList
            newBeamIds.Add(item.Id)
        Next
        '完成后选中新创建的单梁
        RevitVersionClass.SetSelectElemIds(uidoc, newBeamIds)
        tr.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Splits one beam by the floors that cover it: linesBeam starts as the whole location curve,
    ''' and each floor in turn trims away the parts it covers. When every floor was skipped, the
    ''' optional CheckResult is filled in and nothing changes; otherwise the beam is deleted,
    ''' covered pieces are recreated with the original type, and uncovered pieces are recreated with
    ''' the "-单" type and returned.
    ''' </summary>
    Private Function GetDLelems(ByVal doc As Document, ByVal beam As Element, ByVal floors As List(Of Element), Optional ByRef cr As CheckResult = Nothing) As List(Of Element)
        Dim retBeams As List(Of Element) = New List(Of Element)
        Dim linesBeam As List(Of Curve) = New List(Of Curve)
        Dim newlinesBeam As List(Of Curve) = New List(Of Curve)
        For Each fl As Element In floors
            Dim curves As CurveArray = New CurveArray()
            '2020.12.04修改，取超出范围1000mm板边界
            curves = GetWBCurveArrFromFloor(doc, doc.Application, fl, 1)
            '以下是针对梁顶面相对板顶面倾斜，不能打断的问题，改为使用二维打断

            '2020.06.08修改，解决倾斜梁与板不重叠问题，
            Dim newPt As XYZ = New XYZ(GetLocationCurve(beam).GetEndPoint(0).X, GetLocationCurve(beam).GetEndPoint(0).Y, curves(0).GetEndPoint(0).Z)
            ' The beam end points are moved to the Z of the floor boundary, so the 2D cut works
            ' even when the beam top is not level with the floor top.
            Dim newPt2 As XYZ = New XYZ(GetLocationCurve(beam).GetEndPoint(1).X, GetLocationCurve(beam).GetEndPoint(1).Y, curves(0).GetEndPoint(0).Z)
            Dim lineTemp As Curve = CreateLine(newPt, newPt2)
            Dim lsNewLine As List(Of Curve) = CutCurve(lineTemp, curves)
            ' A floor whose boundary yields no pieces from CutCurve is ignored for this beam.
            If lsNewLine.Count = 0 Then
                Continue For
            End If

            '原来这里是使用beam实体与floor打断，碰到不相交的会砸错误，改为用梁与板边框打断，2020.01.06
            Dim cutSolid As Solid = Nothing
            Try
                ' The floor boundary is extruded downward by 9.84 internal units to make a cutting
                ' solid; a null solid or any exception skips this floor, leaving linesBeam as it
                ' was.
                cutSolid = CreateSolidFormCurveArr(doc, curves, 9.84, New XYZ(0, 0, -1))
                If IsNothing(cutSolid) Then
                    Continue For
                End If

            Catch ex As Exception
                Continue For
            End Try

            ' linesBeam is seeded with the full location curve only when the first floor reaches
            ' this point, so it stays empty when every floor was skipped.
            If linesBeam.Count = 0 Then
                linesBeam.Add(GetLocationCurve(beam))
            End If
            Dim curveArrArry As SolidCurveIntersectionOptions = New SolidCurveIntersectionOptions()
            ' Keeps only the segments lying outside the floor solid. For example, a beam from X 0
            ' to 10 under a floor spanning X 0 to 6 leaves the segment from 6 to 10.
            curveArrArry.ResultType = SolidCurveIntersectionMode.CurveSegmentsOutside
            Dim insolidLine As List(Of Curve) = New List(Of Curve)
            For Each item As Curve In linesBeam
                Dim intersection As SolidCurveIntersection = cutSolid.IntersectWithCurve(item, curveArrArry)
                If intersection.SegmentCount <> 0 Then
                    insolidLine.AddRange(intersection.ToList())
                End If
            Next
            If insolidLine.Count = 0 Then
                ' Once nothing remains outside a floor, the beam is fully covered: an empty list
                ' is returned and the beam is neither deleted nor retyped.
                Return retBeams
            End If
            linesBeam = insolidLine
        Next

        ' An empty linesBeam here means no floor produced a usable boundary or solid, so the beam
        ' is reported as not covered and is left unchanged.
        If linesBeam.Count = 0 AndAlso Not IsNothing(cr) Then
            cr.FunctionName = "自动设置单梁"
            cr.FailReason = "板未覆盖到梁中线"
            cr.ElemID = beam.Id.ToString
            cr.ProcessingMode = "板未完全覆盖梁中心线，不执行自动设置单梁，核实后调整板边界重新自动设置单梁或手动设置单梁。"
            Return retBeams
        End If

        Dim ptList As List(Of XYZ) = New List(Of XYZ)
        For Each item As Curve In linesBeam
            ptList.Add(item.GetEndPoint(0))
            ptList.Add(item.GetEndPoint(1))
        Next
        ' The end points of the uncovered segments become the cut points on the original location
        ' curve.
        Dim ls_new = CutCurve(GetLocationCurve(beam), ptList)

        For Each c_new As Curve In ls_new
            '获取新线的中点
            Dim new_pt As XYZ = GeometryMath.GetCenterPtForCurve(c_new)
            Dim b_old As Boolean = True
            For Each b_item As Curve In linesBeam
                '如果有一个线对的中点
                If PtOnCurve_2D(new_pt, b_item) Then
                    b_old = False
                    Exit For
                End If
            Next
            '如果没有线对上中点赋值给新的线数组
            If b_old Then
                newlinesBeam.Add(c_new)
            End If
        Next
        Dim beamDataType As FamilySymbol = doc.GetElement(beam.GetTypeId())
        Dim beamDataTypeDupli As FamilySymbol = GeometryClass.ElementTypeDuplicate(doc, beamDataType, beamDataType.Name + "-单", False)
        Dim level As ElementId = beam.Parameter(BuiltInParameter.SCHEDULE_LEVEL_PARAM).AsElementId()
        ' The level and both types are read before the delete, because the beam cannot be queried
        ' afterwards.
        doc.Delete(beam.Id)
        For Each c_item As Curve In newlinesBeam
            ' Pieces shorter than Precision2 are skipped, so no degenerate beams are created at
            ' cut points that nearly coincide.
            If c_item.Length < GeometryMath.Precision2 Then
                Continue For
            End If
            NewBeam(doc, beamDataType, c_item, doc.GetElement(level))
        Next
        For Each c_item As Curve In linesBeam
            If c_item.Length < GeometryMath.Precision2 Then
                Continue For
            End If
            ' Only the uncovered pieces, which get the duplicated type, are returned to the caller
            ' for selection.
            Dim ids As Element = doc.GetElement(NewBeam(doc, beamDataTypeDupli, c_item, doc.GetElement(level)))
            retBeams.Add(ids)
        Next
        Return retBeams
    End Function

    ''' <summary>
    ''' Alternative split based on 2D containment: the beam line is moved to the height of the first
    ''' floor's first boundary curve and intersected with every boundary edge. The intersection
    ''' points are then dropped back to the beam's Z and used to cut the location curve.
    ''' </summary>
    Private Function GetDLelems2(ByVal doc As Document, ByVal beam As Element, ByVal floors As List(Of Element)) As List(Of Element)
        Dim linesBeam As List(Of Curve) = New List(Of Curve)
        Dim newlinesBeam As List(Of Curve) = New List(Of Curve)
        Dim listFloors As CurveArrArray = New CurveArrArray()
        Dim lstZ As List(Of XYZ) = New List(Of XYZ)()
        For Each fl As Element In floors
            Dim curves As CurveArray = New CurveArray()
            Dim holeCurves As CurveArrArray = Nothing
            GetPmCurveArrFromFloor(doc, doc.Application, fl, curves, holeCurves, 0, False)
            listFloors.Append(curves)
            Dim locationBeamCurve As Curve = GetLocationCurve(beam)
            ' The Z offset always comes from the first appended floor, so all floors are assumed
            ' to share that boundary height.
            Dim beamNewCurve As Curve = locationBeamCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, (listFloors(0)(0).GetEndPoint(0).Z - locationBeamCurve.GetEndPoint(0).Z))))
            For Each cure As Curve In curves
                Dim resultArray As IntersectionResultArray = Nothing
                Dim result As SetComparisonResult = beamNewCurve.Intersect(cure, resultArray)
                If IsNothing(resultArray) Then
                    Continue For
                End If

                For i As Integer = 0 To resultArray.Size - 1
                    Dim resultItem As IntersectionResult = resultArray(i)
                    lstZ.Add(resultItem.XYZPoint)
                Next

            Next
        Next
        ' Returning Nothing when no boundary edge crosses the beam leaves the beam untouched.
        If lstZ.Count = 0 Then
            Return Nothing
        End If
        Dim cl As Curve = GetLocationCurve(beam)
        Dim z As Double = cl.GetEndPoint(0).Z
        For j As Integer = 0 To lstZ.Count - 1
            Dim pt As XYZ = lstZ(j)
            lstZ(j) = New XYZ(pt.X, pt.Y, z)
        Next
        Dim ls As List(Of Curve) = CutCurve(cl, lstZ)
        Dim bInPlace As List(Of Curve) = New List(Of Curve)()
        Dim bInFloor As List(Of Curve) = New List(Of Curve)()
        For Each c As Curve In ls
            Dim centerPoint As XYZ = GeometryMath.GetCenterPtForCurve(c)
            Dim bIn As Boolean = True
            For Each cArr As CurveArray In listFloors
                ' A piece whose midpoint lies inside any floor outline counts as covered; the
                ' others go to bInPlace.
                If PtInPloygon(centerPoint, cArr, False) Then
                    bInFloor.Add(c)
                    bIn = False
                    Exit For
                End If
            Next

            If bIn Then
                bInPlace.Add(c)
            End If
        Next

        ' Without any uncovered piece the beam is left as is, and Nothing is returned rather than
        ' an empty list.
        If bInPlace.Count = 0 Then
            Return Nothing
        End If

        Dim beamDataType As FamilySymbol = doc.GetElement(beam.GetTypeId())
        ' Same pattern as GetDLelems, except that the duplication call passes True instead of
        ' False.
        Dim beamDataTypeDupli As FamilySymbol = GeometryClass.ElementTypeDuplicate(doc, beamDataType, beamDataType.Name + "-单", True)
        Dim level As ElementId = beam.Parameter(BuiltInParameter.SCHEDULE_LEVEL_PARAM).AsElementId()
        doc.Delete(beam.Id)
        For Each c As Curve In bInFloor
            NewBeam(doc, beamDataType, c, doc.GetElement(level))
        Next
        Dim retBeams As List(Of Element) = New List(Of Element)()
        For Each c As Curve In bInPlace
            Dim ids As Element = doc.GetElement(NewBeam(doc, beamDataTypeDupli, c, doc.GetElement(level)))
            retBeams.Add(ids)
        Next
        Return retBeams
    End Function

End Class
