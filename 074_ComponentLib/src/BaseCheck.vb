' Base for drawing checks: it holds the CAD document, the axis helper and the paper ids that
' subclasses use. It turns a component instance id (a record's type) into a name, graphic
' parameters, a graphic type, elevation properties or a floor height, through parameterized
' queries on g_db. Each query clears g_db.SqlParameters before adding its single argument. When a
' lookup fails, the method returns an empty string or zero, or leaves its ByRef output as it was.
Imports CadLib
Imports Func

Public Class BaseCheck
    ''' <summary>
    ''' CAD document that records are read from. The fno/fid overload of GetMapInfoSize uses this
    ''' field, so it must be set before that call.
    ''' </summary>
    Public CadObj As CadCore
    Public DataPath As String     'CAD配置数据路径
    Public ReckonObj As ReckonFormClass
    Public Axisobj As New AxisClass
    Public PaperID() As Integer
    Public Overridable Sub Init()

    End Sub
    ''' <summary>
    ''' Widens a near-degenerate bounding box so that a horizontal or vertical line still covers an
    ''' area. Each axis whose span is at most 1 grows by 1 on both sides, so X 10..10.5 becomes
    ''' 9..11.5; wider spans are left unchanged.
    ''' </summary>
    Public Sub LineMBR(ByRef mbr As MBRVar)
        If Math.Abs(mbr.XMax - mbr.XMin) <= 1 Then
            mbr.XMax = mbr.XMax + 1
            mbr.XMin = mbr.XMin - 1
        End If
        If Math.Abs(mbr.YMax - mbr.YMin) <= 1 Then
            mbr.YMax = mbr.YMax + 1
            mbr.YMin = mbr.YMin - 1
        End If
    End Sub
    ''' <summary>
    ''' Finds the public component name through the instance's pub_id. Type 0 returns Q0 without a
    ''' query. A failed query or a missing row shows a message and returns an empty string.
    ''' </summary>
    Public Function GetNameByType(ByVal type As Integer) As String
        If type = 0 Then Return "Q0"
        Dim r_Data As DataSet = Nothing
        Dim strSql As String = "select a.name from pub_cpt_item a ,ins_cpt_item b where b.id=? and a.id=b.pub_id"

        g_db.SqlParameters.Clear()

        g_db.SqlParameters.Add(type)
        If (g_db.QueryInterfacePara(strSql, r_Data, "查询构件名称出错！") = False) Then
            MsgBox("查询构件名称出错！")
            Return ""
        End If

        If (r_Data.Tables(0).Rows.Count = 0) Then
            MsgBox("查询构件名称出错！")
            Return ""
        End If

        GetNameByType = r_Data.Tables(0).Rows(0)(0)
    End Function

    ''' <summary>
    ''' Builds a layer number by placing the paper id above five decimal digits: paper 3 with fno 12
    ''' gives 300012. An fno of 100000 or more would fall into the next paper's range. This overload
    ''' takes the paper from g_ProperParam.
    ''' </summary>
    Public Function GetRealCNO(ByVal Fno As Integer) As Integer
        Return g_ProperParam.PaperId * 100000 + Fno
    End Function
    Public Function GetRealCNO(ByRef paperid As Integer, ByVal fno As Integer) As Integer
        Return paperid * 100000 + fno
    End Function
    Public Sub GetTypeByFid(ByVal CadObj As CadCore, ByVal fid As Integer, ByVal fno As Integer, ByRef type As Integer)
        Dim record As New GraphyRec
        CadObj.GetRecByfid(fno, fid, record)

        type = record.type
    End Sub

    ''' <summary>
    ''' Returns the instance's first graphic parameter, in parameter-id order, which is the same
    ''' value as size(0) from GetMapInfoSize. Type 0, class 栏杆, a failed query or no parameters all
    ''' give 0.
    ''' </summary>
    Public Function GetWallPlyByType(Type As Integer) As Integer
        If Type = 0 Then Return 0

        If (DBOperationClass.GetClassName(Type) = "栏杆") Then Return 0

        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "Select a.value from pub_cpt_item_param a, ins_cpt_item b where b.id=? and b.pub_id=a.pid order by a.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Type)

        If false = g_db.QueryInterfacePara(sqlstr, ds, "构件公共实例图形参数不成功！") Then Return 0
        If ds.Tables(0).Rows.Count = 0 Then Return 0

        Return CInt(ds.Tables(0).Rows(0).Item("value"))
    End Function

    ''' <summary>
    ''' Collects every graphic parameter value of the instance in parameter-id order, replacing the
    ''' array. On a failed query or no rows, size keeps whatever the caller passed in, so passing
    ''' Nothing lets the caller detect the failure.
    ''' </summary>
    Public Sub GetMapInfoSize(ByVal type As Integer, ByRef size() As Integer)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String

        sqlstr = "select value from ins_cpt_item a ,pub_cpt_item_param b where a.id=? and a.pub_id=b.pid order by b.id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If false = g_db.QueryInterfacePara(sqlstr, ds, "查询构件实例图形尺寸失败！") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ReDim size(ds.Tables(0).Rows.Count - 1)
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            size(i) = CInt(ds.Tables(0).Rows(i).Item("value"))
        Next i

    End Sub
    ''' <summary>
    ''' Same lookup keyed by a CAD object. The type is read through the CadObj field, not through a
    ''' passed document.
    ''' </summary>
    Public Sub GetMapInfoSize(ByVal fno As Integer, ByVal fid As Integer, ByRef size() As Integer)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String

        Dim type As Integer
        GetTypeByFid(CadObj, fid, fno, type)
        sqlstr = "select value from ins_cpt_item a ,pub_cpt_item_param b where a.id=? and a.pub_id=b.pid order by b.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If false = g_db.QueryInterfacePara(sqlstr, ds, "查询构件实例图形尺寸失败！") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ReDim size(ds.Tables(0).Rows.Count - 1)
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            size(i) = CInt(ds.Tables(0).Rows(i).Item("value"))
        Next i

    End Sub
    Public Sub GetMapType(ByVal type As Integer, ByRef graphyType As Integer)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String

        sqlstr = "select a.graphytype from pub_cpt_item a,ins_cpt_item b where a.id=b.pub_id and b.id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If false = g_db.QueryInterfacePara(sqlstr, ds, "查询实例构件的图形类型失败！") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        graphyType = CInt(ds.Tables(0).Rows(0).Item(0))
    End Sub

    '得到构件实例配置的定标高
    Public Function GetCptUpHeight(pid As Integer) As String
        ' Reads the top-elevation property as text. A failed query (which shows a message) or a
        ' missing row returns 0. A non-numeric value returns the marker 取层高.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select value from ins_cpt_item_property where pid=? and name ='楼层 顶标高(mm)'"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If false = g_db.QueryInterfacePara(sqlstr, ds, "查询构件实例属性失败！") Then
            MsgBox("得楼层 顶标高失败！")
            Return "0"
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return "0"
        End If

        If Not IsNumeric(ds.Tables(0).Rows(0)(0)) Then
            Return "取层高"
        End If

        Return ds.Tables(0).Rows(0)(0)
    End Function

    ''' <summary>
    ''' Unlike the top lookup, this returns any stored value as it is, even when it is not numeric.
    ''' </summary>
    Public Function GetCptDownHeight(pid As Integer) As String
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select value from ins_cpt_item_property where pid=? and name ='楼层 底标高(mm)'"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If false = g_db.QueryInterfacePara(sqlstr, ds, "查询构件实例属性失败！") Then
            MsgBox("得楼层 底标高失败！")
            Return "0"
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return "0"
        End If

        Return ds.Tables(0).Rows(0)(0)
    End Function

    '根据图纸ID得出层高
    Public Function GetFloorHeightByPaperId(Paperid As Integer) As Integer
        ' Reads the paper's first floor (layerfrom), then scans prj_floor and returns the
        ' floorheight of the first row that matches. It returns 0 when there is no paper, no floor
        ' rows or no match.
        Dim ds As DataSet = Nothing
        Dim strsql As String = "select layerfrom,layerto from prj_paper a where a.id=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Paperid)
        If false = g_db.QueryInterfacePara(strsql, ds, "查询图纸的起始楼层出错！") Then Return 0
        If ds.Tables(0).Rows.Count = 0 Then Return 0

        Dim layerfrom As Integer = ds.Tables(0).Rows(0)(0)

        Dim dsFloorHeight As DataSet = Nothing
        strsql = "select floornum,floorheight from prj_floor  "
        g_db.SqlParameters.Clear()
        If false = g_db.QueryInterfacePara(strsql, dsFloorHeight, "查询楼层高出错！") Then Return 0
        If dsFloorHeight.Tables(0).Rows.Count = 0 Then Return 0
        Dim i As Integer
        ' floornum is either a single floor or an inclusive range a~b, and 基础层 counts as -100 in
        ' both forms. With layerfrom 2, both 1~3 and 2 match; rows are checked in the order the
        ' query returns them.
        For i = 0 To dsFloorHeight.Tables(0).Rows.Count - 1
            Dim floorNum As String = dsFloorHeight.Tables(0).Rows(i)(0)
            If floorNum.Contains("~") Then

                Dim strs() As String = floorNum.Split("~")
                If strs(0) = "基础层" Then strs(0) = -100

                If CInt(strs(0)) <= layerfrom And layerfrom <= CInt(strs(1)) Then
                    Return dsFloorHeight.Tables(0).Rows(i)(1)
                End If

            Else
                If floorNum = "基础层" Then floorNum = -100

                If layerfrom = CInt(floorNum) Then
                    Return dsFloorHeight.Tables(0).Rows(i)(1)
                End If
            End If
        Next
        Return 0
    End Function

End Class
