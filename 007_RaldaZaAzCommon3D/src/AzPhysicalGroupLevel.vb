''' <summary>
''' 实物量报表的默认分级方式。
''' (The first commit lacks this enum; written from SingleProject.)
''' </summary>
Public Enum AzPhysicalGroupLevel
    ''' <summary>不分级</summary>
    NONE
    ''' <summary>按楼层、系统分级</summary>
    LAYER
    ''' <summary>按构件名称、系统分级</summary>
    TYPE
End Enum
