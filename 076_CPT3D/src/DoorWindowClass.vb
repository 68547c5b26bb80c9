' Turns door and window symbols on a floor plan into 3D building elements. CPTView lets the base
' class draw first; only when SetCptColor returns False does AddData run. AddData finds the plan
' object, its host wall's thickness and its own height value, reads a numeric type from the
' object's record, and hands off to one Add routine per type. Each Add routine reads the parameter
' array for that type from GetMapInfoById, divides plan coordinates and sizes by div, and passes
' one or more semicolon-separated key=value strings (FNO, ID, PenCode, T, CT, then PTS or ARC, H,
' Z and type-specific keys) to Cad3D.AddBuildingElement. The class keeps no state between calls
' beyond the members CadObj, Cad3D, floorHeight, floorNum and div, which every routine reads.
Imports System.Drawing
Imports CadLib
Imports Cad3DLib
Imports SqlDB
Imports Func

Public Class DoorWindowClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Public and Shared, so other code can read this class's layer key without an instance, the
    ''' same way this class reads WallClass.MFno.
    ''' </summary>
    Public Shared MFno As Integer = 501

    ''' <summary>
    ''' Runs the base view first; the 3D elements in this class are added only when SetCptColor
    ''' returns False, and nothing more happens here when it returns True.
    ''' </summary>
    Public Overrides Sub CPTView(fno As Integer, fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub

    ''' <summary>
    ''' Fixed colour for this class, held per instance and not changed by the methods below.
    ''' </summary>
    Private bcolor As System.Drawing.Color = Color.DarkOrange
    ''' <summary>
    ''' Opaque colour built from ARGB components (alpha 255, red 255, green 0, blue 128).
    ''' </summary>
    Private CTColor As System.Drawing.Color = Color.FromArgb(255, 255, 0, 128)

    ''' <summary>
    ''' Gathers the values every Add routine needs (wall thickness and base elevation), then
    ''' dispatches on the object's type number. Each Case forwards the same fno and fid, so every
    ''' routine fetches the plan object again on its own.
    ''' </summary>
    Private Sub AddData(fno As Integer, fid As Integer)
        Dim objRec As New GraphyRec
        Dim gObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        ' A missing plan object stops here, before any wall lookup or element creation.
        If gObj Is Nothing Then Exit Sub

        Dim Dheight As Double
        Dim doorPT_W As Double
        Dim doorDimHeight As Double
        Dim Top As Double
        Dim dDimHeight As Double
        Dim PT_W As Double
        Dim graphytype As Integer

        ' Derives the wall layer number from this object's layer and the wall class key, so the
        ' door or window is matched to walls on its own floor layer.
        Dim wfno As Integer = LayerObjectClass.Swalefno(fno, WallClass.MFno)
        Dim wfid As Integer
        ' wfid starts at 0 and is handed to GetWallfid together with the object's position on
        ' layer fno; the thickness lookup below uses whatever wall id is there afterwards.
        Call GetObjOnobjClass.GetWallfid(CadObj, fno, fid, wfno, wfid)

        Dim wallThick As Double = GraphySizeClass.GetWallWidth(CadObj, wfno, wfid)

        ' A zero thickness falls back to 200 plan units, so the routines that receive wply never
        ' get zero.
        If wallThick = 0 Then wallThick = 200

        ' The record's type is mapped to a public id and then to a graphic type number; that
        ' number alone picks the Case below.
        graphytype = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(objRec.type))
        Call GetWallInfo(wfno, wfid, Me.floorNum, PT_W, dDimHeight, Top, Nothing, Nothing)
        ' Dheight from the object's own info is the only value read back from these two calls; it
        ' is added to floorHeight for every routine. For example, floorHeight 3000 and Dheight 900
        ' give a base elevation of 3900.
        Call GetWallInfo(fno, fid, Me.floorNum, doorPT_W, doorDimHeight, Dheight, Nothing, Nothing)
        Select Case graphytype
            Case 23
                ' CInt rounds to the nearest integer, with halves going to the even number, before
                ' the elevation and thickness reach the routines that take Integer arguments.
                AddJXM(fno, fid, CInt(floorHeight + Dheight), CInt(wallThick))
            Case 25
                ' Only this type widens the thickness, by 20 plan units, before passing it on.
                wallThick = wallThick + 20
                AddJXC(fno, fid, CInt(floorHeight + Dheight), CInt(wallThick))
            Case 123
                AddDMLC(fno, fid, CInt(floorHeight + Dheight), CInt(wallThick))
            Case 124
                AddSMLC(fno, fid, CInt(floorHeight + Dheight), CInt(wallThick))
            Case 28
                AddJXD(fno, fid, CInt(floorHeight + Dheight), CInt(wallThick))
            Case 24, 27
                AddGongX(fno, fid, CInt(floorHeight + Dheight), CInt(wallThick))
            Case 26 '闭合圆
                ADDElic(fno, fid, CInt(floorHeight + Dheight), CInt(wallThick))
            Case 29 '闭合圆
                ADDElicD(fno, fid, CInt(floorHeight + Dheight), CInt(wallThick))
            Case 84
                Call AddShuanCen(fno, fid, CInt(floorHeight + Dheight), CInt(wallThick))
            '建入弧型(83)在弧墙方法中处理
            Case 46
                ' The bay-window routines from here on take Double arguments, so the elevation and
                ' thickness reach them without rounding.
                Call AddPc(fno, fid, floorHeight + Dheight, wallThick)
            Case 47
                Call AdddoublePc(fno, fid, floorHeight + Dheight, wallThick)
            Case 58
                Call AddLeftPc(fno, fid, floorHeight + Dheight, wallThick)
            Case 59
                Call AddRightPc(fno, fid, floorHeight + Dheight, wallThick)
            Case 60
                Call AddTrapePc(fno, fid, floorHeight + Dheight, wallThick)
            Case 61
                Call AddTrapeLeftPc(fno, fid, floorHeight + Dheight, wallThick)
            Case 62
                Call AddTrapeRightPc(fno, fid, floorHeight + Dheight, wallThick)
            Case 63
                Call AddTrapeDoublePc(fno, fid, floorHeight + Dheight, wallThick)
            Case 64
                ' The corner variants get no thickness argument; they take their geometry only
                ' from the polyline's points.
                Call AddConnerPc(fno, fid, floorHeight + Dheight)
            Case 65
                Call AddConnerLeftPc(fno, fid, floorHeight + Dheight)
            Case 66
                Call AddConnerRightPc(fno, fid, floorHeight + Dheight)
            Case 67
                Call AddConnerDoublePc(fno, fid, floorHeight + Dheight)
        End Select
    End Sub
    ''' <summary>
    '''双墙普通扇形窗
    ''' </summary>
    Public Sub AddJXM(fno As Integer, fid As Integer, Dheigth As Integer, wply As Integer)
        ' Builds one rectangular window element that spans the full length of the plan line or
        ' arc, with height dtp(1) and base elevation Dheigth.
        Dim objRec As New GraphyRec
        Dim gObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        Dim fids As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gObj.PenCode & ";"
        ' VB's / operator always returns a Double, so integer sizes are divided without
        ' truncation; for example, with div at 1000, dtp(1) = 1500 becomes H=1.5.
        Dim heights As String = "H=" & dtp(1) / div & ";"
        Dim Zstn As String = "Z=" & Dheigth / div & ";"
        ' For a polyline, only the first two vertices ps(0) and ps(1) set the window's footprint;
        ' any further vertices are ignored.
        If TypeOf (gObj) Is PolyLineBlock Then
            Dim PLine As PolyLineBlock = gObj
            Dim line As String = "PTS=" & PLine.ps(0).X / div & "," & PLine.ps(0).Y / div & "," & PLine.ps(1).X / div & "," & PLine.ps(1).Y / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & line & heights & Zstn)
        Else
            ' Any object that is not a polyline is handled as an arc: its centre and radius come
            ' from its bounding rectangle DblMbr.
            Dim arc As ArcBlock = gObj
            Dim op As PointDouble = GetOriginPtByMbr(arc.DblMbr)
            Dim rds As Double = GetRadiusByMbr(arc.DblMbr)
            ' Each angle is mirrored as 360 minus the stored value, and start and end swap so the
            ' sweep still runs from the smaller to the larger value. For example, StartAng 30 and
            ' EndAng 120 are sent as 240 and 330.
            Dim line As String = "ARC=" & op.X / div & "," & op.Y / div & "," & rds / div & "," & (360 - arc.EndAng) & "," & (360 - arc.StartAng) & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & line & heights & Zstn)
        End If


    End Sub
    ''' <summary>
    ''' 墙垛普通扇形窗
    ''' </summary>
    Public Sub AddJXC(fno As Integer, fid As Integer, Dheigth As Integer, wply As Integer)
        ' Produces the same IfcWindow rectangle description as AddJXM, with the same full span,
        ' height dtp(1) and elevation Dheigth.
        Dim objRec As New GraphyRec
        Dim gObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        Dim fids As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gObj.PenCode & ";"
        Dim heights As String = "H=" & dtp(1) / div & ";"
        Dim Zstn As String = "Z=" & Dheigth / div & ";"
        ' For a polyline, the two end vertices are sent as PTS divided by div; otherwise the arc's
        ' mirrored angles are sent, as in AddJXM.
        If TypeOf (gObj) Is PolyLineBlock Then
            Dim PLine As PolyLineBlock = gObj
            Dim line As String = "PTS=" & PLine.ps(0).X / div & "," & PLine.ps(0).Y / div & "," & PLine.ps(1).X / div & "," & PLine.ps(1).Y / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & line & heights & Zstn)
        Else
            Dim arc As ArcBlock = gObj
            Dim op As PointDouble = GetOriginPtByMbr(arc.DblMbr)
            Dim rds As Double = GetRadiusByMbr(arc.DblMbr)
            Dim line As String = "ARC=" & op.X / div & "," & op.Y / div & "," & rds / div & "," & (360 - arc.EndAng) & "," & (360 - arc.StartAng) & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & line & heights & Zstn)
        End If


    End Sub
    ''' <summary>
    ''' 对联墙普通矩形
    ''' </summary>
    Public Sub AddDMLC(fno As Integer, fid As Integer, Dheigth As Integer, wply As Integer)
        ' Splits the opening into two pieces: a raised piece of length dtp(0) from the first end,
        ' with sill offset dtp(2) and height dtp(3), and a full-height piece for the rest of the
        ' span, from Dheigth up to dtp(2)+dtp(3).
        Dim objRec As New GraphyRec
        Dim gObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)

        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        If dtp(1) = 0 Then Exit Sub '窗框为0 则不绘制
        If dtp(3) = 0 Then Exit Sub '窗台高为0则不绘制
        Dim fids As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gObj.PenCode & ";"
        Dim param As String
        If TypeOf (gObj) Is PolyLineBlock Then
            Dim Pline As PolyLineBlock = gObj
            ' The endpoints are copied into a separate array so OrderLineArc can work on them
            ' without touching the polyline's own points.
            Dim pts(1) As PointDouble
            pts(0) = Pline.ps(0)
            pts(1) = Pline.ps(1)
            ' OrderLineArc runs before the angle is taken, so pts(0) is whichever end it leaves
            ' first, and the raised piece starts from that end.
            OrderLineArc(pts, Pline)
            Dim lineAngle As Double = GetLineAngle(pts(1), pts(0))
            Dim windowPt As PointDouble
            ' windowPt is found by moving dtp(0) from pts(0) along lineAngle; it is the split
            ' point shared by both pieces. For example, on a 3000-long line with dtp(0) = 800, the
            ' split is 800 from pts(0) and the second piece is 2200 long.
            windowPt = GetExtendPt(pts(0), lineAngle, dtp(0))
            param = "PTS=" & pts(0).X / div & "," & pts(0).Y / div & "," & windowPt.X / div & "," & windowPt.Y / div & ";"
            Dim heights As String = "H=" & dtp(3) / div & ";"
            ' Example: Dheigth 3900, dtp(2) = 900 and dtp(3) = 1200 give a raised piece from 4800
            ' to 6000 (before dividing by div).
            Dim Zstn As String = "Z=" & (Dheigth + dtp(2)) / div & ";"
            ' When dtp(0) is zero the split point equals pts(0), so the raised piece would have no
            ' length and is not sent.
            If dtp(0) <> 0 Then
                Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & param & heights & Zstn)
            End If
            param = "PTS=" & windowPt.X / div & "," & windowPt.Y / div & "," & pts(1).X / div & "," & pts(1).Y / div & ";"
            ' Here Zstn holds the H= text and heights holds the Z= text; concatenated as Zstn &
            ' heights, the string still lists H before Z, as the other calls do.
            Zstn = "H=" & (dtp(2) + dtp(3)) / div & ";"
            heights = "Z=" & (Dheigth) / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & param & Zstn & heights)

        Else
            Dim arc As ArcBlock = gObj
            Dim op As PointDouble = GetOriginPtByMbr(arc.DblMbr)
            Dim rds As Double = GetRadiusByMbr(arc.DblMbr)
            Dim startAng As Double = 360 - arc.EndAng
            Dim endAng As Double = 360 - arc.StartAng
            ' Converts the length dtp(0) to degrees of arc as length × 180 / (π × radius). For
            ' example, 1000 on a radius of 5000 is about 11.46°.
            Dim secA1 As Double = dtp(0) * 180 / (3.141592 * rds)
            ' A fixed half-degree overlap added to the raised piece's end, so it overlaps the
            ' adjoining full-height piece instead of meeting it only at an edge.
            Dim secA3 As Double = 0.5
            Dim heights As String = "H=" & (dtp(2) + dtp(3)) / div & ";"
            Dim Zstn As String = "Z=" & (Dheigth) / div & ";"
            ' On arcs, the full-height piece is sent first and covers from startAng + secA1 to the
            ' end; the raised piece is sent after it.
            param = "ARC=" & op.X / div & "," & op.Y / div & "," & rds / div & "," & startAng + secA1 & "," & endAng & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & param & heights & Zstn)
            heights = "H=" & dtp(3) / div & ";"
            Zstn = "Z=" & (Dheigth + dtp(2)) / div & ";"
            ' The raised piece runs from startAng to startAng + secA1 + 0.5, which reaches half a
            ' degree into the full-height piece.
            param = "ARC=" & op.X / div & "," & op.Y / div & "," & rds / div & "," & startAng & "," & startAng + secA1 + secA3 & ";"
            If dtp(0) <> 0 Then
                Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & param & heights & Zstn)
            End If

        End If

    End Sub
    ''' <summary>
    ''' 上墙垛
    ''' </summary>
    Public Sub AddSMLC(fno As Integer, fid As Integer, Dheigth As Integer, wply As Integer)
        ' Splits the opening into three pieces along the wall: a raised piece of length dtp(0), a
        ' full-height middle of length dtp(1), and a raised piece for the rest. Both raised pieces
        ' sit dtp(3) above Dheigth and are dtp(4) tall.
        Dim objRec As New GraphyRec
        Dim gObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)

        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' The opening is built only when the middle length dtp(1) and the raised height dtp(4) are
        ' both non-zero.
        If dtp(1) = 0 Then Exit Sub '窗框为0 则不绘制
        If dtp(4) = 0 Then Exit Sub '窗台高为0则不绘制
        Dim fids As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gObj.PenCode & ";"
        Dim param As String
        If TypeOf (gObj) Is PolyLineBlock Then
            Dim Pline As PolyLineBlock = gObj
            Dim pts(1) As PointDouble
            pts(0) = Pline.ps(0)
            pts(1) = Pline.ps(1)
            OrderLineArc(pts, Pline)
            Dim lineAngle As Double = GetLineAngle(pts(1), pts(0))
            Dim windowPt As PointDouble
            Dim DoorPt As PointDouble
            windowPt = GetExtendPt(pts(0), lineAngle, dtp(0))
            ' DoorPt lies dtp(0) + dtp(1) from pts(0). For example, on a 2200-long line with
            ' dtp(0) = 600 and dtp(1) = 1000, the pieces are 0–600, 600–1600 and 1600–2200.
            DoorPt = GetExtendPt(pts(0), lineAngle, dtp(0) + dtp(1))
            param = "PTS=" & pts(0).X / div & "," & pts(0).Y / div & "," & windowPt.X / div & "," & windowPt.Y / div & ";"
            Dim heights As String = "H=" & dtp(4) / div & ";"
            Dim Zstn As String = "Z=" & (Dheigth + dtp(3)) / div & ";"
            If dtp(0) <> 0 Then
                Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & param & heights & Zstn)
            End If
            param = "PTS=" & windowPt.X / div & "," & windowPt.Y / div & "," & DoorPt.X / div & "," & DoorPt.Y / div & ";"
            ' The middle piece starts at Dheigth and reaches the top of the raised pieces. For
            ' example, dtp(3) = 900 and dtp(4) = 1200 make it 2100 tall.
            Dim midHeights As String = "H=" & (dtp(3) + dtp(4)) / div & ";"
            Dim midZstn As String = "Z=" & (Dheigth) / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & param & midHeights & midZstn)
            ' The last piece runs from DoorPt to the far end, so its length is whatever is left of
            ' the line; dtp(2) only decides whether it is sent.
            param = "PTS=" & DoorPt.X / div & "," & DoorPt.Y / div & "," & pts(1).X / div & "," & pts(1).Y / div & ";"
            If dtp(2) <> 0 Then
                Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & param & heights & Zstn)
            End If
        Else
            Dim arc As ArcBlock = gObj
            Dim op As PointDouble = GetOriginPtByMbr(arc.DblMbr)
            Dim rds As Double = GetRadiusByMbr(arc.DblMbr)
            Dim startAng As Double = 360 - arc.EndAng
            Dim endAng As Double = 360 - arc.StartAng
            ' secA1 and secA2 are the cumulative angles of the first and second split points,
            ' using length × 180 / (π × radius).
            Dim secA1 As Double = dtp(0) * 180 / (3.141592 * rds)
            Dim secA2 As Double = (dtp(0) + dtp(1)) * 180 / (3.141592 * rds)

            Dim secA3 As Double = 0.5
            Dim heights As String = "H=" & (dtp(4)) / div & ";"
            Dim Zstn As String = "Z=" & (Dheigth + dtp(3)) / div & ";"
            ' The first raised piece on an arc is extended by secA3 past its split point, so it
            ' overlaps the middle piece.
            param = "ARC=" & op.X / div & "," & op.Y / div & "," & rds / div & "," & startAng & "," & startAng + secA1 + secA3 & ";"
            If dtp(0) <> 0 Then
                Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & param & heights & Zstn)
            End If
            ' The middle piece covers exactly secA1 to secA2, with no overlap added.
            param = "ARC=" & op.X / div & "," & op.Y / div & "," & rds / div & "," & startAng + secA1 & "," & startAng + secA2 & ";"
            Dim midHeights As String = "H=" & (dtp(3) + dtp(4)) / div & ";"
            Dim midZstn As String = "Z=" & (Dheigth) / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & param & midHeights & midZstn)


            ' The last raised piece starts secA3 before the second split point, so it overlaps the
            ' middle piece from the other side.
            param = "ARC=" & op.X / div & "," & op.Y / div & "," & rds / div & "," & startAng + secA2 - secA3 & "," & endAng & ";"
            If dtp(2) <> 0 Then
                Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & param & heights & Zstn)
            End If
        End If

    End Sub
    ''' <summary>
    ''' 建实心矩形平面
    ''' </summary>
    Public Sub AddJXD(fno As Integer, fid As Integer, Dheigth As Integer, wply As Integer)
        ' Same geometry as AddJXM (full span, height dtp(1), elevation Dheigth), but the element
        ' type is IfcOpening instead of IfcWindow.
        Dim objRec As New GraphyRec
        Dim gObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        Dim fids As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gObj.PenCode & ";"
        Dim heights As String = "H=" & dtp(1) / div & ";"
        Dim Zstn As String = "Z=" & Dheigth / div & ";"
        If TypeOf (gObj) Is PolyLineBlock Then
            Dim PLine As PolyLineBlock = gObj
            Dim line As String = "PTS=" & PLine.ps(0).X / div & "," & PLine.ps(0).Y / div & "," & PLine.ps(1).X / div & "," & PLine.ps(1).Y / div & ";"
            ' A polyline is reduced to its first two vertices, as in the window routines.
            Cad3D.AddBuildingElement(fids & "T=IfcOpening;CT=rectangle;" & line & heights & Zstn)
        Else
            Dim arc As ArcBlock = gObj
            Dim op As PointDouble = GetOriginPtByMbr(arc.DblMbr)
            Dim rds As Double = GetRadiusByMbr(arc.DblMbr)
            Dim line As String = "ARC=" & op.X / div & "," & op.Y / div & "," & rds / div & "," & (360 - arc.EndAng) & "," & (360 - arc.StartAng) & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcOpening;CT=rectangle;" & line & heights & Zstn)
        End If
    End Sub
    ''' <summary>
    ''' 拱型窗
    ''' </summary>
    ''' <param name="Dheigth">地面高</param>
    ''' <param name="wply">所在墙宽度</param>
    Private Sub AddGongX(fno As Integer, fid As Integer, Dheigth As Integer, wply As Integer)
        ' Builds an arched window of the vault shape over the full span. Height is dtp(1); the
        ' extra GXH value comes from dtp(2).
        Dim objRec As New GraphyRec
        Dim gObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' Unlike the routines above, this one returns quietly when the parameter array or the plan
        ' object is missing.
        If dtp Is Nothing Then Exit Sub
        If gObj Is Nothing Then Exit Sub
        Dim fids As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gObj.PenCode & ";"
        Dim heights As String = "H=" & dtp(1) / div & ";"
        Dim Zstn As String = "Z=" & Dheigth / div & ";"
        ' GXH is added only by this routine; it is the one place where dtp(2) reaches the element
        ' string.
        Dim archi As String = "GXH=" & dtp(2) / div & ";"
        If TypeOf (gObj) Is PolyLineBlock Then
            Dim PLine As PolyLineBlock = gObj
            Dim line As String = "PTS=" & PLine.ps(0).X / div & "," & PLine.ps(0).Y / div & "," & PLine.ps(1).X / div & "," & PLine.ps(1).Y / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=vault;" & line & heights & Zstn & archi)

        Else
            Dim arc As ArcBlock = gObj
            Dim op As PointDouble = GetOriginPtByMbr(arc.DblMbr)
            Dim rds As Double = GetRadiusByMbr(arc.DblMbr)
            ' The arc's angles are mirrored and swapped as in AddJXM, so the vault follows the
            ' same sweep as the plan arc.
            Dim line As String = "ARC=" & op.X / div & "," & op.Y / div & "," & rds / div & "," & (360 - arc.EndAng) & "," & (360 - arc.StartAng) & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=vault;" & line & heights & Zstn & archi)
        End If
    End Sub

    ''' <summary>
    ''' Brings an angle back by at most one turn: 370 becomes 10 and -30 becomes 330. A value such
    ''' as 730 only drops to 370, because each adjustment runs once.
    ''' </summary>
    Private Sub Getang(ByRef ang As Double)

        If ang > 360 Then ang = ang - 360
        If ang < 0 Then ang = ang + 360
    End Sub

    ''' <summary>
    ''' Builds a circular window centred on the middle of the plan line or arc. The radius is half
    ''' of dtp(0), and only an elevation Z is sent, with no H value.
    ''' </summary>
    Private Sub ADDElic(ByVal fno As Integer, ByVal fid As Integer, ByVal Dheigth As Integer, ByVal wply As Integer)
        Dim objRec As New GraphyRec
        Dim gObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        If dtp Is Nothing Then Exit Sub
        If gObj Is Nothing Then Exit Sub
        Dim fids As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gObj.PenCode & ";"
        Dim la As Double = dtp(0) 'zkd/2
        Dim heights As String = "Z=" & Dheigth / div & ";"
        If TypeOf (gObj) Is PolyLineBlock Then
            Dim PLine As PolyLineBlock = gObj
            ' The centre is the midpoint of the first two vertices. For example, (0,0) and
            ' (2000,0) give (1000,0), and dtp(0) = 600 gives R = 300 before dividing by div.
            Dim zkc As String = "PTS=" & (PLine.ps(0).X + (PLine.ps(1).X - PLine.ps(0).X) / 2) / div & "," & (PLine.ps(0).Y + (PLine.ps(1).Y - PLine.ps(0).Y) / 2) / div & ";R=" & la / 2 / div & ";"

            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=circle;" & zkc & heights)
        Else
            Dim arc As ArcBlock = gObj
            Dim op As PointDouble = GetOriginPtByMbr(arc.DblMbr)
            Dim rds As Double = GetRadiusByMbr(arc.DblMbr)
            Dim angCCwdeg As Double
            ' The mid-angle in mirrored degrees is 360 − EndAng + half the sweep, converted to
            ' radians. For example, StartAng 30 and EndAng 120 give 285°, the middle of the
            ' mirrored 240–330 range.
            angCCwdeg = (360 - arc.EndAng + (arc.EndAng - arc.StartAng) / 2) / 180 * 3.1415972
            Dim pt As PointDouble
            ' The centre is placed on the arc itself, at distance rds from the arc's origin in the
            ' mid-angle direction.
            pt.X = op.X + Math.Cos(angCCwdeg) * rds
            pt.Y = op.Y + Math.Sin(angCCwdeg) * rds
            Dim zkc As String = "PTS=" & pt.X / div & "," & pt.Y / div & ";R=" & la / 2 / div & ";"

            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=circle;" & zkc & heights)
        End If
    End Sub
    ''' <summary>
    ''' Same centre and radius rules as ADDElic, but the element type is IfcOpening.
    ''' </summary>
    Private Sub ADDElicD(ByVal fno As Integer, ByVal fid As Integer, ByVal Dheigth As Integer, ByVal wply As Integer)
        Dim objRec As New GraphyRec
        Dim gObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        If dtp Is Nothing Then Exit Sub
        If gObj Is Nothing Then Exit Sub
        Dim fids As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gObj.PenCode & ";"
        Dim la As Double = dtp(0) 'zkd/2
        Dim heights As String = "Z=" & Dheigth / div & ";"
        If TypeOf (gObj) Is PolyLineBlock Then
            Dim PLine As PolyLineBlock = gObj
            ' The centre is the midpoint of the first two vertices and the radius is dtp(0)/2,
            ' each divided by div.
            Dim zkc As String = "PTS=" & (PLine.ps(0).X + (PLine.ps(1).X - PLine.ps(0).X) / 2) / div & "," & (PLine.ps(0).Y + (PLine.ps(1).Y - PLine.ps(0).Y) / 2) / div & ";R=" & la / 2 / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcOpening;CT=circle;" & zkc & heights)
        Else
            Dim arc As ArcBlock = gObj
            Dim op As PointDouble = GetOriginPtByMbr(arc.DblMbr)
            Dim rds As Double = GetRadiusByMbr(arc.DblMbr)
            Dim angCCwdeg As Double
            ' Uses the same mirrored mid-angle as ADDElic, so the circle sits at the middle of the
            ' arc's sweep.
            angCCwdeg = (360 - arc.EndAng + (arc.EndAng - arc.StartAng) / 2) / 180 * 3.1415972
            Dim pt As PointDouble
            pt.X = op.X + Math.Cos(angCCwdeg) * rds
            pt.Y = op.Y + Math.Sin(angCCwdeg) * rds
            Dim zkc As String = "PTS=" & pt.X / div & "," & pt.Y / div & ";R=" & la / 2 / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcOpening;CT=circle;" & zkc & heights)
        End If
    End Sub

    ''' <summary>
    ''' 闪窗
    ''' </summary>
    Private Sub AddShuanCen(fno As Integer, fid As Integer, Dheigth As Integer, wply As Integer)
        ' Builds two stacked rectangles on the same footprint: a lower one of height dtp(1)
        ' starting at Dheigth, and an upper one of height dtp(3) placed dtp(2) above the lower
        ' one's top.
        Dim objRec As New GraphyRec
        Dim gObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        If dtp Is Nothing Then Exit Sub
        If gObj Is Nothing Then Exit Sub
        Dim fids As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & gObj.PenCode & ";"
        ' The routine needs exactly four parameters; an array of any other length produces no
        ' element.
        If dtp.Length <> 4 Then Exit Sub
        If TypeOf (gObj) Is PolyLineBlock Then
            Dim PLine As PolyLineBlock = gObj
            Dim line As String = "PTS=" & PLine.ps(0).X / div & "," & PLine.ps(0).Y / div & "," & PLine.ps(1).X / div & "," & PLine.ps(1).Y / div & ";"
            Dim heights As String = "H=" & dtp(1) / div & ";"
            Dim Zstn As String = "Z=" & Dheigth / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & line & heights & Zstn)

            heights = "H=" & dtp(3) / div & ";"
            ' The upper piece's base is Dheigth + dtp(1) + dtp(2). For example, 3900 + 1200 + 300
            ' = 5400, and with dtp(3) = 600 it reaches 6000; dtp(0) does not enter either string.
            Zstn = "Z=" & (Dheigth + dtp(1) + dtp(2)) / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & line & heights & Zstn)

        Else
            Dim arc As ArcBlock = gObj
            Dim op As PointDouble = GetOriginPtByMbr(arc.DblMbr)
            Dim rds As Double = GetRadiusByMbr(arc.DblMbr)
            ' For arcs, both pieces share one ARC string with mirrored angles; only H and Z change
            ' between the two calls.
            Dim line As String = "ARC=" & op.X / div & "," & op.Y / div & "," & rds / div & "," & (360 - arc.EndAng) & "," & (360 - arc.StartAng) & ";"
            Dim heights As String = "H=" & dtp(1) / div & ";"
            Dim Zstn As String = "Z=" & Dheigth / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & line & heights & Zstn)

            heights = "H=" & (dtp(3)) / div & ";"
            Zstn = "Z=" & (Dheigth + dtp(1) + dtp(2)) / div & ";"
            Cad3D.AddBuildingElement(fids & "T=IfcWindow;CT=rectangle;" & line & heights & Zstn)

        End If
    End Sub
    ''' <summary>
    ''' Builds a bay window. For a polyline it computes three plan points (two ends widened past the
    ''' opening and one point set out from the wall) and passes twelve size values as BayData. For
    ''' an arc it sends the arc instead of points.
    ''' </summary>
    Private Sub AddPc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double, ByVal wply As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' BayData reads dtp(10), so arrays shorter than 11 values are rejected before any index is
        ' used.
        If dtp.Length < 11 Then Exit Sub
        ' The plan object is fetched a second time without a record; only Doorobj supplies
        ' PenCode, and this copy supplies the geometry.
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        ' The object with the same id on layer fno + 2 is checked; when it is a text object, its
        ' insertion point becomes the reference point that decides which side of the wall the bay
        ' projects to.
        Dim WallObj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid) ''获取墙体信息

        Dim remtPt As New PointDouble()
        Dim realNo As Integer = 1
        If TypeOf WallObj Is TextObjectBlock Then
            remtPt = New PointDouble(CType(WallObj, TextObjectBlock).X, CType(WallObj, TextObjectBlock).Y)
        End If
        Dim bayWidth As Integer ''偏移量
        ' Assigning to an Integer rounds the half-difference. For example, dtp(2) = 2400 and
        ' dtp(0) = 1800 give 300.
        bayWidth = (dtp(2) - dtp(0)) / 2

        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt(1) As PointDouble
            pt(0) = DoorPolyline.ps(0)
            pt(1) = DoorPolyline.ps(1)
            ' MinPointToX runs on the copied ends before the side test, so the side test always
            ' sees the same pair of ends, whichever end the polyline was drawn from.
            MinPointToX(pt)
            ' A result of -1 means the reference point is on the other side of the line, so the
            ' ends are swapped. This reverses the line angle by a half turn, which puts the
            ' projection on the reference point's side.
            realNo = EnsurDirection(pt(0), pt(1), remtPt)
            If realNo = -1 Then '----确保第一个点是方向点
                Dim tmppt As PointDouble = pt(0)
                pt(0) = pt(1)
                pt(1) = tmppt
            End If
            Dim angs As Double = GetLineAngle(pt(1), pt(0))
            Dim ptMid As New PointDouble
            ' The midpoint comes from the polyline's own vertices; it is the same whichever way pt
            ' was swapped.
            ptMid.X = (DoorPolyline.ps(1).X + DoorPolyline.ps(0).X) / 2
            ptMid.Y = (DoorPolyline.ps(1).Y + DoorPolyline.ps(0).Y) / 2
            Dim afterPts(2) As PointDouble
            ' Points are first laid out along the X axis through the midpoint and then rotated.
            ' For example, with the midpoint at (0,0), bayWidth 300, dtp(2) = 2400 and dtp(3) =
            ' dtp(1) = 100, the ends are at X = -1550 and X = 1550.
            afterPts(0).X = (ptMid.X - bayWidth) - dtp(2) / 2 - dtp(3) / 2
            afterPts(0).Y = ptMid.Y
            afterPts(1).X = (ptMid.X + bayWidth) + dtp(2) / 2 + dtp(1) / 2
            afterPts(1).Y = ptMid.Y
            afterPts(2).X = (ptMid.X)
            ' The third point is offset by dtp(5) along Y before rotation; after rotation it sits
            ' on the reference side of the wall.
            afterPts(2).Y = ptMid.Y + dtp(5)
            For i As Integer = 0 To afterPts.Length - 1
                ' Each point is rotated about the midpoint by the wall angle, so the unrotated
                ' layout lines up with the real wall.
                Call RotatePoint(afterPts(i), angs, ptMid)
            Next
            ' The order of values in BayData is positional: dtp(2) is listed twice, then dtp(0),
            ' dtp(1), dtp(3) to dtp(5), dtp(10), and dtp(6) to dtp(9). The other bay routines
            ' change this order, so the order must be kept in step with the element type.
            Dim area As String = "BayData=" & dtp(2) / div & "," & dtp(2) / div & "," & dtp(0) / div & "," & dtp(1) / div & "," & dtp(3) / div & "," & dtp(4) / div & "," & dtp(5) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_1;PTS=" & afterPts(0).X / div & "," & afterPts(0).Y / div & "," & afterPts(1).X / div & "," & afterPts(1).Y / div & "," & afterPts(2).X / div & "," & afterPts(2).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        ElseIf TypeOf (gObject) Is CadLib.ArcBlock Then
            ' For arcs, no side test is made; centre, radius and mirrored angles describe the
            ' opening, with the same BayData.
            Dim oripts As PointDouble = GetOriginPtByMbr(gObject.DblMbr)
            Dim radiuss As Double = GetRadiusByMbr(gObject.DblMbr)
            Dim endsAng As Double = 360 - CType(gObject, ArcBlock).EndAng
            Dim stArtAng As Double = 360 - CType(gObject, ArcBlock).StartAng
            Dim area As String = "BayData=" & dtp(2) / div & "," & dtp(2) / div & "," & dtp(0) / div & "," & dtp(1) / div & "," & dtp(3) / div & "," & dtp(4) / div & "," & dtp(5) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_1arc;" & "ARC=" & oripts.X / div & "," & oripts.Y / div & "," & radiuss / div & "," & endsAng & "," & stArtAng & ";" & area & "Z=" & dHeight / div & ";")
        End If

    End Sub
    ''' <summary>
    ''' Identical to AddPc in its checks, point layout and BayData order; only the element shape
    ''' names bayWindow_2 and bayWindow_2arc differ.
    ''' </summary>
    Private Sub AdddoublePc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double, ByVal wply As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' Indexes up to dtp(10) are read below, so at least 11 values are required.
        If dtp.Length < 11 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        ' As in AddPc, a text object with the same id on layer fno + 2 supplies the reference
        ' point for the side test.
        Dim WallObj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid) ''获取墙体信息

        Dim remtPt As New PointDouble()
        Dim realNo As Integer = 1
        If TypeOf WallObj Is TextObjectBlock Then
            remtPt = New PointDouble(CType(WallObj, TextObjectBlock).X, CType(WallObj, TextObjectBlock).Y)
        End If
        Dim bayWidth As Integer ''偏移量
        bayWidth = (dtp(2) - dtp(0)) / 2

        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt(1) As PointDouble
            pt(0) = DoorPolyline.ps(0)
            pt(1) = DoorPolyline.ps(1)
            MinPointToX(pt)
            ' If the side test returns -1, the two ends are swapped, so the rotation angle points
            ' the projection toward the reference point.
            realNo = EnsurDirection(pt(0), pt(1), remtPt)
            If realNo = -1 Then '----确保第一个点是方向点
                Dim tmppt As PointDouble = pt(0)
                pt(0) = pt(1)
                pt(1) = tmppt
            End If
            Dim angs As Double = GetLineAngle(pt(1), pt(0))
            Dim ptMid As New PointDouble
            ptMid.X = (DoorPolyline.ps(1).X + DoorPolyline.ps(0).X) / 2
            ptMid.Y = (DoorPolyline.ps(1).Y + DoorPolyline.ps(0).Y) / 2
            Dim afterPts(2) As PointDouble
            ' The ends are widened by half of dtp(2) plus half of dtp(3) on one side and half of
            ' dtp(1) on the other, beyond bayWidth.
            afterPts(0).X = (ptMid.X - bayWidth) - dtp(2) / 2 - dtp(3) / 2
            afterPts(0).Y = ptMid.Y
            afterPts(1).X = (ptMid.X + bayWidth) + dtp(2) / 2 + dtp(1) / 2
            afterPts(1).Y = ptMid.Y
            afterPts(2).X = (ptMid.X)
            afterPts(2).Y = ptMid.Y + dtp(5)
            For i As Integer = 0 To afterPts.Length - 1
                Call RotatePoint(afterPts(i), angs, ptMid)
            Next
            ' Same twelve-value BayData order as AddPc.
            Dim area As String = "BayData=" & dtp(2) / div & "," & dtp(2) / div & "," & dtp(0) / div & "," & dtp(1) / div & "," & dtp(3) / div & "," & dtp(4) / div & "," & dtp(5) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_2;PTS=" & afterPts(0).X / div & "," & afterPts(0).Y / div & "," & afterPts(1).X / div & "," & afterPts(1).Y / div & "," & afterPts(2).X / div & "," & afterPts(2).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        ElseIf TypeOf (gObject) Is CadLib.ArcBlock Then
            Dim oripts As PointDouble = GetOriginPtByMbr(gObject.DblMbr)
            Dim radiuss As Double = GetRadiusByMbr(gObject.DblMbr)
            Dim endsAng As Double = 360 - CType(gObject, ArcBlock).EndAng
            Dim stArtAng As Double = 360 - CType(gObject, ArcBlock).StartAng
            Dim area As String = "BayData=" & dtp(2) / div & "," & dtp(2) / div & "," & dtp(0) / div & "," & dtp(1) / div & "," & dtp(3) / div & "," & dtp(4) / div & "," & dtp(5) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_2arc;" & "ARC=" & oripts.X / div & "," & oripts.Y / div & "," & radiuss / div & "," & endsAng & "," & stArtAng & ";" & area & "Z=" & dHeight / div & ";")
        End If

    End Sub
    ''' <summary>
    ''' One-sided variant of the bay window: the main width is dtp(4), the projection depth is
    ''' dtp(1), and the end widenings use dtp(5) and dtp(3). The element shapes are bayWindow_3 and
    ''' bayWindow_3arc.
    ''' </summary>
    Private Sub AddLeftPc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double, ByVal wply As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        If dtp.Length < 11 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        Dim WallObj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid) ''获取墙体信息

        Dim remtPt As New PointDouble()
        Dim realNo As Integer = 1
        If TypeOf WallObj Is TextObjectBlock Then
            remtPt = New PointDouble(CType(WallObj, TextObjectBlock).X, CType(WallObj, TextObjectBlock).Y)
        End If
        Dim bayWidth As Integer ''偏移量
        ' The half-difference here uses dtp(4) as the outer width. For example, dtp(4) = 2400 and
        ' dtp(0) = 1800 give 300.
        bayWidth = (dtp(4) - dtp(0)) / 2

        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt(1) As PointDouble
            pt(0) = DoorPolyline.ps(0)
            pt(1) = DoorPolyline.ps(1)
            MinPointToX(pt)
            ' Same side test and swap as AddPc, so the third point ends up on the reference
            ' point's side.
            realNo = EnsurDirection(pt(0), pt(1), remtPt)
            If realNo = -1 Then '----确保第一个点是方向点
                Dim tmppt As PointDouble = pt(0)
                pt(0) = pt(1)
                pt(1) = tmppt
            End If
            Dim angs As Double = GetLineAngle(pt(1), pt(0))
            Dim ptMid As New PointDouble
            ptMid.X = (DoorPolyline.ps(1).X + DoorPolyline.ps(0).X) / 2
            ptMid.Y = (DoorPolyline.ps(1).Y + DoorPolyline.ps(0).Y) / 2
            Dim afterPts(2) As PointDouble
            ' The left end is widened by half of dtp(5) and the right end by half of dtp(3).
            afterPts(0).X = (ptMid.X - bayWidth) - dtp(4) / 2 - dtp(5) / 2
            afterPts(0).Y = ptMid.Y
            afterPts(1).X = (ptMid.X + bayWidth) + dtp(4) / 2 + dtp(3) / 2
            afterPts(1).Y = ptMid.Y
            afterPts(2).X = (ptMid.X)
            ' The set-out point is offset by dtp(1) here, not dtp(5) as in AddPc, because the
            ' parameter array for this type uses different positions.
            afterPts(2).Y = ptMid.Y + dtp(1)
            For i As Integer = 0 To afterPts.Length - 1
                Call RotatePoint(afterPts(i), angs, ptMid)
            Next
            ' BayData reorders the array to dtp(4) twice, dtp(0), dtp(3), dtp(5), dtp(2), dtp(1),
            ' then dtp(10) and dtp(6) to dtp(9), so each slot matches AddPc's meaning by position.
            Dim area As String = "BayData=" & dtp(4) / div & "," & dtp(4) / div & "," & dtp(0) / div & "," & dtp(3) / div & "," & dtp(5) / div & "," & dtp(2) / div & "," & dtp(1) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_3;PTS=" & afterPts(0).X / div & "," & afterPts(0).Y / div & "," & afterPts(1).X / div & "," & afterPts(1).Y / div & "," & afterPts(2).X / div & "," & afterPts(2).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        ElseIf TypeOf (gObject) Is CadLib.ArcBlock Then
            Dim oripts As PointDouble = GetOriginPtByMbr(gObject.DblMbr)
            Dim radiuss As Double = GetRadiusByMbr(gObject.DblMbr)
            Dim endsAng As Double = 360 - CType(gObject, ArcBlock).EndAng
            Dim stArtAng As Double = 360 - CType(gObject, ArcBlock).StartAng
            Dim area As String = "BayData=" & dtp(4) / div & "," & dtp(4) / div & "," & dtp(0) / div & "," & dtp(3) / div & "," & dtp(5) / div & "," & dtp(2) / div & "," & dtp(1) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_3arc;" & "ARC=" & oripts.X / div & "," & oripts.Y / div & "," & radiuss / div & "," & endsAng & "," & stArtAng & ";" & area & "Z=" & dHeight / div & ";")
        End If

    End Sub
    ''' <summary>
    ''' Same inputs, layout and BayData order as AddLeftPc; only the element shapes bayWindow_4 and
    ''' bayWindow_4arc differ.
    ''' </summary>
    Private Sub AddRightPc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double, ByVal wply As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        If dtp.Length < 11 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        Dim WallObj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid) ''获取墙体信息

        Dim remtPt As New PointDouble()
        Dim realNo As Integer = 1
        If TypeOf WallObj Is TextObjectBlock Then
            remtPt = New PointDouble(CType(WallObj, TextObjectBlock).X, CType(WallObj, TextObjectBlock).Y)
        End If
        Dim bayWidth As Integer ''偏移量
        ' The width difference again comes from dtp(4) and dtp(0), as in AddLeftPc.
        bayWidth = (dtp(4) - dtp(0)) / 2

        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt(1) As PointDouble
            pt(0) = DoorPolyline.ps(0)
            pt(1) = DoorPolyline.ps(1)
            MinPointToX(pt)
            ' A result of -1 from the side test swaps the ends before the rotation angle is taken.
            realNo = EnsurDirection(pt(0), pt(1), remtPt)
            If realNo = -1 Then '----确保第一个点是方向点
                Dim tmppt As PointDouble = pt(0)
                pt(0) = pt(1)
                pt(1) = tmppt
            End If
            Dim angs As Double = GetLineAngle(pt(1), pt(0))
            Dim ptMid As New PointDouble
            ptMid.X = (DoorPolyline.ps(1).X + DoorPolyline.ps(0).X) / 2
            ptMid.Y = (DoorPolyline.ps(1).Y + DoorPolyline.ps(0).Y) / 2
            Dim afterPts(2) As PointDouble
            ' The ends are widened by half of dtp(5) and half of dtp(3), with depth dtp(1), as in
            ' AddLeftPc.
            afterPts(0).X = (ptMid.X - bayWidth) - dtp(4) / 2 - dtp(5) / 2
            afterPts(0).Y = ptMid.Y
            afterPts(1).X = (ptMid.X + bayWidth) + dtp(4) / 2 + dtp(3) / 2
            afterPts(1).Y = ptMid.Y
            afterPts(2).X = (ptMid.X)
            afterPts(2).Y = ptMid.Y + dtp(1)
            For i As Integer = 0 To afterPts.Length - 1
                Call RotatePoint(afterPts(i), angs, ptMid)
            Next
            ' Same positional reorder as AddLeftPc, with dtp(10) in the eighth slot.
            Dim area As String = "BayData=" & dtp(4) / div & "," & dtp(4) / div & "," & dtp(0) / div & "," & dtp(3) / div & "," & dtp(5) / div & "," & dtp(2) / div & "," & dtp(1) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_4;PTS=" & afterPts(0).X / div & "," & afterPts(0).Y / div & "," & afterPts(1).X / div & "," & afterPts(1).Y / div & "," & afterPts(2).X / div & "," & afterPts(2).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        ElseIf TypeOf (gObject) Is CadLib.ArcBlock Then
            Dim oripts As PointDouble = GetOriginPtByMbr(gObject.DblMbr)
            Dim radiuss As Double = GetRadiusByMbr(gObject.DblMbr)
            Dim endsAng As Double = 360 - CType(gObject, ArcBlock).EndAng
            Dim stArtAng As Double = 360 - CType(gObject, ArcBlock).StartAng
            Dim area As String = "BayData=" & dtp(4) / div & "," & dtp(4) / div & "," & dtp(0) / div & "," & dtp(3) / div & "," & dtp(5) / div & "," & dtp(2) / div & "," & dtp(1) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_4arc;" & "ARC=" & oripts.X / div & "," & oripts.Y / div & "," & radiuss / div & "," & endsAng & "," & stArtAng & ";" & area & "Z=" & dHeight / div & ";")
        End If

    End Sub
    ''' <summary>
    ''' Trapezoid bay window: dtp(0) is the outer width, dtp(1) is subtracted for the offset, and
    ''' dtp(4) is the depth. Each end is widened by a fixed 50 plan units instead of a parameter.
    ''' </summary>
    Private Sub AddTrapePc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double, ByVal wply As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' The highest index read is dtp(9), so ten values are enough here.
        If dtp.Length < 10 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        Dim WallObj As GraphicsBlock

        Dim remtPt As New PointDouble()
        Dim realNo As Integer = 1

        WallObj = CadObj.GetObjValue(fno + 2, fid)
        If TypeOf WallObj Is TextObjectBlock Then
            remtPt = New PointDouble(CType(WallObj, TextObjectBlock).X, CType(WallObj, TextObjectBlock).Y)
        End If

        Dim bayWidth As Integer ''偏移量
        ' For example, dtp(0) = 3000 and dtp(1) = 2000 give bayWidth 500.
        bayWidth = (dtp(0) - dtp(1)) / 2
        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt(1) As PointDouble
            pt(0) = DoorPolyline.ps(0)
            pt(1) = DoorPolyline.ps(1)
            MinPointToX(pt)
            realNo = EnsurDirection(pt(0), pt(1), remtPt)
            If realNo = -1 Then '----确保第一个点是方向点
                Dim tmppt As PointDouble = pt(0)
                pt(0) = pt(1)
                pt(1) = tmppt
            End If
            Dim angs As Double = GetLineAngle(pt(1), pt(0))
            Dim ptMid As New PointDouble
            ptMid.X = (DoorPolyline.ps(1).X + DoorPolyline.ps(0).X) / 2
            ptMid.Y = (DoorPolyline.ps(1).Y + DoorPolyline.ps(0).Y) / 2
            Dim afterPts(2) As PointDouble
            ' With the midpoint at X = 0, bayWidth 500 and dtp(0) = 3000, the ends are at X =
            ' -2050 and X = 2050 before rotation.
            afterPts(0).X = (ptMid.X - bayWidth) - dtp(0) / 2 - 50
            afterPts(0).Y = ptMid.Y
            afterPts(1).X = (ptMid.X + bayWidth) + dtp(0) / 2 + 50
            afterPts(1).Y = ptMid.Y
            afterPts(2).X = (ptMid.X)
            afterPts(2).Y = ptMid.Y + dtp(4)
            For i As Integer = 0 To afterPts.Length - 1
                Call RotatePoint(afterPts(i), angs, ptMid)
            Next
            ' Two BayData slots hold the literal 0.1, which is not divided by div; every other
            ' slot is a parameter divided by div.
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(2) / div & "," & dtp(1) / div & "," & 0.1 & "," & 0.1 & "," & dtp(3) / div & "," & dtp(4) / div & "," & dtp(9) / div & "," & dtp(5) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_1;PTS=" & afterPts(0).X / div & "," & afterPts(0).Y / div & "," & afterPts(1).X / div & "," & afterPts(1).Y / div & "," & afterPts(2).X / div & "," & afterPts(2).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        ElseIf TypeOf (gObject) Is CadLib.ArcBlock Then
            Dim oripts As PointDouble = GetOriginPtByMbr(gObject.DblMbr)
            Dim radiuss As Double = GetRadiusByMbr(gObject.DblMbr)
            Dim endsAng As Double = 360 - CType(gObject, ArcBlock).EndAng
            Dim stArtAng As Double = 360 - CType(gObject, ArcBlock).StartAng
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(2) / div & "," & dtp(1) / div & "," & 0.1 & "," & 0.1 & "," & dtp(3) / div & "," & dtp(4) / div & "," & dtp(9) / div & "," & dtp(5) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & ";"
            ' The arc branch also uses shape bayWindow_1, but with an ARC key where the polyline
            ' branch has PTS.
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_1;" & "ARC=" & oripts.X / div & "," & oripts.Y / div & "," & radiuss / div & "," & endsAng & "," & stArtAng & ";" & area & "Z=" & dHeight / div & ";")
        End If

    End Sub
    ''' <summary>
    ''' Trapezoid variant with one side sized from the parameters: the left end is widened by half
    ''' of dtp(5), the right end by a fixed 50, and the depth is dtp(2). The shape sent is
    ''' bayWindow_3.
    ''' </summary>
    Private Sub AddTrapeLeftPc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double, ByVal wply As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' dtp(10) is read into BayData, so 11 values are required.
        If dtp.Length < 11 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        Dim WallObj As GraphicsBlock

        Dim remtPt As New PointDouble()
        Dim realNo As Integer = 1
        WallObj = CadObj.GetObjValue(fno + 2, fid) ''获取墙体信息
        If TypeOf WallObj Is TextObjectBlock Then
            remtPt = New PointDouble(CType(WallObj, TextObjectBlock).X, CType(WallObj, TextObjectBlock).Y)
        End If
        Dim bayWidth As Integer ''偏移量
        ' The same offset rule as AddTrapePc: half of dtp(0) minus dtp(1), rounded to an Integer.
        bayWidth = (dtp(0) - dtp(1)) / 2
        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt(1) As PointDouble
            pt(0) = DoorPolyline.ps(0)
            pt(1) = DoorPolyline.ps(1)
            MinPointToX(pt)
            ' The side test and swap work as in AddPc, so the rotation angle points the depth
            ' toward the reference point.
            realNo = EnsurDirection(pt(0), pt(1), remtPt)
            If realNo = -1 Then '----确保第一个点是方向点
                Dim tmppt As PointDouble = pt(0)
                pt(0) = pt(1)
                pt(1) = tmppt
            End If
            Dim angs As Double = GetLineAngle(pt(1), pt(0))
            Dim ptMid As New PointDouble
            ptMid.X = (DoorPolyline.ps(1).X + DoorPolyline.ps(0).X) / 2
            ptMid.Y = (DoorPolyline.ps(1).Y + DoorPolyline.ps(0).Y) / 2
            Dim afterPts(2) As PointDouble
            afterPts(0).X = (ptMid.X - bayWidth) - dtp(0) / 2 - dtp(5) / 2
            afterPts(0).Y = ptMid.Y
            afterPts(1).X = (ptMid.X + bayWidth) + dtp(0) / 2 + 50
            afterPts(1).Y = ptMid.Y
            afterPts(2).X = (ptMid.X)
            afterPts(2).Y = ptMid.Y + dtp(2)
            For i As Integer = 0 To afterPts.Length - 1
                Call RotatePoint(afterPts(i), angs, ptMid)
            Next
            ' The fourth BayData slot is the literal 0.1, matching the fixed 50 on that side;
            ' dtp(5) fills the fifth slot.
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(4) / div & "," & dtp(1) / div & "," & 0.1 & "," & dtp(5) / div & "," & dtp(3) / div & "," & dtp(2) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_3;PTS=" & afterPts(0).X / div & "," & afterPts(0).Y / div & "," & afterPts(1).X / div & "," & afterPts(1).Y / div & "," & afterPts(2).X / div & "," & afterPts(2).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        ElseIf TypeOf (gObject) Is CadLib.ArcBlock Then
            Dim oripts As PointDouble = GetOriginPtByMbr(gObject.DblMbr)
            Dim radiuss As Double = GetRadiusByMbr(gObject.DblMbr)
            Dim endsAng As Double = 360 - CType(gObject, ArcBlock).EndAng
            Dim stArtAng As Double = 360 - CType(gObject, ArcBlock).StartAng
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(4) / div & "," & dtp(1) / div & "," & 0.1 & "," & dtp(5) / div & "," & dtp(3) / div & "," & dtp(2) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_3;" & "ARC=" & oripts.X / div & "," & oripts.Y / div & "," & radiuss / div & "," & endsAng & "," & stArtAng & ";" & area & "Z=" & dHeight / div & ";")
        End If

    End Sub
    ''' <summary>
    ''' Mirror of AddTrapeLeftPc: the left end gets a fixed 50 and the right end half of dtp(4),
    ''' with depth dtp(2). The shape sent is bayWindow_4.
    ''' </summary>
    Private Sub AddTrapeRightPc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double, ByVal wply As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' Indexes up to dtp(10) are read, so at least 11 values are required.
        If dtp.Length < 11 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        Dim WallObj As GraphicsBlock

        Dim remtPt As New PointDouble()
        Dim realNo As Integer = 1

        WallObj = CadObj.GetObjValue(fno + 2, fid)
        If TypeOf WallObj Is TextObjectBlock Then
            remtPt = New PointDouble(CType(WallObj, TextObjectBlock).X, CType(WallObj, TextObjectBlock).Y)
        End If
        Dim bayWidth As Integer ''偏移量
        ' Offset is half of dtp(0) minus dtp(1), as in the other trapezoid variants.
        bayWidth = (dtp(0) - dtp(1)) / 2
        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt(1) As PointDouble
            pt(0) = DoorPolyline.ps(0)
            pt(1) = DoorPolyline.ps(1)
            MinPointToX(pt)
            realNo = EnsurDirection(pt(0), pt(1), remtPt)
            If realNo = -1 Then '----确保第一个点是方向点
                Dim tmppt As PointDouble = pt(0)
                pt(0) = pt(1)
                pt(1) = tmppt
            End If
            Dim angs As Double = GetLineAngle(pt(1), pt(0))
            Dim ptMid As New PointDouble
            ptMid.X = (DoorPolyline.ps(1).X + DoorPolyline.ps(0).X) / 2
            ptMid.Y = (DoorPolyline.ps(1).Y + DoorPolyline.ps(0).Y) / 2
            Dim afterPts(2) As PointDouble
            afterPts(0).X = (ptMid.X - bayWidth) - dtp(0) / 2 - 50
            afterPts(0).Y = ptMid.Y
            ' Only the right end here takes its widening from a parameter, half of dtp(4).
            afterPts(1).X = (ptMid.X + bayWidth) + dtp(0) / 2 + dtp(4) / 2
            afterPts(1).Y = ptMid.Y
            afterPts(2).X = (ptMid.X)
            afterPts(2).Y = ptMid.Y + dtp(2)
            For i As Integer = 0 To afterPts.Length - 1
                Call RotatePoint(afterPts(i), angs, ptMid)
            Next
            ' Compared with AddTrapeLeftPc, the 0.1 literal moves to the fifth slot and dtp(4)
            ' fills the fourth, following the side that has the fixed extension.
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(5) / div & "," & dtp(1) / div & "," & dtp(4) / div & "," & 0.1 & "," & dtp(3) / div & "," & dtp(2) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_4;PTS=" & afterPts(0).X / div & "," & afterPts(0).Y / div & "," & afterPts(1).X / div & "," & afterPts(1).Y / div & "," & afterPts(2).X / div & "," & afterPts(2).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        ElseIf TypeOf (gObject) Is CadLib.ArcBlock Then
            Dim oripts As PointDouble = GetOriginPtByMbr(gObject.DblMbr)
            Dim radiuss As Double = GetRadiusByMbr(gObject.DblMbr)
            Dim endsAng As Double = 360 - CType(gObject, ArcBlock).EndAng
            Dim stArtAng As Double = 360 - CType(gObject, ArcBlock).StartAng
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(5) / div & "," & dtp(1) / div & "," & dtp(4) / div & "," & 0.1 & "," & dtp(3) / div & "," & dtp(2) / div & "," & dtp(10) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_4;" & "ARC=" & oripts.X / div & "," & oripts.Y / div & "," & radiuss / div & "," & endsAng & "," & stArtAng & ";" & area & "Z=" & dHeight / div & ";")
        End If

    End Sub
    ''' <summary>
    ''' Trapezoid variant sized from parameters on both sides: the left end uses half of dtp(6), the
    ''' right end half of dtp(4), and the depth is dtp(2). The shape sent is bayWindow_2.
    ''' </summary>
    Private Sub AddTrapeDoublePc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double, ByVal wply As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' dtp(11) is read, so this type needs at least 12 values, one more than the one-sided
        ' variants.
        If dtp.Length < 12 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        Dim WallObj As GraphicsBlock

        Dim remtPt As New PointDouble()
        Dim realNo As Integer = 1

        WallObj = CadObj.GetObjValue(fno + 2, fid)
        If TypeOf WallObj Is TextObjectBlock Then
            remtPt = New PointDouble(CType(WallObj, TextObjectBlock).X, CType(WallObj, TextObjectBlock).Y)
        End If

        Dim bayWidth As Integer ''偏移量
        ' The offset is half of dtp(0) minus dtp(1), as in the other trapezoid routines.
        bayWidth = (dtp(0) - dtp(1)) / 2
        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt(1) As PointDouble
            pt(0) = DoorPolyline.ps(0)
            pt(1) = DoorPolyline.ps(1)
            MinPointToX(pt)
            ' A result of -1 from the side test swaps the ends, so the set-out point lands on the
            ' reference side after rotation.
            realNo = EnsurDirection(pt(0), pt(1), remtPt)
            If realNo = -1 Then '----确保第一个点是方向点
                Dim tmppt As PointDouble = pt(0)
                pt(0) = pt(1)
                pt(1) = tmppt
            End If
            Dim angs As Double = GetLineAngle(pt(1), pt(0))
            Dim ptMid As New PointDouble
            ptMid.X = (DoorPolyline.ps(1).X + DoorPolyline.ps(0).X) / 2
            ptMid.Y = (DoorPolyline.ps(1).Y + DoorPolyline.ps(0).Y) / 2
            Dim afterPts(2) As PointDouble
            ' Example: midpoint X 0, bayWidth 500, dtp(0) = 3000, dtp(6) = 200 and dtp(4) = 100
            ' give ends at X = -2100 and X = 2050.
            afterPts(0).X = (ptMid.X - bayWidth) - dtp(0) / 2 - dtp(6) / 2
            afterPts(0).Y = ptMid.Y
            afterPts(1).X = (ptMid.X + bayWidth) + dtp(0) / 2 + dtp(4) / 2
            afterPts(1).Y = ptMid.Y
            afterPts(2).X = (ptMid.X)
            afterPts(2).Y = ptMid.Y + dtp(2)
            For i As Integer = 0 To afterPts.Length - 1
                Call RotatePoint(afterPts(i), angs, ptMid)
            Next
            ' All twelve BayData slots come from parameters, with dtp(11) in the eighth slot where
            ' the other variants put dtp(10) or dtp(9).
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(5) / div & "," & dtp(1) / div & "," & dtp(4) / div & "," & dtp(6) / div & "," & dtp(3) / div & "," & dtp(2) / div & "," & dtp(11) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & "," & dtp(10) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_2;PTS=" & afterPts(0).X / div & "," & afterPts(0).Y / div & "," & afterPts(1).X / div & "," & afterPts(1).Y / div & "," & afterPts(2).X / div & "," & afterPts(2).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        ElseIf TypeOf (gObject) Is CadLib.ArcBlock Then
            Dim oripts As PointDouble = GetOriginPtByMbr(gObject.DblMbr)
            Dim radiuss As Double = GetRadiusByMbr(gObject.DblMbr)
            Dim endsAng As Double = 360 - CType(gObject, ArcBlock).EndAng
            Dim stArtAng As Double = 360 - CType(gObject, ArcBlock).StartAng
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(5) / div & "," & dtp(1) / div & "," & dtp(4) / div & "," & dtp(6) / div & "," & dtp(3) / div & "," & dtp(2) / div & "," & dtp(11) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & "," & dtp(10) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_2;" & "ARC=" & oripts.X / div & "," & oripts.Y / div & "," & radiuss / div & "," & endsAng & "," & stArtAng & ";" & area & "Z=" & dHeight / div & ";")
        End If

    End Sub
    ''' <summary>
    ''' Corner bay window built directly from a polyline of at least three vertices. Only polylines
    ''' produce an element; any other object type is passed over without output.
    ''' </summary>
    Private Sub AddConnerPc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' Indexes up to dtp(9) are read for BayData, so ten values are required.
        If dtp.Length < 10 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        Dim line3dno As Integer = LayerObjectClass.Swalefno(fno, WallClass.MFno)


        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt() As PointDouble = DoorPolyline.ps
            ' Vertices 0, 1 and 2 are all read below, so polylines with fewer than three vertices
            ' are rejected.
            If pt.Length < 3 Then Exit Sub
            ' In this variant the fourth and fifth BayData slots hold dtp(4) then dtp(3); the
            ' other corner variants keep them in array order.
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(1) / div & "," & dtp(2) / div & "," & dtp(4) / div & "," & dtp(3) / div & "," & dtp(5) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            ' The points are sent in the order vertex 1, vertex 2, vertex 0, so the receiving
            ' shape gets the middle vertex first.
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_1turn;PTS=" & pt(1).X / div & "," & pt(1).Y / div & "," & pt(2).X / div & "," & pt(2).Y / div & "," & pt(0).X / div & "," & pt(0).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        End If
    End Sub
    ''' <summary>
    ''' Corner variant with shape bayWindow_3turn, sending the same vertex order as AddConnerPc with
    ''' BayData in plain array order dtp(0) to dtp(9).
    ''' </summary>
    Private Sub AddConnerLeftPc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' Needs at least ten parameters, because dtp(9) is the last one read.
        If dtp.Length < 10 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        Dim line3dno As Integer = LayerObjectClass.Swalefno(fno, WallClass.MFno)


        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt() As PointDouble = DoorPolyline.ps
            ' Three vertices are required, since pt(2) is read for the point list.
            If pt.Length < 3 Then Exit Sub
            ' BayData lists dtp(0) to dtp(9) in array order.
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(1) / div & "," & dtp(2) / div & "," & dtp(3) / div & "," & dtp(4) / div & "," & dtp(5) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_3turn;PTS=" & pt(1).X / div & "," & pt(1).Y / div & "," & pt(2).X / div & "," & pt(2).Y / div & "," & pt(0).X / div & "," & pt(0).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        End If
    End Sub
    ''' <summary>
    ''' Corner variant with shape bayWindow_4turn; its checks, vertex order and BayData match
    ''' AddConnerLeftPc.
    ''' </summary>
    Private Sub AddConnerRightPc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' Ten parameters at least, for dtp(0) to dtp(9).
        If dtp.Length < 10 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        Dim line3dno As Integer = LayerObjectClass.Swalefno(fno, WallClass.MFno)


        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt() As PointDouble = DoorPolyline.ps
            ' A polyline with fewer than three vertices produces no element.
            If pt.Length < 3 Then Exit Sub
            ' BayData lists the ten values in array order, as in AddConnerLeftPc.
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(1) / div & "," & dtp(2) / div & "," & dtp(3) / div & "," & dtp(4) / div & "," & dtp(5) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_4turn;PTS=" & pt(1).X / div & "," & pt(1).Y / div & "," & pt(2).X / div & "," & pt(2).Y / div & "," & pt(0).X / div & "," & pt(0).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        End If
    End Sub
    ''' <summary>
    ''' Corner variant with shape bayWindow_2turn; its checks, vertex order and BayData match
    ''' AddConnerLeftPc.
    ''' </summary>
    Private Sub AddConnerDoublePc(ByVal fno As Integer, ByVal fid As Integer, ByVal dHeight As Double)
        Dim objRec As New GraphyRec
        Dim Doorobj As GraphicsBlock = CadObj.GetObjValue(fno, fid, objRec)
        Dim dtp() As Integer = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(objRec.type), dtp)
        ' Ten parameters at least, because BayData reads up to dtp(9).
        If dtp.Length < 10 Then Exit Sub
        Dim gObject As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        Dim line3dno As Integer = LayerObjectClass.Swalefno(fno, WallClass.MFno)


        If TypeOf (gObject) Is CadLib.PolyLineBlock Then
            Dim DoorPolyline As CadLib.PolyLineBlock = CType(gObject, CadLib.PolyLineBlock)
            Dim pt() As PointDouble = DoorPolyline.ps
            ' At least three vertices are needed for the point list of vertex 1, vertex 2, vertex
            ' 0.
            If pt.Length < 3 Then Exit Sub
            ' BayData lists the ten values in array order.
            Dim area As String = "BayData=" & dtp(0) / div & "," & dtp(1) / div & "," & dtp(2) / div & "," & dtp(3) / div & "," & dtp(4) / div & "," & dtp(5) / div & "," & dtp(6) / div & "," & dtp(7) / div & "," & dtp(8) / div & "," & dtp(9) / div & ";"
            Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & Doorobj.PenCode & ";T=IfcWindow;CT=bayWindow_2turn;PTS=" & pt(1).X / div & "," & pt(1).Y / div & "," & pt(2).X / div & "," & pt(2).Y / div & "," & pt(0).X / div & "," & pt(0).Y / div & ";" & area & "Z=" & dHeight / div & ";")
        End If
    End Sub

    ''' <summary>
    ''' Builds two flat polygons from two point lists, one at height top and one at Dheight. Each
    ''' ring runs through pts backwards and pts1 forwards, so the two lists join end to end into one
    ''' closed outline.
    ''' </summary>
    Private Sub addArc3D(ByVal pts As PointDouble(), ByVal pts1 As PointDouble(), ByVal top As Double, ByVal Dheight As Double)
        Dim vPts() As Double = Nothing
        Dim i As Integer
        For i = pts.Length - 1 To 0 Step -1
            If vPts Is Nothing Then
                ' The first point creates a three-slot array; ReDim to upper bound 2 gives three
                ' elements.
                ReDim vPts(2)
            Else
                ' Raising the upper bound to Length + 2 adds three slots per point. For example,
                ' length 3 becomes 6, and Preserve keeps the values already written.
                ReDim Preserve vPts(vPts.Length + 2)
            End If
            vPts(vPts.Length - 3) = pts(i).X
            ' Each vertex is stored as (X, height, Y), so the height goes in the middle coordinate
            ' and the plan Y goes last.
            vPts(vPts.Length - 2) = top
            vPts(vPts.Length - 1) = pts(i).Y
        Next
        For i = 0 To pts1.Length - 1
            If vPts Is Nothing Then
                ReDim vPts(2)
            Else
                ReDim Preserve vPts(vPts.Length + 2)
            End If
            vPts(vPts.Length - 3) = pts1(i).X
            vPts(vPts.Length - 2) = top
            vPts(vPts.Length - 1) = pts1(i).Y
        Next
        ' vPts is reset to Nothing after the first polygon, so the second ring starts from an
        ' empty array, not appended to the first.
        Cad3D.AddPolygon(vPts, 2, False)
        vPts = Nothing
        For i = 0 To pts1.Length - 1
            If vPts Is Nothing Then
                ReDim vPts(2)
            Else
                ReDim Preserve vPts(vPts.Length + 2)
            End If
            ' The bottom ring visits pts1 first and then pts in reverse; this is the same cyclic
            ' order as the top ring, starting from a different vertex.
            vPts(vPts.Length - 3) = pts1(i).X
            vPts(vPts.Length - 2) = Dheight
            vPts(vPts.Length - 1) = pts1(i).Y
        Next
        For i = pts.Length - 1 To 0 Step -1
            If vPts Is Nothing Then
                ReDim vPts(2)
            Else
                ReDim Preserve vPts(vPts.Length + 2)
            End If
            vPts(vPts.Length - 3) = pts(i).X
            vPts(vPts.Length - 2) = Dheight
            vPts(vPts.Length - 1) = pts(i).Y
        Next
        Cad3D.AddPolygon(vPts, 2, False)
    End Sub
    ''' <summary>
    ''' Returns 1 or -1 depending on which side of the line linePt1–linePt2 the point lineOut lies
    ''' on. It compares the direction from linePt1 to lineOut with the line's direction and the
    ''' reversed direction.
    ''' </summary>
    Public Function EnsurDirection(ByVal linePt1 As PointDouble, linePt2 As PointDouble, ByVal lineOut As PointDouble) As Integer
        Dim ptAngle As Double = GetLineAngle(linePt1, linePt2)
        Dim ptAngle1 As Double
        Dim outPtAngle As Double = GetLineAngle(linePt2, linePt1)
        ptAngle1 = GetLineAngle(lineOut, linePt1)
        ' The two branches cover the line's direction lying above or below its reverse. When the
        ' reverse differs by 180°, both give 1 exactly when ptAngle1 falls in the half turn just
        ' below ptAngle. For example, with ptAngle 90, a reference angle of 45 returns 1 and 180
        ' returns -1.
        If outPtAngle < ptAngle Then
            If ptAngle1 > outPtAngle And ptAngle1 < ptAngle Then
                Return 1
            Else
                Return -1
            End If
        Else
            If ptAngle1 > ptAngle And ptAngle1 < outPtAngle Then
                Return -1
            Else
                Return 1
            End If
        End If
    End Function
    ''' <summary>
    ''' Overload for arcs: returns 1 when outPt is farther from originpt than radius, and -1 when it
    ''' is closer or exactly on the circle. For example, radius 5000 and distance 5200 give 1.
    ''' </summary>
    Public Function EnsurDirection(ByVal originpt As PointDouble, radius As Double, ByVal outPt As PointDouble) As Integer
        Dim radiusOut As Double = CalcDistance(outPt, originpt)
        If radiusOut > radius Then
            Return 1
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Looks for the wall on layer wfno whose first segment contains both given points. It returns
    ''' True and sets wfid for the first match, or False with wfid unchanged.
    ''' </summary>
    Private Function GetLineToWallfid(pt0 As PointDouble, pt1 As PointDouble, wfno As Integer, ByRef wfid As Integer) As Boolean
        '------------获取墙的FID
        Dim mbr As New MBRVar()
        Dim pts(1) As PointDouble
        pts(0) = pt0
        pts(1) = pt1
        ' The bounding rectangle of the two points limits the layer query to walls near the
        ' opening.
        LayerObjectClass.GetMbrValue(pts, mbr)
        Dim objid() As Integer = Nothing
        CadObj.GetLayerObj(wfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, objid, True)
        ' No objects in the rectangle means no wall; wfid is left as the caller passed it.
        If objid Is Nothing Then Return False
        For i As Integer = 0 To objid.Length - 1
            Dim wallObj As GraphicsBlock = CadObj.GetObjValue(wfno, objid(i))
            If wallObj Is Nothing Then Continue For
            If TypeOf wallObj Is PolyLineBlock Then
                ' Only the first two vertices of each wall polyline are tested, and both points
                ' must lie on that one segment. Walls that are not polylines are skipped.
                If IsOnSect(pt0, CType(wallObj, PolyLineBlock).ps(0), CType(wallObj, PolyLineBlock).ps(1)) And IsOnSect(pt1, CType(wallObj, PolyLineBlock).ps(0), CType(wallObj, PolyLineBlock).ps(1)) Then
                    wfid = objid(i)
                    Return True
                End If

            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Converts an arc length to degrees as length × 360 / (2πR), the same conversion AddDMLC and
    ''' AddSMLC write inline with π as 3.141592. For example, 1000 on a radius of 5000 gives about
    ''' 11.46°. A zero radius divides by zero in Double arithmetic and gives Infinity, or NaN when
    ''' the length is also zero.
    ''' </summary>
    Private Function GetArcAngleByLength(ByVal Radius As Double, ByVal Length As Integer) As Double
        Return (Length * 360) / (2 * Radius * Math.PI)
    End Function
End Class
