' Turns one object on this layer into a slab for the 3D model. A polyline is first converted to a
' union outline, and the outline's text form travels with the element. When the layer item carries
' a nonzero id3, drawing goes to ADDXieMian2 with tip-board parameters. Otherwise a
' building-element string with thickness and base height is sent, for SLAB types only.
Imports Cad3DLib
Imports CadLib
Imports Func
Public Class MTJClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 807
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
        Dim mtjPly As Integer = MemoryProperDataClass.GetMTJPly(gr.type)
        Dim gtype As Integer = MemoryProperDataClass.GetGraphyType(gr.type)
        Dim union As UnionBlock = Nothing
        If TypeOf obj Is PolyLineBlock Then
            PolyToUnion(CType(obj, PolyLineBlock), union)
        Else
            union = obj
        End If
        ' An outline with no data produces nothing.
        If union.data.Count = 0 Then Exit Sub
        Dim structx As String = GetunionData(union)
        Dim l5cj As lay_cpt_item
        l5cj = MemoryProperDataClass.GetLay_cpt_item(gr.status)
        If l5cj.id3 <> 0 Then
            Dim cptpt1 As New PointDouble
            Dim cptpt2 As New PointDouble, curjzb1 As Double = 0, curjzb2 As Double = 0
            GetLay_cpt_tipboard_param(l5cj.id3, cptpt1, cptpt2, curjzb2, curjzb1)
            ADDXieMian2(fno, fid, obj.PenCode, union, structx, cptpt1, curjzb1, cptpt2, curjzb2, mtjPly, floorHeight)
        Else
            Dim bdheight As Double = 0, updheight As Double = 0
            MemoryProperDataClass.GetMTJUDHeight(CadObj, fno, fid, updheight, bdheight)
            Dim mtjinfo As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"
            ' H is the thickness and Z the bottom, both divided by div: with a top of -500 and a
            ' bottom of -900, H is 400/div and Z is -900/div.
            Dim H As String = "H=" & (updheight - bdheight) / div & ";"
            Dim Z As String = "Z=" & bdheight / div & ";"
            Select Case gtype
                Case GraphyType.SLAB
                    Cad3D.AddBuildingElement(mtjinfo & "T=IfcPlate;" & H & Z & structx)
            End Select
        End If
    End Sub
End Class
