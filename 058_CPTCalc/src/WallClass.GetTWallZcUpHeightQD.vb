' Works out a start elevation in millimetres for a wall element from the mode of a configured
' calculation method: it looks at crossing girders first, then crossing floors, and falls back to
' class-level heights. It also builds a four-curve outline from a wall's location curve, collects
' the side faces and summed area of a solid, and derives a thickness from the lowest edge loop of
' an element. The members share the class fields upheight, downHeight, zcDownHeight, height,
' m_doc, m_app and curEle. Revit internal feet become millimetres through the factor 304.8.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Structure

Imports CadLib
Imports GraphicsMathLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
#Region "变量"

    '墙体参数

#End Region

#Region "起点计算算法"
    ''' <summary>
    '''墙全部往上偏移，以背景图得到新的标高（偏移量为上报卡标的地面标高值）
    ''' </summary>
    ''' <param name="elem">需要起拱的墙体</param>
    ''' <returns>得到新的偏移量</returns>
    ''' <remarks></remarks>
    Private Function GetTWallZcUpHeightQD(elem As Element, colCrossFloor As Collection, colCrossGirder As Collection, listLevels As List(Of Element)) As Integer
        ' The mode string of this method chooses the branch below. A mode that matches no Case
        ' leaves qdValue at its default of 0.
        Dim qdMet As CptLib.CalcMethod = GetMethodQDValue("36708")
        '计算准则
        '过0模式
        '两面交接偏移
        '两面垂直交接偏移
        '立面交接偏移
        '起点固定
        Dim wMlineObj As GraphicsBlock
        ' wPly is the wall thickness from its type. The girder loops pass it to IsAnGirder
        ' together with the midline to reject girders that the wall itself counts as.
        Dim wPly As Double
        Dim Wobj As GraphicsBlock
        Dim qdValue As Integer
        ' Three wall inputs are read once and shared by every branch: the midline is used for the
        ' parallel test, and the wall graphic for the plan-overlap tests against girder and board
        ' areas.
        wMlineObj = GetWallMidlineObj(elem)
        wPly = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, elem)
        Wobj = GetWallGraphy(elem)
        ' Every crossing-based branch uses the same filter chain for girders: class name check,
        ' parallel to the midline, not an IsAnGirder match, vertical overlap through IsCross, then
        ' plan overlap. Only a girder that passes all of them counts. Girders always win over
        ' floors, and floors are read only when no girder qualified.
        Select Case qdMet.mode
            Case "过0模式"
                '过0模式，顶梁和顶板
                If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
                    qdValue = upheight
                Else
                    '顶梁 宽度取最大的那个，求梁底的最大的那个
                    Dim gRef As Double = Double.MaxValue
                    Dim gPly As Double = Int32.MinValue

                    Dim gNum As Integer = 0
                    If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
                        For Each g As Element In colCrossGirder
                            ' A girder whose component class name under key "20683" equals "33000"
                            ' is left out of every girder loop in this method.
                            If (ElevationLib.MemoryProperDataClass.GetComponentClassName(g, g.Document, "20683") <> "33000") Then

                                Dim height As Double = 0
                                Dim ply As Double = 0
                                Dim gobj As GraphicsBlock = GriderClass.GetGirderLine(g)
                                ' GetGriderHeight fills ply and height by reference. height feeds
                                ' the IsAnGirder test, and ply is the value compared to pick the
                                ' widest girder.
                                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, g, ply, height, m_app)
                                If LayerObjectClass.IsParallelObj(gobj, wMlineObj) AndAlso (Not BaseGraphy.IsAnGirder(wMlineObj, wPly, gobj, height)) Then
                                    Dim quudh As Double = 0
                                    Dim quddh As Double = 0
                                    ' This fills the girder's two absolute heights by reference.
                                    ' quddh is the one stored as the result in this mode.
                                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, g, quddh, quudh)

                                    ' Only girders whose height range meets the wall's range
                                    ' between upheight and downHeight, with zero tolerance, go on
                                    ' to the plan test.
                                    If BaseGraphy.IsCross(upheight, downHeight, quudh, quddh, 0) Then
                                        Dim gqObj As GraphicsBlock = constructGirderAreaObj(g)
                                        If gqObj IsNot Nothing Then
                                            ' The plan-overlap test between the wall graphic and
                                            ' the girder area decides whether the girder really
                                            ' caps this wall.
                                            If OverlayClass.IsOverGraphy1(Wobj, gqObj) Then
                                                ' A strict greater-than keeps the first of several
                                                ' equally wide girders. For example, plies 200, 300,
                                                ' 300 select the second girder's quddh.
                                                If ply > gPly Then
                                                    gRef = quddh
                                                    gPly = ply
                                                End If
                                                gNum = gNum + 1
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        Next
                    End If
                    ' qdValue is an Integer, so the Double height is rounded to the nearest whole
                    ' millimetre on assignment.
                    If gNum > 0 Then
                        qdValue = gRef
                    Else
                        ' gPly is reset so that the floor loop reuses it as the running maximum
                        ' board thickness.
                        gPly = Int32.MinValue
                        Dim bref As Double = 0
                        Dim bobj As GraphicsBlock = Nothing
                        Dim bnum As Integer = 0
                        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0 Then
                            For Each f As Element In colCrossFloor
                                Dim quddh As Double = 0
                                Dim quudh As Double = 0
                                ' Boards return their two absolute heights in the opposite
                                ' argument order to the girder call above, and IsCross receives
                                ' them in the same order as they were filled.
                                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, f, quddh, quudh)

                                If BaseGraphy.IsCross(upheight, downHeight, quddh, quudh, 0) Then
                                    bobj = GetBoardBottomAreaObj(f)
                                    If bobj IsNot Nothing Then
                                        If OverlayClass.IsOverGraphy1(Wobj, bobj) Then
                                            Dim boardByType As Double
                                            Dim str As Boolean = False
                                            '20200813
                                            boardByType = BoardClass.GetBoardXS(m_doc, m_app, f, str)
                                            Dim boardPly As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, f)
                                            Dim bpos As Double = 0
                                            If Math.Abs(boardByType - 1) < 1 / 1000 Then
                                                bpos = quudh
                                            Else
                                                ' For any other coefficient, the position is the
                                                ' middle of the board's two heights less half the
                                                ' thickness scaled by the coefficient. Example:
                                                ' heights 3000 and 2880 give a midpoint of 2940; a
                                                ' thickness of 120 with coefficient 2 gives 120/2/2
                                                ' = 30, so bpos = 2910. A coefficient of 0 would
                                                ' make the division infinite.
                                                bpos = (quudh + quddh) / 2 - boardPly / boardByType / 2
                                            End If
                                            ' As with girders, the thickest qualifying board wins,
                                            ' and a tie keeps the earlier one.
                                            If boardPly > gPly Then
                                                bref = bpos
                                                gPly = boardPly
                                            End If
                                            bnum = bnum + 1
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        ' When no board passes the overlap tests, the start falls back to
                        ' upheight.
                        If bnum > 0 Then
                            qdValue = bref
                        Else
                            If bnum = 0 Then
                                qdValue = upheight
                            Else
                                qdValue = 0
                            End If
                        End If
                    End If
                End If
            Case "两面交接偏移"
                '两面交接偏移，顶梁和顶板
                If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
                    qdValue = upheight
                Else
                    ' This mode averages girders instead of picking one, so gRef starts at 0 as a
                    ' running sum.
                    Dim gRef As Double = 0

                    Dim gNum As Integer = 0
                    If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
                        For Each g As Element In colCrossGirder
                            If (ElevationLib.MemoryProperDataClass.GetComponentClassName(g, g.Document, "20683") <> "33000") Then

                                Dim Gly As Double = 0
                                Dim gobj As GraphicsBlock = GriderClass.GetGirderLine(g)
                                Dim ply As Double = 0
                                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, g, ply, Gly, m_app)
                                If LayerObjectClass.IsParallelObj(gobj, wMlineObj) AndAlso (Not BaseGraphy.IsAnGirder(wMlineObj, wPly, gobj, Gly)) Then
                                    Dim quudh As Double = 0
                                    Dim quddh As Double = 0
                                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, g, quddh, quudh)
                                    If BaseGraphy.IsCross(upheight, downHeight, quudh, quddh, 0) Then
                                        Dim gqObj As GraphicsBlock = constructGirderAreaObj(g)
                                        If gqObj IsNot Nothing Then
                                            If OverlayClass.IsOverGraphy1(Wobj, gqObj) Then
                                                gNum = gNum + 1
                                                ' The sum collects each qualifying girder's quddh.
                                                ' For example, 2700 and 2750 sum to 5450.
                                                gRef += quddh
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        Next
                    End If

                    If gNum > 0 Then
                        ' The average gives the result. From the example, 5450/2 = 2725. A
                        ' fractional average is rounded when stored, so 2725.4 becomes 2725.
                        qdValue = gRef / gNum
                    Else
                        Dim bobj As GraphicsBlock = Nothing
                        Dim bref As Double = 0
                        Dim bnum As Integer = 0
                        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0 Then
                            For Each f As Element In colCrossFloor
                                Dim quddh As Double = 0
                                Dim quudh As Double = 0
                                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, f, quddh, quudh)

                                If BaseGraphy.IsCross(upheight, downHeight, quddh, quudh, 0) Then
                                    bobj = GetBoardBottomAreaObj(f)
                                    If bobj IsNot Nothing Then
                                        If OverlayClass.IsOverGraphy1(Wobj, bobj) Then
                                            Dim boardByType As Double
                                            Dim str As Boolean = False
                                            '20200814
                                            boardByType = BoardClass.GetBoardXS(m_doc, m_app, f, str)
                                            Dim boardPly As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, f)
                                            Dim bpos As Double = 0
                                            If Math.Abs(boardByType - 1) < 1 / 1000 Then
                                                bpos = quudh
                                            Else
                                                bpos = (quudh + quddh) / 2 - boardPly / boardByType / 2
                                            End If
                                            bnum = bnum + 1
                                            ' All qualifying boards are averaged here instead of
                                            ' choosing the thickest. Two boards at 2910 and 2930
                                            ' give 2920.
                                            bref += bpos
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        If bnum > 0 Then
                            qdValue = bref / bnum
                        Else
                            If bnum = 0 Then
                                '20200912修改两面交接为厚度时，当楼板无交，不应取楼板下口，而应取地面标高
                                qdValue = upheight
                            Else
                                qdValue = 0
                            End If
                        End If
                    End If
                End If
            Case "两面垂直交接偏移"
                '两面垂直交接偏移，顶梁上口和顶板下口
                If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
                    qdValue = upheight
                Else
                    ' This mode works the same way as the previous one, except that it averages
                    ' each girder's quudh instead of its quddh.
                    Dim gRef As Double = 0

                    Dim gNum As Integer = 0
                    If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
                        For Each g As Element In colCrossGirder
                            If (ElevationLib.MemoryProperDataClass.GetComponentClassName(g, g.Document, "20683") <> "33000") Then
                                Dim Gly As Double = 0
                                Dim gobj As GraphicsBlock = GriderClass.GetGirderLine(g)
                                Dim ply As Double = 0
                                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, g, ply, Gly, m_app)
                                If LayerObjectClass.IsParallelObj(gobj, wMlineObj) AndAlso (Not BaseGraphy.IsAnGirder(wMlineObj, wPly, gobj, Gly)) Then
                                    Dim quudh As Double = 0
                                    Dim quddh As Double = 0
                                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, g, quddh, quudh)

                                    If BaseGraphy.IsCross(upheight, downHeight, quudh, quddh, 0) Then
                                        Dim gqObj As GraphicsBlock = constructGirderAreaObj(g)
                                        If gqObj IsNot Nothing Then
                                            If OverlayClass.IsOverGraphy1(Wobj, gqObj) Then
                                                gNum = gNum + 1
                                                ' The girder's quudh is summed here, where the
                                                ' previous mode used quddh.
                                                gRef += quudh
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If

                    If gNum > 0 Then
                        qdValue = gRef / gNum
                    Else
                        Dim bobj As GraphicsBlock = Nothing
                        Dim bref As Double = 0
                        Dim bnum As Integer = 0
                        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0 Then
                            For Each f As Element In colCrossFloor
                                Dim quddh As Double = 0
                                Dim quudh As Double = 0
                                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, f, quddh, quudh)

                                If BaseGraphy.IsCross(upheight, downHeight, quddh, quudh, 0) Then
                                    bobj = GetBoardBottomAreaObj(f)
                                    If bobj IsNot Nothing Then
                                        If OverlayClass.IsOverGraphy1(Wobj, bobj) Then
                                            Dim boardByType As Double
                                            Dim str As Boolean = False
                                            '20200813
                                            boardByType = BoardClass.GetBoardXS(m_doc, m_app, f, str)
                                            Dim boardPly As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, f)
                                            Dim bpos As Double = 0
                                            If Math.Abs(boardByType - 1) < 1 / 1000 Then
                                                bpos = quudh
                                            Else
                                                bpos = (quudh + quddh) / 2 - boardPly / boardByType / 2
                                            End If
                                            bnum = bnum + 1
                                            bref += bpos
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        If bnum > 0 Then
                            ' Boards are averaged exactly as in the previous mode.
                            qdValue = bref / bnum
                        Else
                            If bnum = 0 Then
                                qdValue = upheight
                            Else
                                qdValue = 0
                            End If
                        End If
                    End If
                End If
            Case "立面交接偏移"
                '立面交接偏移，顶梁上口和顶板下口
                If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
                    qdValue = upheight
                Else
                    ' gRef here tracks the smallest girder ply, and bRef holds the quudh of that
                    ' girder. Both start at Int32.MaxValue so the first qualifying girder replaces
                    ' them.
                    Dim gRef As Double = Int32.MaxValue
                    Dim bRef As Double = Int32.MaxValue
                    Dim gNum As Integer = 0
                    If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
                        For Each g As Element In colCrossGirder

                            If (ElevationLib.MemoryProperDataClass.GetComponentClassName(g, g.Document, "20683") <> "33000") Then
                                Dim height As Double = 0
                                Dim ply As Double = 0
                                Dim gobj As GraphicsBlock = GriderClass.GetGirderLine(g)
                                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, g, ply, height, m_app)
                                If LayerObjectClass.IsParallelObj(gobj, wMlineObj) AndAlso (Not BaseGraphy.IsAnGirder(wMlineObj, wPly, gobj, height)) Then
                                    Dim quudh As Double = 0
                                    Dim quddh As Double = 0
                                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, g, quddh, quudh)

                                    If BaseGraphy.IsCross(upheight, downHeight, quudh, quddh, 0) Then
                                        Dim gqObj As GraphicsBlock = constructGirderAreaObj(g)
                                        If gqObj IsNot Nothing Then
                                            If OverlayClass.IsOverGraphy1(Wobj, gqObj) Then
                                                ' The thinnest girder wins, and a tie keeps the
                                                ' earlier one. For plies 300, 200, 200, the second
                                                ' girder's quudh is used.
                                                If ply < gRef Then
                                                    bRef = quudh
                                                    gRef = ply
                                                End If
                                                gNum = gNum + 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If

                    If gNum > 0 Then
                        qdValue = bRef
                    Else
                        Dim bobj As GraphicsBlock = Nothing
                        ' bRef is reused as the running minimum board thickness, and bValue holds
                        ' the position of that board.
                        bRef = Int32.MaxValue
                        Dim bValue As Double = Double.MaxValue
                        Dim bnum As Integer = 0
                        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0 Then
                            bobj = Nothing
                            For Each f As Element In colCrossFloor
                                Dim quddh As Double = 0
                                Dim quudh As Double = 0
                                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, f, quddh, quudh)

                                If BaseGraphy.IsCross(upheight, downHeight, quddh, quudh, 0) Then
                                    bobj = GetBoardBottomAreaObj(f)
                                    If bobj IsNot Nothing Then
                                        If OverlayClass.IsOverGraphy1(Wobj, bobj) Then
                                            Dim boardByType As Double
                                            Dim str As Boolean = False
                                            '20200813
                                            boardByType = BoardClass.GetBoardXS(m_doc, m_app, f, str)
                                            Dim boardPly As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, f)
                                            Dim bpos As Double = 0
                                            If Math.Abs(boardByType - 1) < 1 / 1000 Then
                                                bpos = quudh
                                            Else
                                                bpos = (quudh + quddh) / 2 - boardPly / boardByType / 2
                                            End If
                                            ' The thinnest qualifying board is chosen, the
                                            ' opposite of the thickest-board rule used in "过0模式".
                                            If boardPly < bRef Then
                                                bValue = bpos
                                                bRef = boardPly
                                            End If
                                            bnum = bnum + 1
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        If bnum > 0 Then
                            qdValue = bValue
                        Else
                            If bnum = 0 Then
                                qdValue = upheight
                            Else
                                qdValue = 0
                            End If
                        End If
                    End If
                End If
            Case "起点固定"
                ' The fixed-start modes below ignore girders and floors and read only the class
                ' fields.
                qdValue = upheight
            Case "墙下脚起点"
                '墙下脚起点
                qdValue = upheight
            Case "装饰层顶"
                ' The result is the sum of three class fields. For example, downHeight 0,
                ' zcDownHeight 100 and height 2400 give 2500.
                qdValue = downHeight + zcDownHeight + height
            Case "标高起点"
                qdValue = upheight
            Case "附加高度为上起点"
                ' upheight is raised by the class-level height. For example, 100 + 2400 = 2500.
                qdValue = upheight + height
            Case "地面起点" '20200630
                '20200718进行修改功能增强
                '1、只要楼板或梁能与翻边做多段线覆盖，则取翻边多段线求得的标高值；
                '2、如果不能做多段线覆盖，则如果梁能与翻边产生截面，那么取截面的几何中心的标高值作为起点标高；
                '3、梁与翻边无截面，板与翻边有截面，那么如果仅一块板与翻边有截面，那么取截面的几何中心的标高值作为起点标高；
                '4、如果多块板与翻边有截面，那么取最大板厚度对应的截面几何中心的标高值
                '5、梁、板与翻边均无截面，那么取上基准的楼层标高+定义高度为起点标高。

                If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
                    qdValue = upheight
                Else
                    ' Girders are averaged on quudh here, but floors use the thickest-board rule
                    ' in the Else part.
                    Dim gRef As Double = 0
                    Dim gNum As Integer = 0
                    If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
                        For Each g As Element In colCrossGirder
                            If (ElevationLib.MemoryProperDataClass.GetComponentClassName(g, g.Document, "20683") <> "33000") Then
                                Dim height As Double = 0
                                Dim ply As Double = 0
                                Dim gobj As GraphicsBlock = GriderClass.GetGirderLine(g)
                                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, g, ply, height, m_app)
                                If LayerObjectClass.IsParallelObj(gobj, wMlineObj) AndAlso (Not BaseGraphy.IsAnGirder(wMlineObj, wPly, gobj, height)) Then
                                    Dim quudh As Double = 0
                                    Dim quddh As Double = 0
                                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, g, quddh, quudh)

                                    If BaseGraphy.IsCross(upheight, downHeight, quudh, quddh, 0) Then
                                        Dim gqObj As GraphicsBlock = constructGirderAreaObj(g)
                                        If gqObj IsNot Nothing Then
                                            If OverlayClass.IsOverGraphy1(Wobj, gqObj) Then
                                                ' The quudh of each qualifying girder is summed. Two
                                                ' girders at 3000 and 3100 give an average of 3050.
                                                gRef += quudh
                                                gNum = gNum + 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                    If gNum > 0 Then
                        qdValue = gRef / gNum
                    Else
                        ' gply tracks the largest board thickness, starting at Int32.MinValue so
                        ' that the first qualifying board always replaces it.
                        Dim gply As Double = Int32.MinValue
                        Dim bref As Double = 0
                        Dim bobj As GraphicsBlock = Nothing
                        Dim bnum As Integer = 0
                        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0 Then
                            For Each f As Element In colCrossFloor
                                Dim quddh As Double = 0
                                Dim quudh As Double = 0
                                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, f, quddh, quudh)

                                If BaseGraphy.IsCross(upheight, downHeight, quddh, quudh, 0) Then
                                    bobj = GetBoardBottomAreaObj(f)
                                    If bobj IsNot Nothing Then
                                        If OverlayClass.IsOverGraphy1(Wobj, bobj) Then
                                            Dim boardByType As Double
                                            Dim str As Boolean = False
                                            '20200814
                                            boardByType = BoardClass.GetBoardXS(m_doc, m_app, f, str)
                                            Dim boardPly As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, f)
                                            Dim bpos As Double = 0
                                            If Math.Abs(boardByType - 1) < 1 / 1000 Then
                                                bpos = quudh
                                            Else
                                                bpos = (quudh + quddh) / 2 - boardPly / boardByType / 2
                                            End If
                                            ' The board with the greatest thickness supplies the
                                            ' position, matching the multi-board rule in the
                                            ' comment block above this branch.
                                            If boardPly > gply Then
                                                bref = bpos
                                                gply = boardPly
                                            End If
                                            bnum = bnum + 1
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        If bnum > 0 Then
                            qdValue = bref
                        Else
                            If bnum = 0 Then
                                qdValue = upheight
                            Else
                                qdValue = 0
                            End If
                        End If
                    End If
                End If
            Case "地面起点2"
                '地面起点，如果没有与板相交，则取翻边下端为标高起点。
                If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
                    qdValue = upheight
                Else
                    ' The sentinel 2000000000 plays the same role as Int32.MaxValue in "立面交接偏移":
                    ' gRef is the minimum girder ply and bRef the result height.
                    Dim gRef As Double = 2000000000
                    Dim bRef As Double = 2000000000
                    Dim gNum As Integer = 0
                    If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
                        For Each g As Element In colCrossGirder
                            If (ElevationLib.MemoryProperDataClass.GetComponentClassName(g, g.Document, "20683") <> "33000") Then
                                Dim height As Double = 0
                                Dim ply As Double = 0
                                Dim gobj As GraphicsBlock = GriderClass.GetGirderLine(g)
                                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, g, ply, height, m_app)
                                If LayerObjectClass.IsParallelObj(gobj, wMlineObj) AndAlso (Not BaseGraphy.IsAnGirder(wMlineObj, wPly, gobj, height)) Then
                                    Dim quudh As Double = 0
                                    Dim quddh As Double = 0
                                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, g, quddh, quudh)

                                    If BaseGraphy.IsCross(upheight, downHeight, quudh, quddh, 0) Then
                                        Dim gqObj As GraphicsBlock = constructGirderAreaObj(g)
                                        If gqObj IsNot Nothing Then
                                            If OverlayClass.IsOverGraphy1(Wobj, gqObj) Then
                                                ' The thinnest girder is chosen, as in "立面交接偏移", but
                                                ' its quddh is stored where that mode used quudh.
                                                If ply < gRef Then
                                                    bRef = quddh
                                                    gRef = ply
                                                End If
                                                gNum = gNum + 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If

                    If gNum > 0 Then
                        qdValue = bRef
                    Else
                        ' gRef is reset and then tracks the smallest board thickness for the floor
                        ' loop.
                        gRef = 2000000000
                        Dim bValue As Double = Double.MaxValue
                        Dim bobj As GraphicsBlock = Nothing
                        Dim bnum As Integer = 0
                        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0 Then
                            bobj = Nothing
                            For Each f As Element In colCrossFloor
                                Dim quddh As Double = 0
                                Dim quudh As Double = 0
                                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, f, quddh, quudh)

                                If BaseGraphy.IsCross(upheight, downHeight, quddh, quudh, 0) Then
                                    bobj = GetBoardBottomAreaObj(f)
                                    If bobj IsNot Nothing Then
                                        If OverlayClass.IsOverGraphy1(Wobj, bobj) Then
                                            Dim boardByType As Double
                                            Dim str As Boolean = False
                                            '20200814
                                            boardByType = BoardClass.GetBoardXS(m_doc, m_app, f, str)
                                            Dim boardPly As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, f)
                                            Dim bpos As Double = 0
                                            If Math.Abs(boardByType - 1) < 1 / 1000 Then
                                                bpos = quudh
                                            Else
                                                bpos = (quudh + quddh) / 2 - boardPly / boardByType / 2
                                            End If
                                            ' The thinnest qualifying board supplies bValue. For
                                            ' thicknesses 150 and 120, the 120 board's position is
                                            ' used.
                                            If boardPly < gRef Then
                                                bValue = bpos
                                                gRef = boardPly
                                            End If
                                            bnum = bnum + 1
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        If bnum > 0 Then
                            qdValue = bValue
                        Else
                            If bnum = 0 Then
                                qdValue = upheight
                            Else
                                qdValue = 0
                            End If
                        End If
                    End If
                End If
            Case "装饰层上基准楼层标高起点"
                ' This mode reads levels instead of geometry. It starts from the wall's own level
                ' and looks for the level above it in listLevels.
                Dim level As Element = m_doc.GetElement(elem.LevelId)
                Dim upLevel As Element = Nothing
                ' GetLowerUpperLevel fills upLevel by reference. Nothing is passed for the lower
                ' level because only the upper one is needed.
                Elevation.GetLowerUpperLevel(m_doc, level, listLevels, Nothing, upLevel)
                ' When the level above is the wall's own level, there is no higher level, so the
                ' start stays at upheight.
                If upLevel.Id.IntegerValue = level.Id.IntegerValue Then
                    qdValue = upheight
                Else
                    ' LEVEL_ELEV is stored in feet. For example, 9.8425 ft × 304.8 ≈ 3000 mm,
                    ' which is rounded into the Integer result.
                    qdValue = upLevel.Parameter(BuiltInParameter.LEVEL_ELEV).AsDouble * 304.8
                End If
            Case "地面上起点（开关）"
                ' Only floors are considered in this mode, and girders are ignored even when
                ' present.
                If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) Then
                    qdValue = upheight
                Else
                    ' zval is the running maximum board thickness and value is the position of
                    ' that board.
                    Dim zval As Double = 0
                    Dim value As Double = 0

                    Dim secobj As GraphicsBlock = Nothing

                    For Each f As Element In colCrossFloor
                        Dim quddh As Double = 0
                        Dim quudh As Double = 0
                        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, f, quddh, quudh)
                        If BaseGraphy.IsCross(upheight, downHeight, quddh, quudh, 0) Then
                            secobj = GetBoardBottomAreaObj(f)
                            If secobj IsNot Nothing Then
                                If OverlayClass.IsOverGraphy1(Wobj, secobj) Then
                                    Dim boardByType As Double
                                    Dim str As Boolean = False
                                    '20200814
                                    boardByType = BoardClass.GetBoardXS(m_doc, m_app, f, str)
                                    Dim boardPly As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, f)
                                    Dim bpos As Double = 0
                                    If Math.Abs(boardByType - 1) < 1 / 1000 Then
                                        bpos = quudh
                                    Else
                                        bpos = (quudh + quddh) / 2 - boardPly / boardByType / 2
                                    End If
                                    ' zval starts at 0, so only boards with a positive thickness
                                    ' can be chosen. If no board is chosen, the result falls back
                                    ' to upheight.
                                    If boardPly > zval Then
                                        value = bpos
                                        zval = boardPly
                                    End If
                                End If
                            End If
                        End If
                    Next
                    If zval > 0 Then
                        qdValue = value
                    Else
                        qdValue = upheight
                    End If
                End If
        End Select

        ' The result is the whole-millimetre start elevation chosen by the mode. It is 0 for a
        ' mode string that none of the Case labels match.
        Return qdValue

    End Function

#End Region

#Region "GetWallCGFace"
    ''' <summary>
    ''' Builds a closed outline of four curves in the plane of the element's location curve: the
    ''' bottom copy, the vertical at the start, the top copy, then the vertical at the end. The
    ''' element's Location must be a LocationCurve or the cast fails.
    ''' </summary>
    Private Function getWallCGface(ByVal curEle As Element) As CurveArray
        Dim line0 As Curve = CType(curEle.Location, LocationCurve).Curve
        ' The top copy is shifted up by the class field height, converted from millimetres to
        ' feet. For example, 3000 / 304.8 ≈ 9.843 ft.
        Dim transUpHeight As Transform = Transform.CreateTranslation(New XYZ(0, 0, Me.height / 304.8))
        ' The bottom copy is shifted by 3600 − downHeight + zcDownHeight millimetres, converted to
        ' feet in the same way.
        Dim transDownHeight As Transform = Transform.CreateTranslation(New XYZ(0, 0, (3600 - downHeight + zcDownHeight) / 304.8))
        Dim linetop As Curve = line0.CreateTransformed(transUpHeight)
        Dim linebot As Curve = line0.CreateTransformed(transDownHeight)

        Dim p1 As XYZ = linebot.GetEndPoint(0)
        Dim p2 As XYZ = linebot.GetEndPoint(1)
        ' Both verticals end at the Z of the top curve's start point, so a sloped location curve
        ' still gives two sides of equal top height.
        Dim height As Double = linetop.GetEndPoint(0).Z


        ' Each side runs from a bottom endpoint straight up to that Z, keeping the endpoint's X
        ' and Y.
        Dim line3 As Curve = Line.CreateBound(p1, New XYZ(p1.X, p1.Y, height))
        Dim line4 As Curve = Line.CreateBound(p2, New XYZ(p2.X, p2.Y, height))

        ' The append order is bottom, start side, top, end side. Callers that walk the array rely
        ' on this order.
        Dim crvArr As New CurveArray()
        crvArr.Append(linebot)
        crvArr.Append(line3)
        crvArr.Append(linetop)
        crvArr.Append(line4)

        Return crvArr
    End Function
    ''' <summary>
    ''' This overload takes explicit top and bottom elevations in millimetres instead of the class
    ''' heights. Both are measured relative to downHeight.
    ''' </summary>
    Private Function getWallCGface(ByVal curEle As Element, wallUpHeihgt As Double, wallDownHeihgt As Double) As CurveArray
        Dim line0 As Curve = CType(curEle.Location, LocationCurve).Curve
        ' Each offset is the difference from downHeight. For example, wallUpHeihgt 3000 with
        ' downHeight 0 lifts the curve by 3000 / 304.8 ≈ 9.843 ft, and with downHeight 3000 it
        ' leaves the curve in place.
        Dim transUpHeight As Transform = Transform.CreateTranslation(New XYZ(0, 0, (wallUpHeihgt - downHeight) / 304.8))
        Dim transDownHeight As Transform = Transform.CreateTranslation(New XYZ(0, 0, (wallDownHeihgt - downHeight) / 304.8))
        Dim linetop As Curve = line0.CreateTransformed(transUpHeight)
        Dim linebot As Curve = line0.CreateTransformed(transDownHeight)

        Dim p1 As XYZ = linebot.GetEndPoint(0)
        Dim p2 As XYZ = linebot.GetEndPoint(1)
        ' As in the first overload, both sides rise to the Z of the top curve's start point.
        Dim height As Double = linetop.GetEndPoint(0).Z


        Dim line3 As Curve = Line.CreateBound(p1, New XYZ(p1.X, p1.Y, height))
        Dim line4 As Curve = Line.CreateBound(p2, New XYZ(p2.X, p2.Y, height))

        Dim crvArr As New CurveArray()
        crvArr.Append(linebot)
        crvArr.Append(line3)
        crvArr.Append(linetop)
        crvArr.Append(line4)

        Return crvArr
    End Function
#End Region

#Region "GetWallMouldFaces"
    ''' <summary>
    ''' Collects the faces of a solid that count as mould faces and adds their area in square
    ''' millimetres to the area argument. The argument is added to and not reset, so the caller sets
    ''' its starting value.
    ''' </summary>
    Private Function GetWallMouldFaces(s As Solid, ByRef area As Double, Optional isNeedTop As Boolean = False) As Collection
        ' A missing solid returns Nothing and leaves area unchanged.
        If s Is Nothing Then Return Nothing
        Dim col As New Collection
        For Each mFace As Face In s.Faces
            If TypeOf mFace Is PlanarFace Then

                ' A planar face is kept only when the Z part of its normal, sampled at UV (0.5,
                ' 0.5), is within PRECISION of zero. In practice this means vertical faces, so
                ' horizontal tops and bottoms are skipped.
                If Math.Abs(CType(mFace, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z) <= PRECISION Then
                    col.Add(mFace)
                    ' Face.Area is in square feet, and multiplying by 304.8² converts it to square
                    ' millimetres. For example, 1 ft² ≈ 92903 mm².
                    area = area + mFace.Area * 304.8 * 304.8
                End If
            Else
                ' Every non-planar face is kept and counted, whatever its orientation.
                col.Add(mFace)
                '墙面上、下翻边暂不考虑厚面积
                area = area + mFace.Area * 304.8 * 304.8
            End If

        Next

        Return col
    End Function
#End Region
#Region "GetYDLBPly"
    ''' <summary>
    ''' Returns a thickness in whole millimetres for LBelem. When curEle is a Wall, it is the type
    ''' thickness; otherwise it is the average width of the element's lowest edge loop.
    ''' </summary>
    Private Function GetYDLBPly(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, LBelem As Element) As Integer
        If TypeOf curEle Is Wall Then
            Return ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, LBelem)
        End If
        '获取拱的翻边所在的平面的最低标高
        Dim collEdges As New Collection
        Dim tempColl As New Collection

        ' Each item of collEdges is itself a Collection of curves forming one loop. Its first
        ' curve gives the loop's height.
        collEdges = GetAllDEdgeFromInstance(doc, app, LBelem, False)

        If collEdges IsNot Nothing AndAlso collEdges.Count > 0 Then
            '识别顶面底面 

            For Each coll As Collection In collEdges
                Dim z As Double
                ' A loop's height is the Z of its first curve's start point, which assumes the
                ' loop lies flat.
                z = CType(coll.Item(1), Curve).GetEndPoint(0).Z
                ' tempColl stores pairs in 1-based order: the loop at the odd index, then its
                ' height at the even index that follows.
                tempColl.Add(coll)
                tempColl.Add(z)
            Next

            If tempColl Is Nothing OrElse tempColl.Count = 0 Then
                Return Nothing
            End If


            ' The search starts from the first pair, so with a single loop that loop is chosen.
            Dim pickHeight As Double = tempColl.Item(2)
            Dim pickcoll As Collection = tempColl.Item(1)
            ' Stepping by 2 visits each loop index i, with its height at i + 1. A strict less-than
            ' keeps the first of loops at equal height.
            For i As Integer = 1 To tempColl.Count Step 2
                If tempColl.Item(i + 1) < pickHeight Then
                    pickHeight = tempColl.Item(i + 1)
                    pickcoll = tempColl.Item(i)
                End If
            Next


            If pickcoll IsNot Nothing Then
                '找到最小的边界点，然后计算面积，除以宽度 得到平均宽度 作为翻边厚度

                Dim pikObj As GraphicsBlock = Nothing
                ' GetGraphyByObjCol converts the lowest loop's curves into a graphic whose area
                ' can be measured. If it produces nothing, the method falls through and returns 0.
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(pickcoll, pikObj)

                If Nothing IsNot pikObj Then
                    '计算翻边的上口宽度；
                    If LBelem.Location IsNot Nothing AndAlso TypeOf (LBelem.Location) Is LocationCurve Then
                        ' For a curve-based element, the location curve length in millimetres
                        ' serves as the divisor for the average width.
                        Dim f11 As Double = CType(LBelem.Location, LocationCurve).Curve.Length * 304.8
                        If f11 > 0 Then
                            If tempColl IsNot Nothing Then
                                tempColl = Nothing
                            End If

                            ' Area divided by length gives the mean width. For example, an area of
                            ' 240000 over a length of 2000 gives 120, stored as an Integer.
                            Return pikObj.CalcArea() / f11
                        End If
                    Else

                        ' For elements without a location curve, BaseGraphy.CalcArea fills boxW
                        ' and boxArea by reference, and the width is taken from them.
                        Dim boxArea As Double = 0
                        Dim boxW As Double = 0
                        BaseGraphy.CalcArea(pikObj, boxW, boxArea, 0)
                        ' boxW is capped at boxArea, so the smaller of the two values is returned.
                        If boxW > boxArea Then
                            boxW = boxArea
                        End If
                        Return boxW
                    End If
                End If
            End If

        End If
        If tempColl IsNot Nothing Then
            tempColl = Nothing
        End If

        ' The method returns 0 when no loops are found, when the graphic cannot be built, or when
        ' the location curve has zero length.
        Return 0
    End Function
#End Region
End Class
