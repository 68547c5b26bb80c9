''' <summary>
''' 三维类型属性的占位标记：属性格式文本中的“@SystemType3D”“@FloorType3D”“@FamilyType3D”分别代表系统类型、
''' 楼板类型、族类型。
''' (The first commit lacks this enum; 052 BaseProperty builds and replaces those marks by its member names.)
''' </summary>
Public Enum BuildTypeConfig
    SystemType3D
    FloorType3D
    FamilyType3D
End Enum
