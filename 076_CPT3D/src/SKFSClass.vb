' Adds one thin plate at a floor's bottom elevation for each object on this layer. The elevation
' is read from the type parameter "楼层 底标高(mm)". When that text is not numeric, GetMTJUpHeight
' supplies it instead. GetMTCJ finds the overlapping object on layer MTJClass.MFno using
' IsOverGraphy1.
Imports Cad3DLib
Imports CadLib
Imports Func
Public Class SKFSClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 817
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim gr As New GraphyRec
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid, gr)
        If obj Is Nothing Then Exit Sub
        Dim FloorBottomStr As String = ""
        Dim FloorBottomCje As String = ""
        FloorBottomStr = MemoryProperDataClass.GetInsProperParam(gr.type, "楼层 底标高(mm)")
        Dim FloorBottom As Integer, MtjUpheight As Integer
        ' A non-numeric parameter switches to GetMTJUpHeight, which must fill FloorBottom; when it
        ' returns False nothing is drawn.
        If IsNumeric(FloorBottomStr) = False Then
            If MemoryProperDataClass.GetMTJUpHeight(CadObj, fno, fid, FloorBottom, MtjUpheight) = False Then
                Exit Sub
            End If
        Else
            FloorBottom = FloorBottomStr
        End If
        ' The object is used directly as a union outline, with no polyline conversion.
        Dim union As UnionBlock = obj
        Dim structx As String = GetunionData(union)
        Dim upheight As Integer = 0, bdheight As Integer = 0
        MemoryProperDataClass.GetBoardUDheight(CadObj, fno, fid, curfloorHeight, upheight, bdheight)
        Dim mtjinfo As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"
        ' Thickness is the fixed 0.01. Z is the floor bottom divided by div, so a bottom of -3000
        ' gives -3000/div.
        Dim H As String = "H=" & 0.01 & ";"
        Dim Z As String = "Z=" & FloorBottom / div & ";"
        Cad3D.AddBuildingElement(mtjinfo & "T=IfcPlate;" & H & Z & structx)
    End Sub
    Protected Function GetMTCJ(ByVal fno As Integer, ByVal fid As Integer, ByRef mfno As Integer, ByRef mfid As Integer) As Boolean
        Dim _obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If _obj Is Nothing Then Return False
        mfno = LayerObjectClass.Swalefno(fno, MTJClass.MFno)
        Dim fids() As Integer = Nothing
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(_obj, mbr)
        CadObj.GetLayerObj(mfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        ' Unlike JSJClass.GetMTCJ, only a Nothing array is rejected here, and overlap is tested
        ' with IsOverGraphy1; mfno is set even when False is returned.
        If fids Is Nothing Then Return False
        Dim i As Integer
        Dim obj2 As GraphicsBlock
        For Each i In fids
            obj2 = CadObj.GetObjValue(mfno, i)
            If OverlayClass.IsOverGraphy1(_obj, obj2) Then
                mfid = i
                Return True
            End If
        Next
        Return False
    End Function

End Class
