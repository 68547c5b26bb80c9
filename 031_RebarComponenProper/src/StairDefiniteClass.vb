' Revit external command that keeps at most one NewStairsForm in a shared field. A repeat run
' restores and focuses the existing window and returns Failed. Otherwise it checks for levels,
' creates the form, passes it the command data, document and application, and shows it modelessly
' before calling LoadAll.
Imports System.Collections.Generic
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports Func
Imports LockClass
Imports NewUserControlProject
Imports RevitLib
Imports System.Windows.Forms


<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class StairDefiniteClass
    Implements IExternalCommand
    ''' <summary>
    ''' A value other than Nothing means a form was created by an earlier run; this acts as the
    ''' single-instance guard.
    ''' </summary>
    Public Shared stairsForm As NewStairsForm = Nothing

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' The lock check comes before InitRebarFuncCommandData, so a failure leaves the shared
        ' command data untouched.
        If (WELSAVIOLockClass.GJCheckDog() = False) Then
            Return Result.Failed
        End If
        RebarFunc.PubModule.InitRebarFuncCommandData(commandData)
        If stairsForm IsNot Nothing Then
            If stairsForm.WindowState = FormWindowState.Minimized Then
                stairsForm.WindowState = FormWindowState.Normal
            End If
            stairsForm.Focus()
            MsgBox("无梯段类窗体已打开！", MsgBoxStyle.Information, "提示")
            Return Result.Failed
        End If
        Dim m_doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application

        ' Levels are read from RebarFunc.PubModule.m_doc, which depends on
        ' InitRebarFuncCommandData having run above.
        Dim levelList As List(Of Element) = CType(New FilteredElementCollector(RebarFunc.PubModule.m_doc).OfClass(GetType(Level)).OfCategory(BuiltInCategory.OST_Levels).ToElements(), List(Of Element))

        If RevitFloorClass.IsExistFloor(RebarFunc.PubModule.m_doc, levelList) = False Then
            Dim isOK As Boolean = PromptWindow.FloorTips(RebarFunc.PubModule.m_doc, "未发现有效楼层，请创建楼层标高")
            ' Only a False reply from the prompt stops the command; True continues on to open the
            ' form.
            If isOK = False Then
                Return Result.Failed
            End If
        End If

        stairsForm = New NewStairsForm()
        stairsForm.commandData = commandData
        stairsForm.doc = m_doc
        stairsForm.app = app
        ControlHelper.FormTool.SetFormCurrentScreen(stairsForm)
        stairsForm.Show(System.Windows.Forms.Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
        ' If the form was disposed during Show, the field is cleared so a later run can create a
        ' fresh form instead of focusing a dead one.
        If stairsForm.IsDisposed = False Then
            stairsForm.LoadAll()
            stairsForm.Focus()
        Else
            stairsForm = Nothing
        End If

        Return Result.Succeeded
    End Function

End Class
