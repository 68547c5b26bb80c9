' Runs button actions from modeless forms that work on imported CAD drawings, inside Revit's API
' context. A form-side call such as EventRaise or deleteListBox stores the button type and any
' list or collection targets on the shared handler and raises the external event. Revit then calls
' Execute, which passes the current form to FormBtnSort for dispatch. Picking cases first need a
' plan view with a level, then toggle drawing and layer visibility in transactions while the user
' picks. Closing saves the layer collections to the cache, and RestoreData clears the form
' reference so Execute does nothing until a new form is set.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports RevitLibIxreVik.Enumbutton
Public Class CADConvertEventHandler
    Implements IExternalEventHandler

    ''' <summary>
    ''' Set by EventRaise before the event is raised; FormBtnSort switches on it when Revit later
    ''' calls Execute.
    ''' </summary>
    Public m_ButtonType As EnumButtonType
    Public m_FormType As FormType
    ''' <summary>
    ''' The form being serviced. Execute returns at once while this is Nothing, and RestoreData sets
    ''' it back to Nothing.
    ''' </summary>
    Public m_Form As System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the list boxes, collections and point dictionary that the delete cases act on, because
    ''' Execute receives no arguments of its own.
    ''' </summary>
    Public DelBtn As DelButton
    ''' <summary>
    ''' Cached height of the settings panel. 0 means it has not been measured yet, and RestoreData
    ''' resets it to 0.
    ''' </summary>
    Private mSptHeight As Integer = 0 'splitcontals
    Public IsOverNumble As Boolean = True
    Private uiapp As UIApplication
    ''' <summary>
    ''' Prompt passed to RevitDwgClass.PickBox in the repeating PickBox case; the single-pick case
    ''' passes an empty prompt.
    ''' </summary>
    Public statusPrompt As String

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        ' Skipped when no form is registered, for example after RestoreData has run.
        If m_Form Is Nothing Then
            Return
        End If

        uiapp = app
        Try
            Dim baseform As BaseFormInterFace = Nothing
            ' Implicit conversion: a form that does not implement BaseFormInterFace throws here,
            ' and the catch shows the message and stack trace.
            baseform = m_Form
            FormBtnSort(baseform)
        Catch ex As Exception
            TaskDialog.Show("提示", ex.Message.ToString() + ex.StackTrace)
        Finally

        End Try
    End Sub
    Public Sub FormBtnSort(ByVal form As BaseFormInterFace)
        Dim btn_FormName As String = form.ClassName

        ' Each extraction case refreshes the form only if it is still open, so a form the user
        ' closed during picking is not reloaded.
        Select Case m_ButtonType
            Case EnumButtonType.TiQuZF
                If Not IsViewChange(doc.ActiveView) Then
                    Exit Select
                End If
                TiQu(RevitDwgClass.ZFCol, 0)
                If Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                    form.FormReLoad()
                End If
            Case EnumButtonType.TiQuZL
                If Not IsViewChange(doc.ActiveView) Then
                    Exit Select
                End If
                TiQu(RevitDwgClass.ZLCol, 0)
                If Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                    form.FormReLoad()
                End If
            Case EnumButtonType.TiQuGJ
                If Not IsViewChange(doc.ActiveView) Then
                    Exit Select
                End If
                TiQu(RevitDwgClass.GJCol, 0)
                If Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                    form.FormReLoad()
                End If
            Case EnumButtonType.TiQuBlock
                If Not IsViewChange(doc.ActiveView) Then
                    Exit Select
                End If
                ' One block per round: the loop ends when TiQuBlock reports that nothing was
                ' picked, or when it throws.
                Do
                    Try
                        If TiQuBlock(RevitDwgClass.ZLCol) Then
                            If Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                                form.FormReLoad()
                            End If
                        Else
                            Exit Do
                        End If
                    Catch ex As Exception
                        Exit Do
                    End Try

                Loop

            Case EnumButtonType.TiQuBZF
                If Not IsViewChange(doc.ActiveView) Then
                    Exit Select
                End If
                ' Same as TiQuZF, except the second argument 1 makes TiQu leave the drawing
                ' visible afterwards.
                TiQu(RevitDwgClass.ZFCol, 1)
                If Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                    form.FormReLoad()
                End If
            Case EnumButtonType.ZH
                If Not IsViewChange(doc.ActiveView) Then
                    Exit Select
                End If
                Try
                    form.ChangZD()
                Catch ex As Exception

                End Try


            Case EnumButtonType.DelPoint
                DeletePoint(DelBtn.objDic, DelBtn.ListBox)
                If Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                    form.FormReLoad()
                End If

            Case EnumButtonType.DelOne
                DeleteOne(DelBtn.objCol, DelBtn.ListBox)
                If Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                    form.FormReLoad()
                End If
            Case EnumButtonType.DelAll
                DeleteAll(DelBtn.objCol, DelBtn.ListBox)
                If Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                    form.FormReLoad()
                End If
            Case EnumButtonType.DelUIAll
                DeleteAll(DelBtn.objCol, DelBtn.ListBox)
                DeleteAll(DelBtn.objCol2, DelBtn.ListBox2)
                If Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                    form.FormReLoad()
                End If
            Case EnumButtonType.DelAllPoint
                DeleteAllPoint(DelBtn.objDic, DelBtn.ListBox)
                If Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                    form.FormReLoad()
                End If

            Case EnumButtonType.FormClose
                CloseFrom(form)

            Case EnumButtonType.OnePickBox
                ' A single box pick. If it throws, the form is restored to Normal window state so
                ' the user gets it back after picking.
                Try
                    Dim b As Autodesk.Revit.UI.Selection.PickedBox = RevitDwgClass.PickBox("")
                    If b IsNot Nothing Then
                        form.PickBoxChange(b)
                    End If
                Catch ex As Exception
                    If TypeOf form Is System.Windows.Forms.Form AndAlso Not CType(form, System.Windows.Forms.Form).IsDisposed Then
                        If CType(form, System.Windows.Forms.Form).WindowState <> System.Windows.Forms.FormWindowState.Normal Then
                            CType(form, System.Windows.Forms.Form).Activate()
                            CType(form, System.Windows.Forms.Form).WindowState = System.Windows.Forms.FormWindowState.Normal
                        End If
                    End If
                End Try


            Case EnumButtonType.PickBox
                If Not IsViewChange(doc.ActiveView) Then
                    Exit Select
                End If
                ' Repeats box picks until PickBox throws, for example when the user cancels the
                ' pick. A Nothing result just starts another pick.
                Do
                    Try
                        Dim b As Autodesk.Revit.UI.Selection.PickedBox = RevitDwgClass.PickBox(statusPrompt)
                        If b IsNot Nothing Then
                            form.PickBoxChange(b)
                        End If
                    Catch ex As Exception
                        Exit Do
                    End Try
                Loop


            Case EnumButtonType.PickPoint
                If Not IsViewChange(doc.ActiveView) Then
                    Exit Select
                End If
                ' The drawing is made visible before point picking. The commit sits in Finally, so
                ' it runs even when the visibility change fails.
                Dim lp As Transaction = New Transaction(doc, "Import CAD")
                Try
                    lp.Start()
                    RevitDwgClass.SetSelectedDwgVisible(True)
                Catch
                Finally
                    lp.Commit()
                End Try
                Do
                    Try
                        Dim pnt As XYZ = RevitDwgClass.PickPoint()
                        If pnt IsNot Nothing Then
                            form.PickPointChange(pnt)
                        End If
                    Catch ex As Exception
                        Exit Do
                    End Try
                Loop
            Case EnumButtonType.Other
            Case EnumButtonType.Changemodel, EnumButtonType.FreeForm
                ' the form closes: its changes are committed already, so only its registration ends
                RestoreData()
        End Select
    End Sub

    ''' <summary>
    ''' Returns True only for a plan view that has a level. CheckViewPlan may prompt for a floor,
    ''' but its result is ignored and the decision uses the view passed in. For example, from a 3D
    ''' view the action is skipped even if the user confirms a floor.
    ''' </summary>
    Public Function IsViewChange(ByVal view As View) As Boolean
        If TypeOf view Is View3D Then
            CheckViewPlan(uiapp, doc)
            Return False
        ElseIf TypeOf view Is ViewPlan Then
            CheckViewPlan(uiapp, doc)
            If view.GenLevel Is Nothing Then
                Return False
            Else
                Return True
            End If
        Else
            CheckViewPlan(uiapp, doc)
            Return False
        End If
    End Function
    ''' <summary>
    ''' A non-plan view, or a plan whose family is neither FloorPlan nor StructuralPlan, opens
    ''' SelectFloorForm modally; the result is whether the user pressed OK. A floor or structural
    ''' plan returns True without prompting.
    ''' </summary>
    Public Shared Function CheckViewPlan(ByVal uiapp As UIApplication, m_doc As Document) As Boolean
        Dim view As ViewPlan = TryCast(m_doc.ActiveView, ViewPlan)
        If view Is Nothing Then
            Dim frm1 As New SelectFloorForm()
            frm1.init(uiapp)
            frm1.ShowDialog()
            If frm1.DialogResult = DialogResult.OK Then
                Return True
            Else
                Return False
            End If
        Else
            Dim view_type As ViewFamilyType = TryCast(m_doc.GetElement(view.GetTypeId()), ViewFamilyType)
            If view_type.ViewFamily.ToString() <> "FloorPlan" AndAlso view_type.ViewFamily.ToString() <> "StructuralPlan" Then
                Dim frm1 As New SelectFloorForm()
                frm1.init(uiapp)
                frm1.ShowDialog()
                If frm1.DialogResult = DialogResult.OK Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Sets the button type on the shared handler and raises the external event. Revit calls
    ''' Execute later, so any targets the action needs must be stored before this call.
    ''' </summary>
    Public Sub EventRaise(btnType As EnumButtonType)
        AnalogButton.AnalogButton.SetOk()
        m_Handler.m_ButtonType = btnType
        m_ExEvent.Raise()
    End Sub
    Public Function IsEventRun() As Boolean
        IsEventRun = False
    End Function
    ''' <summary>
    ''' Closes the form, then throws to unwind whatever is running on the caller's side.
    ''' </summary>
    Public Sub StopEventCloseForm()
        CloseFrom(m_Form)
        Throw New Exception()
    End Sub
    Private Sub CloseFrom(ByVal form As BaseFormInterFace)
        ' With no active view nothing can be made visible or saved, so the form is closed and the
        ' state reset without saving the cache.
        If doc.ActiveView Is Nothing Then
            TaskDialog.Show("提示", "请到当前图纸视图中去关闭！")
            m_Form.Close()
            RestoreData()
            Return
        End If
        Try

            ' Drawing visibility is restored only in floor or structural plans, matching the plan
            ' families CheckViewPlan accepts.
            If TypeOf doc.ActiveView Is Autodesk.Revit.DB.ViewPlan Then
                Dim view As ViewPlan = TryCast(doc.ActiveView, ViewPlan)
                Dim view_type As ViewFamilyType = TryCast(doc.GetElement(view.GetTypeId()), ViewFamilyType)
                If view_type.ViewFamily.ToString() = "FloorPlan" OrElse view_type.ViewFamily.ToString() = "StructuralPlan" Then
                    Using ts As Transaction = New Transaction(doc, "Import CAD")
                        ts.Start()
                        RevitDwgClass.SetSelectedDwgVisible(True)
                        ts.Commit()
                    End Using
                End If
            End If

            Dim form_name As String = ""
            form_name = form.ClassName

            ' The cache is saved before the form closes. If any step throws, the error is shown
            ' and the form is still closed before the handler state is reset.
            Cache.SaveCacheData(form_name, RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol, RevitDwgClass.CADGroupCol)
            m_Form.Close()
            RestoreData()
        Catch ex As Exception
            TaskDialog.Show("提示", ex.Message)
            m_Form.Close()
            RestoreData()
        End Try


    End Sub



    ''' <summary>
    ''' Returns the handler to its idle state so the next form starts with a fresh panel height and
    ''' a cleared form reference.
    ''' </summary>
    Public Sub RestoreData()
        mSptHeight = 0 'splitcontals
        m_Form = Nothing
        IsOverNumble = True
    End Sub
    Private Sub TiQu(ByRef col As Collection, id As Integer)

        Dim lp As Transaction = New Transaction(doc, "Import CAD")
        ' Collects every imported CAD instance in the active view before the transaction, so they
        ' can be isolated for the whole picking session.
        Dim ids As List(Of ElementId) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(ImportInstance)).ToElementIds().ToList()
        Try
            ' The entire picking loop runs inside one transaction, so all picks become a single
            ' undo step named "Import CAD".
            lp.Start()

            doc.ActiveView.IsolateElementsTemporary(ids)
            ' Each round re-shows the drawing and hides the layers already in col, so only layers
            ' not yet extracted stay visible to pick. The loop ends when RevitDwgClass.Tiqu
            ' returns Nothing.
            Do
                RevitDwgClass.SetSelectedDwgVisible(True)


                SetSelectedLayerVisible(col, False)
                Dim IsLine As Boolean = True '正方形，非线
                ' IsLine is True unless the form's Name contains the character 梁.
                If m_Form IsNot Nothing Then
                    If m_Form.Name.Contains("梁") Then
                        IsLine = False
                    End If
                End If
                Dim IsLine1 As Boolean = True
                ' IsLine1 is True unless the form's caption contains 风管转化.
                If m_Form IsNot Nothing Then
                    If m_Form.Text.Contains("风管转化") Then
                        IsLine1 = False
                    End If
                End If
                Dim pnt As XYZ = RevitDwgClass.Tiqu(col, True, True, IsLine, IsLine1)
                If pnt Is Nothing Then
                    Exit Do
                End If
            Loop
            ' id 0 hides the drawing and shows the extracted layers of all three collections
            ' again; any other id leaves the drawing shown.
            If id = 0 Then
                RevitDwgClass.SetSelectedDwgVisible(False)
                SetSelectedLayerVisible(True)
            Else
                RevitDwgClass.SetSelectedDwgVisible(True)
            End If
        Catch ex As Exception
        Finally
            ' Runs even after an exception: temporary isolation is always ended and the
            ' transaction committed, and the exception itself is swallowed.
            doc.ActiveView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate)
            lp.Commit()
        End Try

    End Sub
    Private Function TiQuBlock(ByRef col As Collection) As Boolean

        ' The same Transaction object is started twice: once to hide the already-collected layers,
        ' and again after a successful pick to restore visibility. The pick itself happens between
        ' the two transactions.
        Dim lp As Transaction = New Transaction(doc, "Import CAD")

        Try
            lp.Start()
            RevitDwgClass.SetSelectedDwgVisible(True)

            SetSelectedLayerVisible(col, False)
        Catch ex As Exception
        Finally
            lp.Commit()
        End Try


        Dim pnt As XYZ
        pnt = RevitDwgClass.TiquBlock(col, True, Nothing, True)
        If pnt Is Nothing Then
            Return False
        End If

        Try
            lp.Start()
            RevitDwgClass.SetSelectedDwgVisible(False)
            SetSelectedLayerVisible(True)
        Catch
        Finally
            lp.Commit()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Relies on the ith dictionary key matching the ith list item. The list item and the key are
    ''' removed before the element is deleted, so a failed delete still leaves both gone.
    ''' </summary>
    Private Sub DeletePoint(ByVal ObjDic As Dictionary(Of ElementId, PointDouble), ByVal listPoint As ListBox)
        If listPoint Is Nothing Then
            Return
        End If
        Dim i As Integer = listPoint.SelectedIndex
        If i = -1 Then
            Return
        End If
        Dim LayerName As String = listPoint.Items(i)
        listPoint.Items.RemoveAt(i)

        Dim pntId As ElementId = ObjDic.Keys.ToList(i)
        ObjDic.Remove(pntId)

        Dim lp As Transaction = New Transaction(doc, "delete")
        Try
            lp.Start()
            doc.Delete(pntId)
            lp.Commit()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Removes the selected layer name from the given collection and from both all-layer stores.
    ''' Each removal is guarded by Contains, so a name missing from any of them is skipped.
    ''' </summary>
    Private Sub DeleteOne(ByVal LayerCol As Collection, ByVal listZF As ListBox)
        If listZF Is Nothing Then
            Return
        End If
        Dim i As Integer = listZF.SelectedIndex
        If i = -1 Then
            Return
        End If
        Dim LayerName As String = listZF.Items(i)
        listZF.Items.RemoveAt(i)

        If LayerCol.Contains(LayerName) Then
            LayerCol.Remove(LayerName)
        End If
        If RevitDwgClass.m_AllLayerName.Contains(LayerName) Then
            RevitDwgClass.m_AllLayerName.Remove(LayerName)
        End If
        If RevitDwgClass.AllLayerCol.Contains(LayerName) Then
            RevitDwgClass.AllLayerCol.Remove(LayerName)
        End If
    End Sub
    ''' <summary>
    ''' Counts how many of ZFCol, ZLCol and GJCol contain the name and returns True at two or more.
    ''' For example, a name in ZFCol and GJCol gives 2, which returns True.
    ''' </summary>
    Private Function isTiQuLayname(ByVal layNmame As String) As Boolean
        Dim i As Integer = 0

        If RevitDwgClass.ZFCol.Contains(layNmame) Then
            i += 1
        End If
        If RevitDwgClass.ZLCol.Contains(layNmame) Then
            i += 1
        End If
        If RevitDwgClass.GJCol.Contains(layNmame) Then
            i += 1
        End If
        If i >= 2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Deletes each point element in its own transaction; a failing delete is swallowed and the
    ''' loop continues. Keys are paired with list items by index.
    ''' </summary>
    Private Sub DeleteAllPoint(ByVal objDic As Dictionary(Of ElementId, PointDouble), ByVal listPoint As ListBox)
        If listPoint Is Nothing Then
            Return
        End If
        For j As Integer = 0 To listPoint.Items.Count - 1

            Dim LayerName As String = listPoint.Items(j)

            Dim pntId As ElementId = objDic.Keys.ToList(j)

            Dim lp As Transaction = New Transaction(doc, "delete")
            Try
                lp.Start()
                doc.Delete(pntId)
                lp.Commit()
            Catch ex As Exception

            End Try

        Next
        objDic.Clear()
        listPoint.Items.Clear()
    End Sub
    ''' <summary>
    ''' Names held by two or more collections are removed first, and then the whole collection is
    ''' cleared. The all-layer stores are cleared only when ZFCol, ZLCol and GJCol are all empty.
    ''' </summary>
    Private Sub DeleteAll(ByVal LayerCol As Collection, ByVal listZF As ListBox)
        If listZF Is Nothing Then
            Return
        End If
        For j As Integer = 0 To listZF.Items.Count - 1
            Dim LayerName As String = listZF.Items(j)
            If isTiQuLayname(LayerName) Then
                LayerCol.Remove(LayerName)
            End If
        Next
        ' This check runs after LayerCol.Clear, so it sees the counts with this collection
        ' already emptied.
        LayerCol.Clear()
        If RevitDwgClass.ZFCol.Count = 0 AndAlso RevitDwgClass.ZLCol.Count = 0 AndAlso RevitDwgClass.GJCol.Count = 0 Then
            RevitDwgClass.AllLayerCol.Clear()
            RevitDwgClass.m_AllLayerName.Clear()
        End If
        listZF.Items.Clear()
    End Sub

    ''' <summary>
    ''' Name Revit uses to identify this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function

#Region "改善图层列表性能"
    ''' <summary>
    ''' Stores two list box and collection pairs for the DelUIAll case, then raises the event.
    ''' </summary>
    Public Sub deleteAllListBox(ByVal ListBox As ListBox, ObjCol As Collection, ByVal ListBox2 As ListBox, ObjCol2 As Collection, btnType As EnumButtonType)
        m_Handler.DelBtn.ListBox = ListBox
        m_Handler.DelBtn.objCol = ObjCol
        m_Handler.DelBtn.ListBox2 = ListBox2
        m_Handler.DelBtn.objCol2 = ObjCol2

        EventRaise(btnType)

    End Sub
    Public Sub deleteListBox(ByVal ListBox As ListBox, ObjCol As Collection, btnType As EnumButtonType)
        AnalogButton.AnalogButton.SetOk()
        m_Handler.DelBtn.ListBox = ListBox
        m_Handler.DelBtn.objCol = ObjCol
        EventRaise(btnType)

    End Sub
    ''' <summary>
    ''' Stores the list box and point dictionary read by the DelPoint and DelAllPoint cases.
    ''' </summary>
    Public Sub DeleteListBoxByDic(ByVal ListBox As ListBox, ByVal objDic As Dictionary(Of ElementId, PointDouble), btnType As EnumButtonType)
        m_Handler.DelBtn.ListBox = ListBox
        m_Handler.DelBtn.objDic = objDic

        EventRaise(btnType)
    End Sub


#End Region
    ''' <summary>
    ''' The panel height is measured on the first call only and reused, so the form grows and
    ''' shrinks by the same amount. For example, with a panel of 120 and a form of 500, collapsing
    ''' gives 380 and expanding returns to 500.
    ''' </summary>
    Public Function SetingClick(ByVal form As System.Windows.Forms.Form, ByVal spt As SplitContainer) As Boolean
        If mSptHeight = 0 Then
            mSptHeight = spt.Panel2.Height
        End If
        Dim result As Boolean
        Dim spt_Height As Integer = spt.Panel2.Height
        If spt.Panel2Collapsed = True Then
            form.Height = form.Height + mSptHeight
            spt.Panel2Collapsed = False
        Else
            spt.Panel2Collapsed = True
            form.Height = form.Height - mSptHeight
        End If
        Return result
    End Function
    ''' <summary>
    ''' Matches subcategories by plain layer name on every CAD instance in CADGroupCol, and changes
    ''' visibility only in the active view. Changing category visibility needs an open transaction.
    ''' </summary>
    Public Shared Sub SetSelectedLayerVisible(ByVal layerName As String, ByVal Visible As Boolean)
        Dim lens As Integer = RevitDwgClass.CADGroupCol.Count
        Dim i As Integer
        For i = 1 To lens
            Dim modelLine As ImportInstance = RevitDwgClass.CADGroupCol(i)
            For Each b As Category In modelLine.Category.SubCategories
                If layerName = b.Name Then
                    b.Visible(doc.ActiveView) = Visible
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Keys have the form "instanceId-layerName". For example, instance 123456 with layer A-WALL is
    ''' looked up as "123456-A-WALL". An empty or Nothing collection returns at once.
    ''' </summary>
    Public Shared Sub SetSelectedLayerVisible(ByVal col As Collection, ByVal Visible As Boolean)
        If col Is Nothing OrElse col.Count <= 0 Then
            Return
        End If
        Dim lens As Integer = RevitDwgClass.CADGroupCol.Count
        Dim i As Integer
        For i = 1 To lens
            Dim modelLine As ImportInstance = RevitDwgClass.CADGroupCol(i)
            For Each b As Category In modelLine.Category.SubCategories
                Dim key As String = modelLine.Id.ToString & "-" & b.Name
                If col.Contains(key) Then
                    b.Visible(doc.ActiveView) = Visible
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Applies the same visibility to the layers of all three extraction collections.
    ''' </summary>
    Public Shared Sub SetSelectedLayerVisible(ByVal Visible As Boolean)
        SetSelectedLayerVisible(RevitDwgClass.ZFCol, Visible)
        SetSelectedLayerVisible(RevitDwgClass.ZLCol, Visible)
        SetSelectedLayerVisible(RevitDwgClass.GJCol, Visible)
    End Sub
End Class
