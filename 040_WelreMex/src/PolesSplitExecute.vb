' Opens the pole-splitting form only after the LiangJian product check in LockClass passes; a
' failed check shows a notice and returns Failed. The form is recorded in the shared
' FuncIxreVik.PubModule.m_Handler.m_Form field before it is shown. While that field holds a form,
' any further run returns Failed without opening anything. Otherwise a same-named form that is
' still open is reactivated, or a new modeless one is shown.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class PolesSplitExecute : Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Only Item1 of the check's result decides here; False stops the command before any helper
        ' registration or data setup.
        If (LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.LiangJian).Item1 = False) Then
            Autodesk.Revit.UI.TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        ' A form already recorded in the shared handler blocks this run outright, so the
        ' reactivation branch below is reached only while m_Form is Nothing.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then Return Result.Failed
        RevitDevHelper.ExterEventHandler.Register()
        App.RvtData.InitData(commandData)
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument

        '找到选中的构件
        Dim remark As Boolean = False
        Dim selectIds = uiDoc.Selection.GetElementIds()
        If (selectIds IsNot Nothing AndAlso selectIds.Count > 0) Then
            remark = True
        End If

        Dim dialogy = New PolesSplitForm()
        Dim forms = Application.OpenForms
        Dim checkform = forms(dialogy.Name)
        If (checkform IsNot Nothing AndAlso TypeOf checkform Is PolesSplitForm) Then
            dialogy.Close()
            checkform.Activate()
        Else
            ' The form is stored before Show, so a run started while it is displayed is refused by
            ' the shared-handler check above.
            FuncIxreVik.PubModule.m_Handler.m_Form = dialogy

            dialogy.Show(New PeltaTia.WindowsHandler())
            dialogy.Activate()
        End If

        Return Result.Succeeded
    End Function

End Class
