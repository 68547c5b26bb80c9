' The class turns a CAD line or arc element, found by fno and fid, into a semicolon-separated
' key=value description that it passes to Cad3D.AddBuildingElement. CPTView runs the base view
' first. AddData then maps the record type to a class name and sends railings, parapet panels and
' all other elements to LG, LB or Wall. Each builder reads the graphic through CadObj.GetObjValue
' and fills the shared height and endpoint fields through GetWallUDHeight. It then writes lengths
' divided by div, as two endpoint pairs for a polyline or as centre, radius and mirrored angles
' for an arc. Those fields are overwritten on every call, so they only ever hold the values of the
' last element built.
Imports CadLib
Imports SqlDB
Imports Func

Partial Public Class WallClass
    Inherits CPT3D.BaseGraphy
    '-------------------------------------------------
    Private wHeight As Double '宽度
    '-------------------------------------------------
    Private uHeight1 As Double '上高1
    Private uHeight2 As Double '上高2
    ''' <summary>
    ''' Bottom height of the element. Every builder adds it to floorHeight to get the base level,
    ''' and Wall subtracts it from both top heights.
    ''' </summary>
    Private dHeight As Double '下宽
    '-------------------------------------------------
    Private ps1 As New PointDouble '端点1
    ''' <summary>
    ''' GetWallUDHeight fills ps1 and ps2 by reference. Wall falls back to the polyline's own ends
    ''' when their coordinate sum is below 1.
    ''' </summary>
    Private ps2 As New PointDouble '端点2
    ''' <summary>
    ''' Thickness comes from GetWallPlyByType for the record type. LB never sets it, so it keeps
    ''' whatever value the previous element left.
    ''' </summary>
    Private wply As Integer = 0 '墙厚
    '-------------------------------------------------
    '生成体素的基图层
    Public Shared MFno As Integer = 201

    ''' <summary>
    ''' Geometry is built only when SetCptColor returns False. When it returns True, this class adds
    ''' nothing beyond the base view.
    ''' </summary>
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        '判断有无专用颜色
        If SetCptColor(fno, fid) = False Then
            '组合构件
            AddData(fno, fid)
        End If
    End Sub

    '组合构件
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        '======================================================================
        Dim obj As GraphicsBlock
        Dim gyeg As New GraphyRec
        obj = CadObj.GetObjValue(fno, fid, gyeg)
        ' The class name is looked up from the record type. Only the two literal names are
        ' matched, and every other name is built as a wall.
        Dim classname As String = MemoryProperDataClass.GetClassName(gyeg.type)
        '判断 类型
        Select Case classname
            Case "栏杆"
                LG(fno, fid)
            Case "栏板"
                LB(fno, fid)
            ' Anything that is neither a railing nor a parapet panel goes through Wall, not
            ' AddWall3D.
            Case Else
                Wall(fno, fid)
        End Select
    End Sub

    '墙体
    Private Sub AddWall3D(ByVal fno As Integer, ByVal fid As Integer)
        '======================================================================
        Dim obj As GraphicsBlock
        Dim gyeg As New GraphyRec
        obj = CadObj.GetObjValue(fno, fid, gyeg)

        ' A missing graphic ends the call before any field is touched.
        If obj Is Nothing Then Exit Sub
        '
        wply = MemoryProperDataClass.GetWallPlyByType(gyeg.type)
        ' This fills uHeight1, uHeight2, dHeight, ps1 and ps2 by reference, replacing the values
        ' from the previous element.
        GetWallUDHeight(fno, fid, uHeight1, uHeight2, dHeight, ps1, ps2)
        '判断类型
        If TypeOf obj Is PolyLineBlock Then '
            ' Near-equal tops re-read the endpoints from the polyline. Otherwise the ps1 and ps2
            ' from GetWallUDHeight are kept. The height arguments are the same in both branches.
            If Math.Abs(uHeight1 - uHeight2) < 0.001 Then
                obj.GetBegEndPoint(ps1, ps2)
                Cad3D.AddIFCWall(ps1, ps2, ComponentMath.CTDbl(uHeight1), ComponentMath.CTDbl(uHeight1), ComponentMath.CTDbl(uHeight2), wply, ComponentMath.CTDbl(dHeight))
            Else
                Cad3D.AddIFCWall(ps1, ps2, ComponentMath.CTDbl(uHeight1), ComponentMath.CTDbl(uHeight1), ComponentMath.CTDbl(uHeight2), wply, ComponentMath.CTDbl(dHeight))
            End If
        Else
            '相对位置关系=3
            Dim startAng As Double
            Dim pt As PointDouble
            Dim radius As Double
            ' For an arc, the centre and radius are both derived from its DblMbr, not read from
            ' the arc itself.
            pt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            '-----------------------------------------------------------
            startAng = 360 - CType(obj, ArcBlock).EndAng
            ' The angles are mirrored and swapped. An arc from 30 to 120 degrees is passed as 240
            ' to 330.
            Dim endAng As Double = 360 - CType(obj, ArcBlock).StartAng
            '-----------------------------------------------------------
            Cad3D.AddIFCWallArc(pt, radius, startAng, endAng, ComponentMath.CTDbl(uHeight1), CStr(wply), ComponentMath.CTDbl(dHeight))
        End If
    End Sub

    '栏杆
    Private Sub LG(ByVal fno As Integer, ByVal fid As Integer)
        '======================================================================
        Dim obj As GraphicsBlock
        Dim gyeg As New GraphyRec
        obj = CadObj.GetObjValue(fno, fid, gyeg)

        If obj Is Nothing Then Exit Sub
        '
        wply = MemoryProperDataClass.GetWallPlyByType(gyeg.type)
        GetWallUDHeight(fno, fid, uHeight1, uHeight2, dHeight, ps1, ps2)

        Dim sizeinfo() As Integer = Nothing
        ' The size list is looked up through the public id of the record type, not the type
        ' itself.
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(gyeg.type), sizeinfo)
        ' GetMapInfoSize must return at least one value here, since index 0 is read directly.
        wHeight = sizeinfo(0)
        Dim pts() As PointDouble = Nothing

        '骨架信息
        Dim backbonestr As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"

        '追加 "Z1",
        Dim z1str As String = "Z1=" & (floorHeight + dHeight) / div & ";"
        ' Z1 and Z2 are the same value, the floor height plus the bottom height. For example,
        ' floorHeight 3000 and dHeight 900 give 3900 before the division by div.
        Dim z2str As String = "Z2=" & (floorHeight + dHeight) / div & ";"
        ' Only the first size value is written. With div at 1000, a size of 1200 becomes SIZE=1.2.
        Dim sizestr As String = "SIZE=" & sizeinfo(0) / div & ";"

        '判断类型
        If TypeOf obj Is PolyLineBlock Then
            Dim pl As PolyLineBlock = CType(obj, PolyLineBlock)

            ' Only the first two polyline vertices are written. Any further vertices do not reach
            ' the 3D element.
            Dim ptsstr As String = "PTS_L=" & pl.ps(0).X / div & "," & pl.ps(0).Y / div & "," & pl.ps(1).X / div & "," & pl.ps(1).Y / div & ";"
            ' The element carries its fno, fid and pen code, then the IfcCombination type with
            ' subtype LG, the points, the size, and both levels.
            Cad3D.AddBuildingElement(backbonestr & "T=IfcCombination;" & "CT=LG;" & ptsstr & sizestr & z1str & z2str)

        Else
            Dim arcl As ArcBlock = CType(obj, ArcBlock)
            Dim ocp As PointDouble = ComponentMath.GetOriginPtByMbr(arcl.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(arcl.DblMbr)
            ' In Visual Basic, subtraction binds tighter than &, so 360 - arcl.EndAng is computed
            ' before it is joined into the string.
            Dim arcstr As String = "ARC_L=" & ocp.X / div & "," & ocp.Y / div & "," & radius / div & "," & 360 - arcl.EndAng & "," & 360 - arcl.StartAng & ";"

            ' The arc variant uses subtype LGArc and the ARC_L key but otherwise keeps the same
            ' field order as the polyline case.
            Cad3D.AddBuildingElement(backbonestr & "T=IfcCombination;" & "CT=LGArc;" & arcstr & sizestr & z1str & z2str)
        End If
    End Sub

    '栏板
    Private Sub LB(ByVal fno As Integer, ByVal fid As Integer)
        '======================================================================
        Dim obj As GraphicsBlock
        Dim gyeg As New GraphyRec
        obj = CadObj.GetObjValue(fno, fid, gyeg)
        ' Unlike LG and Wall, this path never sets wply, because none of its strings carry a
        ' thickness.
        If obj Is Nothing Then Exit Sub
        GetWallUDHeight(fno, fid, uHeight1, uHeight2, dHeight, ps1, ps2)

        Dim sizeinfo() As Integer = Nothing
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(gyeg.type), sizeinfo)
        ' The graphic type chooses the layout: 14 and 85 are combinations with fixed size lists,
        ' and every other type is written as a beam.
        Dim gtype As Integer = MemoryProperDataClass.GetGraphyType(gyeg.type)
        Dim pts() As PointDouble = Nothing

        '骨架信息
        Dim backbonestr As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"

        '追加 "Z1",
        Dim z1str As String = "Z1=" & (floorHeight + dHeight) / div & ";"
        Dim z2str As String = "Z2=" & (floorHeight + dHeight) / div & ";"
        Dim sizestr As String
        Select Case gtype
            Case 14
                ' Type 14 needs exactly five size values, and type 85 needs exactly three. Any
                ' other count emits nothing for this element.
                If sizeinfo.Length <> 5 Then Exit Sub
                ' All five size values are divided by div and joined in their stored order.
                sizestr = "SIZE=" & sizeinfo(0) / div & "," & sizeinfo(1) / div & "," & sizeinfo(2) / div & "," & sizeinfo(3) / div & "," & sizeinfo(4) / div & ";"
                '判断类型
                If TypeOf obj Is PolyLineBlock Then
                    Dim pl As PolyLineBlock = CType(obj, PolyLineBlock)
                    Dim ptsstr As String = "PTS_L=" & pl.ps(0).X / div & "," & pl.ps(0).Y / div & "," & pl.ps(1).X / div & "," & pl.ps(1).Y / div & ";"
                    ' Subtype LB1 marks the five-value layout, and the arc form below uses LB1Arc.
                    Cad3D.AddBuildingElement(backbonestr & "T=IfcCombination;" & "CT=LB1;" & ptsstr & sizestr & z1str & z2str)
                Else
                    Dim arcl As ArcBlock = CType(obj, ArcBlock)
                    Dim ocp As PointDouble = ComponentMath.GetOriginPtByMbr(arcl.DblMbr)
                    Dim radius As Double = ComponentMath.GetRadiusByMbr(arcl.DblMbr)
                    Dim arcstr As String = "ARC_L=" & ocp.X / div & "," & ocp.Y / div & "," & radius / div & "," & 360 - arcl.EndAng & "," & 360 - arcl.StartAng & ";"
                    Cad3D.AddBuildingElement(backbonestr & "T=IfcCombination;" & "CT=LB1Arc;" & arcstr & sizestr & z1str & z2str)
                End If
            Case 85
                If sizeinfo.Length <> 3 Then Exit Sub
                ' Only the first three values are written for the three-value layout.
                sizestr = "SIZE=" & sizeinfo(0) / div & "," & sizeinfo(1) / div & "," & sizeinfo(2) / div & ";"
                '判断类型
                If TypeOf obj Is PolyLineBlock Then
                    Dim pl As PolyLineBlock = CType(obj, PolyLineBlock)
                    Dim ptsstr As String = "PTS_L=" & pl.ps(0).X / div & "," & pl.ps(0).Y / div & "," & pl.ps(1).X / div & "," & pl.ps(1).Y / div & ";"
                    ' Subtype LB2 marks the three-value layout, and its arc form uses LB2Arc.
                    Cad3D.AddBuildingElement(backbonestr & "T=IfcCombination;" & "CT=LB2;" & ptsstr & sizestr & z1str & z2str)
                Else
                    Dim arcl As ArcBlock = CType(obj, ArcBlock)
                    Dim ocp As PointDouble = ComponentMath.GetOriginPtByMbr(arcl.DblMbr)
                    Dim radius As Double = ComponentMath.GetRadiusByMbr(arcl.DblMbr)
                    Dim arcstr As String = "ARC_L=" & ocp.X / div & "," & ocp.Y / div & "," & radius / div & "," & 360 - arcl.EndAng & "," & 360 - arcl.StartAng & ";"
                    Cad3D.AddBuildingElement(backbonestr & "T=IfcCombination;" & "CT=LB2Arc;" & arcstr & sizestr & z1str & z2str)
                End If
            Case Else
                Dim ptsstr As String
                Dim tia As New GraphyRec
                Dim ct As Integer
                Dim ins_code As Integer
                Dim ins_code_bz As Integer
                Dim gyeg_union As UnionBlock
                Dim unionstr As String

                ' The beam branch re-reads the record type and maps it to insertion codes. gtype
                ' is overwritten with the graphic type of that record type.
                CadObj.GetRecByfid(fno, fid, tia)
                ct = tia.type
                ' Both insertion codes are filled by reference, but only ins_code_bz feeds the
                ' profile below.
                DBOperationClass.GetIns_cpt_item(ct, ins_code, ins_code_bz)
                '构建梁， 1.包括所有类型的梁。
                gtype = MemoryProperDataClass.GetGraphyType(ct)
                gyeg_union = New UnionBlock
                ' The profile is built at the origin and appended after Z1 and Z2 in place of a
                ' SIZE entry.
                ZDYAreaClass.GetZDYgraphy(New PointDouble(0, 0), ins_code_bz, gtype, 0, gyeg_union, -1)
                ' The profile string is appended last, after Z1 and Z2.
                unionstr = GetunionData(gyeg_union)
                '判断类型
                If TypeOf obj Is PolyLineBlock Then
                    Dim pl As PolyLineBlock = CType(obj, PolyLineBlock)
                    ptsstr = "PTS_L=" & pl.ps(0).X / div & "," & pl.ps(0).Y / div & "," & pl.ps(1).X / div & "," & pl.ps(1).Y / div & ";"
                    ' The beam element carries no SIZE key, because its cross-section comes from
                    ' the profile string instead.
                    Cad3D.AddBuildingElement(backbonestr & "T=IfcBeam;" & ptsstr & z1str & z2str & unionstr)
                Else
                    Dim arcl As ArcBlock = CType(obj, ArcBlock)
                    Dim ocp As PointDouble = ComponentMath.GetOriginPtByMbr(arcl.DblMbr)
                    Dim radius As Double = ComponentMath.GetRadiusByMbr(arcl.DblMbr)
                    Dim arcstr As String = "ARC_L=" & ocp.X / div & "," & ocp.Y / div & "," & radius / div & "," & 360 - arcl.EndAng & "," & 360 - arcl.StartAng & ";"
                    Cad3D.AddBuildingElement(backbonestr & "T=IfcBeam;" & arcstr & z1str & z2str & unionstr)
                End If
        End Select
    End Sub

    '墙体
    Private Sub Wall(ByVal fno As Integer, ByVal fid As Integer)
        '======================================================================
        Dim obj As GraphicsBlock
        Dim gyeg As New GraphyRec
        obj = CadObj.GetObjValue(fno, fid, gyeg)

        If obj Is Nothing Then Exit Sub
        '
        wply = MemoryProperDataClass.GetWallPlyByType(gyeg.type)
        GetWallUDHeight(fno, fid, uHeight1, uHeight2, dHeight, ps1, ps2)

        ' The height is the higher top minus the bottom. Tops of 3000 and 3600 over a bottom of
        ' 900 give 2700.
        Dim o As Double = Math.Max(uHeight1, uHeight2) - dHeight
        '判断坡屋面
        If uHeight1 = uHeight2 Then
            ' Equal tops produce CZ1=0 and CZ2=0. This uses exact equality, unlike the 0.001
            ' tolerance in AddWall3D.
            uHeight1 = 0
            uHeight2 = 0
        Else
            '坡屋面
            uHeight1 = uHeight1 - dHeight
            ' On a sloped top, each end is stored relative to the bottom. With the same numbers
            ' this gives 2100 and 2700.
            uHeight2 = uHeight2 - dHeight
        End If

        '骨架信息
        Dim backbonestr As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"

        '追加 "H",
        Dim hstr As String = "H=" & o / div & ";"
        Dim czstr As String = "CZ1=" & uHeight1 / div & ";CZ2=" & uHeight2 / div & ";"
        ' Z is the absolute base level, while H, CZ1 and CZ2 are all measured up from it.
        Dim zstr As String = "Z=" & (floorHeight + dHeight) / div & ";"
        ' wply is an integer thickness, and the division by div yields a Double.
        Dim thstr As String = "Th=" & wply / div & ";"

        Dim ptsstr As String
        '判断类型
        If TypeOf obj Is PolyLineBlock Then
            ' A coordinate sum under 1, such as all zeros, is taken to mean GetWallUDHeight gave
            ' no endpoints, so the polyline's own ends are used.
            If ps1.X + ps1.Y + ps2.X + ps2.Y < 1 Then
                ' Reading the ends here overwrites the shared ps1 and ps2 fields, not local
                ' copies.
                obj.GetBegEndPoint(ps1, ps2)
                ptsstr = "PTS=" & ps1.X / div & "," & ps1.Y / div & "," & ps2.X / div & "," & ps2.Y / div & ";"
            Else
                ptsstr = "PTS=" & ps1.X / div & "," & ps1.Y / div & "," & ps2.X / div & "," & ps2.Y / div & ";"
            End If
            ' The wall element holds points, height, end tops, base level and thickness, in that
            ' order.
            Cad3D.AddBuildingElement(backbonestr & "T=IfcWall;" & ptsstr & hstr & czstr & zstr & thstr)
        Else
            Dim arcl As ArcBlock = CType(obj, ArcBlock)
            Dim ocp As PointDouble = ComponentMath.GetOriginPtByMbr(arcl.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(arcl.DblMbr)
            ' Walls use the ARC key, while railings and parapet panels use ARC_L, and the angles
            ' are mirrored in the same way.
            Dim arcstr As String = "ARC=" & ocp.X / div & "," & ocp.Y / div & "," & radius / div & "," & 360 - arcl.EndAng & "," & 360 - arcl.StartAng & ";"
            Cad3D.AddBuildingElement(backbonestr & "T=IfcWall;" & arcstr & hstr & czstr & zstr & thstr)
        End If
    End Sub

    '获取坐标
    Private Sub GetLinePts(ByVal obj As PolyLineBlock, ByRef pts() As PointDouble)
        ' pts is cleared first, so anything passed in is dropped rather than extended.
        pts = Nothing
        Dim angle As Double
        ' Only the first two vertices set the length and the direction, so any further vertices
        ' are ignored.
        Dim dist As Double = ComponentMath.CalcDistance(obj.ps(0), obj.ps(1))
        angle = ComponentMath.GetLineAngle(obj.ps(0), obj.ps(1))
        ' This yields 21 points at steps of one twentieth of the length, starting at ps(1). For
        ' example, a length of 2000 gives points 100 apart, and the last point lies 2000 from
        ' ps(1).
        For i As Integer = 0 To 20
            If pts Is Nothing Then
                ' The array grows by one slot on each pass, and ReDim Preserve copies it each
                ' time.
                ReDim pts(0)
            Else
                ReDim Preserve pts(pts.Length)
            End If
            pts(pts.Length - 1) = ComponentMath.GetExtendPt(obj.ps(1), angle, dist * i / 20)
        Next
    End Sub
End Class
