' Turns a pole feature, fetched by feature number and id from PubModule.CadObj, into 3D output
' through PubModule.Cad3D. CPTView runs the base view and then calls AddData only when SetCptColor
' returns False. AddData reads the pole's up/down and default heights and builds one
' semicolon-separated key=value record holding id, pen, height, base level and outline. It hands
' that record to AddBuildingElement. AddData1 takes a different route and adds solids directly:
' extruded outlines, cylinders or pairs of cubes, chosen by the graphy type that gr.type maps to.
Imports CadLib
Imports Cad3DLib
Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Shared by every PoleClass instance and writable from outside; YXClass declares its own
    ''' separate MFno.
    ''' </summary>
    Public Shared MFno As Integer = 101

    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)

        ' A True result from SetCptColor skips AddData, so no building element is added for that
        ' pole.
        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub
    Private Sub AddData1(ByVal fno As Integer, ByVal fid As Integer)
        Dim gr As New CadLib.GraphyRec
        Dim temp As GraphicsBlock = PubModule.CadObj.GetObjValue(fno, fid, gr)
        If temp Is Nothing Then Exit Sub
        Dim pt1 = New CadLib.PointDouble(), pt0 = New CadLib.PointDouble()
        Dim gtype As Integer
        Dim zgd As Double, zgr As Double, zbr As Double
        ' GetWallInfo fills zgr, zbr, zgd, pt0 and pt1 by reference; every later branch reads
        ' these levels rather than the pole's own height data.
        GetWallInfo(fno, fid, floorNum, zgr, zbr, zgd, pt0, pt1)


        Dim mapSz() As Integer = Nothing
        GetMapInfoById(Func.DBOperationClass.GetPubId(gr.type), mapSz)
        ' A type with no map info produces no solid, even in branches that never read mapSz.
        If mapSz Is Nothing Then Exit Sub
        gtype = Func.DBOperationClass.GetGraphytypeByType(gr.type)
        Select Case gtype
            Case 1, 6, 79
                Dim grphy As PolyLineBlock
                grphy = temp
                ' Each solid branch requires zgr and zbr to be equal and otherwise adds nothing.
                ' The outline is extruded between floorHeight + zgr and floorHeight + zgd.
                If zgr <> zbr Then Exit Sub
                Dim un As New UnionBlock
                PolyToUnion(grphy, un)
                PubModule.Cad3D.AddCustomOnY(un, floorHeight + zgr, floorHeight + zgd)
            Case 2, 72, 80
                Dim grphy As EllipseBlock
                grphy = temp
                Dim pt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(grphy.DblMbr)
                Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(grphy.DblMbr)
                If zgr <> zbr Then Exit Sub
                Dim gd As Double
                ' The height runs from zgd up to zgr, for example zgr 3000 and zgd 0 give a
                ' 3000-high cylinder whose base sits at floorHeight.
                gd = zgr - zgd

                PubModule.Cad3D.AddCylinder(pt.X, pt.Y, radius, gd, floorHeight + zgd)
            Case 3, 73, 81
                Dim grphy As PolyLineBlock
                grphy = temp
                If zgr <> zbr Then Exit Sub
                Dim gd As Double
                gd = zgr - zgd
                Dim xx As Double, yy As Double
                ' Each cube's ends are the midpoints of two opposite edges, for example
                ' ps(2)=(0,0) and ps(3)=(0,400) give (0,200). This branch needs at least eight
                ' points, and the first cube uses mapSz(1) as its width.
                xx = 0.5 * (grphy.ps(2).X + grphy.ps(3).X)
                yy = 0.5 * (grphy.ps(2).Y + grphy.ps(3).Y)
                Dim xx1 As Double, yy1 As Double
                xx1 = 0.5 * (grphy.ps(1).X + grphy.ps(4).X)
                yy1 = 0.5 * (grphy.ps(1).Y + grphy.ps(4).Y)
                ' CInt rounds the height to a whole number, using banker's rounding on .5.
                PubModule.Cad3D.AddCube(xx, yy, xx1, yy1, mapSz(1), CInt(gd), floorHeight + zgd)
                Dim xx2 As Double, yy2 As Double
                xx2 = 0.5 * (grphy.ps(0).X + grphy.ps(7).X)
                yy2 = 0.5 * (grphy.ps(0).Y + grphy.ps(7).Y)
                Dim xx3 As Double, yy3 As Double
                xx3 = 0.5 * (grphy.ps(5).X + grphy.ps(6).X)
                yy3 = 0.5 * (grphy.ps(5).Y + grphy.ps(6).Y)
                PubModule.Cad3D.AddCube(xx2, yy2, xx3, yy3, mapSz(3), CInt(gd), floorHeight + zgd)
            Case 4, 74, 82
                Dim grphy As PolyLineBlock
                grphy = temp
                If zgr <> zbr Then Exit Sub
                Dim gd As Double
                gd = zgr - zgd
                Dim xx As Double, yy As Double
                xx = 0.5 * (grphy.ps(2).X + grphy.ps(3).X)
                yy = 0.5 * (grphy.ps(2).Y + grphy.ps(3).Y)
                Dim xx1 As Double, yy1 As Double
                ' This shape reads up to ps(11), so the polyline must have at least twelve points.
                ' Its two cubes take widths mapSz(1) and mapSz(4).
                xx1 = 0.5 * (grphy.ps(8).X + grphy.ps(9).X)
                yy1 = 0.5 * (grphy.ps(8).Y + grphy.ps(9).Y)
                PubModule.Cad3D.AddCube(xx, yy, xx1, yy1, mapSz(1), CInt(gd), floorHeight + zgd)
                Dim xx2 As Double, yy2 As Double
                xx2 = 0.5 * (grphy.ps(0).X + grphy.ps(11).X)
                yy2 = 0.5 * (grphy.ps(0).Y + grphy.ps(11).Y)
                Dim xx3 As Double, yy3 As Double
                xx3 = 0.5 * (grphy.ps(5).X + grphy.ps(6).X)
                yy3 = 0.5 * (grphy.ps(5).Y + grphy.ps(6).Y)
                PubModule.Cad3D.AddCube(xx2, yy2, xx3, yy3, mapSz(4), CInt(gd), floorHeight + zgd)
            Case 5, 75, 83
                Dim grphy As PolyLineBlock
                grphy = temp
                If zgr <> zbr Then Exit Sub
                Dim gd As Double
                gd = zgr - zgd
                Dim pts As PointDouble
                ' The crossing point of lines ps(0)-ps(5) and ps(2)-ps(3) stands in for a missing
                ' vertex, so each of the two cubes ends halfway between a real point and that
                ' crossing.
                pts = Func.ComponentMath.GetTowLineIntersecPt(grphy.ps(0), grphy.ps(5), grphy.ps(2), grphy.ps(3))
                Dim xx As Double, yy As Double
                xx = 0.5 * (grphy.ps(2).X + grphy.ps(1).X)
                yy = 0.5 * (grphy.ps(2).Y + grphy.ps(1).Y)
                Dim xx1 As Double, yy1 As Double
                xx1 = 0.5 * (grphy.ps(0).X + pts.X)
                yy1 = 0.5 * (grphy.ps(0).Y + pts.Y)
                PubModule.Cad3D.AddCube(xx, yy, xx1, yy1, mapSz(2), CInt(gd), floorHeight + zgd)
                xx = 0.5 * (grphy.ps(5).X + pts.X)
                yy = 0.5 * (grphy.ps(5).Y + pts.Y)
                xx1 = 0.5 * (grphy.ps(3).X + grphy.ps(4).X)
                yy1 = 0.5 * (grphy.ps(3).Y + grphy.ps(4).Y)
                PubModule.Cad3D.AddCube(xx, yy, xx1, yy1, mapSz(3), CInt(gd), floorHeight + zgd)
            ' Types 8, 77 and 0 fall into empty cases and add nothing.
            Case 8, 77 '长方体
            Case (0)
            Case Else
                Dim gd As Double
                gd = zgr - zgd
                ' Any other type is drawn only if it is a UnionBlock with at least one member,
                ' extruded like the first case.
                If TypeOf temp Is UnionBlock Then
                    Dim bl As UnionBlock = CType(temp, UnionBlock)
                    If Not bl Is Nothing Then
                        If bl.data.Count = 0 Then Exit Sub
                        PubModule.Cad3D.AddCustomOnY(bl, floorHeight + zgr, floorHeight + zgd)
                    End If
                End If
        End Select
    End Sub
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim gr As New CadLib.GraphyRec
        Dim temp As GraphicsBlock = PubModule.CadObj.GetObjValue(fno, fid, gr)
        If temp Is Nothing Then Exit Sub

        Dim Hudpole As Integer
        Dim UpDown = 0
        Dim defaultHeight = 0
        Func.MemoryProperDataClass.GetPoleUDHeight(PubModule.CadObj,
                                               fno, fid, curfloorHeight, UpDown, defaultHeight)
        ' Hudpole is the pole's span above its default level, for example UpDown 3000 and
        ' defaultHeight 500 give 2500.
        Hudpole = UpDown - defaultHeight
        Dim mapSz() As Integer = Nothing
        Func.MemoryProperDataClass.GetMapInfoSize(Func.MemoryProperDataClass.GetPubId(gr.type), mapSz)
        If mapSz Is Nothing Then Exit Sub
        Dim strData As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & temp.PenCode & ";"
        ' The backslash is integer division, so H and Z lose any fraction. Point coordinates below
        ' use "/" and keep theirs.
        Dim strdataH As String = "H=" & (Hudpole) \ div & ";"
        Dim strData1 As String = "Z=" & (floorHeight + defaultHeight) \ div & ";"
        ' Which geometry key is written depends on the graphy type that gr.type maps to.
        Dim gtype = Func.MemoryProperDataClass.GetGraphyType(gr.type)

        Select Case gtype
            Case 1, 6, 79
                Dim grphy As PolyLineBlock
                grphy = temp
                Dim strpts As String = "PTS="
                ' Points are written as one flat comma list closed by a semicolon, for example
                ' (10,20),(30,40) with div 10 give "PTS=1,2,3,4;". An empty ps leaves "PTS=" with
                ' no closing semicolon.
                For i = 0 To grphy.ps.Length - 1
                    strpts = strpts & grphy.ps(i).X / div & "," & grphy.ps(i).Y / div
                    If i = grphy.ps.Length - 1 Then
                        strpts = strpts & ";"
                    Else
                        strpts = strpts & ","
                    End If
                Next
                PubModule.Cad3D.AddBuildingElement(strData & "T=IfcColumn;CT=SundryEx;" & strdataH & strData1 & strpts)
            Case 2, 72, 80
                Dim grphy As EllipseBlock
                grphy = temp
                Dim pt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(grphy.DblMbr)
                Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(grphy.DblMbr)
                ' Centre and radius come from the ellipse's bounding box and are scaled by div.
                ' The trailing 0 and 350 pass through as written.
                Dim cirdata As String = "ARC=" & pt.X / div & "," & pt.Y / div & "," &
                                      radius / div & ", 0, 350;"
                PubModule.Cad3D.AddBuildingElement(strData & "T=IfcColumn;CT=SundryEx;" & strdataH & strData1 & cirdata)
            ' Cases 3, 4 and 5 write the same full point list as case 1; their different type
            ' numbers do not change the record here.
            Case 3, 73, 81
                Dim grphy As PolyLineBlock
                grphy = temp
                Dim strpts As String = "PTS="
                For i = 0 To grphy.ps.Length - 1
                    strpts = strpts & grphy.ps(i).X / div & "," & grphy.ps(i).Y / div
                    If i = grphy.ps.Length - 1 Then
                        strpts = strpts & ";"
                    Else
                        strpts = strpts & ","
                    End If
                Next
                PubModule.Cad3D.AddBuildingElement(strData & "T=IfcColumn;CT=SundryEx;" & strdataH & strData1 & strpts)
            Case 4, 74, 82
                Dim grphy As PolyLineBlock
                grphy = temp
                Dim strpts As String = "PTS="
                For i = 0 To grphy.ps.Length - 1
                    strpts = strpts & grphy.ps(i).X / div & "," & grphy.ps(i).Y / div
                    If i = grphy.ps.Length - 1 Then
                        strpts = strpts & ";"
                    Else
                        strpts = strpts & ","
                    End If
                Next
                PubModule.Cad3D.AddBuildingElement(strData & "T=IfcColumn;CT=SundryEx;" & strdataH & strData1 & strpts)
            Case 5, 75, 83
                Dim grphy As PolyLineBlock
                grphy = temp
                Dim strpts As String = "PTS="
                For i = 0 To grphy.ps.Length - 1
                    strpts = strpts & grphy.ps(i).X / div & "," & grphy.ps(i).Y / div
                    If i = grphy.ps.Length - 1 Then
                        strpts = strpts & ";"
                    Else
                        strpts = strpts & ","
                    End If
                Next
                PubModule.Cad3D.AddBuildingElement(strData & "T=IfcColumn;CT=SundryEx;" & strdataH & strData1 & strpts)
            Case 8, 77 '长方体
            Case (0)
            Case Else
                If TypeOf temp Is UnionBlock Then
                    Dim bl As UnionBlock = CType(temp, UnionBlock)
                    If Not bl Is Nothing Then
                        If bl.data.Count = 0 Then Exit Sub
                        ' GetunionData supplies the whole geometry part of the record for union
                        ' shapes.
                        Dim strpts As String = GetunionData(bl)
                        PubModule.Cad3D.AddBuildingElement(strData & "T=IfcColumn;CT=SundryEx;" & strdataH & strData1 & strpts)
                    End If
                End If
        End Select
    End Sub

End Class
