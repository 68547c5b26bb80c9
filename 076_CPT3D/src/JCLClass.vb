' Turns a feature drawn as a polyline or an arc into an IfcBeam element string for
' Cad3D.AddBuildingElement. Width and depth come from the map-info size array of the feature type,
' and the end elevations come from GetBG. Every length is divided by div before it is written.
Imports CadLib
Imports Func

Partial Public Class JCLClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 809

    Public Sub New()
    End Sub

    Public Overrides Sub CPTView(fno As Integer, fid As Integer)
        MyBase.CPTView(fno, fid)
        '设置符号图层
        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub

    Private Sub AddData(fno As Integer, fid As Integer)
        Dim rec As New GraphyRec
        Dim obj = CadObj.GetObjValue(fno, fid, rec)
        If obj Is Nothing Then Return
        Dim ps As New PointDouble, pt As New PointDouble
        Dim Height1 As Double, Height2 As Double
        Call GetBG(fno, fid, Height1, Height2, ps, pt)
        Dim mapinfo As Integer() = Nothing
        Call MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(rec.type), mapinfo)
        ' Index 0 and index 1 are read below, so an array shorter than two stops drawing here.
        If mapinfo Is Nothing OrElse mapinfo.Length < 2 Then
            Return
        End If
        Dim Height As Double = GetGlHeight(rec.type)
        Dim width As Double = GetGLWidth(rec.type)

        Dim p0 As PolyLineBlock, str1 As String
        Dim arc As ArcBlock
        Dim pc As PointDouble
        Dim r As Double
        Dim str2 As String

        Dim strBase As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"

        Dim XDim = "XDim=" & width / div & ";"
        Dim YDim = "YDim=" & Height / div & ";"
        ' Z1 and Z2 lower each end height by half the depth; with Height1 = 3000 and Height = 400,
        ' Z1 carries 2800 / div.
        Dim Z1 = "Z1=" & (Height1 - Height / 2) / div & ";"
        Dim Z2 = "Z2=" & (Height2 - Height / 2) / div & ";"


        If TypeOf obj Is PolyLineBlock Then
            p0 = obj

            ' Only the first two vertices are used, so the beam runs straight between them even
            ' when the polyline has more points.
            str1 = "PTS_L=" & p0.ps(0).X / div & "," & p0.ps(0).Y / div & "," & p0.ps(1).X / div & "," & p0.ps(1).Y / div & ";"

            If Height1 <> Height2 Then
                Cad3D.AddBuildingElement(strBase & "T=IfcBeam;" & str1 & XDim & YDim & Z1 & Z2)
            Else
                Cad3D.AddBuildingElement(strBase & "T=IfcBeam;" & str1 & XDim & YDim & Z1 & Z2)
            End If
        Else
            ' Any object that is not a PolyLineBlock is treated as an ArcBlock here.
            arc = obj

            pc = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            r = ComponentMath.GetRadiusByMbr(arc.DblMbr)

            ' The & operator binds after subtraction, so 360 - angle is computed first; the angles
            ' are mirrored and swapped, so StartAng 30 and EndAng 120 become 240 and 330.
            str2 = "ARC_L=" & pc.X / div & "," & pc.Y / div & "," & r / div & "," & 360 - arc.EndAng & "," & 360 - arc.StartAng & ";"
            If Height1 <> Height2 Then Return
            Cad3D.AddBuildingElement(strBase & "T=IfcBeam;" & str2 & XDim & YDim & Z1 & Z2)
        End If


    End Sub
    ''' <summary>
    ''' Returns index 1 of the size array; when no array is found it shows a message and returns
    ''' Nothing, which is 0 for an Integer.
    ''' </summary>
    Private Function GetGlHeight(ByVal type As Integer) As Integer
        Dim mapinfoSize As Integer() = Nothing
        Call MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(type), mapinfoSize)
        If mapinfoSize Is Nothing Then
            MsgBox("取不到反梁高度！")
            Return Nothing
        Else
            Return mapinfoSize(1)
        End If
    End Function
    Private Function GetGLWidth(ByVal type As Integer) As Integer
        Dim mapinfoSize As Integer() = Nothing
        Call MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(type), mapinfoSize)
        If mapinfoSize Is Nothing Then
            MsgBox("取不到圈梁高度！")
            Return Nothing
        Else
            Return mapinfoSize(0)
        End If
    End Function

End Class
