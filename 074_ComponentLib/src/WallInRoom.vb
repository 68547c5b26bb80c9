' Checks one floor for decorated rooms that contain walls and reports each such room as a
' CheckText. Check resolves the floor's axis and decoration papers, initialises Axisobj and the
' three real layer numbers, and then calls GetRoomHaveWall. That method scans each object on the
' RealZSCNO layer, gathers wall-layer objects inside its bounding rectangle and tests them against
' the room outline. Each room with a wall adds one entry, labelled with its axis position and with
' the name from the matching RealZSFCNO record.
Imports Func.ComponentMath
Imports Func.LayerObjectClass
Imports Func.LayerVisibleClass
Imports CadLib
Imports Func
Imports SqlDB

Public Class WallInRoom
    Inherits NoNeedDecorate
    Public RealZSCNO As Integer
    Public RealZSFCNO As Integer
    Public RealQCNO As Integer
    '检查对象
    '0,构件名称
    Public Sub Check(ByVal floorNum As Integer, ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then Exit Sub
        ' The paper ids depend on floorNum, so the layer numbers below belong to one floor and are
        ' recomputed on every call.
        Dim axisPaper As Integer = PaperClass.GetPaperId(PaperClass.GetPaperType("轴网"), floorNum)
        Dim decoratePaper As Integer = PaperClass.GetPaperId(PaperClass.GetPaperType("装饰"), floorNum)
        Axisobj.Init(Me.CadObj, axisPaper)
        Me.RealZSCNO = GetRealCNO(decoratePaper, DecorateClass.ZSCNO)
        Me.RealZSFCNO = GetRealCNO(decoratePaper, DecorateClass.ZSFCNO)
        Me.RealQCNO = GetRealCNO(decoratePaper, WallClass.QCNO)
        Me.GetRoomHaveWall(checkTexts)
    End Sub
    Private Sub GetRoomHaveWall(ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then Exit Sub
        If CadObj Is Nothing Then Exit Sub
        Dim fidArr() As Integer = Nothing
        Me.Getfids(Me.RealZSCNO, fidArr)
        If fidArr Is Nothing Then Exit Sub
        If fidArr.Length = 0 Then Exit Sub
        Dim i As Integer = 0
        For i = 0 To fidArr.Length - 1
            Dim haveWall As Boolean = False
            Dim [cobj] As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(Me.RealZSCNO, fidArr(i))
            ' Only union blocks with pen code 7 or 3 are examined; any other object leaves
            ' haveWall False and adds no entry.
            If TypeOf ([cobj]) Is CadLib.UnionBlock And ([cobj].PenCode = 7 Or [cobj].PenCode = 3) Then
                Dim jmbr As New CadLib.MBRVar
                Dim wallObjs() As CadLib.GraphicsBlock = Nothing
                GetMbrValue([cobj], jmbr)
                ' The bounding-rectangle query only preselects candidates; the loop below confirms
                ' each one.
                GetGraphyByMBR(Me.CadObj, jmbr, Me.RealQCNO, wallObjs)
                If wallObjs Is Nothing OrElse wallObjs.Length = 0 Then
                    Continue For
                End If
                Dim o As CadLib.GraphicsBlock
                For Each o In wallObjs
                    If o Is Nothing Then
                        Continue For
                    End If
                    If TypeOf o Is CadLib.PolyLineBlock Then
                        ' A polyline wall counts when IsVisible accepts either of its first two
                        ' points against the room, or when IsIntersection finds a crossing; the
                        ' first match ends the search.
                        If IsVisible([cobj], DirectCast(o, CadLib.PolyLineBlock).ps(0)) _
                        Or IsVisible([cobj], DirectCast(o, CadLib.PolyLineBlock).ps(1)) _
                        Or IsIntersection(o, [cobj]) Then
                            haveWall = True : Exit For
                        End If
                    Else
                        '弧线
                        Dim t() As CadLib.PointDouble = Nothing
                        ' Arcs are reduced to their two end points, using the same mirrored
                        ' 360-minus angles as the stored arc data, and then tested the same way as
                        ' polylines.
                        GetArcTowPs(GetOriginPtByMbr(o.DblMbr), GetRadiusByMbr(o.DblMbr), 360 - DirectCast(o, CadLib.ArcBlock).EndAng, 360 - DirectCast(o, CadLib.ArcBlock).StartAng, t)
                        If t Is Nothing OrElse t.Length < 2 Then
                            Continue For
                        End If
                        If IsVisible([cobj], t(0)) Or IsVisible([cobj], t(1)) Or IsIntersection(o, [cobj]) Then
                            haveWall = True : Exit For
                        End If
                    End If
                Next
            End If
            If haveWall Then
                Dim checkText As CheckText = Nothing
                Dim rec As New CadLib.GraphyRec
                ' The name comes from the record with the same fid on the RealZSFCNO layer, while
                ' the entry itself refers to the RealZSCNO object.
                Me.CadObj.GetRecByfid(Me.RealZSFCNO, fidArr(i), rec)
                checkText.fid = fidArr(i)
                checkText.fno = Me.RealZSCNO
                checkText.str = Axisobj.GetAxesNum([cobj], 0) & "名称:" & Me.GetNameByType(rec.type) & "房间装饰中有墙"
                checkTexts.Add(checkText)
            End If
        Next
    End Sub
End Class
