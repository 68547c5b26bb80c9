''' <summary>
''' Holds one summary row for an attachment quantity item: its ids, the code, name and unit it maps
''' to, the floor range kept as strings, its position, and the computed quantity with its formula,
''' plus ordering fields.
''' </summary>
Public Structure ZsHzDs
    Dim fj_id As Integer            '附件ID
    Dim fj_name As String          '墙体名称
    Dim parent_no As String            '构件的墙身ID
    Dim qd_no As String            '定额编号
    Dim qd_na As String          '定额名称
    Dim qd_dw As String          '单位
    Dim pro As String              '计算项名称
    Dim floorfrom As String        '起始楼层
    Dim floorto As String          '截至楼层
    Dim Gjname As String        '墙身名称
    Dim position As String          '所在位置(部位)
    Dim result As Double             '工程量
    Dim formula As String             '计算公式
    Dim qdde_orderid As Integer
    Dim ps_orderid As Integer
    Dim gj_id As Integer
    Dim cpt_orderid As Integer

    Dim count_id As Integer
End Structure
