''' <summary>
''' Runs inside Revit when the external event fires, using the file path and name that a picker form
''' left in LayoutCommInfo. In one transaction it loads the .rfa through MyFamilyLoadOptions. If
''' LoadFamily returns False, it instead looks up an existing family by the stored name. Either way,
''' LoadLayoutFamily returns an activated symbol before the commit. After committing, any symbol
''' found goes to PromptForFamilyInstancePlacement, whose exceptions are ignored; otherwise an error
''' dialog appears. Finally the requesting form is shown again and made topmost.
''' </summary>
Public Class ExecuteEventLoadFamily
    Implements Autodesk.Revit.UI.IExternalEventHandler

    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        Dim doc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document '获取文档
        Dim uiDoc As Autodesk.Revit.UI.UIDocument = app.ActiveUIDocument
        Dim FamilySymbol As Autodesk.Revit.DB.FamilySymbol = Nothing
        Using trans As New Autodesk.Revit.DB.Transaction(doc)
            ' 开始事务处理
            trans.Start("载入族，布置")
            Dim family As Autodesk.Revit.DB.Family = Nothing
            Dim fopts As New MyFamilyLoadOptions
            Dim result = doc.LoadFamily(LayoutCommInfo.filePath, fopts, family)
            Dim loadFamily As New LoadLayoutFamily
            If result = True Then
                FamilySymbol = loadFamily.GetFamilySymbol(doc, family)
            Else
                FamilySymbol = loadFamily.GetFamilySymbol(doc, LayoutCommInfo.fileName)
            End If
            ' 提交事务处理
            Dim trasta = trans.Commit
        End Using

        If FamilySymbol IsNot Nothing Then
            Try
                uiDoc.PromptForFamilyInstancePlacement(FamilySymbol)
            Catch ex As Exception

            End Try
        Else
            Autodesk.Revit.UI.TaskDialog.Show("提示错误", "加载族失败或找不到族")
        End If

        LayoutCommInfo.CurrentFrm.Show()
        LayoutCommInfo.CurrentFrm.TopMost = True
    End Sub

    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "Execute Event Load Family"
    End Function
End Class
