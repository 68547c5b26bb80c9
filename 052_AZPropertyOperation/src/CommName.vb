''' <summary>
''' 内置参数/模块参数的名称标识；BuiltinParameterName 给出其参数名称(即成员名)。
''' (The first commit lacks these; BaseProperty uses them. Written from those callers.)
''' </summary>
Public Enum CommName
    CalcExpression
    CeilingHeight
    CeilingLevelHigh
    CeilingLevelLow
    Choose
    FloorHeight
    FloorLevelHigh
    FloorLevelLow
    PipeMaterials
    Module_坡道
    Module_是否全选
    Module_是否按三维计算
    Module_是否生成
    Module_栏杆
    Module_楼梯
    Module_输入角度
    是否全选
    获取初值
End Enum

''' <summary>
''' The names of the properties and parameters that BaseProperty reads and compares. Those given by an identifier of
''' their own are that identifier; the texts that the program kept in its hidden string table (the parameter names
''' behind g_str*, Const*, the engineering-property names and the section mark) are not in the tree, so they are
''' empty here, as the hidden-string decoders give them, and the lookups made with them find nothing.
''' </summary>
Public Module PropertyNames
    ''' <summary>内置参数名称：参数标识的成员名</summary>
    Public Function BuiltinParameterName(name As CommName) As String
        Return name.ToString()
    End Function

    Public ReadOnly g_strPropertyIDNumName As String = ""
    Public ReadOnly g_FacilityIDName As String = ""
    Public ReadOnly g_strAssemblyName As String = ""
    Public ReadOnly ConstLevelName As String = ""
    Public ReadOnly ConstStoreyNumberName As String = ""
    Public ReadOnly EmbedBodyAttrName As String = ""
    Public ReadOnly EngYmdkActorName As String = ""
    Public ReadOnly EnginerProjectsName As String = ""
    Public ReadOnly SectionMark As String = ""

    ''' <summary>
    ''' 是否为工程首层标高. Both predicates compare the level with one of the hidden texts above, so no level passes
    ''' them here.
    ''' </summary>
    Public Function IsEngineeringFirstLevel(level As Autodesk.Revit.DB.Level) As Boolean
        Return False
    End Function

    Public Function IsEngineeringFirstLevelMatch(level As Autodesk.Revit.DB.Level) As Boolean
        Return False
    End Function
End Module
