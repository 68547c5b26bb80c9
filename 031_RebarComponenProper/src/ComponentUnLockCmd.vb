' Unlocks the components the user selected before running the command. It does the same steps as
' the lock command: lock check, gathering the current selection, refusing an empty one,
' ComponentLockClass.init, and then UnLockComponent inside one named transaction with a marquee
' progress indicator. Any exception rolls the transaction back and returns Failed with the
' exception's message.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class ComponentUnLockCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim aOK As Result = Result.Succeeded
        If Not LockClass.WELSAVIOLockClass.GJCheckDog() Then
            aOK = Result.Failed
        Else
            LogTextClass.WriteLogText("批量解锁构件")
            Dim doc As Document = commandData.Application.ActiveUIDocument.Document
            Dim listSelected As List(Of Element) = New List(Of Element)()
            If commandData.Application.ActiveUIDocument.Selection IsNot Nothing Then
                For Each selElemId As ElementId In commandData.Application.ActiveUIDocument.Selection.GetElementIds()
                    Dim elem As Element = doc.GetElement(selElemId)
                    listSelected.Add(doc.GetElement(selElemId))
                Next
            End If
            ' listSelected is always a new list here, so only the empty case can reach this
            ' prompt.
            If listSelected Is Nothing OrElse listSelected.Count = 0 Then
                MsgBox("请选择要锁定的构件!", MsgBoxStyle.OkOnly, "命令提示")
                Return Result.Failed
            End If
            ' init has to receive the document and elements before UnLockComponent is called.
            Dim lockHelper As ComponentLockClass = New ComponentLockClass()
            lockHelper.init(doc, listSelected)
            Dim trans As Transaction = New Transaction(doc, "批量解锁构件")
            ' The progress indicator starts outside the Try, and the Finally closes it on every
            ' path, including the Return in the Catch.
            BaseControlLib.Progress.MarqueeProgress.Start()
            BaseControlLib.Progress.MarqueeProgress.SetTipInfo("批量解锁构件...")
            Try
                trans.Start()
                lockHelper.UnLockComponent()
                ' The transaction is committed only when UnLockComponent completes.
                trans.Commit()
            Catch ex As Exception
                ' RollBack runs only while the transaction is Started, which covers failures from
                ' Start, UnLockComponent or Commit.
                If trans.GetStatus() = TransactionStatus.Started Then trans.RollBack()
                message = ex.Message
                Return Result.Failed
            Finally
                BaseControlLib.Progress.MarqueeProgress.close()
            End Try
            aOK = Result.Succeeded
        End If
        Return aOK
    End Function

    ''' <summary>
    ''' Lets the user pick elements. If the pick is cancelled or fails, the empty Catch leaves the
    ''' list Nothing, and an empty element list comes back.
    ''' </summary>
    Private Function GetPickElements(commandData As ExternalCommandData, m_doc As Document) As List(Of Element)
        Dim list As List(Of Reference) = Nothing
        Try
            list = CType(commandData.Application.ActiveUIDocument.Selection.PickObjects(Autodesk.Revit.UI.Selection.ObjectType.Element, "选择单个钢筋"), List(Of Reference))
        Catch ex As Exception
        End Try
        Dim list2 As List(Of Element) = New List(Of Element)()
        If list IsNot Nothing AndAlso list.Count > 0 Then
            For Each item As Reference In list
                list2.Add(m_doc.GetElement(item.ElementId))
            Next
            Return list2
        End If
        Return list2
    End Function
End Class
