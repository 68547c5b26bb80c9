' The names of the report tables that RebarPortClass rebuilds from its grid's rows (_listNeedReConstructTableNames);
' absent from the tree. Which reports they name (屏蔽数据.xml, not in the tree) no file shows, so they name none:
' no table is rebuilt, and each report prints its table as it is.
Public Module ReportTableNames
    Public Const PBSName As String = Nothing
    Public Const PBHName As String = Nothing
    Public Const PDXName As String = Nothing
    Public Const PZLYLBName As String = Nothing
    Public Const PDGLBName As String = Nothing
    Public Const PGBLBName As String = Nothing
End Module
