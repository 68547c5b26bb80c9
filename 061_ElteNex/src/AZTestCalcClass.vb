' Revit external command that runs the single-element calculation on the current selection, using
' the shared m_doc and m_app fields rather than the values held by AZCommInit.CommInit.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports PeltaTia
Imports AZPropertyOperation

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class AZTestCalcClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' m_doc is assigned before initialization and is later given to both the CommonCalculate
        ' constructor and CalcSingleCPT.
        m_doc = commandData.Application.ActiveUIDocument.Document

        If Not AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, "", m_SysPath, g_db, g_SysDb) Then
            Return Result.Succeeded
        End If

        Dim myWall As Element = Nothing
        Dim ElemLst As List(Of Element)
        ElemLst = RevitCommonClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        ' With nothing selected the user gets a localized message and the command still returns
        ' Succeeded.
        If ElemLst.Count = 0 Then
            MsgBox(g_LangRes.GetLangValue("Language_Msg_MsgBox0017"), MsgBoxStyle.OkOnly, g_LangRes.GetLangValue("Language_Msg_MsgBox0018"))
            Return Result.Succeeded
        End If
        Dim CommCalculate As New CommonCalculate(m_doc)
        CommCalculate.CalcSingleCPT(m_doc, m_app,
                                    ElemLst)
        Return Result.Succeeded
    End Function

End Class
