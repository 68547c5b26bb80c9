' Runs Revit model work for a clash-check report as an external-event handler, so the document is
' changed only inside Execute. Callers set the shared fields first: the mode in
' NewAvoidanceCheckReportEnum picks one of three branches. The color branch isolates two rebars
' and two other elements in a section-boxed 3D view and fills them red. The show branch centres on
' and selects one element. The check branch intersects each rebar's solid with the elements near
' it, then numbers the hits by floor and by sorted name and shows them in the report form.
' GetSolid and GetSolidFromGeometryObject supply the solids for those intersections.
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraEditors
Imports RevitLib
Imports RebarLib
Imports RebarFunc
Imports RevitGeometryLib
Imports System.Windows.Forms
Imports DevExpress.XtraVerticalGrid
Imports RegexLib
Imports System.Drawing
Imports System.Drawing.Image
Imports DevExpress.XtraEditors.Repository

''' <summary>
''' Execute reads all of its inputs from the shared fields below, so they must be set before the
''' event runs, and each call overwrites the values left by the last one.
''' </summary>
Public Class AvoidanceCheckReportClass
    Implements IExternalEventHandler
    '传入参数
    Public Shared NewBox As BoundingBoxXYZ
    Public Shared V3D As View3D
    Public Shared RebarId1 As ElementId
    Public Shared RebarId2 As ElementId
    Public Shared ElementId1 As ElementId
    Public Shared ElementId2 As ElementId
    Public Shared NewAvoidanceCheckReportEnum As AvoidanceCheckReportEnum
    Public Shared ShowElement As Element
    Public Shared ListElement As New List(Of Element)
    ''' <summary>
    ''' Overlap ratio threshold for the check branch. At the default of zero, any intersection with
    ''' positive volume counts as a hit.
    ''' </summary>
    Public Shared bl As Double = 0

    ''' <summary>
    ''' Handed on to the report form, so the form can raise this handler again.
    ''' </summary>
    Public Shared m_Event As ExternalEvent
    ''' <summary>
    ''' Holds the wireframe, fine-detail view made by the check branch, and the solids in that
    ''' branch are read through it.
    ''' </summary>
    Public GetSolidView As View3D

    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        Select Case NewAvoidanceCheckReportEnum
            Case AvoidanceCheckReportEnum.color
                Dim sb As ElementId = Nothing

                ' The first fill pattern whose name contains the fixed text is used. If none
                ' matches, sb stays Nothing and that Nothing is passed to the pattern setters.
                Dim ListElementFillPattern = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(FillPatternElement)).ToElements().ToList()

                For i As Integer = 0 To ListElementFillPattern.Count - 1 Step 1
                    If (ListElementFillPattern(i).Name.Contains("填充样式")) Then
                        sb = ListElementFillPattern(i).Id
                        Exit For
                    End If
                Next

                ' The view is activated before the transaction starts.
                app.ActiveUIDocument.ActiveView = V3D

                Dim mytransaction As Transaction = New Transaction(m_doc, "batch examination")
                Dim Fillcolor As New Autodesk.Revit.DB.Color(255, 80, 80)

                mytransaction.Start()
                ' The section box limits the view to NewBox before anything is hidden.
                V3D.SetSectionBox(NewBox)

                ' The overrides read here are changed to solid red (255, 80, 80) for both cut and
                ' projection, then applied to the two rebars only.
                Dim ogs2 As OverrideGraphicSettings = V3D.GetCategoryOverrides(RebarId1)

                Call RevitVersionClass.SetCutFillPatternId(ogs2, sb)
                Call RevitVersionClass.SetProjectionFillPatternId(ogs2, sb)
                Call RevitVersionClass.SetCutFillColor(ogs2, Fillcolor)
                Call RevitVersionClass.SetProjectionFillColor(ogs2, Fillcolor)

                ' Every element visible in V3D that can be hidden is hidden. The four ids are then
                ' unhidden, which leaves just those elements in the boxed view.
                Dim allele As List(Of Element) = New FilteredElementCollector(m_doc, V3D.Id).ToElements()
                Dim handelEms As List(Of ElementId) = New List(Of ElementId)
                Dim itemEm As Element
                For Each itemEm In allele
                    If itemEm.CanBeHidden(V3D) Then
                        handelEms.Add(itemEm.Id)
                    End If
                Next

                V3D.HideElements(handelEms)

                Dim rebarIds As List(Of ElementId) = New List(Of ElementId)
                rebarIds.Add(RebarId1)
                rebarIds.Add(RebarId2)
                rebarIds.Add(ElementId1)
                rebarIds.Add(ElementId2)
                V3D.UnhideElements(rebarIds)
                V3D.SetElementOverrides(RebarId1, ogs2)
                V3D.SetElementOverrides(RebarId2, ogs2)
                mytransaction.Commit()

            Case AvoidanceCheckReportEnum.show
                ' Only centres the view on ShowElement and selects it; nothing here changes the
                ' model.
                Dim showtransaction As Transaction = New Transaction(app.ActiveUIDocument.Document, "batch examination")
                PeltaTia.RevitCommonClass.CenterInView(app.ActiveUIDocument, ShowElement)
                RevitVersionClass.SetSelectElemId(app.ActiveUIDocument, ShowElement.Id)

            Case AvoidanceCheckReportEnum.check
                Dim mytransaction As Transaction = New Transaction(m_doc, "Structural force diagram")
                Dim ListRebarElement = New FilteredElementCollector(m_doc).OfClass(GetType(Rebar)).ToElements().ToList()

                Dim ViewName As String = AvoidanceAdjustmentClass.GetNewViewName("BatchAnalysis")

                ' A new view is made under a fresh name on each check run. Its display settings
                ' change inside the transaction.
                GetSolidView = Part3DViewClass.Create3DView(m_doc, ViewName, True)
                mytransaction.Start()
                GetSolidView.DisplayStyle = DisplayStyle.Wireframe
                GetSolidView.DetailLevel = ViewDetailLevel.Fine
                For Each item1 As Rebar In ListRebarElement
                    ' Each rebar is made solid and unobscured in this view, so the later Geometry
                    ' call with this view gives rebar solids.
                    item1.SetSolidInView(GetSolidView, True)
                    item1.SetUnobscuredInView(GetSolidView, True)
                Next
                mytransaction.Commit()

                Dim dic As Dictionary(Of String, List(Of Rebar)) = New Dictionary(Of String, List(Of Rebar))

                For Each item As Element In ListElement
                    If TypeOf item Is Rebar = False Then
                        dic.Add(item.Id.ToString, New List(Of Rebar))
                    End If
                Next

                Dim ListRebar As New List(Of Rebar)
                Dim Rebarids = New FilteredElementCollector(m_doc).OfClass(GetType(Rebar)).ToElementIds().ToList
                Rebarids.AddRange(GetRevitElementClass.GetElementIdByClassName(m_doc, "Rebar"))
                Rebarids.AddRange(GetRevitElementClass.GetElementIdByClassName(m_doc, "RebarY"))
                Rebarids.AddRange(GetRevitElementClass.GetElementIdByClassName(m_doc, "RebarColumn"))

                Dim rate As Double = bl

                '对他们给钢筋分组
                For Each item As Rebar In ListRebarElement
                    ' A rebar is grouped only if its host is one of the chosen elements; rebars on
                    ' other hosts are not checked as the moving side.
                    If dic.ContainsKey(item.GetHostId.ToString()) Then
                        dic(item.GetHostId.ToString).Add(item)
                    End If
                Next

                '获取所有楼层
                Dim ListFloorDefinition = RevitDBOClass.GetRevitFloor(m_doc)

                Dim dicBHStr As Dictionary(Of String, String) = New Dictionary(Of String, String)
                Dim dicAvoid As Dictionary(Of String, List(Of CheckRebarClass)) = New Dictionary(Of String, List(Of CheckRebarClass))

                ' The loop stops at Count - 2, so the last floor definition gets no label and no
                ' bucket. Each other floor maps its element id to a label built from its Number
                ' and the floor suffix.
                For addBHstr As Integer = 0 To ListFloorDefinition.Count - 2 Step 1
                    Dim item As FloorDefinition = ListFloorDefinition(addBHstr)
                    dicBHStr.Add(item.mElementId.ToString, item.Number & "层")
                    dicAvoid.Add(item.Number & "层", New List(Of CheckRebarClass))
                Next

                Dim ListCheckRebarClass As List(Of CheckRebarClass) = New List(Of CheckRebarClass)
                Dim dicCheck As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))

                Dim levellist = RevitFloorClass.GetFloorLevels(m_doc)

                For Each item As KeyValuePair(Of String, List(Of Rebar)) In dic
                    ' Hosts with no rebars are skipped before any lookups are done.
                    If item.Value.Count = 0 Then
                        Continue For
                    End If
                    Dim ListId = New List(Of ElementId)
                    For Each item2 As Rebar In item.Value
                        ListId.Add(item2.Id)
                    Next
                    Dim item3 = m_doc.GetElement(New ElementId(CInt(item.Key)))
                    Dim CAD1 = RevitDBOClass.GetPropertyValue(item3, "TCAD_Name", m_doc)
                    ' The host's level is resolved once per host. Every hit from that host's
                    ' rebars gets that level's label.
                    Dim hostlevel As Element = RevitFloorClass.GetElemFloorLevel(m_doc, item3, levellist)

                    For Each item1 As Rebar In item.Value
                        ' A rebar with no bounding box in the model cannot be searched by box, so
                        ' it is skipped.
                        Dim b = item1.BoundingBox(Nothing)
                        If b Is Nothing Then
                            Continue For
                        End If

                        Dim ele = RevitIntersectClass.GetElementByBox(m_doc, b, Rebarids)
                        '一根钢筋 
                        Dim rebarSolid = GetSolid(item1, GetSolidView)
                        '一根钢筋 实体
                        For Each Floor As Element In ele
                            ' Elements whose ids are in ListId, the current host's own rebar ids,
                            ' are left out.
                            If ListId.Contains(Floor.Id) Then '屏蔽自身所使用的构件
                                Continue For
                            End If
                            ' dicCheck is keyed by the rebar that found a hit and lists the
                            ' elements it hit. Looking up the other element's id as the key means
                            ' a pair already reported as A hitting B is skipped when B is later
                            ' checked against A.
                            If dicCheck.ContainsKey(Floor.Id.ToString) Then

                                If dicCheck(Floor.Id.ToString).Contains(item1.Id.ToString) Then
                                    Continue For
                                End If

                            End If

                            Dim solid1 = GetSolid(Floor, GetSolidView)

                            Try
                                Dim soild3 As Solid = BooleanOperationsUtils.ExecuteBooleanOperation(rebarSolid, solid1, BooleanOperationsType.Intersect)

                                If soild3 IsNot Nothing AndAlso soild3.Volume > 0 Then
                                    ' A hit needs the overlap to reach the rate share of either
                                    ' solid. For example, a rebar of volume 10 and an element of
                                    ' volume 40 with overlap 3 give 0.3 and 0.075; with rate 0.2
                                    ' the first ratio passes, so the pair is reported.
                                    If soild3.Volume / rebarSolid.Volume >= rate OrElse soild3.Volume / solid1.Volume >= rate Then
                                        '最后需要的结果

                                        If TypeOf Floor Is Rebar Then
                                            ' When the hit element is itself a rebar, the report
                                            ' names that rebar's host and its CAD property, and
                                            ' still records the rebar's own id last.
                                            Dim item11 = m_doc.GetElement(New ElementId(CInt(CType(Floor, Rebar).GetHostId().ToString())))
                                            Dim CAD2 = RevitDBOClass.GetPropertyValue(item11, "TCAD_Name", m_doc)
                                            Dim BHstr As String = ""

                                            If dicBHStr.ContainsKey(hostlevel.Id.ToString) Then
                                                BHstr = dicBHStr(hostlevel.Id.ToString)
                                            End If

                                            Dim checkrebar As New CheckRebarClass(BHstr, item1.GetHostId.ToString(), item3.Name, CAD1, item1.Id.ToString(), item11.Name, item11.Id.ToString(), CAD2, Floor.Id.ToString())
                                            ListCheckRebarClass.Add(checkrebar)
                                        Else
                                            Dim CAD2 = RevitDBOClass.GetPropertyValue(Floor, "TCAD_Name", m_doc)
                                            Dim BHstr As String = ""

                                            If dicBHStr.ContainsKey(hostlevel.Id.ToString) Then
                                                BHstr = dicBHStr(hostlevel.Id.ToString)
                                            End If

                                            Dim checkrebar As New CheckRebarClass(BHstr, item1.GetHostId.ToString(), item3.Name, CAD1, item1.Id.ToString(), Floor.Name, Floor.Id.ToString(), CAD2, Floor.Id.ToString())
                                            ListCheckRebarClass.Add(checkrebar)
                                        End If

                                        If dicCheck.ContainsKey(item1.Id.ToString) Then
                                            dicCheck(item1.Id.ToString).Add(Floor.Id.ToString)
                                        Else
                                            Dim listCheckId As New List(Of String)
                                            listCheckId.Add(Floor.Id.ToString)
                                            dicCheck.Add(item1.Id.ToString, listCheckId)
                                        End If

                                    End If

                                End If
                            Catch ex As Exception

                            End Try
                        Next
                        '一根钢筋一轮碰撞
                    Next

                Next

                '将构件按楼层分
                For Each item In ListCheckRebarClass
                    ' Rows are bucketed by floor label. Rows whose label has no bucket, including
                    ' empty labels, leave the report here.
                    If dicAvoid.ContainsKey(item.bg) Then
                        dicAvoid(item.bg).Add(item)
                    End If
                Next

                ' Built as floor label, then name1 sorted as text, then rows. Within one name the
                ' rows keep the order they were found in.
                Dim dic3 As Dictionary(Of String, Dictionary(Of String, List(Of CheckRebarClass))) = New Dictionary(Of String, Dictionary(Of String, List(Of CheckRebarClass)))

                For Each item In dicAvoid
                    dic3.Add(item.Key, New Dictionary(Of String, List(Of CheckRebarClass)))
                    Dim listSortKey As New List(Of String)
                    Dim dic4 As New Dictionary(Of String, List(Of CheckRebarClass))

                    For Each item1 In item.Value
                        ' listSortKey gathers each distinct name1 once, and only these keys are
                        ' sorted before dic3 is filled in that order.
                        If dic4.ContainsKey(item1.name1) Then
                            dic4(item1.name1).Add(item1)
                        Else
                            listSortKey.Add(item1.name1)
                            Dim list1 As New List(Of CheckRebarClass)
                            list1.Add(item1)
                            dic4.Add(item1.name1, list1)
                        End If
                    Next

                    If listSortKey.Count = 0 Then
                        Continue For
                    End If

                    listSortKey.Sort()

                    For Each item11 As String In listSortKey
                        dic3(item.Key).Add(item11, dic4(item11))

                    Next

                Next

                ' The list is refilled in the order floor, name, then row, and xh numbers the rows
                ' 1, 2, 3 and so on across all floors.
                ListCheckRebarClass.Clear()
                Dim xh As Integer = 0

                For Each item1 As KeyValuePair(Of String, Dictionary(Of String, List(Of CheckRebarClass))) In dic3
                    For Each item2 As KeyValuePair(Of String, List(Of CheckRebarClass)) In item1.Value
                        For Each item11 As CheckRebarClass In item2.Value
                            xh = xh + 1
                            item11.xh = xh
                            ListCheckRebarClass.Add(item11)
                        Next
                    Next
                Next

                If ListCheckRebarClass.Count > 0 Then

                    Dim f As AvoidanceCheckReportForm = Nothing

                    ' An open report form is reused and filled again through Init; only a newly
                    ' made form is shown.
                    If AvoidanceCheckReportForm.IsOpen = False Then
                        f = New AvoidanceCheckReportForm()
                    Else
                        f = System.Windows.Forms.Application.OpenForms.OfType(Of AvoidanceCheckReportForm)().First()
                    End If

                    f.V3D = V3D
                    f.m_Event = m_Event

                    f.Init(ListCheckRebarClass)

                    ' The report window is owned by the main window handle, so it stays above it. An open
                    ' report window shows the new result in place.
                    If AvoidanceCheckReportForm.IsOpen = False Then f.Show(System.Windows.Forms.Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
                Else
                    ' No surviving rows means no form is shown, only a message box.
                    MsgBox("未查找到结果", MsgBoxStyle.OkOnly, "提示")
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Geometry is read with the given view and with non-visible objects included, so the rebar
    ''' solids set up for that view are the ones returned. Returns Nothing when the element has no
    ''' geometry.
    ''' </summary>
    Public Shared Function GetSolid(elem As Element, GetSolidView As Autodesk.Revit.DB.View) As Solid

        Dim solid As Solid = Nothing
        Dim options As Options = New Options()
        options.ComputeReferences = True
        options.IncludeNonVisibleObjects = True
        options.View = GetSolidView

        Dim geometryElement As GeometryElement = elem.Geometry(options)

        If geometryElement Is Nothing Then
            Return Nothing
        End If

        solid = GetSolidFromGeometryObject(geometryElement)

        Return solid
    End Function

    ''' <summary>
    ''' Returns the first top-level solid that has faces. A solid found inside an instance is not
    ''' returned at once: it is kept only if no later object replaces it. If no solid has faces, the
    ''' result may be a faceless solid or Nothing.
    ''' </summary>
    Public Shared Function GetSolidFromGeometryObject(geoElem As GeometryElement) As Solid
        Dim resultSolid As Solid = Nothing

        For Each geoObject As GeometryObject In geoElem

            If TypeOf geoObject Is Solid Then
                resultSolid = geoObject
                If resultSolid IsNot Nothing AndAlso resultSolid.Faces.Size > 0 Then
                    Return resultSolid
                End If

            ElseIf TypeOf geoObject Is GeometryInstance Then
                Dim inst As GeometryInstance = geoObject
                Dim instGeo As GeometryElement = inst.GetInstanceGeometry()
                ' Instance geometry comes already transformed into model coordinates, so solids
                ' from families line up with the rebar solids.
                resultSolid = GetSolidFromGeometryObject(instGeo)
            End If
        Next

        Return resultSolid
    End Function

    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return ""
    End Function

End Class

''' <summary>
''' Groups a bitmap with a list of rebars; D and GJLX start at zero and an empty string.
''' </summary>
Public Class RebarBH
    Public Bitmap As System.Drawing.Bitmap
    Public Rebars As List(Of Rebar)
    Public D As Double = 0
    Public GJLX As String = ""
End Class
