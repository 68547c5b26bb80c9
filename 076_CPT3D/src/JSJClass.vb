' Builds the 3D shape of one plan object in one of two variants, chosen by its graphy type.
' CPTView hands off to AddData, which sends FPJSJ objects to FpJsj and NoFPJSJ objects to NoFpJSJ.
' Both read an integer parameter list through the type's public id. Both also look for a companion
' object on another layer: the object's bounding box is used as a search window, and the first
' candidate that overlaps the object is kept. FpJsj gets its elevation and thickness from
' GetJsjUpheight and adds single quads, while NoFpJSJ uses GetMTCJ and extrudes closed outlines
' along the vertical Y axis.
Imports Cad3DLib
Imports CadLib
Imports Func
Public Class JSJClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Shared, so the value can be read as JSJClass.MFno without an instance, the same way GetMTCJ
    ''' reads MTJClass.MFno.
    ''' </summary>
    Public Shared MFno As Integer = 827
    ''' <summary>
    ''' Applied only to the final solid of each drawing routine and to the UnionBlock case of
    ''' NoFpJSJ; every other face is added in whatever color is current on entry.
    ''' </summary>
    Private bcolor As System.Drawing.Color = System.Drawing.Color.Black
    ''' <summary>
    ''' The base call runs first. Geometry is generated only when SetCptColor returns False, so a
    ''' True result leaves this object with no faces from this class.
    ''' </summary>
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim gr As New GraphyRec
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid, gr)
        Dim gtype As Integer = MemoryProperDataClass.GetGraphyType(gr.type)
        ' Graphy types other than these two fall through the Select and draw nothing; each drawing
        ' routine fetches the object again itself.
        Select Case gtype
            Case GraphyType.FPJSJ
                FpJsj(fno, fid)
            Case GraphyType.NoFPJSJ
                NoFpJSJ(fno, fid)
        End Select
    End Sub
    ''' <summary>
    ''' 获取上面标高
    ''' </summary>
    Private Function GetJsjUpheight(ByVal fno As Integer, ByVal fid As Integer, ByRef mtjPly As Integer, ByRef upheight As Integer) As Boolean
        ' Produces an integer top elevation and, on one path, the thickness of an overlapping
        ' object. Heights arrive as text for two ends, are reconciled and then averaged; False
        ' means no numeric pair could be formed.
        Dim UpHeight1 As String = ""
        Dim UpHeight2 As String = ""
        Dim lcj As lay_cpt_property = MemoryProperDataClass.GetLay_cpt_property(CadObj, fno, fid)
        ' When IsProper is 1, both ends take the object's own type parameter keyed "基础顶绝对标高(mm)";
        ' otherwise they come from the layer property record.
        If lcj.IsProper = 1 Then
            Dim _gr As New GraphyRec
            CadObj.GetRecByfid(fno, fid, _gr)
            UpHeight1 = MemoryProperDataClass.GetInsProperParam(_gr.type, "基础顶绝对标高(mm)")
            UpHeight2 = UpHeight1
        Else
            UpHeight1 = lcj.UpHeight1
            UpHeight2 = lcj.UpHeight2
        End If
        ' An empty second value copies the first, so a single entered height serves both ends and
        ' the average below equals it.
        If UpHeight2 = "" Then UpHeight2 = UpHeight1
        ' The literal "取满堂基顶" makes the height come from an object on another layer that overlaps
        ' this one.
        If UpHeight1 = "取满堂基顶" Then
            Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
            Dim mbr As New MBRVar
            LayerObjectClass.GetMbrValue(obj, mbr)
            ' 807 is the same number as MTJClass.MFno, which GetMTCJ uses for the same lookup;
            ' changing one does not change the other.
            Dim mtjfno As Integer = LayerObjectClass.Swalefno(fno, 807)
            Dim fids() As Integer = Nothing
            ' The bounding box only narrows the candidates; the overlap test below decides which
            ' one is used.
            CadObj.GetLayerObj(mtjfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
            ' This early return leaves upheight and mtjPly as the caller passed them.
            If fids Is Nothing Then Return False
            For i As Integer = 0 To fids.Length - 1
                Dim _gr As New GraphyRec
                Dim _obj2 As GraphicsBlock = CadObj.GetObjValue(mtjfno, fids(i), _gr)
                ' Only the first overlapping candidate counts. If none overlaps, UpHeight1 still
                ' holds the literal text and the numeric check below returns False.
                If OverlayClass.IsOverGraphy(obj, _obj2) Then
                    Dim jzd As New PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)
                    Dim mtjUpheight As Integer = 0
                    ' Only the upper height is wanted here; the bottom-height slot receives a
                    ' literal 0, so that output is discarded.
                    MemoryProperDataClass.GetMTJUDHeight(CadObj, mtjfno, fids(i), mtjUpheight, 0)
                    UpHeight1 = mtjUpheight
                    UpHeight2 = UpHeight1
                    ' mtjPly is written only on this path; on every other path it keeps the
                    ' caller's value.
                    mtjPly = MemoryProperDataClass.GetMTJPly(_gr.type)
                    Exit For
                End If
            Next
        End If
        ' A non-numeric value, including the literal text left after a failed overlap search,
        ' yields 0 and False.
        If (IsNumeric(UpHeight1) = False) Or (IsNumeric(UpHeight2) = False) Then
            upheight = 0
            Return False
        End If
        ' The result is the mean of the two ends: 1000 and 1200 give 1100. The division yields a
        ' Double, which is narrowed to Integer with round-half-to-even, so 1000 and 1001 give
        ' 1000.
        upheight = (CInt(UpHeight1) + CInt(UpHeight2)) / 2
        Return True
    End Function


    ''' <summary>
    ''' Builds the FPJSJ variant from a polyline outline as separate quads: four sloped outer walls,
    ''' four flat bands at the top level, four vertical walls on the outline and two bottom faces. A
    ''' solid extruded from the outline is added last. Offsets come from four side margins, and the
    ''' outer shell widens each margin by a slope run.
    ''' </summary>
    Private Sub FpJsj(ByVal fno As Integer, ByVal fid As Integer)
        Dim gr As New GraphyRec
        Dim obj1 As GraphicsBlock = CadObj.GetObjValue(fno, fid, gr)
        Dim pr() As Integer = Nothing
        ' The list must hold exactly 12 values. The bottom faces sit pr(2)+pr(3) below
        ' JsjUpheight, pr(4) to pr(7) offset the outline at its sides 2-3, 0-1, 3-0 and 1-2
        ' respectively, and pr(8) to pr(11) are the matching angles.
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(gr.type), pr)
        If pr Is Nothing Then Exit Sub
        If pr.Length <> 12 Then Exit Sub
        Dim JsjUpheight As Double
        Dim mtjPly As Integer
        ' mtjPly starts at 0 and changes only when GetJsjUpheight takes the height from an
        ' overlapping object; while it is 0, the top level JsjUpheight - mtjPly equals
        ' JsjUpheight.
        GetJsjUpheight(fno, fid, mtjPly, JsjUpheight)
        ' Only polyline outlines are drawn; any other block produces nothing.
        If TypeOf obj1 Is PolyLineBlock Then
            Dim obj As PolyLineBlock = CType(obj1, PolyLineBlock)
            Dim ps() As PointDouble = obj.ps
            If ps Is Nothing Then Exit Sub
            ' A four-corner outline stored as five points is expected; only ps(0) to ps(3) are
            ' read.
            If ps.Length <> 5 Then Exit Sub
            ' Each pair moves two neighbouring corners by one margin, along the sides that meet
            ' the offset edge: psUp(0),(1) move corners 0 and 1 by pr(5); psUp(2),(3) move corners
            ' 1 and 2 by pr(7); psUp(4),(5) move corners 2 and 3 by pr(4); psUp(6),(7) move
            ' corners 3 and 0 by pr(6).
            Dim psUp(7) As PointDouble
            psUp(0) = ComponentMath.GetExtendPt(ps(3), ps(0), pr(5))
            psUp(1) = ComponentMath.GetExtendPt(ps(2), ps(1), pr(5))
            psUp(2) = ComponentMath.GetExtendPt(ps(0), ps(1), pr(7))
            psUp(3) = ComponentMath.GetExtendPt(ps(3), ps(2), pr(7))
            psUp(4) = ComponentMath.GetExtendPt(ps(1), ps(2), pr(4))
            psUp(5) = ComponentMath.GetExtendPt(ps(0), ps(3), pr(4))
            psUp(6) = ComponentMath.GetExtendPt(ps(2), ps(3), pr(6))
            psUp(7) = ComponentMath.GetExtendPt(ps(1), ps(0), pr(6))

            ' psDown(k) is corner k moved by both margins that touch it: corner 0 by pr(5) and
            ' pr(6), corner 1 by pr(5) and pr(7), corner 2 by pr(7) and pr(4), corner 3 by pr(4)
            ' and pr(6).
            Dim psDown(3) As PointDouble
            psDown(0) = ComponentMath.GetExtendPt(psUp(1), psUp(0), pr(6))
            psDown(1) = ComponentMath.GetExtendPt(psUp(0), psUp(1), pr(7))
            psDown(2) = ComponentMath.GetExtendPt(psUp(2), psUp(3), pr(4))
            psDown(3) = ComponentMath.GetExtendPt(psUp(4), psUp(5), pr(6))


            ' This is each slope's horizontal run beyond its margin: the depth to the bottom faces
            ' less the raft thickness, over tan(angle). With pr(2)+pr(3)=1500, mtjPly=500 and
            ' tan=1, d=1000. Angle pr(8+k) pairs with margin pr(4+k). The angle is in degrees and is
            ' turned to radians for Math.Tan. An angle of 0 makes d Infinity, or NaN when mtjPly
            ' equals the depth.
            Dim d(3) As Double
            d(0) = (pr(2) + pr(3) - mtjPly) / Math.Tan(pr(10) * Math.PI / 180)
            d(1) = (pr(2) + pr(3) - mtjPly) / Math.Tan(pr(11) * Math.PI / 180)
            d(2) = (pr(2) + pr(3) - mtjPly) / Math.Tan(pr(8) * Math.PI / 180)
            d(3) = (pr(2) + pr(3) - mtjPly) / Math.Tan(pr(9) * Math.PI / 180)

            ' Same pattern as psUp, but each margin is widened by its slope run, so ps1 lies
            ' farther out than psUp by d on each side.
            Dim ps1(7) As PointDouble
            ps1(0) = ComponentMath.GetExtendPt(ps(3), ps(0), d(3) + pr(5))
            ps1(1) = ComponentMath.GetExtendPt(ps(2), ps(1), d(3) + pr(5))
            ps1(2) = ComponentMath.GetExtendPt(ps(0), ps(1), d(1) + pr(7))
            ps1(3) = ComponentMath.GetExtendPt(ps(3), ps(2), d(1) + pr(7))
            ps1(4) = ComponentMath.GetExtendPt(ps(1), ps(2), d(2) + pr(4))
            ps1(5) = ComponentMath.GetExtendPt(ps(0), ps(3), d(2) + pr(4))
            ps1(6) = ComponentMath.GetExtendPt(ps(2), ps(3), d(0) + pr(6))
            ps1(7) = ComponentMath.GetExtendPt(ps(1), ps(0), d(0) + pr(6))

            ' Outer corners at the top level, built from ps1 the same way psDown is built from
            ' psUp; each one sits above psDown(k) at the head of a sloped wall.
            Dim ps1down(3) As PointDouble
            ps1down(0) = ComponentMath.GetExtendPt(ps1(1), ps1(0), d(0) + pr(6))
            ps1down(1) = ComponentMath.GetExtendPt(ps1(0), ps1(1), d(1) + pr(7))
            ps1down(2) = ComponentMath.GetExtendPt(ps1(2), ps1(3), d(2) + pr(4))
            ps1down(3) = ComponentMath.GetExtendPt(ps1(4), ps1(5), d(0) + pr(6))

            ' Each face holds four vertices stored as X, elevation, Y, so the elevation sits in
            ' the middle slot. Two levels are used: with JsjUpheight 0, mtjPly 500 and pr(2)+pr(3)
            ' 1500, the top is -500 and the bottom is -1500.
            Dim ArrPline(11) As Double
            ' This quad and the next three are the sloped outer walls. Each joins the top edge
            ' ps1down(k) to ps1down(k+1) with the bottom edge psDown(k+1) to psDown(k), going
            ' round the four sides in turn.
            ArrPline(0) = ps1down(0).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps1down(0).Y
            ArrPline(3) = ps1down(1).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps1down(1).Y
            ArrPline(6) = psDown(1).X
            ArrPline(7) = JsjUpheight - pr(2) - pr(3)
            ArrPline(8) = psDown(1).Y
            ArrPline(9) = psDown(0).X
            ArrPline(10) = JsjUpheight - pr(2) - pr(3)
            ArrPline(11) = psDown(0).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ArrPline(0) = ps1down(1).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps1down(1).Y
            ArrPline(3) = ps1down(2).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps1down(2).Y
            ArrPline(6) = psDown(2).X
            ArrPline(7) = JsjUpheight - pr(2) - pr(3)
            ArrPline(8) = psDown(2).Y
            ArrPline(9) = psDown(1).X
            ArrPline(10) = JsjUpheight - pr(2) - pr(3)
            ArrPline(11) = psDown(1).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ArrPline(0) = ps1down(2).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps1down(2).Y
            ArrPline(3) = ps1down(3).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps1down(3).Y
            ArrPline(6) = psDown(3).X
            ArrPline(7) = JsjUpheight - pr(2) - pr(3)
            ArrPline(8) = psDown(3).Y
            ArrPline(9) = psDown(2).X
            ArrPline(10) = JsjUpheight - pr(2) - pr(3)
            ArrPline(11) = psDown(2).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ArrPline(0) = ps1down(3).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps1down(3).Y
            ArrPline(3) = ps1down(0).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps1down(0).Y
            ArrPline(6) = psDown(0).X
            ArrPline(7) = JsjUpheight - pr(2) - pr(3)
            ArrPline(8) = psDown(0).Y
            ArrPline(9) = psDown(3).X
            ArrPline(10) = JsjUpheight - pr(2) - pr(3)
            ArrPline(11) = psDown(3).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ' Bottom face of the outer ring, at the lower level.
            ArrPline(0) = psDown(0).X
            ArrPline(1) = JsjUpheight - pr(2) - pr(3)
            ArrPline(2) = psDown(0).Y
            ArrPline(3) = psDown(1).X
            ArrPline(4) = JsjUpheight - pr(2) - pr(3)
            ArrPline(5) = psDown(1).Y
            ArrPline(6) = psDown(2).X
            ArrPline(7) = JsjUpheight - pr(2) - pr(3)
            ArrPline(8) = psDown(2).Y
            ArrPline(9) = psDown(3).X
            ArrPline(10) = JsjUpheight - pr(2) - pr(3)
            ArrPline(11) = psDown(3).Y
            Cad3D.AddNormalPolygon(ArrPline, True)

            ' Four flat quads at the top level, one per side. Each spans from two ps1 points on
            ' the extended line of an outline side to the two outer corners of that side.
            ArrPline(0) = ps1(7).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps1(7).Y
            ArrPline(3) = ps1(2).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps1(2).Y
            ArrPline(6) = ps1down(1).X
            ArrPline(7) = JsjUpheight - mtjPly
            ArrPline(8) = ps1down(1).Y
            ArrPline(9) = ps1down(0).X
            ArrPline(10) = JsjUpheight - mtjPly
            ArrPline(11) = ps1down(0).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ArrPline(0) = ps1(1).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps1(1).Y
            ArrPline(3) = ps1(4).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps1(4).Y
            ArrPline(6) = ps1down(2).X
            ArrPline(7) = JsjUpheight - mtjPly
            ArrPline(8) = ps1down(2).Y
            ArrPline(9) = ps1down(1).X
            ArrPline(10) = JsjUpheight - mtjPly
            ArrPline(11) = ps1down(1).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ArrPline(0) = ps1(3).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps1(3).Y
            ArrPline(3) = ps1(6).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps1(6).Y
            ArrPline(6) = ps1down(3).X
            ArrPline(7) = JsjUpheight - mtjPly
            ArrPline(8) = ps1down(3).Y
            ArrPline(9) = ps1down(2).X
            ArrPline(10) = JsjUpheight - mtjPly
            ArrPline(11) = ps1down(2).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ArrPline(0) = ps1(5).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps1(5).Y
            ArrPline(3) = ps1(0).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps1(0).Y
            ArrPline(6) = ps1down(0).X
            ArrPline(7) = JsjUpheight - mtjPly
            ArrPline(8) = ps1down(0).Y
            ArrPline(9) = ps1down(3).X
            ArrPline(10) = JsjUpheight - mtjPly
            ArrPline(11) = ps1down(3).Y
            Cad3D.AddNormalPolygon(ArrPline, True)

            ' Four vertical walls on the outline's own sides, from the top level down to the
            ' bottom level.
            ArrPline(0) = ps(0).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps(0).Y
            ArrPline(3) = ps(1).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps(1).Y
            ArrPline(6) = ps(1).X
            ArrPline(7) = JsjUpheight - pr(2) - pr(3)
            ArrPline(8) = ps(1).Y
            ArrPline(9) = ps(0).X
            ArrPline(10) = JsjUpheight - pr(2) - pr(3)
            ArrPline(11) = ps(0).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ArrPline(0) = ps(1).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps(1).Y
            ArrPline(3) = ps(2).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps(2).Y
            ArrPline(6) = ps(2).X
            ArrPline(7) = JsjUpheight - pr(2) - pr(3)
            ArrPline(8) = ps(2).Y
            ArrPline(9) = ps(1).X
            ArrPline(10) = JsjUpheight - pr(2) - pr(3)
            ArrPline(11) = ps(1).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ArrPline(0) = ps(2).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps(2).Y
            ArrPline(3) = ps(3).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps(3).Y
            ArrPline(6) = ps(3).X
            ArrPline(7) = JsjUpheight - pr(2) - pr(3)
            ArrPline(8) = ps(3).Y
            ArrPline(9) = ps(2).X
            ArrPline(10) = JsjUpheight - pr(2) - pr(3)
            ArrPline(11) = ps(2).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ArrPline(0) = ps(3).X
            ArrPline(1) = JsjUpheight - mtjPly
            ArrPline(2) = ps(3).Y
            ArrPline(3) = ps(0).X
            ArrPline(4) = JsjUpheight - mtjPly
            ArrPline(5) = ps(0).Y
            ArrPline(6) = ps(0).X
            ArrPline(7) = JsjUpheight - pr(2) - pr(3)
            ArrPline(8) = ps(0).Y
            ArrPline(9) = ps(3).X
            ArrPline(10) = JsjUpheight - pr(2) - pr(3)
            ArrPline(11) = ps(3).Y
            Cad3D.AddNormalPolygon(ArrPline, True)
            ' Bottom face of the outline itself, at the same level as the outer bottom face.
            ArrPline(0) = ps(0).X
            ArrPline(1) = JsjUpheight - pr(2) - pr(3)
            ArrPline(2) = ps(0).Y
            ArrPline(3) = ps(1).X
            ArrPline(4) = JsjUpheight - pr(2) - pr(3)
            ArrPline(5) = ps(1).Y
            ArrPline(6) = ps(2).X
            ArrPline(7) = JsjUpheight - pr(2) - pr(3)
            ArrPline(8) = ps(2).Y
            ArrPline(9) = ps(3).X
            ArrPline(10) = JsjUpheight - pr(2) - pr(3)
            ArrPline(11) = ps(3).Y
            Cad3D.AddNormalPolygon(ArrPline, True)

            ' The color changes to black only here, after all the quads above. The outline is
            ' extruded from 5 above JsjUpheight down to pr(2) below it.
            Dim un As UnionBlock = Nothing
            Cad3D.SetColor(bcolor)
            LineToUnion(ps, un)
            Cad3D.AddCustomOnY(un, JsjUpheight + 5, JsjUpheight - pr(2))
        End If
    End Sub

    ''' <summary>
    ''' Builds the NoFPJSJ variant by extruding closed outlines. Its top elevation and thickness
    ''' come from the overlapping object that GetMTCJ finds, not from this object's own properties.
    ''' </summary>
    Private Sub NoFpJSJ(ByVal fno As Integer, ByVal fid As Integer)
        Dim gr As New GraphyRec
        Dim obj1 As GraphicsBlock = CadObj.GetObjValue(fno, fid, gr)
        Dim pr() As Integer = Nothing
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(gr.type), pr)
        If pr Is Nothing Then Exit Sub
        ' Exactly five parameters are required; pr(2) and pr(3) are depths, and pr(4) is one
        ' margin used on every side.
        If pr.Length <> 5 Then Exit Sub
        Dim mtjfno As Integer, mtjfid As Integer
        ' Without an overlapping object nothing is drawn.
        If GetMTCJ(fno, fid, mtjfno, mtjfid) = False Then Exit Sub
        Dim gr1 As New GraphyRec
        CadObj.GetRecByfid(mtjfno, mtjfid, gr1)
        Dim mtjPly As Integer = GetMTJPly(gr1.type)
        ' Text is assigned to a Double here, so the parameter must be numeric; a non-numeric value
        ' throws an InvalidCastException.
        Dim JsjUpheight As Double = MemoryProperDataClass.GetInsProperParam(gr1.type, "基础顶绝对标高(mm)")
        ' A union outline becomes one black solid, from JsjUpheight down to pr(2) below it.
        If TypeOf obj1 Is UnionBlock Then
            Cad3D.SetColor(bcolor)
            Cad3D.AddCustomOnY(CType(obj1, UnionBlock), JsjUpheight, JsjUpheight - pr(2))
        ElseIf TypeOf obj1 Is PolyLineBlock Then
            Dim obj As PolyLineBlock = CType(obj1, PolyLineBlock)
            Dim ps() As PointDouble = obj.ps
            If ps Is Nothing Then Exit Sub
            If ps.Length <> 5 Then Exit Sub
            ' Same corner offsets as FpJsj, except that every side uses the single margin pr(4).
            Dim psUp(7) As PointDouble
            psUp(0) = ComponentMath.GetExtendPt(ps(3), ps(0), pr(4))
            psUp(1) = ComponentMath.GetExtendPt(ps(2), ps(1), pr(4))
            psUp(2) = ComponentMath.GetExtendPt(ps(0), ps(1), pr(4))
            psUp(3) = ComponentMath.GetExtendPt(ps(3), ps(2), pr(4))
            psUp(4) = ComponentMath.GetExtendPt(ps(1), ps(2), pr(4))
            psUp(5) = ComponentMath.GetExtendPt(ps(0), ps(3), pr(4))
            psUp(6) = ComponentMath.GetExtendPt(ps(2), ps(3), pr(4))
            psUp(7) = ComponentMath.GetExtendPt(ps(1), ps(0), pr(4))

            Dim psDown(3) As PointDouble
            psDown(0) = ComponentMath.GetExtendPt(psUp(1), psUp(0), pr(4))
            psDown(1) = ComponentMath.GetExtendPt(psUp(0), psUp(1), pr(4))
            psDown(2) = ComponentMath.GetExtendPt(psUp(2), psUp(3), pr(4))
            psDown(3) = ComponentMath.GetExtendPt(psUp(4), psUp(5), pr(4))

            ' ps1 is reused as a closed five-point outline whose last point repeats the first.
            Dim ps1(4) As PointDouble
            ps1(0) = psDown(0)
            ps1(1) = psDown(1)
            ps1(2) = psDown(2)
            ps1(3) = psDown(3)
            ps1(4) = psDown(0)
            Dim un As UnionBlock = Nothing
            LineToUnion(ps1, un)
            ' Slab under the outer ring: with JsjUpheight 0, pr(2) 600 and pr(3) 200, it runs from
            ' -600 to -800.
            Cad3D.AddCustomOnY(un, JsjUpheight - pr(2), JsjUpheight - pr(2) - pr(3))

            ' The next four solids are bands beside each side, reaching from JsjUpheight - mtjPly
            ' down to the slab bottom; with mtjPly 300 that is -300 to -800. Each band joins a
            ' side's two outer corners to the two offset points on that side's line.
            ps1(0) = psDown(0)
            ps1(1) = psDown(1)
            ps1(2) = psUp(2)
            ps1(3) = psUp(7)
            ps1(4) = ps1(0)
            LineToUnion(ps1, un)
            Cad3D.AddCustomOnY(un, JsjUpheight - mtjPly, JsjUpheight - pr(2) - pr(3))

            ps1(0) = psDown(1)
            ps1(1) = psDown(2)
            ps1(2) = psUp(4)
            ps1(3) = psUp(1)
            ps1(4) = ps1(0)
            LineToUnion(ps1, un)
            Cad3D.AddCustomOnY(un, JsjUpheight - mtjPly, JsjUpheight - pr(2) - pr(3))

            ps1(0) = psDown(2)
            ps1(1) = psDown(3)
            ps1(2) = psUp(6)
            ps1(3) = psUp(3)
            ps1(4) = ps1(0)
            LineToUnion(ps1, un)
            Cad3D.AddCustomOnY(un, JsjUpheight - mtjPly, JsjUpheight - pr(2) - pr(3))

            ps1(0) = psDown(3)
            ps1(1) = psDown(0)
            ps1(2) = psUp(0)
            ps1(3) = psUp(5)
            ps1(4) = ps1(0)
            LineToUnion(ps1, un)
            Cad3D.AddCustomOnY(un, JsjUpheight - mtjPly, JsjUpheight - pr(2) - pr(3))

            ' Only this final outline solid, from 5 above JsjUpheight to pr(2) below it, is black;
            ' the slab and bands keep the color current on entry.
            Cad3D.SetColor(bcolor)
            LineToUnion(ps, un)
            Cad3D.AddCustomOnY(un, JsjUpheight + 5, JsjUpheight - pr(2))
        End If
    End Sub

    ''' <summary>
    ''' Returns in mtjfid the id of the object on layer MTJClass.MFno that overlaps this one. It
    ''' returns False when the source object is missing, when the window query finds nothing, or
    ''' when no candidate overlaps.
    ''' </summary>
    Private Function GetMTCJ(ByVal fno As Integer, ByVal fid As Integer, ByRef mtjfno As Integer, ByRef mtjfid As Integer) As Boolean
        Dim _obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If _obj Is Nothing Then Return False
        ' mtjfno is set before the search, so the caller receives the layer number even when False
        ' is returned.
        mtjfno = LayerObjectClass.Swalefno(fno, MTJClass.MFno)
        Dim fids() As Integer = Nothing
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(_obj, mbr)
        ' The bounding box is a coarse window; IsOverGraphy decides, and the first overlapping
        ' candidate wins.
        CadObj.GetLayerObj(mtjfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If fids Is Nothing OrElse fids.Length = 0 Then Return False
        Dim i As Integer
        Dim obj2 As GraphicsBlock
        For Each i In fids
            obj2 = CadObj.GetObjValue(mtjfno, i)
            If OverlayClass.IsOverGraphy(_obj, obj2) Then
                mtjfid = i
                Return True
            End If
        Next
        Return False
    End Function

End Class
