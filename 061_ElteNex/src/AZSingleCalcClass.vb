' Revit external command that runs the single-element calculation on the elements the user has
' currently selected. It initializes the shared add-in state first, stops with a localized message
' when nothing is selected, and otherwise hands the selection to CommonCalculate.CalcSingleCPT.
Imports System.Collections.Generic
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports PeltaTia
Imports AZPropertyOperation

''' <summary>
''' Manual transaction mode means Revit opens no transaction for this command, so any model edit
''' must start its own.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class AZSingleCalcClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim m_d As Autodesk.Revit.DB.Document
        m_d = commandData.Application.ActiveUIDocument.Document


        ' Initialization must come first because the document and application passed to
        ' CalcSingleCPT are read from AZCommInit.CommInit after it runs.
        If Not AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, New Init) Then
            Return Result.Succeeded
        End If

        Dim myWall As Element = Nothing
        Dim ElemLst As List(Of Element)
        ElemLst = RevitCommonClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        ' An empty selection shows a message box and ends with Succeeded rather than an error
        ' result.
        If ElemLst.Count = 0 Then
            MsgBox(g_LangRes.GetLangValue("Language_Msg_MsgBox0017"), MsgBoxStyle.OkOnly, g_LangRes.GetLangValue("Language_Msg_MsgBox0018"))
            Return Result.Succeeded
        End If
        Dim CommCalculate As New CommonCalculate(m_d)
        CommCalculate.CalcSingleCPT(AZCommInit.CommInit.CurrDocument, AZCommInit.CommInit.CurrApplication,
                                    ElemLst)
        Return Result.Succeeded
    End Function

End Class
