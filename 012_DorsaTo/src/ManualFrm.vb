' A Revit form that lets the user pick a point on an MEP curve and a direction point, then passes
' them, with the distance, angle, side and single or double mode read from the form, to PipeAvoid
' inside one transaction. OperationElement compares the Quick Access Toolbar undo list before and
' after the transaction. When a committed run adds an undo entry, it increments repealCount.
' btnRepeal undoes one toolbar entry per click while that counter is positive. Closing the form
' sets IsStop and calls AnalogButton.SetOk.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


Public Partial Class ManualFrm
	Private m_uiApplication As UIApplication
	Public Property uiApplication() As UIApplication
		Get
			Return m_uiApplication
		End Get
		Set(ByVal value As UIApplication)
			m_uiApplication = Value
		End Set
	End Property
	Dim app As Application
	Dim doc As Document
	Dim uiDoc As UIDocument
	Public Sub New()

		' 此调用是 Windows 窗体设计器所必需的。
		InitializeComponent()
	End Sub
	Public Sub New(ByVal uiApp As UIApplication)

		' 此调用是 Windows 窗体设计器所必需的。
		InitializeComponent()

		app = uiApp.Application
		uiDoc = uiApp.ActiveUIDocument
		doc = uiDoc.Document
	End Sub

	Public Sub OperationElement()
		Using ts As Transaction = New Transaction(doc, "风管打断")
			Dim oldUndoList = UIFrameworkServices.QuickAccessToolBarService.collectUndoRedoItems(True)
			Dim pa As New RaldaZa.AzRevitBase.Tools.PipeAvoid(doc)

			Dim selectMEPCurve As MEPCurve = Nothing
			Dim startXYZ As XYZ = Nothing
			Dim endXYZ As XYZ = Nothing
			PickPointOnMEPCurve(uiDoc, selectMEPCurve, startXYZ, endXYZ)
			' PickPointOnMEPCurve swallows every exception and leaves the curve Nothing, so a
			' cancelled or failed pick returns before any transaction starts.
			If selectMEPCurve Is Nothing Then Return
			Dim DList As IList(Of MEPCurve)

			Dim ExcursionDistance As Integer = 0
			If (RbCenter.Checked) Then
				ExcursionDistance = Integer.Parse(txtExcursionDistance.Text)
			Else
				Dim OffsetParameter As Parameter = selectMEPCurve.Parameter(BuiltInParameter.RBS_OFFSET_PARAM)
				Dim offset = OffsetParameter.AsDouble()
				' Offset is in Revit feet, and multiplying by 3048/10 gives millimetres. An offset
				' of 1 ft and text of 1000 gives 1000 - 304.8 = 695.2, which becomes 695 when
				' stored as Integer.
				ExcursionDistance = Integer.Parse(txtExcursionDistance.Text) - offset * 3048 / 10
			End If
			' Ninety degrees is the default when no angle button is checked. For example, 60/180*π
			' ≈ 1.047 radians.
			Dim arc As Double = Math.PI / 2
			If (radioBtn60.Checked) Then
				arc = 60 / 180 * Math.PI
			ElseIf (radioBtn45.Checked) Then
				arc = 45 / 180 * Math.PI
			ElseIf (radioBtn90.Checked) Then
				arc = 90 / 180 * Math.PI
			ElseIf (radioBtn30.Checked) Then
				arc = 30 / 180 * Math.PI
			End If
			Dim dirction As RaldaZa.AzRevitBase.Tools.AvoidDirectionEnum
			dirction = RaldaZa.AzRevitBase.Tools.AvoidDirectionEnum.Up
			If (radioBtnUp.Checked) Then
				dirction = RaldaZa.AzRevitBase.Tools.AvoidDirectionEnum.Up
			ElseIf (radioBtnDowm.Checked) Then
				dirction = RaldaZa.AzRevitBase.Tools.AvoidDirectionEnum.Down
			ElseIf (radioBtnLeft.Checked) Then
				dirction = RaldaZa.AzRevitBase.Tools.AvoidDirectionEnum.Left
			ElseIf (radioBtnRight.Checked) Then
				dirction = RaldaZa.AzRevitBase.Tools.AvoidDirectionEnum.Right
			End If

			ts.Start()
			If (radioBtnSingle.Checked) Then
				DList = pa.SingleAvoidPipe(selectMEPCurve, startXYZ, endXYZ, ExcursionDistance, arc, dirction)
			Else
				DList = pa.DoubleAvoidPipe(selectMEPCurve, startXYZ, endXYZ, ExcursionDistance, arc, dirction)
			End If
			' If the call returns no curves, the transaction is still committed and then removed
			' with one toolbar undo.
			Dim status = ts.Commit()
			If DList.Count = 0 Then
				UIFrameworkServices.QuickAccessToolBarService.performMultipleUndoRedoOperations(True, 1)
			End If
			Dim newUndoList = UIFrameworkServices.QuickAccessToolBarService.collectUndoRedoItems(True)
			' Both checks are needed so that only a committed run that left an undo entry is
			' counted for the undo button.
			If (newUndoList.Count > oldUndoList.Count) AndAlso (status = TransactionStatus.Committed) Then
				repealCount += 1
				Me.btnRepeal.Text = String.Format("撤销({0})", repealCount)
			End If
		End Using
	End Sub
	''' <summary>
	''' All three ByRef outputs are cleared first, so any exception leaves them Nothing.
	''' </summary>
	Private Sub PickPointOnMEPCurve(ByVal uiDocument As UIDocument, ByRef mCurve As MEPCurve, ByRef startXYZ As XYZ, ByRef endXYZ As XYZ)
		mCurve = Nothing
		startXYZ = Nothing
		endXYZ = Nothing
		Try
			Dim uiDoc As UIDocument = uiDocument
			Dim sel As Autodesk.Revit.UI.Selection.Selection = uiDoc.Selection
			Dim ch As Reference = sel.PickObject(ObjectType.Element, "请选择避让点")
			Dim e As Element = uiDoc.Document.GetElement(ch.ElementId)
			Dim startPoint As XYZ = ch.GlobalPoint

			' The second pick supplies only a point, which is projected onto the same curve to
			' give the end position.
			Dim ch1 As Reference = sel.PickObject(ObjectType.PointOnElement, "选择要避让方向")
			Dim endPoint As XYZ = ch1.GlobalPoint

			' If the picked element is not an MEPCurve, the next line throws and the catch leaves
			' the outputs Nothing.
			mCurve = TryCast(e, MEPCurve)
			Dim locationCurve As LocationCurve = TryCast(mCurve.Location, LocationCurve)
			' Project returns the closest point on the location curve, so the face point from the
			' first pick is moved onto the curve axis.
			Dim intersect = locationCurve.Curve.Project(startPoint)
			startXYZ = intersect.XYZPoint
			Dim intersect_End = locationCurve.Curve.Project(endPoint)
			endXYZ = intersect_End.XYZPoint
		Catch ex As Exception

		End Try
	End Sub
	Dim repealCount As Integer = 0
	Private Sub btnRepeal_Click(sender As Object, e As EventArgs) Handles btnRepeal.Click
		' The counter stops the button from undoing more entries than this form recorded.
		If repealCount > 0 Then
			UIFrameworkServices.QuickAccessToolBarService.performMultipleUndoRedoOperations(True, 1)
			repealCount -= 1
			Me.btnRepeal.Text = String.Format("撤销({0})", repealCount)
		End If
	End Sub

	Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
		Me.Close()
	End Sub
	Public IsStop As Boolean = True
	Private Sub ManualFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
		IsStop = True
		AnalogButton.AnalogButton.SetOk()
	End Sub

	Private Sub txtLevelDistance_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
		' Only digits and backspace (ChrW(8)) are let through.
		If Not Char.IsNumber(e.KeyChar) AndAlso (e.KeyChar <> ChrW(8)) Then
			e.Handled = True
		End If
	End Sub
	Private Sub txtExcursionDistance_Leave(sender As Object, e As EventArgs) Handles txtExcursionDistance.Leave
		Dim txt As System.Windows.Forms.TextBox = TryCast(sender, System.Windows.Forms.TextBox)
		' Blank or whitespace-only text is reset to 1000, so the Integer.Parse calls in
		' OperationElement do not receive an empty value.
		If String.IsNullOrEmpty(txt.Text.Trim()) Then
			txtExcursionDistance.Text = "1000"
		End If
	End Sub

	Private Sub radioBtnSingle_CheckedChanged(sender As Object, e As EventArgs) Handles radioBtnSingle.CheckedChanged, radioBtnDouble.CheckedChanged, RbOut.CheckedChanged, RbCenter.CheckedChanged
		If (radioBtnSingle.Checked = True) AndAlso (RbCenter.Checked = True) Then
			pictureBox1.Image = My.Resources.brdc2
		ElseIf (radioBtnDouble.Checked = True) AndAlso (RbCenter.Checked = True) Then
			pictureBox1.Image = My.Resources.brsc2

		ElseIf (radioBtnSingle.Checked = True) AndAlso (RbOut.Checked = True) Then
			pictureBox1.Image = My.Resources.单侧
		Else
			pictureBox1.Image = My.Resources.双侧
		End If
	End Sub
End Class
