' Plain field containers for bulk editing: a base class holds speciality and system type, and the
' electrical, plumbing and HVAC subclasses each add their own fields without behaviour or
' validation.
Imports RaldaZa.AzBase3D

Public Class BulkEditingModel
    Public SpecialityType As AzSpecialityType          '专业
    Public SystemType As AzSystemType                  '系统:给水 送风 回风等
End Class

Public Class ElecModel
    Inherits BulkEditingModel

    ''' <summary>
    ''' Byte keeps each count within 0 to 255; both start at 0.
    ''' </summary>
    Public WiringCount1 As Byte = 0                    '线管根数（上下分行）
    Public WiringCount2 As Byte = 0

    Public WiringModel2 As String
    Public LayType As String
    Public PipeModel As String
    Public WiringType As RaldaZa.AzBase3D.WiringType
End Class

Public Class PlumbingModel
    Inherits BulkEditingModel

    Public JunctionType As String
    Public Material As String
End Class

Public Class HvacModel
    Inherits BulkEditingModel

    Public Material As String
    ''' <summary>
    ''' UInt16 keeps the diameter non-negative, from 0 to 65535, and it defaults to 0.
    ''' </summary>
    Public HangerDiameter As UInt16 = 0
End Class
