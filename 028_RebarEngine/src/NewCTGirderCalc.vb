''' <summary>
''' Computes rebar for one beam-like member by gathering the crossing members of the listed classes.
''' It then picks the stirrup and top-bar routines by the reinforcement mode, and always adds bottom
''' and other bars.
''' </summary>
Public Class NewCTGirderCalc
    Inherits NewGirderRebarALQFG
    Private CrossGjClassName As String = "框架柱,墙柱,砼内墙,砼外墙,基础梁,次梁,框架梁,楼梯梁,独立梁,构造柱"
    Public Overrides Sub Calc()
        InitParam()
        '梁所在位置的所有钢筋构件
        mBeam = CreateScondBeam(CrossGjClassName, False)
        ' With no crossing members nothing is computed, not even bottom bars.
        If mBeam.Count = 0 Then Exit Sub
        '判断是否有公共梁
        HasCoverBeam(mBeam)

        Dim DjType As String
        DjType = CBase.GetProItemValueByName("PJFS")
        Dim strSWtype As String
        strSWtype = CBase.GetCalcSetValueByName("公共设置_CTGJDJSLX")
        ' Any mode other than these two skips both branches, leaving only bottom and other bars.
        If DjType = "矩形配筋" Then
            '箍筋
            HooppjRebar()
            '上部钢筋
            RebarUpGj(strSWtype)
        ElseIf DjType = "单排配筋" Then
            FBJRebar()
        End If

        '下部筋
        RebarDownGj(strSWtype)
        '其它钢筋
        CalcOtherSteelResult(CBase, CBase.Kzdj, CBase.Tqd, CBase.JTBFL, RebarProperUtility.GetTypeNameDJ(ClassName))
    End Sub

    Protected Overloads Overrides Function GetCJRebarNodeData(ByRef pCJInfo As RebarEngine.Calculate.CJInfoData) As Boolean
        Dim tempQFGInfo As New QFGInfo
        tempQFGInfo.NoSupportName = "CTDBWJDGZ"
        tempQFGInfo.EmbeddedSupportName = "CTDBYLMJJD"
        tempQFGInfo.ReservedSupportName = "CTDBYLGJJD"
        tempQFGInfo.PlantingSupportName = "CTDBCYZJJD"

        ' Returns True whatever GetCustomCJNodeData finds.
        GetCustomCJNodeData(pCJInfo, tempQFGInfo)
        Return True
    End Function

End Class
