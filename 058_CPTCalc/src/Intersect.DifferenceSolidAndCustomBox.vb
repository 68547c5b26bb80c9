' Subtracts one or more solids from a solid with Revit's boolean difference, and keeps going when
' the operation fails. Both GetDifferenceSolid overloads skip null cutters and cutters identical
' to the input, then call GetDifferenceSolidNotTry. They log any exception against the shared
' s_curCalcElem and keep the last good solid. GetDifferenceSolidNotTry retries the difference on
' cutters rebuilt through CreationClass.MoveBasicsSolid with a changing step count. It stops when
' a difference succeeds or when the step count exceeds LoopNum.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports CommonLib.RevitTr
Imports CommonLib.RevitUI
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitTranCxSolid

''' <summary>
''' 实体布尔运算求差集
''' </summary>
Partial Public Class Intersect
    ''' <summary>
    ''' Holds an ID and two coordinates on each of the X, Y and Z axes.
    ''' </summary>
    Public Class CustomBox
        Public ID As Integer
        Public X1, X2 As Double
        Public Y1, Y2 As Double
        Public Z1, Z2 As Double
    End Class

    '全局变量
    ''' <summary>
    ''' 批量求差集
    ''' </summary>
    ''' <param name="CurSolid"></param>
    ''' <param name="colIntersect"></param>
    ''' <returns></returns>
    Public Shared Function GetDifferenceSolid(CurSolid As Solid,
                                              colIntersect As List(Of Solid)) As Solid
        '默认返回原构件体
        Dim curBeInterSolid As Solid = CurSolid
        If colIntersect Is Nothing Then Return curBeInterSolid
        If colIntersect.Count <= 0 Then Return curBeInterSolid

        ' Each cutter is subtracted from the running result, so later cutters act on what earlier
        ' ones left, while identity is still checked against the original input solid.
        For NumI As Integer = 0 To colIntersect.Count - 1
            Dim InterSolid As Solid = colIntersect(NumI)
            If InterSolid Is Nothing Then Continue For
            If CalcGeometry3D.IsSameSolid(CurSolid, InterSolid) Then Continue For

            Dim resultSolid As Solid = Nothing
            Try
                resultSolid = GetDifferenceSolidNotTry(curBeInterSolid, InterSolid)
                If (resultSolid IsNot Nothing) Then
                    curBeInterSolid = resultSolid
                End If
            Catch ex As Exception
                ' A failed subtraction is logged and skipped, leaving the running result
                ' unchanged.
                CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
            End Try
        Next

        Return curBeInterSolid
    End Function
    ''' <summary>
    ''' 求差集
    ''' </summary>
    ''' <param name="CurSolid"></param>
    ''' <param name="InterSolid"></param>
    ''' <returns></returns>
    Public Shared Function GetDifferenceSolid(CurSolid As Solid,
                                              InterSolid As Solid) As Solid
        '默认返回原构件体
        Dim curBeInterSolid As Solid = CurSolid
        If InterSolid Is Nothing Then Return curBeInterSolid

        Dim resultSolid As Solid = Nothing
        Dim interSolid2 As Solid = InterSolid
        If (interSolid2 Is Nothing) Then
            Return curBeInterSolid
        End If
        If CalcGeometry3D.IsSameSolid(CurSolid, InterSolid) Then
            Return curBeInterSolid
        End If
        Try
            resultSolid = GetDifferenceSolidNotTry(curBeInterSolid, interSolid2)
            If (resultSolid IsNot Nothing) Then
                curBeInterSolid = resultSolid
            End If
        Catch ex As Exception
            CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
        End Try

        Return curBeInterSolid
    End Function
    ''' <summary>
    ''' Unlike the overloads above, this lets the final exception escape to the caller.
    ''' </summary>
    Public Shared Function GetDifferenceSolidNotTry(CurSolid As Solid,
                                                    InterSolid As Solid) As Solid

        '默认返回原构件体
        Dim curBeInterSolid As Solid = CurSolid
        If (InterSolid Is Nothing OrElse CurSolid Is Nothing) Then Return curBeInterSolid
        ' A zero-volume solid on either side returns the input unchanged without any boolean call.
        If InterSolid.Volume = 0 OrElse (CurSolid.Volume = 0) Then Return curBeInterSolid
        If CalcGeometry3D.IsSameSolid(CurSolid, InterSolid) Then
            Return curBeInterSolid
        End If

        Dim tmpSolid As Solid
        Dim Inters0 As Solid
        ' num is the step count passed to MoveBasicsSolid and starts at 0.
        Dim num As Integer = 0, offset As Double = 0.5, token As Integer = 1
        Do While (True)
            ' Each pass first tries the cutter rebuilt with direction (1,-1,2), then rebuilt
            ' without a direction.
            tmpSolid = CreationClass.MoveBasicsSolid(InterSolid, Nothing, num, New XYZ(1, -1, 2))
            Try
                Inters0 = BooleanOperationsUtils.ExecuteBooleanOperation(curBeInterSolid, tmpSolid, BooleanOperationsType.Difference)
                Exit Do
            Catch ex As Exception
                Try
                    tmpSolid = CreationClass.MoveBasicsSolid(InterSolid, Nothing, num, Nothing)
                    Inters0 = BooleanOperationsUtils.ExecuteBooleanOperation(curBeInterSolid, tmpSolid, BooleanOperationsType.Difference)
                    Exit Do '没有抛出异常说明成了。
                Catch exx As Exception
                    ' Alternating token and the growing offset give num the sequence 0, 1, -1, 2,
                    ' -2; for example, after the second failure offset is 1.5 and token is 1, so
                    ' num = -1 × Floor(1.5) = -1.
                    offset += 0.5
                    token *= -1
                    num = CInt((0 - token) * Math.Floor(offset))
                    ' Once the absolute value of num passes LoopNum, the last exception is
                    ' rethrown, so the loop cannot run forever.
                    If (Math.Abs(num) > LoopNum) Then
                        Throw exx
                    End If
                End Try
            End Try
        Loop

        ' Only reached after a successful difference, so Inters0 is always set here.
        Return Inters0
    End Function

End Class
