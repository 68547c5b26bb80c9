Imports Autodesk.Revit.DB

''' <summary>
''' 配件族基类接口
''' </summary>
Public Interface IAccessoriesBaseFamily
    ''' <summary>
    ''' 配件中心点
    ''' </summary>
    ReadOnly Property CentrePoint As XYZ
    ''' <summary>
    ''' May hold a combined value such as 大小头和弯头, so test bits with And.
    ''' </summary>
    ReadOnly Property AccessType As AccessoriesType
    ''' <summary>
    ''' 附加连接线
    ''' </summary>
    ReadOnly Property AppendLine As Line
End Interface
