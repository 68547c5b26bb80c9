' Opens the category conversion form for the active document, but only if the model has at least
' one floor. The floor count comes from FuncIxreVik.PubModule.doc, while the form is initialised
' with the active UI document's document. The form is placed on the current screen and shown
' modelessly.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class RebarTypeConvertCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim aok_A As Result = Nothing
        If Not LockClass.WELSAVIOLockClass.GJCheckDog() Then
            aok_A = Result.Failed
        Else
            LogTextClass.WriteLogText("钢筋类型转换")
            Dim pub_doc As Document = commandData.Application.ActiveUIDocument.Document
            Dim revit_allfloor_number As Collection = RevitLib.RevitDBOClass.Get_Revit_AllFloorNumber(FuncIxreVik.PubModule.doc)
            ' With zero floors, the user gets a floor prompt, and the command still reports
            ' Succeeded.
            If revit_allfloor_number.Count = 0 Then
                NewUserControlProject.PromptWindow.FloorTips(FuncIxreVik.PubModule.doc, "楼层数为0，请先定义楼层信息")
                aok_A = Result.Succeeded
            Else
                ' This form is owned by the Revit process's main window handle, not by pub_handle.
                Dim mainWindowHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
                Dim conversionForm As CategoryConversion = New CategoryConversion()
                ' Init must run before Show so the form is bound to the document.
                conversionForm.Init(pub_doc)
                Dim frm As System.Windows.Forms.Form = conversionForm
                ControlHelper.FormTool.SetFormCurrentScreen(frm)
                conversionForm = CType(frm, CategoryConversion)
                conversionForm.Show(System.Windows.Forms.Control.FromHandle(mainWindowHandle))
                aok_A = Result.Succeeded
            End If
        End If
        Return aok_A
    End Function
End Class
