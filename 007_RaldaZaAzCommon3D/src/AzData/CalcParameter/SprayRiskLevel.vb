Namespace AzData.CalcParameter
    ''' <summary>
    ''' 喷淋系统的危险等级(喷淋管径参数按危险等级分组，配置节点以等级名称命名)。
    ''' (The first commit lacks this enum; written from SprayConduitDiameterDataA/ModelA.)
    ''' </summary>
    Public Enum SprayRiskLevel
        轻危
        中危
        严重
    End Enum
End Namespace
