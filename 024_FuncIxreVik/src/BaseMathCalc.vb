' Converts rounding-mode labels into RoundTypeEnum values and applies the chosen mode to a Double.
' A label is normally mapped with getRoundTypeEnum and the result passed to one of the two
' RoundValue overloads. Every method logs any exception through LogHelper and then rethrows it.
Imports System.Math
Imports LogLib

Public Class BaseMathCalc
    Public Shared Function getRoundTypeEnum(round As String) As RoundTypeEnum
        Try
            ' A label that matches none of the six cases returns this default, so the value is
            ' left unrounded.
            Dim _RoundType As RoundTypeEnum = RoundTypeEnum.RT_RealValue
            Select Case round
                Case "向上取整+1"
                    _RoundType = RoundTypeEnum.RT_Upward_1
                Case "向下取整+1"
                    _RoundType = RoundTypeEnum.RT_Floor_1
                Case "四舍五入"
                    _RoundType = RoundTypeEnum.RT_4S5R
                Case "向上取整"
                    _RoundType = RoundTypeEnum.RT_Upward
                Case "向下取整"
                    _RoundType = RoundTypeEnum.RT_Floor
                Case "保留原值"
                    _RoundType = RoundTypeEnum.RT_RealValue
            End Select
            Return _RoundType
        Catch ex As Exception
            LogHelper.LogError(ex)
            Throw ex
        End Try
    End Function

    Public Shared Function RoundValue(value As Double, bm As RoundTypeEnum) As Double
        Try
            Select Case bm
                Case RoundTypeEnum.RT_Upward
                    Return Ceiling(value)
                Case RoundTypeEnum.RT_RealValue
                    Return value
                Case RoundTypeEnum.RT_Floor
                    Return Floor(value)
                Case RoundTypeEnum.RT_Floor_1
                    ' The +1 modes add one after rounding. For 2.3, Floor+1 gives 3 and Ceiling+1
                    ' gives 4. For a whole 2.0, both give 3.
                    Return Floor(value) + 1
                Case RoundTypeEnum.RT_Upward_1
                    Return Ceiling(value) + 1
                Case RoundTypeEnum.RT_4S5R
                    ' AwayFromZero rounds halves outward, so 2.5 gives 3 and -2.5 gives -3.
                    Return Math.Round(value, 0, MidpointRounding.AwayFromZero)
                Case Else
                    Return value
            End Select
        Catch ex As Exception
            LogHelper.LogError(ex)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The blxsw places apply only to RT_RealValue and RT_4S5R. Upward and Floor still give whole
    ''' numbers, and the +1 modes fall to Case Else unchanged. Math.Round accepts only 0 to 15
    ''' digits, so any other blxsw throws.
    ''' </summary>
    Public Shared Function RoundValue(value As Double, bm As RoundTypeEnum, blxsw As Integer) As Double
        Try
            Select Case bm
                Case RoundTypeEnum.RT_Upward
                    Return Ceiling(value)
                Case RoundTypeEnum.RT_RealValue
                    ' ToEven sends halves to the even digit, so 0.125 at two places gives 0.12,
                    ' while RT_4S5R gives 0.13.
                    Return Math.Round(value, blxsw, MidpointRounding.ToEven)
                Case RoundTypeEnum.RT_Floor
                    Return Floor(value)
                Case RoundTypeEnum.RT_4S5R
                    Return Math.Round(value, blxsw, MidpointRounding.AwayFromZero)
                Case Else
                    Return value
            End Select
        Catch ex As Exception
            LogHelper.LogError(ex)
            Throw ex
        End Try
    End Function


End Class
