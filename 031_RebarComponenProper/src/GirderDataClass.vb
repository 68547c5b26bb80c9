''' <summary>
''' Every field is text defaulting to an empty string, so lengths and bar counts stay unparsed and
''' unset values read as empty.
''' </summary>
Public Class GirderDataClass
    Public kh As String = "" '编号
    Public kdId As String = "" '跨断面ID
    Public zzzId As String = "" '主钢筋焊缝ID
    Public yzzId As String = "" '腰钢筋焊缝ID

    Public stcj As String = "" '上筒长度
    Public zzzgj As String = "" '主钢筋根数
    Public kzgj As String = "" '控制钢筋根数
    Public yzzgj As String = "" '腰钢筋根数
    Public xtcj As String = "" '下筒长度
    Public xbgj As String = "" '下部钢筋打组根数
    Public cmtcj As String = "" '才门筒长度
    Public cmywbzj As String = "" '才门腰外包钢筋打组根数
    Public lj As String = "" '掖脚长度
    Public gj As String = "" '钩脚长度
    Public dj As String = "" '掖脚高度
    Public fjgj As String = "" '附加钢筋根数
    Public cl As String = "" '材料
End Class
