' Finds rooms on a floor's decoration paper that have no door and adds one CheckText per such room
' to the caller's collection. Check resolves the grid, room, door and wall layer numbers for the
' floor, then GetFidsByRoom walks the room layer and calls HaveDoor once per room edge. The layer
' numbers are kept in fields, so Check must run before GetFidsByRoom. Axisobj is initialised on
' the grid paper so that each report can name the room's axis position.
Imports Func
Imports CadLib

''' <summary>
''' Reports rooms on the decoration paper whose outline has no edge lying on a door edge.
''' </summary>
Public Class CheckHaveDoor
    Inherits BaseCheck
    ''' <summary>
    ''' Set again on every Check call, so they hold the layer numbers of the last floor checked.
    ''' </summary>
    Public ZsFno As Integer
    Public MFno As Integer
    ''' <summary>
    ''' Read by GetFidsByRoom to find walls, so it is valid only after Check has set it.
    ''' </summary>
    Private QFno As Integer
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Room, door and wall layer numbers are all built from the decoration paper of this floor.
    ''' </summary>
    Public Overloads Sub Check(floorNum As Integer, ByRef checkTexts As Collection)
        ' With no collection there is nowhere to report, so no layers are resolved either.
        If checkTexts Is Nothing Then
            Return
        End If
        Dim paperid As Integer = PaperClass.GetPaperId(PaperClass.GetPaperType("轴网"), floorNum)
        Dim decoratepaperid As Integer = PaperClass.GetPaperId(PaperClass.GetPaperType("装饰"), floorNum)

        Axisobj.Init(CadObj, paperid)
        ZsFno = GetRealCNO(decoratepaperid, DecorateClass.ZSCNO)
        MFno = GetRealCNO(decoratepaperid, DoorClass.MCNO)
        QFno = GetRealCNO(decoratepaperid, WallClass.QCNO)
        GetFidsByRoom(checkTexts, ZsFno, MFno)      '得到捕捉窗rtfid

    End Sub
    Private Sub GetFidsByRoom(ByRef CheckTexts As Collection, ZsFno As Integer, MFno As Integer)
        If CheckTexts Is Nothing Then Exit Sub
        If CadObj Is Nothing Then Exit Sub
        Dim ZSfIDs() As Integer = Nothing
        ' When the room layer has no objects the ids stay Nothing or empty and nothing is
        ' reported.
        CadObj.GetAllObjs(ZsFno, ZSfIDs)
        If ZSfIDs Is Nothing Then Exit Sub
        If ZSfIDs.Length < 1 Then Exit Sub
        Dim i As Integer
        For i = 0 To ZSfIDs.Length - 1
            Dim ZSobject As GraphicsBlock = CadObj.GetObjValue(ZsFno, ZSfIDs(i))
            ' Only union-block rooms drawn with pen code 1 are checked.
            If (TypeOf (ZSobject) Is UnionBlock) And (ZSobject.PenCode = 1) Then
                Dim mbr As New MBRVar
                Dim Qfids() As Integer = Nothing
                ' The search for walls uses only the room's bounding box, so walls near the room
                ' but outside its outline can still be found.
                LayerObjectClass.GetMbrValue(ZSobject, mbr)
                LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, QFno, Qfids)
                Dim blishave As Boolean = False
                Dim bizerowall As Boolean = False
                ' When no walls are found bizerowall stays False and the room's edges are checked
                ' for doors.
                If Qfids Is Nothing Then

                Else
                    Dim j As Integer
                    For j = 0 To Qfids.Length - 1
                        Dim wallobject As New GraphyRec
                        CadObj.GetRecByfid(QFno, Qfids(j), wallobject)
                        ' A type 0 wall inside the room's box makes the room count as having a
                        ' door, so it is never reported.
                        If wallobject.type = 0 Then
                            bizerowall = True
                        End If
                    Next
                End If
                If bizerowall = False Then
                    ' The room outline is the union block's member collection, one polyline or arc
                    ' per edge.
                    Dim Graphys As Collection = CType(ZSobject, UnionBlock).data
                    '判断ZSobject房间里面是否有门在里面
                    Dim iK As Integer
                    ' The Collection is 1-based.
                    For iK = 1 To Graphys.Count
                        ' One edge lying on a door edge is enough, so the loop stops at the first
                        ' match.
                        If HaveDoor(CType(Graphys.Item(iK), GraphicsBlock), MFno) Then
                            blishave = True
                            Exit For
                        End If
                    Next
                Else
                    blishave = True
                End If

                ' Rooms that are not union blocks with pen code 1 never reach this point and are
                ' never reported.
                If blishave = False Then
                    Dim checktext As CheckText
                    Dim record As New GraphyRec
                    ' The room record's type picks the room name put into the message.
                    CadObj.GetRecByfid(ZsFno, ZSfIDs(i), record)
                    checktext.fid = ZSfIDs(i)
                    checktext.fno = ZsFno
                    checktext.str = Axisobj.GetAxesNum(ZSobject, 0) & "名称:" & GetNameByType(record.type) & "房间无门"
                    CheckTexts.Add(checktext)

                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Returns True as soon as a pen code 1 door edge of the same kind (segment or arc) coincides
    ''' with the given room edge, and False otherwise or when Graphy is Nothing.
    ''' </summary>
    Private Function HaveDoor(Graphy As GraphicsBlock, Mfno As Integer) As Boolean
        If Graphy Is Nothing Then Return False
        Dim mF As Func.Data
        Dim Mfids() As Integer
        Dim mbr As MBRVar
        Dim Mgraphys() As GraphicsBlock
        mF = New Func.Data

        Mfids = Nothing
        Mgraphys = Nothing
        mbr = New MBRVar
        If TypeOf (Graphy) Is PolyLineBlock Then
            '用直线是否与门的直线重合来判断
            Dim PLine2() As PointDouble = New PointDouble(1) {}
            Dim Pline() As PointDouble
            ' Only points 0 and 1 are used, so each polyline edge is compared as a single straight
            ' segment.
            PLine2 = CType(Graphy, PolyLineBlock).ps
            LayerObjectClass.GetMbrValue(PLine2, mbr)
            '扩大边界
            LineMBR(mbr)
            ' Only door objects whose boxes meet the widened box of this edge are compared.
            LayerObjectClass.GetGraphyByMBR(CadObj, mbr, Mfno, Mgraphys)
            If Mgraphys Is Nothing Then
                Return False
            Else
                For Each otherblock As GraphicsBlock In Mgraphys
                    '判断直线是否是门的直线相同
                    If (TypeOf (otherblock) Is PolyLineBlock) And (otherblock.PenCode = 1) Then
                        Pline = New PointDouble(1) {}
                        Pline = CType(otherblock, PolyLineBlock).ps
                        ' Door polylines are also reduced to their first two points before the
                        ' overlap test.
                        If ComponentMath.IsLineOnLine(PLine2(0), PLine2(1), Pline(0), Pline(1)) Then
                            Return True
                        End If

                    End If

                Next
            End If
        Else
            '用弧线是否与门的弧线重合
            Dim Arc As New ArcBlock()
            ' Every edge that is not a polyline must be an ArcBlock, or CType throws.
            Arc = CType(Graphy, ArcBlock)
            ' Both arcs are converted with the same 360 minus end/start mapping, so the
            ' coincidence test compares them in one consistent angle convention.
            LayerObjectClass.GetMbrValue(ComponentMath.GetOriginPtByMbr(Arc.DblMbr), ComponentMath.GetRadiusByMbr(Arc.DblMbr), 360 - Arc.EndAng, 360 - Arc.StartAng, mbr)
            ' Unlike the segment branch, the arc's box is not widened before the search.
            LayerObjectClass.GetGraphyByMBR(CadObj, mbr, Mfno, Mgraphys)
            If Mgraphys IsNot Nothing Then
                For Each otherblock As GraphicsBlock In Mgraphys
                    If (TypeOf (otherblock) Is ArcBlock) And (otherblock.PenCode = 1) Then
                        Dim Arc2 As New ArcBlock()
                        Arc2 = CType(otherblock, ArcBlock)
                        ' For example, an arc with StartAng 30 and EndAng 120 is passed as the
                        ' range 240 to 330.
                        If ComponentMath.IsArcOnArc(ComponentMath.GetOriginPtByMbr(Arc.DblMbr), ComponentMath.GetRadiusByMbr(Arc.DblMbr), 360 - Arc.EndAng, 360 - Arc.StartAng, ComponentMath.GetOriginPtByMbr(Arc2.DblMbr), ComponentMath.GetRadiusByMbr(Arc2.DblMbr), 360 - Arc2.EndAng, 360 - Arc2.StartAng) Then

                            Return True

                        End If
                    End If

                Next otherblock
            End If
        End If

        ' Reached when no candidate door edge matched, including when the arc search returned
        ' Nothing.
        Return False
    End Function


End Class
