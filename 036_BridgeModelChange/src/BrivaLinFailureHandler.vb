Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
''' <summary>
''' Failure preprocessor that deletes every warning, and deletes the offending elements then
''' commits when an error reports a line that is too short.
''' </summary>
Public Class BrivaLinFailureHandler
	Implements IFailuresPreprocessor
	''' <summary>
	''' 错误消息
	''' </summary>
	Public Property ErrorMessage As String = ""
	''' <summary>
	''' 错误描述,后期可根据不同描述等级进行处理,暂时未使用
	''' </summary>
	Public Property ErrorSeverity As String = ""
	''' <summary>
	''' 错误处理函数，如果有Warning，则关闭对话框不删除该图元，如果有Error且为线太短，则删除图元并提交
	''' </summary>
	''' <param name="failuresAccessor"></param>
	''' <returns></returns>
	Public Function PreprocessFailures(ByVal failuresAccessor As FailuresAccessor) As FailureProcessingResult Implements IFailuresPreprocessor.PreprocessFailures
		' Inside event handler, get all warnings
		Dim fmas As IList(Of FailureMessageAccessor) = failuresAccessor.GetFailureMessages
		For Each fma As FailureMessageAccessor In fmas
			Dim Ferrortype As FailureDefinitionId = fma.GetFailureDefinitionId
			Try
				' ErrorMessage is overwritten for each message, so afterwards it holds only
				' the last one read.
				ErrorMessage = fma.GetDescriptionText
			Catch ex As Exception
				ErrorMessage = "Unknown Error"
			End Try
			Try
				Dim fSeverity As FailureSeverity = fma.GetSeverity()
				ErrorSeverity = fSeverity.ToString()
				If fSeverity = FailureSeverity.Warning Then
					' Get information about the warning.
					'
					Dim info As String = fma.GetDescriptionText()
					Dim str1 As String = fma.GetDefaultResolutionCaption
					failuresAccessor.DeleteWarning(fma)
				Else
					' The match is on the failure definition id, with the description text
					' kept as an additional check.
					If Ferrortype.Equals(BuiltInFailures.CurveFailures.LineTooShortError) OrElse ErrorMessage.Contains("线太短") Then
						' Returns on the first matching error; messages after it in the list
						' are not visited.
						fma.SetCurrentResolutionType(FailureResolutionType.DeleteElements)
						failuresAccessor.ResolveFailure(fma)
						' return code to process failures.
						'
						' Failures will be processed but the transaction 
						' will be committed right away. 
						Return FailureProcessingResult.ProceedWithCommit
					End If
				End If
			Catch ex As Exception
			End Try
		Next fma
		' Reached when no short-line error was found; the remaining failures go through normal
		' processing.
		Return FailureProcessingResult.Continue
	End Function
	''' <summary>
	''' 外部修改元素属性
	''' </summary>
	''' <param name="failureHandler"></param>
	''' <param name="transaction"></param>
	Public Sub SetFailedHandlerBeforeTransaction(ByVal failureHandler As IFailuresPreprocessor, ByVal transaction As Transaction)
		' Must be called before the transaction commits, or the preprocessor is not used for
		' it.
		Dim failureHandlingOptions As FailureHandlingOptions = transaction.GetFailureHandlingOptions
		failureHandlingOptions.SetFailuresPreprocessor(failureHandler)
		transaction.SetFailureHandlingOptions(failureHandlingOptions)
	End Sub
End Class
