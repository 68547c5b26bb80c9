' Failure preprocessor for Revit transactions. It deletes warnings and resolves errors by deleting
' the failing elements, recording one description per element in errorList. For errors on rebar it
' records the rebar's host id instead, so errors are reported against the host component. It
' resolves element ids through the shared m_doc, which therefore has to be the document of the
' transaction being committed.
Imports Autodesk.Revit.DB

Public Class FailureAutoHandler
    Implements IFailuresPreprocessor

	''' <summary>
	''' Keyed by element id; only the first description for an id is kept, and later failures on the
	''' same element are not recorded.
	''' </summary>
	Public errorList As Dictionary(Of ElementId, String) = New Dictionary(Of ElementId, String)
	Public Function PreprocessFailures(ByVal failuresAccessor As FailuresAccessor) As FailureProcessingResult Implements IFailuresPreprocessor.PreprocessFailures
		Dim failureMessages As IList(Of FailureMessageAccessor) = failuresAccessor.GetFailureMessages()
		Dim hasError As Boolean = False
		For Each failureMessage As FailureMessageAccessor In failureMessages
			Dim desCript As String = ""
			Try
				desCript = failureMessage.GetDescriptionText()
			Catch exxx As Exception
				' If the description text cannot be read, this fixed message is stored instead, so
				' the error is still recorded.
				desCript = "失败信息解析错误。"
			End Try
			Dim fs As FailureSeverity = failureMessage.GetSeverity()
			If fs = FailureSeverity.Warning Then ' Revit 警告
				' This one is a warning -> dismiss it.
				failuresAccessor.DeleteWarning(failureMessage)
			ElseIf fs = FailureSeverity.Error Then ' Revit 错误
				' Errors with no description or no failing elements are still resolved below but
				' are not added to errorList.
				If desCript.Length > 0 AndAlso failureMessage.GetFailingElementIds().Count > 0 Then
					Dim allEleID As List(Of ElementId) = failureMessage.GetFailingElementIds().ToList()
					Dim findloc As ElementId = Nothing
					' Only the first failing element decides which id is recorded.
					Dim firstEle As Element = m_doc.GetElement(allEleID(0))
					If firstEle IsNot Nothing AndAlso TypeOf (firstEle) Is Autodesk.Revit.DB.Structure.Rebar Then
                        ' for rebar
                        Dim rvtRebar As Autodesk.Revit.DB.Structure.Rebar = CType(firstEle, Autodesk.Revit.DB.Structure.Rebar)
						findloc = rvtRebar.GetHostId
					End If
					' 如果是构件上的报错，则记录构件的id
					If findloc IsNot Nothing Then
						If Not errorList.ContainsKey(findloc) Then
							errorList.Add(findloc, desCript)
						End If
					Else
						If Not errorList.ContainsKey(allEleID(0)) Then
                            errorList.Add(allEleID(0), desCript)
                        End If
                    End If
                End If
                ' 解决报错（可以在报错下面点击‘尝试修复’一般是选择步骤比如删除）
                failureMessage.SetCurrentResolutionType(FailureResolutionType.DeleteElements)
                ' Applies the DeleteElements resolution chosen on the line above.
                failuresAccessor.ResolveFailure(failureMessage)
                hasError = True
            End If
        Next

        ' 从后台弹出后续消息
        If hasError Then
            ' ProceedWithCommit makes Revit go on with the commit after the resolutions; when only
            ' warnings were removed, Continue lets processing carry on normally.
            Return FailureProcessingResult.ProceedWithCommit
        End If

        Return FailureProcessingResult.Continue
	End Function

End Class
