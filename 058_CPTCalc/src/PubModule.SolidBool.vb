' PubModule's fields that CalcLogClass.SolidBoolErrorLog reads, moved whole from PubModule.vb (left out with the
' rest of the group).
Partial Module PubModule
    ''' <summary>
    ''' ProjectCalc sets this and IsSomeComponentCalc to False before a whole-project take-off.
    ''' </summary>
    Public IsSingleComponentCalc As Boolean                    '是否提量指定构件
    Public IsSomeComponentCalc As Boolean                     '是否提量部分构件
    Public projCalcErrorComponent As Collection '计算错误群；记录在计算时出现的错误元素。
End Module
