' Implements a pick tool: clicking a component on the drawing panel gathers its properties from
' the database and layer parameters and shows them as stacked labels in a small panel at the click
' point. LeftClick removes any earlier panel and passes the first selected object to CKGJSX, which
' fills a keyed Collection using GetTQD, Getlay_cpt_property and GetDecoWallls, then lays it out
' through LoadCtrl. The ctrl and LocationPt fields are shared with mouseWheel, which re-places the
' panel at its stored drawing coordinate on each wheel event. Init hooks that handler; Leave
' unhooks it, and KeyPress, RightClick and Leave take the panel down.
Imports CadLib
Imports Func

Public Class CKCPTProperClass
    Inherits BaseComponet
    ''' <summary>
    ''' Property panel currently shown on CadObj.PanelDraw; LoadCtrl replaces it on each successful
    ''' click, and LeftClick, KeyPress and Leave remove it from the panel.
    ''' </summary>
    Dim ctrl As System.Windows.Forms.UserControl = Nothing
    ''' <summary>
    ''' Drawing-space position of the panel's top-left corner, taken from the click point so
    ''' mouseWheel can convert it back to screen coordinates; mouseWheel does nothing while
    ''' ComponentMath.IsPtDblNothing reports it unset.
    ''' </summary>
    Dim LocationPt As New PointDouble
    Public Sub New()

    End Sub


    ''' <summary>
    ''' The wheel handler added here must be removed in Leave with the same AddressOf target, or
    ''' wheel events would keep reaching this tool after it is left; SetInitState then puts the
    ''' canvas into pick mode.
    ''' </summary>
    Public Overrides Sub Init()

        AddHandler CadObj.PanelDraw.MouseWheel, AddressOf mouseWheel
        SetInitState()

    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    ''' <summary>
    ''' Right-click goes through KeyPress so it takes the panel down and resets the tool state the
    ''' same way a key press does; the key code passed is not read.
    ''' </summary>
    Public Overrides Sub RightClick(X As Integer, Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    ''' <summary>
    ''' Each click first disposes the previous panel so at most one is shown, then builds a new one
    ''' for the first selected object.
    ''' </summary>
    Public Overrides Sub LeftClick(X As Integer, Y As Integer, ByRef ret As Boolean)

        If CadObj.PanelDraw.Controls.Contains(ctrl) Then
            CadObj.PanelDraw.Controls.Remove(ctrl)
            ctrl.Dispose()
        End If
        ' GetSelectedObj fills SelectFno/SelectFid read below; when SelectFno is Nothing the click
        ' ends with the old panel already removed and nothing replacing it.
        CadObj.GetSelectedObj()
        If CadObj.SelectFno Is Nothing Then Exit Sub
        ' Only the first selected object is used; CKGJSX receives the fno returned by AddSelectObj
        ' together with the first selected fid.
        Dim fno As Integer = AddSelectObj(CadObj.SelectFno(0), CadObj.SelectFid(0), True)

        Dim pt As New Point(X, Y)
        CKGJSX(fno, CadObj.SelectFid(0), pt)

        ' Selection is cleared after the panel is built so the next click starts from an empty
        ' selection.
        CadObj.ClearSelected(True)

    End Sub

    Public Overrides Sub KeyPress(key As Integer)
        ' Removes the panel, if shown, before ResetState returns the tool to its base state.
        If CadObj.PanelDraw.Controls.Contains(ctrl) Then
            CadObj.PanelDraw.Controls.Remove(ctrl)
        End If
        ResetState()
    End Sub


    ''' <summary>
    ''' Undoes what Init set up: removes the panel, unhooks the wheel handler, then clears state
    ''' through the base class.
    ''' </summary>
    Public Overrides Sub Leave()
        If CadObj.PanelDraw.Controls.Contains(ctrl) Then
            CadObj.PanelDraw.Controls.Remove(ctrl)
        End If
        RemoveHandler CadObj.PanelDraw.MouseWheel, AddressOf mouseWheel

        ClearState()
    End Sub


    ''' <summary>
    ''' Keeps the panel pinned to the drawing point where it was opened by converting LocationPt
    ''' back to screen coordinates on every wheel event.
    ''' </summary>
    Private Sub mouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If ComponentMath.IsPtDblNothing(LocationPt) Then Return
        ctrl.Location = CadObj.RealToSrc(LocationPt).GetPoint
    End Sub
    ''' <summary>
    ''' Gathers display values for one object into col, keyed by the labels shown in the panel, then
    ''' builds and places the panel at pt. Entries are added in a fixed sequence: name, class,
    ''' section sizes by category, concrete grade, top, bottom and support elevations, then the
    ''' over-height count. Collection.Add throws on a duplicate key, so a key that two branches can
    ''' produce is guarded with Contains.
    ''' </summary>
    Private Sub CKGJSX(ByVal fno As Integer, ByVal fid As Integer, ByVal pt As Point)
        Dim ApartType As String, ApardNum As String
        Dim col As New Collection()
        Dim gjjID As Integer

        Dim fRec As New GraphyRec()
        CadObj.GetObjValue(fno, fid, fRec)

        ' Positive types are mapped through DBOperationClass.GetPubId; zero or negative types are
        ' used by absolute value, e.g. type -12 gives 12. The result drives the name, class and
        ' category lookups, while the section-size and paper lookups use the raw fRec.type.
        Dim SanitationType As Integer = 0
        If fRec.type > 0 Then
            SanitationType = DBOperationClass.GetPubId(fRec.type)
        Else
            SanitationType = Math.Abs(fRec.type)
        End If
        Dim gjName As String = DBOperationClass.GetPubNameByType(SanitationType)
        col.Add(gjName, "构件名称")

        '//得到构件类型
        ApartType = DBOperationClass.GetClassNameByPubid(SanitationType)
        ' ApartType is the class name used by the foundation and wall-face branches; ApardNum is
        ' the broader category that selects how section sizes are read.
        col.Add(ApartType, "构件类型")

        '//得到构件一类
        ApardNum = DBOperationClass.GetClassTypeNameBypubId(SanitationType)

        Dim width As Integer = 0
        Dim SectionHeight As Integer = 0, TotalHeight As Integer = 0
        Dim SectionSize() As Integer = Nothing
        '//获得构件截面尺寸  宽,高
        DBOperationClass.GetMapInfoSize(fRec.type, SectionSize)
        ' For the category "柱" two size values are width and height, one value is a diameter, and
        ' any other count is recorded as "异形" under "截面类型".
        If ApardNum = "柱" Then

            If SectionSize.Length = 2 Then
                col.Add(SectionSize(0), "截面宽度")
                col.Add(SectionSize(1), "截面高度")
            ElseIf SectionSize.Length = 1 Then
                col.Add(SectionSize(0), "直径")
            Else
                col.Add("异形", "截面类型")
            End If
        ElseIf ApardNum = "墙,栏板(杆)" Then


            ' Wall and slab categories use only the first size value, as thickness, and only when
            ' the size lookup returned an array.
            If SectionSize IsNot Nothing Then
                col.Add(SectionSize(0), "厚度")

            End If

        ElseIf ApardNum = "梁" OrElse ApardNum = "圈,反,过梁" Then


            ' Beams read two values as width and height, but a single value as height rather than
            ' as a diameter.
            If SectionSize.Length = 2 Then
                col.Add(SectionSize(0), "截面宽度")
                col.Add(SectionSize(1), "截面高度")
            ElseIf SectionSize.Length = 1 Then
                col.Add(SectionSize(0), "截面高度")
            Else
                col.Add("异形", "截面类型")
            End If

        ElseIf ApardNum = "板,楼梯" Then
            If SectionSize IsNot Nothing Then
                col.Add(SectionSize(0), "厚度")

            End If
        ElseIf ApardNum = "门窗洞" Then
            ' Openings add no size entry when the count is neither one nor two.
            If SectionSize.Length = 2 Then
                col.Add(SectionSize(0), "截面宽度")
                col.Add(SectionSize(1), "截面高度")
            ElseIf SectionSize.Length = 1 Then
                col.Add(SectionSize(0), "直径")
            End If
        ElseIf ApardNum = "基础" Then
            ' Foundations branch again on ApartType; foundation beams follow the beam rules.
            If ApartType = "基础梁" Then


                If SectionSize.Length = 2 Then
                    col.Add(SectionSize(0), "截面宽度")
                    col.Add(SectionSize(1), "截面高度")
                ElseIf SectionSize.Length = 1 Then
                    col.Add(SectionSize(0), "截面高度")
                Else
                    col.Add("异形", "截面类型")
                End If
            ElseIf ApartType = "独立基础(桩承台)" Then

                ' Isolated foundations need exactly three values: width, height and thickness;
                ' anything else is recorded as "异形".
                If SectionSize.Length = 3 Then
                    col.Add(SectionSize(0), "截面宽度")
                    col.Add(SectionSize(1), "截面高度")
                    col.Add(SectionSize(2), "厚度")
                Else
                    col.Add("异形", "截面类型")
                End If
            ElseIf ApartType = "条形基础(桩承台)" Then
                If SectionSize IsNot Nothing Then
                    ' Strip-foundation thickness is the first value plus twice the second, e.g.
                    ' sizes 300 and 100 give 300 + 2*100 = 500.
                    col.Add(SectionSize(0) + SectionSize(1) * 2, "厚度")

                End If

            ElseIf ApartType = "满堂基础(桩承台)" Then
                If SectionSize IsNot Nothing Then
                    col.Add(SectionSize(0), "厚度")
                End If
            End If

        End If

        '//获得墙砼强度
        '//获得楼层信息 得到自定义构件除墙以外的砼强度
        Dim paperno As Integer = DBOperationClass.GetPaperId(fRec.type)
        ' The floor number comes from the paper the type belongs to; it selects the grade range in
        ' GetTQD and the floor height used below.
        Dim floorno As Integer = PaperClass.Getlayerfrom(paperno)


        Dim TQDString As String = ""
        GetTQD(fno, fid, floorno, TQDString)
        ' GetTQD leaves "-1" when no grade is found, and the grade row is then omitted.
        If Not TQDString = "-1" Then
            col.Add(TQDString, "砼标号")
        End If
        ' floorHeight is substituted for "取层高" and is also passed to the wall height lookup.
        Dim floorHeight As Integer = PaperClass.GetFloorHeight(floorno)
        '*************************************************************
        '//构件顶底标高
        Dim itemid As Integer = 0
        Dim reupheight As String = ""
        Dim redownHeight As String = ""
        Dim rezcdheight As String = ""

        itemid = 0
        Dim topvalue1 As Integer = 0
        Dim topvalue2 As Integer = 0
        Dim downvalue As Integer = 0


        ' If the layer item ids cannot be read the sub exits here and no panel is shown, even
        ' though name, class and grade were already collected.
        If Not LayParamClass.Getlay_cpt_itemIds(fRec.status, itemid, topvalue1, topvalue2, downvalue) Then Exit Sub
        ' Each of the three elevation strings comes back as "-1" when absent; that value is the
        ' test used below.
        Getlay_cpt_property(itemid, fRec.type, reupheight, redownHeight, rezcdheight)


        If Not reupheight = "-1" Then '//有顶标高
            ' The text "取层高" is replaced with this floor's height, so a non-numeric layer
            ' parameter becomes a number before display.
            If reupheight = "取层高" Then '//得到层高
                reupheight = floorHeight
            End If

            ' For wall faces ("内墙面", "外墙面") whose top is "取墙顶", top and bottom come from the first
            ' wall GetDecoWallls finds next to the face; if none is found the text itself is shown
            ' as the top.
            If ApartType = "内墙面" Or ApartType = "外墙面" Then
                If reupheight = "取墙顶" Then

                    Dim wallFnos As Integer() = Nothing, wallFids As Integer() = Nothing
                    GetDecoWallls(fno, fid, wallFnos, wallFids)

                    If Not wallFids Is Nothing Then
                        ' The wall's layer is mapped through LayerObjectClass.Swalefno before the
                        ' height lookup; both results are added here, so the bottom guard below
                        ' skips the stored bottom value.
                        Dim uphieght As Integer = 0, downHeight As Integer = 0

                        '//得到墙的顶底标高
                        UpDownHeightClass.GetWallUDHeight(CadObj, LayerObjectClass.Swalefno(wallFnos(0), WallClass.QCNO), wallFids(0), floorHeight, uphieght, downHeight)


                        col.Add(CStr(uphieght), "顶标高")
                        col.Add(CStr(downHeight), "底标高")
                    Else
                        col.Add(reupheight, "顶标高")
                    End If


                Else

                    col.Add(reupheight, "顶标高")
                End If
            Else

                col.Add(reupheight, "顶标高")


            End If

        End If

        If Not redownHeight = "-1" Then
            ' The wall-face branch may already have added "底标高", and Collection.Add would throw on
            ' the duplicate key.
            If Not col.Contains("底标高") Then
                col.Add(redownHeight, "底标高")

            End If

        End If

        ' The support elevation is added only when present, and the over-height count below needs
        ' both it and a top.
        If Not rezcdheight = "-1" Then
            col.Add(rezcdheight, "支撑点标高")

        End If

        '//计算超高次数
        If col.Contains("支撑点标高") AndAlso col.Contains("顶标高") Then
            ' Both values must convert with CInt. E.g. top 5000 and support 0 give a difference of
            ' 5000; GetCGCount with 3600 turns the 1400 excess into 2.
            Dim height As Integer = CInt(col("顶标高"))
            Dim zcdheight As Integer = CInt(col("支撑点标高"))
            Dim count As Integer = GetCGCount(height - zcdheight, 3600)
            col.Add(count, "超高次数")


        End If
        '**********************************************************

        Dim names() As String = New String() {"构件名称", "构件类型", "砼标号", "截面宽度", "截面高度", "截面类型", "厚度", "顶标高", "底标高", "支撑点标高", "超高次数"}
        ' LoadCtrl shows entries in the order of the names array; collected keys not listed there
        ' are not displayed.
        Dim ctrlWidth As Integer = 0, ctrlHeight As Integer = 0
        LoadCtrl(names, col, ctrl, ctrlWidth, ctrlHeight)

        ' The click point is stored in drawing coordinates for mouseWheel, while the panel itself
        ' is placed at the screen point as given and sized from LoadCtrl's totals.
        LocationPt = CadObj.SrcToReal(pt)
        ctrl.Location = pt
        ctrl.Width = ctrlWidth
        ctrl.Height = ctrlHeight

        ctrl.BackColor = System.Drawing.SystemColors.ButtonFace
        CadObj.PanelDraw.Controls.Add(ctrl)
    End Sub
    ''' <summary>
    ''' Builds a new UserControl and stacks one label per present key from top to bottom: each
    ''' label's y is the height accumulated so far, its size comes from measuring "name:value" in
    ''' the label's font, and maxWidth ends as the widest label. maxWidth is only raised, never
    ''' reset here, so the caller passes 0. E.g. labels 20 and 18 high land at y = 0 and 20, and
    ''' MaxHeight ends at 38.
    ''' </summary>
    Private Sub LoadCtrl(ByVal names As String(), ByVal colValues As Collection, ByRef ctrl As UserControl, ByRef maxWidth As Integer, ByRef MaxHeight As Integer)
        ctrl = New UserControl()
        MaxHeight = 0
        Dim width1 As Integer = 0, height1 As Integer = 0
        For i As Integer = 0 To names.Length - 1

            If colValues.Contains(names(i)) Then

                ' The stored value is read back as a String, so integer sizes and counts display
                ' as their decimal text.
                Dim value As String = colValues(names(i))

                Dim tmp As New PointDouble

                '创建label
                Dim lbl As New Label
                Dim lbltext As String = names(i) & ":" & value
                lbl.Text = lbltext
                Dim x As Integer = 0
                Dim y As Integer = MaxHeight
                '计算lbl宽度和高度
                ComponentMath.GEtTextStrBoundWidthHeight(lbltext, lbl.Font, width1, height1)

                lbl.Location = New Point(x, y)

                lbl.Width = width1
                lbl.Height = height1

                ctrl.Controls.Add(lbl)
                If maxWidth < width1 Then maxWidth = width1

                MaxHeight += lbl.Height
            End If
        Next
    End Sub
    ''' <summary>
    ''' Counts steps of 1000 by which Height exceeds addFloorHeight, rounding any partial step up.
    ''' With addFloorHeight 3600: Height 3600 gives 0, 4600 gives exactly 1.0 and so 1, and 5000
    ''' gives 1.4 and so 2; any Height below addFloorHeight returns 0.
    ''' </summary>
    Function GetCGCount(ByVal Height As Integer, ByVal addFloorHeight As Integer) As Integer


        If addFloorHeight > Height Then
            Return 0
        End If

        Dim aa As Double = (Height - addFloorHeight) / 1000
        Dim num As Integer = 0
        If aa = Math.Floor(aa) Then

            num = CInt(aa)
        Else
            num = CInt(Math.Floor(aa)) + 1
        End If

        Return num
    End Function
    ''' <summary>
    ''' Returns the height subtracted from a foundation top to derive its bottom, choosing the
    ''' GraphySizeClass lookup by class name; independent foundations look up by pub id instead of
    ''' type, and any other class returns 0, which makes the bottom equal the top.
    ''' </summary>
    Private Function GetHeight(ByVal type As Integer) As Integer

        Dim ltype As String = DBOperationClass.GetClassName(type)
        If ltype = "基础梁" Then

            Return GraphySizeClass.GetJCLHeightBytype(type)
        ElseIf ltype = "独立基础(桩承台)" Then
            Dim paperid As Integer = DBOperationClass.GetPubId(type)
            Return GraphySizeClass.GetDLJCHeight(paperid)
        ElseIf ltype = "集水井" Then
            Return GraphySizeClass.GetJSJHeight(type)

        ElseIf ltype = "满堂基础(桩承台)" Then
            Return GraphySizeClass.GetMTJPly(type)

        End If

        Return 0

    End Function
    ''' <summary>
    ''' Fills top, bottom and support elevations as strings for a layer item id and a component
    ''' type, each left "-1" when not found. Positive types read the instance's property names from
    ''' ins_cpt_item_property; other types read the public definition through pub_cpt_item by
    ''' absolute id. The query decides which elevations apply; id2 from
    ''' LayParamClass.Getlay_cpt_property decides whether values come from the layer parameters or
    ''' from the database value column.
    ''' </summary>
    Private Sub Getlay_cpt_property(ByVal id As Integer, ByVal type As Integer, ByRef reupheight As String, ByRef redownHeight As String, ByRef rezcdheight As String)


        Dim id2 As Integer = 0

        Dim avatptr As String = ""
        Dim zcdHeight As String = ""
        Dim avatptrid As String = ""
        Dim avatptr2 As String = ""

        reupheight = "-1"
        redownHeight = "-1"
        rezcdheight = "-1"

        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble

        If type > 0 Then

            Dim ds1 As DataSet = Nothing
            '//构件顶底标高
            Dim sql1 As String = ""
            sql1 = "select name,value from  ins_cpt_item_property " & _
"where pid=? and (name='楼层 顶标高(mm)' or name='楼层 底标高(mm)' or name='基础顶绝对标高(mm)'" & _
" or name='基础底绝对标高(mm)' or name='底绝对标高(mm)' or name='支撑点底标高(mm)') order by id "

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(type, Nothing, Nothing, Nothing)
            ' A query or layer-parameter failure returns with all three outputs still "-1".
            If Not g_db.QueryInterfacePara(sql1, ds1, "构件高度调整出错！") Then Return
            If ds1.Tables(0).Rows.Count = 0 Then Return

            If Not LayParamClass.Getlay_cpt_property(id, pt1, avatptr, pt2, avatptr2, avatptrid, zcdHeight, id2) Then Return


            ' With id2 = 0 the values come from the layer parameters. The top is avatptr when it
            ' is not numeric, such as "取层高" which the caller resolves, otherwise the larger of
            ' avatptr and avatptr2, e.g. "3000" and "3300" give "3300".
            If id2 = 0 Then

                Dim curreupheight As String = ""

                For i As Integer = 0 To ds1.Tables(0).Rows.Count - 1
                    If CStr(ds1.Tables(0).Rows(i).Item("name")) = "楼层 顶标高(mm)" Or CStr(ds1.Tables(0).Rows(i).Item("name")) = "基础顶绝对标高(mm)" Then


                        If Not IsNumeric(avatptr) Then
                            curreupheight = avatptr
                        ElseIf CSng(avatptr) > CSng(avatptr2) Then
                            curreupheight = avatptr
                        Else
                            curreupheight = avatptr2
                        End If

                        reupheight = curreupheight



                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "楼层 底标高(mm)" Then
                        redownHeight = avatptrid
                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "支撑点底标高(mm)" Then
                        rezcdheight = zcdHeight

                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "底绝对标高(mm)" Then
                        redownHeight = avatptrid
                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "基础底绝对标高(mm)" Then
                        ' The foundation bottom is the top already read earlier in this loop minus
                        ' GetHeight, e.g. top 1200 and height 500 give 700; without an earlier top
                        ' row curreupheight is empty and the bottom is left as it was.
                        If IsNumeric(curreupheight) Then
                            Dim height As Integer = GetHeight(type)
                            redownHeight = CInt(curreupheight) - height

                        End If

                    End If
                Next

            Else
                ' With a non-zero id2 each elevation is taken directly from its row's value
                ' column.
                Dim curreupheight As String = ""
                For i As Integer = 0 To ds1.Tables(0).Rows.Count - 1
                    If CStr(ds1.Tables(0).Rows(i).Item("name")) = "楼层 顶标高(mm)" Or CStr(ds1.Tables(0).Rows(i).Item("name")) = "基础顶绝对标高(mm)" Then

                        reupheight = ds1.Tables(0).Rows(i).Item("value")
                        curreupheight = reupheight


                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "楼层 底标高(mm)" Then
                        redownHeight = ds1.Tables(0).Rows(i).Item("value")
                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "支撑点底标高(mm)" Then
                        rezcdheight = ds1.Tables(0).Rows(i).Item("value")
                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "底绝对标高(mm)" Then
                        redownHeight = ds1.Tables(0).Rows(i).Item("value")
                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "基础底绝对标高(mm)" Then
                        If IsNumeric(curreupheight) Then
                            Dim height As Integer = GetHeight(type)
                            redownHeight = CInt(curreupheight) - height

                        End If

                    End If
                Next

            End If

        Else

            ' Non-positive types query the public tables by absolute id; the loops below follow
            ' the same id2 rule as the instance branch.
            Dim ds1 As DataSet = Nothing

            '//构件顶底标高
            Dim sql1 As String = ""
            sql1 = "select a.name,a.value from pub_cpt_property a ,pub_cpt_item b" & _
" where b.id=? and b.pid=a.pid and  (a.name='楼层 顶标高(mm)' or a.name='楼层 底标高(mm)' or a.name='基础顶绝对标高(mm)'" & _
" or a.name='支撑点底标高(mm)')"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Math.Abs(type), Nothing, Nothing, Nothing)

            g_db.QueryInterfacePara(sql1, ds1, "")
            If ds1.Tables(0).Rows.Count = 0 Then Exit Sub

            If Not LayParamClass.Getlay_cpt_property(id, pt1, avatptr, pt2, avatptr2, avatptrid, zcdHeight, id2) Then Exit Sub

            If id2 = 0 Then

                Dim curreupheight As String = ""

                For i As Integer = 0 To ds1.Tables(0).Rows.Count - 1
                    If CStr(ds1.Tables(0).Rows(i).Item("name")) = "楼层 顶标高(mm)" Or CStr(ds1.Tables(0).Rows(i).Item("name")) = "基础顶绝对标高(mm)" Then


                        If Not IsNumeric(avatptr) Then
                            curreupheight = avatptr
                        ElseIf CSng(avatptr) > CSng(avatptr2) Then
                            curreupheight = avatptr
                        Else
                            curreupheight = avatptr2
                        End If

                        reupheight = curreupheight



                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "楼层 底标高(mm)" Then
                        redownHeight = avatptrid
                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "支撑点底标高(mm)" Then
                        rezcdheight = zcdHeight

                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "基础底绝对标高(mm)" Then
                        If IsNumeric(curreupheight) Then
                            Dim height As Integer = GetHeight(type)
                            redownHeight = CInt(curreupheight) - height

                        End If

                    End If
                Next

            Else
                Dim curreupheight As String = ""
                For i As Integer = 0 To ds1.Tables(0).Rows.Count - 1
                    If CStr(ds1.Tables(0).Rows(i).Item("name")) = "楼层 顶标高(mm)" Or CStr(ds1.Tables(0).Rows(i).Item("name")) = "基础顶绝对标高(mm)" Then

                        reupheight = ds1.Tables(0).Rows(i).Item("value")
                        curreupheight = reupheight


                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "楼层 底标高(mm)" Then
                        redownHeight = ds1.Tables(0).Rows(i).Item("value")
                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "支撑点底标高(mm)" Then
                        rezcdheight = ds1.Tables(0).Rows(i).Item("value")
                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "底绝对标高(mm)" Then
                        redownHeight = ds1.Tables(0).Rows(i).Item("value")
                    ElseIf CStr(ds1.Tables(0).Rows(i).Item("name")) = "基础底绝对标高(mm)" Then
                        If IsNumeric(curreupheight) Then
                            Dim height As Integer = GetHeight(type)
                            redownHeight = CInt(curreupheight) - height

                        End If

                    End If
                Next

            End If


        End If

    End Sub
    ''' <summary>
    ''' Collects the walls adjoining the decoration object fno/fid into parallel arrays wfnos/wfids
    ''' (layer, id), left Nothing when none are found. Candidates come from layers wfno2+1 and
    ''' wfno2+2 inside the decoration's bounding box. Three passes run: layer wfno2+1 objects
    ''' matched by line or arc tests, then layer wfno2+2 objects, and, only if both found nothing,
    ''' an endpoint and IsArcParallel pass. col keys each added id, without its layer, so an id is
    ''' added at most once.
    ''' </summary>
    Private Sub GetDecoWallls(ByVal fno As Integer, ByVal fid As Integer, ByRef wfnos() As Integer, ByRef wfids() As Integer)


        wfnos = Nothing
        wfids = Nothing

        Dim col As New Collection

        Dim fobj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If fobj Is Nothing Then Return

        Dim fids As Integer() = Nothing, frec As GraphyRec, sobj As GraphicsBlock

        Dim mbr As New MBRVar

        ' The search box starts as the decoration's bounding rectangle; a matching centerline
        ' later overwrites it with its own box.
        LayerObjectClass.GetMbrValue(fobj, mbr)


        '//得到砖墙
        Dim wfno2 As Integer = LayerObjectClass.Swalefno(fno, WallClass.QCNO)

        ' Both layers are searched in the same box, and the id list that ComponentMath.Getfids
        ' builds from the two results is used by every pass, each pass reading the ids from a
        ' specific layer.
        CadObj.GetLayerObj(wfno2 + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)

        Dim ffids As Integer() = Nothing  '柱 
        CadObj.GetLayerObj(wfno2 + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ffids, True)

        Dim resfids As Integer() = Nothing
        ComponentMath.Getfids(fids, ffids, resfids)
        fids = resfids
        ' Without any candidate ids the outputs stay Nothing.
        If fids Is Nothing Then Return

        frec = New GraphyRec
        sobj = Nothing

        ' The first pass reads each candidate from layer wfno2+1, skipping missing objects,
        ' objects LayerObjectClass.IsSameType rejects and records of type 0.
        For i As Integer = 0 To fids.Length - 1
            sobj = CadObj.GetObjValue(wfno2 + 1, fids(i), frec)

            If sobj Is Nothing Then Continue For
            If Not LayerObjectClass.IsSameType(fobj, sobj) Then Continue For

            If frec.type = 0 Then Continue For

            ' Type -1 marks a centerline. When it lies along the decoration per IsLineCantionLine,
            ' the edges touching either of its ends are returned as walls; centerlines whose first
            ' two points coincide are skipped.
            If frec.type = -1 Then '//中心线 
                Dim sPts As New PointDouble
                Dim ePts As New PointDouble
                sobj.GetBegEndPoint(sPts, ePts)
                If ComponentMath.IsSamePoint(CType(sobj, PolyLineBlock).ps(0), CType(sobj, PolyLineBlock).ps(1)) Then Continue For

                '//如果线在中心线上
                If ComponentMath.IsLineCantionLine(CType(sobj, PolyLineBlock).ps(0), CType(sobj, PolyLineBlock).ps(1), CType(fobj, PolyLineBlock).ps(0), CType(fobj, PolyLineBlock).ps(1), False) Then
                    '//算出底线上的边线 是不是在别的线上
                    Dim ffids1 As Integer() = Nothing


                    LayerObjectClass.GetMbrValue(sobj, mbr)

                    '//计算出底线上的所有边线，
                    CadObj.GetLayerObj(wfno2 + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ffids1, True)
                    ' If layer wfno2+1 has no edges in the centerline's box, only layer wfno2+2 is
                    ' searched; otherwise both layers are checked in turn.
                    If ffids1 Is Nothing Then
                        CadObj.GetLayerObj(wfno2 + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ffids1, True)

                        If ffids1 Is Nothing Then Continue For
                        Dim fobj1 As GraphicsBlock = Nothing
                        Dim spt1 As New PointDouble
                        Dim ept1 As New PointDouble
                        Dim ftype As String = ""
                        For k As Integer = 0 To ffids1.Length - 1
                            '边线

                            If fids(i) = ffids1(k) Then Continue For
                            fobj1 = CadObj.GetObjValue(wfno2 + 2, ffids1(k), frec)
                            If fobj1 Is Nothing Then Continue For
                            If frec.type = 0 Then Continue For
                            ftype = DBOperationClass.GetClassName(frec.type)

                            If ftype = "栏杆" Then Continue For
                            fobj1.GetBegEndPoint(spt1, ept1)
                            ' An edge counts when any of its endpoints coincides with either end
                            ' of the centerline per ComponentMath.IsSamePoint; railings ("栏杆") and
                            ' the centerline's own id are excluded.
                            If ComponentMath.IsSamePoint(sPts, spt1) Or ComponentMath.IsSamePoint(sPts, ept1) Or ComponentMath.IsSamePoint(ePts, spt1) Or ComponentMath.IsSamePoint(ePts, ept1) Then
                                If wfnos Is Nothing Then
                                    ReDim wfnos(0)
                                    ReDim wfids(0)
                                Else
                                    ' Growth pattern used throughout: the first hit allocates one
                                    ' slot, later hits pass the col duplicate check and extend
                                    ' both arrays by one with ReDim Preserve, and the new last
                                    ' slot receives layer and id.
                                    If col.Contains(CStr(ffids1(k))) Then Continue For
                                    ReDim Preserve wfnos(wfnos.Length)
                                    ReDim Preserve wfids(wfids.Length)

                                End If
                                wfnos(wfnos.Length - 1) = wfno2 + 2
                                wfids(wfids.Length - 1) = ffids1(k)
                                col.Add("", CStr(ffids1(k)))

                            End If

                        Next
                    Else

                        Dim fobj1 As GraphicsBlock = Nothing
                        Dim spt1 As New PointDouble
                        Dim ept1 As New PointDouble
                        Dim ftype As String = ""
                        For k As Integer = 0 To ffids1.Length - 1
                            '边线

                            If fids(i) = ffids1(k) Then Continue For
                            fobj1 = CadObj.GetObjValue(wfno2 + 1, ffids1(k), frec)
                            ' Among edges on the same layer as the centerline, other centerlines
                            ' (-1) and type 0 records are excluded.
                            If frec.type = -1 Or frec.type = 0 Then Continue For
                            ftype = DBOperationClass.GetClassName(frec.type)
                            If ftype = "栏杆" Then Continue For
                            fobj1.GetBegEndPoint(spt1, ept1)
                            If ComponentMath.IsSamePoint(sPts, spt1) Or ComponentMath.IsSamePoint(sPts, ept1) Or ComponentMath.IsSamePoint(ePts, spt1) Or ComponentMath.IsSamePoint(ePts, ept1) Then
                                If wfnos Is Nothing Then
                                    ReDim wfnos(0)
                                    ReDim wfids(0)
                                Else
                                    If col.Contains(CStr(ffids1(k))) Then Continue For
                                    ReDim Preserve wfnos(wfnos.Length)
                                    ReDim Preserve wfids(wfids.Length)
                                End If
                                wfnos(wfnos.Length - 1) = wfno2 + 1
                                wfids(wfids.Length - 1) = ffids1(k)
                                col.Add("", CStr(ffids1(k)))

                            End If

                        Next

                        ' After the layer wfno2+1 edges, the layer wfno2+2 objects in the same box
                        ' are checked with the same endpoint rule.
                        CadObj.GetLayerObj(wfno2 + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ffids1, True)
                        If ffids1 Is Nothing Then Continue For


                        For k As Integer = 0 To ffids1.Length - 1
                            '边线

                            If fids(i) = ffids1(k) Then Continue For
                            fobj1 = CadObj.GetObjValue(wfno2 + 2, ffids1(k), frec)
                            If fobj1 Is Nothing Then Continue For
                            If frec.type = 0 Then Continue For

                            ftype = DBOperationClass.GetClassName(frec.type)
                            If ftype = "栏杆" Then Continue For
                            fobj1.GetBegEndPoint(spt1, ept1)
                            If ComponentMath.IsSamePoint(sPts, spt1) Or ComponentMath.IsSamePoint(sPts, ept1) Or ComponentMath.IsSamePoint(ePts, spt1) Or ComponentMath.IsSamePoint(ePts, ept1) Then
                                If wfnos Is Nothing Then
                                    ReDim wfnos(0)
                                    ReDim wfids(0)
                                Else
                                    If col.Contains(CStr(ffids1(k))) Then Continue For
                                    ReDim Preserve wfnos(wfnos.Length)
                                    ReDim Preserve wfids(wfids.Length)

                                End If
                                wfnos(wfnos.Length - 1) = wfno2 + 2
                                wfids(wfids.Length - 1) = ffids1(k)
                                col.Add("", CStr(ffids1(k)))

                            End If

                        Next
                    End If

                End If
            ElseIf TypeOf fobj Is PolyLineBlock Then
                ' For a polyline decoration, a polyline candidate is accepted when
                ' IsLineCantionLine accepts its first two points against the decoration's.
                If TypeOf (sobj) Is PolyLineBlock Then

                    If ComponentMath.IsSamePoint(CType(sobj, PolyLineBlock).ps(0), CType(sobj, PolyLineBlock).ps(1)) Then Continue For
                    If ComponentMath.IsLineCantionLine(CType(sobj, PolyLineBlock).ps(0), CType(sobj, PolyLineBlock).ps(1), CType(fobj, PolyLineBlock).ps(0), CType(fobj, PolyLineBlock).ps(1), False) Then
                        If wfnos Is Nothing Then
                            ReDim wfnos(0)
                            ReDim wfids(0)
                        Else
                            If col.Contains(CStr(fids(i))) Then Continue For
                            ReDim Preserve wfnos(wfnos.Length)
                            ReDim Preserve wfids(wfids.Length)

                        End If
                        wfnos(wfnos.Length - 1) = wfno2 + 1
                        wfids(wfids.Length - 1) = fids(i)
                        col.Add("", CStr(fids(i)))

                    End If

                End If
            ElseIf TypeOf sobj Is ArcBlock Then

                ' Arc comparison uses centre and radius derived from each bounding box and angles
                ' taken as 360 minus the stored angle, e.g. a stored EndAng of 90 gives 270;
                ' IsArcAtArc decides the match in this pass.
                Dim fpt As PointDouble = ComponentMath.GetOriginPtByMbr(fobj.DblMbr)
                Dim feangle As Double = 360 - CType(fobj, ArcBlock).EndAng
                Dim fsangle As Double = 360 - CType(fobj, ArcBlock).StartAng
                Dim fradius As Double = ComponentMath.GetRadiusByMbr(fobj.DblMbr)


                Dim sfpt As PointDouble = ComponentMath.GetOriginPtByMbr(sobj.DblMbr)
                Dim sfeangle As Double = 360 - CType(sobj, ArcBlock).EndAng
                Dim sfsangle As Double = 360 - CType(sobj, ArcBlock).StartAng
                Dim sfradius As Double = ComponentMath.GetRadiusByMbr(sobj.DblMbr)


                '//判断圆弧相碰
                If ComponentMath.IsArcAtArc(fpt, fradius, feangle, fsangle, sfpt, sfradius, sfeangle, sfsangle) Then

                    If wfnos Is Nothing Then
                        ReDim wfnos(0)
                        ReDim wfids(0)
                    Else
                        If col.Contains(CStr(fids(i))) Then Continue For
                        ReDim Preserve wfnos(wfnos.Length)
                        ReDim Preserve wfids(wfids.Length)

                    End If
                    wfnos(wfnos.Length - 1) = wfno2 + 1
                    wfids(wfids.Length - 1) = fids(i)
                    col.Add("", CStr(fids(i)))
                End If
            End If
        Next

        '//后搜索肢墙，柱。。。
        For i As Integer = 0 To fids.Length - 1


            ' The second pass rereads every id from layer wfno2+2 and applies the same polyline
            ' test, while arcs must satisfy IsArcContainArc instead of IsArcAtArc; matches are
            ' recorded with layer wfno2+2.
            sobj = CadObj.GetObjValue(wfno2 + 2, fids(i), frec)

            If Not frec.type = 0 Then


                '//过滤属性类型不同的构件
                If Not LayerObjectClass.IsSameType(fobj, sobj) Then Continue For

                If TypeOf fobj Is PolyLineBlock Then
                    If TypeOf (sobj) Is PolyLineBlock Then
                        If ComponentMath.IsSamePoint(CType(sobj, PolyLineBlock).ps(0), CType(sobj, PolyLineBlock).ps(1)) Then Continue For
                        If ComponentMath.IsLineCantionLine(CType(sobj, PolyLineBlock).ps(0), CType(sobj, PolyLineBlock).ps(1), CType(fobj, PolyLineBlock).ps(0), CType(fobj, PolyLineBlock).ps(1), False) Then


                            If wfnos Is Nothing Then
                                ReDim wfnos(0)
                                ReDim wfids(0)
                            Else
                                If col.Contains(CStr(fids(i))) Then Continue For
                                ReDim Preserve wfnos(wfnos.Length)
                                ReDim Preserve wfids(wfids.Length)

                            End If
                            wfnos(wfnos.Length - 1) = wfno2 + 2
                            wfids(wfids.Length - 1) = fids(i)
                            col.Add("", CStr(fids(i)))

                        End If

                    End If
                ElseIf TypeOf sobj Is ArcBlock Then

                    Dim fpt As PointDouble = ComponentMath.GetOriginPtByMbr(fobj.DblMbr)
                    Dim fradius As Double = ComponentMath.GetRadiusByMbr(fobj.DblMbr)
                    Dim feangle As Double = 360 - CType(fobj, ArcBlock).EndAng
                    Dim fsangle As Double = 360 - CType(fobj, ArcBlock).StartAng

                    Dim sfpt As PointDouble = ComponentMath.GetOriginPtByMbr(sobj.DblMbr)
                    Dim sfradius As Double = ComponentMath.GetRadiusByMbr(sobj.DblMbr)
                    Dim sfeangle As Double = 360 - CType(sobj, ArcBlock).EndAng
                    Dim sfsangle As Double = 360 - CType(sobj, ArcBlock).StartAng

                    '//判断圆弧相碰
                    If ComponentMath.IsArcContainArc(fpt, fradius, feangle, fsangle, sfpt, sfradius, sfeangle, sfsangle) Then

                        If wfnos Is Nothing Then
                            ReDim wfnos(0)
                            ReDim wfids(0)
                        Else
                            If col.Contains(CStr(fids(i))) Then Continue For
                            ReDim Preserve wfnos(wfnos.Length)
                            ReDim Preserve wfids(wfids.Length)

                        End If
                        wfnos(wfnos.Length - 1) = wfno2 + 2
                        wfids(wfids.Length - 1) = fids(i)
                        col.Add("", CStr(fids(i)))
                    End If
                End If
            End If
        Next
        ' The third pass runs only when the first two found nothing.
        If Not wfnos Is Nothing Then Exit Sub

        ' Third pass: a layer wfno2+1 line that IsLineCantionLine accepts with the decoration
        ' counts when either of its endpoints lies on the decoration per IsOnLine; otherwise the
        ' same id is read from layer wfno2+2 and its endpoints tested the same way.
        For i As Integer = 0 To fids.Length - 1
            sobj = CadObj.GetObjValue(wfno2 + 1, fids(i), frec)

            If Not frec.type = 0 Then

                If Not LayerObjectClass.IsSameType(fobj, sobj) Then Continue For
                Dim spt As New PointDouble
                Dim ept As New PointDouble
                sobj.GetBegEndPoint(spt, ept)
                If TypeOf fobj Is PolyLineBlock Then

                    Dim fspt As New PointDouble
                    Dim fept As New PointDouble
                    fobj.GetBegEndPoint(fspt, fept)
                    If ComponentMath.IsLineCantionLine(fspt, fept, spt, ept, False) Then

                        If ComponentMath.IsOnLine(spt, fspt, fept) Or ComponentMath.IsOnLine(ept, fspt, fept) Then
                            If wfnos Is Nothing Then
                                ReDim wfnos(0)
                                ReDim wfids(0)
                            Else
                                If col.Contains(CStr(fids(i))) Then Continue For
                                ReDim Preserve wfnos(wfnos.Length)
                                ReDim Preserve wfids(wfids.Length)

                            End If
                            wfnos(wfnos.Length - 1) = wfno2 + 1
                            wfids(wfids.Length - 1) = fids(i)
                            col.Add("", CStr(fids(i)))
                        Else
                            sobj = CadObj.GetObjValue(wfno2 + 2, fids(i))
                            If sobj Is Nothing Then Continue For
                            sobj.GetBegEndPoint(spt, ept)

                            If ComponentMath.IsOnLine(spt, fspt, fept) Or ComponentMath.IsOnLine(ept, fspt, fept) Then
                                If wfnos Is Nothing Then
                                    ReDim wfnos(0)
                                    ReDim wfids(0)
                                Else
                                    If col.Contains(CStr(fids(i))) Then Continue For
                                    ReDim Preserve wfnos(wfnos.Length)
                                    ReDim Preserve wfids(wfids.Length)

                                End If
                                wfnos(wfnos.Length - 1) = wfno2 + 2
                                wfids(wfids.Length - 1) = fids(i)
                                col.Add("", CStr(fids(i)))

                            End If

                        End If
                    End If

                ElseIf TypeOf sobj Is ArcBlock Then

                    ' For arcs, IsArcParallel is tried against the layer wfno2+1 object and,
                    ' failing that, against the object with the same id on layer wfno2+2.
                    If ComponentMath.IsArcParallel(fobj, sobj) Then


                        If wfnos Is Nothing Then
                            ReDim wfnos(0)
                            ReDim wfids(0)
                        Else
                            If col.Contains(CStr(fids(i))) Then Continue For
                            ReDim Preserve wfnos(wfnos.Length)
                            ReDim Preserve wfids(wfids.Length)

                        End If
                        wfnos(wfnos.Length - 1) = wfno2 + 1
                        wfids(wfids.Length - 1) = fids(i)
                        col.Add("", CStr(fids(i)))
                    Else

                        sobj = CadObj.GetObjValue(wfno2 + 2, fids(i))
                        If sobj Is Nothing Then Continue For

                        If ComponentMath.IsArcParallel(fobj, sobj) Then


                            If wfnos Is Nothing Then
                                ReDim wfnos(0)
                                ReDim wfids(0)
                            Else
                                If col.Contains(CStr(fids(i))) Then Continue For
                                ReDim Preserve wfnos(wfnos.Length)
                                ReDim Preserve wfids(wfids.Length)

                            End If
                            wfnos(wfnos.Length - 1) = wfno2 + 2
                            wfids(wfids.Length - 1) = fids(i)
                            col.Add("", CStr(fids(i)))
                        End If

                    End If

                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns the concrete grade text in TQD, or "-1" when the record cannot be read or nothing is
    ''' found. The grade comes from the instance property "砼强度" when the layer item id is 0 or the
    ''' layer parameter reports paramType 1, otherwise from the layer parameter itself.
    ''' </summary>
    Public Sub GetTQD(ByVal fno As Integer, ByVal fid As Integer, ByVal floorNum As Integer, ByRef TQD As String)

        TQD = "-1"
        Dim lid As Integer = 0

        Dim frec As New GraphyRec

        If Not CadObj.GetRecByfid(fno, fid, frec) Then Return
        lid = 0

        Dim itemid As Integer = 0
        Dim topvalue1 As Integer = 0
        Dim topvalue2 As Integer = 0
        Dim downvalue As Integer = 0

        ' Only itemid is read back from this call; zero means no layer-specific parameter applies.
        LayParamClass.Getlay_cpt_itemIds(frec.status, topvalue1, topvalue2, downvalue, itemid)
        lid = itemid

        If lid = 0 Then
            TQD = DBOperationClass.GetInsProperPapram(frec.type, "砼强度")
        Else
            Dim paramType As Integer = 0
            LayParamClass.Getlay_Param(lid, "砼强度", TQD, paramType)
            If paramType = 1 Then
                TQD = DBOperationClass.GetInsProperPapram(frec.type, "砼强度")

            End If
        End If


        ' "随工程设置" defers to the project table: the class name is mapped to the group "框架柱", "砼墙"
        ' or "梁板", and the first prj_cpt_TQD row for that group whose layerfrom to layerto range
        ' includes floorNum gives the grade; with no matching row TQD keeps "随工程设置".
        If TQD = "随工程设置" Then

            Dim mktype As String = ""
            Dim type As String = DBOperationClass.GetClassName(frec.type)
            If type = "框架柱" Then
                mktype = "框架柱"
            ElseIf type = "砼内墙" Or type = "砼外墙" Or type = "连梁" Or type = "墙柱" Then

                mktype = "砼墙"


            ElseIf type = "框架梁" Or type = "独立梁" Or type = "次梁" Or type = "平板" Then

                mktype = "梁板"

            End If

            '获得楼层信息 得到自定义构件除墙以外的砼强度
            Dim ds As DataSet = Nothing
            Dim sql As String = "select value from prj_cpt_TQD where type=? and layerfrom<=? and layerto >=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(mktype, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(floorNum, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(floorNum, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sql, ds, "")

            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            TQD = ds.Tables(0).Rows(0)(0)
            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Restricts the pick tool to the layers PaperClass returns for the current paper's floor, or
    ''' passes Nothing when there are none, sets the pick cursor and the "请选择构件" prompts, and clears
    ''' traced points and selection so the first click starts clean.
    ''' </summary>
    Private Sub SetInitState()

        Dim fnos As Integer() = Nothing
        PaperClass.GetFnosBylayerfrom(PaperClass.Getlayerfrom(CadObj.CurPaper), fnos)
        If fnos Is Nothing Then
            CadObj.SetTool(ToolInfo.PICKGRAPHY, Nothing, True)
        Else
            CadObj.SetTool(ToolInfo.PICKGRAPHY, fnos, True)
        End If

        CadObj.SetCursor(CursorType.PICKUP)
        CadObj.SetStatusTip("请选择构件")
        CadObj.SetTipInfo(TipType.COMMADTIP, "请选择构件", "")
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)

        '初始化工具栏的Control状态
        SetToolClass.InitParam()


    End Sub

End Class
