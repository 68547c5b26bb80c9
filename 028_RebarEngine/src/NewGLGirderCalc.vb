' Generates this girder's rebar in a fixed order: crossing members are found first, then side and
' top bars or a single-row set depending on PJFS, then bottom bars and other steel. Long-bar node
' data uses this class's own setting names.
Imports GraphicsMathLib
Public Class NewGLGirderCalc
    Inherits NewGirderRebarALQFG
    Private CrossGjClassName As String = "框架柱,墙柱,砼内墙,砼外墙,基础梁,次梁,框架梁,楼梯梁,独立梁,构造柱"
    Sub New()

    End Sub
    Public Overrides Sub Calc()
        InitParam()
        mBeam = CreateScondBeam(CrossGjClassName, False) '相交的构件
        ' With no crossing members the method stops here, so no bottom bars or other steel are
        ' produced either.
        If mBeam.Count = 0 Then
            Exit Sub
        End If
        HasCoverBeam(mBeam)
        Dim mPJFS = CBase.GetProItemValueByName("PJFS")
        Dim szPreFix As String = CBase.GetCalcSetValueByName("公共设置_SYYMJSQLDBZJWZCD")
        ' A PJFS value other than these two skips both branches but still gets bottom bars and
        ' other steel.
        If mPJFS = "矩形配筋" Then
            '生成支座两侧的连续侧面钢筋
            HooppjRebar()
            '上部钢筋结束
            RebarUpGj(szPreFix)
        ElseIf mPJFS = "单排配筋" Then
            FBJRebar()
        End If
        '下部钢筋结束
        RebarDownGj(szPreFix)
        '输出其他钢筋计算结果
        CalcOtherSteelResult(CBase, CBase.Kzdj, CBase.Tqd, CBase.JTBFL, RebarProperUtility.GetTypeNameDJ(ClassName))
    End Sub
    ''' <summary>
    ''' 获取长筋节点的信息
    ''' </summary>
    Protected Overrides Function GetCJRebarNodeData(ByRef pCJInfo As Calculate.CJInfoData) As Boolean
        Dim pQfg As New NewGirderRebarALQFG.QFGInfo
        pQfg.NoSupportName = "GLDBWJDGZ"
        pQfg.EmbeddedSupportName = "GLDBYLMJJD"
        pQfg.ReservedSupportName = "GLDBYLGJJD"
        pQfg.PlantingSupportName = "GLDBCYZJJD"
        ' Returns True whatever GetCustomCJNodeData does.
        GetCustomCJNodeData(pCJInfo, pQfg)
        Return True
    End Function

End Class
