' An area component that records the bottom face's area, which is 0 without a face, and sets
' IsStander to False when GetSolidBFaces returns more than one face.
Imports BIMBaseCS.Data
Imports CPTCalc.CalcGeometry3D

Public Class WMCptInfo
    Inherits AreaBaoWenDecorateCptInfo
    Public BottomArea As Double = 0
    Public IsStander As Boolean
    Public Sub New(ByVal elem As BPObject, type As String)
        MyBase.New(elem, type)
        If GetSolidBFaces(bw.Solid).Count > 1 Then
            IsStander = False
        Else
            IsStander = True
        End If
        If BottomFace IsNot Nothing Then
            BottomArea = BottomFace.Area
        End If
    End Sub
End Class
