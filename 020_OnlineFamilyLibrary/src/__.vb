''' <summary>
''' Enumerations classify a document's type, product, work-sharing mode and platform, each with an
''' Unknown fallback, plus an audit status.
''' </summary>
Public Enum DocumentType
    Project
    Family
    ProjectTemplate
    FamilyTemplate
    Unknown
End Enum
Public Enum ProductType
    Architecture
    Structures
    MEP
    Unknown
End Enum

Public Enum WorkSharingMode
    NotEnabled
    Local
    Central
    Unknown
End Enum

Public Enum PlatformType
    x86
    x64
    Unknown
End Enum
''' <summary>
''' Members carry explicit values from -1 for the first up to 5, rising in declared order.
''' </summary>
Public Enum AuditStatusEnum
    未提交 = -1
    待审核 = 0
    未审核 = 1
    审核中 = 2
    审核通过 = 3
    审核不通过 = 4
    撤销 = 5
End Enum
