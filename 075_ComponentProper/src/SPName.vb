''' <summary>
''' 数量表
''' </summary>
''' <remarks></remarks>
Public Structure SGData
    Dim id As Integer
    Dim pid As Integer   '实体数据的PID  永远是0-物理划分
    Dim qd_no As String    '清单编码
    Dim qd_name As String    '清单名称
    Dim qd_dw As String    '单位
    ''' <summary>
    ''' Held as text, so any numeric use of the result needs a conversion by the reader.
    ''' </summary>
    Dim result As String    '计算结果
    Dim formula As String
    Dim Pro As String
    Dim is_cs As Integer
    ''' <summary>
    ''' parent_id is a String while id is an Integer, so linking a row to its parent needs a
    ''' conversion between the two.
    ''' </summary>
    Dim parent_id As String
    Dim parent_qd_no As String
    Dim orderid As Integer
End Structure

Friend Structure CptDataIns
    Dim id As Integer
    Dim name As String
End Structure

Public Enum ModeFlag
    ''' <summary>
    ''' The explicit values 0 and 1 let the mode be stored or compared as a plain integer.
    ''' </summary>
    QDMode = 0
    DEMode = 1
End Enum

''' <summary>
'''清单定额表
''' </summary>
''' <remarks></remarks>
Public Structure QdDeData
    Dim qd_no As String
    Dim qd_na As String
    Dim dw As String
    Dim parent_no As String
    Dim is_cs As Integer
End Structure
