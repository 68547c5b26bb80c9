' Reads the machine's product UUID through WMI and compares it with a fixed value, and shows two
' Revit notices: a modal lock form and a task dialog for a missing component.
Imports Autodesk.Revit.UI
Imports System.Management


Public Class Prompt
    Public Shared Function CheckGreen() As Boolean
        Dim TestID As String = "03AA02FC-0414-05A4-1806-2C0700080009"
        Dim MbID As String = GetUUID()
        ' String.Equals is ordinal and case-sensitive, so a UUID differing only in letter case
        ' fails the check.
        If TestID.Equals(MbID) Then
            Return True
        Else
            Return False
        End If
    End Function

    Shared Function GetUUID() As String
        Dim CPU As ManagementClass
        Dim MOC As ManagementObjectCollection
        Dim MO As ManagementObject
        CPU = New ManagementClass("Win32_ComputerSystemProduct")
        MOC = CPU.GetInstances
        Dim UUID As String = String.Empty
        ' Only the first instance is read; with no instances the result stays empty and CheckGreen
        ' returns False.
        For Each MO In MOC
            UUID = MO.Item("UUID").ToString
            Exit For
        Next
        Return UUID
    End Function

    Public Sub ShowWithOutElementMessage()

        ' Using disposes the form once the modal dialog closes.
        Using foo As New WELSAVIOLockPromptForm
            foo.ShowDialog()
        End Using


    End Sub

    Public Sub ShowComponentDeletedMessage()
        Dim taskDialog As New TaskDialog("提示")
        Dim message As String = "当前构件无法定位或已删除..."
        taskDialog.MainInstruction = message
        taskDialog.CommonButtons = TaskDialogCommonButtons.Ok
        ' Without this, Revit would prefix the title with the add-in's name.
        taskDialog.TitleAutoPrefix = False
        Dim result As TaskDialogResult
        result = taskDialog.Show()

    End Sub

End Class
