' Holds key/value records tagged with how they should be persisted, and stores rebar shapes in two
' tables: one name row per shape and one numbered geometry row per segment.
' SaveCoordinatesPointDouble builds a shape key with CalcLineAngleKey, writes the name row, then
' writes each line or arc as coordinates. Every database call goes through the shared g_db object,
' so each method clears its parameter list and then adds values in the order of the "?"
' placeholders. Other methods delete, replace or read the segment rows for a shape id.
Imports CadLib
Imports SqlDbOperating
Imports GraphicsMathLib.ComponentMath

''' <summary>
''' A key/value entry that carries an OperatorType, which tells whether it was loaded from the
''' database or is a new entry to add.
''' </summary>
Public Class XdataRecord
    ''' <summary>
    ''' For entries read back from storage: all fields are filled and the type is DbDefault.
    ''' </summary>
    Public Sub New(id As Integer, appname As String, key As String, value As String, mark As String)
        _KeyName = key
        Me.Value = value
        _Id = id
        _Mark = mark
        _AppName = appname
        OperatorType = EOperatorType.DbDefault
    End Sub
    ''' <summary>
    ''' For new entries: Id stays 0, AppName and Mark stay Nothing, and the type is Add.
    ''' </summary>
    Public Sub New(key As String, value As String)
        _KeyName = key
        Me.Value = value
        OperatorType = EOperatorType.Add
    End Sub
    ''' <summary>
    ''' A public field, so callers can change the pending operation after construction.
    ''' </summary>
    Public OperatorType As EOperatorType

    Public ReadOnly Property Id As Integer

    Public ReadOnly Property KeyName As String

    Public ReadOnly Property AppName As String

    Public Property Value As String

    Public ReadOnly Property Mark As String

    Public Function Coppy() As XdataRecord
        ' MemberwiseClone makes a shallow copy, so the copy can be edited without changing this
        ' instance.
        Return CType(Me.MemberwiseClone(), XdataRecord)
    End Function
End Class

Public Class BitmapUtility
    ''' <summary>
    ''' 计算组件角度
    ''' </summary>
    Public Shared Function CalcLineAngleKey(objs As GraphicsBlock(), shook As HookClass,
                              ehook As HookClass, lenRatio As String) As String
        ' psLast keeps the start point of the previous polyline, and the angle is taken against
        ' the current one.
        Dim psLast = New PointDouble
        Dim angleKey = ""
        Dim shapekey As String
        For Each graphyOne In objs
            If TypeOf graphyOne Is ArcBlock Then
                Dim graphyArc = CType(graphyOne, ArcBlock)

                angleKey &= graphyArc.GetAngleVal & ","
            ElseIf TypeOf graphyOne Is PolyLineBlock Then
                Dim psS = New PointDouble
                Dim psE = New PointDouble
                graphyOne.GetBegEndPoint(psS, psE)
                ' The first polyline has no predecessor, so it adds no angle.
                If Not IsPtDblNothing(psLast) Then
                    Dim angle = Math.Round(GetTowLinesAngle(psLast, psE, psS))
                    angleKey &= angle & ","
                End If
                psLast = psS

            End If
        Next
        ' For example, angles 90 and 135 give "90,135," and then "90,135;" followed by the hook
        ' fields and lenRatio. With no angles, the key starts with ";".
        shapekey = angleKey.TrimEnd(","c) & ";" & shook.HookOri & ";" & shook.HookAngle & ";" & ehook.HookOri & ";" & ehook.HookAngle & ";" & lenRatio
        Return shapekey

    End Function
    ''' <summary>
    ''' 保存图形
    ''' </summary>
    Public Shared Function SaveCoordinatesPointDouble(id As Integer, objs() As GraphicsBlock,
                                 shook As HookClass, ehook As HookClass, lenRatio As String) As Integer

        Dim shapekey = CalcLineAngleKey(objs, shook, ehook, lenRatio)

        Insert_Sys_Rebar_Graphy_Name(id, shapekey, shook, ehook)
        ' xh numbers every block from 1 in the order of objs, including arcs, so the rows keep the
        ' shape's segment order.
        Dim xh As Integer = 0
        For Each graphyOne In objs
            xh += 1
            If TypeOf graphyOne Is PolyLineBlock Then
                Dim ligne = CType(graphyOne, PolyLineBlock)
                Dim psS = ligne.ps(0)
                Dim psE = ligne.ps(1)

                Insert_Sys_Rebar_Graphy(id, xh, 1, psS.X, psS.Y, psE.X, psE.Y)
            Else
                ' Any block that is not a PolyLineBlock must be an ArcBlock, or CType throws
                ' InvalidCastException.
                Dim arcGraphy = CType(graphyOne, ArcBlock)
                Dim st = arcGraphy.StartAng
                Dim ed = arcGraphy.EndAng

                Dim cenPoint As PointDouble =
                     GetOriginPtByMbr(arcGraphy.DblMbr)
                Dim radius = GetRadiusByMbr(arcGraphy.DblMbr)

                ' The angles are mirrored and swapped. For example, StartAng 30 and EndAng 120
                ' give st 240, ed 330 and a midpoint angle of 285.
                st = 360 - arcGraphy.EndAng
                ed = 360 - arcGraphy.StartAng


                Dim p1 = GetExtendPt(cenPoint, st, radius)

                Dim p2 = GetExtendPt(cenPoint, ed, radius)
                Dim pCen = GetExtendPt(cenPoint, (ed + st) / 2, radius)


                ' An arc is stored as its start, mid and end points with isLine 0. A line fills
                ' only x1..y2, with isLine 1.
                Insert_Sys_Rebar_Graphy(id, xh, 0, p1.X, p1.Y, pCen.X, pCen.Y, p2.X, p2.Y)


            End If

        Next
        ' Returns the id that was passed in, unchanged.
        Return id
    End Function

    Public Shared Sub Insert_Sys_Rebar_Graphy_Name(id As Integer, keyValue As String, sHook As HookClass,
                                   eHook As HookClass)
        Dim sqlStr As String =
                "insert into sys_rebar_graphy_name values(?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(keyValue)
        g_db.SqlParameters.Add(sHook.HookOri)
        g_db.SqlParameters.Add(sHook.HookAngle)
        g_db.SqlParameters.Add(eHook.HookOri)
        g_db.SqlParameters.Add(eHook.HookAngle)
        g_db.ExecSQLPara(sqlStr, True, "添加图形")

    End Sub


    ''' <summary>
    ''' Same as the hook overload, but writes 0 in all four hook columns.
    ''' </summary>
    Public Shared Sub Insert_Sys_Rebar_Graphy_Name(id As Integer, keyValue As String)
        Dim sqlStr As String =
                "insert into sys_rebar_graphy_name values(?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(keyValue)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(0)
        g_db.ExecSQLPara(sqlStr, True, "添加图形")

    End Sub
    Public Shared Function Insert_Sys_Rebar_Graphy(pid As Integer, xh As Integer, isLine As Integer, x1 As Double, y1 As Double, x2 As Double, y2 As Double, Optional x3 As Double = 0, Optional y3 As Double = 0) As Boolean
        ' All six coordinates are cleaned before the insert, including the default zeros for x3
        ' and y3.
        x1 = FormatDouble(x1)
        y1 = FormatDouble(y1)
        x2 = FormatDouble(x2)
        y2 = FormatDouble(y2)
        x3 = FormatDouble(x3)
        y3 = FormatDouble(y3)


        Dim sql = "insert into sys_rebar_graphy values (?,?,?,?,?,?,?,?,?)"

        g_db.SqlParameters.Clear()

        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(xh)
        g_db.SqlParameters.Add(isLine)
        g_db.SqlParameters.Add(x1)
        g_db.SqlParameters.Add(y1)
        g_db.SqlParameters.Add(x2)
        g_db.SqlParameters.Add(y2)
        g_db.SqlParameters.Add(x3)
        g_db.SqlParameters.Add(y3)

        ' Returns False if ExecSQLPara reports a failure. The error text passed to it is the
        ' message for this call.
        If Not g_db.ExecSQLPara(sql, True, "保存钢筋图形信息出错！") Then
            Return False
        End If

        Return True
    End Function

    Private Shared Function FormatDouble(value As Double) As Double
        ' NaN and infinity are stored as 0, and other values are rounded to 5 decimals, so
        ' 1.234567891 becomes 1.23457.
        If Double.IsNaN(value) Then
            value = 0
        ElseIf Double.IsInfinity(value) Then
            value = 0
        End If
        value = Math.Round(value, 5)
        Return value
    End Function

    Public Shared Function Delete_Sys_Rebar_Graphy(id As Integer) As Boolean
        Dim sql = "delete from sys_rebar_graphy where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)

        ' Removes every segment row for the id. The matching sys_rebar_graphy_name row is left in
        ' place.
        Return g_db.ExecSQLPara(sql, True, "删除钢筋图形信息出错！")
    End Function

    Public Shared Function DeleteAll_Sys_Rebar_Graphy() As Boolean
        Dim sql = "delete from sys_rebar_graphy"
        g_db.SqlParameters.Clear()
        Return g_db.ExecSQLPara(sql, True, "删除钢筋图形信息出错！")
    End Function

    Public Shared Function Update_Sys_Rebar_Graphy(id As Integer, isLine As Integer, x1 As Double, y1 As Double, x2 As Double, y2 As Double, Optional x3 As Double = 0, Optional y3 As Double = 0) As Boolean
        ' Every segment of the shape is replaced by this one row.
        Delete_Sys_Rebar_Graphy(id)
        Dim sql = "insert into sys_rebar_graphy values (?,?,?,?,?,?,?,?,?)"

        g_db.SqlParameters.Clear()

        g_db.SqlParameters.Add(id)
        ' After the delete this is the only segment row, so it takes the first sequence number.
        g_db.SqlParameters.Add(1)
        g_db.SqlParameters.Add(isLine)
        g_db.SqlParameters.Add(x1)
        g_db.SqlParameters.Add(y1)
        g_db.SqlParameters.Add(x2)
        g_db.SqlParameters.Add(y2)
        g_db.SqlParameters.Add(x3)
        g_db.SqlParameters.Add(y3)

        If Not g_db.ExecSQLPara(sql, True, "保存钢筋图形信息出错！") Then
            Return False
        End If

        Return True
    End Function

    Public Shared Function Get_Sys_Rebar_Graphy_ById(id As Integer) As DataTable
        Dim sql = "select * from sys_rebar_graphy where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        Dim ds As DataSet = Nothing
        g_db.QueryInterfacePara(sql, ds)
        ' Returns Nothing when there is no dataset, no table or no rows, so callers must check for
        ' Nothing rather than for an empty table.
        If ds IsNot Nothing AndAlso ds.Tables.Count <> 0 Then
            If ds.Tables(0).Rows.Count = 0 Then
                Return Nothing
            Else
                Return ds.Tables(0)
            End If
        Else
            Return Nothing
        End If
    End Function

End Class
