''' <summary>
''' 系统分类
''' </summary>
Public Class SystemClassify

    ''' <summary>
    ''' Maps a comma-separated list of category names to a discipline label from the first item that
    ''' hits any Case; empty input gives "无", and no hit at all gives an empty string.
    ''' </summary>
    Public Shared Function GetProfessionalTypesName(sysClassifyName As String) As String
        Dim result As String = ""
        If String.IsNullOrEmpty(sysClassifyName) Then
            Return "无"
        End If
        Dim sysClassifyNameArray() As String = sysClassifyName.Split(","c)

        For Each itm As String In sysClassifyNameArray
            ' Select Case takes the first matching Case, so "卫浴装置" always gives 暖通 and "管道" gives
            ' 给排水; their later listings never apply.
            Select Case itm
                Case "电力桥架", "电缆桥架管件", "导管与导管配件"
                    result = "电气"
                Case "风道末端", "风管管件", "风管附件", "机械设备", "卫浴装置"
                    result = "暖通"
                Case "管道", "管道管件", "管道附件", "卫浴装置"
                    result = "给排水"
                Case "喷头", "喷头爆破帽", "管件", "管道"
                    result = "消防"
                Case "其他", ""
                    result = "无"
            End Select

            ' Unmatched items leave result empty and the loop goes on; items are not trimmed, so
            ' "x,管道" gives 给排水 but "x, 管道" gives an empty string.
            If Not String.IsNullOrEmpty(result) Then
                Exit For
            End If
        Next

        Return result
    End Function
End Class
