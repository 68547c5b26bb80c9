' Collects calculation diagnostics by writing timing lines to a text file under the database
' connection's DataSource path and by recording failing components or failed steps in shared
' collections. Recording is skipped whenever single or partial component calculation is active, so
' only whole-project runs gather errors.
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.IO
Imports SqlDbOperating
Imports Autodesk.Revit.DB
''' <summary>
''' 日志和传入件问题汇总
''' </summary>
Public Class CalcLogClass
    ''' <summary>
    ''' 写入日志
    ''' </summary>
    Public Shared Sub WriteLog(logRecond As Collection)
        '计算时间写入文件
        If logRecond Is Nothing OrElse logRecond.Count = 0 Then Return
        ' A VB Collection is 1-based while the array is 0-based, so item i lands at index i-1;
        ' three entries fill strs(0) to strs(2).
        Dim strs As String() = New String(logRecond.Count - 1) {}
        For i As Integer = 1 To logRecond.Count
            strs(i - 1) = CStr(logRecond(i))
        Next
        ' WriteAllLines replaces any existing file, so each call keeps only the latest log.
        Call File.WriteAllLines(g_db.m_cn.DataSource & "\计算时间日志.txt", strs)
    End Sub

    ''' <summary>
    ''' 记录构件计算问题
    ''' </summary>
    ''' <param name="curCalcElem">计算构件</param>
    Public Shared Sub ErrorLog(curCalcElem As Element)
        ' Checking Contains before Add avoids the duplicate-key error Collection.Add raises when
        ' the same element Id is recorded twice.
        If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc AndAlso curCalcElem IsNot Nothing AndAlso projCalcErrorComponent IsNot Nothing AndAlso Not projCalcErrorComponent.Contains(CStr(curCalcElem.Id.IntegerValue)) Then projCalcErrorComponent.Add(curCalcElem, CStr(curCalcElem.Id.IntegerValue))
    End Sub


    Public Shared Sub CptSubErrorlog(elem As Element, ByRef colErrorCpt As Collection)
        ' Uses the same guard as ErrorLog, but it stores the numeric Id in the caller's collection
        ' instead of the element.
        If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc AndAlso colErrorCpt IsNot Nothing AndAlso Not colErrorCpt.Contains(CStr(elem.Id.IntegerValue)) Then colErrorCpt.Add(elem.Id.IntegerValue, CStr(elem.Id.IntegerValue))
    End Sub


    ''' <summary>
    ''' 记录构件计算每个步骤出现的错误
    ''' </summary>
    ''' <param name="curEle">计算构件</param>
    ''' <param name="calcItem">计算项目</param>
    Public Shared Sub CalcError(curEle As Element, calcItem As String)
        If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc Then
            ' These messages are not deduplicated, so a step that fails repeatedly adds one line
            ' each time.
            Dim errorInfo As String = "构件" & curEle.Name.ToString() & "," & curEle.Id.IntegerValue.ToString() & "在" & calcItem & "计算不成功,此步骤无结果"
            projCalcErrorString.Add(errorInfo)
        End If
    End Sub
End Class
