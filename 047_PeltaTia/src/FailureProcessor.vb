' Handles Revit transaction failures through IFailuresPreprocessor implementations, with
' FailureMsgData holding one failure's severity, chosen resolution, description text and failing
' element ids. The base preprocessor rolls back whenever any failure message exists and reports no
' flags. The two derived preprocessors delete warnings, resolve errors that offer resolutions,
' raise HasError or HasWarning, and roll back only when an error was seen. The complex variant
' also appends one FailureMsgData per valid failure to FailureMsgDataList. Flags are only ever set
' to True and the list only grows, so a reused instance carries earlier results into later calls.
Imports Autodesk.Revit.DB
Imports System.Collections.Generic

Public Class FailureMsgData
    ''' <summary>
    ''' These defaults remain when processing never assigns a value, e.g. an error whose failure
    ''' supports none of the listed resolution types keeps Default.
    ''' </summary>
    Private _failureType As FailureSeverity = FailureSeverity.None
    Private _resolutionType As FailureResolutionType = FailureResolutionType.Default
    Private _message As String
    Private _failElements As List(Of ElementId)

    Public Property FailureType As FailureSeverity
        Get
            Return _failureType
        End Get
        Set(value As FailureSeverity)
            _failureType = value
        End Set
    End Property
    Public Property ResolutionType As FailureResolutionType
        Get
            Return _resolutionType
        End Get
        Set(value As FailureResolutionType)
            _resolutionType = value
        End Set
    End Property
    Public Property Message As String
        Get
            Return _message
        End Get
        Set(value As String)
            _message = value
        End Set
    End Property
    ''' <summary>
    ''' The read-only property hands out the same list instance, so callers fill it in place, as
    ''' PreprocessFailures does with AddRange.
    ''' </summary>
    Public ReadOnly Property FailElmentIds As List(Of ElementId)
        Get
            Return _failElements
        End Get
    End Property

    Public Sub New()
        _message = String.Empty
        _failElements = New List(Of ElementId)()
    End Sub

    '两个failureData相差的fail是否几乎相同，即一个合法的连续操作所有元素是否已经被前面的操作报错过,如果所有元素已经被报错过，但之前该操作可能导致中断，但之后的失败应该被显示
    Public Function AlmostEuqal(failureData As FailureMsgData) As Boolean
        ' Starts True, so an argument with no failing ids counts as almost equal.
        Dim isAlmostEqual As Boolean = True
        Try
            For Each failElmentId In failureData.FailElmentIds
                '只要发现元素没有被在之前报错过，就视为不同,后面的失败应该被显示
                If Not _failElements.Any(Function(e) e.IntegerValue = failElmentId.IntegerValue) Then
                    isAlmostEqual = False
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return isAlmostEqual
    End Function
End Class

''' <summary>
''' 错误处理器常用数据模型，包含所有需要的failure信息以及failure信息文本
''' </summary>
Public Class FailureProcessorBaseObject
    Implements IFailuresPreprocessor

    ''' <summary>
    ''' Created inline so the list exists before any processing; the setter can swap in another
    ''' list.
    ''' </summary>
    Private _failureMsgDataList As New List(Of FailureMsgData)

    Public Property FailureMsgDataList As List(Of FailureMsgData)
        Get
            Return _failureMsgDataList
        End Get
        Set(value As List(Of FailureMsgData))
            _failureMsgDataList = value
        End Set
    End Property

    ''' <summary>
    ''' The base type reports neither errors nor warnings, whatever failures it saw.
    ''' </summary>
    Public Overridable ReadOnly Property HasError As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property HasWarning As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Any failure at all, even a lone warning, leads to a rollback here, and nothing is recorded.
    ''' </summary>
    Public Overridable Function PreprocessFailures(failuresAccessor As FailuresAccessor) As FailureProcessingResult Implements IFailuresPreprocessor.PreprocessFailures
        Dim failures As IList(Of FailureMessageAccessor) = failuresAccessor.GetFailureMessages()
        If failures.Count = 0 Then
            Return FailureProcessingResult.Continue
        End If
        Return FailureProcessingResult.ProceedWithRollBack
    End Function
End Class

Public Class FailureProcessorComplexObject
    Inherits FailureProcessorBaseObject

    ''' <summary>
    ''' These shadow the base flags and are never cleared.
    ''' </summary>
    Private _hasError As Boolean = False
    Private _hasWarning As Boolean = False
    Public Overrides ReadOnly Property HasError As Boolean
        Get
            Return _hasError
        End Get
    End Property
    Public Overrides ReadOnly Property HasWarning As Boolean
        Get
            Return _hasWarning
        End Get
    End Property

    Public Overrides Function PreprocessFailures(failuresAccessor As FailuresAccessor) As FailureProcessingResult
        Dim failures As IList(Of FailureMessageAccessor) = failuresAccessor.GetFailureMessages()
        If failures.Count = 0 Then
            Return FailureProcessingResult.Continue
        End If

        '如果有致命错误，先把所有错误过一遍再回滚
        Dim failureData As FailureMsgData
        '解决failure时默认替换的resolution type的顺序
        Dim defaultResolutionTypeSequence As FailureResolutionType() = {FailureResolutionType.DetachElements,
                                                                        FailureResolutionType.UnlockConstraints,
                                                                        FailureResolutionType.Default,
                                                                        FailureResolutionType.Others,
                                                                        FailureResolutionType.SetValue}
        For Each failure As FailureMessageAccessor In failures
            '对于已废弃的元素无法解析
            If Not failure.IsValidObject Then
                ' Invalid failures are neither recorded nor counted toward the flags.
                Continue For
            End If
            failureData = New FailureMsgData()
            failureData.FailureType = failure.GetSeverity()
            failureData.Message = failure.GetDescriptionText()
            ' The ids are copied into the record's own list.
            failureData.FailElmentIds.AddRange(failure.GetFailingElementIds().ToList())

            ' Severities other than Warning and Error fall through untouched: they still get a
            ' record, but set no flag and do not affect the result.
            Select Case failure.GetSeverity()
                Case FailureSeverity.Warning
                    _hasWarning = True
                    failuresAccessor.DeleteWarning(failure)
                    ' The recorded resolution is read from the failure after its warning has been
                    ' deleted.
                    failureData.ResolutionType = failure.GetCurrentResolutionType()
                Case FailureSeverity.Error
                    _hasError = True
                    ' The first type in the sequence that the failure supports is chosen. If
                    ' none matches, ResolveFailure runs with the failure's own current
                    ' resolution when the failure has any, and the record keeps its Default value.
                    For Each resolveType As String In defaultResolutionTypeSequence
                        If failure.HasResolutionOfType(CType(resolveType, FailureResolutionType)) Then
                            failure.SetCurrentResolutionType(CType(resolveType, FailureResolutionType))
                            failureData.ResolutionType = CType(resolveType, FailureResolutionType)
                            Exit For
                        End If
                    Next
                    ' Errors without resolutions are left unresolved; the rollback below still
                    ' follows because the error flag is already set.
                    If failure.HasResolutions() Then
                        failuresAccessor.ResolveFailure(failure)
                    End If
            End Select
            ' Every valid failure gets a record, whatever its severity.
            FailureMsgDataList.Add(failureData)
        Next

        ' Because the flag is never reset, an error from an earlier call on the same instance also
        ' forces a rollback here.
        If HasError Then
            Return FailureProcessingResult.ProceedWithRollBack
        Else
            Return FailureProcessingResult.Continue
        End If
    End Function
End Class

''' <summary>
''' Same warning and error handling as the complex variant, but no FailureMsgData records and no
''' resolution type chosen before resolving.
''' </summary>
Public Class FailureProcessorSimplenessObject
    Inherits FailureProcessorBaseObject

    Private _hasError As Boolean = False
    Private _hasWarning As Boolean = False
    Public Overrides ReadOnly Property HasError As Boolean
        Get
            Return _hasError
        End Get
    End Property
    Public Overrides ReadOnly Property HasWarning As Boolean
        Get
            Return _hasWarning
        End Get
    End Property

    Public Overrides Function PreprocessFailures(failuresAccessor As FailuresAccessor) As FailureProcessingResult
        Dim failures As IList(Of FailureMessageAccessor) = failuresAccessor.GetFailureMessages()
        If failures.Count = 0 Then
            Return FailureProcessingResult.Continue
        End If
        '如果有致命错误，先把所有错误过一遍再回滚
        For Each failure As FailureMessageAccessor In failures
            '对于已废弃的元素无法解析
            If Not failure.IsValidObject Then
                Continue For
            End If
            Select Case failure.GetSeverity()
                Case FailureSeverity.Warning
                    _hasWarning = True
                    ' Deleting each warning lets the transaction continue when no error is
                    ' present.
                    failuresAccessor.DeleteWarning(failure)
                Case FailureSeverity.Error
                    _hasError = True
                    If failure.HasResolutions() Then
                        ' ResolveFailure applies the failure's current resolution type.
                        failuresAccessor.ResolveFailure(failure)
                    End If
            End Select
        Next

        ' Warnings alone give Continue; any error seen so far on this instance gives a rollback.
        If HasError Then
            Return FailureProcessingResult.ProceedWithRollBack
        Else
            Return FailureProcessingResult.Continue
        End If
    End Function
End Class
