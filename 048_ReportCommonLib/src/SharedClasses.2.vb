Public Structure FloorValue
    Public type As String
    Public layerfrom As Integer
    Public layerto As Integer

    Public value As String
End Structure
''' <summary>
''' Without an access modifier this structure is Friend, visible only inside this assembly.
''' </summary>
Structure floorFromTo
    Public layerfrom As Integer
    Public layerto As Integer
End Structure
Public Structure CptType
    Public countitem As String
    Public cptclass As String
    Public type As String
End Structure
''' <summary>
''' Being a Structure, assigning or passing it by value copies every field, so changing the copy
''' leaves the source untouched.
''' </summary>
Public Structure DataResluts
    Public fbid As Integer
    Public fb_name As String
    Public itemid As Integer
    Public Gj_id As Integer
    Public qd_no As String
    Public qd_na As String
    Public dw As String
    Public parent_no As String
    Public parent_id As String
    Public Parent_name As String
    ''' <summary>
    ''' Floor bounds are strings here, unlike the Integer layerfrom and layerto of FloorValue.
    ''' </summary>
    Public floorfrom As String
    Public floorto As String
    Public papername As String
    Public Gj_name As String
    Public position As String
    Public formula As String
    Public result As Double
    Public countitem As String
    Public cptclass As String
    Public pro As String
    Public fb_orderid As Integer
    Public qd_orderid As Integer
    Public qdde_orderid As Integer
    Public de_orderid As Integer
    Public ps_orderid As Integer
    Public value As String
    Public value_orderid As String
    Public is_cs As Integer
    Public fno As Integer
    Public fid As Integer
    Public pfid As Integer
    Public remark As String
    Public TQD As String
    Public calcRule As String
    Public matched As Boolean
    Public calcMode As String

    Public jjMode As String ''经计类型 = "属性什么比什么"
    Public guid As String

    Public singleName As String
    Public proName As String
    Public dynamicProperty As String
    Public isRevitLineDoc As String '添加反注参标识
End Structure
