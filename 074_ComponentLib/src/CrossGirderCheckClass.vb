' Checks each lintel on one floor to see whether it fits in the wall above its door. For each
' lintel drawn with pen code 5, it finds the door the lintel spans, the wall that holds that door,
' and any girder over that wall. It then compares door bottom plus door height plus the lintel's
' first size parameter against the clear wall height. Check must run first, because it sets
' QFGLFNO and initialises Axisobj, and the other methods rely on both. Size parameters come from
' pub_cpt_item_param, read in id order. Elevations come from layer properties, or from instance
' defaults when the layer flags that.
Imports CadLib.CadCore
Imports CadLib.Lib
Imports CPTCalc.GirderClass
Imports CPTCalc.WallClass
Imports System.Math
Imports CPTCalc
Imports Func.Curve
Imports Func.ComponentMath

Public Class CrossGirderCheckClass
    Inherits BaseCheck '基类 成员变量和函数

    ''' <summary>
    ''' Lintel layer number, set by Check and read by Getfids, GetGirderWrong and the record
    ''' lookups.
    ''' </summary>
    Private QFGLFNO As Integer

    '功能说明：过梁布置是否合法
    Public Sub Check(ByVal floorNum As Integer, ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then Exit Sub
        Dim lpno As Integer '轴网图层编号
        Dim cpno As Integer '建筑构件图层编号
        Dim mlpno As Integer  '公共图形图层编号

        '获取层的轴网和装饰构件图层编号
        lpno = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("轴网"), floorNum)
        cpno = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("装饰"), floorNum)
        mlpno = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("梁"), floorNum)

        '获取各图层的实体图层编号
        Axisobj.Init(CadObj, lpno)

        ' This must run before GetGirderWrong, because Getfids filters that layer.
        QFGLFNO = GetRealCNO(cpno, QFGGirderClass.QFGLCNO)   '获取过梁图层对象号
        GetGirderWrong(checkTexts, floorNum)

    End Sub

    ' 过梁布置是否合法 
    Private Sub GetGirderWrong(ByRef checkTexts As Collection, ByVal floornum As Integer)

        If checkTexts Is Nothing Then Exit Sub

        Dim fids() As Integer = Nothing
        Getfids(CadObj, fids)    '获取过梁的所有编号
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub

        Dim n As Integer  'Length-1
        Dim bIs As Boolean '标志是否不符合

        ' A lintel with no size parameters, no enclosing door, or no wall around that door is
        ' skipped silently.
        For n = 0 To fids.Length - 1
            bIs = False
            Dim IRec As New CadLib.GraphyRec
            CadObj.GetRecByfid(QFGLFNO, fids(n), IRec)
            Dim FArr() As Integer = Nothing
            GetMapInfoById(Func.DBOperationClass.GetPubId(IRec.type), FArr)
            If FArr Is Nothing Then Continue For
            Dim Fwidth As Integer = FArr(0)   '过梁宽
            Dim RFno As Integer
            Dim RFid As Integer
            ' GetDoorPfid also returns the layer number of the door it finds, so later lookups use
            ' RFno as well as RFid.
            If Not GetDoorPfid(QFGLFNO, fids(n), RFno, RFid) Then Continue For     '根据过梁得到克隆的CLG的门编号
            Dim tRec As New CadLib.GraphyRec
            CadObj.GetRecByfid(RFno, RFid, tRec)
            Dim Fheight As Integer   'CLG的门底标高
            '获取CLG的门底标高
            GetDoorInfo(RFno, RFid, Fheight)

            '获取CLG的门宽和
            Dim Fwh As Integer '门窗宽和
            ' For example, a door bottom of 0, a door height of 2100 and a lintel parameter of 120
            ' give 2220.
            Fwh = Fheight + GetWH(tRec.type) + Fwidth

            Dim WFno As Integer
            Dim WFid As Integer

            '获取墙编号
            If Not GetWallfid(RFno, RFid, WFno, WFid) Then Continue For
            Dim Wrec As New CadLib.GraphyRec
            Dim Wobj As CadLib.GraphicsBlock = CadObj.GetObjValue(WFno, WFid, Wrec)

            Dim WheighT1 As Integer, WheighT2 As Integer, WheighT3 As Integer

            '的到墙的顶标高和底标高
            GetWallInfo(WFno, WFid, floornum, WheighT1, WheighT2, WheighT3)
            Dim NewWh As Integer
            ' The higher top minus the bottom gives the wall height: tops of 3000 and 2900 over a
            ' bottom of 0 give 3000.
            If WheighT1 > WheighT2 Then
                NewWh = WheighT1 - WheighT3
            Else
                NewWh = WheighT2 - WheighT3
            End If

            '获取梁宽高
            Dim LFid As Integer, LFno As Integer
            Dim LFheight As Integer
            ' With no girder over the wall, the full wall height is available.
            If Not GetGirderPfid(WFno, WFid, LFno, LFid) Then
                LFheight = 0
            Else
                Dim Lrec As New CadLib.GraphyRec
                Dim Lobj As CadLib.GraphicsBlock = CadObj.GetObjValue(LFno, LFid, Lrec)
                GetGirderWH(Lrec.type, LFheight)   '得到梁的高
            End If
            ' Continuing the example, a 600 girder leaves 2400 and 2220 passes; a 900 girder
            ' leaves 2100, so 2220 is flagged.
            If Fwh > (NewWh - LFheight) Then bIs = True

            If bIs = True Then
                Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(QFGLFNO, fids(n))
                Dim cht As New CheckText
                cht.str = Axisobj.GetQFGAxesNum(obj, 0) & "名称:" & IRec.caption & "过梁布置不合法"
                cht.fid = fids(n)
                cht.fno = QFGLFNO
                checkTexts.Add(cht)
            End If
        Next

    End Sub

    '获取过梁的的所有编号
    Sub Getfids(ByVal CadObj As CadLib.CadCore, ByRef fids() As Integer)
        Dim obj As CadLib.GraphicsBlock
        Dim FloorId() As Integer = Nothing
        fids = Nothing

        ' Only objects drawn with pen code 5 are kept; fids stays Nothing when none match.
        CadObj.GetAllObjs(QFGLFNO, FloorId)
        If FloorId Is Nothing Then Exit Sub
        If FloorId.Length = 0 Then Exit Sub

        obj = Nothing
        Dim n As Integer  'Length-1
        For n = 0 To FloorId.Length - 1
            obj = CadObj.GetObjValue(QFGLFNO, FloorId(n))
            If obj.PenCode = 5 Then  '过梁布置CLG
                If fids Is Nothing OrElse fids.Length = 0 Then
                    ReDim fids(0)
                Else
                    ' The array grows by one slot per match: a length of 2 becomes upper bound 2,
                    ' which is length 3, and the new id goes in at index 2.
                    ReDim Preserve fids(fids.Length)
                End If
                fids(fids.Length - 1) = FloorId(n)
            End If
        Next
    End Sub

    '根据类型获取CLG的尺寸信息
    Public Sub GetMapInfoById(ByVal pubId As Integer, ByRef size() As Integer)
        Dim SQL As String = Nothing
        Dim ds As DataSet = Nothing

        size = Nothing

        '连接数据库，查询pubid的信息
        SQL = "Select value from pub_cpt_item_param where pid =? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        If g_db.QueryInterfacePara(SQL, ds, "查询公共图形参数表不成功！") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        '获取参数信息
        ReDim size(ds.Tables(0).Rows.Count - 1)
        Dim n As Integer
        For n = 0 To ds.Tables(0).Rows.Count - 1
            size(n) = ds.Tables(0).Rows(n).Item("value")
        Next
        ds.Dispose()
        ds = Nothing
    End Sub

    '获取包含门窗的墙编号
    Private Function GetWallfid(ByVal fno As Integer, ByVal fid As Integer, ByRef wfno As Integer, ByRef wfid As Integer) As Boolean
        ' Finds the first wall on the matching wall layer whose shape contains this door's
        ' bounding box.
        Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then Return False

        Dim mbr As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(obj, mbr)

        '获取墙图层编号
        Dim FloorNo As Integer = Func.LayerObjectClass.Swalefno(fno, WallClass.QCNO)

        ' The last argument of GetLayerObj is True, as in every other rectangle query in this
        ' class.
        Dim arr() As Integer = Nothing   '获取墙编号
        CadObj.GetLayerObj(FloorNo, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, arr, True)
        If arr Is Nothing Then Return False

        Dim WallObj As CadLib.GraphicsBlock = Nothing '墙对象

        Dim n As Integer
        For n = 0 To arr.Length - 1
            WallObj = CadObj.GetObjValue(FloorNo, arr(n))
            If WallObj Is Nothing Then Continue For
            '判断墙是否包含门
            If Func.LayerObjectClass.WallContainDoor(WallObj, obj) = False Then Continue For
            '得到墙编号和对象编号
            wfno = FloorNo
            wfid = arr(n)
            Return True
        Next
        Return False
    End Function

    ' 根据过梁获取CLG的门编号和对象编号
    Private Function GetDoorPfid(ByVal fno As Integer, ByVal fid As Integer, ByRef cfno As Integer, ByRef cfid As Integer) As Boolean

        '获取过梁对象
        Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        ' The search box follows the lintel's shape, using the same mirrored angles for arcs as in
        ' the door overlap check.
        Dim mbr As New CadLib.MBRVar
        If obj Is Nothing Then Return False
        If TypeOf (obj) Is CadLib.PolyLineBlock Then '直线型
            Func.LayerObjectClass.GetMbrValue(CType(obj, CadLib.PolyLineBlock).ps, mbr)
        Else                          '弧形
            Func.LayerObjectClass.GetMbrValue(Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr), Func.ComponentMath.GetRadiusByMbr(obj.DblMbr), 360 - CType(obj, CadLib.ArcBlock).EndAng, 360 - CType(obj, CadLib.ArcBlock).StartAng, mbr)
        End If
        Dim DoorArr() As Integer = Nothing  '获取的门集合

        '获取“门”编号
        Dim FloorNo As Integer = Func.LayerObjectClass.Swalefno(fno, DoorClass.MCNO)
        CadObj.GetLayerObj(FloorNo, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, DoorArr, True)
        If DoorArr Is Nothing Then Return False

        Dim DoorObj As CadLib.GraphicsBlock = Nothing 'CLG的门对象
        Dim n As Integer
        ' The lintel is passed as the container, so the door has to lie within it; the first match
        ' wins.
        For n = 0 To DoorArr.Length - 1
            DoorObj = CadObj.GetObjValue(FloorNo, DoorArr(n))
            '判断门是否包含过梁
            If Func.LayerObjectClass.WallContainDoor(obj, DoorObj) = True Then
                cfno = FloorNo
                cfid = DoorArr(n)
                Return True
            End If
        Next
        Return False
    End Function

    ' 根据墙找到梁对象
    Private Function GetGirderPfid(ByVal wfno As Integer, ByVal wfid As Integer, ByRef lfno As Integer, ByRef lfid As Integer) As Boolean

        '获取墙对象
        Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno, wfid)
        Dim mbr As New CadLib.MBRVar
        If obj Is Nothing Then Return False
        If TypeOf (obj) Is CadLib.PolyLineBlock Then '直线型
            Func.LayerObjectClass.GetMbrValue(CType(obj, CadLib.PolyLineBlock).ps, mbr)
        Else                          '弧形
            Func.LayerObjectClass.GetMbrValue(Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr), Func.ComponentMath.GetRadiusByMbr(obj.DblMbr), 360 - CType(obj, CadLib.ArcBlock).EndAng, 360 - CType(obj, CadLib.ArcBlock).StartAng, mbr)
        End If
        Dim DoorArr() As Integer = Nothing  '获取的梁集合

        '获取“梁”编号
        Dim FloorNo As Integer = Func.LayerObjectClass.Swalefno(wfno, GirderClass.LCNO)
        ' Same pattern one level up: the first girder on the derived girder layer that lies within
        ' the wall is returned.
        CadObj.GetLayerObj(FloorNo, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, DoorArr, True)
        If DoorArr Is Nothing Then Return False

        Dim DoorObj As CadLib.GraphicsBlock = Nothing '梁对象
        Dim n As Integer
        For n = 0 To DoorArr.Length - 1
            DoorObj = CadObj.GetObjValue(FloorNo, DoorArr(n))
            '判断墙是否包含梁
            If Func.LayerObjectClass.WallContainDoor(obj, DoorObj) = True Then
                lfno = FloorNo
                lfid = DoorArr(n)
                Return True
            End If
        Next
        Return False
    End Function

    '获取底标高默认值
    Private Sub GetGirdInfo(ByVal fno As Integer, ByVal fid As Integer, ByRef Height As String)
        '获取构件参数属性
        Dim showStr As String
        ' Reads the layer's display value as a string and gives "0" when it is empty; it returns
        ' without assigning Height if either property lookup fails.
        Dim InOutcXread As Integer
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        InOutcXread = 0
        showStr = ""

        Dim classCPT, typeCPT, itemCPT, specCPT As Integer
        classCPT = 0 : typeCPT = 0 : itemCPT = 0 : specCPT = 0
        If Func.LayParamClass.Getlay_cpt_itemIds(rec.status, classCPT, typeCPT, itemCPT, specCPT) = False Then
            Exit Sub
        End If

        Dim layer_SNO, layer_CNO As Integer
        layer_SNO = classCPT
        Dim cpt1BasePoint, cpt2BasePoint As New CadLib.PointDouble
        Dim cpt1name, cpt2name, zhengfu As String
        If Func.LayParamClass.Getlay_cpt_property(layer_SNO, cpt1BasePoint, cpt1name, cpt2BasePoint, cpt2name, showStr, zhengfu, InOutcXread) = False Then
            Exit Sub
        End If
        If showStr = "" Then
            Height = 0
        Else
            Height = showStr
        End If
    End Sub

    '获取门窗的底标高
    Private Sub GetDoorInfo(ByVal fno As Integer, ByVal fid As Integer, ByRef Height As Integer)
        '获取构件参数属性
        Dim showStr As String
        Dim InOutcXread As Integer
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        InOutcXread = 0
        Dim s1 As String = "", s2 As String = ""
        showStr = ""

        Dim classCPT, typeCPT, itemCPT, specCPT As Integer
        classCPT = 0 : typeCPT = 0 : itemCPT = 0 : specCPT = 0
        If Func.LayParamClass.Getlay_cpt_itemIds(rec.status, classCPT, typeCPT, itemCPT, specCPT) = False Then
            Exit Sub
        End If

        Dim layer_SNO, layer_CNO As Integer
        layer_SNO = classCPT
        Dim cpt1BasePoint, cpt2BasePoint As New CadLib.PointDouble
        Dim zhengfu As String
        If Func.LayParamClass.Getlay_cpt_property(layer_SNO, cpt1BasePoint, s1, cpt2BasePoint, s2, showStr, zhengfu, InOutcXread) = False Then
            Exit Sub
        End If

        ' An InOutcXread of 1 means the bottom elevation comes from the instance parameter of the
        ' type rather than from the layer property.
        If InOutcXread = 1 Then     '默认值
            showStr = Func.DBOperationClass.GetInsProperPapram(rec.type, "楼层 底标高(mm)")
        End If
        ' An empty value becomes 0; any other value must be numeric text, or CInt throws.
        If showStr = "" Then
            Height = 0
        Else
            Height = CInt(showStr)
        End If
    End Sub

    '根据pub得到高度
    Private Function GetWH(ByVal type As Integer) As Integer
        Dim GraphyType As Integer   '图形的类别
        Dim WH As Integer = 0

        Dim size() As Integer = Nothing
        GetMapInfoById(Func.DBOperationClass.GetPubId(type), size)
        If size Is Nothing Then
            MsgBox("得不到门窗宽高")
            Return 0
        End If

        '获取包含此构件类型的所有编号
        GraphyType = Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(type))

        ' Graph type codes not listed here give 0.
        Select Case GraphyType
            Case 23, 25, 28
                WH = size(1)  '高度
            Case 24, 27
                ' CInt rounds half to even, so a first value of 245 adds 122 and a first value of
                ' 240 adds 120.
                WH = size(1) + CInt(size(0) / 2) '高度+厚度/2
            Case 26, 29
                WH = size(0)  '厚度
            Case 46 '门
                WH = size(4)  '高度
            Case 47 '门连窗
                WH = size(6)  '高度
        End Select
        Return WH
    End Function

    '获取墙的顶底标高和墙高
    Public Sub GetWallInfo(ByVal fno As Integer, ByVal fid As Integer, ByVal floornum As Integer, ByRef Height1 As Integer, ByRef Height2 As Integer, ByRef height3 As Integer)
        '获取构件参数属性
        Dim showStr As String
        Dim InOutcXread As Integer
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        InOutcXread = 0
        Dim s1 As String = "", s2 As String = ""
        showStr = ""
        Dim classCPT, typeCPT, itemCPT, specCPT As Integer
        classCPT = 0 : typeCPT = 0 : itemCPT = 0 : specCPT = 0
        If Func.LayParamClass.Getlay_cpt_itemIds(rec.status, classCPT, typeCPT, itemCPT, specCPT) = False Then
            Exit Sub
        End If

        Dim layer_SNO, layer_CNO As Integer
        layer_SNO = classCPT
        Dim cpt1BasePoint, cpt2BasePoint As New CadLib.PointDouble
        Dim zhengfu As String
        If Func.LayParamClass.Getlay_cpt_property(layer_SNO, cpt1BasePoint, s1, cpt2BasePoint, s2, showStr, zhengfu, InOutcXread) = False Then
            Exit Sub
        End If
        ' In default mode, both top elevations take the same instance parameter.
        If InOutcXread = 1 Then     '默认值
            s1 = Func.DBOperationClass.GetInsProperPapram(rec.type, "楼层 顶标高(mm)")
            s2 = s1
            showStr = Func.DBOperationClass.GetInsProperPapram(rec.type, "楼层 底标高(mm)")
        End If
        ' The marker value "取层高" is replaced by the floor height of this floor.
        If s1 = "取层高" Then
            s1 = Func.PaperClass.GetFloorHeight(floornum)
        End If
        If s2 = "取层高" Then
            s2 = Func.PaperClass.GetFloorHeight(floornum)
        End If
        ' Empty values become 0 before the CInt conversions below; text that is not numeric still
        ' throws.
        If s2 = "" Then s2 = 0
        '修正为默认高度
        If s1 = "" Then s1 = 0
        If showStr = "" Then showStr = 0
        '若是动态构件，赋顶底标高
        Height1 = CInt(s1)
        Height2 = CInt(s2)
        height3 = CInt(showStr)
    End Sub

    '获取梁的高度
    Public Sub GetGirderWH(ByVal type As Integer, ByRef Height As Integer)
        Dim size() As Integer = Nothing

        GetMapInfoById(Func.DBOperationClass.GetPubId(type), size)
        ' At least two parameters are needed; otherwise a message is shown and Height keeps the
        ' value the caller passed in.
        If size Is Nothing OrElse size.Length < 2 Then
            MsgBox("得不到梁的高度！")
            Exit Sub
        End If
        Height = size(1)
    End Sub


End Class
