' Lets the user pick one hanger and opens EditPipeForm for it, but only if the hanger's 支吊架布置数据
' parameter holds a value. Otherwise it shows a message and returns Failed. A cancelled pick
' yields an empty list, so the command ends with Succeeded and shows no form.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper


<Transaction(TransactionMode.Manual)>
Public Class EditPipeClass
	Implements IExternalCommand
	Dim doc As Document
	Dim uiDoc As UIDocument
	Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

		Me.doc = commandData.Application.ActiveUIDocument.Document
		Me.uiDoc = commandData.Application.ActiveUIDocument
		RevitData.Revit.InitData(commandData)
		ExterEventHandler.Register()

		Dim listRef = PickPointOnElement(uiDoc)
		If listRef IsNot Nothing Then
			If listRef.Count > 0 Then
				If JudgePipe(listRef) Then
					MsgBox("非晨曦功能生成的支吊架，无法进行编辑！")
					Return Result.Failed
				End If
				Dim form As EditPipeForm
				form = New EditPipeForm(listRef)
				form.ShowDialog()
				form.Dispose()
			End If
		End If

		Return Result.Succeeded
	End Function
	Private Function JudgePipe(list As List(Of Autodesk.Revit.DB.Reference)) As Boolean
		'判断所选支吊架是否含有自定义参数 “支吊架布置数据”
		Dim strValue = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(list(0)), "支吊架布置数据", doc)
		' An empty value is taken to mean the hanger lacks layout data, so editing is refused.
		If strValue = "" Then
			Return True
		Else
			Return False
		End If

	End Function


	Public Function PickPointOnElement(uiDoc As UIDocument) As List(Of Autodesk.Revit.DB.Reference)

		Dim filter = New HangerSelectionFilter
		Dim listRefer As New List(Of Autodesk.Revit.DB.Reference)
		' PickObject throws when the user presses Esc. The exception is swallowed, so the caller
		' simply receives an empty list.
		Try
			Dim hes As Autodesk.Revit.DB.Reference = uiDoc.Selection.PickObject(ObjectType.Element, filter, "请选择要查看的支吊架")
			listRefer.Add(hes)

		Catch ex As Exception

		End Try
		Return listRefer
	End Function
End Class
