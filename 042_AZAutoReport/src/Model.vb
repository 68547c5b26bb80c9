''' <summary>
''' Declares the contract for a viewing form (filter collections, display switches and the InitData
''' and RepaintData calls), plus enums naming the project model and the automatic mode.
''' </summary>
Public Interface IChaKanFrom
    Property floorCol As Collection
    Property gjNameCol As Dictionary(Of String, String)
    Property s_colCategory As Collection ''过滤的专业
    Property s_colUnit As Collection ''过滤的单位 若为空 则全部满足要求 加入的通过set语句添加

    Property s_isUnitTransform As Boolean
    Property s_isShowCharacter As Boolean
    Property s_isShowNegative As Boolean
    Property s_isShowZero As Boolean
    Property s_isUnionGirderFormula As Boolean
    Property s_isTopmost As Boolean
    Property s_isAfterArrangement As Boolean

    Sub InitData()
    Sub RepaintData()

End Interface
Public Enum ProjectModelType
    愿景 = 0
    dalletix = 1
End Enum

Public Enum AutoMode
    None = 0
    Auto = 1
    Water = 1 << 1
    ''' <summary>
    ''' The shifts give Water 2 and ShanXi 4, so with Auto at 1 each mode takes its own bit.
    ''' </summary>
    ShanXi = 2 << 1
End Enum
