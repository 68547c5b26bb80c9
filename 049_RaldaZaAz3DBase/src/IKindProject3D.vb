''' <summary>
''' 标记三维分项工程(由三维模型生成的分项工程)。
''' (The first commit lacks this interface; PlumbingKindProject3D, HvacKindProject3D and ElectricKindProject3D
''' implement it as a marker and call no member of it.)
''' </summary>
Public Interface IKindProject3D
End Interface
