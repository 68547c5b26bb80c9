' Written for the build from its caller (ViewEventHandler.Execute: NeedChange(sheet, row, views, title blocks, viewport
' type) for each grid row whose sheet stands in the model) and the helpers beside it that only it uses (RemoveOldView)
' or shares with CreatenewSheet (ChangeDirection, the placing of the views): a sheet of the model made as its row says.
Imports Autodesk.Revit.DB

Partial Public Class ViewEventHandler
    ''' <summary>
    ''' Gives the sheet the row's name and number; its title block takes the type the row names ("family : type", or
    ''' the family alone where the two are alike) and the row's direction. The views on the sheet are then taken off
    ''' and the row's views placed as CreatenewSheet places them: schedules as schedule instances, other views in
    ''' viewports of the type eletypeId, 100 mm apart from left to right beside the title block's centre.
    ''' </summary>
    Private Sub NeedChange(viewSheet As ViewSheet, sheetP As CreateSheet.SheetProperty, floorViewTypes As IList(Of Element), famTitle As List(Of Element), eletypeId As ElementId)
        viewSheet.Name = sheetP.sheetName
        viewSheet.SheetNumber = sheetP.sheetNumber
        Dim titPtt As XYZ = New XYZ(0, 0, 0)
        Dim titleBlock As FamilyInstance = famTitle.OfType(Of FamilyInstance)().FirstOrDefault(Function(f) f.OwnerViewId = viewSheet.Id)
        If titleBlock IsNot Nothing Then
            For Each sym As FamilySymbol In famTitle.OfType(Of FamilySymbol)()
                Dim titleN As String = If(sym.Name = sym.FamilyName, sym.Name, sym.FamilyName & " : " & sym.Name)
                If titleN = sheetP.title AndAlso titleBlock.GetTypeId() <> sym.Id Then
                    titleBlock.ChangeTypeId(sym.Id)
                    Exit For
                End If
            Next
            Dim bbtitle As BoundingBoxXYZ = titleBlock.get_BoundingBox(viewSheet)
            If bbtitle IsNot Nothing Then
                titPtt = (bbtitle.Max + bbtitle.Min) / 2
            End If
            ChangeDirection(titPtt, titleBlock, sheetP, viewSheet)
        End If
        RemoveOldView(viewSheet, sheetP, doc)
        If sheetP.ViewId Is Nothing Then Return
        For i As Integer = 0 To sheetP.ViewId.Count - 1
            Dim at As New XYZ(titPtt.X - 0.37729658792650916 + 100 * i / 304.8, titPtt.Y, titPtt.Z)
            If TypeOf doc.GetElement(sheetP.ViewId(i)) Is ViewSchedule Then
                ScheduleSheetInstance.Create(doc, viewSheet.Id, sheetP.ViewId(i), at)
            ElseIf Viewport.CanAddViewToSheet(doc, viewSheet.Id, sheetP.ViewId(i)) Then
                Dim vport As Element = Viewport.Create(doc, viewSheet.Id, sheetP.ViewId(i), at)
                If eletypeId IsNot Nothing Then
                    vport.ChangeTypeId(eletypeId)
                End If
            End If
        Next
    End Sub
End Class
