' 交叉构件信息: what crosses a vertical member at its top or bottom, written from its callers (019
' IntersectionFilteringClass, which works the three values out; 027 CivilDefenseWallClass and WallBaseGraphy, which
' read them). A placeholder that stands for no crossing carries Double.MaxValue as eleHeight.
Namespace Calculate
    Public Class CrossInfoClass
        ''' <summary>构件外部长度: how far the crossing member reaches past the member's own top or bottom (mm).</summary>
        Public crossHeight As Double
        ''' <summary>构件内部长度: the crossing member's height (mm).</summary>
        Public eleHeight As Double
        ''' <summary>The crossing member's cover on the face the bars anchor in (mm).</summary>
        Public bhc As Double

        Public Sub New(ByVal crossHeight As Double, ByVal eleHeight As Double, ByVal bhc As Double)
            Me.crossHeight = crossHeight
            Me.eleHeight = eleHeight
            Me.bhc = bhc
        End Sub
    End Class
End Namespace
