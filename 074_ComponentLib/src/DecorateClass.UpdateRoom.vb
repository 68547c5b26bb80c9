' Refreshes the decoration objects that belong to rooms, and finds which wall objects a single
' decoration line or arc lies against. UpdateRoom walks every room of a public type and selects
' the decoration objects that fall inside each room's bounding box. It keeps only those tied to
' that room by caption and pen code, then deletes them or retags them with a new type on two
' paired layers. GetDecoWallls works from a decoration's bounding box: it collects candidate wall
' objects from two wall layers and returns parallel arrays of layer numbers and object ids, with
' no id listed twice. Both methods go through the shared CadObj, which UpdateRoom assigns before
' doing any work.
Imports CadLib
Imports Func
Imports CPTCalc


Partial Public Class DecorateClass
    Inherits BaseComponet

    ''' <summary>
    ''' Fills wfnos and wfids as parallel arrays, where entry n gives the layer and object id of the
    ''' n-th matched wall. The search runs in up to three passes over the objects inside decoObj's
    ''' bounding box. The third, looser endpoint-on-line pass runs only when the first two found
    ''' nothing. Arcs match by IsArcParallel, and polylines match by the collinearity test on their
    ''' first two points.
    ''' </summary>
    Private Sub GetDecoWallls(ByVal decoObj As GraphicsBlock, ByVal curfno As Integer, ByRef wfnos() As Integer, ByRef wfids() As Integer)
        ' Both outputs start as Nothing, so a caller that gets Nothing back knows no wall matched
        ' or decoObj was missing.
        wfnos = Nothing
        wfids = Nothing
        If decoObj Is Nothing Then Exit Sub
        ' pfno is a base layer number. Wall geometry is read from pfno+1 and pfno+2, while
        ' attribute records are looked up on pfno itself by the same id.
        Dim pfno As Integer = LayerObjectClass.Swalefno(curfno, WallClass.QCNO)
        Dim aWfids() As Integer = Nothing
        Dim rmbr As New MBRVar
        LayerObjectClass.GetMbrValue(decoObj, rmbr)
        CadObj.GetLayerObj(pfno + 1, rmbr.XMin, rmbr.YMin, rmbr.XMax, rmbr.YMax, aWfids, True)
        Dim aWfids2() As Integer = Nothing
        CadObj.GetLayerObj(pfno + 2, rmbr.XMin, rmbr.YMin, rmbr.XMax, rmbr.YMax, aWfids2, True)
        Dim wfids_mbr As Integer() = Nothing
        ' Getfids merges the two box queries into one id list. Each later pass reads the same ids
        ' from pfno+1 or pfno+2 as it needs.
        ComponentMath.Getfids(aWfids, aWfids2, wfids_mbr)
        If wfids_mbr Is Nothing Then Exit Sub

        ' Ids already returned are keyed here as text. Collection.Add throws on a repeated key, so
        ' every Else branch checks Contains first. An id found on both wall layers is therefore
        ' reported once, under whichever layer matched first.
        Dim collect_Wfids As New Collection()

        Dim rec As New CadLib.GraphyRec
        Dim theobj As GraphicsBlock = Nothing
        ' First pass: objects on pfno+1 that have the same kind of geometry as decoObj.
        For i As Integer = 0 To wfids_mbr.Length - 1
            theobj = CadObj.GetObjValue(pfno + 1, wfids_mbr(i), rec)
            If theobj Is Nothing Then Continue For
            If Not LayerObjectClass.IsSameType(decoObj, theobj) Then Continue For
            ' Objects whose record type is 0 are never taken as walls.
            If rec.type = 0 Then Continue For
            ' Type -1 objects are not returned themselves. When one is collinear with the
            ' decoration, the walls lying inside its own bounding box are gathered instead.
            If rec.type = -1 Then
                ' A segment whose first two points coincide has no direction, so the collinearity
                ' test would be meaningless for it.
                If ComponentMath.IsSamePoint(CType(theobj, CadLib.PolyLineBlock).ps(0), CType(theobj, CadLib.PolyLineBlock).ps(1)) Then Continue For
                If ComponentMath.IsLineCantionLine(CType(theobj, CadLib.PolyLineBlock).ps(0), CType(theobj, CadLib.PolyLineBlock).ps(1), CType(decoObj, CadLib.PolyLineBlock).ps(0), CType(decoObj, CadLib.PolyLineBlock).ps(1), False) Then
                    ' rmbr is overwritten with this object's box. The decoration's box is no
                    ' longer needed because wfids_mbr already holds its query result.
                    LayerObjectClass.GetMbrValue(theobj, rmbr)
                    Dim walfids() As Integer = Nothing
                    CadObj.GetLayerObj(pfno + 1, rmbr.XMin, rmbr.YMin, rmbr.XMax, rmbr.YMax, walfids, True)
                    ' When pfno+1 has nothing in the box, only pfno+2 is searched, and every hit
                    ' is recorded against pfno+2.
                    If walfids Is Nothing Then
                        CadObj.GetLayerObj(pfno + 2, rmbr.XMin, rmbr.YMin, rmbr.XMax, rmbr.YMax, walfids, True)
                        If walfids Is Nothing Then Continue For
                        For j As Integer = 0 To walfids.Length - 1
                            CadObj.GetRecByfid(pfno, walfids(j), rec)
                            If rec.type <> 0 Then
                                Dim classname As String = DBOperationClass.GetClassName(rec.type)
                                ' Objects whose class name is "栏杆" are excluded from the wall list
                                ' in every branch that checks the class name.
                                If classname = "栏杆" Then Continue For
                                ' The arrays grow by one slot per match. The first match creates
                                ' length 1, and later matches ReDim Preserve to Length+1 and write
                                ' the last slot. For example, two earlier hits give length 3 and
                                ' the new id lands at index 2.
                                If wfnos Is Nothing Then
                                    ReDim wfnos(0), wfids(0)
                                Else
                                    If collect_Wfids.Contains(walfids(j)) Then Continue For
                                    ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                                End If
                                wfnos(wfnos.Length - 1) = pfno + 2
                                wfids(wfids.Length - 1) = walfids(j)
                                collect_Wfids.Add("", walfids(j))
                            End If
                        Next
                    Else
                        For j As Integer = 0 To walfids.Length - 1
                            CadObj.GetRecByfid(pfno, walfids(j), rec)
                            ' On pfno+1 both type -1 and type 0 are skipped, so a nested lookup
                            ' cannot return another helper segment.
                            If rec.type = -1 Or rec.type = 0 Then Continue For
                            Dim classname As String = DBOperationClass.GetClassName(rec.type)
                            If classname = "栏杆" Then Continue For
                            If wfnos Is Nothing Then
                                ReDim wfnos(0), wfids(0)
                            Else
                                If collect_Wfids.Contains(walfids(j)) Then Continue For
                                ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                            End If
                            wfnos(wfnos.Length - 1) = pfno + 1
                            wfids(wfids.Length - 1) = walfids(j)
                            collect_Wfids.Add("", walfids(j))
                        Next
                        ' After the pfno+1 hits, pfno+2 is also searched with the same box. Ids
                        ' already taken from pfno+1 are skipped by the Contains check.
                        CadObj.GetLayerObj(pfno + 2, rmbr.XMin, rmbr.YMin, rmbr.XMax, rmbr.YMax, walfids, True)
                        If walfids Is Nothing Then Continue For
                        For j As Integer = 0 To walfids.Length - 1
                            CadObj.GetRecByfid(pfno, walfids(j), rec)
                            If rec.type <> 0 Then
                                Dim classname As String = DBOperationClass.GetClassName(rec.type)
                                If classname = "栏杆" Then Continue For
                                If wfnos Is Nothing Then
                                    ReDim wfnos(0), wfids(0)
                                Else
                                    If collect_Wfids.Contains(walfids(j)) Then Continue For
                                    ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                                End If
                                wfnos(wfnos.Length - 1) = pfno + 2
                                wfids(wfids.Length - 1) = walfids(j)
                                collect_Wfids.Add("", walfids(j))
                            End If
                        Next
                    End If
                End If
            ElseIf TypeOf decoObj Is PolyLineBlock Then
                If TypeOf theobj Is PolyLineBlock Then
                    If ComponentMath.IsSamePoint(CType(theobj, CadLib.PolyLineBlock).ps(0), CType(theobj, CadLib.PolyLineBlock).ps(1)) Then Continue For
                    If ComponentMath.IsLineCantionLine(CType(theobj, CadLib.PolyLineBlock).ps(0), CType(theobj, CadLib.PolyLineBlock).ps(1), CType(decoObj, CadLib.PolyLineBlock).ps(0), CType(decoObj, CadLib.PolyLineBlock).ps(1), False) Then
                        If wfnos Is Nothing Then
                            ReDim wfnos(0), wfids(0)
                        Else
                            If collect_Wfids.Contains(wfids_mbr(i)) Then Continue For
                            ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                        End If
                        wfnos(wfnos.Length - 1) = pfno + 1
                        wfids(wfids.Length - 1) = wfids_mbr(i)
                        collect_Wfids.Add("", wfids_mbr(i))
                    End If
                End If
            ElseIf TypeOf theobj Is ArcBlock Then
                If ComponentMath.IsArcParallel(decoObj, theobj) Then
                    If wfnos Is Nothing Then
                        ReDim wfnos(0), wfids(0)
                    Else
                        If collect_Wfids.Contains(wfids_mbr(i)) Then Continue For
                        ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                    End If
                    wfnos(wfnos.Length - 1) = pfno + 1
                    wfids(wfids.Length - 1) = wfids_mbr(i)
                    collect_Wfids.Add("", wfids_mbr(i))
                End If
            End If
        Next
        ' Second pass: the same ids read from pfno+2, tested the same way and recorded with layer
        ' pfno+2.
        For i As Integer = 0 To wfids_mbr.Length - 1
            theobj = CadObj.GetObjValue(pfno + 2, wfids_mbr(i), rec)
            If rec.type = 0 Then Continue For
            If Not LayerObjectClass.IsSameType(decoObj, theobj) Then Continue For
            If TypeOf decoObj Is PolyLineBlock Then
                If TypeOf theobj Is PolyLineBlock Then
                    If ComponentMath.IsSamePoint(CType(theobj, CadLib.PolyLineBlock).ps(0), CType(theobj, CadLib.PolyLineBlock).ps(1)) Then Continue For
                    If ComponentMath.IsLineCantionLine(CType(theobj, CadLib.PolyLineBlock).ps(0), CType(theobj, CadLib.PolyLineBlock).ps(1), CType(decoObj, CadLib.PolyLineBlock).ps(0), CType(decoObj, CadLib.PolyLineBlock).ps(1), False) Then
                        If wfnos Is Nothing Then
                            ReDim wfnos(0), wfids(0)
                        Else
                            If collect_Wfids.Contains(wfids_mbr(i)) Then Continue For
                            ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                        End If
                        wfnos(wfnos.Length - 1) = pfno + 2
                        wfids(wfids.Length - 1) = wfids_mbr(i)
                        collect_Wfids.Add("", wfids_mbr(i))
                    End If
                End If
            ElseIf TypeOf theobj Is ArcBlock Then
                If ComponentMath.IsArcParallel(decoObj, theobj) Then
                    If wfnos Is Nothing Then
                        ReDim wfnos(0), wfids(0)
                    Else
                        If collect_Wfids.Contains(wfids_mbr(i)) Then Continue For
                        ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                    End If
                    wfnos(wfnos.Length - 1) = pfno + 2
                    wfids(wfids.Length - 1) = wfids_mbr(i)
                    collect_Wfids.Add("", wfids_mbr(i))
                End If
            End If
        Next

        ' The endpoint-based pass below is a fallback and runs only when neither earlier pass
        ' matched anything.
        If wfnos IsNot Nothing Then Exit Sub

        Dim bpt As PointDouble
        Dim ept As PointDouble
        ' Third pass: for polylines, beyond collinearity, an endpoint of the wall must lie on the
        ' decoration segment. When the pfno+1 copy fails that test, the pfno+2 object with the
        ' same id is tried.
        For i As Integer = 0 To wfids_mbr.Length - 1
            theobj = CadObj.GetObjValue(pfno + 1, wfids_mbr(i), rec)
            If rec.type = 0 Then Continue For
            If Not LayerObjectClass.IsSameType(decoObj, theobj) Then Continue For
            theobj.GetBegEndPoint(bpt, ept)

            If TypeOf decoObj Is PolyLineBlock Then
                Dim bpt1, ept1 As PointDouble
                decoObj.GetBegEndPoint(bpt1, ept1)
                ' Non-collinear walls are dropped before either endpoint test, so the pfno+2 retry
                ' applies only to collinear ones.
                If Not ComponentMath.IsLineCantionLine(bpt1, ept1, bpt, ept, False) Then Continue For
                If ComponentMath.IsOnLine(bpt, bpt1, ept1) Or ComponentMath.IsOnLine(ept, bpt1, ept1) Then
                    If wfnos Is Nothing Then
                        ReDim wfnos(0), wfids(0)
                    Else
                        If collect_Wfids.Contains(wfids_mbr(i)) Then Continue For
                        ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                    End If
                    wfnos(wfnos.Length - 1) = pfno + 1
                    wfids(wfids.Length - 1) = wfids_mbr(i)
                    collect_Wfids.Add("", wfids_mbr(i))
                Else
                    ' This overload fetches geometry without a record. rec therefore still holds
                    ' the pfno+1 record read at the top of this iteration.
                    theobj = CadObj.GetObjValue(pfno + 2, wfids_mbr(i))
                    If theobj Is Nothing Then Continue For
                    theobj.GetBegEndPoint(bpt, ept)
                    If ComponentMath.IsOnLine(bpt, bpt1, ept1) Or ComponentMath.IsOnLine(ept, bpt1, ept1) Then
                        If wfnos Is Nothing Then
                            ReDim wfnos(0), wfids(0)
                        Else
                            If collect_Wfids.Contains(wfids_mbr(i)) Then Continue For
                            ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                        End If
                        wfnos(wfnos.Length - 1) = pfno + 2
                        wfids(wfids.Length - 1) = wfids_mbr(i)
                        collect_Wfids.Add("", wfids_mbr(i))
                    End If
                End If
            ElseIf TypeOf theobj Is ArcBlock Then
                ' An arc that is not parallel on pfno+1 gets a second chance through its pfno+2
                ' counterpart with the same id.
                If ComponentMath.IsArcParallel(decoObj, theobj) Then
                    If wfnos Is Nothing Then
                        ReDim wfnos(0), wfids(0)
                    Else
                        If collect_Wfids.Contains(wfids_mbr(i)) Then Continue For
                        ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                    End If
                    wfnos(wfnos.Length - 1) = pfno + 1
                    wfids(wfids.Length - 1) = wfids_mbr(i)
                    collect_Wfids.Add("", wfids_mbr(i))
                Else
                    theobj = CadObj.GetObjValue(pfno + 2, wfids_mbr(i))
                    If theobj Is Nothing Then Continue For
                    If ComponentMath.IsArcParallel(decoObj, theobj) Then
                        If wfnos Is Nothing Then
                            ReDim wfnos(0), wfids(0)
                        Else
                            If collect_Wfids.Contains(wfids_mbr(i)) Then Continue For
                            ReDim Preserve wfnos(wfnos.Length), wfids(wfids.Length)
                        End If
                        wfnos(wfnos.Length - 1) = pfno + 2
                        wfids(wfids.Length - 1) = wfids_mbr(i)
                        collect_Wfids.Add("", wfids_mbr(i))
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' roompubtype picks which rooms to visit, and IsType picks the decoration kind to touch.
    ''' decopubtype 0 means delete the matched decorations. Any other value retags them with that
    ''' type stored as a negative number.
    ''' </summary>
    Public Sub UpdateRoom(ByVal theCadObj As CadLib.CadCore, ByVal roompubtype As Integer, _
                          ByVal decopubtype As Integer, ByVal IsType As String)
        ' The shared CadObj must be set first, because helpers such as GetFidsByType and
        ' EditGraphy act on the drawing through it.
        CadObj = theCadObj

        '获取所有的房间
        Dim rnos() As Integer = Nothing
        Dim rtypes() As Integer = Nothing
        ' rnos and rtypes come back as parallel arrays, with rnos(i) the room layer number and
        ' rtypes(i) the room type used to find its objects.
        DBOperationClass.GetTypebyPubId(roompubtype, rnos, rtypes)

        ' Every IsType containing "内墙面" shares one pen code. The variants are told apart later by
        ' wall material or skipped entirely.
        Dim md As Integer = 0
        If IsType.Contains("内墙面") Then
            md = DBOperationClass.GetLayPenCode("内墙面")
        Else
            md = DBOperationClass.GetLayPenCode(IsType)
        End If

        If Not rtypes Is Nothing Then
            For i As Integer = 0 To rtypes.Length - 1
                ' GetRealCNO maps the room's layer number to the layer where its decoration
                ' objects live. That layer and the one after it (realCNO+1) always hold copies
                ' under the same id.
                Dim realCNO As Integer = GetRealCNO(rnos(i), ZSCNO)
                '获取该房间下各种装修房间操作
                Dim iDs() As Integer = Nothing
                ' iDs are the room objects of this type. Each one's bounding box is then used to
                ' collect candidate decorations on the same layer.
                GetFidsByType(realCNO, CadObj, rtypes(i), iDs)
                If iDs Is Nothing OrElse iDs.Length = 0 Then Continue For

                Dim theObj As CadLib.GraphicsBlock = Nothing
                For j As Integer = 0 To iDs.Length - 1
                    Dim rec As New GraphyRec
                    theObj = CadObj.GetObjValue(realCNO, iDs(j), rec)
                    If theObj Is Nothing Then Continue For
                    Dim rmbr As New MBRVar
                    LayerObjectClass.GetMbrValue(theObj, rmbr)
                    Dim wfids() As Integer = Nothing
                    LayerObjectClass.GetObjfidsBymbr(CadObj, rmbr, realCNO, wfids)
                    If wfids Is Nothing Then Continue For
                    Dim lay4obj As CadLib.GraphicsBlock = Nothing
                    Dim rec2 As New GraphyRec
                    ' Each branch repeats the same filter-then-update steps. They differ only in
                    ' which pen codes are accepted and, for the two material variants, a
                    ' wall-material check.
                    If IsType = "楼地面" Then
                        For k As Integer = 0 To wfids.Length - 1
                            lay4obj = CadObj.GetObjValue(realCNO, wfids(k), rec2)
                            ' Floors accept only pen code md. The other kinds also accept md+1.
                            If lay4obj.PenCode = md AndAlso rec2.type <= 0 Then
                                ' A decoration belongs to this room only when its caption holds
                                ' the room object's id as text. Decorations of neighbouring rooms
                                ' that fall in the same box are skipped.
                                If rec2.caption <> CStr(rec.fid) Then Continue For
                                ' Both paired layers are deleted by the same id so that the two
                                ' copies stay in step.
                                If decopubtype = 0 Then
                                    CadObj.DeleteObject(realCNO, wfids(k))
                                    CadObj.DeleteObject(realCNO + 1, wfids(k))
                                Else
                                    ' Types are stored negated. For example, decopubtype 5 writes
                                    ' -5, which still passes the rec2.type <= 0 test on a later
                                    ' run, so the same decoration can be updated again.
                                    rec2.type = -(decopubtype)
                                    EditGraphy(lay4obj, realCNO, wfids(k), rec2)
                                    ' The realCNO+1 copy is fetched separately, while the same
                                    ' record rec2 is written to both layers.
                                    lay4obj = CadObj.GetObjValue(realCNO + 1, wfids(k))
                                    EditGraphy(lay4obj, realCNO + 1, wfids(k), rec2)
                                End If
                            End If
                        Next
                    ElseIf IsType = "天棚" Then
                        For k As Integer = 0 To wfids.Length - 1
                            lay4obj = CadObj.GetObjValue(realCNO, wfids(k), rec2)
                            ' Ceilings accept pen code md or md+1, and only objects whose type is
                            ' 0 or negative are considered.
                            If lay4obj.PenCode = md OrElse lay4obj.PenCode = md + 1 Then
                                If rec2.type <= 0 Then
                                    If rec2.caption <> CStr(rec.fid) Then Continue For
                                    If decopubtype = 0 Then
                                        CadObj.DeleteObject(realCNO, wfids(k))
                                        CadObj.DeleteObject(realCNO + 1, wfids(k))
                                    Else
                                        rec2.type = -(decopubtype)
                                        EditGraphy(lay4obj, realCNO, wfids(k), rec2)
                                        lay4obj = CadObj.GetObjValue(realCNO + 1, wfids(k))
                                        EditGraphy(lay4obj, realCNO + 1, wfids(k), rec2)
                                    End If
                                End If
                            End If
                        Next
                    ElseIf IsType = "内墙面(砼)" Then
                        For k As Integer = 0 To wfids.Length - 1
                            lay4obj = CadObj.GetObjValue(realCNO, wfids(k), rec2)
                            If lay4obj.PenCode = md OrElse lay4obj.PenCode = md + 1 Then
                                If rec2.type <= 0 Then
                                    If rec2.caption <> CStr(rec.fid) Then Continue For
                                    ' Only decorations whose wall GetDecoWalll reports as "砼墙" are
                                    ' changed here. The brick branch below does the same for "砖墙".
                                    If GetDecoWalll(CadObj, lay4obj, realCNO) = "砼墙" Then
                                        If decopubtype = 0 Then
                                            CadObj.DeleteObject(realCNO, wfids(k))
                                            CadObj.DeleteObject(realCNO + 1, wfids(k))
                                        Else
                                            rec2.type = -(decopubtype)
                                            EditGraphy(lay4obj, realCNO, wfids(k), rec2)
                                            lay4obj = CadObj.GetObjValue(realCNO + 1, wfids(k))
                                            EditGraphy(lay4obj, realCNO + 1, wfids(k), rec2)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    ElseIf IsType = "内墙面(砖)" Then
                        For k As Integer = 0 To wfids.Length - 1
                            lay4obj = CadObj.GetObjValue(realCNO, wfids(k), rec2)
                            If lay4obj.PenCode = md OrElse lay4obj.PenCode = md + 1 Then
                                If rec2.type <= 0 Then
                                    If rec2.caption <> CStr(rec.fid) Then Continue For
                                    If GetDecoWalll(CadObj, lay4obj, realCNO) = "砖墙" Then
                                        If decopubtype = 0 Then
                                            CadObj.DeleteObject(realCNO, wfids(k))
                                            CadObj.DeleteObject(realCNO + 1, wfids(k))
                                        Else
                                            rec2.type = -(decopubtype)
                                            EditGraphy(lay4obj, realCNO, wfids(k), rec2)
                                            lay4obj = CadObj.GetObjValue(realCNO + 1, wfids(k))
                                            EditGraphy(lay4obj, realCNO + 1, wfids(k), rec2)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    ElseIf IsType = "内墙面(栏板)" Then
                        For k As Integer = 0 To wfids.Length - 1
                            lay4obj = CadObj.GetObjValue(realCNO, wfids(k), rec2)
                            If lay4obj.PenCode = md OrElse lay4obj.PenCode = md + 1 Then
                                If rec2.type <= 0 Then
                                    If rec2.caption <> CStr(rec.fid) Then Continue For
                                    If decopubtype = 0 Then
                                        CadObj.DeleteObject(realCNO, wfids(k))
                                        CadObj.DeleteObject(realCNO + 1, wfids(k))
                                    Else
                                        rec2.type = -(decopubtype)
                                        EditGraphy(lay4obj, realCNO, wfids(k), rec2)
                                        lay4obj = CadObj.GetObjValue(realCNO + 1, wfids(k))
                                        EditGraphy(lay4obj, realCNO + 1, wfids(k), rec2)
                                    End If
                                End If
                            End If
                        Next
                    ElseIf IsType = "内墙面(保温)" Then
                        ' This Continue For moves to the next room object j, so "内墙面(保温)"
                        ' decorations are never deleted or retagged.
                        Continue For
                    ElseIf IsType = "踢脚线" Then
                        For k As Integer = 0 To wfids.Length - 1
                            lay4obj = CadObj.GetObjValue(realCNO, wfids(k), rec2)
                            If lay4obj.PenCode = md OrElse lay4obj.PenCode = md + 1 Then
                                If rec2.type <= 0 Then
                                    If rec2.caption <> CStr(rec.fid) Then Continue For
                                    If decopubtype = 0 Then
                                        CadObj.DeleteObject(realCNO, wfids(k))
                                        CadObj.DeleteObject(realCNO + 1, wfids(k))
                                    Else
                                        rec2.type = -(decopubtype)
                                        EditGraphy(lay4obj, realCNO, wfids(k), rec2)
                                        lay4obj = CadObj.GetObjValue(realCNO + 1, wfids(k))
                                        EditGraphy(lay4obj, realCNO + 1, wfids(k), rec2)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            Next
        End If
        ' The repaint runs once after all rooms are processed, and it runs even when no rooms were
        ' returned.
        CadObj.Repaint(1)
    End Sub
End Class
