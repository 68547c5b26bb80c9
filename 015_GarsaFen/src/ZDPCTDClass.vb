' Revit command that opens, or reuses, a modeless PoleAlignBaseBottomForm, then loops asking it to
' pick elements and apply its alignment to them. It runs only when the StructuralColumns check
' passes and no handler form is already set. ExterEventHandler and RevitData are prepared from
' commandData before the form is used.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports System.Windows.Forms
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik
Imports RevitDevHelper

'''<summary>
''' 柱底标高
''' </summary>
''' <remarks></remarks>
<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.NoCommandData)>
Public Class ZDPCTDClass
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.StructuralColumns).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If

        ' A second run is refused while the shared handler still holds a form.
        If PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        m_revit = commandData
        m_app = commandData.Application.Application
        '获取文档数据
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ExterEventHandler.Register()
        RevitData.Revit.InitData(commandData)
        Dim Form As New PoleAlignBaseBottomForm
        Dim Forms As FormCollection = System.Windows.Forms.Application.OpenForms '所有当前应用程序所拥有的窗体
        ' The new instance is built first only to read its Name for this lookup.
        Dim FormA As System.Windows.Forms.Form = Forms.Item(Form.Name) '查找指定名字的窗体
        Dim iHwnd As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        If FormA IsNot Nothing AndAlso TypeOf FormA Is PoleAlignBaseBottomForm Then
            ' The fresh instance is dropped and the open one reused, so the window is not
            ' duplicated.
            Form.Close()

            FormA.Activate() '设置焦点
            Form = DirectCast(FormA, PoleAlignBaseBottomForm)
        Else
            Form.StartPosition = FormStartPosition.Manual
            Form.Location = New Drawing.Point(310, 175)
            ' Owned by Revit's main window; Show returns at once, letting the pick loop run.
            Form.Show(Control.FromHandle(iHwnd)) '非模态窗体
        End If
        Do
            Dim LtRefsPick As List(Of Reference) = Form.PickElements()

            If LtRefsPick IsNot Nothing AndAlso LtRefsPick.Count > 0 Then
                ' A False result ends the loop but leaves the form open.
                If Not Form.ExecuteAlign(LtRefsPick) Then
                    Exit Do
                End If
            Else
                ' An empty or cancelled pick closes the form.
                Form.Close()
                Exit Do
            End If
        Loop
        ' Succeeded is returned on every exit from the loop.
        Return Result.Succeeded
    End Function

End Class
