' Batch tagging command: after the lock check, a CompoundTag dialog gathers a list of type ids.
' PublicClass.BathLogo then applies that list to the active document under the "其它" marker.
Imports System
Imports System.Collections.Generic
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports LockClass
Imports Microsoft.VisualBasic
Imports RevitDevHelper
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)>
Public Class TagBathCompoundClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '程序加密锁
#Region "程序加密锁"
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return Result.Failed
        End If
#End Region
        Dim compoundTag As New CompoundTag
        compoundTag.ShowDialog()
        Dim typeIdList As List(Of Integer) = New List(Of Integer)
        ' typeIdList is read before Dispose is called; the dialog result is not checked, so
        ' BathLogo runs even when the dialog is closed without confirming.
        typeIdList = compoundTag.typeIdList
        compoundTag.Dispose()
        PublicClass.BathLogo(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, typeIdList, "其它")
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
