Imports System.Runtime.InteropServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.Generic
Imports ReportCommonLib
Imports UserControlProject

Imports PeltaTia
Imports NetExtension
Imports System.Data.SQLite
Imports DevExpress.XtraEditors
Imports RaldaZa.Az3D.Base

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class CommandArea
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, New Init) = False Then
            Return Result.Succeeded
        End If
        If LockClass.WELSAVIOLockClass.AZCheckDog = False Then
            Return Result.Failed
        End If


        PubModule.m_doc = commandData.Application.ActiveUIDocument.Document '族文档
        PubModule.m_uidoc = commandData.Application.ActiveUIDocument
        Dim m_selElem As Element = Nothing         '选择要素
        '判断选择的元素为模型元素
        Dim elems As List(Of Element) = RevitCommonClass.GetSelectElems(commandData.Application.ActiveUIDocument)

        Dim common As New ElteNex.CommonCalculate(PubModule.m_doc)

        ' Builds the area-based bill and quota rules for the current selection. These are then
        ' passed to LoadReport, so the report covers those elements.
        Dim arearules As Dictionary(Of String, BillQuotaRules) = common.CalcAreaCPT_4_6(elems, True, True)

        Dim reporting = New DllAddClass()
        reporting.LoadReport(AZCommInit.CommInit.ProjectDocment3DManager, AZCommInit.CommInit.AzXmlConfig3D, arearules)


        Return Result.Succeeded

    End Function

End Class
