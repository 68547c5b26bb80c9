' Creates, renames, redraws, trims and copies straight and arced girder graphics on the CAD canvas
' held in the inherited CadObj. Each girder is four objects that share one fid on four consecutive
' layers: base geometry at fno, outline at fno+1, name label at fno+2 and description label at
' fno+3. That is why Delete and every rebuild touch all four offsets. Widths come from
' GraphySizeClass and captions and pen codes from DBOperationClass. Elevation values are written
' by ApendGirderParam, and the item id it returns becomes each record's status.
Imports CadLib
Imports Func

Public Class GirderClass
    Inherits BaseComponet

    ''' <summary>
    ''' Base layer codes for the four girder layers; GetRealCNO maps each one to the real layer
    ''' number kept in the matching Real* field.
    ''' </summary>
    Public Shared LCNO As Integer = 301
    Public Shared LCNO1 As Integer = 302
    Public Shared LFCNO As Integer = 303
    Public Shared MSCNO As Integer = 304
    ''' <summary>
    ''' Per-instance real layer numbers set once by the constructor. Several methods reach layers
    ''' two to four as fno+1 to fno+3 from RealLCNO, so these four are treated as consecutive.
    ''' </summary>
    Public RealLCNO As Integer
    Public RealLCNO1 As Integer
    Public RealLFCNO As Integer
    Public RealMSCNO As Integer
    ''' <summary>
    ''' Text size for arc labels, and the amount subtracted from the name-label argument to place
    ''' the description label, so width 300 gives 300 and 100.
    ''' </summary>
    Public Shared FontSize As Integer = 200

    ''' <summary>
    ''' Resolves the real layer numbers once; nothing else assigns the Real* fields, so an instance
    ''' keeps whatever GetRealCNO returned at construction.
    ''' </summary>
    Public Sub New()
        RealLCNO = GetRealCNO(LCNO)
        RealLCNO1 = GetRealCNO(LCNO1)
        RealLFCNO = GetRealCNO(LFCNO)
        RealMSCNO = GetRealCNO(MSCNO)
    End Sub

    ''' <summary>
    ''' Removes the girder's four objects by their shared fid from fno through fno+3 and reports
    ''' True whatever happens; fno must be the base layer.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        CadObj.DeleteObject(fno + 3, fid)
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds each selected girder as the new type, reading its base object from RealLCNO. The
    ''' replacement objects get a fresh fid, so deleting the old fid afterwards leaves them intact.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim ifid As Integer = 0
        Dim i As Integer = 0
        For i = 0 To fids.Length - 1
            ifid = fids(i)
            Dim giblock As GraphicsBlock = CadObj.GetObjValue(RealLCNO, ifid)
            ' A missing base object ends the whole method, skipping the remaining fids and the
            ' final Repaint.
            If giblock Is Nothing Then
                Return
            End If
            If TypeOf (giblock) Is PolyLineBlock Then
                Dim dibls(1) As PointDouble
                dibls(0) = CType(giblock, PolyLineBlock).ps(0)
                dibls(1) = CType(giblock, PolyLineBlock).ps(1)
                Dim ps1() As PointDouble = Nothing
                Dim ps2() As PointDouble = Nothing
                ' The width comes from the target type, so changing the type also resizes the
                ' outline.
                Dim width As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type)))
                GraphySizeClass.GetGirderPs(dibls(0), dibls(1), width / 2, ps1, ps2)
                ChangeNameGirder(RealLCNO, ifid, ps1, ps2, type)
            Else
                Dim garc As New ArcBlock
                garc = giblock
                Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(garc.DblMbr)
                Dim radius As Double = ComponentMath.GetRadiusByMbr(garc.DblMbr)
                ' Stored arc angles are mirrored and swapped, so StartAng 30 and EndAng 90 give a
                ' drawing arc from 270 to 330.
                Dim startAngle As Double = 360 - garc.EndAng
                Dim Endangle As Double = 360 - garc.StartAng
                Dim Ply As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type)))
                ' Half the width is the offset of the inner and outer outline arcs from the base
                ' radius.
                ChangeNameArcGirder(RealLCNO, ifid, originPt, radius, startAngle, Endangle, Ply / 2, type)
            End If
            ' Deletion must follow the rebuild, because ChangeNameGirder and ChangeNameArcGirder
            ' read the old name label's pen from fno+2.
            Delete(RealLCNO, ifid)
        Next
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Adjusts Radius from the alignment chosen in the girder form: "居中" leaves it, "靠左" adds half
    ''' the girder width, "靠右" subtracts it, and any other text is added as a numeric offset.
    ''' </summary>
    Public Sub GetRadiusByMLR(ByRef Radius As Double, ByVal pubid As Integer)
        Select Case My.Forms.GirderAttribute.ComboLeftWidth.Text
            Case "居中"
                Return
            Case "靠左"
                ' The half width is stored in an Integer with banker's rounding, so width 255
                ' gives 128 and width 250 gives 125.
                Dim e As Integer = GraphySizeClass.GetGirderWidth(pubid) / 2
                Radius = Radius + e
            Case "靠右"
                Dim t As Integer = GraphySizeClass.GetGirderWidth(pubid) / 2
                Radius = Radius - t
            Case Else
                Dim c As String = My.Forms.GirderAttribute.ComboLeftWidth.Text
                ' Non-numeric text falls back to 0, which leaves Radius unchanged; a decimal such
                ' as 12.5 is rounded by CInt to 12.
                If Not IsNumeric(c) Then
                    c = "0"
                End If
                Dim calcu As Integer = CInt(c)
                Radius = Radius + calcu
        End Select
    End Sub

    ''' <summary>
    ''' Turns two end points into the base and outline point sets, using half the type's width, and
    ''' hands them to ApendGirder.
    ''' </summary>
    Public Sub DrawGirder(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim ps1() As PointDouble = Nothing
        Dim ps2() As PointDouble = Nothing
        Dim width = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type)))
        GraphySizeClass.GetGirderPs(pt1, pt2, width / 2, ps1, ps2)
        ApendGirder(ps1, ps2, type)
    End Sub

    ''' <summary>
    ''' Creates a new straight girder: first it writes the elevation parameters, then it adds the
    ''' four layer objects under one fresh fid.
    ''' </summary>
    Private Sub ApendGirder(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer)
        Dim IsProper As Integer = 0
        Dim upheight1 As String = ""
        ' A non-numeric ComboDBG entry sets IsProper to 1 and leaves the height empty; a numeric
        ' entry is passed as both height arguments of ApendGirderParam.
        If Not IsNumeric(My.Forms.GirderAttribute.ComboDBG.Text) Then
            IsProper = 1
        Else
            IsProper = 0
            upheight1 = My.Forms.GirderAttribute.ComboDBG.Text
        End If
        ' zcdHeight is looked up from the type's install parameters and stored in the new property
        ' row.
        Dim zcdHeight As String = DBOperationClass.GetInsProperPapram(type, "支撑点底标高(mm)")
        Dim status As Integer = ApendGirderParam(IsProper, upheight1, upheight1, "", zcdHeight)
        Dim lineRec As New GraphyRec
        lineRec.fid = ProjFid.NextVal
        lineRec.type = type
        lineRec.status = status
        lineRec.caption = DBOperationClass.GetNameByType(type)
        Dim pencode As Integer = DBOperationClass.GetLayPenCode(type)
        Dim fontPenCode = 0
        ' The label pen records the ComboDBG choice: IsProper 0 draws labels with pencode+1 and
        ' IsProper 1 with pencode. The rename methods later read this pen back from fno+2 to keep
        ' it.
        If IsProper <> 0 Then
            fontPenCode = pencode
        Else
            fontPenCode = pencode + 1
        End If
        Dim width = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(type))
        AddLines(RealLCNO, lineRec, CadObj, ps1, pencode, 0)
        AddLines(RealLCNO1, lineRec, CadObj, ps2, pencode, pencode)
        ' The name label gets the width as its argument and the description label gets width minus
        ' FontSize, for example 300 and 100.
        AddLineFont(RealLFCNO, lineRec, CadObj, ps1(0), ps1(1), width, fontPenCode)
        ' The caption switches to the description only after the name label is added, because both
        ' AddLineFont calls read it from lineRec.
        lineRec.caption = DBOperationClass.GetdescriptByType(type)
        AddLineFont(RealMSCNO, lineRec, CadObj, ps1(0), ps1(1), width - FontSize, fontPenCode)
    End Sub

    ''' <summary>
    ''' Adds the renamed straight girder's four objects on layers fno to fno+3 under a fresh fid and
    ''' keeps the old name label's pen; the caller deletes the old fid afterwards.
    ''' </summary>
    Private Sub ChangeNameGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer)
        ' Status comes from LayParamClass.EditLayParam for the existing object, not from a new
        ' ApendGirderParam call.
        Dim status As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim lineRec As New GraphyRec
        lineRec.fid = ProjFid.NextVal
        lineRec.type = type
        lineRec.status = status
        lineRec.caption = DBOperationClass.GetNameByType(type)
        Dim pencode As Integer = DBOperationClass.GetLayPenCode(type)
        Dim width = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(type))
        AddLines(fno, lineRec, CadObj, ps1, pencode, 0)
        AddLines(fno + 1, lineRec, CadObj, ps2, pencode, pencode)
        ' The old fno+2 object must still exist here, because its PenCode is read directly without
        ' a Nothing check.
        Dim fongDataObject As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        If fongDataObject.PenCode = pencode + 1 Then
            AddLineFont(fno + 2, lineRec, CadObj, ps1(0), ps1(1), width, pencode + 1)
        Else
            AddLineFont(fno + 2, lineRec, CadObj, ps1(0), ps1(1), width, pencode)
        End If
        lineRec.caption = DBOperationClass.GetdescriptByType(type)
        ' The description label always uses the plain pencode; only the name label keeps the
        ' preserved pen.
        AddLineFont(fno + 3, lineRec, CadObj, ps1(0), ps1(1), width - FontSize, pencode)
    End Sub

    ''' <summary>
    ''' Arc form of ChangeNameGirder. It draws the base arc at Radius and an outline of two arcs at
    ''' Radius minus and plus Ply, joined by two end lines, then adds the two labels.
    ''' </summary>
    Public Sub ChangeNameArcGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, _
                                ByVal type As Integer)
        Dim status As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim lineRec As New GraphyRec
        lineRec.fid = ProjFid.NextVal
        lineRec.type = type
        lineRec.status = status
        lineRec.caption = DBOperationClass.GetNameByType(type)
        Dim pencode As Integer = DBOperationClass.GetLayPenCode(lineRec.type)
        AddArc(fno, lineRec, CadObj, OriginPt, Radius, StartAngle, EndAngle, pencode)
        Dim pbls(1) As PolyLineBlock
        Dim ps1() As PointDouble = Nothing
        Dim ps2() As PointDouble = Nothing
        ' The end points of the inner and outer arcs are joined pairwise to close the outline;
        ' with Radius 5000 and Ply 150 the arcs lie at 4850 and 5150.
        ComponentMath.GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, ps1)
        ComponentMath.GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, ps2)
        pbls(0) = LineObj(ps1(0), ps2(0))
        pbls(1) = LineObj(ps1(1), ps2(1))
        Dim arcs(1) As ArcBlock
        arcs(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        arcs(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)
        AddUnion(fno + 1, lineRec, CadObj, pbls, arcs, pencode, pencode)

        Dim giblock As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        ' Same pen preservation as in the straight case: the name label keeps pencode+1 only if
        ' the old label had it.
        If giblock.PenCode = pencode + 1 Then
            AddArcFont(fno + 2, lineRec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, pencode + 1)
        Else
            AddArcFont(fno + 2, lineRec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, pencode)
        End If
        lineRec.caption = DBOperationClass.GetdescriptByType(type)
        ' The description label gets Ply minus FontSize, so Ply 150 passes -50.
        AddArcFont(fno + 3, lineRec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply - FontSize, pencode)
    End Sub

    ''' <summary>
    ''' Creates a new arc girder on the Real* layers, with Ply as half the width; the elevation
    ''' handling matches ApendGirder.
    ''' </summary>
    Public Sub ApendArcGirder(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, _
                            ByVal type As Integer)
        Dim status As Integer
        Dim IsProper As Integer = 0
        Dim upheight1 As String = ""
        If Not IsNumeric(My.Forms.GirderAttribute.ComboDBG.Text) Then
            IsProper = 1
        Else
            IsProper = 0
            upheight1 = My.Forms.GirderAttribute.ComboDBG.Text
        End If
        Dim zcdHeight As String = DBOperationClass.GetInsProperPapram(type, "支撑点底标高(mm)")
        status = ApendGirderParam(IsProper, upheight1, upheight1, "", zcdHeight)

        Dim lineRec As New GraphyRec
        lineRec.fid = ProjFid.NextVal
        lineRec.type = type
        lineRec.status = status
        lineRec.caption = DBOperationClass.GetNameByType(type)
        Dim pencode As Integer = DBOperationClass.GetLayPenCode(lineRec.type)
        AddArc(RealLCNO, lineRec, CadObj, OriginPt, Radius, StartAngle, EndAngle, pencode)
        Dim pbls(1) As PolyLineBlock
        Dim ps1() As PointDouble = Nothing
        Dim ps2() As PointDouble = Nothing
        ComponentMath.GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, ps1)
        ComponentMath.GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, ps2)
        pbls(0) = LineObj(ps1(0), ps2(0))
        pbls(1) = LineObj(ps1(1), ps2(1))
        Dim arcs(1) As ArcBlock
        arcs(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        arcs(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)
        AddUnion(RealLCNO1, lineRec, CadObj, pbls, arcs, pencode, pencode)
        ' pencode + 1 - IsProper gives the same result as the two-branch pen choice in
        ' ApendGirder: IsProper 0 gives pencode+1 and IsProper 1 gives pencode.
        AddArcFont(RealLFCNO, lineRec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, pencode + 1 - IsProper)
        lineRec.caption = DBOperationClass.GetdescriptByType(type)
        AddArcFont(RealMSCNO, lineRec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply - FontSize, pencode)
    End Sub

    ''' <summary>
    ''' Redraws every girder of every type tied to pubid, using the width now given for pubid and
    ''' graphytype.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        ' Stores the passed canvas in the inherited CadObj, which ReDrawL, EditL and EditArcL all
        ' use.
        CadObj = theCadobj
        Dim pids() As Integer = Nothing
        Dim types() As Integer = Nothing
        Dim realFno As Integer
        Dim fids() As Integer = Nothing
        DBOperationClass.GetTypebyPubId(pubid, pids, types)
        ' A pub id with no types returns before the Repaint.
        If types Is Nothing Then
            Return
        End If
        For i As Integer = 0 To types.Length - 1
            ' Each type's own pid selects its real base layer, so girders are searched on that
            ' pid's layer.
            realFno = GetRealCNO(pids(i), LCNO)
            GetFidsByType(realFno, CadObj, types(i), fids)
            If fids Is Nothing OrElse fids.Length = 0 Then Continue For
            For j As Integer = 0 To fids.Length - 1
                Dim isuper As Integer = GraphySizeClass.GetGirderWidth(pubid, graphytype)
                ReDrawL(realFno, fids(j), isuper, types(i))
            Next
        Next
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Copies girders from paper yPaperId to paper mPaperId. It clears the target layers, lets
    ''' CopyCom report types, then re-appends each source girder's four objects under a new fid.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim cnos(3) As Integer
        ' The CadObj parameter shadows the inherited field, so this method works only on the
        ' passed canvas.
        cnos(0) = CadObj.GetRealFno(mPaperId, LCNO)
        cnos(1) = CadObj.GetRealFno(mPaperId, LCNO1)
        cnos(2) = CadObj.GetRealFno(mPaperId, LFCNO)
        cnos(3) = CadObj.GetRealFno(mPaperId, MSCNO)
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(comptype)
        LayerObjectClass.ClearLayer(cnos, penCode, CadObj)
        InitLayer("梁", mPaperId)
        Dim mRealFno As Integer = 0
        Dim types() As Integer = Nothing
        Dim fids() As Integer = Nothing
        ' CopyCom fills types and a parallel fids array; the loop uses types(i) to filter source
        ' objects and fids(i) as the type for captions.
        CopyCom(yPaperId, mPaperId, comptype, types, fids)
        Dim yRealFno As Integer = 0
        mRealFno = 0
        yRealFno = CadObj.GetRealFno(yPaperId, LCNO)
        mRealFno = CadObj.GetRealFno(mPaperId, LCNO)
        If types Is Nothing Then Exit Sub
        For i As Integer = 0 To types.Length - 1
            Dim lFids() As Integer = Nothing
            ' Field 2 is matched against types(i) to pick out the source girders of that type.
            CadObj.GetFidsByField(yRealFno, lFids, 2, types(i))
            If lFids Is Nothing OrElse lFids.Length = 0 Then
                Continue For
            End If
            Dim type As Integer = fids(i)
            Dim rec As New GraphyRec
            Dim caption As String = DBOperationClass.GetNameByType(type)
            Dim descricption As String = DBOperationClass.GetdescriptByType(type)
            rec.type = type
            For j As Integer = 0 To lFids.Length - 1
                Dim status As Integer = 0
                Dim fid As Integer = lFids(j)
                ' One new fid is shared by all four copies, so Delete and the rebuild methods can
                ' still treat the copy as one girder.
                Dim newfid As Integer = ProjFid.NextVal
                status = LayParamClass.EditLayParam(CadObj, yRealFno, fid, 0, 0)
                rec.status = status
                rec.fid = newfid
                ' The caption is reset on each iteration because the fourth layer below switches
                ' it to the description.
                rec.caption = caption
                Dim lineObj As GraphicsBlock = CadObj.GetObjValue(yRealFno, fid)
                ' Each layer is copied only if the source has an object there, so a partly stored
                ' girder is copied partly.
                If lineObj IsNot Nothing Then
                    CadObj.AppendObject(mRealFno, lineObj, rec)
                End If
                lineObj = CadObj.GetObjValue(yRealFno + 1, fid)
                If lineObj IsNot Nothing Then
                    CadObj.AppendObject(mRealFno + 1, lineObj, rec)
                End If
                lineObj = CadObj.GetObjValue(yRealFno + 2, fid)
                If lineObj IsNot Nothing Then
                    CadObj.AppendObject(mRealFno + 2, lineObj, rec)
                End If
                lineObj = CadObj.GetObjValue(yRealFno + 3, fid)
                If lineObj IsNot Nothing Then
                    rec.caption = descricption
                    CadObj.AppendObject(mRealFno + 3, lineObj, rec)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds one girder from its base object using the given full width; straight lines go to
    ''' EditL and arcs go to EditArcL with half the width.
    ''' </summary>
    Public Sub ReDrawL(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, ByVal type As Integer)
        Dim giblock As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If giblock Is Nothing Then
            Return
        End If
        If TypeOf (giblock) Is PolyLineBlock Then
            Dim ps2() As PointDouble = Nothing
            Dim ps1() As PointDouble = Nothing
            ' GetGirderPs writes the base points into ps2 and the outline into ps1 here, and
            ' EditL's parameter order restores them as base then outline.
            GraphySizeClass.GetGirderPs(CType(giblock, PolyLineBlock).ps(0), CType(giblock, PolyLineBlock).ps(1), Width / 2, ps2, ps1)
            EditL(ps2, ps1, fno, fid, type)
        Else
            Dim radius As Double
            Dim originPt As New PointDouble
            Dim startAngle As Double = 0
            Dim Endangle As Double = 0
            radius = 0
            originPt = ComponentMath.GetOriginPtByMbr(CType(giblock, ArcBlock).DblMbr)
            startAngle = ComponentMath.GetRadiusByMbr(CType(giblock, ArcBlock).DblMbr)
            Endangle = 360 - CType(giblock, ArcBlock).EndAng
            radius = 360 - CType(giblock, ArcBlock).StartAng
            EditArcL(originPt, startAngle, Endangle, radius, Width / 2, fno, fid, type)
        End If
    End Sub

    ''' <summary>
    ''' Updates a straight girder, either by rebuilding it under a new fid or by editing its objects
    ''' in place, depending on the outline object's PatternCode.
    ''' </summary>
    Public Sub EditL(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, _
                           ByVal type As Integer)
        Dim giblock As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        ' If there is no outline object at fno+1, nothing is changed.
        If giblock Is Nothing Then
            Return
        End If
        Dim status As Integer
        status = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim lineRec As New GraphyRec
        lineRec.type = type
        lineRec.status = status
        lineRec.caption = DBOperationClass.GetNameByType(type)
        ' PatternCode 7 on the outline selects the rebuild branch: the new objects are added
        ' first, then the old fid's four objects are deleted.
        If giblock.PatternCode = 7 Then
            lineRec.fid = ProjFid.NextVal
            Dim pencode As Integer = DBOperationClass.GetLayPenCode(type)
            AddLine(fno, lineRec, ps1(0), ps1(1), pencode)
            AddLines(fno + 1, lineRec, CadObj, ps2, pencode, pencode)
            ' The label argument is the length of outline segment ps2(1) to ps2(2), so ps2 must
            ' hold at least three points.
            AddLineFont(fno + 2, lineRec, CadObj, ps1(0), ps1(1), ComponentMath.CalcDistance(ps2(1), ps2(2)), pencode)
            lineRec.caption = DBOperationClass.GetdescriptByType(type)
            AddLineFont(fno + 3, lineRec, CadObj, ps1(0), ps1(1), -FontSize + CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))), pencode)
            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno + 1, fid)
            CadObj.DeleteObject(fno + 2, fid)
            CadObj.DeleteObject(fno + 3, fid)
        Else
            ' In the in-place branch the fid is kept, so the objects stay tied to their existing
            ' records.
            lineRec.fid = fid
            EditLine(fno, lineRec, CadObj, ps1(0), ps1(1))
            EditLines(fno + 1, lineRec, CadObj, ps2)
            EditLineFont(fno + 2, lineRec, CadObj, ps1(0), ps1(1), ComponentMath.CalcDistance(ps2(1), ps2(2)))
            lineRec.caption = DBOperationClass.GetdescriptByType(type)
            EditLineFont(fno + 3, lineRec, CadObj, ps1(0), ps1(1), -FontSize + CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))))
        End If

    End Sub

    Public Sub EditArcL(ByVal Originpt As PointDouble, ByVal Radius As Double, ByVal startAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, _
                        ByVal fno As Integer, _
                        ByVal fid As Integer, ByVal type As Integer)
        Dim giblock As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        If giblock Is Nothing Then
            Return
        End If
        Dim status As Integer
        status = LayParamClass.EditLayParam(CadObj, fno, fid)

        Dim lineRec As New GraphyRec
        lineRec.type = type
        lineRec.status = status
        lineRec.caption = DBOperationClass.GetNameByType(type)
        ' Same split as EditL: PatternCode 7 rebuilds under a new fid and deletes the old one,
        ' otherwise the objects are edited in place.
        If giblock.PatternCode = 7 Then
            Dim pencode As Integer = DBOperationClass.GetLayPenCode(type)
            lineRec.fid = ProjFid.NextVal
            AddArc(fno, lineRec, CadObj, Originpt, Radius, startAngle, EndAngle, pencode)
            Dim pbls(1) As PolyLineBlock
            Dim ps1() As PointDouble = Nothing
            Dim ps2() As PointDouble = Nothing
            ComponentMath.GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, ps1)
            ComponentMath.GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, ps2)
            pbls(0) = LineObj(ps1(0), ps2(0))
            pbls(1) = LineObj(ps1(1), ps2(1))
            Dim arcs(1) As ArcBlock
            arcs(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle)
            arcs(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle)
            AddUnion(fno + 1, lineRec, CadObj, pbls, arcs, pencode, pencode)

            Dim fontObj As New TextObjectBlock
            fontObj.TextStr = lineRec.caption
            fontObj.TextSize = FontSize
            ' Labels are placed directly here: the name at offset 200 + Ply and the description
            ' FontSize lower, so Ply 150 gives 350 and 150.
            CalcArcLabPos(fontObj, Originpt, Radius, startAngle, EndAngle, FontSize, 200 + Ply)
            CadObj.AppendObject(fno + 2, fontObj, lineRec)

            ' The same TextObjectBlock is reused for the description, so it is repositioned and
            ' its text replaced after the name label is appended.
            fontObj.TextSize = FontSize
            CalcArcLabPos(fontObj, Originpt, Radius, startAngle, EndAngle, FontSize, -FontSize + 200 + Ply)
            lineRec.caption = DBOperationClass.GetdescriptByType(type)
            fontObj.TextStr = lineRec.caption
            CadObj.AppendObject(fno + 3, fontObj, lineRec)

            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno + 1, fid)
            CadObj.DeleteObject(fno + 2, fid)
            CadObj.DeleteObject(fno + 3, fid)

        Else
            ' Keeping the fid means EditObject on fno+2 and fno+3 updates the labels that belong
            ' to this girder.
            lineRec.fid = fid
            EditArc(fno, lineRec, CadObj, Originpt, Radius, startAngle, EndAngle)
            Dim pbls(1) As PolyLineBlock
            Dim ps1() As PointDouble = Nothing
            Dim ps2() As PointDouble = Nothing
            ComponentMath.GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, ps1)
            ComponentMath.GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, ps2)
            pbls(0) = LineObj(ps1(0), ps2(0))
            pbls(1) = LineObj(ps1(1), ps2(1))
            Dim arcs(1) As ArcBlock
            arcs(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle)
            arcs(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle)
            EditUnion(fno + 1, lineRec, CadObj, pbls, arcs)

            Dim fontObj As New TextObjectBlock
            fontObj.TextStr = lineRec.caption
            fontObj.TextSize = FontSize
            CalcArcLabPos(fontObj, Originpt, Radius, startAngle, EndAngle, FontSize, 200 + Ply)
            CadObj.EditObject(fno + 2, lineRec.fid, fontObj, lineRec)

            fontObj.TextSize = FontSize
            CalcArcLabPos(fontObj, Originpt, Radius, startAngle, EndAngle, FontSize, -FontSize + 200 + Ply)
            lineRec.caption = DBOperationClass.GetdescriptByType(type)
            fontObj.TextStr = lineRec.caption
            CadObj.EditObject(fno + 3, lineRec.fid, fontObj, lineRec)
        End If
    End Sub

    ''' <summary>
    ''' Shifts an arc's origin along its mid angle according to the assistant form's alignment: "居中"
    ''' leaves it, "靠左" moves it by minus half the wall ply, "靠右" by plus half, otherwise by the
    ''' typed number.
    ''' </summary>
    Private Sub GetOriginPtByMLR(ByRef Arc As ArcShape, ByVal type As Integer)
        Select Case My.Forms.AssistanForm.ComboParam.Text
            Case "居中"
                Return
            Case "靠左"
                Dim e As Integer = DBOperationClass.GetWallPlyByType(type)
                ' Integer division result is rounded half to even, so ply 250 gives 125 and ply
                ' 245 gives 122.
                e = e / 2
                ' The mid angle is the plain average, so 30 and 90 give 60.
                Dim angle = (Arc.StartAngle + Arc.EndAngle) / 2
                Arc.OriginPt = ComponentMath.GetExtendPt(Arc.OriginPt, angle, -e)
            Case "靠右"
                Dim t As Integer = DBOperationClass.GetWallPlyByType(type)
                t = t / 2
                Dim angle = (Arc.StartAngle + Arc.EndAngle) / 2
                Arc.OriginPt = ComponentMath.GetExtendPt(Arc.OriginPt, angle, t)
            Case Else
                ' Non-numeric text here makes CInt throw InvalidCastException.
                Dim n As Integer = CInt(My.Forms.AssistanForm.ComboParam.Text)
                Dim angle = (Arc.StartAngle + Arc.EndAngle) / 2
                Arc.OriginPt = ComponentMath.GetExtendPt(Arc.OriginPt, angle, n)
        End Select
    End Sub

    ''' <summary>
    ''' Trims or removes existing straight girders on layer fno that overlap the new segment ps at
    ''' overlapping heights. It returns True only when the new segment lies inside one existing
    ''' girder without sharing an end.
    ''' </summary>
    Public Function IsLineCoincide(ByVal ps() As PointDouble, ByVal fno As Integer) As Boolean
        Dim mbr As New MBRVar
        Dim giblocks() As GraphicsBlock = Nothing
        Dim fids() As Integer = Nothing
        Dim up As Integer = 0
        Dim down As Integer = 0
        ' Height range of the girder about to be drawn, taken from the current type.
        GetUpDownHight(up, down)
        LayerObjectClass.GetMbrValue(ps, mbr)
        ' Candidates come from the bounding box of ps, and each is then checked against its base
        ' object on RealLCNO.
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If fids Is Nothing OrElse fids.Length = 0 Then
            Return False
        End If
        For i As Integer = 0 To fids.Length - 1
            Dim fUpHeight As Integer = 0
            Dim fDownHeight As Integer = 0
            Dim giblock As GraphicsBlock = CadObj.GetObjValue(RealLCNO, fids(i))
            If giblock Is Nothing Then Continue For
            If TypeOf (giblock) Is PolyLineBlock Then
                Dim ps1(1) As PointDouble
                ps1 = CType(giblock, PolyLineBlock).ps
                If ComponentMath.IsLineAtLine(ps(0), ps(1), ps1(0), ps1(1)) Then
                    GetUpDownHight(fno, fids(i), fUpHeight, fDownHeight)
                    ' Ranges that only touch count as separate, so a new 0 to 3000 against an
                    ' existing 3000 to 6000 is skipped.
                    If up <= fDownHeight Or down >= fUpHeight Then
                        Continue For
                    End If
                    ' An existing girder whose ends both lie on the new segment is deleted
                    ' outright.
                    If ComponentMath.IsOnSect(ps1(0), ps(0), ps(1)) And ComponentMath.IsOnSect(ps1(1), ps(0), ps(1)) Then
                        Delete(fno, fids(i))
                    ElseIf ComponentMath.IsOnSect(ps(0), ps1(0), ps1(1)) And ComponentMath.IsOnSect(ps(1), ps1(0), ps1(1)) Then
                        If ComponentMath.IsSamePoint(ps(0), ps1(0)) Then
                            RepaintGirder(fno, fids(i), ps(1), ps1(1))
                        ElseIf ComponentMath.IsSamePoint(ps(0), ps1(1)) Then
                            RepaintGirder(fno, fids(i), ps(1), ps1(0))
                        ElseIf ComponentMath.IsSamePoint(ps(1), ps1(1)) Then
                            RepaintGirder(fno, fids(i), ps(0), ps1(0))
                        ElseIf ComponentMath.IsSamePoint(ps(1), ps1(0)) Then
                            RepaintGirder(fno, fids(i), ps(0), ps1(1))
                        Else
                            ' Without a shared end, the method returns True at once and leaves
                            ' this girder and any later candidates untouched.
                            Return True
                        End If

                    Else
                        ' Partial overlap keeps the existing end outside the new segment and the
                        ' new end inside the existing one; existing (0,0)-(2000,0) with new
                        ' (1000,0)-(3000,0) gives (0,0)-(1000,0).
                        Dim ps2(1) As PointDouble
                        If ComponentMath.IsOnSect(ps1(0), ps(0), ps(1)) Then
                            ps2(0) = ps1(1)
                        Else
                            ps2(0) = ps1(0)
                        End If

                        If ComponentMath.IsOnSect(ps(0), ps1(0), ps1(1)) Then
                            ps2(1) = ps(0)
                        Else
                            ps2(1) = ps(1)
                        End If
                        RepaintGirder(fno, fids(i), ps2(0), ps2(1))
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Replaces an existing straight girder with one between ps1 and ps2. The type is kept, the
    ''' elevation values are copied into a new parameter row and the girder gets a new fid.
    ''' </summary>
    Private Sub RepaintGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal ps1 As PointDouble, ByVal ps2 As PointDouble)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim width = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(rec.type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(rec.type)))
        Dim ps1s() As PointDouble = Nothing
        Dim ps2s() As PointDouble = Nothing
        GraphySizeClass.GetGirderPs(ps1, ps2, width / 2, ps1s, ps2s)
        ' The old record was read before deletion, because its type and status drive everything
        ' below.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        CadObj.DeleteObject(fno + 3, fid)

        Dim up As Integer = 0
        Dim down As Integer = 0
        Dim FId1 As Integer = 0
        Dim FId2 As Integer = 0
        LayParamClass.Getlay_cpt_itemIds(rec.status, up, FId1, FId2, down)
        Dim iProper As Integer = 0
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim ptinsertdowd As New PointDouble
        ' The old property row's values are read back and then written into a fresh row by
        ' ApendGirderParam, so the old row is not shared.
        LayParamClass.Getlay_cpt_property(up, ptinsertdowd, upheight1, ptinsertdowd, Nothing, Nothing, upheight2, iProper)
        Dim status As Integer
        status = ApendGirderParam(iProper, upheight1, upheight1, "", upheight2)

        rec.fid = ProjFid.NextVal
        rec.status = status
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(rec.type)
        Dim fontPenCode = 0
        If iProper <> 0 Then
            fontPenCode = penCode
        Else
            fontPenCode = penCode + 1
        End If
        ' The new objects go to the Real* layers, and the label pen follows iProper as in
        ' ApendGirder.
        AddLines(RealLCNO, rec, CadObj, ps1s, penCode, 0)
        AddLines(RealLCNO1, rec, CadObj, ps2s, penCode, penCode)
        AddLineFont(RealLFCNO, rec, CadObj, ps1s(0), ps1s(1), GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(rec.type)), fontPenCode)
        rec.caption = DBOperationClass.GetPubdescriptBytype(rec.type)
        AddLineFont(RealMSCNO, rec, CadObj, ps1s(0), ps1s(1), GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(rec.type)) - FontSize, fontPenCode)
    End Sub

    ''' <summary>
    ''' Arc form of IsLineCoincide, with the same height filter and the same delete, trim or True
    ''' outcomes, worked out from arc end points with IsBreakArc.
    ''' </summary>
    Public Function IsArcCoincide(ByVal origin As PointDouble, ByVal radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal fno As Integer) As Boolean
        Dim mbr As New MBRVar
        Dim giblocks() As GraphicsBlock = Nothing
        Dim fids() As Integer = Nothing
        Dim upHeight As Integer = 0
        Dim DownHeight As Integer = 0
        GetUpDownHight(upHeight, DownHeight)
        LayerObjectClass.GetMbrValue(origin, radius, StartAngle, EndAngle, mbr)
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If fids Is Nothing OrElse fids.Length = 0 Then
            Return False
        End If
        For i As Integer = 0 To fids.Length - 1
            Dim fUpheight = 0
            Dim fDownHeight = 0
            ' A missing object yields Nothing, and TypeOf Nothing Is ArcBlock is False, so that
            ' candidate is skipped.
            Dim giblock As GraphicsBlock = CadObj.GetObjValue(RealLCNO, fids(i))
            If TypeOf (giblock) Is ArcBlock Then
                Dim arcfblock As New ArcBlock
                arcfblock = giblock
                ' Stored angles are converted as 360 minus the opposite angle before comparing, as
                ' in ChangeNameCPT.
                If ComponentMath.IsArcAtArc(origin, radius, StartAngle, EndAngle, ComponentMath.GetOriginPtByMbr(arcfblock.DblMbr), ComponentMath.GetRadiusByMbr(arcfblock.DblMbr), 360 - arcfblock.EndAng, 360 - arcfblock.StartAng) Then
                    GetUpDownHight(fno, fids(i), fUpheight, fDownHeight)
                    If upHeight <= fDownHeight Or DownHeight >= fUpheight Then
                        Continue For
                    End If
                    Dim psf(1) As PointDouble
                    Dim ps1(1) As PointDouble
                    Dim ps(1) As PointDouble
                    ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(arcfblock.DblMbr), ComponentMath.GetRadiusByMbr(arcfblock.DblMbr), 360 - arcfblock.EndAng, 360 - arcfblock.StartAng, psf)
                    ComponentMath.GetArcTowPs(origin, radius, StartAngle, EndAngle, ps1)
                    Dim startangle1 As Double
                    Dim endAngle1 As Double
                    If ComponentMath.IsBreakArc(origin, radius, StartAngle, EndAngle, psf(0)) And ComponentMath.IsBreakArc(origin, radius, StartAngle, EndAngle, psf(1)) Then
                        Delete(RealLCNO, fids(i))
                    ElseIf ComponentMath.IsBreakArc(ComponentMath.GetOriginPtByMbr(arcfblock.DblMbr), ComponentMath.GetRadiusByMbr(arcfblock.DblMbr), 360 - arcfblock.EndAng, 360 - arcfblock.StartAng, ps1(0)) And ComponentMath.IsBreakArc(ComponentMath.GetOriginPtByMbr(arcfblock.DblMbr), ComponentMath.GetRadiusByMbr(arcfblock.DblMbr), 360 - arcfblock.EndAng, 360 - arcfblock.StartAng, ps1(1)) Then
                        If ComponentMath.IsSamePoint(psf(0), ps1(0)) Then
                            ps(0) = ps1(1)
                            ps(1) = psf(1)
                            ' The remaining arc starts at the angle of ps(0) about the origin and
                            ' spans the angle between ps(0) and ps(1).
                            startangle1 = ComponentMath.GetLineAngle(ps(0), origin)
                            endAngle1 = startangle1 + ComponentMath.GetTowLinesAngle(ps(0), ps(1), origin)
                            RepaintArcGirder(origin, radius, startangle1, endAngle1, fno, fids(i))
                        ElseIf ComponentMath.IsSamePoint(psf(1), ps1(1)) Then
                            ps(0) = psf(0)
                            ps(1) = ps1(0)
                            startangle1 = ComponentMath.GetLineAngle(ps(0), origin)
                            endAngle1 = startangle1 + ComponentMath.GetTowLinesAngle(ps(0), ps(1), origin)
                            RepaintArcGirder(origin, radius, startangle1, endAngle1, fno, fids(i))
                        Else
                            ' When the new arc lies inside the existing one with no shared end,
                            ' the method returns True at once.
                            Return True
                        End If
                    ElseIf ComponentMath.IsBreakArc(ComponentMath.GetOriginPtByMbr(arcfblock.DblMbr), ComponentMath.GetRadiusByMbr(arcfblock.DblMbr), 360 - arcfblock.EndAng, 360 - arcfblock.StartAng, ps1(0)) Then
                        ps(0) = psf(0)
                        ps(1) = ps1(0)
                        startangle1 = ComponentMath.GetLineAngle(ps(0), origin)
                        endAngle1 = startangle1 + ComponentMath.GetTowLinesAngle(ps(0), ps(1), origin)
                        RepaintArcGirder(origin, radius, startangle1, endAngle1, fno, fids(i))
                    Else
                        ' Otherwise the part from the new arc's end to the existing end is kept.
                        ps(0) = ps1(1)
                        ps(1) = psf(1)
                        startangle1 = ComponentMath.GetLineAngle(ps(0), origin)
                        endAngle1 = startangle1 + ComponentMath.GetTowLinesAngle(ps(0), ps(1), origin)
                        RepaintArcGirder(origin, radius, startangle1, endAngle1, fno, fids(i))
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Arc form of RepaintGirder, but it redraws on layers fno to fno+3 and offsets the outline by
    ''' half the type width, so width 300 gives arcs at Radius minus and plus 150.
    ''' </summary>
    Private Sub RepaintArcGirder(ByVal Originpt As PointDouble, ByVal Radius As Double, ByVal startAngle As Double, ByVal EndAngle As Double, ByVal fno As Integer, ByVal fid As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim width = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(rec.type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(rec.type)))
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        CadObj.DeleteObject(fno + 3, fid)

        Dim up As Integer = 0
        Dim down As Integer = 0
        Dim FId1 As Integer = 0
        Dim FId2 As Integer = 0
        LayParamClass.Getlay_cpt_itemIds(rec.status, up, FId1, FId2, down)
        Dim iProper As Integer = 0
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim ptinsertdowd As New PointDouble
        LayParamClass.Getlay_cpt_property(up, ptinsertdowd, upheight1, ptinsertdowd, Nothing, Nothing, upheight2, iProper)
        Dim status As Integer
        status = ApendGirderParam(iProper, upheight1, upheight1, "", upheight2)

        rec.fid = ProjFid.NextVal
        rec.status = status
        Dim pencode As Integer = DBOperationClass.GetLayPenCode(rec.type)
        AddArc(fno, rec, CadObj, Originpt, Radius, startAngle, EndAngle, pencode)
        Dim pbls(1) As PolyLineBlock
        Dim ps1() As PointDouble = Nothing
        Dim ps2() As PointDouble = Nothing
        ComponentMath.GetArcTowPs(Originpt, Radius - width / 2, startAngle, EndAngle, ps1)
        ComponentMath.GetArcTowPs(Originpt, Radius + width / 2, startAngle, EndAngle, ps2)
        pbls(0) = LineObj(ps1(0), ps2(0))
        pbls(1) = LineObj(ps1(1), ps2(1))
        Dim arcs(1) As ArcBlock
        arcs(0) = ArcObj(Originpt, Radius - width / 2, startAngle, EndAngle)
        arcs(1) = ArcObj(Originpt, Radius + width / 2, startAngle, EndAngle)
        AddUnion(fno + 1, rec, CadObj, pbls, arcs, pencode, pencode)
        AddArcFont(fno + 2, rec, CadObj, Originpt, Radius, startAngle, EndAngle, width / 2, pencode)
        rec.caption = DBOperationClass.GetdescriptByType(rec.type)
        ' CInt(width / 2) rounds half to even, so width 305 gives 152 before FontSize is
        ' subtracted.
        AddArcFont(fno + 3, rec, CadObj, Originpt, Radius, startAngle, EndAngle, CInt(width / 2) - FontSize, pencode)
    End Sub

    ''' <summary>
    ''' Height range for the type currently being placed. up is a fixed value or the paper's floor
    ''' height, and down is up minus floorAndHeight(1), so 3000 and 600 give 2400.
    ''' </summary>
    Public Sub GetUpDownHight(ByRef upHight As Integer, ByRef downHight As Integer)
        Dim floorAndHeight() As Integer = Nothing
        ' Early returns leave the ByRef outputs at the values the caller passed in.
        If GetCurType() = -1 Then
            Return
        End If
        DBOperationClass.GetMapInfoSize(GetCurType(), floorAndHeight)
        If floorAndHeight Is Nothing Then
            Return
        Else
            If floorAndHeight.Length <> 2 Then
                Return
            End If
            Dim upheight = DBOperationClass.GetCptUpHeight(GetCurType())
            ' The text "取层高" asks for the current paper's floor height instead of a number.
            If upheight = "取层高" Then
                upHight = GetFloorHeightByPaperId(g_ProperParam.PaperId)
            Else
                upHight = CInt(upheight)
            End If
            downHight = upHight - floorAndHeight(1)
        End If
    End Sub

    ''' <summary>
    ''' Height range of a girder already drawn, from its stored up and down strings. The larger
    ''' value becomes up and the smaller minus floorAndHeight(1) becomes down, so 2800 and 3000 with
    ''' 500 give up 3000 and down 2300.
    ''' </summary>
    Public Sub GetUpDownHight(ByVal fno As Integer, ByVal fid As Integer, ByRef upHight As Integer, ByRef downHight As Integer)
        Dim type As Integer
        GetTypeByFid(CadObj, fid, fno, type)
        If type = -1 Then
            Return
        End If
        Dim floorAndHeight() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, floorAndHeight)
        If floorAndHeight Is Nothing Then
            Return
        Else
            If floorAndHeight.Length <> 2 Then
                Return
            End If
            Dim upStr As String = Nothing
            Dim DownStr As String = Nothing
            Dim Edcptscdheight As String = Nothing
            LayParamClass.Getlay_cpt_property(CadObj, fno, fid, 0, upStr, DownStr, Edcptscdheight, Nothing)
            ' "取层高" in either string is replaced by the current paper's floor height before the
            ' numbers are compared.
            If upStr = "取层高" Then
                upStr = GetFloorHeightByPaperId(g_ProperParam.PaperId)
            End If
            If DownStr = "取层高" Then
                DownStr = GetFloorHeightByPaperId(g_ProperParam.PaperId)
            End If
            ' A string that is still non-numeric makes CInt throw InvalidCastException here.
            If CInt(upStr) <= CInt(DownStr) Then
                downHight = CInt(upStr) - floorAndHeight(1)
                upHight = CInt(DownStr)
            Else
                downHight = CInt(DownStr) - floorAndHeight(1)
                upHight = CInt(upStr)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads the record of fid on layer fno and returns its type; the caller treats -1 as having no
    ''' type.
    ''' </summary>
    Public Sub GetTypeByFid(ByVal CadObj As CadLib.CadCore, ByVal fid As Integer, ByVal fno As Integer, ByRef type As Integer)
        Dim rec As GraphyRec = New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        type = rec.type
    End Sub

    ''' <summary>
    ''' Allocates the next item and property ids, then inserts an item row that points at a new
    ''' property row holding IsProper and the height strings. It returns the item id, which callers
    ''' store as a girder's status, and every call adds new rows.
    ''' </summary>
    Public Function ApendGirderParam(ByVal IsProper As Integer, ByVal upheight1 As String, ByVal upheight2 As String, ByVal downheight As String, ByVal zcdHeight As String) As Integer
        Dim lay_cpt_itemid As Integer = 0
        Dim lay_cpt_propertyid As Integer = 0
        lay_cpt_itemid = LayParamClass.GetLay_cpt_itemNextId()
        lay_cpt_propertyid = LayParamClass.GetLay_cpt_propertyNextId()
        LayParamClass.Insertlay_cpt_item(lay_cpt_itemid, lay_cpt_propertyid, 0, 0, 0)
        LayParamClass.Insertlay_cpt_property(lay_cpt_propertyid, IsProper, upheight1, upheight2, downheight, zcdHeight, 0, 0, 0, 0)
        Return lay_cpt_itemid
    End Function
End Class
