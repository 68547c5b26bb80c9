' Builds a thin wall-like 3D element from a 2D object, either a two-point line, an arc or a union
' shape. CPTView first runs the base setup, and AddData runs only when SetCptColor returns False.
' AddData reads base and top elevations from the per-type parameters or from the layer's component
' properties. If either one is a marker string, it takes both elevations from an overlapping
' foundation object found by GetMTCDlCdh. It then writes a semicolon-separated key=value
' description with coordinates and heights divided by div and passes it to AddBuildingElement.
Imports CadLib
Imports Func
Imports System.Drawing.Drawing2D
Imports Cad3DLib


Public Class CBFSClass
    Inherits BaseGraphy
    ''' <summary>
    ''' pt0 and pt1 are instance fields that no shown member reads.
    ''' </summary>
    Dim pt0 As New PointDouble
    Dim pt1 As New PointDouble
    Public Shared MFno As Integer = 815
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
        Dim sDz, sDz1 As String
        Dim dH As Integer
        Dim dCdh As Integer
        Dim dZ As Integer
        Dim rec As New CadLib.GraphyRec
        Dim obj As CadLib.GraphicsBlock
        obj = cadobj.GetObjValue(fno, fid, rec)

        Dim layCpt As lay_cpt_property = MemoryProperDataClass.GetLay_cpt_property(cadobj, fno, fid)
        ' An IsProper value of 1 takes elevations from the type's parameters, and any other value
        ' takes them from this object's own layer properties.
        If layCpt.IsProper = 1 Then
            sDz = MemoryProperDataClass.GetInsProperParam(rec.type, "楼层 底标高(mm)")
            sDz1 = MemoryProperDataClass.GetInsProperParam(rec.type, "楼层 顶标高(mm)")
        Else
            sDz = layCpt.DownHeight
            sDz1 = layCpt.UpHeight1
        End If

        If sDz = "取满堂基底" Or sDz1 = "取满堂基顶" Then

            ' If no overlapping foundation is found, no element is added.
            If GetMTCDlCdh(fno, fid, dCdh, dH) = False Then
                Exit Sub
            End If

        End If
        ' A non-numeric base takes the base found by the lookup; without a lookup, dH is still 0
        ' here.
        If IsNumeric(sDz) = False Then
            dZ = dH
        Else
            dZ = CInt(sDz)
        End If

        ' From here dH holds the top elevation, not the base.
        If IsNumeric(sDz1) = False Then
            dH = dCdh
        Else
            dH = CInt(sDz1)
        End If


        ' The element height is top minus base, e.g. base -1500 and top -500 give 1000, which is
        ' written as H=1000/div.
        Dim nH As Integer = dH - dZ

        Dim sProp As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"
        Dim sHeight As String = "H=" & CStr(nH / div) & ";"
        Dim sZ As String = "Z=" & CStr(dZ / div) & ";"
        ' The thickness is fixed at 0.01 in output units.
        Dim sThick As String = "Th=" & CStr(0.01) & ";"

        If TypeOf obj Is PolyLineBlock Then
            Dim line As PolyLineBlock = obj
            ' Only the first two vertices are written, as PTS=x0,y0,x1,y1.
            Dim slin As String = "PTS=" & CStr(line.ps(0).X / div) & "," & CStr(line.ps(0).Y / div) & "," _
    & CStr(line.ps(1).X / div) & "," & CStr(line.ps(1).Y / div) & ";"
            cad3D.AddBuildingElement(sProp & "T=" & "IfcWallSimilar;" & slin & sHeight & sZ & sThick)

        ElseIf TypeOf obj Is ArcBlock Then
            Dim arc As ArcBlock = obj
            Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            Dim dR As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
            ' The arc is written as centre, radius and mirrored angles, with the end angle first
            ' so the sweep stays ascending.
            Dim sArc As String = "ARC=" & CStr(oPt.X / div) & "," & CStr(oPt.Y / div) & "," & CStr(dR / div) _
                & "," & CStr(360 - arc.EndAng) & "," & CStr(360 - arc.StartAng) & ";"
            cad3D.AddBuildingElement(sProp & "T=" & "IfcWallSimilar;" & sArc & sHeight & sZ & sThick)
        ElseIf TypeOf obj Is UnionBlock Then
            Dim Union As CadLib.UnionBlock = obj
            ' A union shape is passed to AddCustomOnY with the top and base elevations instead of
            ' the description string.
            AddCustomOnY(Union, dH, dZ)
        End If

    End Sub

    ''' <summary>
    ''' upHeight and dHeight are written only when True is returned; otherwise the caller's values
    ''' are left as they were.
    ''' </summary>
    Private Function GetMTCDlCdh(fno As Integer, fid As Integer, ByRef upHeight As Integer, ByRef dHeight As Integer) As Boolean
        Dim obj As GraphicsBlock = cadobj.GetObjValue(fno, fid)
        If obj Is Nothing Then Return False

        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(obj, mbr)
        Dim foundFid As Integer
        Dim fids() As Integer = Nothing
        Dim mtFno As Integer
        mtFno = LayerObjectClass.Swalefno(fno, MTJClass.MFno)
        ' The query box is this object's bounding rectangle, so only candidates near the object
        ' are tested for overlap.
        cadobj.GetLayerObj(mtFno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If fids Is Nothing = False AndAlso fids.Length <> 0 Then
            Dim mtObj As GraphicsBlock
            For Each mtFid As Integer In fids
                mtObj = cadobj.GetObjValue(mtFno, mtFid)
                ' The first candidate on the object's path wins, and the search stops there.
                If OverlayClass.IsOnObjPath(mtObj, obj) Then
                    foundFid = mtFid
                    MemoryProperDataClass.GetMTJUDHeight(cadobj, mtFno, mtFid, upHeight, dHeight)
                    Return True
                End If
            Next
        End If

        fids = Nothing
        ' The second layer is searched only when the first layer gave no match.
        mtFno = LayerObjectClass.Swalefno(fno, DLCTClass.MFno)
        cadobj.GetLayerObj(mtFno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        ' Unlike the first search, an empty array here falls through to the loop and then returns
        ' False.
        If fids Is Nothing Then Return False

        Dim dlObj As GraphicsBlock
        For Each dlFid As Integer In fids
            dlObj = cadobj.GetObjValue(mtFno, dlFid)
            If OverlayClass.IsOnObjPath(dlObj, obj) Then
                Dim rec As New GraphyRec
                MemoryProperDataClass.GetDLCTUDHeight(cadobj, MTJClass.MFno, mtFno, dlFid, upHeight, dHeight)
                Return True
            End If
        Next

        Return False
    End Function

End Class
