' Draws a strip-shaped foundation solid along a two-point line or an arc. CPTView runs the base
' setup, and AddData runs only when SetCptColor returns False. AddData reads the top elevation
' from the type's parameter. If that parameter holds the mat-top marker, GetMTCJ takes the highest
' top among the mats that the object lies over; any other non-numeric value adds nothing.
Imports CadLib
Imports Func

Public Class DBHJDClass
    Inherits BaseGraphy

    Public Shared MFno As Integer = 708
    Public Sub New()

    End Sub

    Public Overrides Sub CPTView(fno As Integer, fid As Integer)
        MyBase.CPTView(fno, fid)

        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub

    Private Sub AddData(fno As Integer, fid As Integer)
        Dim rec As New CadLib.GraphyRec
        Dim obj As CadLib.GraphicsBlock
        obj = cadobj.GetObjValue(fno, fid, rec)
        ' A missing object ends the call before any parameter is read.
        If obj Is Nothing Then Exit Sub

        Dim dH As Integer
        Dim dHeight As String = ""
        Dim dHeight1 As String = ""
        dHeight = MemoryProperDataClass.GetInsProperParam(rec.type, "基础顶绝对标高(mm)")
        If IsNumeric(dHeight) = False Then
            If dHeight = "取满堂基顶" Then
                If GetMTCJ(fno, fid, dH) = False Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Else
            dH = CInt(dHeight)
        End If
        ' The solid's width comes from GetDBHJDPly by record type, its second size is fixed at 10,
        ' and it is placed at elevation dH.
        Dim Dbhjdply As Integer = GetDBHJDPly(rec.type)
        If TypeOf obj Is PolyLineBlock Then
            Dim line As PolyLineBlock = obj
            ' Only the first two vertices of the polyline are used for the cube.
            cad3D.AddCube(line.ps(0).X, line.ps(0).Y, line.ps(1).X, line.ps(1).Y, Dbhjdply, 10, dH)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim arc As ArcBlock = obj
            Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            Dim dR As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
            ' The mirrored angles are passed with the start first, e.g. start 30 and end 90 give
            ' 330 and 270.
            cad3D.AddArcSolidOnY(oPt.X, oPt.Y, dR, Dbhjdply, 10,
                                 360 - arc.StartAng, 360 - arc.EndAng, dH)
        End If

    End Sub

    ''' <summary>
    ''' 获取基础顶标高 
    ''' </summary>
    Protected Function GetMTCJ(fno As Integer, fid As Integer, ByRef Dh As Integer) As Boolean
        Dim obj As GraphicsBlock = cadobj.GetObjValue(fno, fid)
        If obj Is Nothing Then Return False
        Dim height As Double
        Dim Mtjno As Integer
        Dim fids() As Integer = Nothing
        Dim bPadd As Boolean
        Dim dbVal As Double
        Mtjno = LayerObjectClass.Swalefno(fno, MTJClass.MFno)
        Dim mbr As New MBRVar
        Dim objMtj As GraphicsBlock
        Dim rec As New GraphyRec
        LayerObjectClass.GetMbrValue(obj, mbr)
        cadobj.GetLayerObj(Mtjno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        bPadd = False
        ' An empty search result returns False, leaving Dh unchanged.
        If fids Is Nothing Then Return False
        For Each mtFid As Integer In fids
            objMtj = cadobj.GetObjValue(Mtjno, mtFid)
            ' A mat counts only when the line-over-area test passes against this object.
            If OverlayClass.IsLineOverAreaGraphy(obj, objMtj) Then
                cadobj.GetRecByfid(Mtjno, mtFid, rec)
                height = MemoryProperDataClass.GetInsProperParam(rec.type, "基础顶绝对标高(mm)")
                If bPadd = False Then
                    bPadd = True
                    dbVal = height
                Else
                    ' The largest top is kept, e.g. overlapping mats at 1200 and 1500 give Dh
                    ' 1500.
                    If height > dbVal Then
                        dbVal = height
                    End If
                End If
            End If
        Next
        If bPadd = True Then
            Dh = dbVal
            Return True
        Else
            Return False
        End If
    End Function
End Class
