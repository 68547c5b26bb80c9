''' <summary>
''' Builds 3D insulation and waterproofing elements from 2D decoration records. CPTView lets the
''' base class and SetCptColor run first, and only when SetCptColor returns False does AddData look
''' up the record's class name and send it to the wall, column or beam routine. Each routine reads
''' the decoration's top and bottom settings through GetDecorateInfo and finds the host member.
''' Keyword settings are replaced by that member's heights, while numeric settings are used
''' directly. Wall and beam pieces go to helper drawing routines, which use a sloped variant when
''' the two end tops differ; column pieces go to Cad3D as a semicolon-separated key=value string.
''' </summary>
Public Class BaoWenClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 604
    ''' <summary>
    ''' Wall piece height, set in QBW as top minus bottom when both ends share one top.
    ''' </summary>
    Dim wHeight As Double
    ''' <summary>
    ''' uHeight1 and uHeight2 are the tops at ps1 and ps2, and dHeight is the bottom; these fields
    ''' keep their values between calls.
    ''' </summary>
    Dim uHeight1 As Double
    Dim uHeight2 As Double
    Dim dHeight As Double
    ''' <summary>
    ''' End points filled by GetDecorateInfo and, when a keyword bound is used, overwritten by
    ''' GetWallUDHeight.
    ''' </summary>
    Dim ps1 As New CadLib.PointDouble, ps2 As New CadLib.PointDouble
    ''' <summary>
    ''' Piece thickness; QBW resets it to 10, and ZBW writes it as Th.
    ''' </summary>
    Dim wPly As Integer = 10
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        ' A True result from SetCptColor ends the call before any geometry is added.
        Dim sts As Boolean = SetCptColor(fno, fid)
        If sts = True Then Exit Sub
        AddData(fno, fid)
    End Sub
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        '保温等于 室内装饰
        Dim decoType As String
        Dim rec As New CadLib.GraphyRec
        Call PubModule.CadObj.GetRecByfid(fno, fid, rec)
        decoType = ""
        ' A negative type is looked up by its absolute value as a public id; zero or positive
        ' types use the ordinary class lookup.
        If rec.type < 0 Then
            decoType = Func.MemoryProperDataClass.GetClassNamebyPubId(Math.Abs(rec.type))
        Else
            decoType = Func.MemoryProperDataClass.GetClassName(rec.type)
        End If
        ' Wall insulation and exterior waterproofing share one routine; class names that are not
        ' listed fall through and build nothing.
        Select Case decoType
            Case "砼墙内保温", "外墙防水", "砖墙内保温"
                Call QBW(fno, fid)
            Case "柱内保温"
                Call ZBW(fno, fid)
            Case "梁内保温"
                Call LBW(fno, fid)
        End Select
    End Sub

    '墙保温
    Private Sub QBW(ByVal fno As Integer, ByVal fid As Integer)
        Dim wWallfid As Integer
        Dim wWallno As Integer
        Dim uHeight, dHeight As String
        Dim ageratio As String = Nothing
        Call GetDecorateInfo(fno, fid, floorNum, uHeight, ageratio, dHeight, ps1, ps2)
        ' Without a host wall the decoration is skipped.
        If GetDecoWalll(fno, fid, wWallno, wWallfid) = False Then Exit Sub
        ' The wall layer number is then replaced by the one Swalefno derives from this layer and
        ' WallClass.MFno.
        wWallno = Func.LayerObjectClass.Swalefno(fno, WallClass.MFno)
        Dim decoration_rec As New CadLib.GraphyRec
        Dim decoration_obj As CadLib.GraphicsBlock = PubModule.CadObj.GetObjValue(fno, fid, decoration_rec)

        ' A keyword on either bound pulls both wall tops, the wall bottom and the end points from
        ' the host wall; the local strings shadow the fields, hence Me.dHeight.
        If uHeight = "取墙高" OrElse uHeight = "取墙(柱)保温顶标高(3000)" OrElse uHeight = "取墙(柱)保温顶标高" OrElse uHeight = "取柱高" OrElse uHeight = "取墙顶" OrElse dHeight = "取墙底" OrElse dHeight = "取墙(柱)保温底标高(0)" OrElse dHeight = "取墙(柱)保温底标高" OrElse dHeight = "取柱底" Then
            Call GetWallUDHeight(wWallno, wWallfid, uHeight1, uHeight2, Me.dHeight, ps1, ps2)
        End If
        Dim wallPly As Integer
        Dim wall_rec As New CadLib.GraphyRec
        Call PubModule.CadObj.GetRecByfid(wWallno, wWallfid, wall_rec)
        wallPly = Func.MemoryProperDataClass.GetWallPlyByType(wall_rec.type)
        ' A numeric top sets both ends to one value rounded by CInt, which forces the flat branch;
        ' for example "3000" gives 3000 at ps1 and at ps2.
        If IsNumeric(uHeight) Then
            Me.uHeight1 = CInt(uHeight)
            Me.uHeight2 = uHeight1
        End If
        If IsNumeric(dHeight) Then
            Me.dHeight = CInt(dHeight)
        End If
        Me.wPly = 10
        ' Different end tops mean a sloped top, so the angle variants get each end's point and
        ' height; half of the host wall's thickness is passed along in every branch.
        If Me.uHeight1 <> Me.uHeight2 Then
            If TypeOf decoration_obj Is CadLib.PolyLineBlock Then
                Call AddAngleLineDoor(fno, fid, wWallno, wWallfid, ps1, uHeight1, ps2, uHeight2, Me.dHeight, Me.wPly, wallPly / 2)
            ElseIf TypeOf decoration_obj Is CadLib.ArcBlock Then
                Call AddAngleArcDoor(fno, fid, wWallno, wWallfid, ps1, uHeight1, ps2, uHeight2, Me.dHeight, Me.wPly, wallPly / 2)
            End If
        Else
            If TypeOf decoration_obj Is CadLib.PolyLineBlock Then
                ' Flat case: height is top minus bottom, so a top of 3000 and a bottom of 0 give
                ' 3000.
                Me.wHeight = uHeight1 - Me.dHeight
                Call AddLineDoor(fno, fid, wWallno, wWallfid, Me.wPly, Me.dHeight, Me.wHeight, wallPly / 2)
            ElseIf TypeOf decoration_obj Is CadLib.ArcBlock Then
                Me.wHeight = uHeight1 - Me.dHeight
                Call AddArcDoor(fno, fid, wWallno, wWallfid, Me.wPly, Me.dHeight, Me.wHeight, wallPly / 2)
            End If
        End If
    End Sub
    '柱保温
    Private Sub ZBW(ByVal fno As Integer, ByVal fid As Integer)
        Dim obj As CadLib.GraphicsBlock = PubModule.CadObj.GetObjValue(fno, fid)
        Dim ps1 As CadLib.PointDouble, ps2 As CadLib.PointDouble
        Dim dFid As Integer
        Dim dFno As Integer
        Dim Color As String = Nothing
        Dim uHeight As String = Nothing
        Dim dHeight As String = Nothing
        Call GetDecorateInfo(fno, fid, floorNum, uHeight, Color, dHeight, ps1, ps2)
        If GetDecoPole(fno, fid, dFid, dFno) = False Then
            Exit Sub
        End If
        Dim wall_rec As New CadLib.GraphyRec

        Call PubModule.CadObj.GetRecByfid(dFid, dFno, wall_rec)

        Dim uWallHeight1 As Double, uWallHeight2 As Double, dWallHeight As Double
        Call GetWallInfo(dFid, dFno, floorNum, uWallHeight1, uWallHeight2, dWallHeight, ps1, ps2)
        Dim dingBH As Double
        ' Keyword tops take the column's first top from GetWallInfo, any other text gives 0, and
        ' numbers are rounded by CInt; the bottom below follows the same pattern.
        If IsNumeric(uHeight) = False Then
            If uHeight = "取柱高" OrElse uHeight = "取墙(柱)保温顶标高(3000)" OrElse uHeight = "取墙(柱)保温顶标高" OrElse uHeight = "取柱顶" Then
                dingBH = uWallHeight1
            Else
                dingBH = 0
            End If
        Else
            dingBH = CInt(uHeight)
        End If
        Dim diBH As Double
        If IsNumeric(dHeight) = False Then
            If dHeight = "取柱底" OrElse dHeight = "取墙(柱)保温底标高(0)" OrElse dHeight = "取墙(柱)保温底标高" Then
                diBH = dWallHeight
            Else
                diBH = 0
            End If
        Else
            diBH = CInt(dHeight)
        End If
        ' dingBH now holds the height; a column top of 3000 with bottom "500" gives H = 2500/div
        ' and Z = (floorHeight + 500)/div.
        dingBH = dingBH - diBH
        Dim res As String
        Dim h As String, cz As String, z As String, th As String

        res = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"
        h = "H=" & dingBH / div & ";"
        cz = "CZ1=" & 0 & ";CZ2=" & 0 & ";"
        z = "Z=" & (floorHeight + diBH) / div & ";"
        th = "Th=" & wPly / div & ";"
        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim pline As CadLib.PolyLineBlock = obj
            ' A straight piece uses only its first two vertices as the footprint.
            Dim pts As String = "PTS=" & pline.ps(0).X / div & "," & pline.ps(0).Y / div & "," & pline.ps(1).X / div & "," & pline.ps(1).Y / div & ";"
            Call PubModule.Cad3D.AddBuildingElement(res & "T=IfcWallSimilar;" & pts & h & cz & z & th)
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim arc As CadLib.ArcBlock = obj
            Dim cpt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(arc.DblMbr)
            ' Angles are subtracted from 360 and swapped, so start 30 and end 90 become 270 and
            ' 330, the same sweep reflected.
            Dim arcs As String = "ARC=" & cpt.X / div & "," & cpt.Y / div & "," & radius / div & "," & (360 - arc.EndAng) & "," & (360 - arc.StartAng) & ";"
            Call PubModule.Cad3D.AddBuildingElement(res & "T=IfcWallSimilar;" & arcs & h & cz & z & th)
        End If
    End Sub
    Private Sub LBW(ByVal fno As Integer, ByVal fid As Integer)
        Dim days As Double
        '获取建筑对象
        Dim obj As CadLib.GraphicsBlock = PubModule.CadObj.GetObjValue(fno, fid)
        Dim point1 As CadLib.PointDouble, point2 As CadLib.PointDouble
        '获取装修的构件关系（可能会是梁或者墙，或者是其他类型构件）
        Dim dFid As Integer
        Dim dFno As Integer
        Dim Color As String = Nothing
        Dim uHeight As String = Nothing
        Dim dHeight As String = Nothing
        Call GetDecorateInfo(fno, fid, floorNum, uHeight, Color, dHeight, point1, point2)
        If GetDecoGirder(fno, fid, dFid, dFno) = False Then
            Exit Sub
        End If
        Dim wall_rec As New CadLib.GraphyRec

        Call PubModule.CadObj.GetRecByfid(dFid, dFno, wall_rec)
        '保温梁
        Dim beamylen As Integer = Func.MemoryProperDataClass.GetGirderHeightBytype(wall_rec.type)

        Dim wdg As Double, dg As Double
        ' Only the beam-top keyword reads heights from the host; other text sets uHeight to 0 and
        ' leaves wdg and dg at 0.
        If IsNumeric(uHeight) = False Then
            If uHeight = "取梁顶" Then
                Dim xu As Double
                Dim xd As Double

                Call GetWallInfo(dFid, dFno, floorNum, xu, xd, days, point1, point2)
                wdg = xu
                dg = xd
            Else
                uHeight = 0
            End If

        Else
            wdg = CInt(uHeight)
            dg = wdg
        End If

        ' Ends at different heights use the sloped variants; otherwise GirderAngle handles both
        ' shapes, with beamylen as the girder height for its type and 10 as the thickness.
        If wdg <> dg Then
            If TypeOf obj Is CadLib.PolyLineBlock Then
                Call OnGirderAngleLine(fno, fid, point1, wdg, point2, dg, beamylen, 10)
            ElseIf TypeOf obj Is CadLib.ArcBlock Then
                Call OnGirderAngleArc(fno, fid, point1, wdg, point2, dg, beamylen, 10)
            End If
        Else
            Call GirderAngle(fno, fid, point1, wdg, point2, dg, beamylen, 10)
        End If
    End Sub
    ''' <summary>
    ''' Sorts arc ids in place by the angle 360 minus EndAng, counted from starang; for example,
    ''' with starang 90 an arc at 30 becomes 390 and sorts after one at 120. endang is not read.
    ''' </summary>
    Private Sub OrderWallLine(ByVal dfno As Integer, ByVal fids() As Integer, ByVal starang As Double, ByVal endang As Double)

        Dim ang1 As Double
        Dim arc As CadLib.ArcBlock
        Dim arc1 As CadLib.ArcBlock
        Dim ang2 As Double
        Dim fid As Integer
        '弧形轴网
        If fids Is Nothing = False Then
            If fids.Length = 0 Then Exit Sub
            ' Each outer pass swaps any smaller angle into slot j and keeps ang1 as the running
            ' minimum, a selection sort; every id is assigned to an ArcBlock variable.
            For j = 0 To fids.Length - 2
                Dim pw1 As CadLib.GraphicsBlock = PubModule.CadObj.GetObjValue(dfno, fids(j))
                arc = pw1
                ang1 = 360 - arc.EndAng
                Call Getang(ang1)
                If ang1 < starang Then ang1 += 360
                For i = j + 1 To fids.Length - 1
                    Dim pw2 As CadLib.GraphicsBlock = PubModule.CadObj.GetObjValue(dfno, fids(i))
                    arc1 = pw2
                    ang2 = 360 - arc1.EndAng
                    Call Getang(ang2)
                    If ang2 < starang Then ang2 += 360
                    If ang1 > ang2 Then

                        fid = fids(j)
                        fids(j) = fids(i)
                        fids(i) = fid
                        ang1 = ang2
                    End If
                Next
            Next

        End If
    End Sub
    ''' <summary>
    ''' Moves an angle toward 0 to 360 by a single step, so 370 becomes 10 and -20 becomes 340, but
    ''' 730 becomes only 370.
    ''' </summary>
    Private Sub Getang(ByRef ang As Double)
        If ang > 360 Then ang -= 360
        If ang < 0 Then ang += 360
    End Sub

End Class
