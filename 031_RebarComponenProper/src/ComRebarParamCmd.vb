' Runs a Revit command that first calls LockClass.WELSAVIOLockClass.GJCheckDog and stops with
' Failed when it returns False. Otherwise it logs the command name and opens BarSettingOptionForm
' as a modal dialog, positioned by FormTool.SetFormCurrentScreen. Nothing from the Revit document
' is passed to the form.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Extractor
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.HSSF.Record
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports RevitLib
Imports Func
Imports RebarComponenProper.RebarComponenProperPublicClass
Imports Graphics2DLib.Graphics2D
Imports RebarFunc
Imports CadLib
Imports DevExpress.XtraEditors
Imports DataStructureLib
Imports RebarUseControl
Imports LockClass
Imports BaseControlLib.ControlHelper

<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)> _
Public Class ComRebarParamCmd
    Implements IExternalCommand
    Public Function Execute(commandData As Autodesk.Revit.UI.ExternalCommandData, _
                            ByRef message As String, _
                            elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        ' When the check fails, the command returns before writing the log entry or showing any
        ' form.
        If Not LockClass.WELSAVIOLockClass.GJCheckDog() Then
            Return Autodesk.Revit.UI.Result.Failed
        End If
        LogTextClass.WriteLogText("锚固长度命令")
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        ' Succeeded is returned whatever the user does in the dialog, because the dialog result is
        ' never inspected.
        Me.ShowComRebarParam()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
    Public Sub ShowComRebarParam()
        Dim fm As New BarSettingOptionForm

        FormTool.SetFormCurrentScreen(fm)
        ' ShowDialog blocks until the form closes, so Execute only returns after the user
        ' dismisses it.
        fm.ShowDialog()

    End Sub

End Class
