' Builds info for a wall-like element from a BPObject. Its solid supplies only the box, and the
' base line, optionally shifted sideways by LineOffset, becomes line graphics. The area outline
' comes from that line and half the Thick value. Heights come from the rounded box Z range, and
' Height is their difference.
Imports BIMBaseCS.Data
Imports CadLib
Imports CXSolidClass

Public Class WQJSJCptInfo
    Inherits BaseCptInfo
    Implements ILineCptInfo
    Public IsRect As Boolean      '是否矩形
    Public PolygonWallArea As Double  '门洞实际墙体面积
    Public Width As Double


    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Dim solid As CxSolid = Nothing
        solid = GetSolid(elem, "")
        If Not solid Is Nothing Then
            Me.Box = solid.Box
        End If


        Dim w1 = GetBPValueDbl(elem, "Width")
        Dim w2 = GetBPValueDbl(elem, "UnprojectedWidth")
        ' IsRect is True only when Width and UnprojectedWidth are exactly equal; 900 against 900
        ' gives True, but 900 against 900.5 gives False.
        Me.IsRect = (w1 = w2)

        Dim baseLine = JsonHelper.JsonToT(Of BaseLine)(GetBPValueStr(elem, "BaseLine"))
        Dim offset = GetBPValueDbl(elem, "LineOffset")
        If Not baseLine Is Nothing AndAlso baseLine.Data.Count > 0 Then
            Dim cx = baseLine.Data(0).GetCurve

            ' A positive offset turns the line direction a quarter turn about Z one way, and a
            ' negative offset the other way. The line then moves by the absolute offset. Non-line
            ' curves are not moved.
            If offset <> 0 Then
                Dim b = 1
                If offset < 0 Then
                    b = -1
                Else
                    b = 1
                End If
                If TypeOf cx Is CxLine Then
                    Dim dir = CType(cx, CxLine).Direction
                    Dim newD = MeMatrix.MatrixRotationOnZ(dir, Math.PI * b / 2)
                    cx = cx.CreateTransformed(CxTransform.TranslateTranform(newD * Math.Abs(offset)))
                Else
                End If
            End If
            Me._lineGraphics = TransformCx2DAnd3D.CxCurveToGraphicsBlock(cx)
        End If
        ' Box is read here whether or not a solid was found.
        Me._upHeight = CInt(Me.Box.Max.Z)
        Me._downHeight = CInt(Me.Box.Min.Z)

        Me.Height = UpHeight - DownHeight
        Me.Width = GetBPValueDbl(elem, "Thick")

        ' GetAreaObj receives half the thickness, so Thick 200 passes 100. It depends on
        ' LineGraphics having been set from the base line.
        Me._areaGraphics = CalcGeometry2D.GetAreaObj(Me.LineGraphics, Width / 2)


    End Sub

    Private _lineGraphics As GraphicsBlock
    Public ReadOnly Property LineGraphics As GraphicsBlock Implements ILineCptInfo.LineGraphics
        Get
            Return Me._lineGraphics
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub

End Class
