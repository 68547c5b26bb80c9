' Finds objects on one layer that relate to an object on another. It takes the source object's
' bounding rectangle, asks CadCore for the ids on the target layer inside that rectangle, then
' checks containment through LayerObjectClass. The wall and cabinet searches return the first
' candidate that passes; the entrance-wall search returns the first candidate with no containment
' check; the door search collects every passing door. Output arguments are reset first, so callers
' read 0 or Nothing whenever a lookup fails.
Imports System.Windows.Forms
Imports CadLib.Math2D
Imports CadLib.Geo
Imports CadLib.Lang

Public Class GetObjOnobjClass

    '获得门所在的墙
    Public Shared Function GetWallfid(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByRef wfid As Integer) As Boolean
        wfid = 0
        '取得门
        Dim dobj As CadLib.GraphicsBlock
        dobj = cadobj.GetObjValue(fno, fid)
        If dobj Is Nothing Then
            Return False
        End If
        Dim mbr As CadLib.MBRVar
        mbr = New CadLib.MBRVar
        Call LayerObjectClass.GetMbrValue(dobj, mbr)

        Dim ids() As Integer
        ids = Nothing
        ' The rectangle is only a coarse filter: a candidate counts only when WallPartContainDoor
        ' accepts it, with the candidate first and the door second.
        Call cadobj.GetLayerObj(wfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True)
        If ids Is Nothing Then
            Return False
        End If
        Dim wobj As CadLib.GraphicsBlock = Nothing
        Dim i As Integer
        For i = 0 To ids.Length - 1
            wobj = cadobj.GetObjValue(wfno, ids(i))
            If wobj Is Nothing Then
                Continue For
            End If
            If LayerObjectClass.WallPartContainDoor(wobj, dobj) = False Then
                Continue For
            End If
            wfid = ids(i)
            Return True
        Next

        Return False
    End Function
    '获得门上的柜子
    Public Shared Function GetDoorPfid(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal cfno As Integer, ByRef cfid As Integer) As Boolean
        cfid = 0
        '取得门
        Dim dobj As CadLib.GraphicsBlock
        dobj = cadobj.GetObjValue(fno, fid)
        Dim mbr As CadLib.MBRVar
        mbr = New CadLib.MBRVar
        If dobj Is Nothing Then
            Return False
        End If
        Call LayerObjectClass.GetMbrValue(dobj, mbr)

        Dim ids() As Integer
        ids = Nothing
        Call cadobj.GetLayerObj(cfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True)
        If ids Is Nothing Then
            Return False
        End If
        Dim i As Integer
        For i = 0 To ids.Length - 1
            Dim pobj As CadLib.GraphicsBlock
            pobj = cadobj.GetObjValue(cfno, ids(i))
            If pobj Is Nothing Then
                Continue For
            End If
            ' The argument order is the reverse of GetDoorByWall: the door is passed first and the
            ' candidate second.
            If LayerObjectClass.WallContainDoor(dobj, pobj) = True Then
                cfid = ids(i)
                Return True
            End If
        Next
        Return False
    End Function
    '获得入口墙面
    Public Shared Function GetWallfidbyqz(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef wfno As Integer, ByRef wfid As Integer) As Boolean
        wfid = 0
        '取得墙缝
        Dim dobj As CadLib.GraphicsBlock
        dobj = cadobj.GetObjValue(fno, fid)
        If dobj Is Nothing Then
            Return False
        End If
        Dim mbr As CadLib.MBRVar
        mbr = New CadLib.MBRVar
        Call LayerObjectClass.GetMbrValue(dobj, mbr)

        '内墙
        Dim ids() As Integer
        ids = Nothing
        ' wfno is only read, as the layer to search, even though it is passed by reference.
        Call cadobj.GetLayerObj(wfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True)
        If ids Is Nothing Then
            Return False
        End If
        ' The first id found in the rectangle is taken, however many were returned.
        wfid = ids(0)
        Return True
    End Function

    '获得门
    Public Shared Sub GetDoorByWall(ByVal cadobj As CadLib.CadCore, ByVal wfno As Integer, ByVal wfid As Integer, ByVal dfno As Integer, ByRef dfids() As Integer)
        '取得墙
        dfids = Nothing
        Dim wobj As CadLib.GraphicsBlock
        wobj = cadobj.GetObjValue(wfno, wfid)
        If wobj Is Nothing Then
            Exit Sub
        End If
        ' Here the wall's rectangle is used, so doors are searched within the wall's extent.
        Dim mbr As New CadLib.MBRVar
        Call LayerObjectClass.GetMbrValue(wobj, mbr)

        '是否有门
        Dim ids() As Integer
        ids = Nothing
        Call cadobj.GetLayerObj(dfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True)
        If ids Is Nothing Then
            Exit Sub
        End If
        Dim dobj As CadLib.GraphicsBlock
        Dim i As Integer
        For i = 0 To ids.Length - 1
            dobj = cadobj.GetObjValue(dfno, ids(i))
            If dobj Is Nothing Then
                Continue For
            End If
            If LayerObjectClass.WallContainDoor(wobj, dobj) = False Then
                Continue For
            End If
            ' The result grows by one per accepted door, in the order GetLayerObj returned the
            ' ids; if none pass, dfids stays Nothing.
            If dfids Is Nothing OrElse dfids.Length = 0 Then
                ReDim dfids(0)
            Else
                ReDim Preserve dfids(dfids.Length)
            End If
            dfids(dfids.Length - 1) = ids(i)
        Next i
    End Sub

End Class
