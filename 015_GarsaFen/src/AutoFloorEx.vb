' Runs floor-slab type edits and slab creation inside Revit's API context for AutoFloorForm. The
' form sets the public fields (FuncStr, SelElem, Pname, newValue, Offset) and raises an external
' event, and Execute passes control to one worker chosen by FuncStr. The type workers add, copy,
' rename, delete or edit a type's properties and then refresh the form's grids. AutoFloor creates
' slabs by picked points, selected levels, picked elements or a linked CAD drawing, as chosen by
' Decorate.m_drawType. AutoBaseFloor builds base slabs from picked elements down to a chosen
' elevation. When creation calls add CheckResult items, those results are shown in a modeless
' MisplacementForm.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib.CtrlOperate
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.GetRevitElementClass
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitClass
Imports RevitLibIxreVik.MathCalculationClass

''' <summary>
''' The public fields act as the request and must be set before the event is raised. They keep their
''' values between calls, so a later request reuses any value it does not overwrite.
''' </summary>
Public Class AutoFloorEx
    Implements IExternalEventHandler
    Public aff As AutoFloorForm
    Public SelElem As Element
    Public Pname As String = ""
    Public Offset As Double
    Public oldValue As String = ""
    Public newValue As String = ""
    Public m_doc As Document
    Public m_app As UIApplication
    Public FuncStr As String = ""
    ''' <summary>
    ''' Caches the application and the active document for the workers. An unrecognised FuncStr,
    ''' including the empty default, does nothing.
    ''' </summary>
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        m_app = app
        m_doc = app.ActiveUIDocument.Document

        Select Case FuncStr
            Case "Add"
                AddType()
            Case "Copy"
                CopyType()
            Case "Delete"
                DeleteType()
            Case "NameChange"
                typeNameChange()
            Case "typeGridValueChange"
                typeGridValueChange()
            Case "UpdateDownGrid"
                UpdateDownGrid()
            Case "CreateFloor"
                AutoFloor()
            Case "CreateBaseFloor"
                AutoBaseFloor()
            Case "ChangeWidth"
                ChangeWidth()
        End Select
    End Sub
    Private Sub ChangeWidth()
        Dim trans As New Transaction(m_doc, "Extend Property")
        trans.Start()
        Try
            Dim tp As Double = CDbl(newValue)
            tp = tp / 304.8
            SetPropertyValue(SelElem, Pname, newValue, m_doc)
        Catch ex As Exception
            MsgBox("修改属性出错", MsgBoxStyle.OkOnly, "提示")
        Finally
            ' The commit runs whether or not the write threw, so a caught error still keeps any
            ' changes made before it. typeNameChange rolls back instead.
            trans.Commit()
        End Try
    End Sub
    Private Sub AddType()
        ' Decorate.AddZsType creates the type. Its id is stored as the form's selection before the
        ' type grid and the property panels are refreshed.
        aff.m_SelectTypeId = Decorate.AddZsType(m_doc, aff.m_classId)

        aff.UpdateTypeGrid(aff.m_classId)
        aff.ReadSomeProperty()
        aff.ReadOtherProperty()
    End Sub
    Private Sub CopyType()
        ' Uses the same refresh sequence as AddType, but the new type is copied from SelElem.
        aff.m_SelectTypeId = Decorate.CopyZsType(m_doc, SelElem)
        aff.UpdateTypeGrid(aff.m_classId)
        aff.ReadSomeProperty()
        aff.ReadOtherProperty()
    End Sub
    Private Sub typeNameChange()
        Dim trans As New Transaction(m_doc, "Type ReName")
        trans.Start()
        Try
            ' Setting Name throws on an invalid or duplicate type name. The catch rolls back so
            ' that no rename is kept.
            SelElem.Name = newValue
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
            MsgBox("修改属性出错", MsgBoxStyle.OkOnly, "提示")
        End Try
    End Sub
    Private Sub typeGridValueChange()
        Dim trans As New Transaction(m_doc, "Extend Property")
        trans.Start()
        Try
            SetPropertyValue(SelElem, Pname, newValue, m_doc)
        Catch ex As Exception
            MsgBox("修改属性出错", MsgBoxStyle.OkOnly, "提示")
        Finally
            trans.Commit()
        End Try
    End Sub
    Private Sub DeleteType()
        ' Elements of SelElem's type are collected before the type is deleted, because the lookup
        ' needs the type to still exist.
        Dim elemIds As ICollection(Of ElementId) = GetElementIdByType(m_doc, SelElem)
        Dim trans As New Transaction(m_doc, "Delete")
        trans.Start()
        m_doc.Delete(SelElem.Id)
        For Each elemId In elemIds
            ' Deleting the type can already remove its dependents, so ids that no longer resolve
            ' or are no longer valid are skipped.
            If m_doc.GetElement(elemId) Is Nothing Then Continue For
            If Not m_doc.GetElement(elemId).IsValidObject Then Continue For
            m_doc.Delete(elemId)
        Next
        trans.Commit()
        ' The index is taken before UpdateTypeGrid rebuilds the rows, so the same position can be
        ' reselected. A row must be selected, or SelectedRows(0) throws.
        Dim index As Integer = aff.TypeGrid.SelectedRows(0).Index
        aff.UpdateTypeGrid(aff.m_classId)
        aff.TypeGrid.ClearSelection()

        ' If no remaining row's column 1 matches TextBox1, the name box and the selection are
        ' cleared.
        Dim bClear As Boolean = True
        For i As Integer = 0 To aff.TypeGrid.RowCount - 1
            If aff.TypeGrid.Rows(i).Cells(1).Value.ToString = aff.TextBox1.Text.ToString Then
                bClear = False
            End If
        Next
        If bClear Then
            aff.TextBox1.Text = ""
            aff.m_SelectTypeId = Nothing
        End If

        ' m_SelectTypeId is kept only if its id still appears in column 0 of some row.
        Dim bm_SelectTypeId As Boolean = False
        For i As Integer = 0 To aff.TypeGrid.RowCount - 1
            If aff.m_SelectTypeId = Nothing Then
                Exit For
            End If
            If aff.TypeGrid.Rows(i).Cells(0).Value.ToString = aff.m_SelectTypeId.ToString Then
                bm_SelectTypeId = True
                Exit For
            End If
        Next
        If bm_SelectTypeId = False Then
            aff.m_SelectTypeId = Nothing
        End If

        ' Reselects the same position, or the last row if the list shrank past it. Example: if
        ' index 3 of 4 rows was deleted, 3 rows remain; 3 > 3 is false, so row 2 is selected, and
        ' its column 0 becomes the selected id.
        If aff.TypeGrid.Rows.Count > 0 Then
            If aff.TypeGrid.RowCount > index Then
                aff.TypeGrid.Rows(index).Selected = True
                aff.m_SelectTypeId = New ElementId(CInt(aff.TypeGrid.Rows(index).Cells(0).Value))
            Else
                aff.TypeGrid.Rows(aff.TypeGrid.RowCount - 1).Selected = True
                aff.m_SelectTypeId = New ElementId(CInt(aff.TypeGrid.Rows(aff.TypeGrid.Rows.Count - 1).Cells(0).Value))
            End If
            aff.ReadOtherProperty()
            If aff.TypeGrid.Rows.Count = 0 Then
                aff.TextBox1.Text = ""
            End If
        Else
            ' With no types left, the property grid is emptied.
            aff.PropertyGrid.Rows.Clear()
        End If
    End Sub

    Private Sub UpdateDownGrid()
        Dim trans As New Transaction(m_doc, "Extend Property")
        trans.Start()
        Dim newvalueDouble As Double = 0.0
        ' Both early exits happen before any change, so rolling back discards an empty
        ' transaction.
        If newValue = "" Then
            trans.RollBack()
            Exit Sub
        End If
        If SelElem Is Nothing Then
            trans.RollBack()
            Exit Sub
        End If
        ' Either thickness label writes the type parameter "厚度" and also reshapes the type through
        ' ChangeFloorTypeWidth. The reshape uses the value converted from millimetres to feet,
        ' e.g. 200 / 304.8 = 0.656 ft.
        Select Case Pname
            Case "板厚(mm)"
                Try
                    Dim tp As Double = CDbl(newValue)
                    tp = tp / 304.8
                    SetPropertyValue(SelElem, "厚度", newValue, m_doc)
                    GeometryClass.ChangeFloorTypeWidth(SelElem, tp)
                Catch ex As Exception
                    MsgBox("修改属性出错", MsgBoxStyle.OkOnly, "提示")
                End Try
            Case "厚度(mm)"
                Try
                    Dim tp As Double = CDbl(newValue)
                    tp = tp / 304.8
                    SetPropertyValue(SelElem, "厚度", newValue, m_doc)
                    GeometryClass.ChangeFloorTypeWidth(SelElem, tp)
                Catch ex As Exception
                    MsgBox("修改属性出错", MsgBoxStyle.OkOnly, "提示")
                End Try
            ' The offset label maps to the parameter "偏移", and the text is passed without
            ' conversion.
            Case "偏移(mm)"
                Try
                    SetPropertyValue(SelElem, "偏移", newValue, m_doc)
                Catch ex As Exception
                    MsgBox("修改属性出错", MsgBoxStyle.OkOnly, "提示")
                End Try
            ' Other properties are written under their own names.
            Case Else
                Try
                    SetPropertyValue(SelElem, Pname, newValue, m_doc)
                Catch ex As Exception
                    MsgBox("修改属性出错", MsgBoxStyle.OkOnly, "提示")
                End Try
        End Select
        ' Commits even after a caught failure in any branch.
        trans.Commit()
    End Sub
    Private Sub AutoFloor()
        Dim mCheckResults As New List(Of CheckResult)
        If Decorate.m_drawType <> DrawType.CadAuto Then
            ' Outside CAD mode, Offset is read from column 3 of the selected type row. If the text
            ' does not parse, TryParse sets Offset to 0.
            Double.TryParse(aff.TypeGrid.SelectedRows(0).Cells(3).Value.ToString, Offset)
        End If
        Dim placementIndex As Integer = 0
        ' placementIndex encodes the combo choice: 0 for centre line, 1 for outer ring by outer
        ' edge with the rest by centre line, and -1 for inner edge. Any other text keeps 0.
        If aff.ComboBox2.Text = "中心线" Then
            placementIndex = 0
        ElseIf aff.ComboBox2.Text = "外圈按外边线其余按中心线" Then
            placementIndex = 1
        ElseIf aff.ComboBox2.Text = "内边线" Then
            placementIndex = -1
        End If
        If Decorate.m_drawType = DrawType.PickPoint_AutoFloor Then
            If Not Decorate.CheckViewPlan(m_app, m_doc) Then Exit Sub
            Dim pts As New Collection
            Dim wallCurves As List(Of CustomCurveData)
            ' Each click creates its slab at once and pts is cleared afterwards, so every pick
            ' stands alone. The type and the wall curves are re-read on each pass.
            While (True)
                Dim pt3 As XYZ = XYZ.Zero
                Try
                    pt3 = m_app.ActiveUIDocument.Selection.PickPoint()
                    ' Z is replaced by the active view's level elevation, so the point lies on
                    ' that level.
                    pt3 = New XYZ(pt3.X, pt3.Y, m_doc.ActiveView.GenLevel.Elevation)
                    pts.Add(pt3)
                    aff.m_TypeId = aff.m_TypeIdColl(aff.TypeGrid.SelectedRows(0).Cells(1).Value)
                    aff.m_Type = m_doc.GetElement(aff.m_TypeId)
                    wallCurves = GeometryClass.GetAllCurves(m_doc, m_doc.ActiveView.GenLevel, aff.m_ClassNames)
                    GeometryClass.GetMidBoard(m_app, m_doc, aff.m_ClassNames, pts, aff.m_Type,
                                              1,
                                              wallCurves,
                                              placementIndex,
                                           Offset)
                    pts.Clear()
                Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
                    Exit While
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit While
                End Try
            End While

        ElseIf Decorate.m_drawType = DrawType.ForLevels Then
            Dim elemIds As ICollection(Of ElementId) =
                                GetElementIdByClassName(m_doc, "现浇板")
            Dim bDeleteOldFloor As Boolean = False
            ' The question is asked only when slabs of that class already exist. Answering No
            ' still creates the new slabs and keeps the old ones.
            If elemIds.Count > 0 Then
                Dim taskresult As TaskDialogResult
                taskresult = TaskDialog.Show("提示：", "是否覆盖原有板？", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
                If taskresult = TaskDialogResult.Yes Then
                    bDeleteOldFloor = True
                End If
            End If

            For Each m_level In aff.m_selectLevels
                ' Each level is tried separately, so a failure on one level is reported and the
                ' remaining levels are still processed.
                Try
                GeometryClass.AutoCreateFloor_New(m_app, m_doc, m_level, aff.m_ClassNames, aff.m_Type,
                                              bDeleteOldFloor, placementIndex, Offset, mCheckResults)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

        ElseIf Decorate.m_drawType = DrawType.SelElems_AutoFloor Then
            If Not Decorate.CheckViewPlan(m_app, m_doc) Then Exit Sub
            Dim elems As New List(Of Element)
            Dim pickedElemsIds As New List(Of ElementId)
            ' The form is minimised so the user can pick in the view. Any exception from picking,
            ' including cancel, restores the form and exits.
            aff.WindowState = FormWindowState.Minimized
            Dim pickedObjs As IList(Of Reference) = Nothing
            Try

                Dim shapeSelectionFilter = New ClassNameOrTypeSelectFilter2()

                shapeSelectionFilter.rule = aff.m_ClassNames
                pickedObjs =
                    m_app.ActiveUIDocument.Selection.PickObjects(
                    ObjectType.Element, shapeSelectionFilter, "选择墙体")
            Catch ex As Exception
                aff.WindowState = FormWindowState.Normal
                Exit Sub
            End Try

            aff.WindowState = FormWindowState.Normal

            For Each pickedObj In pickedObjs
                pickedElemsIds.Add(pickedObj.ElementId)
            Next
            Dim elemIds As ICollection(Of ElementId) =
                                      GetElementIdByClassName(m_doc, "现浇板")
            Dim bDeleteOldFloor As Boolean = False
            If elemIds.Count > 0 Then
                Dim taskresult As TaskDialogResult
                taskresult = TaskDialog.Show("提示：", "是否覆盖原有板？", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
                ' Unlike the ForLevels path, answering No here cancels the whole command.
                If taskresult = TaskDialogResult.Yes Then
                    bDeleteOldFloor = True
                Else
                    Exit Sub
                End If
            End If
            For Each objId In pickedObjs
                Dim elem As Element = m_doc.GetElement(objId.ElementId)
                elems.Add(elem)
            Next
            Dim curveDatas = GeometryClass.GetAllCurvesByElems(m_doc, m_doc.ActiveView.GenLevel, elems, aff.m_ClassNames)
            ' CInt rounds Offset to a whole number, with halves going to even, so 12.5 gives 12
            ' and 13.5 gives 14.
            GeometryClass.AutoCreateFloorByElems_New(m_app, m_doc, m_doc.ActiveView.GenLevel, aff.m_ClassNames, aff.m_Type,
                                                 curveDatas, bDeleteOldFloor, placementIndex, CInt(Offset), mCheckResults)

        ElseIf Decorate.m_drawType = DrawType.CadAuto Then
            If Not Decorate.CheckViewPlan(m_app, m_doc) Then Exit Sub
            m_doc.Save()
            Dim cadelemids = GetAllCAD()
            ' With no linked CAD drawing, a message is shown and nothing else happens.
            If cadelemids Is Nothing OrElse cadelemids.Count = 0 Then
                MsgBox("请先连接CAD图纸！", MsgBoxStyle.OkOnly, "提示")
                Return
            End If
            Dim levCADelemids As New List(Of Element)
            For n As Integer = 0 To cadelemids.Count - 1
                ' A drawing counts for this level if its LevelId matches. A view-specific drawing
                ' counts if the name of its owner view equals the level name.
                If cadelemids(n).LevelId.IntegerValue = m_doc.ActiveView.GenLevel.Id.IntegerValue Then
                    levCADelemids.Add(cadelemids(n))
                ElseIf Not cadelemids(n).OwnerViewId Is Nothing AndAlso cadelemids(n).OwnerViewId.IntegerValue <> -1 Then
                    If m_doc.GetElement(cadelemids(n).OwnerViewId).Name = m_doc.ActiveView.GenLevel.Name Then
                        levCADelemids.Add(cadelemids(n))
                    End If
                End If
            Next
            aff.WindowState = FormWindowState.Minimized
            If levCADelemids.Count > 0 Then
                Dim selectecadfrom As New SelectCadForm
                selectecadfrom.Init(levCADelemids, m_doc)
                Dim selectelem As Element = Nothing
                ' Cancelling the chooser restores the form and exits.
                If selectecadfrom.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    selectelem = m_doc.GetElement(New ElementId(CInt(selectecadfrom.m_selectId)))
                Else
                    aff.WindowState = FormWindowState.Normal
                    Exit Sub
                End If
                ' Isolates the chosen drawing in the active view. It unhides the drawing and every
                ' subcategory that allows visibility control, then hides the other drawings on
                ' this level.
                Dim hidecad As New Transaction(m_doc, "hideCad")
                hidecad.Start()
                Dim elementIds As New List(Of ElementId)
                elementIds.Add(selectelem.Id)
                RevitLibIxreVik.RevitClass.UnhideElements(m_doc, m_doc.ActiveView, elementIds)
                For Each subCategory As Category In selectelem.Category.SubCategories
                    If subCategory.AllowsVisibilityControl(m_doc.ActiveView) Then
                        subCategory.Visible(m_doc.ActiveView) = True
                    End If
                Next
                Dim otherelemids As New List(Of ElementId)
                For Each levelem In levCADelemids
                    If Not levelem.Id.IntegerValue = selectelem.Id.IntegerValue Then
                        otherelemids.Add(levelem.Id)
                    End If
                Next
                If otherelemids.Count > 0 Then
                    RevitLibIxreVik.RevitClass.HideElements(m_doc, m_doc.ActiveView, otherelemids)
                End If
                hidecad.Commit()

                Dim beam As Collection = Nothing
                ' If no type is selected, one is created and selected first, with the same refresh
                ' as AddType.
                If aff.m_Type Is Nothing Then
                    aff.m_SelectTypeId = Decorate.AddZsType(m_doc, aff.m_classId)
                    aff.m_TypeId = aff.m_SelectTypeId
                    aff.m_Type = m_doc.GetElement(aff.m_TypeId)
                    aff.UpdateTypeGrid(aff.m_classId)
                    aff.ReadSomeProperty()
                    aff.ReadOtherProperty()
                End If

                Dim afd As New FloorDataForm
                ' beam is passed as Nothing. Creation continues in the modeless FloorDataForm,
                ' which is owned through the process main window handle, and AutoFloorForm is
                ' closed.
                afd.init(m_doc, m_app, beam, selectelem, aff.m_ClassNames, aff.m_Type, placementIndex, aff)
                Dim pro As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
                Dim mainHandle As IntPtr = pro.MainWindowHandle
                afd.Show(Control.FromHandle(mainHandle))
                aff.Close()
            End If
        End If
        ' Only the ForLevels and SelElems paths pass mCheckResults, so only they can fill it.
        If mCheckResults.Count <> 0 Then
            Dim mMisplacementForm As New MisplacementForm
            mMisplacementForm.InitTreeView(m_app.ActiveUIDocument, mCheckResults)
            Dim pro As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
            Dim mainHandle As IntPtr = pro.MainWindowHandle
            mMisplacementForm.Show(Control.FromHandle(mainHandle))
        End If
    End Sub
    ''' <summary>
    ''' This method is Shared and uses PubModule.doc, not m_doc, so that document must be set and
    ''' its active view must accept detail curves. A failure on any curve rolls back all of them.
    ''' Otherwise the Finally block commits, because the status is still Started.
    ''' </summary>
    Public Shared Sub DrawDetailine(ByVal CurveDatas As List(Of CustomCurveData))

        Dim trans As New Transaction(PubModule.doc, "Curve")
        Try
            trans.Start()
            For Each CurveData In CurveDatas
                PubModule.doc.Create.NewDetailCurve(PubModule.doc.ActiveView, CurveData.Curve)
            Next
        Catch ex As Exception
            trans.RollBack()
        Finally
            If trans.GetStatus() = TransactionStatus.Started Then
                trans.Commit()
            End If
        End Try
    End Sub
    Private Sub AutoBaseFloor()
        If Not Decorate.CheckViewPlan(m_app, m_doc) Then Exit Sub
        Dim mCheckResults As New List(Of CheckResult)
        aff.WindowState = FormWindowState.Minimized
        Dim elems As New List(Of Element)
        Dim pickedElemsIds As New List(Of ElementId)
        Dim pickedObjs As IList(Of Reference) = Nothing
        ' The pick filter is ClassNameOrTypeSelectFilter3, which is a different filter class from
        ' the one used by AutoFloor's element pick.
        Dim pickfilter As New ClassNameOrTypeSelectFilter3
        pickfilter.rule = aff.m_ClassNames
        Try
            pickedObjs =
                m_app.ActiveUIDocument.Selection.PickObjects(
                ObjectType.Element, pickfilter, "选择墙体")
        Catch ex As Exception
            aff.WindowState = FormWindowState.Normal
            Exit Sub
        End Try

        aff.WindowState = FormWindowState.Normal

        For Each pickedObj In pickedObjs
            pickedElemsIds.Add(pickedObj.ElementId)
        Next

        ' This flag is always False on this path.
        Dim bIsSurplusFront As Boolean = False

        Dim BottomElevation As Double = 0.0
        If aff.ComboBox3.Text = "随最底层底部标高" Then
            ' Uses element 0 of GetFloorLevels as the base and takes its elevation in internal
            ' units.
            Dim lowestLevel As Level = GetFloorLevels(m_doc)(0)
            BottomElevation = lowestLevel.Elevation
        Else

            ' The combo text is taken as metres. Example: "-1.5" gives -1.5 * 1000 / 304.8 =
            ' -4.921 ft. Non-numeric text is reported and nothing is created.
            Try
                BottomElevation = CDbl(aff.ComboBox3.Text) * 1000 / 304.8
            Catch ex As Exception
                MsgBox("底部标高输入有误", MsgBoxStyle.OkOnly, "提示")
                Exit Sub
            End Try
        End If


        For Each objId In pickedObjs
            Dim elem As Element = m_doc.GetElement(objId.ElementId)

            elems.Add(elem)
        Next
        ' Curves are gathered at the active view's level from the picked elements only.
        ' AutoCreateBaseFloor receives them together with BottomElevation and aff.m_ExLen.
        Dim curveDatas = GeometryClass.GetAllCurvesByElems(m_doc, m_doc.ActiveView.GenLevel, elems, aff.m_ClassNames)
        GeometryClass.AutoCreateBaseFloor(m_doc, aff.m_ClassNames, aff.m_Type,
                                                 bIsSurplusFront, BottomElevation, curveDatas, m_doc.ActiveView.GenLevel, aff.m_ExLen, mCheckResults)
        If mCheckResults.Count <> 0 Then
            Dim mMisplacementForm As New MisplacementForm
            mMisplacementForm.InitTreeView(m_app.ActiveUIDocument, mCheckResults)
            Dim pro As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
            Dim mainHandle As IntPtr = pro.MainWindowHandle
            mMisplacementForm.Show(Control.FromHandle(mainHandle))
        End If
    End Sub


    Public Function GetAllCAD() As List(Of Element)
        Dim elems As New List(Of Element)
        ' Keeps import instances whose type resolves to a CADLinkType, so they are linked
        ' drawings. Instances without a type id are skipped.
        Dim elems2 As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(ImportInstance)).ToElements
        For Each elem2 In elems2
            Dim typeId As ElementId = elem2.GetTypeId
            If typeId Is Nothing OrElse typeId = New ElementId(-1) Then Continue For
            Dim type As Element = m_doc.GetElement(elem2.GetTypeId)
            If type.GetType.ToString = "Autodesk.Revit.DB.CADLinkType" Then
                elems.Add(elem2)
            End If
        Next
        Return elems
    End Function
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        ' The name Revit reports for this external event handler.
        Return "AF"
    End Function

End Class
