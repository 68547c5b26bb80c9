' Builds info for an element measured by length. It takes the material from the povale lookup and
' the box and rounded heights from the solid. The length comes from the base line curves or,
' without a base line, from the box height. XS starts at 1.
Imports BIMBaseCS.Data
Imports CXSolidClass

Public Class XGCptInfo
    Inherits BaseCptInfo
    Implements ISolidCptInfo
    Public Material As String
    Public Lenght As Double
    Public XS As Double = 1   '9D需求，信息显示系数
    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Dim baseLineStr As String = GetBPValueStr(elem, "BaseLine")
        Dim baseLine As BaseLine = Nothing
        ' An empty BaseLine string skips JSON parsing, leaving baseLine Nothing.
        If baseLineStr <> "" Then
            baseLine = JsonHelper.JsonToT(Of BaseLine)(baseLineStr)

        End If

        ' The key is pubitem of the class id and object id joined as text, followed by "Material".
        ' Material stays Nothing when the key is absent.
        If povale.ContainsKey(pubitem(elem.dataKey.classId.ToString() + elem.dataKey.objectId.ToString()) + "Material") Then
            Me.Material = povale(pubitem(elem.dataKey.classId.ToString() + elem.dataKey.objectId.ToString()) + "Material")
        End If

        Dim solid As CxSolid = GetSolid(elem, "")

        If Not solid Is Nothing Then
            Me._solid = New CptSolid(solid)
            Me.Box = solid.Box
            Me._upHeight = CInt(Me.Box.Max.Z)
            Me._downHeight = CInt(Me.Box.Min.Z)
        End If

        If Not baseLine Is Nothing AndAlso baseLine.Data.Count > 0 Then
            ' Curve distances are summed and divided by 1000, so curves of 3000 and 1500 give 4.5.
            ' The fallback uses the Z extent, so 0 to 2800 gives 2.8.
            Me.Lenght = baseLine.Curves.Sum(Function(x) x.CalcDistance) / 1000
        Else
            Me.Lenght = (Me.Box.Max.Z - Me.Box.Min.Z) / 1000
        End If

    End Sub
    Private _solid As CptSolid
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return Me._solid
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()    '楼层的信息 XXXF  ZXXXF  Z1XXXF
        GetElementElevation()
    End Sub

End Class
