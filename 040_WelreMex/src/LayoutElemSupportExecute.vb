' Runs the support-layout command: it keeps one modeless pick window open near Revit's main window
' and loops, letting the user pick pipes, ducts or cable trays and opening a modal
' LayoutElemSupportForm over MEPCurveSupportBLL for each accepted pick. PickPointOnElement
' enforces the selection rules and returns Nothing on cancel, which ends the loop.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLibIxreVik
Imports RevitDevHelper
Imports AnalogButton
<Transaction(TransactionMode.Manual)>
Public Class LayoutElemSupportExecute
    Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' A False first item stops the command with Failed before the document is read.
        If LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.Support).Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument
        RevitDevHelper.RevitData.Revit.InitData(commandData)
        ExterEventHandler.Register()
        Dim frm = New PickMEPCurveForm
        '打开的窗口
        Dim FormCollection = System.Windows.Forms.Application.OpenForms
        ' The new frm is not shown yet, so a match is a window left open by an earlier run; it is
        ' reused and the new one is closed.
        Dim fm = FormCollection(frm.Name)
        Dim [ThisProcess] = System.Diagnostics.Process.GetCurrentProcess()
        Dim rec As New AnalogButton.RECT()
        Dim m_Handle As IntPtr = [ThisProcess].MainWindowHandle
        Dim gotRect As Boolean = AnalogButton.AnalogButton.GetWindowRect(m_Handle, rec)
        If fm IsNot Nothing AndAlso TypeOf fm Is PickMEPCurveForm Then
            frm.Close()
            fm.Activate()
            frm = fm
        Else
            frm.StartPosition = FormStartPosition.Manual
            ' Offsets the window 310 pixels right and 175 pixels down from the top-left of Revit's
            ' main window.
            frm.Location = New System.Drawing.Point(rec.Left + 310, rec.Top + 175)
            frm.Show(New PeltaTia.WindowsHandler())
        End If
        ' Ends on a cancelled or empty pick, or when the dialog closes with anything but OK.
        While True
            Dim list As List(Of Reference) = PickPointOnElement()
            If list Is Nothing OrElse list.Count <= 0 Then
                Exit While
            End If
            frm.Hide()
            Using form As New LayoutElemSupportForm(New MEPCurveSupportBLL(doc, list, Nothing))
                If form.ShowDialog(frm) = DialogResult.OK Then
                    frm.Visible = True
                Else
                    Exit While
                End If
            End Using
        End While
        frm.Close()
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' A rejected or empty pick warns and calls itself again; the nested result comes back through
    ''' the final Return.
    ''' </summary>
    Public Function PickPointOnElement() As List(Of Reference)
        Dim PickF = New SelectFilter(New List(Of Type) From {GetType(Plumbing.Pipe),
                GetType(Mechanical.Duct), GetType(Electrical.CableTray)})
        Dim pickref As IList(Of Reference) = Nothing
        Try
            pickref = uiDoc.Selection.PickObjects(ObjectType.Element, PickF)
            If pickref IsNot Nothing AndAlso pickref.Count > 0 Then
                Dim mb = New MEPCurveSupportBLL(doc, pickref, Nothing)
                If mb.CheckMEPCurve() = False Then
                    MessageBox.Show("选择管线必须平行")
                    uiDoc.Selection.SetElementIds(New List(Of ElementId))
                    pickref = PickPointOnElement() '需要重新选择
                Else
                    Return pickref
                End If
            Else
                MessageBox.Show("未选择管线")
                pickref = PickPointOnElement()
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return pickref
    End Function

End Class
