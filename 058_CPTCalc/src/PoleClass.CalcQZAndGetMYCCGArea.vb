' Defines two overloads of GetMYCCGArea and CalcQZ for PoleClass. Each overload sums, over a
' collection of LevelAreaGraphy segments, CalcLen times the part of each segment's height span
' that falls inside a band measured from the pole's downHeight. CalcQZ first gets line lengths
' from GetPoleBoardAverPly, then chooses a rectangular, circular or polygonal calculation based on
' strAreaType.
Imports CPTCalc.CalcDADW
Imports CPTCalc.m
Imports CptTjNamespace
Imports CPTCalc.WizardNameSpace

Partial Public Class PoleClass
    Inherits BaseGraphy
    '房间名称
    '地面上的高度
    '下部分高度
    '坡杆标识
    '坡杆宽度
    '坡杆高度
    '方法
    '按照共梁布置 计算喷涂面积
    Private Function GetMYCCGArea(colGZZMYCParam As Collection, ByVal cgHeight As Double) As Double
        '满足条件的美容层面层面积和
        Dim mycArea, curMycArea As Double
        If colGZZMYCParam Is Nothing OrElse colGZZMYCParam.Count = 0 Then
            ' In a Double function, Nothing converts to 0.0, so an empty or missing collection
            ' gives an area of 0.
            Return Nothing
        End If
        curMycArea = 0.0
        For Each memberR As LevelAreaGraphy In colGZZMYCParam
            ' Only the part of a segment above downHeight + cgHeight is counted. For example, with
            ' downHeight 0, cgHeight 3, a segment from 2 to 5 and CalcLen 4, the area is 4 × (5 −
            ' 3) = 8.
            If memberR.upheight > downHeight + cgHeight Then
                If memberR.downheight > downHeight + cgHeight Then
                    curMycArea += (memberR.areaGraphy.CalcLen * (memberR.upheight - memberR.downheight))
                Else
                    curMycArea += (memberR.areaGraphy.CalcLen * (memberR.upheight - (downHeight + cgHeight)))
                End If
            End If
        Next
        mycArea = curMycArea
        Return mycArea
    End Function
    '按照共梁布置 计算喷涂面积
    Private Function GetMYCCGArea(colGZZMYCParam As Collection, CGCondition As Double, ByVal cgHeight As Double) As Double
        '满足条件的美容层面层面积和
        Dim mycArea, curMycArea As Double
        If colGZZMYCParam Is Nothing OrElse colGZZMYCParam.Count = 0 Then
            Return Nothing
        End If
        curMycArea = 0.0
        For Each memberR As LevelAreaGraphy In colGZZMYCParam
            ' Only segments that overlap the band from downHeight + CGCondition to downHeight +
            ' cgHeight are counted.
            If memberR.upheight > downHeight + CGCondition AndAlso memberR.downheight < downHeight + cgHeight Then
                ' The four branches cut the segment to the band at its bottom, its top, both or
                ' neither. For example, with CGCondition 1, cgHeight 3 and a segment from 0 to 2,
                ' the counted height is 2 − 1 = 1.
                If memberR.downheight > downHeight + CGCondition Then
                    If memberR.upheight > downHeight + cgHeight Then
                        curMycArea += (memberR.areaGraphy.CalcLen * (downHeight + cgHeight - memberR.downheight))
                    Else
                        curMycArea += (memberR.areaGraphy.CalcLen * (memberR.upheight - memberR.downheight))
                    End If
                Else
                    If memberR.upheight > downHeight + cgHeight Then
                        curMycArea += (memberR.areaGraphy.CalcLen * (downHeight + cgHeight - (downHeight + CGCondition)))
                    Else
                        curMycArea += (memberR.areaGraphy.CalcLen * (memberR.upheight - (downHeight + CGCondition)))
                    End If
                End If
            End If
        Next
        mycArea = curMycArea
        Return mycArea
    End Function
    Private Sub CalcQZ()
        Dim curLineLength As Double = 0
        Dim curLineLengthFD As Double = 0
        Dim curLineLengthMW As Double = 0
        ' This collection and curLineLengthFD are passed to GetPoleBoardAverPly together with the
        ' base parameters.
        Dim strLevelAndAreasJson As New Collection
        '计算喷涂基本参数
        curLineLength = GetPoleBoardAverPly(curEle, CurGraphy, colFloor, Nothing, Nothing, Nothing, False, PubModule.CGCondition, curLineLengthFD, 0, 0, 0, strLevelAndAreasJson)
        ' When IsUD returns False, strAreaType is forced to the null area type, so the polygonal
        ' calculation is used.
        If IsUD(m_doc, curEle, CurGraphy) = False Then
            strAreaType = ConstFront.strNullArea
        End If
        '柱子
        Select Case strAreaType
            Case ConstFront.strNormalArea
                '计算喷涂面积
                Dim width, depth As Double
                If Slanted = True Then
                    width = Me.SlantedPoleWidth
                    depth = Me.SlantedPoleHeight
                Else
                    CalcArea(Me.CurGraphy, width, depth, 0)
                End If
                ' CInt rounds width and depth to whole numbers before the rectangular calculation.
                CalcQZRect(CInt(width), CInt(depth), curLineLength, curLineLengthFD, curLineLengthMW)
            Case ConstFront.strArriAcisArea
                CalcQZCircle(curLineLength, curLineLengthFD, curLineLengthMW)
            Case ConstFront.strNullArea
                CalcQZPoly(curLineLength, curLineLengthFD, curLineLengthMW)
        End Select
    End Sub
End Class
