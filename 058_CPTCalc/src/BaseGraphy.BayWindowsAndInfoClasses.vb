' Reads bay-window family parameters from a Revit family instance, converts them from feet to
' millimetres (304.8 mm per foot), and turns them into plan outlines. GetBayWindowsHoleGarphy2
' calls GetBayWindows to get the board length and height, builds two closed seven-point outlines
' around the insertion point, and rotates them by the instance rotation. The bay-window lookups
' try the type element (found through GetTypeId and m_doc) before the instance, so a type value
' wins when both exist. The string lookups instead scan instance parameters first. A regex-based
' number extractor and small data holder classes complete the class.
Imports Autodesk.Revit.DB
Imports CadLib
Imports ComponentLib
Imports CptLib
Imports GraphicsMathLib
Imports RevitLib

Imports PF = CPTCalc.CptCalcParamsTranslate.PublicFactory


Partial Public Class BaseGraphy

    ''' <summary>
    ''' Sets boardlong and boardhegiht in millimetres, choosing the branch by the symbol's family
    ''' name. If no branch matches, both arguments stay as the caller passed them, and a missing
    ''' height parameter also leaves boardhegiht unchanged. A missing width parameter adds 0 to the
    ''' length.
    ''' </summary>
    Private Sub GetBayWindows(elem As FamilyInstance, ByRef boardlong As Double, ByRef boardhegiht As Double)
        If elem.Symbol.FamilyName = STR_BayWindows_FA_One OrElse elem.Symbol.FamilyName = STR_BayWindows_FA_One2 Then
            ' This is the type parameter first and the instance parameter as fallback, a pattern
            ' every lookup below repeats.
            Dim para = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), PF.StrStyle_High)
            If para Is Nothing Then
                para = RevitVersionClass.GetElemParameter(elem, PF.StrStyle_High)
            End If
            If para IsNot Nothing Then
                boardhegiht = CTDbl(para.AsDouble * 304.8)
            End If
            Dim para2 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), PF.StrStyle_Width)
            If para2 Is Nothing Then
                para2 = RevitVersionClass.GetElemParameter(elem, PF.StrStyle_Width)
            End If
            If para2 IsNot Nothing Then
                ' CInt rounds to the nearest whole number, so widths become whole millimetres
                ' while the height keeps CTDbl's result.
                boardlong = CInt(para2.AsDouble * 304.8)
            End If
        ElseIf elem.Symbol.FamilyName = STR_BayWindows_LI_OneTwo OrElse elem.Symbol.FamilyName = STR_BayWindows_FA_Angle Then
            ' For these families the length is twice the STR_SideWidth value plus the
            ' STR_LeftWidth value, e.g. side 600 and left 1800 give 600*2 + 1800 = 3000.
            Dim width1 As Double = 0
            Dim width2 As Double = 0
            Dim para = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), PF.StrStyle_High)
            If para Is Nothing Then
                para = RevitVersionClass.GetElemParameter(elem, PF.StrStyle_High)
            End If
            If para IsNot Nothing Then
                boardhegiht = CTDbl(para.AsDouble * 304.8)
            End If
            Dim para2 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), STR_LeftWidth)
            If para2 Is Nothing Then
                para2 = RevitVersionClass.GetElemParameter(elem, STR_LeftWidth)
            End If
            Dim para3 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), STR_SideWidth)
            If para3 Is Nothing Then
                para3 = RevitVersionClass.GetElemParameter(elem, STR_SideWidth)
            End If
            If para3 IsNot Nothing Then
                width1 = para3.AsDouble * 304.8
            End If
            If para2 IsNot Nothing Then
                width2 = CInt(para2.AsDouble * 304.8)
            End If
            boardlong = width1 * 2 + width2
        ElseIf elem.Symbol.FamilyName = STR_BayWindows_LI_Three Then
            Dim width1 As Double = 0
            Dim width2 As Double = 0
            Dim para = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), PF.StrStyle_High)
            If para Is Nothing Then
                para = RevitVersionClass.GetElemParameter(elem, PF.StrStyle_High)
            End If
            If para IsNot Nothing Then
                boardhegiht = CTDbl(para.AsDouble * 304.8)
            End If
            ' Here STR_LeftWidth gives the term counted once and the literal name "LeftWidth"
            ' gives the term counted twice, e.g. 1500 and 500 give 500*2 + 1500 = 2500.
            Dim para3 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), STR_LeftWidth)
            If para3 Is Nothing Then
                para3 = RevitVersionClass.GetElemParameter(elem, STR_LeftWidth)
            End If
            Dim para2 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), "LeftWidth")
            If para2 Is Nothing Then
                para2 = RevitVersionClass.GetElemParameter(elem, "LeftWidth")
            End If
            If para2 IsNot Nothing Then
                width1 = para2.AsDouble * 304.8
            End If
            If para3 IsNot Nothing Then
                width2 = CInt(para3.AsDouble * 304.8)
            End If
            boardlong = width1 * 2 + width2
        ElseIf elem.Symbol.FamilyName = STR_BayWindows_LI_Four Then
            ' The length is the STR_Style_Width3 value plus the rounded STR_Style_Width2 value,
            ' e.g. 900 + 1200 = 2100.
            Dim width2 As Double = 0
            Dim height As Double = 0
            Dim para = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), PF.StrStyle_High)
            If para Is Nothing Then
                para = RevitVersionClass.GetElemParameter(elem, PF.StrStyle_High)
            End If
            If para IsNot Nothing Then
                boardhegiht = CTDbl(para.AsDouble * 304.8)
            End If
            Dim para3 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), STR_Style_Width2)
            If para3 Is Nothing Then
                para3 = RevitVersionClass.GetElemParameter(elem, STR_Style_Width2)
            End If
            Dim para2 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), STR_Style_Width3)
            If para2 Is Nothing Then
                para2 = RevitVersionClass.GetElemParameter(elem, STR_Style_Width3)
            End If
            If para3 IsNot Nothing Then
                width2 = CInt(para3.AsDouble * 304.8)
            End If
            If para2 IsNot Nothing Then
                height = para2.AsDouble * 304.8
            End If
            boardlong = height + width2
        ElseIf elem.Symbol.FamilyName = STR_BayWindows_LI_Six OrElse elem.Symbol.FamilyName = STR_BayWindows_LI_Seven OrElse elem.Symbol.FamilyName = STR_BayWindows_LI_Eight Then
            ' The length is D2 minus the STR_Style_Width4 value plus a final term. That term is D1
            ' when D1 is positive and otherwise the STR_Style_Depth2 value.
            Dim width1 As Double = 0
            Dim width2 As Double = 0
            Dim width3 As Double = 0
            Dim width4 As Double = 0
            Dim height As Double = 0
            Dim para = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), PF.StrStyle_High)
            If para Is Nothing Then
                para = RevitVersionClass.GetElemParameter(elem, PF.StrStyle_High)
            End If
            If para IsNot Nothing Then
                boardhegiht = CTDbl(para.AsDouble * 304.8)
            End If
            Dim para2 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), "D2")
            If para2 Is Nothing Then
                para2 = RevitVersionClass.GetElemParameter(elem, "D2")
            End If
            Dim para3 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), STR_Style_Width4)
            If para3 Is Nothing Then
                para3 = RevitVersionClass.GetElemParameter(elem, STR_Style_Width4)
            End If
            Dim para4 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), "D1")
            If para4 Is Nothing Then
                para4 = RevitVersionClass.GetElemParameter(elem, "D1")
            End If
            Dim para_Depth = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), STR_Style_Depth2)
            If para_Depth Is Nothing Then
                para_Depth = RevitVersionClass.GetElemParameter(elem, STR_Style_Depth2)
            End If
            If para_Depth IsNot Nothing Then
                height = para_Depth.AsDouble * 304.8
            End If
            If para4 IsNot Nothing Then
                width3 = CInt(para4.AsDouble * 304.8)
            End If
            If para2 IsNot Nothing Then
                width1 = CInt(para2.AsDouble * 304.8)
            End If
            If para3 IsNot Nothing Then
                width2 = CInt(para3.AsDouble * 304.8)
            End If
            ' IIf returns Object, which is converted back to Double. E.g. D2 = 3000, width 200, D1
            ' = 0 and depth 600 give 3000 - 200 + 600 = 3400.
            width4 = IIf(width3 > 0, width3, height)
            boardlong = width1 - width2 + width4
        End If

    End Sub
    ''' <summary>
    ''' Returns the opening outline and passes the board outline out through Boardobj, both as
    ''' closed polylines in millimetres. It also sets the opening and board elevations: the hole
    ''' rises from the location Z by the style height, and the board hangs below Z by the height
    ''' from GetBayWindows.
    ''' </summary>
    Private Function GetBayWindowsHoleGarphy2(elem As FamilyInstance, ByRef holeUpHeight As Double, ByRef holeDownHeight As Double, ByRef BoardUpHeight As Double, ByRef BoardDownHeight As Double, ByRef Boardobj As GraphicsBlock) As GraphicsBlock
        Dim l As LocationPoint = elem.Location
        Dim pt1 As New PointDouble(l.Point.X * 304.8, l.Point.Y * 304.8)
        ' Revit gives the rotation in radians, and RotatePoint is given degrees.
        Dim angle As Double = l.Rotation / Math.PI * 180
        '计算洞口下皮高度
        Dim hei As Double = 0
        Dim dep As Double = 0
        Dim boardhei As Double = 0
        ' hei is the opening height, dep is the along-wall extent of the opening outline, and
        ' boardhei is how far both outlines reach out from the wall. All three are rounded to
        ' whole millimetres.
        Dim para = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), PF.StrStyle_HighStyle)
        Dim para2 = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), STR_Height6)
        Dim para_Depth = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), PF.StrStyle_Depth)
        If para Is Nothing Then
            para = RevitVersionClass.GetElemParameter(elem, PF.StrStyle_HighStyle)
        End If
        If para2 Is Nothing Then
            para2 = RevitVersionClass.GetElemParameter(elem, STR_Height6)
        End If
        If para_Depth Is Nothing Then
            para_Depth = RevitVersionClass.GetElemParameter(elem, PF.StrStyle_Depth)
        End If
        If para Is Nothing Then
            para = RevitVersionClass.GetElemParameter(elem, PF.StrStyle_HighStyle)
        End If
        If para2 Is Nothing Then
            para2 = RevitVersionClass.GetElemParameter(elem, STR_Height6)
        End If
        If para_Depth Is Nothing Then
            para_Depth = RevitVersionClass.GetElemParameter(elem, PF.StrStyle_Depth)
        End If
        If para IsNot Nothing Then
            hei = CInt(para.AsDouble * 304.8)
        End If
        If para2 IsNot Nothing Then
            dep = CInt(para2.AsDouble * 304.8)
        End If
        If para_Depth IsNot Nothing Then
            boardhei = CInt(para_Depth.AsDouble * 304.8)
        End If
        '先获取洞口的宽和高，然后再求出墙厚
        Dim holewidth As Double = 0
        Dim holeheight As Double = 0
        Call GetBayWindows(elem, holewidth, holeheight)
        ' E.g. Z = 3 ft gives a hole bottom of 914.4. With hei 1500 the hole top is 2414.4, and
        ' with a board height of 100 the board spans 814.4 to 914.4.
        holeDownHeight = l.Point.Z * 304.8
        holeUpHeight = holeDownHeight + hei
        BoardUpHeight = holeDownHeight
        BoardDownHeight = BoardUpHeight - holeheight
        Dim wallwidth As Double = 0
        Dim hostwallbackspan = 0.0
        ' The back span is read only from the instance. It shortens the outward leg's return along
        ' the wall.
        Dim parameter = RevitVersionClass.GetElemParameter(elem, STR_BackSpan)
        If parameter IsNot Nothing Then
            hostwallbackspan = parameter.AsDouble * 304.8
        End If
        Dim hostwall = elem.Host
        If hostwall IsNot Nothing AndAlso TypeOf hostwall Is Wall Then
            wallwidth = DirectCast(hostwall, Wall).Width * 304.8
        End If
        ' The outline starts half the opening width along the wall from the insertion point and
        ' half the wall thickness off it, which puts it on one wall face.
        Dim jk As Double = dep / 2
        Dim wallwidth2 As Double = wallwidth / 2
        ' The seven points trace a path across the wall thickness, along the wall by dep, out by
        ' boardhei, back along by the back span, and back to the starting face. The last point
        ' repeats the first to close the shape. Mirrored instances flip every Y offset so the
        ' projection lies on the other side.
        Dim boardline(6) As PointDouble
        If elem.Mirrored Then
            boardline(0) = New PointDouble(pt1.X + jk, pt1.Y + wallwidth2)
            boardline(1) = New PointDouble(boardline(0).X, boardline(0).Y - wallwidth)
            boardline(2) = New PointDouble(boardline(1).X - dep, boardline(1).Y)
            boardline(3) = New PointDouble(boardline(2).X, boardline(2).Y + boardhei)
            boardline(4) = New PointDouble(boardline(3).X + hostwallbackspan, boardline(3).Y)
            boardline(5) = New PointDouble(boardline(4).X, boardline(4).Y - (boardhei - wallwidth))
            boardline(6) = boardline(0)
        Else
            boardline(0) = New PointDouble(pt1.X + jk, pt1.Y - wallwidth2)
            boardline(1) = New PointDouble(boardline(0).X, boardline(0).Y + wallwidth)
            boardline(2) = New PointDouble(boardline(1).X - dep, boardline(1).Y)
            boardline(3) = New PointDouble(boardline(2).X, boardline(2).Y - boardhei)
            boardline(4) = New PointDouble(boardline(3).X + hostwallbackspan, boardline(3).Y)
            boardline(5) = New PointDouble(boardline(4).X, boardline(4).Y + (boardhei - wallwidth))
            boardline(6) = boardline(0)
        End If
        ' Points are built unrotated and then rotated in place about pt1 by the instance angle.
        For i = 0 To boardline.Length - 1
            ComponentMath.RotatePoint(boardline(i), angle, pt1)
        Next
        '画板
        Dim line2(6) As PointDouble
        ' This is the same shape as the opening outline, but its along-wall length is the board
        ' length from GetBayWindows instead of dep.
        If elem.Mirrored Then
            line2(0) = New PointDouble(pt1.X + jk, pt1.Y + wallwidth2)
            line2(1) = New PointDouble(line2(0).X, line2(0).Y - wallwidth)
            line2(2) = New PointDouble(line2(1).X - holewidth, line2(1).Y)
            line2(3) = New PointDouble(line2(2).X, line2(2).Y + boardhei)
            line2(4) = New PointDouble(line2(3).X + hostwallbackspan, line2(3).Y)
            line2(5) = New PointDouble(line2(4).X, line2(4).Y - (boardhei - wallwidth))
            line2(6) = line2(0)
        Else
            line2(0) = New PointDouble(pt1.X + jk, pt1.Y - wallwidth2)
            line2(1) = New PointDouble(line2(0).X, line2(0).Y + wallwidth)
            line2(2) = New PointDouble(line2(1).X - holewidth, line2(1).Y)
            line2(3) = New PointDouble(line2(2).X, line2(2).Y - boardhei)
            line2(4) = New PointDouble(line2(3).X + hostwallbackspan, line2(3).Y)
            line2(5) = New PointDouble(line2(4).X, line2(4).Y + (boardhei - wallwidth))
            line2(6) = line2(0)
        End If
        For i = 0 To line2.Length - 1
            ComponentMath.RotatePoint(line2(i), angle, pt1)
        Next
        '画板
        Boardobj = LayerObjectClass.ConstructGraphy(line2)
        '处理完毕
        Return LayerObjectClass.ConstructGraphy(boardline)

    End Function
    ''' <summary>
    ''' 获取字符串形式参数，先遍历实例参数，如果没有再找定义参数，返回第一个找到包含此name的参数
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="PName"></param>
    ''' <returns></returns>
    Protected Function GetElemParameterString(elem As Element, PName As String) As String
        ' An exact name match returns at once, instance before type. Otherwise the last parameter
        ' whose name contains PName wins, and a type match overrides an instance one. An empty
        ' string is returned when nothing matches.
        Dim re As String = ""
        '遍历实例参数
        For Each para As Parameter In elem.Parameters
            If para.Definition.Name = PName Then
                Return para.AsString
            ElseIf para.Definition.Name.Contains(PName) Then
                re = para.AsString
            End If
        Next
        ' The type element can be Nothing, in which case only instance parameters are searched.
        Dim ele As Element = m_doc.GetElement(elem.GetTypeId)
        If ele IsNot Nothing Then
            '遍历定义参数
            For Each para As Parameter In ele.Parameters
                If para.Definition.Name = PName Then
                    Return para.AsString
                ElseIf para.Definition.Name.Contains(PName) Then
                    re = para.AsString
                End If
            Next
        End If
        Return re
    End Function
    ''' <summary>
    ''' pNames needs at least one element. An exact match on pNames(0) returns at once. Otherwise
    ''' partial matches of pNames(0) from instance and type are collected, and each later name
    ''' narrows that set, skipping a name that matches none and stopping once one remains. E.g.
    ''' names {"Width","Left"} with candidates "Left Width" and "Right Width" leave "Left Width".
    ''' </summary>
    Protected Function GetElemParameterString(elem As Element, pNames As String()) As String
        '匹配优先级：参数名等于优先级高，越靠前的pname越优先；倒排优先级相同选第一个找到的；
        Dim name = pNames(0)
        Dim bestmatchs As New List(Of Parameter)
        '遍历实例参数
        For Each para As Parameter In elem.Parameters
            If para.Definition.Name = name Then
                Return para.AsString
            ElseIf para.Definition.Name.Contains(name) Then
                bestmatchs.Add(para)
            End If
        Next
        Dim ele As Element = m_doc.GetElement(elem.GetTypeId)
        If ele IsNot Nothing Then
            '遍历定义参数
            For Each para As Parameter In ele.Parameters
                If para.Definition.Name = name Then
                    Return para.AsString
                ElseIf para.Definition.Name.Contains(name) Then
                    bestmatchs.Add(para)
                End If
            Next
        End If
        If bestmatchs.Count = 0 Then
            Return ""
        ElseIf bestmatchs.Count = 1 Then
            Return bestmatchs(0).AsString
        Else
            ' Count on the array is the LINQ extension, equal to its length.
            For i = 1 To pNames.Count - 1
                Dim tmp As New List(Of Parameter)
                name = pNames(i)
                For Each para2 As Parameter In bestmatchs
                    If para2.Definition.Name.Contains(name) Then
                        tmp.Add(para2)
                    End If
                Next
                If tmp.Count = 0 Then
                    Continue For
                End If
                bestmatchs = tmp
                If bestmatchs.Count = 1 Then
                    Exit For
                End If
            Next
            ' Remaining ties go to the first candidate, so instance parameters beat type
            ' parameters because they were added first.
            Return bestmatchs(0).AsString
        End If
    End Function
    ''' <summary>
    ''' Orders OtherInfo by height, ascending. Double.CompareTo places NaN before every number.
    ''' </summary>
    Class OtherInfoCmp
        Implements IComparer(Of OtherInfo)
        Public Function Compare(x As OtherInfo, y As OtherInfo) As Integer Implements IComparer(Of OtherInfo).Compare
            Return x.height.CompareTo(y.height)
        End Function
    End Class
    ''' <summary>
    ''' Holds a height, the key OtherInfoCmp orders by, together with a list of OverObjClass
    ''' objects.
    ''' </summary>
    Public Class OtherInfo
        Public height As Double
        Public listObj As List(Of OverObjClass)
    End Class
    ''' <summary>
    ''' Pairs a Revit curve with its element and an integer priority.
    ''' </summary>
    Public Class LineOverLineInfo3D
        Public curve As Curve
        Public elem As Element
        Public priority As Integer
    End Class
#Region "补充两线以上的函数"
    '墙信息
    Protected Class WallInfo
        Public isArc As Boolean
        Public direction, orgin As XYZ
    End Class
    '线信息
    Protected Class LineInfo
        Public isArc As Boolean
        Public direction, orgin, spt, ept As XYZ
    End Class

    ''' <summary>
    ''' Pairs two Revit edges with a graphics block for each, plus a width.
    ''' </summary>
    Private Class TrenchInfo
        Public curve1 As Edge
        Public curve2 As Edge
        Public Obj1 As GraphicsBlock
        Public Obj2 As GraphicsBlock
        Public width As Double
    End Class

#End Region
    ''' <summary>
    ''' 获取字符串中第一个数值类型的
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    Protected Function GetValue(str As String) As Double
        ' A string IsNumeric accepts as a whole converts directly. Otherwise the first signed
        ' decimal in it is returned, e.g. "H=-12.5mm" gives -12.5 and "x.5" gives 0.5. With no
        ' digits the function reaches its end and returns 0, the Double default.
        If IsNumeric(str) Then
            Return CDbl(str)
        End If
        Dim mat As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(str, "[+-]?((\d+(?:\.\d+)?)|(\.\d+))")
        If mat.Success Then
            Return CDbl(mat.Value)
        End If
    End Function
End Class
