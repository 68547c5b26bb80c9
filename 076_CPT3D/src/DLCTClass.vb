' Builds the 3D faces of a layered solid from two four-corner outlines: lineobj.ps for the lower
' part and ps for the upper part. Each face method packs four vertices into a 12-value array and
' passes it to Cad3D.AddPolygon. Every face reads the shared height field and subtracts offsets
' from size(4) to size(6), which gives four levels: the bottom, the top of the lower walls, the
' bottom of the upper walls, and height itself. CPTView adds geometry only when SetCptColor
' returns False, and height must be set before any face method runs.
Imports CadLib
Imports Func

Partial Public Class DLCTClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 805

    ''' <summary>
    ''' Top level for every face method below; each lower level is this value minus a sum of
    ''' size(4), size(5) and size(6).
    ''' </summary>
    Private height As Double = 0
    Private height1 As Double = 0

    Private pt0 As PointDouble = New PointDouble
    Private pt1 As PointDouble = New PointDouble
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The base view runs first; AddData is reached only when SetCptColor returns False, so a True
    ''' result leaves this feature without added geometry.
    ''' </summary>
    Public Overrides Sub CPTView(fno As Integer, fid As Integer)
        MyBase.CPTView(fno, fid)
        '设置符号图层
        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub
    ''' <summary>
    ''' Bottom face at level height - size(4) - size(5) - size(6), over corners 1, 2, 3, 0 of
    ''' lineobj.ps; with height 1000 and size(4..6) = 200, 100, 300 this level is 400. Both guards
    ''' return silently: lineobj.ps must have five points though only 0 to 3 are read, and size must
    ''' reach index 6.
    ''' </summary>
    Private Sub AddDiMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())
        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        ' Twelve slots hold four vertices as X, height, Y triples; the plan Y goes third, so the
        ' middle value of each triple is the vertical one.
        Dim p(11) As Double
        p(0) = lineobj.ps(1).X
        p(1) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(2) = lineobj.ps(1).Y

        p(3) = lineobj.ps(2).X
        p(4) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(5) = lineobj.ps(2).Y

        p(6) = lineobj.ps(3).X
        p(7) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(8) = lineobj.ps(3).Y

        p(9) = lineobj.ps(0).X
        p(10) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(11) = lineobj.ps(0).Y
        ' The horizontal faces pass 1 as the second argument; the wall faces pass 0 or 2.
        Cad3D.AddPolygon(p, 1, True)
    End Sub
    ''' <summary>
    ''' Top face at height itself, built from the upper outline ps in corner order 0, 3, 2, 1, the
    ''' reverse of the order the bottom face uses. ps has no length check, so it must hold at least
    ''' four points or indexing throws.
    ''' </summary>
    Private Sub AddZheMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())
        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = ps(0).X
        p(1) = Me.height
        p(2) = ps(0).Y

        p(3) = ps(3).X
        p(4) = Me.height
        p(5) = ps(3).Y

        p(6) = ps(2).X
        p(7) = Me.height
        p(8) = ps(2).Y

        p(9) = ps(1).X
        p(10) = Me.height
        p(11) = ps(1).Y
        Cad3D.AddPolygon(p, 1, True)
    End Sub

    ''' <summary>
    ''' Lower wall along edge 1-2 of lineobj.ps, from the bottom level up to height - size(5) -
    ''' size(6), which is 400 to 600 with the example numbers. The three methods that follow do
    ''' edges 2-3, 3-0 and 0-1 in the same way, so together they close the lower band.
    ''' </summary>
    Private Sub AddXiaZuoMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())
        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = lineobj.ps(1).X
        p(1) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(2) = lineobj.ps(1).Y

        p(3) = lineobj.ps(1).X
        p(4) = (Me.height - (size(5)) - (size(6)))
        p(5) = lineobj.ps(1).Y

        p(6) = lineobj.ps(2).X
        p(7) = (Me.height - (size(5)) - (size(6)))
        p(8) = lineobj.ps(2).Y

        p(9) = lineobj.ps(2).X
        p(10) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(11) = lineobj.ps(2).Y
        Cad3D.AddPolygon(p, 0, True)
    End Sub
    Private Sub AddXiaHouMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())
        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = lineobj.ps(2).X
        p(1) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(2) = lineobj.ps(2).Y

        p(3) = lineobj.ps(2).X
        p(4) = (Me.height - (size(5)) - (size(6)))
        p(5) = lineobj.ps(2).Y

        p(6) = lineobj.ps(3).X
        p(7) = (Me.height - (size(5)) - (size(6)))
        p(8) = lineobj.ps(3).Y

        p(9) = lineobj.ps(3).X
        p(10) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(11) = lineobj.ps(3).Y
        Cad3D.AddPolygon(p, 0, True)
    End Sub
    Private Sub AddXiaLeftMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())
        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = lineobj.ps(3).X
        p(1) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(2) = lineobj.ps(3).Y

        p(3) = lineobj.ps(3).X
        p(4) = (Me.height - (size(5)) - (size(6)))
        p(5) = lineobj.ps(3).Y

        p(6) = lineobj.ps(0).X
        p(7) = (Me.height - (size(5)) - (size(6)))
        p(8) = lineobj.ps(0).Y

        p(9) = lineobj.ps(0).X
        p(10) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(11) = lineobj.ps(0).Y
        Cad3D.AddPolygon(p, 0, True)
    End Sub
    Private Sub AddXiaQianMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())
        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = lineobj.ps(0).X
        p(1) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(2) = lineobj.ps(0).Y

        p(3) = lineobj.ps(0).X
        p(4) = (Me.height - (size(5)) - (size(6)))
        p(5) = lineobj.ps(0).Y

        p(6) = lineobj.ps(1).X
        p(7) = (Me.height - (size(5)) - (size(6)))
        p(8) = lineobj.ps(1).Y

        p(9) = lineobj.ps(1).X
        p(10) = (Me.height - (size(4)) - (size(5)) - (size(6)))
        p(11) = lineobj.ps(1).Y
        Cad3D.AddPolygon(p, 0, True)
    End Sub
    ''' <summary>
    ''' Upper wall along edge 1-2 of ps, from height - size(6) up to height, which is 700 to 1000 in
    ''' the example. The three sibling methods that follow take edges 2-3, 3-0 and 0-1 from ps only,
    ''' so the upper band follows the upper outline.
    ''' </summary>
    Private Sub AddShangYouMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())

        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = ps(1).X
        p(1) = (Me.height - (size(6)))
        p(2) = ps(1).Y

        p(3) = ps(1).X
        p(4) = Me.height
        p(5) = ps(1).Y

        p(6) = ps(2).X
        p(7) = Me.height
        p(8) = ps(2).Y

        p(9) = ps(2).X
        p(10) = (Me.height - (size(6)))
        p(11) = ps(2).Y
        Cad3D.AddPolygon(p, 0, True)

    End Sub
    Private Sub AddShangHouMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())

        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = ps(2).X
        p(1) = (Me.height - (size(6)))
        p(2) = ps(2).Y

        p(3) = ps(2).X
        p(4) = Me.height
        p(5) = ps(2).Y

        p(6) = ps(3).X
        p(7) = Me.height
        p(8) = ps(3).Y

        p(9) = ps(3).X
        p(10) = (Me.height - (size(6)))
        p(11) = ps(3).Y
        Cad3D.AddPolygon(p, 0, True)

    End Sub
    Private Sub AddShangLeftMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())

        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = ps(3).X
        p(1) = (Me.height - (size(6)))
        p(2) = ps(3).Y

        p(3) = ps(3).X
        p(4) = Me.height
        p(5) = ps(3).Y

        p(6) = ps(0).X
        p(7) = Me.height
        p(8) = ps(0).Y

        p(9) = ps(0).X
        p(10) = (Me.height - (size(6)))
        p(11) = ps(0).Y
        Cad3D.AddPolygon(p, 0, True)

    End Sub
    Private Sub AddShangQianMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())

        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = ps(0).X
        p(1) = (Me.height - (size(6)))
        p(2) = ps(0).Y

        p(3) = ps(0).X
        p(4) = Me.height
        p(5) = ps(0).Y

        p(6) = ps(1).X
        p(7) = Me.height
        p(8) = ps(1).Y

        p(9) = ps(1).X
        p(10) = (Me.height - (size(6)))
        p(11) = ps(1).Y
        Cad3D.AddPolygon(p, 0, True)

    End Sub
    ''' <summary>
    ''' Middle face joining edge 1-2 of lineobj.ps at the lower-wall top (600) to edge 1-2 of ps at
    ''' the upper-wall bottom (700). When the two outlines differ in plan the face slants, and when
    ''' they match it is a vertical strip. The next three methods do the same for edges 2-3, 3-0 and
    ''' 0-1.
    ''' </summary>
    Private Sub AddZhongYouMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())

        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = lineobj.ps(1).X
        p(1) = (Me.height - (size(5)) - (size(6)))
        p(2) = lineobj.ps(1).Y

        p(3) = ps(1).X
        p(4) = (Me.height - (size(6)))
        p(5) = ps(1).Y

        p(6) = ps(2).X
        p(7) = (Me.height - (size(6)))
        p(8) = ps(2).Y

        p(9) = lineobj.ps(2).X
        p(10) = (Me.height - (size(5)) - (size(6)))
        p(11) = lineobj.ps(2).Y
        Cad3D.AddPolygon(p, 0, True)


    End Sub
    Private Sub AddZhongHouMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())
        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = lineobj.ps(2).X
        p(1) = (Me.height - (size(5)) - (size(6)))
        p(2) = lineobj.ps(2).Y

        p(3) = ps(2).X
        p(4) = (Me.height - (size(6)))
        p(5) = ps(2).Y

        p(6) = ps(3).X
        p(7) = (Me.height - (size(6)))
        p(8) = ps(3).Y

        p(9) = lineobj.ps(3).X
        p(10) = (Me.height - (size(5)) - (size(6)))
        p(11) = lineobj.ps(3).Y
        ' This face and the edge 0-1 middle face pass 2 instead of 0 as the second argument.
        Cad3D.AddPolygon(p, 2, True)
    End Sub

    Private Sub AddZhongLeftMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())
        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = lineobj.ps(3).X
        p(1) = (Me.height - (size(5)) - (size(6)))
        p(2) = lineobj.ps(3).Y

        p(3) = ps(3).X
        p(4) = (Me.height - (size(6)))
        p(5) = ps(3).Y

        p(6) = ps(0).X
        p(7) = (Me.height - (size(6)))
        p(8) = ps(0).Y

        p(9) = lineobj.ps(0).X
        p(10) = (Me.height - (size(5)) - (size(6)))
        p(11) = lineobj.ps(0).Y
        Cad3D.AddPolygon(p, 0, True)

    End Sub
    Private Sub AddZhongQianMianZhuiXing(ByVal lineobj As PolyLineBlock, ByVal size As Integer(), ByVal ps As PointDouble())
        If lineobj.ps.Length < 5 Then Return
        If size.Length < 7 Then Return


        Dim p(11) As Double
        p(0) = lineobj.ps(0).X
        p(1) = (Me.height - (size(5)) - (size(6)))
        p(2) = lineobj.ps(0).Y

        p(3) = ps(0).X
        p(4) = (Me.height - (size(6)))
        p(5) = ps(0).Y

        p(6) = ps(1).X
        p(7) = (Me.height - (size(6)))
        p(8) = ps(1).Y

        p(9) = lineobj.ps(1).X
        p(10) = (Me.height - (size(5)) - (size(6)))
        p(11) = lineobj.ps(1).Y
        Cad3D.AddPolygon(p, 2, True)

    End Sub

    ''' <summary>
    ''' Position and rotation come from two lookups: rec.status selects a component item, and that
    ''' item's id2 selects the pole parameters whose ptX, ptY and rotate are returned through the
    ''' ByRef arguments.
    ''' </summary>
    Private Sub GetDLCTinfo(fno As Integer, fid As Integer, ByRef x As Double, ByRef y As Double, ByRef angle As Double)
        Dim rec As New GraphyRec
        Call CadObj.GetRecByfid(fno, fid, rec)
        Dim m_cpt_item As lay_cpt_item = MemoryProperDataClass.GetLay_cpt_item(rec.status)
        Dim m_pole_param As lay_pole_Param = MemoryProperDataClass.GetLay_Pole_param(m_cpt_item.id2)
        x = m_pole_param.ptX
        y = m_pole_param.ptY
        angle = m_pole_param.rotate
    End Sub

    ''' <summary>
    ''' UpDownHeightClass.GetDLCTUDHeight receives CadObj and fills Height1 and Height2; Ps1 and Ps2
    ''' are not assigned here, so callers get back the values they passed in.
    ''' </summary>
    Public Sub GetBG(ByVal fno As Integer, ByVal fid As Integer, _
    ByRef Height1 As Double, ByRef Height2 As Double, _
    ByRef Ps1 As PointDouble, ByRef Ps2 As PointDouble)

        '获取电力沟槽道高度信息
        Call UpDownHeightClass.GetDLCTUDHeight(CadObj, fno, fid, Height1, Height2)

    End Sub

End Class
