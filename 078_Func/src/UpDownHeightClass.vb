''' <summary>
''' Computes top and bottom elevations, as integer millimetre values, for drawing components
''' identified by a layer number fno and an object id fid in a CadLib.CadCore. Most routines resolve
''' a top elevation first and then subtract a size looked up from GraphySizeClass by the record's
''' type; a few start from a bottom elevation and add a size instead. The top usually comes from
''' layer parameter settings, from an instance property such as "楼层 顶标高(mm)", or from a floor-height
''' fallback. The IsPorper flag returned by the parameter lookups decides whether the instance
''' property overrides the parameter values. Heights travel as strings and rely on implicit
''' conversion to Integer, so every path replaces non-numeric text with a fallback before returning;
''' all members are Shared and keep no state between calls.
''' </summary>
Public Class UpDownHeightClass


    ''' <summary>
    ''' 计算烟道的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="floorHeight"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetYXUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, _
                                    ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim YXheight As Integer

        ' The top comes from DBOperationClass.GetCptUpHeight, not from the GetCptUpHeight
        ' overloads of this class, so any fallback rules live in that routine.
        upHeight = DBOperationClass.GetCptUpHeight(CadObj, fno, fid, floorHeight)
        Dim YXrec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, YXrec)
        ' The size is keyed only by the record's type, so two objects of the same type always get
        ' the same depth.
        YXheight = GraphySizeClass.GetYXHeight(YXrec.type)
        ' Bottom is derived from top: a top of 3000 with a looked-up size of 400 gives a bottom of
        ' 2600.
        dowHeight = upHeight - YXheight
    End Sub


    ''' <summary>
    ''' 获取圈梁反梁的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="floorHeight"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetGirderUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, ByVal curPt As CadLib.PointDouble, _
                                        ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim girderH As Integer

        ' The point overload of GetCptUpHeight is used, so the top can vary along the component
        ' with curPt when the parameters define a slope; curPt comes before floorHeight here, and
        ' that parameter order is what separates this overload from the one taking pt after
        ' floorHeight.
        upHeight = GetCptUpHeight(CadObj, fno, fid, curPt, floorHeight)
        Dim yxRec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, yxRec)

        girderH = GraphySizeClass.GetGirderHeightBytype(yxRec.type)
        dowHeight = upHeight - girderH

    End Sub


    ''' <summary>
    ''' Overload without a point: the top is one value for the whole object, taken from
    ''' DBOperationClass.GetCptUpHeight as in GetYXUDHeight.
    ''' </summary>
    Public Shared Sub GetGirderUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, _
                                        ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim girderH As Integer

        upHeight = DBOperationClass.GetCptUpHeight(CadObj, fno, fid, floorHeight)
        Dim yxRec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, yxRec)
        girderH = GraphySizeClass.GetGirderHeightBytype(yxRec.type)
        dowHeight = upHeight - girderH

    End Sub

    ''' <summary>
    ''' Same calculation as the curPt overload above; only the position of the point parameter
    ''' differs, and overload resolution depends on that order.
    ''' </summary>
    Public Shared Sub GetGirderUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As CadLib.PointDouble, ByVal floorHeight As Integer, _
                                        ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim girderH As Integer

        upHeight = GetCptUpHeight(CadObj, fno, fid, pt, floorHeight)
        Dim yxRec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, yxRec)
        girderH = GraphySizeClass.GetGirderHeightBytype(yxRec.type)
        dowHeight = upHeight - girderH

    End Sub

    ''' <summary>
    ''' 获取内ne外窗
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="wfno"></param>
    ''' <param name="wfid"></param>
    ''' <param name="floorHeight"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetIntOutDecoUDheight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                            ByVal wfno As Integer, ByVal wfid As Integer, ByVal floorHeight As Integer, _
                                            ByRef upHeight As Integer, ByRef dowHeight As Integer)
        '内外 装饰的计算方式和内外窗一致
        '1）有参数,用参数的值（拉轴线时的洞口）
        '2）层高为空则内外窗的上下标高为：取墙的上下标高（已解决）
        Dim IsPorper As Integer = 0
        Dim upHeight1 As String = ""
        Dim upheight2 As String = ""
        Dim downHeight As String = ""
        ' If the layer parameters cannot be read, the Sub exits and upHeight and dowHeight keep
        ' whatever values the caller passed in, because they are ByRef.
        If Not GetPorperParam(CadObj, fno, fid, IsPorper, upHeight1, upheight2, downHeight) Then Exit Sub
        '1.判断是否有实体
        Dim decoRec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, decoRec)
        ' The decoration record is read from (fno, fid), but every fallback height is taken from
        ' the host wall at (wfno, wfid), and the paper id used for the id lookup below is derived
        ' from the wall's layer number.
        Dim decoFno As Integer = LayerObjectClass.GetPaperIdByFno(wfno)

        ' A positive type is used directly as the instance key for property lookups; otherwise the
        ' key must first be resolved through DBOperationClass.GetId with the absolute value of the
        ' type.
        If decoRec.type > 0 Then
            '如果内外窗有实体
            If IsPorper = 1 Then		'开洞对话框中设置的优先级最高
                ' When IsPorper is 1 the instance properties take priority over the parameter
                ' values; a non-numeric property falls back to the host wall's top, while a
                ' numeric one is converted implicitly to Integer.
                Dim upObjParam = DBOperationClass.GetInsProperPapram(decoRec.type, "楼层 顶标高(mm)")
                If Not IsNumeric(upObjParam) Then
                    upHeight = GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = DBOperationClass.GetInsProperPapram(decoRec.type, "楼层 顶标高(mm)")
                End If

                Dim downObjParam = DBOperationClass.GetInsProperPapram(decoRec.type, "楼层 底标高(mm)")
                If Not IsNumeric(downObjParam) Then
                    ' A non-numeric bottom property falls back to the host wall's bottom, which in
                    ' turn comes from GetCPTDowHeight.
                    dowHeight = GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = downObjParam
                End If
            Else
                ' Without the property flag, the parameter strings upHeight1 and downHeight are
                ' used when numeric, for example "2400" becomes 2400; otherwise the host wall's
                ' heights are used.
                If Not IsNumeric(upHeight1) Then
                    upHeight = GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = upHeight1
                End If
                If Not IsNumeric(downHeight) Then
                    dowHeight = GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = downHeight
                End If
            End If


        Else
            '无实体则取默认的板厚
            If IsPorper = 1 Then

                ' A returned id of 0 means no instance could be resolved, so both heights are
                ' copied wholesale from the host wall and the Sub returns before reading any
                ' properties.
                Dim iwallid As Integer = DBOperationClass.GetId(decoFno, Math.Abs(decoRec.type))
                If iwallid = 0 Then
                    '获取当前实体的默认高度
                    GetWallUDHeight(CadObj, wfno, wfid, floorHeight, upHeight, dowHeight)
                    Exit Sub
                End If
                ' Same priority as the positive-type branch, but the property lookups are keyed by
                ' the resolved id instead of the record type.
                Dim upObjParam = DBOperationClass.GetInsProperPapram(iwallid, "楼层 顶标高(mm)")
                If Not IsNumeric(upObjParam) Then
                    upHeight = GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = DBOperationClass.GetInsProperPapram(iwallid, "楼层 顶标高(mm)")
                End If

                Dim downObjParam = DBOperationClass.GetInsProperPapram(iwallid, "楼层 底标高(mm)")
                If Not IsNumeric(downObjParam) Then
                    dowHeight = GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = downObjParam
                End If
            Else
                ' Identical to the non-property branch for positive types: numeric parameter
                ' strings win, and the wall heights fill in anything else.
                If Not IsNumeric(upHeight1) Then
                    upHeight = GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = upHeight1
                End If
                If Not IsNumeric(downHeight) Then
                    dowHeight = GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = downHeight
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' 获取板的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="floorheight"></param>
    ''' <param name="upheight"></param>
    ''' <param name="downHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetBoardUDheight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, _
                                       ByRef upheight As Integer, ByRef downHeight As Integer)
        Dim ply As Integer
        Dim tipType As Integer = 0
        Dim brecord As New CadLib.GraphyRec
        Dim bObj As CadLib.GraphicsBlock
        Dim blayid As Integer
        ' GetObjValue returns the graphic block and fills brecord; the record's status field is
        ' what keys the layout parameter lookup below.
        bObj = CadObj.GetObjValue(fno, fid, brecord)
        blayid = brecord.status
        Dim tip_frameId As Integer = 0
        Dim tipId As Integer = 0
        ' If the layout ids cannot be read, the Sub exits with upheight and downHeight unchanged
        ' from the caller's values.
        Dim labelId As Integer = 0
        '获取标注信息是否属于细化标注情况的标注
        If Not LayParamClass.Getlay_cpt_itemIds(blayid, tip_frameId, tipId, tipType, labelId) Then Exit Sub

        ' A non-zero tipType selects the per-point path, which evaluates the top at the centre of
        ' the block's bounding rectangle instead of using one parameter value for the whole board.
        If tipType <> 0 Then
            '取得当前board中的中心点
            Dim ptInOutline As CadLib.PointDouble
            ptInOutline = ComponentMath.GetOriginPtByMbr(bObj.DblMbr)
            '如果是细化标注情况（说明当前轴网插入点的标注为标高，为单独一个框）
            upheight = GetCPTBoardUpHeight(CadObj, fno, fid, ptInOutline, floorheight)       '获取细化标注板顶的自身标高
        Else
            ' The no-point GetCptUpHeight averages the two parameter top values, falling back to
            ' floorheight for either one that is not numeric.
            upheight = GetCptUpHeight(CadObj, fno, fid, floorheight)
        End If

        ' The board thickness is looked up by type and subtracted: a top of 2900 with a thickness
        ' of 120 gives a bottom of 2780.
        ply = GraphySizeClass.GetPly(brecord.type)
        downHeight = upheight - ply
    End Sub

    ''' <summary>
    ''' 获取板的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="floorheight"></param>
    ''' <param name="upheight"></param>
    ''' <param name="downHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetBoardUDheight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As CadLib.PointDouble, ByVal floorheight As Integer, _
                                       ByRef upheight As Integer, ByRef downHeight As Integer)
        Dim ply As Integer
        Dim tipType As Integer = 0
        Dim brecord As New CadLib.GraphyRec
        Dim bObj As CadLib.GraphicsBlock
        Dim blayid As Integer
        bObj = CadObj.GetObjValue(fno, fid, brecord)
        blayid = brecord.status
        Dim tip_frameId As Integer = 0
        Dim tipId As Integer = 0
        Dim labelId As Integer = 0
        '获取标注信息是否属于细化标注情况的标注
        If Not LayParamClass.Getlay_cpt_itemIds(blayid, tip_frameId, tipId, tipType, labelId) Then Exit Sub

        ' Only this branch uses pt; the other path ignores it and gives one top for the whole
        ' board.
        If tipType <> 0 Then
            upheight = GetCPTBoardUpHeight(CadObj, fno, fid, pt, floorheight)       '获取细化标注板顶的自身标高
        Else
            upheight = GetCptUpHeight(CadObj, fno, fid, floorheight)
        End If

        ply = GraphySizeClass.GetPly(brecord.type)
        downHeight = upheight - ply
    End Sub

    ''' <summary>
    ''' 获取集材坑的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetJCLUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                     ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim hjdHeight As Integer

        ' The top comes from GetJCCPTUpHeight, which can also resolve "取满基顶标高" by searching for an
        ' overlapping object on a related layer.
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        Dim yxRec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, yxRec)
        ' Bottom equals top minus the type's depth, for example 500 minus 1200 gives -700.
        hjdHeight = GraphySizeClass.GetJCLHeightBytype(yxRec.type)
        dowHeight = upHeight - hjdHeight

    End Sub

    ''' <summary>
    ''' Reads the parameter strings for one object: the record's status gives the layout item ids,
    ''' and the id in the second position keys the property lookup. Returns False if either lookup
    ''' fails, in which case the ByRef outputs may be only partly filled; every caller in this class
    ''' stops on False.
    ''' </summary>
    Public Shared Function GetPorperParam(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef IsPoper As Integer, ByRef upHeight1 As String, ByRef upheight2 As String, ByRef downHeight As String) As Boolean
        Dim porperObjval As CadLib.GraphyRec
        porperObjval = New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, porperObjval)
        Dim blockid As Integer = 0
        Dim frameId As Integer = 0
        Dim labelid As Integer = 0
        If Not LayParamClass.Getlay_cpt_itemIds(porperObjval.status, blockid, frameId, Nothing, labelid) Then Return False
        ' The two point outputs are passed as fresh PointDouble values so their results are
        ' discarded; only the two top strings, the bottom string and the IsPoper flag are kept.
        If Not LayParamClass.Getlay_cpt_property(blockid, New CadLib.PointDouble, upHeight1, New CadLib.PointDouble, _
                                                 upheight2, downHeight, Nothing, IsPoper) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' 获取坡道的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="floorHeight"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks>坡道的上下标高可以输入，主要有参数设置的值直接填入到Cad块的cad属性中，所以，这里直接取cad属性的值</remarks>
    Public Shared Sub GetPoleUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, _
                                      ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim IsPorper As Integer = 0
        Dim upHeight1 As String = ""
        Dim upheight2 As String = ""
        Dim downHeight As String = ""
        ' On a failed lookup the Sub exits and leaves the caller's upHeight and dowHeight in
        ' place.
        If Not GetPorperParam(CadObj, fno, fid, IsPorper, upHeight1, upheight2, downHeight) Then Exit Sub
        ' With the flag set, both strings are replaced by instance properties of the record's
        ' type, overriding the parameter values entirely.
        If IsPorper = 1 Then
            Dim polerec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, polerec)

            upHeight1 = DBOperationClass.GetInsProperPapram(polerec.type, "楼层 顶标高(mm)")
            downHeight = DBOperationClass.GetInsProperPapram(polerec.type, "楼层 底标高(mm)")

        End If
        ' A non-numeric top falls back to floorHeight, converted to a string here and back to
        ' Integer at the assignment below.
        If Not IsNumeric(upHeight1) Then
            upHeight1 = floorHeight
        End If

        ' A non-numeric bottom falls back to 0, so a missing bottom always means the floor level.
        If Not IsNumeric(downHeight) Then
            downHeight = "0"
        End If
        ' Implicit conversion: "2850" becomes 2850; both strings are numeric at this point, so the
        ' conversion cannot fail.
        upHeight = upHeight1
        dowHeight = downHeight
    End Sub

    ''' <summary>
    ''' Returns one integer height taken from the seventh slot of the layout properties, or 0
    ''' whenever a lookup fails or the value is not numeric.
    ''' </summary>
    Public Shared Function GetZCDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim zcdrecord As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, zcdrecord)
        Dim blockid As Integer = 0
        Dim frameId As Integer = 0
        Dim labelid As Integer = 0

        Dim upheight As String = "0"
        Dim isneedHeight As Integer = 0
        ' The fourth argument is Nothing, so that slot of the item ids is not read here.
        If Not LayParamClass.Getlay_cpt_itemIds(zcdrecord.status, blockid, frameId, Nothing, labelid) Then Return 0
        If Not LayParamClass.Getlay_cpt_property(blockid, New CadLib.PointDouble, Nothing, New CadLib.PointDouble, Nothing, Nothing, upheight, isneedHeight) Then Return 0
        ' A flag of 1 switches to the instance property "支撑点底标高(mm)"; a non-numeric property
        ' returns 0 without looking at the parameter value.
        If isneedHeight = 1 Then
            upheight = DBOperationClass.GetInsProperPapram(zcdrecord.type, "支撑点底标高(mm)")
            If IsNumeric(upheight) Then
                Return upheight
            Else
                Return 0
            End If
        End If
        ' Without the flag, the parameter value is returned only if numeric; a non-numeric value
        ' such as text also gives 0.
        If IsNumeric(upheight) Then
            Return upheight
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Point-dependent top for a component. The height string is chosen in priority order: instance
    ''' property when isneedProp is 1, the constant frbhItem when no start point is set, a polyline
    ''' calculation between the settings points, or a calculation between the object's own begin and
    ''' end points and its centre. Keywords are then resolved against the floor height.
    ''' </summary>
    Public Shared Function GetCptUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal Pt As CadLib.PointDouble, ByVal floorheight As Integer) As Integer

        Dim obj As CadLib.GraphicsBlock = Nothing
        Dim CptRecord As New CadLib.GraphyRec
        obj = CadObj.GetObjValue(fno, fid, CptRecord)


        Dim startPt As New CadLib.PointDouble
        Dim endpt As New CadLib.PointDouble
        Dim frbhItem As String = ""
        Dim begmzfItem As String = ""
        Dim upheight As String = ""  '自身高度标注项
        Dim isneedProp As Integer = 0
        Dim frameId As Integer = 0
        Dim blockid As Integer = 0
        Dim labelid As Integer = 0
        '获取参数设置
        LayParamClass.Getlay_cpt_itemIds(CptRecord.status, blockid, frameId, Nothing, labelid)
        ' The result of Getlay_cpt_itemIds is not checked, so blockid stays 0 if it fails; only a
        ' failed property lookup returns 0. The branches below test the isneedProp flag first,
        ' then whether startPt is set, then the object type.
        If Not LayParamClass.Getlay_cpt_property(blockid, startPt, frbhItem, endpt, begmzfItem, Nothing, Nothing, isneedProp) Then Return 0

        '如果有加点属性
        If isneedProp = 1 Then
            ' The instance property wins over every geometric calculation when isneedProp is 1.
            upheight = DBOperationClass.GetInsProperPapram(CptRecord.type, "楼层 顶标高(mm)")
        ElseIf ComponentMath.IsPtDblNothing(startPt) Then
            ' With no start point defined, frbhItem is taken as one height for every position on
            ' the object.
            upheight = frbhItem
        ElseIf TypeOf obj Is CadLib.PolyLineBlock Then
            '因为多段线法向不能识别顺时针和逆时针，所以计算法向时不一定准确
            upheight = ComponentMath.CalHeight(startPt, frbhItem, endpt, begmzfItem, Pt)
        Else
            ' Non-polyline objects use their own begin and end points and the centre of their
            ' bounding rectangle, so the sign of the position relative to the centre affects the
            ' result.
            Dim startPt1 As New CadLib.PointDouble
            Dim endpt1 As New CadLib.PointDouble
            Dim originPt As CadLib.PointDouble '中心点坐标
            originPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            obj.GetBegEndPoint(startPt1, endpt1)
            upheight = ComponentMath.CalHeight(startPt1, frbhItem, endpt1, begmzfItem, Pt, originPt)
            '点在中心点的左侧为正，右侧为负
        End If

        ' The keyword "取层高" maps to floorheight; after this assignment the final numeric check
        ' returns it.
        If upheight = "取层高" Then
            upheight = floorheight
        ElseIf IsNumeric(upheight) Then
            ' A numeric result returns immediately, so the keyword handling below runs only for
            ' non-numeric strings.
            Return upheight


        ElseIf upheight = "取柱高" Or Not IsNumeric(upheight) Then
            ' Every non-numeric string reaches this branch, "取柱高" included, and takes the instance
            ' top property, or floorheight if that is not numeric either.
            upheight = DBOperationClass.GetInsProperPapram(CptRecord.type, "楼层 顶标高(mm)")
            If Not IsNumeric(upheight) Then
                upheight = floorheight
            End If
        End If
        ' Last guard: anything still non-numeric gives 0 instead of failing the conversion.
        If Not IsNumeric(upheight) Then Return 0
        Return upheight
    End Function
    ''' <summary>
    ''' Whole-object top: the average of the two parameter top values. Example: "3000" and "3300"
    ''' give 3150; two non-numeric values both fall back to floorHeight, so the result is
    ''' floorHeight.
    ''' </summary>
    Public Shared Function GetCptUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer) As Integer
        Dim IsPorper As Integer = 0
        Dim upHeight1 As String = ""
        Dim upheight2 As String = ""
        ' This uses the eight-argument LayParamClass.GetPorperParam, not the seven-argument one in
        ' this class; a failure returns 0.
        If Not LayParamClass.GetPorperParam(CadObj, fno, fid, IsPorper, upHeight1, upheight2, Nothing, Nothing) Then Return 0
        ' With the flag set, both ends take the same instance property, so the average equals that
        ' property.
        If IsPorper = 1 Then
            Dim polerec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, polerec)

            upHeight1 = DBOperationClass.GetInsProperPapram(polerec.type, "楼层 顶标高(mm)")
            upheight2 = upHeight1
        End If
        If Not IsNumeric(upHeight1) Then
            upHeight1 = floorHeight
        End If

        If Not IsNumeric(upheight2) Then
            upheight2 = floorHeight
        End If

        ' The "/" operator gives a Double, and the Integer return rounds to even: (3000 + 3001) /
        ' 2 = 3000.5 returns 3000.
        Return (CInt(upHeight1) + CInt(upheight2)) / 2

    End Function

    ''' <summary>
    ''' Top of a board at point Pt. In the per-point case the top comes from the tip-board settings;
    ''' otherwise it is the same averaged parameter value as the no-point GetCptUpHeight, returned
    ''' as a Double.
    ''' </summary>
    Public Shared Function GetCPTBoardUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal Pt As CadLib.PointDouble, ByVal floorHeight As Integer) As Double
        Dim tipboardrecord As New CadLib.GraphyRec
        Dim poleup As Double
        Dim boardDown As Double
        Dim upPt As CadLib.PointDouble
        Dim downPt As CadLib.PointDouble
        CadObj.GetRecByfid(fno, fid, tipboardrecord)
        Dim tip_frameId As Integer = 0
        Dim tipId As Integer = 0
        Dim labelId As Integer = 0
        '获取标注信息是否属于细化标注情况的标注
        LayParamClass.Getlay_cpt_itemIds(tipboardrecord.status, tip_frameId, Nothing, tipId, labelId)

        ' Only tipId is tested; a non-zero id selects the tip-board calculation.
        If tipId <> 0 Or tipId <> 0 Then  '如果是细化标注情况（说明当前轴网插入点的标注为标高，为单独一个框）
            poleup = 0
            boardDown = 0
            ' Fills the coordinates of the two reference points and the poleup and boardDown
            ' values, which GetCPTHeightByTipboard combines with Pt.
            LayParamClass.GetLay_cpt_tipboard_param(tipId, upPt.X, upPt.Y, downPt.X, downPt.Y, poleup, boardDown)
            Return ComponentMath.GetCPTHeightByTipboard(Pt, upPt, downPt, poleup, boardDown)
        End If
        '非细化标注

        Dim IsPorper As Integer
        Dim upHeight1 As String
        Dim upheight2 As String
        IsPorper = 0
        upHeight1 = ""
        upheight2 = ""
        ' A failed parameter read returns 0 for the non-tip case.
        If Not LayParamClass.GetPorperParam(CadObj, fno, fid, IsPorper, upHeight1, upheight2, Nothing, Nothing) Then Return 0
        If IsPorper = 1 Then
            upHeight1 = DBOperationClass.GetInsProperPapram(tipboardrecord.type, "楼层 顶标高(mm)")
            upheight2 = upHeight1
        End If
        If Not IsNumeric(upHeight1) Then
            upHeight1 = floorHeight
        End If

        If Not IsNumeric(upheight2) Then
            upheight2 = floorHeight
        End If

        ' CInt rounds the average to an integer before it is widened back to Double, so callers
        ' never see a fractional half here.
        Return CInt((CInt(upHeight1) + CInt(upheight2)) / 2)

    End Function

    ''' <summary>
    ''' Same tip-board path as GetCPTBoardUpHeight; without a tip id the top comes from
    ''' GetJCCPTUpHeight, so Pt is ignored.
    ''' </summary>
    Public Shared Function GetCPTMTJUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal Pt As CadLib.PointDouble) As Double
        Dim tipboardrecord As New CadLib.GraphyRec
        Dim poleup As Double
        Dim boardDown As Double
        Dim upPt As CadLib.PointDouble
        Dim downPt As CadLib.PointDouble
        CadObj.GetRecByfid(fno, fid, tipboardrecord)
        Dim tip_frameId As Integer = 0
        Dim tipId As Integer = 0
        Dim labelId As Integer = 0
        '获取标注信息是否属于细化标注情况的标注
        LayParamClass.Getlay_cpt_itemIds(tipboardrecord.status, tip_frameId, Nothing, tipId, labelId)

        If tipId <> 0 Or tipId <> 0 Then  '如果是细化标注情况（说明当前轴网插入点的标注为标高，为单独一个框）
            poleup = 0
            boardDown = 0
            LayParamClass.GetLay_cpt_tipboard_param(tipId, upPt.X, upPt.Y, downPt.X, downPt.Y, poleup, boardDown)
            Return ComponentMath.GetCPTHeightByTipboard(Pt, upPt, downPt, poleup, boardDown)
        End If

        ' The Integer from GetJCCPTUpHeight is widened to the Double return type.
        Return GetJCCPTUpHeight(CadObj, fno, fid)
        
    End Function

    Public Shared Function GetDKupHeight() As Integer

    End Function

    Public Shared Function GetDKdownHeight() As Integer

    End Function


    ''' <summary>
    ''' Works upward: the bottom is read first and the opening's size is added, for example a bottom
    ''' of 900 plus 2100 gives a top of 3000.
    ''' </summary>
    Public Shared Sub GetMCDUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)


        '门洞上下标高默认为底标高到顶标高
        Dim mcdHeight As Integer
        ' GetCPTDowHeight yields 0 whenever no numeric bottom is available, so the opening then
        ' starts at floor level.
        dowHeight = GetCPTDowHeight(CadObj, fno, fid)
        Dim mcdRecord As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, mcdRecord)
        mcdHeight = GraphySizeClass.GetMCDHeight(mcdRecord.type)
        upHeight = dowHeight + mcdHeight

    End Sub

    ''' <summary>
    ''' 获取除墙以外的项的底标高 (月亮门，窗)
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCPTDowHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        ' Bottom elevation from the third parameter slot, replaced by the "楼层 底标高(mm)" instance
        ' property when the flag is set; a failed lookup or a non-numeric value gives 0.
        Dim IsPorper As Integer = 0
        Dim downHeight As String = ""
        If Not LayParamClass.GetPorperParam(CadObj, fno, fid, IsPorper, Nothing, Nothing, downHeight, Nothing) Then Return 0
        ' The instance property replaces the parameter value even if the parameter was numeric.
        If IsPorper = 1 Then
            Dim porperObjval As CadLib.GraphyRec

            porperObjval = New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, porperObjval)
            downHeight = DBOperationClass.GetInsProperPapram(porperObjval.type, "楼层 底标高(mm)")

        End If
        ' Example: a property of "450" returns 450, while an empty or text value returns 0.
        If Not IsNumeric(downHeight) Then
            downHeight = "0"
        End If
        Return downHeight
    End Function
    Public Shared Sub GetWallUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        '获取图元属性记录
        Dim walloRec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, walloRec)
        ' The top and bottom come from separate lookups, so each one falls back independently: the
        ' top to the floor height, the bottom to 0.
        upHeight = GetWallUpHeight(CadObj, fno, fid, floorheight)
        dowHeight = GetWallDowHeight(CadObj, fno, fid)

    End Sub

    ''' <summary>
    ''' Point overload: only the top depends on pt; the bottom is the same for the whole object.
    ''' </summary>
    Public Shared Sub GetWallUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByVal pt As CadLib.PointDouble, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        '获取图元属性记录
        Dim walloRec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, walloRec)
        upHeight = GetWallUpHeight(CadObj, fno, fid, pt, floorheight)
        dowHeight = GetWallDowHeight(CadObj, fno, fid)
    End Sub

    ''' <summary>
    ''' 获取除墙以外的ie项的上标高 （包括栏板，栏杆）
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="floorHeight">层高</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWallUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer) As Integer
        ' Whole-object top for walls and similar items. Panel and railing classes are sized from
        ' GetMapInfoSize plus the object's own bottom; other classes use the instance property or
        ' the parameter strings. The result is the average of two top strings, with floorHeight
        ' replacing non-numeric values.
        Dim IsPorper As Integer = 0
        Dim upheight1 As String = ""
        Dim upHeight2 As String = ""
        '从参数设置中获取值
        If Not GetPorperParam(CadObj, fno, fid, IsPorper, upheight1, upHeight2, Nothing) Then Return 0
        ' A failed parameter lookup returns 0 before any class-specific sizing.
        If IsPorper = 1 Then

            Dim porperObjval As CadLib.GraphyRec
            porperObjval = New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, porperObjval)

            ' The class name of the type decides which size entry is used; names other than "栏板"
            ' and "栏杆" fall through to the instance property.
            Dim kbName As String = DBOperationClass.GetClassName(porperObjval.type)
            If kbName = "栏板" Then
                Dim LbInfo() As Integer = Nothing
                DBOperationClass.GetMapInfoSize(porperObjval.type, LbInfo)
                Dim wallDowHeight As Integer = GetWallDowHeight(CadObj, fno, fid)
                Dim lbId As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(porperObjval.type))
                ' The size index depends on the graphic type: index 1 when it equals 85, otherwise
                ' index 3, unless ZDYAreaClass reports a custom area, whose height is used
                ' instead. Example: a size of 1100 over a bottom of 300 gives a top of 1400.
                If lbId = 85 Then
                    upheight1 = LbInfo(1) + wallDowHeight
                ElseIf Not ZDYAreaClass.IsZDYArea(DBOperationClass.GetGraphytype(porperObjval.type)) Then
                    upheight1 = LbInfo(3) + wallDowHeight
                Else
                    Dim zdyAeaHeight As Integer = ZDYAreaClass.GetZDYAreaHeight(DBOperationClass.GetGraphytype(porperObjval.type))
                    upheight1 = zdyAeaHeight + wallDowHeight
                End If
                ' Both ends take the same value, so the average below equals it.
                upHeight2 = upheight1
            ElseIf kbName = "栏杆" Then
                Dim LbInfo() As Integer = Nothing
                DBOperationClass.GetMapInfoSize(porperObjval.type, LbInfo)
                Dim wallDowHeight As Integer = GetWallDowHeight(CadObj, fno, fid)
                ' Railings always use size entry 0 added to the object's bottom.
                upheight1 = LbInfo(0) + wallDowHeight
                upHeight2 = upheight1

            Else
                ' Other classes read the instance top property, which replaces the parameter
                ' strings entirely.
                upheight1 = DBOperationClass.GetInsProperPapram(porperObjval.type, "楼层 顶标高(mm)")
                upHeight2 = upheight1
            End If

            If Not IsNumeric(upheight1) Then
                upheight1 = floorHeight
            End If
            If Not IsNumeric(upHeight2) Then
                upHeight2 = floorHeight
            End If
            If upHeight2 = "" Then
                upHeight2 = upheight1
            End If

            ' Both strings are numeric by this point, so the guard only protects the conversion.
            If Not IsNumeric(upheight1) Or Not IsNumeric(upHeight2) Then Return 0
            ' Average of the two tops with the Integer return rounding half to even, as in
            ' GetCptUpHeight.
            Return (CInt(upheight1) + CInt(upHeight2)) / 2
        End If
        Dim porperObjval2 As CadLib.GraphyRec
        porperObjval2 = New CadLib.GraphyRec
        ' Without the flag, the record is read again and the same class rules apply, but other
        ' classes keep the parameter strings instead of the instance property.
        CadObj.GetRecByfid(fno, fid, porperObjval2)

        Dim kbName2 As String = DBOperationClass.GetClassName(porperObjval2.type)
        If kbName2 = "栏板" Then
            Dim LbInfo() As Integer = Nothing
            DBOperationClass.GetMapInfoSize(porperObjval2.type, LbInfo)
            ' In this branch the custom-area check and height lookup are keyed by GetPubId of the
            ' type, while the graphic type tested against 85 comes through GetGraphytype.
            Dim lbId1 As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(porperObjval2.type))
            Dim wallDowHeight As Integer = GetWallDowHeight(CadObj, fno, fid)
            If lbId1 = 85 Then
                upheight1 = LbInfo(1) + wallDowHeight
            ElseIf Not ZDYAreaClass.IsZDYArea(DBOperationClass.GetPubId(porperObjval2.type)) Then
                upheight1 = LbInfo(3) + wallDowHeight
            Else
                Dim zdyAeaHeight As Integer = ZDYAreaClass.GetZDYAreaHeight(DBOperationClass.GetPubId(porperObjval2.type))
                upheight1 = zdyAeaHeight + wallDowHeight
            End If

            upHeight2 = upheight1
        ElseIf kbName2 = "栏杆" Then
            Dim LbInfo() As Integer = Nothing
            DBOperationClass.GetMapInfoSize(porperObjval2.type, LbInfo)
            Dim wallDowHeight As Integer = GetWallDowHeight(CadObj, fno, fid)
            upheight1 = LbInfo(0) + wallDowHeight
            upHeight2 = upheight1

        End If
        ' Parameter strings that are not numeric fall back to floorHeight, one end at a time, so a
        ' sloped setting with one blank end averages against the floor height.
        If Not IsNumeric(upheight1) Then
            upheight1 = floorHeight
        End If
        If Not IsNumeric(upHeight2) Then
            upHeight2 = floorHeight
        End If
        If upHeight2 = "" Then
            upHeight2 = upheight1
        End If
        If Not IsNumeric(upheight1) Or Not IsNumeric(upHeight2) Then Return 0
        ' Example: "2800" and floorHeight 3000 give 2900.
        Return (CInt(upheight1) + CInt(upHeight2)) / 2

    End Function


    ''' <summary>
    ''' Point-dependent wall top. When isneedProp is 1, panels and railings are sized as in the
    ''' overload above, without the custom-area case, and other classes take the instance property.
    ''' Without the flag, the class rules run before the geometric calculation from the settings
    ''' points, so panels and railings never slope.
    ''' </summary>
    Public Shared Function GetWallUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As CadLib.PointDouble, ByVal floorHeight As Integer) As Integer

        Dim obj As CadLib.GraphicsBlock = Nothing
        Dim CptRecord As New CadLib.GraphyRec
        obj = CadObj.GetObjValue(fno, fid, CptRecord)


        Dim startPt As New CadLib.PointDouble
        Dim endpt As New CadLib.PointDouble
        Dim frbhItem As String = ""
        Dim begmzfItem As String = ""
        Dim upheight As String = ""  '自身高度标注项
        Dim isneedProp As Integer = 0


        Dim frameId As Integer = 0
        Dim blockid As Integer = 0
        Dim labelid As Integer = 0
        '获取参数设置
        LayParamClass.Getlay_cpt_itemIds(CptRecord.status, blockid, frameId, Nothing, labelid)
        ' As in GetCptUpHeight, the item-id lookup is unchecked and only a failed property lookup
        ' returns 0.
        If Not LayParamClass.Getlay_cpt_property(blockid, startPt, frbhItem, endpt, begmzfItem, Nothing, Nothing, isneedProp) Then Return 0

        Dim kbName As String
        '如果有加点属性
        If isneedProp = 1 Then
            ' Panels and railings add their size entry to the object's own bottom, so their top
            ' follows the bottom elevation rather than the floor height.
            kbName = DBOperationClass.GetClassName(CptRecord.type)
            If kbName = "栏板" Then
                Dim LbInfo() As Integer = Nothing
                DBOperationClass.GetMapInfoSize(CptRecord.type, LbInfo)
                Dim wallDowHeight As Integer = GetWallDowHeight(CadObj, fno, fid)
                Dim lbId As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(CptRecord.type))
                ' Size entry 1 when the graphic type equals 85, entry 3 otherwise.
                If lbId = 85 Then
                    upheight = LbInfo(1) + wallDowHeight
                Else
                    upheight = LbInfo(3) + wallDowHeight
                End If
            ElseIf kbName = "栏杆" Then
                '获取位置
                Dim LbInfo() As Integer = Nothing
                DBOperationClass.GetMapInfoSize(CptRecord.type, LbInfo)
                Dim wallDowHeight As Integer = GetWallDowHeight(CadObj, fno, fid)
                upheight = LbInfo(0) + wallDowHeight
            Else
                upheight = DBOperationClass.GetInsProperPapram(CptRecord.type, "楼层 顶标高(mm)")
            End If
            If Not IsNumeric(upheight) Then
                upheight = floorHeight

            End If
            ' A non-numeric result has already been replaced by floorHeight, so the implicit
            ' conversion here succeeds.
            Return upheight
        End If

        ' The record is read again by (fno, fid) before the class name is taken for the non-flag
        ' path.
        CadObj.GetRecByfid(fno, fid, CptRecord)
        kbName = DBOperationClass.GetClassName(CptRecord.type)
        If kbName = "栏板" Then
            Dim LbInfo() As Integer = Nothing
            DBOperationClass.GetMapInfoSize(CptRecord.type, LbInfo)
            Dim lbId As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(CptRecord.type))
            Dim wallDowHeight As Integer = GetWallDowHeight(CadObj, fno, fid)
            If lbId = 85 Then
                upheight = LbInfo(1) + wallDowHeight
            Else
                upheight = LbInfo(3) + wallDowHeight
            End If
        ElseIf kbName = "栏杆" Then
            '获取位置
            Dim LbInfo() As Integer = Nothing
            DBOperationClass.GetMapInfoSize(CptRecord.type, LbInfo)
            Dim wallDowHeight As Integer = GetWallDowHeight(CadObj, fno, fid)
            upheight = LbInfo(0) + wallDowHeight
        ElseIf ComponentMath.IsPtDblNothing(startPt) Then
            ' With no start point set, frbhItem applies as one constant height over the whole
            ' wall.
            upheight = frbhItem
        ElseIf TypeOf obj Is CadLib.PolyLineBlock Then
            '因为多段线法向不能识别顺时针和逆时针，所以计算法向时不一定准确
            upheight = ComponentMath.CalHeight(startPt, frbhItem, endpt, begmzfItem, pt)
        Else
            ' Non-polyline walls use their own begin and end points and their centre for the
            ' calculation, as in GetCptUpHeight.
            Dim startPt1 As New CadLib.PointDouble
            Dim endpt1 As New CadLib.PointDouble
            Dim originPt As CadLib.PointDouble '中心点坐标
            originPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            obj.GetBegEndPoint(startPt1, endpt1)
            upheight = ComponentMath.CalHeight(startPt1, frbhItem, endpt1, begmzfItem, pt, originPt)
            '点在中心点的左侧为正，右侧为负
        End If

        ' Unlike GetCptUpHeight, the keywords get no special handling: any non-numeric string,
        ' "取层高" included, becomes floorHeight.
        If Not IsNumeric(upheight) Then
            upheight = floorHeight
        End If

        Return upheight


    End Function

    ''' <summary>
    ''' Wall bottoms follow the same rules as other components: a parameter or property value, or 0.
    ''' </summary>
    Public Shared Function GetWallDowHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        Return GetCPTDowHeight(CadObj, fno, fid)
    End Function

    ''' <summary>
    ''' 获取圈梁、反梁的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid">圈梁反梁的fid</param>
    ''' <param name="floorheight"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetQFUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, _
                                    ByVal wfno As Integer, ByVal wfid As Integer, _
                                    ByRef upHeight As Integer, ByRef dowHeight As Integer)
        '首先判断是圈梁还是反梁
        '圈梁的上标高取输入值，若没有则取层高
        Dim qldRecord As New CadLib.GraphyRec
        ' The class name of the record picks between the two beam rules; any other class leaves
        ' upHeight and dowHeight unchanged.
        CadObj.GetRecByfid(fno, fid, qldRecord)
        Dim kbname As String
        kbname = DBOperationClass.GetClassName(qldRecord.type)
        If kbname = "圈梁" Then
            Dim height As Integer
            Dim IsPorper As Integer = 0
            Dim upHeight1 As String = ""
            Dim downHeight As String = ""
            ' The first value slot supplies the top; a failed lookup exits with the outputs
            ' unchanged.
            If Not LayParamClass.GetPorperParam(CadObj, fno, fid, IsPorper, upHeight1, downHeight, Nothing, Nothing) Then Exit Sub
            If IsPorper = 1 Then
                upHeight1 = DBOperationClass.GetInsProperPapram(qldRecord.type, "楼层 顶标高(mm)")
            End If
            If Not IsNumeric(upHeight1) Then
                ' A missing top falls back to the host wall's top at (wfno, wfid), not to this
                ' object's own settings.
                upHeight1 = GetWallUpHeight(CadObj, wfno, wfid, floorheight)
            End If
            upHeight = upHeight1

            height = GraphySizeClass.GetQFGHeight(qldRecord.type)

            ' Example: a top of 3000 minus a size of 240 gives a bottom of 2760.
            dowHeight = upHeight - height
        ElseIf kbname = "反梁" Then
            ' dowHeight is set here before the parameter lookup, so if that lookup fails the
            ' caller keeps this value while upHeight stays unchanged.
            dowHeight = GetCPTDowHeight(CadObj, fno, fid)
            '反梁的上标高取下标高加梁宽
            Dim IsPorper As Integer = 0
            Dim upHeight1 As String = ""
            Dim upheight2 As String = ""
            Dim downHeight As String = ""
            Dim width As Integer
            If Not LayParamClass.GetPorperParam(CadObj, fno, fid, IsPorper, upHeight1, upheight2, downHeight, Nothing) Then Exit Sub
            If IsPorper = 1 Then
                downHeight = DBOperationClass.GetInsProperPapram(qldRecord.type, "楼层 底标高(mm)")
            End If
            ' A missing bottom falls back to the host wall's bottom.
            If Not IsNumeric(downHeight) Then
                downHeight = GetWallDowHeight(CadObj, wfno, wfid)
            End If
            dowHeight = downHeight

            width = GraphySizeClass.GetQFGHeight(qldRecord.type)

            ' Works upward: a bottom of 0 plus a size of 300 gives a top of 300.
            upHeight = dowHeight + width
        End If

    End Sub

    ''' <summary>
    ''' 获取过梁、窗台的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="floorheight"></param>
    ''' <param name="mfno"></param>
    ''' <param name="mfid"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetGCUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, _
                                    ByVal mfno As Integer, ByVal mfid As Integer, _
                                    ByRef upHeight As Integer, ByRef dowHeight As Integer)

        Dim qldRecord As New CadLib.GraphyRec
        ' The class name picks between the sill rule and the lintel rule; other classes leave both
        ' outputs unchanged.
        CadObj.GetRecByfid(fno, fid, qldRecord)
        Dim kbname As String
        kbname = DBOperationClass.GetClassName(qldRecord.type)
        If kbname = "窗台" Then
            Dim height As Integer
            Dim IsPorper As Integer = 0
            Dim upHeight1 As String = ""
            Dim downHeight As String = ""
            ' A failed parameter read exits without touching the outputs.
            If Not LayParamClass.GetPorperParam(CadObj, fno, fid, IsPorper, upHeight1, downHeight, Nothing, Nothing) Then Exit Sub
            If IsPorper = 1 Then
                upHeight1 = DBOperationClass.GetInsProperPapram(qldRecord.type, "楼层 顶标高(mm)")
            End If
            If Not IsNumeric(upHeight1) Then
                upHeight1 = "0"
                Dim MCDsize1 As Integer
                ' The literal 0 is passed to the ByRef top parameter, so the opening's top is
                ' discarded and only its bottom, returned in MCDsize1, becomes the sill's top.
                GetMCDUDHeight(CadObj, mfno, mfid, floorheight, 0, MCDsize1)
                upHeight1 = MCDsize1
            End If
            upHeight = upHeight1

            height = GraphySizeClass.GetQFGHeight(qldRecord.type)
            ' The sill hangs below the opening: an opening bottom of 900 with a size of 60 gives a
            ' sill from 840 to 900.
            dowHeight = upHeight - height
        ElseIf kbname = "过梁" Then
            '取门窗的底标高
            dowHeight = GetCPTDowHeight(CadObj, fno, fid)
            ' dowHeight already holds GetCPTDowHeight's value here, and that value remains if the
            ' parameter lookup below fails.
            Dim width As Integer
            Dim IsPorper As Integer = 0
            Dim upHeight1 As String = ""
            Dim upheight2 As String = ""
            Dim downHeight As String = ""

            If Not LayParamClass.GetPorperParam(CadObj, fno, fid, IsPorper, upHeight1, upheight2, downHeight, Nothing) Then Exit Sub
            If IsPorper = 1 Then
                downHeight = DBOperationClass.GetInsProperPapram(qldRecord.type, "楼层 底标高(mm)")
            End If
            If Not IsNumeric(downHeight) Then
                Dim MCDsize1 As Integer
                '再取门窗的顶标高

                GetMCDUDHeight(CadObj, mfno, mfid, floorheight, MCDsize1, 0)
                ' MCDsize1 now holds the opening's top, since the literal 0 takes the bottom
                ' output, so the lintel sits on top of the opening.
                downHeight = MCDsize1
            End If
            dowHeight = downHeight

            width = GraphySizeClass.GetQFGHeight(qldRecord.type)

            ' Example: an opening top of 2100 plus a size of 200 gives a lintel from 2100 to 2300.
            upHeight = dowHeight + width

        End If

    End Sub

    Public Shared Function GetJCCPTUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        '获取集材坑的顶绝对标高,从属性里面获取
        Dim IsPorper As Integer = 0
        Dim upHeight1 As String = ""
        ' Top value for the component, taken from the parameter strings or the "基础顶绝对标高(mm)"
        ' property; the keyword "取满基顶标高" is resolved by finding an overlapping object on a related
        ' layer and using that object's top.
        Dim upHeight2 As String = ""
        '如果在参数设置中直接设置了高度，取设置的高度
        '否则取基础的顶绝对标高,默认为原来的值(成一个框的情况下出现)
        If Not GetPorperParam(CadObj, fno, fid, IsPorper, upHeight1, upHeight2, Nothing) Then Return 0
        If IsPorper = 1 Then
            Dim JCLRec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, JCLRec)
            upHeight1 = DBOperationClass.GetInsProperPapram(JCLRec.type, "基础顶绝对标高(mm)")
            upHeight2 = upHeight1
        End If
        ' A blank second top copies the first, so a single entered value is not averaged against
        ' an empty string.
        If upHeight2 = "" Then upHeight2 = upHeight1

        ' The keyword case is resolved geometrically; every other string goes straight to the
        ' numeric check at the end.
        If upHeight1 = "取满基顶标高" Then
            '集材坑     （顺序）
            Dim JCLobj As CadLib.GraphicsBlock
            JCLobj = CadObj.GetObjValue(fno, fid)
            Dim mbr As New CadLib.MBRVar
            LayerObjectClass.GetMbrValue(JCLobj, mbr)
            ' The related layer number is derived from fno and the constant 807 through
            ' LayerObjectClass.Swalefno.
            Dim jcfno As Integer = LayerObjectClass.Swalefno(fno, 807)
            Dim fids() As Integer = Nothing
            ' Candidates are the objects on that layer whose extent falls within or meets this
            ' object's bounding rectangle, as selected by GetLayerObj with its last flag set.
            CadObj.GetLayerObj(jcfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
            ' No candidates at all returns 0.
            If fids Is Nothing Then Return 0
            For i As Integer = 0 To fids.Length - 1
                Dim bjcob As CadLib.GraphicsBlock
                bjcob = CadObj.GetObjValue(jcfno, fids(i))
                ' The first candidate that really overlaps wins and the loop stops; if none
                ' overlaps, the keyword string remains and the final check returns 0.
                If OverlayClass.IsOverGraphy(JCLobj, bjcob) Then
                    '有重叠
                    Dim pt1 As CadLib.PointDouble
                    ' The centre of this object's bounding rectangle is the point at which the
                    ' overlapping object's top is evaluated.
                    pt1 = New CadLib.PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)
                    Dim jcUpHeight As Integer = 0
                    Dim jcDowHeight As Integer = 0
                    ' GetMTJUDHeight is called with floor number 0 and may come back into
                    ' GetJCCPTUpHeight for the found object, so the two routines can recurse
                    ' through different objects.
                    GetMTJUDHeight(CadObj, pt1, jcfno, fids(i), 0, jcUpHeight, jcDowHeight)
                    upHeight1 = jcUpHeight
                    upHeight2 = upHeight1
                    Exit For
                End If
            Next
        End If

        ' Any non-numeric string, an unresolved keyword included, gives 0.
        If Not IsNumeric(upHeight1) Or Not IsNumeric(upHeight2) Then Return 0
        ' The average is rounded half to even by the Integer return.
        Return (CInt(upHeight1) + CInt(upHeight2)) / 2

    End Function
    ''' <summary>
    ''' 获取集材坑的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="pt"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetMTJUDHeight(ByVal CadObj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal floorNum As Integer, _
                                     ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' With no point given, the top comes from the object's own settings and the bottom
        ' subtracts its thickness from GetMTJPly.
        If ComponentMath.IsPtDblNothing(pt) Then
            upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
            Dim jcHeight As Integer
            Dim jcRec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, jcRec)
            jcHeight = GraphySizeClass.GetMTJPly(jcRec.type)
            dowHeight = upHeight - jcHeight
        Else
            '如果设置了提取标高情况，则从提取情况中获取标高,段泥井
            Dim poleup As Double
            Dim boardDown As Double
            Dim upPt As CadLib.PointDouble
            Dim downPt As CadLib.PointDouble
            poleup = 0
            boardDown = 0
            ' If the tip-board parameters cannot be read, the Sub exits with the outputs
            ' unchanged.
            If Not LayParamClass.GetTipBaordParam(CadObj, fno, fid, upPt, downPt, poleup, boardDown) Then Exit Sub
            ' A poleup of practically zero means no sloped reference is set, so boardDown is used
            ' directly as the top and no floor level is added.
            If Math.Abs(poleup - 0) < 0.001 Then
                upHeight = boardDown
            Else
                upHeight = ComponentMath.GetCPTHeightByTipboard(pt, upPt, downPt, poleup, boardDown)
                '根据楼层号参数设置里面的高度。
                Dim floorMdbHeight As Double = PaperClass.GetfloorLDMBG(g_db, floorNum)
                ' The floor-level value for floorNum is multiplied by 1000 and rounded before it
                ' is added: a calculated 250 plus a level of 3.6 gives 3850.
                upHeight += CInt(floorMdbHeight * 1000)
            End If

            Dim mtjRecord As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, mtjRecord)
            Dim height As Integer
            height = GraphySizeClass.GetMTJPly(mtjRecord.type)
            ' The thickness is subtracted in both branches, so the bottom always follows the
            ' resolved top.
            dowHeight = upHeight - height
        End If

    End Sub

    ''' <summary>
    ''' 获取大理石踢脚的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetDLCTUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim height As Integer
        Dim dltjRecord As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, dltjRecord)
        ' The size is keyed by GetPubId of the type, not by the type itself, and the top comes
        ' from GetJCCPTUpHeight.
        height = GraphySizeClass.GetDLJCHeight(DBOperationClass.GetPubId(dltjRecord.type))
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        dowHeight = upHeight - height

    End Sub

    ''' <summary>
    ''' 获取集水井的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetJSJUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                     ByRef upHeight As Integer, ByRef dowHeight As Integer)

        Dim height As Integer
        Dim dltjRecord As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, dltjRecord)
        ' Same calculation as GetDLCTUDHeight: GetDLJCHeight keyed by GetPubId, subtracted from
        ' the GetJCCPTUpHeight top.
        height = GraphySizeClass.GetDLJCHeight(DBOperationClass.GetPubId(dltjRecord.type))
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        dowHeight = upHeight - height

    End Sub

    ''' <summary>
    ''' 获取核井的上下标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetHJDUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim height As Integer
        Dim dltjRecord As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, dltjRecord)
        ' Here the depth comes from GetMTJPly keyed by the type directly; the bottom is that depth
        ' below the GetJCCPTUpHeight top.
        height = GraphySizeClass.GetMTJPly(dltjRecord.type)
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        dowHeight = upHeight - height

    End Sub
End Class
