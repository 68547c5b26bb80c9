' Builds 3D geometry for a beam whose cross-section is a stepped, tapered outline taken from a
' five-value integer size array. CPTView runs the base view and then calls AddData only when
' SetCptColor returns False. AddData gets the block, its elevations through GetBG and the size
' array through GetMapInfoById. It then packs identity, pen code, the polyline's end points, the
' section outline and the base elevation into one semicolon-separated key=value string for
' Cad3D.AddBuildingElement. The Add*MianZhuiXing methods emit single four-corner faces through
' Cad3D.AddPolygon and read the height field, which AddData passes to GetBG.
Imports CadLib
Imports Cad3DLib
Imports Func
Imports System.Math
Imports System.io
Imports System.Drawing.Color
Imports CadLib.Constant
Imports CadLib.BaseDefine


Partial Public Class TTJClass
    Inherits CPT3D.BaseGraphy

    ''' <summary>
    ''' Elevation of the top of the section. AddData and every face method subtract the size bands
    ''' from it, so the section hangs down from this value.
    ''' </summary>
    Dim height As Double
    Dim height1 As Double
    Dim pt0 As CadLib.PointDouble = New CadLib.PointDouble
    Dim pt1 As CadLib.PointDouble = New CadLib.PointDouble()

    Public Shared MFno As Integer = 801

    ''' <summary>
    ''' If SetCptColor returns True, nothing is added to the 3D model for this record; only the base
    ''' view has run.
    ''' </summary>
    Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)

        If Not SetCptColor(fno, fid) Then

            AddData(fno, fid)

        End If

    End Sub

    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim TT As GraphyRec = New GraphyRec
        ' TT is filled alongside the block. Its type is used later to look up the section sizes
        ' and the graph type.
        Dim blk As GraphicsBlock = PubModule.CadObj.GetObjValue(fno, fid, TT)

        If blk Is Nothing Then
            Return
        End If

        ' height, height1, pt0 and pt1 are handed to GetBG here. Of these, only height is read
        ' later in this class.
        GetBG(fno, fid, height, height1, pt0, pt1)

        Dim size As Integer() = Nothing

        ' size must come back with at least five entries. Index 0 is the top width, 1 is the extra
        ' half-width of the bottom on each side, and 2, 3 and 4 are the bottom, sloped and top
        ' band heights.
        GetMapInfoById(Func.DBOperationClass.GetPubId(TT.type), size)
        If size Is Nothing Then
            Return
        End If

        Dim graphType As Integer = Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(TT.type))

        Dim info, zinfo1, zinfo2, ptsinfo, ptsinfo_s As String
        Dim pline As CadLib.PolyLineBlock
        Dim ps() As CadLib.PointDouble
        Dim ps1() As CadLib.PointDouble
        ' Every coordinate below is divided by div, so the string carries the drawing values
        ' scaled by that factor.
        info = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & blk.PenCode & ";"
        ' Base elevation is the top elevation minus the whole section height. For example, height
        ' 3000 with bands 200, 150 and 300 gives (3000-650)/div. Z2 is built by the same
        ' expression, so the element has one flat base level.
        zinfo1 = "Z1=" & (height - (size(2) + size(3) + size(4))) / div & ";"
        zinfo2 = "Z2=" & (height - (size(2) + size(3) + size(4))) / div & ";"

        ' Only graph type 39 produces output. Any other type returns without adding anything.
        Select Case graphType
            Case 39
                pline = DirectCast(blk, PolyLineBlock)
                ReDim ps(2)
                ' The first two polyline vertices give the beam's start and end points in plan as
                ' "x0,y0,x1,y1".
                ptsinfo_s = "PTS_L=" & pline.ps(0).X / div & "," & pline.ps(0).Y / div & "," & pline.ps(1).X / div & "," & pline.ps(1).Y / div & ";"
                ps1 = Nothing
                ' ps1 is rebuilt here as the 8-point section outline in local coordinates, with
                ' the origin at the bottom centre.
                GetTTJsection(size, ps1)
                ' All eight section vertices are listed in outline order as comma-separated x,y
                ' pairs.
                ptsinfo = "PTS=" & ps1(0).X / div & "," & ps1(0).Y / div & "," &
                                        ps1(1).X / div & "," & ps1(1).Y / div & "," & ps1(2).X / div & "," & ps1(2).Y / div & "," &
                                        ps1(3).X / div & "," & ps1(3).Y / div & "," & ps1(4).X / div & "," & ps1(4).Y / div & "," &
                                        ps1(5).X / div & "," & ps1(5).Y / div & "," & ps1(6).X / div & "," & ps1(6).Y / div & "," &
                                        ps1(7).X / div & "," & ps1(7).Y / div & ";"
                ' The key order in the final string is FNO, ID, PenCode, T, PTS_L, PTS, Z1, Z2.
                PubModule.Cad3D.AddBuildingElement(info & "T=IfcBeam;" & ptsinfo_s & ptsinfo & zinfo1 & zinfo2)
        End Select
    End Sub


    ''' <summary>
    ''' Adds the horizontal face at the base elevation, height minus all three bands, with corners
    ''' ps(3), ps(2), ps(0), ps(1). Only ps is read.
    ''' </summary>
    Private Sub AddDiMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        ' xyz holds four vertices as (x, elevation, y) triples. The plan Y is stored third and the
        ' elevation second, and every face method uses the same layout.
        Dim xyz(11) As Double
        xyz(0) = ps(3).X
        xyz(1) = height - size(2) - size(3) - size(4)
        xyz(2) = ps(3).Y
        xyz(3) = ps(2).X
        xyz(4) = height - size(2) - size(3) - size(4)
        xyz(5) = ps(2).Y
        xyz(6) = ps(0).X
        xyz(7) = height - size(2) - size(3) - size(4)
        xyz(8) = ps(0).Y
        xyz(9) = ps(1).X
        xyz(10) = height - size(2) - size(3) - size(4)
        xyz(11) = ps(1).Y

        PubModule.Cad3D.AddPolygon(xyz, 1, False)

    End Sub


    ''' <summary>
    ''' Fills points with a closed outline running from the bottom-left corner anticlockwise. With
    ''' size {400,100,200,150,300}, the half-widths are a=300 and b=200, giving (-300,0), (300,0),
    ''' (300,200), (200,350), (200,650), (-200,650), (-200,350), (-300,200). When size has fewer
    ''' than five entries, points is left as passed in.
    ''' </summary>
    Private Sub GetTTJsection(ByVal size() As Integer, ByRef points() As CadLib.PointDouble)
        If size.Length < 5 Then Return
        ReDim points(7)
        points(0).X = -(size(0) / 2 + size(1))
        points(0).Y = 0
        points(1).X = size(0) / 2 + size(1)
        points(1).Y = 0
        points(2).X = size(0) / 2 + size(1)
        points(2).Y = size(2)
        points(7).X = -(size(0) / 2 + size(1))
        points(7).Y = size(2)
        ' From index 2 to 3 the outline steps inward by size(1) while rising size(3), so the
        ' middle band's sides slope.
        points(3).X = size(0) / 2
        points(3).Y = size(2) + size(3)
        points(6).X = (-size(0)) / 2
        points(6).Y = size(2) + size(3)
        points(4).X = size(0) / 2
        points(4).Y = size(2) + size(3) + size(4)
        points(5).X = (-size(0)) / 2
        points(5).Y = size(2) + size(3) + size(4)

    End Sub

    ''' <summary>
    ''' Adds the horizontal face at the full height from the upper outline ps1, with the same corner
    ''' order 3, 2, 0, 1 as the base face. Only ps1 is read.
    ''' </summary>
    Private Sub AddZheMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps1(3).X
        xyz(1) = height
        xyz(2) = ps1(3).Y
        xyz(3) = ps1(2).X
        xyz(4) = height
        xyz(5) = ps1(2).Y
        xyz(6) = ps1(0).X
        xyz(7) = height
        xyz(8) = ps1(0).Y
        xyz(9) = ps1(1).X
        xyz(10) = height
        xyz(11) = ps1(1).Y

        PubModule.Cad3D.AddPolygon(xyz, 1, False)

    End Sub

    ''' <summary>
    ''' The four Xia* methods each build a vertical wall of the bottom band, from the base elevation
    ''' up to height-size(3)-size(4), along one edge of ps. They cover edges 1-0, 0-2, 2-3 and 3-1.
    ''' </summary>
    Private Sub AddXiaYouMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        ' The corner order is lower, upper, upper, lower, so each wall is traced as a vertical
        ' rectangle.
        xyz(0) = ps(1).X
        xyz(1) = height - size(2) - size(3) - size(4)
        xyz(2) = ps(1).Y
        xyz(3) = ps(1).X
        xyz(4) = height - size(3) - size(4)
        xyz(5) = ps(1).Y
        xyz(6) = ps(0).X
        xyz(7) = height - size(3) - size(4)
        xyz(8) = ps(0).Y
        xyz(9) = ps(0).X
        xyz(10) = height - size(2) - size(3) - size(4)
        xyz(11) = ps(0).Y

        PubModule.Cad3D.AddPolygon(xyz, 0, False)

    End Sub

    Private Sub AddXiaHouMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps(0).X
        xyz(1) = height - size(2) - size(3) - size(4)
        xyz(2) = ps(0).Y
        xyz(3) = ps(0).X
        xyz(4) = height - size(3) - size(4)
        xyz(5) = ps(0).Y
        xyz(6) = ps(2).X
        xyz(7) = height - size(3) - size(4)
        xyz(8) = ps(2).Y
        xyz(9) = ps(2).X
        xyz(10) = height - size(2) - size(3) - size(4)
        xyz(11) = ps(2).Y

        PubModule.Cad3D.AddPolygon(xyz, 0, False)

    End Sub

    Private Sub AddXiaLeftMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps(2).X
        xyz(1) = height - size(2) - size(3) - size(4)
        xyz(2) = ps(2).Y
        xyz(3) = ps(2).X
        xyz(4) = height - size(3) - size(4)
        xyz(5) = ps(2).Y
        xyz(6) = ps(3).X
        xyz(7) = height - size(3) - size(4)
        xyz(8) = ps(3).Y
        xyz(9) = ps(3).X
        xyz(10) = height - size(2) - size(3) - size(4)
        xyz(11) = ps(3).Y

        PubModule.Cad3D.AddPolygon(xyz, 0, False)

    End Sub

    Private Sub AddXiaQianMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps(3).X
        xyz(1) = height - size(2) - size(3) - size(4)
        xyz(2) = ps(3).Y
        xyz(3) = ps(3).X
        xyz(4) = height - size(3) - size(4)
        xyz(5) = ps(3).Y
        xyz(6) = ps(1).X
        xyz(7) = height - size(3) - size(4)
        xyz(8) = ps(1).Y
        xyz(9) = ps(1).X
        xyz(10) = height - size(2) - size(3) - size(4)
        xyz(11) = ps(1).Y

        PubModule.Cad3D.AddPolygon(xyz, 0, False)

    End Sub

    ''' <summary>
    ''' The four Shang* methods each build a vertical wall of the top band, from height-size(4) up
    ''' to height, along one edge of ps1. They cover edges 1-0, 0-2, 2-3 and 3-1.
    ''' </summary>
    Private Sub AddShangYouMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps1(1).X
        xyz(1) = height - size(4)
        xyz(2) = ps1(1).Y
        xyz(3) = ps1(1).X
        xyz(4) = height
        xyz(5) = ps1(1).Y
        xyz(6) = ps1(0).X
        xyz(7) = height
        xyz(8) = ps1(0).Y
        xyz(9) = ps1(0).X
        xyz(10) = height - size(4)
        xyz(11) = ps1(0).Y

        PubModule.Cad3D.AddPolygon(xyz, 0, False)

    End Sub

    Private Sub AddShangHouMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps1(0).X
        xyz(1) = height - size(4)
        xyz(2) = ps1(0).Y
        xyz(3) = ps1(0).X
        xyz(4) = height
        xyz(5) = ps1(0).Y
        xyz(6) = ps1(2).X
        xyz(7) = height
        xyz(8) = ps1(2).Y
        xyz(9) = ps1(2).X
        xyz(10) = height - size(4)
        xyz(11) = ps1(2).Y

        PubModule.Cad3D.AddPolygon(xyz, 0, False)

    End Sub

    Private Sub AddShangLeftMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps1(2).X
        xyz(1) = height - size(4)
        xyz(2) = ps1(2).Y
        xyz(3) = ps1(2).X
        xyz(4) = height
        xyz(5) = ps1(2).Y
        xyz(6) = ps1(3).X
        xyz(7) = height
        xyz(8) = ps1(3).Y
        xyz(9) = ps1(3).X
        xyz(10) = height - size(4)
        xyz(11) = ps1(3).Y

        PubModule.Cad3D.AddPolygon(xyz, 0, False)

    End Sub

    Private Sub AddShangQianMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps1(3).X
        xyz(1) = height - size(4)
        xyz(2) = ps1(3).Y
        xyz(3) = ps1(3).X
        xyz(4) = height
        xyz(5) = ps1(3).Y
        xyz(6) = ps1(1).X
        xyz(7) = height
        xyz(8) = ps1(1).Y
        xyz(9) = ps1(1).X
        xyz(10) = height - size(4)
        xyz(11) = ps1(1).Y

        PubModule.Cad3D.AddPolygon(xyz, 0, False)

    End Sub


    ''' <summary>
    ''' The four Zhong* methods each build a sloped face of the middle band. Each joins an edge of
    ''' ps at height-size(3)-size(4) to the matching edge of ps1 at height-size(4), so the lower and
    ''' upper outlines must list corresponding corners at the same indices.
    ''' </summary>
    Private Sub AddZhongYouMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps(1).X
        xyz(1) = height - size(3) - size(4)
        xyz(2) = ps(1).Y
        xyz(3) = ps1(1).X
        xyz(4) = height - size(4)
        xyz(5) = ps1(1).Y
        xyz(6) = ps1(0).X
        xyz(7) = height - size(4)
        xyz(8) = ps1(0).Y
        xyz(9) = ps(0).X
        xyz(10) = height - size(3) - size(4)
        xyz(11) = ps(0).Y

        PubModule.Cad3D.AddPolygon(xyz, 0, False)

    End Sub

    ''' <summary>
    ''' The same quad layout as the other Zhong faces, but it is passed 2 as the second AddPolygon
    ''' argument instead of 0.
    ''' </summary>
    Private Sub AddZhongHouMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps(0).X
        xyz(1) = height - size(3) - size(4)
        xyz(2) = ps(0).Y
        xyz(3) = ps1(0).X
        xyz(4) = height - size(4)
        xyz(5) = ps1(0).Y
        xyz(6) = ps1(2).X
        xyz(7) = height - size(4)
        xyz(8) = ps1(2).Y
        xyz(9) = ps(2).X
        xyz(10) = height - size(3) - size(4)
        xyz(11) = ps(2).Y

        PubModule.Cad3D.AddPolygon(xyz, 2, False)

    End Sub

    Private Sub AddZhongLeftMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps(2).X
        xyz(1) = height - size(3) - size(4)
        xyz(2) = ps(2).Y
        xyz(3) = ps1(2).X
        xyz(4) = height - size(4)
        xyz(5) = ps1(2).Y
        xyz(6) = ps1(3).X
        xyz(7) = height - size(4)
        xyz(8) = ps1(3).Y
        xyz(9) = ps(3).X
        xyz(10) = height - size(3) - size(4)
        xyz(11) = ps(3).Y

        PubModule.Cad3D.AddPolygon(xyz, 0, False)
    End Sub

    ''' <summary>
    ''' Like ZhongHou, this face passes 2 to AddPolygon, while ZhongYou and ZhongLeft pass 0.
    ''' </summary>
    Private Sub AddZhongQianMianZhuiXing(ByVal ps() As CadLib.PointDouble, ByVal size() As Integer, ByVal ps1() As CadLib.PointDouble)
        If size.Length < 5 Then Return


        Dim xyz(11) As Double
        xyz(0) = ps(3).X
        xyz(1) = height - size(3) - size(4)
        xyz(2) = ps(3).Y
        xyz(3) = ps1(3).X
        xyz(4) = height - size(4)
        xyz(5) = ps1(3).Y
        xyz(6) = ps1(1).X
        xyz(7) = height - size(4)
        xyz(8) = ps1(1).Y
        xyz(9) = ps(1).X
        xyz(10) = height - size(3) - size(4)
        xyz(11) = ps(1).Y

        PubModule.Cad3D.AddPolygon(xyz, 2, False)

    End Sub

End Class
