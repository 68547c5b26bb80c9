' Opens the railing conversion form. It adds a version gate to the usual checks: Revit 2016 is
' turned away with a message and Failed. Before showing the form, it passes five collections to
' it, including GJCol and CADGroupCol, and gives it a data-save object built in a transaction.
' Only m_Form is set on m_Handler.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports FuncIxreVik
Imports AxisChangeLib
Imports Autodesk.Revit.DB.Architecture
Imports LibGraphGJ
Imports System.Windows
Imports System.Windows.Media.Media3D
Imports Autodesk.Revit.Exceptions
Imports System.Windows.Markup
Imports ComFunLib
Imports RevitLibIxreVik
Imports System.Windows.Forms
<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.NoCommandData)>
Public Class RailingChangeCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Init.RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        LogTextClass.WriteLogText("栏杆转化")
        RevitDwgClass.InitData(commandData)

        ' VersionNumber is compared as a string, so only an exact "2016" is rejected. For example,
        ' "2017" passes and the command continues.
        If m_app.VersionNumber = "2016" Then
            ' The drawing data has already been loaded by this point, so a rejected run has still
            ' called InitData.
            MsgBox("栏杆转化功能不兼容Revit2016， 请到" + vbCrLf + "Revit2017~2022版本使用此功能", MsgBoxStyle.Information, "提示")
            Return Autodesk.Revit.UI.Result.Failed
        End If

        Cache.SetCacheData("栏杆")

        Dim LGForm As New CADIntoLibIxreVik.RailingChangeForm

        ' This form takes two more collections than the other conversion forms: GJCol and
        ' CADGroupCol.
        LGForm.Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol, RevitDwgClass.CADGroupCol)
        CreatDataSaveClass(LGForm)

        Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim MainWindowHandle As IntPtr = process.MainWindowHandle
        LGForm.Show(Control.FromHandle(MainWindowHandle))

        ' m_FormType is not set here, so it keeps the kind stored by an earlier command.
        m_Handler.m_Form = LGForm

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    ''' <summary>
    ''' 生成数据集
    ''' </summary>
    Sub CreatDataSaveClass(Form As RailingChangeForm)
        ' The DataSaveInDataStorage constructor runs inside this transaction. If it throws,
        ' DataSaveClass is not assigned, the changes are rolled back and the stack trace and
        ' message are shown.
        Dim t As New Transaction(m_doc, "生成数据集")
        Try
            t.Start()
            Form.DataSaveClass = New DataSaveInDataStorage(m_doc)
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try

    End Sub
End Class
