''' <summary>
''' 立管(垂直图元)计算式的备注方式。
''' (The first commit lacks this enum; written from PhysicalQuantity, PhysicalQuantityItem and PhysicalCustomSumForm.)
''' </summary>
Public Enum VertGxFormulaRemarkType
    ''' <summary>默认：计算式不加备注</summary>
    None
    ''' <summary>以连接构件的构件类型作备注</summary>
    ComponentType
    ''' <summary>以连接构件的名称作备注</summary>
    SystemName
    ''' <summary>以垂直符号“⊥”作备注</summary>
    EntityPackingSymbol
    ''' <summary>清除计算式中已有的备注</summary>
    ClearRemark
End Enum
