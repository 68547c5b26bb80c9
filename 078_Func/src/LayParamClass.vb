' Stores and reads the layout parameters attached to CAD graphic objects, in database tables
' reached through the shared g_db helper. A graphic record's status value is the pid of a
' lay_cpt_item row. Its four link columns point at a height and endpoint row in lay_cpt_property,
' a column record in lay_Pole_param, a sloped-board record in lay_tipBoard_param and a group of
' name/value rows in lay_Param; 0 means no link. Edits never update rows in place: each Edit or
' Apend method reads the current links, writes fresh rows with ids from the max(pid)+1 helpers,
' and returns a new item pid while the old rows stay. Every query first clears g_db.SqlParameters
' and then adds values in placeholder order, so no other database call may run between those
' steps.
Imports CadLib
Imports CadLib.CadLibClass
Imports System.Math
Imports Func.ComponentMath
Imports CadLib.CadCore
Imports CadLib.Draw.DrawBaseClass
Imports CadLib.Draw
Imports SqlDB.Oracle
Imports Func.DBOperationClass
''' <summary>
''' All members are Shared and work through the shared g_db connection; the class keeps no state of
''' its own.
''' </summary>
Public Class LayParamClass
#Region "对照表"
    '插入    构件属性对照表
    Public Shared Sub Insertlay_cpt_item(ByVal pid As Integer, ByVal id1 As Integer, ByVal id2 As Integer, ByVal id3 As Integer, ByVal id4 As Integer)
        Dim strsql As String
        strsql = "insert into lay_cpt_item values (?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id1)
        g_db.SqlParameters.Add(id2)
        g_db.SqlParameters.Add(id3)
        g_db.SqlParameters.Add(id4)
        g_db.ExecSQLPara(strsql, True, "插入图层构件属性对照表")
    End Sub
#End Region
    ''' <summary>
    ''' Takes a flat array of triplets (flag, name, value), the layout that GetLayParam(pid,
    ''' Params()) produces, and inserts one lay_Param row per triplet under the same pid. Example:
    ''' {"1","a","90","0","b","5"} gives two rows, handled at i = 0 and i = 3. A Nothing array
    ''' writes nothing. The length must be a multiple of 3, or indexing past the end throws, and
    ''' CInt throws on a non-numeric flag.
    ''' </summary>
    Public Shared Sub Insertlay_Param(ByVal pid As Integer, ByVal params As String())
        If params Is Nothing Then
            Exit Sub
        End If
        Dim i As Integer
        Dim id As Integer
        Dim name As String
        Dim value As String
        For i = 0 To params.Length - 1 Step 3
            id = CInt(params(i))
            name = params(i + 1)
            value = params(i + 2)
            Insertlay_Param(pid, id, name, value)
        Next
    End Sub
    ''' <summary>
    ''' The placeholders receive pid, name, value and then the flag, so the flag is stored in the
    ''' last column even though it is passed second.
    ''' </summary>
    Public Shared Sub Insertlay_Param(ByVal pid As Integer, ByVal IsProper As Integer, ByVal name As String, ByVal value As String)
        Dim strsql As String
        strsql = "insert into lay_Param  " & _
                    "values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(value)
        g_db.SqlParameters.Add(IsProper)
        g_db.ExecSQLPara(strsql, True, "插入构件属性数据出错！")
    End Sub
    ''' <summary>
    ''' Same insert as the ten-argument Insertlay_cpt_property, but every value is optional, so
    ''' callers can leave out points and heights; omitted strings become "" and coordinates 0.
    ''' </summary>
    Public Shared Sub Insertlay_cpt_property1(ByVal pid As Integer, ByVal IsProper As Integer, Optional ByVal upheight1 As String = "", Optional ByVal upheight2 As String = "", Optional ByVal downheight As String = "", Optional ByVal zcdheight As String = "", Optional ByVal pt1x As Double = 0, Optional ByVal pt1y As Double = 0, Optional ByVal pt2x As Double = 0, Optional ByVal pt2y As Double = 0)
        Dim strsql As String
        ' Nothing strings are turned into "" so the row stores empty text; readers such as
        ' GetLayParam test for "" to decide when to load type defaults.
        If upheight1 Is Nothing Then
            upheight1 = ""
        End If
        If upheight2 Is Nothing Then
            upheight2 = ""
        End If
        If downheight Is Nothing Then
            downheight = ""
        End If
        If zcdheight Is Nothing Then
            zcdheight = ""
        End If
        ' Values are bound in table column order: pid, first point, first up height, second point,
        ' second up height, down height, support-point height, flag.
        strsql = "insert into  lay_cpt_property  " & _
                    "values(?,?,?,?,?,?,?,?,?,?)"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(pt1x)
        g_db.SqlParameters.Add(pt1y)
        g_db.SqlParameters.Add(upheight1)
        g_db.SqlParameters.Add(pt2x)
        g_db.SqlParameters.Add(pt2y)
        g_db.SqlParameters.Add(upheight2)
        g_db.SqlParameters.Add(downheight)
        g_db.SqlParameters.Add(zcdheight)
        g_db.SqlParameters.Add(IsProper)

        g_db.ExecSQLPara(strsql, True, "插入构件属性数据出错！")
        Return
    End Sub
#Region "构件属性数据表"
    ''' <summary>
    ''' Writes one lay_cpt_property row. The two points with their up heights describe a top that
    ''' can vary along the component, and CalHeight later interpolates between them. The flag tells
    ''' readers whether the stored heights apply (0) or whether type defaults take over (1).
    ''' </summary>
    Public Shared Sub Insertlay_cpt_property(ByVal pid As Integer, ByVal IsProper As Integer, ByVal upheight1 As String, ByVal upheight2 As String, ByVal downheight As String, ByVal zcdheight As String, ByVal pt1x As Double, ByVal pt1y As Double, ByVal pt2x As Double, ByVal pt2y As Double)
        Dim strsql As String
        ' Nothing becomes "", as in the optional overload, so later equality tests against "" work
        ' on every row.
        If upheight1 Is Nothing Then
            upheight1 = ""
        End If
        If upheight2 Is Nothing Then
            upheight2 = ""
        End If
        If downheight Is Nothing Then
            downheight = ""
        End If
        If zcdheight Is Nothing Then
            zcdheight = ""
        End If
        strsql = "insert into  lay_cpt_property  " & _
                    "values(?,?,?,?,?,?,?,?,?,?)"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(pt1x)
        g_db.SqlParameters.Add(pt1y)
        g_db.SqlParameters.Add(upheight1)
        g_db.SqlParameters.Add(pt2x)
        g_db.SqlParameters.Add(pt2y)
        g_db.SqlParameters.Add(upheight2)
        g_db.SqlParameters.Add(downheight)
        g_db.SqlParameters.Add(zcdheight)
        g_db.SqlParameters.Add(IsProper)

        g_db.ExecSQLPara(strsql, True, "插入构件属性数据出错！")
        Return
    End Sub
    ''' <summary>
    ''' Writes a property row with zero coordinates and empty heights; ApendLayParam() calls it with
    ''' flag 1, so readers later take heights from the type's defaults.
    ''' </summary>
    Public Shared Sub Insertlay_cpt_property(ByVal pid As Integer, ByVal IsProper As Integer)
        Dim strsql As String

        strsql = "insert into  lay_cpt_property  " & _
                    "values(?,?,?,?,?,?,?,?,?,?)"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(IsProper)

        g_db.ExecSQLPara(strsql, True, "插入构件属性数据出错！")
        Return
    End Sub
#End Region
    ''' <summary>
    ''' Unlike the other inserts this one lists its columns, so only the binding order must match
    ''' that list. Returns ExecSQLPara's success flag, which callers here ignore.
    ''' </summary>
    Public Shared Function Insertlay_tipBoard_Param(ByVal pid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Angle As Single, ByVal height As Double) As Boolean
        Dim strsql As String
        strsql = "insert into lay_tipBoard_param(pid,x1,y1,x2,y2,angle,height)values(?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(pt1.X)
        g_db.SqlParameters.Add(pt1.Y)
        g_db.SqlParameters.Add(pt2.X)
        g_db.SqlParameters.Add(pt2.Y)
        g_db.SqlParameters.Add(Angle)
        g_db.SqlParameters.Add(height)
        Return g_db.ExecSQLPara(strsql, True, "插入斜板对应的参数！")
    End Function
#Region "取"

    '取构件参数的ids
    Public Shared Function Getlay_cpt_itemIds(ByVal pid As Integer, ByRef id1 As Integer, ByRef id2 As Integer, ByRef id3 As Integer, ByRef id4 As Integer) As Boolean
        Dim query As DataSet = Nothing
        Dim strsql As String = "select id1 ,id2 ,id3,id4  from lay_cpt_item  where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara(strsql, query, "得构件对照表ids出错！") = False Then
            Return False
        End If
        If query.Tables(0).Rows.Count = 0 Then
            ' The DataSet is disposed on every exit path that has one; the same pattern repeats in
            ' the other readers.
            query.Dispose()
            query = Nothing
            Return False
        End If
        id1 = query.Tables(0).Rows(0).Item("id1")
        id2 = query.Tables(0).Rows(0).Item("id2")
        id3 = query.Tables(0).Rows(0).Item("id3")
        id4 = query.Tables(0).Rows(0).Item("id4")
        query.Dispose()
        query = Nothing
        Return True
    End Function

    '得到构件信息
    Public Shared Function Getlay_cpt_property(ByVal pid As Integer, ByRef pt1 As PointDouble, ByRef upHeight1 As String, ByRef pt2 As PointDouble, ByRef upheight2 As String, ByRef downHeight As String, ByRef zcdheight As String, ByRef IsProper As Integer) As Boolean
        Dim query As DataSet = Nothing
        Dim strsql As String = "select pt1x ,pt1y ,UpHeight1,pt2x,pt2y, upheight2 , DownHeight,zcdHeight, IsProper from lay_cpt_property  where pid=?  "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara(strsql, query, "得图层属性出错！") = False Then
            Return False
        End If
        If query.Tables(0).Rows.Count = 0 Then
            query.Dispose()
            query = Nothing
            Return False
        End If
        pt1.X = query.Tables(0).Rows(0).Item("pt1x")
        pt1.Y = query.Tables(0).Rows(0).Item("pt1y")
        upHeight1 = query.Tables(0).Rows(0).Item("upHeight1")

        pt2.X = query.Tables(0).Rows(0).Item("pt2x")
        pt2.Y = query.Tables(0).Rows(0).Item("pt2y")
        upheight2 = query.Tables(0).Rows(0).Item("upheight2")
        ' An empty second up height falls back to the first, so a level component reads with equal
        ' heights at both ends: upheight1 "3000" and upheight2 "" give "3000" for both.
        If upheight2 = "" Then
            upheight2 = upHeight1
        End If
        downHeight = query.Tables(0).Rows(0).Item("DownHeight")
        zcdheight = query.Tables(0).Rows(0).Item("zcdHeight")
        IsProper = query.Tables(0).Rows(0).Item("isProper")
        query.Dispose()
        query = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Reads a column record: its position, its rotation and the jxAng value that EditJXLayParam
    ''' uses when it mirrors. Unlike the other readers, a missing row shows a message box before
    ''' returning False.
    ''' </summary>
    Public Shared Function GetLay_pole_param(ByVal pid As Integer, ByRef x As Double, ByRef y As Double, ByRef EddyAng As Double, ByRef jxAng As Double) As Boolean
        Dim getdb As DataSet = Nothing
        Dim strsql As String = "select ptx ,pty ,rotate ,jxang from lay_pole_Param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara(strsql, getdb, "查询柱信息出错！") = False Then
            Return False
        End If
        If getdb.Tables(0).Rows.Count = 0 Then
            MsgBox("得不到这样的柱信息！")
            getdb.Dispose()
            getdb = Nothing
            Return False
        End If
        x = getdb.Tables(0).Rows(0).Item("ptx")
        y = getdb.Tables(0).Rows(0).Item("pty")
        EddyAng = getdb.Tables(0).Rows(0).Item("rotate")
        jxAng = getdb.Tables(0).Rows(0).Item("jxAng")
        getdb.Dispose()
        getdb = Nothing
        Return True
    End Function


    ''' <summary>
    ''' Positional insert of a column record: pid, x, y, rotation, jxAng.
    ''' </summary>
    Public Shared Sub Insertlay_pole_param(ByVal pid As Integer, ByVal ptx As Double, ByVal pty As Double, ByVal rotate As Double, ByVal jxAng As Double)
        Dim strsql As String = Nothing
        strsql = "insert into lay_pole_Param values(?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(ptx)
        g_db.SqlParameters.Add(pty)
        g_db.SqlParameters.Add(rotate)
        g_db.SqlParameters.Add(jxAng)
        g_db.ExecSQLPara(strsql, True, "新增柱信息出错！")
        Return
    End Sub
    '得到构件信息
    Public Shared Function GetLay_cpt_tipboard_param(ByVal pid As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef angle As Double, ByRef height As Double) As Boolean
        Dim query As DataSet = Nothing
        Dim strsql As String = "select x1,y1,x2,y2,angle ,height from lay_tipBoard_param  where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)

        If g_db.QueryInterfacePara(strsql, query, "得图层属性出错！") = False Then
            Return False
        End If
        If query.Tables(0).Rows.Count = 0 Then
            query.Dispose()
            query = Nothing
            Return False
        End If
        x1 = query.Tables(0).Rows(0).Item("x1")
        y1 = query.Tables(0).Rows(0).Item("y1")
        x2 = query.Tables(0).Rows(0).Item("x2")
        y2 = query.Tables(0).Rows(0).Item("y2")
        angle = query.Tables(0).Rows(0).Item("angle")
        height = query.Tables(0).Rows(0).Item("height")
        query.Dispose()
        query = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Gives the sloped-board geometry of a graphic when it has such a record; otherwise it gives
    ''' only a height for the top of the component. Returns False only when the graphic's item row
    ''' cannot be read or its linked sloped-board record is missing.
    ''' </summary>
    Public Shared Function GetTipBaordParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByRef angle As Double, ByRef height As Double) As Boolean
        Dim icptid As Integer
        Dim id2 As Integer, id3 As Integer, id4 As Integer
        Dim graphy As New GraphyRec
        CadObj.GetRecByfid(fno, fid, graphy)
        icptid = 0
        id2 = 0
        id3 = 0
        id4 = 0
        ' This call passes id3 before id2, so local id2 receives the item's third column, the
        ' sloped-board link, and id3 receives the column link; the test below branches on the
        ' sloped-board link.
        If Getlay_cpt_itemIds(graphy.status, icptid, id3, id2, id4) = False Then
            Return False
        End If
        ' With no sloped-board record, the angle is set to 0 and pt1 and pt2 are left as passed.
        ' The height comes from the property row's up height, from the type default when the flag
        ' is 1, or from the floor height when the text is not numeric.
        If id2 = 0 Then
            angle = 0
            Dim uplayerText As String = ""
            Dim downHeight As String = ""
            Dim isproper As Integer = 0
            ' uplayerText is passed for both up-height outputs, so it ends up holding the value
            ' written last, the second up height after its fallback. The property read's own
            ' success is not used here.
            Getlay_cpt_property(icptid, Nothing, uplayerText, Nothing, uplayerText, downHeight, Nothing, isproper)
            ' Flag 1 means the row carries no heights of its own, so the top elevation is read
            ' from the component type's defaults. The pile-cap foundation class uses its
            ' foundation-top parameter instead of the floor-top one.
            If isproper = 1 Then
                Dim typeclass As String
                typeclass = GetClassName(graphy.type)
                If typeclass = "满堂基础(桩承台)" Then
                    uplayerText = GetInsProperPapram(graphy.type, "基础顶绝对标高(mm)")
                Else
                    uplayerText = GetInsProperPapram(graphy.type, "楼层 顶标高(mm)")
                End If
            End If
            ' Empty or non-numeric text falls back to the floor height of the layer that this
            ' drawing's paper belongs to.
            If IsNumeric(uplayerText) = False Then
                Dim layer As Integer
                Dim pn As Integer
                pn = CInt(fno / 10000)
                layer = PaperClass.Getlayerfrom(LayerObjectClass.GetPaperIdByFno(fno))
                height = PaperClass.GetFloorHeight(layer)
            Else
                ' CInt rounds half to even, so "3000.5" becomes 3000 and "3000.6" becomes 3001.
                height = CInt(uplayerText)
            End If
            Return True
        End If
        ' Otherwise the sloped-board record supplies both endpoints, the angle and the height.
        If GetLay_cpt_tipboard_param(id2, pt1.X, pt1.Y, pt2.X, pt2.Y, angle, height) = False Then
            Return False
        End If
        Return True
    End Function
    '编辑构件信息
    Public Shared Function EditLayParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal Pt As PointDouble, ByVal Rotate As Double) As Integer
        Dim id4 As Integer, id2 As Integer, id3 As Integer, id1 As Integer
        Dim graphy As New GraphyRec
        Dim GraphObj As GraphicsBlock
        GraphObj = CadObj.GetObjValue(fno, fid, graphy)
        id1 = 0
        id2 = 0
        id3 = 0
        id4 = 0
        If Getlay_cpt_itemIds(graphy.status, id1, id2, id3, id4) = False Then
            Return 0
        End If
        Dim pt1 As PointDouble
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim downheight As String = ""
        Dim zcdheight As String = ""
        Dim tmppt1 As New PointDouble
        Dim tmppt2 As New PointDouble
        Dim isproper As Integer = 0
        ' Property points are rotated only when the first point is set, so a record without points
        ' is copied without points.
        If id1 <> 0 Then
            If Getlay_cpt_property(id1, tmppt1, upheight1, tmppt2, upheight2, downheight, zcdheight, isproper) = False Then
                Return 0
            End If
            If ComponentMath.IsPtDblNothing(tmppt1) = False Then  '为空的话表示
                Dim pt11, pt22 As New PointDouble
                GraphObj.GetBegEndPoint(pt11, pt22)
                ComponentMath.RotatePoint(tmppt1, Rotate, Pt)
                ComponentMath.RotatePoint(tmppt2, Rotate, Pt)
            End If

        End If
        ' A column's position is rotated, and at insert time its own rotation angle grows by
        ' Rotate while jxAng is copied unchanged; a stored rotation of 30 with Rotate 90 is stored
        ' as 120.
        Dim pole_Rotate As Double
        Dim pole_jxAng As Double
        pt1 = New PointDouble
        pole_Rotate = 0
        pole_jxAng = 0
        If id2 <> 0 Then
            If GetLay_pole_param(id2, pt1.X, pt1.Y, pole_Rotate, pole_jxAng) = False Then
                Return 0
            End If
            ComponentMath.RotatePoint(pt1, Rotate, Pt)
        Else
            id2 = 0
        End If
        Dim tipangle As Double
        Dim tipheight As Double
        Dim tippt1 As PointDouble
        Dim tippt2 As PointDouble
        tippt1 = New PointDouble
        tippt2 = New PointDouble
        tipangle = 0
        tipheight = 0
        ' The sloped-board endpoints are rotated; its angle and height are copied unchanged.
        If id3 <> 0 Then
            If GetLay_cpt_tipboard_param(id3, tippt1.X, tippt1.Y, tippt2.X, tippt2.Y, tipangle, tipheight) = False Then
                Return 0
            End If
            ComponentMath.RotatePoint(tippt1, Rotate, Pt)
            ComponentMath.RotatePoint(tippt2, Rotate, Pt)
        Else
            id3 = 0
        End If
        ' The property row is always written, even when id1 was 0; it then holds empty heights,
        ' default points and flag 0.
        Dim newpid As Integer = GetLay_cpt_propertyNextId()
        Insertlay_cpt_property(newpid, isproper, upheight1, upheight2, downheight, zcdheight, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        Dim newid2 As Integer = 0
        If id2 <> 0 Then
            newid2 = GetLay_Pole_paramNextId()
            Insertlay_pole_param(newid2, pt1.X, pt1.Y, pole_Rotate + Rotate, pole_jxAng)
        Else
            newid2 = 0
        End If
        Dim newid3 As Integer = 0
        If id3 <> 0 Then
            newid3 = Getlay_tipBoard_paramNextId()
            Insertlay_tipBoard_Param(newid3, tippt1, tippt2, tipangle, tipheight)
        Else
            id3 = 0
        End If
        ' By default the new item shares the original's parameter group; it gets its own group
        ' only when the direction entry can be rotated.
        Dim newid4 As Integer = id4
        '朝向
        If id4 <> 0 Then
            Dim fx As String = ""
            Getlay_Param(id4, "方向", fx)
            If IsNumeric(fx) Then
                ' The string is converted to Double implicitly for the addition, which IsNumeric
                ' above has made sure will succeed.
                Dim fx1 As Double = fx + Rotate
                newid4 = GetLay_ParamNextId()
                Insertlay_Param(newid4, 1, "方向", CTDbl(fx1))
            End If
        End If
        Dim newid1 As Integer
        ' The item row is written last, after every record it links to exists, and its pid is
        ' returned.
        newid1 = GetLay_cpt_itemNextId()
        Insertlay_cpt_item(newid1, newpid, newid2, newid3, newid4)
        Return newid1
    End Function

    '编辑构件信息并延伸
    Public Shared Function EditLayParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal Offlen As Double, ByVal Angle As Double) As Integer
        Dim id4 As Integer, id2 As Integer, id3 As Integer, id1 As Integer
        Dim graphy As New GraphyRec
        Dim GraphObj As GraphicsBlock
        GraphObj = CadObj.GetObjValue(fno, fid, graphy)
        id1 = 0
        id2 = 0
        id3 = 0
        id4 = 0
        If Getlay_cpt_itemIds(graphy.status, id1, id2, id3, id4) = False Then
            Return 0
        End If
        Dim pt1 As PointDouble
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim downheight As String = ""
        Dim zcdheight As String = ""
        Dim tmppt1 As New PointDouble
        Dim tmppt2 As New PointDouble
        Dim isproper As Integer = 0
        If id1 <> 0 Then
            If Getlay_cpt_property(id1, tmppt1, upheight1, tmppt2, upheight2, downheight, zcdheight, isproper) = False Then
                Return 0
            End If
            ' As in the rotating overload, points are moved only when the first property point is
            ' set.
            If ComponentMath.IsPtDblNothing(tmppt1) = False Then  '为空的话表示
                Dim pt11, pt22 As New PointDouble
                GraphObj.GetBegEndPoint(pt11, pt22)
                tmppt1 = ComponentMath.GetExtendPt(tmppt1, Angle, Offlen)
                tmppt2 = ComponentMath.GetExtendPt(tmppt2, Angle, Offlen)
            End If

        End If
        Dim pole_Rotate As Double
        Dim pole_jxAng As Double
        pt1 = New PointDouble
        pole_Rotate = 0
        pole_jxAng = 0
        If id2 <> 0 Then
            If GetLay_pole_param(id2, pt1.X, pt1.Y, pole_Rotate, pole_jxAng) = False Then
                Return 0
            End If

            pt1 = ComponentMath.GetExtendPt(pt1, Angle, Offlen)

        Else
            id2 = 0
        End If
        Dim tipangle As Double
        Dim tipheight As Double
        Dim tippt1 As PointDouble
        Dim tippt2 As PointDouble
        tippt1 = New PointDouble
        tippt2 = New PointDouble
        tipangle = 0
        tipheight = 0
        If id3 <> 0 Then
            If GetLay_cpt_tipboard_param(id3, tippt1.X, tippt1.Y, tippt2.X, tippt2.Y, tipangle, tipheight) = False Then
                Return 0
            End If
            tippt1 = ComponentMath.GetExtendPt(tippt1, Angle, Offlen)
            tippt2 = ComponentMath.GetExtendPt(tippt2, Angle, Offlen)
        Else
            id3 = 0
        End If
        Dim newpid As Integer = GetLay_cpt_propertyNextId()
        ' The property row is written whether or not id1 was 0, so the new item always has a
        ' property link.
        Insertlay_cpt_property(newpid, isproper, upheight1, upheight2, downheight, zcdheight, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        Dim newid2 As Integer = 0
        If id2 <> 0 Then
            newid2 = GetLay_Pole_paramNextId()
            Insertlay_pole_param(newid2, pt1.X, pt1.Y, pole_Rotate, pole_jxAng)
        Else
            newid2 = 0
        End If
        Dim newid3 As Integer = 0
        If id3 <> 0 Then
            newid3 = Getlay_tipBoard_paramNextId()
            Insertlay_tipBoard_Param(newid3, tippt1, tippt2, tipangle, tipheight)
        Else
            id3 = 0
        End If
        ' The original parameter group id is reused as is; no lay_Param rows are written.
        Dim newid4 As Integer = id4
        Dim newid1 As Integer
        newid1 = GetLay_cpt_itemNextId()
        Insertlay_cpt_item(newid1, newpid, newid2, newid3, newid4)
        Return newid1
    End Function


    '编辑对角线构件信息并按照对角线旋转
    Public Shared Function EditJXLayParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal jxpt1 As PointDouble, ByVal jxpt2 As PointDouble) As Integer
        Dim id4 As Integer, id2 As Integer, id3 As Integer, id1 As Integer
        Dim graphy As New GraphyRec
        Dim GraphObj As GraphicsBlock
        GraphObj = CadObj.GetObjValue(fno, fid, graphy)
        id1 = 0
        id2 = 0
        id3 = 0
        id4 = 0
        If Getlay_cpt_itemIds(graphy.status, id1, id2, id3, id4) = False Then
            Return 0
        End If
        Dim pt1 As PointDouble
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim downheight As String = ""
        Dim zcdheight As String = ""
        Dim tmppt1 As New PointDouble
        Dim tmppt2 As New PointDouble
        Dim isproper As Integer = 0

        If id1 <> 0 Then
            If Getlay_cpt_property(id1, tmppt1, upheight1, tmppt2, upheight2, downheight, zcdheight, isproper) = False Then
                Return 0
            End If
            ' Points are mapped only when the first property point is set, so a record without
            ' points stays without points.
            If ComponentMath.IsPtDblNothing(tmppt1) = False Then  '为空的话表示
                Dim pt11, pt22 As New PointDouble
                GraphObj.GetBegEndPoint(pt11, pt22)
                tmppt1 = ComponentMath.GetJXPt(jxpt1, jxpt2, tmppt1)
                tmppt2 = ComponentMath.GetJXPt(jxpt1, jxpt2, tmppt2)
            End If

        End If
        Dim pole_Rotate As Double
        Dim pole_jxAng As Double
        pt1 = New PointDouble
        pole_Rotate = 0
        pole_jxAng = 0
        If id2 <> 0 Then
            If GetLay_pole_param(id2, pt1.X, pt1.Y, pole_Rotate, pole_jxAng) = False Then
                Return 0
            End If

            pt1 = ComponentMath.GetJXPt(jxpt1, jxpt2, pt1)

        Else
            id2 = 0
        End If
        Dim tipangle As Double
        Dim tipheight As Double
        Dim tippt1 As PointDouble
        Dim tippt2 As PointDouble
        tippt1 = New PointDouble
        tippt2 = New PointDouble
        tipangle = 0
        tipheight = 0
        If id3 <> 0 Then
            If GetLay_cpt_tipboard_param(id3, tippt1.X, tippt1.Y, tippt2.X, tippt2.Y, tipangle, tipheight) = False Then
                Return 0
            End If
            tippt1 = ComponentMath.GetJXPt(jxpt1, jxpt2, tippt1)
            tippt2 = ComponentMath.GetJXPt(jxpt1, jxpt2, tippt2)
        Else
            id3 = 0
        End If
        Dim newpid As Integer = GetLay_cpt_propertyNextId()
        Insertlay_cpt_property(newpid, isproper, upheight1, upheight2, downheight, zcdheight, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        Dim newid2 As Integer = 0
        If id2 <> 0 Then
            newid2 = GetLay_Pole_paramNextId()
            ' A jxAng other than -1 means the column already holds a mirror line, so the rotation
            ' is first mirrored back across it and then across the new line, using the angle
            ' mirror rule 2a − r. Example: rotation 30, stored jxAng 45 and a line at 90 give 60
            ' and then 120, and jxAng becomes -1.
            If pole_jxAng <> -1 Then
                pole_Rotate = pole_jxAng * 2 - pole_Rotate  '适用于角度的互补
                Dim linejx As Double
                linejx = ComponentMath.GetLineAngle(jxpt1, jxpt2)
                pole_Rotate = linejx * 2 - pole_Rotate '适用于任意角度的
                pole_jxAng = -1
            Else
                pole_jxAng = ComponentMath.GetLineAngle(jxpt1, jxpt2)
                If pole_jxAng >= 180 Then pole_jxAng = pole_jxAng - 180
            End If
            Insertlay_pole_param(newid2, pt1.X, pt1.Y, pole_Rotate, pole_jxAng)
        Else
            newid2 = 0
        End If
        Dim newid3 As Integer = 0
        If id3 <> 0 Then
            newid3 = Getlay_tipBoard_paramNextId()
            Insertlay_tipBoard_Param(newid3, tippt1, tippt2, tipangle, tipheight)
        Else
            id3 = 0
        End If
        ' The fourth link is carried over unchanged, so the new and old items share one parameter
        ' group.
        Dim newid4 As Integer = id4
        Dim newid1 As Integer
        newid1 = GetLay_cpt_itemNextId()
        Insertlay_cpt_item(newid1, newpid, newid2, newid3, newid4)
        Return newid1
    End Function

    ''' <summary>
    '''检查这个图元
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <returns>0为正常 1为缺失 2为异常</returns>
    ''' <remarks></remarks>
    Public Shared Function GetProperType(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim icptid As Integer
        Dim id2 As Integer, id3 As Integer, id4 As Integer
        Dim graphy As New GraphyRec
        CadObj.GetRecByfid(fno, fid, graphy)
        icptid = 0
        id2 = 0
        id3 = 0
        id4 = 0
        If Getlay_cpt_itemIds(graphy.status, icptid, id2, id3, id4) = False Then
            Return 3
        End If
        Dim isproper As Integer
        isproper = 0
        Dim pt1 As New PointDouble
        pt1 = Nothing
        ' Only the first point and the flag are kept; the Nothing literals discard the other
        ' outputs.
        If Getlay_cpt_property(icptid, pt1, Nothing, Nothing, Nothing, Nothing, Nothing, isproper) = False Then
            Return 3
        End If
        '参数是否正常
        If isproper = 1 Then
            Return 0
        End If

        If IsPtDblNothing(pt1) Then
            Return 1
        Else
            Return 2
        End If

    End Function
    ''' <summary>
    '''检查这个图元
    ''' </summary>
    ''' <param name="id">Lay_cpt_item的pid</param>
    ''' <returns>0为正常 1为缺失 2为异常</returns>
    ''' <remarks></remarks>
    Public Shared Function GetProperType(ByVal id As Integer) As Integer
        Dim icptid As Integer = 0
        Dim id2 As Integer, id3 As Integer, id4 As Integer
        If Getlay_cpt_itemIds(id, icptid, id2, id3, id4) = False Then
            Return 3
        End If
        Dim isproper As Integer
        isproper = 0
        Dim pt1 As New PointDouble
        pt1 = Nothing
        If Getlay_cpt_property(icptid, pt1, Nothing, Nothing, Nothing, Nothing, Nothing, isproper) = False Then
            Return 3
        End If
        '参数是否正常
        If isproper = 1 Then
            Return 0
        End If

        If IsPtDblNothing(pt1) Then
            Return 1
        Else
            Return 2
        End If

    End Function
    '构件的详细信息
    Public Shared Function EditLayParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal Pt1 As PointDouble, ByVal pt2 As PointDouble) As Integer
        Dim IsProper As Integer
        IsProper = GetProperType(CadObj, fno, fid)
        If IsProper = 0 Then
            Dim newItemid As Integer
            Dim newPid As Integer

            newItemid = GetLay_cpt_itemNextId()
            newPid = GetLay_cpt_propertyNextId()
            Dim newparam4 As Integer = 0
            Dim graphy As New GraphyRec
            CadObj.GetRecByfid(fno, fid, graphy)
            ' The literal zeros discard the first three links; only the fourth column lands in
            ' newparam4.
            If Getlay_cpt_itemIds(graphy.status, 0, 0, 0, newparam4) = False Then
                Return 0
            End If
            Insertlay_cpt_item(newItemid, newPid, 0, 0, newparam4)
            ' The copy keeps flag 1 with no heights of its own, so type defaults still apply.
            Insertlay_cpt_property(newPid, 1, Nothing, Nothing, Nothing, Nothing, 0, 0, 0, 0)
            Return newItemid
        End If
        ' Flag 0 without points: the new row is level, with the first up height stored at both
        ' ends and zero points.
        If IsProper = 1 Then
            Dim graphy As New GraphyRec
            CadObj.GetRecByfid(fno, fid, graphy)
            Dim id1 As Integer = 0
            Dim id2 As Integer = 0
            If Getlay_cpt_itemIds(graphy.status, id1, 0, 0, id2) = False Then
                Return 0
            End If
            Dim upheight As String = ""
            Dim downheight As String = ""
            Dim zcdheight As String = ""

            If Getlay_cpt_property(id1, Nothing, upheight, Nothing, Nothing, downheight, zcdheight, 0) = False Then
                Return 0
            End If

            Dim newid1 As Integer
            Dim newid2 As Integer
            newid1 = GetLay_cpt_itemNextId()
            newid2 = GetLay_cpt_propertyNextId()

            Insertlay_cpt_item(newid1, newid2, 0, 0, id2)
            Insertlay_cpt_property(newid2, 0, upheight, upheight, downheight, zcdheight, 0, 0, 0, 0)
            Return newid1
        End If
        ' Flag 0 with points: heights at Pt1 and pt2 are derived from the stored sloped top, and
        ' the new row spans the segment from Pt1 to pt2.
        If IsProper = 2 Then
            Dim GraphObj As GraphicsBlock = Nothing
            Dim graphy As New GraphyRec
            GraphObj = CadObj.GetObjValue(fno, fid, graphy)
            Dim id1 As Integer = 0
            Dim id2 As Integer = 0
            If Getlay_cpt_itemIds(graphy.status, id1, 0, 0, id2) = False Then
                Return 0
            End If
            Dim tmppt1, tmppt2 As PointDouble
            tmppt1 = New PointDouble
            tmppt2 = New PointDouble
            Dim upheight1 As String = ""
            Dim upheight2 As String = ""
            Dim downheight As String = ""
            Dim oldlaysetH As String = ""
            If Getlay_cpt_property(id1, tmppt1, upheight1, tmppt2, upheight2, downheight, oldlaysetH, 0) = False Then
                Return 0
            End If
            Dim tmpholayer As String
            Dim tmpheight As String
            Dim orgPt As PointDouble
            ' When Pt1 coincides with a stored endpoint, it takes that endpoint's height and only
            ' pt2 is interpolated. Otherwise Pt1 is interpolated and pt2 takes the stored second
            ' up height.
            If IsSamePoint(Pt1, tmppt1) Or IsSamePoint(Pt1, tmppt2) Then
                If IsSamePoint(Pt1, tmppt1) Then
                    tmpholayer = upheight1
                Else
                    tmpholayer = upheight2
                End If
                ' Polylines interpolate between the stored points. Other shapes interpolate
                ' between their own begin and end points, and CalHeight also receives an origin
                ' taken from the shape's bounding rectangle.
                If TypeOf GraphObj Is PolyLineBlock Then
                    tmpheight = CalHeight(tmppt1, upheight1, tmppt2, upheight2, pt2)
                Else
                    orgPt = GetOriginPtByMbr(GraphObj.DblMbr)
                    Dim pt11, pt22 As New PointDouble
                    GraphObj.GetBegEndPoint(pt11, pt22)
                    tmpheight = CalHeight(pt11, upheight1, pt22, upheight2, pt2, orgPt)
                End If
            Else
                If TypeOf GraphObj Is PolyLineBlock Then
                    tmpholayer = CalHeight(tmppt1, upheight1, tmppt2, upheight2, Pt1)
                Else
                    orgPt = GetOriginPtByMbr(GraphObj.DblMbr)
                    Dim pt11, pt22 As New PointDouble
                    GraphObj.GetBegEndPoint(pt11, pt22)
                    tmpholayer = CalHeight(pt11, upheight1, pt22, upheight2, Pt1, orgPt)
                End If
                tmpheight = upheight2
            End If
            Dim newid1, newid2 As Integer

            newid1 = GetLay_cpt_itemNextId()
            newid2 = GetLay_cpt_propertyNextId()

            Insertlay_cpt_item(newid1, newid2, 0, 0, id2)
            ' The new row stores Pt1 and pt2 as its endpoints, so later interpolation runs over
            ' the new segment; the support-point height is carried over unchanged.
            Insertlay_cpt_property(newid2, 0, tmpholayer, tmpheight, downheight, oldlaysetH, Pt1.X, Pt1.Y, pt2.X, pt2.Y)
            Return newid1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Creates an item that reuses the current property row, so both items then share it, along
    ''' with the fourth-column parameter group, and drops the column and sloped-board links. If the
    ''' lookup finds no row, oldid1 and id2 stay 0 and the new item links nothing.
    ''' </summary>
    Public Shared Function EditLayParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim newid As Integer
        Dim oldid1, id2, id3, id4 As Integer
        Dim graphy As New GraphyRec
        CadObj.GetRecByfid(fno, fid, graphy)
        oldid1 = 0
        id2 = 0
        id3 = 0
        id4 = 0
        ' Because of the argument order, id2 here receives the fourth column.
        Getlay_cpt_itemIds(graphy.status, oldid1, id3, id4, id2)

        newid = GetLay_cpt_itemNextId()

        Insertlay_cpt_item(newid, oldid1, 0, 0, id2)
        Return newid

    End Function
    ''' <summary>
    ''' Writes a new property row from the given values and keeps all three other links of the
    ''' current item; if the lookup finds nothing, those links are 0.
    ''' </summary>
    Public Shared Function EditLayParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal upheight1 As String, ByVal pt1 As pointdouble, ByVal upheight2 As String, ByVal pt2 As PointDouble, ByVal downheight As String, ByVal zcdHeight As String, ByVal IsProper As Integer) As Integer
        Dim newid1, newid2 As Integer
        Dim oldid1, id2, id3, id4 As Integer
        Dim graphy As New GraphyRec
        CadObj.GetRecByfid(fno, fid, graphy)
        oldid1 = 0
        id2 = 0
        id3 = 0
        id4 = 0
        Getlay_cpt_itemIds(graphy.status, oldid1, id2, id3, id4)
        newid1 = GetLay_cpt_itemNextId()
        newid2 = GetLay_cpt_propertyNextId()
        Insertlay_cpt_item(newid1, newid2, id2, id3, id4)
        Insertlay_cpt_property(newid2, IsProper, upheight1, upheight2, downheight, zcdHeight, pt1.X, pt1.Y, pt2.X, pt2.Y)
        Return newid1
    End Function

    '柱参数编辑
    Public Shared Function EditPoleParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal ptx As Double, ByVal pty As Double, ByVal eddy As Double, ByVal jxAng As Double) As Integer
        Dim newid1, newid2 As Integer
        Dim oldid1, oldid2 As Integer
        Dim graphy As New GraphyRec
        CadObj.GetRecByfid(fno, fid, graphy)
        oldid2 = 0
        oldid1 = 0
        Dim id3, id4 As Integer
        If Getlay_cpt_itemIds(graphy.status, oldid1, id3, id4, oldid2) = False Then
            Return 0
        End If
        newid1 = GetLay_cpt_itemNextId()
        newid2 = GetLay_Pole_paramNextId()
        Insertlay_cpt_item(newid1, oldid1, newid2, 0, oldid2)
        Insertlay_pole_param(newid2, ptx, pty, eddy, jxAng)
        Return newid1
    End Function
    ''' <summary>
    ''' Reads the column record linked from a graphic's item; id2 receives the second column here.
    ''' The result depends on the column query alone: a missing item leaves id2 at 0, and the query
    ''' then runs with pid 0.
    ''' </summary>
    Public Shared Function GetPoleParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef ptx As Double, ByRef pty As Double, ByRef eddy As Double, ByRef jxAng As Double) As Boolean
        Dim graphy As New GraphyRec
        CadObj.GetRecByfid(fno, fid, graphy)
        Dim id2 As Integer = 0
        Dim id1 As Integer = 0
        Dim id3, id4 As Integer
        Getlay_cpt_itemIds(graphy.status, id1, id2, id3, id4)
        If GetLay_pole_param(id2, ptx, pty, eddy, jxAng) = False Then
            Return False
        End If
        Return True
    End Function

    '附加柱参数
    Public Shared Function ApendPoleParam(ByVal ptx As Double, ByVal pty As Double, ByVal eddy As Double, ByVal jxAng As Double) As Integer
        Dim ItemId As Integer
        Dim PropertyId As Integer
        Dim PoleParam As Integer
        ItemId = GetLay_cpt_itemNextId()
        PropertyId = GetLay_cpt_propertyNextId()
        PoleParam = GetLay_Pole_paramNextId()
        Insertlay_cpt_item(ItemId, PropertyId, PoleParam, 0, 0)
        Insertlay_cpt_property(PropertyId, 1, Nothing, Nothing, Nothing, Nothing, 0, 0, 0, 0)
        Insertlay_pole_param(PoleParam, ptx, pty, eddy, jxAng)
        Return ItemId
    End Function

    '附加斜板数据
    Public Shared Function ApendTipBoardPapram(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal angle As Double, ByVal height As Integer) As Integer
        Dim newid1, newid2 As Integer
        Dim oldid1, oldid3 As Integer
        Dim graphy As New GraphyRec
        CadObj.GetRecByfid(fno, fid, graphy)
        oldid3 = 0
        oldid1 = 0
        Dim id3, id4 As Integer
        If Getlay_cpt_itemIds(graphy.status, oldid1, id3, id4, oldid3) = False Then
            Return 0
        End If
        newid1 = GetLay_cpt_itemNextId()
        newid2 = Getlay_tipBoard_paramNextId()
        Insertlay_cpt_item(newid1, oldid1, 0, newid2, oldid3)
        Insertlay_tipBoard_Param(newid2, pt1, pt2, angle, height)
        Return newid1
    End Function


    ''' <summary>
    ''' Creates an item whose property row has flag 1 and no heights, so readers fall back to type
    ''' defaults.
    ''' </summary>
    Public Shared Function ApendLayParam() As Integer
        Dim id As Integer
        Dim id_1 As Integer
        id = GetLay_cpt_itemNextId()
        id_1 = GetLay_cpt_propertyNextId()
        Insertlay_cpt_item(id, id_1, 0, 0, 0)
        Insertlay_cpt_property(id_1, 1)
        Return id
    End Function
    ''' <summary>
    ''' Creates a level item: flag 0, the same up height at both ends, zero points.
    ''' </summary>
    Public Shared Function ApendLayParam(ByVal upheight As String, ByVal downdheight As String, ByVal zcdheight As String) As Integer
        Dim id As Integer
        Dim id_1 As Integer
        id = GetLay_cpt_itemNextId()
        id_1 = GetLay_cpt_propertyNextId()
        Insertlay_cpt_item(id, id_1, 0, 0, 0)
        Insertlay_cpt_property(id_1, 0, upheight, upheight, downdheight, zcdheight, 0, 0, 0, 0)
        Return id
    End Function

    ''' <summary>
    ''' Creates an item from fully specified heights, endpoints and flag, with no other links.
    ''' </summary>
    Public Shared Function ApendLayParam(ByVal upheight1 As String, ByVal pt1 As pointdouble, ByVal upheight2 As String, ByVal pt2 As PointDouble, ByVal downheight As String, ByVal zcdHeight As String, ByVal IsProper As Integer) As Integer
        Dim id As Integer
        Dim id_1 As Integer
        id = GetLay_cpt_itemNextId()
        id_1 = GetLay_cpt_propertyNextId()
        Insertlay_cpt_item(id, id_1, 0, 0, 0)
        Insertlay_cpt_property(id_1, IsProper, upheight1, upheight2, downheight, zcdHeight, pt1.X, pt1.Y, pt2.X, pt2.Y)
        Return id
    End Function
    ''' <summary>
    ''' Uses the graphic record's status as the item pid and its type for default heights, and
    ''' passes both to the id-based overload.
    ''' </summary>
    Public Shared Function GetLayParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef upheight As String, ByRef downheight As String, ByRef zcdHeight As String) As Boolean
        Dim ItemId As Integer
        Dim graphy As New GraphyRec

        CadObj.GetRecByfid(fno, fid, graphy)
        ItemId = graphy.status
        Return GetLayParam(ItemId, graphy.type, upheight, downheight, zcdHeight)
    End Function


    ''' <summary>
    ''' Returns the group's rows as flat triplets (flag, name, value), matching Insertlay_Param's
    ''' input. The first row creates three slots with ReDim Params(2); each later row grows the
    ''' array by three, so two rows give length 6. Returns False when the query yields no DataSet or
    ''' no rows, with Params left as Nothing.
    ''' </summary>
    Public Shared Function GetLayParam(ByVal pid As Integer, ByRef Params() As String) As Boolean
        Params = Nothing
        Dim query As DataSet = Nothing
        Dim layparam As Boolean
        Dim strsql As String = "select * from lay_Param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.QueryInterfacePara(strsql, query, "")

        If query Is Nothing Then
            Return False
        End If
        Dim i As Integer
        If query.Tables(0).Rows.Count > 0 Then
            For i = 0 To query.Tables(0).Rows.Count - 1
                If Params Is Nothing Then
                    ReDim Params(2)
                Else
                    ReDim Preserve Params(Params.Length + 2)
                End If
                Params(Params.Length - 3) = query.Tables(0).Rows(i).Item("isProper")
                Params(Params.Length - 2) = query.Tables(0).Rows(i).Item("name")
                Params(Params.Length - 1) = query.Tables(0).Rows(i).Item("Value")
            Next
            layparam = True
        End If

        Return layparam
    End Function
    ''' <summary>
    ''' Returns the group's rows as three-element arrays in a Collection keyed by name, so callers
    ''' can look up a parameter by name. A second row with the same name makes Collection.Add raise
    ''' an error. Returns False for no DataSet or no rows, but Param is always a new Collection.
    ''' </summary>
    Public Shared Function GetLayParam(ByVal pid As Integer, ByRef Param As Collection) As Boolean
        Param = New Collection
        Dim query As DataSet = Nothing
        Dim layparam As Boolean
        Dim strsql As String = "select * from lay_Param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.QueryInterfacePara(strsql, query, "")

        If query Is Nothing Then
            Return False
        End If
        Dim i As Integer
        Dim ps As String()
        If query.Tables(0).Rows.Count > 0 Then
            For i = 0 To query.Tables(0).Rows.Count - 1
                ReDim ps(2)
                ps(0) = query.Tables(0).Rows(i).Item("isProper")
                ps(1) = query.Tables(0).Rows(i).Item("name")
                ps(2) = query.Tables(0).Rows(i).Item("Value")
                Param.Add(ps, query.Tables(0).Rows(i).Item("name"))
            Next
            layparam = True
        End If

        Return layparam
    End Function
    ''' <summary>
    ''' Reads one named parameter of a group, with its flag. Returns False when there is no DataSet
    ''' or no matching row, and the outputs are then left unchanged.
    ''' </summary>
    Public Shared Function Getlay_Param(ByVal pid As Integer, ByVal name As String, ByRef Value As String, ByRef IsProper As Integer) As Boolean
        Dim strsql As String = ""
        Dim query As DataSet = Nothing
        strsql = "select isProper,value from lay_Param where pid=? and name=? order by pid "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(name)
        g_db.QueryInterfacePara(strsql, query, "")
        If query Is Nothing Then
            Return False
        End If
        If query.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Value = query.Tables(0).Rows(0).Item("value")
        IsProper = query.Tables(0).Rows(0).Item("isproper")
        Return True
    End Function
    ''' <summary>
    ''' Reads one named value of a group. On query failure or a missing row it returns without
    ''' touching value, so callers preset a default and check it afterwards, as EditLayParam does
    ''' with IsNumeric.
    ''' </summary>
    Public Shared Sub Getlay_Param(ByVal id4 As Integer, ByVal name As String, ByRef value As String)
        Dim strsql As String = ""
        Dim query As DataSet = Nothing

        strsql = "select value from lay_Param where pid=? and name=? order by pid "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id4)
        g_db.SqlParameters.Add(name)


        If g_db.QueryInterfacePara(strsql, query, "构件砼强度调整出错！") = False Then
            Return
        End If
        If query.Tables(0).Rows.Count = 0 Then
            Return '没有记录。
        End If
        value = query.Tables(0).Rows(0).Item(0)
    End Sub
    '得到标高参数信息
    Public Shared Function GetLayParam(ByVal id As Integer, ByVal type As Integer, ByRef upheight As String, ByRef downheight As String, ByRef zcdHeight As String) As Boolean
        Dim id2 As Integer, id3 As Integer, id4 As Integer, id1 As Integer
        id1 = 0
        id2 = 0
        id3 = 0
        id4 = 0
        If Getlay_cpt_itemIds(id, id1, id3, id4, id2) = False Then Return False
        Dim pt1, pt2 As New PointDouble
        pt1 = Nothing
        Dim Isproper As Integer = 0
        If Getlay_cpt_property(id1, pt1, upheight, pt2, Nothing, downheight, zcdHeight, Isproper) = False Then Return False
        If downheight = "" Then
            downheight = DBOperationClass.GetInsProperPapram(type, "楼层 底标高(mm)")
        End If
        If zcdHeight = "" Then
            zcdHeight = DBOperationClass.GetInsProperPapram(type, "支撑点底标高(mm)")
        End If
        Return True
    End Function

    '根据图元点选的坐标求得上下标高层
    Public Shared Function GetLayParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByRef upheight1 As String, ByVal pt2 As PointDouble, ByRef upheight2 As String, ByRef downheight As String, ByRef zcdheight As String) As Boolean
        Dim GraphObj As GraphicsBlock = Nothing
        Dim graphy As New GraphyRec
        GraphObj = CadObj.GetObjValue(fno, fid, graphy)
        Dim id1 As Integer = 0
        Dim id2 As Integer = 0
        Dim id3, id4 As Integer
        If Getlay_cpt_itemIds(graphy.status, id1, id3, id4, id2) = False Then
            Return False
        End If

        Dim ptx1, ptx12 As PointDouble
        ptx1 = New PointDouble
        ptx12 = New PointDouble
        Dim up1, up2 As String
        up1 = ""
        up2 = ""
        Dim isprop As Integer = 0
        If Getlay_cpt_property(id1, ptx1, up1, ptx12, up2, downheight, zcdheight, isprop) = False Then
            Return False
        End If
        Dim oritnPt, tmppt1, tmppt2 As PointDouble

        If TypeOf GraphObj Is PolyLineBlock Then
            upheight1 = CalHeight(ptx1, up1, ptx12, up2, pt1)
            upheight2 = CalHeight(ptx1, up1, ptx12, up2, pt2)
        Else
            oritnPt = GetOriginPtByMbr(GraphObj.DblMbr)
            tmppt1 = New PointDouble
            tmppt2 = New PointDouble
            GraphObj.GetBegEndPoint(tmppt1, tmppt2)
            upheight1 = CalHeight(tmppt1, up1, tmppt2, up2, pt1, oritnPt)
            upheight2 = CalHeight(tmppt1, up1, tmppt2, up2, pt2, oritnPt)
        End If
        ' If either the down or the support-point height is empty, both are replaced by type
        ' defaults, which also overwrites one that was set.
        If downheight = "" Or zcdheight = "" Then
            downheight = DBOperationClass.GetInsProperPapram(graphy.type, "楼层 底标高(mm)")
            zcdheight = DBOperationClass.GetInsProperPapram(graphy.type, "支撑点底标高(mm)")
        End If
        Return True
    End Function

    '根据图元点选的坐标求得上下标高层
    Public Shared Function GetLayParam(ByVal obj As GraphicsBlock, ByVal id As Integer, ByVal pt1 As PointDouble, ByRef upheight1 As String, ByVal pt2 As PointDouble, ByRef upheight2 As String, ByRef downheight As String, ByRef zcdHeight As String) As Boolean


        ' Works like the CadObj overload, but takes the shape and item pid directly. When pt1
        ' matches either stored endpoint, upheight1 takes the first stored up height and only pt2
        ' is interpolated; otherwise pt1 is interpolated and upheight2 takes the stored second up
        ' height. The support-point height is read into tmpzcd, so zcdHeight keeps the caller's
        ' value.
        Dim id1 As Integer = 0
        Dim id2 As Integer = 0
        Dim id3, id4 As Integer
        If Getlay_cpt_itemIds(id, id1, id3, id4, id2) = False Then
            Return False
        End If
        Dim ptx1, ptx12 As PointDouble
        ptx1 = New PointDouble
        ptx12 = New PointDouble
        Dim up1, up2, tmpzcd As String
        up1 = ""
        up2 = ""
        tmpzcd = ""
        Dim isprop As Integer = 0
        If Getlay_cpt_property(id1, ptx1, up1, ptx12, up2, downheight, tmpzcd, isprop) = False Then
            Return False
        End If
        Dim oritnPt, tmppt1, tmppt2 As PointDouble

        If ComponentMath.IsSamePoint(pt1, ptx1) Or IsSamePoint(pt1, ptx12) Then
            upheight1 = up1
            If TypeOf obj Is PolyLineBlock Then
                upheight2 = CalHeight(ptx1, up1, ptx12, up2, pt2)
            Else
                oritnPt = GetOriginPtByMbr(obj.DblMbr)
                tmppt1 = New PointDouble
                tmppt2 = New PointDouble
                obj.GetBegEndPoint(tmppt1, tmppt2)
                upheight2 = CalHeight(tmppt1, up1, tmppt2, up2, pt2, oritnPt)
            End If

        Else
            If TypeOf obj Is PolyLineBlock Then
                upheight1 = CalHeight(ptx1, up1, ptx12, up2, pt1)
            Else
                oritnPt = GetOriginPtByMbr(obj.DblMbr)
                tmppt1 = New PointDouble
                tmppt2 = New PointDouble
                obj.GetBegEndPoint(tmppt1, tmppt2)
                upheight1 = CalHeight(tmppt1, up1, tmppt2, up2, pt1, oritnPt)
            End If
            upheight2 = up2

        End If

        Return True
    End Function


    '得到构件类型
    Public Shared Function GetLayType(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        ' Returns the type of the graphic record that GetObjValue fills in.
        Dim graphy As New GraphyRec
        CadObj.GetObjValue(fno, fid, graphy)
        Return graphy.type
    End Function
    '得到Item的下一个ID
    Public Shared Function GetLay_cpt_itemNextId() As Integer
        Dim query As DataSet = Nothing
        Dim strsql As String = "select max(pid) from lay_cpt_item"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strsql, query, "得图形属性对照表下一个ID出错！") = False Then
            Return 0
        End If
        If query.Tables(0).Rows.Count = 0 Then
            query.Dispose()
            query = Nothing
            Return 1
        End If
        If IsDBNull(query.Tables(0).Rows(0).Item(0)) Then
            query.Dispose()
            query = Nothing
            Return 1
        End If
        GetLay_cpt_itemNextId = CInt(query.Tables(0).Rows(0).Item(0)) + 1
        query.Dispose()
        query = Nothing
    End Function
    '得到构件属性的下一个ID
    Public Shared Function GetLay_cpt_propertyNextId() As Integer
        Dim query As DataSet = Nothing
        Dim strsql As String = "select max(pid) from lay_cpt_property"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strsql, query, "得图形属性下一个ID出错！")
        If IsDBNull(query.Tables(0).Rows(0).Item(0)) Then
            query.Dispose()
            query = Nothing
            Return 1
        End If
        GetLay_cpt_propertyNextId = CInt(query.Tables(0).Rows(0).Item(0)) + 1
        query.Dispose()
        query = Nothing
    End Function
    '得到Pole_Param的下一个ID
    Public Shared Function GetLay_Pole_paramNextId() As Integer
        Dim query As DataSet = Nothing
        Dim strsql As String = "select max(pid) from Lay_Pole_param"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strsql, query, "得柱参数的下一个ID出错！")
        If IsDBNull(query.Tables(0).Rows(0).Item(0)) Then
            query.Dispose()
            query = Nothing
            Return 1
        End If
        GetLay_Pole_paramNextId = CInt(query.Tables(0).Rows(0).Item(0)) + 1
        query.Dispose()
        query = Nothing
    End Function
    ''' <summary>
    ''' Same max(pid)+1 rule for sloped-board records.
    ''' </summary>
    Public Shared Function Getlay_tipBoard_paramNextId() As Integer
        Dim query As DataSet = Nothing
        Dim strsql As String = "select max(pid) from lay_tipboard_param"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strsql, query, "得斜板的下一个ID出错！")
        If IsDBNull(query.Tables(0).Rows(0).Item(0)) Then
            query.Dispose()
            query = Nothing
            Return 1
        End If
        Getlay_tipBoard_paramNextId = CInt(query.Tables(0).Rows(0).Item(0)) + 1
        query.Dispose()
        query = Nothing
    End Function

    ''' <summary>
    ''' Same max(pid)+1 rule for the prj_axes table.
    ''' </summary>
    Public Shared Function Getprj_axesNextId() As Integer
        Dim query As DataSet = Nothing
        Dim strsql As String = "select max(pid) from prj_axes"

        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strsql, query, "得轴网的下一个ID出错！")
        If IsDBNull(query.Tables(0).Rows(0).Item(0)) Then
            query.Dispose()
            query = Nothing
            Return 1
        End If
        Getprj_axesNextId = CInt(query.Tables(0).Rows(0).Item(0)) + 1
        query.Dispose()
        query = Nothing
    End Function

    '得到Param的下一个ID
    Public Shared Function GetLay_ParamNextId() As Integer
        Dim query As DataSet = Nothing
        Dim strsql As String = "select max(pid) from lay_Param"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strsql, query, "得图形属性对照表下一个ID出错！") = False Then
            Return 0
        End If
        If query.Tables(0).Rows.Count = 0 Then
            query.Dispose()
            query = Nothing
            Return 1
        End If
        If IsDBNull(query.Tables(0).Rows(0).Item(0)) Then
            query.Dispose()
            query = Nothing
            Return 1
        End If
        GetLay_ParamNextId = CInt(query.Tables(0).Rows(0).Item(0)) + 1

        query.Dispose()
        query = Nothing
    End Function

    ''' <summary>
    ''' Reads a graphic's heights and flag. A flag of 0 returns the stored heights as they are. Any
    ''' other flag replaces them with the type defaults from GetCptUpHeight and GetCptDownHeight;
    ''' the second up height copies the first, and the support-point height also takes the
    ''' down-height default.
    ''' </summary>
    Public Shared Function Getlay_cpt_property(ByVal Cadobj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef IsProper As Integer, ByRef upHeight1 As String, ByRef upheight2 As String, ByRef downHeight As String, ByRef zcdheight As String) As Boolean
        Dim ItemId As Integer
        Dim isproper1 As Integer
        Dim graphy As New GraphyRec
        Cadobj.GetRecByfid(fno, fid, graphy)
        ItemId = 0
        isproper1 = 0
        If Getlay_cpt_itemIds(graphy.status, ItemId, Nothing, Nothing, isproper1) = False Then
            Return False
        End If

        If Getlay_cpt_property(ItemId, Nothing, upHeight1, Nothing, upheight2, downHeight, zcdheight, IsProper) = False Then
            Return False
        End If
        If IsProper = 0 Then Return True '表示是正常的
        '如果不正常的话 原来没有值
        Dim grapy As New GraphyRec
        Cadobj.GetRecByfid(fno, fid, grapy)

        upHeight1 = DBOperationClass.GetCptUpHeight(grapy.type)
        upheight2 = upHeight1
        downHeight = DBOperationClass.GetCptDownHeight(grapy.type)
        zcdheight = DBOperationClass.GetCptDownHeight(grapy.type)
        '不正常就给予非配的属性
        Return True
    End Function
    '得到斜板属性 在CAD上的添加
    Public Shared Function GetPorperParam(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef IsPoper As Integer, ByRef upHeight1 As String, ByRef upheight2 As String, ByRef downHeight As String, ByRef zcdheight As String) As Boolean
        Dim ItemId As Integer
        Dim isproper2 As Integer
        Dim graphy As New GraphyRec
        CadObj.GetRecByfid(fno, fid, graphy)
        ItemId = 0
        isproper2 = 0
        If Getlay_cpt_itemIds(graphy.status, ItemId, Nothing, Nothing, isproper2) = False Then
            Return False
        End If
        '适用斜板
        If Getlay_cpt_property(ItemId, Nothing, upHeight1, Nothing, upheight2, downHeight, zcdheight, IsPoper) = False Then
            Return False
        End If
        Return True
    End Function
#End Region

End Class
