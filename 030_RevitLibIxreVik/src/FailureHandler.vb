' Handles failures during a transaction commit when attached to it as its failures preprocessor.
' Warnings are deleted. Errors either cause the failing elements to be deleted and the commit to
' go ahead, or the transaction to be rolled back, depending on the mode given to the constructor.
' The text and severity of the last message examined are kept in public fields, so the caller can
' read them after the commit.
Imports Autodesk.Revit.DB

''' <summary>
''' 事物故障警告处理器，继承IFailuresPreprocessor，可创建此类对象指定事物的无效处理类
''' </summary>
''' <remarks></remarks>
Public Class FailureHandler
    Implements IFailuresPreprocessor

    ''' <summary>
    ''' 错误信息
    ''' </summary>
    ''' <remarks></remarks>
    Public ErrorMessage As String

    ''' <summary>
    ''' 严重等级
    ''' </summary>
    ''' <remarks></remarks>
    Public ErrorSeverity As String

    ''' <summary>
    ''' Set only by the parameterized constructor. The parameterless one leaves it at the enum's
    ''' default value and leaves both strings Nothing.
    ''' </summary>
    Private FailurePType As TransactionFailureProcessing

    ''' <summary>
    ''' 默认不处理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' 指定处理类型
    ''' </summary>
    ''' <param name="fType"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal fType As TransactionFailureProcessing)
        FailurePType = fType
        ErrorMessage = ""
        ErrorSeverity = ""
    End Sub

    ''' <summary>
    ''' Each message overwrites ErrorMessage and ErrorSeverity. Returns Continue when every message
    ''' is a warning, or when an error arrives in a mode other than Delete or Cancel, so Revit
    ''' applies its own handling to what remains.
    ''' </summary>
    Function PreprocessFailures(ByVal failuresAccessor As FailuresAccessor) As FailureProcessingResult Implements IFailuresPreprocessor.PreprocessFailures
        For Each failureMessage As FailureMessageAccessor In failuresAccessor.GetFailureMessages()
            Dim failureDefinitionId = failureMessage.GetFailureDefinitionId()
            Try
                '错误描述
                ErrorMessage = failureMessage.GetDescriptionText
            Catch ex As Exception
                ErrorMessage = "错误！"
            End Try

            Try
                Dim failureMessageSev As FailureSeverity = failureMessage.GetSeverity()
                ErrorSeverity = failureMessageSev.ToString
                '警告，可无视
                If failureMessageSev = FailureSeverity.Warning Then
                    failuresAccessor.DeleteWarning(failureMessage)
                Else
                    '删除错误构件
                    If FailurePType = TransactionFailureProcessing.Delete Then
                        Dim deleteElementIdList As New List(Of ElementId)()
                        ' Ids are gathered from every message, not just the current one, so a
                        ' single DeleteElements call clears all failing elements. The method then
                        ' returns right away without visiting the remaining messages.
                        For Each failureModel2 As FailureMessageAccessor In failuresAccessor.GetFailureMessages()
                            deleteElementIdList.AddRange(failureModel2.GetFailingElementIds())
                        Next
                        failuresAccessor.DeleteElements(deleteElementIdList)


                        Autodesk.Revit.UI.TaskDialog.Show("错误！", "删除问题构件！")
                        ' ProceedWithCommit makes Revit re-check the document after the deletion
                        ' and then commit.
                        Return FailureProcessingResult.ProceedWithCommit
                        '取消事物   
                    ElseIf FailurePType = TransactionFailureProcessing.Cancel Then
                        Autodesk.Revit.UI.TaskDialog.Show("错误！", "遇到未知错误，此次操作将被取消！")
                        ' The whole transaction is undone, so none of its changes reach the model.
                        Return FailureProcessingResult.ProceedWithRollBack
                    End If
                End If
            Catch ex As Exception
                '忽略
            End Try
        Next
        Return FailureProcessingResult.Continue
    End Function
End Class
