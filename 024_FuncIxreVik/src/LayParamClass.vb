''' <summary>
''' Keeps the database rows that describe a drawn component's attributes, reached through the
''' lay_cpt_item id held in the graphic record's status field. An item row links to a property row
''' (heights, the IsProper flag and two anchor points), a pole row, a tip-board row and a lay_Param
''' set, with 0 meaning no link. No method here updates a row in place: the Edit and Apend methods
''' fetch next ids, insert fresh rows (usually the linked rows before the item that points at them)
''' and return the new item id, most of them returning 0 when a read fails. The getters walk the
''' same chain and fall back to the component type's instance parameters or the floor height when a
''' stored height is missing or not numeric.
''' </summary>
Public Class LayParamClass
    ''' <summary>
    ''' Writes one lay_Param row per (type, name, value) triple under set id pid, so the array
    ''' length must be a multiple of 3; six entries give rows at i = 0 and i = 3. A null array
    ''' writes nothing and an empty one skips the loop. params(i) is converted to Integer
    ''' implicitly, so a non-numeric type entry throws.
    ''' </summary>
    Public Shared Sub Insertlay_Param(pid As Integer, params As String())
        If params Is Nothing Then Return
        For i As Integer = 0 To params.Length - 1 Step 3
            Dim Itemtype As Integer = params(i)
            Dim itemname As String = params(i + 1)
            Dim itemvalue As String = params(i + 2)
            SqlDbOperating.DBOperationClass.Insertlay_Param(pid, Itemtype, itemname, itemvalue)
        Next
    End Sub

    ''' <summary>
    ''' Returns the component's top elevation as the mean of its two stored top heights, for callers
    ''' that need one value.
    ''' </summary>
    Public Shared Function GetCPTUpHeight(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, floorHeight As Integer) As Integer
        Dim IsProper As Integer = 0
        Dim upHeight1 As String = ""
        Dim upheight2 As String = ""
        ' A failed item or property lookup returns 0 at once, before any fallback to floorHeight.
        If Not FuncIxreVik.LayParamClass.GetPorperParam(CadObj, fno, fid, IsProper, upHeight1, upheight2, Nothing, Nothing) Then Return 0
        ' IsProper = 1 means the row holds no heights of its own, so both ends take the type's '楼层
        ' 顶标高(mm)' instance parameter.
        If IsProper = 1 Then
            Dim rec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            upHeight1 = SqlDbOperating.DBOperationClass.GetInsProperPapram(rec.type, "楼层 顶标高(mm)")
            upheight2 = upHeight1
        End If
        ' Any height that isn't numeric, an empty string included, falls back to the caller's
        ' floor height, which is stored in the String variable by implicit conversion.
        If Not IsNumeric(upHeight1) Then upHeight1 = floorHeight
        If Not IsNumeric(upheight2) Then upheight2 = floorHeight
        ' The sum divided by 2 is a Double that is rounded half-to-even when it is returned as
        ' Integer: 3000 and 3001 give 3000.5, returned as 3000; 3001 and 3002 give 3001.5,
        ' returned as 3002.
        Return (CInt(upHeight1) + CInt(upheight2)) / 2
    End Function

    ''' <summary>
    ''' Fills the tip-board geometry for a component. With a tip-board row, every output comes from
    ''' it; without one, only angle (set to 0) and height are filled, and pt1 and pt2 keep what the
    ''' caller passed. Returns False only when the item or tip-board read fails.
    ''' </summary>
    Public Shared Function GetTipBaordParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, ByRef pt1 As CadLib.PointDouble, ByRef pt2 As CadLib.PointDouble, ByRef angle As Double, ByRef height As Double) As Boolean
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim cpt_itemId As Integer = 0
        Dim tipId As Integer = 0
        Dim paramId As Integer = 0
        ' The item id comes from the record's status; the pole id isn't needed here, so Nothing is
        ' passed for it.
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(Rec.status, cpt_itemId, Nothing, tipId, paramId) Then Return False
        If tipId = 0 Then
            angle = 0
            Dim uppheight As String = ""
            Dim upheight2 As String = ""
            Dim IsProper As Integer = 0
            Dim cptid As Integer = cpt_itemId
            Dim pt As New CadLib.PointDouble
            Dim propPt2 As New CadLib.PointDouble
            Dim downHeight As String = Nothing
            ' The property row supplies the top height. Its Boolean isn't checked, so the numeric
            ' test below decides what happens with whatever uppheight holds afterwards.
            SqlDbOperating.DBOperationClass.GetLay_cpt_property(cptid, pt, uppheight, propPt2, upheight2, downHeight, Nothing, IsProper)
            '0代表无构件高度*****************
            If IsProper = 1 Then
                ' For IsProper = 1 the top height comes from the type's instance parameters: the
                ' '满堂基础(桩承台)' class uses '基础顶绝对标高(mm)' and every other class uses '楼层 顶标高(mm)'.
                Dim lx As String = SqlDbOperating.DBOperationClass.GetClassName(Rec.type)
                If lx = "满堂基础(桩承台)" Then
                    uppheight = SqlDbOperating.DBOperationClass.GetInsProperPapram(Rec.type, "基础顶绝对标高(mm)")
                Else
                    uppheight = SqlDbOperating.DBOperationClass.GetInsProperPapram(Rec.type, "楼层 顶标高(mm)")
                End If

            End If
            ' A missing or non-numeric height falls back to the floor height of the layer that
            ' owns the paper found from fno.
            If Not IsNumeric(uppheight) Then
                Dim fnoLay As Integer = fno / 10000
                Dim layerId As Integer = SqlDbOperating.PaperClass.Getlayerfrom(GraphicsMathLib.LayerObjectClass.GetPaperIdByFno(fno))
                height = SqlDbOperating.PaperClass.GetFloorHeight(layerId)
            Else
                ' CInt rounds the text value, so '3200.6' yields a height of 3201.
                height = CInt(uppheight)
            End If
            Return True
        Else
            ' With a tip-board row, both points, the angle and the height are read straight into
            ' the outputs.
            If Not SqlDbOperating.DBOperationClass.GetLay_cpt_tipboard_param(tipId, pt1.X, pt1.Y, pt2.X, pt2.Y, angle, height) Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Creates a copy of a component's attribute rows rotated by Rotate about Pt and returns the
    ''' new item id, or 0 when any linked row can't be read. Each linked row is read, its points are
    ''' rotated and it is written again under a fresh id; the rows it was read from are not modified
    ''' here.
    ''' </summary>
    Public Shared Function EditLayParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, Pt As CadLib.PointDouble, Rotate As Double) As Integer
        Dim rec As New CadLib.GraphyRec : Dim Lay As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        Dim cpt_property As Integer = 0 '包含了属性的id编号
        Dim pole_paramId As Integer = 0
        Dim tipboard_paramId As Integer = 0
        Dim cpt_PapramId As Integer
        ' Splits the item into its four link ids; a 0 id means that part is absent and is skipped
        ' below.
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(rec.status, cpt_property, pole_paramId, tipboard_paramId, cpt_PapramId) Then Return 0
        '地梁属性包***************
        Dim uppheight As String = ""
        Dim uppheight2 As String = ""
        Dim downHeight As String = ""
        Dim zcdheight As String = ""
        Dim propPt As New CadLib.PointDouble
        Dim Pt2 As New CadLib.PointDouble
        Dim IsProper As Integer = 0

        If cpt_property <> 0 Then
            ' Heights, the flag and both anchor points are copied as they are; only the points
            ' change.
            If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cpt_property, propPt, uppheight, Pt2, uppheight2, downHeight, zcdheight, IsProper) Then Return 0
            ' The points are rotated only when the first anchor point is set; an unset point is
            ' written back as read.
            If Not GraphicsMathLib.ComponentMath.IsPtDblNothing(propPt) Then
                Dim Ptbeg As New CadLib.PointDouble, Ptend As New CadLib.PointDouble
                Lay.GetBegEndPoint(Ptbeg, Ptend)
                '顺时针旋转已经完成
                GraphicsMathLib.ComponentMath.RotatePoint(propPt, Rotate, Pt)
                GraphicsMathLib.ComponentMath.RotatePoint(Pt2, Rotate, Pt)
            End If
        End If
        '标注属性的桩包*****************
        Dim pole_pt As New CadLib.PointDouble
        Dim pole_eddy As Double = 0
        Dim pole_jxAng As Double = 0
        If pole_paramId <> 0 Then
            ' The pole's insertion point turns with the component, and its eddy angle is advanced
            ' by Rotate when the copy is written.
            If Not SqlDbOperating.DBOperationClass.GetLay_pole_param(pole_paramId, pole_pt.X, pole_pt.Y, pole_eddy, pole_jxAng) Then Return 0
            GraphicsMathLib.ComponentMath.RotatePoint(pole_pt, Rotate, Pt)
        Else
            pole_paramId = 0
        End If
        '标识属性包****************** 
        Dim tipboard_pt1 As New CadLib.PointDouble
        Dim tipboard_pt2 As New CadLib.PointDouble
        Dim tipboard_angle As Double = 0
        Dim tipboard_height As Double = 0
        If tipboard_paramId <> 0 Then
            If Not SqlDbOperating.DBOperationClass.GetLay_cpt_tipboard_param(tipboard_paramId, tipboard_pt1.X, tipboard_pt1.Y, tipboard_pt2.X, tipboard_pt2.Y, tipboard_angle, tipboard_height) Then Return 0
            ' Both tip-board points turn about Pt; the tip-board angle and height are copied
            ' unchanged.
            GraphicsMathLib.ComponentMath.RotatePoint(tipboard_pt1, Rotate, Pt)
            GraphicsMathLib.ComponentMath.RotatePoint(tipboard_pt2, Rotate, Pt)
        Else
            tipboard_paramId = 0
        End If
        ' A property row is always written. When the item had none, it holds empty heights,
        ' IsProper 0 and the default points.
        Dim cpt_propertyId As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_propertyNextId()
        SqlDbOperating.DBOperationClass.InsertLay_cpt_property(cpt_propertyId, IsProper, uppheight, uppheight2, downHeight, zcdheight, propPt.X, propPt.Y, Pt2.X, Pt2.Y)
        '地梁属性包**************
        Dim Pole_cptid As Integer = 0
        ' Linked rows are inserted before the item so that the item can reference their new ids;
        ' an absent pole stays 0.
        If pole_paramId <> 0 Then
            Pole_cptid = SqlDbOperating.DBOperationClass.GetLay_Pole_paramNextId()
            ' Eddy gains the rotation: a pole at 30 rotated by 90 is stored at 120.
            SqlDbOperating.DBOperationClass.Insertlay_pole_param(Pole_cptid, pole_pt.X, pole_pt.Y, pole_eddy + Rotate, pole_jxAng)
        Else
            Pole_cptid = 0
        End If
        ' '标识独立属性表**********
        Dim cpt_tipboard As Integer = 0
        If tipboard_paramId <> 0 Then
            cpt_tipboard = SqlDbOperating.DBOperationClass.Getlay_tipBoard_paramNextId()
            SqlDbOperating.DBOperationClass.Insertlay_tipBoard_Param(cpt_tipboard, tipboard_pt1, tipboard_pt2, tipboard_angle, tipboard_height)
        Else
            tipboard_paramId = 0
        End If
        Dim layparamid As Integer = cpt_PapramId
        ' The lay_Param set id is reused as it is unless the set has a numeric '方向' entry, which
        ' must turn with the component.
        If cpt_PapramId <> 0 Then

            Dim angstr As String = ""
            SqlDbOperating.DBOperationClass.Getlay_Param(cpt_PapramId, "方向", angstr)
            If IsNumeric(angstr) Then
                ' A stored direction of 45 rotated by 90 becomes 135, formatted by CTDbl before it
                ' is stored as text.
                Dim ang As Double = CDbl(angstr) + Rotate
                ' The new set holds only the '方向' entry, with item type 1; no other entries of the
                ' old set are written into it.
                layparamid = SqlDbOperating.DBOperationClass.GetLay_ParamNextId
                SqlDbOperating.DBOperationClass.Insertlay_Param(layparamid, 1, "方向", GraphicsMathLib.ComponentMath.CTDbl(ang))
            End If
        End If

        ' The item row goes last. It references the new property, pole and tip-board ids and
        ' either the reused or the new parameter set id.
        Dim cpt_item_id As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId()
        SqlDbOperating.DBOperationClass.Insertlay_cpt_item(cpt_item_id, cpt_propertyId, Pole_cptid, cpt_tipboard, layparamid)
        Return cpt_item_id
    End Function

    ''' <summary>
    ''' Creates a copy of the component's attribute rows moved by Offlen along Angle and returns the
    ''' new item id, or 0 when a read fails. The read, transform and insert flow matches the rotate
    ''' overload, but here GetExtendPt returns each moved point and the result is assigned back.
    ''' </summary>
    Public Shared Function EditLayParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, Offlen As Double, Angle As Double) As Integer
        Dim rec As New CadLib.GraphyRec : Dim Lay As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        Dim cpt_property As Integer = 0 '包含了属性的id编号
        Dim pole_paramId As Integer = 0
        Dim tipboard_paramId As Integer = 0
        Dim cpt_PapramId As Integer
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(rec.status, cpt_property, pole_paramId, tipboard_paramId, cpt_PapramId) Then Return 0
        '地梁属性包***************
        Dim uppheight As String = ""
        Dim uppheight2 As String = ""
        Dim downHeight As String = ""
        Dim zcdheight As String = ""
        Dim pt As New CadLib.PointDouble
        Dim Pt2 As New CadLib.PointDouble
        Dim IsProper As Integer = 0

        If cpt_property <> 0 Then
            If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cpt_property, pt, uppheight, Pt2, uppheight2, downHeight, zcdheight, IsProper) Then Return 0
            ' Points move only when the first anchor point is set.
            If Not GraphicsMathLib.ComponentMath.IsPtDblNothing(pt) Then
                Dim Ptbeg As New CadLib.PointDouble, Ptend As New CadLib.PointDouble
                Lay.GetBegEndPoint(Ptbeg, Ptend)
                '延伸已经完成
                pt = GraphicsMathLib.ComponentMath.GetExtendPt(pt, Angle, Offlen)
                Pt2 = GraphicsMathLib.ComponentMath.GetExtendPt(Pt2, Angle, Offlen)
            End If
        End If
        '标注属性的桩包*****************
        Dim pole_pt As New CadLib.PointDouble
        Dim pole_eddy As Double = 0
        Dim pole_jxAng As Double = 0
        If pole_paramId <> 0 Then
            If Not SqlDbOperating.DBOperationClass.GetLay_pole_param(pole_paramId, pole_pt.X, pole_pt.Y, pole_eddy, pole_jxAng) Then Return 0
            ' A move doesn't turn the pole, so its eddy and mirror angles are copied unchanged.
            pole_pt = GraphicsMathLib.ComponentMath.GetExtendPt(pole_pt, Angle, Offlen)
        Else
            pole_paramId = 0
        End If
        '标识属性包****************** 
        Dim tipboard_pt1 As New CadLib.PointDouble
        Dim tipboard_pt2 As New CadLib.PointDouble
        Dim tipboard_angle As Double = 0
        Dim tipboard_height As Double = 0
        If tipboard_paramId <> 0 Then
            If Not SqlDbOperating.DBOperationClass.GetLay_cpt_tipboard_param(tipboard_paramId, tipboard_pt1.X, tipboard_pt1.Y, tipboard_pt2.X, tipboard_pt2.Y, tipboard_angle, tipboard_height) Then Return 0
            tipboard_pt1 = GraphicsMathLib.ComponentMath.GetExtendPt(tipboard_pt1, Angle, Offlen)
            tipboard_pt2 = GraphicsMathLib.ComponentMath.GetExtendPt(tipboard_pt2, Angle, Offlen)
        Else
            tipboard_paramId = 0
        End If
        Dim cpt_propertyId As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_propertyNextId()
        ' As in the rotate overload, a property row is written even when the item had none.
        SqlDbOperating.DBOperationClass.InsertLay_cpt_property(cpt_propertyId, IsProper, uppheight, uppheight2, downHeight, zcdheight, pt.X, pt.Y, Pt2.X, Pt2.Y)
        '地梁属性包**************
        Dim Pole_cptid As Integer = 0
        If pole_paramId <> 0 Then
            Pole_cptid = SqlDbOperating.DBOperationClass.GetLay_Pole_paramNextId()
            SqlDbOperating.DBOperationClass.Insertlay_pole_param(Pole_cptid, pole_pt.X, pole_pt.Y, pole_eddy, pole_jxAng)
        Else
            Pole_cptid = 0
        End If
        ' '标识独立属性表**********
        Dim cpt_tipboard As Integer = 0
        If tipboard_paramId <> 0 Then
            cpt_tipboard = SqlDbOperating.DBOperationClass.Getlay_tipBoard_paramNextId
            SqlDbOperating.DBOperationClass.Insertlay_tipBoard_Param(cpt_tipboard, tipboard_pt1, tipboard_pt2, tipboard_angle, tipboard_height)
        Else
            tipboard_paramId = 0
        End If
        ' A move leaves the direction unchanged, so the existing lay_Param set id is linked again
        ' and no parameter row is written.
        Dim layparamid As Integer = cpt_PapramId

        Dim cpt_item_id As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId()
        SqlDbOperating.DBOperationClass.Insertlay_cpt_item(cpt_item_id, cpt_propertyId, Pole_cptid, cpt_tipboard, layparamid)
        Return cpt_item_id
    End Function

    ''' <summary>
    ''' Creates a copy of the component's attribute rows mirrored across the line jxpt1–jxpt2 and
    ''' returns the new item id, or 0 when a read fails. Points are reflected with GetJXPt, and the
    ''' pole's angles follow the two-step rule below.
    ''' </summary>
    Public Shared Function EditJXLayParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, jxpt1 As CadLib.PointDouble, jxpt2 As CadLib.PointDouble) As Integer
        Dim rec As New CadLib.GraphyRec : Dim Lay As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        Dim cpt_property As Integer = 0 '包含了属性的id编号
        Dim pole_paramId As Integer = 0
        Dim tipboard_paramId As Integer = 0
        Dim cpt_PapramId As Integer
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(rec.status, cpt_property, pole_paramId, tipboard_paramId, cpt_PapramId) Then Return 0
        '地梁属性包***************
        Dim uppheight As String = ""
        Dim uppheight2 As String = ""
        Dim downHeight As String = ""
        Dim zcdheight As String = ""
        Dim pt As New CadLib.PointDouble
        Dim Pt2 As New CadLib.PointDouble
        Dim IsProper As Integer = 0

        If cpt_property <> 0 Then
            If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cpt_property, pt, uppheight, Pt2, uppheight2, downHeight, zcdheight, IsProper) Then Return 0
            If Not GraphicsMathLib.ComponentMath.IsPtDblNothing(pt) Then
                Dim Ptbeg As New CadLib.PointDouble, Ptend As New CadLib.PointDouble
                Lay.GetBegEndPoint(Ptbeg, Ptend)
                '镜像已经完成
                pt = GraphicsMathLib.ComponentMath.GetJXPt(jxpt1, jxpt2, pt)
                Pt2 = GraphicsMathLib.ComponentMath.GetJXPt(jxpt1, jxpt2, Pt2)
            End If
        End If
        '标注属性的桩包*****************
        Dim pole_pt As New CadLib.PointDouble
        Dim pole_eddy As Double = 0
        Dim pole_jxAng As Double = 0
        If pole_paramId <> 0 Then
            If Not SqlDbOperating.DBOperationClass.GetLay_pole_param(pole_paramId, pole_pt.X, pole_pt.Y, pole_eddy, pole_jxAng) Then Return 0
            ' The pole's insertion point is reflected here; its angles are worked out when the
            ' pole row is written.
            pole_pt = GraphicsMathLib.ComponentMath.GetJXPt(jxpt1, jxpt2, pole_pt)
        Else
            pole_paramId = 0
        End If
        '标识属性包****************** 
        Dim tipboard_pt1 As New CadLib.PointDouble
        Dim tipboard_pt2 As New CadLib.PointDouble
        Dim tipboard_angle As Double = 0
        Dim tipboard_height As Double = 0
        If tipboard_paramId <> 0 Then
            If Not SqlDbOperating.DBOperationClass.GetLay_cpt_tipboard_param(tipboard_paramId, tipboard_pt1.X, tipboard_pt1.Y, tipboard_pt2.X, tipboard_pt2.Y, tipboard_angle, tipboard_height) Then Return 0
            ' The tip-board points are reflected, while its angle and height are copied unchanged.
            tipboard_pt1 = GraphicsMathLib.ComponentMath.GetJXPt(jxpt1, jxpt2, tipboard_pt1)
            tipboard_pt2 = GraphicsMathLib.ComponentMath.GetJXPt(jxpt1, jxpt2, tipboard_pt2)
        Else
            tipboard_paramId = 0
        End If
        Dim cpt_propertyId As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_propertyNextId()
        SqlDbOperating.DBOperationClass.InsertLay_cpt_property(cpt_propertyId, IsProper, uppheight, uppheight2, downHeight, zcdheight, pt.X, pt.Y, Pt2.X, Pt2.Y)
        '地梁属性包**************
        Dim Pole_cptid As Integer = 0
        If pole_paramId <> 0 Then
            Pole_cptid = SqlDbOperating.DBOperationClass.GetLay_Pole_paramNextId()
            ' pole_jxAng = -1 means no mirror is pending. A first mirror only records the
            ' mirror-line angle. A second mirror applies both reflections to eddy at once and
            ' clears the pending state. For example, with jxAng 20, eddy 30 and a second line at
            ' 90: 40 - 30 = 10, then 180 - 10 = 170, which equals rotating 30 by twice the 70
            ' degrees between the two lines.
            If pole_jxAng <> -1 Then
                '偏移影响镜像
                pole_eddy = pole_jxAng * 2 - pole_eddy
                Dim pt1ang As Double = GraphicsMathLib.ComponentMath.GetLineAngle(jxpt1, jxpt2, 0.01)
                pole_eddy = pt1ang * 2 - pole_eddy
                pole_jxAng = -1
            Else
                '求镜像线段与水平线夹角
                pole_jxAng = GraphicsMathLib.ComponentMath.GetLineAngle(jxpt1, jxpt2, 0.01)
                If pole_jxAng >= 180 Then
                    pole_jxAng = pole_jxAng - 180
                End If
            End If
            '地梁/梁属性
            SqlDbOperating.DBOperationClass.Insertlay_pole_param(Pole_cptid, pole_pt.X, pole_pt.Y, pole_eddy, pole_jxAng)
        Else
            Pole_cptid = 0
        End If
        ' '标识独立属性表**********
        Dim cpt_tipboard As Integer = 0
        If tipboard_paramId <> 0 Then
            cpt_tipboard = SqlDbOperating.DBOperationClass.Getlay_tipBoard_paramNextId()
            SqlDbOperating.DBOperationClass.Insertlay_tipBoard_Param(cpt_tipboard, tipboard_pt1, tipboard_pt2, tipboard_angle, tipboard_height)
        Else
            tipboard_paramId = 0
        End If
        ' Mirroring keeps the lay_Param set id unchanged.
        Dim layparamid As Integer = cpt_PapramId

        Dim cpt_item_id As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId()
        SqlDbOperating.DBOperationClass.Insertlay_cpt_item(cpt_item_id, cpt_propertyId, Pole_cptid, cpt_tipboard, layparamid)
        Return cpt_item_id
    End Function

    ''' <summary>
    ''' Classifies the component's property row: 0 when IsProper = 1, 1 when the row has no anchor
    ''' point, 2 when it has one, and 3 when the item or property lookup fails. The two-point
    ''' EditLayParam branches on this value.
    ''' </summary>
    Public Shared Function GetProperType(CadObj As CadLib.CadCore, fno As Integer, fid As Integer) As Integer
        Dim rec As New CadLib.GraphyRec : CadObj.GetRecByfid(fno, fid, rec)
        Dim cpt_property As Integer = 0
        Dim tipboard_paramId As Integer = 0
        Dim pole_PapramId As Integer = 0
        Dim parample_ID As Integer = 0
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(rec.status, cpt_property, pole_PapramId, tipboard_paramId, parample_ID) Then Return 3
        Dim IsProper As Integer = 0
        Dim pt As New CadLib.PointDouble
        Dim cptId As Integer = cpt_property
        If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cptId, pt, Nothing, Nothing, Nothing, Nothing, Nothing, IsProper) Then Return 3
        If IsProper = 1 Then Return 0  '偏移量为0
        If GraphicsMathLib.ComponentMath.IsPtDblNothing(pt) Then Return 1  '没有实际属性表
        Return 2  '实际属性表
    End Function

    ''' <summary>
    ''' Gives the same classification as the overload above, starting from an item id instead of a
    ''' drawn record.
    ''' </summary>
    Public Shared Function GetProperType(id As Integer) As Integer
        Dim cpt_property As Integer = 0
        Dim tipboard_paramId As Integer = 0
        Dim pole_PapramId As Integer = 0
        Dim parample_ID As Integer = 0
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(id, cpt_property, pole_PapramId, tipboard_paramId, parample_ID) Then Return 3
        Dim IsProper As Integer = 0
        Dim pt As New CadLib.PointDouble
        Dim cptId As Integer = cpt_property
        If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cptId, pt, Nothing, Nothing, Nothing, Nothing, Nothing, IsProper) Then Return 3
        If IsProper = 1 Then Return 0  '偏移量为0
        If GraphicsMathLib.ComponentMath.IsPtDblNothing(pt) Then Return 1  '没有实际属性表
        Return 2  '实际属性表
    End Function

    ''' <summary>
    ''' Rebuilds the component's attributes for the span Pt1–pt2 and returns the new item id, or 0
    ''' for type 3 or a failed read. In every branch the new item keeps the lay_Param set id but
    ''' links no pole or tip-board row.
    ''' </summary>
    Public Shared Function EditLayParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, Pt1 As CadLib.PointDouble, pt2 As CadLib.PointDouble) As Integer
        Dim properType As Integer = GetProperType(CadObj, fno, fid)
        ' Type 0: new ids are fetched before the lookup and go unused if it fails. The new
        ' property row again has IsProper 1, with zero points and no heights.
        If properType = 0 Then
            Dim newItemId As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId
            Dim cpt_property As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_propertyNextId
            Dim parample_ID As Integer = 0

            Dim rec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            Dim tipboard_paramId As Integer = 0
            Dim pole_PapramId As Integer = 0
            Dim status As Integer = rec.status
            Dim cpt_itemId As Integer = 0
            If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(status, cpt_itemId, pole_PapramId, tipboard_paramId, parample_ID) Then Return 0
            SqlDbOperating.DBOperationClass.Insertlay_cpt_item(newItemId, cpt_property, 0, 0, parample_ID)
            ' Here the item row is inserted before the property row it points at, the reverse of
            ' the order used elsewhere in this class.
            SqlDbOperating.DBOperationClass.InsertLay_cpt_property(cpt_property, 1, Nothing, Nothing, Nothing, Nothing, 0, 0, 0, 0)
            Return newItemId
        ElseIf properType = 1 Then
            Dim rec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            Dim cpt_itemId As Integer = 0
            Dim parample_ID As Integer = 0
            Dim pole_PapramId As Integer = 0
            Dim status As Integer = rec.status
            Dim tipboard_paramId As Integer = 0
            If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(status, cpt_itemId, tipboard_paramId, pole_PapramId, parample_ID) Then Return 0
            Dim uppheight As String = ""
            Dim downheight As String = ""
            Dim zcdheight As String = ""
            Dim cptId As Integer = cpt_itemId
            Dim pt As New CadLib.PointDouble
            Dim propPt2 As New CadLib.PointDouble
            Dim uppheight2 As String = Nothing
            Dim IsProper As Integer = 0
            If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cptId, pt, uppheight, propPt2, uppheight2, downheight, zcdheight, IsProper) Then Return 0
            Dim cpt_property As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId
            Dim cpt_propertyId As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_propertyNextId
            SqlDbOperating.DBOperationClass.Insertlay_cpt_item(cpt_property, cpt_propertyId, 0, 0, parample_ID)
            SqlDbOperating.DBOperationClass.InsertLay_cpt_property(cpt_propertyId, 0, uppheight, uppheight, downheight, zcdheight, 0, 0, 0, 0)
            Return cpt_property
        ElseIf properType = 2 Then
            Dim tempblk As CadLib.GraphicsBlock = Nothing
            Dim rec As New CadLib.GraphyRec
            tempblk = CadObj.GetObjValue(fno, fid, rec)

            Dim cpt_itemId As Integer = 0
            Dim parample_ID As Integer = 0
            Dim pole_PapramId As Integer = 0
            Dim status As Integer = rec.status
            Dim tipboard_paramId As Integer = 0
            If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(status, cpt_itemId, tipboard_paramId, pole_PapramId, parample_ID) Then Return 0
            Dim PtBeg As New CadLib.PointDouble
            Dim PtEnd As New CadLib.PointDouble
            Dim uppheight1 As String = ""
            Dim uppheight2 As String = ""
            Dim upparam1 As String = ""
            Dim upparam2 As String = ""
            Dim downHeight As String = ""
            Dim zcdheight As String = ""
            Dim cptId As Integer = cpt_itemId
            Dim IsProper As Integer = 0
            If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cptId, PtBeg, uppheight1, PtEnd, uppheight2, downHeight, zcdheight, IsProper) Then Return 0
            ' When Pt1 matches a stored anchor, it keeps that anchor's height and only pt2 is
            ' interpolated. Otherwise Pt1 is interpolated and the second height is copied from the
            ' stored second anchor.
            If GraphicsMathLib.ComponentMath.IsSamePoint(Pt1, PtBeg) = True Or GraphicsMathLib.ComponentMath.IsSamePoint(Pt1, PtEnd) = True Then
                If GraphicsMathLib.ComponentMath.IsSamePoint(Pt1, PtBeg) Then
                    upparam1 = uppheight1
                Else
                    upparam1 = uppheight2
                End If
                ' A polyline interpolates between the stored anchors. Any other block uses its own
                ' begin and end points plus the origin taken from its bounding rectangle.
                If TypeOf tempblk Is CadLib.PolyLineBlock Then
                    upparam2 = GraphicsMathLib.ComponentMath.CalHeight(PtBeg, uppheight1, PtEnd, uppheight2, pt2)
                Else
                    Dim lineOrg As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(tempblk.DblMbr)
                    Dim pt01 As New CadLib.PointDouble
                    Dim pt02 As New CadLib.PointDouble
                    tempblk.GetBegEndPoint(pt01, pt02)
                    upparam2 = GraphicsMathLib.ComponentMath.CalHeight(pt01, uppheight1, pt02, uppheight2, pt2, lineOrg)
                End If
            Else
                If TypeOf tempblk Is CadLib.PolyLineBlock Then
                    upparam1 = GraphicsMathLib.ComponentMath.CalHeight(PtBeg, uppheight1, PtEnd, uppheight2, Pt1)
                Else
                    Dim lineOrg As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(tempblk.DblMbr)
                    Dim pt01 As New CadLib.PointDouble
                    Dim pt02 As New CadLib.PointDouble
                    tempblk.GetBegEndPoint(pt01, pt02)
                    upparam1 = GraphicsMathLib.ComponentMath.CalHeight(pt01, uppheight1, pt02, uppheight2, Pt1, lineOrg)
                End If
                upparam2 = uppheight2
            End If
            Dim cpt_property As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId
            Dim cpt_propertyId As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_propertyNextId
            SqlDbOperating.DBOperationClass.Insertlay_cpt_item(cpt_property, cpt_propertyId, 0, 0, parample_ID)
            ' The new property row stores Pt1 and pt2 as its anchors, with the two derived
            ' heights.
            SqlDbOperating.DBOperationClass.InsertLay_cpt_property(cpt_propertyId, 0, upparam1, upparam2, downHeight, zcdheight, Pt1.X, Pt1.Y, pt2.X, pt2.Y)
            Return cpt_property
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Copies the item with the same property and lay_Param ids but no pole or tip-board link, and
    ''' returns the new id. The lookup's Boolean is ignored, so an item row is always written and
    ''' returned.
    ''' </summary>
    Public Shared Function EditLayParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer) As Integer
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim cpt_itemId As Integer = 0
        Dim parample_ID As Integer = 0
        Dim status As Integer = rec.status
        Dim cpt_property As Integer
        Dim tipboard_paramId As Integer = 0
        Dim pole_PapramId As Integer = 0
        SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(status, cpt_itemId, tipboard_paramId, pole_PapramId, parample_ID)
        cpt_property = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId
        ' The old property id goes into the property slot, so the copy shares that property row
        ' with the original item.
        SqlDbOperating.DBOperationClass.Insertlay_cpt_item(cpt_property, cpt_itemId, 0, 0, parample_ID)
        Return cpt_property
    End Function

    ''' <summary>
    ''' Attaches a new pole row with the given insertion point and angles. The new item shares the
    ''' property row and the lay_Param set and drops any tip-board link. Returns the new item id, or
    ''' 0 if the item lookup fails.
    ''' </summary>
    Public Shared Function EditPoleParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, ptx As Double, pty As Double, eddy As Double, jxAng As Double) As Integer
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim lay_cpt_paramid As Integer = 0
        Dim cpt_itemid As Integer = 0
        Dim status As Integer = rec.status
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(status, cpt_itemid, Nothing, Nothing, lay_cpt_paramid) Then Return 0
        Dim newcpt_itemid As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId
        Dim pole_paramid As Integer = SqlDbOperating.DBOperationClass.GetLay_Pole_paramNextId
        SqlDbOperating.DBOperationClass.Insertlay_cpt_item(newcpt_itemid, cpt_itemid, pole_paramid, 0, lay_cpt_paramid)
        SqlDbOperating.DBOperationClass.Insertlay_pole_param(pole_paramid, ptx, pty, eddy, jxAng)
        Return newcpt_itemid
    End Function

    ''' <summary>
    ''' Reads the pole row linked from the component's item into the outputs. Only the pole read
    ''' decides the return value; the item lookup's result isn't checked.
    ''' </summary>
    Public Shared Function GetPoleParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, ByRef ptx As Double, ByRef pty As Double, ByRef eddy As Double, ByRef jxAng As Double) As Boolean
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim lay_cpt_paramid As Integer = 0
        Dim cpt_itemid As Integer = 0
        Dim status As Integer = rec.status
        ' The pole id is the third output; the property id isn't needed, so Nothing is passed for
        ' it.
        SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(status, Nothing, cpt_itemid, Nothing, lay_cpt_paramid)
        If Not SqlDbOperating.DBOperationClass.GetLay_pole_param(cpt_itemid, ptx, pty, eddy, jxAng) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Creates an attribute set for a pole alone. It writes a property row with IsProper 1 and zero
    ''' points, a pole row, and an item linking both with no tip-board or parameter set.
    ''' </summary>
    Public Shared Function ApendPoleParam(ptx As Double, pty As Double, eddy As Double, jxAng As Double) As Integer
        Dim cpt_itemid As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId
        Dim newcpt_PropertyId As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_propertyNextId
        Dim pole_paramid As Integer = SqlDbOperating.DBOperationClass.GetLay_Pole_paramNextId
        SqlDbOperating.DBOperationClass.Insertlay_cpt_item(cpt_itemid, newcpt_PropertyId, pole_paramid, 0, 0)
        SqlDbOperating.DBOperationClass.InsertLay_cpt_property(newcpt_PropertyId, 1, Nothing, Nothing, Nothing, Nothing, 0, 0, 0, 0)
        SqlDbOperating.DBOperationClass.Insertlay_pole_param(pole_paramid, ptx, pty, eddy, jxAng)
        Return cpt_itemid
    End Function

    ''' <summary>
    ''' Attaches a new tip-board row to the component. The new item shares the property row and the
    ''' lay_Param set and links no pole. Returns the new item id, or 0 if the item lookup fails.
    ''' </summary>
    Public Shared Function ApendTipBoardPapram(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, pt1 As CadLib.PointDouble, pt2 As CadLib.PointDouble, angle As Double, height As Integer) As Integer
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim cpt_itemid As Integer = 0
        Dim lay_cpt_paramid As Integer = 0
        Dim status As Integer = rec.status
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(status, cpt_itemid, Nothing, Nothing, lay_cpt_paramid) Then Return 0
        Dim newcpt_itemid As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId()
        Dim liyparampid As Integer = SqlDbOperating.DBOperationClass.Getlay_tipBoard_paramNextId()
        SqlDbOperating.DBOperationClass.Insertlay_cpt_item(newcpt_itemid, cpt_itemid, 0, liyparampid, lay_cpt_paramid)
        SqlDbOperating.DBOperationClass.Insertlay_tipBoard_Param(liyparampid, pt1, pt2, angle, height)
        Return newcpt_itemid
    End Function

    ''' <summary>
    ''' Creates the smallest attribute set: an item linked only to a new property row with IsProper
    ''' 1, written through the short insert overload.
    ''' </summary>
    Public Shared Function ApendLayParam() As Integer
        Dim id As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId
        Dim cpt_propertyid As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_propertyNextId
        SqlDbOperating.DBOperationClass.Insertlay_cpt_item(id, cpt_propertyid, 0, 0, 0)
        SqlDbOperating.DBOperationClass.InsertLay_cpt_property(cpt_propertyid, 1)
        Return id
    End Function

    ''' <summary>
    ''' Creates an item with a new property row that holds one top height for both ends, IsProper 0
    ''' and zero anchor points.
    ''' </summary>
    Public Shared Function ApendLayParam(upheight As String, downdheight As String, zcdheight As String) As Integer
        Dim id As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId
        Dim cpt_propertyid As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_propertyNextId
        SqlDbOperating.DBOperationClass.Insertlay_cpt_item(id, cpt_propertyid, 0, 0, 0)
        SqlDbOperating.DBOperationClass.InsertLay_cpt_property(cpt_propertyid, 0, upheight, upheight, downdheight, zcdheight, 0, 0, 0, 0)
        Return id
    End Function

    ''' <summary>
    ''' Creates an item with a property row that holds every field as given, anchors included. No
    ''' pole, tip-board or parameter set is linked.
    ''' </summary>
    Public Shared Function ApendLayParam(upheight1 As String, pt1 As CadLib.PointDouble, upheight2 As String, pt2 As CadLib.PointDouble, downheight As String, zcdHeight As String, IsProper As Integer) As Integer
        Dim id As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_itemNextId
        Dim cpt_propertyid As Integer = SqlDbOperating.DBOperationClass.GetLay_cpt_propertyNextId
        SqlDbOperating.DBOperationClass.Insertlay_cpt_item(id, cpt_propertyid, 0, 0, 0)
        SqlDbOperating.DBOperationClass.InsertLay_cpt_property(cpt_propertyid, IsProper, upheight1, upheight2, downheight, zcdHeight, pt1.X, pt1.Y, pt2.X, pt2.Y)
        Return id
    End Function

    ''' <summary>
    ''' Resolves the component's item id and type from its record and reads the heights through the
    ''' id overload.
    ''' </summary>
    Public Shared Function GetLayParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, ByRef upheight As String, ByRef downheight As String, ByRef zcdHeight As String) As Boolean
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Return GetLayParam(rec.status, rec.type, upheight, downheight, zcdHeight)
    End Function

    ''' <summary>
    ''' Reads the first top height, the bottom height and the support-point bottom height for an
    ''' item id. Each empty bottom or support value is replaced on its own from the type's '楼层
    ''' 底标高(mm)' or '支撑点底标高(mm)' parameter, while the top height is returned as stored. Returns
    ''' False when the item or property lookup fails.
    ''' </summary>
    Public Shared Function GetLayParam(id As Integer, [type] As Integer, ByRef upheight As String, ByRef downheight As String, ByRef zcdHeight As String) As Boolean
        Dim cpt_itemId As Integer = 0
        Dim parample_ID As Integer = 0
        Dim itemId As Integer = id
        Dim tipboard_paramId As Integer = 0
        Dim pole_PapramId As Integer = 0
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(itemId, cpt_itemId, tipboard_paramId, pole_PapramId, parample_ID) Then Return False
        Dim IsProper As Integer = 0
        Dim upheight2 As String = Nothing
        ' Anchor points aren't needed, so Nothing is passed for them; the second top height is
        ' read but not returned.
        If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cpt_itemId, Nothing, upheight, Nothing, upheight2, downheight, zcdHeight, IsProper) Then Return False
        If downheight = "" Then
            downheight = SqlDbOperating.DBOperationClass.GetInsProperPapram([type], "楼层 底标高(mm)")
        End If
        If zcdHeight = "" Then
            zcdHeight = SqlDbOperating.DBOperationClass.GetInsProperPapram([type], "支撑点底标高(mm)")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the top heights at pt1 and pt2, both interpolated from the stored anchors and
    ''' heights, plus the bottom and support heights. Returns False when a lookup fails.
    ''' </summary>
    Public Shared Function GetLayParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, pt1 As CadLib.PointDouble, ByRef upheight1 As String, pt2 As CadLib.PointDouble, ByRef upheight2 As String, ByRef downheight As String, ByRef zcdheight As String) As Boolean
        Dim tempblk As CadLib.GraphicsBlock = Nothing
        Dim rec As New CadLib.GraphyRec
        tempblk = CadObj.GetObjValue(fno, fid, rec)
        Dim cpt_itemId As Integer = 0
        Dim parample_ID As Integer = 0
        Dim status As Integer = rec.status
        Dim tipboard_paramId As Integer = 0
        Dim pole_PapramId As Integer = 0
        Dim PtBeg As New CadLib.PointDouble
        Dim PtEnd As New CadLib.PointDouble
        Dim uppheight_1 As String = ""
        Dim uppheight_2 As String = ""
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(status, cpt_itemId, pole_PapramId, tipboard_paramId, parample_ID) Then Return False
        Dim cptId As Integer = cpt_itemId
        Dim IsProper As Integer = 0
        If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cptId, PtBeg, uppheight_1, PtEnd, uppheight_2, downheight, zcdheight, IsProper) Then Return False
        ' A polyline interpolates between the stored anchor points. Any other block uses its own
        ' begin and end points and the origin of its bounding rectangle, so there the block
        ' geometry fixes the positions instead of the stored anchors.
        If TypeOf tempblk Is CadLib.PolyLineBlock Then
            upheight1 = GraphicsMathLib.ComponentMath.CalHeight(PtBeg, uppheight_1, PtEnd, uppheight_2, pt1)
            upheight2 = GraphicsMathLib.ComponentMath.CalHeight(PtBeg, uppheight_1, PtEnd, uppheight_2, pt2)
        Else
            Dim lineOrg As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(tempblk.DblMbr)
            Dim pt01 As New CadLib.PointDouble
            Dim pt02 As New CadLib.PointDouble
            tempblk.GetBegEndPoint(pt01, pt02)
            upheight1 = GraphicsMathLib.ComponentMath.CalHeight(pt01, uppheight_1, pt02, uppheight_2, pt1, lineOrg)
            upheight2 = GraphicsMathLib.ComponentMath.CalHeight(pt01, uppheight_1, pt02, uppheight_2, pt2, lineOrg)
        End If
        ' If either bottom value is empty, both are replaced from the type. A stored bottom of
        ' '500' with an empty support height therefore still yields the type's bottom height.
        If downheight = "" Or zcdheight = "" Then
            downheight = SqlDbOperating.DBOperationClass.GetInsProperPapram(rec.type, "楼层 底标高(mm)")
            zcdheight = SqlDbOperating.DBOperationClass.GetInsProperPapram(rec.type, "支撑点底标高(mm)")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Works like the type-2 branch of the two-point EditLayParam, but reads the item by id and the
    ''' block from obj, and returns the heights instead of writing rows. A pt1 on a stored anchor
    ''' keeps that anchor's height; otherwise it is interpolated. Bottom and support heights come
    ''' back as stored, with no type fallback.
    ''' </summary>
    Public Shared Function GetLayParam(obj As CadLib.GraphicsBlock, id As Integer, pt1 As CadLib.PointDouble, ByRef upheight1 As String, pt2 As CadLib.PointDouble, ByRef upheight2 As String, ByRef downheight As String, ByRef zcdHeight As String) As Boolean
        Dim cpt_itemId As Integer = 0
        Dim parample_ID As Integer = 0
        Dim itemId As Integer = id
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(itemId, cpt_itemId, Nothing, Nothing, parample_ID) Then Return False
        Dim PtBeg As New CadLib.PointDouble
        Dim PtEnd As New CadLib.PointDouble
        Dim uppheight_1 As String = ""
        Dim uppheight_2 As String = ""
        Dim cptId As Integer = cpt_itemId
        Dim IsProper As Integer = 0
        If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cptId, PtBeg, uppheight_1, PtEnd, uppheight_2, downheight, zcdHeight, IsProper) Then Return False
        If GraphicsMathLib.ComponentMath.IsSamePoint(pt1, PtBeg) = True Or GraphicsMathLib.ComponentMath.IsSamePoint(pt1, PtEnd) = True Then
            If GraphicsMathLib.ComponentMath.IsSamePoint(pt1, PtBeg) Then
                upheight1 = uppheight_1
            Else
                upheight1 = uppheight_2
            End If
            If TypeOf obj Is CadLib.PolyLineBlock Then
                upheight2 = GraphicsMathLib.ComponentMath.CalHeight(PtBeg, uppheight_1, PtEnd, uppheight_2, pt2)
            Else
                Dim lineOrg As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Dim pt01 As New CadLib.PointDouble
                Dim pt02 As New CadLib.PointDouble
                obj.GetBegEndPoint(pt01, pt02)
                upheight2 = GraphicsMathLib.ComponentMath.CalHeight(pt01, uppheight_1, pt02, uppheight_2, pt2, lineOrg)
            End If
        Else
            If TypeOf obj Is CadLib.PolyLineBlock Then
                upheight1 = GraphicsMathLib.ComponentMath.CalHeight(PtBeg, uppheight_1, PtEnd, uppheight_2, pt1)
            Else
                Dim lineOrg As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Dim pt01 As New CadLib.PointDouble
                Dim pt02 As New CadLib.PointDouble
                obj.GetBegEndPoint(pt01, pt02)
                upheight1 = GraphicsMathLib.ComponentMath.CalHeight(pt01, uppheight_1, pt02, uppheight_2, pt1, lineOrg)
            End If
            upheight2 = uppheight_2
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the record's type code, which the instance-parameter and GetCpt height lookups in
    ''' this class use as their key.
    ''' </summary>
    Public Shared Function GetLayType(CadObj As CadLib.CadCore, fno As Integer, fid As Integer) As Integer
        Dim rec As New CadLib.GraphyRec
        CadObj.GetObjValue(fno, fid, rec)
        Return rec.type
    End Function

    ''' <summary>
    ''' Reads the property row. When IsProper = 1, every height is replaced with the type's values:
    ''' both top heights from GetCptUpHeight, and the bottom and support heights both from
    ''' GetCptDownHeight. With IsProper = 0 the stored values are returned. Returns False when a
    ''' lookup fails.
    ''' </summary>
    Public Shared Function GetLay_cpt_property(Cadobj As CadLib.CadCore, fno As Integer, fid As Integer, ByRef IsProper As Integer, ByRef upHeight1 As String, ByRef upheight2 As String, ByRef downHeight As String, ByRef zcdheight As String) As Boolean
        Dim cpt_paramId As Integer = 0
        Dim cpt_itemId As Integer = 0
        Dim rec As New CadLib.GraphyRec : Cadobj.GetRecByfid(fno, fid, rec)
        Dim status As Integer = rec.status
        Dim tipboard_paramId As Integer = 0
        Dim pole_PapramId As Integer = 0
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(status, cpt_itemId, tipboard_paramId, pole_PapramId, cpt_paramId) Then Return False
        Dim cptId As Integer = cpt_itemId
        Dim pt1 As New CadLib.PointDouble
        Dim pt2 As New CadLib.PointDouble
        If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cptId, pt1, upHeight1, pt2, upheight2, downHeight, zcdheight, IsProper) Then Return False
        If IsProper = 0 Then Return True  '无构件高度*****************
        Dim rec_Lay As New CadLib.GraphyRec
        Cadobj.GetRecByfid(fno, fid, rec_Lay)
        upHeight1 = SqlDbOperating.DBOperationClass.GetCptUpHeight(rec_Lay.type)
        upheight2 = upHeight1
        downHeight = SqlDbOperating.DBOperationClass.GetCptDownHeight(rec_Lay.type)
        zcdheight = SqlDbOperating.DBOperationClass.GetCptDownHeight(rec_Lay.type)
        Return True
    End Function

    ''' <summary>
    ''' Reads the property row's flag and heights exactly as stored, with no type fallback.
    ''' GetCPTUpHeight calls it and then applies its own fallback.
    ''' </summary>
    Public Shared Function GetPorperParam(CadObj As CadLib.CadCore, fno As Integer, fid As Integer, ByRef IsPoper As Integer, ByRef upHeight1 As String, ByRef upheight2 As String, ByRef downHeight As String, ByRef zcdheight As String) As Boolean
        Dim cpt_paramId As Integer = 0
        Dim cpt_itemId As Integer = 0
        Dim rec As New CadLib.GraphyRec : CadObj.GetRecByfid(fno, fid, rec)
        Dim status As Integer = rec.status
        Dim tipboard_PaoperParamId As Integer = 0
        Dim pole_PapramId As Integer = 0
        If Not SqlDbOperating.DBOperationClass.Getlay_cpt_itemIds(status, cpt_itemId, tipboard_PaoperParamId, pole_PapramId, cpt_paramId) Then Return False
        Dim pt1 As New CadLib.PointDouble
        Dim pt2 As New CadLib.PointDouble
        If Not SqlDbOperating.DBOperationClass.GetLay_cpt_property(cpt_itemId, pt1, upHeight1, pt2, upheight2, downHeight, zcdheight, IsPoper) Then Return False
        Return True
    End Function
End Class
