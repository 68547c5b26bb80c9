' Walks an inner-wall-face dictionary: each key is a face graphic and its value holds the Wall
' objects on that face. For each wall whose line is parallel to the key, it finds the nearest wall
' side line and builds the face segment between it and the key. It then gathers window, door,
' hole, girder and line-decoration quantities for that segment. Each processed wall appends a
' fixed group of 17 items to IntOutParam. The formula strings and DD_DoorWindowArea build up
' across walls, and so do the nqmlen and PlyPoleArea totals, because they are declared outside the
' loops.
Imports Autodesk.Revit.DB
Imports System.Windows
Imports Autodesk.Revit.UI

Imports System.Data.SqlClient

Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports System.Math
Imports CADLib
Imports CADLib.DimensionBlock
Imports CADLib.PointDouble

Imports GraphicsMathLib.LayerObjectClass
Imports CPTCalc.BaseGraphy
Imports CPTCalc.BaoWenDecorateBase

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

#Region "获取内墙面的参数,长,高,阴角线长,窗台线长,孔洞"
    '获取内墙面的参数,长,高,阴角线长,窗台线长,孔洞
    Private Sub GetNQMParam(ByVal wlist As Dictionary(Of GraphicsBlock, Collection), ByRef IntOutParam As Collection,
                            ByRef DoorAreaFormula As String, ByRef DD_DoorWindowFormula As String, ByRef DD_DoorWindowArea As Double,
                            ByRef girderOutFormula As String, ByRef QM3DCheckIdClass As QM3DCheckIdClass, ByVal isQDorDE As Boolean)
        ' Replaced before the empty-input exit below, so the caller gets an empty collection
        ' rather than its old one when wlist is Nothing or empty.
        IntOutParam = New Collection
        Dim Wid As Integer = 0
        Dim bklineLen As Double = 0
        Dim nqmlen As Double
        Dim NqmWinLineTotalArea As Double
        Dim ArrayT2Area As Double = 0
        Dim nqmT As Double
        Dim PlyHeight As Double
        Dim WPLCol As Collection = Nothing '窗洞列表
        Dim QQCol As New Collection
        Dim MPLCol As Collection = Nothing '门洞列表
        Dim PlyPoleArea As Double
        Dim nqmwid As Integer = 0
        Dim MonADesc As Integer = 0
        Dim LineDecoCol As Collection = Nothing
        Dim JcbArrayT As Collection = Nothing

        ' Only girderOutFormula is cleared here; DoorAreaFormula, DD_DoorWindowFormula and
        ' DD_DoorWindowArea keep the caller's values and are appended to.
        girderOutFormula = ""
        Dim gir As New Collection
        If wlist Is Nothing OrElse wlist.Count = 0 Then Exit Sub
        ' Keys and values are read by the same position, so key blockindex is paired with the wall
        ' collection at that position.
        Dim KeyGraph As Dictionary(Of GraphicsBlock, Collection).KeyCollection = wlist.Keys
        Dim Valueslist As Dictionary(Of GraphicsBlock, Collection).ValueCollection = wlist.Values
        For blockindex As Integer = 0 To KeyGraph.Count - 1
            If Valueslist(blockindex).Count = 0 Then
                Continue For
            End If
            ' Collection is 1-based, so the walls run from 1 to Count.
            For index As Integer = 1 To Valueslist(blockindex).Count  '1基线
                Dim wall As Wall = Valueslist(blockindex).Item(index)

                Dim walltLine As GraphicsBlock = Nothing '墙上面横线
                Dim walllLine As GraphicsBlock = Nothing '墙面上下线
                Dim WallboardLine As GraphicsBlock = Nothing '墙边线
                Dim WallboardTotalLine As GraphicsBlock = Nothing  '墙边线

                Dim wallLineParalLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall) '画面内墙线

                Dim nqmWallLine As GraphicsBlock = Nothing '内墙面内墙边线
                Dim PolyNqmWall As GraphicsBlock = Nothing '设置内墙面
                ' Starting at Integer.MaxValue lets the first side line win; the smallest distance
                ' found is then reused as the move distance for the key graphic.
                Dim minlen As Double = Integer.MaxValue
                Dim paraWalllLine() As GraphicsBlock = GetWallSideParallelMidLine(wall, True)
                '求内墙面与外面最近的一个墙边线
                If paraWalllLine IsNot Nothing Then
                    For Each line As GraphicsBlock In paraWalllLine
                        Dim templen As Double = Math.Abs(GetTwoObjDist(KeyGraph(blockindex), line))
                        If templen < minlen Then
                            nqmWallLine = line
                            minlen = templen
                        End If
                    Next
                End If
                ' The face segment is built only when the key graphic is parallel to the wall's
                ' line; otherwise PolyNqmWall stays Nothing and the wall is skipped below.
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(KeyGraph(blockindex), wallLineParalLine) Then
                    WallboardTotalLine = nqmWallLine
                    If WallboardTotalLine Is Nothing Then
                        Continue For
                    End If
                    If TypeOf (KeyGraph(blockindex)) Is PolyLineBlock Then
                        ' For polyline keys, the chosen side line is first extended using the
                        ' colWallLB walls.
                        WallboardTotalLine = GetWallExtensionSideLine(wall, WallboardTotalLine, Me.colWallLB)
                    End If
                    Dim ptb As New PointDouble
                    Dim pte As New PointDouble
                    WallboardTotalLine.GetBegEndPoint(ptb, pte)
                    ' Moves the key graphic by the nearest distance toward the side line's start
                    ' point. The overlap of that copy with the side line is the wall-face segment.
                    WallboardLine = GraphicsMathLib.LayerObjectClass.GetMoveObj(KeyGraph(blockindex), minlen, ptb)

                    PolyNqmWall = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(WallboardTotalLine, WallboardLine)
                End If

                If PolyNqmWall Is Nothing Then Continue For

                walltLine = GetDecorateMoveToWallLocationLine(wall, KeyGraph(blockindex)) '画窗台水平线
                walllLine = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(wallLineParalLine, walltLine)
                ' Revit widths are in feet, and 304.8 mm make one foot, so this is half the width
                ' in millimetres. Integer assignment rounds it: a 0.65617 ft wall gives 200 mm,
                ' then 100.
                Dim area As Integer = wall.Width * 304.8 / 2
                Dim NqmLine As GraphicsBlock = BaseGraphy.GetAreaObj(walllLine, area)
                ' Wid is the rounded length of the face segment; it is the first item of both this
                ' wall's output group and JcbArrayT.
                Wid = PolyNqmWall.CalcLen
                '求 基层板面一
                Dim BaseBoardLineCol As Collection = Nothing
                PlyHeight = GetNQMBoardPly1(curEle, NqmLine, KeyGraph(blockindex), 0, _
                                           colFloor, Nothing, Nothing, False, False, 0, BaseBoardLineCol, QM3DCheckIdClass)
                ' Fresh collections per wall, because each one is added to IntOutParam as its own
                ' item.
                MPLCol = New Collection
                WPLCol = New Collection
                QQCol = New Collection
                Dim vDoorWinFormula As String = ""
                Dim DoorHeightVol As Double() = Nothing
                Dim DoorWidthVol As Double() = Nothing
                Dim WinTotalArea As Double
                ' isQDorDE picks which hole condition filters the windows: True uses
                ' linearDecoHoleCondition, False uses linearDecoHoleConditionQD.
                If isQDorDE Then
                    WinTotalArea = CalcWindowArea(colMCD, walltLine, wall, WPLCol, vDoorWinFormula, DoorHeightVol, DoorWidthVol, Me.linearDecoHoleCondition, QM3DCheckIdClass, False)
                Else
                    WinTotalArea = CalcWindowArea(colMCD, walltLine, wall, WPLCol, vDoorWinFormula, DoorHeightVol, DoorWidthVol, Me.linearDecoHoleConditionQD, QM3DCheckIdClass, False)
                End If
                Dim vDoorWinFormula2 As String = ReturnFormula(DoorHeightVol, DoorWidthVol)
                ' Drops the final character of the returned formula. A Nothing or empty result is
                ' left alone and becomes "[]" when concatenated.
                If vDoorWinFormula2 IsNot Nothing AndAlso vDoorWinFormula2.Length > 0 Then
                    vDoorWinFormula2 = vDoorWinFormula2.Substring(0, vDoorWinFormula2.Length - 1)
                End If
                ' Both branches append the same bracketed part. Each wall adds three groups to
                ' DoorAreaFormula: windows, doors, then the CalcMLCArea part.
                If DoorAreaFormula = "" Then
                    DoorAreaFormula = "[" + CStr(vDoorWinFormula2) + "]"
                Else
                    DoorAreaFormula = DoorAreaFormula + "[" + CStr(vDoorWinFormula2) + "]"
                End If

                Dim DoorFormula As String = ""
                Dim DoorHeightVol2 As Double() = Nothing
                Dim DoorWidthVol2 As Double() = Nothing
                ' nqmT is reassigned here, not accumulated, so it is per wall: door area plus
                ' window area plus the CalcMLCArea result.
                nqmT = CalcDoorArea(Me.colMCD, walltLine, nqmwid, wall, MPLCol, DoorFormula, DoorHeightVol2, DoorWidthVol2, QM3DCheckIdClass, False)
                Dim vDoorDoorFormula3 As String = CStr(ReturnFormula(DoorHeightVol2, DoorWidthVol2))
                If vDoorDoorFormula3 IsNot Nothing AndAlso vDoorDoorFormula3.Length > 0 Then
                    vDoorDoorFormula3 = vDoorDoorFormula3.Substring(0, vDoorDoorFormula3.Length - 1)
                End If
                If DoorAreaFormula = "" Then
                    DoorAreaFormula = "[" + CStr(vDoorDoorFormula3) + "]"
                Else
                    DoorAreaFormula = DoorAreaFormula + "[" + CStr(vDoorDoorFormula3) + "]"
                End If
                nqmT = nqmT + WinTotalArea

                Dim OutParam2 As String = String.Empty
                Dim foreachvar As String = String.Empty
                Dim FxrRetHoleWindowLen As Double
                FxrRetHoleWindowLen = CalcMLCArea(Me.colMCD, walltLine, curEle, wall, foreachvar, OutParam2, QM3DCheckIdClass, False)
                nqmT = nqmT + FxrRetHoleWindowLen
                If DoorAreaFormula = "" Then
                    DoorAreaFormula = "[" + CStr(foreachvar) + "]"
                Else
                    DoorAreaFormula = DoorAreaFormula + "[" + CStr(foreachvar) + "]"
                End If
                GetWindowParam(colMCD, wall, walltLine, QQCol)
                Dim nqmHoleDDWin As Double = 0
                nqmHoleDDWin = nqmHoleDDWin + CalcDDWindowDoorArea(colMCD, wall, walllLine, Nothing, Me.ddHeight, DD_DoorWindowFormula)

                ' The CalcMLCArea result and the DD window/door area are added to the caller's
                ' running total.
                DD_DoorWindowArea = DD_DoorWindowArea + (FxrRetHoleWindowLen + nqmHoleDDWin)
                If DD_DoorWindowFormula = "" Then
                    DD_DoorWindowFormula = "[" + CStr(foreachvar) + "]"
                Else
                    DD_DoorWindowFormula = DD_DoorWindowFormula + "[" + CStr(foreachvar) + "]"
                End If
                ' If the appended formula equals NOTDEFINE, it is replaced by the DD area divided
                ' by 1000 twice; for example, 1,500,000 becomes [1.5].
                If DD_DoorWindowFormula = BaseGraphy.NOTDEFINE Then
                    DD_DoorWindowFormula = "[" + CTDbl(nqmHoleDDWin / 1000 / 1000) + "]"
                End If

                Dim classGraphName As String = MemoryProperDataClass.GetComponentClassName(wall, m_doc)
                LineDecoCol = New Collection
                ' Line-decoration data is gathered only for walls whose class name is not
                ' conWallBoard. For those, LineDecoCol holds the key length, bklineLen, the
                ' deducted window length and qqHeight. For wall boards it stays an empty
                ' collection.
                If classGraphName <> conWallBoard Then
                    LineDecoCol.Add(KeyGraph(blockindex).CalcLen)
                    LineDecoCol.Add(bklineLen)
                    ' Adds key length plus bklineLen, times qqHeight, to a total that spans all
                    ' walls processed so far.
                    nqmlen = nqmlen + (KeyGraph(blockindex).CalcLen + bklineLen) * qqHeight
                    NqmWinLineTotalArea = 0
                    Dim NqmWinLineLen As Double = 0

                    For i As Integer = 1 To QQCol.Count
                        Dim MinusDeskWid As Integer = 0
                        ' IsCross checks the band 0..qqHeight against the window's sill-to-top
                        ' range and returns the overlap in MinusDeskWid. Combined door-window
                        ' types are skipped here and handled by CalcTJXQQMLCArea below.
                        If IsCross(qqHeight, 0, CInt(QQCol(i).sil) + CInt(QQCol(i).h), CInt(QQCol(i).sil), MinusDeskWid) Then
                            If Not QQCol(i).t = "门连窗" AndAlso Not QQCol(i).t = "子母门连窗" AndAlso Not QQCol(i).t = "子母门窗" Then
                                ' The overlap is multiplied by lencount before deduction, so a
                                ' window counted twice removes twice the overlap.
                                nqmlen = nqmlen - MinusDeskWid * CInt(QQCol(i).lencount)
                                NqmWinLineLen = NqmWinLineLen + MinusDeskWid * CInt(QQCol(i).lencount)
                            End If
                        End If
                    Next

                    Dim vNqmCollision As Double = 0
                    Dim WinArea As Double
                    ' A new QM3DCheckIdClass is passed, so this call does not record into the
                    ' caller's check object.
                    WinArea = CalcTJXQQMLCArea(colMCD, wall, wall, "", vNqmCollision, "", New QM3DCheckIdClass)
                    nqmlen = nqmlen - WinArea
                    NqmWinLineLen = NqmWinLineLen + WinArea
                    ' NqmWinLineTotalArea is reset only in this branch, so for a wall board it
                    ' keeps the value from the previous wall.
                    NqmWinLineTotalArea = NqmWinLineTotalArea + vNqmCollision
                    LineDecoCol.Add(NqmWinLineLen)
                    LineDecoCol.Add(qqHeight)
                End If
                '求杆长
                Dim polecolTmp() As GraphicsBlock = Nothing
                CalcPoleLen(Me.colPole, wall, False, polecolTmp)

                '求梁柱部分面积
                Dim girderFormula As String = ""
                ' The gir collection and PlyPoleArea are shared by all walls, so the girder area
                ' placed in each group is a running total.
                PlyPoleArea = PlyPoleArea + GetGirderArea(Me.colGirder, PolyNqmWall, wall, girderFormula, gir)
                If Not girderFormula Is Nothing AndAlso girderFormula.Length > 0 Then
                    If girderOutFormula = "" Then
                        ' Drops the final character of the girder formula and appends it as one
                        ' bracketed part per wall.
                        girderOutFormula = "[" + girderFormula.Substring(0, girderFormula.Length - 1) + "]"
                    Else
                        girderOutFormula = girderOutFormula + "[" + girderFormula.Substring(0, girderFormula.Length - 1) + "]"
                    End If
                End If

                Dim tjxLineHeight As Double = tjxHeight
                JcbArrayT = New Collection
                Dim decoHole As Double = 0.0
                JcbArrayT.Add(Wid)
                JcbArrayT.Add(bklineLen)
                For i As Integer = 1 To QQCol.Count
                    Dim MinusDeskWid As Integer = 0
                    ' This pass checks the band from lineDecoDownHeight to lineDecoDownHeight +
                    ' tjxHeight, not the 0..qqHeight band used above.
                    If IsCross(Me.lineDecoDownHeight + tjxLineHeight, Me.lineDecoDownHeight, CInt(QQCol(i).sil) + CInt(QQCol(i).h), CInt(QQCol(i).sil), MinusDeskWid) Then
                        If QQCol(i).t = "门连窗" OrElse QQCol(i).t = "子母门连窗" OrElse QQCol(i).t = "子母门窗" Then
                            Dim linecut As Double = 0
                            linecut = CalcTJXQQMLCArea(Me.colMCD, wall, wall, "", New QM3DCheckIdClass, tjxHeight)
                            ArrayT2Area = ArrayT2Area - linecut
                        Else
                            decoHole = decoHole + MinusDeskWid * CInt(QQCol(i).lencount)
                        End If
                    End If
                Next
                ' JcbArrayT ends up holding Wid, bklineLen, the summed window overlap and the line
                ' height, in that order.
                JcbArrayT.Add(decoHole) '2通缝线问题
                JcbArrayT.Add(tjxLineHeight)
                ' Each wall adds 17 items in this fixed order. Inserting, removing or reordering
                ' an item shifts the position of every later item in every group.
                IntOutParam.Add(Wid)
                IntOutParam.Add(bklineLen)
                IntOutParam.Add(nqmHeight)
                IntOutParam.Add(PlyHeight)
                IntOutParam.Add(nqmT)
                IntOutParam.Add(nqmlen)

                IntOutParam.Add(QQCol)
                IntOutParam.Add(nqmwid)
                IntOutParam.Add(tjxLineHeight)
                IntOutParam.Add(MonADesc)
                IntOutParam.Add(MPLCol)
                IntOutParam.Add(WPLCol)
                IntOutParam.Add(PlyPoleArea)
                ' Constant zero that keeps slot 14 of the group filled.
                IntOutParam.Add(0)

                IntOutParam.Add(LineDecoCol)
                IntOutParam.Add(JcbArrayT)
                ' Last item of the group; the next wall's group starts right after it.
                IntOutParam.Add(NqmWinLineTotalArea)
            Next
        Next
    End Sub

#End Region

End Class
