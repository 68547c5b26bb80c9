' Adds a flat plate element for a union-shaped 2D object just below a given elevation. CPTView
' runs the base setup, and AddData runs only when SetCptColor returns False. AddData takes the
' elevation from the per-type parameter or from the layer properties. If that value is not
' numeric, it asks GetMTJUpHeight instead and stops when that fails. GetMTCJ is a separate helper
' that finds the lowest value of top minus thickness among the mat objects overlapping this
' object.
Imports CadLib
Imports Func
Imports System.Drawing.Drawing2D

Public Class DBFSClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Holds the last top value read in GetMTCJ; it is converted from the parameter string when
    ''' assigned.
    ''' </summary>
    Private height As Double
    Private height1 As Double
    Public Shared MFno As Integer = 813
    Dim pt0 As New PointDouble
    Dim pt1 As New PointDouble

    Public Sub New()
        MyBase.New()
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

        Dim sDz1 As String = ""
        Dim dH As Integer
        Dim dZ As Integer
        Dim layCpt As lay_cpt_property = MemoryProperDataClass.GetLay_cpt_property(cadobj, fno, fid)
        ' IsProper 1 reads the type parameter, and any other value reads UpHeight1 from the layer
        ' properties.
        If layCpt.IsProper = 1 Then
            sDz1 = MemoryProperDataClass.GetInsProperParam(rec.type, "楼层 底标高(mm)")
        Else
            sDz1 = layCpt.UpHeight1
        End If

        If IsNumeric(sDz1) = False Then
            ' The lookup fills dZ and dH, and only dH is used afterwards.
            If MemoryProperDataClass.GetMTJUpHeight(cadobj, fno, fid, dZ, dH) = False Then
                Exit Sub
            End If
        Else
            dH = CInt(sDz1)
        End If
        ' The object is treated as a union block, and its geometry text comes from GetunionData.
        Dim Union As CadLib.UnionBlock = obj
        Dim strGeom As String = GetunionData(Union)

        Dim slevel As Integer
        Dim strLevel As Integer

        slevel = 0
        strLevel = 0
        ' slevel and strLevel start at 0 before the call that can fill them.
        MemoryProperDataClass.GetBoardUDheight(cadobj, fno, fid, curfloorHeight, slevel, strLevel)

        Dim sProp As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"
        Dim sHeight As String = "H=" & CStr(0.01) & ";"
        ' The plate is 0.01 thick with its base 10 below the elevation, e.g. an elevation of -500
        ' gives Z=-510/div.
        Dim sZ As String = "Z=" & CStr((dH - 10) / div) & ";"
        cad3D.AddBuildingElement(sProp & "T=" & "IfcPlate;" & sHeight & sZ & strGeom)
    End Sub

    ''' <summary>
    ''' Dh is set only when at least one overlapping mat contributes; otherwise False is returned
    ''' and Dh is left unchanged.
    ''' </summary>
    Protected Function GetMTCJ(fno As Integer, fid As Integer, ByRef Dh As Integer) As Boolean
        Dim obj As GraphicsBlock = cadobj.GetObjValue(fno, fid)
        If obj Is Nothing Then Return False
        Dim Mtjno As Integer
        Dim fids() As Integer = Nothing
        Dim rec As New GraphyRec
        Dim bPadd As Boolean
        Dim dbVal As Double
        Mtjno = LayerObjectClass.Swalefno(fno, MTJClass.MFno)
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(obj, mbr)
        cadobj.GetLayerObj(Mtjno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        bPadd = False
        ' An empty search result returns False before any mat is examined.
        If fids Is Nothing Then Return False
        For Each mtFid As Integer In fids
            cadobj.GetRecByfid(Mtjno, mtFid, rec)
            ' Mpl is the mat thickness looked up by record type and is subtracted from each top
            ' value.
            Dim Mpl As Integer = MemoryProperDataClass.GetMTJPly(rec.type)
            Dim layCptPro As lay_cpt_property = MemoryProperDataClass.GetLay_cpt_property(cadobj, Mtjno, mtFid)
            ' A mat without per-type properties uses its UpHeight1 minus thickness when it overlaps
            ' the element. A mat whose UpHeight1 is not numeric is skipped.
            If layCptPro.IsProper = 1 Then
                Dim textObj As GraphicsBlock = cadobj.GetObjValue(Mtjno, mtFid)

                If OverlayClass.IsOverGraphy1(obj, textObj) Then '判断面条件
                    height = MemoryProperDataClass.GetInsProperParam(rec.type, "基础顶绝对标高(mm)")
                    If bPadd = False Then
                        bPadd = True
                        dbVal = height - Mpl
                    Else
                        ' The smallest value is kept, e.g. tops 1000 and 800 with thicknesses 300
                        ' and 200 give 700 and 600, so Dh becomes 600.
                        If height - Mpl < dbVal Then
                            dbVal = height - Mpl
                        End If
                    End If
                End If
            Else
                Dim textObj As GraphicsBlock = cadobj.GetObjValue(Mtjno, mtFid)
                If IsNumeric(layCptPro.UpHeight1) AndAlso OverlayClass.IsOverGraphy1(obj, textObj) Then
                    Dim upVal As Double = CDbl(layCptPro.UpHeight1) - Mpl
                    If bPadd = False OrElse upVal < dbVal Then
                        bPadd = True
                        dbVal = upVal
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
