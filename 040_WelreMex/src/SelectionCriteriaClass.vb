' Loads the hanger type selection criteria and shows them in SelectionCriteriaForm. GetXMLData
' first deserializes HangersTypeSelectModify.xml under App.RootPath straight into a list of
' SelectionCriteriaGrdClass. If that throws for any reason, GetDefaultXmlData parses
' HangersTypeSelect.xml by hand instead. Both paths also fill a steel list by splitting a dataList
' string on semicolons. FormatPipeData turns each entry's pipe groups into the display string
' stored in PipeDiameterModel.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports RevitDevHelper

<Transaction(TransactionMode.Manual)>
	Public Class SelectionCriteriaClass
		Implements IExternalCommand
		Dim doc As Document
		Dim uiDoc As UIDocument
		Private _imgDirectory As String = App.RootPath & "\PropertyConfig\HangersTypeSelectModify.xml"
		Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
			Me.doc = commandData.Application.ActiveUIDocument.Document
			Me.uiDoc = commandData.Application.ActiveUIDocument
			RevitData.Revit.InitData(commandData)
			ExterEventHandler.Register()
			Dim list As New List(Of SelectionCriteriaGrdClass)
			Dim steeldatalist As New List(Of String)

			GetXMLData(list, _imgDirectory, steeldatalist)

			Dim form = New SelectionCriteriaForm(doc, list, steeldatalist)
			' Nothing is saved here whatever the dialog returns; only a non-OK result leads to an
			' explicit Close.
			If (form.ShowDialog = System.Windows.Forms.DialogResult.OK) Then


			Else
				form.Close()
			End If
			Return Result.Succeeded
		End Function

		Public Shared Sub GetXMLData(ByRef xmlList As List(Of SelectionCriteriaGrdClass), imgDirectory As String, ByRef steeldatalist As List(Of String))
			Dim xmlLib As New ProjectXmlAndImge.docConfigLib
			Dim docPath As String = imgDirectory
			Dim xmldoc As XmlDocument = xmlLib.loadNewXml(docPath)
			Try

				Using sr As New StringReader(xmldoc.InnerXml)
					Dim xmlSerializer As New XmlSerializer(xmlList.GetType)
					Dim loadedList = DirectCast(xmlSerializer.Deserialize(sr), List(Of SelectionCriteriaGrdClass))
					' The steel list comes from the first entry only. This line runs before
					' xmlList is replaced, so if the loaded list is empty it throws, and the
					' fallback then appends to the caller's list unchanged.
					steeldatalist = TransDataList(loadedList(0)._datalist)
					xmlList = loadedList
				End Using


			Catch ex As Exception
				' The fallback reads the default file; this assignment only changes the local
				' ByVal parameter.
				imgDirectory = App.RootPath & "\PropertyConfig\HangersTypeSelect.xml"
				GetDefaultXmlData(xmlList, imgDirectory, steeldatalist)
			End Try


		End Sub

		Public Shared Sub GetDefaultXmlData(ByRef xmlList As List(Of SelectionCriteriaGrdClass), path As String, Optional ByRef steeldatalist As List(Of String) = Nothing)
			Dim xmlLib As New ProjectXmlAndImge.docConfigLib
			Dim docPath As String = path
			Dim xmldoc As XmlDocument = xmlLib.loadNewXml(docPath)
			Dim rootNode = xmldoc.SelectSingleNode("root")
			Dim sort As Integer = 1
			' Each child of root is one entry. The first element of its last child holds the type,
			' size and option attributes, and its first child lists the pipe groups.
			' SequenceNumber numbers entries from 1 in file order.
			For Each item As XmlElement In rootNode.ChildNodes
				Dim listData = New SelectionCriteriaGrdClass
				Dim TypeItem = CType(item.LastChild, XmlElement)
				Dim bItem = CType(TypeItem.ChildNodes.Item(0), XmlElement)
				listData.SupportType = bItem.GetAttribute("type")
				listData.SupportSpecification = bItem.GetAttribute("sizeName")
				listData.SupportPipeEdgeDistance = bItem.GetAttribute("b")
				listData.SequenceNumber = sort
				If bItem.HasAttribute("pipeclamp") Then
					listData._pipeClampTypes = bItem.GetAttribute("pipeclamp")
				End If
				If bItem.HasAttribute("defaultValue") Then
					listData._padTypes = bItem.GetAttribute("defaultValue")
				End If
				listData._datalist = bItem.GetAttribute("dataList")
				' steeldatalist is replaced for every entry, so after the loop it holds the last
				' entry's dataList, whereas the deserializing path uses the first entry's. Callers
				' passing Nothing skip this step.
				If steeldatalist IsNot Nothing Then
					steeldatalist = TransDataList(bItem.GetAttribute("dataList"))
				End If
				Dim childrenList As XmlNodeList = (CType(item.FirstChild, XmlElement)).ChildNodes
				Dim pipeList As New List(Of PipeGroup)
				For Each itemPipeKind As XmlElement In childrenList
					Dim minDiameter As String = itemPipeKind.GetAttribute("mindiameter")
					Dim maxDiameter As String = itemPipeKind.GetAttribute("maxdiameter")
					Dim minCount As String = itemPipeKind.GetAttribute("mincount")
					Dim maxCount As String = itemPipeKind.GetAttribute("maxcount")
					Dim pipeGroupItem As New PipeGroup(minDiameter, maxDiameter, CInt(minCount), CInt(maxCount))
					pipeList.Add(pipeGroupItem)
				Next
				Dim str As String = SelectionCriteriaClass.FormatPipeData(pipeList)
				listData.PipeDiameterModel = str
				xmlList.Add(listData)
				sort += 1
			Next


		End Sub

		''' <summary>
		''' String.Split keeps empty pieces; for example, "A;B;" gives three items: A, B and an
		''' empty string.
		''' </summary>
		Private Shared Function TransDataList(v As String) As List(Of String)
			Dim sArray = v.Split(";"c)
			Dim list As New List(Of String)
			For Each i2 As String In sArray
				list.Add(i2)
			Next
			Return list
		End Function

		Public Shared Function FormatPipeData(groups As List(Of PipeGroup)) As String
			'1. 处理每个分组的显示格式
			Dim groupStrings As New List(Of String)
			For Each group In groups
				' A group missing either quantity is left out of the string entirely. For example,
				' groups 15 to 50 with quantities 2 and 2 and 65 to 100 with quantities 1 and 3
				' give "15~50(2) + 65~100(1~3)".
				If (group.MinQuantity.HasValue And group.MaxQuantity.HasValue) Then
					If group.MinQuantity.Value = group.MaxQuantity.Value Then
						'单个数量显示（如 10~300(1)）
						groupStrings.Add($"{group.MinDiameter}~{group.MaxDiameter}({group.MinQuantity})")
					Else
						'数量范围显示（如 300~800(1~2)）
						groupStrings.Add($"{group.MinDiameter}~{group.MaxDiameter}({group.MinQuantity}~{group.MaxQuantity})")
					End If
				End If
			Next

			Return String.Join(" + ", groupStrings)
		End Function

	End Class
