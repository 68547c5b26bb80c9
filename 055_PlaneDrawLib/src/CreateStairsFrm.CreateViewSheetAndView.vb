' Builds temporary stair section views for nodes of a drawing tree, and places views on drawing
' sheets. Focusing a tree node fills the shared handler with request code 5, the view name and the
' node, then raises the external event so the Revit work runs later in API context. CreateView
' makes a section for each stair whose name appears in the node's value, isolates the collected
' elements, sets view parameters and reports progress through shared counters. CreateViewSheet is
' shared and works on its own: it picks a titleblock, finds or creates a sheet, numbers it and
' adds a centred viewport.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports DevExpress.Utils.Menu
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Nodes.Operations
Imports RevitLibIxreVik

Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form


    Private Sub DrawingS_AfterFocusNode(sender As Object, e As NodeEventArgs) Handles DrawingS.AfterFocusNode
        ' While PreviewBtn carries the tag "in", focus changes raise no event.
        If PreviewBtn.Tag = "in" Then
            Return
        End If

        Dim GetView As String = ""
        ' A top-level node names the view itself, while a child node takes its parent's
        ' first-column text, so a child under "A" sends "A临时".
        If e.Node.Level = 0 Then
            GetView = e.Node.GetDisplayText(0)
        Else
            GetView = e.Node.ParentNode.GetDisplayText(0)
        End If


        Dim m_Handle As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(m_Handle)


        ' The handler fields must be filled before Raise, because the handler reads them only when
        ' the event runs; the "临时" suffix matches the names CreateView gives its views.
        m_Handler.excute = 5
        m_Handler.GetView = GetView & "临时"
        m_Handler.Node = e.Node
        m_ExEvent.Raise()


    End Sub



    ''' <summary>
    ''' All steps run in one transaction, so any exception rolls back the sheet creation too and
    ''' shows the message with its stack trace.
    ''' </summary>
    Public Shared Sub CreateViewSheet(doc As Document, view As View)
        Dim sheetViewport As Viewport
        Dim sheet As ViewSheet
        Dim viewDim = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_TitleBlocks).OfClass(GetType(FamilySymbol))
        ' The titleblock type named "A1 公制" is preferred; if it is absent its family is loaded,
        ' and a family with no symbols is deleted and loaded again once before the first symbol is
        ' taken.
        Dim titleBlock As Element = viewDim.FirstOrDefault(Function(f As Element) f.Name.Equals("A1 公制"))
        Using sheetTran As Transaction = New Transaction(doc)
            Try
                sheetTran.Start("create viewsheet")
                If titleBlock Is Nothing Then
                    Dim titleFamily = CreateDetailElement.GetFamily(doc, "A1 公制")
                    Dim Symbols = RevitVersionClass.GetFamilySymbols(titleFamily)
                    If Symbols.Count = 0 Then
                        doc.Delete(titleFamily.Id)
                        titleFamily = CreateDetailElement.GetFamily(doc, "A1 公制")
                        Symbols = RevitVersionClass.GetFamilySymbols(titleFamily)
                    End If
                    titleBlock = CType(Symbols.Item(0), FamilySymbol)
                End If
                ' As a fallback any titleblock type is used; with none at all the method leaves
                ' without committing.
                If titleBlock Is Nothing Then
                    titleBlock = viewDim.FirstOrDefault
                    If titleBlock Is Nothing Then
                        Exit Sub
                    End If
                End If
                ' A sheet for which view.Check returns true is reused; otherwise a new sheet is
                ' made with the chosen titleblock.
                sheet = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).FirstOrDefault(Function(s As Element) view.Check(s))
                If sheet Is Nothing Then
                    sheet = ViewSheet.Create(doc, titleBlock.Id)
                End If

                If Not (sheet Is Nothing) Then

                    sheet.Name = (view.Name)
                    ' The major name is mapped (结构 to 结施, 建筑 to 建施, 无 to Cx) only to test whether
                    ' the current sheet number already holds it; a new number from Getsheet is
                    ' built from the unmapped name.
                    Dim majorname As String = CStr(CreateSheet.GetMajorName(view, doc))
                    If majorname = "结构" Then
                        majorname = "结施"
                    End If
                    If majorname = "建筑" Then
                        majorname = "建施"
                    End If
                    If majorname = "无" Then
                        majorname = "Cx"
                    End If
                    If Not sheet.SheetNumber.Contains(majorname) Then
                        sheet.SheetNumber = CreateBuildFrm.Getsheet(1, CStr(CreateSheet.GetMajorName(view, doc)), doc)
                    End If

                    ' Regenerate comes first so the new sheet's titleblock instance has a bounding
                    ' box; the viewport is centred on that box, shifted along X by a fixed offset
                    ' in internal units.
                    If Viewport.CanAddViewToSheet(doc, sheet.Id, view.Id) Then
                        doc.Regenerate()
                        Dim sheetTitleBlock As Element = New FilteredElementCollector(doc, sheet.Id).OfCategory(BuiltInCategory.OST_TitleBlocks).WhereElementIsNotElementType().FirstElement()
                        Dim boxviewcrop As BoundingBoxXYZ = sheetTitleBlock.get_BoundingBox(sheet)
                        Dim viewcenter As XYZ = (boxviewcrop.Max + boxviewcrop.Min) / 2
                        Dim viewcrop As XYZ = New XYZ(viewcenter.X - 0.18864829396325458, viewcenter.Y, viewcenter.Z)

                        sheetViewport = Viewport.Create(doc, sheet.Id, view.Id, viewcrop)
                        Dim acd = New FilteredElementCollector(doc).OfClass(GetType(ElementType))
                        ' The viewport type with family "视口" and name "无标题" is applied when found;
                        ' otherwise the viewport keeps its default type.
                        Dim newViewType = acd.FirstOrDefault(
                              Function(t As ElementType)
                                  Return t.FamilyName.Equals("视口") AndAlso t.Name.Equals("无标题")
                              End Function)
                        If newViewType IsNot Nothing Then
                            sheetViewport.ChangeTypeId(newViewType.Id)
                        End If
                    End If

                End If

                sheetTran.Commit()

            Catch ex As Exception
                sheetTran.RollBack()
                MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
            End Try

        End Using
    End Sub
    Public Function CreateView(ByVal doc As Document, ByVal uidoc As UIDocument, ByVal GetView As String, ByVal node As TreeListNode) As ViewSection
        ' Overall progress moves by 100 divided by the CreateList count per call, so with 4 items
        ' each call adds 25.
        valuePerTime = 100
        CurrentValue = 0

        If CreateList.Count > 0 Then
            PublishModule.Val = 100.0 / CreateList.Count
        End If


        Dim s As String = String.Concat("正在生成", node.GetDisplayText(0))


        Pro.SetProgress(s, Pro.GetCurProgress() + PublishModule.Val)


        ' A plan view is made active first, and the section ViewFamilyType is fetched inside its
        ' own transaction.
        uidoc.ActiveView = GetViewPlane(doc)
        Dim sfamsys2 As Autodesk.Revit.DB.ViewFamilyType = Nothing

        Using tran As New Autodesk.Revit.DB.Transaction(doc)
            tran.Start("获取正确的视图类型")
            sfamsys2 = GetRightView(doc)
            tran.Commit()
        End Using


        ' Holds the last section made successfully; this is what the function returns.
        Dim stairView As View = Nothing

        Dim DrawingNowList As List(Of String) = EleShow(node)

        Try
            For Each Stair In StairCasesList
                If Not CStr(node.GetValue(0)).Contains(Stair.Name) Then Continue For

                ' The last character of the node value gives the floor, less one for a zero-based
                ' index; a value ending in "3" gives 2, and the view name adds the 1 back.
                Dim Floornum As Integer = CInt(CStr(node.GetValue(0)).Last().ToString) - 1 '枚举时的ndex
                ' With valuePerTime at 100 the step counter reads 10, 30, 50 and 70 before it is
                ' set to 100.
                CurrentValue += valuePerTime / 10
                Pro.SetProgressCPT("正在楼梯剖面视图", CurrentValue)
                Dim box = Stair.GetCropedBox(doc, Floornum, 0.9842519685039369)
                Dim boxwi As BoundingBoxXYZ = TransformBox(box, Floornum, Stair)

                Dim topLeft = New XYZ(boxwi.Max.Y, boxwi.Max.Z, boxwi.Max.X)
                Dim bottomRight = New XYZ(boxwi.Min.Y, boxwi.Min.Z, boxwi.Min.X)
                Dim v As DimensionType = DimensionTypeSet(doc)
                Dim previousView As View = stairView
                Using t As New Transaction(doc)
                    Try
                        t.Start("生成楼梯剖面视图")
                        ' The view is named "<stair> n-n临时" and the same name is added to
                        ' DrawingList only after the commit succeeds.
                        stairView = ViewSection.CreateSection(doc, sfamsys2.Id, boxwi)

                        stairView.Name = Stair.Name & " " & CStr(Floornum + 1) & "-" & CStr(Floornum + 1) & "临时"
                        t.Commit()
                        DrawingList.Add(Stair.Name & " " & CStr(Floornum + 1) & "-" & CStr(Floornum + 1) & "临时")
                    Catch ex As Exception
                        t.RollBack()
                        MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
                        ' On failure stairView falls back to the previous stair's view and the
                        ' stair is skipped.
                        stairView = previousView
                        Continue For
                    End Try
                    CurrentValue += valuePerTime / 10 * 2
                    Pro.SetProgressCPT("正在隐藏构件", CurrentValue)
                    uidoc.ActiveView = stairView

                    Dim HideList As New List(Of ElementId)
                    HideList.AddRange(GetRevitElementClass.GetElementByClassName(doc, "窗", stairView).Select(Function(e) e.Id).ToList)
                    HideList.AddRange(GetRevitElementClass.GetElementByClassName(doc, "门", stairView).Select(Function(e) e.Id).ToList)
                    Dim Gridlist = (New FilteredElementCollector(doc, stairView.Id).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid))).Select(Function(x) CType(x, Grid)).ToList

                    Dim ListData As New List(Of ElementId)

                    ' The one Transaction object is started again for each stage, so each stage
                    ' commits or rolls back on its own and earlier stages survive a later failure.
                    Try
                        t.Start("获取构件")
                        ListData = GetViewSet(Stair, Floornum, DrawingNowList, stairView)
                        t.Commit()
                    Catch ex As Exception
                        t.RollBack()
                        MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
                    End Try

                    FilterWall(doc, stairView, ListData, Floornum, DrawingNowList, boxwi, Stair)

                    CurrentValue += valuePerTime / 10 * 2
                    Pro.SetProgressCPT("正在生成视图标注", CurrentValue)


                    Try
                        t.Start("绘制轴网标注")
                        DrawRoomTag(stairView, Floornum, Stair, ListData, boxwi)
                        ' Far clipping is turned off only when the view has that parameter.
                        If stairView.GetParameters("远剪裁").Count > 0 Then
                            stairView.GetParameters("远剪裁")(0).Set(0)
                        End If
                        t.Commit()
                    Catch ex As Exception
                        t.RollBack()
                        MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
                    End Try


                    CurrentValue += valuePerTime / 10 * 2
                    Pro.SetProgressCPT("正在绘制填充区域和配置颜色", CurrentValue)

                    Try
                        t.Start("设置构件")

                        ' Levels and dimensions are added so that isolation keeps them visible;
                        ' the temporary isolation is then made permanent so it lasts beyond the
                        ' session.
                        ListData.AddRange((New FilteredElementCollector(doc, stairView.Id).OfCategory(BuiltInCategory.OST_Levels)).Select(Function(e) e.Id).ToList)
                        ListData.AddRange((New FilteredElementCollector(doc, stairView.Id).OfCategory(BuiltInCategory.OST_Dimensions)).Select(Function(e) e.Id).ToList)
                        stairView.IsolateElementsTemporary(ListData)

                        stairView.ConvertTemporaryHideIsolateToPermanent()
                        ' Scale comes from the ScaleV text; detail level 2 is set, and cropping is
                        ' enabled with the crop region shown.
                        stairView.GetParameters("视图比例")(0).Set(CInt(ScaleV.Text))

                        stairView.GetParameters("详细程度")(0).Set(2)
                        stairView.GetParameters("裁剪视图")(0).Set(1)
                        stairView.GetParameters("裁剪区域可见")(0).Set(1)
                        '视图标题和楼梯的绑定
                        ViewTag(doc, Stair, stairView, True, Floornum)
                        ' A new CreateBuildFrm instance is used only to apply its colour styling
                        ' to the view.
                        Dim BuildModuleist As New CreateBuildFrm
                        BuildModuleist.SetColorStyle(stairView)

                        t.Commit()
                    Catch ex As Exception
                        t.RollBack()
                        MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
                    End Try

                    Pro.SetProgressCPT(String.Concat("正在更新", node.GetDisplayText(0), ")的生成结果"), 100)
                    CurrentValue = 100
                End Using



                ' Each stair's result is shown after its transaction block, using its ViewInf
                ' entry for the floor.
                ShowMsgbox(Stair.ViewInf(Floornum), stairView)

            Next
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
        End Try

        Return stairView

    End Function
End Class
