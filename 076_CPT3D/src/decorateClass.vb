' Turns 2D decoration elements into 3D building elements by building semicolon-separated key=value
' descriptors and passing them to Cad3D.AddBuildingElement, or by handing sloped cases to the
' angle and slope builders. CPTView sends each element to AddData, which resolves its class name
' and calls one builder. Each builder finds the host wall, column, beam or board, works out top
' and bottom heights, and writes plan coordinates, heights and thickness divided by div, with Z
' offset by floorHeight. The height fields and ps1/ps2 are shared instance state: the height
' helpers write them and QMzs and PoleMzs read them right after.
Imports CadLib
Imports Cad3DLib
Imports SqlDB
Imports Func
Partial Public Class decorateClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Shared number for this class, the counterpart of WallClass.MFno and BoardClass.MFno, which
    ''' the code here passes to Swalefno and GetRealFno.
    ''' </summary>
    Public Shared MFno As Integer = 601
    ''' <summary>
    ''' uHeight1 and uHeight2 are the tops at the two ends, dHeight is the bottom and wHeight is the
    ''' derived face height. They persist between elements, so a helper that returns early leaves
    ''' the previous element's values in place.
    ''' </summary>
    Dim wHeight As Double, uHeight1 As Double, uHeight2 As Double, dHeight As Double
    ''' <summary>
    ''' End points filled by GetWallInfo inside GetIntOutDecoUDheight and read by QMzs when the two
    ''' top heights differ.
    ''' </summary>
    Dim ps1 As New PointDouble, ps2 As New PointDouble
    ''' <summary>
    ''' Thickness written as Th or H for column faces, roofs and skirtings; QMzs resets it to 10
    ''' before use.
    ''' </summary>
    Dim wPly As Integer = 10
    ''' <summary>
    ''' The base view always runs first; 3D elements are only added when SetCptColor returns False.
    ''' </summary>
    Public Overrides Sub CPTView(fno As Integer, fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then AddData(fno, fid)
    End Sub
    ''' <summary>
    ''' Resolves the element's class name and calls exactly one builder. Unmatched names, and the
    ''' first listed name, produce nothing.
    ''' </summary>
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim tyname As String
        Dim rec As New GraphyRec
        Dim gobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)

        tyname = ""

        ' A negative type is a negated public id, so it is looked up by its absolute value; for
        ' example, -12 resolves through public id 12.
        If rec.type < 0 Then
            tyname = DBOperationClass.GetClassNameByPubid(Math.Abs(rec.type))
        Else
            tyname = DBOperationClass.GetClassName(rec.type)
        End If

        Select Case tyname

            Case "房间"
            Case "楼地面"
                Ldmzs(fno, fid)
            Case "外墙面", "内墙面"
                QMzs(fno, fid)
            Case "天棚"
                Tpzs(fno, fid)
            Case "独立柱面"
                PoleMzs(fno, fid)
            Case "屋面"
                WMzs(fno, fid)
            Case "梁侧装饰"
                GirderZs(fno, fid)
            Case "踢脚线"
                TjxZs(fno, fid)
        End Select

    End Sub
    ''' <summary>
    ''' Builds a wall-face finish along its host wall. It locates the wall, derives the top and
    ''' bottom heights, then picks a sloped or level builder for a line or arc, passing half the
    ''' wall layer thickness as the offset.
    ''' </summary>
    Private Sub QMzs(ByVal fno As Integer, ByVal fid As Integer)
        Dim PtStr As String, vStr As String, hStr As String
        Dim wno As Integer, wid As Integer
        Dim Gtype As Integer
        Dim hs_str1 As String = Nothing
        Dim paramdh As String = Nothing
        PtStr = Nothing
        ' Without a host wall nothing is built. The wall layer number returned here is then
        ' replaced by the one derived from this element's layer.
        If GetDecoWalll(fno, fid, wno, wid) = False Then Exit Sub
        wno = LayerObjectClass.Swalefno(fno, WallClass.MFno)
        '获取墙层厚 
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(wno, wid, rec)

        '取墙层厚
        Dim wph As Integer = MemoryProperDataClass.GetWallPlyByType(rec.type)
        Dim temp() As Integer = Nothing
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(rec.type), temp)

        Gtype = MemoryProperDataClass.GetGraphyType(rec.type)

        ' Polyline-type walls take their heights from the size table: the bottom is temp(3) -
        ' temp(1), e.g. 400 - 100 = 300, and both tops are 0. Other wall types use
        ' GetIntOutDecoUDheight, which also fills ps1 and ps2.
        If Gtype <> GraphyType.pline Then
            GetIntOutDecoUDheight(fno, fid, wno, wid, uHeight1, uHeight2, dHeight)
        Else
            dHeight = temp(3) - temp(1)
            uHeight1 = 0
            uHeight2 = 0
        End If
        Dim polyRec As New GraphyRec
        Dim gobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, polyRec)

        wPly = 10 '设置版厚
        ' Different tops at the two ends give a sloped face between ps1 and ps2. Equal tops give a
        ' level face whose height is top minus bottom, e.g. 3000 - 100 = 2900.
        If uHeight1 <> uHeight2 Then
            If TypeOf gobj Is PolyLineBlock Then
                AddAngleLineDoor(fno, fid, wno, wid, ps1, uHeight1, ps2, uHeight2, dHeight, wPly, wph / 2)
            ElseIf TypeOf gobj Is ArcBlock Then
                AddAngleArcDoor(fno, fid, wno, wid, ps1, uHeight1, ps2, uHeight2, dHeight, wPly, wph / 2)
            End If
        Else
            If TypeOf gobj Is PolyLineBlock Then
                wHeight = uHeight1 - dHeight
                AddLineDoor(fno, fid, wno, wid, wPly, dHeight, wHeight, wph / 2)
            ElseIf TypeOf gobj Is ArcBlock Then
                wHeight = uHeight1 - dHeight
                AddArcDoor(fno, fid, wno, wid, wPly, dHeight, wHeight, wph / 2)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Treats a column face as a wall-like element. It finds the host column, takes heights from
    ''' GetPoleZSUpDownHeight and emits the face with zero CZ offsets and thickness wPly.
    ''' </summary>
    Private Sub PoleMzs(ByVal fno As Integer, ByVal fid As Integer)
        Dim PtStr As String, vStr As String, hStr As String, wStr As String, zStr As String, tStr As String, fStr As String
        Dim wno As Integer, wid As Integer
        Dim dh As Integer, uh As Integer
        Dim tyname As String
        Dim gtype As Integer
        Dim rec As New GraphyRec
        Dim gobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)


        ' Without a host column nothing is built.
        If GetDecoPole(fno, fid, wno, wid) = False Then Exit Sub

        GetPoleZSUpDownHeight(fno, fid, wno, wid, uHeight1, dHeight)
        ' A column face is always level: both ends share the top, and wHeight is top minus bottom.
        uHeight2 = uHeight1
        wHeight = uHeight1 - dHeight
        ' Every descriptor starts with this FNO, ID and PenCode prefix, and the geometry, height,
        ' offset and thickness pairs are appended after it.
        PtStr = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gobj.PenCode & ";"
        hStr = "H=" & wHeight / div & ";"
        vStr = "CZ1=" & 0 & ";CZ2=" & 0 & ";"
        zStr = "Z=" & (floorHeight + dHeight) / div & ";"
        tStr = "Th=" & wPly / div & ";"
        If TypeOf gobj Is PolyLineBlock Then
            Dim line As PolyLineBlock = gobj
            ' Only the first two polyline points are written, so the face is a single straight
            ' segment.
            wStr = "PTS=" & line.ps(0).X / div & "," & line.ps(0).Y / div & "," & line.ps(1).X / div & "," & line.ps(1).Y / div & ";"
            Cad3D.AddBuildingElement(PtStr & "T=IfcWallSimilar;" & wStr & hStr & vStr & zStr & tStr)
        ElseIf TypeOf gobj Is ArcBlock Then
            Dim arc As ArcBlock = gobj
            ' The arc's centre and radius are derived from its bounding rectangle.
            Dim arcpt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            Dim rad As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
            ' The arc angles are mirrored and swapped: the start becomes 360 - EndAng and the end
            ' becomes 360 - StartAng, so 30..90 becomes 270..330.
            wStr = "ARC=" & arcpt.X / div & "," & arcpt.Y / div & "," & rad / div & "," & 360 - arc.EndAng & "," & 360 - arc.StartAng & ";"
            Cad3D.AddBuildingElement(PtStr & "T=IfcWallSimilar;" & wStr & hStr & vStr & zStr & tStr)
        End If
    End Sub
    ''' <summary>
    ''' Builds a floor finish as a plate 5 units thick before division by div. It sits at the bottom
    ''' height that GetWallInfo reports for the finish itself, and geometry other than polylines and
    ''' unions emits nothing.
    ''' </summary>
    Private Sub Ldmzs(ByVal fno As Integer, ByVal fid As Integer)
        Dim PtStr As String, vStr As String, hStr As String

        Dim zStr As String
        Dim dowHeight As Double
        GetWallInfo(fno, fid, floorNum, uHeight1, uHeight2, dowHeight, Nothing, Nothing)
        '获取墙线的底标高

        Dim recs As New GraphyRec
        Dim gobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, recs)

        PtStr = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gobj.PenCode & ";"
        hStr = "H=" & 5 / div & ";"
        zStr = "Z=" & (floorHeight + dowHeight) / div & ";"


        If TypeOf gobj Is PolyLineBlock Then
            Dim pline As PolyLineBlock = gobj
            Dim wStr As String = "PTS=" & pline.ps(0).X / div & "," & pline.ps(0).Y / div & "," & pline.ps(1).X / div & "," & pline.ps(1).Y / div & ";"
            Cad3D.AddBuildingElement(PtStr & "T=IfcPlate;" & hStr & zStr & wStr)

        ElseIf TypeOf gobj Is UnionBlock Then
            Dim union As UnionBlock = gobj
            Dim wStr As String = GetunionData(union)
            Cad3D.AddBuildingElement(PtStr & "T=IfcPlate;" & hStr & zStr & wStr)
        End If

    End Sub
    ''' <summary>
    ''' Builds a ceiling finish. It first normalises the geometry to a UnionBlock, then either
    ''' builds a sloped ceiling from the layer's tipboard parameters or a flat plate at a height
    ''' taken from a parameter or from the board above.
    ''' </summary>
    Private Sub Tpzs(ByVal fno As Integer, ByVal fid As Integer)
        Dim PtStr As String, hStr As String, zStr As String

        '获取天棚的底标高
        Dim recs As New GraphyRec
        Dim gobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, recs)
        Dim pobj As UnionBlock
        If TypeOf gobj Is UnionBlock Then
            pobj = gobj
        ElseIf TypeOf gobj Is PolyLineBlock Then
            Dim pts() As PointDouble = CType(gobj, PolyLineBlock).ps
            Dim plines() As PolyLineBlock = Nothing
            For i = 0 To pts.Length - 2
                If plines Is Nothing Then
                    ReDim plines(0)
                Else
                    ReDim Preserve plines(plines.Length)
                End If
                plines(plines.Length - 1) = LineObj(pts(i), pts(i + 1))
            Next
            pobj = New UnionBlock
            If plines Is Nothing Then Exit Sub
            For i = 0 To plines.Length - 1
                pobj.data.Add(plines(i), Nothing, Nothing, Nothing)
            Next

        Else
            Exit Sub
        End If

        Dim dis As Integer, items As Integer
        Dim dowfno As Integer
        ' dis selects the mode: nonzero picks a slope parameter set and zero means a flat ceiling.
        ' A failed lookup builds nothing.
        If Not LayParamClass.Getlay_cpt_itemIds(recs.status, items, 0, dis, dowfno) Then Exit Sub

        '第一种获取底标高的方式
        If dis <> 0 Then
            Dim tpDownP As New PointDouble, tpUpp As New PointDouble, tpUpH As Double, tpDownH As Double
            '获取模式信息, 包括上下标高的图元，偏移量等
            '获取天棚的底标高
            Call GetLay_cpt_tipboard_param(dis, tpDownP, tpUpp, tpUpH, tpDownH)

            Dim tpUphfno As Integer, tpUphfid As Integer
            ' Without a board above the element, no sloped ceiling is built.
            If GetBoardfid(fno, fid, tpUphfno, tpUphfid) = False Then Exit Sub

            Dim tpUphuphrec As New GraphyRec
            Dim gobj1 = CadObj.GetObjValue(tpUphfno, tpUphfid, tpUphuphrec)

            '取得板厚
            Dim hply As Integer = GetBordPly(tpUphuphrec.type)
            ' The bottom height from the parameters is lowered by the thickness of the board found
            ' above; for example, 3000 with a 120 board gives 2880.
            tpDownH = tpDownH - hply

            PtStr = Nothing
            If TypeOf gobj Is PolyLineBlock Then
                Dim pline As PolyLineBlock = gobj
                PtStr = "PTS=" & pline.ps(0).X / div & "," & pline.ps(0).Y / div & "," & pline.ps(1).X / div & "," & pline.ps(1).Y / div & ";"
            ElseIf TypeOf gobj Is UnionBlock Then

                PtStr = GetunionData(gobj)
            End If
            ' Here PtStr holds only geometry, without the FNO/ID prefix, and ADDXieMian2 receives
            ' both this string and the segment union.
            ADDXieMian2(fno, fid, gobj.PenCode, pobj, PtStr, tpDownP, tpDownH, tpUpp, tpUpH, 0, floorHeight)

        Else '取天棚的底标高，不考虑装饰

            ' Negative types ignore the instance parameter and always measure from the bottom of
            ' the board.
            Dim tpDownH As String = DBOperationClass.GetInsProperPapram(recs.type, "楼层 天棚底标高(mm)")
            If recs.type < 0 Then
                tpDownH = "取板底"      '按照图元定制
            End If
            PtStr = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gobj.PenCode & ";"
            hStr = "H=" & 5 / div & ";"
            '获取板的底标高
            If tpDownH = "取板底" Then

                '取板的底标高
                Dim tpFno As Integer, tpFid As Integer
                If GetBoardfid(fno, fid, tpFno, tpFid) = False Then Exit Sub

                '获取板的厚度
                Dim tpUphuphrec As New GraphyRec
                Dim gobj1 = CadObj.GetObjValue(tpFno, tpFid, tpUphuphrec)

                '取得板厚
                Dim hply As Integer = GetBordPly(tpUphuphrec.type)

                Dim tpDownH1 As Double
                Call GetBordInfo(tpFno, tpFid, tpDownH1)

                ' Z is the board height from GetBordInfo minus the board thickness, plus the floor
                ' height.
                zStr = "Z=" & (floorHeight + tpDownH1 - hply) / div & ";"

                If TypeOf gobj Is PolyLineBlock Then
                    Dim pline As PolyLineBlock = gobj
                    Dim wStr As String = "PTS=" & pline.ps(0).X / div & "," & pline.ps(0).Y / div & "," & pline.ps(1).X / div & "," & pline.ps(1).Y / div & ";"
                    Cad3D.AddBuildingElement(PtStr & "T=IfcPlate;" & hStr & zStr & wStr)
                ElseIf TypeOf gobj Is UnionBlock Then
                    ' Union output uses pobj, which is either the original union or the one
                    ' converted from the polyline.
                    Dim wStr As String = GetunionData(pobj)
                    Cad3D.AddBuildingElement(PtStr & "T=IfcPlate;" & hStr & zStr & wStr)
                End If
            Else  '取得需要录入的数据
                ' Non-numeric text stops the build. Numeric text is rounded by CInt using banker's
                ' rounding, so "2800.5" gives 2800.
                If Not IsNumeric(tpDownH) Then Exit Sub
                Dim tH As Double = CInt(tpDownH)
                zStr = "Z=" & (floorHeight + tH) / div & ";"


                If TypeOf gobj Is PolyLineBlock Then
                    Dim pline As PolyLineBlock = gobj
                    Dim wStr As String = "PTS=" & pline.ps(0).X / div & "," & pline.ps(0).Y / div & "," & pline.ps(1).X / div & "," & pline.ps(1).Y / div & ";"
                    Cad3D.AddBuildingElement(PtStr & "T=IfcPlate;" & hStr & zStr & wStr)
                ElseIf TypeOf gobj Is UnionBlock Then
                    Dim wStr As String = GetunionData(pobj)
                    Cad3D.AddBuildingElement(PtStr & "T=IfcPlate;" & hStr & zStr & wStr)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds a roof finish. Band pens are skipped and the geometry is normalised to a UnionBlock;
    ''' the roof is then built either as a slope through ADDXieMian2 or as a flat plate wPly thick
    ''' at a parameter bottom height.
    ''' </summary>
    Private Sub WMzs(ByVal fno As Integer, ByVal fid As Integer)
        Dim PtStr As String, hStr As String
        Dim zStr As String
        Dim rec As New GraphyRec
        Dim gobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        If gobj.PenCode = PenType.zgBand Or gobj.PenCode = PenType.BandPen Then Exit Sub
        Dim union As New UnionBlock
        If TypeOf gobj Is PolyLineBlock Then
            ' Only polylines with more than two points are converted; two-point polylines are
            ' dropped.
            If CType(gobj, PolyLineBlock).ps.Length > 2 Then
                PolyToUnion(gobj, union)
            Else
                Exit Sub
            End If
        Else
            union = gobj
        End If
        Dim dis As Integer, items As Integer, paramdh As String
        Dim dowfno As Integer
        ' Uses the same mode selection as the ceiling: a nonzero dis means sloped, and a failed
        ' lookup builds nothing.
        If Not LayParamClass.Getlay_cpt_itemIds(rec.status, items, 0, dis, dowfno) Then Exit Sub

        '第一种获取底标高的方式
        If dis <> 0 Then

            Dim tpDownP As New PointDouble, tpUpp As New PointDouble, tpUpH As Double, tpDownH As Double
            '获取模式信息, 包括上下标高的图元，偏移量等
            Call GetLay_cpt_tipboard_param(dis, tpDownP, tpUpp, tpUpH, tpDownH)

            PtStr = Nothing
            If TypeOf gobj Is PolyLineBlock Then
                Dim pline As PolyLineBlock = gobj
                PtStr = "PTS=" & pline.ps(0).X / div & "," & pline.ps(0).Y / div & "," & pline.ps(1).X / div & "," & pline.ps(1).Y / div & ";"

            ElseIf TypeOf gobj Is UnionBlock Then

                PtStr = GetunionData(gobj)
            End If
            ' Unlike the ceiling, no board thickness is subtracted before the slope is built.
            ADDXieMian2(fno, fid, gobj.PenCode, union, PtStr, tpDownP, tpDownH, tpUpp, tpUpH, 0, floorHeight)
        Else
            paramdh = DBOperationClass.GetInsProperPapram(rec.type, "楼层 底标高(mm)")
            Dim tpDow As Double

            ' A missing or non-numeric bottom parameter makes CInt throw, which falls back to 0,
            ' so the plate sits at the floor height itself.
            Try
                tpDow = CInt(paramdh)
            Catch ex As Exception
                tpDow = 0
            End Try

            PtStr = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gobj.PenCode & ";"
            hStr = "H=" & wPly / div & ";"
            zStr = "Z=" & (floorHeight + tpDow) / div & ";"

            ' An empty union yields no element.
            If union.data.Count = 0 Then Exit Sub
            Dim wStr As String = GetunionData(union)
            Cad3D.AddBuildingElement(PtStr & "T=IfcPlate;" & hStr & zStr & wStr)
        End If
    End Sub
    ''' <summary>
    ''' Builds a beam-side finish. It finds the host beam, takes the beam height from its type, and
    ''' builds a sloped line or arc, or a level face, with a fixed thickness of 10 instead of wPly.
    ''' </summary>
    Private Sub GirderZs(ByVal fno As Integer, ByVal fid As Integer)
        Dim gobj = CadObj.GetObjValue(fno, fid)

        Dim wfno As Integer, wfid As Integer
        Dim gstr_h As Integer
        If GetDecoGirder(fno, fid, wfno, wfid) = False Then Exit Sub

        Dim sturec As New GraphyRec
        CadObj.GetRecByfid(wfno, wfid, sturec)

        gstr_h = GraphySizeClass.GetGirderHeightBytype(sturec.type)

        Dim upHeight1 As Double, upHeight2 As Double, dowHeight As Double
        Dim pt1 As New PointDouble, pt2 As New PointDouble
        ' GetWallInfo is applied to the beam here, giving its end tops and end points.
        GetWallInfo(wfno, wfid, floorNum, upHeight1, upHeight2, dowHeight, pt1, pt2)
        '获取梁侧装饰
        Dim hs1 As Double, hs2 As Double
        hs1 = upHeight1
        hs2 = upHeight2
        ' The sloped builders only handle polylines and arcs; the level builder GirderAngle
        ' receives any geometry.
        If hs1 <> hs2 Then


            If TypeOf gobj Is PolyLineBlock Then
                OnGirderAngleLine(fno, fid, pt1, hs1, pt2, hs2, gstr_h, 10)

            ElseIf TypeOf gobj Is ArcBlock Then
                OnGirderAngleArc(fno, fid, pt1, hs1, pt2, hs2, gstr_h, 10)
            End If

        Else
            GirderAngle(fno, fid, pt1, hs1, pt2, hs2, gstr_h, 10)
        End If

    End Sub
    ''' <summary>
    ''' Builds a skirting. Its base comes from the host wall's bottom or a numeric parameter, its
    ''' height from the public parameter, and it is emitted as a wall-like element with thickness
    ''' wPly.
    ''' </summary>
    Private Sub TjxZs(ByVal fno As Integer, ByVal fid As Integer)
        Dim vStr As String, hStr As String
        Dim zStr As String, matstr As String, tjStr As String

        Dim DowHeight As Double
        Dim ttjs As Integer, ridds As Integer

        Dim ptemp1 As New PointDouble, ptemp2 As New PointDouble
        Dim standsulin As String = Nothing
        Dim heightsulin As String = Nothing
        Dim paramdh As String = Nothing

        Dim rec As New GraphyRec
        Dim gobj = CadObj.GetObjValue(fno, fid, rec)

        GetDecorateInfo(fno, fid, floorNum, standsulin, heightsulin, paramdh, ptemp1, ptemp2)

        ' Negative types carry the public id negated and always take the wall bottom. Positive
        ' types use GetPubId and the parameter read by GetDecorateInfo.
        If rec.type < 0 Then
            ttjs = Math.Abs(rec.type)
            paramdh = "取墙底"
        Else
            ttjs = DBOperationClass.GetPubId(rec.type)
        End If

        ' The wall-bottom mode needs a host wall, and any other non-numeric value builds nothing.
        ' ridds is an Integer, so the Double wall bottom is rounded.
        If paramdh = "取墙底" Then
            Dim wfno As Integer, wfid As Integer
            If GetDecoWalll(fno, fid, wfno, wfid) = False Then Exit Sub '装饰图元的底标高就为墙下标高。
            Dim upH1 As Double, upH2 As Double
            GetWallInfo(wfno, wfid, floorNum, upH1, upH2, DowHeight, ptemp1, ptemp2)
            ridds = DowHeight

        ElseIf IsNumeric(paramdh) Then
            ridds = CInt(paramdh)
        Else
            Exit Sub
        End If
        Dim tiHeight As Integer
        ' The skirting height is read from the public id's parameter and becomes H.
        tiHeight = DBOperationClass.GetPubProperParam(ttjs, "踢脚高度(mm)")
        tjStr = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gobj.PenCode & ";"
        hStr = "H=" & tiHeight / div & ";"
        vStr = "CZ1=" & tiHeight / div & ";CZ2=" & tiHeight / div & ";"
        zStr = "Z=" & (floorHeight + ridds) / div & ";"
        matstr = "Th=" & wPly / div & ";"
        If TypeOf gobj Is PolyLineBlock Then
            Dim line As PolyLineBlock = gobj
            Dim wStr As String = "PTS=" & line.ps(0).X / div & "," & line.ps(0).Y / div & "," & line.ps(1).X / div & "," & line.ps(1).Y / div & ";"
            Cad3D.AddBuildingElement(tjStr & "T=IfcWallSimilar;" & wStr & hStr & zStr & matstr)
        ElseIf TypeOf gobj Is ArcBlock Then
            Dim arc As ArcBlock = gobj
            Dim arcpt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            Dim rad As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
            Dim wStr As String = "ARC=" & arcpt.X / div & "," & arcpt.Y / div & "," & rad / div & "," & 360 - arc.EndAng & "," & 360 - arc.StartAng & ";"
            Cad3D.AddBuildingElement(tjStr & "T=IfcWallSimilar;" & wStr & hStr & zStr & matstr)
        End If
    End Sub
    ''' <summary>
    ''' Finds a board for the element. It queries the board layer of the structural plan for
    ''' floorNum within the element's bounding rectangle and returns False if the element is missing
    ''' or nothing is found.
    ''' </summary>
    Private Function GetBoardfid(ByVal fno As Integer, ByVal fid As Integer, ByRef bfno As Integer, ByRef bfid As Integer) As Boolean
        Dim gobj = CadObj.GetObjValue(fno, fid)
        If gobj Is Nothing Then Return False
        Dim ptmbr As New MBRVAR
        Call LayerObjectClass.GetMbrValue(gobj, ptmbr)
        Dim pfh As Integer = PaperClass.GetPaperId("结构平面图", floorNum)
        Dim pts As Integer() = Nothing
        CadObj.GetLayerObj(CadObj.GetRealFno(pfh, BoardClass.MFno), ptmbr.XMin, ptmbr.YMin, ptmbr.XMax, ptmbr.YMax, pts, True)
        If pts Is Nothing Then Return False
        If pts.Length = 0 Then Return False
        Dim pt As Integer
        ' The loop returns on its first item, so only the first hit is used; bfno is the resolved
        ' board layer number.
        For Each pt In pts
            bfno = CadObj.GetRealFno(pfh, BoardClass.MFno)
            bfid = pt
            Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Fills top and bottom heights for a wall face. It always starts from the host wall's values
    ''' via GetWallInfo, which also sets ps1 and ps2, then overrides them with numeric text from
    ''' instance parameters (mode 1) or from height lines. The outputs are ByRef Integer, so the
    ''' Double fields passed by QMzs are written back rounded.
    ''' </summary>
    Private Sub GetIntOutDecoUDheight(ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer, ByRef upHeight1 As Integer, ByRef upheight2 As Integer, ByRef dowHeight As Integer)
        '获取墙线上的高度信息
        Dim isHeightLinehuphs1 As String = ""
        Dim isHeightLinehuphs2 As String = ""
        Dim isHeightLinedowhs As String = ""
        Dim isHdeightType As Integer = 0

        ' If the height-mode lookup fails, nothing is assigned and the caller's current values
        ' remain.
        If Not UpDownHeightClass.GetPorperParam(CadObj, fno, fid, isHdeightType, isHeightLinehuphs1, isHeightLinehuphs2, isHeightLinedowhs) Then Exit Sub


        '设置装饰高度根据高度线
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim paperid As Integer = LayerObjectClass.GetPaperIdByFno(wfno)

        Dim parwall As String
        Dim classid As Integer
        ' Positive types read parameters from their own type. Negative types first map the
        ' absolute type to a class id on the wall's paper.
        If rec.type > 0 Then
            '按构件取值
            If isHdeightType = 1 Then
                '按照定制取值
                GetWallInfo(wfno, wfid, floorNum, upHeight1, upheight2, dowHeight, ps1, ps2)
                parwall = DBOperationClass.GetInsProperPapram(rec.type, "楼层 顶标高(mm)")

                ' A numeric top overrides both ends and makes the face level; for example, "2800"
                ' gives 2800 at both ends.
                If IsNumeric(parwall) = False Then
                Else
                    upHeight1 = parwall
                    upheight2 = upHeight1
                End If
                parwall = DBOperationClass.GetInsProperPapram(rec.type, "楼层 底标高(mm)")

                If IsNumeric(parwall) = False Then
                Else
                    dowHeight = parwall
                End If

            Else
                GetWallInfo(wfno, wfid, floorNum, upHeight1, upheight2, dowHeight, ps1, ps2)
                ' Only the first height-line top is checked. When it is numeric, both ends take
                ' the line values, so the ends can differ and give a sloped face.
                If IsNumeric(isHeightLinehuphs1) = False Then
                Else
                    upHeight1 = isHeightLinehuphs1
                    upheight2 = isHeightLinehuphs2
                End If
                If IsNumeric(isHeightLinedowhs) = False Then
                Else
                    dowHeight = isHeightLinedowhs
                End If
            End If
        Else '按照图元取值
            '按照定制取值
            If isHdeightType = 1 Then
                '天找板的图元
                classid = DBOperationClass.GetId(paperid, Math.Abs(rec.type))
                ' A class id of 0 means there is no mapping, so the wall heights are used
                ' unchanged.
                If classid = 0 Then

                    GetWallInfo(wfno, wfid, floorNum, upHeight1, upheight2, dowHeight, ps1, ps2)
                    Exit Sub
                Else
                    GetWallInfo(wfno, wfid, floorNum, upHeight1, upheight2, dowHeight, ps1, ps2)
                End If

                parwall = DBOperationClass.GetInsProperPapram(classid, "楼层 顶标高(mm)")

                If IsNumeric(parwall) = False Then
                Else
                    upHeight1 = parwall
                    upheight2 = upHeight1
                End If
                parwall = DBOperationClass.GetInsProperPapram(classid, "楼层 底标高(mm)")
                If IsNumeric(parwall) = False Then
                Else
                    dowHeight = parwall
                End If

            Else
                GetWallInfo(wfno, wfid, floorNum, upHeight1, upheight2, dowHeight, ps1, ps2)
                If IsNumeric(isHeightLinehuphs1) = False Then
                Else
                    upHeight1 = isHeightLinehuphs1
                    upheight2 = isHeightLinehuphs2

                End If
                If IsNumeric(isHeightLinedowhs) = False Then
                Else
                    dowHeight = isHeightLinedowhs
                End If

            End If
        End If


    End Sub
    ''' <summary>
    ''' Derives a column face's top and bottom. With IsProper = 1 it reads instance parameters and
    ''' falls back to the column's own heights when the top is not numeric. Otherwise it reads the
    ''' stored strings and replaces the listed keywords with the column's computed top or bottom.
    ''' </summary>
    Private Sub GetPoleZSUpDownHeight(ByVal zsfno As Integer, ByVal zsfid As Integer, ByVal pfno As Integer, ByVal pfid As Integer, ByRef upHeight As Integer, ByRef downHeight As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(zsfno, zsfid, rec)
        Dim property_params = MemoryProperDataClass.GetLay_cpt_property(CadObj, zsfno, zsfid)

        Dim parwall As String = ""
        Dim hs_str2 As String = ""
        If property_params.IsProper = 1 Then
            parwall = MemoryProperDataClass.GetInsProperParam(rec.type, "楼层 顶标高(mm)")
            hs_str2 = MemoryProperDataClass.GetInsProperParam(rec.type, "楼层 底标高(mm)")
            If IsNumeric(parwall) = False Then '按照墙高度进行设置

                Dim poleUpHeight As Integer = 0
                Dim poleDownHeight As Integer = 0
                Call MemoryProperDataClass.GetPoleUDHeight(CadObj, pfno, pfid, curfloorHeight, poleUpHeight, poleDownHeight)
                ' A non-numeric bottom keeps the column bottom; a numeric one overrides it while
                ' the top stays the column top.
                If IsNumeric(hs_str2) = False Then
                    upHeight = poleUpHeight
                    downHeight = poleDownHeight
                Else
                    upHeight = poleUpHeight
                    downHeight = hs_str2
                End If
            Else

                ' With a numeric top, an empty bottom becomes 0.
                If hs_str2 = "" Then hs_str2 = "0"
                upHeight = parwall
                downHeight = hs_str2
            End If
        Else
            parwall = property_params.UpHeight1
            hs_str2 = property_params.DownHeight

            Dim pos1 As New PointDouble

            ' Any of these three top keywords is replaced by the column top computed for the
            ' current floor height.
            If parwall = "取墙(柱)保温顶标高" Or parwall = "取柱高" Or parwall = "取柱顶" Then
                parwall = MemoryProperDataClass.GetCptUHeight(CadObj, pfno, pfid, pos1, curfloorHeight)

            End If

            If hs_str2 = "取墙(柱)保温底标高" Or hs_str2 = "取柱底" Then
                hs_str2 = MemoryProperDataClass.GetCPTDowHeight(CadObj, pfno, pfid)
            End If

            ' If either value is empty, neither output is assigned, so PoleMzs keeps whatever
            ' uHeight1 and dHeight already held.
            If hs_str2 = "" Or parwall = "" Then Exit Sub
            upHeight = parwall
            downHeight = hs_str2

        End If
    End Sub
End Class
