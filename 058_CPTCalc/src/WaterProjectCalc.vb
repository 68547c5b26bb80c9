' Runs a Revit external command that, after lock checks, prepares the host model and each loaded
' link, then opens the water calculation dialog. Execute drives a fixed sequence: CheckModel
' preprocesses geometry, CheckRevitLinkModel reopens each link file to preprocess it too,
' InitRevitLinkModel and Init gather per-document data into DicDocContent, GetViewParam sets up a
' 3D view, and Calc shows the dialog. Init works through shared fields (sketch profile
' collections, stage collection, level collections) and copies their references into one
' DocContent per document. Each document's data must therefore be captured before the next Init
' call refills those fields.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Imports RevitLib
Imports ComponentLib
Imports LockClass
Imports Func


''' <summary>
''' Manual transaction mode means the command opens its own transactions, as GetViewParam and the
''' sketch methods do.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class WaterProjectCalc
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        BaseGraphy.InitAreaNum()

        '无狗
        If Not WELSAVIOLockClass.CheckDog() Then
            Return Result.Failed
        End If


        LogTextClass.WriteLogText("正在初始化...")

        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document
        Dim selElems = RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)

        m_doc = doc
        m_app = app
        m_commandData = commandData
        m_uiApp = commandData.Application

        Dim num = WELSAVIOLockClass.CaclTJCheckDog()

        ' CaclTJCheckDog result: 2 or 4 runs with IsStudyVersion True, 1 runs with it False, and 3
        ' or any other value ends the command with Failed.
        If num = 2 OrElse num = 4 Then

            IsStudyVersion = True

        ElseIf num = 3 Then

            Return Result.Failed

        ElseIf num = 1 Then

            IsStudyVersion = False

        Else

            Return Result.Failed

        End If

        ' The tip dialog appears only while isNotShowStudyMSG is False; ticking cbIsShow stores
        ' True, which suppresses the dialog on later runs for as long as that field keeps its
        ' value.
        If Not isNotShowStudyMSG AndAlso IsStudyVersion Then

            Dim ofForm As New OverTimeTipWPF4

            ofForm.ShowDialog()

            isNotShowStudyMSG = ofForm.cbIsShow.IsChecked.Value

        End If

        Dim init As New Init

        init.InitData(doc)
        init.InitCondition(doc)


        ' These flags mark the run as a whole-project calculation; IsIndividualComponentCalc is
        ' set back to False once Calc returns.
        IsSingleComponentCalc = False

        IsSomeComponentCalc = False

        IsIndividualComponentCalc = True


        ' Rebuilt on every run so no entries from an earlier run remain; Init adds one entry per
        ' document.
        DicDocContent = New Dictionary(Of Document, DocContent)


        ' When Elevation.IsExistFloor returns False the user is prompted, and a False answer from
        ' ShowUnDiviseFloorMessage cancels the command.
        If Elevation.IsExistFloor(doc, listProjectLevel) = False Then

            Dim tip As New Prompt

            If tip.ShowUnDiviseFloorMessage() = False Then

                Return Result.Failed
            End If

        End If

        ' IsOpenDoc stays True only while documents are preprocessed and initialised. Host
        ' geometry is prepared first, then each link file, then link data, and the host's own data
        ' last.
        RevitClass.IsOpenDoc = True

        Call CheckModel(doc)

        Call CheckRevitLinkModel(doc, app)

        Call InitRevitLinkModel(doc)

        Call Me.Init(doc)

        RevitClass.IsOpenDoc = False


        Zrdp = BaseGraphy.GetProjZrdpbg()

        colProjectSettingFeature = BaseGraphy.GetProjectSettingFeature()

        ' GetViewParam must run before Calc, because Calc clears V3D once its dialog closes.
        Call GetViewParam(doc)

        Call Me.Calc()

        IsIndividualComponentCalc = False

        IsProjectModelModified = False

        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Reopens each loaded link as its own document so CheckModel can edit it. The link is unloaded
    ''' from the host, its file is opened, processed and closed with Close(False) so nothing is
    ''' saved, and the Finally block reloads the link even if opening or processing fails. An
    ''' exception for one link is swallowed and the loop moves on to the next.
    ''' </summary>
    Private Sub CheckRevitLinkModel(doc As Document, app As Autodesk.Revit.ApplicationServices.Application)

        Dim selRevitlinkInstanceCol As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(RevitLinkInstance)).WhereElementIsNotElementType().ToElements().ToList()

        If selRevitlinkInstanceCol.Count = 0 Then

            Return

        End If

        Dim linkedDoc As Document = Nothing

        For Each element In selRevitlinkInstanceCol

            If TypeOf element Is RevitLinkInstance Then

                Try

                    linkedDoc = CType(element, RevitLinkInstance).GetLinkDocument()

                    If linkedDoc Is Nothing Then

                        Continue For

                    End If

                    Dim eleId = element.GetTypeId

                    Dim linkType = TryCast(doc.GetElement(eleId), RevitLinkType)

                    ' The path is read while the link is still loaded.
                    Dim path = linkedDoc.PathName

                    ' DefaultLoad answers Revit's question about modified links during the unload.
                    linkType.Unload(New DefaultLoad)

                    Try

                        Dim linkDoc = app.OpenDocumentFile(path)

                        CheckModel(linkDoc)

                        linkDoc.Close(False)

                    Finally

                        RevitVersionClass.RevitLinkTypeLoad(linkType)

                    End Try

                Catch ex As Exception

                End Try

            End If

        Next

    End Sub

    ''' <summary>
    ''' Splits floors, then scans every non-type element and collects the ids of those whose 材质
    ''' value from RevitDBOClass.GetProperValue is non-empty; those ids are then passed to
    ''' UnJoinElems.UnjoinAllGeometry. Errors in the scan or the unjoin are swallowed, so a partial
    ''' id list may still be unjoined.
    ''' </summary>
    Private Sub CheckModel(doc As Document)

        Dim elemIds As New List(Of ElementId)

        Dim formPrg As New FrmSingleProgress

        UnJoinElems.SplitFloor(doc)

        Dim desc1 As String = String.Empty

        Dim total = 1

        Dim eleList = New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements()

        If eleList IsNot Nothing AndAlso eleList.Count > 0 Then

            ' The bar advances one step per element; with 500 elements, Maximum and total are both
            ' 500.
            formPrg.pSngBar.Maximum = eleList.Count

            total = eleList.Count

            formPrg.Text = "正在预处理,请等待..."

            formPrg.Show()

        End If

        Try

            If eleList IsNot Nothing AndAlso eleList.Count > 0 Then

                If eleList Is Nothing Then Return

                For Each ele In eleList

                    desc1 = RevitDBOClass.GetProperValue(ele, doc, "材质")

                    If desc1 IsNot Nothing AndAlso desc1.Length > 0 Then

                        elemIds.Add(ele.Id)

                    End If

                    ' Value is held at total so it never exceeds Maximum, which a WinForms
                    ' progress bar rejects; DoEvents lets the form repaint during the long loop.
                    If formPrg.pSngBar.Value < total Then

                        formPrg.pSngBar.Value += 1

                        System.Windows.Forms.Application.DoEvents()

                    Else

                        formPrg.pSngBar.Value = total

                        System.Windows.Forms.Application.DoEvents()

                    End If

                Next

            End If

        Catch ex As Exception

        End Try

        ' The form is closed outside the Try, so it is dismissed even when the scan fails or the
        ' form was never shown.
        formPrg.pSngBar.Dispose()

        formPrg.Close()

        formPrg.Dispose()

        Try

            UnJoinElems.UnjoinAllGeometry(doc, elemIds)

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Runs Init with isLink True for each loaded link document. If two instances share one linked
    ''' document, the second DicDocContent.Add throws on the duplicate key and the Catch skips it,
    ''' so each document is initialised once.
    ''' </summary>
    Private Sub InitRevitLinkModel(doc As Document)

        Dim selRevitlinkInstanceCol As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(RevitLinkInstance)).WhereElementIsNotElementType().ToElements().ToList()

        If selRevitlinkInstanceCol.Count = 0 Then

            Return

        End If

        Dim linkedDoc As Document = Nothing


        For Each element In selRevitlinkInstanceCol

            If TypeOf element Is RevitLinkInstance Then

                Try

                    linkedDoc = CType(element, RevitLinkInstance).GetLinkDocument()

                    If linkedDoc Is Nothing Then

                        Continue For

                    End If

                    Call Me.Init(linkedDoc, True)

                Catch ex As Exception

                End Try

            End If

        Next

    End Sub

    ''' <summary>
    ''' Fills the shared fields for one document in a fixed order and stores their references in a
    ''' DocContent keyed by that document. GetStageElement, GetSketchStairsProfileIDs and
    ''' GetSketchRampsProfileIDs each build a new Collection, so one document's snapshot is not
    ''' altered by the next call.
    ''' </summary>
    Private Sub Init(doc As Document, Optional isLink As Boolean = False)


        Dim init2 As New Init

        init2.InitOutWallLineData(doc)

        Dim eleList = New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements().ToList()

        UnJoinElems.GetElementOrderByLevel(doc, eleList, colLevelClassnameElem, colClassnameInDB, isLink)

        colStageKeyIsElemId = Me.GetStageElement(doc)

        Call GetSketchStairsProfileIDs(doc)

        GetSketchRampsProfileIDs(doc)


        Dim dcContent As New DocContent(SketchStairsProfileIDs, SketchRampsProfileIDs,
                                        listOutWallLineData, colLevelClassnameElem, colStageKeyIsElemId)

        DicDocContent.Add(doc, dcContent)


    End Sub

    ''' <summary>
    ''' Shows the calculation dialog modally; V3D is cleared only after the dialog closes.
    ''' </summary>
    Private Sub Calc()

        Dim calcForm = PubModule.ProCalForm

        Dim mFrm As New WaterCalcComponent

        mFrm.ShowDialog()
        V3D = Nothing
    End Sub
    ''' <summary>
    ''' Maps each element id, as a string key, to the stage element that contains it, using
    ''' StageCalcFrm and the project level lists. If element 123 belongs to stages A and B, only A
    ''' is stored under "123", because the Contains check skips later stages instead of letting
    ''' Collection.Add throw on a duplicate key. With no stages the Collection comes back empty.
    ''' </summary>
    Private Function GetStageElement(doc As Document) As Collection

        Dim col As New Collection

        '竖向分区
        Dim stageFrm As New StageCalcFrm

        Dim stageList As List(Of Element) = stageFrm.GetStage(doc)

        If stageList Is Nothing OrElse stageList.Count = 0 Then

            Return col

        End If

        For Each ele As Element In stageList

            Dim colEle As List(Of Element) = stageFrm.GetStageElement(ele, listProjectLevel, listProjectFloorLevel, Nothing)

            If colEle Is Nothing OrElse colEle.Count = 0 Then

                Continue For

            End If

            For Each ele1 As Element In colEle

                If col.Contains(ele1.Id.IntegerValue.ToString) Then

                    Continue For
                End If

                col.Add(ele, ele1.Id.IntegerValue.ToString)
            Next

        Next

        Return col
    End Function
    ''' <summary>
    ''' Gets the "MEPCalc" 3D view from RevitClass.Create3DView, sets its detail level parameter to
    ''' 1 inside a transaction, and stores its section box in vBox. If no view is returned, V3D
    ''' stays Nothing and vBox is left unchanged.
    ''' </summary>
    Private Sub GetViewParam(doc As Document)

        V3D = RevitClass.Create3DView(doc, "MEPCalc")

        Dim trans As New Transaction(doc, "Set_DetailLV")

        If V3D IsNot Nothing Then

            trans.Start()
            V3D.Parameter(Autodesk.Revit.DB.BuiltInParameter.VIEWER_DETAIL_LEVEL).Set(1)
            trans.Commit()

            vBox = V3D.GetSectionBox()

        End If


    End Sub
    ''' <summary>
    ''' Records which elements depend on each stair sketch. For each element whose category id is
    ''' -2000120, other than railings, top rails and Stairs, it deletes the element in a
    ''' transaction, keeps the ids that Document.Delete reports, and rolls back so the model is
    ''' unchanged. The ids go into SketchStairsProfileIDs keyed by the sketch element's integer id;
    ''' a failed delete is rolled back and that element is skipped.
    ''' </summary>
    Private Sub GetSketchStairsProfileIDs(doc As Document)


        SketchStairsProfileIDs = New Collection

        Dim upcol = GetRevitElementClass.GetElementByClassName(doc, "SketchStairs")

        If upcol Is Nothing OrElse upcol.Count = 0 Then

            Return

        End If

        For Each obj As Element In upcol

            If obj Is Nothing Then
                Continue For
            End If

            If TypeOf obj Is TopRail Then
                Continue For
            End If

            If TypeOf obj Is Railing Then
                Continue For
            End If

            If TypeOf obj Is Stairs Then

                Continue For

            End If


            If obj.Category Is Nothing Then Continue For

            Dim catId As Integer = obj.Category.Id.IntegerValue

            Dim trans As Transaction = Nothing

            If catId = -2000120 Then

                trans = New Transaction(doc, "del Stair Sketch")

                trans.Start()


                Try

                    Dim cl = doc.Delete(obj.Id)


                    ' Undoing the deletion leaves the model as it was; only the reported id list
                    ' is kept.
                    trans.RollBack()

                    SketchStairsProfileIDs.Add(cl, obj.Id.IntegerValue)


                Catch ex As Exception
                    trans.RollBack()

                End Try

            End If

        Next


    End Sub
    ''' <summary>
    ''' Same delete-and-roll-back probe as the stair method, for elements of category id -2000180,
    ''' skipping railings, top rails and Floor elements. Results go into SketchRampsProfileIDs keyed
    ''' by element id; the transaction name matches the stair method's.
    ''' </summary>
    Private Sub GetSketchRampsProfileIDs(ByRef doc As Document)

        SketchRampsProfileIDs = New Collection

        Dim upcol = GetRevitElementClass.GetElementByClassName(doc, "SketchRamps")

        If upcol Is Nothing OrElse upcol.Count = 0 Then

            Return

        End If


        For Each obj As Element In upcol

            If obj Is Nothing Then Continue For

            If TypeOf obj Is TopRail Then
                Continue For
            End If

            If TypeOf obj Is Railing Then
                Continue For
            End If

            If TypeOf obj Is Floor Then

                Continue For

            End If

            If obj.Category Is Nothing Then Continue For

            Dim catId As Integer = obj.Category.Id.IntegerValue

            Dim trans As Transaction = Nothing

            If catId = -2000180 Then
                trans = New Transaction(doc, "del Stair Sketch")


                trans.Start()


                Try

                    Dim cl = doc.Delete(obj.Id)

                    trans.RollBack()

                    SketchRampsProfileIDs.Add(cl, obj.Id.IntegerValue)

                Catch ex As Exception
                    trans.RollBack()

                End Try

            End If

        Next

    End Sub

    ''' <summary>
    ''' Makes Revit's main window the owner of a WPF window through WindowInteropHelper, so the
    ''' window stays in front of Revit.
    ''' </summary>
    Private Sub SetWindowOwner(win As System.Windows.Window)

        Dim hwnd = Autodesk.Windows.ComponentManager.ApplicationWindow

        Dim win3 As System.Windows.Interop.WindowInteropHelper = New System.Windows.Interop.WindowInteropHelper(win)

        win3.Owner = hwnd

    End Sub


    ''' <summary>
    ''' Unload callback that answers Revit's prompt about modified links by choosing SaveLinks.
    ''' </summary>
    Private Class DefaultLoad
        Implements ISaveSharedCoordinatesCallback

        Public Function GetSaveModifiedLinksOption(link As Autodesk.Revit.DB.RevitLinkType) As SaveModifiedLinksOptions Implements ISaveSharedCoordinatesCallback.GetSaveModifiedLinksOption
            Return SaveModifiedLinksOptions.SaveLinks
        End Function

    End Class

End Class

''' <summary>
''' Per-document record of the data Init gathers, stored in DicDocContent so each host or link
''' document keeps its own data. The constructor only stores the references it is given.
''' </summary>
Class DocContent

    Public SketchStairsProfileIDs As Collection
    Public SketchRampsProfileIDs As Collection
    Public listOutWallLineData As List(Of ComponentFunctionLib.CustomCurveData)
    Public colLevelClassnameElem As Collection
    Public colStageKeyIsElemId As Collection

    Public Sub New(sketchStairsProfileIDs As Collection, sketchRampsProfileIDs As Collection,
                   listOutWallLineData As List(Of ComponentFunctionLib.CustomCurveData), colLevelClassnameElem As Collection, colStageKeyIsElemId As Collection)

        Me.SketchStairsProfileIDs = sketchStairsProfileIDs
        Me.SketchRampsProfileIDs = sketchRampsProfileIDs
        Me.listOutWallLineData = listOutWallLineData
        Me.colLevelClassnameElem = colLevelClassnameElem
        Me.colStageKeyIsElemId = colStageKeyIsElemId

    End Sub
End Class
