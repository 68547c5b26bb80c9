' Lets the user place supports on pipes, ducts or cable trays in a loop. Each round picks curves,
' keeps those that have a 直径 parameter, and opens NewLayoutElemSupportForm built from a
' MEPCurveSupportBLL over them. The loop repeats while the dialog returns OK. It ends on Esc or
' any other dialog result, or returns Failed when the form reports an empty _supportList.
' PickPointOnElement keeps prompting until the pick passes CheckMEPCurve.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)>
Public Class NewLayoutElemSupportClass
	Implements IExternalCommand
	Dim doc As Document
	Dim uiDoc As UIDocument

	Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute


		Me.doc = commandData.Application.ActiveUIDocument.Document
		Me.uiDoc = commandData.Application.ActiveUIDocument
		RevitDevHelper.RevitData.Revit.InitData(commandData)
		RevitDevHelper.ExterEventHandler.Register()

		While True
			Dim listRef = PickPointOnElement()
			If listRef IsNot Nothing Then
				If listRef.Count > 0 Then
					' Drops curves without a "直径" parameter. If none remain, the user
					' picks again.
					listRef = RemoveOther(listRef)
					If (listRef.Count = 0) Then
						MsgBox("请选择合适的管道")
						Continue While
					End If
					' Using disposes the form at the end of each round, including when Exit While
					' or Return leaves the block early.
					Using form2 As New NewLayoutElemSupportForm(New MEPCurveSupportBLL(doc, listRef, Nothing))
					If form2._supportList.Count = 0 Then
						MsgBox("请选择合适的管道")
						Return Result.Failed
					End If
					If form2.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
						Exit While
					End If
					End Using
				Else

					Exit While
				End If
			Else
				Exit While
			End If
		End While

		Return Result.Succeeded
	End Function
	Private Function RemoveOther(list As List(Of Autodesk.Revit.DB.Reference)) As List(Of Autodesk.Revit.DB.Reference)
		'删除直径为null的元素
		Dim returnList As New List(Of Autodesk.Revit.DB.Reference)
		For Each item In list
			Dim MepCurve As Autodesk.Revit.DB.Element = Me.doc.GetElement(item.ElementId)
			Dim p1 As Autodesk.Revit.DB.Parameter = MepCurve.LookupParameter("直径")
			If p1 Is Nothing Then

			Else
				returnList.Add(item)
			End If
		Next
		Return returnList
	End Function

	''' <summary>
	''' Returns Nothing only on Esc. An empty pick, or one failing CheckMEPCurve, shows a message
	''' and asks again by calling itself; the nested call's result, Nothing included, becomes this
	''' call's result.
	''' </summary>
	Public Function PickPointOnElement() As List(Of Reference)

		Dim filterPipe = New SelectFilter(New List(Of Type) From {GetType(Autodesk.Revit.DB.Plumbing.Pipe), GetType(Autodesk.Revit.DB.Mechanical.Duct), GetType(Autodesk.Revit.DB.Electrical.CableTray)})

		Dim Listrefe2 As IList(Of Autodesk.Revit.DB.Reference) = Nothing
		Try
			Listrefe2 = uiDoc.Selection.PickObjects(ObjectType.Element, filterPipe)
			If Listrefe2 IsNot Nothing AndAlso Listrefe2.Count > 0 Then
				Dim mepBll = New MEPCurveSupportBLL(Me.doc, Listrefe2, Nothing)
				If Not mepBll.CheckMEPCurve Then
					System.Windows.Forms.MessageBox.Show("选择管线必须平行")
					' Clears the current selection so the rejected curves are no longer selected
					' when the user picks again.
					uiDoc.Selection.SetElementIds(New List(Of ElementId))
					Listrefe2 = PickPointOnElement()
				Else
					Return Listrefe2
				End If

			Else
				System.Windows.Forms.MessageBox.Show("未选择管线")
				Listrefe2 = PickPointOnElement()
			End If

		Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
			Return Nothing
		End Try
		Return Listrefe2
	End Function
End Class
