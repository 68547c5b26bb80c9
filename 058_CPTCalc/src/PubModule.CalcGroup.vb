' PubModule's fields that name the calculation group (CalcComponent, SomeCalcErrorReport, WaterProjectCalc's
' DocContent), moved whole from PubModule.vb: this half is left out with that group; PubModule.vb builds.
Partial Module PubModule
    Public ProCalForm As CalcComponent
    Public FrmSomeCalcError As SomeCalcErrorReport
    Public DicDocContent As Dictionary(Of Document, DocContent)     '记录文档条件
End Module
